// Stand-in for AODL's AODL.Document.SpreadsheetDocuments.SpreadsheetDocument: a spreadsheet made in memory and
// saved as an OpenDocument .ods file (a zip holding mimetype, content.xml and META-INF/manifest.xml), or loaded
// from one.
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.Linq;
using AODL.Document.Content;
using AODL.Document.Content.Tables;
using AODL.Document.Content.Text;
using AODL.Document.Styles;

namespace AODL.Document.SpreadsheetDocuments
{
    public class SpreadsheetDocument : IDisposable
    {
        private const string MimeType = "application/vnd.oasis.opendocument.spreadsheet";
        private static readonly XNamespace Office = "urn:oasis:names:tc:opendocument:xmlns:office:1.0";
        private static readonly XNamespace StyleNs = "urn:oasis:names:tc:opendocument:xmlns:style:1.0";
        private static readonly XNamespace TextNs = "urn:oasis:names:tc:opendocument:xmlns:text:1.0";
        private static readonly XNamespace TableNs = "urn:oasis:names:tc:opendocument:xmlns:table:1.0";
        private static readonly XNamespace Fo = "urn:oasis:names:tc:opendocument:xmlns:xsl-fo-compatible:1.0";
        private static readonly XNamespace Manifest = "urn:oasis:names:tc:opendocument:xmlns:manifest:1.0";

        private int mColumnStyleCount;

        public TableCollection TableCollection { get; } = new TableCollection();
        public StyleCollection Styles { get; } = new StyleCollection();
        public int TableCount => TableCollection.Count;

        /// <summary>Whether the document came from a file through Load.</summary>
        public bool IsLoadedFile { get; private set; }

        /// <summary>Starts a new, empty spreadsheet.</summary>
        public void New()
        {
            TableCollection.Clear();
            Styles.Clear();
            mColumnStyleCount = 0;
            IsLoadedFile = false;
        }

        internal string NewColumnStyleName() => "co" + ++mColumnStyleCount;

        #region Writing

        /// <summary>Writes the document as an .ods file, replacing the file if it exists.</summary>
        public void SaveTo(string fileName)
        {
            // The package holds only mimetype, content.xml and the manifest: no styles.xml,
            // meta.xml or settings.xml is written, and the entries of Styles go into content.xml
            // as automatic styles.
            using (var package = new PackageWriter(File.Create(fileName)))
            {
                package.Add("mimetype", Encoding.ASCII.GetBytes(MimeType), false);
                package.Add("content.xml", XmlBytes(ContentXml()), true);
                package.Add("META-INF/manifest.xml", XmlBytes(new XElement(Manifest + "manifest",
                    new XAttribute(XNamespace.Xmlns + "manifest", Manifest), new XAttribute(Manifest + "version", "1.2"),
                    new XElement(Manifest + "file-entry", new XAttribute(Manifest + "full-path", "/"),
                        new XAttribute(Manifest + "version", "1.2"), new XAttribute(Manifest + "media-type", MimeType)),
                    new XElement(Manifest + "file-entry", new XAttribute(Manifest + "full-path", "content.xml"),
                        new XAttribute(Manifest + "media-type", "text/xml")))), true);
            }
        }

        private static byte[] XmlBytes(XElement root)
        {
            var ms = new MemoryStream();
            using (var w = XmlWriter.Create(ms, new XmlWriterSettings { Encoding = new UTF8Encoding(false) }))
                new XDocument(root).Save(w);
            return ms.ToArray();
        }

        private XElement ContentXml()
        {
            var styles = new XElement(Office + "automatic-styles");
            foreach (var style in Styles.Concat(TableCollection.SelectMany(t => t.ColumnCollection.Select(c => (IStyle)c.ColumnStyle))))
                styles.Add(StyleXml(style));
            foreach (var tableStyle in TableCollection.Select(t => t.StyleName).Where(n => !string.IsNullOrEmpty(n)).Distinct())
                styles.Add(new XElement(StyleNs + "style", new XAttribute(StyleNs + "name", tableStyle), new XAttribute(StyleNs + "family", "table")));

            return new XElement(Office + "document-content",
                new XAttribute(XNamespace.Xmlns + "office", Office), new XAttribute(XNamespace.Xmlns + "style", StyleNs),
                new XAttribute(XNamespace.Xmlns + "text", TextNs), new XAttribute(XNamespace.Xmlns + "table", TableNs),
                new XAttribute(XNamespace.Xmlns + "fo", Fo), new XAttribute(Office + "version", "1.2"),
                styles,
                new XElement(Office + "body", new XElement(Office + "spreadsheet", TableCollection.Select(TableXml))));
        }

        private static XElement StyleXml(IStyle style)
        {
            var props = new XElement(StyleNs + style.PropertiesElement);
            foreach (var a in style.Attributes)
            {
                var parts = a.Key.Split(':');
                props.Add(new XAttribute((parts[0] == "fo" ? Fo : StyleNs) + parts[1], a.Value));
            }
            return new XElement(StyleNs + "style", new XAttribute(StyleNs + "name", style.StyleName),
                new XAttribute(StyleNs + "family", style.Family), props);
        }

        private static XElement TableXml(Table table)
        {
            var x = new XElement(TableNs + "table", new XAttribute(TableNs + "name", table.TableName ?? ""));
            if (!string.IsNullOrEmpty(table.StyleName)) x.Add(new XAttribute(TableNs + "style-name", table.StyleName));
            foreach (var column in table.ColumnCollection)
                x.Add(new XElement(TableNs + "table-column", new XAttribute(TableNs + "style-name", column.ColumnStyle.StyleName)));
            if (table.ColumnCollection.Count == 0) x.Add(new XElement(TableNs + "table-column"));
            // A row holds at least one cell, and a table at least one row.
            foreach (var row in table.RowCollection)
                x.Add(new XElement(TableNs + "table-row", row.CellCollection.Count > 0 ? row.CellCollection.Select(CellXml) : new[] { new XElement(TableNs + "table-cell") }));
            if (table.RowCollection.Count == 0) x.Add(new XElement(TableNs + "table-row", new XElement(TableNs + "table-cell")));
            return x;
        }

        private static XElement CellXml(Cell cell)
        {
            var x = new XElement(TableNs + "table-cell");
            if (cell.CellStyle != null) x.Add(new XAttribute(TableNs + "style-name", cell.CellStyle.StyleName));
            var paragraphs = cell.Content.OfType<Paragraph>().ToList();
            // Any cell that has a paragraph is written as a string cell; this stub has no number,
            // date or formula values for a cell.
            if (paragraphs.Count > 0) x.Add(new XAttribute(Office + "value-type", "string"));
            foreach (var p in paragraphs)
            {
                var px = new XElement(TextNs + "p");
                foreach (var t in p.TextContent)
                {
                    if (t is FormatedText f && f.TextStyle != null)
                        px.Add(new XElement(TextNs + "span", new XAttribute(TextNs + "style-name", f.TextStyle.StyleName), TextNodes(f.Text)));
                    else
                        px.Add(TextNodes(t.Text));
                }
                x.Add(px);
            }
            return x;
        }

        /// <summary>
        /// Text as ODF keeps it: XML whitespace in a paragraph collapses, so a tab, a line break and each space after
        /// the first of a run (or at the start) are written as elements.
        /// </summary>
        private static object[] TextNodes(string text)
        {
            var nodes = new List<object>();
            var run = new StringBuilder();
            text = (text ?? "").Replace("\r\n", "\n").Replace('\r', '\n');
            foreach (char ch in text)
            {
                if (ch == ' ' && run.Length > 0 && run[run.Length - 1] != ' ') run.Append(' ');
                else if (ch == ' ')
                {
                    Flush(nodes, run);
                    if (nodes.LastOrDefault() is XElement last && last.Name == TextNs + "s")
                        last.SetAttributeValue(TextNs + "c", ((int?)last.Attribute(TextNs + "c") ?? 1) + 1);
                    else nodes.Add(new XElement(TextNs + "s"));
                }
                else if (ch == '\t') { Flush(nodes, run); nodes.Add(new XElement(TextNs + "tab")); }
                else if (ch == '\n') { Flush(nodes, run); nodes.Add(new XElement(TextNs + "line-break")); }
                else run.Append(ch);
            }
            Flush(nodes, run);
            return nodes.ToArray();
        }

        private static void Flush(List<object> nodes, StringBuilder run)
        {
            if (run.Length > 0) nodes.Add(run.ToString());
            run.Clear();
        }

        #endregion

        #region Reading

        /// <summary>Reads the tables of an .ods file into this document, in place of what it held.</summary>
        public void Load(string fileName)
        {
            // Only content.xml is read: nothing is taken from styles.xml or meta.xml, and Styles
            // stays empty after Load because New clears it and nothing adds to it here.
            New();
            XElement content;
            using (var zip = ZipFile.OpenRead(fileName))
            {
                var entry = zip.GetEntry("content.xml") ?? throw new InvalidDataException("Not an OpenDocument file: " + fileName);
                using (var s = entry.Open()) content = XDocument.Load(s, LoadOptions.PreserveWhitespace).Root;
            }
            var spreadsheet = content.Element(Office + "body")?.Element(Office + "spreadsheet");
            if (spreadsheet != null)
                foreach (var tx in spreadsheet.Elements(TableNs + "table"))
                    TableCollection.Add(ReadTable(tx));
            IsLoadedFile = true;
        }

        private static int Repeat(XElement x, string attribute) =>
            int.TryParse((string)x.Attribute(TableNs + attribute), out var n) && n > 1 ? n : 1;

        private Table ReadTable(XElement tx)
        {
            var table = new Table(this, (string)tx.Attribute(TableNs + "name"), (string)tx.Attribute(TableNs + "style-name"));
            // Empty rows and cells (styled or not) are kept only where something follows them: a sheet's trailing blank
            // rows are written as one row repeated up to the sheet's end.
            int pendingRows = 0;
            foreach (var rx in tx.Descendants(TableNs + "table-row"))
            {
                var row = new Row(table);
                int pendingCells = 0;
                foreach (var cx in rx.Elements().Where(e => e.Name == TableNs + "table-cell" || e.Name == TableNs + "covered-table-cell"))
                {
                    var cell = ReadCell(cx);
                    int n = Repeat(cx, "number-columns-repeated");
                    if (cell.Content.Count == 0) { pendingCells += n; continue; }
                    for (; pendingCells > 0; pendingCells--) row.CellCollection.Add(new Cell(this));
                    row.CellCollection.Add(cell);
                    for (int i = 1; i < n; i++) row.CellCollection.Add(ReadCell(cx));
                }
                int rows = Repeat(rx, "number-rows-repeated");
                if (row.CellCollection.Count == 0) { pendingRows += rows; continue; }
                for (; pendingRows > 0; pendingRows--) table.RowCollection.Add(new Row(table));
                table.RowCollection.Add(row);
                for (int i = 1; i < rows; i++)
                {
                    var copy = new Row(table);
                    foreach (var c in row.CellCollection) copy.CellCollection.Add(c);
                    table.RowCollection.Add(copy);
                }
            }
            table.EnsureColumns(table.RowCollection.Select(r => r.CellCollection.Count).DefaultIfEmpty(0).Max());
            return table;
        }

        private Cell ReadCell(XElement cx)
        {
            var cell = new Cell(this);
            var styleName = (string)cx.Attribute(TableNs + "style-name");
            // A loaded cell style, like the text styles made from spans below, carries only its
            // name; its properties in automatic-styles are not read.
            if (styleName != null) cell.CellStyle = new CellStyle(this, styleName);
            foreach (var px in cx.Elements().Where(e => e.Name == TextNs + "p" || e.Name == TextNs + "h"))
            {
                var p = new Paragraph(this);
                var plain = new StringBuilder();
                foreach (var node in px.Nodes())
                {
                    if (node is XElement span && span.Name == TextNs + "span")
                    {
                        if (plain.Length > 0) { p.TextContent.Add(new SimpleText(this, plain.ToString())); plain.Clear(); }
                        p.TextContent.Add(new FormatedText(this, new TextStyle(this, (string)span.Attribute(TextNs + "style-name")), ReadText(span)));
                    }
                    else plain.Append(ReadText(node));
                }
                if (plain.Length > 0) p.TextContent.Add(new SimpleText(this, plain.ToString()));
                cell.Content.Add(p);
            }
            return cell;
        }

        private static readonly Regex WhiteSpace = new Regex(@"[ \t\r\n]+");

        /// <summary>The text of a paragraph node: whitespace collapses to one space; text:s, text:tab and text:line-break give theirs.</summary>
        private static string ReadText(XNode node)
        {
            switch (node)
            {
                case XText t: return WhiteSpace.Replace(t.Value, " ");
                case XElement e when e.Name == TextNs + "s": return new string(' ', int.TryParse((string)e.Attribute(TextNs + "c"), out var c) && c > 1 ? c : 1);
                case XElement e when e.Name == TextNs + "tab": return "\t";
                case XElement e when e.Name == TextNs + "line-break": return "\n";
                case XElement e: return string.Concat(e.Nodes().Select(ReadText));
                default: return "";
            }
        }

        #endregion

        public void Dispose()
        {
            New();
        }
    }
}
