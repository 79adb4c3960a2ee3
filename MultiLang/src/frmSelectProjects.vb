' Modal dialog that lets the user tick which projects to process and choose default options for
' new projects: original language, source-code localization style, C++/CLI handling and basic
' UI/source support. SelectProjects binds the caller's project list to the grid, preloads the
' option controls from AddInSettings, shows the form, and on OK writes the choices back and saves
' them to the registry. Whenever selections change through the buttons or a grid edit, the OK
' button is re-enabled only while at least one project is selected. Captions are set at
' construction and again whenever the runtime language changes; that handler is detached on
' dispose.
Imports System.ComponentModel
Imports MultiLangServices

Friend Class frmSelectProjects
    Private mMLProjects As BindingList(Of MultiLangProject.ProjectInfoEx)
    Private mOriginalCulture As Globalization.CultureInfo = Nothing

    ''' <summary>
    ''' The caller's list is bound directly, so checkbox edits change the Selected flags on the
    ''' caller's own items; the caller reads them after this returns the dialog result.
    ''' </summary>
    Public Function SelectProjects(ByVal MLProjects As BindingList(Of MultiLangProject.ProjectInfoEx)) As DialogResult
        mMLProjects = MLProjects

        cbLanguages.DisplayMember = "DisplayName"

        ' All cultures are offered, sorted by CultureDisplayNameComparer, and each is shown by its
        ' DisplayName property.
        Dim Languages() As Globalization.CultureInfo = Globalization.CultureInfo.GetCultures(Globalization.CultureTypes.AllCultures)
        Array.Sort(Languages, New CultureDisplayNameComparer)
        cbLanguages.DataSource = Languages

        Dim sourceCodeLocalizationOptions As New BindingList(Of KeyValuePair(Of Boolean, String))()
        sourceCodeLocalizationOptions.Add(New KeyValuePair(Of Boolean, String)(True, ml_string(1732, "Use named resources")))
        sourceCodeLocalizationOptions.Add(New KeyValuePair(Of Boolean, String)(False, ml_string(1733, "Use ml_string()")))

        cbSourceCodeOption.ValueMember = "Key"
        cbSourceCodeOption.DisplayMember = "Value"
        cbSourceCodeOption.DataSource = sourceCodeLocalizationOptions

        Dim cppCliOptions As New BindingList(Of KeyValuePair(Of Boolean, String))()
        cppCliOptions.Add(New KeyValuePair(Of Boolean, String)(True, ml_string(3675, "Handle as .NET code")))
        cppCliOptions.Add(New KeyValuePair(Of Boolean, String)(False, ml_string(3676, "Handle as native code")))

        cbCppOption.ValueMember = "Key"
        cbCppOption.DisplayMember = "Value"
        cbCppOption.DataSource = cppCliOptions

        Dim defaultOriginalLanguageName As String = AddInSettings.DefaultOriginalLanguage.Name
        ' Array.Find returns Nothing when no culture's Name matches the saved default.
        cbLanguages.SelectedItem = Array.Find(Of Globalization.CultureInfo)(Languages, Function(ci) ci.Name = defaultOriginalLanguageName)

        ' SelectedValue is matched against each pair's Key, so True selects "Use named resources"
        ' and False selects "Use ml_string()"; the same applies to the C++/CLI combo below.
        cbSourceCodeOption.SelectedValue = AddInSettings.UseNamedResources

        cbCppOption.SelectedValue = AddInSettings.CppCliAsManagedCode

        cbSupportSourceCode.Checked = True
        cbSupportControls.Checked = True

        ' Turned off so the grid shows only the designer-defined columns rather than one per
        ' property of ProjectInfoEx.
        dgvProjects.AutoGenerateColumns = False
        dgvProjects.DataSource = MLProjects

        ' Sets the initial OK state from whatever Selected flags the items already carry.
        CountSelectedAndEnableOKButton()

        ' Blocks until the form closes; DialogResult then holds the button's result.
        ShowDialog(controlToolWindow)

        If DialogResult = DialogResult.OK Then
            AddInSettings.DefaultOriginalLanguage = DirectCast(cbLanguages.SelectedItem, Globalization.CultureInfo)
            AddInSettings.UseNamedResources = CBool(cbSourceCodeOption.SelectedValue)
            AddInSettings.CppCliAsManagedCode = CBool(cbCppOption.SelectedValue)
            AddInSettings.DefaultSupportSourceCode = cbSupportSourceCode.Checked
            AddInSettings.DefaultSupportControls = cbSupportControls.Checked
            AddInSettings.SaveToRegistry()
        End If

        ' Clearing the list makes later CellValueChanged calls into CountSelectedAndEnableOKButton
        ' do nothing.
        mMLProjects = Nothing

        Return DialogResult
    End Function

    ''' <summary>
    ''' Despite its name it only tests for any selection, stopping at the first one. With three
    ''' projects where only the second is selected, the loop exits on the second item and OK is
    ''' enabled; with none selected, OK is disabled.
    ''' </summary>
    Private Sub CountSelectedAndEnableOKButton()
        ' Guards calls made before SelectProjects stores the list or after it has been cleared.
        If mMLProjects IsNot Nothing Then
            Dim SelectedCount As Boolean = False
            For Each MLP As MultiLangProject.ProjectInfoEx In mMLProjects
                If MLP.Selected Then
                    SelectedCount = True
                    Exit For
                End If
            Next
            btOK.Enabled = SelectedCount
        End If
    End Sub

    Private Sub SelectDeselectAllComponents(ByVal Value As Boolean)
        Try
            For Each Comp As MultiLangProject.ProjectInfoEx In mMLProjects
                Comp.Selected = Value
            Next
            ' The grid is repainted so its checkboxes reflect the flags that were changed directly
            ' on the items, then the OK state is recomputed.
            dgvProjects.Refresh()
            CountSelectedAndEnableOKButton()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btInvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btInvert.Click
        Try
            For Each Comp As MultiLangProject.ProjectInfoEx In mMLProjects
                Comp.Selected = Not (Comp.Selected)
            Next
            dgvProjects.Refresh()
            CountSelectedAndEnableOKButton()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAll.Click
        SelectDeselectAllComponents(True)
    End Sub

    Private Sub btNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNone.Click
        SelectDeselectAllComponents(False)
    End Sub

    ''' <summary>
    ''' Sets every caption and tooltip through ml_string, passing a text number and a fallback
    ''' string. The constructor calls it, and it also runs as the LanguageChanged handler, so it
    ''' must stay parameterless to match that event.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Text = ml_string(1611, "Select projects")
        btAll.Text = ml_string(123, "All")
        btCancel.Text = ml_string(43, "Cancel")
        btHelp.Text = ml_string(44, "Help")
        btInvert.Text = ml_string(125, "Invert")
        btNone.Text = ml_string(124, "None")
        btOK.Text = ml_string(40, "OK")
        cbSupportControls.Text = ml_string(3873, "Support UI")
        ToolTip1.SetToolTip(cbSupportControls, ml_string(3872, "UI and Source Code support is core functionality of Multi-Language."))
        cbSupportSourceCode.Text = ml_string(3884, "Support source code")
        ToolTip1.SetToolTip(cbSupportSourceCode, ml_string(3872, "UI and Source Code support is core functionality of Multi-Language."))
        ClsDgvCultureInfoColumn1.HeaderText = ml_string(1626, "Original Language")
        colComponentSelected.HeaderText = ml_string(1625, "Select")
        colOriginalLanguage.HeaderText = ml_string(1626, "Original Language")
        colProjectName.HeaderText = ml_string(1610, "Project")
        colRescanControls.HeaderText = ml_string(417, "Rescan Controls")
        colRescanSource.HeaderText = ml_string(1627, "Rescan Source")
        DataGridViewTextBoxColumn1.HeaderText = ml_string(1610, "Project")
        gbOriginalLanguage.Text = ml_string(1628, "Options for new projects")
        lblBasicSupport.Text = ml_string(3880, "Basic Support")
        ToolTip1.SetToolTip(lblBasicSupport, ml_string(3872, "UI and Source Code support is core functionality of Multi-Language."))
        lblCppCli.Text = ml_string(1869, "C++/CLI option")
        lblOriginalLanguage.Text = ml_string(1626, "Original Language")
        lblSourceCode.Text = ml_string(1870, "Source code option")
        lblTitle.Text = ml_string(1611, "Select projects")
    End Sub

    Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHelp.Click
        Try
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Raised when a grid cell's value is committed, such as ticking a Select checkbox, so OK
    ''' follows manual edits as well as the buttons.
    ''' </summary>
    Private Sub dgvComponents_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvProjects.CellValueChanged
        CountSelectedAndEnableOKButton()
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ml_UpdateControls()
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        ' LanguageChanged is a shared event; the matching RemoveHandler in the Disposed handler
        ' stops it from calling into this form after disposal.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Sub frmSelectProjects_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

End Class
