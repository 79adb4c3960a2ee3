' Shows the open-document import dialog for the menu's current project and, when the user confirms
' it, refreshes the tool window's resource state and grids. Any exception is captured and reported
' afterwards through ShowErrorAndCleanUpAsync.
#Region "Imports statements"

Imports MultiLang.MultiLangDteUtil.clsUtil_DTE_Output
Imports MultiLang.VBConstants
Imports EnvDTE80
Imports MultiLang.MultiLangNodeTypeEnum
Imports MultiLangDteUtil.clsUtil_DTE_Solution
Imports MultiLang.CommandLineConstants
Imports MultiLang.MultiLangResourceFileClass
Imports MultiLang.MultiLangBusinessObjectsClass
Imports MultiLang.ModDeclarations
Imports MultiLang.ModGlobalVariables
Imports MultiLang.MultiLangUtilLibrary
Imports MultiLang.MultiLangConstants
Imports MultiLang.MultiLangResourcesLibrary
Imports MultiLang.DataTypesModule
Imports MultiLangServices.LicenseService
Imports MultiLangDteUtil.clsUtil_DTE_Export
Imports MultiLangDteUtil.clsUtil_DTE_Import
Imports MultiLang.WinformsDuplicateHelper
Imports MultiLang.OutputWindowHelper

#End Region 'Imports statements

Partial Class ctlToolWindow
	Inherits System.Windows.Forms.UserControl
	Implements System.ComponentModel.INotifyPropertyChanged

#Region "Public Functions - Called by vsPkg"

	''' -----------------------------------------------------------------------------
	''' Project	 : MultiLanguage
	''' Class    : ctlToolWindow
	''' 
	''' --------------------------------------------------------------------------------
	''' <summary>
	''' Opens the OpenDocumentImport dialog were the user can import from an open document for setting the language in the current string resources file.
	''' </summary>
	''' <remarks>
	''' </remarks>
	''' --------------------------------------------------------------------------------
	''' 
	Private Async Function Execute_Command_opendocument_import() As Task
		' Starts False and is only read after the dialog closes, so reinitialisation runs only if
		' the dialog call sets it.
		Dim boolAddingNewLang As Boolean
		Dim exError As Exception = Nothing

		Try
			Dim lstRowsChanged As New List(Of clsLanguageGridRow)
			Dim dlgResult As System.Windows.Forms.DialogResult

			' The WinForms dialog and the grids below must be touched on the UI thread.
			Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

			' The form is disposed as soon as the modal call returns, before any of its results
			' are applied.
			Using objOpenDocumentImportFm As New MultiLang.frmOpenDocumentImport
				dlgResult = objOpenDocumentImportFm.ShowOpenDocumentImport(MenuCommandProject, LicenseService.IsLicensed, boolAddingNewLang)
			End Using

			If dlgResult = System.Windows.Forms.DialogResult.OK Then

				If boolAddingNewLang Then
					' Runs before storing dirty resources and repainting, so those steps work
					' against the reinitialised state.
					Await ReinitAfterAddingLanguageAsync(MenuCommandProject, True)
				End If

				ClearCompareToResXMode()
				Await StoreDirtyResourcesAsync(lstRowsChanged, MenuCommandProject)
				CheckForInconsistentCase(MenuCommandProject)
				' Invalidate only marks each grid for repaint; drawing happens on the next paint
				' cycle.
				tgvControlsGlobal.Invalidate()
				tgvSourceGlobal.Invalidate()
				tgvResourcesGlobal.Invalidate()

			End If

		Catch ex As Exception
			' Kept for handling after the Try block because Visual Basic does not allow Await
			' inside a Catch block.
			exError = ex
		End Try

		If exError IsNot Nothing Then
			Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)
		End If

	End Function

#End Region

End Class
