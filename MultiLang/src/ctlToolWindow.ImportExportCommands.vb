' Runs the tool window's import and export commands: resource import, Excel export and import, and
' OpenDocument export. Each handler keeps any exception from its Try block in a local and awaits
' the error display only after the Try ends, because Visual Basic does not allow Await inside a
' Catch block. The Excel and OpenDocument handlers switch to the UI thread before creating their
' modal forms. Only an Excel import the user confirms changes the tool window: the project may be
' reinitialized, resources are stored and the global grids are repainted.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports System.Xml.Serialization
Imports EnvDTE
Imports Microsoft.VisualStudio.LanguageServices
Imports Microsoft.Win32
Imports MultiLangServices
Imports TreeGridViewVirtual

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

    Private Async Function Execute_Command_import_resources() As Task
      Dim caughtEx As Exception = Nothing
      Try

        ' If a grid cell is being edited, the edit is flagged as cancelled and the current cell
        ' moves to column 0 of that row, which ends the edit before the import changes the data.
        If Not LangEdit Is Nothing Then
          Dim tgv As TreeGridView = LangEdit.EditingControlDataGridView
          mEditCancelled = True
          tgv.CurrentCell = tgv.Rows(LangEdit.EditingControlRowIndex).Cells(0)
        End If

        ' Web projects take no action here; managed-code projects use the context-menu import, and
        ' all other projects use the unmanaged import.
        If MenuCommandProject.WebProject Then

        ElseIf MenuCommandProject.ManagedCode Then
          Await ContextMenuImportResourcesAsync(MenuCommandProject)
        Else
          Await ImportResourcesForUnmanagedProjectsAsync(MenuCommandProject)

        End If
      Catch ex As Exception
        caughtEx = ex
      End Try
      If caughtEx IsNot Nothing Then
        Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
      End If

    End Function

    Private Async Function Execute_Command_excel_export() As Task
      Dim caughtEx As Exception = Nothing
      Try
        Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
        Using frm As New frmExcelCommonExport
          Await frm.ShowExcelExportAsync(MenuCommandProject, LicenseService.IsLicensed)
        End Using

      Catch ex As Exception
        caughtEx = ex
      End Try
      If caughtEx IsNot Nothing Then
        Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
      End If
    End Function

    Private Async Function Execute_Command_excel_import() As Task
      Dim caughtComEx As COMException = Nothing
      Dim caughtEx As Exception = Nothing
      Try
        Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
        Using frm As New frmExcelCommonImport
          Dim lstDirty As New List(Of clsLanguageGridRow)
          Dim ReinitializeProject As Boolean
          ' The dialog sets ReinitializeProject, and it is acted on only when the user closes the
          ' dialog with OK.
          If frm.ShowExcelImport(MenuCommandProject, LicenseService.IsLicensed, ReinitializeProject) = System.Windows.Forms.DialogResult.OK Then

            If ReinitializeProject Then
              ' Cannot reinitialize project before reading from file
              Await ReinitAfterAddingLanguageAsync(MenuCommandProject, True)
            End If
            ClearCompareToResXMode()
            Await StoreDirtyResourcesAsync(lstDirty, MenuCommandProject)
            CheckForInconsistentCase(MenuCommandProject)
            tgvControlsGlobal.Invalidate()
            tgvSourceGlobal.Invalidate()
            tgvResourcesGlobal.Invalidate()
          End If
        End Using

      Catch ex As COMException When ex.ErrorCode = &H80010108
        caughtComEx = ex
      Catch ex As Exception
        caughtEx = ex
      End Try
      If caughtComEx IsNot Nothing Then
        Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(3654, "RPC_E_DISCONNECTED from Excel. This may occur if you open the same file in Excel during the import operation"))
      End If
      If caughtEx IsNot Nothing Then
        Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
      End If
    End Function

    Private Async Function Execute_Command_opendocument_export() As Task
      Dim caughtEx As Exception = Nothing
      Try
        Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
        Using frm As New frmOpenDocumentExport
          ' The IDs already used in the project are collected before the dialog opens and passed
          ' to it.
          Dim UsedIds = modGlobal.ListOfUsedIDs(MenuCommandProject)
          Await frm.ShowOpenDocumentExportAsync(MenuCommandProject, LicenseService.IsLicensed, UsedIds)
        End Using
      Catch ex As Exception
        caughtEx = ex
      End Try
      If caughtEx IsNot Nothing Then
        Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
      End If
    End Function

  End Class
