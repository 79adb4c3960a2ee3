' Handles two grid actions: setting the translation status of chosen rows from a shared context
' menu, and filling missing translations through an online translator. The status handler groups
' the chosen rows by translation store and writes the new status to each translation in the
' clicked column's language. Online translation reduces the enabled rows to one per string id. For
' each selected target language, it queues texts that have no translation yet and sends them in
' size-limited batches through ProcessPendingOnlineTranslationsAsync, which saves the results. A
' failed batch ends the whole run, and the projects list is shown again on every exit.
Option Compare Text

Imports EnvDTE
Imports EnvDTE80
Imports System.Drawing
Imports System.Web
Imports System.Xaml
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Classification
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.TextManager.Interop
Imports Microsoft.Win32
Imports MultiLang.My
Imports MultiLangCodeParser
Imports MultiLangBase.ExtensionMethodsBase
Imports GridTextInfo = MultiLangCodeParser.modParserBase.GridTextInfo
Imports mp = MultiLangProject.ExtensionMethods
Imports ExtensionMethods1 = MultiLangProject.ExtensionMethods1
Imports UIElement = MultiLangProject.UIElement
Imports ExtensionMethods = MultiLangProjectDatabase.ExtensionMethods
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports ErrorMessageService = MultiLangServices.ErrorMessageService
Imports LicenseService = MultiLangServices.LicenseService
Imports RegistryUtil = MultiLangServices.RegistryUtil
Imports VisualStudioServices = MultiLangServices.VisualStudioServices
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports DialogResult = System.Windows.Forms.DialogResult
Imports Keys = System.Windows.Forms.Keys
Imports CancelEventArgs = System.ComponentModel.CancelEventArgs
Imports VSDocument = MultiLangDteUtil.VSDocument

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Edit menu for string grid"

    ''' <summary>
    ''' One handler serves seven menu items, and the sender decides the status. The two items for
    ''' online and imported status need a license; without one, Licensed is False and no status is
    ''' written.
    ''' </summary>
    Private Async Sub cmiTranslationStatus_Click(sender As Object, e As EventArgs) _
        Handles cmiOriginalText.Click, cmiEdited.Click,
        cmiGlobalDatabase.Click, cmiSpreadsheetImport.Click,
        cmiOnlineTranslation.Click, cmiImportedLocalization.Click,
        cmiOutOfDate.Click
        ' Any exception is held here and reported after the Try block through
        ' ShowErrorAndCleanUpAsync.
        Dim caughtEx As Exception = Nothing
        Try
            Dim Licensed = True
            ' Nothing gives the enum's zero value. It stays that way only on the unlicensed path,
            ' where it is never used.
            Dim TranslationStatus As ITranslation.enumTranslationStatus = Nothing
            If sender Is cmiOriginalText Then
                TranslationStatus = ITranslation.enumTranslationStatus.tsOriginalText
            ElseIf sender Is cmiEdited Then
                TranslationStatus = ITranslation.enumTranslationStatus.tsEdited
            ElseIf sender Is cmiGlobalDatabase Then
                TranslationStatus = ITranslation.enumTranslationStatus.tsGlobalDatabase
            ElseIf sender Is cmiSpreadsheetImport Then
                TranslationStatus = ITranslation.enumTranslationStatus.tsExcelImport
            ElseIf sender Is cmiOutOfDate Then
                TranslationStatus = ITranslation.enumTranslationStatus.tsOutOfDate
            ElseIf sender Is cmiOnlineTranslation Then
                If LicenseService.IsLicensed Then
                    TranslationStatus = ITranslation.enumTranslationStatus.tsOnlineTranslation
                Else
                    Licensed = False
                End If
            ElseIf sender Is cmiImportedLocalization Then
                If LicenseService.IsLicensed Then
                    TranslationStatus = ITranslation.enumTranslationStatus.tsImportedLocalization
                Else
                    Licensed = False
                End If
            End If

            Dim SelectedNodes As New List(Of clsLanguageGridRow)
            ' If the right-clicked row is not part of the selection, it is changed alone;
            ' otherwise every selected translatable row in that grid is changed.
            If Not MouseClickNode.Selected Then
                SelectedNodes.Add(MouseClickNode)
            Else
                GetSelectedTranslatableNodes(MouseClickGrid, SelectedNodes)
            End If

            ' Rows can belong to different projects, so the work is split by translation store,
            ' and the hash set visits each store once.
            Dim SelectedProjects = SelectedNodes.Select(Function(x) x.MLProject.TranslationStore) _
                    .ToHashSet

            For Each ts In SelectedProjects
                Dim ts1 = ts
                ' Keeps this store's rows whose node type is enabled and whose StringId is not -1.
                ' The hash set removes ids that appear in several rows.
                Dim SelectedStringIDs = SelectedNodes.
                    Where(Function(x) ts1.Equals(x.MLProject.TranslationStore)).
                    Where(Function(x) modGlobal.IsEnabled(x.NodeType)).
                    Where(Function(x) x.StringId <> -1).
                    Select(Function(x) x.StringId).ToHashSet()

                If Not Licensed Then
                    Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(1281,
                        "This is not allowed in the trial version, because it can be used to circumvent the limitations in this version."))
                Else
                    For Each StringId In SelectedStringIDs
                        ' The lookup uses the language of the clicked column. A string with no
                        ' translation in that language is skipped, and no translation is created.
                        Dim translation = ts.TranslationForIDAndLang(StringId, MouseClickIetfTag)
                        If translation Is Nothing Then
                            Continue For
                        End If
                        Dim PrevTranslationStatus = translation.Status

                        ' The store is written only when the status really changes. When a
                        ' translation leaves tsOutOfDate, CheckPreviousTextComment2 runs for its
                        ' id.
                        If PrevTranslationStatus <> TranslationStatus Then
                            Await ts.SetTranslationStatusAsync(translation, TranslationStatus)

                            If PrevTranslationStatus = ITranslation.enumTranslationStatus.tsOutOfDate Then
                                modTranslationStoreUtil.CheckPreviousTextComment2(ts, StringId)
                            End If
                        End If
                    Next
                    ' Rows are invalidated only after all status writes for this store have
                    ' finished.
                    For Each StringId In SelectedStringIDs
                        InvalidateNodesForStringId(ts, StringId)
                    Next
                End If

            Next
        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Sub

    ''' <summary>
    ''' Exits early when the project has no original language or no enabled rows; the Finally block
    ''' still calls ShowProjectsList in those cases.
    ''' </summary>
    Private Async Function DoOnlineTranslationAsync(MLProject As MultiLangProject.ProjectInfoEx, TranslatorWrapper As MultiLangOnline.ITranslatorService, dirtyNodes As List(Of clsLanguageGridRow)) As Task
        Try
            Dim OriginalLang = Await MLProject.OriginalLanguageAsync
            Dim TotalLanguages As Integer = 0
            If OriginalLang Is Nothing Then
                Exit Function
            End If

            TranslatorWrapper.OpenConnection()

            modGlobal.MultiUseInfo.ApplyToAll = False

            Dim AllNodes As List(Of clsLanguageGridRow) = GetEnabledNodesForProjectAllGrids(MLProject, False)

            If AllNodes.Count = 0 Then
                Exit Function
            End If

            Dim nodeIDs As New HashSet(Of Integer)
            ' Walks backwards so RemoveAt never shifts rows not yet visited, and the last row of
            ' each id survives. For example, ids [5,7,5] become [7,5].
            For iNode = AllNodes.Count - 1 To 0 Step -1
                Dim id = AllNodes(iNode).StringId
                If nodeIDs.Contains(id) Then
                    AllNodes.RemoveAt(iNode)
                Else
                    nodeIDs.Add(id)
                End If
            Next
            nodeIDs = Nothing

            Dim OnlineLanguages As New List(Of MyCultureInfo)
            Dim OnlineEnglishLanguages As New List(Of MyCultureInfo)
            ' Targets are the selected non-original languages. Those with an empty FallbackIetfTag
            ' come first, and those with a fallback are appended after them.
            For Each Lang In MLProject.Languages
                If Not MLProject.IsOriginalLanguage(Lang) AndAlso Lang.Selected Then
                    TotalLanguages += 1
                    If Lang.FallbackIetfTag.IsNullOrEmpty Then
                        OnlineLanguages.Add(Lang)
                    Else
                        OnlineEnglishLanguages.Add(Lang)
                    End If
                End If
            Next

            OnlineLanguages.AddRange(OnlineEnglishLanguages)
            OnlineEnglishLanguages = Nothing

            If TotalLanguages > 0 Then
                ShowProgressBar()
                ' The total is rows times languages, for example 40 rows × 3 languages = 120.
                ' IncrementProgressBar runs once per row per language, including skipped rows, so
                ' the bar reaches the total.
                InitProgressBar(AllNodes.Count * TotalLanguages, MLString.ml_string(1386, "Translating online"))

                For Each ToLanguage In OnlineLanguages
                    ' Selected is checked again on each pass, after the awaits of earlier
                    ' languages.
                    If Not ToLanguage.Selected Then
                        Continue For
                    End If

                    Dim PendingNodes As New List(Of clsLanguageGridRow)
                    Dim TargetIetfTag = ToLanguage.IetfTag
                    ' Returns a second tag. A translation stored under it, when it is non-empty,
                    ' also counts as existing.
                    Dim TargetCultureTag = ToLanguage(MLProject)

                    Dim totalLen = 0

                    For Each node In AllNodes
                        ' Rows with empty original text are never sent. Existing translations
                        ' under either tag are left untouched, so only missing ones are filled.
                        If node.OriginalText.Length > 0 Then
                            Dim translation = MLProject.TranslationStore.TranslationForIDAndLang(node.StringId, TargetIetfTag)
                            If translation Is Nothing AndAlso TargetCultureTag.Length > 0 Then
                                translation = MLProject.TranslationStore.TranslationForIDAndLang(node.StringId, TargetCultureTag)
                            End If

                            If translation Is Nothing Then
                                ' Fills TextForOnlineTranslation, which the batch size check and
                                ' the batch itself read.
                                PreProcessOnlineTranslation(node)
                                ' The current batch is flushed before adding a text that would
                                ' push it past 1000 characters, or once it holds 128 texts. For
                                ' example, pending 950 plus a new 80 gives 1030, so the 950 are
                                ' sent and the 80 start a new batch.
                                If (totalLen + node.TextForOnlineTranslation.Length > 1000 OrElse
                                    PendingNodes.Count >= 128) Then
                                    ' A False result stops all remaining batches and languages.
                                    If Not Await ProcessPendingOnlineTranslationsAsync(PendingNodes, TranslatorWrapper, OriginalLang, ToLanguage, dirtyNodes) Then Exit Function
                                    PendingNodes.Clear()
                                    totalLen = 0
                                End If

                                totalLen += node.TextForOnlineTranslation.Length
                                PendingNodes.Add(node)
                            End If
                        End If
                        IncrementProgressBar()
                    Next

                    ' Sends the final partial batch for this language.
                    If PendingNodes.Count > 0 Then
                        If Not Await ProcessPendingOnlineTranslationsAsync(PendingNodes, TranslatorWrapper, OriginalLang, ToLanguage, dirtyNodes) Then Exit Function
                        PendingNodes.Clear()
                        totalLen = 0
                    End If
                Next

            End If

        Finally
            ' Runs on every exit path, including early exits and failed batches.
            ShowProjectsList()
        End Try
    End Function

    ''' <summary>
    ''' Sends one batch of texts to the translator and saves each result. Results are matched to
    ''' PendingNodes by position. When the translator fails, nothing is saved, its status is shown and
    ''' False is returned.
    ''' </summary>
    Private Async Function ProcessPendingOnlineTranslationsAsync(PendingNodes As List(Of clsLanguageGridRow),
                                                                 ts As MultiLangOnline.ITranslatorService,
                                                                 FromLanguage As MyCultureInfo,
                                                                 ToLanguage As MyCultureInfo,
                                                                 dirtyNodes As List(Of clsLanguageGridRow)) As Task(Of Boolean)
        ' Inputs are built in PendingNodes order, because results are matched back by index.
        Dim TranslatableStrings As New List(Of String)
        Dim TranslatedStrings As New List(Of String)
        For iPendingNode = 0 To PendingNodes.Count - 1
            TranslatableStrings.Add(PendingNodes(iPendingNode).TextForOnlineTranslation)
        Next

        Dim TranslationSucceeded = False
        Try
            ' The translator fills TranslatedStrings in place, using the CultureInfo of each
            ' language.
            TranslationSucceeded = Await ts.ProcessTranslations(TranslatableStrings,
                                                                          TranslatedStrings,
                                                                          FromLanguage.CultureInfo,
                                                                          ToLanguage.CultureInfo)
        Catch ex As Exception
            ' A refused key or an unreachable service, as the translator check reports it.
            ts.Status = MultiLangOnline.enumTranslatorStatus.tsServiceNotAvailable
        End Try
        If Not TranslationSucceeded Then
            Await ErrorMessageService.ShowMessageAsync(OnlineTranslationStatusText(ts.Status))
            Return False
        End If
        ' A count mismatch returns False with no message, which still makes the caller stop.
        If TranslatedStrings.Count <> PendingNodes.Count Then Return False

        For iRow = 0 To PendingNodes.Count - 1
            ' Each result is saved in order with its row index.
            Await SaveOnlineTranslationAsync(iRow, PendingNodes(iRow),
                                                   TranslatedStrings(iRow),
                                                   ToLanguage,
                                                   dirtyNodes)
        Next
        Return True
    End Function

#End Region

End Class
