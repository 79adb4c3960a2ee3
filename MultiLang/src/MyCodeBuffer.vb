Imports System.Text.RegularExpressions
Imports EnvDTE

''' <summary>
''' The source text that clsSourceParser scans: a whole file, the lines of one statement, or a
''' piece of script. A read position moves forward through it, and LineNumber and LineOffset
''' give that position in document terms (1-based lines and columns, as EnvDTE's EditPoint uses
''' them), so the positions of the strings found can be used on the document directly.
''' Line ends (CR, LF or CR LF) stay in the text; EOL is true on them and at the end of the
''' buffer, and only Skip and the methods that say so move across them.
''' </summary>
Public Class MyCodeBuffer
    Private mText As String
    Private mPos As Integer
    Private mLine As Integer
    Private mLineStart As Integer
    Private mFirstLine As Integer
    Private mFirstColumn As Integer

    Private mStringStartPos As Integer = -1
    Private mStringStartLine As Integer
    Private mStringStartChar As Integer
    Private mStringEndLine As Integer
    Private mStringEndChar As Integer

    Private mStoredPos As Integer
    Private mStoredLine As Integer
    Private mStoredLineStart As Integer

    ''' <summary>
    ''' Text that starts at StartLine and StartColumn of its document, for example the text of a
    ''' script block that begins inside a line.
    ''' </summary>
    Public Sub New(Text As String, StartLine As Integer, StartColumn As Integer)
        mText = If(Text, "")
        mFirstLine = StartLine
        mFirstColumn = StartColumn
        mLine = StartLine
    End Sub

    ''' <summary>
    ''' The lines StartLine to EndLine of the document. The last line is taken without its line
    ''' end, so after a parse LineNumber is still EndLine.
    ''' </summary>
    Public Sub New(ep As EditPoint, StartLine As Integer, EndLine As Integer)
        Me.New(WithoutLastLineEnd(ep.GetLines(StartLine, EndLine + 1)), StartLine, 1)
    End Sub

    Public Sub New(ViewWrapper As TextViewWrapper, StartLine As Integer, EndLine As Integer)
        Me.New(ViewWrapper.StartEditPoint, StartLine, EndLine)
    End Sub

    ''' <summary>
    ''' The whole file: the editor's text when the file is open, otherwise the file on disk.
    ''' </summary>
    Public Sub New(cf As clsFile)
        Me.New(FileText(cf), 1, 1)
    End Sub

    Private Shared Function FileText(cf As clsFile) As String
        If cf.Pit IsNot Nothing AndAlso cf.Pit.Document IsNot Nothing Then
            Dim td = TryCast(cf.Pit.Document.Object("TextDocument"), TextDocument)
            If td IsNot Nothing Then Return td.StartPoint.CreateEditPoint().GetText(td.EndPoint)
        End If
        Return IO.File.ReadAllText(cf.FullPath)
    End Function

    Private Shared Function WithoutLastLineEnd(Text As String) As String
        If Text Is Nothing Then Return ""
        If Text.EndsWith(vbCrLf) Then Return Text.Substring(0, Text.Length - 2)
        If Text.EndsWith(vbLf) OrElse Text.EndsWith(vbCr) Then Return Text.Substring(0, Text.Length - 1)
        Return Text
    End Function

#Region "Position"

    Public ReadOnly Property EOF As Boolean
        Get
            Return mPos >= mText.Length
        End Get
    End Property

    ''' <summary>
    ''' True on a line end and at the end of the buffer.
    ''' </summary>
    Public ReadOnly Property EOL As Boolean
        Get
            Return EOF OrElse IsLineEnd(mText(mPos))
        End Get
    End Property

    ''' <summary>
    ''' True at the end of a VB logical line: EOL on a line that does not end with the line
    ''' continuation " _".
    ''' </summary>
    Public ReadOnly Property EOLVB As Boolean
        Get
            Return EOL AndAlso Not IsContinuedLine()
        End Get
    End Property

    Public ReadOnly Property LineNumber As Integer
        Get
            Return mLine
        End Get
    End Property

    ''' <summary>
    ''' 1-based column of the read position; the first line counts from the start column given.
    ''' </summary>
    Public ReadOnly Property LineOffset As Integer
        Get
            Return mPos - mLineStart + If(mLineStart = 0, mFirstColumn, 1)
        End Get
    End Property

    ''' <summary>
    ''' Index of the read position in the buffer text, for GetSubString and SkipToBufferOffset.
    ''' </summary>
    Public ReadOnly Property BufferOffset As Integer
        Get
            Return mPos
        End Get
    End Property

    Public Sub StorePosition()
        mStoredPos = mPos
        mStoredLine = mLine
        mStoredLineStart = mLineStart
    End Sub

    Public Sub RestorePosition()
        mPos = mStoredPos
        mLine = mStoredLine
        mLineStart = mStoredLineStart
    End Sub

    Private Shared Function IsLineEnd(c As Char) As Boolean
        Return c = vbLf OrElse c = vbCr
    End Function

    Private Function IsContinuedLine() As Boolean
        Dim LineText As String = mText.Substring(mLineStart, mPos - mLineStart).TrimEnd()
        Return LineText = "_" OrElse (LineText.EndsWith("_") AndAlso Char.IsWhiteSpace(LineText(LineText.Length - 2)))
    End Function

    ''' <summary>
    ''' Line and column of any offset in the buffer.
    ''' </summary>
    Private Sub PositionOf(Offset As Integer, ByRef Line As Integer, ByRef Column As Integer)
        Line = mFirstLine
        Dim LineStart As Integer = 0
        Dim i As Integer = 0
        While i < Offset
            If mText(i) = vbCr AndAlso i + 1 < Offset AndAlso mText(i + 1) = vbLf Then i += 1
            If IsLineEnd(mText(i)) Then
                Line += 1
                LineStart = i + 1
            End If
            i += 1
        End While
        Column = Offset - LineStart + If(LineStart = 0, mFirstColumn, 1)
    End Sub

#End Region

#Region "Reading"

    ''' <summary>
    ''' The character at the read position, or Chr(0) at the end of the buffer.
    ''' </summary>
    Public Function Peek() As Char
        If EOF Then Return ChrW(0)
        Return mText(mPos)
    End Function

    ''' <summary>
    ''' The character before the read position, or Chr(0) at the start of the buffer.
    ''' </summary>
    Public Function Prev() As Char
        If mPos = 0 Then Return ChrW(0)
        Return mText(mPos - 1)
    End Function

    ''' <summary>
    ''' Up to Count characters from the read position, without moving it.
    ''' </summary>
    Public Function GetText(Count As Integer) As String
        Return mText.Substring(mPos, Math.Min(Count, mText.Length - mPos))
    End Function

    ''' <summary>
    ''' The text from StartPos (a BufferOffset) to the read position.
    ''' </summary>
    Public Function GetSubString(StartPos As Integer) As String
        Return mText.Substring(StartPos, mPos - StartPos)
    End Function

    ''' <summary>
    ''' True if the first Count characters of the buffer contain Text.
    ''' </summary>
    Public Function ContainsTextInLeft(Text As String, Count As Integer) As Boolean
        Return mText.IndexOf(Text, 0, Math.Min(Count, mText.Length), StringComparison.Ordinal) >= 0
    End Function

    ''' <summary>
    ''' Index of the first of Strings that occurs between the read position and the end of the
    ''' line, or -1. The position does not move.
    ''' </summary>
    Public Function IsOneOfTheseStringsOnLine(Strings() As String) As Integer
        Dim LineEnd As Integer = mPos
        While LineEnd < mText.Length AndAlso Not IsLineEnd(mText(LineEnd))
            LineEnd += 1
        End While
        Dim RestOfLine As String = mText.Substring(mPos, LineEnd - mPos)
        For i As Integer = 0 To Strings.Length - 1
            If RestOfLine.IndexOf(Strings(i), StringComparison.Ordinal) >= 0 Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Matches Expression against the text from the read position on, so that ^ anchors at the
    ''' read position. Indexes in the match are buffer offsets; the position does not move.
    ''' </summary>
    Public Function MatchRegEx(Expression As Regex) As Match
        Return Expression.Match(mText, mPos, mText.Length - mPos)
    End Function

#End Region

#Region "Moving"

    ''' <summary>
    ''' Moves one character on; a line end (CR LF counts as one) moves to the start of the next
    ''' line. Does nothing at the end of the buffer.
    ''' </summary>
    Public Sub Skip()
        If EOF Then Return
        Dim c As Char = mText(mPos)
        mPos += 1
        If c = vbCr AndAlso mPos < mText.Length AndAlso mText(mPos) = vbLf Then mPos += 1
        If IsLineEnd(c) Then
            mLine += 1
            mLineStart = mPos
        End If
    End Sub

    Public Sub SkipN(Count As Integer)
        For i As Integer = 1 To Count
            Skip()
        Next
    End Sub

    ''' <summary>
    ''' Skips spaces and tabs; stops at a line end.
    ''' </summary>
    Public Sub SkipWhiteSpace()
        While Not EOL AndAlso Char.IsWhiteSpace(mText(mPos))
            mPos += 1
        End While
    End Sub

    ''' <summary>
    ''' Skips a word of letters, digits and underscores; any other character is skipped alone.
    ''' </summary>
    Public Sub SkipAlNum()
        If EOL OrElse Not modGlobal.IsLetterOrDigitOrUnderscore(mText(mPos)) Then
            Skip()
            Return
        End If
        While Not EOF AndAlso modGlobal.IsLetterOrDigitOrUnderscore(mText(mPos))
            mPos += 1
        End While
    End Sub

    ''' <summary>
    ''' Moves forward to the buffer offset given.
    ''' </summary>
    Public Sub SkipToBufferOffset(Offset As Integer)
        While mPos < Offset AndAlso Not EOF
            Skip()
        End While
    End Sub

    ''' <summary>
    ''' Moves to the line end, which is left for the caller's EOL handling.
    ''' </summary>
    Public Sub GotoEndOfLine()
        While Not EOL
            mPos += 1
        End While
    End Sub

    ''' <summary>
    ''' Moves to the end of the VB logical line, across lines continued with " _".
    ''' </summary>
    Public Sub GotoEndOfLineVB()
        GotoEndOfLine()
        While Not EOF AndAlso IsContinuedLine()
            Skip()
            GotoEndOfLine()
        End While
    End Sub

    ''' <summary>
    ''' Moves past the next EndMark, across lines, or to the end of the buffer.
    ''' </summary>
    Public Sub GotoEndOfComment(EndMark As String)
        Dim Found As Integer = mText.IndexOf(EndMark, mPos, StringComparison.Ordinal)
        SkipToBufferOffset(If(Found < 0, mText.Length, Found + EndMark.Length))
    End Sub

#End Region

#Region "Checks: each consumes what it finds, and nothing when it fails"

    Public Function CheckNextChar(c As Char) As Boolean
        If EOF OrElse mText(mPos) <> c Then Return False
        Skip()
        Return True
    End Function

    Public Function CheckString(Text As String) As Boolean
        If mPos + Text.Length > mText.Length OrElse String.CompareOrdinal(mText, mPos, Text, 0, Text.Length) <> 0 Then Return False
        SkipN(Text.Length)
        Return True
    End Function

    ''' <summary>
    ''' True if the name (any case) stands at the read position as a whole word; the name and the
    ''' spaces after it are consumed.
    ''' </summary>
    Public Function CheckFunctionName(Name As String) As Boolean
        Dim EndPos As Integer = mPos + Name.Length
        If EndPos > mText.Length OrElse String.Compare(mText, mPos, Name, 0, Name.Length, StringComparison.OrdinalIgnoreCase) <> 0 Then Return False
        If EndPos < mText.Length AndAlso modGlobal.IsLetterOrDigitOrUnderscore(mText(EndPos)) Then Return False
        mPos = EndPos
        SkipWhiteSpace()
        Return True
    End Function

#End Region

#Region "Tokens"

    ''' <summary>
    ''' Reads an unsigned decimal number; -1 (and nothing consumed) if none stands there.
    ''' </summary>
    Public Function ExtractInteger() As Integer
        Dim StartPos As Integer = mPos
        While Not EOF AndAlso Char.IsDigit(mText(mPos))
            mPos += 1
        End While
        Dim Value As Integer
        If mPos = StartPos OrElse Not Integer.TryParse(mText.Substring(StartPos, mPos - StartPos), Value) Then
            mPos = StartPos
            Return -1
        End If
        Return Value
    End Function

    ''' <summary>
    ''' Reads an identifier (letters, digits, underscores) after any spaces.
    ''' </summary>
    Public Function ExtractAlphaNumericToken() As String
        Return ExtractToken(False)
    End Function

    ''' <summary>
    ''' Reads a dotted name such as System.Resources after any spaces.
    ''' </summary>
    Public Function ExtractAlphaNumericDotToken() As String
        Return ExtractToken(True)
    End Function

    Private Function ExtractToken(WithDots As Boolean) As String
        SkipWhiteSpace()
        Dim StartPos As Integer = mPos
        While Not EOF AndAlso (modGlobal.IsLetterOrDigitOrUnderscore(mText(mPos)) OrElse (WithDots AndAlso mText(mPos) = "."c))
            mPos += 1
        End While
        Return mText.Substring(StartPos, mPos - StartPos)
    End Function

#End Region

#Region "String literals"

    ' Each Extract method starts just after the opening quote and returns the text as written
    ' (escapes not resolved). StringStartLine/Char is the first character inside the quotes,
    ' StringEndLine/Char the closing quote, which is consumed. An unterminated literal ends at the
    ' line end (at the end of the buffer for verbatim strings).

    Public ReadOnly Property StringStartLine As Integer
        Get
            Return mStringStartLine
        End Get
    End Property

    Public ReadOnly Property StringStartChar As Integer
        Get
            Return mStringStartChar
        End Get
    End Property

    Public ReadOnly Property StringEndLine As Integer
        Get
            Return mStringEndLine
        End Get
    End Property

    Public ReadOnly Property StringEndChar As Integer
        Get
            Return mStringEndChar
        End Get
    End Property

    ''' <summary>
    ''' A C, C++ or C# literal: a backslash escapes the next character.
    ''' </summary>
    Public Function ExtractCString() As String
        Return ExtractQuoted(""""c, True, False, False)
    End Function

    ''' <summary>
    ''' A JavaScript literal in Quote (' or "): a backslash escapes the next character.
    ''' </summary>
    Public Function ExtractJavaScriptString(Quote As Char) As String
        Return ExtractQuoted(Quote, True, False, False)
    End Function

    ''' <summary>
    ''' A VB literal: "" stands for a quote.
    ''' </summary>
    Public Function ExtractString() As String
        Return ExtractQuoted(""""c, False, True, False)
    End Function

    ''' <summary>
    ''' A C# verbatim literal (after @"): "" stands for a quote, and it may run over lines.
    ''' </summary>
    Public Function ExtractVerbatimString() As String
        Return ExtractQuoted(""""c, False, True, True)
    End Function

    Private Function ExtractQuoted(Quote As Char, BackslashEscapes As Boolean, DoubledQuotes As Boolean, MultiLine As Boolean) As String
        mStringStartPos = mPos
        mStringStartLine = mLine
        mStringStartChar = LineOffset
        While Not EOF AndAlso (MultiLine OrElse Not EOL)
            Dim c As Char = mText(mPos)
            If BackslashEscapes AndAlso c = "\"c Then
                SkipN(2)
            ElseIf c = Quote Then
                If DoubledQuotes AndAlso mPos + 1 < mText.Length AndAlso mText(mPos + 1) = Quote Then
                    SkipN(2)
                Else
                    Exit While
                End If
            Else
                Skip()
            End If
        End While
        Dim Text As String = mText.Substring(mStringStartPos, mPos - mStringStartPos)
        mStringEndLine = mLine
        mStringEndChar = LineOffset
        CheckNextChar(Quote)
        Return Text
    End Function

    ''' <summary>
    ''' For an attribute call such as ml_Description(12, "Text"): reads the integer argument that
    ''' stands before the last literal extracted, separated from it by a comma. Returns False if
    ''' there is none; otherwise StringID and the position where the integer starts.
    ''' </summary>
    Public Function GetPrecedingIntegerParameter(ByRef StringID As Integer, ByRef StartLine As Integer, ByRef StartChar As Integer, ByRef StartPos As Integer) As Boolean
        If mStringStartPos < 1 Then Return False
        ' The character before the opening quote
        Dim i As Integer = mStringStartPos - 2
        While i >= 0 AndAlso Char.IsWhiteSpace(mText(i))
            i -= 1
        End While
        If i < 0 OrElse mText(i) <> ","c Then Return False
        i -= 1
        While i >= 0 AndAlso Char.IsWhiteSpace(mText(i))
            i -= 1
        End While
        Dim DigitsEnd As Integer = i + 1
        While i >= 0 AndAlso Char.IsDigit(mText(i))
            i -= 1
        End While
        If i + 1 = DigitsEnd OrElse (i >= 0 AndAlso modGlobal.IsLetterOrDigitOrUnderscore(mText(i))) Then Return False
        If Not Integer.TryParse(mText.Substring(i + 1, DigitsEnd - i - 1), StringID) Then Return False
        StartPos = i + 1
        PositionOf(StartPos, StartLine, StartChar)
        Return True
    End Function

#End Region

End Class
