Imports System.IO
Imports System.Windows.Forms
Imports MultiLang

' The unmanaged C++ jobs on CppApp (MFC, CppApp.rc + resource.h). Open (see SourceAndResourceJobTests) seeds en-US as the
' original language, as the unmanaged wizard (WPF) would from the .rc file, and scans the project.
Public Class CppJobTests

    ' Runtime Support > Store resources with German added and "Goodbye" translated: CppApp.rc gets a German string table.
    ' Project init added the MlString module, whose SupportedCultures the C++ code model found and regenerated.
    <Fact>
    Public Sub StoringResourcesWritesTheRcFile()
        ToolWindowHarness.Run(
            Sub(h)
                SourceAndResourceJobTests.AddLanguage(SourceAndResourceJobTests.Open(h, "CppApp"), "CppApp", "de", "Goodbye", "Auf Wiedersehen")
                h.Execute(h.Window.Command_store_resources_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("(?s)LANG_GERMAN.*STRINGTABLE.*IDS_GOODBYE\s+""Auf Wiedersehen""", h.ReadFile("CppApp/CppApp.rc"))
                Assert.Contains("const wchar_t* SupportedCultures[] = { L""en-US"" } ;", h.ReadFile("CppApp/MlString.cpp"))
                Assert.Contains("<ClCompile Include=""MlString.cpp"" />", h.ReadFile("CppApp/CppApp.vcxproj"))
            End Sub)
    End Sub

    ' Source grid, Space on a string of CppApp.cpp: it becomes ML_STRING with a define named from its text (CppApp.rc and resource.h
    ' get it); Space again restores the literal.
    <Fact>
    Public Sub SpaceOnACppSourceStringLocalizesItAndBack()
        ToolWindowHarness.Run(
            Sub(h)
                Dim cpp = Path.Combine(h.Folder, "CppApp", "CppApp.cpp")
                File.WriteAllText(cpp, File.ReadAllText(cpp).Replace("AfxMessageBox(text);", "AfxMessageBox(_T(""Cleaning cycle finished""));"))
                SourceAndResourceJobTests.Open(h, "CppApp")
                SourceAndResourceJobTests.Press(h, h.Source, "Cleaning cycle finished", Keys.Space, Function() h.ReadFile("CppApp/CppApp.cpp").Contains("ML_STRING("))
                Assert.Matches("AfxMessageBox\(ML_STRING\(IDS_Cleaning_cycle_finished, _T\(""Cleaning cycle finished""\)\)\);", h.ReadFile("CppApp/CppApp.cpp"))
                Assert.Matches("#define IDS_Cleaning_cycle_finished\s+\d+", h.ReadFile("CppApp/resource.h"))
                SourceAndResourceJobTests.Press(h, h.Source, "Cleaning cycle finished", Keys.Space, Function() Not h.ReadFile("CppApp/CppApp.cpp").Contains("ML_STRING("))
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("AfxMessageBox(_T(""Cleaning cycle finished""));", h.ReadFile("CppApp/CppApp.cpp"))
            End Sub)
    End Sub

    ' Original language on the added Portuguese (Brazil), whose block a store wrote into CppApp.rc: the English block becomes
    ' the Portuguese (Brazil) one, and after the next store the file holds one block per language. Croatian (Bosnia and
    ' Herzegovina) has no sub-language name of its own, so its block is written as SUBLANG_CUSTOM_UNSPECIFIED and must be
    ' read back as hr-BA.
    <Theory>
    <InlineData("pt-BR", "Adeus", "LANG_PORTUGUESE, SUBLANG_PORTUGUESE_BRAZILIAN")>
    <InlineData("hr-BA", "Zbogom", "LANG_BOSNIAN, SUBLANG_CUSTOM_UNSPECIFIED")>
    Public Sub MakingAnAddedLanguageTheOriginalKeepsOneRcBlockPerLanguage(IetfTag As String, Translation As String, Block As String)
        ToolWindowHarness.Run(
            Sub(h)
                SourceAndResourceJobTests.AddLanguage(SourceAndResourceJobTests.Open(h, "CppApp"), "CppApp", IetfTag, "Goodbye", Translation)
                h.Execute(h.Window.Command_store_resources_current_project)
                NavigationJobTests.SetField(h.Window, "MouseClickIetfTag", IetfTag)
                ToolWindowHarness.Invoke(h.Window, "cmiLanguageOriginal_Click", Nothing, EventArgs.Empty)
                ToolWindowHarness.PumpUntil(h, Function() h.Project("CppApp").OriginalIetfTag = IetfTag)
                h.Execute(h.Window.Command_store_resources_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Equal({Block, "LANG_ENGLISH, SUBLANG_ENGLISH_US"},
                             Text.RegularExpressions.Regex.Matches(h.ReadFile("CppApp/CppApp.rc"), "LANGUAGE (\w+, \w+)").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value))
            End Sub)
    End Sub

    ' Original language on the added Portuguese (Brazil) before any store, CppApp.rc holding only the English block: that
    ' block becomes the Portuguese (Brazil) one.
    <Fact>
    Public Sub MakingAnAddedLanguageTheOriginalBeforeAStoreRelabelsTheRcBlock()
        ToolWindowHarness.Run(
            Sub(h)
                SourceAndResourceJobTests.AddLanguage(SourceAndResourceJobTests.Open(h, "CppApp"), "CppApp", "pt-BR", "Goodbye", "Adeus")
                NavigationJobTests.SetField(h.Window, "MouseClickIetfTag", "pt-BR")
                ToolWindowHarness.Invoke(h.Window, "cmiLanguageOriginal_Click", Nothing, EventArgs.Empty)
                ToolWindowHarness.PumpUntil(h, Function() h.Project("CppApp").OriginalIetfTag = "pt-BR")
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("LANGUAGE LANG_PORTUGUESE, SUBLANG_PORTUGUESE_BRAZILIAN", h.ReadFile("CppApp/CppApp.rc"))
            End Sub)
    End Sub

    ' Opening CppApp, whose CppApp.cpp uses the precompiled header stdafx.h (found by evaluating the project file): project
    ' init adds the MlString module and includes MlString.h in the precompiled header.
    <Fact>
    Public Sub OpeningACppProjectWithAPrecompiledHeaderIncludesMlStringHInIt()
        ToolWindowHarness.Run(
            Sub(h)
                SourceAndResourceJobTests.Open(h, "CppApp")
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("#include <afxwin.h>\s*#include ""MlString.h""\s*$", h.ReadFile("CppApp/stdafx.h"))
            End Sub)
    End Sub

    ' Runtime Support > Regenerate .rc/.rh string tables with the dialog caption translated: the German copy of IDD_MAIN
    ' carries the German caption.
    <Fact>
    Public Sub RegeneratingTheRcStringTablesLocalizesTheDialogs()
        ToolWindowHarness.Run(
            Sub(h)
                SourceAndResourceJobTests.AddLanguage(SourceAndResourceJobTests.Open(h, "CppApp"), "CppApp", "de", "Sample Dialog", "Beispieldialog")
                h.Execute(h.Window.Command_unmanaged_resources_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("(?s)LANG_GERMAN.*IDD_MAIN DIALOGEX.*CAPTION ""Beispieldialog""", h.ReadFile("CppApp/CppApp.rc"))
            End Sub)
    End Sub

    ' Runtime Support > Import resources on CppApp with German added, after a German copy of IDD_MAIN joined CppApp.rc:
    ' its caption and button text go into the project store (string tables are not imported).
    <Fact>
    Public Sub ImportingResourcesReadsTheRcDialogs()
        ToolWindowHarness.Run(
            Sub(h)
                SourceAndResourceJobTests.AddLanguage(SourceAndResourceJobTests.Open(h, "CppApp"), "CppApp", "de", "Goodbye", "Auf Wiedersehen")
                Dim rc = Path.Combine(h.Folder, "CppApp", "CppApp.rc")
                File.WriteAllText(rc, File.ReadAllText(rc) & "LANGUAGE LANG_GERMAN, SUBLANG_NEUTRAL" & vbCrLf &
                                  "IDD_MAIN DIALOGEX 0, 0, 200, 60" & vbCrLf & "CAPTION ""Beispieldialog""" & vbCrLf & "BEGIN" & vbCrLf &
                                  "    PUSHBUTTON      ""Grüßen"",IDC_GREET,7,7,50,14" & vbCrLf & "END" & vbCrLf, Text.Encoding.Unicode)
                h.Execute(h.Window.Command_import_resources)
                Assert.Empty(h.UnexpectedDialogs)
                Dim store = h.ReadFile("CppApp/CppApp_ml.xml")
                Assert.Contains("Beispieldialog", store)
                Assert.Contains("Grüßen", store)
            End Sub)
    End Sub

    ' Import resources on CppApp with German added, after CppApp.rc got a French section (French is not in the project)
    ' whose first IDD_MAIN has a German LANGUAGE statement of its own, then a German section whose first IDD_MAIN has a
    ' French one: each statement holds for its dialog only, so the German texts are imported and the French ones are not.
    <Fact>
    Public Sub ImportingResourcesKeepsADialogsOwnLanguageToThatDialog()
        ToolWindowHarness.Run(
            Sub(h)
                SourceAndResourceJobTests.AddLanguage(SourceAndResourceJobTests.Open(h, "CppApp"), "CppApp", "de", "Goodbye", "Auf Wiedersehen")
                Dim rc = Path.Combine(h.Folder, "CppApp", "CppApp.rc")
                File.WriteAllText(rc, File.ReadAllText(rc) & String.Join(vbCrLf,
                    "LANGUAGE LANG_FRENCH, SUBLANG_FRENCH", "IDD_MAIN DIALOGEX 0, 0, 200, 60", "LANGUAGE LANG_GERMAN, SUBLANG_NEUTRAL",
                    "CAPTION ""Beispieldialog""", "BEGIN", "END", "IDD_MAIN DIALOGEX 0, 0, 200, 60", "CAPTION ""Boîte""", "BEGIN", "END",
                    "LANGUAGE LANG_GERMAN, SUBLANG_NEUTRAL", "IDD_MAIN DIALOGEX 0, 0, 200, 60", "LANGUAGE LANG_FRENCH, SUBLANG_FRENCH",
                    "CAPTION ""Boîte""", "BEGIN", "END", "IDD_MAIN DIALOGEX 0, 0, 200, 60", "BEGIN",
                    "    PUSHBUTTON      ""Grüßen"",IDC_GREET,7,7,50,14", "END", ""), Text.Encoding.Unicode)
                h.Execute(h.Window.Command_import_resources)
                Assert.Empty(h.UnexpectedDialogs)
                Dim store = h.ReadFile("CppApp/CppApp_ml.xml")
                Assert.Contains("Beispieldialog", store)
                Assert.Contains("Grüßen", store)
                Assert.DoesNotContain("Boîte", store)
            End Sub)
    End Sub

    ' Tools > Update supported cultures (its notice answered OK) on CppApp whose MlString.cpp lost its SupportedCultures: the
    ' definition goes back in at the end of namespace MultiLang, with the hiding comment.
    <Fact>
    Public Sub UpdatingSupportedCulturesInsertsAMissingDefinitionInTheCppModule()
        ToolWindowHarness.Run(
            Sub(h)
                SourceAndResourceJobTests.Open(h, "CppApp", "MessageBoxForm", Sub(f) f.DialogResult = DialogResult.OK)
                Dim module1 = Path.Combine(h.Folder, "CppApp", "MlString.cpp")
                File.WriteAllLines(module1, File.ReadAllLines(module1).Where(Function(l) Not l.Contains("SupportedCultures")))
                h.Execute(h.Window.Command_update_supported_cultures)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("(?s)namespace MultiLang\s*\{.*\n  const wchar_t\* SupportedCultures\[\] = \{ L""en-US"" \} ; //MLHIDE\s*\n\}", h.ReadFile("CppApp/MlString.cpp"))
            End Sub)
    End Sub

End Class
