' Stores and removes translated texts for a project and mirrors them into an optional global
' database (`gdb`), and adds an include line for a header file to a C++ project. StoreTextAsync
' writes to the project's `TranslationStore` first, then sets dirty flags, then mirrors the change
' into the global tables. The global entry is keyed by the original-culture text, whose global
' string ID is looked up or created before target-language rows are changed. DropTextAsync reads
' the original and target texts and passes them to DropText2Async, which removes the project
' translation and the matching global rows. All of these share `ExtensionData(p).OriginalCulture`,
' `gdb` and `AddInSettings`; the `gdb.GeneralTexts` table is cleared and refilled in place as a
' working buffer.
Imports System.Data.Common
Imports System.Runtime.InteropServices
Imports EnvDTE
Imports EnvDTE80
Imports System.Windows.Forms
Imports MultiLangBase
Imports MultiLangUI
Imports VSLangProj
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.TextManager.Interop
Imports MultiLangServices
Imports MultiLangProjectDatabase
Imports System.Data.SqlClient
Imports MultiLangDteUtil
Imports EnvDTEGuids = EnvDTE.Constants
Imports Prodige
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio.Editor
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Editor
Imports MultiLangCommon
Imports MultiLangProject


Partial Public Module ProjectInfoExtensions


    ''' <summary>
    ''' Returns the add status reported by the translation store, or `Cancelled` when the license
    ''' check fails. Errors in the global-database part are caught and shown, so they never change
    ''' the returned status or undo the project-store write.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Async Function StoreTextAsync(p As ProjectInfoEx, ByVal StringID As Integer, mci As MyCultureInfo, ByVal Text As String, ByVal TranslationStatus As ITranslation.enumTranslationStatus) As Task(Of ITranslationStore.AddTranslationStatus)

        ' These `Ref` wrappers act as output parameters for AddTranslationAsync, which fills in
        ' the previous text, the add outcome and the prior translation status.
        Dim PreviousTranslation As New Ref(Of String)(Nothing)
        Dim AddStatus As New Ref(Of ITranslationStore.AddTranslationStatus)
        Dim OldTransStatus As New Ref(Of ITranslation.enumTranslationStatus)

        ' `IsNot` compares references here, so the license check runs only when unlicensed and the
        ' culture object is not the project's original culture.
        If Not LicenseService.IsLicensed AndAlso mci IsNot ExtensionData(p).OriginalCulture Then
            Dim b As Boolean
            b = Not Await LicenseCheckAsync(p, TranslationStatus)
            If b Then
                'Trial period expired
                Return ITranslationStore.AddTranslationStatus.Cancelled
            End If
        End If

        ' The string ID must exist in the store before a translation can be attached to it, so a
        ' missing ID is created here and logged.
        If p.TranslationStore.GetStringID(StringID) Is Nothing Then
            Log("Fixing unexpected error by adding new StringID {0} to project database", StringID)
            Await p.TranslationStore.NewStringIDAsync(StringID)
        End If
        Log("StoreText ID={0}, IetfTag={1}, Text = {2}", StringID, mci.CultureInfo.Name, Text)
        Dim t As ITranslation
        t = Await p.TranslationStore.AddTranslationAsync(StringID, mci.IetfTag, Text, TranslationStatus, PreviousTranslation, AddStatus, OldTransStatus)
        ' With the import-sets-status option on, an imported text in a non-original culture gets
        ' the import status even when AddTranslationAsync reported it as identical.
        If TranslationStatus = ITranslation.enumTranslationStatus.tsExcelImport AndAlso AddInSettings.ImportSetStatusOfAllTexts AndAlso mci IsNot ExtensionData(p).OriginalCulture Then
            'if text was imported from file and import set status flag, set to spreadsheet import even when unchanged
            Await p.TranslationStore.SetTranslationStatusAsync(t, ITranslation.enumTranslationStatus.tsExcelImport)
        End If
        ' Dirty flags are set only when the text actually changed. Managed projects also flag the
        ' culture and its language entry. Other projects flag the project unless the text came
        ' from an imported localization.
        If AddStatus.Value <> ITranslationStore.AddTranslationStatus.IdenticalText Then
            If p.ManagedCode Then
                p.Dirty = True
                mci.Dirty = True
                If Languages(p).GetByIetfTag(mci.IetfTag) IsNot Nothing Then Languages(p).GetByIetfTag(mci.IetfTag).Dirty = True
            ElseIf TranslationStatus <> ITranslation.enumTranslationStatus.tsImportedLocalization Then
                p.Dirty = True
            End If
        End If
        ' This check uses the status before the update, so it runs even when the new text was
        ' identical.
        If OldTransStatus.Value = ITranslation.enumTranslationStatus.tsOutOfDate Then
            CheckPreviousTextComment(p, StringID)
        End If

        ' Texts that came from the global database or from online translation are not written
        ' back. Nothing is written either without a changed text, a known original culture, an
        ' available `gdb` and the store-all setting.
        Try
            'Project database -> global database
            If AddStatus.Value <> ITranslationStore.AddTranslationStatus.IdenticalText AndAlso ExtensionData(p).OriginalCulture IsNot Nothing AndAlso _
                TranslationStatus <> MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsGlobalDatabase AndAlso _
                TranslationStatus <> MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOnlineTranslation AndAlso gdb IsNot Nothing AndAlso AddInSettings.GlobalDBStoreAll Then

                ' Empty texts and texts longer than the global column limit are skipped without
                ' error.
                If Text.Length > 0 AndAlso Text.Length <= gdb.GeneralTexts.MaxTextLength Then
                    Dim GlobalStringId As Integer
                    Dim OriginalText As String
                    Dim TextIndex As Integer
                    Dim GlobalTextId As Integer
                    Dim PreferredTranslation As Boolean
                    PreferredTranslation = False

                    ' Both the original culture's neutral language and the target culture are
                    ' registered in `gdb`, so their IDs are valid for the queries below.
                    ExtensionData(p).OriginalCulture.AddNeutralToGdb()
                    mci.AddToGdb()
                    ' Runs only when the string ID holds at least two translations. The global
                    ' lookup key is the original-language text, not the text being stored.
                    If p.TranslationStore.CountForId(StringID) >= 2 Then
                        'find the original text and look it up in the GDB
                        Dim t2 As ITranslation
                        t2 = p.TranslationStore.TranslationForIDAndLang(StringID, ExtensionData(p).OriginalCulture.CultureInfo.Name)
                        If t2 IsNot Nothing Then
                            OriginalText = t2.Text
                            If Not String.IsNullOrEmpty(OriginalText) AndAlso OriginalText.Length <= gdb.GeneralTexts.MaxTextLength Then
                                ' `VB.Replace` with start 1 and count 1 removes only the first
                                ' "&". For example, "&File && Edit" becomes "File && Edit".
                                OriginalText = VB.Replace(OriginalText, "&", "", 1, 1)
                                If Not String.IsNullOrEmpty(OriginalText) Then
                                    ' The table is cleared before filling, so index 0 below is a
                                    ' row from this lookup and not a leftover.
                                    gdb.GeneralTexts.Clear()
                                    gdb.GeneralTexts_FillByNeutralIDAndText(ExtensionData(p).OriginalCulture.GdbNeutralId, OriginalText)
                                    If gdb.GeneralTexts.Count > 0 Then
                                        GlobalStringId = gdb.GeneralTexts(0).StringID
                                        Log("Found in GDB with global string ID {0} for neutral language ID 0x{1:X8}", GlobalStringId, ExtensionData(p).OriginalCulture.GdbNeutralId)
                                    Else
                                        ' The original text is not yet in the global database, so
                                        ' it is saved as a new global string. `GlobalStringId` and
                                        ' `TextIndex` start at -1, and the `>= 0` check below
                                        ' decides whether work continues.
                                        ExtensionData(p).OriginalCulture.AddToGdb()
                                        Dim LanguagesRow As IGdbLanguagesRow
                                        LanguagesRow = gdb.Languages.FindByLanguageID(ExtensionData(p).OriginalCulture.GdbLanguageId)
                                        TextIndex = -1
                                        GlobalStringId = -1
                                        gdb.SaveString(GlobalStringId, TextIndex, LanguagesRow, OriginalText)
                                    End If
                                    If GlobalStringId >= 0 Then
                                        TextIndex = -1
                                        If Not String.IsNullOrEmpty(PreviousTranslation.Value) Then
                                            PreviousTranslation.Value = VB.Replace(PreviousTranslation.Value, "&", "", 1, 1)
                                        End If
                                        Dim AcceleratorPos As Integer
                                        ' `NewText` drops every "&", while `AcceleratorPos` is the
                                        ' index of the first "&" in the raw text. For example,
                                        ' "Op&en" gives "Open" and position 2; with no "&" the
                                        ' position is -1.
                                        Dim NewText As String = Text.Replace("&", "")
                                        Dim PrevText As String = If(PreviousTranslation.Value Is Nothing, "", PreviousTranslation.Value.Replace("&", ""))

                                        AcceleratorPos = Text.IndexOf("&"c)
                                        Dim Count As Integer
                                        ' This counts the target-language texts already attached
                                        ' to this global string. Zero means a fresh row is added
                                        ' and marked preferred.
                                        Count = gdb.GeneralTexts_GetCountForStringIDAndLanguageID(mci.GdbLanguageId, GlobalStringId)
                                        If Count = 0 Then
                                            'add new text
                                            PreferredTranslation = True
                                        Else
                                            'update old text
                                            Dim rows As IGdbGeneralTexts
                                            Dim rows2 As IGdbGeneralTexts
                                            ' `rows` holds the entries matching the previous
                                            ' translation and `rows2` holds those matching the new
                                            ' text, both for this global string and language.
                                            rows = gdb.GeneralTexts_GetDataByStringIDAndLanguageIDAndText(GlobalStringId, mci.GdbLanguageId, PrevText)
                                            rows2 = gdb.GeneralTexts_GetDataByStringIDAndLanguageIDAndText(GlobalStringId, mci.GdbLanguageId, NewText)
                                            If rows.Count > 1 Then
                                                'drop duplicate
                                                For i As Integer = rows.Count - 1 To 1 Step -1
                                                    If rows(i).PreferredTranslation Then PreferredTranslation = True
                                                    rows(i).DeleteMe()
                                                Next
                                            End If
                                            If rows2.Count > 1 Then
                                                'drop duplicate
                                                For i As Integer = rows2.Count - 1 To 1 Step -1
                                                    If rows2(i).PreferredTranslation Then PreferredTranslation = True
                                                    rows2(i).DeleteMe()
                                                Next
                                            End If
                                            ' When the new text already exists, the old row is
                                            ' deleted if it is a different record, and the
                                            ' existing new row takes over its preferred flag and
                                            ' text ID.
                                            If rows2.Count > 0 Then
                                                'remove old text entry
                                                If rows.Count > 0 AndAlso rows(0).TextID <> rows2(0).TextID Then
                                                    Log("Removing old text from GDB")
                                                    If rows(0).PreferredTranslation Then PreferredTranslation = True
                                                    rows(0).DeleteMe()
                                                End If
                                                If rows2(0).PreferredTranslation Then PreferredTranslation = True
                                                rows2(0).PreferredTranslation = PreferredTranslation
                                                GlobalTextId = rows2(0).TextID
                                            ElseIf rows.Count > 0 Then
                                                ' When only the old text exists, that row is
                                                ' rewritten in place with the new text and
                                                ' accelerator position, so it keeps its text ID.
                                                Log("Replacing old text in GDB")
                                                rows(0).LanguageText = NewText
                                                If AcceleratorPos < 0 Then
                                                    rows(0).SetAcceleratorPositionNull()
                                                Else
                                                    rows(0).AcceleratorPosition = AcceleratorPos
                                                End If
                                                If rows(0).PreferredTranslation Then PreferredTranslation = True
                                                rows(0).PreferredTranslation = PreferredTranslation
                                                GlobalTextId = rows(0).TextID
                                            Else
                                                'to trigger adding entry
                                                Count = 0
                                            End If
                                            ' Both row sets are written back, which commits the
                                            ' deletions and edits made above.
                                            gdb.GeneralTexts_Update(rows)
                                            gdb.GeneralTexts_Update(rows2)
                                        End If
                                        If Count = 0 Then
                                            gdb.GeneralTexts.Clear()
                                            Log("Adding new record to GDB")
                                            Dim LanguagesRow As IGdbLanguagesRow
                                            LanguagesRow = gdb.Languages.FindByLanguageID(mci.GdbLanguageId)
                                            ' A row is added only if the global string has a
                                            ' `GeneralIds` entry. Otherwise nothing is added and
                                            ' `GlobalTextId` stays 0.
                                            Dim GeneralIdRows As IGdbGeneralIds = gdb.GeneralIds_GetDataByStringID(GlobalStringId)
                                            If GeneralIdRows.Count > 0 Then
                                                Dim GeneralIdsRow As IGdbGeneralIdsRow
                                                Dim GeneralTextsRow As IGdbGeneralTextsRow

                                                GeneralIdsRow = GeneralIdRows(0)
                                                ' The row is created with the raw position, so -1 is
                                                ' stored first and then replaced by null to mean "no
                                                ' accelerator".
                                                GeneralTextsRow = gdb.GeneralTexts.AddGeneralTextsRow(GeneralIdsRow, LanguagesRow, NewText, AcceleratorPos, PreferredTranslation)
                                                If AcceleratorPos < 0 Then
                                                    GeneralTextsRow.SetAcceleratorPositionNull()
                                                End If
                                                gdb.GeneralTexts_Update(GeneralTextsRow)
                                                ' The new row's ID is taken as the table's maximum
                                                ' text ID after the update, which relies on it being
                                                ' the newest row.
                                                GlobalTextId = gdb.GeneralTexts_GetMaxTextID
                                            End If
                                        End If
                                        ' Every path with a valid global string ID indexes the new
                                        ' text's words against `GlobalTextId`, including the
                                        ' update paths.
                                        gdb.AddWordIndex(NewText, mci.GdbNeutralId, mci.CultureInfo, GlobalTextId)
                                    End If
                                End If
                            End If
                        End If
                    End If


                End If
            End If
        Catch ex As Exception
            ' The global-database failure is only reported, and the method still returns the
            ' store's status.
            MultiLangServices.ErrorMessageService.ShowErrorDialog(ex, "Error storing to global database")
        End Try
        Return AddStatus.Value

    End Function

    ''' <summary>
    ''' Reads the original-culture text (empty if missing) and the target text, and hands both to
    ''' DropText2Async only when a target translation exists. The result tells whether there was one
    ''' to drop.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Async Function DropTextAsync(ByVal p As ProjectInfoEx, ByVal StringID As Integer, ByVal mci As MyCultureInfo) As Task(Of Boolean)
        Dim OriginalText As String
        Dim DeletedText As String
        Dim t As ITranslation

        t = p.TranslationStore.TranslationForIDAndLang(StringID, ExtensionData(p).OriginalCulture.CultureInfo.Name)
        If t IsNot Nothing Then OriginalText = t.Text Else OriginalText = ""

        Dim TextExists As Boolean

        t = p.TranslationStore.TranslationForIDAndLang(StringID, mci.CultureInfo.Name)
        If t IsNot Nothing Then
            TextExists = True
            DeletedText = t.Text
        Else
            TextExists = False
            DeletedText = ""
        End If

        If TextExists Then
            Await DropText2Async(p, StringID, mci, OriginalText, DeletedText)
        End If

        Return TextExists

    End Function


    'pass in deleted text to update global database end user dictionary if necessary
    <System.Runtime.CompilerServices.Extension()>
    Public Async Function DropText2Async(ByVal p As ProjectInfoEx, ByVal StringID As Integer, ByVal mci As MyCultureInfo, ByVal OriginalText As String, ByVal DeletedText As String) As Task


        ' The translation is looked up again, so a call for an already removed text returns
        ' without side effects.
        Dim t As ITranslation
        t = p.TranslationStore.TranslationForIDAndLang(StringID, mci.CultureInfo.Name)
        If t Is Nothing Then Exit Function
        Log("Dropping translation << {0} >> for StringID {1} Language {2}", DeletedText, StringID, mci.CultureInfo.DisplayName)
        Await p.TranslationStore.RemoveTranslationAsync(t)

        ' Unlike StoreTextAsync, the dirty flags here are set without checking the project kind.
        p.Dirty = True
        mci.Dirty = True
        If Languages(p).GetByIetfTag(mci.IetfTag) IsNot Nothing Then Languages(p).GetByIetfTag(mci.IetfTag).Dirty = True
        ' Global cleanup needs both texts to be non-empty and the target language ID to differ
        ' from the original culture's neutral ID.
        If gdb IsNot Nothing AndAlso AddInSettings.GlobalDBStoreAll AndAlso OriginalText.Length > 0 AndAlso DeletedText.Length > 0 AndAlso mci.GdbLanguageId <> ExtensionData(p).OriginalCulture.GdbNeutralId Then
            Dim GeneralTextRowsByNeutralID As IGdbGeneralTexts
            Dim GeneralTextRowsByStringIDAndLanguageID As IGdbGeneralTexts
            ' Only the first "&" is removed from each text, matching how StoreTextAsync strips the
            ' original text before lookup.
            OriginalText = VB.Replace(OriginalText, "&", "", 1, 1)
            DeletedText = VB.Replace(DeletedText, "&", "", 1, 1)

            ' For every global string whose neutral text equals the original, target-language rows
            ' with the deleted text are removed and the deletions are written back. For example,
            ' original "Open" with deleted "Öffnen" drops each "Öffnen" row under every global
            ' "Open".
            GeneralTextRowsByNeutralID = gdb.GeneralTexts_GetDataByNeutralIDAndText(ExtensionData(p).OriginalCulture.GdbNeutralId, OriginalText)
            For Each rowGeneral As IGdbGeneralTextsRow In GeneralTextRowsByNeutralID
                GeneralTextRowsByStringIDAndLanguageID = gdb.GeneralTexts_GetDataByStringIDAndLanguageIDAndText(rowGeneral.StringID, mci.GdbLanguageId, DeletedText)
                For Each rowstringid As IGdbGeneralTextsRow In GeneralTextRowsByStringIDAndLanguageID
                    rowstringid.DeleteMe()
                Next
                gdb.GeneralTexts_Update(GeneralTextRowsByStringIDAndLanguageID)
            Next
        End If
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Async Function IncludeMlHeaderFile(p As ProjectInfoEx, ByVal MLHeaderName As String) As Task
        Dim ProjItem As ProjectItem

        ' Project items and edit points are COM objects, so the work switches to the UI thread
        ' first.
        Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
        ProjItem = Await Find_StdAfx_h_or_pch_h_ProjectItemAsync(p)
        ' Projects without a stdafx.h or pch.h item are left unchanged.
        If ProjItem Is Nothing Then Exit Function
        Using tw As New TextViewWrapper(ProjItem, False)
            Dim ep As EditPoint
            ep = tw.StartEditPoint
            ' The search starts at the top of the document, so any earlier occurrence of the
            ' header name counts as already included and stops the insertion.
            If ep.FindPattern(MLHeaderName) Then Exit Function 'already included
            ' The file is opened in the editor before the edit point is moved to the end and the
            ' new line is inserted.
            oDte.ExecuteCommand("File.OpenFile """ + ProjItem.FileNames(0) + """")
            ep.EndOfDocument()
            ' The leading line break puts the directive on its own line. For example, "ml.h"
            ' appends `#include "ml.h"`; the file is then saved.
            Await tw.InsertLineAsync(ep, vbCrLf & "#include """ & MLHeaderName & """")
            tw.Save()
        End Using
    End Function

End Module
