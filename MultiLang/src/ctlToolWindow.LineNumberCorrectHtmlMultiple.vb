' Checks whether the translatable strings recorded for one component still sit at their recorded
' positions in an open text view. If any string has moved, it rescans the file and swaps each
' stale grid row for its match in the fresh scan. It also switches the hidden state of HTML rows
' in three places: the document's meta resource key, the row and its string info, and the
' project's stored property. The grid cell is then repainted. A mismatch check runs before any
' rescan, and text edits come before the state and database updates.
Option Explicit On
Option Strict On

Imports EnvDTE80
Imports Microsoft.VisualStudio
Imports MultiLangCommon

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns True only when a mismatch was found and the rescan and row replacement ran. Nodes is
    ''' changed in place: each stale row of this project and component is either replaced at its
    ''' index or dropped, and rows of other projects or components are never touched.
    ''' </summary>
    Private Async Function LineNumberCorrectHtmlMultipleAsync(ByVal Nodes As List(Of clsLanguageGridRow), ByVal CompName As String,
            ByVal ViewWrapper As TextViewWrapper, ByVal foc As clsFormOrControl, Optional ByVal Reselect As Boolean = True) As Task(Of Boolean)
        Dim blnNoMatch As Boolean

        Dim htmlScan As HtmlStringInfo
        Dim ex1 As System.Exception
        Dim swr As MultiLangCommon.SourceStringInfo
        Dim strInnerText, strOuterText As String
        Dim ep1 As EnvDTE.EditPoint
        Dim ep2 As EnvDTE.EditPoint
        Dim ex2 As System.Exception
        Dim netNew As clsLanguageGridRow

        Dim Node As clsLanguageGridRow
        Dim nodeFound As clsLanguageGridRow
        Dim count As Integer
        Dim netNewNodes As List(Of clsLanguageGridRow)
        Dim intCount As Integer
        Dim netNode1 As clsLanguageGridRow
        Dim nodeBs As HtmlStringInfo
        Dim nodeCs As SourceStringInfo
        Dim strNodeSrcText As String
        Dim proj1 As MultiLangProject.ProjectInfoEx
        Dim selectedNodes As IEnumerable(Of clsLanguageGridRow)

        blnNoMatch = False
        proj1 = foc.MLProject
        ' This query is deferred, so the Count() call during replacement re-enumerates the Nodes
        ' list as it is at that moment, not a snapshot taken here.
        selectedNodes = Nodes.Where(Function(n) n.MLProject Is proj1 AndAlso n.ComponentName = CompName)

        For Each Node In selectedNodes
            If IsAsp(Node.NodeType) Then
                ' Confirm: Does offset need to be corrected.   Does the inner text match.
                ' If everything lines up, continue onto the next node
                If IsSameBasicType(Node.NodeType, enumNodeType.ntAspInferredAttrib) OrElse IsSameBasicType(Node.NodeType, enumNodeType.ntAspTagInferredText) Then
                    ' Inferred attributes and inferred tag text are not compared with the document
                    ' and never trigger a rescan.
                    Continue For
                End If
                htmlScan = CType(Node.AssociatedObject, HtmlStringInfo)
                strInnerText = String.Empty
                Try
                    ' Reads exactly OuterTextCharacterCount characters starting at the recorded
                    ' line and column, so a string that has shifted by even one character fails to
                    ' match.
                    ep1 = ViewWrapper.EditPointAtLineAndOffset(htmlScan.LineNumber, htmlScan.ColumnNumber)
                    strOuterText = ep1.GetText(htmlScan.OuterTextCharacterCount)
                    If strOuterText <> htmlScan.OuterText Then
                        blnNoMatch = True
                    Else
                        ' The inner text needs a check of its own only when its start lies outside
                        ' the outer span that was just verified. For example, with the outer span
                        ' at offsets 100 to 150 and the inner start at 160, the inner text is read
                        ' and compared.
                        If htmlScan.InnerPos.AbsoluteOffset < htmlScan.OuterPos.AbsoluteOffset OrElse htmlScan.InnerPos.AbsoluteOffset >= htmlScan.OuterEnd.AbsoluteOffset Then
                            ep1 = ViewWrapper.EditPointAtLineAndOffset(htmlScan.InnerPos.Line, htmlScan.InnerPos.Column)
                            If ep1.GetText(htmlScan.InnerLen) <> htmlScan.OriginalText Then
                                blnNoMatch = True
                            End If
                        End If
                    End If
                Catch ex1
                    ' Any failure to build or read an edit point, such as a position that no
                    ' longer exists, counts as a mismatch.
                    blnNoMatch = True
                End Try
                If blnNoMatch Then
                    Log($"Line number incorrect in {CompName}")

                    ' One mismatch is enough to force the rescan, so the remaining rows are not
                    ' checked.
                    Exit For
                End If
            ElseIf IsAspScript(Node.NodeType) Then
                swr = CType(Node.AssociatedObject, SourceStringInfo)
                strNodeSrcText = swr.OuterText
                strOuterText = String.Empty
                Try
                    ep1 = ViewWrapper.EditPointAtLineAndOffset(swr.OuterLine, swr.OuterChar)
                    ep2 = ViewWrapper.EditPointAtLineAndOffset(swr.OuterEndLine, swr.OuterEndChar)
                    ' GetText with a second edit point returns the text between the recorded start
                    ' and end of the script block.
                    strOuterText = ep1.GetText(ep2)
                    If strOuterText <> strNodeSrcText Then
                        blnNoMatch = True
                    End If
                    If Not blnNoMatch Then
                        ' For these disabled script types whose line is hidden, the hide marker
                        ' text must also still match RegExServerSideMlHide, or the row is treated
                        ' as stale.
                        If (Node.NodeType = enumNodeType.ntAspScriptEqualsDisabled OrElse Node.NodeType = enumNodeType.ntAspScriptHashDisabled) Then
                            If swr.IsHiddenLine Then
                                ep1 = ViewWrapper.EditPointAtLineAndOffset(swr.MlHidePos.Line, swr.MlHidePos.Column)
                                ep2 = ViewWrapper.EditPointAtLineAndOffset(swr.MlHideEnd.Line, swr.MlHideEnd.Column)
                                strOuterText = ep1.GetText(ep2)
                                If Not RegExServerSideMlHide.IsMatch(strOuterText) Then
                                    blnNoMatch = True
                                End If
                            End If
                        End If
                    End If
                Catch ex2
                    blnNoMatch = True
                End Try
            End If
            ' Stops the loop after a script-row mismatch as well, because the HTML branch exits on
            ' its own.
            If blnNoMatch Then Exit For
        Next

        ' If we found a node that's not the same as the expected text, then we should 
        ' see if it's worthwhile to re-scan.  Once we re-scan, we need to re-view all
        ' the html nodes to make sure we correctly identify the replaced nodes.

        If blnNoMatch Then
            ' Rescans the whole file without a progress display, and the stale rows are then
            ' matched against this fresh scan.
            netNew = Await Me.RescanSingleHtmlFileAsync(foc, enumProgress.WithoutProgress)

            netNewNodes = New List(Of clsLanguageGridRow)
            ' Flattens the rescanned tree into a list of translatable rows to use as candidates.
            GetTranslatableNodes(netNew.Nodes, netNewNodes)
            Log($"Examining {Nodes.Count} selected nodes")
            ' Walks backwards so that RemoveAt and Insert at the current index never shift rows
            ' that have not been visited yet.
            For count = Nodes.Count - 1 To 0 Step -1
                netNode1 = Nodes(count)
                Dim netNodeType As enumNodeType = netNode1.NodeType

                nodeFound = Nothing
                intCount = 0
                If netNode1.MLProject Is proj1 AndAlso netNode1.ComponentName = CompName Then
                    ' If this node needs to be compared to html, do the special work
                    If IsAsp(netNodeType) Then
                        nodeBs = CType(netNode1.AssociatedObject, HtmlStringInfo)
                        Dim foundNode As HtmlStringInfo = Nothing
                        Dim strOuterHtml As String = nodeBs.OuterText
                        Dim dbName As String = nodeBs.DatabaseName
                        ' When both the old and the candidate strings have valid database names,
                        ' they are matched by name. Otherwise they are matched by outer text.
                        ' Every match is counted and the first is kept, so two matches leave the
                        ' row unresolved.
                        Dim reloc As Boolean = nodeBs.DatabaseNameValid
                        For Each netNewNode1 In netNewNodes
                            If IsSameBasicType(netNewNode1.NodeType, netNodeType) Then
                                foundNode = CType(netNewNode1.AssociatedObject, HtmlStringInfo)
                                If reloc AndAlso foundNode.DatabaseNameValid Then
                                    If foundNode.DatabaseName = dbName Then
                                        If nodeFound Is Nothing Then nodeFound = netNewNode1
                                        intCount += 1
                                    End If
                                Else
                                    If foundNode.OuterText = strOuterHtml Then
                                        If nodeFound Is Nothing Then nodeFound = netNewNode1
                                        intCount += 1
                                    End If
                                End If
                            End If
                        Next
                    ElseIf IsAspScript(netNodeType) Then
                        nodeCs = CType(netNode1.AssociatedObject, MultiLangCommon.SourceStringInfo)
                        Dim foundNode As MultiLangCommon.SourceStringInfo = Nothing
                        Dim strOuterHtml As String = nodeCs.OuterText
                        For Each netNewNode1 In netNewNodes
                            If IsSameBasicType(netNewNode1.NodeType, netNodeType) Then
                                foundNode = CType(netNewNode1.AssociatedObject, SourceStringInfo)
                                If foundNode.OuterText = strOuterHtml Then
                                    If nodeFound Is Nothing Then
                                        nodeFound = netNewNode1
                                        intCount = 1
                                    Else
                                        Dim prev As SourceStringInfo = CType(nodeFound.AssociatedObject, SourceStringInfo)
                                        Dim vertOff As Integer = Math.Abs(prev.OuterLine - nodeCs.OuterLine)
                                        Dim newOff As Integer = Math.Abs(foundNode.OuterLine - nodeCs.OuterLine)

                                        ' A closer candidate resets the count to 1, and a farther
                                        ' one is ignored.
                                        If newOff < vertOff Then
                                            nodeFound = netNewNode1
                                            intCount = 1
                                        ElseIf newOff = vertOff Then
                                            ' Try the horizontal offset
                                            Dim horzOff As Integer = Math.Abs(prev.OuterChar - nodeCs.OuterChar)
                                            Dim newHorzOff As Integer = Math.Abs(foundNode.OuterChar - nodeCs.OuterChar)

                                            If newHorzOff < horzOff Then
                                                nodeFound = netNewNode1
                                                intCount = 1
                                            ElseIf horzOff = newHorzOff Then
                                                ' An exact tie on both line and column distance
                                                ' makes the match ambiguous, and the row is then
                                                ' removed.
                                                intCount += 1
                                            End If
                                        End If

                                    End If
                                End If
                            End If
                        Next
                    End If
                    ' The stale row is always removed. It is put back as the new row only when
                    ' exactly one candidate matched, so zero or several matches leave it out of
                    ' the list.
                    Nodes.RemoveAt(count)
                    If intCount = 1 Then
                        Log($"Replacing node {netNode1.Name} with node {nodeFound.Name}")
                        Nodes.Insert(count, nodeFound)
                        If Reselect Then
                            nodeFound.Selected = True
                            ' The grid scrolls to the replaced row only when a single row is
                            ' involved, so that a multi-row update does not jump around.
                            If selectedNodes.Count() = 1 Then
                                EnsureRowVisible(tgvControlsGlobal, nodeFound.VirtualIndex)
                            End If
                        End If
                    Else
                        Log($"Removing node {netNode1.Name}, {intCount} potential matches found.")
                    End If
                End If
            Next
        End If

        Return blnNoMatch

    End Function

    ''' <summary>
    ''' Updates the row's hidden flag, the string type, and the stored project property without
    ''' editing the document text. The grid cell is repainted afterwards.
    ''' </summary>
    Private Async Function SetHiddenHtmlStateAsync(Node As clsLanguageGridRow, NewHiddenState As Boolean) As Task
        Dim htmlSi As HtmlStringInfo = CType(Node.AssociatedObject, HtmlStringInfo)
        Dim theProject As MultiLangProject.ProjectInfoEx = Node.MLProject
        Dim prop As MultiLangProjectDatabase.IControlProperty

        ' Hiding is skipped entirely for a row whose type IsEnabled reports as true, and showing
        ' is always applied.
        If NewHiddenState AndAlso IsEnabled(Node.NodeType) Then
            ' Don't make a disabled node physically hidden

        Else
            Node.IsHidden = NewHiddenState

            If NewHiddenState Then
                htmlSi.StringType = enumHtmlStringType.Hidden
            Else
                htmlSi.StringType = enumHtmlStringType.Basic
            End If

            ' The property is stored only for strings that have a database name. A missing
            ' property is created with the new hidden state, while an existing one has its hidden
            ' flag updated. Both paths then save the property.
            If htmlSi.DatabaseName IsNot Nothing Then
                prop = theProject.ProjectInfo.FindProperty(Node.ComponentName, htmlSi.DatabaseName)
                If prop Is Nothing Then
                    prop = Await theProject.ProjectInfo.AddPropertyAsync(Node.ComponentName, htmlSi.DatabaseName,
                                -1, False, htmlSi.ResourceName, NewHiddenState)
                Else
                    Await theProject.ProjectInfo.SetHiddenAsync(prop, NewHiddenState)
                End If
                Await theProject.ProjectInfo.SavePropertyAsync(prop)
            End If

            ' Only rows with a non-negative virtual index are repainted, and only their
            ' first-column cell is invalidated.
            If Node.VirtualIndex >= 0 Then tgvControlsGlobal.InvalidateCell(0, Node.VirtualIndex)
        End If
    End Function

    ''' <summary>
    ''' Does nothing when the row is already in the requested state. The document text is changed
    ''' first: a meta resource key is inserted to hide the row and removed to show it. The row and
    ''' database state are updated only after that.
    ''' </summary>
    Private Async Function ShowOrHideHtmlNodeCoreAsync(ByVal NewHiddenState As Boolean, ByVal Node As clsLanguageGridRow, ViewWrapper As TextViewWrapper) As Task
        If Node.IsHidden = NewHiddenState Then Exit Function

        If NewHiddenState AndAlso IsEnabled(Node.NodeType) Then
            ' Don't make a disabled node physically hidden
        Else
            If NewHiddenState Then
                Await InsertMetaResourceKeyExAsync(Node, True, ViewWrapper)
            Else
                Await RemoveMetaResourceKeyExAsync(Node, ViewWrapper)
            End If

            Await SetHiddenHtmlStateAsync(Node, NewHiddenState)
        End If

        ' Any hide request, even one skipped above, moves the UI out of ShowAll mode and raises
        ' the change notification so that bound controls refresh.
        If NewHiddenState AndAlso HiddenModeForUI = HiddenModeUI.ShowAll Then
            HiddenModeForUI = HiddenModeUI.PartiallyHidden
            OnPropertyChanged("HiddenModeForUI")
        End If
    End Function

End Class
