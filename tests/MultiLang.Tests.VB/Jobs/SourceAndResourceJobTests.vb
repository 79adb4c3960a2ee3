Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports MultiLang
Imports MultiLangProjectDatabase
Imports TreeGridViewVirtual
Imports MultiLang.Tests.VB.ToolWindowHarness

Public Class SourceAndResourceJobTests

    ' Source grid, Space on "Goodbye": Messages.vb returns ml_string(ID, "Goodbye").
    <Fact>
    Public Sub SpaceOnASourceStringLocalizesIt()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h, "VbWinApp")
                Press(h, h.Source, "Goodbye", Keys.Space, Function() h.ReadFile("VbWinApp/Messages.vb").Contains("ml_string("))
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("Return ml_string\(\d+, ?""Goodbye""\)", h.ReadFile("VbWinApp/Messages.vb"))
            End Sub)
    End Sub

    ' Space again on the localized string takes the ml_string call back out.
    <Fact>
    Public Sub SpaceOnALocalizedStringRestoresTheLiteral()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h, "VbWinApp")
                Press(h, h.Source, "Goodbye", Keys.Space, Function() h.ReadFile("VbWinApp/Messages.vb").Contains("ml_string("))
                Press(h, h.Source, "Goodbye", Keys.Space, Function() Not h.ReadFile("VbWinApp/Messages.vb").Contains("ml_string("))
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("Return ""Goodbye""", h.ReadFile("VbWinApp/Messages.vb"))
            End Sub)
    End Sub

    ' Source grid, Shift+Space on "Goodbye" (the hiding notice closed): the line gets the MLHIDE comment.
    <Fact>
    Public Sub ShiftSpaceOnASourceStringHidesIt()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h, "VbWinApp", "frmHidingTextsInfo", Sub(f) f.Close())
                Press(h, h.Source, "Goodbye", Keys.Space Or Keys.Shift, Function() h.ReadFile("VbWinApp/Messages.vb").Contains("MLHIDE"))
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("Return ""Goodbye"".*MLHIDE", h.ReadFile("VbWinApp/Messages.vb"))
            End Sub)
    End Sub

    ' Runtime Support > Store resources on VbWinApp with German added and btnGreet translated, Export: Form1.de.resx
    ' holds the translation (all components ticked) and joins the project.
    <Fact>
    Public Sub StoringResourcesWritesTheLanguageResx()
        ToolWindowHarness.Run(
            Sub(h)
                AddLanguage(Open(h, "VbWinApp", "frmExportToResX", Sub(f)
                                                                       Click(f, "btCompAll")
                                                                       Click(f, "btExport")
                                                                   End Sub), "VbWinApp", "de", "Greet", "Grüßen")
                h.Execute(h.Window.Command_store_resources_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("btnGreet.Text""[^>]*>\s*<value>Grüßen<", h.ReadFile("VbWinApp/Form1.de.resx"))
                Assert.Contains("Form1.de.resx", h.ReadFile("VbWinApp/VbWinApp.vbproj"))
            End Sub)
    End Sub

    ' Cancel in the store-resources dialog writes no resx.
    <Fact>
    Public Sub CancellingTheStoreDialogWritesNothing()
        ToolWindowHarness.Run(
            Sub(h)
                AddLanguage(Open(h, "VbWinApp", "frmExportToResX", Sub(f) Click(f, "btCancel")), "VbWinApp", "de", "Greet", "Grüßen")
                h.Execute(h.Window.Command_store_resources_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.False(File.Exists(Path.Combine(h.Folder, "VbWinApp", "Form1.de.resx")))
            End Sub)
    End Sub

    ' Runtime Support > Import resources on VbWinApp after a Form1.de.resx joined the project, all ticked, Import:
    ' the German text of btnGreet goes into the project store.
    <Fact>
    Public Sub ImportingResourcesReadsTheLanguageResx()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h, "VbWinApp", "frmImportFromResX", Sub(f)
                                                              Click(f, "btCompAll")
                                                              Click(f, "btLangAll")
                                                              Click(f, "btImport")
                                                          End Sub)
                Dim resx = Path.Combine(h.Folder, "VbWinApp", "Form1.de.resx")
                File.WriteAllText(resx, h.ReadFile("VbWinApp/Form1.resx").Replace("<value>Greet</value>", "<value>Grüßen</value>"))
                h.Project("VbWinApp").Project.ProjectItems.AddFromFile(resx)
                h.Execute(h.Window.Command_import_resources)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("Grüßen", h.ReadFile("VbWinApp/VbWinApp_ml.xml"))
            End Sub)
    End Sub

    ' Tools > Import existing localization on CsLib, pattern Properties.Resources.(?<param>\w+), Search, Import:
    ' the call becomes ml.ml_string with the resource text, and the German text of Resources.de.resx is stored.
    <Fact>
    Public Sub ImportingAnExistingLocalizationRewritesTheCallsAndStoresTranslations()
        ToolWindowHarness.Run(
            Sub(h)
                Dim answer = Sub(f As Form)
                                 f.Controls.Find("cboRegEx", True)(0).Text = "Properties\.Resources\.(?<param>\w+)"
                                 Dim files = CType(f.Controls.Find("cboResourceFile", True)(0), ComboBox)
                                 files.SelectedItem = files.Items.Cast(Of EnvDTE.ProjectItem)().Single(Function(i) i.Name = "Resources.resx")
                                 Click(f, "btSearch")
                                 ' Search runs asynchronously; Import is enabled once it found calls.
                                 Dim import = CType(f.Controls.Find("btImport", True)(0), Button)
                                 Dim t As New Timer With {.Interval = 100}
                                 AddHandler t.Tick, Sub()
                                                        If import.Enabled Then t.Dispose() : import.PerformClick()
                                                    End Sub
                                 t.Start()
                             End Sub
                Open(h, "CsLib", "frmImportLocalization", answer)
                Dim resx = Path.Combine(h.Folder, "CsLib", "Properties", "Resources.de.resx")
                File.WriteAllText(resx, h.ReadFile("CsLib/Properties/Resources.resx").Replace("Something went wrong", "Etwas ging schief"))
                h.Project("CsLib").Project.ProjectItems.AddFromFile(resx)
                h.Execute(h.Window.Command_import_existing_localization)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("lblCaption.Text = ml.ml_string\(\d+, ""Something went wrong""\);", h.ReadFile("CsLib/StatusControl.cs"))
                Assert.Contains("Etwas ging schief", h.ReadFile("CsLib/CsLib_ml.xml"))
            End Sub)
    End Sub

    ''' <summary>Picks the project with "scan", its original language (the wizard's answer) seeded as en-US in the store, and
    ''' makes it the menu commands' project. The named dialog (a Friend type) gets the answer; any other is cancelled and listed.</summary>
    Friend Shared Function Open(h As ToolWindowHarness, name As String, Optional dialog As String = Nothing, Optional answer As Action(Of Form) = Nothing) As ToolWindowHarness
        Dim p = h.Project(name)
        h.Answer(Of Form)(Sub(f)
                              If f.GetType().Name = dialog Then
                                  answer(f)
                              Else
                                  ' frmSetLocalizable is the scan's, not the job's.
                                  If f.GetType().Name <> "frmSetLocalizable" Then h.UnexpectedDialogs.Add(f.GetType().Name & ": " & f.Text)
                                  f.DialogResult = DialogResult.Cancel
                              End If
                          End Sub)
        h.Pump(p.OpenDataStoreAsync())
        h.Pump(p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", "en-US"))
        h.Pump(p.TranslationStore.AddLanguageAsync("en-US", 1033, "English (United States)", 0))
        h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
        h.Execute(h.Window.Command_select_project_scan, p)
        h.Window.RuntimeSupportMenuOpening()
        Return h
    End Function

    ''' <summary>Adds the language to the project store with one translation (as the add-language and typing jobs do).</summary>
    Friend Shared Sub AddLanguage(h As ToolWindowHarness, name As String, ietf As String, original As String, translation As String)
        Dim p = h.Project(name)
        h.Pump(p.Languages.AddToPdbAsync(New MyCultureInfo(New CultureInfo(ietf)), p.TranslationStore))
        Dim id = p.TranslationStore.TranslationsForLang("en-US", ITranslationStore.SortTranslations.stNone).First(Function(t) t.Text = original).ID
        h.Pump(p.StoreTextAsync(id, p.Languages.GetByIetfTag(ietf), translation, ITranslation.enumTranslationStatus.tsEdited))
    End Sub

    ''' <summary>Selects the grid row showing text and presses the key on it, as a user would; pumps until done holds.</summary>
    Friend Shared Sub Press(h As ToolWindowHarness, g As TreeGridView, text As String, key As Keys, done As Func(Of Boolean))
        Dim row As DataGridViewRow = Nothing
        Dim limit = DateTime.Now.AddSeconds(60)
        Do While row Is Nothing AndAlso DateTime.Now < limit
            h.Pump(Task.Delay(100))
            g.ExpandAll()
            row = g.Rows.Cast(Of DataGridViewRow)().FirstOrDefault(Function(r) r.Cells.Cast(Of DataGridViewCell)().Any(Function(c) Convert.ToString(c.Value) = text))
        Loop
        g.CurrentCell = row.Cells(1)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {New KeyEventArgs(key)})
        limit = DateTime.Now.AddSeconds(60)
        Do Until done() OrElse DateTime.Now > limit
            h.Pump(Task.Delay(100))
        Loop
    End Sub

End Class
