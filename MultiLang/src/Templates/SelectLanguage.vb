#Const USE_PROJECT_MLRUNTIME = False
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Multi-Language: lets the user pick the language of the user interface. LoadSettingsAndShow, called at
''' start-up, shows it until a language has been chosen once, then sets the saved one. Shown again with
''' ShowDialog, it switches the language while the program runs.
''' </summary>
Public Class SelectLanguage
  Inherits Form

  Private SupportedCultures() As String = {} 'MLHIDE

  Private ReadOnly lstLanguages As New ListBox
  Private ReadOnly btOK As New Button
  Private ReadOnly btCancel As New Button

  Private Shared ReadOnly Property SettingsFile As String
    Get
      Return Path.Combine(Application.LocalUserAppDataPath, "SelectedLanguage.txt") 'MLHIDE
    End Get
  End Property

  Public Sub New()
    Text = "Language" 'MLHIDE
    FormBorderStyle = FormBorderStyle.FixedDialog
    StartPosition = FormStartPosition.CenterScreen
    MinimizeBox = False
    MaximizeBox = False
    ClientSize = New Drawing.Size(260, 240)
    lstLanguages.SetBounds(8, 8, 244, 188)
    btOK.SetBounds(96, 204, 75, 26)
    btOK.Text = "OK" 'MLHIDE
    btOK.DialogResult = DialogResult.OK
    btCancel.SetBounds(177, 204, 75, 26)
    btCancel.Text = "Cancel" 'MLHIDE
    btCancel.DialogResult = DialogResult.Cancel
    AcceptButton = btOK
    CancelButton = btCancel
    Controls.AddRange(New Control() {lstLanguages, btOK, btCancel})
    For Each Name As String In SupportedCultures
      lstLanguages.Items.Add(New CultureInfo(Name).NativeName)
    Next
    lstLanguages.SelectedIndex = Array.IndexOf(SupportedCultures, CultureInfo.CurrentUICulture.Name)
    AddHandler lstLanguages.DoubleClick, Sub() btOK.PerformClick()
  End Sub

  ''' <summary>Sets the saved language; asks for one first when none is saved yet.</summary>
  Public Sub LoadSettingsAndShow()
    Dim Saved As String = If(File.Exists(SettingsFile), File.ReadAllText(SettingsFile).Trim(), "")
    If Array.IndexOf(SupportedCultures, Saved) >= 0 Then
      SetLanguage(Saved)
    ElseIf SupportedCultures.Length > 0 Then
      ShowDialog()
    End If
  End Sub

  Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
    MyBase.OnFormClosed(e)
    If DialogResult = DialogResult.OK AndAlso lstLanguages.SelectedIndex >= 0 Then
      Dim Name As String = SupportedCultures(lstLanguages.SelectedIndex)
      File.WriteAllText(SettingsFile, Name)
      SetLanguage(Name)
    End If
  End Sub

  Private Shared Sub SetLanguage(ByVal Name As String)
    Dim Culture As New CultureInfo(Name)
    Thread.CurrentThread.CurrentUICulture = Culture
    CultureInfo.DefaultThreadCurrentUICulture = Culture
#If USE_PROJECT_MLRUNTIME Then
    MLRuntime.MLRuntime.BroadcastLanguageChanged()
#End If
  End Sub

End Class
