Imports System.Data.SQLite
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports Microsoft.VisualStudio.Shell
Imports MultiLang
Imports MultiLangServices
Imports TreeGridViewVirtual
Imports MultiLang.Tests.VB.ToolWindowHarness

Public Class GlobalDatabaseSyncJobTests

    ' Context menu > Synchronise with Global DB on "Welcome to the sample": the global database holds it twice;
    ' the user picks the match with "Hallo" (Use Selected Match), then Copy Now and Close: German gets "Hallo".
    <Fact>
    Public Sub SynchronisingAStringCopiesTheChosenGlobalMatchToTheProject()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h)
                Dim id = GlobalDatabaseJobTests.IdOf(p, "Welcome to the sample")
                AddToGdb("Welcome to the sample", "Willkommen")
                AddToGdb("Welcome to the sample", "Hallo")
                Answer(h, New Dictionary(Of String, Action(Of Form)) From {
                    {"frmGlobalFindMatch", Sub(f) Steps(h, f, Function()
                                                                  Dim g = CType(f.Controls.Find("dgvGlobal", True)(0), DataGridView)
                                                                  g.CurrentCell = g.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("de-DE").Value) = "Hallo").Cells(0)
                                                                  Return Click(f, "cmdSelect")
                                                              End Function)},
                    {"frmGlobalSyncString", Sub(f) Steps(h, f, Function() Click(f, "cmdSynchronize"),
                                                         Function() p.TranslationStore.TranslationForIDAndLang(id, "de-DE") IsNot Nothing AndAlso Click(f, "cmdClose"))}})
                RightClick(h, "Welcome to the sample", "de-DE")
                Invoke(h.Window, "cmiSyncWithGlobalDatabase_Click", Nothing, EventArgs.Empty)
                PumpUntil(h, Function() Shown.Count = 2 AndAlso Application.OpenForms.Count = 0)
                Assert.Equal("Hallo", p.TranslationStore.TranslationForIDAndLang(id, "de-DE")?.Text)
            End Sub)
    End Sub

    ' The same on a string the global database lacks (translations are not saved there on their own): no match to
    ' pick; the project's texts go to the global database as a new string (Copy Now, "to Global" being preset).
    <Fact>
    Public Sub SynchronisingAStringTheGlobalDatabaseLacksAddsIt()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h)
                SettingsService.TranslationMemorySettings.GlobalDBStoreAll = False
                h.Pump(p.StoreTextAsync(GlobalDatabaseJobTests.IdOf(p, "Welcome to the sample"), p.Languages.GetByIetfTag("de-DE"), "Willkommen", MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsEdited))
                Answer(h, New Dictionary(Of String, Action(Of Form)) From {
                    {"frmGlobalSyncString", Sub(f) Steps(h, f, Function() Click(f, "cmdSynchronize"), Function() GdbGerman("Welcome to the sample") IsNot Nothing AndAlso Click(f, "cmdClose"))}})
                Assert.Null(GdbGerman("Welcome to the sample"))
                RightClick(h, "Welcome to the sample", "de-DE")
                Invoke(h.Window, "cmiSyncWithGlobalDatabase_Click", Nothing, EventArgs.Empty)
                PumpUntil(h, Function() Shown.Count = 1 AndAlso Application.OpenForms.Count = 0)
                Assert.Equal("Willkommen", GdbGerman("Welcome to the sample"))
            End Sub)
    End Sub

    ' The global database holds "Willkommen" for "Welcome to the sample", the project "Hallo": in the sync dialog the user
    ' right-clicks the German row, picks Add as alternative translation, then Copy Now: "Willkommen" stays, "Hallo" is added.
    <Fact>
    Public Sub AddingTheProjectTextAsAnAlternativeKeepsTheGlobalText()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h)
                SettingsService.TranslationMemorySettings.GlobalDBStoreAll = False
                AddToGdb("Welcome to the sample", "Willkommen")
                h.Pump(p.StoreTextAsync(GlobalDatabaseJobTests.IdOf(p, "Welcome to the sample"), p.Languages.GetByIetfTag("de-DE"), "Hallo", MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsEdited))
                Answer(h, New Dictionary(Of String, Action(Of Form)) From {
                    {"frmGlobalSyncString", Sub(f) Steps(h, f, Function()
                                                                  Dim row = CType(f.Controls.Find("tgvAlternatives", True)(0), TreeGridView).Nodes.Cast(Of TreeGridNode)().
                                                                      FirstOrDefault(Function(n) CStr(n.GetType().GetField("GlobalText").GetValue(n)) = "Willkommen")
                                                                  If row Is Nothing Then Return False
                                                                  f.GetType().GetField("MouseClickRow", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, row)
                                                                  Invoke(f, "cmiAddAsAlternativeTranslation_Click", Nothing, EventArgs.Empty)
                                                                  Return Click(f, "cmdSynchronize")
                                                              End Function,
                                                         Function() GdbGermans("Welcome to the sample") <> "Willkommen" AndAlso Click(f, "cmdClose"))}})
                RightClick(h, "Welcome to the sample", "de-DE")
                Invoke(h.Window, "cmiSyncWithGlobalDatabase_Click", Nothing, EventArgs.Empty)
                PumpUntil(h, Function() Shown.Count = 1 AndAlso Application.OpenForms.Count = 0)
                Assert.Equal("Hallo,Willkommen", GdbGermans("Welcome to the sample"))
            End Sub)
    End Sub

    ' Context menu > Translation Memory on the German cell of "Welcome to the sample": the word index finds the
    ' global "Welcome to the sample"; the user double-clicks its translation and presses OK: it is stored.
    <Fact>
    Public Sub PickingATranslationMemoryMatchStoresIt()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h)
                AddToGdb("Welcome to the sample", "Willkommen zum Beispiel")
                Answer(h, New Dictionary(Of String, Action(Of Form)) From {{"frmTranslationMemory",
                    Sub(f)
                        ' Xvfb has no window manager to activate the dialog; its search runs on activation.
                        Invoke(f, "OnActivated", EventArgs.Empty)
                        Steps(h, f, Function()
                                        Dim g = CType(f.Controls.Find("tgvTranslations", True)(0), TreeGridView)
                                        Dim rows = Enumerable.Range(0, g.RowCount).Where(Function(r) g.GetNodeForVirtualIndex(r).Level = 2).ToList()
                                        If rows.Count = 0 Then Return False
                                        Invoke(g, "OnCellDoubleClick", New DataGridViewCellEventArgs(1, rows(0)))
                                        Return Click(f, "btOK")
                                    End Function)
                    End Sub}})
                RightClick(h, "Welcome to the sample", "de-DE")
                Invoke(h.Window, "cmiTranslationMemory_Click", Nothing, EventArgs.Empty)
                PumpUntil(h, Function() Shown.Count = 1 AndAlso Application.OpenForms.Count = 0)
                Assert.Equal("Willkommen zum Beispiel", p.TranslationStore.TranslationForIDAndLang(GlobalDatabaseJobTests.IdOf(p, "Welcome to the sample"), "de-DE")?.Text)
            End Sub)
    End Sub

    ' Tools > Options > Translation Memory: the user points the SQLite database at another file and presses OK;
    ' the tool window closes the old global database and opens the new one.
    <Fact>
    Public Sub ChangingTheTranslationMemoryOptionsReconnects()
        ToolWindowHarness.Run(
            Sub(h)
                Dim other = Path.Combine(h.Folder, "Other.sqlite")
                File.Copy(GlobalDatabaseJobTests.GdbFile(), other)
                Answer(h, New Dictionary(Of String, Action(Of Form)) From {{"Form",
                    Sub(f)
                        CType(f.Controls.OfType(Of PropertyGrid)().Single().SelectedObject, TranslationMemoryOptions).GlobalDBSQLiteFileName = other
                        f.DialogResult = DialogResult.OK
                    End Sub}})
                CType(GlobalService.ServiceProvider, Package).ShowOptionPage(GetType(TranslationMemoryOptions))
                PumpUntil(h, Function() If(Gdb()?.ConnectionString, "").Contains(other))
                Assert.Equal(ConnectionState.Open, Gdb().State)
            End Sub)
    End Sub

    Private Shared ReadOnly Shown As New List(Of String)

    ''' <summary>VbWinApp scanned (original language en-US, the wizard's answer), then German added by +/- > Add Language.</summary>
    Private Shared Function Open(h As ToolWindowHarness) As MultiLangProject.ProjectInfoEx
        Dim p = h.Project("VbWinApp")
        h.Pump(p.OpenDataStoreAsync())
        h.Pump(p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", "en-US"))
        h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
        h.Execute(h.Window.Command_select_project_scan, p)
        h.Pump(CType(Invoke(h.Window, "AddLanguageAsync", New MyCultureInfo(New CultureInfo("de-DE")), False, False, False, False), Task))
        Assert.Empty(GlobalDatabaseJobTests.Unexpected(h))
        h.UnexpectedDialogs.Clear()
        Return p
    End Function

    ''' <summary>Saves an English text and its German translation as one string of the global database.</summary>
    Private Shared Sub AddToGdb(english As String, german As String)
        Dim g As IGlobalDatabase = New GdbSqlite()
        g.Open("Data Source=" & GlobalDatabaseJobTests.GdbFile() & "; Version=3;")
        Dim sid = -1, t1 = -1, t2 = -1
        g.SaveString(sid, t1, g.AddCultureInfoToGlobalDb(New CultureInfo("en-US")), english)
        g.SaveString(sid, t2, g.AddCultureInfoToGlobalDb(New CultureInfo("de-DE")), german)
        g.Close()
    End Sub

    ''' <summary>The German text of the global string with that English text.</summary>
    Private Shared Function GdbGerman(english As String) As Object
        Using c As New SQLiteConnection("Data Source=" & GlobalDatabaseJobTests.GdbFile() & "; Version=3;")
            c.Open()
            Dim q As New SQLiteCommand("SELECT d.LanguageText FROM GeneralTexts e JOIN GeneralTexts d ON d.StringID = e.StringID " &
                                       "JOIN Languages l ON l.LanguageID = d.LanguageID WHERE e.LanguageText = @e AND l.IetfLanguageTag LIKE 'de%'", c)
            q.Parameters.AddWithValue("@e", english)
            Return q.ExecuteScalar()
        End Using
    End Function

    ''' <summary>The de-DE texts of the global string with that English text, sorted and joined by commas.</summary>
    Private Shared Function GdbGermans(english As String) As String
        Using c As New SQLiteConnection("Data Source=" & GlobalDatabaseJobTests.GdbFile() & "; Version=3;")
            c.Open()
            Dim q As New SQLiteCommand("SELECT d.LanguageText FROM GeneralTexts d JOIN Languages l ON l.LanguageID = d.LanguageID WHERE l.IetfLanguageTag = 'de-DE' " &
                                       "AND d.StringID IN (SELECT StringID FROM GeneralTexts WHERE LanguageText = @e) ORDER BY d.LanguageText", c)
            q.Parameters.AddWithValue("@e", english)
            Dim texts As New List(Of String)
            Using r = q.ExecuteReader()
                While r.Read()
                    texts.Add(r.GetString(0))
                End While
            End Using
            Return String.Join(",", texts)
        End Using
    End Function

    ''' <summary>The tool window's open global database.</summary>
    Friend Shared Function Gdb() As IGlobalDatabase
        Return CType(GetType(ctlToolWindow).Assembly.GetType("MultiLang.modGlobal").GetField("gdb", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static).GetValue(Nothing), IGlobalDatabase)
    End Function

    ''' <summary>What a right click on the language's cell of the resource with that text records for the context menu.</summary>
    Private Shared Sub RightClick(h As ToolWindowHarness, text As String, tag As String)
        h.Resources.ExpandAll()
        Dim col = h.Resources.Columns.OfType(Of clsDgvLanguageTextColumn)().Single(Function(c) c.LanguageIetfTag = tag)
        Dim row = h.Resources.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells.Cast(Of DataGridViewCell)().Any(Function(c) Convert.ToString(c.Value) = text))
        Dim values As New Dictionary(Of String, Object) From {{"MouseClickGrid", h.Resources}, {"MouseClickRow", row}, {"MouseClickNode", h.Resources.GetNodeForVirtualIndex(row.Index)},
            {"MouseClickCell", row.Cells(col.Index)}, {"MouseClickColumn", col.Index}, {"MouseClickIetfTag", tag}, {"MouseClickLang", h.Project("VbWinApp").Languages.GetByIetfTag(tag)}}
        For Each v In values
            GetType(ctlToolWindow).GetField(v.Key, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(h.Window, v.Value)
        Next
    End Sub

    ''' <summary>Answers the dialogs of those (Friend) types, and activates the scan's Localizable progress window (Xvfb has
    ''' no window manager to); any other is cancelled and listed.</summary>
    Private Shared Sub Answer(h As ToolWindowHarness, answers As Dictionary(Of String, Action(Of Form)))
        Shown.Clear()
        h.Answer(Of Form)(Sub(f)
                              Dim name = f.GetType().Name
                              If answers.ContainsKey(name) Then
                                  Shown.Add(name)
                                  answers(name)(f)
                              ElseIf name = "frmSetLocalizable" Then
                                  Invoke(f, "OnActivated", EventArgs.Empty)
                              Else
                                  h.UnexpectedDialogs.Add(name & ": " & f.Text)
                                  f.DialogResult = DialogResult.Cancel
                              End If
                          End Sub)
    End Sub

    ''' <summary>One step per tick, as a user would; a step returning False (not ready, e.g. an Async Sub button still working)
    ''' is tried again, for 30 s at most: then the dialog is closed and the step listed.</summary>
    Private Shared Sub Steps(h As ToolWindowHarness, f As Form, ParamArray actions As Func(Of Boolean)())
        Dim i = 0
        Dim limit = DateTime.Now.AddSeconds(30)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               Try
                                   If actions(i)() Then i += 1
                                   If i < actions.Length AndAlso DateTime.Now < limit Then Return
                                   If i < actions.Length Then h.UnexpectedDialogs.Add(f.Name & " step " & i & ": not ready") : f.Close()
                               Catch ex As Exception
                                   h.UnexpectedDialogs.Add(f.Name & " step " & i & ": " & ex.Message)
                                   f.Close()
                               End Try
                               t.Dispose()
                           End Sub
        t.Start()
    End Sub

    Private Shared Function Click(f As Form, button As String) As Boolean
        CType(f.Controls.Find(button, True)(0), Button).PerformClick()
        Return True
    End Function

End Class
