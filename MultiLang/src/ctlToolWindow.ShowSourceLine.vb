' Moves the editor selection to the source text behind a language-grid row, and keeps grid rows in
' step with edited files by rescanning. ShowSourceLineAsync handles source-code rows and Razor
' rows. For a source row whose file is in the Roslyn project, it first checks the row with
' LineNumberCorrectMultipleRoslynAsync and then selects the node's mapped span in the active text
' view. Otherwise it opens the component through EnvDTE, compares the selected text with the
' stored OuterText and rescans on a mismatch. Both correction methods stop at the first stale row,
' rescan the component once, then replace or drop matching rows in the list in place.
Imports System.ComponentModel

Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Text
Imports Microsoft.VisualStudio.TextManager.Interop

Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangServices
Imports MultiLangServices.GlobalService

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Picks one of three paths: Roslyn selection, EnvDTE selection with optional rescan, or Razor
    ''' selection. Only the EnvDTE rescan path writes a matched replacement node back through
    ''' RefNode, so the caller can pick up the new row.
    ''' </summary>
    Private Async Function ShowSourceLineAsync(RefNode As Ref(Of clsLanguageGridRow)) As Task(Of Boolean)
        Dim Ret As Boolean = False

        Dim Node As clsLanguageGridRow = RefNode.Value
        If IsSourceCode(Node.NodeType) Then
            Dim SourceNode As clsSourceNode = TryCast(Node, clsSourceNode)
            If SourceNode IsNot Nothing Then
                Dim CompName As String = Node.ComponentName
                Dim MLProject As ProjectInfoEx = Node.MLProject
                ' Starts True so that a missing ParserInfo or a text mismatch leads to a rescan;
                ' only an exact match of the selected text with OuterText clears it.
                Dim Rescan As Boolean = True

                Dim f As clsFile = Node.File

                Dim SysProject As Microsoft.CodeAnalysis.Project = MLProject.RoslynProject
                Dim Doc As Microsoft.CodeAnalysis.Document = Nothing
                If SysProject IsNot Nothing Then
                    ' Paths are compared after lowercasing both sides, so a difference only in
                    ' letter case still matches; the first matching document wins.
                    Doc = SysProject.Documents.FirstOrDefault(Function(d As Microsoft.CodeAnalysis.Document) As Boolean
                                                                  Return d.FilePath.ToLower = f.FullPath.ToLower
                                                              End Function)
                End If

                If Doc IsNot Nothing Then

                    Dim st As SyntaxTree = Await Doc.GetSyntaxTreeAsync()
                    Dim Root As SyntaxNode = st.GetRoot()

                    Dim cText As SourceText = Await Doc.GetTextAsync()

                    Dim UpdateNodes As New List(Of clsLanguageGridRow)

                    ' The correction method works on lists and replaces or removes entries in
                    ' place, so the single node is wrapped in a one-element list and read back
                    ' afterwards.
                    UpdateNodes.Add(Node)

                    ' A True result means a rescan ran. An empty list then means the node was
                    ' dropped, either because the rescan returned nothing or because no fresh node
                    ' matched it.
                    If Await LineNumberCorrectMultipleRoslynAsync(UpdateNodes, MLProject, CompName, f, st, Root, cText) Then
                        If UpdateNodes.Count = 0 Then
                            Node = Nothing
                            SourceNode = Nothing
                        Else
                            Node = UpdateNodes(0)
                            SourceNode = TryCast(Node, clsSourceNode)
                        End If
                    End If

                    ' Read again after the awaited correction, so Doc comes from the project's
                    ' RoslynProject value at this point rather than the one captured earlier.
                    SysProject = MLProject.RoslynProject

                    Doc = SysProject.Documents.FirstOrDefault(Function(d As Microsoft.CodeAnalysis.Document) As Boolean
                                                                  Return d.FilePath.ToLower = f.FullPath.ToLower
                                                              End Function)
                    ' When correction dropped the node, SourceNode is Nothing here and nothing is
                    ' selected, but the tool window is still shown.
                    If SourceNode IsNot Nothing Then
                        If SourceNode.ParserInfo Is Nothing Then
                            Log("Unexpected SourceNode.ParserInfo = null in ShowSourceLine")
                        ElseIf SourceNode.ParserInfo.RoslynSyntaxNode Is Nothing Then
                            Log("Unexpected SourceNode.ParserInfo.RoslynSyntaxNode = null in ShowSourceLine")
                        Else
                            Dim loc As Microsoft.CodeAnalysis.Location = SourceNode.ParserInfo.RoslynSyntaxNode.GetLocation()
                            If loc Is Nothing Then
                                Log("Unexpected loc = null in ShowSourceLine")
                            Else
                                ' The mapped span follows #line directives. Its line and character
                                ' values are zero-based, which is what IVsTextView.SetSelection
                                ' expects, so they are passed without adjustment.
                                Dim LinePosSpan As FileLinePositionSpan = loc.GetMappedLineSpan
                                Dim StartPos As LinePosition = LinePosSpan.StartLinePosition
                                Dim EndPos As LinePosition = LinePosSpan.EndLinePosition

                                Dim pTextView As IVsTextView = Nothing
                                ' Opening with activation set makes the document the active view,
                                ' so GetActiveView with the must-have-focus flag set to 1 returns
                                ' the view that is then selected in.
                                DirectCast(VSWorkspace, Workspace).OpenDocument(Doc.Id, True)
                                GlobalService.VSTextManager.GetActiveView(1, Nothing, pTextView)
                                pTextView.SetSelection(StartPos.Line, StartPos.Character, EndPos.Line, EndPos.Character)
                            End If
                        End If
                    End If
                Else
                    ' No Roslyn document was found for the file, so the component is opened
                    ' through EnvDTE and its TextDocument is used for selection instead.
                    Dim win As EnvDTE.Window = MLProject.FormsAndControls.GetPitByInternalName(CompName).Open("{7651A703-06E5-11D1-8EBD-00A0C90F26EA}")
                    Dim TextDoc As EnvDTE.TextDocument = CType(win.Document.Object(), EnvDTE.TextDocument)

                    win.Visible = True

                    Try
                        If SourceNode.ParserInfo IsNot Nothing Then
                            Dim TextSel As EnvDTE.TextSelection = TextDoc.Selection
                            ' The first move collapses the selection at the stored start and the
                            ' second extends it to the stored end. TextSel.Text is then exactly
                            ' the stored span, and equality with OuterText shows the 1-based
                            ' EnvDTE positions are still valid.
                            TextSel.MoveToLineAndOffset(SourceNode.ParserInfo.OuterLine, SourceNode.ParserInfo.OuterChar, False)
                            TextSel.MoveToLineAndOffset(SourceNode.ParserInfo.OuterEndLine, SourceNode.ParserInfo.OuterEndChar, True)
                            If TextSel.Text = SourceNode.ParserInfo.OuterText Then
                                Rescan = False
                            End If
                        End If
                        If Rescan Then
                            ' The wrapper is disposed when the Using block ends, after the rescan
                            ' and the reselection have finished.
                            Using ViewWrapper As New TextViewWrapper(f.Pit, False)
                                Log("Rescanning {0} in ShowSourceLine", f.InternalName)
                                Dim rn As clsLanguageGridRow = Await RescanSourceSingleComponentAsync(f)
                                If rn IsNot Nothing Then
                                    Dim UsedNodes As New List(Of clsLanguageGridRow)
                                    ' A fresh, empty UsedNodes list is passed because only this
                                    ' one node is being matched.
                                    Dim NewNode As clsLanguageGridRow = MatchUpNodeSourceCode(Node, rn.Nodes, UsedNodes)
                                    If NewNode IsNot Nothing Then
                                        Node = NewNode
                                        RefNode.Value = NewNode
                                        SourceNode = TryCast(Node, clsSourceNode)
                                        Node.Selected = True
                                        With TextDoc.Selection
                                            ' The new selection starts at the inner position
                                            ' rather than the outer one used for checking, and its
                                            ' length is taken from OriginalText.
                                            .MoveToLineAndOffset(SourceNode.ParserInfo.InnerLine, SourceNode.ParserInfo.InnerChar, False)
                                            If SourceNode.IsVerbatim Then
                                                ' For verbatim text spanning several lines, one
                                                ' character per line spanned is subtracted from the
                                                ' length. For example, OuterLine 10 and OuterEndLine
                                                ' 12 give LineCount 2, so a 40-character
                                                ' OriginalText extends the selection by 38
                                                ' characters from the active point.
                                                Dim LineCount As Integer = SourceNode.ParserInfo.OuterEndLine - SourceNode.ParserInfo.OuterLine
                                                Dim SelLength As Integer = SourceNode.OriginalText.Length - LineCount
                                                .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset + SelLength, True)
                                            Else
                                                ' Non-verbatim text is selected by extending right
                                                ' by the full OriginalText length.
                                                .CharRight(True, SourceNode.OriginalText.Length)
                                            End If
                                        End With
                                    End If
                                End If
                            End Using
                        End If
                    Catch ex As Exception
                        ' The exception is logged and not rethrown, so ShowToolWindow below still
                        ' runs after a failed selection.
                        Log("Error calling TextSelection.MoveToLineAndOffset()")
                        Log("Line: " & SourceNode.LineNumber)
                        Log("Name: " & CompName)
                        Log(ex.GetType().ToString())
                        Log(ex.Message)
                        Log(ex.StackTrace)
                    End Try
                End If
                ShowToolWindow()
            End If
        ElseIf IsRazor(Node.NodeType) Then
            Dim RazorNode As clsRazorNode = TryCast(Node, clsRazorNode)
            If RazorNode IsNot Nothing Then
                Dim CompName As String = Node.ComponentName
                Dim win As EnvDTE.Window = Node.MLProject.FormsAndControls.Files.GetPitByInternalName(CompName).Open("{7651A703-06E5-11D1-8EBD-00A0C90F26EA}")
                Dim TextDoc As EnvDTE.TextDocument = CType(win.Document.Object(), EnvDTE.TextDocument)

                Try
                    win.Activate()
                    Dim TextSel As EnvDTE.TextSelection = TextDoc.Selection
                    TextSel.MoveToLineAndOffset(RazorNode.OuterPos.LineIndex + 1, RazorNode.OuterPos.CharacterIndex + 1, False)
                    TextSel.MoveToLineAndOffset(RazorNode.OuterEnd.LineIndex + 1, RazorNode.OuterEnd.CharacterIndex + 1, True)
                Catch ex As Exception
                    Log("Error selecting Razor text in ShowSourceLine")
                    Log("Name: " & CompName)
                    Log(ex.GetType().ToString())
                    Log(ex.Message)
                    Log(ex.StackTrace)
                End Try
                ShowToolWindow()
            End If
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' Checks the rows of one component against the editor text through ViewWrapper. It returns
    ''' False without rescanning when every checked row still matches, and True after a rescan. Rows
    ''' from other projects or components are never checked or changed.
    ''' </summary>
    Private Async Function LineNumberCorrectMultipleAsync(Nodes As List(Of clsLanguageGridRow), MLProject As ProjectInfoEx, CompName As String, ViewWrapper As TextViewWrapper, cf As clsFile, Optional Reselect As Boolean = True) As Task(Of Boolean)
        Dim sn As clsSourceNode

        ' Once set, Run stays True and ends the loop, so at most one stale row is logged before
        ' the single rescan.
        Dim Run As Boolean = False

        For Each n As clsLanguageGridRow In Nodes
            If IsSourceCode(n.NodeType) Then
                If n.MLProject Is MLProject AndAlso (n.ComponentName = CompName) Then
                    sn = TryCast(n, clsSourceNode)
                    If sn IsNot Nothing Then
                        ' A stored line past the end of the document means the file has shrunk, so
                        ' the row is treated as stale without moving the selection off the end.
                        If sn.LineNumber > ViewWrapper.LineCount Then
                            Run = True
                        ElseIf sn.ParserInfo Is Nothing Then
                            Run = True
                        Else
                            ' This check moves the real editor selection as a side effect, leaving
                            ' the stored outer span selected when the text matches.
                            With ViewWrapper.TextDoc.Selection
                                .MoveToLineAndOffset(sn.ParserInfo.OuterLine, sn.ParserInfo.OuterChar, False)
                                .MoveToLineAndOffset(sn.ParserInfo.OuterEndLine, sn.ParserInfo.OuterEndChar, True)
                                If .Text <> sn.ParserInfo.OuterText Then
                                    Run = True
                                End If
                            End With
                        End If
                    End If
                    ' This test sits inside the project and component check, so rows from other
                    ' components never set Run or end the loop.
                    If Run Then
                        Log(String.Format("Line number incorrect in {0}", CompName))
                        Exit For
                    End If
                End If
            End If
        Next

        If Not Run Then
            Return False
        End If

        Log("Rescanning {0} in LineNumberCorrectMultiple", cf.InternalName)
        Dim rn As clsLanguageGridRow = Await RescanSourceSingleComponentAsync(cf)
        ' With no rescan result, every row of this component is removed and all other rows are
        ' kept.
        If rn Is Nothing Then
            ' Iterating backwards means removing or inserting at idx never shifts rows that have
            ' not been visited yet.
            For idx As Integer = Nodes.Count - 1 To 0 Step -1
                Dim n As clsLanguageGridRow = Nodes(idx)
                If IsSourceCode(n.NodeType) AndAlso n.MLProject Is MLProject AndAlso (n.ComponentName = CompName) Then
                    Nodes.RemoveAt(idx)
                End If
            Next
        Else
            Log(String.Format("Examining {0} selected nodes", Nodes.Count))
            ' The same UsedNodes list is passed to each matching call within this loop.
            Dim UsedNodes As New List(Of clsLanguageGridRow)
            For idx As Integer = Nodes.Count - 1 To 0 Step -1
                Dim OrigNode As clsLanguageGridRow = Nodes(idx)
                If IsSourceCode(OrigNode.NodeType) AndAlso OrigNode.MLProject Is MLProject AndAlso (OrigNode.ComponentName = CompName) Then
                    Dim NewNode As clsLanguageGridRow = MatchUpNodeSourceCode(OrigNode, rn.Nodes, UsedNodes)
                    ' Removing and then inserting at the same index keeps the row's position. For
                    ' example, in [A, B, C], if B matches B', the list becomes [A, B', C]; with no
                    ' match it becomes [A, C].
                    Nodes.RemoveAt(idx)
                    If NewNode IsNot Nothing Then
                        Log(String.Format("Replacing node {0} with node {1}", OrigNode.Name, NewNode.Name))
                        Nodes.Insert(idx, NewNode)
                        ' Reselect, which defaults to True, marks each replacement row as selected
                        ' in the grid.
                        If Reselect Then
                            NewNode.Selected = True
                        End If
                    Else
                        Log(String.Format("Removing node {0}", OrigNode.Name))
                    End If
                End If
            Next
        End If

        Return Run
    End Function

    ''' <summary>
    ''' The Roslyn variant judges staleness by finding each row's node in Tree through its stored
    ''' RoslynPath and comparing that node's text with the stored RoslynNodeText. A missing
    ''' ParserInfo or path, or a path that no longer resolves, also counts as stale.
    ''' </summary>
    Private Async Function LineNumberCorrectMultipleRoslynAsync(Nodes As List(Of clsLanguageGridRow), MLProject As ProjectInfoEx, CompName As String, cf As clsFile, Tree As SyntaxTree, Root As SyntaxNode, CodeText As SourceText, Optional Reselect As Boolean = True) As Task(Of Boolean)
        Dim sn As clsSourceNode

        Dim Run As Boolean = False

        For Each n As clsLanguageGridRow In Nodes
            If IsSourceCode(n.NodeType) Then
                If n.MLProject Is MLProject AndAlso (n.ComponentName = CompName) Then
                    sn = TryCast(n, clsSourceNode)
                    If sn IsNot Nothing Then
                        Dim p As RoslynPath = Nothing
                        If sn.ParserInfo Is Nothing Then
                            Run = True
                        Else
                            p = sn.ParserInfo.RoslynNodePath
                            ' The path and its text are built once from the current syntax node
                            ' and stored. They become the baseline that later calls compare
                            ' against.
                            If p Is Nothing Then
                                Dim n2 As Microsoft.CodeAnalysis.SyntaxNode = sn.ParserInfo.RoslynSyntaxNode
                                If n2 IsNot Nothing Then
                                    p = RoslynPath.PathFromNode(n2)
                                    sn.ParserInfo.RoslynNodePath = p
                                    sn.ParserInfo.RoslynNodeText = n2.ToString
                                End If
                            End If
                        End If
                        If p IsNot Nothing Then
                            ' Resolving the path in the supplied Tree finds where the node sits in
                            ' the latest parse, even if positions have shifted.
                            Dim rn As SyntaxNode = p.NodeFromPath(Tree)
                            If rn IsNot Nothing Then
                                If rn.ToString <> sn.ParserInfo.RoslynNodeText Then
                                    Run = True
                                End If
                                ' The stored syntax node is updated to the one in Tree even when
                                ' its text differs, so the later GetLocation call in
                                ' ShowSourceLineAsync uses the current tree.
                                sn.ParserInfo.RoslynSyntaxNode = rn
                            Else
                                Run = True
                            End If
                        Else
                            ' Without a path there is no way to find the node again, so a rescan
                            ' is forced.
                            Run = True
                        End If
                    End If
                    If Run Then
                        Log(String.Format("Line number incorrect in {0}", CompName))
                        Exit For
                    End If
                End If
            End If
        Next

        ' The rescan and the replace-or-remove pass below work the same way as in
        ' LineNumberCorrectMultipleAsync.
        If Run Then
            Log("Rescanning {0} in LineNumberCorrectMultipleRoslyn", cf.InternalName)
            Dim rn As clsLanguageGridRow = Await RescanSourceSingleComponentAsync(cf)
            If rn Is Nothing Then
                For idx As Integer = Nodes.Count - 1 To 0 Step -1
                    Dim n As clsLanguageGridRow = Nodes(idx)
                    If IsSourceCode(n.NodeType) AndAlso n.MLProject Is MLProject AndAlso (n.ComponentName = CompName) Then
                        Nodes.RemoveAt(idx)
                    End If
                Next
            Else
                Log(String.Format("Examining {0} selected nodes", Nodes.Count))
                Dim UsedNodes As New List(Of clsLanguageGridRow)
                For idx As Integer = Nodes.Count - 1 To 0 Step -1
                    Dim OrigNode As clsLanguageGridRow = Nodes(idx)
                    If IsSourceCode(OrigNode.NodeType) AndAlso OrigNode.MLProject Is MLProject AndAlso (OrigNode.ComponentName = CompName) Then
                        Dim NewNode As clsLanguageGridRow = MatchUpNodeSourceCode(OrigNode, rn.Nodes, UsedNodes)
                        Nodes.RemoveAt(idx)
                        If NewNode IsNot Nothing Then
                            Log(String.Format("Replacing node {0} with node {1}", OrigNode.Name, NewNode.Name))
                            Nodes.Insert(idx, NewNode)
                            If Reselect Then
                                NewNode.Selected = True
                            End If
                            ' TextForUpdate is copied to the replacement so text pending for
                            ' update on the old row carries over to the new one.
                            NewNode.TextForUpdate = OrigNode.TextForUpdate
                        Else
                            Log(String.Format("Removing node {0}", OrigNode.Name))
                        End If
                    End If
                Next
            End If
        End If
        ' True only when a rescan ran, which tells the caller the list may now hold replaced or
        ' fewer rows.
        Return Run
    End Function

End Class
