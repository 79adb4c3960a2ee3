' Implements a modal dialog that finds existing localization calls in a project's source files and
' rewrites them as ml_string calls backed by the project's string database. ShowImportLocalization
' restores settings from the registry, lists the project's neutral .resx files and shows the
' dialog. btSearch_Click compiles the user's pattern, reads the chosen .resx into a key-to-text
' map and scans every form and control file, collecting each match into Hits, which the grid
' displays. btImport_Click then rewrites the matched text file by file, allocates string IDs, and
' imports translations from the culture-specific .resx files that share the chosen file's base
' name. Import depends on Hits, ResPit and RegExOb, which only a completed search fills.
Imports EnvDTE
Imports System.Resources
Imports System.Text.RegularExpressions
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangProjectDatabase

Friend Class frmImportLocalization

    ''' <summary>
    ''' Matches a file name with one dot-free base part, at most one extra segment, then .resx.
    ''' "Form1.resx" matches with an empty ietf group; "Form1.fr.resx" captures "fr"; "a.b.c.resx"
    ''' does not match at all.
    ''' </summary>
    Private mResxRegEx As New Regex("^[^\.]*?\.(?:(?<ietf>[^\.]+)\.)?resx$", RegexOptions.IgnoreCase)
    ''' <summary>
    ''' The project passed to ShowImportLocalization, read by every later step.
    ''' </summary>
    Private mMLProject As ProjectInfoEx
    ''' <summary>
    ''' Returned by ShowImportLocalization; it stays Cancel unless btImport_Click finishes and sets
    ''' it to OK.
    ''' </summary>
    Private Response As System.Windows.Forms.DialogResult
    Private RegExOb As Regex
    ''' <summary>
    ''' The .resx chosen at search time; btImport_Click derives the culture file pattern from its
    ''' path.
    ''' </summary>
    Private ResPit As ProjectItem = Nothing
    ''' <summary>
    ''' Filled by ScanFullText in file order and match order within each file, and bound to the
    ''' grid. btImport_Click depends on that order.
    ''' </summary>
    Private Hits As New List(Of clsExistingLocalization)
    ''' <summary>
    ''' Set when importing a culture .resx adds a language to the project; reported through
    ''' ShowImportLocalization's ByRef argument.
    ''' </summary>
    Private mLangAdded As Boolean = False
    ''' <summary>
    ''' Maps each imported resource key to its string ID, so repeated keys share one ID and culture
    ''' files can be matched to it.
    ''' </summary>
    Private ImportedResources As New Dictionary(Of String, Integer)


    ''' <summary>
    ''' Runs the dialog modally and returns OK only after a successful import. LanguageAdded is only
    ''' ever set to True, so the caller's value is kept when no language was added.
    ''' </summary>
    Public Function ShowImportLocalization(ByVal MLProject As ProjectInfoEx, ByRef LanguageAdded As Boolean) As DialogResult

        mMLProject = MLProject
        Response = System.Windows.Forms.DialogResult.Cancel

        Dim regKey As Microsoft.Win32.RegistryKey
        regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(AddInSettings.RegKeySettings)
        ' Restores the case-sensitivity choice that btSearch_Click saves under the same value
        ' name.
        chkCaseSensitive.Checked = CBool(regKey.GetValue("ImportCaseSensitive", False))
        regKey.Close()

        ' Stays disabled until a search finds at least one hit.
        btImport.Enabled = False

        LoadStrings()
        LoadResxFileList()

        ShowDialog(controlToolWindow)
        If mLangAdded Then LanguageAdded = True
        Return Response
    End Function
    ''' <summary>
    ''' Registry subkey holding the recent pattern history as values named by KeyString.
    ''' </summary>
    Private ReadOnly Property RegExRegKey() As String
        Get
            Return AddInSettings.RegKeySettings & "\RecentImportRegEx"
        End Get
    End Property

    Private Sub frmImportLocalization_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
    End Sub
    ''' <summary>
    ''' Reads RegEx000, RegEx001 and so on into the combo box, stopping at the first missing value
    ''' or after 50 entries. The first entry, the most recently used, becomes the current text.
    ''' </summary>
    Private Sub LoadStrings()
        Dim regKey As Microsoft.Win32.RegistryKey
        regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RegExRegKey)

        Dim i As Integer = 0
        Do
            Dim s As String = CType(regKey.GetValue(KeyString(i)), String)
            If s Is Nothing Then Exit Do
            cboRegEx.Items.Add(s)
            i += 1
        Loop While i < 50
        regKey.Close()

        If cboRegEx.Items.Count > 0 Then cboRegEx.Text = CStr(cboRegEx.Items(0))
    End Sub

    ''' <summary>
    ''' Rewrites the history with NewString first, followed by the other combo entries in order
    ''' without duplicates. With items A, B, C and NewString B, the registry gets RegEx000=B,
    ''' RegEx001=A, RegEx002=C, and the combo shows B, A, C.
    ''' </summary>
    Private Sub StoreStrings(ByVal NewString As String)

        Dim regKey As Microsoft.Win32.RegistryKey
        regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RegExRegKey)

        ' All old values are deleted first so no stale higher-numbered entry survives a shorter
        ' list.
        For Each sName As String In regKey.GetValueNames
            regKey.DeleteValue(sName)
        Next
        Dim j As Integer
        Dim s As String
        Dim i As Integer = 0
        regKey.SetValue(KeyString(i), NewString)
        i += 1

        ' Walks backwards so RemoveAt does not shift items that are still to be checked.
        For j = cboRegEx.Items.Count - 1 To 0 Step -1
            s = CStr(cboRegEx.Items(j))
            If s = NewString Then
                cboRegEx.Items.RemoveAt(j)
            End If
        Next j

        For j = 0 To cboRegEx.Items.Count - 1
            s = CStr(cboRegEx.Items(j))
            If Not String.IsNullOrEmpty(s) Then
                regKey.SetValue(KeyString(i), s)
                i += 1
                ' Caps the stored history at 50 values, matching the limit LoadStrings reads.
                If i >= 50 Then Exit For
            End If
        Next
        regKey.Close()
        cboRegEx.Items.Insert(0, NewString)
        cboRegEx.Text = NewString
    End Sub
    ''' <summary>
    ''' Builds a zero-padded value name; index 7 gives "RegEx007".
    ''' </summary>
    Private Function KeyString(ByVal Index As Integer) As String
        Dim k = "RegEx" & Format(Index, "000")
        Return k
    End Function

    ''' <summary>
    ''' Fills the resource file combo by recursing from the project root and preselects the first
    ''' file found.
    ''' </summary>
    Private Sub LoadResxFileList()
        AddChildren(mMLProject.Project.ProjectItems)
        If cboResourceFile.Items.Count > 0 Then
            Dim pit As ProjectItem = TryCast(cboResourceFile.Items(0), ProjectItem)
            If pit IsNot Nothing Then
                cboResourceFile.Text = pit.Name
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lists physical files whose name matches mResxRegEx and carries no culture segment. Any other
    ''' item kind is searched recursively through its children.
    ''' </summary>
    Private Sub AddChildren(ByVal Pits As ProjectItems)

        For Each pit As ProjectItem In Pits
            Select Case pit.Kind
                Case EnvDTE.Constants.vsProjectItemKindPhysicalFile
                    Dim m As Match
                    Dim bIsResx As Boolean = False
                    m = mResxRegEx.Match(pit.Name)
                    If m.Success Then
                        Dim ietf As String = m.Groups("ietf").Value
                        ' No middle segment, as in "Form1.resx", means a neutral resource file.
                        If String.IsNullOrEmpty(ietf) Then
                            bIsResx = True
                        Else
                            Dim ci As System.Globalization.CultureInfo
                            ' A middle segment that names a known culture marks a translation
                            ' file, which is left out. A segment the CultureInfo constructor
                            ' rejects is treated as part of the name, so that file is listed.
                            Try
                                ci = New System.Globalization.CultureInfo(ietf)
                                bIsResx = False
                            Catch ex As System.Globalization.CultureNotFoundException
                                'ieft is not a culture
                                bIsResx = True
                            End Try
                        End If
                    End If
                    If bIsResx Then
                        cboResourceFile.Items.Add(pit)
                    End If
                Case Else
                    If pit.ProjectItems IsNot Nothing Then
                        AddChildren(pit.ProjectItems)
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Adds one clsExistingLocalization to Hits for every regex match in FullText. When the match's
    ''' Param is a key in ResMap, it also records the resource text so the hit can be imported.
    ''' </summary>
    Private Sub ScanFullText(ByVal cf As clsFile, ByVal FullText As String, ByVal ResMap As SortedList(Of String, String))

        Dim MatchCollection As MatchCollection
        Dim MatchOb As Match
        MatchCollection = RegExOb.Matches(FullText)

        For Each MatchOb In MatchCollection
            Dim c As New clsExistingLocalization(cf, MatchOb)
            ' An empty Param or a key missing from the .resx leaves ResourceExists False, and
            ' btImport_Click skips that hit.
            If c.Param.Length > 0 AndAlso ResMap.ContainsKey(c.Param) Then
                c.ResourceExists = True
                c.ResourceText = ResMap.Item(c.Param)
            End If
            Hits.Add(c)
        Next
    End Sub

    ''' <summary>
    ''' Shades rows whose key was not found in the .resx, so the user can see which hits will not be
    ''' imported.
    ''' </summary>
    Private Sub dgResults_RowPrePaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPrePaintEventArgs) Handles dgResults.RowPrePaint
        Try
            Dim p As clsExistingLocalization = TryCast(dgResults.Rows(e.RowIndex).DataBoundItem, clsExistingLocalization)
            If p Is Nothing Then Return
            If Not p.ResourceExists Then
                dgResults.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.Gainsboro
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dgResults_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgResults.DataError
        Log("dgResults_DataError")
    End Sub

    Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHelp.Click
        Try
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))

        Catch ex As Exception
            MultiLangServices.ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub
    ''' <summary>
    ''' Reapplies the localized captions; also called from New and whenever the runtime language
    ''' changes.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Me.Text = MLString.ml_string(980, "Import Existing Localization")
        Me.btCancel.Text = MLString.ml_string(43, "Cancel")
        Me.btHelp.Text = MLString.ml_string(44, "Help")
        Me.btImport.Text = MLString.ml_string(109, "Import")
        Me.btSearch.Text = MLString.ml_string(169, "Search")
        Me.chkCaseSensitive.Text = MLString.ml_string(183, "Case Sensitive")
        Me.FileDataGridViewTextBoxColumn.HeaderText = MLString.ml_string(983, "File")
        Me.lblPattern.Text = MLString.ml_string(982, "Regular expression for localization function calls")
        Me.lblTitle.Text = MLString.ml_string(980, "Import Existing Localization")
        Me.lbResourceFile.Text = MLString.ml_string(988, "Resource File")
        Me.ParamDataGridViewTextBoxColumn.HeaderText = MLString.ml_string(1536, "Param")
        Me.ResourceExists.HeaderText = MLString.ml_string(986, "Exists?")
        Me.ResourceText.HeaderText = MLString.ml_string(987, "Resource String")
        Me.TextDataGridViewTextBoxColumn.HeaderText = MLString.ml_string(984, "Text")
    End Sub
    Public Sub New()

        InitializeComponent()
        Me.ml_UpdateControls()
        Me.HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        ' Subscribes to a shared event; the Disposed handler removes the subscription so the event
        ' does not keep the disposed form reachable.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, New MLRuntime.MLRuntime.LanguageChangedDelegate(AddressOf ml_UpdateControls)
    End Sub

    Private Sub frmImportLocalization_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    ''' <summary>
    ''' Validates the inputs step by step through bOk, where each step runs only if the previous
    ''' ones succeeded: a non-empty pattern, a pattern that compiles, an existing and selected
    ''' resource file. It then reads the .resx strings, scans the project files and binds the
    ''' results.
    ''' </summary>
    Private Async Sub btSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSearch.Click
        Try
            Dim bCaseSensitive As Boolean = Me.chkCaseSensitive.Checked
            Dim sFilter As String = Me.cboRegEx.Text
            Dim bOk As Boolean = sFilter.Length > 0
            If bOk Then
                Hits.Clear()
                ' Saves the pattern to the history before it is validated, so a pattern that fails
                ' to compile is still remembered.
                StoreStrings(sFilter)
                'save case sensitive setting
                Dim regKey As Microsoft.Win32.RegistryKey
                regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(AddInSettings.RegKeySettings)
                ' Saved as a number through CLng and read back with CBool in
                ' ShowImportLocalization.
                regKey.SetValue("ImportCaseSensitive", CLng(bCaseSensitive))
                regKey.Close()


                'regex
                Dim opt As RegexOptions = RegexOptions.None
                If Not bCaseSensitive Then
                    opt = RegexOptions.IgnoreCase
                End If

                ' A parse error leaves RegExOb as Nothing, which ends the search after the warning
                ' is shown.
                Dim ex As ArgumentException = Nothing
                Try
                    RegExOb = New Regex(sFilter, opt)
                Catch exx As ArgumentException
                    ex = exx
                    RegExOb = Nothing
                End Try
                If ex IsNot Nothing Then
                    Await MultiLangServices.ErrorMessageService.ShowMessageAsync(MLString.ml_string(989, "Error parsing Regular Expression") & vbCrLf & ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If
                bOk = RegExOb IsNot Nothing
            End If
            ' Nothing can be imported without at least one neutral .resx in the project.
            If bOk Then bOk = Me.cboResourceFile.Items.Count > 0
            If bOk Then
                ResPit = CType(Me.cboResourceFile.SelectedItem, ProjectItem)
                bOk = ResPit IsNot Nothing
            End If

            If bOk Then
                'read contents of resx file
                Dim rr As ResXResourceReader
                rr = New ResXResourceReader(ResPit.FileNames(0), mMLProject.TypeResolver)

                Try
                    bOk = rr IsNot Nothing
                    ' BasePath lets relative file references inside the .resx resolve against the
                    ' folder that holds the .resx.
                    If bOk Then rr.BasePath = System.IO.Path.GetDirectoryName(ResPit.FileNames(0))
                    Dim ResMap As New SortedList(Of String, String)
                    If bOk Then
                        ResMap.Clear()
                        Dim de As System.Collections.IDictionaryEnumerator = rr.GetEnumerator
                        While de.MoveNext
                            Dim kvp As DictionaryEntry = CType(de.Current, DictionaryEntry)
                            ' Only string resources can be imported as text; images and other
                            ' typed values are skipped.
                            If TypeOf kvp.Value Is String Then
                                ResMap.Add(CStr(kvp.Key), kvp.Value.ToString)
                            End If
                        End While
                    End If


                    If bOk Then
                        With spProgress
                            .Text = MLString.ml_string(990, "Scanning components")
                            .Value = 0
                            ' One progress step per file; the increment below is capped so Value
                            ' never exceeds Maximum.
                            .Maximum = mMLProject.FormsAndControls.Files.Count
                            .Minimum = 0
                        End With

                        For Each CFile As clsFile In mMLProject.FormsAndControls.Files
                            spProgress.Text = CFile.InternalName
                            ' Files without code elements are skipped but still advance the
                            ' progress bar.
                            If ContainsCodeElements(CFile.Pit) Then
                                Using tvw As New TextViewWrapper(CFile.Pit, False)
                                    Dim s As String = tvw.GetFullText
                                    ScanFullText(CFile, s, ResMap)
                                End Using
                            End If
                            If spProgress.Value < spProgress.Maximum Then spProgress.Value += 1
                        Next
                        spProgress.Text = MLString.ml_string(991, "Scan completed")

                        ' Hits is the same list object on every search, so the source is detached
                        ' and reattached to make the grid re-read it.
                        bsResults.DataSource = Nothing
                        bsResults.Clear()
                        bsResults.DataSource = Hits
                        dgResults.Refresh()

                        ' An import needs at least one hit, even if none of them has a matching
                        ' resource.
                        Me.btImport.Enabled = Hits.Count > 0
                    End If
                Finally
                    If rr IsNot Nothing Then rr.Close()
                End Try
            End If
        Catch ex As Exception
            MultiLangServices.ErrorMessageService.ShowErrorDialog(ex, "Unhandled error importing existing localization")
        End Try
    End Sub

    ''' <summary>
    ''' Processes hits from last to first and keeps one open text view per file. It replaces each
    ''' match whose key exists in the .resx with an ml_string call and writes each file back when
    ''' the next file starts or the loop ends. Translations are then imported from the culture .resx
    ''' files.
    ''' </summary>
    Private Async Sub btImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btImport.Click
        Dim TextViewWrapperOb As TextViewWrapper = Nothing
        Try
            Dim PitPrevious As ProjectItem = Nothing
            Dim PitCurrent As ProjectItem
            Dim SourceString As String = Nothing
            Dim StringBuilderOb As System.Text.StringBuilder = Nothing
            Dim Cancelled As New MultiLangCommon.Ref(Of Boolean)(False)
            Me.ImportedResources.Clear()
            Dim index As Integer

            ' Hits are grouped by file in ascending offset order, so walking backwards edits each
            ' file from its end. Replacing text there never moves the Match.Index of hits still to
            ' be processed.
            For index = Me.Hits.Count - 1 To 0 Step -1
                Dim oLocalization As clsExistingLocalization = Hits(index)
                If oLocalization.ResourceExists Then
                    PitCurrent = oLocalization.Pit
                    ' A new file means the previous file's edited buffer is written, saved and
                    ' released before the next file is opened for writing.
                    If PitCurrent IsNot PitPrevious Then
                        If PitPrevious IsNot Nothing Then
                            Await TextViewWrapperOb.SetFullTextAsync(StringBuilderOb.ToString)
                            TextViewWrapperOb.Save()
                            TextViewWrapperOb.Dispose()
                            TextViewWrapperOb = Nothing
                        End If
                        PitPrevious = PitCurrent
                        CheckOutProjectItem(PitCurrent)
                        ' SourceString keeps the unedited text for checking offsets, while
                        ' StringBuilderOb collects the edits.
                        TextViewWrapperOb = New TextViewWrapper(PitCurrent, True)

                        SourceString = TextViewWrapperOb.GetFullText
                        StringBuilderOb = New System.Text.StringBuilder(SourceString)
                    End If

                    Dim sOriginal As String = Nothing
                    ' The text at the stored offset must still equal the matched text. Any edit
                    ' made since the search, or a shorter file, aborts the import.
                    If oLocalization.Match.Index + oLocalization.Match.Length <= SourceString.Length Then sOriginal = SourceString.Substring(oLocalization.Match.Index, oLocalization.Match.Length)
                    If sOriginal Is Nothing OrElse sOriginal <> oLocalization.Text Then
                        Await MultiLangServices.ErrorMessageService.ShowMessageAsync(MLString.ml_string(992, "Text in file has changed"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        ' Leaving the loop still falls through to the write-back below, so
                        ' replacements already made in the current file are saved.
                        Exit For
                    Else
                        'check if resource exists
                        Dim nStringID As Integer
                        ' The first hit for a key allocates a new string ID and, when an original
                        ' language is defined, stores the resource text under it. Later hits with
                        ' the same key reuse that ID.
                        If Me.ImportedResources.ContainsKey(oLocalization.Param) Then
                            nStringID = Me.ImportedResources(oLocalization.Param)
                        Else
                            nStringID = Await mMLProject.GetNewStringIDValueExAsync(oLocalization.ResourceText, Nothing)
                            Me.ImportedResources.Add(oLocalization.Param, nStringID)
                            If mMLProject.OriginalLanguageDefined Then

                                Dim ci = Await mMLProject.OriginalLanguageAsync()
                                Await mMLProject.StoreTextAsync(nStringID, ci, oLocalization.ResourceText, ITranslation.enumTranslationStatus.tsImportedLocalization)
                            End If
                        End If

                        Dim sNewString As String = Nothing
                        ' The language identifier reported by the file's code model selects the
                        ' call syntax. The first case uses VB-style escaping and the other two use
                        ' C-style escaping; any other identifier leaves sNewString as Nothing.
                        Select Case PitCurrent.FileCodeModel.Language
                            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                                sNewString = String.Format("ml_string({0},""{1}"")", nStringID, EscapeVbLiteral(oLocalization.ResourceText))
                            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                                sNewString = String.Format("ml.ml_string({0}, ""{1}"")", nStringID, EscapeCLiteral(oLocalization.ResourceText))
                            Case "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}"
                                sNewString = String.Format("ML_STRING({0}, ""{1}"")", nStringID, EscapeCLiteral(oLocalization.ResourceText))
                        End Select
                        ' Replaces exactly the matched span; with Match.Index 10 and Length 25,
                        ' characters 10 to 34 give way to the new call.
                        StringBuilderOb.Remove(oLocalization.Match.Index, oLocalization.Match.Length)
                        StringBuilderOb.Insert(oLocalization.Match.Index, sNewString)

                    End If
                End If
            Next

            ' Writes back the last file handled by the loop, which no file change triggered.
            If PitPrevious IsNot Nothing Then
                Await TextViewWrapperOb.SetFullTextAsync(StringBuilderOb.ToString)
                TextViewWrapperOb.Save()
                TextViewWrapperOb.Dispose()
                TextViewWrapperOb = Nothing
            End If

            'localized resx files
            Dim sOriginalresxFile As String = Me.ResPit.FileNames(0)
            ' For "C:\p\Strings.resx" the pattern is "^Strings\.([a-z\-]*)\.resx$", which matches
            ' "Strings.de-DE.resx" and captures "de-DE".
            Dim sPattern As String = "^" & IO.Path.GetFileNameWithoutExtension(sOriginalresxFile) & "\.([a-z\-]*)\.resx$"
            Dim rx As New Regex(sPattern, RegexOptions.IgnoreCase)
            Await ImportCultureResxFilesAsync(Me.mMLProject.Project.ProjectItems, rx, Cancelled)

            Me.Response = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ' Releases a text view left open when an exception interrupts the import.
            If TextViewWrapperOb IsNot Nothing Then TextViewWrapperOb.Dispose()
            MultiLangServices.ErrorMessageService.ShowErrorDialog(ex, "Unhandled error importing existing localization")
        End Try
    End Sub

    ''' <summary>
    ''' Quotes are doubled first, so the quotes added by the line-break replacements stay single. A
    ''' text of a, CR, LF, b becomes a" &amp; vbCr &amp; "" &amp; vbLf &amp; "b, which forms a valid
    ''' VB expression once wrapped in quotes.
    ''' </summary>
    Private Function EscapeVbLiteral(ByVal s As String) As String
        Return s.Replace("""", """""").Replace(vbCr, """ & vbCr & """).Replace(vbLf, """ & vbLf & """)
    End Function

    ''' <summary>
    ''' Backslashes are doubled first so the backslashes added for quotes and line breaks are not
    ''' doubled again. C:\x "y" becomes C:\\x \"y\".
    ''' </summary>
    Private Function EscapeCLiteral(ByVal s As String) As String
        Return s.Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

    ''' <summary>
    ''' Recursively finds the .resx files that match rx and makes sure each one's culture is a
    ''' project language, adding it if needed. It then stores each of its string values under the ID
    ''' recorded in ImportedResources for the same key. Cancelled is one shared object across the
    ''' recursion, so a cancel at any depth stops every level.
    ''' </summary>
    Private Async Function ImportCultureResxFilesAsync(ByVal Pits As EnvDTE.ProjectItems, ByVal rx As Regex, ByVal Cancelled As Ref(Of Boolean)) As Task
        Dim ResText As New SortedList(Of String, String)
        Dim pitEnum As IEnumerator = Nothing
        Try
            pitEnum = Pits.GetEnumerator
            While pitEnum.MoveNext
                Dim pit As EnvDTE.ProjectItem = CType(pitEnum.Current, EnvDTE.ProjectItem)
                Select Case pit.Kind
                    Case EnvDTE.Constants.vsProjectItemKindPhysicalFile
                        Dim m As Match = rx.Match(pit.Name)
                        If m.Success Then
                            Dim sIetf As String = m.Groups(1).ToString
                            ' The captured tag goes to the CultureInfo constructor; a tag it
                            ' rejects throws and ends the import through btImport_Click's handler.
                            Dim ci As New System.Globalization.CultureInfo(sIetf)
                            Dim myci As MyCultureInfo
                            Dim cis As MyCultureInfoCollection = mMLProject.Languages()
                            myci = cis.GetByIetfTag(sIetf)
                            ' A culture missing from the project is added to the translation
                            ' store, and the caller is told through mLangAdded.
                            If myci Is Nothing Then
                                myci = New MyCultureInfo(ci)
                                Await cis.AddToPdbAsync(myci, mMLProject.TranslationStore)
                                mLangAdded = True
                            End If
                            cis = Nothing

                            Dim rrCur As ResXResourceReader = New ResXResourceReader(pit.FileNames(0), mMLProject.TypeResolver)
                            Try
                                ' ResText is reused across files and cleared so that one culture's
                                ' strings never reach another culture.
                                ResText.Clear()

                                If rrCur IsNot Nothing Then
                                    rrCur.BasePath = System.IO.Path.GetDirectoryName(pit.FileNames(0))
                                    Dim de As System.Collections.IDictionaryEnumerator = rrCur.GetEnumerator
                                    While de.MoveNext
                                        Dim kvp As DictionaryEntry = CType(de.Current, DictionaryEntry)
                                        If TypeOf kvp.Value Is String Then
                                            ResText.Add(CStr(kvp.Key), kvp.Value.ToString)
                                        End If
                                    End While
                                End If
                            Finally
                                If rrCur IsNot Nothing Then rrCur.Close()
                            End Try

                            ' Only keys imported from source code receive translations; other
                            ' entries in the culture file are ignored.
                            For Each kvpImported As KeyValuePair(Of String, Integer) In Me.ImportedResources
                                If ResText.ContainsKey(kvpImported.Key) Then
                                    Dim status As ITranslationStore.AddTranslationStatus = Await mMLProject.StoreTextAsync(kvpImported.Value, myci, ResText(kvpImported.Key), ITranslation.enumTranslationStatus.tsImportedLocalization)
                                    ' A cancelled store stops this file's loop and, through the
                                    ' shared flag, every enclosing enumeration as well.
                                    If status = ITranslationStore.AddTranslationStatus.Cancelled Then
                                        Cancelled.Value = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    Case Else
                        If pit.ProjectItems IsNot Nothing Then
                            Await ImportCultureResxFilesAsync(pit.ProjectItems, rx, Cancelled)
                        End If
                End Select
                If Cancelled.Value Then
                    Exit While
                End If
            End While
        Finally
            ' The project item enumerator is disposed only if it supports IDisposable; this runs
            ' even when an exception is thrown.
            If pitEnum IsNot Nothing AndAlso TypeOf pitEnum Is IDisposable Then
                DirectCast(pitEnum, IDisposable).Dispose()
            End If
        End Try
    End Function

End Class
