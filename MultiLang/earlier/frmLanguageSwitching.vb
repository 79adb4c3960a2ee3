' Implements a modal dialog that adds runtime language switching to, or removes it from, the forms
' and controls of one project. AddSupport stores the project and shows the dialog. On the first
' activation, InitActionList checks the solution and the project references for MLRuntime, and
' InitComponentList scans each designer-backed class for ml_UpdateControls and for statements that
' attach or detach LanguageChanged. btAdd_Click and btRemove_Click then apply the selected actions
' to the selected components, editing their source through a TextViewWrapper and marking each
' result in the two grids. The add and remove paths both handle the MLRuntime project before its
' reference, and the reference step reads the project stored in mMLRuntimeProject.
Imports System.Collections.Generic
Imports System.IO

Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.VCCodeModel

Friend Class frmLanguageSwitching
    Inherits System.Windows.Forms.Form

    'List of components in form list
    Private mComponentList As List(Of clsLanguageSwitchingCompListItem)
    'List of actions in list for runtime switching
    Private mActionList As List(Of clsSupportAction)
    'Reference to the project we are working on
    Private mMLProject As clsProject
    ''' <summary>
    ''' Holds the MLRuntime project found in the solution. CheckProject sets it during any search,
    ''' and AddProjectMlRuntime sets it when it adds the project. AddReferenceMlRuntime and
    ''' RemoveProjectMlRuntime read it. It stays Nothing until one of those searches succeeds.
    ''' </summary>
    Private mMLRuntimeProject As EnvDTE.Project
    'Set to true when form is activated
    Private mActivated As Boolean = False

    ''' <summary>
    ''' One field for each of the five actions, so the button handlers can test Selected and set
    ''' Performed without indexing mActionList.
    ''' </summary>
    Private ActionMlUpdateControls As clsSupportAction
    Private ActionProjectMLRuntime As clsSupportAction
    Private ActionReferenceMLRuntime As clsSupportAction
    Private ActionLanguageChangedHandler As clsSupportAction
    Private ActionRemoveHandler As clsSupportAction

    ''' <summary>
    ''' Row indices of dgvActions, used for repainting single rows or cells. They hold only while
    ''' InitActionList adds the actions to mActionList in this same order.
    ''' </summary>
    Private Enum enumActionsRows
        rowMlUpdateControls
        rowProjectMLRuntime
        rowReferenceMLRuntime
        rowLanguageChangedHandler
        rowRemoveHandler
    End Enum

    ''' <summary>
    ''' Sets the dialog texts once at creation and subscribes to the shared LanguageChanged event,
    ''' so that all captions are set again whenever the runtime language changes.
    ''' </summary>
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ml_UpdateControls()
        'Set the help file name
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    ''' <summary>
    ''' Must run before the dialog is shown, because the first Activated event reads mMLProject to
    ''' build both lists. Returns however the dialog was closed.
    ''' </summary>
    Public Function AddSupport(ByVal MLProject As clsProject) As DialogResult
        'Show the form to add runtime language switching to the project
        mMLProject = MLProject
        ' Clears the image for a false value in the status column, so actions that have not been
        ' performed show no image there.
        colActionStatus.ImageFalse = Nothing
        Return Me.ShowDialog(controlToolWindow)
    End Function

    ''' <summary>
    ''' Builds one grid row for each form or control that has a designer and a user code file. It
    ''' finds the top-level class in the user code file and fills in three status columns by
    ''' searching that class's text.
    ''' </summary>
    Private Sub InitComponentList()
        Dim Cca As clsClassArray = Nothing
        Dim TopLevelClass As CodeElement = Nothing
        Dim TopLevelClassName As String
        Dim StartPoint As TextPoint = Nothing
        Dim EndPoint As TextPoint = Nothing
        Dim I As Integer
        Dim Item As clsLanguageSwitchingCompListItem
        Dim ep As EditPoint
        Dim Tx As TextRanges
        Dim mcfp As EditPoint
        Dim Found As Boolean
        Dim FormOrControl As clsFormOrControl

        ' A fresh list is bound through the binding source. Adding through
        ' bsClsLanguageSwitchingCompListItem later also adds to this list.
        mComponentList = New List(Of clsLanguageSwitchingCompListItem)()
        bsClsLanguageSwitchingCompListItem.DataSource = mComponentList
        'We set AutoGenerateColumns to False so that the data grid view does
        'not generate a column for the list in our classes
        dgvComponents.AutoGenerateColumns = False
        dgvComponents.DataSource = bsClsLanguageSwitchingCompListItem
        dgvComponents.Refresh()
        For I = 0 To mMLProject.FormsAndControls.Count - 1
            FormOrControl = mMLProject.FormsAndControls(I)
            ' Items without a designer or without a user code file get no row, so they can never
            ' be selected for Add or Remove.
            If FormOrControl.HasDesigner AndAlso FormOrControl.UserCodeFile IsNot Nothing Then
                Cca = New clsClassArray(FormOrControl.UserCodePit)
                TopLevelClass = Cca.FormControlPageClass()
                If Not TopLevelClass Is Nothing Then
                    TopLevelClassName = TopLevelClass.Name
                    StartPoint = Nothing
                    EndPoint = Nothing
                    'Get class start point and end point
                    If TypeOf TopLevelClass Is EnvDTE.CodeClass Then
                        'Visual Basic, C++/CLI:C#
                        With CType(TopLevelClass, EnvDTE.CodeClass)
                            TopLevelClassName = .Name
                            StartPoint = .StartPoint
                            EndPoint = .EndPoint
                        End With
                    ElseIf TypeOf TopLevelClass Is Microsoft.VisualStudio.VCCodeModel.VCCodeClass Then
                        With CType(TopLevelClass, Microsoft.VisualStudio.VCCodeModel.VCCodeClass)
                            TopLevelClassName = .Name
                            StartPoint = .StartPoint
                            EndPoint = .EndPoint
                        End With
                    End If

                    Item = New clsLanguageSwitchingCompListItem(FormOrControl, TopLevelClassName)
                    Item.ClassName = TopLevelClass.FullName
                    ' The ml_UpdateControls column only records whether a member function with
                    ' that name exists in the top-level class.
                    If FindMemberFunction(TopLevelClass, "ml_UpdateControls") Is Nothing Then
                        Item.MlUpdateControlsStatus = enumTristate.IsFalse
                        Item.MlUpdateControlsText = ml_string(829, "Missing")
                    Else
                        Item.MlUpdateControlsStatus = enumTristate.IsTrue
                        Item.MlUpdateControlsText = ml_string(755, "Present")
                    End If

                    'Check for AddHandler
                    ep = StartPoint.CreateEditPoint()
                    mcfp = Nothing
                    Tx = Nothing
                    ' Visual Basic files are searched for an AddHandler statement that names
                    ' LanguageChanged. C# and C++ files are searched for a += that attaches a
                    ' LanguageChangedDelegate to LanguageChanged. For any other language, Found
                    ' keeps its value from the previous loop pass.
                    Select Case mMLProject.ProgrammingLanguage
                        Case enumProgrammingLanguage.clVisualBasic
                            Found = ep.FindPattern("AddHandler.*LanguageChanged",
                                                    vsFindOptions.vsFindOptionsRegularExpression,
                                                    mcfp, Tx)
                        Case enumProgrammingLanguage.clCSharp
                            Found = ep.FindPattern("LanguageChanged.*\+=.*LanguageChangedDelegate",
                                                    vsFindOptions.vsFindOptionsRegularExpression,
                                                    mcfp, Tx)
                        Case enumProgrammingLanguage.clCpp
                            Found = ep.FindPattern("LanguageChanged.*\+=.*LanguageChangedDelegate",
                                                    vsFindOptions.vsFindOptionsRegularExpression,
                                                    mcfp, Tx)
                    End Select
                    ' A match counts only if it ends before the class end point. For example, if a
                    ' file holds two classes and only the second one attaches the handler, the
                    ' match lies past the first class's EndPoint, so the first class shows
                    ' Missing.
                    If Found AndAlso mcfp.LessThan(EndPoint) Then
                        Item.AddHandlerStatus = enumTristate.IsTrue
                        Item.AddHandlerText = ml_string(755, "Present")
                    Else
                        Item.AddHandlerStatus = enumTristate.IsFalse
                        Item.AddHandlerText = ml_string(829, "Missing")
                    End If

                    'Check for RemoveHandler
                    ep = StartPoint.CreateEditPoint()
                    Tx = Nothing
                    Select Case mMLProject.ProgrammingLanguage
                        Case enumProgrammingLanguage.clVisualBasic
                            Found = ep.FindPattern("RemoveHandler.*LanguageChanged",
                                                    vsFindOptions.vsFindOptionsRegularExpression,
                                                    mcfp, Tx)
                        Case enumProgrammingLanguage.clCSharp
                            Found = ep.FindPattern("LanguageChanged.*-=.*LanguageChangedDelegate",
                                                    vsFindOptions.vsFindOptionsRegularExpression,
                                                    mcfp, Tx)
                        Case enumProgrammingLanguage.clCpp
                            Found = ep.FindPattern("LanguageChanged.*-=.*LanguageChangedDelegate",
                                                    vsFindOptions.vsFindOptionsRegularExpression,
                                                    mcfp, Tx)
                    End Select
                    If Found AndAlso mcfp.LessThan(EndPoint) Then
                        Item.RemoveHandlerStatus = enumTristate.IsTrue
                        Item.RemoveHandlerText = ml_string(755, "Present")
                    Else
                        Item.RemoveHandlerStatus = enumTristate.IsFalse
                        Item.RemoveHandlerText = ml_string(829, "Missing")
                    End If

                    bsClsLanguageSwitchingCompListItem.Add(Item)
                End If
                ' The class array is disposed for every scanned file, including files where no
                ' top-level class was found.
                Cca.Dispose()
            End If
        Next
        ' Rows are ordered by the item type's own comparison after all of them have been added.
        ' The refresh then shows the sorted order.
        mComponentList.Sort()
        dgvComponents.Refresh()
    End Sub

    ''' <summary>
    ''' Returns True when Proj is, or a solution folder contains, a project named MLRuntime (any
    ''' case) of one of the six listed kinds. Stores the match in mMLRuntimeProject. Kind is
    ''' converted to upper case so it compares equal to the upper-case GUID literals.
    ''' </summary>
    Private Function CheckProject(ByVal Proj As Project) As Boolean
        CheckProject = False
        'Check the kind of the project
        Select Case Proj.Kind.ToUpper()
            Case _
                "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", _
                "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}", _
                "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}", _
                "{E24C65DC-7377-472B-9ABA-BC803B73C61A}", _
                "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}", _
                "{20D4826A-C6FA-45DB-90F4-C717570B9F32}"
                'Project types which may be the MLRuntime project
                If String.Compare(Proj.Name, "MLRuntime", True) = 0 Then
                    mMLRuntimeProject = Proj
                    Return True
                End If
            ' For a solution folder, the search recurses through FindMlRuntimeProjectInFolder,
            ' which calls back into CheckProject. This lets nested folders be searched to any
            ' depth.
            Case "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}"
                'Solution Folder
                CheckProject = FindMlRuntimeProjectInFolder(Proj)
        End Select
    End Function

    ''' <summary>
    ''' Checks each subproject in the folder and stops at the first MLRuntime match. Items without a
    ''' subproject, such as plain files, are skipped.
    ''' </summary>
    Private Function FindMlRuntimeProjectInFolder(ByVal Folder As Project) As Boolean
        FindMlRuntimeProjectInFolder = False
        For Each ProjectItem As ProjectItem In Folder.ProjectItems
            If ProjectItem.SubProject IsNot Nothing AndAlso TypeOf ProjectItem.SubProject Is Project Then
                FindMlRuntimeProjectInFolder = CheckProject(ProjectItem.SubProject)
                If FindMlRuntimeProjectInFolder Then Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Searches the whole solution and returns True at the first MLRuntime project it finds. As a
    ''' side effect, the match is left in mMLRuntimeProject. The DTE Projects collection is indexed
    ''' from 1, so the loop runs from 1 to Count.
    ''' </summary>
    Private Function FindMlRuntimeProject() As Boolean
        Dim I As Integer
        Dim Cnt As Integer

        FindMlRuntimeProject = False
        Cnt = oDte.Solution.Projects.Count
        For I = 1 To Cnt
            If TypeOf oDte.Solution.Projects.Item(I) Is Project Then
                FindMlRuntimeProject = CheckProject(oDte.Solution.Projects.Item(I))
                If FindMlRuntimeProject Then Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Creates the five actions in the order that enumActionsRows expects. It then fills in the
    ''' current status of the MLRuntime project and of the reference, and binds the list to
    ''' dgvActions.
    ''' </summary>
    Private Sub InitActionList()
        mActionList = New List(Of clsSupportAction)()
        ActionMlUpdateControls = New clsSupportAction(ml_string(835, "Add ml_UpdateControls()"))
        ActionProjectMLRuntime = New clsSupportAction(ml_string(848, "Add project MLRuntime"))
        ActionReferenceMLRuntime = New clsSupportAction(ml_string(849, "Add reference to MLRuntime"))
        ActionLanguageChangedHandler = New clsSupportAction(ml_string(850, "Register handlers for LanguageChanged event"))
        ActionRemoveHandler = New clsSupportAction(ml_string(1114, "Remove handlers for LanguageChanged event"))

        mActionList.Add(ActionMlUpdateControls)
        mActionList.Add(ActionProjectMLRuntime)
        mActionList.Add(ActionReferenceMLRuntime)
        mActionList.Add(ActionLanguageChangedHandler)
        mActionList.Add(ActionRemoveHandler)

        If mMLProject.ManagedCode Then
            ' Besides setting the status, this search stores any project it finds in
            ' mMLRuntimeProject. That is what lets AddReferenceMlRuntime work later even when the
            ' project action is not selected.
            ActionProjectMLRuntime.Performed = FindMlRuntimeProject()
            If ActionProjectMLRuntime.Performed Then
                ActionProjectMLRuntime.StatusText = ml_string(755, "Present")
            Else
                ActionProjectMLRuntime.StatusText = ml_string(780, "Not present")
            End If
        Else
            ActionProjectMLRuntime.StatusText = ml_string(1396, "Not (yet) implemented for unmanaged C++")
        End If

        If mMLProject.ManagedCode Then
            ' The reference is only checked for these five project kinds. For any other managed
            ' kind, Performed keeps its default and no status text is set.
            Select Case mMLProject.Project.Kind.ToUpper()
                Case _
                    "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}",
                    "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}", "{20D4826A-C6FA-45DB-90F4-C717570B9F32}",
                    "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
                    ' The project's automation object is cast to VSProject to reach its References
                    ' collection. References are matched by name, ignoring case.
                    Dim VSProject As VSLangProj.VSProject = CType(mMLProject.Project.Object(), VSLangProj.VSProject)
                    For Each ReferenceProject As VSLangProj.Reference In VSProject.References
                        If String.Compare(ReferenceProject.Name, "MLRuntime", True) = 0 Then
                            ActionReferenceMLRuntime.Performed = True
                            Exit For
                        End If
                    Next
                    If ActionReferenceMLRuntime.Performed Then
                        ActionReferenceMLRuntime.StatusText = ml_string(755, "Present")
                    Else
                        ActionReferenceMLRuntime.StatusText = ml_string(780, "Not present")
                    End If
            End Select
        Else
            ActionReferenceMLRuntime.StatusText = ml_string(1396, "Not (yet) implemented for unmanaged C++")
        End If

        ' For unmanaged code, both handler actions only get an explanatory status text, while the
        ' per-component checks in InitComponentList still run.
        If Not mMLProject.ManagedCode Then ActionLanguageChangedHandler.StatusText = ml_string(1396, "Not (yet) implemented for unmanaged C++")
        If Not mMLProject.ManagedCode Then ActionRemoveHandler.StatusText = ml_string(1396, "Not (yet) implemented for unmanaged C++")

        bsClsSupportAction.DataSource = mActionList
        dgvActions.Refresh()
    End Sub

    ''' <summary>
    ''' Applies every selected action. First it clears the status of all actions and of the selected
    ''' components. Next it handles the MLRuntime project, then the reference, and then each
    ''' selected component's source file. Finally it marks the selected actions as performed and
    ''' sets RuntimeSwitching. Any exception is shown in an error dialog, and RuntimeSwitching is
    ''' then left unchanged.
    ''' </summary>
    Private Sub btAdd_Click(sender As System.Object, e As System.EventArgs) Handles btAdd.Click
        Dim I As Integer
        Dim TopLevelFormOrControl As clsFormOrControl
        Dim pi As ProjectItem
        Dim DtePt As CodeElement
        Dim FormType As enumFormOrControl
        Dim IsWpfItem As Boolean

        Try
            'Set the mouse pointer to an hourglass
            Me.Cursor = Cursors.WaitCursor
            'Reset status of all actions
            For Each Action As clsSupportAction In mActionList
                Action.Performed = False
                Action.StatusText = ""
            Next
            dgvActions.InvalidateColumn(colActionStatus.Index)
            dgvActions.Refresh()

            'Reset status of all components
            For Each Item As clsLanguageSwitchingCompListItem In mComponentList
                If Item.Selected Then
                    Item.MlUpdateControlsStatus = enumTristate.Undefined
                    Item.AddHandlerStatus = enumTristate.Undefined
                    Item.RemoveHandlerStatus = enumTristate.Undefined
                    Item.MlUpdateControlsText = ""
                    Item.AddHandlerText = ""
                    Item.RemoveHandlerText = ""
                End If
            Next
            dgvComponents.Refresh()

            ' The project step comes first, because AddReferenceMlRuntime only adds the reference
            ' when mMLRuntimeProject has been set by a search or by adding the project.
            If ActionProjectMLRuntime.Selected Then AddProjectMlRuntime()

            If ActionReferenceMLRuntime.Selected _
            Then AddReferenceMlRuntime() 'Add reference to MLRuntime to project

            ' Called on every Add, whichever actions are selected.
            mMLProject.AddMlWpfModule()

            DtePt = Nothing
            For I = 0 To mComponentList.Count - 1
                With mComponentList(I)
                    If .Selected Then
                        If ActionMlUpdateControls.Selected _
                        OrElse ActionLanguageChangedHandler.Selected _
                        OrElse ActionRemoveHandler.Selected _
                        Then
                            TopLevelFormOrControl = CType(.FormOrControl, clsFormOrControl)
                            pi = TopLevelFormOrControl.UserCodePit
                            IsWpfItem = IsWPF(TopLevelFormOrControl.UiType)
                            ' WPF components are not edited. Each selected action is simply shown
                            ' as done, with the text "Not required".
                            If IsWpfItem Then
                                If ActionMlUpdateControls.Selected Then
                                    .MlUpdateControlsStatus = enumTristate.IsTrue
                                    .MlUpdateControlsText = "Not required"
                                    dgvComponents.InvalidateCell(colComponentMlUpdateControls.Index, I)
                                End If
                                If ActionLanguageChangedHandler.Selected Then
                                    .AddHandlerStatus = enumTristate.IsTrue
                                    .AddHandlerText = "Not required"
                                    dgvComponents.InvalidateCell(colComponentAddHandlerStatement.Index, I)
                                End If
                                If ActionRemoveHandler.Selected Then
                                    .RemoveHandlerStatus = enumTristate.IsTrue
                                    .RemoveHandlerText = "Not required"
                                    dgvComponents.InvalidateCell(colComponentRemoveHandlerStatement.Index, I)
                                End If
                            Else
                                ' All edits to one file go through a single TextViewWrapper, and
                                ' the file is saved once, after all three actions, by
                                ' SaveConditional.
                                Using _TextView As TextViewWrapper = New TextViewWrapper(pi, False)
                                    If ActionMlUpdateControls.Selected Then
                                        ' Each action builds its own clsClassArray from the
                                        ' project item, so each one reads the class again after
                                        ' the edits made by the actions before it.
                                        Using classes As New clsClassArray(pi)
                                            DtePt = classes.FormControlPageClass
                                            AddMlUpdateControlsProjectItemEx(_TextView, TopLevelFormOrControl, DtePt)
                                            .MlUpdateControlsStatus = enumTristate.IsTrue
                                            .MlUpdateControlsText = ml_string(839, "Updated")
                                            dgvComponents.InvalidateCell(colComponentMlUpdateControls.Index, I)
                                        End Using
                                    End If
                                    ' Unlike the ml_UpdateControls branch, no status is set here.
                                    ' The list item itself is passed to
                                    ' AddAddHandlerStatementProjectItem, and only its cell is
                                    ' repainted.
                                    If ActionLanguageChangedHandler.Selected Then
                                        Using Cca As clsClassArray = New clsClassArray(pi)
                                            DtePt = Cca.FormControlPageClass
                                            AddAddHandlerStatementProjectItem(mMLProject, _TextView, CType(pi, ProjectItem),
                                                                              DtePt, mComponentList(I), IsWpfItem)
                                            dgvComponents.InvalidateCell(colComponentAddHandlerStatement.Index, I)
                                        End Using
                                    End If
                                    If ActionRemoveHandler.Selected Then
                                        Using Cca As clsClassArray = New clsClassArray(pi)
                                            ' This call uses the overload that takes FormType, and
                                            ' FormType is then passed on to
                                            ' AddRemoveHandlerStatementProjectItem.
                                            DtePt = Cca.FormControlPageClass(FormType)
                                            AddRemoveHandlerStatementProjectItem(mMLProject, _TextView, CType(pi, ProjectItem),
                                                                                 DtePt, mComponentList(I), FormType)
                                            dgvComponents.InvalidateCell(colComponentRemoveHandlerStatement.Index, I)
                                        End Using
                                    End If
                                    _TextView.SaveConditional()
                                End Using
                            End If
                        End If
                    End If
                End With
            Next
            ' Actions are marked performed once the loop finishes, without checking the outcome
            ' for each component. The enum values give the row to repaint.
            If ActionMlUpdateControls.Selected Then
                ActionMlUpdateControls.Performed = True
                dgvActions.InvalidateCell(colActionStatus.Index, enumActionsRows.rowMlUpdateControls)
            End If
            If ActionLanguageChangedHandler.Selected Then
                ActionLanguageChangedHandler.Performed = True
                dgvActions.InvalidateCell(colActionStatus.Index, enumActionsRows.rowLanguageChangedHandler)
            End If
            If ActionRemoveHandler.Selected Then
                ActionRemoveHandler.Performed = True
                dgvActions.InvalidateCell(colActionStatus.Index, enumActionsRows.rowRemoveHandler)
            End If
            ' Reached only when no exception occurred, so RuntimeSwitching is True only after a
            ' complete pass.
            mMLProject.RuntimeSwitching = True

        Catch ex As System.Exception
            Dim ef As New frmError
            ef.ShowError(ex, "Unhandled error")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors btAdd_Click but removes support. It resets the statuses, removes the MLRuntime
    ''' project and then its reference, and removes the selected statements from each selected
    ''' component. At the end it clears RuntimeSwitching. There is no WPF special case, and
    ''' AddMlWpfModule is not called.
    ''' </summary>
    Private Sub btRemove_Click(sender As System.Object, e As System.EventArgs) Handles btRemove.Click
        Dim Fc As clsFormOrControl
        Dim pi As ProjectItem
        Dim DtePt As CodeElement
        Dim I As Integer

        Try
            Me.Cursor = Cursors.WaitCursor

            'Reset status of all actions
            For Each Action As clsSupportAction In mActionList
                Action.Performed = False
                Action.StatusText = ""
            Next
            dgvActions.InvalidateColumn(colActionStatus.Index)
            dgvActions.Refresh()

            'Reset status of all components
            For Each Item As clsLanguageSwitchingCompListItem In mComponentList
                If Item.Selected Then
                    Item.MlUpdateControlsStatus = enumTristate.Undefined
                    Item.AddHandlerStatus = enumTristate.Undefined
                    Item.RemoveHandlerStatus = enumTristate.Undefined
                    Item.MlUpdateControlsText = ""
                    Item.AddHandlerText = ""
                    Item.RemoveHandlerText = ""
                End If
            Next
            dgvComponents.Refresh()

            If ActionProjectMLRuntime.Selected Then RemoveProjectMlRuntime()

            If ActionReferenceMLRuntime.Selected Then RemoveReferenceMlRuntime()

            For I = 0 To mComponentList.Count - 1
                With mComponentList(I)
                    If .Selected Then
                        Fc = .FormOrControl
                        ' The file that is edited depends on the project type: for web projects it
                        ' is the designer item, and otherwise it is the main item. btAdd_Click
                        ' always edits the user code item instead.
                        If mMLProject.WebProject _
                        Then pi = Fc.DesignerPit _
                        Else pi = Fc.MainPit
                        If ActionMlUpdateControls.Selected _
                        OrElse ActionLanguageChangedHandler.Selected _
                        OrElse ActionRemoveHandler.Selected _
                        Then
                            Using _TextView As TextViewWrapper = New TextViewWrapper(pi, False)
                                ' One clsClassArray serves all three removals in this file. The
                                ' class element is read once, before any of them runs.
                                Using Cca As clsClassArray = New clsClassArray(pi)
                                    DtePt = Cca.FormControlPageClass()
                                    If ActionMlUpdateControls.Selected Then
                                        RemoveMlUpdateControlsProjectItem(_TextView, DtePt, mComponentList(I))
                                        dgvComponents.InvalidateCell(colComponentMlUpdateControls.Index, I)
                                    End If
                                    If ActionLanguageChangedHandler.Selected Then
                                        RemoveAddHandlerStatementProjectItem(mMLProject, _TextView, DtePt, mComponentList(I))
                                        dgvComponents.InvalidateCell(colComponentAddHandlerStatement.Index, I)
                                    End If
                                    If ActionRemoveHandler.Selected Then
                                        RemoveRemoveHandlerStatementProjectItem(mMLProject, _TextView, DtePt, mComponentList(I))
                                        dgvComponents.InvalidateCell(colComponentRemoveHandlerStatement.Index, I)
                                    End If
                                End Using
                                _TextView.SaveConditional()
                            End Using
                        End If
                    End If
                End With
            Next
            If ActionMlUpdateControls.Selected Then ActionMlUpdateControls.Performed = True
            If ActionMlUpdateControls.Selected Then dgvActions.InvalidateCell(colActionStatus.Index, enumActionsRows.rowMlUpdateControls)
            If ActionLanguageChangedHandler.Selected Then ActionLanguageChangedHandler.Performed = True
            If ActionLanguageChangedHandler.Selected Then dgvActions.InvalidateCell(colActionStatus.Index, enumActionsRows.rowLanguageChangedHandler)
            If ActionRemoveHandler.Selected Then ActionRemoveHandler.Performed = True
            If ActionRemoveHandler.Selected Then dgvActions.InvalidateCell(colActionStatus.Index, enumActionsRows.rowRemoveHandler)
            mMLProject.RuntimeSwitching = False

        Catch ex As System.Exception
            Dim ef As New frmError
            ef.ShowError(ex, "Unhandled error")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Ensures the solution contains an MLRuntime project. If one is already present, it only
    ''' reports that. Otherwise it picks a template by Windows Store flag and project kind, and adds
    ''' the project in a MlRuntime folder under the project base directory.
    ''' </summary>
    Private Sub AddProjectMlRuntime()
        Dim MlRuntimeTemplate As String = Nothing 'Template for MLRuntime project
        Dim di As DirectoryInfo
        Dim DirectoryMlRuntime As String
        Dim MlRuntimeProjectFilePath As String
        Dim AddProjectManually As Boolean

        If FindMlRuntimeProject() Then
            'MLRuntime Project already present in solution
            ActionProjectMLRuntime.Performed = True
            ActionProjectMLRuntime.StatusText = ml_string(845, "Already present")
            dgvActions.InvalidateRow(enumActionsRows.rowProjectMLRuntime)
            Exit Sub
        End If

        'Get Template for Runtime Project
        If mMLProject.WindowsStoreApp Then
            ' The first two kinds get the Visual Basic template. The other three listed kinds get
            ' the C# template. Any other kind gets an empty template, so nothing is added and the
            ' action status stays as btAdd_Click reset it.
            Select Case mMLProject.Project.Kind.ToUpper()
                Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}"
                    MlRuntimeTemplate = AddInSettings.WinStore_VBMLRuntimeTemplate
                Case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}", "{20D4826A-C6FA-45DB-90F4-C717570B9F32}"
                    MlRuntimeTemplate = AddInSettings.WinStore_CSMLRuntimeTemplate
                Case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
                    MlRuntimeTemplate = AddInSettings.WinStore_CSMLRuntimeTemplate
                Case Else
                    MlRuntimeTemplate = ""
            End Select
        Else 'Not a Windows store app
            Select Case mMLProject.Project.Kind.ToUpper()
                Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}"
                    MlRuntimeTemplate = AddInSettings.VBMLRuntimeTemplate
                Case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}", "{20D4826A-C6FA-45DB-90F4-C717570B9F32}"
                    MlRuntimeTemplate = AddInSettings.CSMLRuntimeTemplate
                Case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
                    MlRuntimeTemplate = AddInSettings.CSMLRuntimeTemplate
                Case Else
                    MlRuntimeTemplate = ""
            End Select
        End If

        If MlRuntimeTemplate.Length > 0 Then
            'Add project with runtime source code
            Try
                di = New IO.DirectoryInfo(mMLProject.BaseDirectory)
                DirectoryMlRuntime = Path.Combine(di.FullName, "MlRuntime")
                ' The project file name is taken from the template path. For example, a template
                ' at some folder\X.vbproj gives BaseDirectory\MlRuntime\X.vbproj.
                MlRuntimeProjectFilePath = Path.Combine(DirectoryMlRuntime, Path.GetFileName(MlRuntimeTemplate))
                AddProjectManually = False
                ' A project file left in that folder but not in the solution would block creating
                ' the project from the template, so the whole folder is deleted first.
                If File.Exists(MlRuntimeProjectFilePath) Then
                    'MLRuntime project files already present, but not in solution
                    'Remove the MlRuntime folder
                    Try
                        Microsoft.VisualBasic.FileIO.FileSystem.DeleteDirectory(
                            DirectoryMlRuntime,
                            Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Catch
                        Log($"Failed to delete directory with MLRuntimeProject: {DirectoryMlRuntime}")
                        ' If the folder cannot be deleted, the template files are copied over the
                        ' existing ones instead, and the project is added from the existing file.
                        AddProjectManually = True
                    End Try
                End If

                If AddProjectManually Then
                    'Copy project files to project directory and add from sourcefile
                    For Each F As String In Directory.GetFiles(Directory.GetParent(MlRuntimeTemplate).FullName)
                        Dim FileName As String = Path.GetFileName(F)
                        Dim DestinationFileName As String = Path.Combine(DirectoryMlRuntime, FileName)
                        Try
                            File.Copy(F, DestinationFileName, True)
                        Catch ex As Exception
                            Log($"Failed to copy file to: {DestinationFileName}")
                        End Try
                    Next
                    mMLRuntimeProject = oDte.Solution.AddFromFile(MlRuntimeProjectFilePath, False)
                Else
                    'Add project from template
                    Dim dir As DirectoryInfo = di.CreateSubdirectory("MlRuntime")
                    mMLRuntimeProject = oDte.Solution.AddFromTemplate(MlRuntimeTemplate,
                                                                      dir.FullName,
                                                                      Path.GetFileName(MlRuntimeTemplate),
                                                                      False)
                End If
                ActionProjectMLRuntime.Performed = True
                ActionProjectMLRuntime.StatusText = ml_string(846, "Added")
            Catch ex As Exception
                Using _frmError As New frmError
                    _frmError.ShowError(ex, "Error adding MlRuntime project to solution")
                End Using
            End Try
        End If
        dgvActions.InvalidateRow(enumActionsRows.rowProjectMLRuntime)
    End Sub

    ''' <summary>
    ''' Removes the MLRuntime project from the solution. The first pass checks only top-level
    ''' projects, by name alone. If that finds nothing, FindMlRuntimeProject also searches solution
    ''' folders, with its kind check, and the project it stores is removed. Finding no project still
    ''' counts as performed, with the status "Not present".
    ''' </summary>
    Private Sub RemoveProjectMlRuntime()
        Dim I As Integer
        Dim Cnt As Integer
        Dim MlRuntimeProjectFound As Boolean

        MlRuntimeProjectFound = False
        Cnt = oDte.Solution.Projects.Count
        For I = 1 To Cnt
            If TypeOf oDte.Solution.Projects.Item(I) Is Project Then
                With oDte.Solution.Projects.Item(I)
                    If String.Compare(.Name, "MLRuntime", True) = 0 Then
                        MlRuntimeProjectFound = True
                        oDte.Solution.Remove(oDte.Solution.Projects.Item(I))
                        ActionProjectMLRuntime.Performed = True
                        ActionProjectMLRuntime.StatusText = ml_string(798, "Removed")
                        Exit For
                    End If
                End With
            End If
        Next
        If Not MlRuntimeProjectFound AndAlso FindMlRuntimeProject() Then
            MlRuntimeProjectFound = True
            oDte.Solution.Remove(mMLRuntimeProject)
            ActionProjectMLRuntime.Performed = True
            ActionProjectMLRuntime.StatusText = ml_string(798, "Removed")
        End If
        If Not MlRuntimeProjectFound Then
            ActionProjectMLRuntime.Performed = True
            ActionProjectMLRuntime.StatusText = ml_string(780, "Not present")
        End If
        dgvActions.InvalidateRow(enumActionsRows.rowProjectMLRuntime)
    End Sub

    ''' <summary>
    ''' Adds a project reference to mMLRuntimeProject, but only for the five listed project kinds
    ''' and only if no reference named MLRuntime exists yet. If mMLRuntimeProject is Nothing,
    ''' nothing is added and the status stays empty.
    ''' </summary>
    Private Sub AddReferenceMlRuntime()
        Dim VsProj As VSLangProj.VSProject
        Dim ReferenceFound As Boolean

        Select Case mMLProject.Project.Kind.ToUpper()
            Case _
                "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}", _
                "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}", "{20D4826A-C6FA-45DB-90F4-C717570B9F32}", _
                "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
                VsProj = CType(mMLProject.Project.Object, VSLangProj.VSProject)
                ReferenceFound = False
                For Each r As VSLangProj.Reference In VsProj.References
                    If String.Compare(r.Name, "MLRuntime", True) = 0 Then
                        ReferenceFound = True
                        Exit For
                    End If
                Next
                If ReferenceFound Then
                    ActionReferenceMLRuntime.Performed = True
                    ActionReferenceMLRuntime.StatusText = ml_string(845, "Already present")
                Else
                    'Add References
                    If mMLRuntimeProject IsNot Nothing Then
                        VsProj.References.AddProject(mMLRuntimeProject)
                        ' After the reference is added, UpdateConditionInSelectLanguageForm and
                        ' UpdateConditionInLangExtension are called with the project.
                        ' RemoveReferenceMlRuntime does the same after removing the reference.
                        UpdateConditionInSelectLanguageForm(mMLProject)
                        UpdateConditionInLangExtension(mMLProject)
                        ActionReferenceMLRuntime.Performed = True
                        ActionReferenceMLRuntime.StatusText = ml_string(846, "Added")
                    End If
                End If
        End Select
        dgvActions.InvalidateRow(enumActionsRows.rowReferenceMLRuntime)
    End Sub

    ''' <summary>
    ''' Removes the first reference named MLRuntime, ignoring case. The update calls and the
    ''' "Removed" status follow even when no such reference existed.
    ''' </summary>
    Private Sub RemoveReferenceMlRuntime()
        Dim VsProj As VSLangProj.VSProject

        Select Case mMLProject.Project.Kind.ToUpper()
            Case _
                "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}", _
                "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}", "{20D4826A-C6FA-45DB-90F4-C717570B9F32}", _
                "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
                VsProj = CType(mMLProject.Project.Object, VSLangProj.VSProject)
                'Remove reference
                For Each R As VSLangProj.Reference In VsProj.References
                    If String.Compare(R.Name, "MLRuntime", True) = 0 Then
                        R.Remove()
                        Exit For
                    End If
                Next
                UpdateConditionInSelectLanguageForm(mMLProject)
                UpdateConditionInLangExtension(mMLProject)
                ActionReferenceMLRuntime.Performed = True
                ActionReferenceMLRuntime.StatusText = ml_string(798, "Removed")
        End Select
        dgvActions.InvalidateRow(enumActionsRows.rowReferenceMLRuntime)
    End Sub

    ''' <summary>
    ''' Opens the help file at the keyword that the HelpProvider holds for this form.
    ''' </summary>
    Private Sub btHelp_Click(sender As System.Object, e As System.EventArgs) Handles btHelp.Click
        Try
            'Display context sensitive help for this dialog
            System.Windows.Forms.Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As System.Exception
            Dim ef As New frmError
            ef.ShowError(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Sets every caption and column header of the dialog. It runs from the constructor and on each
    ''' LanguageChanged event. Each ml_string call pairs a string number with the text to use by
    ''' default.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Me.Text = ml_string(437, "Runtime Language Switching")

        btAdd.Text = ml_string(439, "Add Support")
        btAll.Text = ml_string(123, "All")
        btClose.Text = ml_string(63, "Close")
        btHelp.Text = ml_string(44, "Help")
        btInvert.Text = ml_string(125, "Invert")
        btNone.Text = ml_string(124, "None")
        btRemove.Text = ml_string(440, "Remove Support")
        ClsDgvCheckboxColumn1.HeaderText = ml_string(1133, "Selected")
        colActionName.HeaderText = ml_string(1237, "Action")
        colActionSelected.HeaderText = ml_string(1133, "Selected")
        colActionStatus.HeaderText = ml_string(1145, "Performed")
        colComponentName.HeaderText = ml_string(1146, "Component Name")
        colComponentSelected.HeaderText = ml_string(1133, "Selected")
        DataGridViewTextBoxColumn1.HeaderText = ml_string(1145, "Performed")
        DataGridViewTextBoxColumn2.HeaderText = ml_string(1146, "Component Name")
        lblActions.Text = ml_string(54, "Actions")
        lblComponents.Text = ml_string(438, "Components")
    End Sub

    ''' <summary>
    ''' Btnall, None and Invert change only the Selected flags. The grid is then refreshed so the
    ''' checkbox column shows the new values.
    ''' </summary>
    Private Sub btAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAll.Click
        'Mark all items as selected
        Try
            For Each Item As clsLanguageSwitchingCompListItem In mComponentList
                Item.Selected = True
            Next
            dgvComponents.Refresh()
        Catch ex As System.Exception
            Dim ef As New frmError
            ef.ShowError(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNone.Click
        'Mark all entries as unselected
        Try
            For Each Item As clsLanguageSwitchingCompListItem In mComponentList
                Item.Selected = False
            Next
            dgvComponents.Refresh()
        Catch ex As System.Exception
            Dim ef As New frmError
            ef.ShowError(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btInvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btInvert.Click
        'Invert all selections
        Try
            For Each Item As clsLanguageSwitchingCompListItem In mComponentList
                Item.Selected = Not Item.Selected
            Next
            dgvComponents.Refresh()
        Catch ex As System.Exception
            Dim ef As New frmError
            ef.ShowError(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Activated fires each time the dialog regains focus, and mActivated makes the initialization
    ''' run only once. The dialog is painted first, because building the lists walks the solution
    ''' and the code of every form.
    ''' </summary>
    Private Sub frmLanguageSwitching_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        Try
            If Not mActivated Then
                mActivated = True
                Me.Refresh()
                InitActionList()
                InitComponentList()
            End If
        Catch ex As System.Exception
            Dim ef As New frmError
            ef.ShowError(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the component's internal name and the full class name on two lines, only for the name
    ''' column. The header row has a RowIndex below 0 and is skipped.
    ''' </summary>
    Private Sub dgvComponents_CellToolTipTextNeeded(sender As Object, e As DataGridViewCellToolTipTextNeededEventArgs) _
    Handles dgvComponents.CellToolTipTextNeeded
        'Show Internal Name and class name as tool tip
        If e.RowIndex < 0 Then Exit Sub
        If e.ColumnIndex <> colComponentName.Index Then Exit Sub

        Dim Item As clsLanguageSwitchingCompListItem = mComponentList(e.RowIndex)
        If Item IsNot Nothing Then
            If Item.FormOrControl IsNot Nothing Then
                e.ToolTipText = Item.FormOrControl.InternalName & vbNewLine & Item.ClassName
            End If
        End If
    End Sub

End Class
