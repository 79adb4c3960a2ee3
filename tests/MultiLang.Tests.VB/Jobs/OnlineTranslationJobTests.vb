Imports System.Globalization
Imports System.Reflection
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports Microsoft.VisualStudio.Shell
Imports MultiLang
Imports MultiLangOnline
Imports MultiLangServices
Imports TranslatorStandIn
Imports MultiLang.Tests.VB.ToolWindowHarness

' The online translators answer from the local stand-in (stubs/Translator); "Greet" (VbWinApp's button) is "Grüßen" in its list.
Public Class OnlineTranslationJobTests

    ' Translate > Microsoft Translator (current project / all projects), All ticked, OK: the texts come back translated
    ' into the project store and the German resx.
    <Theory>
    <InlineData("current_project")>
    <InlineData("all_projects")>
    Public Sub MicrosoftTranslatorTranslatesTheProject(scope As String)
        Using server As New TranslatorServer()
            MicrosoftTranslatorWrapper.Address = server.Address
            ToolWindowHarness.Run(
                Sub(h)
                    SettingsService.GeneralSettings.AzureServicesKey = "key"
                    Dim p = GlobalDatabaseJobTests.Open(h)
                    h.Pump(OnlineService.MTWrapper.GetLanguages())   ' as the translator check does (TestMicrosoftTranslator)
                    p.InitMicrosoftTranslatorSupport()
                    h.Answer(Of Form)(Sub(f) Press(h, f, "frmMicrosoftTranslator", "btLangAll", "btOK"))
                    h.Execute(CType(CallByName(h.Window, "Command_microsoft_translator_" & scope, CallType.Get), System.Windows.Input.ICommand))
                    Assert.Empty(GlobalDatabaseJobTests.Unexpected(h))
                    Assert.Equal("Grüßen", German(p))
                    Assert.Contains("<value>Grüßen</value>", h.ReadFile("VbWinApp/Form1.de-DE.resx"))
                End Sub)
        End Using
    End Sub

    ' Translate > Microsoft Translator (current project) into two languages with a key the service refuses, or with the key
    ' emptied in the options: no error, the translator's status is told once, and nothing is stored.
    <Theory>
    <InlineData("wrong", "Service not available")>
    <InlineData("", "Option not selected")>
    Public Sub ARefusedKeyIsToldOnceAndNothingIsStored(key As String, status As String)
        Using server As New TranslatorServer With {.Key = "key"}
            MicrosoftTranslatorWrapper.Address = server.Address
            ToolWindowHarness.Run(
                Sub(h)
                    SettingsService.GeneralSettings.AzureServicesKey = "key"
                    Dim p = GlobalDatabaseJobTests.Open(h)
                    h.Pump(p.Languages.AddToPdbAsync(New MyCultureInfo(New CultureInfo("fr-FR")), p.TranslationStore))   ' two languages to translate
                    h.Pump(OnlineService.MTWrapper.GetLanguages())
                    p.InitMicrosoftTranslatorSupport()
                    SettingsService.GeneralSettings.AzureServicesKey = key
                    Dim messages As New List(Of String)
                    h.Answer(Of Form)(Sub(f)
                                          If f.GetType().Name <> "MessageBoxForm" Then Press(h, f, "frmMicrosoftTranslator", "btLangAll", "btOK") : Return
                                          messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                          f.DialogResult = DialogResult.OK
                                      End Sub)
                    h.Execute(h.Window.Command_microsoft_translator_current_project)
                    Assert.Empty(GlobalDatabaseJobTests.Unexpected(h))
                    Assert.Equal({status}, messages)
                    Assert.Null(German(p))
                End Sub)
        End Using
    End Sub

    ' The German column's DeepL Translator (context menu): that column is translated; a translation already there stays.
    <Fact>
    Public Sub DeepLTranslatesALanguageColumn()
        Using server As New TranslatorServer()
            DeepLTranslatorWrapper.Address = server.Address
            ToolWindowHarness.Run(
                Sub(h)
                    SettingsService.GeneralSettings.DeepLAuthenticationKey = "key"
                    Dim p = GlobalDatabaseJobTests.Open(h)
                    h.Pump(p.StoreTextAsync(GlobalDatabaseJobTests.IdOf(p, "Ready"), p.Languages.GetByIetfTag("de-DE"), "Fertig", MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsEdited))
                    h.Window.GetType().GetField("MouseClickIetfTag", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(h.Window, "de-DE")
                    Invoke(h.Window, "cmiLanguageDeepLTranslator_Click", Nothing, EventArgs.Empty)
                    Dim resx = IO.Path.Combine(h.Folder, "VbWinApp", "Form1.de-DE.resx")
                    PumpUntil(h, Function() IO.File.Exists(resx) AndAlso IO.File.ReadAllText(resx).Contains("<value>Grüßen</value>"))   ' stored last
                    Assert.Equal("Grüßen", German(p))
                    Assert.Equal("Fertig", German(p, "Ready"))
                End Sub)
        End Using
    End Sub

    ' Add Language (the window's result: German, "translate with Google" ticked): the new language comes translated.
    <Fact>
    Public Sub AddingALanguageTranslatesItWithGoogle()
        Using server As New TranslatorServer()
            GoogleTranslatorWrapper.Address = server.Address & "/language/translate/"
            ToolWindowHarness.Run(
                Sub(h)
                    SettingsService.GeneralSettings.GoogleApiKey = "key"
                    Dim p = h.Project("VbWinApp")
                    h.Pump(p.OpenDataStoreAsync())
                    h.Pump(p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", "en-US"))
                    h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
                    h.Execute(h.Window.Command_select_project_scan, p)
                    h.Pump(CType(Invoke(h.Window, "AddLanguageAsync", New MyCultureInfo(New CultureInfo("de-DE")), False, False, True, False), Task))
                    Assert.Empty(GlobalDatabaseJobTests.Unexpected(h))
                    Assert.Equal("Grüßen", German(p))
                End Sub)
        End Using
    End Sub

    ' Tools > Options > General, the Azure key entered, OK: the translator is checked again and is available for German.
    <Fact>
    Public Sub EnteringAKeyInTheOptionsMakesTheTranslatorAvailable()
        Using server As New TranslatorServer()
            MicrosoftTranslatorWrapper.Address = server.Address
            ToolWindowHarness.Run(
                Sub(h)
                    Dim p = GlobalDatabaseJobTests.Open(h)
                    Dim de = p.Languages.GetByIetfTag("de-DE")
                    Assert.False(de.MicrosoftTranslatorSupport)
                    h.Answer(Of Form)(Sub(f)
                                          CType(f.Controls.OfType(Of PropertyGrid)().Single().SelectedObject, GeneralOptions).AzureServicesKey = "key"
                                          f.Controls.OfType(Of Button)().Single().PerformClick()
                                      End Sub)
                    CType(GlobalService.ServiceProvider, Package).ShowOptionPage(GetType(GeneralOptions))
                    PumpUntil(h, Function() de.MicrosoftTranslatorSupport)
                    Assert.Equal(enumTranslatorStatus.tsServiceAvailable, OnlineService.MTWrapper.Status)
                End Sub)
        End Using
    End Sub

    Private Shared Function German(p As MultiLangProject.ProjectInfoEx, Optional text As String = "Greet") As String
        Return p.TranslationStore.TranslationForIDAndLang(GlobalDatabaseJobTests.IdOf(p, text), "de-DE")?.Text
    End Function

    ''' <summary>Presses the buttons on the named form as a user would; any other is cancelled and listed, as the harness does.</summary>
    Private Shared Sub Press(h As ToolWindowHarness, f As Form, form As String, ParamArray buttons As String())
        If f.GetType().Name = form Then
            For Each b In buttons : CType(f.Controls.Find(b, True)(0), Button).PerformClick() : Next
            If f.DialogResult = DialogResult.None Then h.UnexpectedDialogs.Add(form & " stays open: " & f.Controls.Find("lblStatus", True)(0).Text) : f.DialogResult = DialogResult.Cancel
        Else
            h.UnexpectedDialogs.Add(f.GetType().Name & ": " & f.Text)
            f.DialogResult = DialogResult.Cancel
        End If
    End Sub

    ''' <summary>Pumps until the condition holds (a menu handler or the translator check runs on its own) or a dialog went unanswered.</summary>
    Private Shared Sub PumpUntil(h As ToolWindowHarness, condition As Func(Of Boolean))
        Dim limit = DateTime.Now.AddSeconds(60)
        Do Until condition() OrElse GlobalDatabaseJobTests.Unexpected(h).Any() OrElse DateTime.Now > limit
            h.Pump(Task.Delay(100))
        Loop
        Assert.Empty(GlobalDatabaseJobTests.Unexpected(h))
        Assert.True(condition())
    End Sub

End Class
