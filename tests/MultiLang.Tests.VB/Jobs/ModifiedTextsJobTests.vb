Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading.Tasks
Imports MultiLang
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLang.Tests.VB.ToolWindowHarness

Public Class ModifiedTextsJobTests

    ' Texts changed in Form1.resx outside the tool window (3.14): the rescan finds them and lists them for the
    ' modified-texts window (WPF, so the run goes on at the method taking its choices, then stores as
    ' "show conflicted translations" does). Accepted "Greet" -> "Say hello": the store takes the new text, the German
    ' translation goes out of date. Rejected "Ready" -> "Busy": the stored text is written back into the resx.
    <Fact>
    Public Sub AcceptingAndRejectingTextsChangedOnDisk()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = h.Project("VbWinApp")
                h.Pump(p.OpenDataStoreAsync())
                h.Pump(p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", "en-US"))
                h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
                h.Execute(h.Window.Command_select_project_scan, p)
                h.Pump(CType(Invoke(h.Window, "AddLanguageAsync", New MyCultureInfo(New CultureInfo("de-DE")), False, False, False, False), Task))
                Dim store = p.TranslationStore
                Dim greet = GlobalDatabaseJobTests.IdOf(p, "Greet")
                h.Pump(store.AddTranslationAsync(greet, "de-DE", "Grüßen", ITranslation.enumTranslationStatus.tsEdited, New Ref(Of String)(Nothing),
                                                 New Ref(Of ITranslationStore.AddTranslationStatus), New Ref(Of ITranslation.enumTranslationStatus)))
                Dim resx = Path.Combine(h.Folder, "VbWinApp", "Form1.resx")
                File.WriteAllText(resx, File.ReadAllText(resx).Replace("<value>Greet<", "<value>Say hello<").Replace("<value>Ready<", "<value>Busy<"))
                h.Pump(h.Window.RefreshMenuOpeningAsync())
                h.Execute(h.Window.Command_rescan_controls_current_project)

                Dim find = CType(Invoke(h.Window, "FindModifiedTextsAsync", p), Task(Of vmModifiedTexts))
                h.Pump(find)
                Dim items = find.Result.ModifiedItems
                Assert.Equal({"Greet>Say hello", "Ready>Busy"}, items.Select(Function(i) i.OriginalText & ">" & i.ModifiedText).OrderBy(Function(s) s))
                For Each item In items
                    item.Action = If(item.OriginalText = "Greet", enumModifiedTextAction.Accept, enumModifiedTextAction.Reject)
                Next
                Dim updated As New List(Of clsLanguageGridRow)
                h.Pump(CType(Invoke(h.Window, "ApplyModifiedTextsAsync", p, find.Result, updated), Task))
                h.Pump(CType(Invoke(h.Window, "StoreDirtyResourcesAsync", updated, p), Task))

                Assert.Equal("Say hello", store.TranslationForIDAndLang(greet, "en-US").Text)
                Assert.Equal(ITranslation.enumTranslationStatus.tsOutOfDate, store.TranslationForIDAndLang(greet, "de-DE").Status)
                Assert.Equal("Ready", store.TranslationForIDAndLang(GlobalDatabaseJobTests.IdOf(p, "Ready"), "en-US").Text)
                Dim written = File.ReadAllText(resx)
                Assert.Contains("<value>Ready<", written)
                Assert.Contains("<value>Say hello<", written)
            End Sub)
    End Sub

End Class
