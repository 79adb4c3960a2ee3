' Pushes a project's translations into the global database (gdb), pulls matching translations back
' from it for a single grid row, and scans a project's forms and controls. Both database paths
' match texts by a neutral ID and by the text with its first ampersand removed, and both need gdb
' to be set. SaveAllToGlobalDBAsync adds every project language to gdb before walking the
' original-language translations. For each text it resolves or creates a global string ID and
' inserts each translation under it. ScanControlsAsync runs in a fixed order: pre-scan setup,
' scanning each module by UI type, then a post-scan step.
Imports System.ComponentModel
Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Windows.Forms
Imports System.Windows.Markup
Imports EnvDTE
Imports MultiLang.clsProjectExtender
Imports Microsoft.CodeAnalysis.CSharp
Imports Microsoft.VisualStudio.LanguageServices

Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualStudio.CommandBars
Imports Microsoft.VisualStudio.OLE.Interop
Imports MultiLangBase
Imports MultiLangProjectDatabase
Imports MultiLangServices

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

#Region "Strings"

    ''' <summary>
    ''' Fills in missing translations for one grid row from gdb. Nothing is written when the
    ''' original culture or gdb is missing or the original text is empty. It also writes nothing
    ''' when the store already holds at least as many translations for the ID as the project has
    ''' languages.
    ''' </summary>
    Private Async Function FindGlobalTextsNewStringIDAsync(Node As clsLanguageGridRow) As Task

        Dim MLProject As MultiLangProject.ProjectInfoEx = Node.MLProject

        Dim OrigCI = Await MLProject.OriginalLanguageAsync()
        Dim StringID As Integer = Node.StringId
        Dim OriginalText As String = Node.OriginalText

        Dim NewStringID As Integer
        Dim CI As MyCultureInfo
        Dim Text As String

        ' no data available
        If OrigCI Is Nothing OrElse gdb Is Nothing OrElse OriginalText.Length <= 0 Then Exit Function

        ' is text already translated in all languages
        If MLProject.Languages.Count <= MLProject.TranslationStore.CountForId(StringId) Then Exit Function

        ' Non-original languages without a fallback tag come first and those with one come after,
        ' so the loop below handles them in that order.
        Dim Languages As New List(Of MyCultureInfo)
        Dim LanguagesLast As New List(Of MyCultureInfo)
        For Each CI In MLProject.Languages
            If MLProject.IsOriginalLanguage(CI) Then Continue For
            If CI.FallbackIetfTag.IsNullOrEmpty Then
                Languages.Add(CI)
            Else
                LanguagesLast.Add(CI)
            End If
        Next
        Languages.AddRange(LanguagesLast)
        LanguagesLast = Nothing

        ' These IDs belong to the original language and are only used for the lookup; inside the
        ' loop they are reassigned for each target language.
        Dim LanguageID As Integer = OrigCI.GdbLanguageId
        Dim NeutralID As Integer = OrigCI.GdbNeutralId
        ' VB Replace with start 1 and count 1 removes only the first ampersand, so "Sa&ve" becomes
        ' "Save", the form used to match texts in gdb.
        Dim LanguageText As String = Replace(OriginalText, "&", "", 1, 1)

        gdb.GeneralTextsNeutral_FillByNeutralIDAndText(NeutralID, LanguageText)
        If gdb.GeneralTextsNeutral.Count > 0 Then
            ' text found with same original text
            '   => look for translations with same string id
            NewStringID = gdb.GeneralTextsNeutral(0).StringID
            ' Only the first matching row's string ID is used; the table is then refilled with
            ' that ID's preferred texts, which the per-language Select calls below filter.
            gdb.GeneralTextsNeutral_FillByStringIDPreferredOnly(NewStringID)
            For Each CI In Languages
                LanguageID = CI.GdbLanguageId
                NeutralID = CI.GdbNeutralId

                If MLProject.TranslationStore.TranslationForIDAndLang(StringId, CI.IetfTag) IsNot Nothing Then

                    ' Text already exists in this language

                Else

                    ' A row with the exact language ID wins; the neutral ID is only a fallback, so
                    ' a language can reuse its neutral parent's text when no exact row exists.
                    Dim rows As IGdbGeneralTextsNeutralRow() = gdb.GeneralTextsNeutral.Select("LanguageID = " & LanguageID)
                    If rows.Length = 0 Then
                        rows = gdb.GeneralTextsNeutral.Select("NeutralID = " & NeutralID)
                    End If
                    If rows.Length > 0 Then
                        ' The accelerator variant is taken only when the original text contained
                        ' an ampersand, keeping the translation in step with the source.
                        If OriginalText.Contains("&") Then
                            Text = rows(0).TextWithAccelerator
                        Else
                            Text = rows(0).LanguageText
                        End If
                        ' Only texts ending in five spaces are trimmed; shorter trailing
                        ' whitespace is kept.
                        If Text.EndsWith("     ") Then Text = Text.TrimEnd
                        Dim Translation As ITranslation = Nothing
                        ' The string from CI's default member for this project serves as a
                        ' language tag; when it is non-empty, the translation under that tag is
                        ' compared so an identical text is not stored again.
                        Dim originalTranslation As String = CI(MLProject)
                        If originalTranslation.Length > 0 Then
                            Translation = MLProject.TranslationStore.TranslationForIDAndLang(StringId, originalTranslation)
                        End If
                        If Translation Is Nothing OrElse Text <> Translation.Text Then
                            Await MLProject.StoreTextAsync(StringId, CI, Text, ITranslation.enumTranslationStatus.tsEdited)
                        End If
                    End If

                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Writes every translation of the project into gdb. Each original-language text is matched to
    ''' an existing global string ID or given a new one, and each of its translations is inserted
    ''' under that ID unless the same text already exists for that language. An error on one
    ''' translation is shown and the loop goes on; any other error ends the run and is shown as
    ''' unhandled.
    ''' </summary>
    Private Async Function SaveAllToGlobalDBAsync(MLProject As MultiLangProject.ProjectInfoEx) As Task

        Dim exError As Exception = Nothing

        Dim TranslationOrig As ITranslation
        Dim TranslationsOrig As ICollection(Of ITranslation)
        Dim LanguageNeutralID As Integer
        Dim NeutralID As Integer
        Dim Text As String
        Dim i As Integer
        Dim StringID As Integer

        Try
            Dim CI As MyCultureInfo = Await MLProject.OriginalLanguageAsync()

            ' Without gdb the method returns after the message, before the progress bar is shown
            ' and without calling ShowProjectsList.
            If gdb Is Nothing Then
                Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(867, "Global database not available. Database file or connection string must be configured via the Multi-Language for Visual Studio setup dialog."),
                                                         MessageBoxButtons.OK,
                                                         MessageBoxIcon.Exclamation,
                                                         MessageBoxDefaultButton.Button1)
                Exit Function
            End If

            ' Both IDs are read before the loop below reuses CI as its loop variable, so they stay
            ' those of the original language.
            LanguageNeutralID = CI.GdbLanguageId
            NeutralID = CI.GdbNeutralId

            ' This must run before the text loop, which looks each translation's language up by
            ' IETF tag in gdb.Languages.
            For Each CI In MLProject.Languages
                CI.AddToGdb()
            Next

            TranslationsOrig = MLProject.TranslationStore.TranslationsForLang(MLProject.OriginalIetfTag, MultiLangProjectDatabase.ITranslationStore.SortTranslations.stNone)

            ShowProgressBar()
            InitProgressBar(TranslationsOrig.Count, MLString.ml_string(597, "Saving translations to Global Database"))

            For Each TranslationOrig In TranslationsOrig
                i = TranslationOrig.Id
                Text = TranslationOrig.Text
                ' Empty texts, and texts that are only an ampersand, jump to Bottom so the
                ' progress bar still advances once per original text.
                If String.IsNullOrEmpty(Text) Then
                    GoTo Bottom
                End If
                Text = Replace(Text, "&", "", 1, 1)
                If String.IsNullOrEmpty(Text) Then
                    GoTo Bottom
                End If

                ' Find existing ID
                gdb.GeneralTexts_FillByNeutralIDAndText(NeutralID, Text)
                ' When no gdb text matches, a new string ID is requested for the original
                ' language's ID.
                If gdb.GeneralTexts.Count > 0 Then
                    ' Search for an existing String ID, starting with the best match
                    StringID = -1
                    ' Priority: a row in LanguageNeutralID ends the search at once, a row in
                    ' NeutralID replaces any earlier pick, and a row in another language is taken
                    ' only if nothing was picked yet. Example: a row in language 5 followed by a
                    ' NeutralID row yields the NeutralID row's string ID.
                    For Each gdbGT As IGdbGeneralTextsRow In gdb.GeneralTexts
                        If gdbGT.LanguageID = LanguageNeutralID Then
                            ' Is in the current langauge
                            StringID = gdbGT.StringID
                            Exit For
                        ElseIf gdbGT.LanguageID = NeutralID Then
                            ' Is in the same langauge
                            StringID = gdbGT.StringID
                        ElseIf StringID = -1 Then
                            ' Is in any other langauge
                            StringID = gdbGT.StringID
                        End If
                    Next
                Else

                    ' Find new unique ID
                    StringID = gdb.NewStringId(LanguageNeutralID)
                End If

                For Each TranslationText In MLProject.TranslationStore.TranslationsForID(i)
                    Text = TranslationText.Text
                    Dim TranslationCI As MyCultureInfo = MLProject.Languages.GetByIetfTag(TranslationText.IetfTag)
                    Dim LanguageID2 As Integer = TranslationCI.GdbLanguageId
                    ' The ampersand position is taken before stripping and stored as the
                    ' accelerator position: "Sa&ve" gives index 2 and stored text "Save", where
                    ' index 2 is the 'v'.
                    Dim indexOfAccelerator As Integer = Text.IndexOf("&"c)
                    If indexOfAccelerator >= 0 Then
                        Text = Replace(Text, "&", "", 1, 1)
                    End If
                    ' Bottom2 moves on to the next translation only; progress advances once per
                    ' original text, at Bottom.
                    If Text.Length <= 0 Then
                        GoTo Bottom2
                    End If
                    Dim ErrorMessage As String = "Error saving to global database" & vbCrLf &
                                                    "Lang=" & LanguageID2 & vbCrLf &
                                                    "G-ID=" & StringID & vbCrLf &
                                                    "Text=" & Text
                    Dim gdbException As Exception = Nothing
                    Dim isNeutral As Boolean
                    Try
                        ' Nothing is written when this exact text already exists for the string ID
                        ' and language. Otherwise isNeutral is True only if the language has no
                        ' text at all for this string ID, so the first text stored per language
                        ' gets the flag.
                        gdb.GeneralTexts_FillByStringIDAndLanguageIDAndText(StringID, LanguageID2, Text)
                        If gdb.GeneralTexts.Count = 0 Then
                            gdb.GeneralTexts_FillByStringIDAndLanguageID(StringID, LanguageID2)
                            If gdb.GeneralTexts.Count = 0 Then
                                isNeutral = True
                            Else
                                isNeutral = False
                            End If

                            ' Add...
                            gdb.GeneralIds_FillByStringID(StringID)
                            ' The insert happens only when a GeneralIds row exists for StringID;
                            ' otherwise this translation is passed over without a message.
                            If gdb.GeneralIds.Count > 0 Then
                                Dim gdbGI As IGdbGeneralIdsRow = gdb.GeneralIds(0)
                                Dim gdbLA As IGdbLanguagesRow = gdb.Languages.FindByIetfTag(TranslationText.IetfTag)
                                Dim gdbGT As IGdbGeneralTextsRow = gdb.GeneralTexts.AddGeneralTextsRow(gdbGI, gdbLA, Text, indexOfAccelerator, isNeutral)
                                If indexOfAccelerator < 0 Then gdbGT.SetAcceleratorPositionNull()
                                gdb.GeneralTexts_Update(gdbGT)
                                ' The highest text ID after the update is used as the new row's ID
                                ' for the word index.
                                Dim ID As Integer = gdb.GeneralTexts_GetMaxTextID()
                                gdb.AddWordIndex(Text, TranslationCI.GdbNeutralId, TranslationCI.CultureInfo, ID)
                            End If
                        End If
                    Catch ex As Exception
                        gdbException = ex
                    End Try
                    ' The dialog is awaited after the Try block because VB does not allow Await
                    ' inside a Catch block.
                    If gdbException IsNot Nothing Then
                        Await ErrorMessageService.ShowErrorDialogAsync(gdbException, ErrorMessage)
                    End If
Bottom2:
                Next
Bottom:
                IncrementProgressBar()
            Next
        Catch ex As Exception
            exError = ex
        End Try

        ' Same pattern as above; the projects list is then shown whether or not an error occurred.
        If exError IsNot Nothing Then
            Await ErrorMessageService.ShowErrorDialogAsync(exError, "Unhandled error")
        End If

        ShowProjectsList()
    End Function

#End Region

#Region "Modules"

    ''' <summary>
    ''' Scans every module with a designer. Ignored modules only have their existing translations
    ''' ignored, WPF modules are scanned from their XAML, and the rest through an opened designer
    ''' window, between the pre-scan and post-scan steps.
    ''' </summary>
    Private Async Function ScanControlsAsync(MLProject As MultiLangProject.ProjectInfoEx) As Task

        Log("ScanControls()")

        ActionPreScanControlsProgressBar(MLProject, String.Format(MLString.ml_string(245, "Scanning Controls: {0}"), MLProject.ProjectName), False)
        Await ActionPreScanPropertiesAsync(MLProject)
        ActionPreScanControlsClearGrid(MLProject)
        ' Reset before the loop so that flags from an earlier scan do not carry over.
        MLProject.UsesInfragistics = False
        MLProject.UsesTelerik = False

        GetMaxMLIdForXaml(MLProject)

        For Each FormOrControl In MLProject.FormsAndControls.WithDesigner

            If MLProject.ProjectInfo.IsIgnoredModule(FormOrControl.InternalName) Then

                ' Ignore existing translations for this module
                IgnoreControlsSingleComponent(FormOrControl)
                ' Ignored and XAML modules add 10 to the progress here; the designer branch adds
                ' nothing in this method.
                With ProgressBarService.GetService()
                    .ProgressInternal += 10
                End With

            ElseIf IsWPF(FormOrControl.UiType) Then

                Await ScanSingleXamlFileAsync(FormOrControl)

                With ProgressBarService.GetService()
                    .ProgressInternal += 10
                End With

            Else

                Log("Open the designer window for " & FormOrControl.InternalName)
                Using DwInfo = GetDesignerWindowInfo(FormOrControl.MainPit, False)
                    Await WaitABit()
                    If DwInfo.HasDesigner Then
                        ' Only roots recognized as a form, control or web page are scanned; other
                        ' designer roots are left alone.
                        If RootIsFormControlWebPage(DwInfo.IDH) = True Then
                            Await ScanControlsSingleComponentAsync(FormOrControl, DwInfo.IDH, DwInfo.Doc, False)
                        End If

                        ' Set only when a designer exists, so the document is not saved when
                        ' DwInfo is disposed at End Using.
                        DwInfo.SaveOnClose = False
                    End If
                End Using
            End If

        Next

        ' Runs once, after every module has been handled.
        Await ActionPostScanControlsAsync(MLProject)

    End Function

#End Region

End Class
