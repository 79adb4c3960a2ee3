' Keeps the tool window in step with IDE events and supplies the helpers its grid code relies on.
' When a project item is removed, the matching form, control and file entries are dropped. Closing
' a window, starting a build or entering run mode clears the Enabled_goto_line and
' LanguageListEnabled flags. After a build finishes, or when the debugger returns to design mode,
' WindowEv_WindowActivated is re-run for the active window. Other helpers cache controls-scan rows
' and their expand state, re-pair source nodes after an edit, and resolve property paths through
' TypeDescriptor. A tree search lets SearchCore test each row against the shared SearchInfo, and
' four traversals pass a ByRef found-flag through their recursion to locate the current row.
Imports System.ComponentModel
Imports Microsoft.VisualStudio.TextManager.Interop
Imports EnvDTE
Imports EnvDTE80
Imports stdole
Imports VB = Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Imports System.Text
Imports Microsoft.VisualStudio.Editor
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio
Imports EnvDTE80.vsCMChangeKind
Imports EnvDTE.dbgEventReason
Imports EnvDTE.vsBuildScope
Imports MultiLangBase.ExtensionMethodsBase
Imports MultiLangCodeParser
Imports MultiLangCodeParser.FileMasks
Imports MultiLangCommon
Imports MultiLangCommon.SourceNodeInfos
Imports MultiLangDteUtil
Imports MultiLangDteUtil.CodeElementHelper
Imports MultiLangDteUtil.DomHelper
Imports MultiLangDteUtil.ProjectItemHelper
Imports MultiLangDteUtil.ProjectTranslationStates
Imports MultiLangDteUtil.ProjectUtil
Imports MultiLangDteUtil.RefactoringHelper
Imports MultiLangDteUtil.VbnetUtil
Imports MultiLangProjectDatabase
Imports MultiLangProjectDatabase.TranslationLanguagesCache
Imports MultiLangProject
Imports MultiLangProject.LanguageFeatures
Imports MultiLangProject.ProjectTranslationLanguagesHelper
Imports MultiLangProject.ProjectTranslationLanguagesNodes
Imports MultiLangProject.ProjectTranslationLanguagesNodes.LanguageNodeTags
Imports MultiLangServices
Imports MultiLangServices.LoggingService
Imports MultiLangServices.VB6Utility
Imports MultiLangUtil
Imports MultiLangUtil.FileIOWrapper
Imports MultiLangUtil.SearchInfo
Imports MultiLangUI
Imports MultiLangOnline
Imports TreeGridViewVirtual

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

#Region "Variables, Properties, Events and other Declarations"

#End Region 'Variables, Properties, Events and other Declarations

#Region "Change Notifications"

    ''' <summary>
    ''' Stops at the first active project that contains the removed item. In that project it drops
    ''' every form or control whose main or designer item is the removed item, and every file entry
    ''' that points to it.
    ''' </summary>
    Private Sub ProjectItemsEv_ItemRemoved(ByVal ProjectItem As ProjectItem)

        Try

            For Each MLProj In ActiveProjects
                If MLProj.ContainsProjectItem(ProjectItem) Then
                    With MLProj.FormsAndControls
                        ' The loop runs backwards so that RemoveAt only shifts entries that have
                        ' already been visited, and no entry is skipped.
                        For Index As Integer = .Count - 1 To 0 Step -1
                            If .Item(Index).MainPit Is ProjectItem OrElse .Item(Index).DesignerPit Is ProjectItem Then
                                .RemoveAt(Index)
                            End If
                        Next

                        ' The file list of the same FormsAndControls is cleaned the same way, also
                        ' from the end towards the start.
                        With MLProj.FormsAndControls.Files
                            For Index As Integer = .Count - 1 To 0 Step -1
                                If .Item(Index).Pit Is ProjectItem Then
                                    .RemoveAt(Index)
                                End If
                            Next
                        End With
                    End With
                    ' Projects after the first one that contains the item are not examined.
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' Any failure goes to the common error handler with "Unhandled error" and the flag
            ' True, the same call the build-begin handler uses.
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try
    End Sub

    ''' <summary>
    ''' Is called when an element is renamed or its namespace is changed.
    ''' </summary>
    Private Sub CodeModelEv_ElementChanged(ByVal Element As CodeElement, ByVal Change As vsCMChangeKind)
        Try

        Catch ex As Exception
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try
    End Sub

    ''' <summary>
    ''' Is called when a window is about to close. The language specific window gets closed.
    ''' </summary>
    Private Sub WindowEv_WindowClosing(ByVal Window As Window)
        ' Clears the flag in three cases: there is no active document, the active document has no
        ' window, or the closing window is that document's window. If some other window is
        ' closing, the flag keeps its value. The change notification is raised whenever the flag
        ' was set on entry, even if it stays True.
        Try
            If Enabled_goto_line Then
                Dim ActiveDoc As EnvDTE.Document = oDte.ActiveDocument
                If ActiveDoc Is Nothing Then
                    Enabled_goto_line = False
                Else
                    Dim ActiveWin As EnvDTE.Window = ActiveDoc.ActiveWindow
                    If ActiveWin Is Nothing Then
                        Enabled_goto_line = False
                    ElseIf Window Is ActiveWin Then
                        Enabled_goto_line = False
                    End If
                End If
                OnPropertyChanged("Enabled_goto_line")
            End If

            ' Applies the same three tests to LanguageListEnabled, but this block raises no
            ' OnPropertyChanged call.
            If LanguageListEnabled Then
                Dim ActiveDoc As EnvDTE.Document = oDte.ActiveDocument
                If ActiveDoc Is Nothing Then
                    LanguageListEnabled = False
                Else
                    Dim ActiveWin As EnvDTE.Window = ActiveDoc.ActiveWindow
                    If ActiveWin Is Nothing Then
                        LanguageListEnabled = False
                    ElseIf Window Is ActiveWin Then
                        LanguageListEnabled = False
                    End If
                End If
            End If

        Catch ex As Exception
            ' Unlike the other handlers, this one only logs the exception under the handler's name
            ' and shows nothing to the user.
            LoggingService.GetService.LogException(ex, NameOf(WindowEv_WindowClosing))
        End Try
    End Sub

#End Region 'Change Notifications

#Region "Build project event handlers"

    Private Sub BuildEv_OnBuildBegin _
        (ByVal Scope As vsBuildScope,
         ByVal Action As vsBuildAction)
        ' At least the build action could clean up all generated files,
        ' so free all possibly opened MetaData connections,
        ' since the connection may lead to an exception otherwise
        Try
            ' Every active project releases its metadata before the build starts, not just the
            ' project being built.
            For Each mlProj In ActiveProjects
                mlProj.FreeMetaData()
            Next mlProj
            ' The language list stays disabled until BuildEv_OnBuildDone re-runs
            ' WindowEv_WindowActivated.
            LanguageListEnabled = False

        Catch ex As Exception
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try
    End Sub

    Private Sub BuildEv_OnBuildDone _
        (ByVal Scope As vsBuildScope,
         ByVal Action As vsBuildAction)
        Try
            ' Re-evaluates the tool window for whatever window is active once the build ends,
            ' passing Nothing as the second argument. Errors are dropped so the window is left
            ' unchanged.
            WindowEv_WindowActivated(oDte.ActiveWindow, Nothing)

        Catch ex As Exception
            'Not handling the error just ensure that the tool window is not updated!
        End Try
    End Sub

#End Region 'Build project event handlers

#Region "Event Handlers for Debug Events"

    Private Sub DebuggerEv_OnEnterDesignMode(ByVal Reason As EnvDTE.dbgEventReason)
        Try
            ' Uses the same refresh as the end of a build, now triggered when debugging stops and
            ' the IDE returns to design mode.
            WindowEv_WindowActivated(oDte.ActiveWindow, Nothing)

        Catch ex As Exception
            'Not handling the error just ensure that the tool window is not updated!
        End Try
    End Sub

    Private Sub DebuggerEv_OnEnterRunMode(ByVal Reason As EnvDTE.dbgEventReason)
        Try
            ' Entering run mode only disables the language list. DebuggerEv_OnEnterDesignMode
            ' later refreshes the window through WindowEv_WindowActivated.
            LanguageListEnabled = False

        Catch ex As Exception
            'Not handling the error just ensure that the tool window is not updated!
        End Try
    End Sub

#End Region 'Event Handlers for Debug Events

#Region "GotoLineEv_Click"

    ''' <summary>
    ''' Is called when the Goto Line command button in the tool window is clicked.
    ''' Id creates an input box, and goes to the text-line selected.
    ''' </summary>
    Private Sub GotoLineEv_Click(ByVal CommandBarControl As Object, ByRef Handled As Boolean, ByRef CancelDefault As Boolean)
        Try
            ' Handled is set before the work starts, so it is already True if
            ' GotoLineEv_Click_Async throws. That work is started without waiting for it, so this
            ' handler returns at once.
            Handled = True
            GotoLineEv_Click_Async()

        Catch ex As Exception
            ' Not handling the error
        End Try
    End Sub

#End Region 'GotoLineEv_Click

#Region "Progrss Utilities: getImage, ActionPreScanControlsProgressBar and others"

    ''' <summary>
    ''' Returns Nothing when either the image list step or the OLE conversion fails, because the
    ''' exception is swallowed and newImage keeps its initial value.
    ''' </summary>
    Private Function getImage(ByVal newIcon As Icon) As stdole.IPictureDisp

        Dim newImage As IPictureDisp = Nothing

        Try
            ' The icon passes through an ImageList so that it is stored as an Image, and index 0
            ' is the only entry, which is what OLECvt.Convert receives.
            Dim ImgList As New ImageList
            ImgList.Images.Add(newIcon)
            newImage = OLECvt.Convert(ImgList.Images(0))
        Catch ex As Exception
        End Try

        Return newImage

    End Function

    ''' <summary>
    ''' Sizes the progress bar at 10 units per form or control that has a designer. For example,
    ''' with 4 such items of which 3 are selected, CountAll True gives 40 and False gives 30.
    ''' </summary>
    Private Sub ActionPreScanControlsProgressBar(ByVal MLProject As ProjectInfoEx,
                                                 ByVal Caption As String,
                                                 ByVal CountAll As Boolean)
        Dim IncrementCount As Integer = 0

        If CountAll Then
            'Each form gets a value of 10 in the progress
            IncrementCount = MLProject.FormsAndControls.WithDesignerCount * 10
        Else
            IncrementCount = MLProject.FormsAndControls.WithDesignerSelectedCount * 10
        End If

        InitProgressBar(IncrementCount, Caption)
    End Sub

    ''' <summary>
    ''' The string IDs of the child nodes are removed from the project's index while the nodes still
    ''' exist. Clearing first would leave nothing to enumerate.
    ''' </summary>
    Private Sub ActionPreScanControlsClearGrid(ByVal MLProject As ProjectInfoEx)
        With MLProject
            .RemoveNodesFromStringIDIndex(.RootNodeControls.Nodes)
            .RootNodeControls.Nodes.Clear()
        End With

    End Sub

    ''' <summary>
    ''' Walks the whole tree depth-first and writes one cache row per controls node, but only when
    ''' CacheAdditionalInformation is on. ItemLevel is the depth, so children of rows passed at
    ''' level 0 are stored with level 1.
    ''' </summary>
    Private Sub CacheControlsScanResults _
        (ByVal MLProject As ProjectInfoEx,
         ByVal Nodes As TreeGridNodeCollection, ByVal ItemLevel As Integer)

        For Each RowNode As clsLanguageGridRow In Nodes
            Dim NodeType As enumNodeType = RowNode.NodeType
            Select Case NodeType
                Case enumNodeType.ntProject ' Do nothing
                Case Else
                    ' Rows that are not clsControlsNodeBase are not cached, but their children are
                    ' still visited below.
                    Dim ControlsNode As clsControlsNodeBase = TryCast(RowNode, clsControlsNodeBase)
                    If Not ControlsNode Is Nothing Then
                        If AddInSettings.CacheAdditionalInformation Then
                            ' Each cached node receives a fresh ID from the project.
                            ' StoreControlsExpandStatus later uses that ID to find the node's
                            ' cache row with FindByControlsScanID.
                            ControlsNode.ControlsScanID = MLProject.NextControlsScanID
                            With MLProject.ControlsScanResults
                                .AddControlsScanResultsRow(ControlsNode.ControlsScanID,
                                                           RowNode.ComponentName,
                                                           RowNode.FullName,
                                                           ControlsNode.SimpleName,
                                                           "",
                                                           ControlsNode.ProgID,
                                                           RowNode.OriginalText,
                                                           RowNode.SortKey, CInt(NodeType),
                                                           RowNode.IsExpanded, ItemLevel,
                                                           ControlsNode.ArrayIndexOrCount,
                                                           ControlsNode.CompilerName)
                            End With
                        End If
                    End If
            End Select

            ' Recursion happens for every row, including project rows, so controls under a project
            ' node are still cached.
            CacheControlsScanResults(MLProject, RowNode.Nodes, ItemLevel + 1)
        Next

    End Sub

    ''' <summary>
    ''' Copies the current IsExpanded state of each non-project row that has children into its cache
    ''' row. Nodes with ControlsScanID -1, and IDs that have no matching row, are skipped. The whole
    ''' walk is skipped when CacheAdditionalInformation is off.
    ''' </summary>
    Private Sub StoreControlsExpandStatus _
       (ByVal MLProject As ProjectInfoEx,
        ByVal Nodes As TreeGridNodeCollection)
        If AddInSettings.CacheAdditionalInformation Then
            For Each RowNode As clsLanguageGridRow In Nodes
                If RowNode.NodeType <> enumNodeType.ntProject AndAlso _
                   RowNode.Nodes.Count > 0 Then
                    Dim ControlNode As clsControlsNodeBase = TryCast(RowNode, clsControlsNodeBase)
                    If Not ControlNode Is Nothing AndAlso ControlNode.ControlsScanID <> -1 Then
                        Dim CacheRow As ControlsScanResultsCache.ControlsScanResultsRow = _
                            MLProject.GetControlsScanResults.FindByControlsScanID(ControlNode.ControlsScanID)
                        If Not CacheRow Is Nothing Then
                            CacheRow.Expanded = RowNode.IsExpanded
                        End If
                    End If
                End If
                ' Descends into every row regardless of the checks above, so nested rows are
                ' updated too.
                StoreControlsExpandStatus(MLProject, RowNode.Nodes)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Makes a component's node in the controls grid an empty placeholder. An existing top-level
    ''' component node with the same name loses its children, and their string IDs are removed
    ''' first. If no such node exists, a new one is created and inserted in alphabetical order.
    ''' Either way, its image is set and it is hidden according to HideIgnoredModules.
    ''' </summary>
    Private Sub IgnoreControlsSingleComponent(ByVal foc As clsFormOrControl)
        Dim CompName As String = foc.InternalName
        Dim rootnode As clsLanguageGridRow = foc.MLProject.RootNodeControls
        Dim compnode As clsLanguageGridRow = Nothing
        With rootnode
            For Each rownode As clsLanguageGridRow In .Nodes
                ' Only direct children of the controls root are searched, and the first node whose
                ' name matches is used.
                If rownode.NodeType = enumNodeType.ntComponent AndAlso
                   rownode.Name = CompName Then
                    With rownode
                        foc.MLProject.RemoveNodesFromStringIDIndex(rownode.Nodes)
                        .Nodes.Clear()
                        compnode = rownode
                    End With
                    Exit For
                End If
            Next
        End With
        If compnode Is Nothing Then
            compnode = clsLanguageGridRow.NewComponentNode(foc.MLProject, foc.MainFile)
            InsertNodeAlphabetically(rootnode.Nodes, compnode)
        End If
        With compnode
            .ImageIndex = 93
            ' The hidden state follows the setting at the time of the call. Changing
            ' HideIgnoredModules later does not update nodes that already exist.
            .IsHidden = AddInSettings.HideIgnoredModules
        End With
    End Sub


#End Region 'CreateCompren controls Progress info utility functions

#Region "HelperRoutines"

    ''' <summary>
    ''' Legt die für die Spalte erforderlichen Attribute fest
    ''' </summary>
    Private Sub InitColumnForLanguage(ByVal LangCol As clsDgvLanguageTextColumn, ByVal mci As MyCultureInfo)
        ' The column header and LanguageName both come from CultureInfo.DisplayName, whose wording
        ' depends on the .NET UI language. The IETF tag and the font come straight from mci.
        With LangCol
            .LanguageIetfTag = mci.IetfTag
            .Font = mci.Font
            Dim CultureDescr As String = mci.CultureInfo.DisplayName
            Dim HeaderText As String = CultureDescr
            Dim LangName As String = CultureDescr
            .LanguageName = LangName
            .HeaderText = HeaderText
        End With
    End Sub

    ''' <summary>
    ''' Determines the usage count of the string id passed as parameter in the current project.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetUsageCount(ByVal TransStore As ITranslationStore, ByVal EditedStringID As Integer) As Integer
        ' Counts the grid rows that GetNodesForStringId collects for the string ID, and returns 0
        ' when it finds none.
        Dim Nodes As New List(Of clsLanguageGridRow)
        GetNodesForStringId(TransStore, EditedStringID, Nodes)

        Return Nodes.Count
    End Function

    Private Sub AddLineOffsetToSubsequentNodes _
        (ByVal ComponentNode As clsLanguageGridRow,
         ByVal ModifiedNode As clsSourceNode, ByVal LineOffset As Integer)

        Dim ModifiedStartLine = 0
        Dim ModifiedStartChar As Integer

        If Not ModifiedNode Is Nothing Then
            ModifiedStartLine = ModifiedNode.ParserInfo.OuterLine
            ModifiedStartChar = ModifiedNode.ParserInfo.OuterChar
        End If
        For Each Child As clsLanguageGridRow In ComponentNode.Nodes
            If IsSourceCode(Child.NodeType) Then
                Dim ChildSourceNode As clsSourceNode = TryCast(Child, clsSourceNode)
                Dim ChildParserInfo As SourceStringInfo = If(ChildSourceNode Is Nothing, Nothing, ChildSourceNode.ParserInfo)
                If Not ChildParserInfo Is Nothing Then
                    If ChildParserInfo.OuterLine > ModifiedStartLine Then
                        ChildParserInfo.SetOuterPosStartEnd2(ChildParserInfo.OuterLine + LineOffset, ChildParserInfo.OuterChar _
                                                          , ChildParserInfo.OuterEndLine + LineOffset, ChildParserInfo.OuterEndChar _
                                                          , ChildParserInfo.OuterText)
                    End If
                End If
            End If
        Next

    End Sub



    ''' <summary>
    ''' Goes through ComponentNodes, optimal candidate between those not yet in AlreadyMatched
    ''' </summary>
    ''' <remarks></remarks>
    Private Function MatchUpNodeSourceCode _
        (ByVal Node As clsLanguageGridRow,
         ByVal ComponentNodes As TreeGridNodeCollection,
         ByVal AlreadyMatched As List(Of clsLanguageGridRow)) As clsLanguageGridRow

        ' Picks a node with the same OriginalText that is not yet in AlreadyMatched. The first
        ' such candidate wins until a later one fits better. Preference goes to the same
        ' FunctionName, then the same RelativeLineNumber, then the closest IndexOnLine, or
        ' otherwise the closest line. The winner is added to AlreadyMatched, so repeated calls
        ' pair nodes one-to-one. Returns Nothing if no text matches.
        Dim MatchUpNode As clsLanguageGridRow = Nothing
        Dim NodeText As String = Node.OriginalText
        Dim SourceNode As clsSourceNode = TryCast(Node, clsSourceNode)

        'Se if we find one with the exact same text. If found than the RelativeLineNumber 
        'and the IndexOnLine is checked. Note that only one m,odified node in the enumeration 
        'is deleted, so we cannot run into a problem if the two nodes have the same info
        For Each ScanNode As clsLanguageGridRow In ComponentNodes
            If Not AlreadyMatched.Contains(ScanNode) AndAlso
               ScanNode.OriginalText = NodeText Then
                If MatchUpNode Is Nothing Then
                    MatchUpNode = ScanNode
                Else
                    Dim TestSourceNode As clsSourceNode = TryCast(ScanNode, clsSourceNode)
                    Dim lastSourceNode As clsSourceNode = TryCast(MatchUpNode, clsSourceNode)
                    ' Once the current best shares the function, a candidate from another function
                    ' can never replace it.
                    If lastSourceNode.FunctionName = SourceNode.FunctionName Then
                        If TestSourceNode.FunctionName = SourceNode.FunctionName Then
                            If lastSourceNode.RelativeLineNumber = SourceNode.RelativeLineNumber Then
                                If TestSourceNode.RelativeLineNumber = SourceNode.RelativeLineNumber Then
                                    ' A best choice whose IndexOnLine already equals the searched
                                    ' node's is final. For example, with the node at index 1 and a
                                    ' best at index 0, a candidate at index 1 wins, and so would
                                    ' one at index 2, since it ties on distance.
                                    If lastSourceNode.IndexOnLine <> SourceNode.IndexOnLine Then
                                        If TestSourceNode.IndexOnLine = SourceNode.IndexOnLine Then
                                            MatchUpNode = ScanNode
                                        Else
                                            If Math.Abs(TestSourceNode.IndexOnLine - SourceNode.IndexOnLine) < _
                                                Math.Abs(lastSourceNode.IndexOnLine - SourceNode.IndexOnLine) Then
                                                MatchUpNode = ScanNode
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                'The new node is still in the same function as before, 
                                'but the relative line number does not match. 
                                'Choose the one with the closest line number
                                If TestSourceNode.RelativeLineNumber = SourceNode.RelativeLineNumber Then
                                    MatchUpNode = ScanNode
                                Else
                                    If Math.Abs(TestSourceNode.RelativeLineNumber - SourceNode.RelativeLineNumber) < _
                                        Math.Abs(lastSourceNode.RelativeLineNumber - SourceNode.RelativeLineNumber) Then
                                        MatchUpNode = ScanNode
                                    End If
                                End If
                            End If
                        End If
                    ElseIf TestSourceNode.FunctionName = SourceNode.FunctionName Then
                        MatchUpNode = ScanNode
                    ElseIf Math.Abs(TestSourceNode.LineNumber - SourceNode.LineNumber) < _
                        Math.Abs(lastSourceNode.LineNumber - SourceNode.LineNumber) Then
                        MatchUpNode = ScanNode
                    End If
                End If
            End If
        Next

        ' Recording the match keeps later calls from handing out the same node again.
        If Not MatchUpNode Is Nothing Then
            AlreadyMatched.Add(MatchUpNode)
        End If
        Return MatchUpNode
    End Function

    Private Sub ContextMenuRuntimeSupport(ByVal MLProject As ProjectInfoEx)
        ' Web projects use the web variant of the language-switching form, and all others use the
        ' standard one. In both cases the form is disposed when AddSupport returns.
        If MLProject.WebProject Then
            Using SwitchingLanguagesOrCaptionsFormWeb As New frmLanguageSwitchingWeb
                SwitchingLanguagesOrCaptionsFormWeb.AddSupport(MLProject)
            End Using
        Else
            Using SwitchingLanguagesOrCaptionsForm As New frmLanguageSwitching
                SwitchingLanguagesOrCaptionsForm.AddSupport(MLProject)
            End Using
        End If

    End Sub


    ''' <summary>
    ''' Keeps only forms and controls from Windows Forms projects whose module is not marked as
    ''' ignored, then passes them to the localizable form with True. An empty selection still
    ''' reaches the form as an empty list.
    ''' </summary>
    Private Sub SetLocalizableFacs(ByVal SelectedFacs As List(Of clsFormOrControl))
        ' Only Windows Forms forms and controls that are not ignored get considered for localizable yes/no.
        Dim VB6FacsToConsider As New List(Of clsFormOrControl)

        For Each ResxForm As clsFormOrControl In SelectedFacs
            If ResxForm.MLProject.WindowsForms AndAlso _
               Not ResxForm.MLProject.ProjectInfo.IsIgnoredModule(ResxForm.InternalName) Then
                VB6FacsToConsider.Add(ResxForm)
            End If
        Next

        Using SetLocalizableForm As New frmSetLocalizable
            SetLocalizableForm.SetLocalizable(VB6FacsToConsider, True)
        End Using
    End Sub

    ''' <summary>
    ''' Resolves a property path such as "Name", "Items(2)" or "Items(\"key\")" on Ctrl through
    ''' TypeDescriptor. The text before the bracket names the collection property, and the next
    ''' split part is a quoted key or a numeric index. Every failure, including an unknown property
    ''' or an empty or non-numeric index, yields Nothing.
    ''' </summary>
    Private Function GetChildViaPropertyDescriptor(ByVal Ctrl As Object, ByVal SimplePropName As String) As Object
        Dim PropReceiver As Object = Nothing

        Dim PropDescr As PropertyDescriptor

        Try
            Dim PropParts() As String

            If SimplePropName.IndexOf("("c) <> -1 Then
                PropParts = SimplePropName.Split(DelimiterRoundBrackets)

            ElseIf SimplePropName.IndexOf("["c) <> -1 Then
                PropParts = SimplePropName.Split(DelimiterSquareBrackets)

            Else
                PropParts = Nothing
            End If

            If PropParts Is Nothing Then
                ' Without brackets the name is a plain property, and an unknown name leaves
                ' PropReceiver as Nothing.
                PropDescr = TypeDescriptor.GetProperties(Ctrl)(SimplePropName)
                If Not PropDescr Is Nothing Then
                    PropReceiver = PropDescr.GetValue(Ctrl)
                End If

            Else
                PropDescr = TypeDescriptor.GetProperties(Ctrl)(PropParts(0))
                If Not PropDescr Is Nothing Then
                    Dim Coll As Object = PropDescr.GetValue(Ctrl)
                    Dim Key As String

                    ' A leading double quote marks a string key. The first and last characters are
                    ' stripped, so "\"abc\"" looks up "abc".
                    If PropParts(1)(0) = """"c Then
                        Key = PropParts(1).Substring(1, PropParts(1).Length - 2)
                        ' Coll is typed Object, so Item is bound late at run time and any missing
                        ' member ends in the outer Catch.
                        PropReceiver = Coll.Item(Key)

                    Else
                        Dim Index As Integer = Convert.ToInt32(PropParts(1))

                        'Some collections do list as "Item(x As Type)",
                        'while some others as "Item(Index)" 
                        Try
                            PropReceiver = Coll.Item(Index)
                        Catch 'ignore all exceptions
                            'Try again, maybe as array
                            Dim Col As ICollection = CType(Coll, ICollection)
                            Dim Arr(Col.Count) As Object
                            Col.CopyTo(Arr, 0)
                            PropReceiver = Arr(Index)
                        End Try
                    End If
                End If
            End If

        Catch     'Ignore all errors
            PropReceiver = Nothing
        End Try

        Return PropReceiver
    End Function

    Private Function CompareToSearchString(ByVal CurrentText As String) As Boolean
        Dim MatchFound As Boolean = False

        ' Text without content never matches, whatever the search settings are.
        If CurrentText.HasContent() Then
            Dim ComparisonType As StringComparison
            With SearchInfo
                ' Case sensitivity only chooses between the two invariant-culture comparisons, so
                ' the current UI culture plays no part.
                If SearchInfo.CaseSensitive Then
                    ComparisonType = StringComparison.InvariantCulture
                Else
                    ComparisonType = StringComparison.InvariantCultureIgnoreCase
                End If

                ' Ampersands are removed only from the text being tested, not from SearchText. In
                ' FullString mode "&File" then matches "File".
                If .IgnoreAndSigns Then
                    CurrentText = Replace(CurrentText, "&", "")
                End If

                ' Any other MatchMode leaves MatchFound False.
                Select Case .MatchMode
                    Case enumMatchMode.FullString
                        If String.Compare(CurrentText, .SearchText, ComparisonType) = 0 Then
                            MatchFound = True
                        End If

                    Case enumMatchMode.PartialString
                        If CurrentText.IndexOf(.SearchText, ComparisonType) >= 0 Then
                            MatchFound = True
                        End If

                    Case enumMatchMode.StartsWith
                        If CurrentText.StartsWith(.SearchText, ComparisonType) Then
                            MatchFound = True
                        End If
                End Select
            End With
        End If

        Return MatchFound
    End Function

    ''' <summary>
    ''' Returns True when the row matches SearchInfo. In Text mode the original text and
    ''' translations are compared; in the other mode the row's StringId is compared with
    ''' SearchStringID. Rows whose type is not translatable never match.
    ''' </summary>
    Private Function SearchCore(ByVal Node As clsLanguageGridRow) As Boolean

        If IsTranslatable(Node.NodeType) Then
            If SearchInfo.SearchForWhat = enumSearchForWhat.Text Then
                ' Hidden rows are excluded unless SearchHidden is set, but only for node types
                ' that are not enabled. Hidden rows of enabled types are still searched.
                If Not IsEnabled(Node.NodeType) AndAlso
                   Not SearchInfo.SearchHidden AndAlso
                   (Node.IsHidden OrElse Node.IsHiddenBlock) Then
                    Return False
                End If
                If SearchInfo.LanguageMode = enumSearchLanguages.slCurrentText OrElse
                   SearchInfo.LanguageMode = enumSearchLanguages.slAllLanguagesAndCurrentText Then
                    If CompareToSearchString(Node.OriginalText) Then
                        Return True
                    End If
                End If

                ' Rows of types that are not enabled can match only on their original text, never
                ' on translations.
                If Not IsEnabled(Node.NodeType) Then
                    Return False
                End If

                If SearchInfo.LanguageMode = enumSearchLanguages.slAllLanguages OrElse
                   SearchInfo.LanguageMode = enumSearchLanguages.slAllLanguagesAndCurrentText Then
                    ' Every stored translation of the string ID is tested, and the first one that
                    ' matches ends the search.
                    For Each Translation In Node.MLProject.TranslationStore.TranslationsForID(Node.StringId)
                        If Translation.Text.HasContent() AndAlso
                           CompareToSearchString(Translation.Text) Then
                            Return True
                        End If
                    Next
                End If

                If SearchInfo.LanguageMode = enumSearchLanguages.slSelectedLanguage Then
                    ' Only the translation for SearchLangIetfTag is tested, and a missing
                    ' translation counts as no match.
                    Dim Translation As ITranslation = Node.MLProject.TranslationStore.TranslationForIDAndLang(Node.StringId, SearchInfo.SearchLangIetfTag)
                    If Not Translation Is Nothing AndAlso
                       Translation.Text.HasContent() AndAlso
                       CompareToSearchString(Translation.Text) Then
                        Return True
                    End If
                End If

            Else
                If IsEnabled(Node.NodeType) Then
                    ' Searching by string ID only considers enabled node types.
                    If Node.StringId = SearchInfo.SearchStringID Then
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Walks the tree in pre-order, each row before its children. CurrentNodeFound is passed ByRef,
    ''' so once the current row is reached the flag stays set through the rest of the recursion. The
    ''' result is the first matching row after the current one, which can be one of its own
    ''' children. If the current row is never reached, the result is Nothing.
    ''' </summary>
    Private Function SearchForwardsFromCurrent(ByVal Nodes As TreeGridNodeCollection,
                                               ByVal CurrentNode As clsLanguageGridRow,
                                               ByRef CurrentNodeFound As Boolean) As clsLanguageGridRow
        Dim SearchResult As clsLanguageGridRow = Nothing

        For Each Node As clsLanguageGridRow In Nodes
            If CurrentNodeFound Then
                If SearchCore(Node) Then
                    SearchResult = Node
                    Exit For
                End If
            Else
                If Node Is CurrentNode Then
                    CurrentNodeFound = True
                End If
            End If

            If Node.Nodes.Count > 0 Then
                SearchResult = SearchForwardsFromCurrent(Node.Nodes, CurrentNode, CurrentNodeFound)
                If Not SearchResult Is Nothing Then
                    Exit For
                End If
            End If
        Next

        Return SearchResult
    End Function

    ''' <summary>
    ''' Walks the tree in pre-order from the top and returns the first matching row that comes
    ''' before the current row. Reaching the current row sets the flag and stops every level of the
    ''' recursion, so the current row and its children are never tested.
    ''' </summary>
    Private Function SearchForwardsToCurrent(ByVal Nodes As TreeGridNodeCollection,
                                             ByVal CurrentNode As clsLanguageGridRow,
                                             ByRef CurrentNodeFound As Boolean) As clsLanguageGridRow
        Dim SearchResult As clsLanguageGridRow = Nothing

        For Each Node As clsLanguageGridRow In Nodes
            If Node Is CurrentNode Then
                CurrentNodeFound = True
            ElseIf SearchCore(Node) Then
                SearchResult = Node
            ElseIf Node.Nodes.Count > 0 Then
                SearchResult = SearchForwardsToCurrent(Node.Nodes, CurrentNode, CurrentNodeFound)
            End If

            If CurrentNodeFound Then
                Exit For
            ElseIf Not SearchResult Is Nothing Then
                Exit For
            End If
        Next

        Return SearchResult
    End Function

    ''' <summary>
    ''' Walks the tree in exact reverse pre-order: children last-to-first, then the row itself.
    ''' After the current row is passed, the first match found is the nearest matching row that
    ''' precedes it in forward order. The current row's own children are visited before it, so they
    ''' are skipped.
    ''' </summary>
    Private Function SearchBackwardsFromCurrent(ByVal Nodes As TreeGridNodeCollection,
                                                ByVal CurrentNode As clsLanguageGridRow,
                                                ByRef CurrentNodeFound As Boolean) As clsLanguageGridRow
        Dim SearchResult As clsLanguageGridRow = Nothing

        ' Reverse order
        For Index As Integer = Nodes.Count - 1 To 0 Step -1
            Dim Node As clsLanguageGridRow = CType(Nodes.Item(Index), clsLanguageGridRow)
            If Node.Nodes.Count > 0 Then
                SearchResult = SearchBackwardsFromCurrent(Node.Nodes, CurrentNode, CurrentNodeFound)
                If Not SearchResult Is Nothing Then
                    Exit For
                End If
            End If

            If CurrentNodeFound Then
                If SearchCore(Node) Then
                    SearchResult = Node
                    Exit For
                End If
            Else
                If Node Is CurrentNode Then
                    CurrentNodeFound = True
                End If
            End If

        Next
        Return SearchResult
    End Function

    ''' <summary>
    ''' Walks the tree in reverse pre-order from the end and returns the first match found before
    ''' reaching the current row. That is the last matching row in forward order that lies after the
    ''' current row, possibly one of its children. Reaching the current row ends the search with
    ''' Nothing.
    ''' </summary>
    Private Function SearchBackwardsToCurrent(ByVal Nodes As TreeGridNodeCollection,
                                              ByVal CurrentNode As clsLanguageGridRow,
                                              ByRef CurrentNodeFound As Boolean) As clsLanguageGridRow
        Dim SearchResult As clsLanguageGridRow = Nothing

        ' Reverse order
        For Index As Integer = Nodes.Count - 1 To 0 Step -1
            Dim Node As clsLanguageGridRow = CType(Nodes.Item(Index), clsLanguageGridRow)

            If Node.Nodes.Count > 0 Then
                SearchResult = SearchBackwardsToCurrent(Node.Nodes, CurrentNode, CurrentNodeFound)
                ' Either reaching the current row inside a subtree or finding a match there ends
                ' this level as well, so the flag or the result moves up unchanged.
                If CurrentNodeFound OrElse Not SearchResult Is Nothing Then
                    Exit For
                End If
            End If

            If Node Is CurrentNode Then
                CurrentNodeFound = True
            ElseIf SearchCore(Node) Then
                SearchResult = Node
                Exit For
            End If

        Next
        Return SearchResult
    End Function

#End Region 'HelperRoutines

#Region "Various Private Routines"

    Private Sub ClearCompareToResXMode()
        ' The flag is only written when it is set, so an already-cleared mode is left untouched.
        If CompareToResXMode Then
            ' Reset the state. If the capture windows shows the content  translated to resx,
            ' and the user deletes stuff relevant for this item (e.g. the capture window itself),
            ' then just set the Flag to normal mode:
            CompareToResXMode = False
        End If
    End Sub

#End Region 'Various Private Routines

End Class
