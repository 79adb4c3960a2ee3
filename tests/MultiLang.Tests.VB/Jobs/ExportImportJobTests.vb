Imports System.IO
Imports System.Windows.Forms
Imports DocumentFormat.OpenXml.Packaging
Imports X = DocumentFormat.OpenXml.Spreadsheet
Imports MultiLang

''' <summary>
''' Each test runs a spreadsheet export through the tool window's command, edits the German cell of
''' "Greet" in the written file, imports it back and looks for the new text in the project store.
''' </summary>
Public Class ExportImportJobTests

    ' Excel Export in each format the export form offers, then the German cell of "Greet" changed in the file
    ' and Excel Import: the project store holds the new German text.
    <Theory>
    <InlineData("clsOpenXmlSimpleFormat", "VbWinApp.xlsx")>
    <InlineData("clsOpenXmlStandardFormat", "VbWinApp.xlsx")>
    <InlineData("clsOpenXmlMultipleProjectSimple", "Sample.xlsx")>
    <InlineData("clsOpenXmlStructuredFormat", "VbWinApp.xlsm")>
    Public Sub ExcelExportAndImportRoundTrip(format As String, fileName As String)
        ToolWindowHarness.Run(
            Sub(h)
                Dim file = Path.Combine(h.Folder, fileName)
                ' The answer is registered before Open, so every form shown during scanning,
                ' export and import goes through Fill; buttons missing from a given form are
                ' dropped there.
                h.Answer(Of Form)(Sub(f) Fill(h, f, {"cboFormat", format, "fnSpreadsheetFile", file}, "btExport", "btOpenSpreadsheet", "btImport"))
                ' The multiple-project format also needs CsLib scanned; Open scans VbWinApp last,
                ' so p is VbWinApp either way.
                Dim p = If(format.Contains("Multiple"), Open(h, "CsLib"), Open(h))
                h.Execute(h.Window.Command_excel_export)
                Using d = SpreadsheetDocument.Open(file, True)
                    Dim texts = d.WorkbookPart.SharedStringTablePart?.SharedStringTable.Elements(Of X.SharedStringItem)().Select(Function(i) i.InnerText).ToList()
                    ' A shared-string cell holds an index into texts: InnerText "3" reads the
                    ' fourth shared string; other cells are read as they stand.
                    Dim text = Function(c As X.Cell) If(c.DataType?.Value = X.CellValues.SharedString, texts(CInt(c.InnerText)), c.InnerText)
                    ' Of the sheets holding "Greet", the last one is taken.
                    Dim sheet = d.WorkbookPart.WorksheetParts.Select(Function(w) w.Worksheet).Last(Function(w) w.Descendants(Of X.Cell)().Any(Function(c) text(c) = "Greet"))
                    ' The column letters come from the cell reference with its row digits trimmed,
                    ' so "D12" gives "D".
                    Dim column = Function(c As X.Cell) c.CellReference.Value.TrimEnd("0123456789".ToCharArray())
                    ' Depending on the format, the German header reads "de" or "German".
                    Dim deColumn = column(sheet.Descendants(Of X.Cell)().First(Function(c) text(c) = "de" OrElse text(c) = "German"))
                    Dim row = sheet.Descendants(Of X.Row)().Single(Function(r) r.Elements(Of X.Cell)().Any(Function(c) text(c) = "Greet"))
                    Dim cell = row.Elements(Of X.Cell)().FirstOrDefault(Function(c) column(c) = deColumn)
                    ' Cells left empty may be missing from the row, so one is appended with a
                    ' reference built from the column and row, e.g. "D" and 5 give "D5".
                    If cell Is Nothing Then cell = row.AppendChild(New X.Cell With {.CellReference = deColumn & row.RowIndex.Value})
                    cell.CellValue = New X.CellValue("Hallo")
                    ' The value is kept in the cell itself, so the shared string table needs no
                    ' change.
                    cell.DataType = X.CellValues.String
                End Using
                ' The Using block has disposed the document by now, saving the edit before the
                ' import reads the file.
                h.Execute(h.Window.Command_excel_import)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("Hallo", p.TranslationStore.TranslationsForLang("de").Select(Function(t) t.Text))
            End Sub)
    End Sub

    ' OpenDocument Export to .ods (row 1 the languages, row 2 their LCIDs), the German cell of "Greet" changed with
    ' AODL, OpenDocument Import: the project store holds the new German text.
    <Fact>
    Public Sub OpenDocumentExportAndImportRoundTrip()
        ToolWindowHarness.Run(
            Sub(h)
                Dim file = Path.Combine(h.Folder, "VbWinApp.ods")
                h.Answer(Of Form)(Sub(f) Fill(h, f, {"fnSpreadsheetFile", file}, "btExport", "btOpenSpreadsheet", "btImport"))
                Dim p = Open(h)
                h.Execute(h.Window.Command_opendocument_export)
                Using doc As New AODL.Document.SpreadsheetDocuments.SpreadsheetDocument
                    doc.Load(file)
                    Dim rows = doc.TableCollection(0).RowCollection
                    Dim text = Function(r As AODL.Document.Content.Tables.Row) r.CellCollection.Select(Function(c) String.Concat(c.Content.OfType(Of AODL.Document.Content.Text.Paragraph)().SelectMany(Function(x) x.TextContent).Select(Function(t) t.Text))).ToList()
                    ' rows(1) is the second row, the LCID row; the German column is found by the
                    ' text of its LCID cell.
                    Dim col = text(rows(1)).IndexOf("7")
                    Dim cell = rows.Single(Function(r) text(r).Contains("Greet")).CellCollection(col)
                    Dim para = AODL.Document.Content.Text.ParagraphBuilder.CreateSpreadsheetParagraph(doc)
                    para.TextContent.Add(New AODL.Document.Content.Text.SimpleText(doc, "Hallo"))
                    ' Clearing first leaves "Hallo" as the cell's only paragraph.
                    cell.Content.Clear()
                    cell.Content.Add(para)
                    doc.SaveTo(file)
                End Using
                h.Execute(h.Window.Command_opendocument_import)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("Hallo", p.TranslationStore.TranslationsForLang("de").Select(Function(t) t.Text))
            End Sub)
    End Sub

    ''' <summary>Selects the projects (English original, German added) and scans them, VbWinApp last.</summary>
    Private Shared Function Open(h As ToolWindowHarness, ParamArray others As String()) As MultiLangProject.ProjectInfoEx
        ' Stays Nothing only until the loop runs; the loop always runs at least once, for
        ' VbWinApp.
        Dim p As MultiLangProject.ProjectInfoEx = Nothing
        For Each name In others.Concat({"VbWinApp"})
            p = h.Project(name)
            h.Pump(p.OpenDataStoreAsync())
            h.Pump(p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", "en-US"))
            ' The neutral "de" tag is the one the assertions query with TranslationsForLang("de").
            h.Pump(p.Languages.AddToPdbAsync(New MyCultureInfo(New Globalization.CultureInfo("de")), p.TranslationStore))
            h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
            h.Execute(h.Window.Command_select_project_scan, p)
        Next
        h.Window.ExcelMenuOpening() ' the Excel menu opens: VbWinApp becomes the commands' project
        ' Dialogs listed during the scans are dropped, so the tests' later checks see only those
        ' from the export and import.
        h.UnexpectedDialogs.Clear()
        Return p
    End Function

    ''' <summary>Answers the export or import form as a user would: sets the fields, then presses its buttons in turn
    ''' once each is enabled; any other form is cancelled and listed as the harness does.</summary>
    Private Shared Sub Fill(h As ToolWindowHarness, f As Form, fields As String(), ParamArray buttons As String())
        ' A form holding none of the named buttons is neither the export nor the import form.
        Dim found = buttons.Select(Function(b) f.Controls.Find(b, True).FirstOrDefault()).Where(Function(b) b IsNot Nothing).Cast(Of Button)().ToList()
        If found.Count = 0 Then
            ' The Localizable progress window closes itself.
            If f.GetType().Name <> "frmSetLocalizable" Then h.UnexpectedDialogs.Add(f.GetType().Name & ": " & f.Text)
            f.DialogResult = DialogResult.Cancel
            Return
        End If
        ' fields holds name/value pairs, e.g. {"cboFormat", "clsOpenXmlSimpleFormat",
        ' "fnSpreadsheetFile", path}: i is the control name, i + 1 its value.
        For i = 0 To fields.Length - 1 Step 2
            Dim c = f.Controls.Find(fields(i), True).FirstOrDefault()
            If TypeOf c Is ComboBox Then
                Dim cbo = CType(c, ComboBox)
                ' The combo item is picked by its type name, so the name must match an offered
                ' item or First throws.
                cbo.SelectedItem = cbo.Items.Cast(Of Object)().First(Function(x) x.GetType().Name = fields(i + 1))
            ElseIf c IsNot Nothing Then
                ' Any other control found is given the value as its FileName, late bound; a name
                ' not found on the form is skipped.
                CObj(c).FileName = fields(i + 1)
            End If
        Next
        ' Every 100 ms the timer presses the first remaining button, but only once it is enabled
        ' and the cursor is back to default, so one step ends before the next begins.
        Dim t As New Timer With {.Interval = 100}, ticks = 0
        AddHandler t.Tick, Sub()
                               If found.Count = 0 Then
                                   ticks += 1
                                   ' After the last button, 100 ticks (about 10 seconds) pass; a
                                   ' form still open then is closed and the timer disposed.
                                   If ticks = 100 AndAlso f.Visible Then f.Close() ' the job failed: the user gives up
                                   If ticks = 100 Then t.Dispose()
                               ElseIf found(0).Enabled AndAlso f.Cursor Is Cursors.Default Then
                                   Dim b = found(0)
                                   found.RemoveAt(0)
                                   b.PerformClick()
                               End If
                           End Sub
        t.Start()
    End Sub

End Class
