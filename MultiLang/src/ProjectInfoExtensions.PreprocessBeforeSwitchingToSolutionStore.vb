' Before a project switches to a new translation store, this renumbers every string ID of the
' project's current store that also exists in the new store with different content, so that the
' two sets can later be combined without clashes. For each clashing ID it creates a fresh ID above
' both stores' maxima, copies all its translations, rewrites every reference found through the
' tool window's grid rows, and records the old ID. Old IDs are removed only after the scan. All
' the work sits between matching increment and decrement calls on the bulk-update counters of the
' store and the project info.
Imports System.Threading.Tasks
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.CodeAnalysis
Imports MultiLangBase
Imports MultiLangProject
Imports MultiLangUtil

Imports MultiLangCommon
Imports MultiLangCommon.Constants

Imports MultiLangOnline
Imports MultiLangProjectDatabase
Imports DocumentFormat.OpenXml
Imports Microsoft.CodeAnalysis.Editing
Imports System.Runtime.CompilerServices
Imports MultiLangCodeParser
Imports Microsoft.VisualStudio.LanguageServices
Imports MultiLangServices.Commands
Imports Microsoft.VisualStudio.Shell.ThreadedWaitDialogHelper
Imports MultiLangDteUtil
Imports Microsoft.CodeAnalysis.CSharp.Syntax
Imports MultiLangCodeParser.Common
Imports MultiLangCodeParser.Common.Extensions
Imports MultiLangProjectDatabase.SQLite
Imports Microsoft.VisualStudio.Text.Formatting
Imports MultiLangProjectDatabase.SqlServerCe

Partial Public Module ProjectInfoExtensions

    Private Async Function PreprocessBeforeSwitchingToSolutionStoreAsync(ByVal p As ProjectInfoEx, ByVal NewTranslationStore As ITranslationStore) As Task

        ' Bulk updating starts here and stays on until the decrements at the end, which run after
        ' every removal.
        p.TranslationStore.IncrementBulkUpdate()
        p.ProjectInfo.IncrementBulkUpdate()

        Dim UsedStringIDs As New List(Of IStringID)
        Dim StringID As Integer
        For Each Stid In p.TranslationStore.ProjectStringIDs
            StringID = Stid.ID
            Dim ExistsInOtherStore As Boolean = False
            Dim AlternateStid As IStringID = NewTranslationStore.GetStringID(StringID)
            ' An ID the new store lacks cannot clash, so it keeps its number.
            If AlternateStid Is Nothing Then Continue For ' not in new store,add to new store
            ' Two non-empty, differing resource names count as a clash at once; if either name is
            ' empty or both match, the translation texts decide.
            If Not String.IsNullOrEmpty(Stid.ResourceName) AndAlso Not String.IsNullOrEmpty(AlternateStid.ResourceName) _
                    AndAlso Not Stid.ResourceName = AlternateStid.ResourceName Then
                ExistsInOtherStore = True
            Else
                For Each t As MultiLangProjectDatabase.ITranslation In NewTranslationStore.TranslationsForID(StringID)
                    ' Only languages present in both stores are compared, and a language missing
                    ' from the current store is not a clash.
                    Dim TByLang As MultiLangProjectDatabase.ITranslation = p.TranslationStore.TranslationForIDAndLang(StringID, t.IetfTag)
                    If Not TByLang Is Nothing AndAlso Not TByLang.Text = t.Text Then
                        ExistsInOtherStore = True
                        Exit For
                    End If
                Next
            End If

            If Not ExistsInOtherStore Then Continue For

            ' For example, maxima of 120 and 250 give 251, which is above every ID in either
            ' store.
            Dim NewStringID As Integer = System.Math.Max(p.TranslationStore.MaxStringID, NewTranslationStore.MaxStringID) + 1
            Await p.TranslationStore.NewStringIDAsync(NewStringID, Stid.Comment, Stid.ResourceName)

            For Each t As MultiLangProjectDatabase.ITranslation In p.TranslationStore.TranslationsForID(StringID)
                Await p.TranslationStore.AddTranslationAsync(NewStringID, t.IetfTag, t.Text, t.Status,
                                                             New Ref(Of String)(Nothing),
                                                             New Ref(Of ITranslationStore.AddTranslationStatus)(),
                                                             New Ref(Of MultiLangProjectDatabase.ITranslation.enumTranslationStatus)())
                ' The language of each copied translation is flagged dirty.
                Languages(p).GetByIetfTag(t.IetfTag).Dirty = True
            Next

            p.Dirty = True

            Dim sNodes As New List(Of clsLanguageGridRow)
            Dim dynSourceFilePath As New Ref(Of clsLanguageGridRow)(Nothing)
            ' These are the grid rows that still refer to the old ID, and the update calls below
            ' work from them.
            sNodes = Await modGlobal.controlToolWindow.GetNodesForStringIdWithLineCheckAsync(p.TranslationStore, StringID, dynSourceFilePath)
            For Each r As clsLanguageGridRow In sNodes
                r.InvalidateRow()
            Next

            ' Each of the following calls rewrites the old ID to NewStringID in one kind of
            ' location: resource names, properties, ASP script, source code, Razor and resources.
            Await modGlobal.controlToolWindow.UpdateStringIdsHandleResourceNamesAsync(sNodes, NewStringID, Nothing, Nothing)
            Await modGlobal.controlToolWindow.UpdateStringIdsInPropertiesForNodesAsync(sNodes, NewStringID)
            Await modGlobal.controlToolWindow.UpdateStringIdsInAspScriptForNodesAsync(sNodes, NewStringID)
            Await modGlobal.controlToolWindow.UpdateStringIdsInSourceCodeForNodesAsync(sNodes, NewStringID)
            Await modGlobal.controlToolWindow.UpdateStringIdsInRazorForNodesAsync(sNodes, NewStringID)
            Await modGlobal.controlToolWindow.UpdateStringIdsInResourcesForNodesAsync(sNodes, NewStringID)

            ' The old ID is only recorded here, so that ProjectStringIDs is not changed while the
            ' loop is still going through it.
            UsedStringIDs.Add(Stid)
        Next

        ' Each recorded old ID is removed only after all of its references now point to its new
        ' number.
        For Each msid In UsedStringIDs
            Await p.TranslationStore.RemoveStringIDAsync(msid)
        Next

        Await p.TranslationStore.DecrementBulkUpdateAsync()
        Await p.ProjectInfo.DecrementBulkUpdateAsync()

    End Function

End Module
