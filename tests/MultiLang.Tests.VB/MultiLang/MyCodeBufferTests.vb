Imports System.Text.RegularExpressions
Imports MultiLang

Public Class MyCodeBufferTests

    ' What clsSourceParser reads for a C# statement: the literal's inner span in document
    ' columns, the hide marker on the line, and the statement's last line kept after the end.
    <Fact>
    Public Sub CSharpLiteralAndHideMarker()
        Dim b As New MyCodeBuffer("  s = ""a\""b""; //MLHIDE" & vbCrLf & "t", 10, 1)
        b.SkipWhiteSpace()
        Assert.True(b.CheckFunctionName("s"))
        b.Skip() : b.SkipWhiteSpace()
        Assert.True(b.CheckNextChar(""""c))
        Assert.Equal("a\""b", b.ExtractCString())
        Assert.Equal({10, 8, 10, 12}, {b.StringStartLine, b.StringStartChar, b.StringEndLine, b.StringEndChar})
        b.Skip() : b.SkipWhiteSpace()
        Assert.Equal(2, b.IsOneOfTheseStringsOnLine({"MLHIDEON", "MLHIDEOFF", "MLHIDE"}))
        Assert.Equal(15, b.LineOffset)
        b.GotoEndOfLine()
        Assert.True(b.EOL)
        b.Skip() : b.Skip() : b.Skip()
        Assert.True(b.EOF AndAlso b.EOL)
        Assert.Equal(11, b.LineNumber)
    End Sub

    <Fact>
    Public Sub VisualBasicQuotesAndContinuation()
        Dim v As New MyCodeBuffer("""a""""b""c", 1, 1)
        v.Skip()
        Assert.Equal("a""""b", v.ExtractString())
        Assert.Equal("c"c, v.Peek())
        Dim c As New MyCodeBuffer("Const a = _" & vbLf & " ""x""" & vbLf & "y", 1, 1)
        Assert.False(c.CheckFunctionName("Con"))
        Assert.True(c.CheckFunctionName("const"))
        Dim l As New MyCodeBuffer("x = _" & vbLf & "y", 1, 1)
        l.GotoEndOfLine()
        Assert.False(l.EOLVB)
        c.GotoEndOfLineVB()
        Assert.Equal(2, c.LineNumber)
        Assert.True(c.EOLVB)
        Dim w As New MyCodeBuffer("ML_STRINGID (5, ""x"")", 1, 1)
        Assert.False(w.CheckFunctionName("ML_STRING"))
        Assert.True(w.CheckFunctionName("ML_STRINGID") AndAlso w.CheckNextChar("("c))
        Assert.Equal(5, w.ExtractInteger())
        Assert.Equal(-1, w.ExtractInteger())
    End Sub

    ' ml_ attributes: the string ID before the literal widens the outer span.
    <Fact>
    Public Sub AttributeStringId()
        Dim a As New MyCodeBuffer("<ml_Description(42, ""Hi"")>", 3, 1)
        a.SkipToBufferOffset(21)
        a.ExtractString()
        Dim id, line, col, pos As Integer
        Assert.True(a.GetPrecedingIntegerParameter(id, line, col, pos))
        Assert.Equal({42, 3, 17}, {id, line, col})
        Assert.Equal("42, ""Hi""", a.GetSubString(pos))
    End Sub

    ' A script that starts inside a line: columns count from its start column, and regex
    ' matches anchor at the read position with indexes in buffer offsets.
    <Fact>
    Public Sub ScriptStartColumnAndRegex()
        Dim j As New MyCodeBuffer("xx <%= ml_j2_string(7, ""T"") %>", 4, 9)
        j.SkipN(3)
        Assert.Equal(12, j.LineOffset)
        Dim m = j.MatchRegEx(New Regex("^<%=\s*ml_j2_string\((?<id>\d+),\s*""(?<text>[^""]*)""\)\s*%>"))
        Assert.True(m.Success)
        j.SkipToBufferOffset(m.Groups("text").Index)
        Assert.Equal(33, j.LineOffset)
    End Sub

End Class
