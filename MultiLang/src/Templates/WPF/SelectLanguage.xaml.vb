#Const USE_PROJECT_MLRUNTIME = False
Imports System.Globalization
Imports System.IO
Imports System.Threading

Namespace MultiLang

  ''' <summary>
  ''' Multi-Language: lets the user pick the language of the user interface. LoadSettingsAndShow, called at
  ''' start-up, shows it until a language has been chosen once, then sets the saved one. Shown again with
  ''' ShowDialog, it switches the language while the program runs.
  ''' </summary>
  Partial Public Class SelectLanguage
    Inherits System.Windows.Window

    Private SupportedCultures() As String = {} 'MLHIDE

    Private Shared ReadOnly Property SettingsFile As String
      Get
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Path.GetFileNameWithoutExtension(Reflection.Assembly.GetEntryAssembly().Location) & ".SelectedLanguage.txt") 'MLHIDE
      End Get
    End Property

    Public Sub New()
      InitializeComponent()
      For Each Name As String In SupportedCultures
        lstLanguages.Items.Add(New CultureInfo(Name).NativeName)
      Next
      lstLanguages.SelectedIndex = Array.IndexOf(SupportedCultures, CultureInfo.CurrentUICulture.Name)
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

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
      If lstLanguages.SelectedIndex >= 0 Then
        Dim Name As String = SupportedCultures(lstLanguages.SelectedIndex)
        File.WriteAllText(SettingsFile, Name)
        SetLanguage(Name)
      End If
      DialogResult = True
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

End Namespace
