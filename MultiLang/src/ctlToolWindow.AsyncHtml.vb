' Builds and navigates the grid rows for ASP/HTML components and XAML items in the tool window.
' After a scan, AddNodesAfterHtmlScanAsync hangs the shared parser's tree under a component row.
' ShowHtmlLineAsync and ShowXamlLineAsync open the component's code view and select the text a
' chosen row refers to. Before selecting HTML text, LineNumberCorrectHtmlAsync compares the row's
' recorded text with what the editor now holds. When they differ, it rescans the file and swaps in
' the matching new row through a Ref box, because Async methods cannot take ByRef parameters.
Imports EnvDTE
Imports MultiLangBase

Imports MultiLangCommon

Imports MultiLangProject
Imports Microsoft.VisualStudio.Threading
Imports System.Runtime.CompilerServices

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Returns the component row for foc, filled from modGlobal.HtmlParser.AspTree; the tree comes
    ''' from the shared parser, not from foc, so it reflects whatever that parser last produced.
    ''' </summary>
    Private Async Function AddNodesAfterHtmlScanAsync(foc As clsFormOrControl) As Task(Of clsLanguageGridRow)
        Dim fileNode As clsLanguageGridRow
        Dim componentPath As String
        Dim scanResults As HtmlScanResultsCache.HtmlScanResultsRow
        Dim stringInfo As HtmlStringInfo
        ' One boxed flag is passed to every AddAspNodesFlatListAsync call below, so a value set
        ' while adding one child is seen when adding the later ones.
        Dim scanAllHtml = New Ref(Of [Boolean])(False)

        stringInfo = modGlobal.HtmlParser.AspTree
        Dim pi As ProjectInfoEx = foc.MLProject

        componentPath = foc.InternalName
        ' The row is looked up or created under the project's controls root by main file; the
        ' fields below are reset either way, so a reused row keeps no stale text or type.
        fileNode = modNewGridsUtil.FindOrCreateEmptyComponentNode(pi.RootNodeControls.Nodes, foc.MainFile)
        fileNode.AssociatedObject = stringInfo
        Await modGlobal.CollapseOnMainThreadAsync(fileNode)
        fileNode.SortKey = componentPath
        fileNode.AssociatedObject = stringInfo
        fileNode.NodeType = enumNodeType.ntComponent
        fileNode.StringId = -1
        fileNode.IsHidden = False
        fileNode.OriginalText = ""
        Select Case foc.UiType
            Case enumFormOrControl.WebPage
                fileNode.ImageIndex = 83
            Case enumFormOrControl.WebPage
                fileNode.ImageIndex = 82
            Case enumFormOrControl.WebPage
                fileNode.ImageIndex = 84
            Case Else
                fileNode.ImageIndex = 87
        End Select

        ' The cached scan results, keyed by internal name, may hold a language for this component;
        ' when the row exists and that column is not null, its IETF tag is mapped back to a
        ' project language, otherwise foc keeps its current one.
        scanResults = pi.GetHtmlScanResults().FindByNodeName(componentPath)
        If scanResults IsNot Nothing Then
            If Not scanResults.IsCurrentLanguageNull Then
                foc.CurrentLanguage = pi.Languages.GetByIetfTag(scanResults.CurrentLanguage)
            End If
        End If

        ' Each top-level child is awaited in turn, so children are added one at a time in tree
        ' order.
        For Each childString In stringInfo.ChildNodes
            Await AddAspNodesFlatListAsync(childString, foc, fileNode, scanAllHtml)
        Next
        Return fileNode
    End Function

    ''' <summary>
    ''' Component, child-object and ASP rows are located through HtmlStringInfo positions, ASP
    ''' script rows through SourceStringInfo positions; any other row type does nothing.
    ''' </summary>
    Private Async Function ShowHtmlLineAsync(Node As clsLanguageGridRow) As Task
        Dim ok As [Boolean]
        Dim RefNode = New Ref(Of clsLanguageGridRow)(Node)
        Dim nodeType As enumNodeType = Node.NodeType

        ' Rows of the inferred-attribute family return without any selection.
        If IsSameBasicType(nodeType, enumNodeType.ntAspInferredAttrib) Then Return

        If nodeType = enumNodeType.ntComponent OrElse nodeType = enumNodeType.ntChildObject OrElse IsAsp(nodeType) Then
            Dim stringInfo As HtmlStringInfo

            stringInfo = CType(Node.AssociatedObject, HtmlStringInfo)
            If stringInfo IsNot Nothing _
                AndAlso stringInfo.OuterText.Length > 0 Then

                Dim Name As String
                Dim PItem As EnvDTE.ProjectItem

                Name = Node.ComponentName
                PItem = Node.MLProject.FormsAndControls.GetPitByInternalName(Name)
                ' Checks the recorded position against the editor text and may replace
                ' RefNode.Value with a row from a fresh scan; on False nothing is opened, and on
                ' True Node and stringInfo are re-read because the row may have changed.
                ok = Await LineNumberCorrectHtmlAsync(RefNode, True)
                If ok Then
                    Node = RefNode.Value
                    stringInfo = CType(Node.AssociatedObject, HtmlStringInfo)
                    ' An inferred attribute is selected through its parent element, so the whole
                    ' enclosing tag is highlighted.
                    If stringInfo.AspNodeType = enumAspNodeType.InferredAttribute Then stringInfo = stringInfo.Parent

                    Dim pvwin As EnvDTE.Window
                    Pvwin = PItem.Open(EnvDTE.Constants.vsViewKindCode)
                    Dim pvtextDoc As EnvDTE.TextDocument
                    pvtextDoc = CType(PItem.Document.Object(""), EnvDTE.TextDocument)
                    Pvwin.Visible = True

                    Try
                        With pvtextDoc.Selection
                            ' Moving to the end first and then extending back to the start selects
                            ' the outer text with the active point left at its start.
                            .MoveToLineAndOffset(stringInfo.OuterEnd.Line, stringInfo.OuterEnd.Column)
                            .MoveToLineAndOffset(stringInfo.OuterPos.Line, stringInfo.OuterPos.Column, True)
                        End With
                    Catch ex As Exception
                        ' A failed move is logged with the row's line and component name and not
                        ' rethrown, so the tool window is still shown.
                        Log("Error calling TextSelection.MoveToLineAndOffset()")
                        Log("Line: " & stringInfo.LineNumber)
                        Log("Name: " & Name)
                        Log(ex.GetType.ToString)
                        Log(ex.Message)
                        Log(ex.StackTrace)
                    End Try

                    ShowToolWindow()
                End If
            End If

        ElseIf IsAspScript(nodeType) Then
            Dim stringInfo As MultiLangCommon.SourceStringInfo

            stringInfo = CType(Node.AssociatedObject, MultiLangCommon.SourceStringInfo)
            If stringInfo IsNot Nothing Then

                Dim Name As String
                Dim PItem As EnvDTE.ProjectItem

                Name = Node.ComponentName
                PItem = Node.MLProject.FormsAndControls.GetPitByInternalName(Name)
                ok = Await LineNumberCorrectHtmlAsync(RefNode, True)
                If ok Then
                    Node = RefNode.Value
                    stringInfo = CType(Node.AssociatedObject, MultiLangCommon.SourceStringInfo)

                    Dim l0 = stringInfo.InnerLine

                    Dim pvwin As EnvDTE.Window
                    Pvwin = PItem.Open(EnvDTE.Constants.vsViewKindCode)
                    Dim pvtextDoc As EnvDTE.TextDocument
                    pvtextDoc = CType(PItem.Document.Object(""), EnvDTE.TextDocument)
                    Pvwin.Visible = True

                    With pvtextDoc.Selection
                        ' Same end-then-start order as the HTML branch, using the script info's
                        ' outer line and character fields; exceptions here are not caught.
                        .MoveToLineAndOffset(stringInfo.OuterEndLine, stringInfo.OuterEndChar)
                        .MoveToLineAndOffset(stringInfo.OuterLine, stringInfo.OuterChar, True)
                    End With

                    ShowToolWindow()
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Positions come from the shared XAML parser; the method returns quietly when the parser
    ''' reports none or the form is not found by internal name.
    ''' </summary>
    Private Async Function ShowXamlLineAsync(Node As clsLanguageGridRow) As Task
        Dim l1 = 0
        Dim c1 = 0
        Dim l2 = 0
        Dim c2 = 0
        Dim l3 = 0
        Dim pi As ProjectInfoEx = Node.MLProject
        ' (l1, c1) is the start; the end is (l2, c2) when l3 is negative, otherwise l3 is a
        ' character count to select from the start.
        Dim ok = modGlobal.XamlParser.GetLineAndColumn(Node, l1, c1, l2, c2, l3)

        If Not ok Then Return

        Dim formName As String = Node.ComponentName 'also sometimes called InternalName
        Dim rowFormAccess = pi.FormsAndControls.FindByInternalName(formName)
        If rowFormAccess Is Nothing Then Return

        Dim targetXaml = rowFormAccess.MainPit

        Dim IsOpen = targetXaml.IsOpen(EnvDTE.Constants.vsViewKindCode)
        Dim pvwin = targetXaml.Open(EnvDTE.Constants.vsViewKindCode)
        Dim pvTextDoc = CType(targetXaml.Document.Object(""), TextDocument)

        ' Any exception in this block is swallowed, so the selection may be partial and
        ' ShowToolWindow is then skipped.
        Try
            'workaround for Microsoft bug? Exception thrown if window not activated
            pvwin.Activate()
            Dim selection = pvTextDoc.Selection
            selection.MoveToLineAndOffset(l1, c1)
            If l3 < 0 Then
                selection.MoveToLineAndOffset(l2, c2, True)
            Else
                ' Example: l3 = 12 selects the 12 characters to the right of (l1, c1), ignoring l2
                ' and c2.
                selection.CharRight(True, l3)
            End If

            ' The delay and yield let pending UI messages run before the switch back to the main
            ' thread that shows the tool window.
            Await Task.Delay(100)

            'workaround since DataGridView.ClearSelection() blanks out the status bar
            'messages, at least in combination with other code.
            Await Task.Yield()
            Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

            ShowToolWindow()
        Catch
        End Try
    End Function

    'This function is called from the Open Component dialog.  It checks that
    'the current row lines up with what is in the Xaml file.  If not, it rescans.
    'So if row is not Nothing on input, it will always be non-Nothing on output
    Private Async Function LineNumberCorrectHtmlAsync(RefNode As Ref(Of clsLanguageGridRow), Reselect As [Boolean]) As Task(Of [Boolean])
        Dim nodeType As enumNodeType
        Dim orgText As String
        Dim compName As String
        Dim sEditText As String
        Dim epEnd As EnvDTE.EditPoint
        Dim clsFoc As clsFormOrControl
        Dim PItem As EnvDTE.ProjectItem
        Dim stringInfo As HtmlStringInfo
        Dim sourceInfo As SourceStringInfo
        Dim filters As List(Of clsLanguageGridRow)
        Dim matchCount As Integer
        Dim rescanInProgress As [Boolean]

        Dim row As clsLanguageGridRow

        row = RefNode.Value
        epEnd = Nothing
        sEditText = String.Empty
        orgText = ""
        compName = Nothing
        clsFoc = Nothing
        PItem = Nothing
        nodeType = row.NodeType
        Dim databaseName As String = Nothing
        stringInfo = Nothing
        sourceInfo = Nothing

        ' Despite its name, this flag is the result: True means the row's position can be used as
        ' is, needs no check, or was replaced by a single matching row after a rescan; False means
        ' none of these.
        rescanInProgress = False
        ' Not-translatable, inferred-attribute and inferred-text types return True at once with
        ' RefNode unchanged; ntUndefined and other types go on to the checks.
        If nodeType = enumNodeType.ntUndefined Then
            rescanInProgress = False
        ElseIf IsNotTranslatable(nodeType) Then
            rescanInProgress = True
        ElseIf IsSameBasicType(nodeType, enumNodeType.ntAspInferredAttrib) Then
            rescanInProgress = True
        ElseIf IsSameBasicType(nodeType, enumNodeType.ntAspTagInferredText) Then
            rescanInProgress = True
        End If

        If Not rescanInProgress Then
            If nodeType = enumNodeType.ntUndefined OrElse IsAsp(nodeType) Then
                stringInfo = CType(row.AssociatedObject, HtmlStringInfo)
            ElseIf IsAspScript(nodeType) Then
                sourceInfo = CType(row.AssociatedObject, SourceStringInfo)
            End If

            If nodeType = enumNodeType.ntUndefined OrElse IsAsp(nodeType) Then
                ' An ASP or undefined row with empty outer text has nothing to compare, so it is
                ' accepted without reading the editor.
                If stringInfo.OuterText.IsNullOrEmpty Then
                    rescanInProgress = True
                End If
            End If
        End If

        If Not rescanInProgress Then
            compName = row.ComponentName

            ' A found component without a main project item throws instead of returning False.
            clsFoc = row.MLProject.FormsAndControls.FindByInternalName(compName)
            If clsFoc Is Nothing Then
            Else
                PItem = clsFoc.MainPit
                If PItem Is Nothing Then
                    Throw New ApplicationException($"Failed to get ProjectItem for Component {compName} in LineNumberCorrectHtml")
                End If

                Using textView As New TextViewWrapper(PItem, False)
                    With textView
                        If nodeType = enumNodeType.ntUndefined OrElse IsAsp(nodeType) Then
                            orgText = stringInfo.OuterText
                            databaseName = stringInfo.DatabaseName
                            'The TextComment characters are sometimes not counted! Why??
                            'Therfore, try-catch
                            Try
                                Dim epStart = .EditPointAtLineAndOffset(stringInfo.LineNumber, stringInfo.ColumnNumber)
                                ' Reads exactly as many characters as the stored outer text
                                ' counts, from its recorded line and column; if that position no
                                ' longer exists, sEditText stays empty and cannot equal the
                                ' non-empty orgText.
                                sEditText = epStart.GetText(stringInfo.OuterTextCharacterCount())
                            Catch ex As Exception
                                sEditText = String.Empty
                            End Try
                            ' On matching outer text, undefined rows are accepted; rows whose
                            ' inner range lies outside the outer range are accepted only if the
                            ' inner text still equals OriginalText (e.g. outer 100–140 with inner
                            ' at 150); all others are accepted.
                            If sEditText = orgText Then
                                If nodeType = enumNodeType.ntUndefined Then
                                    rescanInProgress = True
                                ElseIf stringInfo.InnerPos.AbsoluteOffset < stringInfo.OuterPos.AbsoluteOffset OrElse
                                       stringInfo.InnerPos.AbsoluteOffset >= stringInfo.OuterEnd.AbsoluteOffset Then
                                    sEditText = .EditPointAtLineAndOffset(stringInfo.InnerPos.Line, stringInfo.InnerPos.Column). _
                                              GetText(stringInfo.InnerLen)

                                    If sEditText = row.OriginalText Then
                                        rescanInProgress = True
                                    End If
                                Else
                                    rescanInProgress = True
                                End If
                            End If
                        ElseIf IsAspScript(nodeType) Then
                            orgText = sourceInfo.OuterText
                            Try
                                Dim epStart = .EditPointAtLineAndOffset(sourceInfo.OuterLine, sourceInfo.OuterChar)
                                epEnd = .EditPointAtLineAndOffset(sourceInfo.OuterEndLine, sourceInfo.OuterEndChar)
                                ' For script rows the text between the stored start and end points
                                ' is compared whole instead of by a character count.
                                sEditText = epStart.GetText(epEnd)
                            Catch ex As Exception
                                sEditText = String.Empty
                            End Try
                            If sEditText = orgText Then
                                rescanInProgress = True
                            End If
                        End If
                    End With
                End Using
            End If
        End If

        ' Mismatch path: the component file is rescanned without a progress display, and the new
        ' tree is searched for the same string.
        If Not rescanInProgress Then
            stringInfo = Nothing
            sourceInfo = Nothing

            Dim newRow = Await RescanSingleHtmlFileAsync(clsFoc, enumProgress.WithoutProgress)

            Dim compareValue = newRow
            Dim compareNode As clsLanguageGridRow = Nothing
            matchCount = 0
            ' An undefined row maps to the new component row itself.
            If nodeType = enumNodeType.ntUndefined Then
                compareNode = compareValue
                matchCount = 1
            Else
                filters = New List(Of clsLanguageGridRow)
                ' Among translatable rows of the same basic type, an ASP match uses DatabaseName
                ' when both sides have one and outer text otherwise; the first match is kept and
                ' every match is counted.
                GetTranslatableNodes(compareValue.Nodes, filters)
                For Each tempRow In filters
                    If IsSameBasicType(tempRow.NodeType, nodeType) Then
                        If IsAsp(nodeType) Then
                            stringInfo = CType(tempRow.AssociatedObject, HtmlStringInfo)
                            If databaseName IsNot Nothing AndAlso stringInfo.DatabaseName IsNot Nothing Then
                                If stringInfo.DatabaseName = databaseName Then
                                    If compareNode Is Nothing Then compareNode = tempRow
                                    matchCount += 1
                                End If
                            ElseIf stringInfo.OuterText = orgText Then
                                If compareNode Is Nothing Then compareNode = tempRow
                                matchCount += 1
                            End If
                        ElseIf IsAspScript(nodeType) Then
                            sourceInfo = DirectCast(tempRow.AssociatedObject, MultiLangCommon.SourceStringInfo)
                            If sourceInfo.OuterText = orgText Then
                                If compareNode Is Nothing Then compareNode = tempRow
                                matchCount += 1
                            End If
                        End If
                    End If
                Next
            End If
            ' Only a unique match is accepted: two identical strings give matchCount = 2, so the
            ' result stays False and RefNode is left unchanged.
            If matchCount = 1 Then
                rescanInProgress = True
                RefNode.Value = compareNode
                ' The global grid's selection is cleared first, so only the replacement row ends
                ' up selected.
                If Reselect Then
                    CType(modGlobal.tgvControlsGlobal, System.Windows.Forms.DataGridView).ClearSelection()
                    compareNode.Selected = True
                End If
            End If
        End If
        Return rescanInProgress
    End Function

End Class
