' Lets the user choose, from a grid, which cleanup steps to run on the active projects or on one
' given project, then runs them and shows per-project progress in the same grid. RemoveSupport
' checks what kinds of project are included to decide which action rows to offer, adds one
' checkbox column per project and shows the form modally. The grid reads every cell from
' mActionList and mProjectsInThisDialog, so row order follows mActionList and project columns
' start at index 2. Clicking OK runs each selected action project by project, marks success per
' project, repaints the matching cell, and finally closes the form with OK as the result.
Option Strict On
Option Explicit On

Imports EnvDTE
Imports System.Collections.Generic
Imports MultiLangProject
Imports MultiLangDteUtil
Imports MultiLangCommon
Imports MultiLangServices
Imports System.IO

''' <summary>
''' This dialog allows the user to remove MultiLang support from one or more projects
''' </summary>
''' <remarks></remarks>
Friend Class frmRemoveSupportAllProjects
    ''' <summary>
    ''' Result handed back by RemoveSupport once ShowDialog returns. It starts as Cancel and becomes
    ''' OK only after btOK_Click finishes every project without an exception.
    ''' </summary>
    Private Response As DialogResult
    ''' <summary>
    ''' One field per action, so btOK_Click can test each action's Selected state directly. Rows
    ''' that depend on project kinds stay Nothing when they are not offered, which is why btOK_Click
    ''' checks those fields for Nothing first.
    ''' </summary>
    Private ActionRemoveMlStringModule As clsSupportActionAllProjects
    Private ActionDeleteMlStringModule As clsSupportActionAllProjects
    Private ActionRemoveMlStringCalls As clsSupportActionAllProjects
    Private ActionRemoveUsingMultiLang As clsSupportActionAllProjects
    Private ActionRemoveMlHideComments As clsSupportActionAllProjects
    Private ActionRemoveProjectDatabase As clsSupportActionAllProjects
    Private ActionDeleteProjectDatabase As clsSupportActionAllProjects
    Private ActionRemoveMultiLangResx As clsSupportActionAllProjects
    Private ActionRemoveLocalResxSpecific As clsSupportActionAllProjects
    Private ActionRemoveIncludeMlStringH As clsSupportActionAllProjects
    Private ActionSetLocalizableFalse As clsSupportActionAllProjects
    Private ActionRemoveMetaResourcekey As clsSupportActionAllProjects
    Private ActionRemoveMLNamespace As clsSupportActionAllProjects
    Private ActionRemoveStaticReferences As clsSupportActionAllProjects
    ''' <summary>
    ''' Row order of the grid: a row index in the grid events is an index into this list, and
    ''' btOK_Click finds a row again with IndexOf.
    ''' </summary>
    Private mActionList As List(Of clsSupportActionAllProjects)
    ''' <summary>
    ''' Order of the project columns: the project at index i is drawn in grid column i + 2, after
    ''' the action name and Selected columns.
    ''' </summary>
    Private mProjectsInThisDialog As List(Of MultiLangProject.ProjectInfoEx)

    ''' <summary>
    ''' Builds the action list and project columns, then blocks in ShowDialog until the form closes.
    ''' With SingleProject omitted, all active projects are offered; otherwise only that one is.
    ''' Returns OK only when all projects were processed, and Cancel otherwise.
    ''' </summary>
    Public Function RemoveSupport(Optional ByVal SingleProject As ProjectInfoEx = Nothing) As DialogResult
        Dim MultiLangDialogs As Boolean = False
        Dim HasCsProject As Boolean = False
        Dim HasVbOrCsProject As Boolean = False
        Dim HasWebProject As Boolean = False
        Dim HasWpfProject As Boolean = False
        Dim HasCProject As Boolean = False
        Dim HasCppProject As Boolean = False
        ' Reset on each call, so a result from an earlier call is never reported again.
        Response = DialogResult.Cancel

        mProjectsInThisDialog = New List(Of ProjectInfoEx)
        If SingleProject Is Nothing Then
            mProjectsInThisDialog.AddRange(ActiveProjects)
        Else
            mProjectsInThisDialog.Add(SingleProject)
        End If

        'Check if the project contains _ml projects, WPF forms/controls, etc
        For Each MLProject As ProjectInfoEx In mProjectsInThisDialog
            ' Scans the projects once to set the flags that decide which optional rows are
            ' offered; one matching project is enough to add a row for all of them. For example,
            ' one web project plus one non-web project with WPF forms sets both HasWebProject and
            ' HasWpfProject, so the meta:resourcekey row and both XAML rows appear.
            If MLProject.ManagedCode Then
                MultiLangDialogs = True
                If MLProject.WebProject Then
                    HasWebProject = True
                Else
                    HasVbOrCsProject = True
                    If MLProject.FormsAndControls.WpfCount > 0 Then HasWpfProject = True
                End If
                If MLProject.ProgrammingLanguage = enumProgrammingLanguage.clCSharp Then HasCsProject = True
            Else
                HasCProject = True
            End If
            ' Kind is upper-cased before the comparison, so a lower-case GUID string from the
            ' project still matches; a match offers the MlString.h include row.
            If MLProject.Project.Kind.ToUpper = "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}" Then HasCppProject = True
        Next

        'Create action list
        mActionList = New List(Of clsSupportActionAllProjects)

        'Delete ml_String() function calls
        ActionRemoveMlStringCalls = New clsSupportActionAllProjects(ml_string(1325, "Remove ml_string() function calls"))
        mActionList.Add(ActionRemoveMlStringCalls)

        'Remove MLHIDE comments
        ActionRemoveMlHideComments = New clsSupportActionAllProjects(ml_string(1324, "Remove MLHIDE comments"))
        ' This row starts unchecked, as does the delete-database row; the other rows keep the
        ' Selected value the action class gives them.
        ActionRemoveMlHideComments.Selected = False
        mActionList.Add(ActionRemoveMlHideComments)

        'Remove MLString module
        ActionRemoveMlStringModule = New clsSupportActionAllProjects(ml_string(1323, "Remove MLString module"))
        mActionList.Add(ActionRemoveMlStringModule)

        ' Remove and delete of the module are separate rows, but btOK_Click handles them together
        ' and passes this row's state to RemoveMlStringModule.
        ActionDeleteMlStringModule = New clsSupportActionAllProjects(ml_string(1322, "Delete MLString module"))
        mActionList.Add(ActionDeleteMlStringModule)

        'Remove using Multilang
        If HasCsProject Then
            ActionRemoveUsingMultiLang = New clsSupportActionAllProjects(ml_string(3674, "Remove using Multilang;"))
            mActionList.Add(ActionRemoveUsingMultiLang)
        End If

        'Remove meta:resourcekey
        If HasWebProject Then
            ActionRemoveMetaResourcekey = New clsSupportActionAllProjects(ml_string(1321, "Remove meta:resourcekey attributes"))
            mActionList.Add(ActionRemoveMetaResourcekey)
        End If

        'Remove x:static and namespace for WPF forms and controls
        If HasWpfProject Then
            ActionRemoveStaticReferences = New clsSupportActionAllProjects(ml_string(1319, "Remove x:static references"))
            mActionList.Add(ActionRemoveStaticReferences)
            ActionRemoveMLNamespace = New clsSupportActionAllProjects(ml_string(1320, "Remove xmlns attribute for ml_resources namespace"))
            mActionList.Add(ActionRemoveMLNamespace)
        End If

        'Remove resx
        If MultiLangDialogs Then
            ActionRemoveMultiLangResx = New clsSupportActionAllProjects(ml_string(1317, "Remove Multilang (global) resources"))
            mActionList.Add(ActionRemoveMultiLangResx)

            ActionRemoveLocalResxSpecific = New clsSupportActionAllProjects(ml_string(1318, "Remove local resources (specific languages)"))
            mActionList.Add(ActionRemoveLocalResxSpecific)
        End If

        'Set Localizable = False
        If HasVbOrCsProject Then
            ActionSetLocalizableFalse = New clsSupportActionAllProjects(ml_string(838, "Set Localizable=False"))
            mActionList.Add(ActionSetLocalizableFalse)
        End If

        'Remove MlString.h include statements
        If HasCppProject Then
            ActionRemoveIncludeMlStringH = New clsSupportActionAllProjects("Remove #include ""MlString.h"" statement")
            mActionList.Add(ActionRemoveIncludeMlStringH)
        End If

        'Remove/Delete project database
        ActionRemoveProjectDatabase = New clsSupportActionAllProjects(ml_string(1316, "Remove project database"))
        mActionList.Add(ActionRemoveProjectDatabase)

        ActionDeleteProjectDatabase = New clsSupportActionAllProjects(ml_string(1315, "Delete project database"))
        ActionDeleteProjectDatabase.Selected = False
        mActionList.Add(ActionDeleteProjectDatabase)

        ' Adds one checkbox column per project after the name and Selected columns. FillWeight 25
        ' with Fill sizing shares the width proportionally with the other Fill columns, and the
        ' fixed Resizable setting stops the user from dragging them.
        For ProjIndex As Integer = 0 To mProjectsInThisDialog.Count - 1
            Dim ThisProject As ProjectInfoEx = mProjectsInThisDialog(ProjIndex)
            Dim NewColumn As New clsDgvBooleanColumn
            NewColumn.FillWeight = 25
            NewColumn.Resizable = DataGridViewTriState.[False]
            NewColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            NewColumn.HeaderText = ThisProject.ProjectName
            NewColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            dgvActions.Columns.Add(NewColumn)
        Next

        ' Setting RowCount makes the grid ask CellValueNeeded for each of the mActionList.Count
        ' rows instead of holding the values itself.
        dgvActions.RowCount = mActionList.Count

        ' Modal: execution resumes here only after Close in btOK_Click or after the user dismisses
        ' the form, so Response holds the final outcome.
        Me.ShowDialog(controlToolWindow)
        Return Response
    End Function

    ''' <summary>
    ''' Reapplies the displayed texts. It is called once from New and again whenever the runtime
    ''' raises LanguageChanged, so the open form follows a language switch. Action row titles are
    ''' not among these texts, because they are fixed when RemoveSupport builds the list.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Text = ml_string(1667, "Remove Multi-Language Support - All Projects")
        ActionName.HeaderText = ml_string(1237, "Action")
        btCancel.Text = ml_string(43, "Cancel")
        btOK.Text = ml_string(40, "OK")
        ClsDgvCheckboxColumn1.HeaderText = ml_string(1133, "Selected")
        DataGridViewTextBoxColumn1.HeaderText = ml_string(1237, "Action")
        Selected.HeaderText = ml_string(1133, "Selected")
    End Sub

    ''' <summary>
    ''' Texts are set right after InitializeComponent, because the controls must exist before their
    ''' Text and HeaderText can be assigned.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ml_UpdateControls()
        ' The event is reached through a type name, so it holds a reference to this form until the
        ' Disposed handler below removes it.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls            'Adds this sub a listener to language change events
    End Sub

    Private Sub frmRemoveSupport_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Must name the same method as the AddHandler in New; otherwise the language event would
        ' keep the disposed form alive and keep calling ml_UpdateControls on it.
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls            'Removes this sub from the listener list
    End Sub

    ''' <summary>
    ''' Display information in cells in the grid
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvActions_CellValueNeeded(sender As Object, e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles dgvActions.CellValueNeeded
        ' Maps a cell to data: column 0 shows the action title, column 1 its Selected state, and
        ' any column c of 2 or more the per-project flag for mProjectsInThisDialog(c - 2). For
        ' example, column 3 shows the second project. Any exception leaves e.Value unset, so that
        ' cell draws empty.
        Try
            Dim ThisAction As clsSupportActionAllProjects = mActionList(e.RowIndex)
            Select Case e.ColumnIndex
                Case 0
                    e.Value = ThisAction.ActionName
                Case 1
                    e.Value = ThisAction.Selected
                Case Else
                    Dim ThisProject As ProjectInfoEx = mProjectsInThisDialog(e.ColumnIndex - 2)
                    e.Value = ThisAction.Item(ThisProject)

            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only column 1 is written back, so the user can toggle which actions run. The project columns
    ''' are output set by btOK_Click, and edits to them are not stored.
    ''' </summary>
    Private Sub dgvActions_CellValuePushed(sender As Object, e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles dgvActions.CellValuePushed
        Try
            Dim ThisAction As clsSupportActionAllProjects = mActionList(e.RowIndex)
            Select Case e.ColumnIndex
                Case 1
                    ThisAction.Selected = CBool(e.Value)
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Declared Async Sub, so each Await returns control to the message loop and the grid can
    ''' repaint between steps. The code after each Await continues on the UI thread, which the grid
    ''' calls require.
    ''' </summary>
    Private Async Sub btOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOK.Click
        'Clean previous status text
        For Each ThisAction As clsSupportActionAllProjects In mActionList
            ' Clears every action's flag for every project, so a second OK after a failed run
            ' starts from unchecked cells; Invalidate then repaints the whole grid before the
            ' first action runs.
            For Each ThisProject In mProjectsInThisDialog
                ThisAction.Item(ThisProject) = False
            Next
        Next
        dgvActions.Invalidate()

        Try
            ' Projects are processed one after another. Within a project, the actions run in the
            ' fixed order below, and each one sets that project's flag and refreshes only its own
            ' cell. InvalidateCell only schedules a repaint, so Update is called to paint the cell
            ' at once.
            For Each ThisProject As ProjectInfoEx In mProjectsInThisDialog
                Dim ProjectIndex As Integer = mProjectsInThisDialog.IndexOf(ThisProject)
                ' Converts the project to its grid column, using the same offset as
                ' CellValueNeeded; for example, the third project (index 2) is drawn in column 4.
                Dim ThisColumnIndex As Integer = ProjectIndex + 2
                Dim ActionIndex As Integer

                ' Collects this project's enabled nodes from the global source tree and passes
                ' them to the tool window with False to deselect them; the flag is set once that
                ' call completes.
                If ActionRemoveMlStringCalls.Selected Then
                    ActionIndex = mActionList.IndexOf(ActionRemoveMlStringCalls)
                    Dim ListOfSourceNodes As New List(Of clsLanguageGridRow)
                    GetEnabledNodesForProject(ThisProject, tgvSourceGlobal.Nodes, ListOfSourceNodes)
                    Await controlToolWindow.SelectOrDeselectSourceNodesAsync(False, ListOfSourceNodes, False, False)
                    ActionRemoveMlStringCalls.Item(ThisProject) = True
                    dgvActions.InvalidateCell(ThisColumnIndex, ActionIndex)
                    dgvActions.Update()
                End If

                ' Same pattern for the hidden nodes, which are passed with False; the last
                ' argument forwards the add-in's HideInSourceCode setting.
                If ActionRemoveMlHideComments.Selected Then
                    ActionIndex = mActionList.IndexOf(ActionRemoveMlHideComments)
                    Dim ListOfSourceNodes As New List(Of clsLanguageGridRow)
                    GetHiddenNodesForProject(ThisProject, tgvSourceGlobal.Nodes, ListOfSourceNodes)
                    Await controlToolWindow.ShowOrHideSourceNodesAsync(False, ListOfSourceNodes, False, AddInSettings.HideInSourceCode)
                    ActionRemoveMlHideComments.Item(ThisProject) = True
                    dgvActions.InvalidateCell(ThisColumnIndex, ActionIndex)
                    dgvActions.Update()
                End If

                ' Runs if either module row is checked, and the returned result decides which rows
                ' are marked. Deleted marks both rows, Removed marks only the remove row, and
                ' NotFound leaves the remove row unchecked with a "Not found" status.
                If ActionRemoveMlStringModule.Selected OrElse ActionDeleteMlStringModule.Selected Then
                    'MlString module
                    ActionIndex = mActionList.IndexOf(ActionRemoveMlStringModule)
                    Dim ActionDeleteIndex As Integer = mActionList.IndexOf(ActionDeleteMlStringModule)
                    Select Case Await ThisProject.RemoveMlStringModule(ActionDeleteMlStringModule.Selected)
                        Case enumRemoveItemResult.Deleted
                            ActionDeleteMlStringModule.Item(ThisProject) = True
                            ' StatusText belongs to the action, not to a project, so with several
                            ' projects the row shows the text set by the last project that reached
                            ' this point.
                            ActionDeleteMlStringModule.StatusText = ml_string(1326, "Deleted")
                            dgvActions.InvalidateCell(ThisColumnIndex, ActionDeleteIndex)

                            ActionRemoveMlStringModule.Item(ThisProject) = True
                            ActionRemoveMlStringModule.StatusText = ml_string(798, "Removed")
                            dgvActions.InvalidateCell(ThisColumnIndex, ActionIndex)

                        Case enumRemoveItemResult.Removed
                            ActionRemoveMlStringModule.Item(ThisProject) = True
                            ActionRemoveMlStringModule.StatusText = ml_string(798, "Removed")
                            dgvActions.InvalidateCell(ThisColumnIndex, ActionIndex)

                        Case enumRemoveItemResult.NotFound
                            ActionRemoveMlStringModule.Item(ThisProject) = False
                            ActionRemoveMlStringModule.StatusText = ml_string(847, "Not found")
                            dgvActions.InvalidateCell(ThisColumnIndex, ActionIndex)
                    End Select
                    dgvActions.Update()
                End If

                ' A second step for the delete row: if the module file still exists at
                ' CodeDirectory plus the module name, it is deleted from disk here. When no file
                ' is left, the flag keeps whatever the step above set.
                If ActionDeleteMlStringModule.Selected Then
                    ActionIndex = mActionList.IndexOf(ActionDeleteMlStringModule)
                    Dim ModuleFileName As String = ThisProject.CodeDirectory & "\" & ThisProject.MlStringModuleName()
                    If File.Exists(ModuleFileName) Then
                        File.Delete(ModuleFileName)
                        ActionDeleteMlStringModule.Item(ThisProject) = True
                        ActionDeleteMlStringModule.StatusText = ml_string(1326, "Deleted")
                    End If
                    dgvActions.InvalidateCell(ThisColumnIndex, ActionIndex)
                    dgvActions.Update()
                End If

                If ActionRemoveUsingMultiLang IsNot Nothing Then
                    If ActionRemoveUsingMultiLang.Selected Then
                        ActionIndex = mActionList.IndexOf(ActionRemoveUsingMultiLang)
                        ' Visits every project item that has a code model, excluding designer
                        ' files, and hands each one to RemoveUsingMultiLang. The flag is set after
                        ' the loop whatever each item contained.
                        Dim SourceItems As New clsProjectItemArray(ThisProject.Project, clsProjectItemArray.enumFilter.WithFileCodeModelExceptDesigner)
                        For Each Item As EnvDTE.ProjectItem In SourceItems
                            RemoveUsingMultiLang(Item)
                        Next
                        ActionRemoveUsingMultiLang.Item(ThisProject) = True
                        dgvActions.InvalidateCell(ThisColumnIndex, ActionIndex)
                        dgvActions.Update()
                    End If
                End If

                If ActionRemoveMetaResourcekey IsNot Nothing Then
                    If ActionRemoveMetaResourcekey.Selected Then
                        ActionIndex = mActionList.IndexOf(ActionRemoveMetaResourcekey)
                        'Select All nodes
                        Dim HtmlNodes As New List(Of clsLanguageGridRow)
                        ' The same list is later passed to GetHiddenNodesForProject without being
                        ' cleared, so the show/hide call receives the enabled nodes as well as the
                        ' hidden ones.
                        GetEnabledNodesForProject(ThisProject, tgvControlsGlobal.Nodes, HtmlNodes)
                        Await controlToolWindow.SelectOrDeselectHtmlNodesAsync(ThisProject, False, HtmlNodes)

                        'Show/Hide nodes
                        GetHiddenNodesForProject(ThisProject, tgvControlsGlobal.Nodes, HtmlNodes)
                        Await controlToolWindow.ShowOrHideControlsAndHtmlNodesAsync(False, HtmlNodes)

                        'Update flag
                        ActionRemoveMetaResourcekey.Item(ThisProject) = True
                        dgvActions.InvalidateCell(ThisColumnIndex, ActionIndex)
                        dgvActions.Update()
                    End If
                End If

                If ActionRemoveStaticReferences IsNot Nothing Then
                    If ActionRemoveStaticReferences.Selected Then
                        ActionIndex = mActionList.IndexOf(ActionRemoveStaticReferences)
                        Dim ComponentNodes As New List(Of clsLanguageGridRow)
                        ' Gathers the enabled nodes of every WPF form or control in this project
                        ' into one list, then deselects them in a single call. Web projects use
                        ' the HTML path, and all other projects use the controls path.
                        For Each FormOrControl As clsFormOrControl In ThisProject.FormsAndControls().Wpf
                            GetEnabledNodesForComponentInControlsTree(FormOrControl.MLProject, FormOrControl.InternalName, ComponentNodes)
                        Next
                        If ThisProject.WebProject Then
                            Await controlToolWindow.SelectOrDeselectHtmlNodesAsync(ThisProject, False, ComponentNodes)
                        Else
                            Await controlToolWindow.SelectOrDeselectControlsNodesAsync(ThisProject, False, ComponentNodes)
                        End If
                        ActionRemoveStaticReferences.Item(ThisProject) = True
                        dgvActions.InvalidateCell(ThisColumnIndex, ActionIndex)
                        dgvActions.Update()
                    End If
                End If

                If ActionRemoveMLNamespace IsNot Nothing Then
                    If ActionRemoveMLNamespace.Selected Then
                        ActionIndex = mActionList.IndexOf(ActionRemoveMLNamespace)
                        ' One parser instance is reused for every WPF form and control of the
                        ' project.
                        Dim XamlParser As New clsXamlParser
                        For Each FormOrControl As clsFormOrControl In ThisProject.FormsAndControls().Wpf
                            XamlParser.RemoveMultiLangNamespace(FormOrControl)
                        Next
                        ActionRemoveMLNamespace.Item(ThisProject) = True
                        dgvActions.InvalidateCell(ThisColumnIndex, ActionIndex)
                        dgvActions.Update()
                    End If
                End If

                If ActionRemoveMultiLangResx IsNot Nothing Then
                    If ActionRemoveMultiLangResx.Selected Then
                        ActionIndex = mActionList.IndexOf(ActionRemoveMultiLangResx)
                        Dim ProjectItems As New clsProjectItemArray(ThisProject.Project, clsProjectItemArray.enumFilter.OnlyResX)
                        For Each ThisItem In ProjectItems
                            ' Deletes project items whose names begin with "MultiLang." in any
                            ' letter case. The flag and the "Deleted" status are set only when at
                            ' least one item was deleted.
                            If ThisItem.Name.StartsWith("MultiLang.", StringComparison.CurrentCultureIgnoreCase) Then
                                ThisItem.Delete()
                                ActionRemoveMultiLangResx.Item(ThisProject) = True
                                ActionRemoveMultiLangResx.StatusText = ml_string(1326, "Deleted")
                            End If
                        Next
                        'Cleanup possible hidden files
                        Dim FilesToDelete() As String = Directory.GetFiles(ThisProject.BaseDirectory, "MultiLang*.resx", SearchOption.AllDirectories)
                        ' The disk sweep searches BaseDirectory and all its subfolders, so it also
                        ' removes matching files that are not part of the project. Its pattern
                        ' needs no dot after the prefix, so it matches more names than the item
                        ' check above.
                        For Each FileToDelete In FilesToDelete
                            File.Delete(FileToDelete)
                            ActionRemoveMultiLangResx.Item(ThisProject) = True
                            ActionRemoveMultiLangResx.StatusText = ml_string(1326, "Deleted")
                        Next
                        dgvActions.InvalidateCell(ThisColumnIndex, ActionIndex)
                        dgvActions.Update()
                    End If
                End If

                If ActionRemoveLocalResxSpecific IsNot Nothing Then
                    If ActionRemoveLocalResxSpecific.Selected Then
                        ActionIndex = mActionList.IndexOf(ActionRemoveLocalResxSpecific)
                        Dim ResxItems As New clsProjectItemArray(ThisProject.Project, clsProjectItemArray.enumFilter.OnlyResX)
                        ' Case-insensitive: the name must end with a dot, a run of letters and
                        ' hyphens, and then ".resx". IsCultureResxName then requires that run to
                        ' be a real culture name, so "Strings.fr-FR.resx" is deleted, while
                        ' "Form1.resx" fails the pattern and is kept.
                        Dim RegexLocalResx As New System.Text.RegularExpressions.Regex("^.*\.[a-z\-]*\.resx$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                        For Each ThisItem In ResxItems
                            If RegexLocalResx.IsMatch(ThisItem.Name) AndAlso IsCultureResxName(ThisItem.Name) Then
                                ThisItem.Delete()
                                ActionRemoveLocalResxSpecific.Item(ThisProject) = True
                                ActionRemoveLocalResxSpecific.StatusText = ml_string(1326, "Deleted")
                            End If
                        Next
                        'Cleanup possible hidden files
                        Dim FilesToDelete() As String = Directory.GetFiles(ThisProject.BaseDirectory, "*.*.resx", SearchOption.AllDirectories)
                        For Each FileToDelete In FilesToDelete
                            ' The disk sweep applies the same two tests to the bare file name,
                            ' because the "*.*.resx" pattern also returns names whose segment
                            ' before ".resx" is not a culture.
                            If RegexLocalResx.IsMatch(Path.GetFileName(FileToDelete)) AndAlso IsCultureResxName(Path.GetFileName(FileToDelete)) Then
                                File.Delete(FileToDelete)
                                ActionRemoveLocalResxSpecific.Item(ThisProject) = True
                                ActionRemoveLocalResxSpecific.StatusText = ml_string(1326, "Deleted")
                            End If
                        Next
                        dgvActions.InvalidateCell(ThisColumnIndex, ActionIndex)
                        dgvActions.Update()
                    End If
                End If

                If ActionSetLocalizableFalse IsNot Nothing Then
                    If ActionSetLocalizableFalse.Selected Then
                        ActionIndex = mActionList.IndexOf(ActionSetLocalizableFalse)
                        ' Calls SetLocalizableFoc with False for every form or control that has a
                        ' designer. The row is marked when at least one call returns True;
                        ' otherwise the cell stays unchecked.
                        For Each ThisFormOrControl In ThisProject.FormsAndControls().WithDesigner
                            If ThisProject.ResXUtil.SetLocalizableFoc(ThisFormOrControl, False) Then
                                ActionSetLocalizableFalse.Item(ThisProject) = True
                                ActionSetLocalizableFalse.StatusText = ml_string(1327, "Done")
                            End If
                        Next
                        dgvActions.InvalidateCell(ThisColumnIndex, ActionIndex)
                        dgvActions.Update()
                    End If
                End If

                If ActionRemoveIncludeMlStringH IsNot Nothing Then
                    If ActionRemoveIncludeMlStringH.Selected Then
                        ' The header file name is passed as a fixed string, and the call is
                        ' awaited, so it finishes before the database step for this project
                        ' starts.
                        Await ThisProject.RemoveIncludeMlHeaderFileAsync("MlString.h")
                    End If
                End If

                'Database
                If ActionRemoveProjectDatabase.Selected OrElse ActionDeleteProjectDatabase.Selected Then
                    ' Only the remove row's cell is refreshed here; the delete row's cell is
                    ' refreshed by the sweep below, which runs whenever deletion is selected.
                    ActionIndex = mActionList.IndexOf(ActionRemoveProjectDatabase)
                    Dim ProjectItems As New clsProjectItemArray(ThisProject.Project, clsProjectItemArray.enumFilter.AllExceptResX)
                    For Each item In ProjectItems
                        ' The first file name is lower-cased so that the suffix tests ignore case;
                        ' for example, "Strings_ML.MDB" matches "_ml.mdb". Matching items are
                        ' deleted when the delete row is checked and only taken out of the project
                        ' otherwise; in both cases the remove row is marked.
                        Dim FileName As String = item.FileNames(0).ToLower
                        If FileName.EndsWith("_ml.mlb") OrElse FileName.EndsWith("_ml.mdb") OrElse FileName.EndsWith("_ml.xml") OrElse FileName.EndsWith("_ml.sdf") OrElse FileName.EndsWith("_ml.mlsdf") Then
                            If ActionDeleteProjectDatabase.Selected Then
                                ActionDeleteProjectDatabase.Item(ThisProject) = True
                                ActionDeleteProjectDatabase.StatusText = ml_string(1326, "Deleted")
                                item.Delete()
                            Else
                                item.Remove()
                            End If
                            ActionRemoveProjectDatabase.Item(ThisProject) = True
                            ActionRemoveProjectDatabase.StatusText = ml_string(798, "Removed")
                        End If
                    Next
                    dgvActions.InvalidateCell(ThisColumnIndex, ActionIndex)
                    dgvActions.Update()
                End If

                'Extra precaution for database deletion -- this is because deleting the file may fail but no exception is raised
                If ActionDeleteProjectDatabase.Selected Then
                    ActionIndex = mActionList.IndexOf(ActionDeleteProjectDatabase)
                    ' Looks for the same five suffixes in BaseDirectory and all its subfolders, so
                    ' database files left on disk after item.Delete, or never part of the project,
                    ' are deleted too.
                    For Each FileType In New String() {"*_ml.mlb", "*_ml.mdb", "*_ml.xml", "*_ml.sdf", "*_ml.mlsdf"}
                        For Each FileToDelete In Directory.GetFiles(ThisProject.BaseDirectory, FileType, SearchOption.AllDirectories)
                            File.Delete(FileToDelete)
                            ActionDeleteProjectDatabase.Item(ThisProject) = True
                            ActionDeleteProjectDatabase.StatusText = ml_string(1326, "Deleted")
                        Next
                    Next
                    dgvActions.InvalidateCell(ThisColumnIndex, ActionIndex)
                    dgvActions.Update()
                End If

                'Initialize project properties so that database gets rebuilt when saving
                ThisProject.ProjectInitState = ProjectInfoEx.ProjectInitialisationState.NotInitialised

            Next

            ' Reached only after every project has completed; the form then closes, and ShowDialog
            ' in RemoveSupport returns this result.
            Response = DialogResult.OK
            Me.Close()

        Catch ex As Exception
            ' Any exception stops the loop at the failing project, so later projects are not
            ' processed. The error is shown, and the form stays open with Response still Cancel.
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' True when the segment before ".resx" is a known culture name, e.g. "Form1.de-DE.resx".
    ''' </summary>
    Private Function IsCultureResxName(ByVal FileName As String) As Boolean
        ' Splits on dots and takes the segment just before the extension; "Strings.fr.resx" gives
        ' the parts "Strings", "fr" and "resx", and CultureName becomes "fr". Fewer than three
        ' parts means there is no culture segment.
        Dim Parts() As String = FileName.Split("."c)
        If Parts.Length < 3 Then Return False
        Dim CultureName As String = Parts(Parts.Length - 2)
        ' An empty segment, as in "Form1..resx", is rejected before the culture search; the
        ' pattern used by the caller lets such names through.
        If CultureName.Length = 0 Then Return False
        ' Compares against every culture returned for AllCultures, both neutral and specific,
        ' ignoring case, so "fr" and "FR-fr" both count. The list is fetched again on every call.
        For Each Culture As System.Globalization.CultureInfo In System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.AllCultures)
            If String.Equals(Culture.Name, CultureName, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

End Class
