Imports System.Globalization
Imports MultiLangServices

''' <summary>
''' Chooses the language of the tool's own user interface, one of MLString.SupportedCultures.
''' The choice and the start-up mode are kept in the hidden settings; a change is announced
''' through MLRuntime.LanguageChanged.
''' </summary>
Public Class SelectLanguage

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        For Each CultureName As String In MLString.SupportedCultures
            lstLanguages.Items.Add(New CultureInfo(CultureName).NativeName)
        Next

        ml_UpdateControls()

        ' The event is shared, so the handler is removed again in Disposed.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub

    ''' <summary>
    ''' Sets the UI language as the start-up mode says: the default UI culture, the saved one, or
    ''' the user's choice in this dialog, which ForceShow always asks for. Cancel keeps the current
    ''' language.
    ''' </summary>
    Public Sub LoadSettingsAndShow(Optional ForceShow As Boolean = False)
        Dim Settings As HiddenOptions = SettingsService.HiddenSettings
        Dim Mode As enumStartupMode = Settings.UiLanguageMode

        If Not ForceShow AndAlso Mode = enumStartupMode.UseSavedCulture Then Return

        If Not ForceShow AndAlso Mode = enumStartupMode.UseDefaultCulture Then
            ' The default UI culture is used where the tool supports it, otherwise the first one.
            Dim DefaultName As String = CultureInfo.CurrentUICulture.TwoLetterISOLanguageName
            If Array.IndexOf(MLString.SupportedCultures, DefaultName) < 0 Then DefaultName = MLString.SupportedCultures(0)
            SetUiCulture(Settings, DefaultName, Mode)
            Return
        End If

        lstLanguages.SelectedIndex = Math.Max(Array.IndexOf(MLString.SupportedCultures, Settings.UiCultureName), 0)
        cbDontShowInFuture.Checked = (Mode <> enumStartupMode.ShowDialog)

        If ShowDialog() = DialogResult.OK Then
            SetUiCulture(Settings, MLString.SupportedCultures(lstLanguages.SelectedIndex),
                         If(cbDontShowInFuture.Checked, enumStartupMode.UseSavedCulture, enumStartupMode.ShowDialog))
        End If
    End Sub

    Private Sub SetUiCulture(Settings As HiddenOptions, CultureName As String, Mode As enumStartupMode)
        Dim Changed As Boolean = (CultureName <> Settings.UiCultureName)
        Settings.UiCultureName = CultureName
        Settings.UiLanguageMode = Mode
        Settings.SaveSettingsToStorage()
        If Changed Then MLRuntime.MLRuntime.BroadcastLanguageChanged()
    End Sub

    Private Sub lstLanguages_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstLanguages.DoubleClick
        If lstLanguages.SelectedIndex >= 0 Then
            DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Protected Overridable Sub ml_UpdateControls()
        Text = ml_string(396, "Language")
        cbDontShowInFuture.Text = ml_string(159, "Don't show this dialog in future")
        btOK.Text = ml_string(40, "OK")
        btCancel.Text = ml_string(43, "Cancel")
    End Sub

    Private Sub SelectLanguage_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
