' Scans source text held in a MyCodeBuffer for string literals and localization calls in Visual
' Basic, C#, C++ and JavaScript, and records each one as a SourceStringInfo with an inner span
' (the text itself) and an outer span (the whole call or wrapper). Parse stores the buffer,
' attribute map, code info and project, prepares a clsNamedResources helper, and then hands
' control to one language scanner. Each scanner walks the buffer one token at a time, clears and
' refills the shared mSubStrings list, and at every end of line stamps that line's strings with
' hide flags read from MLHIDE-style comments. Plain literals go through NewBasicString, which also
' inspects the EnvDTE attribute enclosing the string to flag Display, validation and
' named-resource cases, or to drop the string. QuickSetHiddenAsync and
' QuickSetHiddenAspScriptAsync then add or remove the hide marker comment in the editor, relying
' on the hidden state, buffer line and comment position left behind by the most recent parse.
Imports EnvDTE80
Imports EnvDTE
Imports System.Text
Imports System.CodeDom
Imports System.Text.RegularExpressions
Imports Microsoft.VisualStudio.Shell.Interop
Imports System.Threading.Tasks
Imports System.Runtime.InteropServices
Imports System.ComponentModel.DataAnnotations
Imports MultiLangDteUtil
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangBase

Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports Wintellect.PowerCollections

''' <summary>
''' Keeps state from one Parse call for use by the following calls: the string list, the hide state
''' of the last line scanned and the position of the last comment found, which the QuickSetHidden
''' methods read afterwards.
''' </summary>
Friend Class clsSourceParser
	''' <summary>
	''' Buffer given to the most recent Parse; CheckOpeningBracket and CheckClosingBracket read from
	''' it, and QuickSetHiddenAsync uses its current line number as the line to edit.
	''' </summary>
	Private mCodeBuf As MyCodeBuffer
    ''' <summary>
    ''' Attributes keyed by line number; NewBasicString looks up the line a string starts on, and
    ''' when the map is Nothing the attribute checks are skipped entirely.
    ''' </summary>
    Private mAttributeMap As OrderedMultiDictionary(Of Integer, EnvDTE.CodeAttribute)
	''' <summary>
	''' Only ParseCs reads this, to find the class containing a line and that class's localizer
	''' names; when it is Nothing localizer lookups are skipped.
	''' </summary>
	Private mCodeInfo As clsFileCodeInfo = Nothing
	''' <summary>
	''' Result list, created once in the constructor and cleared at the start of each language scan,
	''' so the SubStrings and Item properties only show strings from the last parse.
	''' </summary>
	Private mSubStrings As List(Of SourceStringInfo) = Nothing
	Private mParserLanguage As enumProgrammingLanguage
	''' <summary>
	''' Index in mSubStrings of the first string found on the current line; IndexOnLine is Count
	''' minus this value, so with 3 strings from earlier lines the next two found on this line get
	''' indexes 0 and 1.
	''' </summary>
	Private mFirstSubStringOnLine As Integer
	''' <summary>
	''' Hide state of the last completed line, copied from the per-line flag at each end of line;
	''' the QuickSetHidden methods compare the requested state against it and return early when they
	''' match.
	''' </summary>
	Private mIsHidden As Boolean
	Private mHasComment As Boolean
	''' <summary>
	''' Line and column where the most recent line comment starts; the QuickSetHidden methods use
	''' them as the start of the range searched when removing the marker.
	''' </summary>
	Private mCommentStartLine As Integer
	Private mCommentStartChar As Integer
	''' <summary>
	''' The two prefixed forms must always match this value with a VB apostrophe or a C-style double
	''' slash in front; the MlHideString setter keeps all three in step.
	''' </summary>
	Private mMlHideString As String = "MLHIDE"
	Private mMlHideStringVB As String = "'MLHIDE"
	Private mMlHideStringC As String = "//MLHIDE"
	''' <summary>
	''' Net count of "(" minus ")" seen, changed both by the C++ scanner's own bracket branches and
	''' by CheckOpeningBracket/CheckClosingBracket; only ParseCpp resets it to zero.
	''' </summary>
	Private mBracketDepth As Integer
	Private mCurlyBracketDepth As Integer
	Private mMLProject As ProjectInfoEx = Nothing
    Private mFile As clsFile = Nothing
    ''' <summary>
    ''' Named-resource helper rebuilt or reloaded in every Parse; the C# and VB scanners add to its
    ''' AliasMap and UsingList as they meet using/Imports and namespace statements.
    ''' </summary>
    Private mNamedRes As clsNamedResources

	''' <summary>
	''' Creates the reusable string list once; the hide string is assigned through the property
	''' rather than the field so the VB and C-style marker forms are derived from it too.
	''' </summary>
	Public Sub New(ProgLanguage As enumProgrammingLanguage, HideString As String)
		mSubStrings = New List(Of SourceStringInfo)
		mParserLanguage = ProgLanguage
		MlHideString = HideString
	End Sub

	Public Property ParserLanguage() As enumProgrammingLanguage
		Get
			Return mParserLanguage
		End Get
		Set(ByVal value As enumProgrammingLanguage)
			mParserLanguage = value
		End Set
	End Property

	''' <summary>
	''' Indexes straight into the live string list, so an index outside 0 to Count-1 fails the same
	''' way the list itself does.
	''' </summary>
	Default Public ReadOnly Property Item(Index As Integer) As SourceStringInfo
		Get
			Return mSubStrings(Index)
		End Get
	End Property

	''' <summary>
	''' Exposes the live list rather than a copy; its content is replaced by the next Parse call.
	''' </summary>
	Public ReadOnly Property SubStrings() As List(Of SourceStringInfo)
		Get
			Return mSubStrings
		End Get
	End Property

    Public Property IsHidden() As Boolean
        Get
            Return mIsHidden
        End Get
        Set(ByVal value As Boolean)
            mIsHidden = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the hide word rebuilds both comment forms, e.g. "MYHIDE" yields "'MYHIDE" for VB and
    ''' "//MYHIDE" for C-style languages, which QuickSetHidden inserts and removes.
    ''' </summary>
    Public Property MlHideString() As String
		Get
			Return mMlHideString
		End Get
		Set(ByVal value As String)
			mMlHideString = value
			mMlHideStringVB = "'" & mMlHideString
			mMlHideStringC = "//" & mMlHideString
		End Set
	End Property

	''' <summary>
	''' Entry point: stores the inputs in fields so the helper methods and later QuickSetHidden
	''' calls can reach them, prepares named-resource lookup state, then runs the scanner for
	''' mParserLanguage and returns the number of strings found.
	''' </summary>
	Public Function Parse(CodeBuf As MyCodeBuffer, MLProject As ProjectInfoEx, cf As clsFile, FullScan As Boolean, Optional AttributeMap As OrderedMultiDictionary(Of Integer, CodeAttribute) = Nothing, Optional CodeInfo As clsFileCodeInfo = Nothing) As Integer
		mCodeBuf = CodeBuf
		mAttributeMap = AttributeMap
		mCodeInfo = CodeInfo
		mMLProject = MLProject

		Dim ReturnVal As Integer

		Dim bIsVB As Boolean = False

		' The flag given to clsNamedResources is True for both Visual Basic and C# and False for
		' C++, JavaScript and any other language.
		Select Case mParserLanguage
			Case enumProgrammingLanguage.clVisualBasic, enumProgrammingLanguage.clCSharp
				bIsVB = True
			Case Else

		End Select

		mFile = cf
		' Without a file object there is nowhere to keep alias and using lists between parses, so
		' a fresh helper is always built.
		If mFile Is Nothing Then
			mNamedRes = New clsNamedResources(MLProject, bIsVB)
		Else
			' A full scan, or a file lacking either list, builds a fresh helper and saves its
			' lists on the file; otherwise the lists saved earlier are handed back in, so aliases
			' and using entries gathered by a previous parse stay available when this parse does
			' not meet those statements.
			If FullScan OrElse mFile.AliasMap Is Nothing OrElse mFile.UsingList Is Nothing Then
				mNamedRes = New clsNamedResources(MLProject, bIsVB)

                mFile.AliasMap = mNamedRes.AliasMap
                mFile.UsingList = mNamedRes.UsingList
			Else
                mNamedRes = New clsNamedResources(MLProject.NamespaceResourceMap, mFile.AliasMap, mFile.UsingList)
			End If
		End If

		' Dispatch on the language; an unlisted language returns 0 without scanning and without
		' clearing the list left by an earlier parse.
		Select Case mParserLanguage
			Case MultiLangCommon.enumProgrammingLanguage.clVisualBasic
				ReturnVal = ParseVB(CodeBuf)
			Case MultiLangCommon.enumProgrammingLanguage.clCSharp
				ReturnVal = ParseCs(CodeBuf)
			Case MultiLangCommon.enumProgrammingLanguage.clCpp
				ReturnVal = ParseCpp(CodeBuf)
			Case MultiLangCommon.enumProgrammingLanguage.clJavascript
				ReturnVal = ParseJavascript(CodeBuf)
			Case Else
				ReturnVal = 0
		End Select

		Return ReturnVal
	End Function
    ''' <summary>
    ''' C++ scanner: collects ML_STRING/ML_STRINGID calls (with optional resource symbol lookup),
    ''' S/L-prefixed and _T-wrapped literals, plain literals and ((...)) hidden strings, while
    ''' skipping Debug.WriteLine lines, preprocessor lines and comments.
    ''' </summary>
    Private Function ParseCpp(CodeBuf As MyCodeBuffer) As Integer
        mSubStrings.Clear()
        mFirstSubStringOnLine = 0
        mIsHidden = False
        mHasComment = False
        mBracketDepth = 0
        mCurlyBracketDepth = 0
        Dim bIsHidden As Boolean = False
        Dim bIsHiddenBlock As Boolean = False
        Dim bLastIsHiddenBlock As Boolean = False

        ' Each pass records the start line, column and buffer offset of the token about to be
        ' read; these become the start of a string's outer span when the token turns out to be a
        ' call or wrapper.
        While CodeBuf.EOF = False
            Dim lStartLine As Integer = CodeBuf.LineNumber
            Dim lStartChar As Integer = CodeBuf.LineOffset
            Dim lStartPos As Integer = CodeBuf.BufferOffset

            Dim c As Char = CodeBuf.Peek()

            If Char.IsWhiteSpace(c) Then
                CodeBuf.SkipWhiteSpace()
            ElseIf Char.IsLetterOrDigit(c) Then
                ' Keywords are only tried at the start of a word, so an identifier such as
                ' MY_ML_STRING is not mistaken for ML_STRING when the scan reaches its inner
                ' characters.
                If CodeBuf.LineOffset = 0 OrElse Not Char.IsLetterOrDigit(CodeBuf.Prev()) Then
                    ' Everything after Debug.WriteLine on the line is skipped, so literals in
                    ' debug output are never collected.
                    If CodeBuf.CheckFunctionName("Debug.WriteLine") Then
                        CodeBuf.GotoEndOfLine()
                    ElseIf CodeBuf.CheckFunctionName("ML_STRING") OrElse CodeBuf.CheckFunctionName("ML_STRINGID") Then
                        Dim StringID As Integer = -1
                        Dim strSymbol As String = Nothing

                        If CheckOpeningBracket() Then
                            CodeBuf.SkipWhiteSpace()

                            ' Read string ID Expression
                            StringID = CodeBuf.ExtractInteger()
                            ' ExtractInteger gives -1 when no number is present; the ID is then
                            ' read as a symbol and resolved through the project's resource header
                            ' symbols, staying -1 when the symbol is unknown.
                            If StringID = -1 Then
                                If mMLProject.ResourceHSymbols IsNot Nothing Then
                                    strSymbol = CodeBuf.ExtractAlphaNumericToken()
                                    Dim ival As Integer
                                    If mMLProject.ResourceHSymbols.TryGetValue(strSymbol, ival) Then
                                        StringID = ival
                                    End If
                                End If
                            End If


                            CodeBuf.SkipWhiteSpace()
                            ' Without the comma nothing is recorded and scanning simply continues
                            ' from the current buffer position.
                            If CodeBuf.CheckNextChar(",") Then
                                CodeBuf.SkipWhiteSpace()
                                ' Both prefix checks consume the letter on a match, mirroring how
                                ' CheckNextChar consumes the quote before ExtractCString below.
                                Dim bIsSLiteral As Boolean = CodeBuf.CheckNextChar("S"c)
                                Dim bIsLLiteral As Boolean = CodeBuf.CheckNextChar("L"c)
                                ' A _T macro around the text adds its own bracket pair, which is
                                ' opened here and closed before the ML_STRING bracket is checked.
                                Dim bIsUnderscoreTMacro As Boolean = CodeBuf.CheckFunctionName("_T")

                                If bIsUnderscoreTMacro Then
                                    CheckOpeningBracket()
                                    CodeBuf.SkipWhiteSpace()
                                End If

                                If CodeBuf.CheckNextChar(""""c) Then
                                    Dim strText As String = CodeBuf.ExtractCString()
                                    Dim bTranslatable As Boolean = True

                                    CodeBuf.SkipWhiteSpace()
                                    If bIsUnderscoreTMacro Then
                                        CheckClosingBracket()
                                        CodeBuf.SkipWhiteSpace()
                                    End If

                                    ' When the project string table already holds this ID with
                                    ' text in the original language tag, that text replaces the
                                    ' source text and the string is marked not translatable, e.g.
                                    ' ID 105 with a stored original entry reports the stored text
                                    ' instead of the literal.
                                    If CheckClosingBracket() Then
                                        If mMLProject.StringTable IsNot Nothing AndAlso mMLProject.StringTable.ContainsKey(StringID) AndAlso mMLProject.StringTable()(StringID).Translations.ContainsKey(mMLProject.OriginalIetfTag) Then
                                            strText = mMLProject.StringTable()(StringID).Translations(mMLProject.OriginalIetfTag)
                                            bTranslatable = False
                                        End If

                                        ' The outer span runs from the start of the ML_STRING name
                                        ' to just after its closing bracket, while the inner span
                                        ' comes from the buffer's record of the last extracted
                                        ' literal.
                                        Dim strSubstringBeg = CodeBuf.GetSubString(lStartPos)
                                        Dim newStr = New SourceStringInfo(strText, bTranslatable, CodeBuf.StringStartLine, CodeBuf.StringStartChar, CodeBuf.StringEndLine, CodeBuf.StringEndChar, mParserLanguage, bIsVerbatim:=False, quoteChar:=""""c)
                                        newStr.StringID = StringID
                                        newStr.IsSLiteral = bIsSLiteral
                                        newStr.IsLLiteral = bIsLLiteral
                                        newStr.IsUnderscoreTMacro = bIsUnderscoreTMacro
                                        newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)
                                        newStr.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
                                        ' C++ strings do not track multi-line statements; start
                                        ' and end of statement are both the line where the call
                                        ' ends.
                                        newStr.StartOfStatement = CodeBuf.LineNumber
                                        newStr.EndOfStatement = CodeBuf.LineNumber

                                        If strSymbol.IsNullOrWhiteSpace Then
                                            ' We have a quoted number, maybe it is an appended symbol

                                            ' Now let's see if it is maybe an appended symbol
                                            Dim strAppendSymbol As String = mMLProject.UnmanagedResourcePrefix

                                            ' Reverse lookup when the ID was written as a number:
                                            ' with prefix "IDS_" and a symbol IDS_HELLO = 105,
                                            ' ML_STRING(105, "Hi") is given IDS_HELLO as its
                                            ' define name; the first matching symbol wins.
                                            If strAppendSymbol.HasRealContent AndAlso mMLProject.ResourceHSymbols IsNot Nothing Then
                                                ' We have to check against resource identifier symbols from .h file
                                                strSymbol = mMLProject.ResourceHSymbols.FirstOrDefault(Function(x) x.Value = StringID AndAlso x.Key.StartsWith(strAppendSymbol)).Key
                                            End If
                                        End If

                                        ' A symbol from either the direct read or the reverse
                                        ' lookup marks the string as tied to a C++ #define.
                                        If strSymbol.HasRealContent Then
                                            ' Yes, it is a MFC string
                                            newStr.IsCppDefine = True
                                            newStr.CppDefineName = strSymbol

                                        End If
                                        mSubStrings.Add(newStr)
                                    End If
                                End If
                            End If

                        End If
                    ElseIf CodeBuf.CheckFunctionName("extern") Then
                        ' Consuming the "C" after extern keeps the language-linkage literal from
                        ' being collected as a translatable string.
                        If CodeBuf.CheckString("""C""") Then
                            CodeBuf.SkipWhiteSpace()
                        End If
                    ElseIf c = "S"c OrElse c = "L"c Then
                        ' A "wide" string?
                        Dim CText As String = CodeBuf.GetText(2)
                        ' Two characters are peeked so that only S or L immediately followed by a
                        ' quote counts as a prefixed literal; otherwise the whole identifier
                        ' starting with S or L is skipped.
                        If CText = "S""" OrElse CText = "L""" Then
                            ' yes: Skip beginning:
                            CodeBuf.SkipN(2)

                            Dim strText As String = CodeBuf.ExtractCString()

                            ' Empty literals are never recorded, so S"" or L"" leaves no entry.
                            If Not String.IsNullOrEmpty(strText) Then
                                Dim strSubstringBeg As String = CodeBuf.GetSubString(lStartPos)

                                Dim newStr = New SourceStringInfo(strText, True, CodeBuf.StringStartLine, CodeBuf.StringStartChar, CodeBuf.StringEndLine, CodeBuf.StringEndChar, mParserLanguage, bIsVerbatim:=False, quoteChar:=""""c)
                                ' Wide char string
                                If CText = "S""" Then
                                    newStr.IsSLiteral = True
                                Else
                                    newStr.IsLLiteral = True
                                End If
                                newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)
                                newStr.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
                                newStr.StartOfStatement = CodeBuf.LineNumber
                                newStr.EndOfStatement = CodeBuf.LineNumber

                                mSubStrings.Add(newStr)
                            End If
                        Else
                            CodeBuf.SkipAlNum()
                            CodeBuf.SkipWhiteSpace()
                        End If
                    Else
                        CodeBuf.SkipAlNum()
                        CodeBuf.SkipWhiteSpace()
                    End If
                Else
                    CodeBuf.SkipAlNum()
                    CodeBuf.SkipWhiteSpace()
                End If
            ElseIf c = """"c Then
                ' The opening quote is consumed here before ExtractCString, whereas the call
                ' branches consume it via CheckNextChar.
                CodeBuf.Skip()                                                  ' Skip this character

                Dim strText As String = CodeBuf.ExtractCString()

                NewBasicString(strText, CodeBuf, """"c)
            ElseIf c = "'"c Then
                ' ' could be a Single quoted C++ character.  Because it's a start of string literal we have to handle this one.

                ' Following checks if there is a valid Apostroph-Literal  ( "',  "'\",  "'\\',  "'\\\",  "'\\\\'" etc.)
                If CodeBuf.CheckString("'\""'") OrElse CodeBuf.CheckString("'""'") Then

                Else
                    ' Only character literals containing a double quote are consumed whole, so
                    ' that quote cannot start a bogus string; for any other apostrophe only the
                    ' apostrophe is skipped and the characters after it are scanned normally.
                    CodeBuf.Skip()
                End If

            ElseIf c = "#"c Then
                ' pre-processor directives must be ignored or skipped
                CodeBuf.GotoEndOfLine()

            ElseIf c = "/"c Then
                ' Two characters are compared so a lone slash, such as division, is skipped as a
                ' single character.
                Dim strTwoChar = CodeBuf.GetText(2)
                If strTwoChar = "//" Then
                    ' The returned index picks the marker found on the comment line; with the
                    ' default hide word both block markers begin with it, so the block markers sit
                    ' first in the array.
                    Select Case CodeBuf.IsOneOfTheseStringsOnLine(New String() {"MLHIDEON", "MLHIDEOFF", mMlHideString})
                        ' MLHIDEON sets both flags, so the marker's own line and all following
                        ' lines are hidden as a block until MLHIDEOFF.
                        Case 0
                            ' MLHIDEON
                            bLastIsHiddenBlock = True
                            bIsHiddenBlock = True

                        Case 1
                            ' MLHIDEOFF
                            bLastIsHiddenBlock = False

                        Case 2
                            ' MLHIDE
                            bIsHidden = True
                        ' A comment without any marker clears the line flag, so a later comment on
                        ' the same line overrides an earlier marker.
                        Case Else
                            bIsHidden = False
                    End Select

                    ' The comment start is remembered for QuickSetHidden, which removes an
                    ' existing marker starting from this position.
                    mHasComment = True
                    mCommentStartLine = CodeBuf.LineNumber
                    mCommentStartChar = CodeBuf.LineOffset

                    CodeBuf.GotoEndOfLine()
                ElseIf strTwoChar = "/*" Then
                    ' Block comments are skipped to their closing marker, so literals inside them
                    ' are never collected and markers inside them are not read.
                    CodeBuf.GotoEndOfComment("*/")
                Else
                    CodeBuf.Skip()
                    CodeBuf.SkipWhiteSpace()
                End If
            ElseIf c = "_"c Then
                ' A standalone _T("text") is recorded with its outer span covering the macro name
                ' and both brackets; empty text or a missing closing bracket records nothing.
                If CodeBuf.CheckFunctionName("_T") Then
                    If CheckOpeningBracket() Then
                        CodeBuf.SkipWhiteSpace()
                        If CodeBuf.CheckNextChar(""""c) Then
                            Dim strText As String = CodeBuf.ExtractCString()
                            CodeBuf.SkipWhiteSpace()
                            If CheckClosingBracket() AndAlso Not String.IsNullOrEmpty(strText) Then
                                Dim strSubstringBeg As String = CodeBuf.GetSubString(lStartPos)
                                Dim newStr = New SourceStringInfo(strText, True, CodeBuf.StringStartLine, CodeBuf.StringStartChar, CodeBuf.StringEndLine, CodeBuf.StringEndChar, mParserLanguage, bIsVerbatim:=False, quoteChar:=""""c)
                                newStr.IsUnderscoreTMacro = True
                                newStr.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
                                newStr.StartOfStatement = CodeBuf.LineNumber
                                newStr.EndOfStatement = CodeBuf.LineNumber

                                newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)

                                mSubStrings.Add(newStr)
                            End If
                        End If
                    End If
                Else
                    CodeBuf.Skip()
                    CodeBuf.SkipWhiteSpace()
                End If
            ElseIf c = ")"c Then
                ' Closing round brackets outside the call branches adjust the depth directly
                ' rather than through CheckClosingBracket.
                mBracketDepth -= 1
                CodeBuf.Skip()
            ElseIf c = "{"c Then
                mCurlyBracketDepth += 1
                CodeBuf.Skip()
            ElseIf c = "}"c Then
                mCurlyBracketDepth -= 1
                CodeBuf.Skip()
            ElseIf c = "("c Then
                ' The position is saved before trying the ((...)) hidden-string form, because a
                ' failed attempt must rewind and rescan these characters.
                CodeBuf.StorePosition()
                If CodeBuf.CheckString("((") Then
                    ' A possible recursive ml_string
                    Dim basicStr As SourceStringInfo = Nothing
                    ' The inner literal's outer span starts after the two brackets; if the closing
                    ' )) is found it is widened below to include them.
                    Dim lStartHidden As Integer = CodeBuf.LineNumber
                    Dim lStartCharHidden As Integer = CodeBuf.LineOffset
                    Dim lStartPosHidden As Integer = CodeBuf.BufferOffset

                    CodeBuf.SkipWhiteSpace()
                    ' The inner literal can be a plain literal, an S/L-prefixed literal or a
                    ' _T(...) wrapped literal; the plain case goes through NewBasicString and so
                    ' also gets the attribute checks.
                    If CodeBuf.CheckNextChar(""""c) Then
                        Dim strText As String = CodeBuf.ExtractCString()
                        basicStr = NewBasicString(strText, CodeBuf)

                    ElseIf CodeBuf.Peek = "S"c OrElse CodeBuf.Peek = "L"c Then
                        ' A "wide" string?
                        Dim CText As String = CodeBuf.GetText(2)
                        If CText = "S""" OrElse CText = "L""" Then
                            ' yes: Skip beginning:
                            CodeBuf.SkipN(2)

                            Dim strText As String = CodeBuf.ExtractCString()

                            If Not String.IsNullOrEmpty(strText) Then
                                Dim strSubstringBeg As String = CodeBuf.GetSubString(lStartPosHidden)

                                basicStr = New SourceStringInfo(strText, True, CodeBuf.StringStartLine, CodeBuf.StringStartChar, CodeBuf.StringEndLine, CodeBuf.StringEndChar, mParserLanguage, bIsVerbatim:=False, quoteChar:=""""c)
                                ' Wide char string
                                If CText = "S""" Then
                                    basicStr.IsSLiteral = True
                                Else
                                    basicStr.IsLLiteral = True
                                End If
                                basicStr.SetOuterPosStartEnd2(lStartHidden, lStartCharHidden, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)
                                basicStr.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
                                basicStr.StartOfStatement = CodeBuf.LineNumber
                                basicStr.EndOfStatement = CodeBuf.LineNumber

                                mSubStrings.Add(basicStr)
                            End If
                        Else
                            CodeBuf.SkipAlNum()
                            CodeBuf.SkipWhiteSpace()
                        End If
                    ElseIf CodeBuf.CheckFunctionName("_T") Then
                        ' Same _T handling as the standalone branch, except the outer span begins
                        ' after the two opening brackets.
                        If CheckOpeningBracket() Then
                            CodeBuf.SkipWhiteSpace()
                            If CodeBuf.CheckNextChar(""""c) Then
                                Dim strText As String = CodeBuf.ExtractCString()
                                CodeBuf.SkipWhiteSpace()
                                If CheckClosingBracket() AndAlso Not String.IsNullOrEmpty(strText) Then
                                    Dim strSubstringBeg As String = CodeBuf.GetSubString(lStartPosHidden)
                                    basicStr = New SourceStringInfo(strText, True, CodeBuf.StringStartLine, CodeBuf.StringStartChar, CodeBuf.StringEndLine, CodeBuf.StringEndChar, mParserLanguage, bIsVerbatim:=False, quoteChar:=""""c)
                                    basicStr.IsUnderscoreTMacro = True
                                    basicStr.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
                                    basicStr.StartOfStatement = CodeBuf.LineNumber
                                    basicStr.EndOfStatement = CodeBuf.LineNumber

                                    basicStr.SetOuterPosStartEnd2(lStartHidden, lStartCharHidden, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)

                                    mSubStrings.Add(basicStr)
                                End If
                            End If
                        End If
                    End If
                    CodeBuf.SkipWhiteSpace()

                    ' Only when the literal is followed by )) does it become a hidden string, with
                    ' its outer span widened to run from the first ( to the last ).
                    If CodeBuf.CheckString("))") Then
                        ' A hidden string!
                        If basicStr IsNot Nothing Then
                            basicStr.IsHiddenString = True
                            Dim strSubstringEnd As String = CodeBuf.GetSubString(lStartPos)
                            basicStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringEnd)
                        End If
                    Else
                        ' Otherwise any string already added is removed and the buffer rewinds to
                        ' the first (, which is then counted as one ordinary bracket; the literal
                        ' is met again on the next passes and recorded as a normal string, so it
                        ' is never listed twice.
                        If basicStr IsNot Nothing Then
                            mSubStrings.Remove(basicStr)
                        End If
                        CodeBuf.RestorePosition()
                        mBracketDepth += 1
                        CodeBuf.Skip()
                    End If
                Else
                    mBracketDepth += 1
                    CodeBuf.Skip()
                End If
            Else
                ' Any other character is skipped together with following whitespace.
                CodeBuf.Skip()
                CodeBuf.SkipWhiteSpace()

            End If

            ' At each end of line, every string found since mFirstSubStringOnLine receives this
            ' line's hide flags; the line flag then resets, the block flag takes the carried
            ' value, and the next string starts a new line index.
            If CodeBuf.EOL Then
                For Index As Integer = mFirstSubStringOnLine To mSubStrings.Count - 1
                    mSubStrings(Index).IsHiddenLine = bIsHidden
                    mSubStrings(Index).IsHiddenBlock = bIsHiddenBlock
                Next
                CodeBuf.Skip()
                ' The hide state of the line just closed is kept in mIsHidden; after the loop it
                ' holds the last line's state, which the QuickSetHidden methods compare against.
                mIsHidden = bIsHidden
                bIsHidden = False
                bIsHiddenBlock = bLastIsHiddenBlock
                mFirstSubStringOnLine = mSubStrings.Count
            End If
        End While
        Return mSubStrings.Count
    End Function

    ''' <summary>
    ''' C# scanner: like the C++ one, plus ml.ml_string and ml.GetString calls, using aliases and
    ''' namespaces for named-resource lookup, identifiers that resolve to named resources, ASP.NET
    ''' Core localizer indexers, verbatim and interpolated literals, and ((...)) hidden strings.
    ''' </summary>
    Private Function ParseCs(CodeBuf As MyCodeBuffer) As Integer
        mSubStrings.Clear()
        mFirstSubStringOnLine = 0
        mIsHidden = False
        mHasComment = False
        Dim bIsHidden As Boolean = False
        Dim bIsHiddenBlock As Boolean = False
        Dim bLastIsHiddenBlock As Boolean = False
        ' Line where the current statement began; every string found before the next end of line
        ' is stamped with it, and it moves to the next line at each end of line.
        Dim lStartOfStatement As Integer = CodeBuf.LineNumber

        While CodeBuf.EOF = False
            Dim lStartLine As Integer = CodeBuf.LineNumber
            Dim lStartChar As Integer = CodeBuf.LineOffset
            Dim lStartPos As Integer = CodeBuf.BufferOffset

            Dim c As Char = CodeBuf.Peek()

            If Char.IsWhiteSpace(c) Then
                CodeBuf.SkipWhiteSpace()
            ElseIf modGlobal.IsLetterOrDigitOrUnderscore(c) Then
                ' Underscore counts as a word character here, unlike the C++ scanner, so
                ' identifiers containing underscores are treated as one word.
                If CodeBuf.LineOffset = 0 OrElse Not modGlobal.IsLetterOrDigitOrUnderscore(CodeBuf.Prev()) Then
                    If CodeBuf.CheckFunctionName("Debug.WriteLine") Then
                        CodeBuf.GotoEndOfLine()
                    ElseIf CodeBuf.CheckFunctionName("ml.ml_string") Then
                        Dim StringID = -1

                        If CheckOpeningBracket() Then
                            CodeBuf.SkipWhiteSpace()

                            ' Read string ID Expression
                            StringID = CodeBuf.ExtractInteger()

                            CodeBuf.SkipWhiteSpace()
                            If CodeBuf.CheckNextChar(","c) Then
                                CodeBuf.SkipWhiteSpace()
                                Dim IsVerbatim = CodeBuf.CheckNextChar("@"c)

                                If CodeBuf.CheckNextChar(""""c) Then
                                    Dim strText As String
                                    If IsVerbatim Then
                                        strText = CodeBuf.ExtractVerbatimString()
                                    Else
                                        strText = CodeBuf.ExtractCString()
                                    End If

                                    CodeBuf.SkipWhiteSpace()
                                    If CheckClosingBracket() Then
                                        Dim strSubstringBeg = CodeBuf.GetSubString(lStartPos)
                                        Dim newStr = New SourceStringInfo(strText, True, CodeBuf.StringStartLine, CodeBuf.StringStartChar, CodeBuf.StringEndLine, CodeBuf.StringEndChar, mParserLanguage, IsVerbatim, """"c)
                                        newStr.StringID = StringID
                                        newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)
                                        newStr.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
                                        newStr.StartOfStatement = lStartOfStatement
                                        newStr.EndOfStatement = lStartOfStatement
                                        mSubStrings.Add(newStr)
                                    End If
                                End If
                            End If
                        End If
                    ElseIf CodeBuf.CheckFunctionName("ml.GetString") Then
                        If CheckOpeningBracket() Then
                            CodeBuf.SkipWhiteSpace()
                            If CodeBuf.CheckNextChar(""""c) Then
                                Dim strSuffix = CodeBuf.ExtractCString()
                                ' Slashes in the resource path become dots, e.g. "Errors/NotFound"
                                ' is looked up as "Errors.NotFound" in the map stored under the
                                ' ":strings" key.
                                strSuffix = strSuffix.Replace("/"c, "."c)

                                CodeBuf.SkipWhiteSpace()
                                ' A string is recorded only when the call closes, the ":strings"
                                ' map exists and it holds the converted name; otherwise the call
                                ' is passed over.
                                If CheckClosingBracket() AndAlso mNamedRes.NamespaceResMap.ContainsKey(":strings") Then
                                    Dim sm = mNamedRes.NamespaceResMap(":strings")
                                    If sm.ContainsKey(strSuffix) Then
                                        Dim rs = sm(strSuffix)

                                        Log("Detected {0} = ""{1}""", strSuffix, rs.Text)
                                        Dim strSubstringBeg = CodeBuf.GetSubString(lStartPos)
                                        ' The text comes from the resource, not the source, so the
                                        ' inner span is a zero-length point at the start of the
                                        ' call while the outer span covers the whole call.
                                        Dim newStr = New SourceStringInfo(rs.Text, True, lStartLine, lStartChar, lStartLine, lStartChar, mParserLanguage, False, """"c)
                                        newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)
                                        newStr.IsNamedResource = True
                                        newStr.NamedResource = rs
                                        newStr.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
                                        newStr.StartOfStatement = lStartOfStatement
                                        newStr.EndOfStatement = lStartOfStatement
                                        mSubStrings.Add(newStr)
                                    End If
                                End If
                            End If
                        End If
                    ElseIf CodeBuf.CheckFunctionName("using") Then
                        ' See if it is a "using" statement
                        Dim strAlias As String = Nothing
                        Dim strSuffix As String = Nothing
                        Dim strPrefix As String = Nothing
                        strAlias = CodeBuf.ExtractAlphaNumericDotToken()
                        CodeBuf.SkipWhiteSpace()
                        ' With "=" this is an alias: "using R = MyApp.Resources;" registers R only
                        ' if some resource namespace equals MyApp.Resources or begins with
                        ' "MyApp.Resources."; the trailing dot keeps a namespace such as
                        ' MyApp.ResourcesOld from matching.
                        If CodeBuf.CheckNextChar("="c) Then

                            ' We assume this is an alias
                            CodeBuf.SkipWhiteSpace()
                            strSuffix = CodeBuf.ExtractAlphaNumericDotToken()
                            ' Postfix it to "." in order to match a complete namespace name
                            strPrefix = strSuffix & "."

                            ' Search for a matching namespace in the resource map
                            For Each s In mNamedRes.NamespaceResMap.Keys
                                If s = strSuffix OrElse s.StartsWith(strPrefix) Then
                                    ' Found!
                                    mNamedRes.AliasMap.Add(strAlias, strSuffix)
                                    ' Leaving the loop at the first matching namespace adds the
                                    ' alias at most once per statement.
                                    GoTo NeverMind
                                End If
                            Next
NeverMind:
                        Else
                            ' Postfix it to "." in order to match a complete namespace name
                            strPrefix = strAlias & "."

                            ' Search for a matching namespace in the resource map
                            For Each s In mNamedRes.NamespaceResMap.Keys
                                ' A plain using is added to the using list only when some resource
                                ' namespace equals it or lies beneath it, so unrelated usings
                                ' never reach named-resource lookup.
                                If s = strAlias OrElse s.StartsWith(strPrefix) Then
                                    mNamedRes.UsingList.Add(strAlias)
                                    GoTo AllDone
                                End If
                            Next

AllDone:
                        End If

                    ElseIf CodeBuf.CheckFunctionName("namespace") Then
                        ' Read namespace name and put it in the using list
                        mNamedRes.UsingList.Add(CodeBuf.ExtractAlphaNumericDotToken())
                    Else
                        ' Any other identifier may name a resource; CheckForNamedResource is
                        ' handed the buffer too, and the outer span ends wherever the buffer
                        ' stands after that lookup.
                        Dim strID As String = CodeBuf.ExtractAlphaNumericToken()

                        ' Is it possibly a named resource?

                        Dim rsrcString = mNamedRes.CheckForNamedResource(strID, CodeBuf)
                        If rsrcString IsNot Nothing Then
                            ' Yes it is!
                            Dim strSubstringBeg = CodeBuf.GetSubString(lStartPos)

                            Dim newStr = New SourceStringInfo(rsrcString.Text, True, lStartLine, lStartChar, lStartLine, lStartChar, mParserLanguage, False, """"c)
                            newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)
                            newStr.IsNamedResource = True
                            newStr.NamedResource = rsrcString
                            newStr.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
                            newStr.StartOfStatement = lStartOfStatement
                            newStr.EndOfStatement = lStartOfStatement
                            mSubStrings.Add(newStr)
                        End If

                        ' Localizer detection runs for every identifier in ASP.NET Core projects,
                        ' independent of whether a named resource was found just before.
                        If mMLProject.AspNetCore Then
                            ' Check for localizer calls
                            If mCodeInfo IsNot Nothing Then
                                ' The identifier must be one of the localizer names of the class
                                ' containing this line, and must be followed by ["key"]; e.g.
                                ' localizer["Hello"] looks up "Hello" in the class's resource set.
                                Dim cm = mCodeInfo.GetClass(lStartLine)
                                If cm IsNot Nothing AndAlso cm.Localizers.Contains(strID) Then
                                    CodeBuf.SkipWhiteSpace()
                                    If CodeBuf.CheckNextChar("["c) Then
                                        CodeBuf.SkipWhiteSpace()
                                        If CodeBuf.CheckNextChar(""""c) Then
                                            Dim Key = CodeBuf.ExtractCString()
                                            CodeBuf.SkipWhiteSpace()
                                            ' The closing square bracket is consumed when present,
                                            ' but a string is recorded either way.
                                            CodeBuf.CheckNextChar("]"c)

                                            cm.CheckOpenResourceSet(mMLProject)
                                            Dim strText = cm.GetStringFromResourceSet(Key)

                                            ' When the resource set has no entry for the key, the
                                            ' key text itself is used as the string.
                                            If strText Is Nothing Then
                                                strText = Key
                                            End If

                                            Dim strSubstringBeg = CodeBuf.GetSubString(lStartPos)

                                            Dim newStr = New SourceStringInfo(strText, True, CodeBuf.StringStartLine, CodeBuf.StringStartChar, CodeBuf.StringEndLine, CodeBuf.StringEndChar, mParserLanguage, False, """"c)
                                            newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)
                                            newStr.IsLocalizer = True
                                            newStr.LocalizerKey = Key
                                            newStr.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
                                            newStr.StartOfStatement = lStartOfStatement
                                            newStr.EndOfStatement = lStartOfStatement
                                            mSubStrings.Add(newStr)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        CodeBuf.SkipWhiteSpace()
                    End If
                Else
                    CodeBuf.SkipAlNum()
                    CodeBuf.SkipWhiteSpace()
                End If
            ElseIf c = """"c Then
                CodeBuf.Skip()                                                  ' Skip this character

                Dim strText As String = CodeBuf.ExtractCString()

                NewBasicString(strText, CodeBuf)
            ElseIf c = "'"c Then
                ' ' could be a Single quoted C++ character.  Because it's a start of string literal we have to handle this one.

                ' Following checks if there is a valid Apostroph-Literal  ( "',  "'\",  "'\\',  "'\\\",  "'\\\\'" etc.)
                If CodeBuf.CheckString("'\""'") OrElse CodeBuf.CheckString("'""'") Then

                Else
                    ' Same character-literal rule as the C++ scanner: only a quote-containing
                    ' literal is consumed whole.
                    CodeBuf.Skip()
                End If

            ElseIf c = "@"c Then
                ' @" starts a verbatim literal; an empty one records nothing, and a lone @ is
                ' skipped as one character.
                If CodeBuf.CheckString("@""") Then
                    ' Is this a Verbatim string?

                    Dim strText As String = CodeBuf.ExtractVerbatimString()

                    If Not String.IsNullOrEmpty(strText) Then
                        Dim strSubstringBeg As String = CodeBuf.GetSubString(lStartPos)
                        Dim newStr = New SourceStringInfo(strText, True, CodeBuf.StringStartLine, CodeBuf.StringStartChar, CodeBuf.StringEndLine, CodeBuf.StringEndChar, mParserLanguage, True, """"c)
                        newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)
                        newStr.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
                        newStr.StartOfStatement = lStartOfStatement
                        newStr.EndOfStatement = lStartOfStatement
                        mSubStrings.Add(newStr)
                    End If
                Else
                    CodeBuf.Skip()
                End If
            ElseIf c = "$"c Then
                ' Is it an interpolated string?

                If CodeBuf.CheckString("$""") Then
                    ' yes: Extract the string
                    Dim strText As String = CodeBuf.ExtractCString()

                    ' $" starts an interpolated literal extracted like a normal one;
                    ' NewBasicString can return Nothing (empty text or a dropped attribute
                    ' argument), hence the check before flagging it.
                    Dim newStr = NewBasicString(strText, CodeBuf)
                    If newStr IsNot Nothing Then
                        newStr.IsInterpolatedString = True
                    End If
                Else
                    CodeBuf.Skip()
                End If
            ElseIf c = "#"c Then
                ' pre-processor directives must be ignored or skipped
                CodeBuf.GotoEndOfLine()

            ElseIf c = "/"c Then
                Dim strTwoChar = CodeBuf.GetText(2)
                If strTwoChar = "//" Then
                    Select Case CodeBuf.IsOneOfTheseStringsOnLine(New String() {"MLHIDEON", "MLHIDEOFF", mMlHideString})
                        Case 0
                            ' MLHIDEON
                            bLastIsHiddenBlock = True
                            bIsHiddenBlock = True

                        Case 1
                            ' MLHIDEOFF
                            bLastIsHiddenBlock = False

                        Case 2
                            ' MLHIDE
                            bIsHidden = True
                        Case Else
                            bIsHidden = False
                    End Select

                    mHasComment = True
                    mCommentStartLine = CodeBuf.LineNumber
                    mCommentStartChar = CodeBuf.LineOffset

                    CodeBuf.GotoEndOfLine()
                ElseIf strTwoChar = "/*" Then
                    CodeBuf.GotoEndOfComment("*/")
                Else
                    CodeBuf.Skip()
                    CodeBuf.SkipWhiteSpace()
                End If
            ElseIf c = "("c Then
                ' ((" begins a hidden string; NewBasicString has already added it, so when the
                ' closing )) is missing it simply stays in the list as an ordinary string.
                If CodeBuf.CheckString("((""") Then
                    Dim strText As String = CodeBuf.ExtractCString()
                    Dim newStr = NewBasicString(strText, CodeBuf)
                    If CodeBuf.CheckString("))") AndAlso newStr IsNot Nothing Then
                        newStr.IsHiddenString = True

                        Dim strSubstringEnd As String = CodeBuf.GetSubString(lStartPos)
                        newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringEnd)
                    End If
                ElseIf CodeBuf.CheckString("((@""") Then
                    ' ((@" is the verbatim form of the hidden string; it is added directly,
                    ' without the attribute checks of NewBasicString, and widened to a hidden
                    ' string only if )) follows.
                    Dim strText As String = CodeBuf.ExtractVerbatimString()
                    If Not String.IsNullOrEmpty(strText) Then
                        Dim strSubstringBeg As String = CodeBuf.GetSubString(lStartPos)
                        Dim newStr = New SourceStringInfo(strText, True, CodeBuf.StringStartLine, CodeBuf.StringStartChar, CodeBuf.StringEndLine, CodeBuf.StringEndChar, mParserLanguage, True, """"c)
                        newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)
                        newStr.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
                        newStr.StartOfStatement = lStartOfStatement
                        newStr.EndOfStatement = lStartOfStatement
                        mSubStrings.Add(newStr)

                        If CodeBuf.CheckString("))") AndAlso newStr IsNot Nothing Then
                            newStr.IsHiddenString = True

                            Dim strSubstringEnd As String = CodeBuf.GetSubString(lStartPos)
                            newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringEnd)
                        End If
                    End If
                Else
                    CodeBuf.Skip()
                End If
            Else
                CodeBuf.Skip()
                CodeBuf.SkipWhiteSpace()
            End If

            ' In C# each end of line closes the statement: all strings found since the last end of
            ' line get this line's hide flags and this line as their end of statement.
            If CodeBuf.EOL Then
                For Index As Integer = mFirstSubStringOnLine To mSubStrings.Count - 1
                    mSubStrings(Index).IsHiddenLine = bIsHidden
                    mSubStrings(Index).IsHiddenBlock = bIsHiddenBlock
                    mSubStrings(Index).StartOfStatement = lStartOfStatement
                    mSubStrings(Index).EndOfStatement = CodeBuf.LineNumber
                Next
                CodeBuf.Skip()
                mIsHidden = bIsHidden
                bIsHidden = False
                bIsHiddenBlock = bLastIsHiddenBlock
                mFirstSubStringOnLine = mSubStrings.Count
                ' Read after Skip has moved past the line break, so the next statement starts on
                ' the following line.
                lStartOfStatement = CodeBuf.LineNumber
            End If
        End While
        Return mSubStrings.Count
    End Function

    ''' <summary>
    ''' Visual Basic scanner: collects ml_string and ml.GetString calls, Imports and namespace
    ''' statements, named-resource identifiers, plain and interpolated literals and ((...)) hidden
    ''' strings, and stamps hide flags only at the end of a whole statement.
    ''' </summary>
    Private Function ParseVB(CodeBuf As MyCodeBuffer) As Integer
		mSubStrings.Clear()
		mFirstSubStringOnLine = 0
		mIsHidden = False
		mHasComment = False
		Dim bIsHidden As Boolean = False
		Dim bIsHiddenBlock As Boolean = False
		Dim bLastIsHiddenBlock As Boolean = False
		' First line of the current logical statement; it moves on only at an end of line that
		' EOLVB also accepts, so strings on continued lines share one start line.
		Dim lStartOfStatement As Integer = CodeBuf.LineNumber

		While CodeBuf.EOF = False
			Dim lStartLine As Integer = CodeBuf.LineNumber
			Dim lStartChar As Integer = CodeBuf.LineOffset
			Dim lStartPos As Integer = CodeBuf.BufferOffset

			Dim c As Char = CodeBuf.Peek()

			If Char.IsWhiteSpace(c) Then
				CodeBuf.SkipWhiteSpace()
			ElseIf modGlobal.IsLetterOrDigitOrUnderscore(c) Then
				' Keywords are matched only at word starts, with underscore counted as a word
				' character.
				If CodeBuf.LineOffset = 0 OrElse Not modGlobal.IsLetterOrDigitOrUnderscore(CodeBuf.Prev()) Then
					' Rem comments, Debug.WriteLine calls and Const declarations are skipped
					' through the VB end-of-line routine, so literals in them are never collected.
					If CodeBuf.CheckFunctionName("Rem") Then
						CodeBuf.GotoEndOfLineVB()
					ElseIf CodeBuf.CheckFunctionName("Debug.WriteLine") Then
						CodeBuf.GotoEndOfLineVB()
					ElseIf CodeBuf.CheckFunctionName("Const") Then
						CodeBuf.GotoEndOfLineVB()
					ElseIf CodeBuf.CheckFunctionName("ml_string") Then
						' Expected form is ml_string(id, "text"); the text is read with
						' ExtractString rather than the C-style extractor, and nothing is recorded
						' unless the closing bracket follows.
						Dim StringID = -1

						If CheckOpeningBracket() Then
							CodeBuf.SkipWhiteSpace()

							' Read string ID Expression
							StringID = CodeBuf.ExtractInteger()

							CodeBuf.SkipWhiteSpace()
							If CodeBuf.CheckNextChar(","c) Then
								CodeBuf.SkipWhiteSpace()
								If CodeBuf.CheckNextChar(""""c) Then
									Dim strText As String = CodeBuf.ExtractString()

									CodeBuf.SkipWhiteSpace()
									If CheckClosingBracket() Then
										Dim strSubstringBeg As String = CodeBuf.GetSubString(lStartPos)
										Dim newStr = New SourceStringInfo(strText, True, CodeBuf.StringStartLine, CodeBuf.StringStartChar, CodeBuf.StringEndLine, CodeBuf.StringEndChar, mParserLanguage, False, """"c)
										newStr.StringID = StringID
										newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)
										newStr.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
										newStr.StartOfStatement = lStartOfStatement
										newStr.EndOfStatement = lStartOfStatement
										mSubStrings.Add(newStr)
									End If
								End If
							End If
						End If
					ElseIf CodeBuf.CheckFunctionName("ml.GetString") Then
						If CheckOpeningBracket() Then
							CodeBuf.SkipWhiteSpace()
							If CodeBuf.CheckNextChar(""""c) Then
								' The resource path is converted and looked up exactly as in the
								' C# scanner, slashes becoming dots before the ":strings" lookup.
								Dim strSuffix = CodeBuf.ExtractString()
								strSuffix = strSuffix.Replace("/"c, "."c)

								CodeBuf.SkipWhiteSpace()
								If CheckClosingBracket() AndAlso mNamedRes.NamespaceResMap.ContainsKey(":strings") Then
									Dim sm = mNamedRes.NamespaceResMap(":strings")
									If sm.ContainsKey(strSuffix) Then
										Dim rs = sm(strSuffix)

										Log("Detected {0} = ""{1}""", strSuffix, rs.Text)
										Dim strSubstringBeg = CodeBuf.GetSubString(lStartPos)
										Dim newStr = New SourceStringInfo(rs.Text, True, lStartLine, lStartChar, lStartLine, lStartChar, mParserLanguage, False, """"c)
										newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)
										newStr.IsNamedResource = True
										newStr.NamedResource = rs
										newStr.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
										newStr.StartOfStatement = lStartOfStatement
										newStr.EndOfStatement = lStartOfStatement
										mSubStrings.Add(newStr)
									End If
								End If
							End If
						End If
					ElseIf CodeBuf.CheckFunctionName("Imports") Then
						Dim strAlias As String = Nothing
						Dim strSuffix As String = Nothing
						Dim strPrefix As String = Nothing
						strAlias = CodeBuf.ExtractAlphaNumericDotToken()
						CodeBuf.SkipWhiteSpace()
						' Imports aliases and plain Imports follow the same namespace-prefix rule
						' as C# using statements, e.g. "Imports R = MyApp.Resources" registers R
						' only if a resource namespace equals MyApp.Resources or begins with
						' "MyApp.Resources.".
						If CodeBuf.CheckNextChar("="c) Then

							' We assume this is an alias
							CodeBuf.SkipWhiteSpace()
							strSuffix = CodeBuf.ExtractAlphaNumericDotToken()
							strPrefix = strSuffix & "."

							' Search for a matching namespace in the resource map
							For Each s In mNamedRes.NamespaceResMap.Keys
								If s = strSuffix OrElse s.StartsWith(strPrefix) Then
									' Found!
									mNamedRes.AliasMap.Add(strAlias, strSuffix)
									GoTo NeverMind
								End If
							Next
NeverMind:
						Else
							' Find entries in _ResourceMap which have strSuffix as prefix
							strPrefix = strAlias & "."

							' Search for a matching namespace in the resource map
							For Each s In mNamedRes.NamespaceResMap.Keys
								If s = strAlias OrElse s.StartsWith(strPrefix) Then
									mNamedRes.UsingList.Add(strAlias)
									GoTo AllDone
								End If
							Next

AllDone:
						End If

					ElseIf CodeBuf.CheckFunctionName("namespace") Then
						' Read namespace name and put it in the using list
						mNamedRes.UsingList.Add(CodeBuf.ExtractAlphaNumericDotToken())
					Else
                        ' Any other identifier is tried as a named resource, with the outer span
                        ' ending wherever the lookup leaves the buffer.
                        Dim strID As String = CodeBuf.ExtractAlphaNumericToken()

                        ' Is it possibly a named resource?

                        Dim rsrcString = mNamedRes.CheckForNamedResource(strID, CodeBuf)
                        If rsrcString IsNot Nothing Then
                            ' Yes it is!
                            Dim strSubstringBeg = CodeBuf.GetSubString(lStartPos)

                            Dim newStr = New SourceStringInfo(rsrcString.Text, True, lStartLine, lStartChar, lStartLine, lStartChar, mParserLanguage, False, """"c)
                            newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)
                            newStr.IsNamedResource = True
                            newStr.NamedResource = rsrcString
                            newStr.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
                            newStr.StartOfStatement = lStartOfStatement
                            newStr.EndOfStatement = lStartOfStatement
                            mSubStrings.Add(newStr)
                        End If
						CodeBuf.SkipWhiteSpace()
					End If
				Else
					' Letters inside a word are skipped as a run together with following
					' whitespace.
					CodeBuf.SkipAlNum()
					CodeBuf.SkipWhiteSpace()
				End If
			ElseIf c = """"c Then
                ' skip this character
                CodeBuf.Skip()

                ' The opening quote was skipped just above, so extraction starts at the text.
                Dim strText As String = CodeBuf.ExtractString()

                ' Exclude character literals ("x"c)
                If Char.ToUpper(CodeBuf.Peek()) <> "C"c Then
                    ' A C or c right after the closing quote marks a Char literal such as "A"c,
                    ' which is never recorded.
                    NewBasicString(strText, CodeBuf)
                End If
            ElseIf c = "$"c Then
                ' Is it an interpolated string?

                If CodeBuf.CheckString("$""") Then
                    ' yes: Extract the string
                    Dim strText As String = CodeBuf.ExtractString()

                    ' $" starts an interpolated literal; the flag is set only when NewBasicString
                    ' actually recorded it.
                    Dim newStr = NewBasicString(strText, CodeBuf)
                    If newStr IsNot Nothing Then
                        newStr.IsInterpolatedString = True
                    End If
                Else
                    CodeBuf.Skip()
                End If
			ElseIf c = "'"c Then
				' The apostrophe starts a comment, so markers are read from it and the rest of the
				' line is skipped; the comment start is kept for the QuickSetHidden methods.
				Select Case CodeBuf.IsOneOfTheseStringsOnLine(New String() {"MLHIDEON", "MLHIDEOFF", mMlHideString})
					Case 0
						' MLHIDEON
						bLastIsHiddenBlock = True
						bIsHiddenBlock = True

					Case 1
						' MLHIDEOFF
						bLastIsHiddenBlock = False

					Case 2
						' MLHIDE
						bIsHidden = True
					Case Else
						bIsHidden = False
				End Select

                mHasComment = True
                mCommentStartLine = CodeBuf.LineNumber
                mCommentStartChar = CodeBuf.LineOffset

                ' The rest of the line is skipped with the VB end-of-line routine, so nothing
                ' after the apostrophe is scanned.
                CodeBuf.GotoEndOfLineVB()
            ElseIf c = "#"c Then
                ' pre-processor directives must be ignored or skipped
                If CodeBuf.LineOffset = 0 OrElse Not modGlobal.IsLetterOrDigitOrUnderscore(CodeBuf.Prev()) Then
                    ' Skip to end of line
                    CodeBuf.GotoEndOfLineVB()
                Else
                    ' Skip the character
                    CodeBuf.Skip()
                End If
            ElseIf c = "("c Then
                ' ((" begins a hidden string; a Char literal inside the brackets is ignored, and
                ' without the closing )) the literal stays recorded as an ordinary string.
                If CodeBuf.CheckString("((""") Then
                    Dim strText As String = CodeBuf.ExtractString()

                    ' Exclude character literals ("x"c)
                    If Char.ToUpper(CodeBuf.Peek()) <> "C"c Then
                        Dim newStr = NewBasicString(strText, CodeBuf)
                        If CodeBuf.CheckString("))") AndAlso newStr IsNot Nothing Then
                            newStr.IsHiddenString = True

                            Dim strSubstringEnd As String = CodeBuf.GetSubString(lStartPos)
                            newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringEnd)
                        End If
                    End If
                Else
                    ' Any other opening bracket is skipped as a single character.
                    CodeBuf.Skip()
                End If
			Else
				' Unlike the other scanners, other characters are skipped one at a time without
				' skipping whitespace after them.
				CodeBuf.Skip()
			End If

			If CodeBuf.EOL Then
				If CodeBuf.EOLVB Then
					For Index As Integer = mFirstSubStringOnLine To mSubStrings.Count - 1
						mSubStrings(Index).IsHiddenLine = bIsHidden
						mSubStrings(Index).IsHiddenBlock = bIsHiddenBlock
						mSubStrings(Index).StartOfStatement = lStartOfStatement
						mSubStrings(Index).EndOfStatement = CodeBuf.LineNumber
					Next
					mIsHidden = bIsHidden
					bIsHidden = False
					bIsHiddenBlock = bLastIsHiddenBlock
					mFirstSubStringOnLine = mSubStrings.Count
					' Set before Skip moves past the line break, so one is added to name the next
					' line.
					lStartOfStatement = CodeBuf.LineNumber + 1
				End If
				CodeBuf.Skip()
			End If
		End While
		Return mSubStrings.Count
	End Function

    ''' <summary>
    ''' JavaScript scanner: collects double- and single-quoted literals, (("..."))/(('...')) hidden
    ''' strings and ASP expressions calling ml_j1_string or ml_j2_string, while skipping identifiers
    ''' and comments.
    ''' </summary>
    Private Function ParseJavascript(CodeBuf As MyCodeBuffer) As Integer
        mSubStrings.Clear()
        mFirstSubStringOnLine = 0
        mIsHidden = False
        mHasComment = False
        Dim bIsHidden As Boolean = False
        Dim bIsHiddenBlock As Boolean = False
        Dim bLastIsHiddenBlock As Boolean = False

        While CodeBuf.EOF = False
            Dim lStartLine As Integer = CodeBuf.LineNumber
            Dim lStartChar As Integer = CodeBuf.LineOffset
            Dim lStartPos As Integer = CodeBuf.BufferOffset

            Dim c As Char = CodeBuf.Peek()

            If Char.IsWhiteSpace(c) Then
                CodeBuf.SkipWhiteSpace()
            ElseIf Char.IsLetterOrDigit(c) Then
                ' Both branches skip the identifier the same way; JavaScript has no recognised
                ' keywords here.
                If CodeBuf.LineOffset = 0 OrElse Not Char.IsLetterOrDigit(CodeBuf.Prev()) Then
                    CodeBuf.SkipAlNum()
                    CodeBuf.SkipWhiteSpace()
                Else
                    CodeBuf.SkipAlNum()
                    CodeBuf.SkipWhiteSpace()
                End If
            ElseIf c = """"c Then
                ' skip this character
                CodeBuf.Skip()

                ' The quote character is passed so the extractor knows which quote ends the
                ' literal.
                Dim strText As String = CodeBuf.ExtractJavaScriptString(""""c)

                NewBasicString(strText, CodeBuf)
            ElseIf c = "'"c Then
                ' skip this character
                CodeBuf.Skip()

                Dim strText As String = CodeBuf.ExtractJavaScriptString("'"c)

                ' Single-quoted literals record the apostrophe as their quote character so later
                ' edits can keep that quoting.
                NewBasicString(strText, CodeBuf, "'"c)
            ElseIf c = "/"c Then
                ' Comment handling, including the hide markers and the remembered comment start,
                ' matches the C++ and C# scanners.
                Dim strTwoChar = CodeBuf.GetText(2)
                If strTwoChar = "//" Then
                    Select Case CodeBuf.IsOneOfTheseStringsOnLine(New String() {"MLHIDEON", "MLHIDEOFF", mMlHideString})
                        Case 0
                            ' MLHIDEON
                            bLastIsHiddenBlock = True
                            bIsHiddenBlock = True

                        Case 1
                            ' MLHIDEOFF
                            bLastIsHiddenBlock = False

                        Case 2
                            ' MLHIDE
                            bIsHidden = True
                        Case Else
                            bIsHidden = False
                    End Select

                    mHasComment = True
                    mCommentStartLine = CodeBuf.LineNumber
                    mCommentStartChar = CodeBuf.LineOffset

                    CodeBuf.GotoEndOfLine()
                ElseIf strTwoChar = "/*" Then
                    CodeBuf.GotoEndOfComment("*/")
                Else
                    CodeBuf.Skip()
                    CodeBuf.SkipWhiteSpace()
                End If
            ElseIf c = "("c Then
                ' Hidden strings may use either quote; each form is widened to a hidden string
                ' only when )) follows, and otherwise stays an ordinary string.
                If CodeBuf.CheckString("((""") Then
                    Dim strText As String = CodeBuf.ExtractJavaScriptString(""""c)
                    Dim newStr = NewBasicString(strText, CodeBuf)
                    If CodeBuf.CheckString("))") AndAlso newStr IsNot Nothing Then
                        newStr.IsHiddenString = True

                        Dim strSubstringEnd As String = CodeBuf.GetSubString(lStartPos)
                        newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringEnd)
                    End If
                ElseIf CodeBuf.CheckString("(('") Then
                    ' Single-quoted hidden strings keep the apostrophe as their quote character.
                    Dim strText As String = CodeBuf.ExtractJavaScriptString("'"c)
                    Dim newStr = NewBasicString(strText, CodeBuf, "'"c)
                    If CodeBuf.CheckString("))") AndAlso newStr IsNot Nothing Then
                        newStr.IsHiddenString = True

                        Dim strSubstringEnd As String = CodeBuf.GetSubString(lStartPos)
                        newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringEnd)
                    End If
                Else
                    CodeBuf.Skip()
                End If
            ElseIf c = "<"c Then
                ' Javascript may come in the form of an ASP expression

                Dim ExprMatch As Match

                ' Matches <%= ml_j1_string(id, "text") %> or the ml_j2_string form, optionally
                ' written as MultiLang.ml.ml_j1_string; IgnorePatternWhitespace makes the padding
                ' spaces and (?# ...) notes in the pattern part of the layout only, and the text
                ' group accepts doubled quotes inside the literal.
                Dim Expression As Regex = New Regex("^                                              (?# Start of string)" &
                                               "<%                                             (?# Start of ASP tag)" &
                                               "\s*                                            (?# Optional white space)" &
                                               "=                                              (?# equals sign)" &
                                               "\s*                                            (?# Optional white space)" &
                                               "(MultiLang\.ml\.)?                             (?# Optional C# syntax Namespace.Classname)" &
                                               "(?<func>ml_j1_string|ml_j2_string)             (?# Function name)" &
                                               "\s*                                            (?# Optional white space)" &
                                               "\(                                             (?# Opening bracket)" &
                                               "\s*                                            (?# Optional white space)" &
                                               "(?<id>[0-9]*)                                  (?# String ID)" &
                                               "\s*                                            (?# Optional white space)" &
                                               ",                                              (?# Comma)" &
                                               "\s*                                            (?# Optional white space)" &
                                               """(?<text>(?:[^""]|"""")*)""                   (?# String)" &
                                               "\s*                                            (?# Optional white space)" &
                                               "\)*                                            (?# Closing bracket)" &
                                               "\s*                                            (?# Optional white space)" &
                                               "%>                                             (?# End of ASP tag)",
                                           RegexOptions.IgnoreCase Or RegexOptions.IgnorePatternWhitespace)

                ' The buffer matches the pattern at the current position; when it fails, only the
                ' < is skipped and scanning goes on.
                ExprMatch = CodeBuf.MatchRegEx(Expression)

                If ExprMatch.Success Then
                    Dim grpid As Group = ExprMatch.Groups("id")
                    Dim grptext As Group = ExprMatch.Groups("text")
                    Dim grpFunc As Group = ExprMatch.Groups("func")

                    ' The id group allows an empty match, and Integer.Parse turns the captured
                    ' digits into the string ID.
                    Dim lStringID As Integer = Integer.Parse(grpid.Value)
                    Dim strText As String = grptext.Value
                    Dim strFunc As String = grpFunc.Value

                    ' The current offset is saved because the buffer is moved twice to convert the
                    ' text group's start and end into line and column, then moved to the end of
                    ' the whole match.
                    Dim nOffset As Integer = CodeBuf.BufferOffset

                    ' The group's Index is used directly as a buffer offset while the end is the
                    ' saved offset plus the match length, so the match must begin at the current
                    ' offset and group indexes must count from the start of the buffer.
                    CodeBuf.SkipToBufferOffset(grptext.Index)
                    Dim lStartLine2 As Integer = CodeBuf.LineNumber
                    Dim lStartChar2 As Integer = CodeBuf.LineOffset

                    CodeBuf.SkipToBufferOffset(grptext.Index + grptext.Length)
                    Dim lEndLine2 As Integer = CodeBuf.LineNumber
                    Dim lEndChar2 As Integer = CodeBuf.LineOffset

                    CodeBuf.SkipToBufferOffset(nOffset + ExprMatch.Length)
                    ' ml_j1_string text is emitted with apostrophes and ml_j2_string text with
                    ' double quotes, so each is recorded with that quote character.
                    Dim cQuoteChar As Char = If(strFunc = "ml_j1_string", "'"c, """"c)
                    Dim strSubstringBeg As String = CodeBuf.GetSubString(lStartPos)
                    Dim newStr = New SourceStringInfo(strText, True, lStartLine2, lStartChar2, lEndLine2, lEndChar2, mParserLanguage, False, cQuoteChar)
                    newStr.StringID = lStringID
                    newStr.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)
                    newStr.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
                    ' The statement span covers the lines of the text group, not the whole ASP
                    ' tag.
                    newStr.StartOfStatement = lStartLine2
                    newStr.EndOfStatement = lEndLine2
                    mSubStrings.Add(newStr)

                    ' Finding even one such expression marks the project as using the JavaScript
                    ' functions.
                    mMLProject.UsesJavaScript = True
                Else
                    CodeBuf.Skip()
                    CodeBuf.SkipWhiteSpace()
                End If

            Else
                CodeBuf.Skip()
                CodeBuf.SkipWhiteSpace()
            End If

            ' End-of-line handling matches the C++ scanner: flags stamped, hide state stored, line
            ' index reset; statement lines are not changed here.
            If CodeBuf.EOL Then
                For Index As Integer = mFirstSubStringOnLine To mSubStrings.Count - 1
                    mSubStrings(Index).IsHiddenLine = bIsHidden
                    mSubStrings(Index).IsHiddenBlock = bIsHiddenBlock
                Next
                CodeBuf.Skip()
                mIsHidden = bIsHidden
                bIsHidden = False
                bIsHiddenBlock = bLastIsHiddenBlock
                mFirstSubStringOnLine = mSubStrings.Count
            End If
        End While
        Return mSubStrings.Count
    End Function

	''' <summary>
	''' Builds a string from the buffer's last extracted literal, checks the attribute around it,
	''' and adds it to the list unless it is empty, lies in a sealed attribute or is a
	''' non-ErrorMessage argument of a validation attribute; returns the added string or Nothing.
	''' </summary>
	Private Function NewBasicString(strText As String, CodeBuf As MyCodeBuffer, Optional QuoteChar As Char = """"c) As SourceStringInfo
		Dim NewString As SourceStringInfo = Nothing
		' Empty or missing text returns Nothing without adding anything, which is why callers test
		' the result before setting flags on it.
		If String.IsNullOrEmpty(strText) Then Return NewString

		' Set when the enclosing attribute's type resolves and is sealed; such strings are dropped
		' at the end.
		Dim bIsSealed As Boolean = False

		NewString = New SourceStringInfo(strText, True, CodeBuf.StringStartLine, CodeBuf.StringStartChar, CodeBuf.StringEndLine, CodeBuf.StringEndChar, mParserLanguage, False, QuoteChar)
		NewString.IndexOnLine = mSubStrings.Count - mFirstSubStringOnLine
		' Statement start and end are both the current line here; the C# and VB scanners overwrite
		' them at the end of the line.
		NewString.StartOfStatement = CodeBuf.LineNumber
		NewString.EndOfStatement = CodeBuf.LineNumber

		' Attribute checks need the map supplied to Parse; without it every non-empty literal is
		' added as a plain string.
		If mAttributeMap IsNot Nothing Then
			If mAttributeMap.Keys.Contains(CodeBuf.StringStartLine) Then
				For Each cattr As CodeAttribute In mAttributeMap(CodeBuf.StringStartLine)
					' Only column offsets are compared, so an attribute counts as enclosing the
					' string when its start column is before and its end column after the string's
					' start on the string's first line; the first such attribute is used and the
					' loop then exits.
					If cattr.StartPoint.LineCharOffset < CodeBuf.StringStartChar AndAlso cattr.EndPoint.LineCharOffset > CodeBuf.StringStartChar Then
						NewString.IsAttribute = True
						NewString.AttribPosLine = CodeBuf.StringStartLine
						NewString.AttribPosChar = cattr.StartPoint.LineCharOffset
						NewString.AttribName = cattr.Name
						NewString.Attrib = cattr
						' FullName can throw for attributes whose type cannot be resolved; the
						' short name is used instead.
						Try
							NewString.AttribFullName = cattr.FullName
						Catch ex As Exception
							NewString.AttribFullName = NewString.AttribName
						End Try

						' For attributes whose name starts with ml_ (any case), the integer
						' argument before the string becomes the string ID and the outer span is
						' widened back to start at that integer.
						If cattr.Name.ToLower.StartsWith("ml_") Then
							' The VS Add-on which we have written enters the string id
							' into the App-file.  The attribute exists for accessing this
							' info

							' Extract string id from attribute
							Dim StringID As Integer = -1
							Dim lStartLine As Integer = 0
							Dim lStartChar As Integer = 0
							Dim lStartPos As Integer = 0

							If CodeBuf.GetPrecedingIntegerParameter(StringID, lStartLine, lStartChar, lStartPos) Then
								NewString.StringID = StringID
								Dim strSubstringBeg As String = CodeBuf.GetSubString(lStartPos)
								NewString.SetOuterPosStartEnd2(lStartLine, lStartChar, CodeBuf.LineNumber, CodeBuf.LineOffset, strSubstringBeg)
							End If
						End If

						' Attributes whose name starts with ma_ look the literal up as a resource
						' name inside the project's namespace for named resources.
						If cattr.Name.ToLower.StartsWith("ma_") Then
							Dim NmSpace As String = mMLProject.NamespaceForNamedResources
							Dim rs = mNamedRes.CheckForNamedResource(NmSpace, strText)
							If rs IsNot Nothing Then
								NewString.IsNamedResource = True
								NewString.NamedResource = rs
							End If
						End If


						' Check for attributed, localizable strings
						If String.Equals(cattr.Name, "Display", StringComparison.OrdinalIgnoreCase) _
						OrElse String.Equals(cattr.Name, "DisplayAttribute", StringComparison.OrdinalIgnoreCase) Then
							' Yes, it is a display attribute

							NewString.IsDisplayAttribute = True

							' For Display attributes the ResourceType argument is read; any
							' failure while reading the code model leaves the string flagged as a
							' Display attribute but without a named resource.
							Try
								Dim HasResType = False
								Dim ResTypeString As String = String.Empty

								' Lookup the ResourceType if possible
								For Each child As CodeElement In cattr.Children
									If child.Name = "ResourceType" Then
										' It has a resource type, lets see what the name is
										HasResType = True
										' The child's Value is read late-bound through Object, so
										' a missing member surfaces as an exception caught below.
										ResTypeString = CStr(CObj(child).Value)
										Exit For
									End If
								Next

								If HasResType Then
									' Lets see if we can find a class in the Resource Type

									Dim rx = New Regex("(typeof|GetType)\s*\(\s*(?<typename>\S*)\s*\)")
									' Pulls the type name out of typeof(...) or GetType(...), e.g.
									' "GetType(My.Resources.Strings)" gives
									' "My.Resources.Strings", which is looked up with the literal
									' as the resource name.
									Dim matchRestype = rx.Match(ResTypeString)
									If matchRestype.Success Then
										Dim typename As String = matchRestype.Groups("typename").Value
										Dim rs = mNamedRes.CheckForNamedResource(typename, strText)

										If rs IsNot Nothing Then
											NewString.IsNamedResource = True
											NewString.NamedResource = rs
										End If
									End If
								End If
							Catch ex As Exception

							End Try

						Else
							' Is it a ValidationAttribute?
							Try
								' The attribute type is resolved in turn by plain name, the
								' project's type resolver, the name qualified with the
								' DataAnnotations assembly, and finally the assembly that defines
								' ValidationAttribute; the first non-Nothing result is used.
								If cattr.FullName IsNot Nothing Then
									Dim tp As Type = Type.GetType(cattr.FullName)
									If tp Is Nothing AndAlso mMLProject.TypeResolver IsNot Nothing Then
										tp = mMLProject.TypeResolver.GetType(cattr.FullName)
									End If

									If tp Is Nothing Then
										tp = Type.GetType(cattr.FullName & ",System.ComponentModel.DataAnnotations")
									End If

									If tp Is Nothing Then
										tp = GetType(ValidationAttribute).Assembly.GetType(cattr.FullName)
									End If
									If tp IsNot Nothing Then
										' Sealedness is recorded for any resolved attribute type,
										' not only validation attributes, so a literal inside any
										' sealed attribute is dropped.
										bIsSealed = tp.IsSealed
										If tp.IsSubclassOf(GetType(ValidationAttribute)) Then
											NewString.IsValidationAttribute = True

											' Yes it is, lets to check whether the parameter is the ErrorMessage
											Dim strErrorMessage As String = String.Empty
											Dim strErrorMessageResourceName As String = String.Empty
											Dim strErrorMessageResourceType As String = String.Empty
											Dim strArgName = String.Empty

											' Each named argument is read, and the one whose
											' column range encloses the string's start tells which
											' argument the literal belongs to.
											For Each child As CodeElement In cattr.Children
												If String.Equals(child.Name, "ErrorMessage", StringComparison.OrdinalIgnoreCase) Then
													strErrorMessage = CStr(CObj(child).Value)
												ElseIf String.Equals(child.Name, "ErrorMessageResourceName", StringComparison.OrdinalIgnoreCase) Then
													strErrorMessageResourceName = CStr(CObj(child).Value)
													' The first and last characters are stripped from
													' the resource name, e.g. a value "Required" written
													' with its quotes becomes Required.
													strErrorMessageResourceName = strErrorMessageResourceName.Substring(1, strErrorMessageResourceName.Length - 2)
												ElseIf String.Equals(child.Name, "ErrorMessageResourceType", StringComparison.OrdinalIgnoreCase) Then
													strErrorMessageResourceType = CStr(CObj(child).Value)
												End If
												If child.StartPoint.LineCharOffset < CodeBuf.StringStartChar AndAlso child.EndPoint.LineCharOffset > CodeBuf.StringStartChar Then
													strArgName = child.Name
												End If
											Next

											' Only a literal passed as ErrorMessage is kept, e.g.
											' in StringLength(10, ErrorMessage:="Too long") the
											' message stays while the pattern literal of
											' RegularExpression("^a$") is dropped.
											If String.Equals(strArgName, "ErrorMessage", StringComparison.OrdinalIgnoreCase) Then
												' When both ErrorMessageResourceName and
												' ErrorMessageResourceType are given, the type name
												' from typeof/GetType and the resource name locate
												' the named resource.
												If strErrorMessageResourceName.HasContent AndAlso strErrorMessageResourceType.HasContent Then
													Dim rx = New Regex("(typeof|GetType)\s*\(\s*(?<typename>\S*)\s*\)")
													Dim matchRestype = rx.Match(strErrorMessageResourceType)
													If matchRestype.Success Then
														Dim typename As String = matchRestype.Groups("typename").Value
														Dim rs = mNamedRes.CheckForNamedResource(typename, strErrorMessageResourceName)

														If rs IsNot Nothing Then
															NewString.IsNamedResource = True
															NewString.NamedResource = rs
														End If
													End If
												End If
											Else
												' We did not parse the last parameter as ErrorMessage. Maybe we used a named parameter
												NewString = Nothing
											End If
										End If
									End If
								End If
							Catch ex As Exception

							End Try
						End If
						' Only the first enclosing attribute on the line is examined.
						Exit For
					End If
				Next
			End If
		End If

		' The string is added only here, so a Nothing return always means nothing was added to the
		' list.
		If Not bIsSealed AndAlso NewString IsNot Nothing Then
			mSubStrings.Add(NewString)
		Else
			NewString = Nothing
		End If

		Return NewString
	End Function

	''' <summary>
	''' Consumes "(" when it is next and raises the bracket depth; returns False and changes nothing
	''' otherwise.
	''' </summary>
	Private Function CheckOpeningBracket() As Boolean
		Dim HasOpening As Boolean = mCodeBuf.CheckNextChar("(")
		If HasOpening Then
			mBracketDepth += 1
		End If
		Return HasOpening
	End Function

	''' <summary>
	''' Consumes ")" when it is next and lowers the bracket depth; returns False and changes nothing
	''' otherwise.
	''' </summary>
	Private Function CheckClosingBracket() As Boolean
		Dim HasClosing As Boolean = mCodeBuf.CheckNextChar(")")
		If HasClosing Then
			mBracketDepth -= 1
		End If
		Return HasClosing
	End Function

	''' <summary>
	''' Adds or removes the hide marker comment on the buffer's current line in the editor; it must
	''' follow a Parse of that line, since it relies on mIsHidden, mCodeBuf.LineNumber and the
	''' remembered comment start.
	''' </summary>
	Public Async Function QuickSetHiddenAsync(NewHidden As Boolean, ViewWrapper As TextViewWrapper) As Task
        Dim sp As EnvDTE.TextDocument = ViewWrapper.TextDoc

        ' No edit is made when the requested state equals the state found by the last parse.
        If NewHidden = mIsHidden Then Return

        ' Line offsets in the text document start at 1, so offset 1 is the line start and
        ' EndOfLine then moves to just past the last character.
        Dim epEOL As EditPoint = sp.CreateEditPoint
        epEOL.MoveToLineAndOffset(mCodeBuf.LineNumber, 1)
        epEOL.EndOfLine()

        ' Trailing spaces beyond column 69 are removed, then at least one space is inserted and
        ' padding continues until the cursor passes column 70, so the marker starts at column 71
        ' on short lines: a 39-character line ends at 40, becomes 41 after one space and is padded
        ' to 71; an 80-character line gets a single space and the marker at 82.
        If NewHidden Then
            ' Delete trailing spaces until the first comment position
            While (epEOL.LineCharOffset > 69)
                ' The point steps left to inspect one character; a non-space stops trimming after
                ' stepping back right again.
                epEOL.CharLeft(1)
                If epEOL.GetText(1) = " " Then
                    Await ViewWrapper.DeleteAsync(epEOL, 1)
                Else
                    epEOL.CharRight(1)
                    Exit While
                End If
            End While

            ' Then fill up with spaces until we reach the comment position
            Await ViewWrapper.InsertAsync(epEOL, " ")
            While (epEOL.LineCharOffset <= 70)
                Await ViewWrapper.InsertAsync(epEOL, " ")
            End While

            ' Then insert the hide comment
            Select Case mParserLanguage
                ' VB lines get the apostrophe form of the marker; C#, C++ and JavaScript get the
                ' double-slash form, and other languages get nothing after the padding.
                Case enumProgrammingLanguage.clVisualBasic
                    Await ViewWrapper.InsertAsync(epEOL, mMlHideStringVB)

                Case enumProgrammingLanguage.clCSharp, enumProgrammingLanguage.clCpp, enumProgrammingLanguage.clJavascript
                    Await ViewWrapper.InsertAsync(epEOL, mMlHideStringC)

                Case Else
                    ' Do nothing

            End Select


        Else
            ' Replace the comment by emtpy string and delete trailing spaces
            Dim epStartC = sp.CreateEditPoint
            ' The search range runs from the remembered comment start to the end of the line.
            epStartC.MoveToLineAndOffset(mCommentStartLine, mCommentStartChar)
            Select Case mParserLanguage
                Case enumProgrammingLanguage.clVisualBasic
                    ' The prefixed marker is replaced first and the bare word second, so a marker
                    ' written with its prefix vanishes completely and a bare one inside another
                    ' comment is still removed.
                    Await ViewWrapper.ReplacePatternAsync(epStartC, epEOL, mMlHideStringVB, "", 0)
                    Await ViewWrapper.ReplacePatternAsync(epStartC, epEOL, mMlHideString, "", 0)

                Case enumProgrammingLanguage.clCSharp, enumProgrammingLanguage.clCpp, enumProgrammingLanguage.clJavascript
                    Await ViewWrapper.ReplacePatternAsync(epStartC, epEOL, mMlHideStringC, "", 0)
                    Await ViewWrapper.ReplacePatternAsync(epStartC, epEOL, mMlHideString, "", 0)

                Case Else
                    ' Do nothing

            End Select

            ' Spaces left before the removed marker are then deleted backwards from the line end,
            ' stopping at the first other character or the start of the line.
            While Not epEOL.AtStartOfLine
                epEOL.CharLeft(1)
                If epEOL.GetText(1) = " " Then
                    Await ViewWrapper.DeleteAsync(epEOL, 1)

                Else
                    Exit While
                End If
            End While
        End If
    End Function

    ''' <summary>
    ''' Same hide toggling as QuickSetHiddenAsync for script inside a page, except that the caller
    ''' supplies the end-of-line edit point and the script language that picks the inserted marker
    ''' form.
    ''' </summary>
    Public Async Function QuickSetHiddenAspScriptAsync(NewHidden As Boolean, ViewWrapper As TextViewWrapper, epEOL As EditPoint, ScriptLanguage As enumProgrammingLanguage) As Task
        Dim sp As EnvDTE.TextDocument = ViewWrapper.TextDoc

        ' Returns without editing when the requested state equals the state of the last parsed
        ' line.
        If NewHidden = mIsHidden Then Return

        ' Trimming and padding follow the same column rule as QuickSetHiddenAsync, so the marker
        ' lands at column 71 or one space after longer text.
        If NewHidden Then
            ' Delete trailing spaces until the first comment position
            While (epEOL.LineCharOffset > 69)
                ' The character before the point is read and deleted with a negative count, so the
                ' point stays at the line end instead of stepping left and right.
                If epEOL.GetText(-1) = " " Then
                    Await ViewWrapper.DeleteAsync(epEOL, -1)
                Else
                    Exit While
                End If
            End While

            ' Then fill up with spaces until we reach the comment position
            Await ViewWrapper.InsertAsync(epEOL, " ")
            While (epEOL.LineCharOffset <= 70)
                Await ViewWrapper.InsertAsync(epEOL, " ")
            End While

            ' Then insert the hide comment
            Select Case ScriptLanguage
                ' The marker form follows ScriptLanguage: apostrophe form for Visual Basic,
                ' double-slash form for C#, C++ and JavaScript, nothing for others.
                Case enumProgrammingLanguage.clVisualBasic
                    Await ViewWrapper.InsertAsync(epEOL, mMlHideStringVB)

                Case enumProgrammingLanguage.clCSharp, enumProgrammingLanguage.clCpp, enumProgrammingLanguage.clJavascript
                    Await ViewWrapper.InsertAsync(epEOL, mMlHideStringC)

                Case Else
                    ' Do nothing

            End Select

        Else
            ' Replace the comment by emtpy string and delete trailing spaces
            Dim epStartC As EditPoint = sp.CreateEditPoint
            ' Removal searches from the remembered comment start up to the given end point.
            epStartC.MoveToLineAndOffset(mCommentStartLine, mCommentStartChar)
            Select Case mParserLanguage
                Case enumProgrammingLanguage.clVisualBasic
                    Await ViewWrapper.ReplacePatternAsync(epStartC, epEOL, mMlHideStringVB, "", 0)
                    Await ViewWrapper.ReplacePatternAsync(epStartC, epEOL, mMlHideString, "", 0)

                Case enumProgrammingLanguage.clCSharp, enumProgrammingLanguage.clCpp, enumProgrammingLanguage.clJavascript
                    Await ViewWrapper.ReplacePatternAsync(epStartC, epEOL, mMlHideStringC, "", 0)
                    Await ViewWrapper.ReplacePatternAsync(epStartC, epEOL, mMlHideString, "", 0)

                Case Else
                    ' Do nothing

            End Select

            ' Trailing spaces are deleted backwards from the supplied point until another
            ' character or the start of the line is reached.
            While Not epEOL.AtStartOfLine
                If epEOL.GetText(-1) = " " Then
                    Await ViewWrapper.DeleteAsync(epEOL, -1)

                Else
                    Exit While
                End If
            End While
        End If

    End Function
End Class
