Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports MultiLangBase
Imports MLRuntime.MLString

Friend Class frmUnusedStringIDs

	Sub New()
		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Me.ml_UpdateControls()

		HelpProvider1.HelpNamespace = modGlobal.AddInSettings.HelpFileName
		AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
	End Sub

	Private mMapOfUsedIDs As Dictionary(Of ITranslationStore, UsedIDsInStore)
	Private mRemoved As List(Of UnusedID)
	''' <summary>
	''' Pairs a store with an ID, because IDs are only unique within one store.
	''' </summary>
	Private Class UnusedID
		Public TransStore As ITranslationStore
		Public StringID As Integer
		Public Sub New(ByVal ts As ITranslationStore, ByVal id As Integer)
			TransStore = ts
			StringID = id
		End Sub
	End Class
	Private mBlTranslations As SortableBindingList(Of clsBooleanAndTranslation)

	Private Enum enumCheckBoxImages
		cbiChecked
		cbiUnchecked
	End Enum

	Private Enum enumUpDownImages
		imageUp
		imageDown
	End Enum

	''' <summary>
	''' Sets all to selected
	''' </summary>
	Private Sub btAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btAll.Click
		Try

			For Each check In mBlTranslations
				check.Selected = True

			Next

			Me.dgvStrings.Refresh()

		Catch ex As Exception
			ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
		End Try
	End Sub

	Private Sub btNone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btNone.Click
		Try

			For Each check In mBlTranslations
				check.Selected = False

			Next

			Me.dgvStrings.Refresh()

		Catch ex As Exception
			ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
		End Try
	End Sub

	Private Sub btInvert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btInvert.Click
		Try

			For Each check In mBlTranslations
				check.Selected = Not check.Selected
			Next

			Me.dgvStrings.Refresh()

		Catch ex As Exception
			ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
		End Try
	End Sub

	Protected Overridable Sub ml_UpdateControls()
		Me.Text = ml_string(494, "Unused String IDs")

		Me.btAll.Text = ml_string(123, "All")
		Me.btClose.Text = ml_string(63, "Close")
		Me.btDelete.Text = ml_string(493, "Delete selected String IDs")
		Me.btHelp.Text = ml_string(44, "Help")
		Me.btInvert.Text = ml_string(125, "Invert")
		Me.btNone.Text = ml_string(124, "None")
		Me.colStringID.HeaderText = ml_string(1172, "String ID")
		Me.colText.HeaderText = ml_string(984, "Text")
		Me.lblTitle.Text = ml_string(492, "Delete unused String IDs")
		Me.Projects.HeaderText = ml_string(1606, "Projects")
	End Sub

	Private Sub btHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btHelp.Click
		Try

			Help.ShowHelp(Me, modGlobal.AddInSettings.HelpFileName, Me.HelpProvider1.GetHelpKeyword(Me))

		Catch ex As Exception
			ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
		End Try
	End Sub

	Private Sub frmUnusedStringIDs_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
		' Undoes the AddHandler in the constructor, so the event no longer refers to the disposed
		' form.
		RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
	End Sub

	''' <summary>
	''' Switch off the flags 'the ID is used' for all translation stores for the IDs listed in 'lr'.
	''' </summary>
	''' <param name="lr">List of strings IDs not used in the translation stores</param>
	Private Sub RemoveReferencesToRemovedIDs(ByVal lr As List(Of UnusedID))
		Dim lrow As New List(Of clsLanguageGridRow)
		GetTranslatableNodes(tgvControlsGlobal.Nodes, lrow)
		GetTranslatableNodes(tgvSourceGlobal.Nodes, lrow)
		GetTranslatableNodes(tgvResourcesGlobal.Nodes, lrow)
		For Each r As clsLanguageGridRow In lrow
			' Only rows that pass IsNotEnabled and still carry an ID are checked. -1 marks a row
			' with no string ID.
			If IsNotEnabled(r.NodeType) AndAlso r.StringId <> -1 Then
				Dim ts As ITranslationStore = r.MLProject.TranslationStore
				For Each unusedEntry As UnusedID In lr
					' Match of translation stores and StringID: switch off the flag
					If unusedEntry.TransStore Is ts AndAlso unusedEntry.StringID = r.StringId Then
						r.StringId = -1
						' Repaints the row so the cleared ID shows.
						r.InvalidateRow()
					End If
				Next
			End If
		Next
	End Sub

	Private Async Sub btDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btDelete.Click
		Try
			' Every store in the map enters bulk update before any removal, even stores with no
			' selected rows. Each call is paired with a DecrementBulkUpdateAsync after the loop.
			For Each its As ITranslationStore In mMapOfUsedIDs.Keys
				its.IncrementBulkUpdate()
			Next

			' Iterate backwards because RemoveAt shrinks the list. Going forwards would skip the
			' row that moves into a removed row's index.
			For iterr As Integer = mBlTranslations.Count - 1 To 0 Step -1

				Dim bt As clsBooleanAndTranslation = mBlTranslations(iterr)
				If bt.Selected Then
					Dim ID As Integer = bt.ID
					Dim ts As ITranslationStore = bt.TranslationStore
					If AddInSettings.CacheAdditionalInformation Then
						Dim osref As UsedIDsInStore

						osref = mMapOfUsedIDs(bt.TranslationStore)
						For Each pr In osref.ProjectList
							' Cached scan rows that still point at this ID get their StringID set
							' to null. The project's cache is saved once, after all its rows are
							' changed.
							For Each ssrr As SourceScanResultsCache.SourceScanResultsRow In pr.GetSourceScanResults.Select("StringID = " & ID)
								ssrr.SetStringIDNull()
							Next
							pr.SaveSourceScanResults()
						Next
					End If

					Dim mi As IStringID = ts.GetStringID(ID)

					' Removal is skipped if the store has no such ID, but the ID is still recorded
					' below. Grid rows that reference it are then cleared all the same.
					If Not (mi Is Nothing) Then
						Await ts.RemoveStringIDAsync(mi)
					End If

					' Recorded per store, because the same number can exist in several stores.
					mRemoved.Add(New UnusedID(ts, ID))

					For Each pr In mMapOfUsedIDs(bt.TranslationStore).ProjectList
						' We need to mark the files as changed to force a file save.
						pr.Dirty = True
						For Each lang In pr.Languages()
							lang.Dirty = True
						Next
					Next
					mBlTranslations.RemoveAt(iterr)
				End If
			Next

			Me.dgvStrings.Refresh()

			For Each its As ITranslationStore In mMapOfUsedIDs.Keys
				Await its.DecrementBulkUpdateAsync()
			Next

		Catch ex As Exception
			ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
		End Try

	End Sub

	Public Function ShowUnusedIDs(ByVal MapOfUsedIDs As Dictionary(Of ITranslationStore, UsedIDsInStore)) As DialogResult
		Dim uiis As UsedIDsInStore
		Dim lang As String

		mMapOfUsedIDs = MapOfUsedIDs

		mRemoved = New List(Of UnusedID)
		mBlTranslations = New SortableBindingList(Of clsBooleanAndTranslation)

		' We list all candidates for removal from the databases in our
		' mapping Store -> List of strings IDs to be checked
		For Each uiis In MapOfUsedIDs.Values
			' Be sure their is at least one project in the list
			If uiis.ProjectList.Count > 0 Then
				' Initialize the translations from the project (they are the same for all
				' projects in the list)
				lang = uiis.ProjectList(0).OriginalIetfTag
				' All translations for the given store. They are sorted according to the ID.
				Dim denTranslsInStore As ICollection(Of ITranslation)
				denTranslsInStore = uiis.TransStore.TranslationsForLang(lang, ITranslationStore.SortTranslations.stStringIDAscending)

				' Collect the projects using this list of translations for the list
				Dim projName As String

				projName = ""
				' Joins the project names with commas, e.g. "A,B" for two projects.
				For Each pxp In uiis.ProjectList
					If projName.IsNullOrEmpty Then
						projName = pxp.ProjectName
					Else
						projName &= "," & pxp.ProjectName
					End If
				Next
				' Now check all the strnig IDs in the store
				For Each trans As ITranslation In denTranslsInStore
					' Negative IDs cannot index UsedIDs, so they are always offered for deletion.
					If trans.ID < 0 Then
						mBlTranslations.Add(New clsBooleanAndTranslation(trans, uiis.TransStore, projName))
					Else
						' If the translation is not used...
						If trans.ID > UBound(uiis.UsedIDs) Then
							mBlTranslations.Add(New clsBooleanAndTranslation(trans, uiis.TransStore, projName))
						ElseIf uiis.UsedIDs(trans.ID) = False Then
							' ... add it to our candidate list
							mBlTranslations.Add(New clsBooleanAndTranslation(trans, uiis.TransStore, projName))
						End If
					End If
				Next
			Else
				Log("ShowUnusedIDs: uiis.ProjectList.Count == 0")
			End If
		Next

		' The strings are sorted according to their ID
		Me.dgvStrings.AutoGenerateColumns = False
		Me.dgvStrings.DataSource = mBlTranslations
		Me.dgvStrings.Sort(Me.colStringID, System.ComponentModel.ListSortDirection.Ascending)
		ShowUnusedIDs = MyBase.ShowDialog(modGlobal.controlToolWindow)
		' Runs only after the dialog has closed. It clears grid rows for every ID removed during
		' the session.
		RemoveReferencesToRemovedIDs(mRemoved)
		' If we have not removed an ID, we cancel
		If (Me.mRemoved.Count = 0) Then
			ShowUnusedIDs = DialogResult.Cancel
		Else
			ShowUnusedIDs = DialogResult.OK
		End If

	End Function

End Class
