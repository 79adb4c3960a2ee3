Friend Class frmAlternativeRuntimeSupport

#Region "Data Definitions"

    Private mMLProject As clsProject
    Private mActivated As Boolean = False
    Private mIsWebProject As Boolean = False

    Dim ActionMlUpdateControls As clsSupportAction
    Dim ActionAddCall As clsSupportAction
    Dim ActionExportResources As clsSupportAction
    Dim ActionLocalizableFalse As clsSupportAction

    Dim mActionList As List(Of clsSupportAction)
    Dim mComponentList As List(Of clsAltSupportCompListItem)

    ''' <summary>
    ''' These values are row indices into dgvActions and must follow the order in which
    ''' InitActionList adds the actions. The rowLocalizableFalse row exists only in non-web
    ''' projects.
    ''' </summary>
    Private Enum enumActionsRows
        rowMlUpdateControls = 0
        rowAddCall = 1
        rowExportResources = 2
        rowLocalizableFalse = 3
    End Enum

#End Region

#Region "Initialization"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' This replaces the designer texts with the texts of the current language before the form
        ' is first shown.
        ml_UpdateControls()

        'Assign the Help File to the Help Provider
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        ' This handler is removed again in the Disposed handler. Until then the shared event holds
        ' a reference to this form and would call ml_UpdateControls on it.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub

    ''' <summary>
    ''' Shows the dialog modally for the given project. It returns DialogResult.OK whichever button
    ''' closed the dialog.
    ''' </summary>
    Public Function AddSupport(ByVal MLProject As clsProject) As DialogResult

        mMLProject = MLProject
        ' This must be set before ShowDialog, because InitActionList and InitComponentList read it
        ' on the first activation.
        mIsWebProject = mMLProject.WebProject

        'colActionPerformed graphics must be different from the colComponentAddCallStatement graphics
        colActionPerformed.ImageFalse = Nothing

        'Show the form Modally
        ShowDialog(controlToolWindow)

        Return DialogResult.OK

    End Function

#End Region

#Region "Components List"

    ''' <summary>
    ''' Builds one row for each form or control that has both a designer and a user code file, and
    ''' records whether ml_UpdateControls and its call exist and whether Localizable is set.
    ''' </summary>
    Private Sub InitComponentList()
        'Initializes the content of the components list

        Dim ProjItem As EnvDTE.ProjectItem = Nothing
        Dim ClassArray As clsClassArray = Nothing
        Dim ClassEl As EnvDTE.CodeElement = Nothing
        Dim MemberEl As EnvDTE.CodeElement = Nothing

        mComponentList = New List(Of clsAltSupportCompListItem)
        ' The binding source wraps mComponentList, so the later calls to
        ' bcClsAltSupportCompListItem.Add fill mComponentList.
        bcClsAltSupportCompListItem.DataSource = mComponentList 'Initialize the bindingsource
        dgvComponents.AutoGenerateColumns = False
        dgvComponents.DataSource = bcClsAltSupportCompListItem
        dgvComponents.Refresh()

        If mIsWebProject Then colComponentSetLocalizableFalse.Visible = False

        With mMLProject
            Dim foc As clsFormOrControl
            Dim i As Integer

            For i = 0 To .FormsAndControls.Count - 1
                foc = .FormsAndControls.Item(i)
                If foc.HasDesigner AndAlso foc.UserCodeFile IsNot Nothing Then 'Make sure it is a real form with a designer
                    ProjItem = foc.UserCodePit
                    ClassArray = New clsClassArray(ProjItem)
                    ClassEl = ClassArray.FormControlPageClass()   'We assume that there is only one class

                    ' A row is created even when no class is found. Its status values then stay as
                    ' the constructor of clsAltSupportCompListItem set them.
                    Dim it As New clsAltSupportCompListItem(foc, ProjItem.Name)

                    If ClassEl IsNot Nothing Then

                        'Inspect the project item
                        Dim ComponentName As String

                        ComponentName = ClassEl.Name
                        it.ComponentName = ComponentName
                        it.ClassName = ClassEl.FullName

                        'Presence of ml_UpdateControls()
                        MemberEl = FindMemberFunction(ClassEl, "ml_UpdateControls")
                        If MemberEl Is Nothing Then
                            'The method declaration was not found
                            it.MlUpdateControlsStatus = enumTristate.IsFalse
                            it.MlUpdateControlsText = ml_string(829, "Missing") 'Text that informs the user about the status
                        Else
                            'The method declaration was found
                            it.MlUpdateControlsStatus = enumTristate.IsTrue
                            it.MlUpdateControlsText = ml_string(755, "Present") 'Text that informs the user about the status
                        End If

                        'Presence of call to ml_UpdateControls()
                        If mIsWebProject Then
                            'In web projects, the method is called Page_Load
                            MemberEl = FindMemberFunction(ClassEl, "Page_Load")
                        Else
                            'The method that holds the call depends on the project kind

                            Select Case ProjectKind(ProjItem)
                                ' The member expected to hold the call depends on the project
                                ' kind. It is Page_Load, New, or a member named like the class.
                                Case "{E24C65DC-7377-472B-9ABA-BC803B73C61A}"
                                    MemberEl = FindMemberFunction(ClassEl, "Page_Load")
                                Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}"
                                    MemberEl = FindMemberFunction(ClassEl, "New")
                                Case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}", "{20D4826A-C6FA-45DB-90F4-C717570B9F32}"
                                    MemberEl = FindMemberFunction(ClassEl, ClassEl.Name)
                                Case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
                                    MemberEl = FindMemberFunction(ClassEl, ClassEl.Name)
                                Case Else
                            End Select

                        End If

                        ' The call counts as present only if the pattern finds ml_UpdateControls
                        ' at the start of a line, after nothing but spaces or tabs. A line such as
                        ' "Me.ml_UpdateControls()" does not match and is reported as Missing.
                        If MemberEl Is Nothing Then

                            'The method declaration
                            If mIsWebProject Then
                                it.AddCallMlUpdateText = ml_string(830, "Page_Load not found") 'NOTE: The user cannot fix this by himself. May be worth to get it translated.
                            Else
                                it.AddCallMlUpdateText = ml_string(831, "Constructor not found") 'NOTE: The user cannot fix this by himself. May be worth to get it translated.
                            End If
                            it.AddCallMlUpdateStatus = enumTristate.IsFalse
                        ElseIf FindPattern(MemberEl, "^[ \t]*ml_UpdateControls", EnvDTE.vsFindOptions.vsFindOptionsRegularExpression) Then
                            'The call was found
                            it.AddCallMlUpdateText = ml_string(755, "Present") 'Text that informs the user about the status
                            it.AddCallMlUpdateStatus = enumTristate.IsTrue
                        Else
                            'The call was NOT found
                            it.AddCallMlUpdateText = ml_string(829, "Missing") 'Text that informs the user about the status
                            it.AddCallMlUpdateStatus = enumTristate.IsFalse
                        End If

                    End If 'ClassEl is not nothing

                    ' After this point, ClassEl is only tested against Nothing.
                    ClassArray.Dispose()

                    ' Localizable status is filled only for non-web components that have a class.
                    ' In web projects that column is hidden.
                    If ClassEl IsNot Nothing AndAlso Not mIsWebProject Then

                        If .ResXUtil.QuickIsLocalizable(foc) Then
                            it.LocalizableFalseText = ml_string(832, "Localizable=True") 'Text that informs the user about the status
                            ' The status is inverted on purpose. Localizable=True means the goal
                            ' of turning localization off is not met yet, so the status is
                            ' IsFalse.
                            it.LocalizableFalseStatus = enumTristate.IsFalse
                        Else
                            it.LocalizableFalseText = ml_string(833, "Localizable=False") 'Text that informs the user about the status
                            it.LocalizableFalseStatus = enumTristate.IsTrue
                        End If

                    End If

                    bcClsAltSupportCompListItem.Add(it)

                End If 'Excluding the Folders which are not part of a Form

            Next i

        End With

        ' The list is sorted directly rather than through the binding source, so the grid only
        ' shows the new order after the Refresh below. From here on, row i of the grid is item i
        ' of mComponentList.
        mComponentList.Sort()

        dgvComponents.Refresh()

    End Sub

#End Region

#Region "Action List"

    ''' <summary>
    ''' Builds the action rows in the order fixed by enumActionsRows.
    ''' </summary>
    Private Sub InitActionList()
        'Initialize the list of actions that can be performed

        mActionList = New List(Of clsSupportAction)

        ActionMlUpdateControls = New clsSupportAction(ml_string(835, "Add ml_UpdateControls()"))
        ActionAddCall = New clsSupportAction(ml_string(836, "Add call to ml_UpdateControls()"))
        ActionExportResources = New clsSupportAction(ml_string(837, "Export strings to ResX file"))
        ActionLocalizableFalse = New clsSupportAction(ml_string(838, "Set Localizable=False"))

        ' The order of these Add calls must match enumActionsRows.
        mActionList.Add(ActionMlUpdateControls)
        mActionList.Add(ActionAddCall)
        mActionList.Add(ActionExportResources)
        ' In web projects the Localizable action is not listed and is deselected, so the later
        ' Selected checks skip it.
        If Not mIsWebProject Then
            mActionList.Add(ActionLocalizableFalse)
        Else
            'If an action is not enabled, Un-select it
            ActionLocalizableFalse.Selected = False
        End If

        bsClsSupportAction.DataSource = mActionList 'Initialize the bindingsource
        dgvActions.Refresh()

    End Sub

#End Region

#Region "Performing the Actions"

    ''' <summary>
    ''' Applies the selected code edits to each selected component, then records each action once.
    ''' Any error goes to frmError, and the Finally block restores the cursor and the controls.
    ''' </summary>
    Private Sub btAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAdd.Click

        Dim i As Integer
        Dim focX As clsFormOrControl
        Dim ProjItem As EnvDTE.ProjectItem
        Dim ClassEl As EnvDTE.CodeElement

        Try

            'Disable all user interface
            EnableUserInterface(False)
            Cursor = Cursors.WaitCursor

            CloseNonVisibleWindows()

            'Prepare the Actions for use
            For Each act As clsSupportAction In mActionList
                act.Performed = False
            Next
            dgvActions.InvalidateColumn(colActionPerformed.Index)
            dgvActions.Refresh()

            'Prepare the Components list for use
            For Each it As clsAltSupportCompListItem In mComponentList
                ' Only selected rows are cleared. Unselected rows keep the status from the last
                ' scan or the last run.
                If it.Selected Then
                    it.MlUpdateControlsStatus = enumTristate.Undefined
                    it.AddCallMlUpdateStatus = enumTristate.Undefined
                    it.LocalizableFalseStatus = enumTristate.Undefined
                    it.MlUpdateControlsText = ""
                    it.AddCallMlUpdateText = ""
                    it.LocalizableFalseText = ""
                End If
            Next
            dgvComponents.Refresh()

            'Add the Module for the ml_GetFormStringWpf() routine
            mMLProject.AddMlWpfModule()

            'Select ONLY the forms that must be modified
            mMLProject.FormsAndControls.SelectAll(False)

            For i = 0 To mComponentList.Count - 1
                With mComponentList.Item(i)
                    If .Selected Then
                        focX = .FormOrControl
                        ' This selection is what SetLocalizableFalse reads through
                        ' WithDesignerSelected. Because the line above clears every selection,
                        ' Localizable is changed only for the components selected in the grid.
                        focX.Selected = True
                        ProjItem = focX.UserCodePit
                        If ActionMlUpdateControls.Selected OrElse ActionAddCall.Selected Then
                            ' A single text view wrapper holds both edits for this file, and it is
                            ' saved once by SaveConditional after both have run.
                            Using ViewWrapper As New TextViewWrapper(ProjItem, False)
                                If ActionMlUpdateControls.Selected Then
                                    'Add the ml_UpdateControls() subroutine
                                    Using ClassArray As New clsClassArray(ProjItem) 'This object identifies all the classes of the ProjItem
                                        ClassEl = ClassArray.FormControlPageClass()
                                        AddMlUpdateControlsProjectItemEx(ViewWrapper, focX, ClassEl)
                                        .MlUpdateControlsText = ml_string(839, "Updated")
                                        .MlUpdateControlsStatus = enumTristate.IsTrue
                                        ' InvalidateCell takes the column first and then the row.
                                        ' The loop index i is the row because the grid shows
                                        ' mComponentList in its own order.
                                        dgvComponents.InvalidateCell(colComponentMlUpdateControls.Index, i)
                                    End Using
                                End If
                                If ActionAddCall.Selected Then
                                    'Add the call to ml_UpdateControls()
                                    Using ClassArray As New clsClassArray(ProjItem)
                                        ClassEl = ClassArray.FormControlPageClass()
                                        Dim sTextAddCallMlUpdate As String = Nothing
                                        Dim fTextAddCallMlUpdate As Boolean = False
                                        AddCallToUpdateControlsProjectItem(ViewWrapper, ProjItem, ClassEl, sTextAddCallMlUpdate, fTextAddCallMlUpdate)
                                        .AddCallMlUpdateText = sTextAddCallMlUpdate
                                        .AddCallMlUpdateStatus = If(fTextAddCallMlUpdate, enumTristate.IsTrue, enumTristate.IsFalse)
                                        dgvComponents.InvalidateCell(colComponentAddCallStatement.Index, i)
                                    End Using
                                End If
                                ViewWrapper.SaveConditional()
                            End Using
                        End If
                    End If
                End With
            Next i


            'Perform the other actions, once, only if they are enabled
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
            If ActionExportResources.Selected Then
                ' The export runs once per click over every ResX item in the project, whatever
                ' components are selected.
                Dim ResX As New clsProjectItemArray(mMLProject.Project, clsProjectItemArray.enumFilter.OnlyResX)
                mMLProject.ResXUtil.ExportToResx_AllStr_AllLang(ResX, enumProgress.WithoutProgress)
                ActionExportResources.Performed = True
                dgvActions.InvalidateCell(colActionPerformed.Index, enumActionsRows.rowExportResources)
                dgvActions.Refresh()
            End If

            ' The web check is repeated here even though the action is already deselected for web
            ' projects in InitActionList.
            If Not mIsWebProject Then
                If ActionLocalizableFalse.Selected Then
                    SetLocalizableFalse()
                End If
            End If

            mMLProject.Dirty = False 'Undo the automatically detected changes
            CloseNonVisibleWindows()

        Catch ex As System.Exception
            Dim msg As New frmError
            msg.ShowError(ex, "Unhandled error")
        Finally

            Cursor = Cursors.Default
            EnableUserInterface(True)

        End Try

    End Sub

    ''' <summary>
    ''' Unlike btAdd_Click, this edits DesignerPit in web projects and MainPit otherwise, and it
    ''' offers no export or Localizable step.
    ''' </summary>
    Private Sub btRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRemove.Click

        Dim i As Integer
        Dim focX As clsFormOrControl
        Dim ProjItem As EnvDTE.ProjectItem
        Dim ClassEl As EnvDTE.CodeElement

        Try

            'Disable all user interface
            EnableUserInterface(False)
            Cursor = Cursors.WaitCursor

            CloseNonVisibleWindows()

            'Prepare the Actions for use
            For Each act As clsSupportAction In mActionList
                act.Performed = False
            Next
            dgvActions.InvalidateColumn(colActionPerformed.Index)
            dgvActions.Refresh()

            'Prepare the Components list for use
            For Each it As clsAltSupportCompListItem In mComponentList
                If it.Selected Then
                    it.MlUpdateControlsStatus = enumTristate.Undefined
                    it.AddCallMlUpdateStatus = enumTristate.Undefined
                    it.LocalizableFalseStatus = enumTristate.Undefined
                    it.MlUpdateControlsText = ""
                    it.AddCallMlUpdateText = ""
                    it.LocalizableFalseText = ""
                End If
            Next
            dgvComponents.Refresh()

            'Select ONLY the forms that must be modified
            mMLProject.FormsAndControls.SelectAll(False)

            For i = 0 To mComponentList.Count - 1
                With mComponentList.Item(i)
                    If .Selected Then
                        focX = .FormOrControl
                        If mIsWebProject Then
                            ProjItem = focX.DesignerPit
                        Else
                            ProjItem = focX.MainPit
                        End If
                        If ActionMlUpdateControls.Selected OrElse ActionAddCall.Selected Then
                            Using ViewWrapper As New TextViewWrapper(ProjItem, False)
                                ' One class lookup serves both removals in this file.
                                Using ClassArray As New clsClassArray(ProjItem)
                                    ClassEl = ClassArray.FormControlPageClass()
                                    If ActionMlUpdateControls.Selected Then
                                        'Remove the ml_UpdateControls() subroutine
                                        RemoveMlUpdateControlsProjectItem(ViewWrapper, ClassEl, i, mComponentList.Item(i))
                                        dgvComponents.InvalidateCell(colComponentMlUpdateControls.Index, i)
                                    End If
                                    If ActionAddCall.Selected Then
                                        'Remove the call to ml_UpdateControls()
                                        Dim sTextAddCallMlUpdate As String = Nothing
                                        Dim fTextAddCallMlUpdate As Boolean = False
                                        modCodeModel.RemoveCallToUpdateControlsProjectItem(ViewWrapper, ClassEl, sTextAddCallMlUpdate, fTextAddCallMlUpdate)
                                        .AddCallMlUpdateText = sTextAddCallMlUpdate
                                        .AddCallMlUpdateStatus = If(fTextAddCallMlUpdate, enumTristate.IsTrue, enumTristate.IsFalse)
                                        dgvComponents.InvalidateCell(colComponentAddCallStatement.Index, i)
                                    End If
                                End Using
                                ViewWrapper.SaveConditional()
                            End Using

                        End If
                    End If
                End With
            Next i


            'Perform the other actions, once, only if they are enabled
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

        Catch ex As System.Exception
            Dim msg As New frmError
            msg.ShowError(ex, "Unhandled error")
        Finally

            Cursor = Cursors.Default
            EnableUserInterface(True)

        End Try

    End Sub

    ''' <summary>
    ''' When ClassEl is Nothing, nothing is deleted and the list item is left unchanged.
    ''' </summary>
    Private Sub RemoveMlUpdateControlsProjectItem(ByVal ViewWrapper As TextViewWrapper, ByVal ClassEl As EnvDTE.CodeElement, ByVal Index As Integer, ByVal ListItem As clsAltSupportCompListItem)
        'Remove the entire subroutine ml_UpdateControls

        Dim SubEl As EnvDTE.CodeElement
        Dim pt1 As EnvDTE.EditPoint
        Dim pt2 As EnvDTE.EditPoint

        If ClassEl IsNot Nothing Then

            'Find the function 'ml_UpdateControls()'
            SubEl = FindMemberFunction(ClassEl, "ml_UpdateControls")

            ' A missing Sub is reported as Missing with IsFalse, and no error is raised.
            If SubEl Is Nothing Then
                ListItem.MlUpdateControlsText = ml_string(829, "Missing") 'Text that informs the user about the status
                ListItem.MlUpdateControlsStatus = enumTristate.IsFalse
            Else

                'Delete all the code of the routine, completely
                pt1 = SubEl.StartPoint.CreateEditPoint
                pt1.StartOfLine()
                pt2 = SubEl.EndPoint.CreateEditPoint
                pt2.StartOfLine()
                pt2.LineDown(1)
                ViewWrapper.Delete(pt1, pt2)

                ListItem.MlUpdateControlsText = ml_string(798, "Removed") 'Text that informs the user about the status
                ' IsTrue here means the removal succeeded, not that the method is still present.
                ListItem.MlUpdateControlsStatus = enumTristate.IsTrue

            End If

        End If

    End Sub

    Private Sub SetLocalizableFalse()

        For Each foc As clsFormOrControl In mMLProject.FormsAndControls.WithDesignerSelected
            SetLocalizableFalseProjectItem(foc)
        Next

        ActionLocalizableFalse.Performed = True
        dgvActions.InvalidateCell(colActionPerformed.Index, enumActionsRows.rowLocalizableFalse)
        dgvActions.Refresh()

    End Sub

    ''' <summary>
    ''' Finds the row for foc by reference. A component with no row is skipped without any message.
    ''' </summary>
    Private Sub SetLocalizableFalseProjectItem(ByVal foc As clsFormOrControl)

        Dim ind As Integer = -1
        Dim it As clsAltSupportCompListItem = Nothing
        For i As Integer = 0 To mComponentList.Count - 1
            If mComponentList.Item(i).FormOrControl Is foc Then
                it = mComponentList.Item(i)
                ind = i
                Exit For
            End If
        Next i

        If ind <> -1 Then


            ' When SetLocalizableFoc returns False, the status shows Unknown instead of
            ' Localizable=True.
            If mMLProject.ResXUtil.SetLocalizableFoc(foc, False) Then

                it.LocalizableFalseText = ml_string(833, "Localizable=False") 'Text that informs the user about the status
                it.LocalizableFalseStatus = enumTristate.IsTrue

            Else
                it.LocalizableFalseText = ml_string(834, "Unknown") 'Text that informs the user about the status
                it.LocalizableFalseStatus = enumTristate.IsFalse
            End If

            dgvComponents.InvalidateCell(colComponentSetLocalizableFalse.Index, ind)

        End If

    End Sub

    Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHelp.Click

        'Invoke the Help System
        Try
            ' The topic is the help keyword that the designer set on this form.
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As System.Exception
            'The error reminder that is normally displayed in the statusbar is not appropriate, because the form will be closed
            Dim msg As New frmError
            msg.ShowError(ex, "Unhandled error")
        End Try

    End Sub

    ''' <summary>
    ''' Called from the constructor and on every LanguageChanged event. It also sets the headers of
    ''' the hidden duplicate columns, so every column stays translated.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()

        Me.Text = ml_string(449, "Alternative Runtime Support") ' (449)
        ActionNameDataGridViewTextBoxColumn.HeaderText = ml_string(1237, "Action") ' (1237)
        btAdd.Text = ml_string(439, "Add Support") ' (439)
        btAll.Text = ml_string(123, "All") ' (123)
        btClose.Text = ml_string(63, "Close") ' (63)
        btHelp.Text = ml_string(44, "Help") ' (44)
        btInvert.Text = ml_string(125, "Invert") ' (125)
        btNone.Text = ml_string(124, "None") ' (124)
        btRemove.Text = ml_string(440, "Remove Support") ' (440)
        ClsDgvBooleanTextColumn2.HeaderText = ml_string(1170, "Call ml_UpdateControls") ' (1170)
        ClsDgvBooleanTextColumn3.HeaderText = ml_string(1241, "Set Localizable False") ' (1241)
        ClsDgvCheckboxColumn1.HeaderText = ml_string(1133, "Selected") ' (1133)
        colActionPerformed.HeaderText = ml_string(1145, "Performed") ' (1145)
        colActionSelected.HeaderText = ml_string(1133, "Selected") ' (1133)
        colComponentAddCallStatement.HeaderText = ml_string(1170, "Call ml_UpdateControls") ' (1170)
        colComponentName.HeaderText = ml_string(1146, "Component Name") ' (1146)
        colComponentSelected.HeaderText = ml_string(1133, "Selected") ' (1133)
        colComponentSetLocalizableFalse.HeaderText = ml_string(838, "Set Localizable=False") ' (838)
        DataGridViewTextBoxColumn1.HeaderText = ml_string(1146, "Component Name") ' (1146)
        lblActions.Text = ml_string(54, "Actions") ' (54)
        lblComponents.Text = ml_string(438, "Components") ' (438)

    End Sub

#End Region

#Region "User Interface"

    Private Sub btAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAll.Click

        Try
            'Mark all the items as SELECTED
            For Each it As clsAltSupportCompListItem In mComponentList
                it.Selected = True
            Next

            dgvComponents.Refresh()
        Catch ex As System.Exception
            ' This function can run into a COM error that does not seem to be able to trap or catch 

            'The error reminder that is normally displayed in the statusbar is not appropriate, because the form will be closed
            Dim msg As New frmError
            msg.ShowError(ex, "Unhandled error")
        End Try

    End Sub

    Private Sub btNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNone.Click

        Try
            'Mark all the items as NOT SELECTED
            For Each it As clsAltSupportCompListItem In mComponentList
                it.Selected = False
            Next

            dgvComponents.Refresh()
        Catch ex As System.Exception
            ' This function can run into a COM error that does not seem to be able to trap or catch 

            'The error reminder that is normally displayed in the statusbar is not appropriate, because the form will be closed
            Dim msg As New frmError
            msg.ShowError(ex, "Unhandled error")
        End Try

    End Sub

    Private Sub btInvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btInvert.Click

        'Mark all the items as INVERSE OF SELECTION
        Try
            For Each it As clsAltSupportCompListItem In mComponentList
                it.Selected = Not it.Selected
            Next

            dgvComponents.Refresh()
        Catch ex As System.Exception
            ' This function can run into a COM error that does not seem to be able to trap or catch 

            'The error reminder that is normally displayed in the statusbar is not appropriate, because the form will be closed
            Dim msg As New frmError
            msg.ShowError(ex, "Unhandled error")
        End Try

    End Sub

    Private Sub frmAlternativeRuntimeSupport_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Try
            ' The lists are built on the first activation, not in the constructor, because
            ' mMLProject and mIsWebProject are only set by AddSupport just before ShowDialog.
            ' Later activations, for example after an error form closes, must not rebuild the
            ' lists, since that would lose the selection and the last results.
            If Not mActivated Then
                mActivated = True
                ' Paints the form before the scan of the project items, which can take a while.
                Refresh()

                'Initialize the Actions list
                InitActionList()

                'Initialize the Components list
                InitComponentList()
            End If
        Catch ex As System.Exception
            ' This function can run into a COM error that does not seem to be able to trap or catch 

            'The error reminder that is normally displayed in the statusbar is not appropriate, because the form will be closed
            Dim msg As New frmError
            msg.ShowError(ex, "Unhandled error")
        End Try

    End Sub

    ''' <summary>
    ''' Called with False before a run and with True in the Finally block, so the controls come back
    ''' even after an error.
    ''' </summary>
    Private Sub EnableUserInterface(ByVal UiEnabled As Boolean)
        'Completely disable or enable the user interface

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

    Private Sub dgvComponents_CellToolTipTextNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellToolTipTextNeededEventArgs) Handles dgvComponents.CellToolTipTextNeeded

        ' RowIndex is -1 for the header row, which has no list item behind it.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = colComponentName.Index Then

            Dim it As clsAltSupportCompListItem = mComponentList.Item(e.RowIndex)
            If it IsNot Nothing Then
                Dim foc As clsFormOrControl = it.FormOrControl
                If foc IsNot Nothing Then
                    e.ToolTipText = foc.InternalName & vbCrLf & it.ClassName
                End If
            End If
        End If

    End Sub

#End Region

    Private Sub dgvComponents_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvComponents.CellContentClick

    End Sub

    Private Sub frmAlternativeRuntimeSupport_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed

        ' This matches the AddHandler call in New.
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub

End Class
