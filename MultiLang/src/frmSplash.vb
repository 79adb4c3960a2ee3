' Splash window showing the license owner and licensed developer count on top of a picture, which
' closes itself once its timer fires.
Imports MultiLangServices

Friend Class frmSplash

    Private Sub frmSplash_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The labels become children of the picture box, so they are laid out on top of the image.
        PictureBox1.Controls.AddRange(New System.Windows.Forms.Control() {lblTitle, lblCompanyLicense, lblCompanyName, lblDevelopers})
        lblCompanyName.Text = LicenseService.LicenseOwner
        lblDevelopers.Text = String.Format(ml_string(952, "on the basis of {0} software developers"), LicenseService.LicenseCount)

        'multilang starts and unloads itself
        tmrUnload.Interval = 3000
        ' Interval is in milliseconds, so the form closes after three seconds.
        tmrUnload.Enabled = True
    End Sub

    Private Sub tmrUnload_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrUnload.Tick
        ' The timer is stopped first, so Tick closes the form only once.
        tmrUnload.Enabled = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' The constructor calls this before Load, so Load's owner name and developer count replace the
    ''' default texts set here.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        lblCompanyLicense.Text = ml_string(908, "Company License for")
        lblCompanyName.Text = ml_string(909, "Fred")
        lblDevelopers.Text = ml_string(910, "on the basis of 32 software developers")
    End Sub

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ml_UpdateControls()

        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Sub frmSplash_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
