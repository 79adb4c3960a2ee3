// Stand-in for AODL's AODL.Document.Content: tables with rows, columns and cells, and the paragraphs and texts
// inside cells.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using AODL.Document.Content.Text;
using AODL.Document.SpreadsheetDocuments;
using AODL.Document.Styles;

namespace AODL.Document.Content
{
    /// <summary>Something a cell can hold.</summary>
    public interface IContent
    {
    }

    /// <summary>The contents of a cell, in order.</summary>
    public interface IContentCollection : IList<IContent>
    {
    }

    public class ContentCollection : Collection<IContent>, IContentCollection
    {
    }
}

namespace AODL.Document.Content.Text
{
    /// <summary>A piece of a paragraph's text.</summary>
    public interface IText
    {
        string Text { get; set; }
    }

    /// <summary>Text with no formatting of its own.</summary>
    public class SimpleText : IText
    {
        public SimpleText(SpreadsheetDocument document, string text) { Text = text; }
        public string Text { get; set; }
    }

    /// <summary>Text carrying a text style.</summary>
    public class FormatedText : IText
    {
        public FormatedText(SpreadsheetDocument document, TextStyle style, string text)
        {
            TextStyle = style;
            Text = text;
        }

        public TextStyle TextStyle { get; }
        public string Text { get; set; }
    }

    public class TextCollection : Collection<IText>
    {
    }

    /// <summary>A paragraph: a sequence of text pieces.</summary>
    public class Paragraph : IContent
    {
        public Paragraph(SpreadsheetDocument document) { Document = document; }
        public SpreadsheetDocument Document { get; }
        public TextCollection TextContent { get; } = new TextCollection();
    }

    public static class ParagraphBuilder
    {
        /// <summary>A new, empty paragraph for a spreadsheet cell.</summary>
        public static Paragraph CreateSpreadsheetParagraph(SpreadsheetDocument document) => new Paragraph(document);
    }
}

namespace AODL.Document.Content.Tables
{
    /// <summary>A table cell: its style and its contents.</summary>
    public class Cell
    {
        public Cell(SpreadsheetDocument document) { Document = document; }
        public SpreadsheetDocument Document { get; }
        public CellStyle CellStyle { get; set; }
        public IContentCollection Content { get; } = new ContentCollection();
    }

    public class CellCollection : Collection<Cell>
    {
    }

    /// <summary>A table row: its cells from the first column on.</summary>
    public class Row
    {
        public Row(Table table) { Table = table; }
        public Table Table { get; }
        public CellCollection CellCollection { get; } = new CellCollection();
    }

    public class RowCollection : Collection<Row>
    {
    }

    /// <summary>A table column and its own column style.</summary>
    public class Column
    {
        public Column(Table table, ColumnStyle style)
        {
            Table = table;
            ColumnStyle = style;
        }

        public Table Table { get; }
        public ColumnStyle ColumnStyle { get; }
    }

    public class ColumnCollection : Collection<Column>
    {
    }

    /// <summary>A sheet: named rows of cells. Inserting a cell makes the rows, columns and empty cells before it.</summary>
    public class Table : IDisposable
    {
        public Table(SpreadsheetDocument document, string tableName, string styleName)
        {
            Document = document;
            TableName = tableName;
            StyleName = styleName;
        }

        public SpreadsheetDocument Document { get; }
        public string TableName { get; }
        public string StyleName { get; }
        public RowCollection RowCollection { get; } = new RowCollection();
        public ColumnCollection ColumnCollection { get; } = new ColumnCollection();

        public Cell CreateCell() => NewCell();

        protected virtual Cell NewCell() => new Cell(Document);

        /// <summary>Puts the cell at (row, column), both counted from 0, replacing a cell there.</summary>
        public void InsertCellAt(int row, int column, Cell cell)
        {
            while (RowCollection.Count <= row) RowCollection.Add(new Row(this));
            EnsureColumns(column + 1);
            var cells = RowCollection[row].CellCollection;
            while (cells.Count <= column) cells.Add(NewCell());
            cells[column] = cell;
        }

        internal void EnsureColumns(int count)
        {
            while (ColumnCollection.Count < count)
                ColumnCollection.Add(new Column(this, new ColumnStyle(Document, Document.NewColumnStyleName())));
        }

        public override string ToString() => TableName;

        public void Dispose()
        {
            RowCollection.Clear();
            ColumnCollection.Clear();
        }
    }

    public class TableCollection : Collection<Table>
    {
    }
}
