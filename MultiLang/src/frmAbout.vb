' Shows an About dialog with the version and the current license state, in the active UI language.
' The constructor localizes every control and subscribes to the runtime's language change event,
' and the Disposed handler removes that subscription. ShowAboutBox must be called after
' construction, because the localization pass only writes placeholder text into the version and
' license labels. ShowAboutBox replaces that text with real values and then shows the form modally
' over the tool window.
Imports MultiLangServices
Imports MLRuntime
Imports System.ComponentModel

Friend Class frmAbout
    Inherits System.Windows.Forms.Form

#Region "Constructor"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        ml_UpdateControls()
        ' Lets the HelpProvider open the add-in's configured help file for this form.
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        ' LanguageChanged is reached through the type rather than an instance, so the runtime
        ' keeps a reference to this form until the handler is removed on Disposed.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

#End Region

    Public Sub ShowAboutBox()
        ' The format string is looked up by id 953, with the English text as fallback, and filled
        ' with the running version string.
        lblVersion.Text = String.Format(MLString.ml_string(953, "Version {0}"), GlobalService.VersionString)
        ShowLicenseInfo()
        ShowDialog(controlToolWindow)
    End Sub

    ''' <summary>
    ''' Both buttons start hidden, and at most one is shown again, depending on the branch taken:
    ''' company license, individual license, or unlicensed.
    ''' </summary>
    Private Sub ShowLicenseInfo()
        btLicenseDialog.Visible = False
        btUsers.Visible = False

        If LicenseService.IsLicensed Then
            lblLicensedUser.Visible = True
            lblLicenseCount.Visible = True
            lblLicensedUser.ForeColor = SystemColors.ControlText
            lblLicenseCount.ForeColor = SystemColors.ControlText

            If LicenseService.IsCompanyLicense Then
                ' A company license puts the owner on its own line below the caption, and the
                ' count is read as a number of developers rather than seats.
                lblLicensedUser.Text = MLString.ml_string(948, "Company License for ") + vbCrLf + LicenseService.LicenseOwner
                lblLicenseCount.Text = MLString.ml_string(949, "on the basis of ") & LicenseService.LicenseCount & MLString.ml_string(950, " software developers")
            Else
                ' The label turns red and Show Users appears only when the user list exists and
                ' exceeds the license count. For example, 2 licenses and 3 logged-on users give "2
                ' licenses - 3 users". A missing list falls through to the plain count.
                If UDPService.LoggedOnUsers IsNot Nothing AndAlso (UDPService.LoggedOnUsers.Count > LicenseService.LicenseCount) Then
                    lblLicensedUser.Text = MLString.ml_string(297, "Licensed to ") + LicenseService.LicenseOwner
                    lblLicenseCount.Text = LicenseService.LicenseCount & If(LicenseService.LicenseCount = 1, MLString.ml_string(298, " license"), MLString.ml_string(881, " licenses")) _
                        & " - " & UDPService.LoggedOnUsers.Count & If(UDPService.LoggedOnUsers.Count = 1, MLString.ml_string(301, " user"), MLString.ml_string(882, " users"))
                    lblLicenseCount.ForeColor = Color.Red
                    btUsers.Visible = True
                Else
                    lblLicensedUser.Text = MLString.ml_string(297, "Licensed to ") + LicenseService.LicenseOwner
                    lblLicenseCount.Text = LicenseService.LicenseCount & If(LicenseService.LicenseCount = 1, MLString.ml_string(298, " license"), MLString.ml_string(881, " licenses"))
                End If
            End If
        Else
            lblLicensedUser.Visible = True
            lblLicenseCount.Visible = False
            lblLicensedUser.Text = MLString.ml_string(303, "Unlicensed version")
            lblLicensedUser.ForeColor = Color.Red
            btLicenseDialog.Visible = True
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        LinkLabel1.LinkVisited = True

        System.Diagnostics.Process.Start("http://www.solritec.com")

    End Sub

    Private Sub btLicenseDialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLicenseDialog.Click
        ' The WPF license editor is owned by the window that hosts the WPF tool window, so it
        ' stays modal over it.
        Dim w As System.Windows.Window = New LicenseEditorView()

        w.Owner = System.Windows.Window.GetWindow(GlobalService.WPFToolWindow)

        w.ShowDialog()
    End Sub

    Private Sub btUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUsers.Click
        Dim dlg As frmConcurrentUsers = Nothing
        Try
            dlg = New frmConcurrentUsers
            ' Any failure while building or showing the users dialog is reported through the
            ' shared error dialog instead of propagating.
            dlg.ShowUsers()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        Finally
            dlg.Dispose()
            dlg = Nothing
        End Try
    End Sub

    ' automatically inserted by ML
    Protected Overridable Sub ml_UpdateControls()
        ' Each text comes from ml_string by numeric id, with the English fallback, and this runs
        ' again on every language change.
        Me.Text = MLString.ml_string(31, "About Multi-Language for Visual Studio")

        btLicenseDialog.Text = MLString.ml_string(36, "License")
        btOK.Text = MLString.ml_string(40, "OK")
        btUsers.Text = MLString.ml_string(37, "Show Users")
        Label1.Text = MLString.ml_string(34, "Multi-Language Support")
        Label2.Text = MLString.ml_string(33, "for VisualStudio")
        lblLicenseCount.Text = MLString.ml_string(38, "0 Licenses")
        lblLicensedUser.Text = MLString.ml_string(39, "Licensed to")
        lblVersion.Text = MLString.ml_string(32, "Version xxx")
        LinkLabel1.Text = MLString.ml_string(21, "www.Solritec.com")
    End Sub

    Private Sub frmAbout_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        ' Pairs with the AddHandler in the constructor.
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
