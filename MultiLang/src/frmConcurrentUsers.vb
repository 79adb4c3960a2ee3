''' <summary>
''' Shows a modal dialog listing the machines found running under the same license key, with the
''' license owner and seat count. The constructor sets localized captions and subscribes to the
''' runtime's language-change event so the captions refresh on a switch. The Disposed handler
''' unsubscribes again. ShowUsers fills the labels and binds the grid before showing the form over
''' the tool window.
''' </summary>
Friend Class frmConcurrentUsers
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Runs after InitializeComponent, because the controls it captions do not exist before
        ' that.
        ml_UpdateControls()
        HelpProvider1.HelpNamespace = modGlobal.AddInSettings.HelpFileName

        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
    Public Sub ShowUsers()
        lblLicensedUser.Text = MLString.ml_string(297, "Licensed to ") & MultiLangServices.LicenseService.LicenseOwner
        ' Picks the suffix by count: 1 gives "1 license", 3 gives "3 licenses".
        lblLicenseCount.Text = MultiLangServices.LicenseService.LicenseCount & If(MultiLangServices.LicenseService.LicenseCount = 1, MLString.ml_string(298, " license"), MLString.ml_string(881, " licenses"))
        dgvUsers.DataSource = MultiLangServices.UDPService.LoggedOnUsers
        ' ShowDialog blocks until the form closes, so the labels and the grid must be filled
        ' before this call.
        Me.ShowDialog(modGlobal.controlToolWindow)
    End Sub

    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    Private Sub frmConcurrentUsers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Protected Overridable Sub ml_UpdateControls()
        Me.Text = MLString.ml_string(75, "Concurrent Users")
        btClose.Text = MLString.ml_string(63, "Close")
        colHost.HeaderText = MLString.ml_string(1162, "Computer Name")
        colIPAddress.HeaderText = MLString.ml_string(1163, "IP Address")
        colSince.HeaderText = MLString.ml_string(1164, "Running since date")
        colSinceTime.HeaderText = MLString.ml_string(1165, "Running since time")

        ' Reuses string numbers 1162 to 1165 so these columns show the same headers as the col
        ' columns.
        DataGridViewTextBoxColumn1.HeaderText = MLString.ml_string(1162, "Computer Name")
        DataGridViewTextBoxColumn2.HeaderText = MLString.ml_string(1163, "IP Address")
        DataGridViewTextBoxColumn3.HeaderText = MLString.ml_string(1164, "Running since date")
        DataGridViewTextBoxColumn4.HeaderText = MLString.ml_string(1165, "Running since time")
        lblUsers.Text = MLString.ml_string(76, "Multi-Language for Visual Studio has been detected using the same license key at the following IP addresses.")
    End Sub

    Private Sub frmConcurrentUsers_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Without this, the shared static event would keep a reference to the disposed form and
        ' still call it.
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

End Class
