// Stand-in for AODL's older namespace layout (AODL.SpreadsheetDocuments, AODL.Content.*, AODL.Styles), which the
// OpenDocument export names: each class is the AODL.Document one under its older name.
using AODL.Document.Styles;

namespace AODL.SpreadsheetDocuments
{
    public class SpreadsheetDocument : AODL.Document.SpreadsheetDocuments.SpreadsheetDocument
    {
    }
}

namespace AODL.Styles
{
    public class TextStyle : AODL.Document.Styles.TextStyle
    {
        public TextStyle(AODL.Document.SpreadsheetDocuments.SpreadsheetDocument document, string styleName) : base(document, styleName) { }
    }
}

namespace AODL.Content.Text
{
    public class Paragraph : AODL.Document.Content.Text.Paragraph
    {
        public Paragraph(AODL.Document.SpreadsheetDocuments.SpreadsheetDocument document) : base(document) { }
    }

    public class SimpleText : AODL.Document.Content.Text.SimpleText
    {
        public SimpleText(AODL.Document.SpreadsheetDocuments.SpreadsheetDocument document, string text) : base(document, text) { }
    }

    public class FormatedText : AODL.Document.Content.Text.FormatedText
    {
        public FormatedText(AODL.Document.SpreadsheetDocuments.SpreadsheetDocument document, TextStyle style, string text) : base(document, style, text) { }
    }

    public static class ParagraphBuilder
    {
        /// <summary>A new, empty paragraph for a spreadsheet cell.</summary>
        public static Paragraph CreateSpreadsheetParagraph(AODL.Document.SpreadsheetDocuments.SpreadsheetDocument document) => new Paragraph(document);
    }
}

namespace AODL.Content.Tables
{
    public class Cell : AODL.Document.Content.Tables.Cell
    {
        public Cell(AODL.Document.SpreadsheetDocuments.SpreadsheetDocument document) : base(document) { }
    }

    public class Table : AODL.Document.Content.Tables.Table
    {
        public Table(AODL.Document.SpreadsheetDocuments.SpreadsheetDocument document, string tableName, string styleName)
            : base(document, tableName, styleName) { }

        public new Cell CreateCell() => (Cell)base.CreateCell();

        protected override AODL.Document.Content.Tables.Cell NewCell() => new Cell(Document);
    }
}
