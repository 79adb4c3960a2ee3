' Writes an edited text for one grid row back into the project's translation store, either for a
' single language or for every language of the project. Both methods first re-resolve the row and
' every row sharing its string id through GetNodesForStringIdWithLineCheckAsync, and cancel if the
' row has disappeared. They then decide which rows take part in the change, store the text, and
' refresh the affected controls and grid rows. The caller-supplied dirtyNodes list collects the
' rows to refresh. The shared Cancelled flag is both read and set, so every later step is skipped
' once any step cancels.
Option Explicit On
Option Strict On
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.Shell.Interop
Imports System.ComponentModel
Imports Microsoft.VisualStudio.LanguageServices
Imports System.Runtime.CompilerServices
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio.Threading
Imports System.Globalization
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.Shell
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.CodeAnalysis.Text

Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangCodeParser
Imports Microsoft.CodeAnalysis.CSharp.Syntax
Imports Microsoft.CodeAnalysis.CSharp
Imports System.Collections.Concurrent
Imports CommunityToolkit.Mvvm.Input
Imports Microsoft.VisualStudio.Editor
Imports System.Web
Imports System.Web.Razor.Parser.SyntaxTree

Partial Public Class ctlToolWindow
   Inherits System.Windows.Forms.UserControl
   Implements INotifyPropertyChanged

   '''<summary>
   ''' update translation of a single node for one language
   '''</summary>

   Private Async Function UpdateLanguageStringAsync(MyRow As clsLanguageGridRow, NewText As String, TranslationStatus As ITranslation.enumTranslationStatus, mci As MyCultureInfo, _
                                                    AllowPersitent As Boolean, Behaviour As enumMultipleUsageBehaviour, UseOutOfDateLogic As Boolean, _
                                                    dirtyNodes As List(Of clsLanguageGridRow), Cancelled As Ref(Of Boolean)) As Task
      ' Rows of disabled node types are ignored completely, leaving dirtyNodes and Cancelled
      ' untouched.
      If modGlobal.IsEnabled(MyRow.NodeType) Then
         Dim MyProject As ProjectInfoEx = MyRow.MLProject
         Dim bIsOriginal As Boolean = MyProject.IsOriginalLanguage(mci)
         ' The id and the row are wrapped in Ref so awaited helpers can replace them. Every later
         ' step uses wStringId.Value, which may no longer equal the row's original id after
         ' cloning.
         Dim wStringId As Ref(Of Integer) = New Ref(Of Integer)(MyRow.StringId)
         Dim wRow As Ref(Of clsLanguageGridRow) = New Ref(Of clsLanguageGridRow)(MyRow)

         Dim SameIdNodes As List(Of clsLanguageGridRow) = Await GetNodesForStringIdWithLineCheckAsync(MyProject.TranslationStore, wStringId.Value, wRow)
         MyRow = wRow.Value ' evtl.  hat sich autom. Trimmen verändert

         ' A Nothing row means the node vanished after a rescan; setting the flag here skips every
         ' remaining step.
         If MyRow Is Nothing Then
            Cancelled.Value = True
            Log("Cancelling UpdateLanguageString(), because current node was removed after a rescan!")
         End If

         If Cancelled.Value = False Then
            If SameIdNodes.Count > 1 Then
               ' The row is split off only when this language already has a different text. If
               ' there is no translation, or the text is equal, the shared id is kept and nothing
               ' is added to dirtyNodes in this branch.
               If Behaviour = enumMultipleUsageBehaviour.MultipleUsageOnlyIfNoPreviousTranslation Then
                  Dim OldTranslation As MultiLangProjectDatabase.ITranslation = MyProject.TranslationStore.TranslationForIDAndLang(wStringId.Value, mci.IetfTag)
                  If OldTranslation IsNot Nothing AndAlso Not NewText.Equals(OldTranslation.Text) Then
                     ' the string already has a different translation, so this node gets its own string id
                     wStringId.Value = Await MyRow.MLProject.CloneStringIdAsync(wStringId.Value)
                     ' Only this row moves to the cloned id, and the new id is written into each
                     ' place the row can live: resource names, code, Razor, ASP script, properties
                     ' and resources.
                     Dim SingleNode As New List(Of clsLanguageGridRow)
                     SingleNode.Add(MyRow)
                     Await UpdateStringIdsHandleResourceNamesAsync(SingleNode, wStringId.Value, Nothing, SameIdNodes)
                     Await UpdateStringIdsInSourceCodeForNodesAsync(SingleNode, wStringId.Value)
                     Await UpdateStringIdsInRazorForNodesAsync(SingleNode, wStringId.Value)
                     Await UpdateStringIdsInAspScriptForNodesAsync(SingleNode, wStringId.Value)
                     Await UpdateStringIdsInPropertiesForNodesAsync(SingleNode, wStringId.Value)
                     Await UpdateStringIdsInResourcesForNodesAsync(SingleNode, wStringId.Value)
                     dirtyNodes.AddRange(SingleNode)
                  End If
               ElseIf Behaviour <> enumMultipleUsageBehaviour.MultipleUsageAsk AndAlso _
                      (TranslationStatus = ITranslation.enumTranslationStatus.tsOnlineTranslation OrElse TranslationStatus = ITranslation.enumTranslationStatus.tsGlobalDatabase) Then
                  ' Texts from online translation or the global database are applied to all rows
                  ' sharing the id without a prompt, unless the behaviour is set to ask.
                  dirtyNodes.AddRange(SameIdNodes)
               Else
                  ' Otherwise the multiple-use check decides, with a caption naming the language.
                  ' It may change wStringId or set Cancelled, and only the rows it returns are
                  ' marked dirty.
                  Dim NewNodes As List(Of clsLanguageGridRow) = Await CheckForMultipleUse2Async(MyRow, SameIdNodes, String.Format(MLString.ml_string(1369, "Language: {0}"), mci.CultureInfo.DisplayName), NewText, AllowPersitent, False, wStringId, Cancelled)
                  dirtyNodes.AddRange(NewNodes)
               End If
            Else
               ' With one matching row there is nothing to split, so that row is simply marked
               ' dirty.
               dirtyNodes.AddRange(SameIdNodes)
            End If
         End If

         If Cancelled.Value = False Then
            ' This runs before StoreTextAsync because it needs the old original text. Line endings
            ' are normalised, so a CRLF-versus-LF difference alone does not mark translations out
            ' of date.
            If bIsOriginal AndAlso UseOutOfDateLogic Then
               Dim OriginalTranslation As MultiLangProjectDatabase.ITranslation = MyProject.TranslationStore.TranslationForIDAndLang(wStringId.Value, MyProject.OriginalIetfTag)
               If OriginalTranslation IsNot Nothing AndAlso OriginalTranslation.Text IsNot Nothing AndAlso Not modGlobal.EqualsWithNormalizedCRLF(OriginalTranslation.Text, NewText) Then
                  Log("Original text edited")
                  Await SetOutOfDateAsync(MyProject.TranslationStore, wStringId.Value, OriginalTranslation.Text)
               End If
            End If

            ' The store can report cancellation, which suppresses the refresh below.
            Dim mstatus = Await MyProject.StoreTextAsync(wStringId.Value, mci, NewText, TranslationStatus)
            If mstatus = ITranslationStore.AddTranslationStatus.Cancelled Then
               Cancelled.Value = True
            End If
         End If

         If Cancelled.Value = False Then
            UpdateControlsTranslationInProject(dirtyNodes, NewText, mci.IetfTag)
            ' Edits in the original language also update the original string held by the dirty
            ' rows.
            If bIsOriginal Then
               Await UpdateOriginalStringDirtyNodesAsync(dirtyNodes, NewText)
            End If
            InvalidateNodes(dirtyNodes)
         End If
      End If
   End Function

   '''<summary>
   ''' update translation of a single node
   '''</summary>

   Private Async Function UpdateAllLanguageStringAsync(MyRow As clsLanguageGridRow, NewText As String, TranslationStatus As ITranslation.enumTranslationStatus, _
                                               AllowPersitant As Boolean, _
                                               dirtyNodes As List(Of clsLanguageGridRow), Cancelled As Ref(Of Boolean)) As Task
      If modGlobal.IsEnabled(MyRow.NodeType) Then
         Dim MyProject As ProjectInfoEx = MyRow.MLProject
         Dim wRow As Ref(Of clsLanguageGridRow) = New Ref(Of clsLanguageGridRow)(MyRow)
         Dim wStringId As Ref(Of Integer) = New Ref(Of Integer)(MyRow.StringId)

         ' All rows sharing the id are marked dirty up front, before any multiple-use decision.
         Dim SameIdNodes As List(Of clsLanguageGridRow) = Await GetNodesForStringIdWithLineCheckAsync(MyProject.TranslationStore, MyRow.StringId, wRow)
         dirtyNodes.AddRange(SameIdNodes)
         MyRow = wRow.Value ' evtl.  hat sich autom. Trimmen verändert

         If MyRow Is Nothing Then
            Cancelled.Value = True
            Log("Cancelling UpdateLanguageString(), because current node was removed after a rescan!")
         End If

         If Cancelled.Value = False AndAlso SameIdNodes.Count > 1 Then
            ' When the id is shared, the list is cleared and refilled with only the rows the check
            ' returns. This also drops any rows the caller had put into dirtyNodes before.
            Dim NewNodes As List(Of clsLanguageGridRow) = Await CheckForMultipleUse2Async(MyRow, SameIdNodes, MLString.ml_string(1382, "Copy to all languages"), NewText, AllowPersitant, False, wStringId, Cancelled)
            dirtyNodes.Clear()
            dirtyNodes.AddRange(NewNodes)
         End If

         If Cancelled.Value = False Then

            ' zunächst für alle Sprachen
            For Each mci In MyProject.Languages
               ' The same text is stored under every project language. The first cancelled store
               ' ends the loop, and languages stored before it keep the new text.
               Dim mstatus = Await MyProject.StoreTextAsync(wStringId.Value, mci, NewText, TranslationStatus)
               If mstatus = ITranslationStore.AddTranslationStatus.Cancelled Then
                  Cancelled.Value = True
                  Exit For
               End If
            Next

            For Each mci In MyProject.Languages
               ' es kann sein, das der gleiche String in mehreren Sprachen vom gleichen Typ ist, und die
               ' dann nicht einzeln behandelt werden können
               UpdateControlsTranslationInProject(dirtyNodes, NewText, mci.IetfTag)
            Next

            InvalidateNodes(dirtyNodes)
            ' Changed resources of the dirty rows are written after the grid is invalidated, and
            ' the project is then checked for strings that differ only in case.
            Await StoreDirtyResourcesAsync(dirtyNodes, MyProject)

            MyProject.CheckForInconsistentCase()
         End If
      End If
   End Function

End Class
