' Lets the user enter a name and license key, checks the pair through the license calculation
' module and, when valid, stores it in the add-in settings and registry. The constructor sets
' localized captions and subscribes to LanguageChanged so they refresh on a language switch; the
' Disposed handler unsubscribes. ShowLicenseEditor prefills the name from shared state and shows
' the form modally. The license button checks in order: already licensed, empty fields, chances
' left, then the key itself, whose outcome is read from shared module state.
Imports MultiLang.modLicenseCalc
Imports MlRuntime.MlRuntime
Imports MultiLang.modGlobal

Friend Class frmLicenseEditor


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Replaces designer captions with strings in the current language straight after the
        ' controls exist.
        Me.ml_UpdateControls()

        ' Help settings
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        ' Reruns the caption update on every language change; detached again in the Disposed
        ' handler.
        AddHandler LanguageChanged, New MlRuntime.MlRuntime.LanguageChangedEventHandler(AddressOf ml_UpdateControls)

    End Sub


    Public Sub ShowLicenseEditor()
        txtName.Text = mLicensedOwner
        Me.ShowDialog(controlToolWindow)
    End Sub

    Private Sub blLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLicense.Click
        Try

            ' After a successful check the button reads OK, so a second click lands here and only
            ' closes the dialog.
            If modLicenseCalc.IsLicensed = True Then
                Me.Close()
                Exit Sub
            End If

            If txtName.Text.Length = 0 Then
                clsMessage.ShowMessage(MLString.ml_string(339, "Please enter a name"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            If txtLicense.Text.Length = 0 Then
                clsMessage.ShowMessage(MLString.ml_string(340, "Please enter a 10 digit license key in the format XXXXX-XXXXX"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ' mChancesLeft is shared state lowered on each failed key and never reset by this
            ' form; once below 1 the inputs lock and only cancel is left.
            If mChancesLeft < 1 Then
                clsMessage.ShowMessage(MLString.ml_string(341, "Only three chances allowed."), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                txtLicense.Enabled = False
                txtName.Enabled = False
                btLicense.Enabled = False
                btCancel.Focus()
                Exit Sub
            End If

            ' Any return value is ignored; the code then reads IsLicensed, IsCompanyLicense and
            ' mLicenseCount to learn the outcome.
            modLicenseCalc.CalcLicenseCount(txtName.Text, txtLicense.Text)
            If IsLicensed Then
                mLicensedOwner = txtName.Text
                AddInSettings.LicenseOwner = mLicensedOwner
                AddInSettings.LicenseKey = txtLicense.Text
                AddInSettings.SaveToRegistry()

                ' The UDP logon is made only for non-company licenses.
                If Not modLicenseCalc.IsCompanyLicense Then modUDP.InitializeAndLogOn(eumUDPevents.RegisteredUser)

                If IsCompanyLicense Then
                    lblCount.Text = String.Format(MLString.ml_string(951, "Company License on the basis of {0} developers"), mLicenseCount)
                Else
                    ' The count is converted implicitly to text for the label.
                    lblCount.Text = mLicenseCount
                End If
                btLicense.Text = MLString.ml_string(40, "OK")
                btCancel.Enabled = False
                btLicense.Focus()

            Else
                ' With 3 chances left a bad key leaves 2 and shows "Invalid key. 2 chance(s)
                ' left!"; at 0 the next click stops in the lockout branch before any check.
                mChancesLeft = mChancesLeft - 1
                lblCount.Text = MLString.ml_string(342, "Invalid key. ") & mChancesLeft & MLString.ml_string(343, " chance(s) left!")
            End If

        Catch ex As Exception
            ' Errors are shown in the error form instead of escaping the click handler.
            Dim e1 As New frmError
            e1.ShowError(ex, "Unhandled error")
        End Try

    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        Me.Close()
    End Sub

    Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHelp.Click
        Try
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            Dim e1 As New frmError
            e1.ShowError(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Each ml_string call takes a numeric id and a fallback text; Overridable lets a derived form
    ''' add its own captions.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Me.Text = MLString.ml_string(130, "Multi-Language License")
        Me.btCancel.Text = MLString.ml_string(894, "Use Trial Version")
        Me.btCompanyLicenses.Text = MLString.ml_string(1299, "Company Licenses")
        Me.btHelp.Text = MLString.ml_string(44, "Help")
        Me.btLicense.Text = MLString.ml_string(895, "Check License Number")
        Me.btPurchaseOnline.Text = MLString.ml_string(1298, "Purchase Online")
        Me.lblCountTitle.Text = MLString.ml_string(134, "Number of licenses")
        Me.lblLicense.Text = MLString.ml_string(133, "License Number")
        Me.lblName.Text = MLString.ml_string(132, "Name")
        Me.lblTitle.Text = MLString.ml_string(131, "Please enter your user name and license number")

    End Sub

    Private Sub btPurchaseOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPurchaseOnline.Click
        ' Shell execute lets the address open in the default browser instead of being run as a
        ' program.
        Dim p As New Process
        With p.StartInfo
            .FileName = "https://secure.element5.com/shareit/checkout.html?productid=180691"
            .UseShellExecute = True
        End With
        p.Start()
    End Sub

    Private Sub btCompanyLicenses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCompanyLicenses.Click
        Dim p As New Process
        With p.StartInfo
            .FileName = "http://www.vendor.example/tiki/tiki-index.php?page=CompanyLicenses"
            .UseShellExecute = True
        End With
        p.Start()
    End Sub

    Private Sub frmLicenseEditor_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' VB matches delegates by target and method, so this new delegate removes the one added in
        ' the constructor.
        RemoveHandler LanguageChanged, New MlRuntime.MlRuntime.LanguageChangedEventHandler(AddressOf ml_UpdateControls)
    End Sub
End Class
