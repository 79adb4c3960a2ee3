' Lets the user add or remove runtime language-switching support in the designer-backed forms and
' controls of one project. It can also export strings to ResX files and set Localizable to False.
' AddSupport stores the project and shows the form as a modal dialog. The first Activated event
' then builds the action list and scans each component, reading its status through Roslyn when the
' user code file is in the workspace and through the DTE code model otherwise. btAdd_Click and
' btRemove_Click walk the selected components, apply the selected actions by the same two routes,
' and write the outcome back into the list items the grids are bound to. The project, the action
' objects and the component list are shared by all handlers, so AddSupport has to run before
' activation.
Imports MultiLang.MLRuntime
Imports EnvDTE
Imports MultiLangProject
Imports MultiLangDteUtil
Imports MultiLangCodeParser
Imports MultiLangCommon
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Editing
Imports Microsoft.CodeAnalysis.Formatting
Imports MultiLangServices

''' <summary>
''' Modal dialog whose grids are bound to mActionList and mComponentList; every long-running handler
''' disables the whole UI until it finishes.
''' </summary>
Friend Class frmAlternativeRuntimeSupport

#Region "Data"

    ''' <summary>
    ''' Project being edited, set by AddSupport before the dialog is shown; the component scan, both
    ''' edit handlers and the Localizable pass all read it.
    ''' </summary>
    Private mMLProject As ProjectInfoEx
    ''' <summary>
    ''' Guards the Activated handler so the lists are built only once, although Activated fires
    ''' every time the dialog regains focus.
    ''' </summary>
    Private mActivated As Boolean = False
    ''' <summary>
    ''' Copied from the project in AddSupport. It decides whether the Localizable action and column
    ''' exist, whether Page_Load or a constructor receives the call, and which project item the
    ''' remove route edits.
    ''' </summary>
    Private mIsWebProject As Boolean = False

#End Region

#Region "Actions"

    ''' <summary>
    ''' Row indices of dgvActions; they must match the order in which InitActionList adds the
    ''' actions. rowLocalizableFalse (3) only exists when the project is not a web project.
    ''' </summary>
    Private Enum enumActionsRows
        rowMlUpdateControls
        rowAddCall
        rowExportResources
        rowLocalizableFalse
    End Enum

    ''' <summary>
    ''' Created in InitActionList; the edit handlers test their Selected flags directly, even for an
    ''' action that is not shown in the grid.
    ''' </summary>
    Private ActionMlUpdateControls As clsSupportAction
    Private ActionAddCall As clsSupportAction
    Private ActionExportResources As clsSupportAction
    Private ActionLocalizableFalse As clsSupportAction
    ''' <summary>
    ''' Actions shown in dgvActions, in enumActionsRows order.
    ''' </summary>
    Private mActionList As List(Of clsSupportAction)
    ''' <summary>
    ''' One entry per scanned component, sorted after the scan; a grid row index equals the list
    ''' index, which the tooltip handler and the InvalidateCell calls rely on.
    ''' </summary>
    Private mComponentList As List(Of clsAltSupportCompListItem)

#End Region

    Public Sub New()

        InitializeComponent()

        ' Runs after InitializeComponent because it writes captions onto the controls created
        ' there.
        ml_UpdateControls()

        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        ' The event is reached through the type rather than an instance, so the handler is removed
        ' again in the Disposed handler to avoid keeping a closed form referenced.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub

#Region "Public Interface"

    ''' <summary>
    ''' All work happens inside the dialog; the method returns OK however the dialog is closed.
    ''' </summary>
    Public Function AddSupport(ByVal MLProject As ProjectInfoEx) As DialogResult
        mMLProject = MLProject
        mIsWebProject = mMLProject.WebProject


        colActionPerformed.ImageFalse = Nothing

        ' Blocks until the dialog closes; the first Activated event fires during this call, and
        ' that event builds both lists from the values set just above.
        ShowDialog(controlToolWindow)

        Return DialogResult.OK

    End Function


#End Region

#Region "General Functions"

    ''' <summary>
    ''' Builds the actions in enumActionsRows order and binds them to dgvActions; it must run after
    ''' AddSupport because it reads mIsWebProject.
    ''' </summary>
    Private Sub InitActionList()

        mActionList = New List(Of clsSupportAction)

        ActionMlUpdateControls = New clsSupportAction(ml_string(835, "Add ml_UpdateControls()"))
        ActionAddCall = New clsSupportAction(ml_string(836, "Add call to ml_UpdateControls()"))
        ActionExportResources = New clsSupportAction(ml_string(837, "Export strings to ResX file"))
        ActionLocalizableFalse = New clsSupportAction(ml_string(838, "Set Localizable=False"))

        mActionList.Add(ActionMlUpdateControls)
        mActionList.Add(ActionAddCall)
        mActionList.Add(ActionExportResources)
        ' On a web project only three rows exist, so rowLocalizableFalse is never used as a row
        ' index there.
        If Not mIsWebProject Then
            mActionList.Add(ActionLocalizableFalse)
        Else
            ' The action object still exists on web projects, so clearing Selected keeps it out of
            ' any check of that flag.
            ActionLocalizableFalse.Selected = False
        End If

        bsClsSupportAction.DataSource = mActionList
        dgvActions.Refresh()

    End Sub

#Region "Set Localizable=False"

    ''' <summary>
    ''' WithDesignerSelected returns the components whose Selected flag btAdd_Click set for the
    ''' chosen rows, so only the rows ticked in the grid get Localizable=False.
    ''' </summary>
    Private Sub SetLocalizableFalse()

        For Each mcFoc As clsFormOrControl In mMLProject.FormsAndControls.WithDesignerSelected
            SetLocalizableFalseProjectItem(mcFoc)
        Next

        ActionLocalizableFalse.Performed = True
        ' Only reached on non-web projects, where row 3 exists.
        dgvActions.InvalidateCell(colActionPerformed.Index, enumActionsRows.rowLocalizableFalse)
        dgvActions.Refresh()

    End Sub


    ''' <summary>
    ''' Finds the grid entry for foc by reference. A component with no entry in mComponentList is
    ''' skipped entirely, and SetLocalizableFoc is not called for it.
    ''' </summary>
    Private Sub SetLocalizableFalseProjectItem(ByVal foc As clsFormOrControl)

        Dim mIndex As Integer = -1
        Dim mComponentKey As clsAltSupportCompListItem = Nothing
        ' Linear search; mIndex doubles as the grid row index because rows follow the list order.
        For mI As Integer = 0 To mComponentList.Count - 1
            If mComponentList(mI).FormOrControl Is foc Then
                mComponentKey = mComponentList(mI)
                mIndex = mI
                Exit For
            End If
        Next

        If mIndex <> -1 Then
            ' True from SetLocalizableFoc is shown as IsTrue ("Localizable=False"). Anything else
            ' is shown as "Unknown" with IsFalse, because the resulting state is not read back.
            If mMLProject.ResXUtil.SetLocalizableFoc(foc, False) Then
                mComponentKey.LocalizableFalseText = ml_string(833, "Localizable=False")
                mComponentKey.LocalizableFalseStatus = enumTristate.IsTrue
            Else
                mComponentKey.LocalizableFalseText = ml_string(834, "Unknown")
                mComponentKey.LocalizableFalseStatus = enumTristate.IsFalse
            End If
            dgvComponents.InvalidateCell(colComponentSetLocalizableFalse.Index, mIndex)
        End If

    End Sub


#End Region
#Region "Actions: event handlers"

    Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles btHelp.Click

        Try

            Dim HelpKeyword As String
            ' The keyword registered for this form on HelpProvider1 selects the topic inside the
            ' help file.
            HelpKeyword = HelpProvider1.GetHelpKeyword(Me)

            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpKeyword)

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try

    End Sub

    ''' <summary>
    ''' Refreshes every caption through ml_string; it runs from the constructor and again on each
    ''' LanguageChanged event. Several captions reuse the same id (1133, 1146, 1170), so those
    ''' headers always show the same text.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()

        Me.Text = ml_string(449, "Alternative Runtime Support")


        ActionNameDataGridViewTextBoxColumn.HeaderText = ml_string(1237, "Action")


        btAdd.Text = ml_string(439, "Add Support")
        btAll.Text = ml_string(123, "All")
        btClose.Text = ml_string(63, "Close")
        btHelp.Text = ml_string(44, "Help")
        btInvert.Text = ml_string(125, "Invert")
        btNone.Text = ml_string(124, "None")
        btRemove.Text = ml_string(440, "Remove Support")


        ClsDgvBooleanTextColumn2.HeaderText = ml_string(1170, "Call ml_UpdateControls")
        ClsDgvBooleanTextColumn3.HeaderText = ml_string(1241, "Set Localizable False")


        ClsDgvCheckboxColumn1.HeaderText = ml_string(1133, "Selected")


        colActionPerformed.HeaderText = ml_string(1145, "Performed")
        colActionSelected.HeaderText = ml_string(1133, "Selected")


        colComponentAddCallStatement.HeaderText = ml_string(1170, "Call ml_UpdateControls")

        colComponentName.HeaderText = ml_string(1146, "Component Name")

        colComponentSelected.HeaderText = ml_string(1133, "Selected")

        colComponentSetLocalizableFalse.HeaderText = ml_string(838, "Set Localizable=False")

        DataGridViewTextBoxColumn1.HeaderText = ml_string(1146, "Component Name")

        lblActions.Text = ml_string(54, "Actions")
        lblComponents.Text = ml_string(438, "Components")

    End Sub

    ''' <summary>
    ''' The All, None and Invert buttons only change Selected on the list items; the grid is
    ''' repainted afterwards so the check boxes show the new values.
    ''' </summary>
    Private Sub btAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
               Handles btAll.Click

        Try

            For Each ComponentItem As clsAltSupportCompListItem In mComponentList
                ComponentItem.Selected = True
            Next
            dgvComponents.Refresh()

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try

    End Sub

    Private Sub btNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
               Handles btNone.Click

        Try

            For Each ComponentItem As clsAltSupportCompListItem In mComponentList
                ComponentItem.Selected = False
            Next
            dgvComponents.Refresh()

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try

    End Sub

    Private Sub btInvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
          Handles btInvert.Click

        Try

            For Each ComponentItem As clsAltSupportCompListItem In mComponentList
                ' Flips each row on its own, so with three rows set True, False, True the result
                ' is False, True, False.
                ComponentItem.Selected = Not ComponentItem.Selected
            Next
            dgvComponents.Refresh()

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try

    End Sub

    ''' <summary>
    ''' The edit handlers are Async Sub and hand control back to the message loop at every Await.
    ''' Disabling everything stops a second run or a selection change halfway through the loop.
    ''' </summary>
    Private Sub EnableUserInterface(ByVal UiEnabled As Boolean)

        btAll.Enabled = UiEnabled
        btNone.Enabled = UiEnabled
        btInvert.Enabled = UiEnabled
        btHelp.Enabled = UiEnabled
        btRemove.Enabled = UiEnabled
        btAdd.Enabled = UiEnabled
        btClose.Enabled = UiEnabled
        dgvActions.Enabled = UiEnabled
        dgvComponents.Enabled = UiEnabled

    End Sub
#End Region
#Region "Components: event handlers"

    Private Sub dgvComponents_CellToolTipTextNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellToolTipTextNeededEventArgs) Handles dgvComponents.CellToolTipTextNeeded

        ' RowIndex is -1 for the header row, so it is excluded before indexing mComponentList.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = colComponentName.Index Then
            Dim ComponentItem As clsAltSupportCompListItem = mComponentList(e.RowIndex)
            If ComponentItem IsNot Nothing Then
                Dim foc = ComponentItem.FormOrControl
                If foc IsNot Nothing Then
                    ' The first tooltip line is the component's internal name, the second is the
                    ' item's ClassName; on the Roslyn route ClassName holds the second name
                    ' returned by FormControlPageClassAsync.
                    e.ToolTipText = foc.InternalName & ControlChars.NewLine & ComponentItem.ClassName
                End If
            End If
        End If

    End Sub

    Private Sub dgvComponents_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvComponents.CellContentClick

    End Sub
#End Region
#Region "Actions: lengthy tasks"

    ''' <summary>
    ''' Resets the results, then applies actions 1 and 2 to each selected component. ResX export and
    ''' Localizable=False run once afterwards, and the project's Dirty flag is cleared at the end.
    ''' </summary>
    Private Async Sub btAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btAdd.Click

        Try

            EnableUserInterface(False)
            Cursor = Cursors.WaitCursor
            CloseNonVisibleWindows()

            ' Every action is reset, not only the selected ones, so the Performed column shows
            ' only this run's results.
            For Each Action As clsSupportAction In mActionList
                Action.Performed = False
            Next
            dgvActions.InvalidateColumn(colActionPerformed.Index)
            dgvActions.Refresh()

            ' Only selected rows are blanked; unselected rows keep the status from the scan or
            ' from an earlier run.
            For Each ComponentItem As clsAltSupportCompListItem In mComponentList
                If ComponentItem.Selected Then
                    ComponentItem.MlUpdateControlsStatus = enumTristate.Undefined
                    ComponentItem.AddCallMlUpdateStatus = enumTristate.Undefined
                    ComponentItem.LocalizableFalseStatus = enumTristate.Undefined
                    ComponentItem.MlUpdateControlsText = ""
                    ComponentItem.AddCallMlUpdateText = ""
                    ComponentItem.LocalizableFalseText = ""
                End If
            Next
            dgvComponents.Refresh()

            ' Clears the project-wide selection; the loop then sets Selected only for the chosen
            ' components, and SetLocalizableFalse later reads exactly that set.
            mMLProject.FormsAndControls.SelectAll(False)

            ' Passed to each TextViewWrapper on the DTE route.
            Const AbortTransactionOnError As Boolean = False

            Dim RoslynUtil As New RoslynUtil

            ' Iterate through selected items
            ' and perform selected actions.
            For Counter As Integer = 0 To mComponentList.Count - 1

                Dim ComponentItem As clsAltSupportCompListItem = mComponentList(Counter)

                If ComponentItem.Selected Then

                    Dim foc As clsFormOrControl = ComponentItem.FormOrControl
                    Dim ucp As EnvDTE.ProjectItem = foc.UserCodePit

                    Dim fileUserCode = foc.UserCodeFile
                    ' Set before the action checks, so a component is marked even when only the
                    ' export or Localizable action is chosen.
                    foc.Selected = True

                    If ActionMlUpdateControls.Selected OrElse ActionAddCall.Selected Then
                        Dim DocumentUserCodeFile As Microsoft.CodeAnalysis.Document
                        Dim DocumentEditor As DocumentEditor = Nothing

                        Dim RoslynProject = mMLProject.RoslynProject()
                        ' Paths are compared ignoring case. With no Roslyn project, or no document
                        ' at that path, the component takes the DTE route below.
                        DocumentUserCodeFile = If(RoslynProject IsNot Nothing, RoslynProject.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(fileUserCode.FullPath, StringComparison.InvariantCultureIgnoreCase)), Nothing)
                        If DocumentUserCodeFile IsNot Nothing Then

                            ' Ref boxes carry extra results out of the async helpers, since Visual
                            ' Basic async methods cannot take ByRef parameters.
                            Dim AddCallMlUpdateText As New Ref(Of String)(Nothing)
                            Dim AddCallMlUpdateSuccess As New Ref(Of Boolean)(False)
                            Dim ClassName As New Ref(Of String)(Nothing)
                            Dim mSyntaxNode As Microsoft.CodeAnalysis.SyntaxNode
                            Dim newNode As Microsoft.CodeAnalysis.SyntaxNode

                            '*** Action 1: Add ml_UpdateControls()
                            If ActionMlUpdateControls.Selected Then

                                DocumentEditor = Await Microsoft.CodeAnalysis.Editing.DocumentEditor.CreateAsync(DocumentUserCodeFile)
                                ' Finds the form, control or page class node and fills ClassName,
                                ' which action 2 also uses.
                                mSyntaxNode = Await RoslynUtil.FormControlPageClassAsync(fileUserCode.RoslynLanguageName, DocumentUserCodeFile, ClassName, Nothing, Nothing)
                                Await AddMlUpdateControlsWithRoslyn(DocumentEditor, mSyntaxNode, foc)
                                ComponentItem.MlUpdateControlsText = ml_string(839, "Updated")
                                ComponentItem.MlUpdateControlsStatus = enumTristate.IsTrue

                                '*** Save prepared data
                                newNode = DocumentEditor.GetChangedRoot()
                                ' Formatting by Formatter.Annotation reformats only the nodes that
                                ' carry that annotation, leaving the rest of the file as the user
                                ' wrote it.
                                newNode = Formatter.Format(newNode, Formatter.Annotation, GlobalService.VSWorkspace)
                                DocumentUserCodeFile = DocumentUserCodeFile.WithSyntaxRoot(newNode)
                                Dim Result = Await GlobalService.TryApplyChangesAsync(DocumentUserCodeFile)

                                ' Runs after the changes are applied, so it works on the updated
                                ' file.
                                Await CheckForUsingMultiLangUsingRoslyn(foc)

                            End If

                            '*** Action 2: Add call to ml_UpdateControls()
                            If ActionAddCall.Selected Then

                                ' Fetched again because action 1 may already have applied changes;
                                ' a Roslyn Document is an immutable snapshot, and editing the old
                                ' one would ignore action 1's edit.
                                RoslynProject = mMLProject.RoslynProject()
                                DocumentUserCodeFile = RoslynProject.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(fileUserCode.FullPath, StringComparison.InvariantCultureIgnoreCase))
                                DocumentEditor = Await Microsoft.CodeAnalysis.Editing.DocumentEditor.CreateAsync(DocumentUserCodeFile)
                                mSyntaxNode = Await RoslynUtil.FormControlPageClassAsync(fileUserCode.RoslynLanguageName, DocumentUserCodeFile, ClassName, Nothing, Nothing)
                                ' The helper reports its text and success through the Ref boxes,
                                ' which are copied into the row right after.
                                Await AddCallToUpdateControlsWithRoslyn(DocumentEditor, mSyntaxNode, ClassName.Value, foc, AddCallMlUpdateText, AddCallMlUpdateSuccess)
                                ComponentItem.AddCallMlUpdateText = AddCallMlUpdateText.Value
                                ComponentItem.AddCallMlUpdateStatus = If(AddCallMlUpdateSuccess.Value, enumTristate.IsTrue, enumTristate.IsFalse)

                                '*** Save prepared data
                                newNode = DocumentEditor.GetChangedRoot()
                                newNode = Formatter.Format(newNode, Formatter.Annotation, GlobalService.VSWorkspace)
                                DocumentUserCodeFile = DocumentUserCodeFile.WithSyntaxRoot(newNode)
                                Dim Result = Await GlobalService.TryApplyChangesAsync(DocumentUserCodeFile)

                            End If

                        Else 'Try the DTE route

                            ' Both actions on this route share one text view wrapper, and the file
                            ' is saved once through SaveConditional after both have run.
                            Using ViewWrapper = New TextViewWrapper(ucp, AbortTransactionOnError)

                                '*** Action 1: Add ml_UpdateControls()
                                If ActionMlUpdateControls.Selected Then

                                    ' A fresh class array is built for each action, so action 2
                                    ' reads the code model after action 1 has changed the file.
                                    Using ClassArray = New clsClassArray(ucp)
                                        Dim ClassElement As CodeElement = ClassArray.FormControlPageClass
                                        Await AddMlUpdateControlsProjectItemExAsync(ViewWrapper, foc, ClassElement)
                                        ComponentItem.MlUpdateControlsText = ml_string(839, "Updated")
                                        ComponentItem.MlUpdateControlsStatus = enumTristate.IsTrue
                                        dgvComponents.InvalidateCell(colComponentMlUpdateControls.Index, Counter)
                                    End Using
                                End If

                                '*** Action 2: Add call to ml_UpdateControls()
                                If ActionAddCall.Selected Then

                                    Using ClassArray = New clsClassArray(ucp)
                                        Dim ClassElement As CodeElement = ClassArray.FormControlPageClass
                                        ' The helper returns a tuple: Item1 is the status text and
                                        ' Item2 is the success flag.
                                        Dim AddCallResult = Await AddCallToUpdateControlsProjectItemAsync(ViewWrapper, ucp, ClassElement)
                                        ComponentItem.AddCallMlUpdateText = AddCallResult.Item1
                                        ComponentItem.AddCallMlUpdateStatus = If(AddCallResult.Item2, enumTristate.IsTrue, enumTristate.IsFalse)
                                        dgvComponents.InvalidateCell(colComponentAddCallStatement.Index, Counter)
                                    End Using

                                End If

                                ViewWrapper.SaveConditional()

                            End Using

                        End If

                    End If

                End If
            Next

            ' Invalidate affected cells in the performed column
            ' And save the result to avoid subsequent save dialogs
            ' popping up and adding things "automagically"
            If ActionMlUpdateControls.Selected Then
                ' Performed is set once the loop ends, whatever each component's outcome was; the
                ' per-row columns hold the individual results.
                ActionMlUpdateControls.Performed = True
                dgvActions.InvalidateCell(colActionPerformed.Index, enumActionsRows.rowMlUpdateControls)
                dgvActions.Refresh()
            End If
            If ActionAddCall.Selected Then
                ActionAddCall.Performed = True
                dgvActions.InvalidateCell(colActionPerformed.Index, enumActionsRows.rowAddCall)
                dgvActions.Refresh()
            End If
            If ActionExportResources.Selected Then

                ' Only ResX items of the project are collected, and all strings are exported for
                ' all languages without a progress display.
                Dim LanguageResFiles = New clsProjectItemArray(mMLProject.Project, clsProjectItemArray.enumFilter.OnlyResX)
                Await mMLProject.ResXUtil.ExportToResx_AllStr_AllLangAsync(LanguageResFiles, enumProgress.WithoutProgress)
                ActionExportResources.Performed = True
                dgvActions.InvalidateCell(colActionPerformed.Index, enumActionsRows.rowExportResources)
                dgvActions.Refresh()

            End If

            ' Checked again here because SetLocalizableFalse uses row 3, which only exists on
            ' non-web projects.
            If Not mIsWebProject Then
                If ActionLocalizableFalse.Selected Then
                    SetLocalizableFalse()
                End If
            End If

            mMLProject.Dirty = False

            CloseNonVisibleWindows()

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        Finally
            ' Runs on success and on error alike, so the dialog never stays locked with a wait
            ' cursor.
            Cursor = Cursors.Default
            EnableUserInterface(True)
        End Try

    End Sub


    ''' <summary>
    ''' Mirrors btAdd_Click but removes the ml_UpdateControls method and its call. The DTE route
    ''' edits DesignerPit on web projects and MainPit otherwise, not UserCodePit as adding does.
    ''' </summary>
    Private Async Sub btRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btRemove.Click
        Try

            EnableUserInterface(False)
            Cursor = Cursors.WaitCursor
            CloseNonVisibleWindows()

            For Each Action As clsSupportAction In mActionList
                Action.Performed = False
            Next
            dgvActions.InvalidateColumn(colActionPerformed.Index)
            dgvActions.Refresh()

            For Each ComponentItem As clsAltSupportCompListItem In mComponentList
                If ComponentItem.Selected Then
                    ComponentItem.MlUpdateControlsStatus = enumTristate.Undefined
                    ComponentItem.AddCallMlUpdateStatus = enumTristate.Undefined
                    ComponentItem.LocalizableFalseStatus = enumTristate.Undefined
                    ComponentItem.MlUpdateControlsText = ""
                    ComponentItem.AddCallMlUpdateText = ""
                    ComponentItem.LocalizableFalseText = ""
                End If
            Next
            dgvComponents.Refresh()

            mMLProject.FormsAndControls.SelectAll(False)

            Const AbortTransactionOnError As Boolean = False

            Dim RoslynUtil As New RoslynUtil

            For Counter As Integer = 0 To mComponentList.Count - 1
                Dim ComponentItem As clsAltSupportCompListItem = mComponentList(Counter)

                If ComponentItem.Selected Then
                    Dim foc As clsFormOrControl = ComponentItem.FormOrControl
                    Dim fileUserCode = foc.UserCodeFile
                    Dim ucp As EnvDTE.ProjectItem
                    ' The chosen project item also decides, through InWebProject, whether
                    ' Page_Load or the constructor is searched for the call.
                    If mIsWebProject Then
                        ucp = foc.DesignerPit
                    Else
                        ucp = foc.MainPit
                    End If

                    If ActionMlUpdateControls.Selected OrElse ActionAddCall.Selected Then
                        Dim DocumentUserCodeFile As Microsoft.CodeAnalysis.Document
                        Dim DocumentEditor As DocumentEditor

                        Dim RoslynProject = mMLProject.RoslynProject()
                        DocumentUserCodeFile = If(RoslynProject IsNot Nothing, RoslynProject.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(fileUserCode.FullPath, StringComparison.InvariantCultureIgnoreCase)), Nothing)
                        If DocumentUserCodeFile IsNot Nothing Then

                            ' These defaults stay when nothing is found; the status still becomes
                            ' IsTrue once an action has run, so the text is what separates
                            ' "Removed" from "Not found".
                            Dim MlUpdateControlsText = MLString.ml_string(847, "Not found")
                            Dim AddCallMlUpdateText = MLString.ml_string(847, "Not found")

                            Dim MlUpdateControlsStatus As enumTristate = enumTristate.IsFalse
                            Dim AddCallMlUpdateStatus As enumTristate = enumTristate.IsFalse

                            ' One editor serves both removals. Both RemoveNode calls apply to the
                            ' same tree, so no re-fetch between actions is needed, unlike in
                            ' btAdd_Click.
                            DocumentEditor = Await Microsoft.CodeAnalysis.Editing.DocumentEditor.CreateAsync(DocumentUserCodeFile)

                            Dim tmpClassName As New Ref(Of String)(Nothing)
                            ' The class node is found once, and both removals search inside it.
                            Dim SyntaxNode = Await RoslynUtil.FormControlPageClassAsync(fileUserCode.RoslynLanguageName, DocumentUserCodeFile, tmpClassName, Nothing, Nothing)

                            '*** Action 1: Remove ml_UpdateControls()
                            If ActionMlUpdateControls.Selected Then
                                Dim mFunctionNode As Microsoft.CodeAnalysis.SyntaxNode = RoslynUtil.FindFunctionInSyntaxNode(fileUserCode.RoslynLanguageName, SyntaxNode, "ml_UpdateControls", Nothing)
                                If mFunctionNode IsNot Nothing Then
                                    MlUpdateControlsText = ml_string(798, "Removed")
                                    DocumentEditor.RemoveNode(mFunctionNode)
                                End If
                                MlUpdateControlsStatus = enumTristate.IsTrue
                            End If

                            '*** Action 2: Remove call to ml_UpdateControls()
                            If ActionAddCall.Selected Then

                                Dim mFunctionNode As Microsoft.CodeAnalysis.SyntaxNode
                                If InWebProject(ucp) Then
                                    mFunctionNode = RoslynUtil.FindFunctionInSyntaxNode(fileUserCode.RoslynLanguageName, SyntaxNode, "Page_Load", Nothing)
                                Else
                                    ' An empty code model language means no constructor search;
                                    ' mFunctionNode stays Nothing and no call is removed.
                                    If String.IsNullOrWhiteSpace(ucp.FileCodeModel.Language) Then
                                        mFunctionNode = Nothing
                                    Else
                                        mFunctionNode = RoslynUtil.FindConstructor(fileUserCode.RoslynLanguageName, SyntaxNode, Nothing)
                                    End If
                                End If
                                If mFunctionNode IsNot Nothing Then
                                    Dim mFunctionCallExpressionNode As Microsoft.CodeAnalysis.SyntaxNode = RoslynUtil.FindMethodCallInFunctionNode(fileUserCode.RoslynLanguageName, mFunctionNode, "ml_UpdateControls")
                                    If mFunctionCallExpressionNode IsNot Nothing Then
                                        AddCallMlUpdateText = MLString.ml_string(798, "Removed")
                                        ' Removes the node that contains the found call rather
                                        ' than the call node itself, so the enclosing statement
                                        ' goes with it.
                                        DocumentEditor.RemoveNode(mFunctionCallExpressionNode.Parent)
                                    End If
                                End If
                                AddCallMlUpdateStatus = enumTristate.IsTrue

                            End If


                            '*** Save prepared data
                            Dim newNode As Microsoft.CodeAnalysis.SyntaxNode = DocumentEditor.GetChangedRoot()
                            newNode = Formatter.Format(newNode, Formatter.Annotation, GlobalService.VSWorkspace)
                            DocumentUserCodeFile = DocumentUserCodeFile.WithSyntaxRoot(newNode)
                            Dim Result = Await GlobalService.TryApplyChangesAsync(DocumentUserCodeFile)

                            ' Results are written to the row only after the document change has
                            ' been submitted.
                            ComponentItem.MlUpdateControlsStatus = MlUpdateControlsStatus
                            ComponentItem.MlUpdateControlsText = MlUpdateControlsText
                            ComponentItem.AddCallMlUpdateStatus = AddCallMlUpdateStatus
                            ComponentItem.AddCallMlUpdateText = AddCallMlUpdateText

                        Else 'Try the DTE route

                            Using ViewWrapper = New TextViewWrapper(ucp, AbortTransactionOnError)

                                Using ClassArray = New clsClassArray(ucp)

                                    Dim ClassElement As CodeElement = ClassArray.FormControlPageClass

                                    If ActionMlUpdateControls.Selected Then
                                        ' This helper writes its status text and state straight
                                        ' into ComponentItem instead of returning them.
                                        Await RemoveMlUpdateControlsProjectItemAsync(ViewWrapper, ClassElement, Counter, ComponentItem)
                                        dgvComponents.InvalidateCell(colComponentMlUpdateControls.Index, Counter)
                                    End If

                                    If ActionAddCall.Selected Then
                                        ' Returns a tuple of status text (Item1) and success flag
                                        ' (Item2), like the add helper.
                                        Dim RemoveCallResult = Await RemoveCallToUpdateControlsProjectItemAsync(ViewWrapper, ClassElement)
                                        ComponentItem.AddCallMlUpdateText = RemoveCallResult.Item1
                                        ComponentItem.AddCallMlUpdateStatus = If(RemoveCallResult.Item2, enumTristate.IsTrue, enumTristate.IsFalse)
                                        dgvComponents.InvalidateCell(colComponentAddCallStatement.Index, Counter)
                                    End If

                                End Using

                                ' Saves once after both removals through the shared wrapper.
                                ViewWrapper.SaveConditional()

                            End Using

                        End If

                    End If

                End If

            Next

            ' Invalidate affected cells in the performed column
            If ActionMlUpdateControls.Selected Then
                ActionMlUpdateControls.Performed = True
                dgvActions.InvalidateCell(colActionPerformed.Index, enumActionsRows.rowMlUpdateControls)
                dgvActions.Refresh()
            End If
            If ActionAddCall.Selected Then
                ActionAddCall.Performed = True
                dgvActions.InvalidateCell(colActionPerformed.Index, enumActionsRows.rowAddCall)
                dgvActions.Refresh()
            End If

            CloseNonVisibleWindows()

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        Finally
            Cursor = Cursors.Default
            EnableUserInterface(True)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the whole ml_UpdateControls member as full lines. When ClassEl is Nothing the item
    ''' is left untouched, so its status keeps the Undefined value set before the loop.
    ''' </summary>
    Private Async Function RemoveMlUpdateControlsProjectItemAsync(ByVal ViewWrapper As TextViewWrapper, ByVal ClassEl As CodeElement, ByVal Index As Integer, ByVal ListItem As clsAltSupportCompListItem) As Task

        Dim el As CodeElement
        Dim mStartLine As EnvDTE.EditPoint
        Dim mEndLine As EnvDTE.EditPoint

        If ClassEl IsNot Nothing Then

            el = FindMemberFunction(ClassEl, "ml_UpdateControls")
            If el IsNot Nothing Then

                mStartLine = el.StartPoint.CreateEditPoint()
                ' Moving to the start of the line includes the member's indentation in the
                ' deletion.
                mStartLine.StartOfLine()

                mEndLine = el.EndPoint.CreateEditPoint()
                mEndLine.StartOfLine()
                mEndLine.LineDown()

                Await ViewWrapper.DeleteAsync(mStartLine, mEndLine)
                ListItem.MlUpdateControlsText = ml_string(798, "Removed")
                ListItem.MlUpdateControlsStatus = enumTristate.IsTrue

            Else

                ' The method was absent, so nothing was deleted and the row reports "Missing" as a
                ' failure.
                ListItem.MlUpdateControlsText = ml_string(829, "Missing")
                ListItem.MlUpdateControlsStatus = enumTristate.IsFalse

            End If

        End If

    End Function


#End Region

#Region "Component list"

    ''' <summary>
    ''' Builds the lists on the first activation only; by then AddSupport has already set the
    ''' project and mIsWebProject.
    ''' </summary>
    Private Async Sub frmAlternativeRuntimeSupport_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            If mActivated Then
                Exit Sub
            End If
            mActivated = True

            ' Paints the dialog before the component scan, which can take a while.
            Refresh()

            InitActionList()

            Await InitComponentListAsync()

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Binds an empty list first, then adds each scanned component through the binding source so
    ''' rows appear as they are found. Only components with a designer and a user code file are
    ''' listed, and WPF ones are skipped. The status of each column comes from Roslyn when possible
    ''' and from the DTE code model otherwise.
    ''' </summary>
    Private Async Function InitComponentListAsync() As Task

        Dim fileUserCode As clsFile
        Dim ucp As ProjectItem = Nothing

        Dim RoslynUtil As New RoslynUtil

        mComponentList = New List(Of clsAltSupportCompListItem)
        bcClsAltSupportCompListItem.DataSource = mComponentList
        dgvComponents.AutoGenerateColumns = False
        dgvComponents.DataSource = bcClsAltSupportCompListItem
        dgvComponents.Refresh()

        If mIsWebProject Then
            ' Web projects have no Localizable action, so the matching column is hidden too.
            colComponentSetLocalizableFalse.Visible = False
        End If

        For EntryCounter As Integer = 0 To mMLProject.FormsAndControls.Count - 1
            Dim foc As clsFormOrControl = mMLProject.FormsAndControls(EntryCounter)
            ' WPF components get no row at all.
            If IsWPF(foc.UiType) Then
                ' Routine not implemented for WPF
            ElseIf foc.HasDesigner AndAlso foc.UserCodeFile IsNot Nothing Then

                fileUserCode = foc.UserCodeFile
                ucp = foc.UserCodePit

                Dim DocumentUserCodeFile As Microsoft.CodeAnalysis.Document
                Dim RoslynProject = mMLProject.RoslynProject()
                ' The same case-insensitive path match as in the edit handlers, so a component
                ' takes the same route when it is scanned as when it is edited.
                DocumentUserCodeFile = If(RoslynProject IsNot Nothing, RoslynProject.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(fileUserCode.FullPath, StringComparison.InvariantCultureIgnoreCase)), Nothing)

                If DocumentUserCodeFile IsNot Nothing Then

                    Dim mTmpClassName As New Ref(Of String)(Nothing)
                    Dim mMLUpdateControlsName As New Ref(Of String)(Nothing)
                    ' Besides the class node, this fills two names: the first becomes the
                    ' component name, the second the class name shown in the tooltip.
                    Dim mSyntaxNode = Await RoslynUtil.FormControlPageClassAsync(fileUserCode.RoslynLanguageName, DocumentUserCodeFile, mTmpClassName, mMLUpdateControlsName, Nothing)
                    ' The item is created even when no class node is found; it is then added with
                    ' its status fields untouched.
                    Dim ComponentItem As New clsAltSupportCompListItem(foc, ucp.Name)
                    If mSyntaxNode IsNot Nothing Then

                        ComponentItem.ComponentName = mTmpClassName.Value
                        ComponentItem.ClassName = mMLUpdateControlsName.Value

                        Dim mFunctionNode As Microsoft.CodeAnalysis.SyntaxNode = RoslynUtil.FindFunctionInSyntaxNode(fileUserCode.RoslynLanguageName, mSyntaxNode, "ml_UpdateControls", Nothing)
                        If mFunctionNode Is Nothing Then
                            ComponentItem.MlUpdateControlsStatus = enumTristate.IsFalse
                            ComponentItem.MlUpdateControlsText = MLString.ml_string(829, "Missing")
                        Else
                            ComponentItem.MlUpdateControlsStatus = enumTristate.IsTrue
                            ComponentItem.MlUpdateControlsText = MLString.ml_string(755, "Present")
                        End If

                        If mIsWebProject Then
                            mFunctionNode = RoslynUtil.FindFunctionInSyntaxNode(fileUserCode.RoslynLanguageName, mSyntaxNode, "Page_Load", Nothing)
                        Else
                            ' An empty code model language is treated like a missing constructor
                            ' and reported as "Constructor not found".
                            If String.IsNullOrWhiteSpace(ucp.FileCodeModel.Language) Then
                                mFunctionNode = Nothing
                            Else
                                mFunctionNode = RoslynUtil.FindConstructor(fileUserCode.RoslynLanguageName, mSyntaxNode, Nothing)
                            End If
                        End If

                        If mFunctionNode Is Nothing Then
                            If mIsWebProject Then
                                ComponentItem.AddCallMlUpdateText = MLString.ml_string(830, "Page_Load not found")
                            Else
                                ComponentItem.AddCallMlUpdateText = MLString.ml_string(831, "Constructor not found")
                            End If
                            ComponentItem.AddCallMlUpdateStatus = enumTristate.IsFalse
                        Else
                            ' The call counts as present only inside Page_Load or the constructor;
                            ' a call elsewhere in the class shows as "Missing".
                            Dim mFunctionCallExpressionNode As Microsoft.CodeAnalysis.SyntaxNode = RoslynUtil.FindMethodCallInFunctionNode(fileUserCode.RoslynLanguageName, mFunctionNode, "ml_UpdateControls")
                            If mFunctionCallExpressionNode IsNot Nothing Then
                                ComponentItem.AddCallMlUpdateText = MLString.ml_string(755, "Present")
                                ComponentItem.AddCallMlUpdateStatus = enumTristate.IsTrue
                            Else
                                ComponentItem.AddCallMlUpdateText = MLString.ml_string(829, "Missing")
                                ComponentItem.AddCallMlUpdateStatus = enumTristate.IsFalse
                            End If
                        End If

                        If Not mIsWebProject Then
                            ' The status is read against the action's goal: IsTrue means
                            ' Localizable is already False, and a localizable form shows IsFalse
                            ' with "Localizable=True".
                            If mMLProject.ResXUtil.QuickIsLocalizable(foc) Then
                                ComponentItem.LocalizableFalseText = ml_string(832, "Localizable=True")
                                ComponentItem.LocalizableFalseStatus = enumTristate.IsFalse
                            Else
                                ComponentItem.LocalizableFalseText = ml_string(833, "Localizable=False")
                                ComponentItem.LocalizableFalseStatus = enumTristate.IsTrue
                            End If
                        End If

                    End If

                    bcClsAltSupportCompListItem.Add(ComponentItem)

                Else 'Try the DTE route

                    ' DTE route for components whose file is not in the Roslyn workspace.
                    Dim ClassArray = New clsClassArray(ucp)
                    Dim ClassElement As CodeElement = ClassArray.FormControlPageClass()
                    Dim ComponentItem As New clsAltSupportCompListItem(foc, ucp.Name)
                    If ClassElement IsNot Nothing Then

                        ComponentItem.ComponentName = ClassElement.Name
                        ComponentItem.ClassName = ClassElement.FullName

                        ' el is reused below for the member that should hold the call.
                        Dim el As EnvDTE.CodeElement = FindMemberFunction(ClassElement, "ml_UpdateControls")
                        If el Is Nothing Then
                            ComponentItem.MlUpdateControlsStatus = enumTristate.IsFalse
                            ComponentItem.MlUpdateControlsText = MLString.ml_string(829, "Missing")
                        Else
                            ComponentItem.MlUpdateControlsStatus = enumTristate.IsTrue
                            ComponentItem.MlUpdateControlsText = MLString.ml_string(755, "Present")
                        End If

                        If mIsWebProject Then
                            el = FindMemberFunction(ClassElement, "Page_Load")

                        Else
                            ' The project kind string chooses that member: Page_Load for one kind,
                            ' a member named New for two kinds, and a member named like the class
                            ' for three kinds.
                            Select Case ProjectKind(ucp)

                                Case "{E24C65DC-7377-472B-9ABA-BC803B73C61A}"
                                    el = FindMemberFunction(ClassElement, "Page_Load")

                                Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}"
                                    el = FindMemberFunction(ClassElement, "New")

                                Case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}", "{20D4826A-C6FA-45DB-90F4-C717570B9F32}"
                                    el = FindMemberFunction(ClassElement, ClassElement.Name)

                                Case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
                                    el = FindMemberFunction(ClassElement, ClassElement.Name)

                            End Select

                        End If

                        If el Is Nothing Then
                            If mIsWebProject Then
                                ComponentItem.AddCallMlUpdateText = MLString.ml_string(830, "Page_Load not found")
                            Else
                                ComponentItem.AddCallMlUpdateText = MLString.ml_string(831, "Constructor not found")
                            End If
                            ComponentItem.AddCallMlUpdateStatus = enumTristate.IsFalse
                        Else
                            ' Matches a line that starts with optional spaces or tabs followed by
                            ' ml_UpdateControls. "    ml_UpdateControls()" counts as present,
                            ' while "Me.ml_UpdateControls()" or a call after other code on the
                            ' same line does not.
                            If FindPattern(el, "^[ \t]*ml_UpdateControls", vsFindOptions.vsFindOptionsRegularExpression) Then
                                ComponentItem.AddCallMlUpdateText = MLString.ml_string(755, "Present")
                                ComponentItem.AddCallMlUpdateStatus = enumTristate.IsTrue
                            Else
                                ComponentItem.AddCallMlUpdateText = MLString.ml_string(829, "Missing")
                                ComponentItem.AddCallMlUpdateStatus = enumTristate.IsFalse
                            End If
                        End If

                    End If
                    ClassArray.Dispose()

                    ' VS2003's mixed support does not work with ml_Set_Localizable_False()
                    ' We'll use a different approach for now.
                    If ClassElement IsNot Nothing Then
                        If Not mIsWebProject Then
                            If mMLProject.ResXUtil.QuickIsLocalizable(foc) Then
                                ComponentItem.LocalizableFalseText = ml_string(832, "Localizable=True")
                                ComponentItem.LocalizableFalseStatus = enumTristate.IsFalse
                            Else
                                ComponentItem.LocalizableFalseText = ml_string(833, "Localizable=False")
                                ComponentItem.LocalizableFalseStatus = enumTristate.IsTrue
                            End If
                        End If
                    End If

                    bcClsAltSupportCompListItem.Add(ComponentItem)

                End If


            End If

        Next

        ' List.Sort without a comparer uses the items' own comparison. Sorting the underlying list
        ' raises no binding notification, so the grid is refreshed to show the new order.
        mComponentList.Sort()
        dgvComponents.Refresh()

    End Function
#End Region

#End Region

    ''' <summary>
    ''' Pairs with the AddHandler in the constructor, so a disposed dialog no longer receives
    ''' language changes.
    ''' </summary>
    Private Sub frmAlternativeRuntimeSupport_Disposed(sender As System.Object, e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
    End Sub

End Class
