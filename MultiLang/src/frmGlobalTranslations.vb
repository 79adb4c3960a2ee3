' Provides the dialog for editing the global translation database as one grid with a row per
' string and a column per selected language. Opening the dialog through ShowGlobalDatabase resets
' its state, and the first Activated event then builds the rows from gdb and binds both grids.
' Language rows are shown in a second grid, where checking a language adds its column and
' unchecking it removes the column. Cell edits are written back to gdb during validation. Column
' sorting goes through this class's own IComparer implementation. A search bar walks the rows with
' wrap-around and keeps a history of up to 50 search strings in the current user's registry.
Imports System.ComponentModel
Imports DocumentFormat.OpenXml.Office2010.Excel
Imports Microsoft.VisualStudio.Text.Formatting
Imports MultiLangBase
Imports MultiLangServices
Imports MultiLangServices.ErrorMessageService
Imports MultiLangUI

''' <summary>
''' The form is its own comparer, so sorting reads the mSortIetfTag and mSortAscending fields set by
''' the column header click handler.
''' </summary>
Friend Class frmGlobalTranslations
    Implements IComparer(Of clsGdbRow)

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Runs after InitializeComponent because it sets texts on controls that must already
        ' exist. It also runs again on every LanguageChanged event, and that handler is removed in
        ' the Disposed handler.
        ml_UpdateControls()
        Me.HelpProvider1.HelpNamespace = AddInSettings.HelpFileName


        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private ReadOnly Property GdbSearchRegKey() As String
        Get
            ' A subkey of the add-in settings key, opened under HKEY_CURRENT_USER by LoadStrings
            ' and StoreStrings, which holds the values Search000 to Search049.
            Return AddInSettings.RegKeySettings & "\RecentGdbSearch"
        End Get
    End Property

    Private Sub AddLanguage()
        Dim SelectedLanguage As Globalization.CultureInfo = SelectLanguageToAdd()
        ' A cancelled selection returns Nothing and nothing is added.
        If SelectedLanguage IsNot Nothing Then AddLanguage(SelectedLanguage)
    End Sub

    ''' <summary>The add-language window (WPF), in a function of its own; Nothing when cancelled.</summary>
    Private Function SelectLanguageToAdd() As Globalization.CultureInfo
        ' The predicate lets the view model tell which IETF tags already exist in gdb.Languages,
        ' so it can treat them differently from new ones.
        Dim vm As New MultiLangUI.vmGlobalAddLanguage(Function(ietfTag As String) gdb.Languages.FindByIetfTag(ietfTag) IsNot Nothing)
        Dim dlg As New MultiLangUI.wndGlobalAddLanguage(vm)
        ' ShowDialog returns a nullable Boolean here, so both False and Nothing give Nothing as
        ' the result.
        Return If(dlg.ShowDialog(), vm.SelectedLanguage, Nothing)
    End Function

    Private Sub AddLanguage(SelectedLanguage As Globalization.CultureInfo)
        Dim row = gdb.AddCultureInfoToGlobalDb(SelectedLanguage)
        ' The new language starts selected, so it gets a grid column at once, just like a language
        ' checked in the languages grid.
        row.Selected = True
        AddColumn(row)
        ' Setting the DataSource to Nothing first makes the BindingSource drop its old list and
        ' read gdb.Languages.Rows again, so the new row appears.
        bsLanguagesRow.DataSource = Nothing
        bsLanguagesRow.DataSource = gdb.Languages.Rows
        InitCboLanguages()
    End Sub

    Private Sub AddString()
        ' The StringID -1 marks a string not yet stored in the database. CellValidating replaces
        ' it after the first save, and RemoveStringAsync skips the database delete while it is
        ' still -1.
        mLangRows.Add(New clsGdbRow(-1))
        dgvGlobal.Refresh()
        ' The new row is the last item of the bound list, so its index equals Count - 1. The
        ' refresh above is needed so the grid already holds that row.
        Dim RowIndex As Integer = mLangRows.Count - 1
        Dim DataGridRow As DataGridViewRow = dgvGlobal.Rows(RowIndex)
        dgvGlobal.CurrentCell = DataGridRow.Cells(0)
    End Sub

    Private Sub Alternatives()
        Dim DataGridRow As DataGridViewRow = dgvGlobal.CurrentRow
        If DataGridRow IsNot Nothing Then
            Dim lr As clsGdbRow = TryCast(DataGridRow.DataBoundItem, clsGdbRow)
            If lr IsNot Nothing Then
                ' Any pending edit in the grid is discarded and edit mode is left before the
                ' dialog opens. Otherwise a later commit could write stale text over the reloaded
                ' translations.
                dgvGlobal.CancelEdit()
                dgvGlobal.EndEdit()
                Using dlgAlternatives As New frmGlobalAlternatives
                    If dlgAlternatives.ShowAlternativeTranslations(lr.StringID) = DialogResult.OK Then
                        ' After OK, every translation of this string is rebuilt from the database,
                        ' because the dialog may have changed which text is preferred.
                        lr.RemoveAllTexts()
                        gdb.GeneralTexts_FillByStringID(lr.StringID)
                        For Each gtr As IGdbGeneralTextsRow In gdb.GeneralTexts
                            Dim Text As String = gtr.TextWithAccelerator
                            ' Each language ID is mapped to its IETF tag, because clsGdbRow stores
                            ' its translations by tag, not by ID.
                            Dim al As IGdbLanguagesRow = gdb.Languages.FindByLanguageID(gtr.LanguageID)
                            lr.AddTranslation(al.IetfLanguageTag, Text, gtr.PreferredTranslation, gtr.TextID)
                        Next
                        ' Only this row is repainted; the other rows are unaffected by the reload.
                        dgvGlobal.InvalidateRow(DataGridRow.Index)
                    End If
                End Using
            End If
        End If
    End Sub

    Private Sub InitGrid()
        Try
            ' Both the form and the toolbar get the wait cursor, and Refresh paints it before the
            ' possibly slow binding. The Finally block restores the cursors even if binding
            ' throws.
            Cursor = Cursors.WaitCursor
            tbMain.Cursor = Cursors.WaitCursor
            Refresh()
            ' Binds only the languages list and the search combo. The translation rows themselves
            ' are built by InitStructures.
            bsLanguagesRow.DataSource = gdb.Languages.Rows
            Call InitCboLanguages()
        Finally
            Cursor = Cursors.Default
            tbMain.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub frmGlobalTranslations_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing

    End Sub

    Protected Overridable Sub ml_UpdateControls()
        ' Each text comes from MLString.ml_string with a numeric ID and the English fallback
        ' shown, so all captions follow the current UI language.
        Me.Text = MLString.ml_string(554,"Global Translations")

        ToolTip1.SetToolTip(Me.btHideSearch, MLString.ml_string(794,"Close the search toolbar"))
        ToolTip1.SetToolTip(Me.cboLanguages, MLString.ml_string(790,"Select the language to search"))
        ToolTip1.SetToolTip(Me.cboSearch, MLString.ml_string(792,"Enter the text you want to find"))
        ToolTip1.SetToolTip(Me.chkCaseSensitive, MLString.ml_string(183,"Case Sensitive"))
        ToolTip1.SetToolTip(Me.chkWholeText, MLString.ml_string(788,"Match complete text"))
        cmi_LL_AddLanguage.Text = MLString.ml_string(42,"Add Language")
        cmi_LL_ChangeFontForLanguage.Text = MLString.ml_string(1176,"Change font for language")
        cmi_LL_RemoveLanguage.Text = MLString.ml_string(154,"Remove Language")
        cmiAddLanguage.Text = MLString.ml_string(42,"Add Language")
        cmiAddString.Text = MLString.ml_string(1180,"Add string")
        cmiChangeFontForLanguage.Text = MLString.ml_string(1176,"Change font for language")
        cmiRemoveLanguage.Text = MLString.ml_string(154,"Remove Language")
        cmiRemoveString.Text = MLString.ml_string(1181,"Remove string")
        cmiViewAlternativeTranslations.Text = MLString.ml_string(1179,"View alternative translations")
        LanguageNameDataGridViewTextBoxColumn.HeaderText = MLString.ml_string(396,"Language")
        lblFind.Text = MLString.ml_string(793,"Find:")
        lblLanguage.Text = MLString.ml_string(791,"in:")
        tbbAlternative.ToolTipText = MLString.ml_string(555,"View alternative translations for the selected text")
        tbbEscapeSequences.ToolTipText = MLString.ml_string(3870,"Toggle option to view escape sequences or formatted text in the grid.")
        tbbExcel.ToolTipText = MLString.ml_string(558,"Import/Export translations from/to Excel")
        tbbExitDialog.ToolTipText = MLString.ml_string(559,"Close this dialog")
        tbbHelp.ToolTipText = MLString.ml_string(44,"Help")
        tbbInsert.ToolTipText = MLString.ml_string(556,"Insert a new text")
        tbbPlus.ToolTipText = MLString.ml_string(42,"Add Language")
        tbbRemove.ToolTipText = MLString.ml_string(557,"Remove the selected text")
        tbbSearch.ToolTipText = MLString.ml_string(169,"Search")
        tbbWordIndex.ToolTipText = MLString.ml_string(3890,"Regenerate Word Index")
    End Sub

    Private Sub btHideSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btHideSearch.Click
        panelSearch.Visible = False
    End Sub

    ''' <summary>
    ''' Ensures the grid is built only on the first activation of each showing. ShowGlobalDatabase
    ''' sets it back to False before every ShowDialog, so later activations, such as returning from
    ''' a child dialog, do not rebuild the grid.
    ''' </summary>
    Private mActivated As Boolean = False

    Private Sub frmGlobalTranslations_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        Try
            If Not mActivated Then
                mActivated = True
                ' InitStructures must run before InitGrid: it creates mLangRows and the language
                ' columns that the grid is bound to.
                InitStructures()
                InitGrid()
            End If
        Catch ex As Exception
            ShowErrorDialog(ex)
        End Try
    End Sub

    Private Sub chkCaseSensitive_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkCaseSensitive.CheckedChanged
        Try
            ' The checkbox shows its state by image, using indices from enumWideImages.
            chkCaseSensitive.ImageIndex = If(chkCaseSensitive.Checked, CInt(enumWideImages.wiCaseSensitive), CInt(enumWideImages.wiCaseInsensitive))
        Catch ex As Exception
            ShowErrorDialog(ex)
        End Try
    End Sub

    Private Sub chkWholeText_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkWholeText.CheckedChanged
        Try
            chkWholeText.ImageIndex = If(chkWholeText.Checked, CInt(enumWideImages.wiWholeText), CInt(enumWideImages.wiPartText))
        Catch ex As Exception
            ShowErrorDialog(ex)
        End Try
    End Sub

    Private Sub LoadStrings()
        Dim RegKey As Microsoft.Win32.RegistryKey
        ' CreateSubKey also opens the key when it already exists, so a first run finds an empty
        ' key and no history.
        RegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(GdbSearchRegKey)
        Dim i As Integer
        ' Values are read in order from Search000 up, and reading stops at the first missing
        ' number. A gap therefore hides every later entry.
        For i = 0 To 49
            Dim Value As Object = RegKey.GetValue(KeyString(i))
            If Value Is Nothing Then Exit For
            cboSearch.Items.Add(Value.ToString)
        Next
        ' The most recent search, stored as Search000, is preselected in the combo box.
        If cboSearch.Items.Count > 0 Then cboSearch.Text = cboSearch.Items(0).ToString
        ' Set so that the search button loads the history only once per showing;
        ' ShowGlobalDatabase clears it again.
        SearchStringsLoaded = True
    End Sub

    Private Sub StoreStrings(ByVal NewString As String)
        Dim RegKey As Microsoft.Win32.RegistryKey
        RegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(GdbSearchRegKey)

        ' The whole history is rewritten each time, so every old value is deleted first.
        For Each ValueName As String In RegKey.GetValueNames()
            RegKey.DeleteValue(ValueName)
        Next

        Dim sTmp As String
        Dim i As Integer
        Dim KeyIndex As Integer

        KeyIndex = 0
        ' Walks the list backwards so that RemoveAt does not shift items that are still to be
        ' checked. Empty items and every copy of NewString are removed.
        For i = cboSearch.Items.Count - 1 To 0 Step -1
            sTmp = cboSearch.Items(i).ToString
            If String.IsNullOrEmpty(sTmp) OrElse sTmp = NewString Then
                cboSearch.Items.RemoveAt(i)
            End If
        Next

        ' NewString always becomes Search000. For example, if the combo holds "b","a" and
        ' NewString is "a", the registry gets Search000="a" and Search001="b", and the combo ends
        ' as "a","b".
        RegKey.SetValue(KeyString(KeyIndex), NewString)
        KeyIndex += 1
        For i = 0 To cboSearch.Items.Count - 1
            sTmp = cboSearch.Items(i).ToString
            If Not String.IsNullOrEmpty(sTmp) Then
                RegKey.SetValue(KeyString(KeyIndex), sTmp)
                KeyIndex += 1
                ' Stops at 50 registry values in total, matching the 0 to 49 range read by
                ' LoadStrings. The combo list itself is not cut down.
                If KeyIndex >= 50 Then Exit For
            End If
        Next

        cboSearch.Items.Insert(0, NewString)
        cboSearch.Text = cboSearch.Items(0).ToString
    End Sub

    Private Function KeyString(ByVal Index As Integer) As String
        Dim Value As String
        ' Pads the index to three digits, for example 7 becomes "Search007", so the names sort and
        ' match between LoadStrings and StoreStrings.
        Value = "Search" & Format(Index, "000")
        Return Value
    End Function

    Private Async Function SearchGridAsync(ByVal Forwards As Boolean) As Task
        Dim SearchString As String = cboSearch.Text
        ' Binary compares by character code, so the search is case sensitive. Text compares
        ' without regard to case.
        Dim CompareMethod As CompareMethod = If(chkCaseSensitive.Checked, CompareMethod.Binary, CompareMethod.Text)
        ' The first combo entry has an empty tag, which makes SearchAtIndex look through all
        ' language columns.
        Dim SearchIetfTag As String = CType(cboLanguages.SelectedItem, GlobalLangInfo).IetfLanguageTag
        Dim MatchAll As Boolean = chkWholeText.Checked
        Dim Found As Boolean = False
        Dim FoundIetfTag As String = Nothing

        If Not String.IsNullOrEmpty(SearchString) Then

            ' The history is updated only when the text differs from the last search under the
            ' current compare method. Repeated Find Next presses with the same text do not rewrite
            ' the registry.
            If StrComp(SearchString, CurrentSearchString, CompareMethod) <> 0 Then
                CurrentSearchString = SearchString
                StoreStrings(CurrentSearchString)
            End If

            Dim Index As Integer
            If Forwards Then
                ' Searches forward from the row after the current one, then wraps to row 0 and
                ' goes up to the current row itself. With 5 rows and current row 3, the order is
                ' 4, 0, 1, 2, 3. The method reads dgvGlobal.CurrentRow.Index, so a current row
                ' must exist.
                For Index = dgvGlobal.CurrentRow.Index + 1 To mLangRows.Count - 1
                    Found = SearchAtIndex(Index, CurrentSearchString, CompareMethod, MatchAll, SearchIetfTag, FoundIetfTag)
                    If Found Then Exit For
                Next
                If Not Found Then
                    For Index = 0 To dgvGlobal.CurrentRow.Index
                        Found = SearchAtIndex(Index, CurrentSearchString, CompareMethod, MatchAll, SearchIetfTag, FoundIetfTag)
                        If Found Then Exit For
                    Next
                End If
            Else
                ' The backward search mirrors the forward one. With 5 rows and current row 3, the
                ' order is 2, 1, 0, 4, 3.
                For Index = dgvGlobal.CurrentRow.Index - 1 To 0 Step -1
                    Found = SearchAtIndex(Index, CurrentSearchString, CompareMethod, MatchAll, SearchIetfTag, FoundIetfTag)
                    If Found Then Exit For
                Next
                If Not Found Then
                    For Index = mLangRows.Count - 1 To dgvGlobal.CurrentRow.Index Step -1
                        Found = SearchAtIndex(Index, CurrentSearchString, CompareMethod, MatchAll, SearchIetfTag, FoundIetfTag)
                        If Found Then Exit For
                    Next
                End If
            End If

            ' Exit For leaves Index on the matching row, and that row is used below to place the
            ' current cell.
            If Found Then
                For Each Col As clsDgvGdbTextColumn In dgvGlobal.Columns
                    ' Moves the current cell to the column of the language where the text was
                    ' found, so the match becomes visible and selected.
                    If Col.LanguageIetfTag = FoundIetfTag Then
                        dgvGlobal.CurrentCell = dgvGlobal.Rows(Index).Cells(Col.Index)
                    End If
                Next
            Else
                Await ShowMessageAsync(MLString.ml_string(847,"Not found"), MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            End If

        End If
    End Function

    ''' <summary>
    ''' Check if the row at the passed index contains the search string. 
    ''' </summary>
    ''' <param name="index">Row index</param>
    ''' <param name="searchString">String to search for</param>
    ''' <param name="compMethod">Compare Method - Text or Binary</param>
    ''' <param name="matchAll">true if complete text needs to be match, false if it only needs to contain x</param>
    ''' <param name="searchIetfTag">If an Ietf tag is passed only that column will be searched, empty otherwise</param>
    ''' <param name="FoundIetfTag">Ietf ot the column where the text was found (should be searched only in one column)</param>
    ''' <returns>true if successful, false otherwise</returns>
    ''' <remarks></remarks>
    Private Function SearchAtIndex(ByVal index As Integer, ByVal searchString As String, ByVal compMethod As CompareMethod, ByVal matchAll As Boolean, ByVal searchIetfTag As String, ByRef FoundIetfTag As String) As Boolean
        ' Stops at the first matching column in column order, so FoundIetfTag names only one
        ' language even if several contain the text.
        Dim Found As Boolean = False

        Dim gr As clsGdbRow = mLangRows(index)
        If searchIetfTag.IsNullOrEmpty() Then
            For Each Col As clsDgvGdbTextColumn In dgvGlobal.Columns
                ' A clsGdbRow returns Nothing for a language without a translation, and such cells
                ' are skipped.
                Dim fieldValue As String = gr(Col.LanguageIetfTag)
                If fieldValue IsNot Nothing Then
                    If matchAll Then
                        ' In whole-text mode StrComp must return 0, meaning the strings are equal
                        ' under the chosen compare method.
                        If StrComp(searchString, fieldValue, compMethod) = 0 Then
                            Found = True
                            FoundIetfTag = Col.LanguageIetfTag
                            Exit For
                        End If
                    Else
                        ' In part mode InStr returns the 1-based position of the search string, so
                        ' any value above 0 is a match.
                        If InStr(1, fieldValue, searchString, compMethod) > 0 Then
                            FoundIetfTag = Col.LanguageIetfTag
                            Found = True
                            Exit For
                        End If
                    End If
                End If
            Next
        Else
            ' Only the column of the chosen language is checked here; a match there sets
            ' FoundIetfTag to that tag.
            Dim fieldValue As String = gr(searchIetfTag)
            If fieldValue IsNot Nothing Then
                If matchAll Then
                    If StrComp(searchString, fieldValue, compMethod) = 0 Then
                        FoundIetfTag = searchIetfTag
                        Found = True
                    End If
                Else
                    If InStr(1, fieldValue, searchString, compMethod) > 0 Then
                        FoundIetfTag = searchIetfTag
                        Found = True
                    End If
                End If
            End If
        End If

        Return Found
    End Function

    Private Sub dgvLanguages_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvLanguages.CellValueChanged
        Try
            ' Column 0 of the languages grid holds the Selected flag. A change there is first
            ' saved, then turned into adding or removing the matching grid column. Row index -1 is
            ' the header and is ignored.
            If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
                gdb.Languages.SaveSelected()
                Dim Row As IGdbLanguagesRow = CType(dgvLanguages.Rows(e.RowIndex).DataBoundItem, IGdbLanguagesRow)
                If Row.Selected Then
                    AddColumn(Row)
                Else
                    RemoveColumn(Row)
                End If
                dgvGlobal.Refresh()
            End If
        Catch ex As Exception
            ShowErrorDialog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The rows bound to dgvGlobal, one per StringID. It is created by InitStructures and replaced
    ''' by a sorted copy on every header click.
    ''' </summary>
    Private mLangRows As BindingList(Of clsGdbRow)
    ''' <summary>
    ''' The IETF tag of the sort column; it stays empty until the first header click. Together with
    ''' mSortAscending it is read by Compare and by the header painting code.
    ''' </summary>
    Private mSortIetfTag As String = ""
    Private mSortAscending As Boolean = False
    Private Sub InitStructures()
        mLangRows = New BindingList(Of clsGdbRow)

        ' Only languages flagged as Selected get a column. Each AddColumn call also adds the rows
        ' for strings that are not yet present.
        For Each Row As IGdbLanguagesRow In gdb.Languages
            If Row.Selected Then
                AddColumn(Row)
            End If
        Next

        ' Columns are added by hand as clsDgvGdbTextColumn, so automatic column generation is
        ' turned off before binding.
        dgvGlobal.AutoGenerateColumns = False
        dgvGlobal.DataSource = mLangRows
        dgvGlobal.Refresh()
    End Sub

    Private Sub AddColumn(ByVal Row As IGdbLanguagesRow)
        Dim Col As clsDgvGdbTextColumn
        Col = New clsDgvGdbTextColumn(Row)
        dgvGlobal.Columns.Add(Col)

        ' Loads every text of this language into gdb.GeneralTexts and merges it into mLangRows by
        ' StringID. A string already present from another language gets a second translation; an
        ' unseen StringID gets a new row.
        gdb.GeneralTexts_FillByLanguageID(Row.LanguageID)
        For Each TextRow As IGdbGeneralTextsRow In gdb.GeneralTexts
            Dim langRow As clsGdbRow = Nothing
            Dim StringID As Integer = TextRow.StringID
            ' A linear scan for each text, so adding a column costs about rows times texts
            ' comparisons.
            For Each lr As clsGdbRow In mLangRows
                If lr.StringID = StringID Then
                    langRow = lr
                    Exit For
                End If
            Next
            If langRow Is Nothing Then
                langRow = New clsGdbRow(StringID)
                mLangRows.Add(langRow)
            End If
            Dim Text As String = TextRow.TextWithAccelerator
            langRow.AddTranslation(Row.IetfLanguageTag, Text, TextRow.PreferredTranslation, TextRow.TextID)
        Next

        ' Runs after the merge loop has finished reading gdb.GeneralTexts.
        gdb.GeneralTexts_Update()
        dgvGlobal.InvalidateColumn(Col.Index)
    End Sub

    Private Sub RemoveColumn(ByVal Row As IGdbLanguagesRow)
        ' The grid is unbound while rows are removed from the list and restored at the end, so it
        ' does not react to each RemoveAt on its data source.
        dgvGlobal.DataSource = Nothing
        For i As Integer = mLangRows.Count - 1 To 0 Step -1
            Dim gr As clsGdbRow = mLangRows(i)
            gr.RemoveIetfTag(Row.IetfLanguageTag)
            ' A row with no text left in any shown language is dropped from the list. The loop
            ' runs backwards so RemoveAt does not skip rows.
            If gr.AllTextsEmpty Then mLangRows.RemoveAt(i)
        Next

        Dim Cols As DataGridViewColumnCollection = dgvGlobal.Columns
        For i As Integer = Cols.Count - 1 To 0 Step -1
            Dim Col As clsDgvGdbTextColumn = CType(Cols.Item(i), clsDgvGdbTextColumn)
            If Col.LanguageIetfTag = Row.IetfLanguageTag Then
                ' Each language has one column, so the loop ends after the first match.
                Cols.RemoveAt(i)
                Exit For
            End If
        Next

        dgvGlobal.DataSource = mLangRows
        dgvGlobal.Refresh()
    End Sub

    Private Sub dgvGlobal_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvGlobal.CellPainting
        ' Only header cells (row index -1) are painted here, and only for the column that is
        ' currently sorted.
        If e.RowIndex = -1 Then
            Dim iso As String = CType(dgvGlobal.Columns(e.ColumnIndex), clsDgvGdbTextColumn).LanguageIetfTag
            If iso = mSortIetfTag Then
                ' The header is painted in full first and the arrow is then drawn on top of it.
                ' Setting Handled stops the grid from painting the header again over the arrow.
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
                Dim Image As enumUpDownImages = If(mSortAscending, enumUpDownImages.imageUp, enumUpDownImages.imageDown)
                ' The arrow is drawn 16 pixels in from the right edge of the header and 6 pixels
                ' above its vertical center.
                e.Graphics.DrawImageUnscaled(ilUpDown.Images(Image), e.CellBounds.X + e.CellBounds.Width - 16, e.CellBounds.Y + e.CellBounds.Height \ 2 - 6)
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub dgvGlobal_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvGlobal.CellValidating
        Try
            ' Changes are saved during validation, before the grid commits the value. The typed
            ' text is compared with the stored translation, so a cell left unchanged causes no
            ' database write.
            If e.FormattedValue IsNot Nothing Then
                Dim Row As clsGdbRow = TryCast(dgvGlobal.Rows(e.RowIndex).DataBoundItem, clsGdbRow)
                Dim Col As clsDgvGdbTextColumn = TryCast(dgvGlobal.Columns(e.ColumnIndex), clsDgvGdbTextColumn)

                If Row IsNot Nothing AndAlso Col IsNot Nothing Then
                    Dim Value As String = e.FormattedValue.ToString()

                    If Value.HasContent Then
                        ' In literal mode the grid shows escape sequences such as \n, so the typed
                        ' text is unescaped with C# rules before it is stored.
                        If AddInSettings.ShowEscapeSequences = DisplayEscapeSequences.Literal Then
                            Value = MultiLangCommon.EscapeUtil.UnEscape(Value, enumProgrammingLanguage.clCSharp)
                        End If
                    End If
                    Dim gc As clsGdbCell = Row.Cell(Col.LanguageIetfTag)
                    Dim TextID As Integer = -1
                    Dim StringID As Integer = Row.StringID
                    ' With no existing cell, a new text is stored with TextID -1. The TextID
                    ' returned through the local variable becomes the new translation's ID, and
                    ' that translation is made the preferred one.
                    If gc Is Nothing AndAlso Value.HasContent Then
                        gdb.SaveString(StringID, TextID, Col.Row, Value)
                        Row.AddTranslation(Col.LanguageIetfTag, Value, True, TextID)
                    ElseIf gc IsNot Nothing AndAlso gc.Translation <> Value Then
                        TextID = gc.PreferredTextId
                        gdb.SaveString(StringID, TextID, Col.Row, Value)
                        gc.Translation = Value
                    End If
                    ' A new row from AddString keeps StringID -1 until the first save; here it
                    ' takes the StringID value passed to gdb.SaveString.
                    If Row.StringID = -1 Then Row.StringID = StringID
                End If
            End If
        Catch ex As Exception
            ShowErrorDialog(ex)
        End Try
    End Sub

    Private Sub dgvGlobal_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvGlobal.ColumnHeaderMouseClick
        Dim IetfTag As String = CType(dgvGlobal.Columns(e.ColumnIndex), clsDgvGdbTextColumn).LanguageIetfTag
        ' Clicking the sorted column again reverses the direction; clicking another column sorts
        ' it ascending.
        If IetfTag = mSortIetfTag Then
            mSortAscending = Not mSortAscending
        Else
            mSortIetfTag = IetfTag
            mSortAscending = True
        End If

        ' The rows are sorted as a copy and a new BindingList is bound to the grid. The field then
        ' points to the sorted list that later edits and searches use.
        Dim SortedRows As New List(Of clsGdbRow)(mLangRows)
        SortedRows.Sort(Me)
        mLangRows = New BindingList(Of clsGdbRow)(SortedRows)
        dgvGlobal.DataSource = mLangRows
    End Sub

    Public Function Compare(ByVal x As clsGdbRow, ByVal y As clsGdbRow) As Integer Implements System.Collections.Generic.IComparer(Of clsGdbRow).Compare
        ' Both rows are read in the sort language; Nothing means the string has no translation in
        ' that language.
        Dim l As String = x(mSortIetfTag)
        Dim r As String = y(mSortIetfTag)

        Dim Ret As Integer
        ' Rows without a translation always go after rows with one, in both sort directions,
        ' because this check comes before the direction is applied.
        If l Is Nothing Then
            If r Is Nothing Then
                Ret = 0
            Else
                Ret = 1
            End If
        Else
            If r Is Nothing Then
                Ret = -1
            Else
                ' TrimStart with an empty character array removes leading white space, so indented
                ' texts sort by their first visible character.
                l = l.TrimStart(New Char() {})
                r = r.TrimStart(New Char() {})

                If mSortAscending Then
                    If l Is Nothing Then
                        Ret = 1 'put in bottom of list
                    Else
                        Ret = String.Compare(l, r)
                    End If
                Else
                    ' Descending order swaps the arguments instead of negating the result.
                    ' String.Compare uses the current culture.
                    Ret = String.Compare(r, l)
                End If
            End If
        End If
        Return Ret
    End Function

    Private Sub cmiChangeFontForLanguage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiChangeFontForLanguage.Click
        Try
            If mMouseClickColumn IsNot Nothing Then
                Dim SampleText As String = String.Empty
                ' The text of the right-clicked cell, if there is one, is passed to the font
                ' dialog as a preview sample.
                If mMouseClickCell IsNot Nothing AndAlso mMouseClickCell.Value IsNot Nothing Then
                    SampleText = mMouseClickCell.Value.ToString
                End If
                Dim lr As IGdbLanguagesRow = gdb.Languages.FindByIetfTag(mMouseClickColumn.LanguageIetfTag)
                If lr IsNot Nothing Then
                    mMouseClickColumn.Font = ChangeFontForLanguage(lr, SampleText)
                    ' The new font is applied to the column at once and repainted.
                    ' ChangeFontForLanguage has already stored it in the database.
                    dgvGlobal.InvalidateColumn(mMouseClickColumnIndex)
                End If
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The hit-test result of the last mouse press in dgvGlobal, kept for the context menu handlers
    ''' that run afterwards.
    ''' </summary>
    Private mMouseClickRowIndex As Integer = -1
    Private mMouseClickColumnIndex As Integer = -1
    Private mMouseClickRow As DataGridViewRow = Nothing
    Private mMouseClickColumn As clsDgvGdbTextColumn = Nothing
    Private mMouseClickCell As DataGridViewCell = Nothing

    Private Sub dgvGlobal_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvGlobal.MouseDown
        Try
            Dim ht As DataGridView.HitTestInfo = dgvGlobal.HitTest(e.X, e.Y)
            mMouseClickRowIndex = ht.RowIndex
            mMouseClickColumnIndex = ht.ColumnIndex
            mMouseClickRow = Nothing
            mMouseClickCell = Nothing

            If mMouseClickRowIndex >= 0 Then
                mMouseClickRow = dgvGlobal.Rows(mMouseClickRowIndex)
                If mMouseClickColumnIndex >= 0 Then
                    mMouseClickCell = mMouseClickRow.Cells(mMouseClickColumnIndex)
                    ' The clicked cell becomes the current cell, so menu commands that work on the
                    ' current row, such as Remove string, act on the right-clicked row.
                    dgvGlobal.CurrentCell = mMouseClickCell 'the context menu needs the current cell
                End If
            End If

            If mMouseClickColumnIndex >= 0 Then
                ' Set only when the click hits a column, so the font and language commands know
                ' which language was clicked.
                mMouseClickColumn = TryCast(dgvGlobal.Columns(mMouseClickColumnIndex), clsDgvGdbTextColumn)
            End If

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Sub

    Private Sub cmiAddString_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiAddString.Click
        Try
            AddString()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Sub

    Private Sub cmiAddLanguage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiAddLanguage.Click, cmi_LL_AddLanguage.Click
        Try
            AddLanguage()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Sub

    Private Sub cmi_LL_ChangeFontForLanguage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmi_LL_ChangeFontForLanguage.Click
        Try
            Dim col As clsDgvGdbTextColumn = Nothing
            Dim SampleText As String = String.Empty
            ' A column exists only for a selected language. For an unselected one, the font is
            ' still chosen and saved, but no column is changed.
            If mMouseClickLanguageRow.Selected Then
                For Each colTmp As clsDgvGdbTextColumn In dgvGlobal.Columns
                    If colTmp.LanguageIetfTag = mMouseClickLanguageRow.IetfLanguageTag Then
                        col = colTmp
                        Exit For
                    End If
                Next
            End If
            Dim font As Font = ChangeFontForLanguage(mMouseClickLanguageRow, SampleText)
            If col IsNot Nothing Then
                col.Font = font
                dgvGlobal.InvalidateColumn(col.Index)
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The language row under the last mouse press in the languages grid, or Nothing when the press
    ''' was outside the rows. It is used by the cmi_LL_ context menu handlers.
    ''' </summary>
    Private mMouseClickLanguageRow As IGdbLanguagesRow = Nothing

    Private Sub dgvLanguages_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvLanguages.MouseDown
        Try
            Dim ht As DataGridView.HitTestInfo = dgvLanguages.HitTest(e.X, e.Y)
            If ht.RowIndex >= 0 Then
                mMouseClickLanguageRow = CType(dgvLanguages.Rows(ht.RowIndex).DataBoundItem, IGdbLanguagesRow)
            Else
                mMouseClickLanguageRow = Nothing
            End If

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Sub

    Private Function ChangeFontForLanguage(ByVal lr As IGdbLanguagesRow, ByVal SampleText As String) As Font
        Dim dlgFonts As frmSelectFont = Nothing
        ' Starts from the stored font and size. On OK, SelectFont updates these values, they are
        ' saved to the languages table, and the Font is built from them. On cancel, the stored
        ' values are returned unchanged.
        Dim FontName As String = lr.PreferredFont
        Dim emSize As Integer = lr.PreferredSize
        Try
            dlgFonts = New frmSelectFont
            If dlgFonts.SelectFont(lr.LanguageName, FontName, emSize, SampleText, MLString.ml_string(863,"For use in the Global Translations grid")) = DialogResult.OK Then
                lr.PreferredFont = FontName
                lr.PreferredSize = emSize
                gdb.Languages_Update(lr)
            End If
        Finally
            dlgFonts.Dispose()
            dlgFonts = Nothing
        End Try
        Return New Font(FontName, emSize)
    End Function

    ''' <summary>
    ''' A search combo entry that shows the language name through ToString and carries the tag for
    ''' SearchAtIndex. An empty tag stands for all languages.
    ''' </summary>
    Private Structure GlobalLangInfo
        Public Name As String
        Public IetfLanguageTag As String

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Structure

    Private Sub InitCboLanguages()
        Dim li As GlobalLangInfo

        With cboLanguages
            Dim Items As ComboBox.ObjectCollection = .Items
            Items.Clear()
            li = New GlobalLangInfo
            li.IetfLanguageTag = ""
            ' The all-languages entry comes first and is selected, so a new search covers every
            ' column unless the user picks a language.
            li.Name = MLString.ml_string(84,"All Languages")
            Items.Add(li)
            .SelectedItem = li
        End With
        ' Entries are made for every language in gdb.Languages, including languages that have no
        ' column. SearchAtIndex then finds Nothing for those languages and reports no match.
        For Each gr As IGdbLanguagesRow In gdb.Languages
            li = New GlobalLangInfo
            li.IetfLanguageTag = gr.IetfLanguageTag
            li.Name = gr.LanguageName
            cboLanguages.Items.Add(li)
        Next
    End Sub

    Private Sub frmGlobalTranslations_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    ''' <summary>
    ''' Image indices into ilUpDown for the sort arrow in the header.
    ''' </summary>
    Private Enum enumUpDownImages As Integer
        imageUp = 0
        imageDown = 1
    End Enum

    ''' <summary>
    ''' Image indices for the case and whole-text checkboxes of the search bar.
    ''' </summary>
    Private Enum enumWideImages As Integer
        wiCaseSensitive = 0
        wiCaseInsensitive = 1
        wiWholeText = 2
        wiPartText = 3
    End Enum

    ''' <summary>
    ''' Shows whether LoadStrings has filled the history since the dialog was last shown.
    ''' </summary>
    Private SearchStringsLoaded As Boolean = False
    ''' <summary>
    ''' The last search text, compared in SearchGridAsync to decide whether the history must be
    ''' updated.
    ''' </summary>
    Private CurrentSearchString As String

    Public Async Function ShowGlobalDatabase() As Task
        ' When no global database is configured, the dialog is not shown; the user is offered the
        ' setup options page instead.
        If gdb Is Nothing Then
            Dim i As DialogResult = Await ShowMessageAsync(MLString.ml_string(929,"Connection to global database not available.") _
                    & vbNewLine & MLString.ml_string(930,"You can configure the database connection in the Multi-Language Setup Dialog.") _
                    & vbNewLine & MLString.ml_string(931,"Do you want to open the setup dialog now?"), _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If i = System.Windows.Forms.DialogResult.Yes Then
                GlobalService.OptionPage.ShowOptionPage(GetType(TranslationMemoryOptions))
            End If
        Else
            ' Resets the search bar and the column size toggle for each showing, and sets the
            ' escape toggle from the saved setting.
            SearchStringsLoaded = False
            CurrentSearchString = ""
            panelSearch.Visible = False
            tbbColumnSizeMode.Pushed = False
            dgvGlobal.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            If AddInSettings.ShowEscapeSequences = DisplayEscapeSequences.Literal Then
                tbbEscapeSequences.Pushed = True
            Else
                tbbEscapeSequences.Pushed = False
            End If
            ' Clearing mActivated makes the Activated handler build the grid again for this
            ' showing.
            mActivated = False
            ' Shown modally and owned by controlToolWindow. The Exit button only hides the form,
            ' which ends the modal loop without disposing it.
            Me.ShowDialog(controlToolWindow)
        End If
    End Function

    Private Async Sub tbMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbMain.ButtonClick
        Try
            If e.Button Is tbbPlus Then
                AddLanguage()
            ElseIf e.Button Is tbbAlternative Then
                Alternatives()
            ElseIf e.Button Is tbbInsert Then
                AddString()
            ElseIf e.Button Is tbbRemove Then
                Await RemoveStringAsync()
            ElseIf e.Button Is tbbExcel Then
                Using dlg As New frmGlobalExcel
                    ' After a successful Excel import or export, only the languages binding and
                    ' the search combo are reloaded through InitGrid.
                    If Await dlg.ShowExcelDialogAsync(LicenseService.IsLicensed) = DialogResult.OK Then
                        InitGrid()
                    End If
                End Using
            ElseIf e.Button Is tbbColumnSizeMode Then
                ' When pushed, columns keep their own widths; otherwise they fill the grid width.
                If tbbColumnSizeMode.Pushed Then
                    dgvGlobal.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                Else
                    dgvGlobal.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                End If
            ElseIf e.Button Is tbbEscapeSequences Then
                ' Toggles and saves the display mode. The refresh repaints the cells, and
                ' CellValidating unescapes later edits while literal mode is active.
                If tbbEscapeSequences.Pushed Then
                    AddInSettings.ShowEscapeSequences = DisplayEscapeSequences.Literal
                Else
                    AddInSettings.ShowEscapeSequences = DisplayEscapeSequences.FormattedText
                End If
                dgvGlobal.Refresh()
            ElseIf e.Button Is tbbSearch Then
                panelSearch.Visible = True
                ' The registry history is read only the first time the search bar opens in a
                ' showing.
                If Not SearchStringsLoaded Then LoadStrings()
            ElseIf e.Button Is tbbWordIndex Then
                Using dlg As New frmMakeWordIndex
                    dlg.ShowDialog(Me)
                End Using
            ElseIf e.Button Is tbbHelp Then
                Help.ShowHelp(Me, AddInSettings.HelpFileName, Me.HelpProvider1.GetHelpKeyword(Me))
            ElseIf e.Button Is tbbExitDialog Then
                Me.Hide()
            End If
        Catch ex As Exception
            ShowErrorDialog(ex)
        End Try
    End Sub

    Private Async Function RemoveStringAsync() As Task
        Dim DataGridRow As DataGridViewRow = dgvGlobal.CurrentRow
        If DataGridRow IsNot Nothing Then
            Dim gr As clsGdbRow = TryCast(DataGridRow.DataBoundItem, clsGdbRow)
            If gr IsNot Nothing Then
                Dim StringID As Integer = gr.StringID
                Dim Ret As System.Windows.Forms.DialogResult = DialogResult.OK
                ' A string still at -1 exists only in the grid, so it is removed from the list
                ' without asking the database. Otherwise the database call decides, and only an OK
                ' result removes the row.
                If StringID <> -1 Then
                    Ret = Await gdb.RemoveStringAsync(StringID)
                End If
                If Ret = DialogResult.OK Then
                    mLangRows.Remove(gr)
                End If
            End If
        End If
    End Function

    Private Async Sub btFindNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFindNext.Click
        Try
            Await SearchGridAsync(True)
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Sub
    Private Async Sub btFindPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFindPrev.Click
        Try
            Await SearchGridAsync(False)
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Sub

    Private Async Sub cboSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSearch.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Await SearchGridAsync(True)
                ' Marks the Enter key as handled once the search has finished.
                e.Handled = True
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Sub

    Private Async Sub cmiRemoveString_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiRemoveString.Click
        Try
            Await RemoveStringAsync()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Sub

    Private Async Sub cmiRemoveLanguage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiRemoveLanguage.Click
        Try
            If mMouseClickColumn IsNot Nothing Then
                Dim lr As IGdbLanguagesRow = gdb.Languages.FindByIetfTag(mMouseClickColumn.LanguageIetfTag)
                Await RemoveLanguage(lr)
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Sub

    Public Async Function RemoveLanguage(ByVal lr As IGdbLanguagesRow) As Task
        If lr IsNot Nothing Then
            ' Asks for confirmation first. The column is removed only when the language is
            ' selected, since only selected languages have one. The language list and search combo
            ' are then rebuilt from gdb.
            If Await ShowMessageAsync(MLString.ml_string(578,"Do you really want to delete the language?") & vbNewLine & lr.LanguageName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.OK Then
                If lr.Selected Then RemoveColumn(lr)
                gdb.RemoveLanguage(lr)
                bsLanguagesRow.DataSource = Nothing
                bsLanguagesRow.DataSource = gdb.Languages.Rows
                Call InitCboLanguages()
            End If
        End If
    End Function

    Private Async Sub cmi_LL_RemoveLanguage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmi_LL_RemoveLanguage.Click
        Try
            If mMouseClickLanguageRow IsNot Nothing Then
                Await RemoveLanguage(mMouseClickLanguageRow)
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Sub
End Class
