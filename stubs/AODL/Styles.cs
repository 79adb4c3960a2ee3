// Stand-in for AODL's AODL.Document.Styles: the cell, text and column styles a spreadsheet uses.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using AODL.Document.SpreadsheetDocuments;

namespace AODL.Document.Styles
{
    /// <summary>A named style of one ODF style family; its properties are ODF attributes.</summary>
    public interface IStyle
    {
        string StyleName { get; }
        string Family { get; }
        string PropertiesElement { get; }
        IDictionary<string, string> Attributes { get; }
    }

    /// <summary>Formatting properties kept as ODF attribute values (for example "fo:padding" = "0.075cm").</summary>
    public abstract class StyleProperties
    {
        internal readonly Dictionary<string, string> Attributes = new Dictionary<string, string>();

        protected string Get(string name) => Attributes.TryGetValue(name, out var v) ? v : null;

        protected void Set(string name, string value)
        {
            if (value == null) Attributes.Remove(name); else Attributes[name] = value;
        }
    }

    public class CellProperties : StyleProperties
    {
        public string BackgroundColor { get => Get("fo:background-color"); set => Set("fo:background-color", value); }
        public string BorderLeft { get => Get("fo:border-left"); set => Set("fo:border-left", value); }
        public string BorderRight { get => Get("fo:border-right"); set => Set("fo:border-right", value); }
        public string Padding { get => Get("fo:padding"); set => Set("fo:padding", value); }
    }

    public class TextProperties : StyleProperties
    {
        public string FontSize { get => Get("fo:font-size"); set => Set("fo:font-size", value); }
        /// <summary>"italic" or "normal".</summary>
        public string Italic { get => Get("fo:font-style"); set => Set("fo:font-style", value); }
    }

    public class ColumnProperties : StyleProperties
    {
        public string Width { get => Get("style:column-width"); set => Set("style:column-width", value); }
    }

    public abstract class Style<TProperties> : IStyle where TProperties : StyleProperties, new()
    {
        protected Style(SpreadsheetDocument document, string styleName)
        {
            Document = document;
            StyleName = styleName;
        }

        public SpreadsheetDocument Document { get; }
        public string StyleName { get; }
        public abstract string Family { get; }
        public abstract string PropertiesElement { get; }
        protected TProperties Properties { get; } = new TProperties();
        IDictionary<string, string> IStyle.Attributes => Properties.Attributes;
    }

    /// <summary>The look of table cells (family "table-cell").</summary>
    public class CellStyle : Style<CellProperties>
    {
        public CellStyle(SpreadsheetDocument document, string styleName) : base(document, styleName) { }
        public override string Family => "table-cell";
        public override string PropertiesElement => "table-cell-properties";
        public CellProperties CellProperties => Properties;
    }

    /// <summary>The look of a run of text (family "text").</summary>
    public class TextStyle : Style<TextProperties>
    {
        public TextStyle(SpreadsheetDocument document, string styleName) : base(document, styleName) { }
        public override string Family => "text";
        public override string PropertiesElement => "text-properties";
        public TextProperties TextProperties => Properties;
    }

    /// <summary>The width of a table column (family "table-column").</summary>
    public class ColumnStyle : Style<ColumnProperties>
    {
        public ColumnStyle(SpreadsheetDocument document, string styleName) : base(document, styleName) { }
        public override string Family => "table-column";
        public override string PropertiesElement => "table-column-properties";
        public ColumnProperties ColumnProperties => Properties;
    }

    /// <summary>The styles a document writes.</summary>
    public class StyleCollection : Collection<IStyle>
    {
    }
}
