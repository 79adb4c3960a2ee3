' Handles a right-click on any of the three grids by finding the row, column and cell under the
' pointer, storing them in the shared MouseClick fields, and opening one of three context menus. A
' click on column 0 of a translatable row opens the show/hide menu (cmSunMoon), and a click on the
' image in its column 1 opens the check-box menu. Any other click opens the grid menu, whose items
' are shown, enabled, checked and labelled from the node, its project and the language column.
' Building the grid menu awaits translator availability checks, so mGridMenuPending blocks
' overlapping runs, and any exception is held until the Finally has cleared that flag.
Imports System.ComponentModel
Imports MultiLangBase
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports TreeGridViewVirtual


Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

    ' True while tgv_MouseUp awaits the translator checks for the grid menu.
    Private mGridMenuPending As Boolean

    ''' <summary>
    ''' Because this is an Async Sub, the mouse-up event returns to the caller at the first Await,
    ''' so another mouse-up can be raised before this one has finished building its menu.
    ''' </summary>
    Private Async Sub tgv_MouseUp(sender As Object, e As MouseEventArgs) Handles tgvSource.MouseUp, tgvResources.MouseUp, tgvControls.MouseUp
        ' The exception is kept here and shown after the Try block, because Visual Basic does not
        ' allow Await inside a Catch block.
        ' A mouse-up while an earlier one is still building the grid menu is ignored.
        If mGridMenuPending Then Return
        ' Stays Nothing unless the Try body throws, and is checked only after the Finally has run.
        Dim unhandledException As Exception = Nothing
        Try
            ' Only the right button opens a menu; any other button leaves the handler without
            ' doing anything.
            If e.Button = MouseButtons.Right Then
                ' A menu is built only when at least one project is active and none of the three
                ' context menus is already open, so a right-click does not rewrite the items of a
                ' menu that is still on screen.
                If ActiveProjects.Count > 0 AndAlso Not cmCheckBox.Visible AndAlso Not cmSunMoon.Visible AndAlso Not cmGrids.Visible Then
                    Dim tgv As TreeGridView
                    'record the cell that is under the mouse
                    Dim mouseClickHit As DataGridView.HitTestInfo
                    Dim mouseClickProject As ProjectInfoEx

                    ' These flags start False and are set from the hit below; together they decide
                    ' which of the three menus opens and which of its items are shown.
                    Dim nodeIsEnabled = False
                    Dim columnIsEditable = False
                    Dim mouseClickTranslation As ITranslation = Nothing
                    Dim cellHasImage = False
                    Dim nodeIsOptionalStringID = False
                    ' Used later to let Remove translation act on several rows even when the
                    ' clicked node itself is not enabled.
                    Dim moreThanOneRowSelected As Boolean

                    ' If a cell is being edited, mEditCancelled is set and the current cell moves
                    ' to column 0 of the editing row, which takes the grid out of edit mode before
                    ' any menu acts on it.
                    If Not LangEdit Is Nothing Then
                        With CType(LangEdit.EditingControlDataGridView, TreeGridView)
                            mEditCancelled = True
                            .CurrentCell = .Rows(LangEdit.EditingControlRowIndex).Cells(0)
                        End With
                    End If

                    'row under the mouse click
                    tgv = CType(sender, TreeGridView)
                    ' HitTest reports a RowIndex and ColumnIndex of -1 when the point is not over
                    ' a row or column, for example on blank space below the last row.
                    mouseClickHit = tgv.HitTest(e.X, e.Y)

                    moreThanOneRowSelected = tgv.SelectedRows.Count > 1
                    ' The row, node and cell fields are reset before being filled, so a click on
                    ' empty space cannot leave a node from an earlier click in place for the menu
                    ' handlers.
                    MouseClickColumn = mouseClickHit.ColumnIndex
                    MouseClickIndex = mouseClickHit.RowIndex
                    MouseClickGrid = tgv
                    MouseClickRow = Nothing
                    MouseClickNode = Nothing
                    MouseClickCell = Nothing
                    If mouseClickHit.RowIndex >= 0 Then
                        MouseClickRow = tgv.Rows(mouseClickHit.RowIndex)
                        ' The grid is virtual, so the visible row index is turned into its tree
                        ' node through GetNodeForVirtualIndex instead of being read from the row.
                        MouseClickNode = CType(tgv.GetNodeForVirtualIndex(mouseClickHit.RowIndex), clsLanguageGridRow)
                    End If

                    ' The cell and project are filled only when the hit found a node. Otherwise
                    ' mouseClickProject stays Nothing, and the language checks below fall back to
                    ' the active projects.
                    If Not MouseClickNode Is Nothing AndAlso Not MouseClickRow Is Nothing Then
                        nodeIsEnabled = IsEnabled(MouseClickNode.NodeType)
                        ' ColumnIndex is -1 for a click on the row header, so no cell is taken in
                        ' that case.
                        If MouseClickColumn >= 0 Then
                            MouseClickCell = MouseClickRow.Cells(MouseClickColumn)
                        End If
                        mouseClickProject = MouseClickNode.MLProject
                    End If
                    ' Columns at index 5 and above, apart from the comment column, are handled as
                    ' language columns. Column 0 of a translatable node selects the show/hide
                    ' menu, and column 1 selects the check-box menu only when the click landed on
                    ' the cell's image. For example, a click on the text of column 1 leaves both
                    ' flags False and opens the grid menu.
                    If mouseClickHit.ColumnIndex >= 5 AndAlso mouseClickHit.ColumnIndex <> gCommentCol Then
                        columnIsEditable = True
                    ElseIf Not MouseClickNode Is Nothing AndAlso IsTranslatable(MouseClickNode.NodeType) Then
                        If mouseClickHit.ColumnIndex = 0 Then
                            nodeIsOptionalStringID = True
                        ElseIf mouseClickHit.ColumnIndex = 1 Then
                            Dim cell = TryCast(MouseClickCell, TreeGridCell)
                            If Not cell Is Nothing Then
                                ' The image hit is read from the flag the tree cell recorded for
                                ' its last click, not from the current mouse coordinates.
                                cellHasImage = cell.LastClickWasOnImage
                            End If
                        End If
                    End If

                    ' The sender is compared by reference with the global grid instances, and each
                    ' group of items below is shown only on the grid it applies to.
                    Dim contextMenuIsControls = MouseClickGrid Is tgvControlsGlobal
                    Dim contextMenuIsSource = MouseClickGrid Is tgvSourceGlobal
                    Dim contextMenuIsResources = MouseClickGrid Is tgvResourcesGlobal

                    ' In the show/hide menu, the property items appear only on the controls grid,
                    ' and the regex filter and the per-string and per-line hide items appear only
                    ' on the source grid.
                    If nodeIsOptionalStringID Then
                        cmiSMHideProperty.Visible = contextMenuIsControls
                        cmiSMShowProperty.Visible = contextMenuIsControls
                        cmiSMPropertySep.Visible = contextMenuIsControls
                        cmiSMHideAllNonSelected.Visible = contextMenuIsControls
                        cmiSMTextSep.Visible = contextMenuIsControls
                        cmiSMSourceOnlySep.Visible = contextMenuIsSource
                        cmiSMFilterRegEx.Visible = contextMenuIsSource
                        cmiSMHideSpecificMethodSep.Visible = contextMenuIsSource
                        cmiSMHideIndividualString.Visible = contextMenuIsSource
                        cmiSMHideLine.Visible = contextMenuIsSource

                        Dim originalText = MouseClickNode.OriginalText
                        ' Long text is cut so the caption stays short. For example, a
                        ' 120-character string is shown as its first 50 characters followed by
                        ' "...".
                        If Not originalText Is Nothing AndAlso originalText.Length > 50 Then
                            originalText = originalText.Substring(0, 50) & "..."
                        End If
                        ' With no text there is nothing to match, so both items keep their generic
                        ' caption and are disabled.
                        If String.IsNullOrEmpty(originalText) Then
                            cmiSMHideText.Text = ml_string(1360, "Hide this text everywhere")
                            cmiSMHideText.Enabled = False
                            cmiSMShowText.Text = ml_string(1361, "Show this text everywhere")
                            cmiSMShowText.Enabled = False
                        Else
                            cmiSMHideText.Text = String.Format(ml_string(1380, "Hide ""{0}"" everywhere"), originalText)
                            cmiSMHideText.Enabled = True
                            cmiSMShowText.Text = String.Format(ml_string(1379, "Show ""{0}"" everywhere"), originalText)
                            cmiSMShowText.Enabled = True
                        End If

                        ' The property name comes from the node's associated object: a control
                        ' node gives its SimpleName and an HTML string gives its AttributeName.
                        ' Any other object leaves the name empty, which disables both property
                        ' items.
                        If contextMenuIsControls Then
                            Dim propertyName As String = ""
                            Dim controlsNode = TryCast(MouseClickNode.AssociatedObject, ControlsNodeInfo)
                            If Not controlsNode Is Nothing Then
                                propertyName = controlsNode.SimpleName
                            Else
                                Dim htmlNode = TryCast(MouseClickNode.AssociatedObject, HtmlStringInfo)
                                If Not htmlNode Is Nothing Then
                                    propertyName = htmlNode.AttributeName
                                End If
                            End If

                            If propertyName.IsNullOrEmpty Then
                                cmiSMHideProperty.Text = ml_string(1358, "Hide this property everywhere")
                                cmiSMHideProperty.Enabled = False
                                cmiSMShowProperty.Text = ml_string(1359, "Show this property everywhere")
                                cmiSMShowProperty.Enabled = False
                            Else
                                cmiSMHideProperty.Text = String.Format(ml_string(1378, "Hide property ""{0}"" everywhere"), propertyName)
                                cmiSMHideProperty.Enabled = True
                                cmiSMShowProperty.Text = String.Format(ml_string(1377, "Show property ""{0}"" everywhere"), propertyName)
                                cmiSMShowProperty.Enabled = True
                            End If
                        End If

                        If contextMenuIsSource Then
                            ' On the source grid, the hide items are disabled when the string or
                            ' the line is already hidden.
                            cmiSMHideIndividualString.Enabled = Not MouseClickNode.IsHiddenString
                            cmiSMHideLine.Enabled = Not MouseClickNode.IsHidden
                        End If

                        ' The menu opens at the mouse position, relative to the grid that was
                        ' clicked.
                        cmSunMoon.Show(tgv, e.Location)
                    ElseIf cellHasImage Then
                        cmiCBSelectProperty.Visible = contextMenuIsControls
                        cmiCBDeselectProperty.Visible = contextMenuIsControls
                        cmiCBPropertySep.Visible = contextMenuIsControls
                        cmiCBSourceOnlySep.Visible = contextMenuIsSource
                        cmiCBFilterRegEx.Visible = contextMenuIsSource

                        Dim originalText = MouseClickNode.OriginalText
                        If Not originalText Is Nothing AndAlso originalText.Length > 50 Then
                            originalText = originalText.Substring(0, 50) & "..."
                        End If
                        If String.IsNullOrEmpty(originalText) Then
                            cmiCBSelectText.Text = ml_string(1355, "Select this text everywhere")
                            cmiCBSelectText.Enabled = False
                            cmiCBDeselectText.Text = ml_string(1356, "Deselect this text everywhere")
                            cmiCBDeselectText.Enabled = False
                        Else
                            cmiCBSelectText.Text = String.Format(ml_string(1376, "Select ""{0}"" everywhere"), originalText)
                            cmiCBSelectText.Enabled = True
                            cmiCBDeselectText.Text = String.Format(ml_string(1375, "Deselect ""{0}"" everywhere"), originalText)
                            cmiCBDeselectText.Enabled = True
                        End If

                        If contextMenuIsControls Then
                            Dim propertyName As String = ""
                            Dim controlsNode = TryCast(MouseClickNode.AssociatedObject, ControlsNodeInfo)
                            If Not controlsNode Is Nothing Then
                                propertyName = controlsNode.SimpleName
                            Else
                                Dim htmlNode = TryCast(MouseClickNode.AssociatedObject, HtmlStringInfo)
                                If Not htmlNode Is Nothing Then
                                    propertyName = htmlNode.AttributeName
                                End If
                            End If

                            If propertyName.IsNullOrEmpty Then
                                cmiCBSelectProperty.Text = ml_string(1353, "Select this property everywhere")
                                cmiCBSelectProperty.Enabled = False
                                cmiCBDeselectProperty.Text = ml_string(1354, "Deselect this property everywhere")
                                cmiCBDeselectProperty.Enabled = False
                            Else
                                cmiCBSelectProperty.Text = String.Format(ml_string(1374, "Select property ""{0}"" everywhere"), propertyName)
                                cmiCBSelectProperty.Enabled = True
                                cmiCBDeselectProperty.Text = String.Format(ml_string(1373, "Deselect property ""{0}"" everywhere"), propertyName)
                                cmiCBDeselectProperty.Enabled = True
                            End If
                        End If

                        cmCheckBox.Show(tgv, e.Location)
                    Else
                        ' This first pass sets visibility from the node and column flags only. On
                        ' a language column several of these items are set again below, once the
                        ' original-language check is known.
                        cmiLanguage.Visible = columnIsEditable
                        cmiIsLangSep.Visible = columnIsEditable
                        cmiCopyToCurrentText.Visible = If(nodeIsEnabled AndAlso columnIsEditable, True, False)
                        cmiCopyFromCurrentText.Visible = If(nodeIsEnabled AndAlso columnIsEditable, True, False)
                        cmiCopyFromResourceString.Visible = If(nodeIsEnabled AndAlso columnIsEditable AndAlso CompareToResXMode, True, False)
                        ' Remove translation is offered for a node that is not enabled when
                        ' several rows are selected, as long as the column is a language column.
                        cmiRemoveTranslation.Visible = If(nodeIsEnabled OrElse moreThanOneRowSelected, columnIsEditable, False)
                        cmiTranslationMemory.Visible = If(nodeIsEnabled, columnIsEditable, False)
                        cmiTranslationSep.Visible = If(nodeIsEnabled, columnIsEditable, False)
                        cmiTranslationStatus.Visible = If(nodeIsEnabled, columnIsEditable, False)
                        cmiTranslationStatusSep.Visible = If(nodeIsEnabled, columnIsEditable, False)

                        'if not OK to edit, still show these actions
                        cmiSelectDifferentStringID.Visible = nodeIsEnabled
                        cmiSyncWithGlobalDatabase.Visible = nodeIsEnabled
                        cmiSelectedSep.Visible = nodeIsEnabled

                        ' The select, hide and regex filter items belong to the source grid only,
                        ' and Delete resource belongs to the resources grid only.
                        cmiSelectAllNonHidden.Visible = contextMenuIsSource
                        cmiHideAllNonSelected.Visible = contextMenuIsSource
                        cmiFilterUsingRegex.Visible = contextMenuIsSource
                        cmiContextSourceOnlySep.Visible = contextMenuIsSource
                        cmiDeleteResource.Visible = contextMenuIsResources

                        ' Items that act on a single string are disabled when more than one row is
                        ' selected; a selection count of zero also passes this check.
                        cmiCopyFromResourceString.Enabled = tgv.SelectedRows.Count <= 1
                        cmiRemoveTranslation.Enabled = tgv.SelectedRows.Count <= 1
                        ' Choosing a different string ID also needs a clicked node whose type
                        ' allows an optional translation.
                        cmiSelectDifferentStringID.Enabled = tgv.SelectedRows.Count <= 1 AndAlso
                                                            Not MouseClickNode Is Nothing AndAlso
                                                            IsOptionalTranslation(MouseClickNode.NodeType)
                        cmiSyncWithGlobalDatabase.Enabled = tgv.SelectedRows.Count <= 1
                        cmiTranslationMemory.Enabled = tgv.SelectedRows.Count <= 1

                        ' Without a component name there is nothing to ignore or rescan, so both
                        ' items are disabled and a generic caption is shown.
                        If MouseClickNode Is Nothing OrElse
                                MouseClickNode.ComponentName Is Nothing OrElse
                                MouseClickNode.ComponentName.Length = 0 Then
                            Dim menuText As String = ml_string(1372, "Ignore component (Control+Shift+Space)")

                            cmiIgnoreThisComponent.Text = menuText
                            cmiIgnoreThisComponent.Image = ProjectResources.NoEntry_16_16
                            cmiIgnoreThisComponent.Enabled = False
                            cmiRescanThisModule.Enabled = False
                        Else
                            ' The caption, image and Tag follow the module's current state: Tag is
                            ' False when the component is already ignored and True when it is not.
                            If mouseClickProject.ProjectInfo.IsIgnoredModule(MouseClickNode.ComponentName) Then
                                cmiIgnoreThisComponent.Text = String.Format(ml_string(1371, "Handle {0} (Control+Shift+Space)"), MouseClickNode.ComponentName)
                                cmiIgnoreThisComponent.Image = ProjectResources.StraightOn
                                cmiIgnoreThisComponent.Tag = False
                            Else
                                cmiIgnoreThisComponent.Text = String.Format(ml_string(1370, "Ignore {0} (Control+Shift+Space)"), MouseClickNode.ComponentName)
                                cmiIgnoreThisComponent.Image = ProjectResources.NoEntry_16_16
                                cmiIgnoreThisComponent.Tag = True
                            End If
                            cmiIgnoreThisComponent.Enabled = True
                            cmiRescanThisModule.Enabled = True
                        End If

                        If contextMenuIsResources Then
                            If Not MouseClickNode Is Nothing AndAlso IsTranslatable(MouseClickNode.NodeType) Then
                                'enable the Delete option if there are no code literals using this resource
                                Dim resNodeList As New List(Of clsLanguageGridRow)
                                ' The source and controls trees of the node's project are searched
                                ' by the resource's full name. Delete is enabled only when neither
                                ' tree has a node that uses it.
                                GetNodesForNamedResource(mouseClickProject.RootNodeSource.Nodes, resNodeList, MouseClickNode.FullName)
                                GetNodesForNamedResource(mouseClickProject.RootNodeControls.Nodes, resNodeList, MouseClickNode.FullName)
                                If resNodeList.Count > 0 Then
                                    'some code is using resource - set enabled to False
                                    cmiDeleteResource.Enabled = False
                                Else
                                    'no code is using resource - set enabled to True
                                    cmiDeleteResource.Enabled = True
                                End If
                            Else
                                'not a translatable string - disable the Delete option
                                cmiDeleteResource.Enabled = False
                            End If
                        End If

                        If columnIsEditable Then
                            ' The clicked column is cast to a language column to read its IETF tag
                            ' and display name.
                            Dim langCol As clsDgvLanguageTextColumn = CType(tgv.Columns(mouseClickHit.ColumnIndex), clsDgvLanguageTextColumn)

                            Dim isOriginalLanguage As Boolean = False
                            ' When the click has no project, the column counts as original if it
                            ' is the original language of any active project, and the loop stops
                            ' at the first match.
                            If Not mouseClickProject Is Nothing Then
                                isOriginalLanguage = mouseClickProject.IsOriginalLanguage(langCol.LanguageIetfTag)
                            Else
                                For Each tempProject In ActiveProjects
                                    If tempProject.IsOriginalLanguage(langCol.LanguageIetfTag) Then
                                        isOriginalLanguage = True
                                        Exit For
                                    End If
                                Next
                            End If

                            ' The original language cannot be removed or chosen as original again,
                            ' so both items are disabled for it and the original item is shown
                            ' checked.
                            cmiRemoveLanguage.Enabled = Not isOriginalLanguage
                            cmiLanguageOriginal.Enabled = Not isOriginalLanguage
                            cmiLanguageOriginal.Checked = isOriginalLanguage

                            ' In the original-language column the translator options are hidden;
                            ' this overrides the visibility set in the first pass.
                            Dim showTranslatorOptions = If(nodeIsEnabled AndAlso columnIsEditable AndAlso Not isOriginalLanguage, True, False)
                            cmiCopyToCurrentText.Visible = showTranslatorOptions
                            cmiCopyFromCurrentText.Visible = showTranslatorOptions
                            cmiCopyFromResourceString.Visible = If(nodeIsEnabled AndAlso columnIsEditable AndAlso CompareToResXMode, True, False)
                            cmiRemoveTranslation.Visible = If(nodeIsEnabled OrElse moreThanOneRowSelected, columnIsEditable AndAlso Not isOriginalLanguage, False)
                            cmiTranslationMemory.Visible = showTranslatorOptions
                            cmiTranslationSep.Visible = showTranslatorOptions

                            cmiLanguage.Text = String.Format(ml_string(1369, "Language: {0}"), langCol.LanguageName)
                            cmiRemoveLanguage.Text = ml_string(248, "Remove Language: ") & langCol.LanguageName
                            cmiSetFontForLanguage.Text = ml_string(249, "Set Font for ") & langCol.LanguageName

                            ' These captions name the online services and are not passed through
                            ' ml_string.
                            cmiLanguageMicrosoftTranslator.Text = String.Format("Microsoft Translator: {0}", langCol.LanguageName)
                            cmiLanguageGoogleTranslator.Text = String.Format("Google Translator: {0}", langCol.LanguageName)
                            cmiLanguageDeepLTranslator.Text = String.Format("DeepL Translator: {0}", langCol.LanguageName)

                            If nodeIsEnabled Then
                                ' The translation is looked up only for enabled nodes. Otherwise
                                ' it stays Nothing, which disables Remove translation (unless
                                ' several rows are selected) and every status item below.
                                mouseClickTranslation = mouseClickProject.TranslationStore.TranslationForIDAndLang(MouseClickNode.StringId, langCol.LanguageIetfTag)
                            End If
                            If moreThanOneRowSelected Then
                                cmiRemoveTranslation.Enabled = True
                            Else
                                cmiRemoveTranslation.Enabled = Not mouseClickTranslation Is Nothing
                            End If

                            ' The language tag and language are set only here, on a language
                            ' column, for the menu handlers to read.
                            MouseClickIetfTag = langCol.LanguageIetfTag
                            MouseClickLang = ActiveLanguages.GetByIetfTag(MouseClickIetfTag)
                            If mouseClickProject Is Nothing Then
                                cmiLanguageAddToProject.Text = String.Format(ml_string(3652, "Add {0} to <current project>"), langCol.LanguageName)
                                cmiLanguageAddToProject.Enabled = False
                            Else
                                cmiLanguageAddToProject.Text = String.Format(ml_string(3653, "Add {0} to {1}"), langCol.LanguageName, mouseClickProject.ProjectName)
                                ' Adding the language is enabled only when the clicked node's
                                ' project does not already contain it.
                                cmiLanguageAddToProject.Enabled = Not mouseClickProject.Languages.ExistsByIetfTag(MouseClickIetfTag)
                            End If

                            Dim theProject As ProjectInfoEx = mouseClickProject
                            ' The availability checks take a project. When the click has none, the
                            ' first active project is used, and the check at the top makes sure
                            ' one exists.
                            If theProject Is Nothing AndAlso ActiveProjects.Count > 0 Then
                                theProject = ActiveProjects(0)
                            End If

                            ' This is set just before the first Await. While the checks run,
                            ' control returns to the message loop, and without the flag a new
                            ' mouse-up could rebuild these same items at the same time.
                            mGridMenuPending = True
                            ' Each translator item is enabled only when the service is available
                            ' for the project and the clicked language supports it. If() evaluates
                            ' the support flag only when the service is available.
                            cmiLanguageMicrosoftTranslator.Enabled =
                                If(Await MicrosoftTranslatorReallyAvailableAsync(theProject),
                                   CBool(MouseClickLang.MicrosoftTranslatorSupport),
                                   False)
                            cmiLanguageGoogleTranslator.Enabled =
                                If(Await GoogleTranslatorReallyAvailableAsync(theProject),
                                   CBool(MouseClickLang.GoogleTranslatorSupport),
                                   False)

                            ' The status item that matches the translation's Status is checked.
                            ' When there is no translation, only Fallback is checked.
                            cmiFallback.Checked = mouseClickTranslation Is Nothing
                            cmiOriginalText.Checked =
                                If(mouseClickTranslation Is Nothing,
                                   False,
                                   mouseClickTranslation.Status = ITranslation.enumTranslationStatus.tsOriginalText)
                            cmiEdited.Checked =
                                If(mouseClickTranslation Is Nothing,
                                   False,
                                   mouseClickTranslation.Status = ITranslation.enumTranslationStatus.tsEdited)
                            cmiGlobalDatabase.Checked =
                                If(mouseClickTranslation Is Nothing,
                                   False,
                                   mouseClickTranslation.Status = ITranslation.enumTranslationStatus.tsGlobalDatabase)
                            cmiSpreadsheetImport.Checked =
                                If(mouseClickTranslation Is Nothing,
                                   False,
                                   mouseClickTranslation.Status = ITranslation.enumTranslationStatus.tsExcelImport)
                            cmiOnlineTranslation.Checked =
                                If(mouseClickTranslation Is Nothing,
                                   False,
                                   mouseClickTranslation.Status = ITranslation.enumTranslationStatus.tsOnlineTranslation)
                            cmiImportedLocalization.Checked =
                                If(mouseClickTranslation Is Nothing,
                                   False,
                                   mouseClickTranslation.Status = ITranslation.enumTranslationStatus.tsImportedLocalization)
                            cmiOutOfDate.Checked =
                                If(mouseClickTranslation Is Nothing,
                                   False,
                                   mouseClickTranslation.Status = ITranslation.enumTranslationStatus.tsOutOfDate)
                            cmiConflicted.Checked =
                                If(mouseClickTranslation Is Nothing,
                                   False,
                                   mouseClickTranslation.Status = ITranslation.enumTranslationStatus.tsConflicted)

                            ' Fallback and Conflicted are disabled in both branches, so they can
                            ' only show state. The other status items can be chosen only when a
                            ' translation exists.
                            If mouseClickTranslation Is Nothing Then
                                cmiFallback.Enabled = False
                                cmiOriginalText.Enabled = False
                                cmiEdited.Enabled = False
                                cmiGlobalDatabase.Enabled = False
                                cmiSpreadsheetImport.Enabled = False
                                cmiOnlineTranslation.Enabled = False
                                cmiImportedLocalization.Enabled = False
                                cmiOutOfDate.Enabled = False
                                cmiConflicted.Enabled = False
                            Else
                                cmiFallback.Enabled = False
                                cmiOriginalText.Enabled = True
                                cmiEdited.Enabled = True
                                cmiGlobalDatabase.Enabled = True
                                cmiSpreadsheetImport.Enabled = True
                                cmiOnlineTranslation.Enabled = True
                                cmiImportedLocalization.Enabled = True
                                cmiOutOfDate.Enabled = True
                                cmiConflicted.Enabled = False
                            End If

                            ' These two items only mirror the current settings for status colours
                            ' and tooltips.
                            cmiUseBackgroundColours.Checked = AddInSettings.TranslationStatusColours
                            cmiUseStatusTooltip.Checked = AddInSettings.TranslationStatusTooltips
                        Else
                            ' On a column that is not a language column, every translation item is
                            ' hidden, whatever the first pass set.
                            cmiCopyToCurrentText.Visible = False
                            cmiCopyFromCurrentText.Visible = False
                            cmiCopyFromResourceString.Visible = False
                            cmiRemoveTranslation.Visible = False
                            cmiTranslationMemory.Visible = False
                            cmiTranslationSep.Visible = False
                        End If

                        ' The grid menu opens only after the awaited checks have finished, so its
                        ' translator items show their results.
                        cmGrids.Show(tgv, e.Location)
                    End If
                End If
            End If
        Catch ex As Exception
            ' The exception is kept so it can be awaited and reported after the Finally.
            unhandledException = ex
        Finally
            ' The flag is cleared on every exit from the Try, including an exception, so a failed
            ' run does not block later right-clicks.
            mGridMenuPending = False
        End Try
        If Not unhandledException Is Nothing Then
            ' The error is reported only after the flag is cleared, so the grids accept new
            ' right-clicks while the error is shown.
            Await ShowErrorAndCleanUpAsync(unhandledException, "Unhandled error", True)
        End If
    End Sub

End Class
