' Shows an about dialog with localized captions, the version and the current license state. The
' constructor fills the captions through ml_UpdateControls and subscribes that same method to the
' runtime's LanguageChanged event; the Disposed handler removes the subscription. ShowAboutBox
' then writes the real version and license texts over the placeholder captions and opens the form
' modally. The License and Show Users buttons each open a separate dialog, report any exception
' through frmError and dispose the dialog afterwards.
Imports MlRuntime

Friend Class frmAbout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Sets captions in the current language before the form is first shown; the same method
        ' later serves as the LanguageChanged handler.
        ml_UpdateControls()

        Me.HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        ' LanguageChanged is a shared event, so the runtime keeps a reference to this form until
        ' the handler is removed in frmAbout_Disposed.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub

    Public Sub ShowAboutBox()
        ' String id 953 supplies the format text, and VersionString fills its {0} slot, replacing
        ' the placeholder set by ml_UpdateControls.
        Me.lblVersion.Text = String.Format(ml_string(953, "Version {0}"), VersionString)
        ShowLicenseInfo()

        ' Modal with controlToolWindow as owner; the call returns only when the dialog closes.
        Me.ShowDialog(controlToolWindow)
    End Sub

    Private Sub ShowLicenseInfo()

        ' Both buttons start hidden, so only the branch that needs one shows it.
        btLicenseDialog.Visible = False
        btUsers.Visible = False

        If modLicenseCalc.IsLicensed() Then

            lblLicensedUser.Visible = True
            lblLicenseCount.Visible = True
            lblLicensedUser.ForeColor = System.Drawing.SystemColors.ControlText
            lblLicenseCount.ForeColor = System.Drawing.SystemColors.ControlText

            If modLicenseCalc.IsCompanyLicense Then

                lblLicensedUser.Text = ml_string(948, "Company License for ") & vbNewLine & modLicenseCalc.mLicensedOwner
                lblLicenseCount.Text = ml_string(949, "on the basis of ") & modLicenseCalc.mLicenseCount & ml_string(950, " software developers")

            ElseIf LoggedOnUsers.Count > modLicenseCalc.mLicenseCount Then

                ' More users are logged on than licensed: with 2 licenses and 3 users the count
                ' reads "2 licenses - 3 users" in red, and Show Users is offered.
                lblLicensedUser.Text = ml_string(297, "Licensed to ") & modLicenseCalc.mLicensedOwner
                lblLicenseCount.Text = modLicenseCalc.mLicenseCount & _
                    If(modLicenseCalc.mLicenseCount = 1, ml_string(298, " license"), ml_string(881, " licenses")) & _
                    " - " & _
                    LoggedOnUsers.Count & _
                    If(LoggedOnUsers.Count = 1, ml_string(301, " user"), ml_string(882, " users"))
                lblLicenseCount.ForeColor = System.Drawing.Color.Red
                btUsers.Visible = True

            Else

                ' Within the license count, only the owner and count are shown; the singular word
                ' is used when the count is exactly 1.
                lblLicensedUser.Text = ml_string(297, "Licensed to ") & modLicenseCalc.mLicensedOwner
                lblLicenseCount.Text = modLicenseCalc.mLicenseCount & _
                    If(modLicenseCalc.mLicenseCount = 1, ml_string(298, " license"), ml_string(881, " licenses"))

            End If

        Else

            ' Without a license, only the owner label stays visible, in red, and the License
            ' button is shown.
            lblLicensedUser.Visible = True
            lblLicenseCount.Visible = False

            lblLicensedUser.Text = ml_string(303, "Unlicensed version")
            lblLicensedUser.ForeColor = System.Drawing.Color.Red
            btLicenseDialog.Visible = True

        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        LinkLabel1.LinkVisited = True
        System.Diagnostics.Process.Start("http://www.dev.example")
    End Sub

    Private Sub btLicenseDialog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btLicenseDialog.Click
        Dim myLicenseEditor As frmLicenseEditor
        myLicenseEditor = Nothing
        Try

            myLicenseEditor = New frmLicenseEditor
            myLicenseEditor.ShowLicenseEditor()

        Catch ex As Exception
            Dim myError As New frmError
            myError.ShowError(ex, "Unhandled error")
        Finally
            ' Runs whether or not the editor failed, so its window resources are released either
            ' way.
            myLicenseEditor.Dispose()
            myLicenseEditor = Nothing
        End Try
    End Sub

    Private Sub btUsers_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btUsers.Click
        Dim myUsers As frmConcurrentUsers
        myUsers = Nothing
        Try

            myUsers = New frmConcurrentUsers
            myUsers.ShowUsers()

        Catch ex As Exception
            Dim myError As New frmError
            myError.ShowError(ex, "Unhandled error")
        Finally
            myUsers.Dispose()
            myUsers = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Resets every caption, including placeholder texts for the version and license labels.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Me.Text = ml_string(31, "About Multi-Language for Visual Studio")
        btLicenseDialog.Text = ml_string(36, "License")
        btOK.Text = ml_string(40, "OK")
        btUsers.Text = ml_string(37, "Show Users")
        Me.Label1.Text = ml_string(34, "Multi-Language Support")
        Me.Label2.Text = ml_string(33, "for VisualStudio")
        lblLicenseCount.Text = ml_string(38, "0 Licenses")
        lblLicensedUser.Text = ml_string(39, "Licensed to")
        lblVersion.Text = ml_string(32, "Version xxx")
        LinkLabel1.Text = ml_string(21, "www.dev.example")
    End Sub

    Private Sub frmAbout_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Pairs with the AddHandler in the constructor.
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub


End Class
