' Drives a modal dialog that adds or removes runtime language switching in one project. It does
' this at two levels: an MLRuntime project in the solution with a reference to it, and, in each
' WinForms component, an ml_UpdateControls method plus the statements that add and remove a
' LanguageChanged handler. On first activation, InitComponentList scans the project's forms,
' through Roslyn when a matching document exists and otherwise through the EnvDTE code model with
' regex searches. InitActionList then builds the action list, and it must run second because it
' reads the component count. The Add and Remove buttons reset the statuses, run the selected
' actions on the selected components, and set the project's RuntimeSwitching flag.
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Editing
Imports Microsoft.CodeAnalysis.Formatting
Imports MultiLangCodeParser
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangServices

Partial Friend Class frmLanguageSwitching
    ''' <summary>
    ''' Project being edited; AddSupport stores it before ShowDialog, and every later method reads
    ''' it.
    ''' </summary>
    Private mMLProject As ProjectInfoEx
    ''' <summary>
    ''' Set by CheckProject when an existing MLRuntime project is found, or by AddProjectMlRuntime
    ''' when one is added. AddReferenceMlRuntime can only add the reference while this is not
    ''' Nothing, and RemoveProjectMlRuntime's fallback removes whatever it holds.
    ''' </summary>
    Private mMLRuntimeProject As EnvDTE.Project

    ''' <summary>
    ''' Activated fires every time the form regains focus; this flag limits the costly scan and list
    ''' setup to the first activation.
    ''' </summary>
    Private mActivated As Boolean = False

    ''' <summary>
    ''' The five action objects are created in InitActionList whether or not they are added to
    ''' mActionList. This lets the button handlers always read their Selected flag, even for actions
    ''' the grid never shows.
    ''' </summary>
    Private ActionMlUpdateControls As clsSupportAction
    Private ActionProjectMLRuntime As clsSupportAction
    Private ActionReferenceMLRuntime As clsSupportAction
    Private ActionLanguageChangedHandler As clsSupportAction
    Private ActionRemoveHandler As clsSupportAction

    ''' <summary>
    ''' Bound to dgvActions through bsClsSupportAction; the handlers change Performed and StatusText
    ''' on these items, then refresh the grid.
    ''' </summary>
    Private mActionList As BindingList(Of clsSupportAction)
    ''' <summary>
    ''' Replaced by a sorted copy at the end of InitComponentList. The button handlers use the list
    ''' index i as the grid row in InvalidateCell, so the grid must show the rows in this list's
    ''' order.
    ''' </summary>
    Private mComponentList As BindingList(Of clsLanguageSwitchingCompListItem)

    Public Sub New()

        ' Aufruf für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem Aufruf InitializeComponent() hinzu.
        ml_UpdateControls()

        ' AddInSettings is initialised in connect class OnConnection.
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        ' Subscribes the dialog's own ml_UpdateControls to the static LanguageChanged event, so
        ' every caption is re-read from the string table when the runtime language changes.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub


    ''' <summary>
    ''' Only stores the project and shows the dialog modally, owned by controlToolWindow; all
    ''' scanning is deferred to the first Activated event. The result is whatever ShowDialog returns
    ''' when the dialog closes.
    ''' </summary>
    Public Function AddSupport(ByVal MLProject As ProjectInfoEx) As DialogResult
        mMLProject = MLProject
        ' With no image for the false state, actions that are not performed show an empty status
        ' cell.
        colActionStatus.ImageFalse = Nothing

        Return ShowDialog(controlToolWindow)
    End Function

'--------------------------------------------- CheckProject ------------------------------------------------------------------

    Private Function CheckProject(ByVal Proj As EnvDTE.Project) As Boolean
        ' Matches the project's upper-cased Kind GUID. For the six listed kinds, a project named
        ' MLRuntime in any casing (for example "mlruntime") counts as found and is stored in
        ' mMLRuntimeProject. For the container kind below it recurses, and any other kind returns
        ' False.
        Dim bFound As Boolean = False
        Select Case Proj.Kind.ToUpper
            Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}", "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}",
                    "{20D4826A-C6FA-45DB-90F4-C717570B9F32}", "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}", "{E24C65DC-7377-472B-9ABA-BC803B73C61A}"
                If String.Compare(Proj.Name, "MLRuntime", True) = 0 Then
                    mMLRuntimeProject = Proj
                    bFound = True
                End If
            ' This kind is treated as a container whose items can hold sub-projects. CheckProject
            ' and FindMlRuntimeProjectInFolder call each other, so nested containers are searched
            ' to any depth.
            Case "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}"
                bFound = FindMlRuntimeProjectInFolder(Proj)
            Case Else
                ' to be extended for other project languages
        End Select

        Return bFound
    End Function

    ''' <summary>
    ''' Walks the container's items and checks only those whose SubProject is an EnvDTE.Project. It
    ''' stops at the first match, so mMLRuntimeProject keeps that first hit.
    ''' </summary>
    Private Function FindMlRuntimeProjectInFolder(ByVal Folder As EnvDTE.Project) As Boolean
        Dim bFound As Boolean = False

        For Each SubItem As EnvDTE.ProjectItem In Folder.ProjectItems
            If Not SubItem.SubProject Is Nothing AndAlso TypeOf SubItem.SubProject Is EnvDTE.Project Then
                bFound = CheckProject(SubItem.SubProject)
                If bFound Then Exit For
            End If
        Next

        Return bFound
    End Function

    ''' <summary>
    ''' Searches every solution entry, descending into containers through CheckProject. Besides the
    ''' Boolean result, a True result has the side effect of setting mMLRuntimeProject.
    ''' </summary>
    Private Function FindMlRuntimeProject() As Boolean
        Dim bFound As Boolean = False
        Dim projCount As Integer = oDte.Solution.Projects.Count

        ' The DTE Projects collection is 1-based, hence 1 To Count; with zero projects the loop
        ' does not run and the result is False.
        For i As Integer = 1 To projCount
            If TypeOf oDte.Solution.Projects.Item(i) Is EnvDTE.Project Then
                bFound = CheckProject(oDte.Solution.Projects.Item(i))
                If bFound Then Exit For
            End If
        Next

        Return bFound
    End Function


    '-------------------------------------------------------------- InitActionList --------------------------------------------------------------------------------

    Private Sub InitActionList()
        ' Builds the action rows and presets their status from the current state of the solution,
        ' so the grid shows what is already present before the user acts.
        mActionList = New BindingList(Of clsSupportAction)

        ActionProjectMLRuntime = New clsSupportAction(ml_string(848, "Add project MLRuntime"))
        ActionReferenceMLRuntime = New clsSupportAction(ml_string(849, "Add reference to MLRuntime"))
        ' The project-level actions (MLRuntime project and reference) are listed only for managed
        ' code; unmanaged projects see only the component actions.
        If mMLProject.ManagedCode Then
            mActionList.Add(ActionProjectMLRuntime)
            mActionList.Add(ActionReferenceMLRuntime)

            ' The project action's initial state comes from a live search, which also fills
            ' mMLRuntimeProject for a later AddReferenceMlRuntime.
            ActionProjectMLRuntime.Performed = FindMlRuntimeProject()

            If ActionProjectMLRuntime.Performed Then
                ActionProjectMLRuntime.StatusText = ml_string(755, "Present")
            Else
                ActionProjectMLRuntime.StatusText = ml_string(780, "Not present")
            End If

            ' The reference check covers only five kinds. For any other kind, the reference action
            ' stays listed with its default Performed value and no status text.
            Select Case mMLProject.Project.Kind.ToUpper
                Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}", "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}",
                        "{20D4826A-C6FA-45DB-90F4-C717570B9F32}", "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"

                    ' When VSProject is Nothing, no reference can be found and the status reads
                    ' Not present.
                    If Not mMLProject.VSProject Is Nothing Then
                        For Each VsRef As VSLangProj.Reference In mMLProject.VSProject.References
                            If String.Compare(VsRef.Name, "MLRuntime", True) = 0 Then
                                ActionReferenceMLRuntime.Performed = True
                                Exit For
                            End If
                        Next
                    End If

                    If ActionReferenceMLRuntime.Performed Then
                        ActionReferenceMLRuntime.StatusText = ml_string(755, "Present")
                    Else
                        ActionReferenceMLRuntime.StatusText = ml_string(780, "Not present")
                    End If
                Case Else
                    ' to be extended for other project languages
            End Select
        End If

        ' The component actions are listed only when InitComponentList found at least one
        ' component, which is why Activated awaits that scan before calling this method.
        ActionMlUpdateControls = New clsSupportAction(ml_string(835, "Add ml_UpdateControls()"))
        ActionLanguageChangedHandler = New clsSupportAction(ml_string(850, "Register handlers for LanguageChanged event"))
        ActionRemoveHandler = New clsSupportAction(ml_string(1114, "Remove handlers for LanguageChanged event"))
        If mComponentList.Count > 0 Then
            mActionList.Add(ActionMlUpdateControls)
            mActionList.Add(ActionLanguageChangedHandler)
            mActionList.Add(ActionRemoveHandler)

            ' For unmanaged code both handler actions stay listed and selectable; only their
            ' status text warns that they are not implemented.
            If Not mMLProject.ManagedCode Then
                ActionLanguageChangedHandler.StatusText = ml_string(1396, "Not (yet) implemented for unmanaged C++")
            End If
            If Not mMLProject.ManagedCode Then
                ActionRemoveHandler.StatusText = ml_string(1396, "Not (yet) implemented for unmanaged C++")
            End If
        End If

        ' Rebinding the source to the freshly built list replaces any earlier rows.
        bsClsSupportAction.DataSource = mActionList
        dgvActions.Refresh()
    End Sub

    ''' <summary>
    ''' Check for already existing MLRuntime project in solution
    ''' If not already there, add MLRuntime project from template
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddProjectMlRuntime()
        ' The template path stays Nothing until one of the Select branches assigns it; every
        ' branch assigns a value, so the Length test below never sees Nothing.
        Dim TemplateFilePath As String = Nothing

        Dim MLRuntimeTemplateFiles As New MultiLangServices.TemplateFiles

        ' Returns early when the project is already in the solution; the search also stores the
        ' found project in mMLRuntimeProject.
        If FindMlRuntimeProject() Then
            ActionProjectMLRuntime.Performed = True
            ActionProjectMLRuntime.StatusText = ml_string(845, "Already present")
            Return
        End If

        ' The template depends on the WindowsStoreApp flag and the project kind. The first two
        ' kinds pick the VB template, and the next three pick the CS template. An unknown kind
        ' yields "", which skips the whole add and leaves the status empty.
        If mMLProject.WindowsStoreApp Then
            Select Case mMLProject.Project.Kind.ToUpper
                Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}"
                    TemplateFilePath = MLRuntimeTemplateFiles.WinStore_VBMLRuntimeTemplate
                Case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}", "{20D4826A-C6FA-45DB-90F4-C717570B9F32}"
                    TemplateFilePath = MLRuntimeTemplateFiles.WinStore_CSMLRuntimeTemplate
                Case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
                    TemplateFilePath = MLRuntimeTemplateFiles.WinStore_CSMLRuntimeTemplate
                Case Else
                    ' to be extended for other project languages
                    TemplateFilePath = ""
            End Select
        Else
            Select Case mMLProject.Project.Kind.ToUpper
                Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}"
                    TemplateFilePath = MLRuntimeTemplateFiles.VBMLRuntimeTemplate
                Case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}", "{20D4826A-C6FA-45DB-90F4-C717570B9F32}"
                    TemplateFilePath = MLRuntimeTemplateFiles.CSMLRuntimeTemplate
                Case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
                    TemplateFilePath = MLRuntimeTemplateFiles.CSMLRuntimeTemplate
                Case Else
                    ' to be extended for other project languages
                    TemplateFilePath = ""
            End Select
        End If

        If TemplateFilePath.Length <> 0 Then
            Try
                ' Target layout: a MlRuntime subfolder under the project's base directory, holding
                ' a file named like the template file. For example, base directory B and template
                ' T\X.vbproj give B\MlRuntime\X.vbproj.
                Dim MlRuntimePrjInfo As New IO.DirectoryInfo(mMLProject.BaseDirectory)
                Dim MLRuntimeDirectoryPath As String = Path.Combine(MlRuntimePrjInfo.FullName, "MlRuntime")
                Dim MLRuntimeFile As String = Path.Combine(MLRuntimeDirectoryPath, Path.GetFileName(TemplateFilePath))

                Dim bUseFileSystemMethod As Boolean = False

                ' This branch only runs when the project is not in the solution. A leftover
                ' project file therefore means the folder came from an earlier run, and the folder
                ' is deleted so AddFromTemplate can recreate it.
                If File.Exists(MLRuntimeFile) Then
                    ' File already exists, the directory is deleted so that the template can be added again
                    Try
                        Dim sel As FileIO.DeleteDirectoryOption = FileIO.DeleteDirectoryOption.DeleteAllContents
                        Microsoft.VisualBasic.FileIO.FileSystem.DeleteDirectory(MLRuntimeDirectoryPath, sel)
                    Catch
                        Log($"Failed to delete directory with MLRuntimeProject: {MLRuntimeDirectoryPath}")
                        ' If deletion fails, the code falls back to copying the template files
                        ' over the existing folder and opening the existing project file.
                        bUseFileSystemMethod = True
                    End Try
                End If

                If bUseFileSystemMethod Then
                    ' Copies only the top-level files of the template's folder, overwriting files
                    ' of the same name. A file that fails to copy is logged and skipped, so the
                    ' project may open with older copies of that file.
                    For Each SourceFile As String In IO.Directory.GetFiles(IO.Directory.GetParent(TemplateFilePath).FullName)
                        Dim NewFile As String = IO.Path.GetFileName(SourceFile)
                        Dim NewDestinationFilePath As String = IO.Path.Combine(MLRuntimeDirectoryPath, NewFile)
                        Try
                            IO.File.Copy(SourceFile, NewDestinationFilePath, True)
                        Catch ex As Exception
                            Log($"Failed to copy file to: {NewDestinationFilePath}")
                        End Try
                    Next
                    ' The False argument adds the project to the open solution instead of
                    ' replacing the solution.
                    mMLRuntimeProject = oDte.Solution.AddFromFile(MLRuntimeFile, False)
                Else
                    Dim NewDir As System.IO.DirectoryInfo = MlRuntimePrjInfo.CreateSubdirectory("MlRuntime")
                    ' Creates the project from the template in the MlRuntime folder, using the
                    ' template file name, extension included, as the project name.
                    mMLRuntimeProject = oDte.Solution.AddFromTemplate(TemplateFilePath, NewDir.FullName, IO.Path.GetFileName(TemplateFilePath), False)
                End If

                ' Only reached when the add call returned without an exception; any failure in the
                ' block shows an error dialog and leaves Performed False from the reset in
                ' btAdd_Click.
                ActionProjectMLRuntime.Performed = True
                ActionProjectMLRuntime.StatusText = ml_string(846, "Added")
            Catch ex As Exception
                ErrorMessageService.ShowErrorDialog(ex, "Error adding MlRuntime project to solution")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Remove MLRuntime project link if present
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RemoveProjectMlRuntime()
        ' Every path below sets Performed True, so the action always shows as done; the status
        ' text tells removed from not present.
        Dim FoundInSolution As Boolean = False

        Dim projCount As Integer = oDte.Solution.Projects.Count

        For i As Integer = 1 To projCount
            If TypeOf oDte.Solution.Projects.Item(i) Is EnvDTE.Project Then
                Dim Prj As EnvDTE.Project = oDte.Solution.Projects.Item(i)
                If String.Compare(Prj.Name, "MLRuntime", True) = 0 Then
                    FoundInSolution = True
                    ' Exits right after removing; projCount was read before the loop, so
                    ' continuing over a shrunken collection could index past its end.
                    oDte.Solution.Remove(Prj)
                    ActionProjectMLRuntime.Performed = True
                    ActionProjectMLRuntime.StatusText = ml_string(798, "Removed")

                    Exit For
                End If
            End If
        Next

        ' The fallback relies on mMLRuntimeProject, which FindMlRuntimeProject has just set to the
        ' nested match when it returns True.
        If Not FoundInSolution AndAlso FindMlRuntimeProject() Then
            FoundInSolution = True
            oDte.Solution.Remove(mMLRuntimeProject)
            ActionProjectMLRuntime.Performed = True
            ActionProjectMLRuntime.StatusText = ml_string(798, "Removed")
        End If

        If Not FoundInSolution Then
            ActionProjectMLRuntime.Performed = True
            ActionProjectMLRuntime.StatusText = ml_string(780, "Not present")
        End If
    End Sub

    '------------------------------------------------------------------------------------ Event Handler Form --------------------------------------------------------------------------------

    Private Sub btHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btHelp.Click
        ' The help keyword comes from HelpProvider1 for this form; any failure, such as a missing
        ' help file, is shown as an error dialog instead of being raised.
        Try
            ' AddInSettings is initialised in connect class OnConnection.
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' update texts from string table
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub ml_UpdateControls()

        ' Each caption is looked up by numeric string id, with the English text as fallback. The
        ' same id is reused where texts match, such as 1133 for all three Selected headers and
        ' 1145 for both Performed headers.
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
        lblComponents.Text = ml_string(4031, "WinForms Components")
    End Sub

    ''' <summary>
    ''' The three selection buttons change the items' Selected flag directly, then call Refresh so
    ''' the grid repaints from the changed items.
    ''' </summary>
    Private Sub btAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btAll.Click
        Try
            For Each Item As clsLanguageSwitchingCompListItem In mComponentList
                Item.Selected = True
            Next
            dgvComponents.Refresh()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btNone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btNone.Click
        Try
            For Each Item As clsLanguageSwitchingCompListItem In mComponentList
                Item.Selected = False
            Next
            dgvComponents.Refresh()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btInvert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btInvert.Click
        Try
            For Each Item As clsLanguageSwitchingCompListItem In mComponentList
                ' Invert flips each item on its own, so the selected and unselected sets swap.
                Item.Selected = Not Item.Selected
            Next
            dgvComponents.Refresh()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub dgvComponents_CellToolTipTextNeeded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellToolTipTextNeededEventArgs) Handles dgvComponents.CellToolTipTextNeeded
        ' A RowIndex of -1 is the header row and is skipped. Only name cells get a tooltip: the
        ' component's internal name and class name on two lines.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = colComponentName.Index Then
            Dim CompListItem As clsLanguageSwitchingCompListItem = mComponentList.Item(e.RowIndex)
            If Not CompListItem Is Nothing Then
                Dim FormOrControl As clsFormOrControl = CompListItem.FormOrControl
                If Not FormOrControl Is Nothing Then
                    e.ToolTipText = String.Concat(FormOrControl.InternalName, ControlChars.NewLine, CompListItem.ClassName)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Init the ComponentList with the WinForms components of the project
    ''' and the status of their language switching support
    ''' </summary>
    ''' <remarks></remarks>
    Private Async Function InitComponentList() As Task
        ' Binds an empty list before scanning, so the grid is attached from the start; items are
        ' later added through the binding source, which forwards them into this list.
        mComponentList = New BindingList(Of clsLanguageSwitchingCompListItem)()
        bsClsLanguageSwitchingCompListItem.DataSource = mComponentList
        dgvComponents.AutoGenerateColumns = False
        dgvComponents.DataSource = bsClsLanguageSwitchingCompListItem
        dgvComponents.Refresh()

        Dim rUtil As New RoslynUtil
        Dim i, Max As Integer

        ' Only WinForms components that have a user code file become rows; all others are skipped
        ' without a trace.
        Max = mMLProject.FormsAndControls.Count - 1
        For i = 0 To Max

            Dim Foc As clsFormOrControl = mMLProject.FormsAndControls(i)

            If IsWinForms(Foc.UiType) AndAlso Not Foc.UserCodeFile Is Nothing Then
                Dim UserCodeFile As clsFile = Foc.UserCodeFile

                Dim VSDoc As Document = Nothing
                Dim VSProject = mMLProject.RoslynProject
                If Not VSProject Is Nothing Then
                    ' The Roslyn document is matched by a case-insensitive full path comparison.
                    ' No match sends the component down the EnvDTE code-model branch.
                    VSDoc = VSProject.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(UserCodeFile.FullPath, StringComparison.InvariantCultureIgnoreCase))
                End If

                If Not VSDoc Is Nothing Then
                    ' Roslyn
                    Dim ClassName As New Ref(Of String)(Nothing)
                    ' Returns the root node and reports the class name through the Ref. A Nothing
                    ' root means no form, control or page class was found, and the component is
                    ' left out of the list.
                    Dim rootNode As SyntaxNode = Await rUtil.FormControlPageClassAsync(UserCodeFile.RoslynLanguageName, VSDoc, ClassName, Nothing, Nothing)
                    If Not rootNode Is Nothing Then
                        Dim NewItem As New clsLanguageSwitchingCompListItem(Foc, ClassName.Value)
                        NewItem.ClassName = ClassName.Value
                        ' Each of the three checks sets a tristate status plus its text, for
                        ' example IsFalse with Missing when no ml_UpdateControls function exists
                        ' in the tree.
                        If rUtil.FindFunctionInSyntaxNode(UserCodeFile.RoslynLanguageName, rootNode, "ml_UpdateControls", Nothing) Is Nothing Then
                            NewItem.MlUpdateControlsStatus = enumTristate.IsFalse
                            NewItem.MlUpdateControlsText = ml_string(829, "Missing")
                        Else
                            NewItem.MlUpdateControlsStatus = enumTristate.IsTrue
                            NewItem.MlUpdateControlsText = ml_string(755, "Present")
                        End If

                        If rUtil.CheckForAddHandlerLanguageChanged(UserCodeFile.RoslynLanguageName, rootNode) Then
                            NewItem.AddHandlerStatus = enumTristate.IsTrue
                            NewItem.AddHandlerText = ml_string(755, "Present")
                        Else
                            NewItem.AddHandlerStatus = enumTristate.IsFalse
                            NewItem.AddHandlerText = ml_string(829, "Missing")
                        End If

                        If rUtil.CheckForRemoveHandlerLanguageChanged(UserCodeFile.RoslynLanguageName, rootNode) Then
                            NewItem.RemoveHandlerStatus = enumTristate.IsTrue
                            NewItem.RemoveHandlerText = ml_string(755, "Present")
                        Else
                            NewItem.RemoveHandlerStatus = enumTristate.IsFalse
                            NewItem.RemoveHandlerText = ml_string(829, "Missing")
                        End If

                        bsClsLanguageSwitchingCompListItem.Add(NewItem)
                    End If
                Else
                    ' Code-model branch, used when the file has no Roslyn document; the class
                    ' array is disposed at the end of this branch.
                    Dim MainClassArray As New clsClassArray(Foc.UserCodePit)
                    Dim MainClass As EnvDTE.CodeElement = MainClassArray.FormControlPageClass

                    If Not MainClass Is Nothing Then
                        Dim MainClassName As String = MainClass.Name
                        Dim StartTPoint As EnvDTE.TextPoint = Nothing
                        Dim EndTPoint As EnvDTE.TextPoint = Nothing

                        ' The main class can be a managed CodeClass or a VC code class. Its start
                        ' and end points bound the regex searches below.
                        If TypeOf MainClass Is EnvDTE.CodeClass Then
                            With DirectCast(MainClass, EnvDTE.CodeClass)
                                MainClassName = .Name
                                StartTPoint = .StartPoint
                                EndTPoint = .EndPoint
                            End With
                        ElseIf TypeOf MainClass Is Microsoft.VisualStudio.VCCodeModel.VCCodeClass Then
                            With DirectCast(MainClass, Microsoft.VisualStudio.VCCodeModel.VCCodeClass)
                                MainClassName = .Name
                                StartTPoint = .StartPoint
                                EndTPoint = .EndPoint
                            End With
                        End If

                        ' The row's component name uses the short class name, while ClassName
                        ' holds the fully qualified name.
                        Dim NewItem As New clsLanguageSwitchingCompListItem(Foc, MainClassName) With {.ClassName = MainClass.FullName}

                        If FindMemberFunction(MainClass, "ml_UpdateControls") Is Nothing Then
                            NewItem.MlUpdateControlsStatus = enumTristate.IsFalse
                            NewItem.MlUpdateControlsText = ml_string(829, "Missing")
                        Else
                            NewItem.MlUpdateControlsStatus = enumTristate.IsTrue
                            NewItem.MlUpdateControlsText = ml_string(755, "Present")
                        End If

                        ' The search starts at the class start, and FindPattern writes the match
                        ' end into EEnd. For example, VB "AddHandler
                        ' MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls"
                        ' matches, as does C# "LanguageChanged += new
                        ' ...LanguageChangedDelegate(...)". For any other language bFound stays
                        ' False, giving Missing.
                        Dim ep As EnvDTE.EditPoint = StartTPoint.CreateEditPoint
                        Dim EEnd As EnvDTE.EditPoint = Nothing
                        Dim bFound As Boolean

                        Select Case mMLProject.ProgrammingLanguage
                            Case enumProgrammingLanguage.clVisualBasic
                                bFound = ep.FindPattern("AddHandler.*LanguageChanged", EnvDTE.vsFindOptions.vsFindOptionsRegularExpression, EEnd)
                            Case enumProgrammingLanguage.clCSharp
                                bFound = ep.FindPattern("LanguageChanged.*\+=.*LanguageChangedDelegate", EnvDTE.vsFindOptions.vsFindOptionsRegularExpression, EEnd)
                            Case enumProgrammingLanguage.clCpp
                                bFound = ep.FindPattern("LanguageChanged.*\+=.*LanguageChangedDelegate", EnvDTE.vsFindOptions.vsFindOptionsRegularExpression, EEnd)
                        End Select
                        ' A match only counts if it ends before the class end, so a handler in a
                        ' later class of the same file is not credited to this one.
                        If bFound AndAlso EEnd.LessThan(EndTPoint) Then
                            NewItem.AddHandlerStatus = enumTristate.IsTrue
                            NewItem.AddHandlerText = ml_string(755, "Present")
                        Else
                            NewItem.AddHandlerStatus = enumTristate.IsFalse
                            NewItem.AddHandlerText = ml_string(829, "Missing")
                        End If

                        ' Starts a new edit point at the class start, so the RemoveHandler search
                        ' does not depend on where the first search left ep.
                        ep = StartTPoint.CreateEditPoint
                        Select Case mMLProject.ProgrammingLanguage
                            Case enumProgrammingLanguage.clVisualBasic
                                bFound = ep.FindPattern("RemoveHandler.*LanguageChanged", EnvDTE.vsFindOptions.vsFindOptionsRegularExpression, EEnd)
                            Case enumProgrammingLanguage.clCSharp
                                bFound = ep.FindPattern("LanguageChanged.*-=.*LanguageChangedDelegate", EnvDTE.vsFindOptions.vsFindOptionsRegularExpression, EEnd)
                            Case enumProgrammingLanguage.clCpp
                                bFound = ep.FindPattern("LanguageChanged.*-=.*LanguageChangedDelegate", EnvDTE.vsFindOptions.vsFindOptionsRegularExpression, EEnd)
                        End Select

                        If bFound AndAlso EEnd.LessThan(EndTPoint) Then
                            NewItem.RemoveHandlerStatus = enumTristate.IsTrue
                            NewItem.RemoveHandlerText = ml_string(755, "Present")
                        Else
                            NewItem.RemoveHandlerStatus = enumTristate.IsFalse
                            NewItem.RemoveHandlerText = ml_string(829, "Missing")
                        End If

                        bsClsLanguageSwitchingCompListItem.Add(NewItem)
                    End If

                    MainClassArray.Dispose()
                End If
            End If
        Next

        ' Sorts the rows by component name into a new list and rebinds it. From here on, list
        ' index and grid row stay aligned for the per-row InvalidateCell calls.
        mComponentList = New BindingList(Of clsLanguageSwitchingCompListItem)(mComponentList.OrderBy(Function(x) x.ComponentName).ToList())
        bsClsLanguageSwitchingCompListItem.DataSource = mComponentList
        dgvComponents.Refresh()
    End Function

    ''' <summary>
    ''' Add and initialise support for language switching.
    ''' </summary> 
    Private Async Sub btAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAdd.Click

        ' The steps run in order: reset the statuses, then the project action, then the reference
        ' action, then the per-component edits. The reference step needs the MLRuntime project
        ' that the project step may have just added.
        Cursor = Cursors.WaitCursor
        Try
            ' Resets every action, selected or not, so only those run in this click end up showing
            ' a status.
            For Each Action As clsSupportAction In mActionList
                Action.Performed = False
                Action.StatusText = ""
            Next
            dgvActions.InvalidateColumn(colActionStatus.Index)
            dgvActions.Refresh()

            ' Clears the status of the selected components only; unselected rows keep the result
            ' of the scan or of earlier clicks.
            For Each item As clsLanguageSwitchingCompListItem In mComponentList
                If item.Selected Then
                    item.MlUpdateControlsStatus = enumTristate.Undefined
                    item.AddHandlerStatus = enumTristate.Undefined
                    item.RemoveHandlerStatus = enumTristate.Undefined
                    item.MlUpdateControlsText = ""
                    item.AddHandlerText = ""
                    item.RemoveHandlerText = ""
                End If
            Next
            dgvComponents.Refresh()

            '------------- if action ProjectMLRuntime -------
            If ActionProjectMLRuntime.Selected Then
                AddProjectMlRuntime()
            End If
            If ActionReferenceMLRuntime.Selected Then
                Await AddReferenceMlRuntime()
            End If

            Dim rUtil As New RoslynUtil

            Dim Max = mComponentList.Count - 1
            For i = 0 To Max
                Dim item As clsLanguageSwitchingCompListItem = mComponentList(i)
                ' A component is edited only when it is selected and at least one of the three
                ' component actions is selected.
                If item.Selected AndAlso (ActionMlUpdateControls.Selected OrElse ActionLanguageChangedHandler.Selected OrElse ActionRemoveHandler.Selected) Then
                    Dim Foc As clsFormOrControl = item.FormOrControl
                    Dim UserCodePit As EnvDTE.ProjectItem = Foc.UserCodePit
                    Dim UserCodeFile As clsFile = Foc.UserCodeFile
                    Dim FromTo As enumFormOrControl
                    Dim bWpf As Boolean = IsWPF(Foc.UiType)

                    ' WPF components get no code edits; each selected action is reported as
                    ' successful with the text Not required.
                    If bWpf Then
                        ' mark all as successful
                        If ActionMlUpdateControls.Selected Then
                            item.MlUpdateControlsStatus = enumTristate.IsTrue
                            item.MlUpdateControlsText = ml_string(3962, "Not required")
                            dgvComponents.InvalidateCell(colComponentMlUpdateControls.Index, i)
                        End If
                        If ActionLanguageChangedHandler.Selected Then
                            item.AddHandlerStatus = enumTristate.IsTrue
                            item.AddHandlerText = ml_string(3962, "Not required")
                            dgvComponents.InvalidateCell(colComponentAddHandlerStatement.Index, i)
                        End If
                        If ActionRemoveHandler.Selected Then
                            item.RemoveHandlerStatus = enumTristate.IsTrue
                            item.RemoveHandlerText = ml_string(3962, "Not required")
                            dgvComponents.InvalidateCell(colComponentRemoveHandlerStatement.Index, i)
                        End If
                        Continue For
                    End If

                    ' Roslyn branch: all edits for this file are collected in one DocumentEditor
                    ' and applied to the workspace once.
                    Dim VSDoc As Document = Nothing
                    Dim VSProject = mMLProject.RoslynProject
                    If Not VSProject Is Nothing Then
                        VSDoc = VSProject.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(UserCodeFile.FullPath, StringComparison.InvariantCultureIgnoreCase))
                    End If

                    If Not VSDoc Is Nothing Then
                        Dim mainClassName As New Ref(Of String)(Nothing)
                        Dim rootNodeModified As Boolean = False

                        Dim bFormControlPageClassFound As New Ref(Of Boolean)(False)
                        Dim FormTopControl As New Ref(Of enumFormOrControl)(enumFormOrControl.NoneOfThem)
                        Dim rootNode As SyntaxNode
                        Dim VSSyntaxEditor As Microsoft.CodeAnalysis.Editing.DocumentEditor = Await DocumentEditor.CreateAsync(VSDoc)

                        ' The root node and class name found here are passed to every helper
                        ' below, so all three edits target the same class.
                        rootNode = Await rUtil.FormControlPageClassAsync(UserCodeFile.RoslynLanguageName, VSDoc, mainClassName, Nothing, Nothing)
                        If ActionMlUpdateControls.Selected Then
                            Await AddMlUpdateControlsWithRoslyn(VSSyntaxEditor, rootNode, Foc)
                            item.MlUpdateControlsText = ml_string(839, "Updated")
                            item.MlUpdateControlsStatus = enumTristate.IsTrue
                            dgvComponents.InvalidateCell(colComponentMlUpdateControls.Index, i)
                            rootNodeModified = True
                        End If
                        If ActionLanguageChangedHandler.Selected Then
                            ' The helper reports through bFormControlPageClassFound whether it
                            ' found the class. Only then does the file count as modified for the
                            ' apply step.
                            Await AddAddHandlerStatementUsingRoslyn(VSSyntaxEditor, rootNode, mainClassName.Value, UserCodeFile, item, bFormControlPageClassFound)
                            dgvComponents.InvalidateCell(colComponentAddHandlerStatement.Index, i)
                            rootNodeModified = rootNodeModified Or bFormControlPageClassFound.Value
                        End If
                        If ActionRemoveHandler.Selected Then
                            ' FormTopControl is passed as NoneOfThem, since nothing in this method
                            ' changes its value after it is created.
                            Await AddRemoveHandlerStatementUsingRoslyn(VSSyntaxEditor, rootNode, mainClassName.Value, UserCodeFile, item, FormTopControl.Value, bFormControlPageClassFound)
                            dgvComponents.InvalidateCell(colComponentRemoveHandlerStatement.Index, i)
                            rootNodeModified = rootNodeModified Or bFormControlPageClassFound.Value
                        End If
                        ' Applies the edits: the editor's changed root is formatted only where
                        ' nodes carry Formatter.Annotation, placed into a new document and pushed
                        ' to the workspace.
                        If rootNodeModified Then
                            rootNode = VSSyntaxEditor.GetChangedRoot
                            rootNode = Formatter.Format(rootNode, Formatter.Annotation, GlobalService.VSWorkspace)
                            VSDoc = VSDoc.WithSyntaxRoot(rootNode)
                            Dim Result = Await GlobalService.TryApplyChangesAsync(VSDoc)
                        End If

                        ' The import check runs after the edited root has been applied.
                        If ActionMlUpdateControls.Selected Then
                            ' Add Import if required.
                            Await CheckForUsingMultiLangUsingRoslyn(Foc)
                        End If

                        Continue For
                    End If

                    ' Code-model branch, editing through a text view wrapper. Each action opens
                    ' its own class array, which is disposed before the next action starts.
                    Using tw As New TextViewWrapper(UserCodePit, False)
                        Dim MainClass As EnvDTE.CodeElement = Nothing

                        If ActionMlUpdateControls.Selected Then
                            Using MainClassArray As New clsClassArray(UserCodePit)
                                MainClass = MainClassArray.FormControlPageClass
                                Await AddMlUpdateControlsProjectItemExAsync(tw, Foc, MainClass)
                                item.MlUpdateControlsStatus = enumTristate.IsTrue
                                item.MlUpdateControlsText = ml_string(839, "Updated")
                                dgvComponents.InvalidateCell(colComponentMlUpdateControls.Index, i)
                            End Using
                        End If

                        If ActionLanguageChangedHandler.Selected Then
                            Using MainClassArray As New clsClassArray(UserCodePit)
                                MainClass = MainClassArray.FormControlPageClass
                                Await AddAddHandlerStatementProjectItemAsync(mMLProject, tw, UserCodePit, MainClass, item, bWpf)
                                dgvComponents.InvalidateCell(colComponentAddHandlerStatement.Index, i)
                            End Using
                        End If

                        If ActionRemoveHandler.Selected Then
                            Using MainClassArray As New clsClassArray(UserCodePit)
                                ' This overload also receives FromTo, which is then passed to the
                                ' remove-handler helper.
                                MainClass = MainClassArray.FormControlPageClass(FromTo)
                                Await AddRemoveHandlerStatementProjectItemAsync(mMLProject, tw, UserCodePit, MainClass, item, FromTo)
                                dgvComponents.InvalidateCell(colComponentRemoveHandlerStatement.Index, i)
                            End Using
                        End If

                        ' Saves once, after all selected edits for this file are done.
                        tw.SaveConditional()
                    End Using
                End If
            Next


            ' Actions are marked performed when selected, even if no component was edited or
            ' individual edits found nothing.
            If ActionMlUpdateControls.Selected Then
                ActionMlUpdateControls.Performed = True
            End If
            If ActionLanguageChangedHandler.Selected Then
                ActionLanguageChangedHandler.Performed = True
            End If
            If ActionRemoveHandler.Selected Then
                ActionRemoveHandler.Performed = True
            End If

            ' The project is flagged as switching-enabled only when no exception occurred in the
            ' earlier steps.
            mMLProject.RuntimeSwitching = True

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors btAdd_Click, but removes code instead of adding it; WPF components get no special
    ''' case here.
    ''' </summary>
    Private Async Sub btRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRemove.Click
        Cursor = Cursors.WaitCursor
        Try
            For Each Action As clsSupportAction In mActionList
                Action.Performed = False
                Action.StatusText = ""
            Next
            dgvActions.InvalidateColumn(colActionStatus.Index)
            dgvActions.Refresh()

            For Each item As clsLanguageSwitchingCompListItem In mComponentList
                If item.Selected Then
                    item.MlUpdateControlsStatus = enumTristate.Undefined
                    item.AddHandlerStatus = enumTristate.Undefined
                    item.RemoveHandlerStatus = enumTristate.Undefined
                    item.MlUpdateControlsText = ""
                    item.AddHandlerText = ""
                    item.RemoveHandlerText = ""
                End If
            Next
            dgvComponents.Refresh()

            '------------- if action ProjectMLRuntime -------
            If ActionProjectMLRuntime.Selected Then
                ' RemoveProjectMlRuntime searches the top-level solution entries first, then
                ' uses FindMlRuntimeProject, which also descends into folder entries.
                RemoveProjectMlRuntime()
            End If
            If ActionReferenceMLRuntime.Selected Then
                Await RemoveReferenceMlRuntime()
            End If

            Dim rUtil As New RoslynUtil

            Dim Max = mComponentList.Count - 1
            For i = 0 To Max
                Dim item As clsLanguageSwitchingCompListItem = mComponentList(i)
                If item.Selected AndAlso (ActionMlUpdateControls.Selected OrElse ActionLanguageChangedHandler.Selected OrElse ActionRemoveHandler.Selected) Then
                    Dim Foc As clsFormOrControl = item.FormOrControl
                    Dim UserCodePit As EnvDTE.ProjectItem = Foc.UserCodePit
                    Dim UserCodeFile As clsFile = Foc.UserCodeFile

                    Dim bWpf As Boolean = IsWPF(Foc.UiType)
                    ' The lookups below use the language name of RemoveIn.MainFile, while the
                    ' class search uses the user code file's language.
                    Dim RemoveIn As clsFormOrControl = item.FormOrControl

                    Dim VSDoc As Document = Nothing
                    Dim VSProject = mMLProject.RoslynProject
                    If Not VSProject Is Nothing Then
                        VSDoc = VSProject.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(UserCodeFile.FullPath, StringComparison.InvariantCultureIgnoreCase))
                    End If

                    If Not VSDoc Is Nothing Then

                        Dim mainClassName As New Ref(Of String)(Nothing)
                        Dim rootNodeModified As Boolean = False

                        Dim rootNode As SyntaxNode
                        Dim VSSyntaxEditor As Microsoft.CodeAnalysis.Editing.DocumentEditor = Await DocumentEditor.CreateAsync(VSDoc)

                        rootNode = Await rUtil.FormControlPageClassAsync(UserCodeFile.RoslynLanguageName, VSDoc, mainClassName, Nothing, Nothing)
                        If ActionMlUpdateControls.Selected Then
                            ' When the method exists, its node is removed; either way the status
                            ' becomes IsFalse, and only the text shows whether anything was
                            ' removed.
                            Dim MlUpdateControlsNode As SyntaxNode = rUtil.FindFunctionInSyntaxNode(RemoveIn.MainFile.RoslynLanguageName, rootNode, "ml_UpdateControls", Nothing)
                            If MlUpdateControlsNode Is Nothing Then
                                item.MlUpdateControlsText = ml_string(829, "Missing")
                                item.MlUpdateControlsStatus = enumTristate.IsFalse
                            Else
                                VSSyntaxEditor.RemoveNode(MlUpdateControlsNode)
                                rootNodeModified = True
                                item.MlUpdateControlsText = ml_string(798, "Removed")
                                item.MlUpdateControlsStatus = enumTristate.IsFalse
                            End If
                            dgvComponents.InvalidateCell(colComponentMlUpdateControls.Index, i)
                        End If
                        If ActionLanguageChangedHandler.Selected Then
                            Dim AddHandlerStatementNode As SyntaxNode = rUtil.FindAddHandlerLanguageChanged(RemoveIn.MainFile.RoslynLanguageName, rootNode)
                            If AddHandlerStatementNode Is Nothing Then
                                item.AddHandlerText = ml_string(829, "Missing")
                                item.AddHandlerStatus = enumTristate.IsFalse
                            Else
                                VSSyntaxEditor.RemoveNode(AddHandlerStatementNode)
                                rootNodeModified = True
                                item.AddHandlerText = ml_string(798, "Removed")
                                item.AddHandlerStatus = enumTristate.IsFalse
                            End If
                            dgvComponents.InvalidateCell(colComponentAddHandlerStatement.Index, i)
                        End If
                        If ActionRemoveHandler.Selected Then
                            Dim RemoveHandlerStatementNode As SyntaxNode = rUtil.FindRemoveHandlerLanguageChanged(RemoveIn.MainFile.RoslynLanguageName, rootNode)
                            If RemoveHandlerStatementNode Is Nothing Then
                                item.RemoveHandlerText = ml_string(829, "Missing")
                                item.RemoveHandlerStatus = enumTristate.IsFalse
                            Else
                                VSSyntaxEditor.RemoveNode(RemoveHandlerStatementNode)
                                rootNodeModified = True
                                item.RemoveHandlerText = ml_string(798, "Removed")
                                item.RemoveHandlerStatus = enumTristate.IsFalse
                            End If
                            dgvComponents.InvalidateCell(colComponentRemoveHandlerStatement.Index, i)
                        End If

                        ' Same apply sequence as in btAdd_Click: changed root, annotation-based
                        ' formatting, new document root, workspace update.
                        If rootNodeModified Then
                            rootNode = VSSyntaxEditor.GetChangedRoot
                            rootNode = Formatter.Format(rootNode, Formatter.Annotation, GlobalService.VSWorkspace)
                            VSDoc = VSDoc.WithSyntaxRoot(rootNode)
                            Dim Result As Boolean = Await GlobalService.TryApplyChangesAsync(VSDoc)
                        End If

                        Continue For
                    End If

                    Using tw As New TextViewWrapper(UserCodePit, False)
                        Dim MainClass As EnvDTE.CodeElement = Nothing

                        ' Unlike the add path, one class array serves all three removals.
                        Using MainClassArray As New clsClassArray(UserCodePit)
                            MainClass = MainClassArray.FormControlPageClass

                            If ActionMlUpdateControls.Selected Then
                                Await RemoveMlUpdateControlsProjectItemAsync(tw, MainClass, item)
                                dgvComponents.InvalidateCell(colComponentMlUpdateControls.Index, i)
                            End If
                            If ActionLanguageChangedHandler.Selected Then
                                Await RemoveAddHandlerStatementProjectItemAsync(mMLProject, tw, MainClass, item)
                                dgvComponents.InvalidateCell(colComponentAddHandlerStatement.Index, i)
                            End If
                            If ActionRemoveHandler.Selected Then
                                Await RemoveRemoveHandlerStatementProjectItemAsync(mMLProject, tw, MainClass, item)
                                dgvComponents.InvalidateCell(colComponentRemoveHandlerStatement.Index, i)
                            End If
                        End Using

                        tw.SaveConditional()
                    End Using
                End If
            Next


            If ActionMlUpdateControls.Selected Then
                ActionMlUpdateControls.Performed = True
            End If
            If ActionLanguageChangedHandler.Selected Then
                ActionLanguageChangedHandler.Performed = True
            End If
            If ActionRemoveHandler.Selected Then
                ActionRemoveHandler.Performed = True
            End If

            ' Clears the flag once the removals have run without an exception.
            mMLProject.RuntimeSwitching = False

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Check for already existing MLRuntime reference in project
    ''' If not already there, add reference to the MLRuntime project
    ''' </summary>
    ''' <remarks></remarks>
    Private Async Function AddReferenceMlRuntime() As Task
        ' Only the five listed kinds are handled; any other kind returns without changing the
        ' status.
        Select Case mMLProject.Project.Kind.ToUpper
            Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}", "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}",
                        "{20D4826A-C6FA-45DB-90F4-C717570B9F32}", "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"

                Dim FoundInSolution As Boolean = False

                If Not mMLProject.VSProject Is Nothing Then
                    For Each VsRef As VSLangProj.Reference In mMLProject.VSProject.References
                        If String.Compare(VsRef.Name, "MLRuntime", True) = 0 Then
                            FoundInSolution = True
                            Exit For
                        End If
                    Next
                End If

                ' An existing MLRuntime reference ends the method early, without touching the
                ' select-language form or the language extension.
                If FoundInSolution Then
                    ActionReferenceMLRuntime.Performed = True
                    ActionReferenceMLRuntime.StatusText = ml_string(845, "Already present")
                    Return
                End If

                ' When no MLRuntime project is known, either from InitActionList's search or from
                ' AddProjectMlRuntime in the same click, nothing is added and the status stays
                ' empty.
                If Not mMLRuntimeProject Is Nothing Then

                    mMLProject.VSProject.References.AddProject(mMLRuntimeProject)
                    ' After the reference is added, the conditions in the select-language form and
                    ' the language extension are updated to match.
                    Await UpdateConditionInSelectLanguageFormAsync(mMLProject)
                    Await UpdateConditionInLangExtensionAsync(mMLProject)

                    ActionReferenceMLRuntime.Performed = True
                    ActionReferenceMLRuntime.StatusText = ml_string(846, "Added")

                End If

            Case Else
                ' to be extended for other project languages
        End Select
    End Function

    ''' <summary>
    ''' Check for MLRuntime reference in project
    ''' remove reference if present
    ''' </summary>
    ''' <remarks></remarks>
    Private Async Function RemoveReferenceMlRuntime() As Task
        ' Removes the first reference named MLRuntime in any casing. The status reports Removed
        ' and the conditions are updated even when no such reference existed.
        Select Case mMLProject.Project.Kind.ToUpper
            Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}", "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}",
                        "{20D4826A-C6FA-45DB-90F4-C717570B9F32}", "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"

                If Not mMLProject.VSProject Is Nothing Then
                    For Each VsRef As VSLangProj.Reference In mMLProject.VSProject.References
                        If String.Compare(VsRef.Name, "MLRuntime", True) = 0 Then
                            VsRef.Remove()
                            Exit For
                        End If
                    Next
                End If

                Await UpdateConditionInSelectLanguageFormAsync(mMLProject)
                Await UpdateConditionInLangExtensionAsync(mMLProject)

                ActionReferenceMLRuntime.Performed = True
                ActionReferenceMLRuntime.StatusText = ml_string(798, "Removed")

            Case Else
                ' to be extended for other project languages
        End Select
    End Function

    ''' <summary>
    ''' Init runtime language switching dialog
    ''' </summary>
    Private Async Sub frmLanguageSwitching_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            If Not mActivated Then 'this event only first time after DLG was opened
                Me.mActivated = True

                ' Refresh paints the dialog before the possibly long scan. The scan must finish
                ' before InitActionList, which chooses its rows by the component count.
                Refresh()
                Await InitComponentList()
                InitActionList()
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

End Class
