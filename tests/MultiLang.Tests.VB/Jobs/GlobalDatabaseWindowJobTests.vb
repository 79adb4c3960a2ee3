Imports System.Data.SQLite
Imports System.Globalization
Imports System.Windows.Forms
Imports DocumentFormat.OpenXml.Packaging
Imports X = DocumentFormat.OpenXml.Spreadsheet
Imports MultiLang
Imports MultiLang.Tests.VB.ToolWindowHarness

''' <summary>
''' Drives the global database window through the tool window's harness: each test seeds the
''' database file, scripts the window and its dialogs with Window, runs the view command, then
''' checks the file with plain SQLite queries.
''' </summary>
Public Class GlobalDatabaseWindowJobTests

    ' Translation Memory > View global database: a translation changed in the grid, a string added (English, then
    ' German), a string removed (the confirmation answered OK).
    <Fact>
    Public Sub EditingTheGlobalDatabaseInItsWindow()
        ToolWindowHarness.Run(
            Sub(h)
                ' Seeding goes through the tool window's open global database before the window is
                ' opened, so the window loads these two strings when it is activated.
                Seed()
                Window(h, Function(f)
                              Dim g = Grid(f, "dgvGlobal")
                              ' Activate comes first because the window loads on activation. Row
                              ' lookups sit inside the Subs, so they run against the grid as it
                              ' stands at that step. After tbbInsert the new row is the last one,
                              ' so English goes to column 0 and then German to column 1.
                              Return {Sub() Activate(f),
                                      Sub() Edit(g, RowOf(g, "Open"), 1, "Öffnen!"),
                                      Sub() Press(f, "tbbInsert"),
                                      Sub() Edit(g, g.RowCount - 1, 0, "Save"),
                                      Sub() Edit(g, g.RowCount - 1, 1, "Speichern"),
                                      Sub() g.CurrentCell = g.Rows(RowOf(g, "Close")).Cells(0),
                                      Sub() Press(f, "tbbRemove")}
                          End Function)
                ' The test relies on the harness answering the window and its dialogs through
                ' Window; the asserts then read the database file directly.
                h.Execute(h.Window.Command_view_global_database)
                Assert.True(h.UnexpectedDialogs.Count = 0, String.Join(vbLf, h.UnexpectedDialogs))
                ' Pairs is sorted on "English|German". Close is gone, Open keeps its edited
                ' German, and Save is new; all three are preferred, so none has parentheses.
                Assert.Equal({"Open|Öffnen!", "Save|Speichern"}, Pairs())
            End Sub)
    End Sub

    ' The window's Excel button: all languages exported to a new workbook; there the German "Öffnen" becomes "Aufmachen"
    ' and a row Help/Hilfe is added; the workbook imported: a new string, and "Aufmachen" an alternative of Open.
    <Fact>
    Public Sub ExcelExportAndImportOfTheGlobalDatabase()
        ToolWindowHarness.Run(
            Sub(h)
                Seed()
                Dim file = IO.Path.Combine(h.Folder, "gdb.xlsx")
                ' Builds one wizard script for both directions. The import flag only picks which
                ' radio button is ticked; after that come the file name, two Next clicks, All
                ' languages, Next, Start and Finish. CType gives the lambda the Func(Of Form,
                ' Action()) type that the dialog tuples take.
                Dim excel = Function(import As Boolean) CType(
                    Function(f As Form) New Action() {
                        Sub() CType(f.Controls.Find(If(import, "optImport", "optExport"), True)(0), RadioButton).Checked = True,
                        Sub() Click(f, "btNext"),
                        Sub() f.Controls.Find("txtFilename", True)(0).Text = file,
                        Sub() Click(f, "btNext"), Sub() Click(f, "btNext"), Sub() Click(f, "btAll"), Sub() Click(f, "btNext"),
                        Sub() Click(f, "btStart"), Sub() Click(f, "btFinish")}, Func(Of Form, Action()))
                ' The window's own ticks only run while it is the top visible form. ChangeWorkbook
                ' therefore runs after the export dialog has closed, and the second tbbExcel opens
                ' the second frmGlobalExcel. Its name matches the remaining queue entry, the
                ' import script, because the first entry was removed when the export dialog was
                ' shown.
                Window(h, Function(f) {Sub() Activate(f), Sub() Press(f, "tbbExcel"), Sub() ChangeWorkbook(file), Sub() Press(f, "tbbExcel")},
                       ("frmGlobalExcel", excel(False)), ("frmGlobalExcel", excel(True)))
                h.Execute(h.Window.Command_view_global_database)
                Assert.True(h.UnexpectedDialogs.Count = 0, String.Join(vbLf, h.UnexpectedDialogs))
                ' Open now holds two German texts: Öffnen stays preferred, and the imported
                ' Aufmachen is added as a non-preferred alternative, shown in parentheses.
                Assert.Equal({"Close|Schließen", "Help|Hilfe", "Open|(Aufmachen)", "Open|Öffnen"}, Pairs())
                ' The imported texts are in the word index under their neutral language, where the translation memory looks.
                Assert.Equal("7 aufmachen|9 help|7 hilfe", Query("SELECT group_concat(NeutralLanguageID || ' ' || WordText, '|') FROM (SELECT * FROM Words " &
                                                                 "WHERE WordText IN ('aufmachen', 'help', 'hilfe') ORDER BY WordText)"))
            End Sub)
    End Sub

    ' The window's word index button, on a database whose index was lost: every word of every text is indexed again.
    <Fact>
    Public Sub TheWordIndexIsBuiltAnew()
        ToolWindowHarness.Run(
            Sub(h)
                Seed()
                ' Empties both index tables in one command, so the window finds a database with
                ' strings but no words.
                Query("DELETE FROM WordMap; DELETE FROM Words")
                ' The index dialog only needs activating. Once its single step has run, the Window
                ' timer closes it.
                Window(h, Function(f) {Sub() Activate(f), Sub() Press(f, "tbbWordIndex")}, ("frmMakeWordIndex", Function(f) {Sub() Activate(f)}))
                h.Execute(h.Window.Command_view_global_database)
                Assert.True(h.UnexpectedDialogs.Count = 0, String.Join(vbLf, h.UnexpectedDialogs))
                ' The four words come from the four one-word texts of the two seeded strings,
                ' sorted. The count of 4 is the number of WordMap rows.
                Assert.Equal("close open schließen öffnen|4", Query("SELECT group_concat(WordText, ' ') || '|' || (SELECT count(*) FROM WordMap) FROM (SELECT WordText FROM Words ORDER BY 1)"))
            End Sub)
    End Sub

    ' The window's alternatives button on Open/Öffnen: a German alternative added and made the preferred one; then
    ' the mark of several texts in the German cell opens them again, and the old text is deleted.
    <Fact>
    Public Sub AlternativeTranslationsAreAddedPreferredAndDeleted()
        ToolWindowHarness.Run(
            Sub(h)
                Seed()
                Window(h, Function(f)
                              Dim g = Grid(f, "dgvGlobal")
                              ' Step order matters. Selecting Open's German cell and pressing
                              ' tbbAlternative opens the first alternatives dialog. The left mouse
                              ' press on the same cell runs only after that dialog has closed, and
                              ' the test expects it to open the second one.
                              Return {Sub() Activate(f), Sub() g.CurrentCell = g.Rows(RowOf(g, "Open")).Cells(1), Sub() Press(f, "tbbAlternative"),
                                      Sub() Mouse(g, RowOf(g, "Open"), 1, MouseButtons.Left)}
                          End Function,
                       ("frmGlobalAlternatives", Function(f)
                                                     ' de is shared by the Subs. The first step sets it
                                                     ' once the dialog's grid is filled, and the later
                                                     ' steps reuse it. The test expects the row added by
                                                     ' cmdAdd directly below the Öffnen row.
                                                     Dim g = Grid(f, "tgvAlternatives"), de = 0
                                                     Return {Sub() de = RowOf(g, "Öffnen", 1), Sub() g.CurrentCell = g.Rows(de).Cells(1), Sub() Click(f, "cmdAdd"),
                                                             Sub() Edit(g, de + 1, 1, "Aufmachen"), Sub() Click(f, "cmdPrefer"), Sub() Click(f, "cmdClose")}
                                                 End Function),
                       ("frmGlobalAlternatives", Function(f)
                                                     Dim g = Grid(f, "tgvAlternatives")
                                                     ' Deleting Öffnen leaves Aufmachen, already made
                                                     ' preferred in the first dialog, as the only German
                                                     ' text of Open.
                                                     Return {Sub() g.CurrentCell = g.Rows(RowOf(g, "Öffnen", 1)).Cells(0), Sub() Click(f, "cmdDelete"), Sub() Click(f, "cmdClose")}
                                                 End Function))
                h.Execute(h.Window.Command_view_global_database)
                Assert.True(h.UnexpectedDialogs.Count = 0, String.Join(vbLf, h.UnexpectedDialogs))
                Assert.Equal({"Close|Schließen", "Open|Aufmachen"}, Pairs())
            End Sub)
    End Sub

    ' Search: "SCHL" (any case, part of a text, all languages) from the first row finds Close's German cell.
    <Fact>
    Public Sub SearchFindsTheTextInAnyLanguage()
        ToolWindowHarness.Run(
            Sub(h)
                Seed()
                ' found is filled by the window's last step and read only after the view command.
                Dim found = ""
                Window(h, Function(f)
                              Dim g = Grid(f, "dgvGlobal")
                              ' The search starts at row 0, column 0. "SCHL" matches Schließen
                              ' without regard to case, so the expected hit is Close's row in
                              ' column 1, the German column.
                              Return {Sub() Activate(f), Sub() g.CurrentCell = g.Rows(0).Cells(0), Sub() Press(f, "tbbSearch"),
                                      Sub() f.Controls.Find("cboSearch", True)(0).Text = "SCHL", Sub() Click(f, "btFindNext"),
                                      Sub() found = CStr(g.CurrentRow.Cells(0).FormattedValue) & "|" & g.CurrentCell.ColumnIndex}
                          End Function)
                h.Execute(h.Window.Command_view_global_database)
                Assert.True(h.UnexpectedDialogs.Count = 0, String.Join(vbLf, h.UnexpectedDialogs))
                Assert.Equal("Close|1", found)
            End Sub)
    End Sub

    ' The language list's context menu: a font for German (size 12), then English removed with its texts.
    <Fact>
    Public Sub LanguageListMenuSetsAFontAndRemovesALanguage()
        ToolWindowHarness.Run(
            Sub(h)
                Seed()
                Dim font As String = Nothing
                Window(h, Function(f)
                              Dim l = Grid(f, "dgvLanguages")
                              ' In the language list, row 1 is German and gets the font, and row 0
                              ' is English and is removed. The default right button makes each
                              ' Mouse call open the list's context menu.
                              Return {Sub() Activate(f), Sub() Mouse(l, 1, 1), Sub() Menu(f, "cmi_LL_ChangeFontForLanguage"),
                                      Sub() Mouse(l, 0, 1), Sub() Menu(f, "cmi_LL_RemoveLanguage")}
                          End Function,
                       ("frmSelectFont", Function(f)
                                             Dim g = Grid(f, "dgvFonts")
                                             Return {Sub() CType(f.Controls.Find("lbFontSize", True)(0), ListBox).SelectedItem = "12",
                                                     Sub() g.CurrentCell = g.Rows(g.RowCount - 1).Cells(0),
                                                     Sub() font = CType(g.CurrentRow.DataBoundItem, Drawing.FontFamily).Name,
                                                     Sub() Click(f, "btOK")}
                                         End Function))
                h.Execute(h.Window.Command_view_global_database)
                Assert.True(h.UnexpectedDialogs.Count = 0, String.Join(vbLf, h.UnexpectedDialogs))
                ' One query checks both effects. Only de-DE remains in Languages, with the chosen
                ' font and size 12, and only the German texts remain in GeneralTexts.
                Assert.Equal("de-DE " & font & " 12|Schließen Öffnen", Query("SELECT group_concat(IetfLanguageTag || ' ' || PreferredFont || ' ' || PreferredSize) || '|' || " &
                                                                          "(SELECT group_concat(LanguageText, ' ') FROM (SELECT LanguageText FROM GeneralTexts ORDER BY 1)) FROM Languages"))
            End Sub)
    End Sub

    ' Add Language: French, the add-language window's (WPF) answer, gets a column, where Open is given "Ouvrir".
    <Fact>
    Public Sub AnAddedLanguageGetsItsColumn()
        ToolWindowHarness.Run(
            Sub(h)
                Seed()
                Window(h, Function(f)
                              Dim g = Grid(f, "dgvGlobal")
                              ' Calls the window's AddLanguage(CultureInfo) overload by
                              ' reflection, passing French directly instead of going through the
                              ' add-language window. French then becomes column 2, after English
                              ' and German.
                              Return {Sub() Activate(f),
                                      Sub() f.GetType().GetMethod("AddLanguage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {GetType(CultureInfo)}, Nothing).Invoke(f, {New CultureInfo("fr-FR")}),
                                      Sub() Edit(g, RowOf(g, "Open"), 2, "Ouvrir")}
                          End Function)
                h.Execute(h.Window.Command_view_global_database)
                Assert.True(h.UnexpectedDialogs.Count = 0, String.Join(vbLf, h.UnexpectedDialogs))
                Assert.Equal("Ouvrir", Query("SELECT t.LanguageText FROM GeneralTexts t JOIN Languages l ON l.LanguageID = t.LanguageID WHERE l.IetfLanguageTag = 'fr-FR'"))
            End Sub)
    End Sub

    ''' <summary>
    ''' The document is opened for editing, and disposing it at the end of the Using block writes
    ''' the changes back to the file before the import.
    ''' </summary>
    Private Shared Sub ChangeWorkbook(file As String)
        Using d = SpreadsheetDocument.Open(file, True)
            Dim data = d.WorkbookPart.WorksheetParts.Single().Worksheet.GetFirstChild(Of X.SheetData)()
            ' Checks that the export wrote one header row holding the language tags, English
            ' first.
            Assert.Equal({"en-US", "de-DE"}, data.Elements(Of X.Row)().First().Elements(Of X.Cell)().Select(Function(c) c.InnerText))
            data.Descendants(Of X.Cell)().Single(Function(c) c.InnerText = "Öffnen").CellValue = New X.CellValue("Aufmachen")
            ' n is the next row number. With a header and the two seeded strings the sheet has 3
            ' rows, so n is 4 and the new cells are A4 and B4, matching RowIndex.
            Dim n = CUInt(data.Elements(Of X.Row)().Count() + 1)
            data.AppendChild(New X.Row(New X.Cell With {.CellReference = "A" & n, .DataType = X.CellValues.String, .CellValue = New X.CellValue("Help")},
                                       New X.Cell With {.CellReference = "B" & n, .DataType = X.CellValues.String, .CellValue = New X.CellValue("Hilfe")}) With {.RowIndex = n})
        End Using
    End Sub

    ''' <summary>English and German in the global database, both shown (ticked in an earlier session), with the strings
    ''' Open/Öffnen and Close/Schließen.</summary>
    Private Shared Sub Seed()
        ' Reads the same module field as the tool window, so the seeded data goes into the
        ' database the window will show.
        Dim g = Gdb()
        Dim en = g.AddCultureInfoToGlobalDb(New CultureInfo("en-US")), de = g.AddCultureInfoToGlobalDb(New CultureInfo("de-DE"))
        ' For each pair, sid starts at -1 and is passed to both SaveString calls, so the German
        ' text joins the string created for the English one.
        For Each p In {({"Open", "Öffnen"}), ({"Close", "Schließen"})}
            Dim sid = -1, t1 = -1, t2 = -1
            g.SaveString(sid, t1, en, p(0))
            g.SaveString(sid, t2, de, p(1))
        Next
        ' Marks both languages as shown, so the grid has an English and a German column.
        en.Selected = True
        de.Selected = True
    End Sub

    ''' <summary>The tool window's open global database.</summary>
    Private Shared Function Gdb() As IGlobalDatabase
        ' Reads the module-level gdb field by reflection.
        Return CType(GetType(ctlToolWindow).Assembly.GetType("MultiLang.modGlobal").GetField("gdb", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static).GetValue(Nothing), IGlobalDatabase)
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing if there is none. It uses its own
    ''' connection to the SQLite file.
    ''' </summary>
    Private Shared Function Query(sql As String) As Object
        Using c As New SQLiteConnection("Data Source=" & GlobalDatabaseJobTests.GdbFile() & "; Version=3;")
            c.Open()
            Return New SQLiteCommand(sql, c).ExecuteScalar()
        End Using
    End Function

    ''' <summary>English|German of every string, as the global database file holds them; (German) when not the preferred one.</summary>
    Private Shared Function Pairs() As String()
        Using c As New SQLiteConnection("Data Source=" & GlobalDatabaseJobTests.GdbFile() & "; Version=3;")
            c.Open()
            ' Both sides are joined on StringID and filtered by language, so a string with two
            ' German texts yields two pairs. ORDER BY 1 sorts on the whole "English|German" text.
            Dim r = New SQLiteCommand("SELECT e.LanguageText || '|' || CASE WHEN d.PreferredTranslation THEN d.LanguageText ELSE '(' || d.LanguageText || ')' END FROM GeneralTexts e JOIN GeneralTexts d ON d.StringID = e.StringID " &
                                      "JOIN Languages le ON le.LanguageID = e.LanguageID JOIN Languages ld ON ld.LanguageID = d.LanguageID " &
                                      "WHERE le.IetfLanguageTag = 'en-US' AND ld.IetfLanguageTag = 'de-DE' ORDER BY 1", c).ExecuteReader()
            Dim l As New List(Of String)
            While r.Read()
                l.Add(r.GetString(0))
            End While
            Return l.ToArray()
        End Using
    End Function

    ''' <summary>Answers the global database window and the dialogs it opens, in turn, by type name: each one's actions run
    ''' one per tick while it is the top dialog, then it is closed; a removal's confirmation gets OK; any other dialog is
    ''' cancelled and listed.</summary>
    Private Shared Sub Window(h As ToolWindowHarness, actions As Func(Of Form, Action()), ParamArray dialogs As (Name As String, Actions As Func(Of Form, Action()))())
        ' Entries are matched by type name in list order. Each matched entry is removed, so two
        ' dialogs of the same type get their scripts in the order given.
        Dim queue = {("frmGlobalTranslations", actions)}.Concat(dialogs).ToList()
        h.Answer(Of Form)(
            Sub(f)
                Dim d = queue.FirstOrDefault(Function(x) x.Item1 = f.GetType().Name)
                ' With no matching entry, d is the default tuple, whose Item2 is Nothing.
                If d.Item2 IsNot Nothing Then
                    queue.Remove(d)
                    ' The script is built once, when the form is shown. Building it then lets its
                    ' lambdas capture that form's controls.
                    Dim a = d.Item2(f), i = 0, busy = False
                    Dim t As New Timer With {.Interval = 100}
                    AddHandler t.Tick, Sub()
                                           ' Once the form has been hidden or closed, its timer
                                           ' stops.
                                           If Not f.Visible Then t.Dispose() : Return
                                           ' busy blocks re-entry while a step is still running,
                                           ' for example while it shows a modal dialog during
                                           ' which ticks keep firing. The check on the last
                                           ' visible form makes a form wait while one of its
                                           ' dialogs is on top.
                                           If busy OrElse Application.OpenForms.Cast(Of Form)().Last(Function(x) x.Visible) IsNot f Then Return
                                           busy = True
                                           Try
                                               ' i is incremented before the step runs, so a
                                               ' failing step is reported 1-based and is not
                                               ' retried. Return keeps the timer running until the
                                               ' last step has been done.
                                               If i < a.Length Then i += 1 : a(i - 1)() : Return
                                           Catch ex As Exception
                                               ' After a failure the code falls through to dispose
                                               ' the timer and close the form, so a failed step
                                               ' ends that form's script.
                                               h.UnexpectedDialogs.Add(f.GetType().Name & " step " & i & ": " & ex.ToString())
                                           Finally
                                               busy = False
                                           End Try
                                           t.Dispose()
                                           ' The main window is closed through its own exit
                                           ' button; dialogs are closed directly.
                                           If f.GetType().Name = "frmGlobalTranslations" Then Press(f, "tbbExitDialog") Else f.Close()
                                       End Sub
                    t.Start()
                ElseIf f.GetType().Name = "MessageBoxForm" AndAlso f.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                        Any(Function(x) x.FieldType Is GetType(String) AndAlso CStr(x.GetValue(f))?.StartsWith("Do you really want to delete")) Then
                    ' Only a message box whose private string fields hold a deletion question is
                    ' confirmed with OK.
                    f.DialogResult = DialogResult.OK
                Else
                    ' Every other dialog is recorded and cancelled, which makes the tests'
                    ' UnexpectedDialogs assertions fail.
                    h.UnexpectedDialogs.Add(f.GetType().Name & ": " & f.Text)
                    f.DialogResult = DialogResult.Cancel
                End If
            End Sub)
    End Sub

    ''' <summary>The window loads when first activated (Xvfb has no window manager to activate it).</summary>
    Private Shared Sub Activate(f As Form)
        Invoke(f, "OnActivated", EventArgs.Empty)
    End Sub

    Private Shared Function Grid(f As Form, name As String) As DataGridView
        Return CType(f.Controls.Find(name, True)(0), DataGridView)
    End Function

    Private Shared Function RowOf(g As DataGridView, text As String, Optional col As Integer = 0) As Integer
        ' Compares the displayed text. First throws if no row matches, and Window records that as
        ' a failed step.
        Return Enumerable.Range(0, g.RowCount).First(Function(r) CStr(g.Rows(r).Cells(col).FormattedValue) = text)
    End Function

    ''' <summary>Types the text into the cell and leaves it, as the user does.</summary>
    Private Shared Sub Edit(g As DataGridView, row As Integer, col As Integer, text As String)
        g.CurrentCell = g.Rows(row).Cells(col)
        ' BeginEdit(True) selects the cell's content, so setting the editing control's text
        ' replaces it. EndEdit then commits the value to the cell.
        g.BeginEdit(True)
        g.EditingControl.Text = text
        g.EndEdit()
    End Sub

    ''' <summary>A mouse button pressed near the cell's left edge (the right one opens the context menu).</summary>
    Private Shared Sub Mouse(g As DataGridView, row As Integer, col As Integer, Optional button As MouseButtons = MouseButtons.Right)
        ' The rectangle is relative to the grid, so a point 2 pixels inside its top-left corner
        ' lands in that cell.
        Dim r = g.GetCellDisplayRectangle(col, row, False)
        Invoke(g, "OnMouseDown", New MouseEventArgs(button, 1, r.X + 2, r.Y + 2, 0))
    End Sub

    Private Shared Sub Menu(f As Form, item As String)
        ' Menu items are looked up as non-public instance properties of the form, not as fields.
        CType(f.GetType().GetProperty(item, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), ToolStripItem).PerformClick()
    End Sub

    ''' <summary>A click on the toolbar button of that name.</summary>
    Private Shared Sub Press(f As Form, button As String)
        ' The toolbar button is found as a property, and the click is raised through its parent
        ' ToolBar's OnButtonClick, as a real click would.
        Dim b = CType(f.GetType().GetProperty(button, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), ToolBarButton)
        Invoke(b.Parent, "OnButtonClick", New ToolBarButtonClickEventArgs(b))
    End Sub

    Private Shared Sub Invoke(o As Object, method As String, e As EventArgs)
        ' The method is looked up by the runtime type of e, so a MouseEventArgs selects
        ' OnMouseDown(MouseEventArgs).
        Dim m = o.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType()}, Nothing)
        m.Invoke(o, {e})
    End Sub

End Class
