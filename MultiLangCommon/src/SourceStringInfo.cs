using System;
using System.Linq;

namespace MultiLangCommon
{
    /// <summary>
    /// This objects holds a string in source code of any programming language,
    /// along with information that is used for multi-language support
    /// </summary>
    public class SourceStringInfo
    {
        public enumProgrammingLanguage ProgrammingLanguage { get; private set; }

        private bool _IsInterpolatedString;
        /// <summary>
        /// Escaped version of the string, i.e.:  EscapedText could be "Talk to the \"Chief\""
        /// </summary>
        public string EscapedText { get; set; }

        /// <summary>
        /// The outer text, as it was found in the source file, i.e:  OuterText could be
        ///     "Talk to the \"Chief\""
        ///     or
        ///     MLServerString(12, "Talk to the \"Chief\"")
        ///     or
        ///     ml("Talk to the \"Chief\"")
        ///     or
        ///     ml_string(12, "Talk to the \"Chief\"")
        /// </summary>
        public string OuterText { get; protected set; }

        /// <summary>
        /// If the scan found a statement that refers to an identifier, this would be the string Id, i.e.:
        ///                 MLServerString(56, "Talk to the \"Chief\"")
        /// </summary>
        public int StringID { get; set; }

        /// <summary>
        /// Marks if a C# file has a "@" before the string
        /// </summary>
        public bool IsVerbatim { get; set; }

        /// <summary>
        /// Marks if a C++ file has a "S" before the string
        /// </summary>
        public bool IsSLiteral { get; set; }

        /// <summary>
        /// Marks if a C++ file has a "L" before the string
        /// </summary>
        public bool IsLLiteral { get; set; }


        /// <summary>
        /// Marks if a C++ file has a "_T" before the string
        /// </summary>
        public bool IsUnderscoreTMacro { get; set; }

        /// <summary>
        /// Marked if a VB file uses a string marked by "$" for interpolation
        /// </summary>
        public bool IsInterpolatedString
        {
            get { return _IsInterpolatedString; }
            set
            {
                _IsInterpolatedString = value;
                /// adjust quote outer position
                if (_IsInterpolatedString && OuterText.StartsWith("\""))
                {
                    OuterChar -= 1;
                    OuterText = "$" + OuterText;
                }
            }
        }
        
        /// <summary>
        /// If ML String used an attribute to translate a text, i.e.  [MultiLanguage(MLString=true, Key="MyText-2", Kind="Src")]
        /// this variable would be true
        /// </summary>
        public bool IsAttribute { get; set; }

        /// <summary>
        /// Line number of the start of an attribute, i.e.  [Multi...
        /// </summary>
        public int AttribPosLine { get; set; }

        /// <summary>
        /// Character position of the start of an attribute, i.e.  [Multi...
        /// </summary>
        public int AttribPosChar { get; set; }

        /// <summary>
        /// Name of the attribute used for ML String
        /// </summary>
        public string AttribName { get; set; }

        /// <summary>
        /// Full name of the attribute used for ML String
        /// </summary>
        public string AttribFullName { get; set; }

        public bool IsDisplayAttribute { get; set; }

        public bool IsValidationAttribute { get; set; }

        /// <summary>
        /// If the attribute given for ML String is [MLServerString], this would be true
        /// </summary>
        public bool IsNamedResource { get; set; }
        /// <summary>
        /// The setter copies the resource's text into EscapedText, so the resource must not be null
        /// when it is assigned.
        /// </summary>
        private ResourceString _NamedResource;

        /// <summary>
        /// If Translation of this ML Instance uses a C++ style #define for the translation
        ///     the EscapedText should be null
        /// </summary>
        public bool IsCppDefine { get; set; }
        public string CppDefineName { get; set; }

        public bool IsLocalizer { get; set; }
        public string LocalizerKey { get; set; }
        public string LocalizerClass { get; set; }
        public string LocalizerVariable { get; set; }
        public bool IsController { get; set; }

        /// <summary>
        /// Quote character that delimits the string
        /// </summary>
        public char QuoteCharacter { get; private set; }

        public object Attrib { get; set; }

        public Microsoft.CodeAnalysis.SyntaxNode RoslynSyntaxNode { get; set; }
        public RoslynPath RoslynNodePath { get; set; }
        public string RoslynNodeText { get; set; }
        public string ContainingElement { get; set; }
        public int RelativeLine { get; set; }
        /// <summary>
        /// -1 means the position has not been set.
        /// </summary>
        public int IndexOnLine { get; set; } = -1;
        public int StartOfStatement { get; set; } = -1;
        public int EndOfStatement { get; set; } = -1;

        /// <summary>
        /// Line in script where the outer text was found
        /// </summary>
		public int OuterLine { get; protected set; }

        /// <summary>
        /// Character position in the script where the outer text was found
        /// </summary>
		public int OuterChar { get; protected set; }

        /// <summary>
        /// Last line number in the script where the inner text was found
        /// For multi-line strings, this number could be greater than the first line
        /// </summary>
        public int OuterEndLine { get; protected set; }

        /// <summary>
        /// Character position in the script where the inner text ended
        /// </summary>
		public int OuterEndChar { get; protected set; }

        /// <summary>
        /// Line in the script of the first character between the quotes
        /// </summary>
        public int InnerLine { get; protected set; }

        /// <summary>
        /// Character position in the script of the first character between the quotes
        /// </summary>
        public int InnerChar { get; protected set; }

        /// <summary>
        /// This member is set when "//NoMultiLanguage" is placed above a string in code
        /// </summary>
		public bool IsHiddenString { get; set; }

        /// <summary>
        /// This member is set when the "//Begin UI Elements hidden from MultiLanguage" is located
        /// </summary>
        public bool IsHiddenLine { get; set; }

        /// <summary>
        /// This member is set when "//Begin UI Elements hidden from MultiLanguage" is located
        /// </summary>
        public bool IsHiddenBlock { get; set; }

        public PosLineCol ScriptPos {get; set;}  // script_pos
        public PosLineCol ScriptEnd { get; set; } // script_end
        public PosLineCol MlHidePos { get; set; } // ml_hide_pos
        public PosLineCol MlHideEnd { get; set; } // ml_hide_end

        /// <summary>
        /// The Inner position is the first character inside the quotes. The Outer span includes the
        /// quotes, so for a literal with text in columns 10 to 14, OuterChar is 9 and OuterEndChar
        /// is 15. The text is stored in EscapedText exactly as passed in.
        /// </summary>
        public SourceStringInfo(string Text, int StartLine, int StartChar, int EndLine, int EndChar, enumProgrammingLanguage ProgLang, char QuoteChar = '"')
        {
            this.ProgrammingLanguage = ProgLang;
            EscapedText = Text;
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

        /// <summary>
        /// StartChar and EndChar mark the inner text; the outer span adds one character on each
        /// side for the quotes. For example, with StartChar 5 and EndChar 12, OuterChar is 4 and
        /// OuterEndChar is 13.
        /// </summary>
        public SourceStringInfo(
            string TextArg,
            bool TextIsEscaped,
            int StartLine,
            int StartChar,
            int EndLine,
            int EndChar,
            enumProgrammingLanguage ProgLang,
            bool bIsVerbatim = false,
            Char QuoteChar = '"'
            )
        {
            ProgrammingLanguage = ProgLang;
            // When the text is not yet escaped it is escaped using the language rules, and
            // OuterText is built from the escaped text.
            if (TextIsEscaped)
            {
                EscapedText = TextArg;
            }
            else
            {
                EscapedText = EscapeUtil.Escape(TextArg, ProgLang, bIsVerbatim);
            }
            InnerLine = StartLine;
            InnerChar = StartChar;
            OuterLine = StartLine;
            OuterChar = StartChar - 1; // position of the opening quote
            OuterEndLine = EndLine;
            OuterEndChar = EndChar + 1; // one step past the closing quote
            // OuterText always starts with the plain quote character, even for verbatim strings,
            // so any prefix such as @ is not part of it.
            OuterText = QuoteChar.ToString() + EscapedText + QuoteChar.ToString();
            StringID = -1;
            IsVerbatim = bIsVerbatim;
            IsSLiteral = false;
            IsLLiteral = false;
            IsUnderscoreTMacro = false;
            _IsInterpolatedString = false;
            IsAttribute = false;
            QuoteCharacter = QuoteChar;
        }
        /// <summary>
        /// Reading or writing goes through the language's escape rules, using the current
        /// IsVerbatim flag, so changing that flag changes how EscapedText is read back.
        /// </summary>
        public string Text
        {
            get
            {
                var result = EscapeUtil.UnEscape(EscapedText, ProgrammingLanguage, IsVerbatim);
                return result;
            }
            set
            {
                EscapedText = EscapeUtil.Escape(value, ProgrammingLanguage, IsVerbatim);
            }
        }

        public ResourceString NamedResource
        {
            get
            {
                return _NamedResource;
            }
            set
            {
                _NamedResource = value;
                EscapedText = _NamedResource.Text;
            }
        }

        /// <summary>
        /// Replaces the whole outer span and its text at once; the inner position is left as it
        /// was.
        /// </summary>
        public void SetOuterPosStartEnd2(int PosStartLine, int PosStartChar, int PosEndLine, int PosEndChar, string Text)
        {
            this.OuterLine = PosStartLine;
            this.OuterChar = PosStartChar;
            this.OuterEndLine = PosEndLine;
            this.OuterEndChar = PosEndChar;
            OuterText = Text;
        }

        /// <summary>
        /// Only positions on the given line move, so an edit that adds characters on that line
        /// keeps later positions in line with the text; positions on other lines stay put.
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
            // ScriptPos and ScriptEnd are read here without a null check, so both must be set
            // before this is called.
            if (ScriptPos.Line == Line)
            {
                ScriptPos = ScriptPos.ShiftRight(Increment);
            }
            if (ScriptEnd.Line == Line)
            {
                ScriptEnd = ScriptEnd.ShiftRight(Increment);
            }
        }

        /// <summary>
        /// Builds the replacement text for the source. With a StringID of -1 it returns only the
        /// quoted literal. Otherwise it wraps the literal in the language's lookup call, for
        /// example ml_string(12, "abc") in Visual Basic.
        /// </summary>
        public string FabricateOuterString(enumProgrammingLanguage ProjectProgLang = enumProgrammingLanguage.clVisualBasic)
        {
            string result = null;
            string EscaledString = null;
            // Only the first matching prefix is used, in the order verbatim, S, L, then _T.
            if (IsVerbatim)
            {
                EscaledString = "@\"" + EscapedText + "\"";
            }
            else if (IsSLiteral)
            {
                EscaledString = "S\"" + EscapedText + "\"";
            }
            else if (IsLLiteral)
            {
                EscaledString = "L\"" + EscapedText + "\"";
            }
            else if (IsUnderscoreTMacro)
            {
                EscaledString = "_T(\"" + EscapedText + "\")";
            }
            else if (ProgrammingLanguage == enumProgrammingLanguage.clJavascript)
            {
                EscaledString = $"{QuoteCharacter}{EscapedText}{QuoteCharacter}";
            }
            else
            {
                EscaledString = "\"" + EscapedText + "\"";
            }
            // -1 is the value the constructor sets, meaning no ID has been assigned.
            if (StringID == -1)
            {
                result = EscaledString;
            }
            else
            {
                // Languages without a case here, such as VBScript, leave the result null when a
                // StringID is set.
                switch (ProgrammingLanguage)
                {
                    case enumProgrammingLanguage.clVisualBasic:
                        result = $"ml_string({StringID}, {EscaledString})";
                        break;
                    case enumProgrammingLanguage.clCSharp:
                        result = $"ml.ml_string({StringID}, {EscaledString})";
                        break;
                    case enumProgrammingLanguage.clCpp:
                        if (IsCppDefine)
                        {
                            result = "ML_STRING(" + CppDefineName + ", " + EscaledString + ")";
                        }
                        else
                        {
                            result = "ML_STRING(" + StringID.ToString() + ", " + EscaledString + ")";
                        }
                        break;
                    case enumProgrammingLanguage.clJavascript:
                        // JavaScript is emitted as a server tag that runs inside the page. The j1
                        // form is chosen for single-quoted strings and the j2 form for all others,
                        // and the C# version names its class in full.
                        if (ProjectProgLang == enumProgrammingLanguage.clCSharp)
                        {
                            if (QuoteCharacter == '\'')
                            {
                                result = $"<%=MultiLang.ml.ml_j1_string({StringID},\"{EscapedText}\")%>";
                            }
                            else
                            {
                                result = $"<%=MultiLang.ml.ml_j2_string({StringID},\"{EscapedText}\")%>";
                            }
                        }
                        else
                        {
                            if (QuoteCharacter == '\'')
                            {
                                result = $"<%=ml_j1_string({StringID},\"{EscapedText}\")%>";
                            }
                            else
                            {
                                result = $"<%=ml_j2_string({StringID},\"{EscapedText}\")%>";
                            }
                        }
                        break;



                }
            }
            return result;


        }

    }
}
