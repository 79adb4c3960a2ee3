' Handles the language grid's context-menu commands for online translation and for changing the
' original language, and scans a single XAML file. Each translator menu item passes its own
' wrapper to OnlineTranslateLanguageAsync. For each active project, that method selects only the
' clicked language, runs the translation between bulk-update increments and decrements, and then
' stores the resources of rows marked dirty. SaveOnlineTranslationAsync handles one returned text
' and writes it only when it differs from the current text.
Imports EnvDTE
Imports EnvDTE80
Imports System.Runtime.InteropServices
Imports Microsoft.VisualStudio.OLE.Interop
Imports System.Diagnostics.CodeAnalysis
Imports System.Collections.Immutable
Imports Microsoft.VisualStudio.Text
Imports Microsoft.Win32
Imports MultiLangOnline
Imports MultiLangCommon

Partial Public Class ctlToolWindow
	Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    Private Async Function SaveOnlineTranslationAsync(Index As Integer, Node As clsLanguageGridRow, NewText As String, ToLanguage As MyCultureInfo, dirtyNodes As List(Of clsLanguageGridRow)) As Task
        NewText = PostProcessOnlineTranslation(NewText, Node.EscapesForOnlineTranslation)
        ' Clears the escapes once they have been applied, so the row's escapes are not reused for
        ' a later result.
        Node.EscapesForOnlineTranslation = Nothing
        Log("Result[{0}]: {1}", Index, NewText)

        Dim oldTrans As MultiLangProjectDatabase.ITranslation = Nothing
        Dim changeAll As New Ref(Of Boolean)(False)
        Dim proj = Node.MLProject
        ' If the project yields an empty tag, no stored translation is looked up, and the new text
        ' is compared with the original text instead.
        Dim MLIETFTag As String = ToLanguage(proj)

        If MLIETFTag.Length > 0 Then
            oldTrans = proj.TranslationStore.TranslationForIDAndLang(Node.StringId, MLIETFTag)

        End If
        Dim oldText As String
        If oldTrans IsNot Nothing Then
            oldText = oldTrans.Text
        Else
            oldText = Node.OriginalText
        End If

        ' An unchanged result is skipped, so the row is not updated or added to dirtyNodes.
        If NewText <> oldText Then
            Await UpdateLanguageStringAsync(Node, NewText, MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOnlineTranslation,
                                      ToLanguage, True, enumMultipleUsageBehaviour.MultipleUsageAlwaysForGlobalOrOnline, False, dirtyNodes, changeAll)

        End If
    End Function

    Private Async Sub cmiLanguageMicrosoftTranslator_Click(sender As Object, e As EventArgs) Handles cmiLanguageMicrosoftTranslator.Click
        Await OnlineTranslateLanguageAsync(MTWrapper)
    End Sub

    Private Async Sub cmiLanguageGoogleTranslator_Click(sender As Object, e As EventArgs) Handles cmiLanguageGoogleTranslator.Click
        Await OnlineTranslateLanguageAsync(GTWrapper)
    End Sub

    Private Async Sub cmiLanguageDeepLTranslator_Click(sender As Object, e As EventArgs) Handles cmiLanguageDeepLTranslator.Click
        Await OnlineTranslateLanguageAsync(DLWrapper)
    End Sub

    Private Async Function OnlineTranslateLanguageAsync(TranslatorWrapper As ITranslatorService) As Task
        Dim exc As Exception = Nothing
        Dim dirtyNodes As New List(Of clsLanguageGridRow)

        Try
            For Each proj In ActiveProjects
                proj.TranslationStore.IncrementBulkUpdate()
                proj.ProjectInfo.IncrementBulkUpdate()
                For Each lang In proj.Languages
                    If lang.IetfTag = MouseClickIetfTag Then
                        lang.Selected = True
                    Else
                        lang.Selected = False
                    End If
                Next
                ' Starts a fresh list for each project, so StoreDirtyResourcesAsync receives only
                ' that project's rows.
                dirtyNodes = New List(Of clsLanguageGridRow)
                Dim translateError As Exception = Nothing
                ' The translation error is held back so that both bulk-update counters are
                ' decremented before it is rethrown.
                Try
                    Await DoOnlineTranslationAsync(proj, TranslatorWrapper, dirtyNodes)
                Catch te As Exception
                    translateError = te
                End Try
                Await proj.TranslationStore.DecrementBulkUpdateAsync()
                Await proj.ProjectInfo.DecrementBulkUpdateAsync()
                ' ExceptionDispatchInfo keeps the original stack trace. The rethrow skips storing
                ' for this project and stops the remaining projects, because the outer Catch ends
                ' the loop.
                If translateError IsNot Nothing Then System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(translateError).Throw()
                Await StoreDirtyResourcesAsync(dirtyNodes, proj)
            Next

        Catch ex As Exception
            exc = ex
        End Try
        ' Visual Basic does not allow Await inside a Catch block, so the exception is kept and
        ' reported after the Try.
        If exc IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exc, "Unhandled error", True)
        End If
    End Function

    Private Async Sub cmiLanguageOriginal_Click(sender As Object, e As EventArgs) Handles cmiLanguageOriginal.Click
        Dim exc As Exception = Nothing
        Try
            For Each proj In ActiveProjects
                Await proj.ChangeOriginalLanguageAsync(MouseClickIetfTag)
            Next
            ' The columns are rebuilt once, after every project has switched its original
            ' language.
            Await InitLanguageColumnsAsync(Nothing)
        Catch ex As Exception
            exc = ex
        End Try
        If exc IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exc, "Unhandled error", True)
        End If

    End Sub

    Private Async Function ScanSingleXamlFileAsync(foc As clsFormOrControl) As Task(Of clsLanguageGridRow)

        Dim Result As clsLanguageGridRow = Nothing

        If foc.MainFile.FileExists Then
            Result = Await XamlParser.ScanSingleXamlFileAsync(foc)
            If Result IsNot Nothing Then
                ' The hidden-nodes setting is applied only when the scan returned a row, and a
                ' missing main file returns Nothing.
                tgvControlsGlobal.ShowHiddenNodes = AddInSettings.ShowHiddenProperties

            End If
        End If
        Return Result
    End Function


End Class
