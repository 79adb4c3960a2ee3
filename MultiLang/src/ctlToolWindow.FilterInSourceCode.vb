' Filters the translatable string nodes in the source grid with a regular expression and applies a
' hide, show, select or deselect action to each match. The component rows are gathered from
' tgvSourceGlobal, and each component takes one of three paths. C#/VB code files that have a
' Roslyn document are edited through a DocumentEditor, and the changes go to the workspace once
' per file. Other code files are edited through a TextViewWrapper over the DTE project item. Razor
' files use the same text view but take their line positions from the Razor parser. Every path
' corrects the stored line numbers, qualifies nodes by state, matches the regex, optionally asks
' the user to confirm, and then acts.
Imports System.Text.RegularExpressions
Imports System.Web.Razor.Parser
Imports System.Web.Razor.Text
Imports MultiLang.clsMultiTypeDictionaries
Imports MultiLangCommon.RefExtensions
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.CSharp
Imports Microsoft.CodeAnalysis.Editing
Imports Microsoft.VisualStudio.Shell.ThreadHelper
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangServices
Imports VSLangProj
Imports NodeTypeSet = System.Collections.Generic.HashSet(Of MultiLang.enumNodeType)

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Filter source code"
    ''' <summary>
    ''' Prompted is passed ByVal, so when the user answers Ignore the change to it lasts only for
    ''' the rest of this run and never reaches the caller. It does carry across components within
    ''' the run.
    ''' </summary>
    Private Async Function FilterInSourceCodeAsync(ByVal RegExString As String, ByVal FilterAction As enumFilterAction,
                                              ByVal CaseSensitive As Boolean, ByVal Prompted As Boolean,
                                              ByVal ComparedToWhat As enumSearchOption) As Task

        ' Writes the full set of filter parameters to the log before any validation, so a run that
        ' is rejected for a bad pattern is still recorded.
        Log(String.Format("Filter with RegEx {0}, Action={1}, CaseSensitive={2}, Prompted={3}, CompareTo={4}",
                          RegExString, FilterAction.ToString(), CaseSensitive, Prompted, ComparedToWhat.ToString()))

        ' Only case sensitivity is configurable, so the options are either None or IgnoreCase and
        ' never a combination.
        Dim RegExOptions As RegexOptions = RegexOptions.None
        If Not CaseSensitive Then RegExOptions = RegexOptions.IgnoreCase

        Dim RegExException As Exception = Nothing
        Dim RegEx As Regex
        ' The Regex constructor throws ArgumentException for an invalid pattern. That error is
        ' caught here so the user can be told, instead of the whole filter failing.
        Try
            RegEx = New Regex(RegExString, RegExOptions)
        Catch ex As ArgumentException
            RegExException = ex
            RegEx = Nothing
        End Try

        ' The parser's own message is appended to the localized text, so the user sees where the
        ' pattern broke.
        If RegExException IsNot Nothing Then
            Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(989, "Error parsing Regular Expression") & vbCrLf & RegExException.Message,
                                                          MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If

        ' Returns before the progress bar is shown, so nothing needs restoring on this early exit.
        If RegEx Is Nothing Then Return

        ShowProgressBar()

        ' The bar's maximum is the number of top-level grid nodes. IncrementProgressBar is called
        ' once per processed component at the end of the loop.
        InitProgressBar(tgvSourceGlobal.Nodes.Count, String.Format(MLString.ml_string(783, "Filtering with {0}"), RegExString))

        ' The Finally block restores the projects list even if a Roslyn, DTE or dialog call throws
        ' partway through.
        Try

            Dim toFilter As List(Of clsLanguageGridRow) = New List(Of clsLanguageGridRow)
            ' Collects the component rows into a separate list first, so the loop runs over that
            ' list and not over the grid's own collection.
            GetComponentNodes(tgvSourceGlobal.Nodes, toFilter)

            For Each Component As clsLanguageGridRow In toFilter

                Dim ComponentName As String = Component.ComponentName
                Dim MLProject As ProjectInfoEx = Component.MLProject
                Dim FileInfo = Component.File
                ' CodeFile components use the Roslyn path when a matching document exists.
                ' Otherwise they fall to the DTE text-view branch below. RazorFile components take
                ' the ElseIf branch, and any other kind is only cached and counted.
                If FileInfo.CodeFile Then

                    ' This is an externally parsed file
                    Dim RoslynProject As Microsoft.CodeAnalysis.Project = MLProject.RoslynProject
                    Dim RoslynDocument As Microsoft.CodeAnalysis.Document = Nothing
                    If RoslynProject IsNot Nothing Then
                        ' The document is found by a path suffix match on ComponentName, and the
                        ' first hit wins. If there is no Roslyn project or no match, the DTE
                        ' branch is used instead.
                        RoslynDocument = RoslynProject.Documents.FirstOrDefault(Function(x) x.FilePath.EndsWith(ComponentName))
                    End If
                    If RoslynDocument IsNot Nothing Then
                        ' Until we find a better implementation, reparse the file if it is dirty

                        Dim RoslynSyntaxTree As SyntaxTree = Await RoslynDocument.GetSyntaxTreeAsync()
                        ' The tree, root and text are read once and then used for every node of
                        ' this file: for line-number correction, for full-line extraction and for
                        ' the select/deselect calls.
                        Dim RoslynSyntaxRoot As SyntaxNode = RoslynSyntaxTree.GetRoot()
                        Dim RoslynSourceText As Microsoft.CodeAnalysis.Text.SourceText = Await RoslynDocument.GetTextAsync()

                        ' The editor and trivia map start empty and are created only when the
                        ' first change is accepted. A file with no accepted matches is never
                        ' rewritten.
                        Dim RoslynEditor As DocumentEditor = Nothing
                        Dim RoslynTriviaReplacementList As Dictionary(Of SyntaxTrivia, SyntaxTrivia) = Nothing
                        ' These Ref wrappers let SelectOrDeselectRoslynNodeCoreAsync report shared
                        ' state across nodes, such as whether a new using/imports line or
                        ' case-sensitive namespace handling is needed.
                        ' NewRootWithNamespaceLogicAsync reads them once after the loop.
                        Dim NewUsingNode As Ref(Of String) = New Ref(Of String)(Nothing)

                        Dim NewUsingNodeNeeded As Ref(Of Boolean) = New Ref(Of Boolean)(False)
                        Dim CaseSensitiveNamespace As Ref(Of Boolean) = New Ref(Of Boolean)(False)

                        ' Builds a typed copy of the child rows. The correction pass and the node
                        ' loop both work on this copy.
                        Dim NodeList As List(Of clsLanguageGridRow) = Component.Nodes.Select(Function(x) CType(x, clsLanguageGridRow)).ToList()

                        ' Reconciles each node's stored position with the current syntax tree
                        ' before any matching, so that full-line comparisons and edits hit the
                        ' right spans.
                        Dim Updated As Boolean =
                                Await LineNumberCorrectMultipleRoslynAsync(NodeList, MLProject, ComponentName, FileInfo, RoslynSyntaxTree, RoslynSyntaxRoot, RoslynSourceText, True)

                        ' Get an updated Roslyn document
                        RoslynProject = MLProject.RoslynProject
                        ' Roslyn projects are immutable snapshots, so the document is fetched
                        ' again from MLProject to pick up whatever the correction pass left in the
                        ' workspace.
                        RoslynDocument = RoslynProject.Documents.FirstOrDefault(Function(x) x.FilePath.EndsWith(ComponentName))

                        For Each Node As clsLanguageGridRow In NodeList

                            Dim TypeOfNode As enumNodeType = Node.NodeType
                            Dim IsEighter As Boolean = False

                            ' Only translatable nodes outside a hidden block qualify. The checks
                            ' below then decide, per action, whether this node's current state can
                            ' be changed.
                            If IsTranslatable(TypeOfNode) AndAlso Not Node.IsHiddenBlock Then

                                ' Hide and Select need a node that is not enabled and not already
                                ' hidden. Show needs a hidden node. Deselect needs an enabled
                                ' node. For example, an already hidden string never qualifies for
                                ' Hide or Select, so the regex is not even tried on it.
                                Select Case FilterAction
                                    Case enumFilterAction.faHide
                                        If IsNotEnabled(TypeOfNode) AndAlso Not Node.IsHidden Then IsEighter = True
                                    Case enumFilterAction.faShow
                                        If Node.IsHidden Then IsEighter = True
                                    Case enumFilterAction.faSelect
                                        If IsNotEnabled(TypeOfNode) AndAlso Not Node.IsHidden Then IsEighter = True
                                    Case enumFilterAction.faDeselect
                                        ' If condition To apply action to disabled component
                                        If IsEnabled(TypeOfNode) Then IsEighter = True
                                End Select
                            End If

                            If IsEighter Then
                                ' Every qualifying row on this path is treated as a source node,
                                ' and its parser info supplies the Roslyn syntax node used for the
                                ' full-line span.
                                Dim LanguageNode As clsSourceNode = CType(Node, clsSourceNode)

                                Dim RoslynSyntaxNode As SyntaxNode = LanguageNode.ParserInfo.RoslynSyntaxNode
                                Dim Part As String = Nothing
                                ' Part is set only for these two search options: the node's
                                ' original text, or the whole source line that holds it.
                                Select Case ComparedToWhat
                                    Case enumSearchOption.soStringOnly
                                        Part = Node.OriginalText
                                    Case enumSearchOption.soFullCodeLine
                                        ' Only the line where the node's span starts is used. For
                                        ' a string spanning several lines, the regex sees the
                                        ' first of them.
                                        Dim LineSpan As FileLinePositionSpan = RoslynSyntaxTree.GetLineSpan(RoslynSyntaxNode.Span)
                                        Part = RoslynSourceText.Lines(LineSpan.StartLinePosition.Line).ToString()
                                End Select

                                ' Match searches anywhere in Part unless the pattern is anchored.
                                ' For example, the pattern "abc" succeeds on "xabcx".
                                Dim ToMatch As Match = RegEx.Match(Part)
                                If ToMatch.Success Then

                                    Dim DirectiveAnswer As DialogResult = DialogResult.Yes
                                    ' In prompted mode the row is revealed and selected, and the
                                    ' source line is shown, so the user sees the match in context
                                    ' before answering.
                                    If Prompted Then

                                        ' Make sure this row has expanded parents and is visible
                                        Node.ExpandParent()
                                        tgvSourceGlobal.ClearSelection()
                                        Node.Selected = True
                                        EnsureRowVisible(tgvSourceGlobal, Node.VirtualIndex)

                                        Dim LanguageNodeRef As Ref(Of clsLanguageGridRow) = New Ref(Of clsLanguageGridRow)(Node)
                                        Await ShowSourceLineAsync(LanguageNodeRef)
                                        ' ShowSourceLineAsync can swap the row through the Ref.
                                        ' The confirmation dialog and the edits that follow use
                                        ' the returned row.
                                        Node = LanguageNodeRef.Value

                                        ' The confirmation form is modal UI, so execution moves to
                                        ' the main thread before the form is created.
                                        Await JoinableTaskFactory.SwitchToMainThreadAsync()

                                        Using form As New frmConfirmAction
                                            DirectiveAnswer =
                                                 form.ConfirmAction(FilterAction, Part, Node.ComponentName, LanguageNode.LineNumber)
                                        End Using

                                        ' Cancel leaves only this file's node loop. Edits already
                                        ' accepted for this file are still applied below, and the
                                        ' remaining components are still processed.
                                        If (DirectiveAnswer = DialogResult.Cancel) Then Exit For

                                        ' Ignore works as "yes to all". This match is applied, and
                                        ' prompting stops for every later node and component in
                                        ' this run.
                                        If (DirectiveAnswer = DialogResult.Ignore) Then
                                            DirectiveAnswer = DialogResult.Yes
                                            Prompted = False
                                        End If
                                    End If

                                    ' Any answer other than Yes, such as No, skips this node and
                                    ' leaves it unchanged.
                                    If DirectiveAnswer = DialogResult.Yes Then

                                        If RoslynEditor Is Nothing Then
                                            RoslynEditor = Await DocumentEditor.CreateAsync(RoslynDocument)
                                            RoslynTriviaReplacementList = New Dictionary(Of SyntaxTrivia, SyntaxTrivia)
                                        End If

                                        ' Hide and Show only record trivia replacements or editor
                                        ' changes. Select and Deselect edit through the editor and
                                        ' may set the shared namespace flags. A False result
                                        ' simply moves on to the next node.
                                        Select Case FilterAction
                                            Case enumFilterAction.faHide
                                                ShowOrHideUsingRoslyn(True, AddInSettings.HideInSourceCode,
                                                                      Node, FileInfo.RoslynLanguageName, RoslynDocument, RoslynEditor, RoslynTriviaReplacementList)
                                            Case enumFilterAction.faShow
                                                ShowOrHideUsingRoslyn(False, AddInSettings.HideInSourceCode,
                                                                      Node, FileInfo.RoslynLanguageName, RoslynDocument, RoslynEditor, RoslynTriviaReplacementList)
                                            Case enumFilterAction.faSelect
                                                If Not Await SelectOrDeselectRoslynNodeCoreAsync(True, Component, CType(Node, clsSourceNode), FileInfo,
                                                                        RoslynProject, RoslynDocument, RoslynSyntaxTree, RoslynSyntaxRoot, RoslynSourceText,
                                                                        RoslynEditor, NewUsingNode, NewUsingNodeNeeded, CaseSensitiveNamespace) Then Continue For
                                            Case enumFilterAction.faDeselect
                                                If Not Await SelectOrDeselectRoslynNodeCoreAsync(False, Component, CType(Node, clsSourceNode), FileInfo,
                                                                        RoslynProject, RoslynDocument, RoslynSyntaxTree, RoslynSyntaxRoot, RoslynSourceText,
                                                                        RoslynEditor, NewUsingNode, NewUsingNodeNeeded, CaseSensitiveNamespace) Then Continue For
                                        End Select

                                    End If
                                End If
                            End If

                        Next

                        ' All accepted edits for the file are applied together, one solution
                        ' change per file and not one per node.
                        If RoslynEditor IsNot Nothing Then

                            Dim NewRoot As SyntaxNode
                            ' When hiding in source is set to 0, the Hide and Show changes are
                            ' expressed fully as trivia replacements against the editor's original
                            ' root. All other cases use the editor's changed root plus the
                            ' namespace handling.
                            If (FilterAction = enumFilterAction.faHide OrElse FilterAction = enumFilterAction.faShow) AndAlso
                               AddInSettings.HideInSourceCode = 0 Then

                                ' This is a max performance option. Collapses ranges and reorders the tree
                                ' For multiple changes while working within the tree, use the RoslynEditor
                                NewRoot = _RoslynUtil.ProcessTriviaReplacementList(
                                    FileInfo.RoslynLanguageName, RoslynEditor.OriginalRoot, RoslynTriviaReplacementList)

                            Else
                                ' This works, but it is not as high performance (aggressive with collapsing, moving and reorganizing whitespace)

                                ' This is the recommended method
                                NewRoot = Await NewRootWithNamespaceLogicAsync(
                                        FileInfo.RoslynLanguageName, MLProject, RoslynDocument, RoslynEditor,
                                        CaseSensitiveNamespace.Value, NewUsingNodeNeeded.Value)
                            End If

                            ' Apply the changes to the Roslyn Document 
                            Dim NewSolution = Await GlobalService.TryApplyChangesAsync(RoslynDocument.WithSyntaxRoot(NewRoot))

                        End If

                    Else
                        ' This branch edits the file through the DTE text buffer, either because
                        ' no Roslyn document was found for this code file or because Roslyn is
                        ' unavailable.
                        Dim pit As EnvDTE.ProjectItem = FileInfo.Pit

                        Dim CodeInfo As clsFileCodeInfo = Nothing
                        Log(String.Format("Processing {0}", ComponentName))
                        ' Managed projects rebuild code info from the file code model each time.
                        ' Other projects reuse the cached entry keyed by the lowercased file name,
                        ' or fall back to an empty instance so the select/deselect calls always
                        ' receive one.
                        If MLProject.ManagedCode Then
                            CodeInfo = New clsFileCodeInfo
                            Await CodeInfo.InitFromFileCodeModel(MLProject, FileInfo.Pit)
                        Else
                            Dim sKey As String = pit.FileNames(CShort(0)).ToLower
                            If MLProject.FuntionsInSourceFile.ContainsKey(sKey) Then

                                CodeInfo = MLProject.FuntionsInSourceFile(sKey)
                            End If

                            If CodeInfo Is Nothing Then
                                CodeInfo = New clsFileCodeInfo

                            End If
                        End If
                        ' The item is checked out before the text view is opened for editing, so
                        ' the file is writable under source control.
                        CheckOutProjectItem(pit)

                        ' Using disposes the text view wrapper once the file is done, including
                        ' after a Cancel.
                        Using TextView = New TextViewWrapper(FileInfo.Pit, False)

                            ' This counter is shared by reference across select/deselect calls, so
                            ' edits that change line counts can be accounted for on later nodes.
                            Dim LineNumbersNeedCorrection As Ref(Of Integer) = New Ref(Of Integer)(0)

                            Dim NodeList As List(Of clsLanguageGridRow) = Component.Nodes.Select(Function(x) CType(x, clsLanguageGridRow)).ToList()

                            ' Check whether the file is modified from the last file scan
                            Dim FileIsDirty As Boolean =
                                    Await LineNumberCorrectMultipleAsync(NodeList, MLProject, ComponentName, TextView, FileInfo, True)
                            For Each Node As clsLanguageGridRow In Component.Nodes

                                Dim TypeOfNode As enumNodeType = Node.NodeType
                                Dim IsEighter As Boolean = False

                                If IsTranslatable(TypeOfNode) AndAlso Not Node.IsHiddenBlock Then

                                    Select Case FilterAction
                                        Case enumFilterAction.faHide
                                            If IsNotEnabled(TypeOfNode) AndAlso Not Node.IsHidden Then IsEighter = True
                                        Case enumFilterAction.faShow
                                            If Node.IsHidden Then IsEighter = True
                                        Case enumFilterAction.faSelect
                                            If IsNotEnabled(TypeOfNode) AndAlso Not Node.IsHidden Then IsEighter = True
                                        Case enumFilterAction.faDeselect
                                            ' If condition To apply action to disabled component
                                            If IsEnabled(TypeOfNode) Then IsEighter = True
                                    End Select
                                End If

                                If IsEighter Then
                                    Dim LanguageNode As clsSourceNode = CType(Node, clsSourceNode)
                                    Dim Part As String = Nothing
                                    Select Case ComparedToWhat
                                        Case enumSearchOption.soStringOnly
                                            Part = Node.OriginalText
                                        Case enumSearchOption.soFullCodeLine
                                            Dim s As EnvDTE.EditPoint = TextView.StartEditPoint
                                            Part = s.GetLines(LanguageNode.LineNumber, LanguageNode.LineNumber + 1)
                                    End Select

                                    Dim ToMatch As Match = RegEx.Match(Part)
                                    If ToMatch.Success Then

                                        Dim DirectiveAnswer As DialogResult = DialogResult.Yes
                                        If Prompted Then

                                            ' Make sure this row has expanded parents and is visible
                                            Node.ExpandParent()
                                            tgvSourceGlobal.ClearSelection()
                                            Node.Selected = True
                                            EnsureRowVisible(tgvSourceGlobal, Node.VirtualIndex)

                                            Dim LanguageNodeRef As Ref(Of clsLanguageGridRow) = New Ref(Of clsLanguageGridRow)(Node)
                                            Await ShowSourceLineAsync(LanguageNodeRef)
                                            Node = LanguageNodeRef.Value

                                            Await JoinableTaskFactory.SwitchToMainThreadAsync()

                                            Using form As New frmConfirmAction
                                                DirectiveAnswer =
                                                        form.ConfirmAction(FilterAction, Part, Node.ComponentName, LanguageNode.LineNumber)
                                            End Using

                                            ' Cancel stops this file only. The save below and the
                                            ' following components still run.
                                            If (DirectiveAnswer = DialogResult.Cancel) Then Exit For

                                            If (DirectiveAnswer = DialogResult.Ignore) Then
                                                DirectiveAnswer = DialogResult.Yes
                                                Prompted = False
                                            End If
                                        End If

                                        ' Hide and Show pass the configured hide mode through.
                                        ' Select and Deselect also receive the code info and the
                                        ' shared correction counter.
                                        If (DirectiveAnswer = DialogResult.Yes) Then
                                            Select Case FilterAction
                                                Case enumFilterAction.faHide
                                                    Await ShowOrHideSourceNodeCoreAsync(True, Node, TextView, FileInfo, AddInSettings.HideInSourceCode)
                                                Case enumFilterAction.faShow
                                                    Await ShowOrHideSourceNodeCoreAsync(False, Node, TextView, FileInfo, AddInSettings.HideInSourceCode)
                                                Case enumFilterAction.faSelect
                                                    If Not Await SelectOrDeselectSourceNodeCoreAsync(True, LanguageNode, TextView, FileInfo,
                                                                                                     CodeInfo, LineNumbersNeedCorrection) Then Continue For
                                                Case enumFilterAction.faDeselect
                                                    If Not Await SelectOrDeselectSourceNodeCoreAsync(False, LanguageNode, TextView, FileInfo,
                                                                                                     CodeInfo, LineNumbersNeedCorrection) Then Continue For
                                            End Select
                                        End If
                                    End If
                                End If
                            Next
                            ' Called after the loop whether it finished or was cancelled, so
                            ' accepted edits in this file are kept.
                            TextView.SaveConditional()
                        End Using

                    End If

                ElseIf FileInfo.RazorFile Then

                    ' Razor files are always handled through the DTE text view. Their positions
                    ' come from the Razor parser and not from stored line numbers.
                    Dim pit As EnvDTE.ProjectItem = FileInfo.Pit

                    Using TextView = New TextViewWrapper(pit, False)

                        ' Without a start point the buffer cannot be read or edited, so every node
                        ' of this file is skipped and the skip is logged.
                        If TextView.StartTextPoint Is Nothing Then
                            Log("Skipping nodes in {0}, because StartPoint=NULL", FileInfo.InternalName)
                        Else

                            Dim NodeList As List(Of clsLanguageGridRow) = Component.Nodes.Select(Function(x) CType(x, clsLanguageGridRow)).ToList()
                            ' Refreshes the Razor node positions against the current buffer before
                            ' OuterPos is read below.
                            Await LineNumberCorrectRazorMultipleAsync(NodeList, MLProject, Component.ComponentName, TextView, FileInfo)
                            For Each Node As clsLanguageGridRow In Component.Nodes
                                Dim TypeOfNode As enumNodeType = Node.NodeType
                                Dim IsEighter As Boolean = False

                                If IsTranslatable(TypeOfNode) AndAlso Not Node.IsHiddenBlock Then

                                    Select Case FilterAction
                                        Case enumFilterAction.faHide
                                            If IsNotEnabled(TypeOfNode) AndAlso Not Node.IsHidden Then IsEighter = True
                                        Case enumFilterAction.faShow
                                            If Node.IsHidden Then IsEighter = True
                                        Case enumFilterAction.faSelect
                                            If IsNotEnabled(TypeOfNode) AndAlso Not Node.IsHidden Then IsEighter = True
                                        Case enumFilterAction.faDeselect
                                            ' If condition To apply action to disabled component
                                            If IsEnabled(TypeOfNode) Then IsEighter = True
                                    End Select
                                End If

                                If IsEighter Then
                                    Dim RazorNode As clsRazorNode = CType(Node, clsRazorNode)
                                    Dim Part As String = Nothing
                                    ' LineIndex is zero-based, while GetLines and the dialog use
                                    ' one-based lines. For example, LineIndex 4 gives RowNr 5, and
                                    ' GetLines(5, 6) returns that single line.
                                    Dim Pos As SourceLocation = RazorNode.OuterPos
                                    Dim RowNr As Integer = Pos.LineIndex + 1

                                    Select Case ComparedToWhat
                                        Case enumSearchOption.soStringOnly
                                            Part = Node.OriginalText
                                        Case enumSearchOption.soFullCodeLine
                                            Dim s As EnvDTE.EditPoint = TextView.StartEditPoint
                                            Part = s.GetLines(RowNr, RowNr + 1)
                                    End Select

                                    Dim ToMatch As Match = RegEx.Match(Part)
                                    If ToMatch.Success Then

                                        Dim DirectiveAnswer As DialogResult = DialogResult.Yes
                                        If Prompted Then

                                            ' Make sure this row has expanded parents and is visible
                                            Node.ExpandParent()
                                            tgvSourceGlobal.ClearSelection()
                                            Node.Selected = True
                                            EnsureRowVisible(tgvSourceGlobal, Node.VirtualIndex)

                                            Dim LanguageNodeRef As Ref(Of clsLanguageGridRow) = New Ref(Of clsLanguageGridRow)(Node)
                                            Await ShowSourceLineAsync(LanguageNodeRef)
                                            Node = LanguageNodeRef.Value

                                            Await JoinableTaskFactory.SwitchToMainThreadAsync()

                                            Using form As New frmConfirmAction
                                                DirectiveAnswer =
                                                        form.ConfirmAction(FilterAction, Part, Node.ComponentName, RowNr)
                                            End Using

                                            ' Cancel leaves only this Razor file's loop. The save
                                            ' below and the later components still run.
                                            If (DirectiveAnswer = DialogResult.Cancel) Then Exit For

                                            If (DirectiveAnswer = DialogResult.Ignore) Then
                                                DirectiveAnswer = DialogResult.Yes
                                                Prompted = False
                                            End If
                                        End If

                                        ' Hide and Show share the same core call as the code-file
                                        ' branch. Select and Deselect use the Razor-specific call,
                                        ' which needs no code info.
                                        If (DirectiveAnswer = DialogResult.Yes) Then
                                            Select Case FilterAction
                                                Case enumFilterAction.faHide
                                                    Await ShowOrHideSourceNodeCoreAsync(True, Node, TextView, FileInfo, AddInSettings.HideInSourceCode)
                                                Case enumFilterAction.faShow
                                                    Await ShowOrHideSourceNodeCoreAsync(False, Node, TextView, FileInfo, AddInSettings.HideInSourceCode)
                                                Case enumFilterAction.faSelect
                                                    If Not Await SelectOrDeselectRazorNodeCoreAsync(True, Node, TextView, FileInfo) Then Continue For
                                                Case enumFilterAction.faDeselect
                                                    If Not Await SelectOrDeselectRazorNodeCoreAsync(False, Node, TextView, FileInfo) Then Continue For
                                            End Select
                                        End If
                                    End If
                                End If
                            Next
                            ' Saves the Razor buffer after the loop, including after a Cancel, so
                            ' accepted edits in this file are kept.
                            TextView.SaveConditional()

                        End If

                    End Using

                End If

                ' When caching is enabled, scan results are saved after each component, so the
                ' cache reflects edits made so far even if a later component fails.
                If AddInSettings.CacheAdditionalInformation Then
                    SaveSourceScanResults(MLProject)
                End If
                ' Advances the bar once per component, whatever branch was taken and whether or
                ' not anything matched.
                IncrementProgressBar()

            Next Component


        Finally
            ' Runs on success, early loop exit or exception, and puts the window back to its
            ' project list view.
            ShowProjectsList()
        End Try

    End Function
#End Region


End Class
