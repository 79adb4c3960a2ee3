' Finds original-language texts that occur under more than one string ID in the solution-level
' store and in each project store, and lets the user choose how to merge them. The duplicates are
' shown in a virtual tree grid: one group row per text, with one child row per string ID.
' MergeTranslationsAsync has to run first, because it sets the culture and the highlight target,
' appends one column and one toolbar button per active language, and builds the tree through
' InitializeItemsAsync. It then shows the form modally. Clicks only change each row's NodeType,
' and CellValueNeeded reads that state back when the rows repaint. After OK, every row marked for
' removal is returned with the ID and text of its group's target.
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports TreeGridViewVirtual

Friend Class frmMergeDuplicateStringIDs2

    ''' <summary>
    ''' Culture-sensitive, case-sensitive comparison of Text with the shape of a Comparison(Of
    ''' ITranslation): negative, zero or positive, as String.Compare returns.
    ''' </summary>
    Private Shared Function CompareTranslationByText(x As ITranslation, y As ITranslation) As Integer
        Return String.Compare(x.Text, y.Text)
    End Function


    ''' <summary>
    ''' Target column: clicking a child row resets every sibling to mitTranslation, which clears
    ''' both the previous target and any removal marks, and then makes the clicked row the target.
    ''' Arrow column: toggles a child between mitTranslation and mitToBeRemoved. Group rows and
    ''' unlisted types fall through both Select blocks unchanged.
    ''' </summary>
    Private Sub tgvMerge_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles tgvMerge.CellContentClick
        Try
            If e.ColumnIndex = enumMergeColumns.colTarget Then
                Dim MergeNode As clsMergeItem = tgvMerge.GetNodeForVirtualIndex(e.RowIndex)
                Select Case MergeNode.NodeType
                    Case clsMergeItem.MergeItemType.mitTranslation, clsMergeItem.MergeItemType.mitToBeRemoved, clsMergeItem.MergeItemType.mitNoTarget
                        Dim GroupNode As TreeGridNode = MergeNode.Parent
                        ' TryCast skips any child that is not a clsMergeItem, so only merge rows
                        ' are reset.
                        For Each GroupChild As TreeGridNode In GroupNode.Nodes
                            Dim GroupChildNode As clsMergeItem = TryCast(GroupChild, clsMergeItem)
                            If GroupChildNode IsNot Nothing Then
                                GroupChildNode.NodeType = clsMergeItem.MergeItemType.mitTranslation
                            End If
                        Next

                        ' This is set after the reset loop, which would otherwise turn the new
                        ' target back into a plain translation.
                        MergeNode.NodeType = clsMergeItem.MergeItemType.mitTarget
                        ' Several sibling rows may have changed, so the whole virtual grid is
                        ' repainted and every visible cell is fetched again through
                        ' CellValueNeeded.
                        tgvMerge.Invalidate()
                End Select
            ElseIf e.ColumnIndex = enumMergeColumns.colArrow Then
                Dim MergeNode As clsMergeItem = tgvMerge.GetNodeForVirtualIndex(e.RowIndex)
                Select Case MergeNode.NodeType
                    Case clsMergeItem.MergeItemType.mitTarget, clsMergeItem.MergeItemType.mitNoTarget
                        'This is not a replaceable translation, or this is invalid
                        'Do nothing
                    Case clsMergeItem.MergeItemType.mitTranslation
                        ' A row can only be marked for replacement when its group already has a
                        ' target, since the marked ID would otherwise have nothing to be merged
                        ' into.
                        Dim GroupNode As TreeGridNode = MergeNode.Parent
                        Dim HasTargetNode As Boolean = False
                        For Each GroupChild As TreeGridNode In GroupNode.Nodes
                            Dim GroupChildNode As clsMergeItem = TryCast(GroupChild, clsMergeItem)
                            If GroupChildNode IsNot Nothing AndAlso GroupChildNode.NodeType = clsMergeItem.MergeItemType.mitTarget Then HasTargetNode = True : Exit For
                        Next
                        If HasTargetNode = False Then Exit Sub 'There should always be a target node
                        MergeNode.NodeType = clsMergeItem.MergeItemType.mitToBeRemoved
                        ' Only this row's state changed, so repainting this single row is enough.
                        tgvMerge.InvalidateRow(e.RowIndex)
                    ' A second click on a marked row removes the mark again.
                    Case clsMergeItem.MergeItemType.mitToBeRemoved
                        MergeNode.NodeType = clsMergeItem.MergeItemType.mitTranslation
                        tgvMerge.InvalidateRow(e.RowIndex)
                End Select

            End If

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub


    ''' <summary>
    ''' The culture whose translations are scanned for duplicates. InitializeItemsAsync reads its
    ''' Name, so it must be set before the tree is built.
    ''' </summary>
    Private mOriginalCulture As System.Globalization.CultureInfo

    ''' <summary>
    ''' Virtual mode: the grid holds no values and asks for each visible cell here. Group rows
    ''' supply the scope and the shared text, with blank check cells. Child rows supply the check
    ''' states, their string ID in the original column, the comment and one translation per language
    ''' column.
    ''' </summary>
    Private Sub tgvMerge_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs) Handles tgvMerge.CellValueNeeded
        Try
            Dim MergeItem As clsMergeItem = tgvMerge.GetNodeForVirtualIndex(e.RowIndex)
            ' A row index with no node leaves the cell empty.
            If MergeItem Is Nothing Then Exit Sub
            If MergeItem.NodeType = clsMergeItem.MergeItemType.mitGroup Then
                'Groups
                Select Case e.ColumnIndex
                    Case enumMergeColumns.colScope
                        e.Value = MergeItem.Scope
                    Case enumMergeColumns.colTarget
                        e.Value = enumExtendedCheckboxValue.AlwaysBlank
                    Case enumMergeColumns.colArrow
                        e.Value = enumExtendedCheckboxValue.AlwaysBlank
                    Case enumMergeColumns.colOriginal
                        e.Value = MergeItem.OriginalText
                End Select
            Else
                'Translations
                Dim StringID As Integer = MergeItem.Translation.ID
                Select Case e.ColumnIndex
                    Case enumMergeColumns.colScope
                        e.Value = MergeItem.Scope
                    Case enumMergeColumns.colTarget
                        Select Case MergeItem.NodeType
                            Case clsMergeItem.MergeItemType.mitGroup
                                e.Value = enumExtendedCheckboxValue.AlwaysBlank
                            Case clsMergeItem.MergeItemType.mitTarget
                                e.Value = enumExtendedCheckboxValue.Checked
                            Case Else
                                e.Value = enumExtendedCheckboxValue.Unchecked
                        End Select
                    Case enumMergeColumns.colArrow
                        Select Case MergeItem.NodeType
                            Case clsMergeItem.MergeItemType.mitGroup
                                e.Value = enumExtendedCheckboxValue.AlwaysBlank
                            ' AlwaysFalse is drawn with ImageFalse (UncheckedDisabled). The target
                            ' and no-target rows therefore look disabled in the arrow column,
                            ' which matches the click handler ignoring them there.
                            Case clsMergeItem.MergeItemType.mitTarget, clsMergeItem.MergeItemType.mitNoTarget
                                e.Value = enumExtendedCheckboxValue.AlwaysFalse
                            Case clsMergeItem.MergeItemType.mitToBeRemoved
                                e.Value = enumExtendedCheckboxValue.Checked
                            Case Else
                                e.Value = enumExtendedCheckboxValue.Unchecked
                        End Select
                    Case enumMergeColumns.colOriginal
                        ' Child rows show their numeric string ID under the original-text column,
                        ' while group rows show the text itself.
                        e.Value = StringID
                    Case enumMergeColumns.colComment
                        e.Value = MergeItem.Comment
                    Case Else
                        ' Language columns were appended in ActiveLanguages order, so subtracting
                        ' colLanguage gives the language index. For example, column 7 minus
                        ' colLanguage (5) gives ActiveLanguages(2).
                        Dim LanguageIndex As Integer = e.ColumnIndex - enumMergeColumns.colLanguage
                        Dim LanguageCode As String = ActiveLanguages(LanguageIndex).CultureInfo.Name
                        ' The lookup goes to the row's own store on every paint. When that
                        ' language has no translation, e.Value stays unset and the cell is blank.
                        Dim Translation As ITranslation = MergeItem.TranslationStore.TranslationForIDAndLang(StringID, LanguageCode)
                        If Not Translation Is Nothing Then
                            e.Value = Translation.Text
                        End If
                End Select
            End If

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Row -1 is the header row. For the target and arrow headers, every part except the text
    ''' content is painted, and then a centred icon is drawn on top.
    ''' </summary>
    Private Sub tgvMerge_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles tgvMerge.CellPainting
        Try
            If e.RowIndex = -1 Then
                If e.ColumnIndex = enumMergeColumns.colTarget Then
                    'Paint the target header manually
                    e.Paint(e.ClipBounds,
                            DataGridViewPaintParts.ErrorIcon Or DataGridViewPaintParts.Background _
                            Or DataGridViewPaintParts.Border Or DataGridViewPaintParts.SelectionBackground _
                            Or DataGridViewPaintParts.Focus Or DataGridViewPaintParts.ContentBackground)
                    ' Subtracting 8 centres a 16-pixel image. For example, a cell at X=100 with
                    ' width 40 gives x = 100 + 20 - 8 = 112.
                    e.Graphics.DrawImageUnscaled(ProjectResources.MergeTarget,
                                                 CInt(e.CellBounds.X + e.CellBounds.Width / 2 - 8),
                                                 CInt(e.CellBounds.Y + e.CellBounds.Height / 2 - 8))
                    ' Handled stops the grid from painting the header again over the icon.
                    e.Handled = True
                ElseIf e.ColumnIndex = enumMergeColumns.colArrow Then
                    'Paint the arrow header manually
                    e.Paint(e.ClipBounds,
                            DataGridViewPaintParts.ErrorIcon Or DataGridViewPaintParts.Background _
                            Or DataGridViewPaintParts.Border Or DataGridViewPaintParts.SelectionBackground _
                            Or DataGridViewPaintParts.Focus Or DataGridViewPaintParts.ContentBackground)
                    e.Graphics.DrawImageUnscaled(ProjectResources.MergeArrow,
                                                 CInt(e.CellBounds.X + e.CellBounds.Width / 2 - 8),
                                                 CInt(e.CellBounds.Y + e.CellBounds.Height / 2 - 8))
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub tgvMerge_SelectionChanged(sender As Object, e As EventArgs) Handles tgvMerge.SelectionChanged
        ' Selection is cleared as soon as it happens, so no row is ever highlighted as selected,
        ' and the khaki highlight of the specific row is never covered.
        tgvMerge.ClearSelection()
    End Sub

    Private Sub tsbScope_Click(sender As Object, e As EventArgs) Handles tsbScope.Click
        ' The scope column follows the button's Checked state at the moment of the click.
        colScope.Visible = tsbScope.Checked
    End Sub

    Private Sub tsbComment_Click(sender As Object, e As EventArgs) Handles tsbComment.Click
        colComment.Visible = tsbComment.Checked
        ' The comment column choice is saved, and MergeTranslationsAsync reads it back the next
        ' time the dialog opens.
        GeneralSettings.ShowCommentInMergeDialog = tsbComment.Checked
        GeneralSettings.SaveSettingsToStorage()
    End Sub

    Private Sub tsToolbar_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles tsToolbar.ItemClicked
        ' ItemClicked fires for every toolbar item, so a button is matched to a language by
        ' comparing its Text with the culture names given to the language buttons.
        Dim clickedToolStripButton = TryCast(e.ClickedItem, ToolStripButton)
        If clickedToolStripButton IsNot Nothing Then
            For i = 0 To ActiveLanguages.Count - 1
                If ActiveLanguages(i).CultureInfo.Name = e.ClickedItem.Text Then
                    ' Visibility is set to the inverse of Checked: ItemClicked is raised before
                    ' the button's own CheckOnClick toggle, so this is the state the button is
                    ' about to take. Button i and column colLanguage + i belong together because
                    ' both were created in ActiveLanguages order.
                    tgvMerge.Columns(enumMergeColumns.colLanguage + i).Visible = Not clickedToolStripButton.Checked
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Every column from colLanguage onward is a language column and every item from
    ''' mFirstLanguageButton onward is a language button. Setting Checked in code raises no
    ''' ItemClicked, so the columns are set here directly.
    ''' </summary>
    Private Sub ShowHideAllLanguages(ShowColumns As Boolean)
        Dim ColumnsCount As Integer = tgvMerge.Columns.Count
        Dim ToolBarCount As Integer = tsToolbar.Items.Count

        For i = enumMergeColumns.colLanguage To ColumnsCount - 1
            tgvMerge.Columns(i).Visible = ShowColumns
        Next
        For i = mFirstLanguageButton To ToolBarCount - 1
            Dim tsb = TryCast(tsToolbar.Items(i), ToolStripButton)
            If tsb IsNot Nothing Then tsb.Checked = ShowColumns
        Next
    End Sub

    ''' <summary>
    ''' Index of the first language button in tsToolbar. MergeTranslationsAsync records it just
    ''' before the language buttons are appended.
    ''' </summary>
    Private mFirstLanguageButton As Integer = 0

    Private Sub tsbAll_Click(sender As Object, e As EventArgs) Handles tsbAll.Click
        ShowHideAllLanguages(True)
    End Sub

    Private Sub tsbNone_Click(sender As Object, e As EventArgs) Handles tsbNone.Click
        ShowHideAllLanguages(False)
    End Sub

    ''' <summary>
    ''' Reapplies the localized captions and tooltips. The constructor calls it once, and it runs
    ''' again whenever the runtime language changes.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Text = MLString.ml_string(1894, "Merge duplicate translations")
        btCancel.Text = MLString.ml_string(43, "Cancel")
        btHelp.Text = MLString.ml_string(44, "Help")
        btMerge.Text = MLString.ml_string(1895, "Merge")
        colArrow.ToolTipText = MLString.ml_string(1899, "Select string IDs which will be replaced by the 'target' string ID.")
        colComment.HeaderText = MLString.ml_string(1103, "Comment")
        colOriginalText.HeaderText = MLString.ml_string(876, "Original Text")
        colScope.HeaderText = MLString.ml_string(1896, "Scope")
        colScope.ToolTipText = MLString.ml_string(1897, "Indicates the project name. ""Solution"" indicates that translations are stored as solution scope.")
        colTarget.ToolTipText = MLString.ml_string(1898, "Select the 'target' string ID to be used after merging.")
        tsbAll.Text = MLString.ml_string(123, "All")
        tsbAll.ToolTipText = MLString.ml_string(1904, "Show all language columns")
        tsbCaseInsensitive.ToolTipText = MLString.ml_string(3716, "Case Senesitive")
        tsbColumnSizeMode.ToolTipText = MLString.ml_string(1585, "Resize columns freely")
        tsbComment.Text = MLString.ml_string(1103, "Comment")
        tsbComment.ToolTipText = MLString.ml_string(1903, "Show the comment column")
        tsbNone.Text = MLString.ml_string(124, "None")
        tsbNone.ToolTipText = MLString.ml_string(1905, "Hide all language columns")
        tsbScope.Text = MLString.ml_string(1896, "Scope")
        tsbScope.ToolTipText = MLString.ml_string(1902, "Show the scope column")
        tslOptions.Text = MLString.ml_string(2208, "OPTIONS:")
        tslTitle.Text = MLString.ml_string(1900, "COLUMNS:")
        tslTitle.ToolTipText = MLString.ml_string(1901, "Use buttons on the toolbar to show and hide columns")
    End Sub

    Private Sub btHelp_Click(sender As Object, e As EventArgs) Handles btHelp.Click
        Try
            ' Opens the configured help file at this form's help keyword. Any failure, such as a
            ' missing file, is reported in the error dialog.
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        ml_UpdateControls()
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        ' The subscription is removed again in the Disposed handler, so a disposed form is not
        ' updated on later language changes.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Sub frmMergeDuplicateStringIDs2_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    ''' <summary>
    ''' True means case-sensitive grouping. The toolbar button shows the opposite,
    ''' case-insensitivity, so the two are always inverted when synchronised.
    ''' </summary>
    Private mCaseSensitive As Boolean = True

    ''' <summary>
    ''' Only the language columns are resized. Checked gives fixed 200-pixel columns with both
    ''' scroll bars, and unchecked makes them share the width equally through Fill with weight 100.
    ''' </summary>
    Private Sub tsbColumnSizeMode_Click(sender As Object, e As EventArgs) Handles tsbColumnSizeMode.Click
        Try
            If tsbColumnSizeMode.Checked Then
                tgvMerge.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                tgvMerge.ScrollBars = ScrollBars.Both

                For i = enumMergeColumns.colLanguage To tgvMerge.ColumnCount - 1
                    tgvMerge.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                    tgvMerge.Columns(i).Width = 200
                Next
            Else
                tgvMerge.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                For i = enumMergeColumns.colLanguage To tgvMerge.ColumnCount - 1
                    tgvMerge.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    tgvMerge.Columns(i).FillWeight = 100
                Next
            End If

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' These identify one translation to highlight and scroll to. mSpecificStringID is -1 and
    ''' mSpecificTS is Nothing when no project is given.
    ''' </summary>
    Private mSpecificProject As ProjectInfoEx
    Private mSpecificTS As ITranslationStore
    Private mSpecificStringID As Integer
    ''' <summary>
    ''' Set while the tree is built, when the row matching mSpecificTS and mSpecificStringID is
    ''' found. RowPrePaint uses it for the khaki highlight.
    ''' </summary>
    Private mSpecificNode As clsMergeItem = Nothing

    Private Sub tgvMerge_RowPrePaint(sender As Object, e As DataGridViewRowPrePaintEventArgs) Handles tgvMerge.RowPrePaint
        Try
            If mSpecificNode IsNot Nothing Then
                If mSpecificNode.VirtualIndex = e.RowIndex Then
                    ' The colour is applied just before the row paints, using the node's current
                    ' virtual index, so the highlight follows the row when groups above it expand
                    ' or collapse.
                    tgvMerge.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.Khaki
                End If
            End If


        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Returns a list of items to be merged. Only items marked as "mitToBeRemoved" are included in the collection. 
    ''' The target node is referred to by the NewStringID and the NewText properties.
    ''' </summary>
    Public Async Function MergeTranslationsAsync(OriginalCulture As System.Globalization.CultureInfo, Optional SpecificProject As ProjectInfoEx = Nothing, Optional SpecificStringID As Integer = -1, Optional CaseSensitive As Boolean = False) As Task(Of ValueTuple(Of DialogResult, IList(Of clsMergeItem)))
        ' These defaults mean that Cancel, or an exception anywhere in the method, returns
        ' (Cancel, Nothing). Only OK returns a list, which may be empty.
        Dim dr As DialogResult = DialogResult.Cancel
        Dim itms As IList(Of clsMergeItem) = Nothing
        Try
            mOriginalCulture = OriginalCulture
            mCaseSensitive = CaseSensitive
            tsbCaseInsensitive.Checked = Not mCaseSensitive
            mSpecificProject = SpecificProject
            mSpecificStringID = SpecificStringID
            ' Projects stored at solution level have their translations grouped under the solution
            ' store, because InitializeItemsAsync skips them. The highlight lookup therefore has
            ' to compare against that store.
            If mSpecificProject Is Nothing Then
                mSpecificTS = Nothing
            ElseIf mSpecificProject.ProjectStorage = enumProjectStorage.SolutionLevelXML Then
                mSpecificTS = ProjectInfoEx.SolutionLevelTS
            Else
                mSpecificTS = mSpecificProject.TranslationStore
            End If

            ' Recorded before the language buttons are added, so everything from this index onward
            ' is a language button.
            mFirstLanguageButton = tsToolbar.Items.Count


            colTarget.ImageUnchecked = ProjectResources.RadioButtonUnchecked
            colTarget.ImageChecked = ProjectResources.RadioButtonChecked
            colArrow.ImageChecked = ProjectResources.CheckedLeftArrow
            colArrow.ImageFalse = ProjectResources.UncheckedDisabled

            colTarget.RaiseClickEvent = True
            colArrow.RaiseClickEvent = True

            ' Each language gets one column and one button, created in the same order.
            ' CellValueNeeded and the toolbar handlers rely on this index pairing.
            For Each Language In ActiveLanguages
                Dim NewCol As New DataGridViewTextBoxColumn
                NewCol.FillWeight = 100
                NewCol.Resizable = DataGridViewTriState.True
                NewCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                NewCol.HeaderText = Language.CultureInfo.DisplayName
                NewCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                NewCol.ReadOnly = True
                tgvMerge.Columns.Add(NewCol)

                Dim tsbLanguage As ToolStripButton = New ToolStripButton
                tsbLanguage.DisplayStyle = ToolStripItemDisplayStyle.Text
                tsbLanguage.Text = Language.CultureInfo.Name
                tsbLanguage.ToolTipText = String.Format(MLString.ml_string(3672, "Show the language column :{0}"), Language.CultureInfo.DisplayName)
                tsbLanguage.Checked = True
                tsbLanguage.CheckOnClick = True
                tsToolbar.Items.Add(tsbLanguage)
            Next

            ' This runs after the language columns exist and mOriginalCulture is set, because the
            ' cells and the duplicate scan depend on both.
            Await InitializeItemsAsync(mCaseSensitive)

            colScope.Visible = tsbScope.Checked
            tsbComment.Checked = GeneralSettings.ShowCommentInMergeDialog
            colComment.Visible = tsbComment.Checked

            ' Modal: the groups are read only after the user closes the dialog, so the NodeType
            ' values reflect the final choices.
            dr = ShowDialog(controlToolWindow)

            If dr = DialogResult.OK Then

                'Now we need to collect the translations we want to merge. For each group, we need to find out which string ID will be used 
                'as a target and then add each item that will be removed (NodeType set to "mitToBeRemoved") to the collection
                itms = New List(Of clsMergeItem)

                ' For each group, the first target supplies the ID and text. Groups without a
                ' target contribute nothing. For example, a group with IDs 10 (target), 12
                ' (marked) and 15 (unmarked) yields one item, 12, with NewStringID 10; ID 15 is
                ' left alone.
                For Each GroupNode In tgvMerge.Nodes
                    Dim TargetStringID As Integer = -1
                    Dim TargetText As String = Nothing
                    For Each TranslationNode As clsMergeItem In GroupNode.Nodes
                        If TranslationNode.NodeType = clsMergeItem.MergeItemType.mitTarget Then
                            TargetStringID = TranslationNode.Translation.ID
                            TargetText = TranslationNode.OriginalText
                            'Assumed each group will have a target node
                            Exit For
                        End If
                    Next

                    If TargetStringID <> -1 Then
                        For Each TranslationNode As clsMergeItem In GroupNode.Nodes
                            If TranslationNode.NodeType = clsMergeItem.MergeItemType.mitToBeRemoved Then
                                TranslationNode.NewStringID = TargetStringID
                                TranslationNode.NewText = TargetText
                                itms.Add(TranslationNode)
                            End If
                        Next
                    End If
                Next

            End If

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
        Return (dr, itms)
    End Function
    ''' <summary>
    ''' Rebuilds the whole tree, which discards every target and removal choice. The solution store
    ''' comes first with scope "Solution", then each project that keeps its own store, with its
    ''' project name as scope.
    ''' </summary>
    Private Async Function InitializeItemsAsync(CaseSensitive As Boolean) As Task
        Try
            tgvMerge.Nodes.Clear()
            mSpecificNode = Nothing

            If ProjectInfoEx.SolutionLevelTS IsNot Nothing Then
                Await InitializeItemsAsync(ProjectInfoEx.SolutionLevelTS, "Solution", CaseSensitive)
            End If

            For Each proj In ActiveProjects
                If proj.ProjectStorage = enumProjectStorage.SolutionLevelXML Then Continue For
                Await InitializeItemsAsync(proj.TranslationStore, proj.ProjectName, CaseSensitive)
            Next
            If mSpecificNode IsNot Nothing Then
                ' The parent group's index is used so that the group containing the highlighted
                ' translation is scrolled into view.
                EnsureRowVisible(tgvMerge, mSpecificNode.Parent.VirtualIndex)
            End If

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Function
    ''' <summary>
    ''' Builds the duplicate groups for one store. Translations in the original culture with
    ''' non-empty text are grouped by text, lowercased when case-insensitive, and only keys shared
    ''' by more than one ID are kept. For example, "OK" (1), "ok" (2) and "OK" (3) give group "OK"
    ''' with IDs 1 and 3, or group "ok" with IDs 1, 2 and 3.
    ''' </summary>
    Private Async Function InitializeItemsAsync(ts As ITranslationStore, Scope As String, CaseSensitive As Boolean) As Task
        Dim oTranslations As ICollection(Of ITranslation) = ts.TranslationsForLang(mOriginalCulture.Name, ITranslationStore.SortTranslations.stNone)
        Dim itms As IEnumerable(Of String)
        If CaseSensitive Then
            itms = oTranslations.Where(Function(Translation) Not String.IsNullOrEmpty(Translation.Text)).GroupBy(Function(Translation) Translation.Text, Function(Translation) Translation, Function(TranslationText, a) New With {TranslationText, .Group = a}).Where(Function(a) a.Group.Count > 1).Select(Function(a) a.TranslationText)
        Else
            itms = oTranslations.Where(Function(Translation) Not String.IsNullOrEmpty(Translation.Text)).GroupBy(Function(Translation) Translation.Text.ToLower, Function(Translation) Translation, Function(TranslationText, a) New With {TranslationText, .Group = a}).Where(Function(a) a.Group.Count > 1).Select(Function(a) a.TranslationText)
        End If

        For Each TranslationText In itms
            ' The group row carries the grouping key, so in case-insensitive mode its text is the
            ' lowercased form.
            Dim GroupNode As New clsMergeItem(TranslationText, Scope, ts)
            Await ExpandOnMainThreadAsync(GroupNode)
            tgvMerge.Nodes.Add(GroupNode)
            Dim itmsText As IEnumerable(Of ITranslation)
            If CaseSensitive Then
                itmsText = oTranslations.Where(Function(Translation) Translation.Text = TranslationText).Select(Function(Translation) Translation)
            Else
                ' This filter runs over all translations, not the pre-filtered ones, so the
                ' Nothing check prevents ToLower from throwing. Empty texts never match, because
                ' keys are non-empty.
                itmsText = oTranslations.Where(Function(Translation) Translation.Text IsNot Nothing AndAlso Translation.Text.ToLower = TranslationText).Select(Function(Translation) Translation)
            End If
            For Each Translation In itmsText
                Dim TranslationNode = New clsMergeItem(Translation, Scope, ts)
                GroupNode.Nodes.Add(TranslationNode)


                ' Reference comparison: only the store chosen in MergeTranslationsAsync matches. A
                ' second match would replace the first.
                If ts Is mSpecificTS AndAlso Translation.ID = mSpecificStringID Then
                    mSpecificNode = TranslationNode
                End If
            Next

        Next
    End Function

    ''' <summary>
    ''' The button means case-insensitive, so it is inverted into mCaseSensitive. Errors are caught
    ''' here because an Async Sub cannot pass exceptions to its caller.
    ''' </summary>
    Private Async Sub tsbCaseInsensitive_Click(sender As Object, e As EventArgs) Handles tsbCaseInsensitive.Click
        Try
            mCaseSensitive = Not tsbCaseInsensitive.Checked

            Await InitializeItemsAsync(mCaseSensitive)

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Handlers compare e.ColumnIndex directly with these values, so they must match the order of
    ''' the fixed grid columns. colLanguage (5) is the index of the first appended language column.
    ''' </summary>
    Private Enum enumMergeColumns
        colScope
        colTarget
        colArrow
        colOriginal
        colComment
        colLanguage
    End Enum

End Class
