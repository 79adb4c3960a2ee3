namespace MultiLangCommon
{
    using System;
    using Microsoft.CodeAnalysis;

    /// <summary>
    /// Everything recorded about one string literal found in a source file: its text, its
    /// positions, and the constructs around it.
    /// </summary>
    public class SourceStringInfo
    {
        /// <summary>
        /// The Inner position is the first character inside the quotes. The Outer span includes the
        /// quotes, so for a literal with text in columns 10 to 14, OuterChar is 9 and OuterEndChar
        /// is 15. The text is stored in UnescapedText exactly as passed in.
        /// </summary>
        public SourceStringInfo(string Text, int StartLine, int StartChar, int EndLine, int EndChar, enumProgrammingLanguage ProgLang, char QuoteChar = '"')
        {
            this.ProgrammingLanguage = ProgLang;
            UnescapedText = Text;
            InnerLine = StartLine;
            InnerChar = StartChar;
            OuterLine = StartLine;
            OuterChar = StartChar - 1;
            OuterEndLine = EndLine;
            OuterEndChar = EndChar + 1;
            OuterText = QuoteChar + Text + QuoteChar;
            StringID = -1;
            IsVerbatim = false;
            IsSLiteral = false;
            IsLLiteral = false;
            IsUnderscoreTMacro = false;
            _IsInterpolatedString = false;
            IsAttribute = false;
            this.QuoteCharacter = QuoteChar;
        }

        public enumProgrammingLanguage ProgrammingLanguage { get; private set; }


        public string UnescapedText { get; set; }

        public string Text
        {
            // Computed on every read from UnescapedText, the language and IsVerbatim, so changing
            // IsVerbatim changes the result.
            get { return EscapeUtil.UnEscape(UnescapedText, ProgrammingLanguage, IsVerbatim); }
        }


        public string OuterText { get; protected set; }
        public int StringID { get; set; }
        public bool IsVerbatim { get; set; }
        public bool IsSLiteral { get; set; }
        public bool IsLLiteral { get; set; }
        public bool IsUnderscoreTMacro { get; set; }

        private bool _IsInterpolatedString;

        public bool IsInterpolatedString
        {
            get { return _IsInterpolatedString; }
            // Setting this to true widens the outer span one column to the left to cover the $ and
            // prepends $ to OuterText. The StartsWith check keeps a second set from adding another
            // $.
            set
            {
                _IsInterpolatedString = value;
                if (_IsInterpolatedString && OuterText.StartsWith("\""))
                {
                    OuterChar -= 1;
                    OuterText = "$" + OuterText;
                }
            }
        }


        public bool IsAttribute { get; set; }
        public int AttribPosLine { get; set; }
        public int AttribPosChar { get; set; }
        public string AttribName { get; set; }
        public string AttribFullName { get; set; }
        public bool IsDisplayAttribute { get; set; }
        public bool IsValidationAttribute { get; set; }
        public bool IsNamedResource { get; set; }
        public bool IsLocalizer { get; set; }
        public string LocalizerKey { get; set; }
        public string LocalizerClass { get; set; }
        public string LocalizerVariable { get; set; }
        public bool IsController { get; set; }
        public int InnerLine { get; protected set; }
        public int InnerChar { get; protected set; }
        public int OuterLine { get; protected set; }
        public int OuterChar { get; protected set; }
        public int OuterEndLine { get; protected set; }
        public int OuterEndChar { get; protected set; }

        public ResourceString NamedResource
        {
            get { return _NamedResource; }
            // Assigning a resource overwrites UnescapedText with the resource text, so Text then
            // decodes that content.
            set
            {
                _NamedResource = value;
                UnescapedText = _NamedResource.Text;
            }
        }

        public bool IsHiddenString { get; set; }
        public bool IsHiddenLine { get; set; }
        public bool IsHiddenBlock { get; set; }
        public int IndexOnLine { get; set; } = -1;
        public int StartOfStatement { get; set; } = -1;
        public int EndOfStatement { get; set; } = -1;
        public PosLineCol ScriptPos { get; set; }

        public PosLineCol ScriptEnd { get; set; }

        public PosLineCol MlHidePos { get; set; }

        public PosLineCol MlHideEnd { get; set; }
        public char QuoteCharacter { get; private set; }


        /// <summary>
        /// Replaces the span derived in the constructor with exact positions and text. No quote
        /// adjustment is applied.
        /// </summary>
        public void SetOuterPosStartEnd2(int PosStartLine, int PosStartChar, int PosEndLine, int PosEndChar, string Text)
        {
            OuterLine = PosStartLine;
            OuterChar = PosStartChar;
            OuterEndLine = PosEndLine;
            OuterEndChar = PosEndChar;
            OuterText = Text;
        }

        /// <summary>
        /// Moves every tracked position on Line by Increment, whatever its column. Use it after
        /// inserting text on that line before all of them, so they keep pointing at the same
        /// characters.
        /// </summary>
        public void ShiftRightOnLine(int Line, int Increment)
        {
            if (InnerLine == Line)
            {
                InnerChar += Increment;
            }

            if (OuterLine == Line)
            {
                OuterChar += Increment;
            }

            if (OuterEndLine == Line)
            {
                OuterEndChar += Increment;
            }

            if (ScriptPos.Line == Line)
            {
                ScriptPos = ScriptPos.ShiftRight(Increment);
            }

            if (ScriptEnd.Line == Line)
            {
                ScriptEnd = ScriptEnd.ShiftRight(Increment);
            }
        }

        public object Attrib { get; set; }
        public SyntaxNode RoslynSyntaxNode { get; set; }
        public RoslynPath RoslynNodePath { get; set; }
        public string RoslynNodeText { get; set; }
        public string ContainingElement { get; set; }
        public int RelativeLine { get; set; }
        private ResourceString _NamedResource;

        /// <summary>
        /// Field-by-field equality, not an ordering. When Other is a localizer, OuterText,
        /// OuterChar and OuterEndChar are not compared. When Other is an attribute, LocalizerClass
        /// is not compared. Syntax nodes, paths, Attrib, ContainingElement, RelativeLine,
        /// LocalizerVariable and the statement bounds are never compared.
        /// </summary>
        public bool CompareTo(SourceStringInfo Other)
        {
            var ret = true;

            if (Other.ProgrammingLanguage != ProgrammingLanguage)
                ret = false;
            if (Other.UnescapedText != UnescapedText)
                ret = false;
            if (Other.OuterText != OuterText && !Other.IsLocalizer)
                ret = false;
            if (Other.StringID != StringID)
                ret = false;
            if (Other.IsVerbatim != IsVerbatim)
                ret = false;
            if (Other.IsSLiteral != IsSLiteral)
                ret = false;
            if (Other.IsLLiteral != IsLLiteral)
                ret = false;
            if (Other.IsUnderscoreTMacro != IsUnderscoreTMacro)
                ret = false;
            if (Other.IsAttribute != IsAttribute)
                ret = false;
            if (Other.AttribPosLine != AttribPosLine)
                ret = false;
            if (Other.AttribPosChar != AttribPosChar)
                ret = false;
            if (Other.AttribName != AttribName)
                ret = false;
            if (Other.AttribFullName != AttribFullName)
                ret = false;
            if (Other.IsDisplayAttribute != IsDisplayAttribute)
                ret = false;
            if (Other.IsValidationAttribute != IsValidationAttribute)
                ret = false;
            if (Other.IsUnderscoreTMacro != IsUnderscoreTMacro)
                ret = false;
            if (Other.IsNamedResource != IsNamedResource)
                ret = false;
            if (Other.IsLocalizer != IsLocalizer)
                ret = false;
            if (Other.LocalizerKey != LocalizerKey)
                ret = false;
            if (!Extensions.EqualsOrBothNullOrEmpty(Other.LocalizerClass, LocalizerClass) && !Other.IsAttribute)
                ret = false;
            if (Other.IsController != IsController)
                ret = false;
            if (Other.InnerLine != InnerLine)
                ret = false;
            if (Other.InnerChar != InnerChar)
                ret = false;
            if (Other.OuterLine != OuterLine)
                ret = false;
            if (Other.OuterChar != OuterChar && !Other.IsLocalizer)
                ret = false;
            if (Other.OuterEndLine != OuterEndLine)
                ret = false;
            if (Other.OuterEndChar != OuterEndChar && !Other.IsLocalizer)
                ret = false;
            if (Other.IsHiddenString != IsHiddenString)
                ret = false;
            if (Other.IsHiddenLine != IsHiddenLine)
                ret = false;
            if (Other.IsHiddenBlock != IsHiddenBlock)
                ret = false;
            if (Other.IndexOnLine != IndexOnLine)
                ret = false;
            if (Other.ScriptPos != ScriptPos)
                ret = false;
            if (Other.ScriptEnd != ScriptEnd)
                ret = false;
            if (Other.MlHidePos != MlHidePos)
                ret = false;
            if (Other.MlHideEnd != MlHideEnd)
                ret = false;
            if (Other.QuoteCharacter != QuoteCharacter)
                ret = false;
            if (Other.Text != Text)
                ret = false;
            if (Other.IsInterpolatedString != IsInterpolatedString)
                ret = false;
            // ResourceString's != compares file, name and text, not references.
            if (Other.NamedResource != NamedResource)
                ret = false;
            return ret;
        }
    }
}
