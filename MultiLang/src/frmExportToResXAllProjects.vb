' Shows a dialog for choosing which designer components in all active projects, and which active
' languages, to export to ResX files, plus two export options. ExportResx fills the language grid
' and the project/component tree, shows the form modally, and then writes the chosen languages and
' the two option states into its Ref parameters. Selection state lives on the MyCultureInfo and
' clsFormOrControl objects themselves. mCompCount and mLangCount cache how many are selected and
' decide whether btExport is enabled. The constructor subscribes ml_UpdateControls to
' LanguageChanged, and the Disposed handler removes that subscription.
Imports EnvDTE80
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangServices
Imports TreeGridViewVirtual


Partial Friend Class frmExportToResXAllProjects


    ''' <summary>
    ''' Tells clsComponentNode whether its associated object should be read as a ProjectInfoEx or a
    ''' clsFormOrControl.
    ''' </summary>
    Private Enum ComponentNodeType
        Project
        Component
    End Enum

    ''' <summary>
    ''' Assigned to component nodes' ImageIndex to show their check state; Checked is 0 and
    ''' Unchecked is 1.
    ''' </summary>
    Private Enum ImageIndex
        Checked
        Unchecked
    End Enum

    ''' <summary>
    ''' Compared directly with e.ColumnIndex in tgvProjects_CellValueNeeded, so Name (0) and
    ''' ProjectType (1) must match the column order of tgvProjects.
    ''' </summary>
    Private Enum ComponentColumns
        Name
        ProjectType
    End Enum

    ''' <summary>
    ''' Number of selected components across all projects. CountComponentsAndEnableExport recomputes
    ''' it in full, while the image click handler only adjusts it by one.
    ''' </summary>
    Private mCompCount As Integer
    ''' <summary>
    ''' Number of selected active languages; set to the full count in ExportResx and recomputed by
    ''' CountLanguagesAndEnableExport.
    ''' </summary>
    Private mLangCount As Integer

    Private Sub btLangAll_Click(sender As Object, e As EventArgs) Handles btLangAll.Click
        SelectDeselectAllLanguages(True)
    End Sub


    Private Sub btLangNone_Click(sender As Object, e As EventArgs) Handles btLangNone.Click
        SelectDeselectAllLanguages(False)
    End Sub


    ''' <summary>
    ''' Selected is changed on the bound objects rather than through the grid, so the grid is
    ''' refreshed before the count is recomputed.
    ''' </summary>
    Private Sub btLangInvert_Click(sender As Object, e As EventArgs) Handles btLangInvert.Click
        Try

            For Each language As MyCultureInfo In ActiveLanguages
                language.Selected = Not language.Selected
            Next

            dgvLanguages.Refresh()
            CountLanguagesAndEnableExport()

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btHelp_Click(sender As Object, e As EventArgs) Handles btHelp.Click
        Try

            ' The help keyword assigned to this form on HelpProvider1 selects the topic within the
            ' add-in help file.
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Sets every caption from the string table by id, falling back to the given text. It runs once
    ''' from New and again on each LanguageChanged event. Ids 123, 124 and 125 are shared by the
    ''' component and language All/None/Invert buttons.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Text = MLString.ml_string(1873, "Export to ResX files - all projects")

        btCancel.Text = MLString.ml_string(43, "Cancel")
        btCompAll.Text = MLString.ml_string(123, "All")
        btCompInvert.Text = MLString.ml_string(125, "Invert")
        btCompNone.Text = MLString.ml_string(124, "None")
        btExport.Text = MLString.ml_string(108, "Export")
        btHelp.Text = MLString.ml_string(44, "Help")
        btLangAll.Text = MLString.ml_string(123, "All")
        btLangInvert.Text = MLString.ml_string(125, "Invert")
        btLangNone.Text = MLString.ml_string(124, "None")
        cbCleanStringResources.Text = MLString.ml_string(1041, "Clean up string resources")
        ToolTip1.SetToolTip(cbCleanStringResources, MLString.ml_string(1043, "Removes all existing resource strings before exporting"))
        cbScanResourceNames.Text = MLString.ml_string(914, "Determine resource names")
        ToolTip1.SetToolTip(cbScanResourceNames, MLString.ml_string(1042, "Perform an extra step to determine the names of the"))
        colComponentName2.HeaderText = MLString.ml_string(438, "Components")
        colProjectType.HeaderText = MLString.ml_string(1874, "Project Type")
        colVisibleName.HeaderText = MLString.ml_string(396, "Language")
        DataGridViewTextBoxColumn1.HeaderText = MLString.ml_string(396, "Language")
        DataGridViewTextBoxColumn2.HeaderText = MLString.ml_string(396, "Language")
        groupComponents.Text = MLString.ml_string(498, "Select Components")
        groupLanguages.Text = MLString.ml_string(115, "Select Languages")
        Label1.Text = MLString.ml_string(121, "Export to ResX files")
    End Sub

    Private Sub cbScanResourceNames_CheckedChanged(sender As Object, e As EventArgs) Handles cbScanResourceNames.CheckedChanged

    End Sub


    ''' <summary>
    ''' Recounts the selected languages from ActiveLanguages rather than trusting mLangCount, then
    ''' reapplies the export-button rule.
    ''' </summary>
    Private Sub CountLanguagesAndEnableExport()

        mLangCount = 0
        For Each Lang As MyCultureInfo In ActiveLanguages
            If Lang.Selected Then
                mLangCount += 1
            End If
        Next

        ' Export is enabled when the sum of selected components and languages is above zero. For
        ' example, 0 components and 2 languages gives 2, so the button is enabled.
        btExport.Enabled = (mCompCount + mLangCount > 0)

    End Sub


    ''' <summary>
    ''' Sets every active language to the same state; used by the All (True) and None (False)
    ''' buttons.
    ''' </summary>
    Private Sub SelectDeselectAllLanguages(Value As Boolean)

        Try

            For Each ProjectLanguage As MyCultureInfo In ActiveLanguages
                ProjectLanguage.Selected = Value
            Next

            dgvLanguages.Refresh()
            CountLanguagesAndEnableExport()

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try


    End Sub


    ''' <summary>
    ''' Sums each project's WithDesignerSelectedCount, so only components that have a designer are
    ''' counted, matching the nodes built in ExportResx.
    ''' </summary>
    Private Sub CountComponentsAndEnableExport()

        mCompCount = 0
        For Each Project As ProjectInfoEx In ActiveProjects
            mCompCount += Project.FormsAndControls.WithDesignerSelectedCount
        Next

        btExport.Enabled = (mCompCount + mLangCount > 0)

    End Sub


    ''' <summary>
    ''' A tree-grid row for either a project or one of its components. The virtual grid pulls its
    ''' display text from Name and ProjectType through CellValueNeeded.
    ''' </summary>
    Private Class clsComponentNode
        Inherits TreeGridNode


        Friend mNodeType As ComponentNodeType
        Friend mAssociatedObject As Object


        Public Sub New(NodeType As ComponentNodeType, AssociatedObject As Object)
            mNodeType = NodeType
            mAssociatedObject = AssociatedObject
        End Sub


        ''' <summary>
        ''' If the associated object is missing or of the wrong type, this falls back to localized
        ''' text. For example, a Project node holding Nothing shows "No Project".
        ''' </summary>
        Public ReadOnly Property Name As String
            Get
                Select Case mNodeType
                    Case ComponentNodeType.Project
                        Dim mProject = TryCast(mAssociatedObject, ProjectInfoEx)
                        If mProject IsNot Nothing Then
                            Return mProject.ProjectName
                        Else
                            Return MLString.ml_string(3668, "No Project")
                        End If
                    Case ComponentNodeType.Component
                        Dim mComponent = TryCast(mAssociatedObject, clsFormOrControl)
                        If mComponent IsNot Nothing Then
                            Return mComponent.InternalName
                        Else
                            Return MLString.ml_string(3669, "No Component")
                        End If
                    Case Else
                        Return "Invalid node type"
                End Select
            End Get
        End Property


        ''' <summary>
        ''' Only project rows have a project type; component rows get an empty string.
        ''' </summary>
        Public ReadOnly Property ProjectType As String
            Get
                Select Case mNodeType
                    Case ComponentNodeType.Project
                        Dim mProject = TryCast(mAssociatedObject, ProjectInfoEx)
                        If mProject IsNot Nothing Then Return mProject.ProjectType
                        Return MLString.ml_string(3668, "No Project")
                    Case Else
                        Return ""
                End Select
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The steps must run in this order: language grid, tree nodes, component count, modal display,
    ''' then read-back. The Ref parameters are outputs that are filled after the dialog closes,
    ''' whichever button closed it.
    ''' </summary>
    Public Async Function ExportResx(SelectedLanguages As Ref(Of MyCultureInfoCollection), ScanResourceNames As Ref(Of Boolean), CleanUpResourceStrings As Ref(Of Boolean)) As Task(Of DialogResult)

        dgvLanguages.DefaultCellStyle.Font = New Font("Arial", 10, FontStyle.Regular)
        tgvProjects.DefaultCellStyle.Font = New Font("Arial", 10, FontStyle.Regular)

        ' Starts unchecked and is turned on below if any project uses Infragistics or Telerik.
        cbScanResourceNames.Checked = False
        ' Every language starts selected, which is why mLangCount can be set straight to
        ' ActiveLanguages.Count.
        For Each language As MyCultureInfo In ActiveLanguages
            language.Selected = True
        Next
        ActiveLanguages.Sort()
        dgvLanguages.AutoGenerateColumns = False

        dgvLanguages.DataSource = ActiveLanguages
        mLangCount = ActiveLanguages.Count

        ' Renumbering is suspended during the bulk add and resumed on the main thread after the
        ' loop.
        tgvProjects.SuspendRenumbering()
        For Each Project In ActiveProjects

            ' Selections are restored before the component nodes are built, so each node's image
            ' reflects the restored Selected value.
            ProjectInfoExtensions.RestoreSelectedComponents(Project)

            If Project.UsesInfragistics Then cbScanResourceNames.Checked = True
            If Project.UsesTelerik Then cbScanResourceNames.Checked = True

            Dim ProjectNode As New clsComponentNode(ComponentNodeType.Project, Project)
            tgvProjects.Nodes.Add(ProjectNode)

            For Each clsControl In Project.FormsAndControls.WithDesigner
                Dim CompNode As New clsComponentNode(ComponentNodeType.Component, clsControl)
                CompNode.ImageIndex = If(clsControl.Selected, ImageIndex.Checked, ImageIndex.Unchecked)
                ProjectNode.Nodes.Add(CompNode)
            Next
            Await ExpandOnMainThreadAsync(ProjectNode)
        Next

        ' Renumbering must resume before counting and showing the dialog so the virtual rows map
        ' to the added nodes.
        Await ResumeRenumberingOnMainThreadAsync(tgvProjects)
        CountComponentsAndEnableExport()

        Dim mResult As DialogResult

        ' Blocks until the user closes the form; controlToolWindow is the owner.
        mResult = ShowDialog(controlToolWindow)

        ' A fresh collection is built even when the dialog is cancelled; the caller uses the
        ' returned DialogResult to decide whether to act on it.
        SelectedLanguages.Value = New MyCultureInfoCollection
        For Each Lang As MyCultureInfo In ActiveLanguages
            If Lang.Selected Then SelectedLanguages.Value.Add(Lang)
        Next

        ScanResourceNames.Value = cbScanResourceNames.Checked
        CleanUpResourceStrings.Value = cbCleanStringResources.Checked

        Return mResult

    End Function

    ''' <summary>
    ''' Any committed cell edit in the language grid triggers a full recount of the languages.
    ''' </summary>
    Private Sub dgvLanguages_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvLanguages.CellValueChanged

        CountLanguagesAndEnableExport()

    End Sub


    ''' <summary>
    ''' Removes the handler added in New, so LanguageChanged no longer calls ml_UpdateControls on a
    ''' disposed form.
    ''' </summary>
    Private Sub frmExportToResX_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub


    ''' <summary>
    ''' The tree grid is virtual, so it asks for each cell's value. The row index is mapped to its
    ''' node, and columns other than the two known ones are left unset.
    ''' </summary>
    Private Sub tgvProjects_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs) Handles tgvProjects.CellValueNeeded

        Dim mNode = TryCast(tgvProjects.GetNodeForVirtualIndex(e.RowIndex), clsComponentNode)
        If mNode IsNot Nothing Then
            Select Case e.ColumnIndex
                Case ComponentColumns.Name
                    e.Value = mNode.Name
                Case ComponentColumns.ProjectType
                    e.Value = mNode.ProjectType
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Clicking a component's image toggles its selection. Project rows, and nodes without a
    ''' clsFormOrControl, are ignored. Because exactly one component changes, the count is adjusted
    ''' by one instead of being recounted.
    ''' </summary>
    Private Sub tgvProjects_TreeGridCellImageClick(sender As Object, e As TreeGridCellImageClickEventArgs) Handles tgvProjects.TreeGridCellImageClick

        Dim mNode = TryCast(e.Node, clsComponentNode)
        If mNode IsNot Nothing Then
            If mNode.mNodeType = ComponentNodeType.Component Then
                Dim mComponent = TryCast(mNode.mAssociatedObject, clsFormOrControl)
                If mComponent IsNot Nothing Then
                    If mComponent.Selected Then
                        mComponent.Selected = False
                        mNode.ImageIndex = ImageIndex.Unchecked
                        mCompCount -= 1
                    Else
                        mComponent.Selected = True
                        mNode.ImageIndex = ImageIndex.Checked
                        mCompCount += 1
                    End If
                    ' Only this row is invalidated so the new check image is painted without
                    ' redrawing the whole grid.
                    mNode.InvalidateRow()
                    btExport.Enabled = (mCompCount + mLangCount > 0)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Flips every component under every project node. It recounts afterwards because the net
    ''' change depends on how many were selected before.
    ''' </summary>
    Private Sub btCompInvert_Click(sender As Object, e As EventArgs) Handles btCompInvert.Click

        Try

            For Each ProjectNode In tgvProjects.Nodes
                ' CType throws if a node is not a clsComponentNode; that exception is caught below
                ' and shown in the error dialog.
                Dim projNode As clsComponentNode = CType(ProjectNode, clsComponentNode)
                For Each ComponentNode In projNode.Nodes
                    Dim compNode As clsComponentNode = CType(ComponentNode, clsComponentNode)
                    Dim mComponent = TryCast(compNode.mAssociatedObject, clsFormOrControl)
                    If mComponent IsNot Nothing Then
                        mComponent.Selected = Not mComponent.Selected
                        compNode.ImageIndex = If(mComponent.Selected, ImageIndex.Checked, ImageIndex.Unchecked)
                    End If
                Next
            Next

            tgvProjects.Invalidate()
            CountComponentsAndEnableExport()

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try

    End Sub

    Private Sub btCompAll_Click(sender As Object, e As EventArgs) Handles btCompAll.Click
        SelectDeselectAllComponents(True)
    End Sub

    Private Sub btCompNone_Click(sender As Object, e As EventArgs) Handles btCompNone.Click
        SelectDeselectAllComponents(False)
    End Sub

    ''' <summary>
    ''' Shared by the All (True) and None (False) component buttons; every component node's object
    ''' and image are set to the same state.
    ''' </summary>
    Private Sub SelectDeselectAllComponents(Value As Boolean)

        Try

            For Each ProjectNode In tgvProjects.Nodes
                Dim projNode As clsComponentNode = CType(ProjectNode, clsComponentNode)
                For Each ComponentNode In projNode.Nodes
                    Dim compNode As clsComponentNode = CType(ComponentNode, clsComponentNode)
                    Dim mComponent = TryCast(compNode.mAssociatedObject, clsFormOrControl)
                    If mComponent IsNot Nothing Then
                        mComponent.Selected = Value
                        compNode.ImageIndex = If(Value, ImageIndex.Checked, ImageIndex.Unchecked)
                    End If
                Next
            Next

            ' Invalidate repaints all rows, because the images changed without the grid being
            ' told.
            tgvProjects.Invalidate()
            CountComponentsAndEnableExport()

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try

    End Sub


    ''' <summary>
    ''' InitializeComponent must run first, because ml_UpdateControls sets captions on the controls
    ''' it creates.
    ''' </summary>
    Public Sub New()

        InitializeComponent()
        ml_UpdateControls()
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub


    ''' <summary>
    ''' The warning about losing string resources is shown each time the box becomes checked;
    ''' unchecking it shows nothing.
    ''' </summary>
    Private Async Sub cbCleanStringResources_CheckedChanged(sender As Object, e As EventArgs) Handles cbCleanStringResources.CheckedChanged

        Try

            If cbCleanStringResources.Checked Then
                Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(1064, "If you have defined any string resources without using Multi-Language for Visual Studio, then these resources will be lost if you select this option."), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try

    End Sub

End Class
