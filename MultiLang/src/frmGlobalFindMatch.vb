' Looks up a project string's translations in the global database and picks one matching global
' string ID, asking the user to choose only when several candidates exist. FindMatch runs
' CountMatches, which fills two ID sets, then decides from their sizes whether to take a single ID
' directly or to fill the grid and show this form modally. The button handlers write the chosen ID
' into the shared field and hide the form, which ends ShowDialog so FindMatch can return that
' field. Captions follow the runtime language through a handler that is added on construction and
' removed on disposal.
Imports MultiLangServices

Friend Class frmGlobalFindMatch
    ''' <summary>
    ''' Result of the last lookup; -1 means no match. It is read back by FindMatch after the dialog
    ''' closes.
    ''' </summary>
    Private mGlobalStringID As Integer
    ''' <summary>
    ''' Global IDs whose text matched a project translation in the original language.
    ''' </summary>
    Private mMatchesOnOrig As HashSet(Of Integer)
    ''' <summary>
    ''' Global IDs that matched a translation in any language, so it always includes every ID in the
    ''' original-language set.
    ''' </summary>
    Private mMatchesOnAll As HashSet(Of Integer)

    '++++++++PUBLIC METHODS++++++++

    Public Sub New()
        InitializeComponent()
        Call ml_UpdateControls()
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
    End Sub

    ''' <summary>
    ''' Rebuilds both sets from scratch on each call. The global table is refilled for each
    ''' translation, so each fill must be fully read before the next one.
    ''' </summary>
    Private Function CountMatches(ByVal MLProject As MultiLangProject.ProjectInfoEx, ByVal ProjectStringID As Integer, ByVal OriginalLangID As Integer) As Integer
        Dim MatchText As String
        Dim MatchIetfTag As String
        Dim MatchLCID As Integer
        Dim MatchNeutralID As Integer
        Dim StrippedMatchText As String

        'Initialize
        mGlobalStringID = -1
        mMatchesOnOrig = New HashSet(Of Integer)
        mMatchesOnAll = New HashSet(Of Integer)
        For Each MLText As MultiLangProjectDatabase.ITranslation In MLProject.TranslationStore.TranslationsForID(ProjectStringID)
            MatchText = MLText.Text
            If Not String.IsNullOrEmpty(MatchText) Then
                MatchIetfTag = MLText.IetfTag
                MatchLCID = MLProject.TranslationStore.GetLanguage(MatchIetfTag).LCID
                ' Keeps the low 10 bits of the LCID, its primary language part. For example, 1033
                ' (&H409) And &H3FF gives 9, so regional variants of one language are searched
                ' together.
                MatchNeutralID = MatchLCID And &H3FF
                ' Removes only the first "&", the accelerator marker. "&&Save" becomes "&Save",
                ' and a text of just "&" becomes empty and is skipped.
                StrippedMatchText = Replace(MatchText, "&", "", 1, 1)
                If Not String.IsNullOrEmpty(StrippedMatchText) Then
                    'Find the string in the global database
                    gdb.GeneralTexts_FillByNeutralIDAndText(MatchNeutralID, StrippedMatchText)
                    'Count the number of matches
                    For Each rowGdbText As IGdbGeneralTextsRow In gdb.GeneralTexts
                        Dim GlobalStringID As Integer = rowGdbText.StringID
                        mMatchesOnAll.Add(GlobalStringID)
                        ' Original-language matches are tracked separately so that FindMatch can
                        ' prefer them.
                        If MatchLCID = OriginalLangID Then
                            mMatchesOnOrig.Add(GlobalStringID)
                        End If
                    Next rowGdbText
                End If
            End If
        Next MLText
        'Count the number of matches
        If mMatchesOnOrig.Count > 0 Then
            mGlobalStringID = FirstInSet(mMatchesOnOrig)
        ElseIf mMatchesOnAll.Count > 1 Then
            mGlobalStringID = FirstInSet(mMatchesOnAll)
        Else
            mGlobalStringID = -1
        End If
        CountMatches = mGlobalStringID
    End Function

    ''' <summary>
    ''' Returns the chosen global ID or -1, and passes both set sizes back through the ByRef
    ''' arguments. Original-language matches take priority. A single candidate is used without a
    ''' dialog. Several candidates preselect one and open the modal chooser.
    ''' </summary>
    Public Function FindMatch(ByVal MLProject As MultiLangProject.ProjectInfoEx, ByVal ProjectStringID As Integer, ByVal OriginalLangID As Integer, ByRef lMatchesOnOrig As Integer, ByRef lMatchesOnAll As Integer) As Integer

        'Find the count
        Call CountMatches(MLProject, ProjectStringID, OriginalLangID)
        lMatchesOnOrig = mMatchesOnOrig.Count
        lMatchesOnAll = mMatchesOnAll.Count
        If mMatchesOnOrig.Count = 1 Then
            mGlobalStringID = FirstInSet(mMatchesOnOrig)
        ElseIf mMatchesOnOrig.Count > 1 Then
            mGlobalStringID = FirstInSet(mMatchesOnOrig)
            InitGridFromArray(mMatchesOnOrig)
            Call Me.ShowDialog(controlToolWindow)
        ElseIf mMatchesOnAll.Count = 1 Then
            mGlobalStringID = FirstInSet(mMatchesOnAll)
        ElseIf mMatchesOnAll.Count > 1 Then
            mGlobalStringID = FirstInSet(mMatchesOnAll)
            InitGridFromArray(mMatchesOnAll)
            Call Me.ShowDialog(controlToolWindow)
        Else
            mGlobalStringID = -1
        End If
        FindMatch = mGlobalStringID
    End Function


    '++++++++EVENTS++++++++

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            Help.ShowHelp(Me, AddInSettings.HelpFileName, Me.HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            Call ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Sets -1 explicitly so FindMatch returns "no match" even though a candidate was preselected.
    ''' </summary>
    Private Sub cmdNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNone.Click
        Try
            mGlobalStringID = -1
            Me.Hide()
        Catch ex As Exception
            Call ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelect.Click
        Try
            ' Without a current row the form stays open and the preselected ID is kept.
            If dgvGlobal.CurrentRow IsNot Nothing Then
                mGlobalStringID = CInt(dgvGlobal.CurrentRow.Tag)
                Me.Hide()
            End If
        Catch ex As Exception
            Call ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Builds one column per global language. Each column is named by its IETF tag so that rows can
    ''' be placed by tag. Each column gets its own Font, so the fonts of the previous columns are
    ''' disposed before the columns are cleared.
    ''' </summary>
    Private Sub InitColumns()

        For Each OldCol As DataGridViewColumn In dgvGlobal.Columns
            If OldCol.DefaultCellStyle.Font IsNot Nothing Then
                OldCol.DefaultCellStyle.Font.Dispose()
            End If
        Next OldCol
        dgvGlobal.Columns.Clear()
        Dim rowLanguage As IGdbLanguagesRow
        For Each rowLanguage In gdb.Languages
            ' Falls back to Arial 8 when the language row has no font settings.
            Dim PreferredFont As String = If(rowLanguage.IsPreferredFontNull, "Arial", rowLanguage.PreferredFont)
            Dim PreferredSize As Integer = If(rowLanguage.IsPreferredSizeNull, 8, rowLanguage.PreferredSize)
            Dim TextCol As New DataGridViewTextBoxColumn()
            TextCol.MinimumWidth = 50
            TextCol.Width = 150
            TextCol.DefaultCellStyle.Font = New Font(PreferredFont, PreferredSize)
            TextCol.Name = rowLanguage.IetfLanguageTag
            TextCol.HeaderText = rowLanguage.LanguageName
            Dim ColumnNumber As Integer = dgvGlobal.Columns.Add(TextCol)
            ' Saves the grid position back to the language row, writing to the database only when
            ' it changed.
            If rowLanguage.ColumnNumber <> ColumnNumber Then
                rowLanguage.ColumnNumber = ColumnNumber
                gdb.Languages_Update(rowLanguage)
            End If
        Next rowLanguage

    End Sub

    Private Sub InitGridFromArray(ByVal IdArray As HashSet(Of Integer))

        InitColumns()
        'Add the rows to the gird
        For Each StringID As Integer In IdArray
            ' The row Tag holds the global ID, which cmdSelect_Click reads back.
            Dim GridRowIndex As Integer = dgvGlobal.Rows.Add()
            Dim GridRow As DataGridViewRow = dgvGlobal.Rows.Item(GridRowIndex)
            GridRow.Tag = StringID
            gdb.GeneralTexts_FillByStringID(StringID)
            For Each rowGdbText As IGdbGeneralTextsRow In gdb.GeneralTexts
                Dim ColIndex As Integer = dgvGlobal.Columns.Item(rowGdbText.LanguagesRow.IetfLanguageTag).Index
                ' A preferred translation always overwrites the cell, and other texts only fill an
                ' empty cell. So "Open" followed by a preferred "Open file" shows "Open file", and
                ' the reverse order also shows "Open file".
                If rowGdbText.PreferredTranslation OrElse String.IsNullOrEmpty(CStr(GridRow.Cells.Item(ColIndex).Value)) Then
                    GridRow.Cells.Item(ColIndex).Value = rowGdbText.TextWithAccelerator
                End If
            Next
            ' Makes the preselected ID the current row, so Select without clicking returns it.
            If StringID = mGlobalStringID Then
                dgvGlobal.CurrentCell = GridRow.Cells.Item(0)
            End If
        Next StringID
    End Sub

    ''' <summary>
    ''' Runs at construction and whenever the runtime language changes.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        'ML[BeginBlock("Set Normal Captions")]
        Me.Text = ml_string(539, "Multiple Matches in Global Database")
        cmdHelp.Text = ml_string(44, "Help")
        cmdNone.Text = ml_string(543, "Use none of these")
        cmdSelect.Text = ml_string(542, "Use Selected Match")
        lblSubtitle.Text = ml_string(541, "Select the match that you want to use.")
        lblTitle.Text = ml_string(540, "Multiple matches were found in the global database.")
        'ML[EndBlock]
    End Sub

    ''' <summary>
    ''' Every caller first checks that the set is non-empty. HashSet does not define which element
    ''' comes first.
    ''' </summary>
    Private Function FirstInSet(ByVal TheSet As HashSet(Of Integer)) As Integer
        Dim SetEnumerator As HashSet(Of Integer).Enumerator = TheSet.GetEnumerator()
        SetEnumerator.MoveNext()
        Return SetEnumerator.Current
    End Function

    Private Sub dgvGlobal_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvGlobal.CellDoubleClick
        Try
            ' A double-click reuses the Select logic, so it picks the current row.
            cmdSelect_Click(Nothing, Nothing)
        Catch ex As Exception
            Call ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub frmGlobalFindMatch_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        ' Unhooks the language handler so that the runtime event no longer references the disposed
        ' form.
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
    End Sub
End Class
