' Shows a modal dialog where the user picks or types a translation for one original text, using a
' translation memory lookup and three online translators. ShowTranslationMemoryAsync stores the
' cultures, texts and status in fields, styles the translator buttons and then shows the dialog.
' On the first activation the original text becomes a word set, matching word rows are loaded into
' the ignored-words grid, and the IDs of the words not ignored drive FindTranslationsAsync, which
' builds a tree grid of earlier translations grouped by the words they share. Every way of filling
' the translation box goes through ShowTranslation, so the edit flags stay consistent. On OK the
' chosen text and status are written back through the Ref parameters, and the word rows are saved
' whatever the result.
Option Strict On
Option Explicit On
Imports Microsoft.VisualBasic.Constants
Imports System.Text
Imports System.Text.RegularExpressions
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangServices
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangOnline
Imports PowerCollections
Imports System.Globalization

Friend Class frmTranslationMemory

    ''' <summary>
    ''' Result of the last ShowDialog call. It is reset to Cancel at the start of each
    ''' ShowTranslationMemoryAsync call and returned to the caller.
    ''' </summary>
    Dim Response As System.Windows.Forms.DialogResult
    Dim mMlProject As ProjectInfoEx
    ''' <summary>
    ''' Original text as passed in. It feeds the word set, and the online translators use it unless
    ''' the user has edited the original text box.
    ''' </summary>
    Private mOriginalText As String
    ''' <summary>
    ''' Translation as passed in, kept so btRestore can put it back.
    ''' </summary>
    Private mOrigTranslation As String
    ''' <summary>
    ''' Raw text last loaded by ShowTranslation, before CRLF normalisation. It is returned on OK
    ''' when the box was not edited afterwards.
    ''' </summary>
    Private mUneditedTranslation As String
    Private mOriginal As MyCultureInfo
    Private mNew As MyCultureInfo
    ''' <summary>
    ''' Makes the Activated handler build the word set and grid only once per
    ''' ShowTranslationMemoryAsync call, which resets it.
    ''' </summary>
    Private mActivated As Boolean = False
    ''' <summary>
    ''' Stays False until FindTranslationsAsync has filled the grid, so CellValidated ignores events
    ''' raised while the grid is being built.
    ''' </summary>
    Private mGridInitialised As Boolean = False
    ''' <summary>
    ''' Status returned on OK. It starts as the caller's value, becomes tsEdited when the
    ''' translation text changes, and becomes tsGlobalDatabase after an online translation.
    ''' </summary>
    Private mStatus As ITranslation.enumTranslationStatus
    ''' <summary>
    ''' When set, the online translators send the text box contents instead of mOriginalText.
    ''' </summary>
    Private mOriginalEdited As Boolean = False
    Private mTranslationEdited As Boolean = False
    ''' <summary>
    ''' Column indexes of tgvTranslations, used to map the column numbers passed to CellValueNeeded
    ''' and CellValidated.
    ''' </summary>
    Private Enum enumTranslationColumns
        tcOriginalText = 0
        tcNewText = 1
    End Enum

    ''' <summary>
    ''' Distinct words of the original text plus any additional words, used to load word rows from
    ''' gdb.
    ''' </summary>
    Private mWordSet As HashSet(Of String)
    ''' <summary>
    ''' IDs of the loaded word rows not ticked as ignored; FindTranslationsAsync queries the memory
    ''' with these.
    ''' </summary>
    Private mWordIdsNotIgnored As HashSet(Of Integer)
    ''' <summary>
    ''' Mark the ignored words provided with the checkbox
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MarkIgnoredWords()
        ' With an empty or missing word set, nothing is loaded and the grid is not refreshed.
        If mWordSet IsNot Nothing AndAlso mWordSet.Count > 0 Then
            ' Called after CreateWordSet, which bound dgvIgnored to gdb.Words. The refresh
            ' repaints that grid after the fill.
            gdb.Words_FillByNeutralIdAndWordList(mOriginal.GdbNeutralId, mWordSet)
            dgvIgnored.Refresh()
        End If
    End Sub

    Private Sub CreateWordSet(Text As String)
        ' Split with no delimiter splits on spaces, so the text is first passed through
        ' TrimAndRemoveDoubleSpaces with the original culture. The HashSet then drops repeated
        ' words using case-sensitive comparison, so "File open file" gives {"File", "open",
        ' "file"}.
        Text = TrimAndRemoveDoubleSpaces(Text, mOriginal.CultureInfo)
        Dim WordArray As String() = Split(Text)
        mWordSet = New HashSet(Of String)(WordArray)
        ' Turning off column generation keeps only the designer-defined columns in the
        ' ignored-words grid.
        dgvIgnored.AutoGenerateColumns = False
        dgvIgnored.DataSource = gdb.Words
    End Sub

    ''' <summary>
    ''' Generates an Sql list of Ids of the words which are not marked as ignored
    ''' </summary>
    ''' <remarks>The Ignored words are stored in a HashSet instead in SQl
    ''' because Sqlite seems to have problems to store such big db's
    ''' </remarks>
    Private Sub CreateSqlInUsed()
        ' Rebuilt from the current gdb.Words rows each time, so ticking Ignored in dgvIgnored and
        ' then refreshing removes those words from the search.
        mWordIdsNotIgnored = New HashSet(Of Integer)
        For Each w As IGdbWordsRow In gdb.Words
            If Not w.Ignored Then
                mWordIdsNotIgnored.Add(w.WordID)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Merges two lists of words together
    ''' </summary>
    ''' <param name="List1">First list of original text</param>
    ''' <param name="List2">Second list of original text</param>
    ''' <returns>Then merged list of original text. All words only appear once</returns>
    ''' <remarks>
    ''' Does a sort on the lists, which is required to collect the doubles
    ''' </remarks>
    Private Function MergeWordLists(List1 As String, List2 As String) As String
        ' Both lists are split on single spaces and sorted together, so equal words sit next to
        ' each other. The loop then emits each word once. For example, "file open" and "open save"
        ' sort to "file open open save" and give "file open save". Because the result is sorted,
        ' MergeWordLists(a, b) equals MergeWordLists(b, a), which lets FindTranslationsAsync find
        ' an existing merged group by text.
        Dim seps As Char() = {" "c}
        Dim words1 As String() = List1.Split(seps)
        Dim words2 As String() = List2.Split(seps)
        Dim wa As New ArrayList
        wa.AddRange(words1)
        wa.AddRange(words2)
        wa.Sort()
        Dim LastWord As String = String.Empty
        MergeWordLists = String.Empty
        For Each Word As String In wa
            If Word <> LastWord Then
                If MergeWordLists.Length > 0 Then
                    MergeWordLists &= " "
                End If
                MergeWordLists &= Word
                LastWord = Word
            End If
        Next
    End Function

    ''' <summary>
    ''' Goes through ShowTranslation, so the edit flag is cleared and OK returns exactly the string
    ''' that was passed in. Because TextChanged fires when the text differs, the status stays
    ''' tsEdited.
    ''' </summary>
    Private Sub btRestore_Click(sender As Object, e As EventArgs) Handles btRestore.Click
        Try
            ShowTranslation(mOrigTranslation)
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub
    ''' <summary>
    ''' Captions come from ml_string by ID with a default text. The method also handles
    ''' LanguageChanged, so the captions follow a runtime language switch. lblOriginalLanguage is
    ''' later overwritten with the culture display name in ShowTranslationMemoryAsync.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Text = ml_string(875, "Translation Memory")
        btCancel.Text = ml_string(43, "Cancel")
        btDeepLTranslator.Text = ml_string(4025, "DeepL Translator")
        btGoogleTranslator.Text = ml_string(3786, "Google Translator")
        btHelp.Text = ml_string(44, "Help")
        btMicrosoftTranslator.Text = ml_string(3787, "Microsoft Translator")
        btOK.Text = ml_string(40, "OK")
        btUpdate.Text = ml_string(912, "Refresh translation list")
        btUpdateWithAdditionalWords.Text = ml_string(912, "Refresh translation list")
        ClsDgvCheckboxColumn1.HeaderText = ml_string(1160, "Ignored")
        colIgnored.HeaderText = ml_string(1160, "Ignored")
        colOriginal.HeaderText = ml_string(1159, "Original")
        colTranslation.HeaderText = ml_string(879, "Translation")
        colWord.HeaderText = ml_string(1161, "Word")
        DataGridViewTextBoxColumn1.HeaderText = ml_string(1161, "Word")
        lblAdditionalWords.Text = ml_string(1021, "Here you can enter additional words to search for:")
        lblNewTextCaption.Text = ml_string(879, "Translation")
        lblOriginalLanguage.Text = ml_string(5, "English")
        lblOriginalTextCaption.Text = ml_string(876, "Original Text")
        tpAdditionalWords.Text = ml_string(1019, "Additional Words")
        tpIgnoredWords.Text = ml_string(880, "Ignored Words")
        tpTranslationMemory.Text = ml_string(875, "Translation Memory")
    End Sub
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ml_UpdateControls()
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        ' The event is reached through the type rather than an instance, so the subscription is
        ' removed again in the Disposed handler; otherwise the form would stay referenced after
        ' disposal.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Sub btHelp_Click(sender As Object, e As EventArgs) Handles btHelp.Click
        Try
            ' Opens the help file at the keyword that HelpProvider1 holds for this form.
            System.Windows.Forms.Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub tgvTranslations_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles tgvTranslations.CellDoubleClick
        Try
            ' Row index -1 is the header row. Only level-2 nodes, the entries that
            ' FindTranslationsAsync adds under the word groups, carry a translation to copy;
            ' double-clicking a group row does nothing.
            If e.RowIndex >= 0 Then
                Dim tgi = CType(tgvTranslations.GetNodeForVirtualIndex(e.RowIndex), clsTransMemoryGridItem)
                If tgi.Level = 2 Then
                    ShowTranslation(tgi.Translation)
                End If
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub tgvTranslations_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles tgvTranslations.CellValidated
        Try
            ' Cell values come from CellValueNeeded, so a validated translation cell is
            ' invalidated to make the grid ask the node for its value again.
            If mGridInitialised AndAlso e.ColumnIndex = CInt(enumTranslationColumns.tcNewText) Then
                tgvTranslations.InvalidateCell(e.ColumnIndex, e.RowIndex)
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub txtTranslation_TextChanged(sender As Object, e As EventArgs) Handles txtTranslation.TextChanged
        ' Fires for programmatic changes as well, so callers that need a different status set
        ' mStatus after changing the text.
        mStatus = ITranslation.enumTranslationStatus.tsEdited
        mTranslationEdited = True
    End Sub

    Private Sub txtOriginalText_TextChanged(sender As Object, e As EventArgs) Handles txtOriginalText.TextChanged
        mOriginalEdited = True
    End Sub

    ''' <summary>
    ''' The raw string is stored before the box is filled, and the edit flag is cleared after the
    ''' assignment because setting Text raises TextChanged. Unless the user types afterwards, OK
    ''' returns the raw string, so CRLF normalisation alone never changes the stored translation.
    ''' </summary>
    Private Sub ShowTranslation(Translation As String)
        mUneditedTranslation = Translation
        txtTranslation.Text = NormalizeCRLF(Translation)
        mTranslationEdited = False
    End Sub

    Private Sub frmTranslationMemory_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Sub tgvTranslations_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs) Handles tgvTranslations.CellValueNeeded
        ' Values are read from the node at the row's virtual index; when there is no node, the
        ' cell stays empty.
        Dim tgi = CType(tgvTranslations.GetNodeForVirtualIndex(e.RowIndex), clsTransMemoryGridItem)
        If tgi IsNot Nothing Then
            Select Case CType(e.ColumnIndex, enumTranslationColumns)
                Case enumTranslationColumns.tcOriginalText
                    e.Value = tgi.OriginalText
                Case enumTranslationColumns.tcNewText
                    e.Value = tgi.Translation
            End Select
        End If
    End Sub

    Private Sub EnableUI(enable As Boolean)
        ' Disabled around an online request, so no second translation can start while the first is
        ' being awaited.
        btMicrosoftTranslator.Enabled = enable
        btGoogleTranslator.Enabled = enable
        btDeepLTranslator.Enabled = enable
    End Sub
    ''' <summary>
    ''' Must be the entry point: the Activated handler and the button handlers rely on the fields
    ''' set here. Results go back through the Ref wrappers only when the dialog closes with OK.
    ''' </summary>
    Public Async Function ShowTranslationMemoryAsync(MLProject As ProjectInfoEx, OriginalCulture As MyCultureInfo, NewCulture As MyCultureInfo, OriginalText As String, Translation As [Ref](Of String), Status As [Ref](Of ITranslation.enumTranslationStatus)) As Task(Of DialogResult)
        Response = System.Windows.Forms.DialogResult.Cancel
        mMlProject = MLProject
        mOriginal = OriginalCulture
        mNew = NewCulture
        mOriginalText = OriginalText
        mOrigTranslation = Translation.Value

        lblOriginalLanguage.Text = mOriginal.CultureInfo.DisplayName
        lblNewLanguage.Text = mNew.CultureInfo.DisplayName

        txtOriginalText.Text = NormalizeCRLF(OriginalText)
        ' Setting txtOriginalText.Text raises TextChanged, so the flag is reset afterwards.
        mOriginalEdited = False
        ShowTranslation(Translation.Value)
        ' Assigned after ShowTranslation, whose TextChanged may already have set the status to
        ' tsEdited.
        mStatus = Status.Value
        Tabber.SelectedTab = tpTranslationMemory

        ' Reset so the next Activated event rebuilds the word set and grid for this text.
        mActivated = False
        mGridInitialised = False
        EnableUI(True)
        ' A translator button gets the Popup style when the service is available and supports the
        ' target language, and the Standard style otherwise. The buttons stay enabled either way,
        ' and clicking an unavailable one explains why.
        Dim MtAvailable = Await MicrosoftTranslatorReallyAvailableAsync(MLProject)
        If MtAvailable AndAlso mNew.MicrosoftTranslatorSupport Then
            btMicrosoftTranslator.FlatStyle = FlatStyle.Popup
        Else
            btMicrosoftTranslator.FlatStyle = FlatStyle.Standard
        End If
        Dim GtAvailable = Await GoogleTranslatorReallyAvailableAsync(MLProject)
        If GtAvailable AndAlso mNew.GoogleTranslatorSupport Then
            btGoogleTranslator.FlatStyle = FlatStyle.Popup
        Else
            btGoogleTranslator.FlatStyle = FlatStyle.Standard
        End If
        Dim DlAvailable = Await DeepLTranslatorReallyAvailableAsync(MLProject)
        If DlAvailable AndAlso mNew.DeepLTargetSupport Then
            btDeepLTranslator.FlatStyle = FlatStyle.Popup
        Else
            btDeepLTranslator.FlatStyle = FlatStyle.Standard
        End If
        ' All awaits above finish before the dialog appears, and execution continues here once it
        ' closes.
        Response = ShowDialog(controlToolWindow)
        If Response = System.Windows.Forms.DialogResult.OK Then
            ' The typed text is used only if the box was edited after the last ShowTranslation
            ' call; otherwise the raw unedited string is used.
            Translation.Value = If(mTranslationEdited, txtTranslation.Text, mUneditedTranslation)
            Status.Value = mStatus
        End If
        ' Saves the word rows, including Ignored ticks, even on Cancel.
        gdb.Words_Update()
        Return Response
    End Function

    ''' <summary>
    ''' Find translations for the word set.
    ''' </summary>
    ''' <remarks>Only Words which are not ignored will be considered</remarks>
    Private Async Function FindTranslationsAsync(OrigMci As MyCultureInfo, TargetMci As MyCultureInfo) As Task
        Dim i As Integer
        ' The grid is cleared first so refreshes do not add to it. mWordIdsNotIgnored must already
        ' be built by CreateSqlInUsed. With no IDs the grid stays empty but is still sorted and
        ' flagged as initialised.
        tgvTranslations.Nodes.Clear()
        If mWordIdsNotIgnored.Count > 0 Then
            Dim LastWordId As Integer = -1
            Dim LastWordNode As clsTransMemoryGridItem = Nothing
            Dim LastWord As String = ""
            Dim OrigNeutralID = OrigMci.GdbNeutralId
            Dim TargetNeutralID = TargetMci.GdbNeutralId
            ' The grouping loop starts a new group whenever WordID changes, so it relies on rows
            ' for the same word arriving one after another.
            gdb.TranslationMemory_FillByNeutralIDsAndWordList(OrigNeutralID, TargetNeutralID, mWordIdsNotIgnored)
            For Each Tm As IGdbTranslationMemoryRow In gdb.TranslationMemory
                If LastWordId <> Tm.WordID Then
                    ' Consecutive rows with different IDs but the same word text share one group.
                    ' For example, IDs 5 "file" and 6 "file" give a single "file" node.
                    If LastWord <> Tm.WordText Then
                        LastWord = Tm.WordText
                        LastWordNode = New clsTransMemoryGridItem
                        ' NumberOfWords counts the words a group's text covers. Merges add these
                        ' counts, and the final sort orders groups by them.
                        LastWordNode.NumberOfWords = 1
                        LastWordNode.OriginalText = LastWord
                        tgvTranslations.Nodes.Add(LastWordNode)
                    End If
                    LastWordId = Tm.WordID
                End If
                ' One child per memory row. TextIDInTargetLanguage identifies the translation and
                ' is the key for merging below.
                Dim tgi = New clsTransMemoryGridItem
                tgi.TextIDInTargetLanguage = Tm.TextID
                tgi.StringID = Tm.StringID
                tgi.OriginalText = Tm.OriginalText.ToString()
                tgi.Translation = Tm.TargetText.ToString()
                LastWordNode.Nodes.Add(tgi)
            Next
            ' All entries are flattened into a list so the pairwise comparison can keep running
            ' while nodes move between groups.
            Dim tgiList As New List(Of clsTransMemoryGridItem)
            Dim LastWordNode1 As clsTransMemoryGridItem
            For Each LastWordNode1 In tgvTranslations.Nodes
                For Each tgi As clsTransMemoryGridItem In LastWordNode1.Nodes
                    tgiList.Add(tgi)
                Next
            Next
            ' For each entry i, a later entry j with the same TextIDInTargetLanguage is the same
            ' translation found through another word. Entry j is dropped and entry i moves under a
            ' group whose text merges both groups' words. For example, translation 42 found under
            ' "open" and under "file" ends up in a "file open" group with NumberOfWords 2.
            i = 0
            While i < tgiList.Count
                Dim tgi = tgiList(i)
                Dim id As Integer = tgi.TextIDInTargetLanguage
                Dim j As Integer = i + 1
                While j < tgiList.Count
                    Dim tgi2 = tgiList(j)
                    Dim tgi2ID As Integer = tgi2.TextIDInTargetLanguage
                    If id = tgi2ID Then
                        'Same translation, join the items
                        Dim text1 = CType(tgi.Parent, clsTransMemoryGridItem)
                        Dim text2 = CType(tgi2.Parent, clsTransMemoryGridItem)
                        ' When both entries sit in the same group, j is removed and j is
                        ' decremented, so the j += 1 below lands on the entry that moved into that
                        ' index.
                        If text1 Is text2 Then
                            'This is a double which shouldn't be there, somehow the words are unprocessed
                            'this should have never happened
                            text2.Nodes.Remove(tgi2)
                            tgiList.RemoveAt(j)
                            j -= 1
                        Else
                            ' Because the merged text is sorted, the same combination of words
                            ' always gives the same string, so a group created by an earlier merge
                            ' is found and reused.
                            Dim TextOrig As String = MergeWordLists(text1.OriginalText, text2.OriginalText)
                            'Look if the text already exists
                            Dim Found As Boolean = False
                            Dim tgvText As clsTransMemoryGridItem = Nothing
                            For Each tgvText In tgvTranslations.Nodes
                                If tgvText.OriginalText = TextOrig Then
                                    Found = True
                                    Exit For
                                End If
                            Next
                            If Not Found Then
                                tgvText = New clsTransMemoryGridItem
                                ' The count is summed only for a new group; an existing group
                                ' keeps its count.
                                tgvText.NumberOfWords = text1.NumberOfWords + text2.NumberOfWords
                                tgvText.OriginalText = TextOrig
                                tgvTranslations.Nodes.Add(tgvText)
                            End If
                            'Do the actual merging
                            text1.Nodes.Remove(tgi)
                            tgvText.Nodes.Add(tgi)

                            text2.Nodes.Remove(tgi2)
                            tgiList.RemoveAt(j)
                            j -= 1
                            ' Groups left without entries are removed, so every remaining group
                            ' row has translations beneath it.
                            If text1.Nodes.Count = 0 Then
                                tgvTranslations.Nodes.Remove(text1)
                            End If
                            If text2.Nodes.Count = 0 Then
                                tgvTranslations.Nodes.Remove(text2)
                            End If
                        End If
                    End If
                    j += 1
                End While
                i += 1
            End While

        End If
        ' Groups are sorted by word count, largest first, so matches covering the most words come
        ' first. The grid is then expanded and only afterwards flagged as initialised.
        tgvTranslations.Nodes.Sort(AddressOf clsTransMemoryGridItem.CompareNumberOfWordsDesc)
        Await ExpandAllOnMainThreadAsync(tgvTranslations)
        mGridInitialised = True
    End Function

    Private Async Sub frmTranslationMemory_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            ' Activated fires whenever the form gains focus, and the flag limits the work to the
            ' first time. The order matters: CreateWordSet binds the grid and builds the set,
            ' MarkIgnoredWords loads rows, CreateSqlInUsed reads them, and FindTranslationsAsync
            ' uses the IDs.
            If Not mActivated Then
                mActivated = True
                Cursor = Cursors.WaitCursor
                ' Repaints so the wait cursor shows before the slow work starts.
                Refresh()
                CreateWordSet(mOriginalText)
                MarkIgnoredWords()
                CreateSqlInUsed()
                Await FindTranslationsAsync(mOriginal, mNew)
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        Finally
            ' Runs on success and on error, so the cursor is always restored.
            Cursor = Cursors.Default
            Refresh()
        End Try


    End Sub

    Private Async Sub btUpdate_Click(sender As Object, e As EventArgs) Handles btUpdate.Click
        Try
            Cursor = Cursors.WaitCursor
            Refresh()
            ' Saves the current Ignored ticks first, then rebuilds the IDs from the rows already
            ' loaded. The word set is not rebuilt, so only changes to ignored words take effect.
            gdb.Words_Update()
            Tabber.SelectedTab = tpTranslationMemory
            CreateSqlInUsed()
            Await FindTranslationsAsync(mOriginal, mNew)
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        Finally
            Cursor = Cursors.Default
            Refresh()
        End Try
    End Sub

    Private Async Sub btUpdateWithAdditionalWords_Click(sender As Object, e As EventArgs) Handles btUpdateWithAdditionalWords.Click
        Try
            Cursor = Cursors.WaitCursor
            Refresh()
            Tabber.SelectedTab = tpTranslationMemory
            ' The additional words are appended to the original text and the word set is rebuilt,
            ' so words typed for an earlier refresh and since deleted are dropped.
            CreateWordSet(mOriginalText & " " & txtAdditionalWords.Text)
            MarkIgnoredWords()
            CreateSqlInUsed()
            Await FindTranslationsAsync(mOriginal, mNew)
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        Finally
            Cursor = Cursors.Default
            Refresh()
        End Try
    End Sub

    Private Async Sub btMicrosoftTranslator_Click(sender As Object, e As EventArgs) Handles btMicrosoftTranslator.Click
        Try
            ' Availability is checked again at click time rather than read from the button style.
            ' The original text box contents are sent only if the user edited them.
            If Await MicrosoftTranslatorReallyAvailableAsync(mMlProject) AndAlso mNew.MicrosoftTranslatorSupport Then
                EnableUI(False)
                Dim t As String = If(mOriginalEdited, txtOriginalText.Text, mOriginalText)
                Dim mc As MatchCollection = Nothing
                ' The MatchCollection variable from the pre-processing call is handed to
                ' PostProcessOnlineTranslation, so both steps work from the same matches.
                t = PreProcessOnlineTranslation(t, mc)

                ' Only this translator has a length limit. Longer text is logged and skipped
                ' without a message box, and the buttons are enabled again afterwards.
                If t.Length <= 10240 Then
                    MTWrapper.OpenConnection()
                    Dim TranslatedText As String = Await MTWrapper.TranslateSingleText(t, mOriginal.CultureInfo, mNew.CultureInfo)
                    ' An empty result leaves the box and the status unchanged.
                    If TranslatedText.HasContent Then
                        TranslatedText = PostProcessOnlineTranslation(TranslatedText, mc)
                        ShowTranslation(TranslatedText)
                        ' Set after ShowTranslation so it overrides the tsEdited status set by
                        ' TextChanged.
                        mStatus = ITranslation.enumTranslationStatus.tsGlobalDatabase
                    End If
                Else
                    Log("Skipping translation of string > 10240 characters")
                End If
            Else
                ' Reasons are checked in order and only the first one that applies is reported:
                ' the setting is off, the service status, no project, no original language, then
                ' language support. Language support is checked against the project's original
                ' language. If no reason applies, only the heading is shown.
                Dim Text As String
                Text = ml_string(3678, "Not available because: ") & vbCrLf
                If Not GeneralSettings.UseMicrosoftTranslator Then
                    Text &= ml_string(3679, "Microsoft translator disabled in Multi-Language settings")
                ElseIf MTWrapper.Status <> enumTranslatorStatus.tsServiceAvailable Then
                    Text &= OnlineTranslationStatusText(MTWrapper.Status)
                ElseIf mMlProject Is Nothing Then
                    Text &= ml_string(3680, "No current project !!!")
                ElseIf Not mMlProject.OriginalLanguageDefined Then
                    Text &= ml_string(3681, "Current project has no original language")
                Else
                    Dim OrigCulture = Await mMlProject.OriginalLanguageAsync
                    If Not OrigCulture.MicrosoftTranslatorSupport Then
                        Text &= ml_string(3682, "Microsoft translator does not support original language")
                    ElseIf Not mNew.MicrosoftTranslatorSupport Then
                        Text &= ml_string(3683, "Microsoft translator does not support target language")
                    End If
                End If
                Await ErrorMessageService.ShowMessageAsync(Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Error in Microsoft translation")
        End Try
        ' Placed outside the Try, so the buttons are enabled again after success, failure or the
        ' unavailable path.
        EnableUI(True)

    End Sub

    Private Async Sub btGoogleTranslator_Click(sender As Object, e As EventArgs) Handles btGoogleTranslator.Click
        Try
            ' Follows the same flow as the Microsoft handler, but without a length limit on the
            ' text sent.
            If Await GoogleTranslatorReallyAvailableAsync(mMlProject) AndAlso mNew.GoogleTranslatorSupport Then
                EnableUI(False)
                Dim t As String = If(mOriginalEdited, txtOriginalText.Text, mOriginalText)
                Dim mc As MatchCollection = Nothing
                t = PreProcessOnlineTranslation(t, mc)
                GTWrapper.OpenConnection()
                Dim translatedText As String = Await GTWrapper.TranslateSingleText(t, mOriginal.CultureInfo, mNew.CultureInfo)
                If translatedText.HasContent Then
                    translatedText = PostProcessOnlineTranslation(translatedText, mc)
                    ShowTranslation(translatedText)
                    mStatus = ITranslation.enumTranslationStatus.tsGlobalDatabase
                End If
            Else
                Dim Text As String
                Text = ml_string(3678, "Not available because: ") & vbCrLf
                If Not GeneralSettings.UseGoogleTranslator Then
                    Text &= ml_string(3684, "Google translator disabled in Multi-Language settings")
                ElseIf GTWrapper.Status <> enumTranslatorStatus.tsServiceAvailable Then
                    Text &= OnlineTranslationStatusText(GTWrapper.Status)
                ElseIf mMlProject Is Nothing Then
                    Text &= ml_string(3680, "No current project !!!")
                ElseIf Not mMlProject.OriginalLanguageDefined Then
                    Text &= ml_string(3681, "Current project has no original language")
                Else
                    Dim OrigCulture = Await mMlProject.OriginalLanguageAsync
                    If Not OrigCulture.GoogleTranslatorSupport Then
                        Text &= ml_string(3685, "Google translator does not support original language")
                    ElseIf Not mNew.GoogleTranslatorSupport Then
                        Text &= ml_string(3686, "Google translator does not support target language")
                    End If
                End If
                Await ErrorMessageService.ShowMessageAsync(Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Error in Google translation")
        End Try
        EnableUI(True)

    End Sub

    Private Async Sub btDeepLTranslator_Click(sender As Object, e As EventArgs) Handles btDeepLTranslator.Click
        Try
            ' Same flow as the other translators. DeepL has separate support flags for source and
            ' target languages, which the unavailable message checks individually.
            If Await DeepLTranslatorReallyAvailableAsync(mMlProject) AndAlso mNew.DeepLTargetSupport Then
                EnableUI(False)
                Dim t As String = If(mOriginalEdited, txtOriginalText.Text, mOriginalText)
                Dim mc As MatchCollection = Nothing
                t = PreProcessOnlineTranslation(t, mc)
                DLWrapper.OpenConnection()
                Dim translatedText As String = Await DLWrapper.TranslateSingleText(t, mOriginal.CultureInfo, mNew.CultureInfo)
                If translatedText.HasContent Then
                    translatedText = PostProcessOnlineTranslation(translatedText, mc)
                    ShowTranslation(translatedText)
                    mStatus = ITranslation.enumTranslationStatus.tsGlobalDatabase
                End If
            Else
                Dim Text = New StringBuilder
                ' AppendLine puts the heading on its own line, in place of the vbCrLf used by the
                ' other handlers.
                Text.AppendLine(ml_string(3678, "Not available because: "))
                If Not GeneralSettings.UseDeepLTranslator Then
                    Text.Append(ml_string(4028, "DeepL translator disabled in Multi-Language settings"))
                ElseIf DLWrapper.Status <> enumTranslatorStatus.tsServiceAvailable Then
                    Text.Append(OnlineTranslationStatusText(DLWrapper.Status))
                ElseIf mMlProject Is Nothing Then
                    Text.Append(ml_string(3680, "No current project !!!"))
                ElseIf Not mMlProject.OriginalLanguageDefined Then
                    Text.Append(ml_string(3681, "Current project has no original language"))
                Else
                    Dim OrigCulture = Await mMlProject.OriginalLanguageAsync
                    If Not OrigCulture.DeepLSourceSupport Then
                        Text.Append(ml_string(4029, "DeepL translator does not support original language"))
                    ElseIf Not mNew.DeepLTargetSupport Then
                        Text.Append(ml_string(4030, "DeepL translator does not support target language"))
                    End If
                End If
                Await ErrorMessageService.ShowMessageAsync(Text.ToString, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Error in DeepL translation")
        End Try
        ' Outside the Try, so the buttons are enabled again on every path.
        EnableUI(True)

    End Sub

End Class
