' Handlers for the tool window's rescan menu commands, each of which runs one scan routine and
' reports any failure. Every handler stores a caught exception in a local and then awaits
' ShowErrorAndCleanUpAsync after the Try block, because Visual Basic does not allow Await inside a
' Catch block. Most project-level handlers scan MenuCommandProject inside Task.Run, so the scan
' does not run on the calling thread. The single-project full rescan also wraps its scan in
' bulk-update counters on the translation store and the project info.
Option Strict On
Option Explicit On
Option Infer Off




Imports Microsoft.VisualStudio.LanguageServices.Implementation

Imports Microsoft.VisualStudio

Imports MultiLangCommon
Imports MultiLangCommon.clsUtil

Imports MultiLangUI.clsUtil

Imports MultiLang.clsUtil

Imports MultiLangDteUtil.DteUtil

Imports MultiLangProject
Imports Microsoft.VisualStudio.Threading

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Rescans all projects with Rescan for both passes and the same two flags as the
    ''' single-project full rescan; it does not use Task.Run.
    ''' </summary>
    Private Async Function Execute_Command_full_rescan_all_projects() As Task
        Dim exError As Exception = Nothing
        Try
            Await DoubleScanAllProjectsAsync(enumScanRestore.Rescan, enumScanRestore.Rescan, True, False)
        Catch ex As Exception
            exError = ex
        End Try
        ' Any exception thrown by the scan ends up here and is shown with the same caption as in
        ' every other handler.
        If exError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_full_rescan_current_project() As Task
        Dim exError As Exception = Nothing
        Try

            ' When there is no menu project, nothing is scanned and no error is shown.
            If Me.MenuCommandProject IsNot Nothing Then
                ' Both counters are raised before the scan. The inner Try captures a scan failure
                ' instead of letting it jump past the decrements, so the counters are always
                ' lowered again.
                Me.MenuCommandProject.TranslationStore.IncrementBulkUpdate()
                Me.MenuCommandProject.ProjectInfo.IncrementBulkUpdate()

                Dim scanError As Exception = Nothing
                Try
                    Await Task.Run(Function() DoubleScanAsync(Me.MenuCommandProject, enumScanRestore.Rescan, enumScanRestore.Rescan, True, False))
                Catch se As Exception
                    scanError = se
                End Try

                Await Me.MenuCommandProject.TranslationStore.DecrementBulkUpdateAsync()

                Await Me.MenuCommandProject.ProjectInfo.DecrementBulkUpdateAsync()
                ' A scan error is only reported once both bulk updates have been closed.
                exError = scanError
            End If
        Catch ex As Exception
            exError = ex
        End Try
        If exError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_rescan_controls_current_project() As Task
        Dim exError As Exception = Nothing
        Try
            ' Non-web projects rescan their controls, web projects their ASP/HTML pages.
            If Not Me.MenuCommandProject.WebProject Then
                ' Task.Run with an async lambda returns a task that finishes when the scan
                ' finishes, not when the scan merely starts.
                Await Task.Run(Function() ControlsScanOnlyAsync(Me.MenuCommandProject))
            Else
                Await Task.Run(Function() HtmlScanOnlyAsync(Me.MenuCommandProject))
            End If
        Catch ex As Exception
            exError = ex
        End Try
        If exError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_rescan_source_current_project() As Task
        Dim exError As Exception = Nothing
        Try
            ' This handler scans source only, with no web or non-web branch.
            Await Task.Run(Function() SourceScanOnlyAsync(Me.MenuCommandProject))
        Catch ex As Exception
            exError = ex
        End Try
        If exError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_rescan_resources_current_project() As Task
        Dim exError As Exception = Nothing
        Try
            Await Task.Run(Function() AdditionalResourcesScanOnlyAsync(Me.MenuCommandProject))
        Catch ex As Exception
            exError = ex
        End Try
        If exError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_rescan_current_component() As Task
        Dim exError As Exception = Nothing
        Try
            ' This handler works on the current component rather than on MenuCommandProject, and
            ' it awaits the rescan directly instead of through Task.Run.
            Await RescanCurrentComponentAsync()
        Catch ex As Exception
            exError = ex
        End Try
        If exError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_rescan_selected_components() As Task
        Dim exError As Exception = Nothing
        Try
            ' The selected components are rescanned against MenuCommandProject, on the caller's
            ' context.
            Await RescanSelectedComponentsAsync(Me.MenuCommandProject)
        Catch ex As Exception
            exError = ex
        End Try
        If exError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)
        End If
    End Function
End Class
