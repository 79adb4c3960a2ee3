Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports MultiLang
Imports MultiLang.Tests.VB.ToolWindowHarness

Public Class RuntimeJobTests

    ' Runtime Support > Support for Runtime Language Switching on VbWinApp, "Add Support" with every action: the
    ' MLRuntime project joins the solution and VbWinApp references it; Form1 gets ml_UpdateControls and its handler.
    <Fact>
    Public Sub RuntimeLanguageSwitchingAddsTheRuntimeProjectAndTheHandlers()
        ToolWindowHarness.Run(
            Sub(h)
                Answer(h, "frmLanguageSwitching", Sub(f) Press(f, "btAdd", Function() Field(f, "mActionList") IsNot Nothing, Function() f.Cursor Is Cursors.Default))
                Open(h)
                h.Execute(h.Window.Command_runtime_language_switching)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("MLRuntime.vbproj", h.ReadFile("Sample.sln"))
                Assert.Contains("MLRuntime", h.ReadFile("VbWinApp/VbWinApp.vbproj"))
                Dim form1 = h.ReadFile("VbWinApp/Form1.vb")
                Assert.Contains("Sub ml_UpdateControls", form1)
                Assert.Contains("AddHandler MLRuntime.MLRuntime.LanguageChanged", form1)
                Assert.True(File.Exists(Path.Combine(h.Folder, "VbWinApp", "MlRuntime", "MLRuntime.vb")))
            End Sub)
    End Sub

    ' The same on CsLib (ml_string() support): StatusControl.cs gets ml_UpdateControls with ml.ml_string calls,
    ' and the "using MultiLang;" they need.
    <Fact>
    Public Sub RuntimeLanguageSwitchingOnAnMlStringCsProjectAddsUsingMultiLang()
        ToolWindowHarness.Run(
            Sub(h)
                Answer(h, "frmLanguageSwitching", Sub(f) Press(f, "btAdd", Function() Field(f, "mActionList") IsNot Nothing, Function() f.Cursor Is Cursors.Default))
                ProjectJobTests.Open(h, "CsLib")
                h.Execute(h.Window.Command_runtime_language_switching)
                Assert.Empty(h.UnexpectedDialogs)
                Dim control = h.ReadFile("CsLib/StatusControl.cs")
                Assert.Contains("ml.ml_string", control)
                Assert.Contains("using MultiLang;", control)
            End Sub)
    End Sub

    ' Runtime Support > Add language selection form, "Add Now": SelectLanguage.vb from the template and a Sub Main
    ' that shows it join VbWinApp; the form lists the project's languages.
    <Fact>
    Public Sub AddingTheLanguageSelectionFormAddsItAndShowsItFromSubMain()
        ToolWindowHarness.Run(
            Sub(h)
                Answer(h, "frmAddLanguageSelect2", Sub(f) Press(f, "btDoIt", Function() True,
                                               Function() CType(Field(f, "Hits"), IEnumerable(Of Object)).All(Function(i) CInt(i.InitialState) <> 1 OrElse CInt(i.FinalState) <> 0)))
                Open(h)
                h.Execute(h.Window.Command_add_language_selection)
                Assert.Empty(h.UnexpectedDialogs)
                Dim vbproj = h.ReadFile("VbWinApp/VbWinApp.vbproj")
                Assert.Contains("SelectLanguage.vb", vbproj)
                Assert.Contains("modMain.vb", vbproj)
                Assert.Contains("frmLang.LoadSettingsAndShow", h.ReadFile("VbWinApp/modMain.vb"))
                Assert.Matches("Private SupportedCultures\(\) As String = \{ ""\w", h.ReadFile("VbWinApp/SelectLanguage.vb"))
            End Sub)
    End Sub

    ' Tools > Remove Multi-Language support (current project), OK: the MlString module leaves VbWinApp.
    <Fact>
    Public Sub RemovingSupportRemovesTheMlStringModule()
        ToolWindowHarness.Run(
            Sub(h)
                Answer(h, "frmRemoveSupportAllProjects", Sub(f) Press(f, "btOK", Function() True, Function() Not f.Visible))
                Open(h)
                h.Pump(h.Project("VbWinApp").AddMlStringModuleAsync())
                Assert.Contains("MlString.vb", h.ReadFile("VbWinApp/VbWinApp.vbproj"))
                h.Execute(h.Window.Command_remove_ml_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.DoesNotContain("MlString.vb", h.ReadFile("VbWinApp/VbWinApp.vbproj"))
            End Sub)
    End Sub

    ''' <summary>Scans VbWinApp (its original language in the store, as the new-project wizard leaves it) and opens
    ''' the Runtime Support menu, which makes it the commands' project.</summary>
    Private Shared Sub Open(h As ToolWindowHarness)
        Answer(h, "frmSetLocalizable", AddressOf Activate) ' a progress window: it works once shown and closes itself
        Dim p = h.Project("VbWinApp")
        h.Pump(p.OpenDataStoreAsync())
        h.Pump(p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", "en-US"))
        h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
        h.Execute(h.Window.Command_select_project_scan, p)
        h.Window.RuntimeSupportMenuOpening()
    End Sub

End Class
