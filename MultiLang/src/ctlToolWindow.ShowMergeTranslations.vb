' Merges duplicate string IDs picked in a dialog, and separately stores resources whose texts were
' changed. For each chosen merge item, the merge finds the grid rows using the old ID and rewrites
' every reference to the new ID. It then updates the original text, removes the old ID from its
' translation store and invalidates those rows. Afterwards, touched projects are checked for
' inconsistent case, and projects sharing a merge item's store are marked dirty and have their
' resources stored.
Option Explicit On
Option Strict On

Imports AODL.Document.Styles
Imports Microsoft.Office.Interop
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Threading
Imports MultiLang.clsLanguageGridRow
Imports MultiLang.VSX
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangCS
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangUI
Imports MultiLangUtil
Imports ResFileUtil
Imports System.Collections.Immutable
Imports System.ComponentModel
Imports System.Globalization
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports ErrorHandler = MultiLangUtil.ErrorHandler
Imports StopWatch = MultiLangUtil.StopWatch
Imports StringComparison = System.StringComparison
Imports TextBox = System.Windows.Forms.TextBox

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

    Private Async Function ShowMergeTranslationsAsync(OriginalCulture As CultureInfo, Optional SpecificProject As ProjectInfoEx = Nothing, Optional SpecificStringID As Integer = -1, Optional CaseSensitive As Boolean = False) As Task

        Dim Result As DialogResult = DialogResult.Cancel
        Dim MergeItems As IList(Of clsMergeItem) = Nothing

        ' The dialog is a Windows Forms form, so it is created and shown only after switching to
        ' the main thread.
        Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

        Using frm As New frmMergeDuplicateStringIDs2
            Dim TupleResult = Await frm.MergeTranslationsAsync(OriginalCulture, SpecificProject, SpecificStringID, CaseSensitive)
            Result = TupleResult.Item1
            MergeItems = TupleResult.Item2
        End Using

        ' A cancelled dialog or a missing item list ends the merge before anything is changed.
        If (Result <> DialogResult.OK OrElse
            MergeItems Is Nothing) Then Return

        ' A HashSet keeps each project once, even when several merge items touch it, so the case
        ' check below runs once per project.
        Dim ChangedProjects As New HashSet(Of ProjectInfoEx)

        Dim ChangedNodes = New List(Of clsLanguageGridRow)
        For Each MergeItem As clsMergeItem In MergeItems
            Dim StringID = MergeItem.Translation.ID
            Dim NewStringID = MergeItem.NewStringID

            Dim nodes As New Ref(Of clsLanguageGridRow)(Nothing)
            ' Collects every row that currently uses the old ID; the same list drives all the
            ' rewrite passes below.
            Dim NodesWithThisStringID = Await GetNodesForStringIdWithLineCheckAsync(MergeItem.TranslationStore, StringID, nodes)
            ChangedProjects.UnionWith(NodesWithThisStringID.Select(Function(x) x.MLProject))

            ' Each pass gets the same rows and new ID. Resource names are handled first, then
            ' source code, Razor, ASP script, properties and resources.
            Await UpdateStringIdsHandleResourceNamesAsync(NodesWithThisStringID, NewStringID, Nothing, NodesWithThisStringID)
            Await UpdateStringIdsInSourceCodeForNodesAsync(NodesWithThisStringID, NewStringID)
            Await UpdateStringIdsInRazorForNodesAsync(NodesWithThisStringID, NewStringID)
            Await UpdateStringIdsInAspScriptForNodesAsync(NodesWithThisStringID, NewStringID)
            Await UpdateStringIdsInPropertiesForNodesAsync(NodesWithThisStringID, NewStringID)
            Await UpdateStringIdsInResourcesForNodesAsync(NodesWithThisStringID, NewStringID)

            Await UpdateOriginalStringDirtyNodesAsync(NodesWithThisStringID, MergeItem.NewText)

            ' The old ID is removed only after all references to it are rewritten. A lookup that
            ' returns Nothing means there is nothing to remove.
            Dim Str = MergeItem.TranslationStore.GetStringID(StringID)
            If (Str IsNot Nothing) Then
                Await MergeItem.TranslationStore.RemoveStringIDAsync(Str)
            End If


            InvalidateNodes(NodesWithThisStringID)
            ChangedNodes.AddRange(NodesWithThisStringID)

        Next

        For Each p In ChangedProjects
            p.CheckForInconsistentCase
        Next

        ' Join yields a project once for every merge item whose store matches its own. With two
        ' such items, the project is marked dirty and stored twice, each time with the rows
        ' changed by all items.
        For Each MLProject As ProjectInfoEx In ActiveProjects.Join(MergeItems, Function(x) x.TranslationStore, Function(y) y.TranslationStore, Function(JoinedProject, MergeItem) JoinedProject)
            MLProject.Dirty = True
            For Each Language In MLProject.Languages
                Language.Dirty = True
            Next
            Await StoreDirtyResourcesAsync(ChangedNodes, MLProject)
            MLProject.CheckForInconsistentCase
        Next


    End Function


    ''' <summary>
    ''' Visual Basic does not allow Await inside a Catch block, so the exception is captured and
    ''' reported after the Try ends.
    ''' </summary>
    Private Async Function Execute_Command_show_conflicted_translations() As Task

        Dim ex As Exception = Nothing

        Try

            Await ShowConflictedTranslations(MenuCommandProject.OriginalCultureInfo,
                                       MenuCommandProject)

        Catch ex

        End Try

        If (ex IsNot Nothing) Then
            Await ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End If

    End Function

    ''' <summary>
    ''' Finds the rows of the project whose texts were modified and stores their resources.
    ''' </summary>
    Private Async Function ShowConflictedTranslations(OriginalCulture As CultureInfo, SpecificProject As ProjectInfoEx, Optional SpecificStringID As Integer = -1) As Task

        Dim ModifiedNodes = Await CheckForModifiedTextsAsync(SpecificProject)

        Await StoreDirtyResourcesAsync(ModifiedNodes, SpecificProject)

    End Function




End Class
