' Extension methods on the project object that link a component property to a string ID, copy a
' string ID with all its translations to a new ID, and decide whether an unlicensed install may
' add a translation. Storing skips read-only databases and IDs the translation store does not
' know, then creates or updates the property record and saves it. Cloning wraps its work in a
' bulk-update increment and decrement on the translation store. The license check returns early
' for licensed use or exempt statuses, and otherwise compares store counts with fixed caps,
' telling the user when it refuses.
Imports System.Runtime.CompilerServices
Imports System.Runtime.ExceptionServices
Imports System.Windows.Forms
Imports EnvDTE
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices

Partial Public Module ProjectInfoExtensions

	''' <summary>
	''' Both refusal paths only log and return, so callers get no signal that nothing was stored.
	''' </summary>
	<Extension> _
	Async Function StoreStringIdForPropertyAsync(ByVal p As MultiLangProject.ProjectInfoEx, ByVal CompName As String, ByVal PropName As String, ByVal ResourceName As String, ByVal StringID As Integer) As System.Threading.Tasks.Task
		If p.ProjectInfo.IsReadOnly Then
			Log("Not storing StringID {0} for property {1} in component {2} in read only database", StringID, PropName, CompName)
			Exit Function
		Else
			' A property may only point at an ID that already exists in the translation store.
			If p.TranslationStore.GetStringID(StringID) Is Nothing Then
				Log("Not storing unknown StringID {0} for property {1} in component {2}", StringID, PropName, CompName)
				Exit Function
			Else
				Log("Storing StringID {0} for property {1} in component {2}", StringID, PropName, CompName)
			End If
		End If
		Dim prop As IControlProperty
		prop = p.ProjectInfo.FindProperty(CompName, PropName)
		If prop Is Nothing Then
			' A missing property is created with the ID and resource name already set, so only the
			' other branch needs the two separate setters.
			prop = Await p.ProjectInfo.AddPropertyAsync(CompName, PropName, StringID, True, ResourceName, False)
		Else
			Await p.ProjectInfo.SetStringIDAsync(prop, StringID)
			Await p.ProjectInfo.SetResourceNameAsync(prop, ResourceName)
		End If
		' The save runs for both the newly added and the updated property.
		Await p.ProjectInfo.SavePropertyAsync(prop)
	End Function

	''' <summary>
	''' Clones the current string id and all translations
	''' </summary>
	<Extension> _
	Async Function CloneStringIdAsync(ByVal p As MultiLangProject.ProjectInfoEx, ByVal StringID As Integer) As Task(Of Integer)
		Dim BulkUpdate As Boolean = p.TranslationStore.BulkUpdate
		' Every increment here must be matched by the decrement below, so failures are caught
		' rather than left to skip it.
		p.TranslationStore.IncrementBulkUpdate()
		Dim NewStringID As Integer
		Dim failure As Exception = Nothing
		Try
		Dim si As IStringID
		si = p.TranslationStore.GetStringID(StringID)
		Dim comment As String = Nothing
		If Not si Is Nothing Then comment = si.Comment
		' The new ID is created from the original-language text, and from the old comment when the
		' ID has one.
		Dim text As String = p.TranslationStore.TranslationForIDAndLang(StringID, p.OriginalIetfTag).Text
		NewStringID = Await GetNewStringIDValueExAsync(p, text, comment)
		For Each Translation As ITranslation In p.TranslationStore.TranslationsForID(StringID)
			' Every translation of the old ID, the original language included, is copied with the
			' same tag, text and status; the Ref results are discarded.
			Await p.TranslationStore.AddTranslationAsync(NewStringID, Translation.IetfTag, Translation.Text, Translation.Status, New Ref(Of String)(Nothing), New Ref(Of ITranslationStore.AddTranslationStatus), New Ref(Of ITranslation.enumTranslationStatus))
		Next
		Catch ex As Exception
			failure = ex
		End Try
		' The decrement runs after the Try block, so it happens whether or not the copy failed.
		Await p.TranslationStore.DecrementBulkUpdateAsync()
		' Rethrowing through ExceptionDispatchInfo keeps the original stack trace.
		If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
		Return NewStringID
	End Function

	'''<summary>Controls the UI for license checking. Return true when license makes it ok to proceed</summary>
	<Extension>
	Async Function LicenseCheckAsync(ByVal p As MultiLangProject.ProjectInfoEx, TranslationStatus As ITranslation.enumTranslationStatus) As Task(Of Boolean)
		If LicenseService.IsLicensed Then Return True
		' Online translations and imported localizations are never limited, even when unlicensed.
		If TranslationStatus = ITranslation.enumTranslationStatus.tsOnlineTranslation Then Return True
		If TranslationStatus = ITranslation.enumTranslationStatus.tsImportedLocalization Then Return True
		If TranslationStatus = ITranslation.enumTranslationStatus.tsGlobalDatabase Then
			' Only global-database translations outside the original language count. The check runs before
			' the add, so 49 existing still allows one more.
			If p.TranslationStore.CountForStatusAndNotLang(ITranslation.enumTranslationStatus.tsGlobalDatabase, p.OriginalIetfTag) < 50 Then Return True
			Log("Limit for translations from global database reached in unlicensed version")
			' The shown limit is the same 50 used in the test above.
			Await ErrorMessageService.ShowMessageAsync(String.Format(ml_string(1278, "Limit of {0} translations from global database in unlicensed version reached"), 50), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
			Return False
		End If
		' This counts translations of every status outside the original language.
		Dim cnt As Integer = p.TranslationStore.CountForNotLang(p.OriginalIetfTag)
		Dim cnt_not_copied As Integer = p.TranslationStore.CountForStatusAndNotLang(ITranslation.enumTranslationStatus.tsOnlineTranslation, p.OriginalIetfTag)
		' Online translations do not count toward this cap. For example, 120 translations
		' outside the original language with 30 online gives 90, which is under 100, so the add
		' proceeds.
		If cnt - cnt_not_copied < 100 Then Return True
		Log("Limit reached in unlicensed version")
		Await ErrorMessageService.ShowMessageAsync(String.Format(ml_string(1279, "Limit of {0} translations in unlicensed version reached"), 100), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
		Return False
	End Function

End Module
