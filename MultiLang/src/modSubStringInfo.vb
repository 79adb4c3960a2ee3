' Extension methods on SourceStringInfo that rewrite a string literal in the open editor and then
' record where the new text sits. Most of them build replacement text from the info's fields and
' pass it to QuickInsertOuterStringAsync, which replaces the span from OuterLine/OuterChar to
' OuterEndLine/OuterEndChar and stores the new span through SetOuterPosStartEnd2. The two
' attribute-encoding methods also add or remove a three-character prefix on the attribute name at
' AttribPosLine/AttribPosChar. Each edit relies on the stored positions matching the current
' buffer, so every method refreshes them after it writes.
Imports MultiLangCommon
Imports MultiLangCommon.CodePointInfoLib
Imports EnvDTE
Imports MultiLangCommon.BufferPosLib
Imports MultiLangBase
Imports MultiLangProject
Imports MultiLangDteUtil

Module modSubStringInfo

#Disable Warning IDE0060 ' Unused parameter
    <System.Runtime.CompilerServices.Extension>
    Public Sub QuickInsertDisplayAttribEncoding(ByVal this As SourceStringInfo, ResouceName As String, ViewWrapper As TextViewWrapper, MLProject As ProjectInfoEx)
        MsgBox("Not yet supported by Roslyn version")
    End Sub
#Enable Warning IDE0060 ' Unused parameter


#Disable Warning IDE0060 ' Unused parameter
    <System.Runtime.CompilerServices.Extension>
    Public Sub QuickInsertValidationAttribEncoding(ByVal this As SourceStringInfo, ResouceName As String, ViewWrapper As TextViewWrapper, MLProject As ProjectInfoEx)
        MsgBox("Not yet supported by Roslyn version")
    End Sub
#Enable Warning IDE0060 ' Unused parameter

    <System.Runtime.CompilerServices.Extension>
    Public Async Function QuickInsertOuterStringAsync(ByVal this As SourceStringInfo, OuterString As String, ViewWrapper As TextViewWrapper) As System.Threading.Tasks.Task

        ' Both points come from the stored outer span. They must still match the buffer, or the
        ' wrong text is replaced.
        Dim leftEditPoint = ViewWrapper.EditPointAtLineAndOffset(this.OuterLine, this.OuterChar)
        Dim rightEditPoint = ViewWrapper.EditPointAtLineAndOffset(this.OuterEndLine, this.OuterEndChar)
        Await ViewWrapper.ReplaceTextAsync(leftEditPoint, rightEditPoint, OuterString)
        ' This is the right point's line after the replace minus the stored end line, which is the
        ' number of lines the new text adds or removes. EndOfStatement is shifted by the same
        ' amount. The value is read before SetOuterPosStartEnd2 records the new positions.
        Dim offset As Integer = rightEditPoint.Line - this.OuterEndLine

        this.SetOuterPosStartEnd2(leftEditPoint.Line, leftEditPoint.LineCharOffset, rightEditPoint.Line, rightEditPoint.LineCharOffset, OuterString)

        this.EndOfStatement += offset

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Async Function QuickInsertMlStringAsync(ByVal this As SourceStringInfo, NewStringID As Integer, ViewWrapper As TextViewWrapper, Optional ProjectProgLang As enumProgrammingLanguage = Nothing) As System.Threading.Tasks.Task
        ' The id is assigned before FabricateOuterString is called, so the rebuilt text is made
        ' after the change.
        this.StringID = NewStringID

        Dim OuterString As String = this.FabricateOuterString()
        Await QuickInsertOuterStringAsync(this, OuterString, ViewWrapper)

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Async Function QuickUpdateStringAsync(ByVal this As SourceStringInfo, NewString As String, ViewWrapper As TextViewWrapper, Optional ProjectProgLang As enumProgrammingLanguage = Nothing) As Threading.Tasks.Task
        ' The new escaped text is stored before the outer string is fabricated, as in
        ' QuickInsertMlStringAsync.
        this.EscapedText = NewString

        Dim OuterString As String = this.FabricateOuterString()
        Await QuickInsertOuterStringAsync(this, OuterString, ViewWrapper)

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Async Function QuickInsertAttribEncodingAsync(this As SourceStringInfo, NewStringID As Integer, ViewWrapper As TextViewWrapper) As System.Threading.Tasks.Task

        ' ####################################################################################
        ' ####################################################################################
        ' String value must already exist
        ' ####################################################################################
        ' ####################################################################################
        ' Modify String 
        ' ####################################################################################

        Dim TextDoc As TextDocument = ViewWrapper.TextDoc

        Dim AttribName As String = Nothing

        ' The rebuilt literal keeps the form of the current one: a verbatim @, an S or L prefix,
        ' or a plain quoted string.
        If this.IsVerbatim Then
            AttribName = $"@""{this.EscapedText}"""
        ElseIf this.IsSLiteral Then
            AttribName = $"S""{this.EscapedText}"""
        ElseIf this.IsLLiteral Then
            AttribName = $"L""{this.EscapedText}"""
        Else
            AttribName = $"""{this.EscapedText}"""
        End If
        ' An id of -1 leaves the literal bare. Any other id is put in front, so id 12 with text
        ' abc gives 12,"abc".
        If NewStringID <> -1 Then
            AttribName = $"{NewStringID},{AttribName}"
        End If

        Dim LeftEditPoint = TextDoc.CreateEditPoint()
        LeftEditPoint.MoveToLineAndOffset(this.OuterLine, this.OuterChar)
        Dim RightEditPoint = TextDoc.CreateEditPoint()
        RightEditPoint.MoveToLineAndOffset(this.OuterEndLine, this.OuterEndChar)
        Await ViewWrapper.ReplaceTextAsync(LeftEditPoint, RightEditPoint, AttribName)
        ' This copy keeps the literal's start after the replace, because LeftEditPoint is moved to
        ' the attribute name next.
        Dim LiteralStartPoint = LeftEditPoint.CreateEditPoint()

        ' The stored attribute position is used unchanged after the literal is replaced, so it
        ' holds only if the name lies before the literal.
        LeftEditPoint.MoveToLineAndOffset(this.AttribPosLine, this.AttribPosChar)

#Disable Warning BC42016
        Dim CurrentAttibName As String = LeftEditPoint.GetText(3)
#Enable Warning BC42016

        Dim isMLAttribPrefix As Boolean = CurrentAttibName = "ml_"

        ' The "ml_" prefix is inserted when an id is given and it is missing. It is deleted when
        ' the id is -1 and it is present. Otherwise the name is left as it is.
        If NewStringID <> -1 Then
            If isMLAttribPrefix Then
            Else
                Await ViewWrapper.InsertAsync(LeftEditPoint, "ml_")
            End If
        Else
            If isMLAttribPrefix Then

                Await ViewWrapper.DeleteAsync(LeftEditPoint, 3)
            Else
            End If

        End If


        this.SetOuterPosStartEnd2(LiteralStartPoint.Line, LiteralStartPoint.LineCharOffset, RightEditPoint.Line, RightEditPoint.LineCharOffset, AttribName)

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Async Function QuickInsertAttribEncodingAsync(this As SourceStringInfo, ResouceName As String, ViewWrapper As TextViewWrapper) As System.Threading.Tasks.Task

        ' ####################################################################################
        ' ####################################################################################
        ' String value must already exist
        ' ####################################################################################
        ' ####################################################################################
        ' Modify String 
        ' ####################################################################################

        Dim TextDoc As TextDocument = ViewWrapper.TextDoc

        Dim AttribName As String = Nothing

        ' A non-empty resource name replaces the literal with that name in plain quotes. An empty
        ' one rebuilds the literal from its escaped text.
        If ResouceName.HasContent() Then
            AttribName = $"""{ResouceName}"""
        ElseIf this.IsVerbatim Then
            AttribName = $"@""{this.EscapedText}"""
        ElseIf this.IsSLiteral Then
            AttribName = $"S""{this.EscapedText}"""
        ElseIf this.IsLLiteral Then
            AttribName = $"L""{this.EscapedText}"""
        Else
            AttribName = $"""{this.EscapedText}"""
        End If

        Dim LeftEditPoint = TextDoc.CreateEditPoint()
        LeftEditPoint.MoveToLineAndOffset(this.OuterLine, this.OuterChar)
        Dim RightEditPoint = TextDoc.CreateEditPoint()
        RightEditPoint.MoveToLineAndOffset(this.OuterEndLine, this.OuterEndChar)
        Await ViewWrapper.ReplaceTextAsync(LeftEditPoint, RightEditPoint, AttribName)
        Dim LiteralStartPoint = LeftEditPoint.CreateEditPoint()

        LeftEditPoint.MoveToLineAndOffset(this.AttribPosLine, this.AttribPosChar)

#Disable Warning BC42016
        Dim CurrentAttibName As String = LeftEditPoint.GetText(3)
#Enable Warning BC42016

        Dim isMLAttribPrefix As Boolean = CurrentAttibName = "ma_"

        ' Here the prefix is "ma_". It is deleted when no resource name is given and inserted when
        ' one is, mirroring the id overload.
        If ResouceName.IsNullOrEmpty() Then
            If isMLAttribPrefix Then
                Await ViewWrapper.DeleteAsync(LeftEditPoint, 3)
            Else
            End If
        Else
            If isMLAttribPrefix Then
            Else
                Await ViewWrapper.InsertAsync(LeftEditPoint, "ma_")
            End If

        End If


        this.SetOuterPosStartEnd2(LiteralStartPoint.Line, LiteralStartPoint.LineCharOffset, RightEditPoint.Line, RightEditPoint.LineCharOffset, AttribName)

    End Function

    Private Async Function RemoveAttibuteParameterAsync(this As SourceStringInfo, AttribCodeEl As CodeElement, ViewWrapper As TextViewWrapper) As System.Threading.Tasks.Task

        ' The span includes the element's attributes, and the overload below does the deletion.
        Dim AttribStart = AttribCodeEl.GetStartPoint(vsCMPart.vsCMPartWholeWithAttributes)
        Dim AttribEnd = AttribCodeEl.GetEndPoint(vsCMPart.vsCMPartWholeWithAttributes)

        Await RemoveAttibuteParameterAsync(this, AttribStart, AttribEnd, ViewWrapper)

    End Function


    ''' <summary>
    ''' This deletes one argument and a single separating comma. For Attr(a, b), removing b deletes
    ''' ", b" via the left scan. Removing a finds "(" first and then deletes "a, " via the right
    ''' scan.
    ''' </summary>
    Private Async Function RemoveAttibuteParameterAsync(this As SourceStringInfo, AttribStart As TextPoint, AttribEnd As TextPoint, ViewWrapper As TextViewWrapper) As System.Threading.Tasks.Task

        Dim FoundComma As Boolean = False

        Dim LeftPoint = AttribStart.CreateEditPoint()
        Dim RightPoint = AttribEnd.CreateEditPoint()

        Dim RemoveLeft As EditPoint = Nothing

        ' Search one unit to the left and find either start of function name or the initial comma
        Do
            LeftPoint.CharLeft()
            Dim CurrChar = LeftPoint.GetText(1)
            If CurrChar = "," Then
                FoundComma = True
                RemoveLeft = LeftPoint
                Exit Do
            ElseIf Not String.IsNullOrWhiteSpace(CurrChar) Then
                RemoveLeft = AttribStart.CreateEditPoint()
                Exit Do
            End If
        Loop While Not LeftPoint.AtStartOfDocument
        ' This is reached when only whitespace lies before the start of the document.
        If RemoveLeft Is Nothing Then
            RemoveLeft = AttribStart.CreateEditPoint()
        End If

        Dim RemoveRight As EditPoint = RightPoint
        ' The right scan runs only when no leading comma was found, so at most one comma is
        ' removed.
        If Not FoundComma Then

            Do
                Dim CurrChar As String = RightPoint.GetText(1)
                If CurrChar = "," Then
                    ' This steps past the comma so the deletion includes it and the whitespace
                    ' before it.
                    RightPoint.CharRight()
                    RemoveRight = RightPoint
                    Exit Do
                ElseIf RightPoint.AtEndOfDocument Then
                    RemoveRight = AttribEnd
                    Exit Do
                ElseIf Not String.IsNullOrWhiteSpace(CurrChar) Then
                    RemoveRight = AttribEnd
                    Exit Do
                End If
                RightPoint.CharRight(1)
            Loop
        End If

        Await ViewWrapper.DeleteAsync(RemoveLeft, RemoveRight)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Async Function ConvertInterpolatedStringAsync(this As SourceStringInfo, ViewWrapper As TextViewWrapper) As Threading.Tasks.Task(Of String)

        ' The regex matches a brace, then the shortest text up to "}", "," or ":". An alignment or
        ' format spec after the expression therefore stays in the string.
        Dim reg As New System.Text.RegularExpressions.Regex("\{(?<param>.*?)(\}|,|:)")
        Dim sb As New System.Text.StringBuilder(this.EscapedText)

        Dim matchlst = reg.Matches(this.EscapedText)
        Dim argList As String = ""
        Dim NewCodingX As Integer

        ' Matches are walked from last to first, so editing sb never shifts the indices of matches
        ' still to come. Each expression is replaced by its match index. Each argument is
        ' prepended, so argList ends up in source order. For Hi {name}, {n:D2} the result is "Hi
        ' {0}, {1:D2}", name, n.
        For I = matchlst.Count - 1 To 0 Step -1
            Dim match = matchlst(I)
            Dim grp = match.Groups("param")
            Dim ParamStr = grp.Value
            argList = $", {ParamStr}{argList}"
            sb.Remove(grp.Index, grp.Length)
            sb.Insert(grp.Index, $"{I}")

        Next I

        Dim NewModCodingX As String = sb.ToString
        Dim NewCoding = """" & NewModCodingX & """"

        Dim Prefix As String = "String.Format ( "
        Dim Postfix As String = " )"

        Dim NewOuterString = Prefix & NewCoding & argList & Postfix

        Await QuickInsertOuterStringAsync(this, NewOuterString, ViewWrapper)

        ' OuterChar now holds the start of the inserted call. The literal begins after the
        ' 16-character prefix, so with OuterChar 10 and an 8-character literal the span runs from
        ' 26 to 34. The start uses OuterLine and the end uses OuterEndLine with offsets from a
        ' single line.
        NewCodingX = this.OuterChar + Prefix.Length
        Dim EndCodingX = NewCodingX + NewCoding.Length

        NewOuterString = NewCoding
        this.SetOuterPosStartEnd2(this.OuterLine, NewCodingX, this.OuterEndLine, EndCodingX, NewCoding)

        ' The info now points at the plain format literal inside the call, without quotes, and is
        ' no longer marked as interpolated.
        this.EscapedText = NewModCodingX
        this.IsInterpolatedString = False

        Return NewModCodingX

    End Function

End Module
