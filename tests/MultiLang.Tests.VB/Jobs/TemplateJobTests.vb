Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports MultiLang

' Jobs that copy the shipped templates (Templates\...) into CppApp (MFC, opened and scanned as SourceAndResourceJobTests.Open does).
Public Class TemplateJobTests

    ' Runtime Support > Add language selection form on CppApp, "Add Now": the mfc SelectLanguage.cpp/.h join the project with the
    ' project's cultures, SelectLanguage.ini's dialog and symbols join CppApp.rc and resource.h, InitInstance shows the dialog.
    <Fact>
    Public Sub AddingTheLanguageSelectionToAnMfcProject()
        ToolWindowHarness.Run(
            Sub(h)
                SourceAndResourceJobTests.Open(h, "CppApp", "frmAddLanguageSelect2", AddressOf AddNow)
                h.Execute(h.Window.Command_add_language_selection)
                Assert.Empty(h.UnexpectedDialogs)
                Dim vcxproj = h.ReadFile("CppApp/CppApp.vcxproj")
                Assert.Contains("<ClCompile Include=""SelectLanguage.cpp"" />", vcxproj)
                Assert.Contains("<ClInclude Include=""SelectLanguage.h"" />", vcxproj)
                Assert.Contains("const wchar_t* SupportedCultures[] = { L""en-US"" } ; //MLHIDE", h.ReadFile("CppApp/SelectLanguage.cpp"))
                Assert.Contains("class CSelectLanguage : public CDialog", h.ReadFile("CppApp/SelectLanguage.h"))
                Assert.Matches("IDD_SELECTLANGUAGE DIALOGEX.*\s+.*\s+CAPTION ""Language""", h.ReadFile("CppApp/CppApp.rc"))
                Assert.Matches("#define IDC_LANGUAGES\s+\d+", h.ReadFile("CppApp/resource.h"))
                Assert.Matches("(?s)#include ""SelectLanguage.h"".*InitInstance\(\) override\s*\{\s*//.*\s+CSelectLanguage sl ;\s+sl.LoadSettingsAndShow\(\) ;", h.ReadFile("CppApp/CppApp.cpp"))
            End Sub)
    End Sub

    ' The same job a second time finds the form, InitInstance and its call already present: nothing is added twice.
    <Fact>
    Public Sub AddingTheLanguageSelectionAgainAddsNothing()
        ToolWindowHarness.Run(
            Sub(h)
                SourceAndResourceJobTests.Open(h, "CppApp", "frmAddLanguageSelect2", AddressOf AddNow)
                h.Execute(h.Window.Command_add_language_selection)
                h.Execute(h.Window.Command_add_language_selection)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Single(Regex.Matches(h.ReadFile("CppApp/CppApp.cpp"), "LoadSettingsAndShow"))
                Assert.Single(Regex.Matches(h.ReadFile("CppApp/CppApp.rc"), "IDD_SELECTLANGUAGE DIALOGEX"))
                Assert.Single(Regex.Matches(h.ReadFile("CppApp/CppApp.vcxproj"), "SelectLanguage.cpp"))
            End Sub)
    End Sub

    ' Opening CppApp whose project settings select std::wstring as the string class: project init adds the MlString module
    ' from the std template (MlString.cpp/.h, std::wstring ml_string and the ML_STRING macro), its SupportedCultures regenerated.
    <Fact>
    Public Sub OpeningACppProjectSetToStdWstringAddsTheStdStringModule()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = h.Project("CppApp")
                h.Pump(p.OpenDataStoreAsync())
                h.Pump(p.ProjectInfo.SetIntegerAttributeAsync("UnmanagedStringClass", CInt(MultiLangServices.UnmanagedCodeStringType.std_wstring)))
                h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
                SourceAndResourceJobTests.Open(h, "CppApp")
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("<ClCompile Include=""MlString.cpp"" />", h.ReadFile("CppApp/CppApp.vcxproj"))
                Dim module1 = h.ReadFile("CppApp/MlString.cpp")
                Assert.Contains("std::wstring ml_string(int StringID, const wchar_t* Text)", module1)
                Assert.Contains("const wchar_t* SupportedCultures[] = { L""en-US"" } ;", module1)
                Assert.Contains("#define ML_STRING(id, text) MultiLang::ml_string(id, text)", h.ReadFile("CppApp/MlString.h"))
            End Sub)
    End Sub

    ''' <summary>Presses "Add Now" once the dialog is up and closes it when every required action is done.</summary>
    Friend Shared Sub AddNow(f As Form)
        Dim hits = CType(f.GetType().GetField("Hits", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), IEnumerable(Of Object))
        Dim clicked = False, ticks = 0
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ticks += 1
                               If Not clicked Then
                                   clicked = True
                                   CType(f.Controls.Find("btDoIt", True)(0), Button).PerformClick()
                               ElseIf hits.All(Function(i) CInt(i.InitialState) <> 1 OrElse CInt(i.FinalState) <> 0) OrElse ticks > 300 Then
                                   t.Dispose()
                                   f.Close()
                               End If
                           End Sub
        t.Start()
    End Sub

End Class
