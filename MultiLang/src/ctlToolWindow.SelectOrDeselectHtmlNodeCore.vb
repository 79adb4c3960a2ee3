' Switches an HTML string row in the tool window between translated and static. It keeps the row,
' the resource-key metadata in the open text view, the project's property record and the string
' database in step. Enabling inserts the key, then reuses an existing string ID for identical text
' or creates one and stores the original text. Disabling removes the key and may release an unused
' ID. Both paths then sync the property's selection and string ID, mark the string's languages
' dirty on the form and redraw the row.
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices

Partial Public Class ctlToolWindow
	Inherits UserControl

#Region "Methods called from gridtoolwindow.vb"
	Private Async Function SelectOrDeselectHtmlNodeCoreAsync( _
			NewState As Boolean, _
			Node As clsLanguageGridRow, _
			ViewWrapper As TextViewWrapper, _
			foc As clsFormOrControl) _
			As Task(Of Boolean)

		Dim HtmlStringInfo As HtmlStringInfo = CType(Node.AssociatedObject, HtmlStringInfo)
		Dim NodeType As enumNodeType = Node.NodeType
		Dim Modified As Boolean = False

		Dim StringId As Integer = Node.StringId
		Dim ProjectIsEnabled As Boolean = IsEnabled(Node.NodeType)
		Dim MLProject As ProjectInfoEx = Node.MLProject

		' When the requested state already matches the current one, nothing changes and True still
		' reports success.
		If (NewState = ProjectIsEnabled) Then
			Return True
		End If

		If (NewState) Then
			'we are activating the node.
			Node.Enabled = True
			HtmlStringInfo.StringType = enumHtmlStringType.Translate
			Await InsertMetaResourceKeyExAsync(Node, False, ViewWrapper)

			If IsSameBasicType(NodeType, enumNodeType.ntHtmlStringEnabled) Then
				Node.Name = HtmlStringInfo.ResourceName
			End If

			Dim TextId As String = HtmlStringInfo.Text
			' Identical texts share one ID; -1 means no existing entry holds this text.
			StringId = GetExistingStringIdForText(MLProject, TextId)

			If StringId = -1 Then
				'the current string was not already in the database
				'we have to add it
				If MLProject.TranslationStore.IsReadOnly Then
					Await ErrorMessageService.ShowMessageAsync(ml_string(272, "Project database is Read-Only.") + vbNewLine + ml_string(273, "A new StringID cannot be created"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
					' False tells the caller the node could not be enabled because no new string
					' ID may be created.
					Return False
				End If

				StringId = Await MLProject.GetNewStringIDValueAsync(Nothing)

				' The text is stored only when an original language is set; only then does
				' Modified trigger the global text lookup below.
				If MLProject.OriginalLanguageDefined() Then
					Dim OriginalLanguage As MyCultureInfo = Await MLProject.OriginalLanguageAsync()
					Await MLProject.StoreTextAsync(StringId, OriginalLanguage, TextId, ITranslation.enumTranslationStatus.tsEdited)
					Modified = True
				End If

			End If
			Node.StringId = StringId

			If Modified AndAlso AddInSettings.GlobalDBAlwaysScan Then
				Await FindGlobalTextsNewStringIDAsync(Node)
			End If

			If Node.IsHidden Then
				'reset the hidden state, 
				'or we may have choices controls for something not selectable
				Await SetHiddenHtmlStateAsync(Node, False)
			End If
		Else
			'we are disabling the node
			Node.Enabled = False
			HtmlStringInfo.StringType = enumHtmlStringType.Basic
			Await RemoveMetaResourceKeyExAsync(Node, ViewWrapper)

			If IsSameBasicType(NodeType, enumNodeType.ntHtmlStringEnabled) Then
				Node.Name = ml_string(1057, "Static text")
			End If

			' Only rows whose original text is empty try to release their string ID.
			If Not NewState AndAlso Node.OriginalText.Length = 0 Then
				Await RemoveStringIdIfUnusedAsync(Node.MLProject.TranslationStore, StringId, True)
			End If
		End If

		If HtmlStringInfo.DatabaseName IsNot Nothing Then
			Dim IControlProperty As IControlProperty = MLProject.ProjectInfo.FindProperty(Node.ComponentName, HtmlStringInfo.DatabaseName)

			If IControlProperty Is Nothing Then
				' A missing property record is created already carrying the new selected state and
				' resource name.
				IControlProperty = Await MLProject.ProjectInfo.AddPropertyAsync(
						Node.ComponentName, HtmlStringInfo.DatabaseName, -1,
						NewState, HtmlStringInfo.ResourceName, False)
			Else
				Await MLProject.ProjectInfo.SetSelectedAsync(IControlProperty, NewState)
			End If

			If NewState Then
				'the current new state is Enabled
				Await MLProject.ProjectInfo.SetStringIDAsync(IControlProperty, Node.StringId)
			Else
				' -1 detaches the property from any string ID while the row is disabled.
				Await MLProject.ProjectInfo.SetStringIDAsync(IControlProperty, -1)
			End If
		End If

		'now mark the languages of this string as dirty
		For Each Translation As ITranslation In MLProject.TranslationStore.TranslationsForID(StringId)
			' StringId holds the newly resolved ID when enabling and the row's previous ID when
			' disabling.
			foc.SetDirtyLanguage(Translation.IetfTag)
		Next

		' Redraws the row so its new name and enabled state show.
		Node.InvalidateRow()

		Return True
	End Function

#End Region

End Class
