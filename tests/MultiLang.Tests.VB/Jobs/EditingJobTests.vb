Imports System.Drawing
Imports System.Globalization
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports MultiLang
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports TreeGridViewVirtual
Imports MultiLang.Tests.VB.ToolWindowHarness

Public Class EditingJobTests

    ' Two projects picked (<Select projects>, CsLib ticked too), VbWinApp with German: the German column's "Add German to
    ' CsLib" on a CsLib row puts German into CsLib's project store.
    <Fact>
    Public Sub AddingAColumnsLanguageToOneMoreProject()
        ToolWindowHarness.Run(
            Sub(h)
                ShowCsLibBesideVbWinAppInGerman(h)
                ' No online translation of the new language (options).
                MultiLangServices.SettingsService.GeneralSettings.UseMicrosoftTranslator = False
                MultiLangServices.SettingsService.GeneralSettings.UseGoogleTranslator = False
                MultiLangServices.SettingsService.GeneralSettings.UseDeepLTranslator = False
                RightClick(h, h.Resources, "Something went wrong", "de-DE")
                Click(h, "cmiLanguageAddToProject")
                PumpUntil(h, Function() h.ReadFile("CsLib/CsLib_ml.xml").Contains("de-DE"))
                Assert.True(h.Project("CsLib").Languages.ExistsByIetfTag("de-DE"))
            End Sub)
    End Sub

    ' Typing a comment in the comment column of "Welcome to the sample" stores it with the string; typing a German text
    ' and Alt+Enter stores it marked "needs review" (out of date).
    <Fact>
    Public Sub TypingACommentAndAltEnterOnATranslation()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h, "VbWinApp")
                AddGerman(h)
                Dim id = Node(h.Resources, "Welcome to the sample").StringId
                Type(h, "Welcome to the sample", h.Resources.Columns.OfType(Of clsDgvCommentColumn)().Single().Index, "Shown at start", Keys.None)
                PumpUntil(h, Function() p.TranslationStore.GetStringID(id).Comment = "Shown at start")
                Assert.Contains("Shown at start", h.ReadFile("VbWinApp/VbWinApp_ml.xml"))
                Type(h, "Welcome to the sample", German(h.Resources), "Willkommen", Keys.Alt Or Keys.Enter)
                PumpUntil(h, Function() p.TranslationStore.TranslationForIDAndLang(id, "de-DE") IsNot Nothing)
                Assert.Equal(ITranslation.enumTranslationStatus.tsOutOfDate, p.TranslationStore.TranslationForIDAndLang(id, "de-DE").Status)
            End Sub)
    End Sub

    ' On the German cell of "Welcome to the sample": Copy from current text; Translation status > Online translation is
    ' refused in the trial (message, status kept); > Out of date and > Global database set those; Remove translation.
    <Fact>
    Public Sub CopyingSettingTheStatusOfAndRemovingATranslation()
        ToolWindowHarness.Run(
            Sub(h)
                Dim messages As New List(Of String)
                Dim p = Open(h, "VbWinApp", "MessageBoxForm", Sub(f As Form)
                                                                  messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                                                  f.DialogResult = DialogResult.OK
                                                              End Sub)
                AddGerman(h)
                Dim id = Node(h.Resources, "Welcome to the sample").StringId
                Dim status = Function() p.TranslationStore.TranslationForIDAndLang(id, "de-DE")?.Status
                Menu(h, "cmiCopyFromCurrentText")
                PumpUntil(h, Function() status() = ITranslation.enumTranslationStatus.tsEdited)
                Assert.Equal("Welcome to the sample", p.TranslationStore.TranslationForIDAndLang(id, "de-DE").Text)
                Menu(h, "cmiOnlineTranslation")
                PumpUntil(h, Function() messages.Count > 0)
                Assert.Contains("trial", messages(0))
                Assert.Equal(ITranslation.enumTranslationStatus.tsEdited, status())
                Menu(h, "cmiOutOfDate")
                PumpUntil(h, Function() status() = ITranslation.enumTranslationStatus.tsOutOfDate)
                Menu(h, "cmiGlobalDatabase")
                PumpUntil(h, Function() status() = ITranslation.enumTranslationStatus.tsGlobalDatabase)
                Menu(h, "cmiRemoveTranslation")
                PumpUntil(h, Function() status() Is Nothing)
                ' German has no translation left: its resx files are written with no entries, and no error is shown (the one
                ' message is the trial's).
                Dim german = Function(f As String) Not IO.File.Exists(IO.Path.Combine(h.Folder, f)) OrElse h.ReadFile(f).Contains("Welcome to the sample")
                PumpUntil(h, Function() Not german("VbWinApp/MultiLang.de-DE.resx") AndAlso Not german("VbWinApp/My Project/Resources.de-DE.resx"))
                Assert.Single(messages)
            End Sub)
    End Sub

    ' German, then Italian added (the grid's columns rebuilt): "Willkommen" typed in the German cell of "Welcome to the
    ' sample", then Copy from current text there: each reaches MultiLang.de-DE.resx at once, without storing by hand.
    <Fact>
    Public Sub EditsInTheFirstOfTwoAddedLanguagesReachItsResx()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h, "VbWinApp")
                AddGerman(h)
                h.Pump(CType(Invoke(h.Window, "AddLanguageAsync", New MyCultureInfo(New CultureInfo("it-IT")), False, False, False, False), Task))
                Dim resx = Function(text As String) IO.File.Exists(IO.Path.Combine(h.Folder, "VbWinApp/MultiLang.de-DE.resx")) AndAlso h.ReadFile("VbWinApp/MultiLang.de-DE.resx").Contains("<value>" & text & "</value>")
                Type(h, "Welcome to the sample", German(h.Resources), "Willkommen", Keys.None)
                PumpUntil(h, Function() resx("Willkommen"))
                Menu(h, "cmiCopyFromCurrentText")
                PumpUntil(h, Function() resx("Welcome to the sample"))
            End Sub)
    End Sub

    ' "Greet" and "Ready" selected in the controls grid, Copy from current text on the German cell of "Greet": both get
    ' their current text in German.
    <Fact>
    Public Sub CopyingFromTheCurrentTextIntoSeveralSelectedRows()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h, "VbWinApp")
                AddGerman(h)
                Dim texts = {"Greet", "Ready"}
                RightClick(h, h.Controls, "Greet", "de-DE")
                ' The rows are selected after the right click, which under Mono's grid selects the clicked cell alone.
                For Each t In texts
                    Row(h.Controls, t).Selected = True
                Next
                Click(h, "cmiCopyFromCurrentText")
                PumpUntil(h, Function() texts.All(Function(t) p.TranslationStore.TranslationForIDAndLang(Node(h.Controls, t).StringId, "de-DE")?.Text = t))
                Assert.Empty(h.UnexpectedDialogs)
            End Sub)
    End Sub

    ' Both projects shown, German in VbWinApp only: Copy from current text on the German cell of CsLib's "Something went
    ' wrong" shows no error and stores nothing for CsLib in German.
    <Fact>
    Public Sub CopyingFromTheCurrentTextInALanguageTheProjectLacks()
        ToolWindowHarness.Run(
            Sub(h)
                ShowCsLibBesideVbWinAppInGerman(h)
                Menu(h, "cmiCopyFromCurrentText", text:="Something went wrong")
                h.Pump(Task.Delay(2000))
                Assert.Empty(h.UnexpectedDialogs)
                Assert.DoesNotContain("de-DE", h.ReadFile("CsLib/CsLib_ml.xml"))
                Assert.Empty(IO.Directory.GetFiles(IO.Path.Combine(h.Folder, "CsLib"), "*.de-DE.resx", IO.SearchOption.AllDirectories))
            End Sub)
    End Sub

    ' German "Willkommen" for "Welcome to the sample"; Copy to current text on its German cell makes it the current text,
    ' in Resources.resx too.
    <Fact>
    Public Sub CopyingATranslationToTheCurrentText()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h, "VbWinApp")
                AddGerman(h)
                h.Pump(p.StoreTextAsync(Node(h.Resources, "Welcome to the sample").StringId, p.Languages.GetByIetfTag("de-DE"), "Willkommen", ITranslation.enumTranslationStatus.tsEdited))
                Menu(h, "cmiCopyToCurrentText")
                PumpUntil(h, Function() h.ReadFile("VbWinApp/My Project/Resources.resx").Contains("<value>Willkommen</value>"))
            End Sub)
    End Sub

    ' Advanced copy on "Welcome to the sample": from the current text to German (or to all languages), the whole
    ' project: every resource and control text gets its German copy. Each text is used once, so no multiple-use check runs.
    <Theory>
    <InlineData("rbToSelected")>
    <InlineData("rbToAll")>
    Public Sub AdvancedCopyOverTheWholeProject(target As String)
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h, "VbWinApp", "frmCopy", Sub(f As Form)
                                                           Find(Of RadioButton)(f, "rbFromCurrent").Checked = True
                                                           Find(Of RadioButton)(f, target).Checked = True
                                                           Dim cb = Find(Of ComboBox)(f, "cbToLanguage")
                                                           cb.SelectedItem = cb.Items.OfType(Of MyCultureInfo)().Single(Function(l) l.CultureInfo.Name = "de-DE")
                                                           Find(Of RadioButton)(f, "rbScopeProject").Checked = True
                                                           Find(Of RadioButton)(f, "rbAll").Checked = True
                                                           Find(Of Button)(f, "btCopy").PerformClick()
                                                       End Sub)
                AddGerman(h)
                Menu(h, "cmiAdvancedCopy")
                Dim german = Function() p.TranslationStore.TranslationsForLang("de-DE", ITranslationStore.SortTranslations.stNone).Select(Function(t) t.Text).ToList()
                PumpUntil(h, Function() german().Contains("Welcome to the sample") AndAlso german().Contains("Greet"))
            End Sub)
    End Sub

    ' Controls grid, btnGreet's Text: Select a different String ID picks the ID of "Welcome to the sample": the property
    ' takes that ID in the project store and its text in Form1.resx. Then Ignore component: the store lists Form1.vb as ignored.
    <Fact>
    Public Sub ReusingAnotherStringIDAndIgnoringAComponent()
        ToolWindowHarness.Run(
            Sub(h)
                Dim target As Integer
                Dim p = Open(h, "VbWinApp", "frmSelectDifferentString", Sub(f As Form)
                                                                             Dim lv = Find(Of ListView)(f, "lvStrings")
                                                                             lv.SelectedItems.Clear()
                                                                             lv.Items.Cast(Of ListViewItem)().Single(Function(i) CInt(i.Tag) = target).Selected = True
                                                                             f.DialogResult = DialogResult.OK
                                                                         End Sub)
                target = Node(h.Resources, "Welcome to the sample").StringId
                h.Window.UITabIndex = 0
                Menu(h, "cmiSelectDifferentStringID", h.Controls, "Greet", 2)
                PumpUntil(h, Function() Node(h.Controls, "Welcome to the sample") IsNot Nothing)
                Assert.Contains(p.ProjectInfo.PropertiesForComponent("Form1.vb"), Function(x) x.Name = "btnGreet.Text" AndAlso x.StringID = target)
                Assert.Matches("btnGreet.Text""[^>]*>\s*<value>Welcome to the sample<", h.ReadFile("VbWinApp/Form1.resx"))
                Menu(h, "cmiIgnoreThisComponent", h.Controls, "Welcome to the sample", 2)
                PumpUntil(h, Function() p.ProjectInfo.IsIgnoredModule("Form1.vb"))
            End Sub)
    End Sub

    ' Source grid: Hide individual string (double brackets: (("Goodbye"))), Hide line (MLHIDE) on "Greeted {0} times", then
    ' Show that text everywhere, Select it everywhere (ml_string), Hide all non-selected, Deselect it everywhere.
    <Fact>
    Public Sub HidingShowingAndSelectingSourceStrings()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h, "VbWinApp", "frmHidingTextsInfo", Sub(f As Form) f.Close())
                Dim form1 = Function() h.ReadFile("VbWinApp/Form1.vb")
                Menu(h, "cmiSMHideIndividualString", h.Source, "Goodbye", 0)
                PumpUntil(h, Function() h.ReadFile("VbWinApp/Messages.vb").Contains("Return ((""Goodbye""))"))
                Menu(h, "cmiSMHideLine", h.Source, "Greeted {0} times", 0)
                PumpUntil(h, Function() Hidden(form1(), "Greeted {0} times"))
                Menu(h, "cmiSMShowText", h.Source, "Greeted {0} times", 0)
                PumpUntil(h, Function() Not Hidden(form1(), "Greeted {0} times"))
                Menu(h, "cmiCBSelectText", h.Source, "Greeted {0} times", 1)
                PumpUntil(h, Function() form1().Contains("""Greeted {0} times"")"))
                Menu(h, "cmiHideAllNonSelected", h.Source, "Greeted {0} times", 2)
                PumpUntil(h, Function() Hidden(form1(), "Greeting"))
                Menu(h, "cmiCBDeselectText", h.Source, "Greeted {0} times", 1)
                PumpUntil(h, Function() form1().Contains("String.Format(""Greeted {0} times"""))
            End Sub)
    End Sub

    ' Source grid: Hide "Goodbye" everywhere (MLHIDE); Select all non-hidden puts every other string into ml_string().
    <Fact>
    Public Sub HidingATextEverywhereAndSelectingAllNonHidden()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h, "VbWinApp", "frmHidingTextsInfo", Sub(f As Form) f.Close())
                Menu(h, "cmiSMHideText", h.Source, "Goodbye", 0)
                PumpUntil(h, Function() h.ReadFile("VbWinApp/Messages.vb").Contains("MLHIDE"))
                Menu(h, "cmiSelectAllNonHidden", h.Source, "Greeting", 2)
                PumpUntil(h, Function() h.ReadFile("VbWinApp/Form1.vb").Contains("""Greeting"")") AndAlso h.ReadFile("VbWinApp/Form1.vb").Contains("""Hello from the sample"")"))
                Assert.DoesNotContain("ml_string", h.ReadFile("VbWinApp/Messages.vb"))
            End Sub)
    End Sub

    ' "Greeting" hidden by double brackets in Form1.vb, not hidden in Messages.vb: Select text everywhere, then Select all
    ' non-hidden, put the other strings into ml_string() and leave (("Greeting")) as it is.
    <Fact>
    Public Sub StringsHiddenByDoubleBracketsStayHiddenWhenSelectingEverywhere()
        ToolWindowHarness.Run(
            Sub(h)
                Dim form1 = IO.Path.Combine(h.Folder, "VbWinApp/Form1.vb"), messages = IO.Path.Combine(h.Folder, "VbWinApp/Messages.vb")
                IO.File.WriteAllText(form1, IO.File.ReadAllText(form1).Replace("""Greeting""", "((""Greeting""))"))
                IO.File.WriteAllText(messages, IO.File.ReadAllText(messages).Replace("Public Count", "Public Title As String = ""Greeting""" & vbCrLf & "    Public Count"))
                Open(h, "VbWinApp", "frmHidingTextsInfo", Sub(f As Form) f.Close())
                Menu(h, "cmiCBSelectText", h.Source, "Greeting", 1)
                PumpUntil(h, Function() h.ReadFile("VbWinApp/Messages.vb").Contains("""Greeting"")"))
                Menu(h, "cmiSelectAllNonHidden", h.Source, "Goodbye", 2)
                PumpUntil(h, Function() h.ReadFile("VbWinApp/Messages.vb").Contains("""Goodbye"")"))
                Assert.Contains("((""Greeting""))", h.ReadFile("VbWinApp/Form1.vb"))
            End Sub)
    End Sub

    ' Controls grid, btnGreet's Text: Deselect property "Text" everywhere, Hide it everywhere, Show it, Select it again.
    <Fact>
    Public Sub DeselectingHidingShowingAndSelectingAPropertyEverywhere()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h, "VbWinApp", "frmHidingTextsInfo", Sub(f As Form) f.Close())
                ' The Text properties of Form1 and its two controls, as the project store holds them.
                Dim texts = Function() p.ProjectInfo.PropertiesForComponent("Form1.vb").Where(Function(x) x.Name.EndsWith(".Text")).ToList()
                Assert.Equal(3, texts().Count)
                Menu(h, "cmiCBDeselectProperty", h.Controls, "Greet", 1)
                PumpUntil(h, Function() texts().All(Function(x) Not x.Selected))
                Menu(h, "cmiSMHideProperty", h.Controls, "Greet", 0)
                PumpUntil(h, Function() texts().All(Function(x) x.Hidden))
                Menu(h, "cmiSMShowProperty", h.Controls, "Greet", 0)
                PumpUntil(h, Function() texts().All(Function(x) Not x.Hidden))
                Menu(h, "cmiCBSelectProperty", h.Controls, "Greet", 1)
                PumpUntil(h, Function() texts().All(Function(x) x.Selected))
            End Sub)
    End Sub

    ' Project Properties (WPF) switched to named resources: ConvertToNamedResourcesAsync, which the properties handler
    ' calls, turns the localized "Goodbye" into Resources.Goodbye (with its Imports), a Goodbye in Resources.resx and in
    ' its Designer.vb. Then Delete resource on WelcomeText, which no code uses, takes it out of Resources.resx; Goodbye,
    ' used in code, can't be deleted.
    <Fact>
    Public Sub ConvertingToNamedResourcesAndDeletingAnUnusedOne()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h, "VbWinApp")
                Dim resx = Function() h.ReadFile("VbWinApp/My Project/Resources.resx")
                Menu(h, "cmiCBSelectText", h.Source, "Goodbye", 1)
                PumpUntil(h, Function() h.ReadFile("VbWinApp/Messages.vb").Contains("ml_string("))
                h.Pump(CType(Invoke(h.Window, "ConvertToNamedResourcesAsync", p), Task))
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("Imports VbWinApp.My.Resources(.|\n)*Return Resources.Goodbye", h.ReadFile("VbWinApp/Messages.vb"))
                Assert.Matches("name=""Goodbye""[^>]*>\s*<value>Goodbye<", resx())
                ' Its custom tool gives the strongly typed class the new property.
                Assert.Contains("Goodbye", h.ReadFile("VbWinApp/My Project/Resources.Designer.vb"))
                Menu(h, "cmiDeleteResource", h.Resources, "Welcome to the sample", 2)
                PumpUntil(h, Function() Not resx().Contains("WelcomeText"))
                Assert.Contains("Goodbye", resx())
                ' Goodbye is used by Messages.vb: the menu offers no Delete for it.
                RightClick(h, h.Resources, "Goodbye", 2)
                Assert.False(CType(GetField(h.Window, "cmiDeleteResource"), ToolStripItem).Enabled)
            End Sub)
    End Sub

    ' And back (Project Properties set to ml_string): ConvertToMlStringAsync gives ml_string(ID, "Goodbye") again and
    ' takes Goodbye out of Resources.resx.
    <Fact>
    Public Sub ConvertingNamedResourcesBackToMlString()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h, "VbWinApp")
                Menu(h, "cmiCBSelectText", h.Source, "Goodbye", 1)
                PumpUntil(h, Function() h.ReadFile("VbWinApp/Messages.vb").Contains("ml_string("))
                h.Pump(CType(Invoke(h.Window, "ConvertToNamedResourcesAsync", p), Task))
                Assert.Contains("Return Resources.Goodbye", h.ReadFile("VbWinApp/Messages.vb"))
                h.Pump(CType(Invoke(h.Window, "ConvertToMlStringAsync", p), Task))
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("Return ml_string\(\d+, ?""Goodbye""\)", h.ReadFile("VbWinApp/Messages.vb"))
                Assert.DoesNotContain("Goodbye", h.ReadFile("VbWinApp/My Project/Resources.resx"))
            End Sub)
    End Sub

    ''' <summary>Pre-seeds the original language (the new-project wizard is WPF) and picks the project with a scan. A dialog
    ''' of that type gets the answer; any other is cancelled and listed.</summary>
    Private Shared Function Open(h As ToolWindowHarness, name As String, Optional dialog As String = Nothing, Optional answer As Action(Of Form) = Nothing) As ProjectInfoEx
        h.Answer(Of Form)(
            Sub(f)
                If f.GetType().Name = dialog Then answer(f) : Return
                If f.GetType().Name = "frmSetLocalizable" Then
                    ' A progress form that works once activated; Xvfb has no window manager to activate it.
                    GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
                    Return
                End If
                h.UnexpectedDialogs.Add(f.GetType().Name & ": " & f.Text)
                f.DialogResult = DialogResult.Cancel
            End Sub)
        Dim p = h.Project(name)
        Seed(h, p)
        h.Execute(h.Window.Command_select_project_scan, p)
        Assert.Empty(h.UnexpectedDialogs)
        Return p
    End Function

    ''' <summary>VbWinApp opened with CsLib ticked too (Select projects), German added to VbWinApp only, CsLib's original
    ''' language seeded, both projects shown.</summary>
    Private Shared Sub ShowCsLibBesideVbWinAppInGerman(h As ToolWindowHarness)
        Open(h, "VbWinApp", "frmSelectProjects", Sub(f As Form)
                                                      h.Project("CsLib").Selected = True
                                                      f.DialogResult = DialogResult.OK
                                                  End Sub)
        AddGerman(h)
        Seed(h, h.Project("CsLib"))
        h.Window.ProjectListSelectedItem = GetField(h.Window, "SelectProjects")
        PumpUntil(h, Function() Has(h.Resources, "Something went wrong"))
    End Sub

    ''' <summary>The original language the new-project wizard (WPF) would give, in the project store.</summary>
    Private Shared Sub Seed(h As ToolWindowHarness, p As ProjectInfoEx)
        h.Pump(p.OpenDataStoreAsync())
        h.Pump(p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", "en-US"))
        h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
    End Sub

    ''' <summary>+/- > Add Language, the window (WPF) accepted with German and nothing else ticked.</summary>
    Private Shared Sub AddGerman(h As ToolWindowHarness)
        h.Pump(CType(Invoke(h.Window, "AddLanguageAsync", New MyCultureInfo(New CultureInfo("de-DE")), False, False, False, False), Task))
        Assert.Empty(h.UnexpectedDialogs)
    End Sub

    ''' <summary>The grid row showing text (form nodes opened).</summary>
    Private Shared Function Row(g As TreeGridView, text As String) As DataGridViewRow
        g.ExpandAll()
        Return g.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells.Cast(Of DataGridViewCell)().Any(Function(c) Convert.ToString(c.Value) = text))
    End Function

    ''' <summary>A right click on the row's cell in the language's column (or the fixed column of that number), as the
    ''' user's mouse gives it: the grid's MouseUp records the cell and opens the context menu, which is closed again.</summary>
    Private Shared Sub RightClick(h As ToolWindowHarness, g As TreeGridView, text As String, column As Object)
        g.Size = New Size(4000, 4000)
        Dim r = Row(g, text)
        Dim col = If(TypeOf column Is Integer, CInt(column), German(g))
        Dim rect = g.GetCellDisplayRectangle(col, r.Index, False)
        ' Column 1: on the tick image, as the cell's mouse down records it.
        If col = 1 Then GetType(TreeGridCell).GetField("_lastClickWasOnImage", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(r.Cells(1), True)
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {New MouseEventArgs(MouseButtons.Right, 1, rect.X + rect.Width \ 2, rect.Y + rect.Height \ 2, 0)})
        h.Pump(Task.Delay(300))
        For Each m In {"cmGrids", "cmSunMoon", "cmCheckBox"}
            CType(GetField(h.Window, m), ContextMenuStrip).Close()
        Next
    End Sub

    ''' <summary>Right click on the row's cell (German column unless a column number is given), then the menu item.</summary>
    Private Shared Sub Menu(h As ToolWindowHarness, item As String, Optional g As TreeGridView = Nothing, Optional text As String = "Welcome to the sample", Optional column As Object = "de-DE")
        RightClick(h, If(g, h.Resources), text, column)
        Click(h, item)
    End Sub

    Private Shared Sub Click(h As ToolWindowHarness, item As String)
        CType(GetField(h.Window, item), ToolStripItem).PerformClick()
    End Sub

    ''' <summary>Begin edit on the row's cell (of the resources grid unless another is given), type, press the key (if any)
    ''' in the editor, leave the cell.</summary>
    Friend Shared Sub Type(h As ToolWindowHarness, text As String, column As Integer, value As String, key As Keys, Optional g As TreeGridView = Nothing)
        g = If(g, h.Resources)
        g.CurrentCell = Row(g, text).Cells(column)
        Assert.True(g.BeginEdit(False))
        g.EditingControl.Text = value
        If key <> Keys.None Then GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g.EditingControl, {New KeyEventArgs(key)})
        g.EndEdit()
    End Sub

    Private Shared Function German(g As TreeGridView) As Integer
        Return g.Columns.OfType(Of clsDgvLanguageTextColumn)().Single(Function(c) c.LanguageIetfTag = "de-DE").Index
    End Function

    ''' <summary>The source line holding the string literal ends in the MLHIDE comment.</summary>
    Private Shared Function Hidden(source As String, text As String) As Boolean
        Return Regex.IsMatch(source, """" & Regex.Escape(text) & """.*'\s*MLHIDE")
    End Function

    Private Shared Function Has(g As TreeGridView, text As String) As Boolean
        g.ExpandAll()
        Return g.Rows.Cast(Of DataGridViewRow)().Any(Function(r) r.Cells.Cast(Of DataGridViewCell)().Any(Function(c) Convert.ToString(c.Value) = text))
    End Function

    Friend Shared Function Node(g As TreeGridView, text As String) As clsLanguageGridRow
        If Not Has(g, text) Then Return Nothing
        Return CType(g.GetNodeForVirtualIndex(Row(g, text).Index), clsLanguageGridRow)
    End Function

    Private Shared Function GetField(o As Object, name As String) As Object
        Dim t = o.GetType()
        Dim f = t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        If f IsNot Nothing Then Return f.GetValue(o)
        Return t.GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(o)
    End Function

End Class
