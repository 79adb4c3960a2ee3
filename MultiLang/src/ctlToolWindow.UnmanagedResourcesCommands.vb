' Command handlers for the tool window that export RC strings from unmanaged projects, store
' resources by project kind, turn on runtime language switching and add a language selection
' control. Most handlers act on MenuCommandProject; the all-projects export walks
' modGlobal.ActiveProjects instead. Each handler catches any exception into a local and reports it
' after End Try through ShowErrorAndCleanUpAsync, because Visual Basic does not allow Await inside
' a Catch block.
Imports System.ComponentModel
Imports System.IO
Imports System.Net.Mime.MediaTypeNames
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Media.Animation
Imports AODL_ML
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Text.Adornments
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangServices
Imports MultiLangUI
Imports MultiLangUtil
Imports MultiLangUtil.VB_CS

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged


    Private Async Function Execute_Command_unmanaged_resources_all_projects() As Task
        Dim exc As Exception = Nothing
        Try
            For Each proj In modGlobal.ActiveProjects
                ' Only unmanaged projects have their RC strings exported; managed projects are
                ' passed over without a wait.
                If proj.ManagedCode Then Continue For
                Await WaitABit()
                Await proj.RcUtil.ExportRcStringsAsync(True)
                ' Dirty is cleared only after that project's export completes. If an export
                ' throws, the loop ends there, so that project stays dirty and later projects are
                ' not exported.
                proj.Dirty = False
            Next
        Catch ex As Exception
            exc = ex
        End Try
        If exc IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exc, "Unhandled error", True)
        End If
    End Function

    'store resources in resx file or store strings in language specific database
    Private Async Function Execute_Command_store_resources_current_project() As Task
        Dim exc As Exception = Nothing
        Try
            ' The checks run in this order and the first match wins. For example, a web project
            ' that is also unmanaged takes the web branch, and AlternativeSupport is only
            ' consulted for managed projects that are neither web nor store apps.
            If Me.MenuCommandProject.WebProject Then
                Await ExportResourcesForWebProjectAsync(Me.MenuCommandProject)
            ElseIf Me.MenuCommandProject.WindowsStoreApp Then
                Await ExportResourcesForWindowsStoreProjectAsync(Me.MenuCommandProject)
            ElseIf Not Me.MenuCommandProject.ManagedCode Then
                Await ExportResourcesForUnmanagedProjectsAsync(MenuCommandProject)
            ElseIf Me.MenuCommandProject.AlternativeSupport Then
                Await ContextMenuAlternativeSupportAsync(Me.MenuCommandProject)
            Else
                Await ContextMenuExportResourcesAsync(MenuCommandProject)
            End If
        Catch ex As Exception
            exc = ex
        End Try
        If exc IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exc, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_unmanaged_resources_current_project() As Task
        Dim exc As Exception = Nothing
        Try
            Await WaitABit()
            ' Unlike the all-projects command, this does not check ManagedCode before exporting.
            Await Me.MenuCommandProject.RcUtil.ExportRcStringsAsync(True)
            Me.MenuCommandProject.Dirty = False
        Catch ex As Exception
            exc = ex
        End Try
        If exc IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exc, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_runtime_language_switching() As Task
        Dim exc As Exception = Nothing
        Try
            ' ContextMenuRuntimeSupport is called synchronously, so switching first makes it run
            ' on the main thread.
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
            ContextMenuRuntimeSupport(Me.MenuCommandProject)
        Catch ex As Exception
            exc = ex
        End Try
        If exc IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exc, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_add_language_selection() As Task
        Dim exc As Exception = Nothing
        Try
            If Me.MenuCommandProject.WebProject Then
                Await AddSelectLanguageComboAsync(Me.MenuCommandProject)
            Else
                Await AddSelectLanguageDialogAsync(MenuCommandProject)
            End If
            ' Resources are stored after either the combo or the dialog is added, with Nothing as
            ' the first argument.
            Await StoreDirtyResourcesAsync(Nothing, Me.MenuCommandProject)
        Catch ex As Exception
            exc = ex
        End Try
        If exc IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exc, "Unhandled error", True)
        End If
    End Function
End Class
