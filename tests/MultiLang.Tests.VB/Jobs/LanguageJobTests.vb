Imports System.Globalization
Imports System.Reflection
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports MultiLang
Imports MultiLang.Tests.VB.ToolWindowHarness

Public Class LanguageJobTests

    ' +/- > Add Language, German chosen in the window (no look-up, no translators): the project store gets de-DE.
    ' Then the column's Remove Language, Yes: it leaves the store again.
    <Fact>
    Public Sub AddingAndRemovingALanguageChangesTheProjectStore()
        ToolWindowHarness.Run(
            Sub(h)
                AddGerman(Open(h, "frmRemoveLanguage", Sub(f) f.DialogResult = DialogResult.Yes))
                Assert.Contains("de-DE", Store(h))
                ClickOnColumn(h, "de-DE")
                Invoke(h.Window, "cmiRemoveLanguage_Click", Nothing, EventArgs.Empty)
                PumpUntil(h, Function() Not Store(h).Contains("de-DE"))
            End Sub)
    End Sub

    ' The German column's Change Language Identification, Austrian German chosen in the window: the store moves to de-AT.
    <Fact>
    Public Sub ChangingALanguagesIdentificationMovesItInTheProjectStore()
        ToolWindowHarness.Run(
            Sub(h)
                AddGerman(Open(h))
                ClickOnColumn(h, "de-DE")
                h.Pump(CType(Invoke(h.Window, "ChangeLanguageIdentificationAsync", New CultureInfo("de-AT")), Task))
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("de-AT", Store(h))
                Assert.DoesNotContain("de-DE", Store(h))
            End Sub)
    End Sub

    ' Typing "Willkommen zum Beispiel" in the German cell of "Welcome to the sample" in the resources grid (begin edit, type, leave) stores it.
    <Fact>
    Public Sub TypingATranslationStoresIt()
        ToolWindowHarness.Run(
            Sub(h)
                AddGerman(Open(h))
                h.Resources.CurrentCell = GermanCell(h, "Welcome to the sample")
                Assert.True(h.Resources.BeginEdit(False))
                h.Resources.EditingControl.Text = "Willkommen zum Beispiel"
                h.Resources.EndEdit()
                PumpUntil(h, Function() Store(h).Contains("Willkommen zum Beispiel"))
            End Sub)
    End Sub

    ' Copy on the resource "Welcome to the sample": from the current text to German, this text only: the German cell shows the original.
    <Fact>
    Public Sub CopyingTheCurrentTextToALanguageStoresIt()
        ToolWindowHarness.Run(
            Sub(h)
                AddGerman(Open(h, "frmCopy",
                    Sub(f)
                        Find(Of RadioButton)(f, "rbFromCurrent").Checked = True
                        Find(Of RadioButton)(f, "rbToSelected").Checked = True
                        Dim cb = Find(Of ComboBox)(f, "cbToLanguage")
                        cb.SelectedItem = cb.Items.OfType(Of MyCultureInfo)().Single(Function(l) l.CultureInfo.Name = "de-DE")
                        Find(Of RadioButton)(f, "rbScopeSingle").Checked = True
                        Find(Of Button)(f, "btCopy").PerformClick()
                    End Sub))
                Dim cell = GermanCell(h, "Welcome to the sample")
                h.Resources.CurrentCell = cell.OwningRow.Cells(1)
                h.Window.UITabIndex = 2
                h.Execute(h.Window.Command_copy)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Equal("Welcome to the sample", cell.Value)
            End Sub)
    End Sub

    ' The project store holds, beside German, a language tag this system's cultures do not know (written elsewhere):
    ' closing and selecting VbWinApp again opens it with its German column; the unknown tag is left out.
    <Fact>
    Public Sub SelectingAProjectWhoseStoreHoldsAnUnknownLanguageOpensIt()
        ToolWindowHarness.Run(
            Sub(h)
                AddGerman(Open(h))
                Dim p = h.Project("VbWinApp")
                h.Pump(p.TranslationStore.AddLanguageAsync("qq-ZZ", 4096, "Unknown", 3))
                h.Pump(CType(Invoke(h.Window, "CloseAllProjectsAsync"), Task))
                h.Execute(h.Window.Command_select_project_scan, p)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains(h.Resources.Columns.OfType(Of clsDgvLanguageTextColumn)(), Function(c) c.LanguageIetfTag = "de-DE")
            End Sub)
    End Sub

    ''' <summary>Pre-seeds the original language (the new-project wizard is WPF) and picks VbWinApp with a scan. The
    ''' dialog of that name gets the answer; any other is cancelled, the Localizable query (as in the scan test) unlisted.</summary>
    Private Shared Function Open(h As ToolWindowHarness, Optional dialog As String = Nothing, Optional answer As Action(Of Form) = Nothing) As ToolWindowHarness
        h.Answer(Of Form)(
            Sub(f)
                If f.Name = dialog Then
                    answer(f)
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
        Return h
    End Function

    ''' <summary>+/- > Add Language, the window (WPF) accepted with German and nothing else ticked.</summary>
    Private Shared Sub AddGerman(h As ToolWindowHarness)
        h.Pump(CType(Invoke(h.Window, "AddLanguageAsync", New MyCultureInfo(New CultureInfo("de-DE")), False, False, False, False), Task))
        Assert.Empty(h.UnexpectedDialogs)
    End Sub

    ''' <summary>What a right click on the language's column records for the context menu.</summary>
    Private Shared Sub ClickOnColumn(h As ToolWindowHarness, tag As String)
        SetField(h.Window, "MouseClickIetfTag", tag)
        SetField(h.Window, "MouseClickLang", h.Project("VbWinApp").Languages.GetByIetfTag(tag))
    End Sub

    Private Shared Function GermanCell(h As ToolWindowHarness, text As String) As DataGridViewCell
        h.Resources.ExpandAll()
        Dim col = h.Resources.Columns.OfType(Of clsDgvLanguageTextColumn)().Single(Function(c) c.LanguageIetfTag = "de-DE")
        Dim row = h.Resources.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells.Cast(Of DataGridViewCell)().Any(Function(c) Convert.ToString(c.Value) = text))
        Return row.Cells(col.Index)
    End Function

    Private Shared Function Store(h As ToolWindowHarness) As String
        Return h.ReadFile("VbWinApp/VbWinApp_ml.xml")
    End Function

    Private Shared Sub SetField(o As Object, name As String, value As Object)
        o.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(o, value)
    End Sub

End Class
