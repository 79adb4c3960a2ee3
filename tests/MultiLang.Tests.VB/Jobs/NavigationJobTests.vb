Imports System.Reflection
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports MultiLang
Imports MultiLangCommon
Imports MultiLangProjectDatabase
Imports TreeGridViewVirtual
Imports MultiLang.Tests.VB.ToolWindowHarness

Public Class NavigationJobTests

    ' The caret on "Hello from the sample" in Form1.vb, Go to line: the source grid selects that string's row.
    <Fact>
    Public Sub GoingToTheLineAtTheCaretSelectsItsRow()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h)
                Dim doc = h.Host.Dte.Solution.FindProjectItem(IO.Path.Combine(h.Folder, "VbWinApp", "Form1.vb")).Open().Document
                CType(doc.Object("TextDocument"), EnvDTE.TextDocument).Selection.MoveToLineAndOffset(4, 30)
                h.Execute(h.Window.Command_goto_line)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("Hello from the sample", SelectedTexts(h.Source))
            End Sub)
    End Sub

    ' A click on the row of "Goodbye" in the source grid: Messages.vb is the active document with the string selected.
    ' A click on the row of "Greet" in the controls grid: the Form1 designer selects btnGreet.
    <Fact>
    Public Sub MovingToARowShowsItInTheEditorOrDesigner()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h)
                ClickRow(h.Source, "Goodbye")
                PumpUntil(h, Function() h.Host.Dte.ActiveDocument?.Name = "Messages.vb")
                Assert.Equal("""Goodbye""", CType(h.Host.Dte.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument).Selection.Text)
                ClickRow(h.Controls, "Greet")
                Dim designer = Function() CType(h.Host.Dte.Solution.FindProjectItem(IO.Path.Combine(h.Folder, "VbWinApp", "Form1.vb")).Document?.Windows.Cast(Of EnvDTE.Window)().
                    Select(Function(w) w.Object).OfType(Of System.ComponentModel.Design.IDesignerHost)().FirstOrDefault(), System.ComponentModel.Design.IDesignerHost)
                PumpUntil(h, Function() designer() IsNot Nothing AndAlso CType(designer().GetService(GetType(System.ComponentModel.Design.ISelectionService)), System.ComponentModel.Design.ISelectionService).
                    GetComponentSelected(designer().Container.Components("btnGreet")))
            End Sub)
    End Sub

    ' Search for "Greet" in the source code: "Greeting" is found; find next: "Greeted {0} times"; find previous: "Greeting" again.
    <Fact>
    Public Sub SearchingFindsNextAndPreviousMatches()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h)("frmSearch") =
                    Sub(f)
                        Find(Of ComboBox)(f, "cboSearchText").Text = "Greet"
                        Find(Of RadioButton)(f, "optSourceCode").Checked = True
                        Find(Of RadioButton)(f, "optPartialString").Checked = True
                        Find(Of Button)(f, "btSearch").PerformClick()
                    End Sub
                h.Execute(h.Window.Command_search)
                Assert.Contains("Greeting", SelectedTexts(h.Source))
                h.Execute(h.Window.Command_search_next)
                Assert.Contains("Greeted {0} times", SelectedTexts(h.Source))
                h.Execute(h.Window.Command_search_prev)
                Assert.Contains("Greeting", SelectedTexts(h.Source))
                ' Typing "goodb" in the grid (incremental search, whose window is WPF) selects "Goodbye".
                h.Pump(h.Window.IncrementalSearchAsync("goodb"))
                Assert.Contains("Goodbye", SelectedTexts(h.Source))
                Assert.Empty(h.UnexpectedDialogs)
            End Sub)
    End Sub

    ' Filter with "^Good" (hide, prompted), the match confirmed: Messages.vb's "Goodbye" line gets the MLHIDE comment.
    <Fact>
    Public Sub FilteringWithARegularExpressionHidesTheMatches()
        ToolWindowHarness.Run(
            Sub(h)
                Dim answers = Open(h)
                answers("frmHideByRegEx") =
                    Sub(f)
                        Find(Of ComboBox)(f, "cboRegEx").Text = "^Good"
                        Find(Of RadioButton)(f, "optHide").Checked = True
                        Find(Of RadioButton)(f, "optString").Checked = True
                        Find(Of CheckBox)(f, "chkFullString").Checked = False
                        Find(Of CheckBox)(f, "chkPrompted").Checked = True
                        Find(Of Button)(f, "cmdOK").PerformClick()
                    End Sub
                answers("frmConfirmAction") = Sub(f) Find(Of Button)(f, "cmdYes").PerformClick()
                answers("frmHidingTextsInfo") = Sub(f) f.Close()
                h.Execute(h.Window.Command_filter_with_regex)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("Return ""Goodbye"".*MLHIDE", h.ReadFile("VbWinApp/Messages.vb"))
                Assert.DoesNotContain("MLHIDE", h.ReadFile("VbWinApp/Form1.vb"))
            End Sub)
    End Sub

    ' Collapse all in the source grid hides "Goodbye", expand one level shows more rows, expand all shows it again.
    <Fact>
    Public Sub CollapsingAndExpandingTheSourceTree()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h)
                h.Window.UITabIndex = 1
                h.Execute(h.Window.Command_collapse_all_items)
                Dim collapsed = h.Source.Rows.Count
                Assert.DoesNotContain("Goodbye", Texts(h.Source))
                h.Execute(h.Window.Command_expand_one_level)
                Assert.True(h.Source.Rows.Count > collapsed)
                h.Execute(h.Window.Command_expand_all_items)
                Assert.Contains("Goodbye", Texts(h.Source))
                Assert.Empty(h.UnexpectedDialogs)
            End Sub)
    End Sub

    ' German added; "Greet" has an out-of-date German text, "Ready" one with a line break. From the top of the controls
    ' grid: next missing translation (also in German only) is "Sample Form", next out of date "Greet", next line-break conflict "Ready".
    <Fact>
    Public Sub JumpingToTheNextProblem()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h)
                AddGerman(h)
                Dim store = h.Project("VbWinApp").TranslationStore
                Const OutOfDate = ITranslation.enumTranslationStatus.tsOutOfDate
                For Each t In {({"Greet", "Grüßen"}), ({"Ready", "Bereit" & vbCrLf})}
                    h.Pump(store.AddTranslationAsync(NodeOf(h.Controls, t(0)).StringId, "de-DE", t(1), OutOfDate, New Ref(Of String)(Nothing), New Ref(Of ITranslationStore.AddTranslationStatus)(Nothing), New Ref(Of ITranslation.enumTranslationStatus)(Nothing)))
                Next
                For Each jump In {({"cmiGotoNextMissingTranslation_Click", "Sample Form"}), ({"cmiLanguageGoToNextMissingTranslation_Click", "Sample Form"}),
                                  ({"cmiGotoNextOutOfDate_Click", "Greet"}), ({"cmiGotoNextLineBreakConflict_Click", "Bereit" & vbCrLf})}
                    h.Controls.ClearSelection()
                    h.Controls.CurrentCell = h.Controls.Rows(0).Cells(1)
                    SetField(h.Window, "MouseClickGrid", h.Controls)
                    SetField(h.Window, "MouseClickIetfTag", "de-DE")
                    Invoke(h.Window, jump(0), Nothing, EventArgs.Empty)
                    PumpUntil(h, Function() SelectedTexts(h.Controls).Contains(jump(1)))
                Next
            End Sub)
    End Sub

    ' Toggle hidden mode shows (then hides) hidden texts in the grids; show no / all languages hides and shows the language
    ' columns; unticking English (United States) in the column menu hides its column, ticking it shows it again.
    <Fact>
    Public Sub ChangingTheGridDisplayOptions()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h)
                Dim shown = h.Source.ShowHiddenNodes
                h.Execute(h.Window.Command_toggle_hidden_mode)
                Assert.Equal(Not shown, h.Source.ShowHiddenNodes)
                Assert.Equal(Not shown, h.Controls.ShowHiddenNodes)
                h.Execute(h.Window.Command_toggle_hidden_mode)
                Assert.Equal(shown, h.Resources.ShowHiddenNodes)
                Dim columns = {h.Controls, h.Source, h.Resources}.SelectMany(Function(g) g.Columns.OfType(Of clsDgvLanguageTextColumn)()).ToList()
                Assert.Equal(3, columns.Count)
                h.Execute(h.Window.Command_show_no_languages)
                Assert.All(columns, Sub(c) Assert.False(c.Visible))
                h.Execute(h.Window.Command_show_all_languages)
                Assert.All(columns, Sub(c) Assert.True(c.Visible))
                Dim english = h.Window.LanguageColumnsMenuItems.Single(Function(m) m.IsCheckable AndAlso m.Header = New Globalization.CultureInfo("en-US").DisplayName)
                english.IsChecked = False
                Assert.All(columns, Sub(c) Assert.False(c.Visible))
                english.IsChecked = True ' the choice is kept for the user: ticked again, it shows the column again
                Assert.All(columns, Sub(c) Assert.True(c.Visible))
                Assert.Empty(h.UnexpectedDialogs)
            End Sub)
    End Sub

    ' The MLHIDE code fix on "Goodbye" in Messages.vb raises its event (as its HideOperation does): the source row is hidden.
    <Fact>
    Public Sub ACodeFixKeepsTheGridInSync()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h)
                Assert.False(NodeOf(h.Source, "Goodbye").IsHidden)
                Dim file = IO.Path.Combine(h.Folder, "VbWinApp", "Messages.vb")
                Dim doc = h.Host.Workspace.CurrentSolution.Projects.SelectMany(Function(p) p.Documents).Single(Function(d) d.FilePath = file)
                Dim literal = doc.GetSyntaxRootAsync().Result.DescendantNodes().First(Function(n) n.ToString() = """Goodbye""")
                MultiLangServices.GlobalService.CAEvents.RaiseStringHiddenEvent(doc.Project.FilePath, file, literal, literal.ToString(), MultiLangServices.AnalyzerEventType.Hide)
                PumpUntil(h, Function() NodeOf(h.Source, "Goodbye").IsHidden)
            End Sub)
    End Sub

    ' The MlString module's SupportedCultures emptied (edited by hand); Runtime Support > update supported cultures (a test
    ' function; its notice answered OK): the module lists the project's language again.
    <Fact>
    Public Sub RegeneratingSupportedCulturesWritesThemIntoTheMlStringModule()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h)("MessageBoxForm") = Sub(f) f.DialogResult = DialogResult.OK
                Dim file = IO.Path.Combine(h.Folder, "VbWinApp", "MlString.vb")
                Dim doc = h.Host.Workspace.CurrentSolution.Projects.SelectMany(Function(p) p.Documents).Single(Function(d) d.FilePath = file)
                Dim text = doc.GetTextAsync().Result.ToString()
                Assert.Contains("SupportedCultures() As String = {""en-US""}", text)
                h.Host.Workspace.TryApplyChanges(doc.WithText(Microsoft.CodeAnalysis.Text.SourceText.From(text.Replace("{""en-US""}", "{}"))).Project.Solution)
                Assert.DoesNotContain("en-US", h.ReadFile("VbWinApp/MlString.vb"))
                h.Window.RuntimeSupportMenuOpening()
                h.Execute(h.Window.Command_update_supported_cultures)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("SupportedCultures() As String = {""en-US""}", h.ReadFile("VbWinApp/MlString.vb"))
            End Sub)
    End Sub

    ' German added; its column's "Original language": the project store's original language is German.
    <Fact>
    Public Sub MakingALanguageTheOriginalLanguage()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h)
                AddGerman(h)
                SetField(h.Window, "MouseClickIetfTag", "de-DE")
                Invoke(h.Window, "cmiLanguageOriginal_Click", Nothing, EventArgs.Empty)
                PumpUntil(h, Function() Text.RegularExpressions.Regex.IsMatch(h.ReadFile("VbWinApp/VbWinApp_ml.xml"), "<Name>OriginalLanguageIetfTag</Name>\s*<TextValue>de-DE<"))
                Assert.Equal("de-DE", h.Project("VbWinApp").OriginalIetfTag)
            End Sub)
    End Sub

    ' German added; its column's "Set font", the last font in the list at 14 points: the German columns use it, and a new
    ' German language object reads it back from the user's settings.
    <Fact>
    Public Sub SettingTheFontForALanguage()
        ToolWindowHarness.Run(
            Sub(h)
                Dim chosen As String = Nothing
                Open(h)("frmSelectFont") =
                    Sub(f)
                        Dim fonts = Find(Of DataGridView)(f, "dgvFonts")
                        fonts.CurrentCell = fonts.Rows(fonts.Rows.Count - 1).Cells(0)
                        chosen = CType(fonts.CurrentRow.DataBoundItem, Drawing.FontFamily).Name
                        Find(Of ListBox)(f, "lbFontSize").SelectedItem = "14"
                        Find(Of Button)(f, "btOK").PerformClick()
                    End Sub
                AddGerman(h)
                SetField(h.Window, "MouseClickLang", h.Project("VbWinApp").Languages.GetByIetfTag("de-DE"))
                Invoke(h.Window, "cmiSetFontForLanguage_Click", Nothing, EventArgs.Empty)
                Dim german = {h.Controls, h.Source, h.Resources}.SelectMany(Function(g) g.Columns.OfType(Of clsDgvLanguageTextColumn)()).Where(Function(c) c.LanguageIetfTag = "de-DE").ToList()
                PumpUntil(h, Function() chosen IsNot Nothing AndAlso german.All(Function(c) c.Font?.Name = chosen))
                Assert.Equal(3, german.Count)
                Dim stored = New MyCultureInfo(New Globalization.CultureInfo("de-DE")).Font
                Assert.Equal(chosen, stored.Name)
                Assert.Equal(14, stored.Size)
            End Sub)
    End Sub

    ' Tools > change language, German chosen in the (WinForms) window: the add-in's UI language is German, also when the
    ' settings are read again.
    <Fact>
    Public Sub ChangingTheAddInsOwnLanguage()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h)("SelectLanguage") =
                    Sub(f)
                        Find(Of ListBox)(f, "lstLanguages").SelectedItem = New Globalization.CultureInfo("de").NativeName
                        Find(Of Button)(f, "btOK").PerformClick()
                    End Sub
                h.Execute(h.Window.Command_change_language)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Equal("de", MultiLangServices.SettingsService.HiddenSettings.UiCultureName)
                Dim reread As New MultiLangServices.HiddenOptions()
                reread.LoadSettingsFromStorage()
                Assert.Equal("de", reread.UiCultureName)
            End Sub)
    End Sub

    ' German added and "Greet" translated (typed in its German cell), Form1 open in the designer: picking German in the
    ' language list shows the designer in German; "back to neutral" returns it to the default language.
    <Fact>
    Public Sub PreviewingADesignerInAnotherLanguageAndBack()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h)
                AddGerman(h)
                Dim col = h.Controls.Columns.OfType(Of clsDgvLanguageTextColumn)().Single(Function(c) c.LanguageIetfTag = "de-DE")
                h.Controls.CurrentCell = RowOf(h.Controls, "Greet").Cells(col.Index)
                Assert.True(h.Controls.BeginEdit(False))
                h.Controls.EditingControl.Text = "Grüßen"
                h.Controls.EndEdit()
                PumpUntil(h, Function() IO.File.Exists(IO.Path.Combine(h.Folder, "VbWinApp", "Form1.de-DE.resx")))
                ' Opened in the designer (which becomes the active window).
                Dim designer = h.Host.Dte.Solution.FindProjectItem(IO.Path.Combine(h.Folder, "VbWinApp", "Form1.vb")).Open(EnvDTE.Constants.vsViewKindDesigner)
                Dim root = CType(designer.Object, System.ComponentModel.Design.IDesignerHost).RootComponent
                Dim language = Function() CType(System.ComponentModel.TypeDescriptor.GetProperties(root)("Language").GetValue(root), Globalization.CultureInfo)
                Dim greet = CType(root, Control).Controls("btnGreet")
                Assert.Equal("Greet", greet.Text)
                PumpUntil(h, Function() h.Window.LanguageListEnabled)
                h.Window.LanguageListSelected = h.Window.LanguageListItems.Single(Function(l) l.IetfTag = "de-DE")
                PumpUntil(h, Function() language().Name = "de-DE")
                Assert.Equal("Grüßen", greet.Text)
                h.Execute(h.Window.Command_back_to_neutral)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Equal(Globalization.CultureInfo.InvariantCulture, language())
                Assert.Equal("Greet", greet.Text)
            End Sub)
    End Sub

    ' Where there is nothing to go to, a message says so and nothing changes: the caret on a line without a string
    ' (go to line), a search without a match, a filter with a broken regular expression.
    <Fact>
    Public Sub NothingToGoToIsToldAndChangesNothing()
        ToolWindowHarness.Run(
            Sub(h)
                Dim answers = Open(h)
                Dim doc = h.Host.Dte.Solution.FindProjectItem(IO.Path.Combine(h.Folder, "VbWinApp", "Form1.vb")).Open().Document
                CType(doc.Object("TextDocument"), EnvDTE.TextDocument).Selection.MoveToLineAndOffset(1, 5)
                h.Source.ClearSelection()
                h.Execute(h.Window.Command_goto_line)
                Assert.Single(h.UnexpectedDialogs, Function(d) d.StartsWith("MessageBoxForm:"))
                Assert.Empty(h.Source.SelectedRows)
                answers("frmSearch") =
                    Sub(f)
                        Find(Of ComboBox)(f, "cboSearchText").Text = "Nowhere"
                        Find(Of RadioButton)(f, "optBoth").Checked = True
                        Find(Of Button)(f, "btSearch").PerformClick()
                    End Sub
                h.Execute(h.Window.Command_search)
                Assert.Equal(2, h.UnexpectedDialogs.Count)
                Assert.Empty(h.Source.SelectedRows)
                answers("frmHideByRegEx") =
                    Sub(f)
                        Find(Of ComboBox)(f, "cboRegEx").Text = "(Good"
                        Find(Of RadioButton)(f, "optHide").Checked = True
                        Find(Of CheckBox)(f, "chkFullString").Checked = False
                        Find(Of Button)(f, "cmdOK").PerformClick()
                    End Sub
                h.Execute(h.Window.Command_filter_with_regex)
                Assert.Equal(3, h.UnexpectedDialogs.Count)
                Assert.All(h.UnexpectedDialogs, Sub(d) Assert.StartsWith("MessageBoxForm:", d))
                Assert.DoesNotContain("MLHIDE", h.ReadFile("VbWinApp/Messages.vb"))
            End Sub)
    End Sub

    ''' <summary>Pre-seeds the original language (the new-project wizard is WPF) and picks VbWinApp with a scan. Gives
    ''' the answers to dialogs by form name; any other is cancelled and listed, the Localizable progress window unlisted.</summary>
    Private Shared Function Open(h As ToolWindowHarness) As Dictionary(Of String, Action(Of Form))
        Dim answers As New Dictionary(Of String, Action(Of Form))
        h.Answer(Of Form)(
            Sub(f)
                Dim key = If(answers.ContainsKey(f.Name), f.Name, f.GetType().Name)
                If answers.ContainsKey(key) Then
                    answers(key)(f)
                Else
                    If f.Name <> "frmSetLocalizable" Then h.UnexpectedDialogs.Add(f.GetType().Name & ": " & f.Text)
                    f.DialogResult = DialogResult.Cancel
                End If
            End Sub)
        Dim p = h.Project("VbWinApp")
        h.Pump(p.OpenDataStoreAsync())
        h.Pump(p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", "en-US"))
        h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
        h.Execute(h.Window.Command_select_project_scan, p)
        Assert.Empty(h.UnexpectedDialogs)
        Return answers
    End Function

    ''' <summary>+/- > Add Language, the window (WPF) accepted with German and nothing else ticked.</summary>
    Private Shared Sub AddGerman(h As ToolWindowHarness)
        h.Pump(CType(Invoke(h.Window, "AddLanguageAsync", New MyCultureInfo(New Globalization.CultureInfo("de-DE")), False, False, False, False), Task))
    End Sub

    ''' <summary>The texts of the selected rows' cells.</summary>
    Private Shared Function SelectedTexts(g As TreeGridView) As List(Of String)
        Return g.SelectedRows.Cast(Of DataGridViewRow)().SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value))).ToList()
    End Function

    Private Shared Function Texts(g As TreeGridView) As List(Of String)
        Return g.Rows.Cast(Of DataGridViewRow)().SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value))).ToList()
    End Function

    Private Shared Function NodeOf(g As TreeGridView, text As String) As clsLanguageGridRow
        Return CType(g.GetNodeForVirtualIndex(RowOf(g, text).Index), clsLanguageGridRow)
    End Function

    Private Shared Function RowOf(g As TreeGridView, text As String) As DataGridViewRow
        g.ExpandAll()
        Return g.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells.Cast(Of DataGridViewCell)().Any(Function(c) Convert.ToString(c.Value) = text))
    End Function

    ''' <summary>Selects the row with that text as a click on its row header does in .NET (current cell and row selection),
    ''' in the grid laid out as in the tool window. Mono's header click sets no current cell: a click on the name cell, then
    ''' the row selected.</summary>
    Friend Shared Sub ClickRow(g As TreeGridView, text As String)
        g.Size = New Drawing.Size(1000, 600)
        g.PerformLayout()
        g.CurrentCell = Nothing
        Dim row = RowOf(g, text)
        Dim r = g.GetCellDisplayRectangle(1, row.Index, False)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + 2, 0)
        For Each m In {"OnMouseDown", "OnMouseUp"}
            GetType(DataGridView).GetMethod(m, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {e})
        Next
        row.Selected = True
    End Sub

    Friend Shared Sub SetField(o As Object, name As String, value As Object)
        o.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(o, value)
    End Sub

End Class
