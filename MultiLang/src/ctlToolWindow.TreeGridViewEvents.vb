' Handles the events shared by the three virtual tree grids for controls, source and resources,
' plus helpers for hiding source strings, collecting selected rows and writing original texts back
' to the scan-result caches. CellValueNeeded builds each comment and language cell on demand from
' the project's translation store, choosing the text, the colours, the tooltip and the cell's
' EditStatus. Editing works through shared state: EditingControlShowing stores the text box in
' LangEdit and the cell in mEditCell, and seeds NewEditStatus. The LangEdit handlers then rely on
' those fields and switch NewEditStatus to tsEdited. RowPrePaint keeps each row's comment cell,
' and column 1 of the resource grid, read-only or editable to match its node.
Imports MultiLangProject
Imports MultiLangServices

Partial Public Class ctlToolWindow
    Inherits UserControl

#Region "TreeGridView events"
    ''' <summary>
    ''' Fills e.Value for the comment column and for the language columns. Example: a "de" column
    ''' with no own translation for the node's string ID sets fallback and keeps the status
    ''' tsUnknown. It then looks the ID up again under the tag from FallBackIetfTag. If that lookup
    ''' finds text, the cell shows it with the "Status: Fallback" tooltip and the fallback colours.
    ''' If it finds nothing, the cell shows the node's OriginalText, still in fallback colours.
    ''' </summary>
    Private Sub tgv_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs) Handles tgvControls.CellValueNeeded, tgvResources.CellValueNeeded, tgvSource.CellValueNeeded
        Try
            'tgv_CellValueNeeded is called when "the content of a cell needs to be displayed" (like grid.Cellpainting)
            'Even when the Value property has already been set for a cell
            '(e.g. see tgv_NodeCollapsing or grid.Rows.Add()).
            Dim tgv As TreeGridViewVirtual.TreeGridView = Nothing
            Dim Cell As DataGridViewCell = Nothing
            Dim Node As clsLanguageGridRow = Nothing
            ' Errors from the cast or the row and node lookups are swallowed here, leaving tgv,
            ' Cell or Node as Nothing, so the check below can leave quietly.
            Try
                tgv = DirectCast(sender, TreeGridViewVirtual.TreeGridView)
                Cell = tgv.Rows(e.RowIndex).Cells(e.ColumnIndex)
                Node = DirectCast(tgv.GetNodeForVirtualIndex(e.RowIndex), clsLanguageGridRow)
            Catch ex As Exception
            End Try

            ' Leaving here sets no e.Value, so the grid keeps whatever value the cell already had.
            If Node Is Nothing OrElse Node.MLProject Is Nothing OrElse Node.MLProject.TranslationStore Is Nothing Then Exit Sub


            ' The comment column is tested before the language branch, so it wins even if its
            ' index is 5 or more.
            If e.ColumnIndex = gCommentCol Then
                'Comment
                If modGlobal.IsEnabled(Node.NodeType) Then
                    Dim ID As Integer = Node.StringId
                    ' A StringId of -1 means the node has no entry in the translation store, so
                    ' there is no comment to fetch.
                    If ID <> -1 Then
                        Dim StringId As MultiLangProjectDatabase.IStringID = Node.MLProject.TranslationStore.GetStringID(ID)
                        If StringId IsNot Nothing Then
                            e.Value = StringId.Comment
                            ' Copies the stored comment onto the node so the node holds the text
                            ' last shown in the grid.
                            Node.Comment = StringId.Comment
                        End If
                    End If
                End If

            ElseIf e.ColumnIndex >= 5 AndAlso e.RowIndex >= 0 Then
                'Language to translate.
                Dim langcol As clsDgvLanguageTextColumn = TryCast(tgv.Columns(e.ColumnIndex), clsDgvLanguageTextColumn)
                ' Both casts must succeed; any other column or cell type at index 5 or above gets
                ' no value from this handler.
                Dim langcel As clsDgvLanguageTextCell = TryCast(Cell, clsDgvLanguageTextCell)
                If langcol IsNot Nothing AndAlso langcel IsNot Nothing Then

                    Dim ietf_tag As String = langcol.LanguageIetfTag
                    Dim ID As Integer
                    Dim Translation As MultiLangProjectDatabase.ITranslation  'Translation for ietf_tag
                    Dim s As String = ""
                    ' col and fg are the colours applied to non-fallback cells. They start as the
                    ' plain-text pair and are passed to GetStatusColoursGrid only when status
                    ' colouring is on.
                    Dim col As Color = PlainTextBackground
                    Dim fg As Color = PlainTextForeground
                    Dim fallback As Boolean = False
                    ' Stays tsUnknown unless the node has its own translation for this language.
                    ' It is written to langcel.EditStatus below even when the language is not in
                    ' the project.
                    Dim TranslationStatus As MultiLangProjectDatabase.ITranslation.enumTranslationStatus = MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsUnknown

                    Dim pi As ProjectInfoEx = Node.MLProject
                    ' If it stays False, s stays empty and the status stays tsUnknown, so the cell
                    ' shows nothing and is marked as not in the project.
                    Dim LangInProject As Boolean = False
                    If pi Is Nothing Then
                        Log("MLProject is null in tgv_CellValueNeeded()")     'Should not happen anymore.
                    ElseIf pi.Languages Is Nothing Then
                        Log("MLProject.Languages is null in tgv_CellValueNeeded()")   'Happens if the project is deleted but still loaded in VS.
                    Else
                        If pi.Languages.ExistsByIetfTag(ietf_tag) Then
                            LangInProject = True
                        End If
                    End If


                    If LangInProject Then

                        ' A project row shows text only in the original-language column; its other
                        ' language cells stay empty.
                        If Node.NodeType = enumNodeType.ntProject Then
                            If pi.IsOriginalLanguage(ietf_tag) Then
                                s = MLString.ml_string(3651, "(Original language)")
                                Cell.Style.ForeColor = Color.DarkGray
                                Cell.Style.SelectionForeColor = Color.WhiteSmoke
                            End If
                        Else
                            ' Without a translation store, s stays empty and no styling is
                            ' applied.
                            Dim db As MultiLangProjectDatabase.ITranslationStore = pi.TranslationStore
                            If db IsNot Nothing Then
                                ID = Node.StringId
                                Translation = Nothing
                                ' Select Case True runs the first case whose condition is true.
                                ' The original-text case is reached only when the first condition
                                ' fails: the node type is not enabled, there is no string ID, or
                                ' the tag is empty.
                                Select Case True
                                    Case modGlobal.IsEnabled(Node.NodeType) AndAlso ID <> -1 AndAlso ietf_tag.Length <> 0
                                        Translation = db.TranslationForIDAndLang(ID, ietf_tag)
                                        If Translation Is Nothing Then
                                            ' No own translation, so the text comes from the
                                            ' fallback language. EditStatus is set to tsUnknown because
                                            ' the shown text is not this language's stored
                                            ' translation.
                                            fallback = True
                                            TranslationStatus = MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsUnknown
                                            ' ietf_tag now holds the fallback tag. An empty result
                                            ' skips the second lookup, leaving Translation as
                                            ' Nothing.
                                            ietf_tag = pi.Languages.FallBackIetfTag(ietf_tag)
                                            If ietf_tag.Length > 0 Then
                                                Translation = db.TranslationForIDAndLang(ID, ietf_tag)
                                            End If
                                        Else
                                            TranslationStatus = Translation.Status
                                        End If

                                        ' This is reached with no translation when neither the own
                                        ' nor the fallback lookup found one; no tooltip is set
                                        ' then.
                                        If Translation Is Nothing Then
                                            s = Node.OriginalText
                                        Else
                                            s = Translation.Text
                                            Dim t As String = ""
                                            ' With tooltips switched off, t stays empty, so the
                                            ' assignment below clears any earlier tooltip.
                                            If AddInSettings.TranslationStatusTooltips Then
                                                If fallback Then
                                                    t = MLString.ml_string(1277, "Status: Fallback")
                                                Else
                                                    Select Case Translation.Status
                                                        'Show this as a tooltip.
                                                        Case MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsUnknown
                                                            t = MLString.ml_string(1276, "Status: Unknown")
                                                        Case MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOriginalText
                                                            t = MLString.ml_string(1275, "Status: Original text")
                                                        Case MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsEdited
                                                            t = MLString.ml_string(1274, "Status: Edited")
                                                        Case MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsGlobalDatabase
                                                            t = MLString.ml_string(1273, "Status: Global database")
                                                        Case MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsExcelImport
                                                            t = MLString.ml_string(1272, "Status: Spreadsheet import")
                                                        Case MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOnlineTranslation
                                                            t = MLString.ml_string(1271, "Status: Online translation")
                                                        Case MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsImportedLocalization
                                                            t = MLString.ml_string(1270, "Status: Imported localization")
                                                        Case MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOutOfDate
                                                            t = MLString.ml_string(1539, "Status: Out of date")
                                                        Case MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsConflicted
                                                            t = "Status: Conflicted"
                                                    End Select
                                                End If
                                            End If
                                            Cell.ToolTipText = t
                                            ' Status colours describe the cell's own translation,
                                            ' so fallback text keeps the plain colours in col and
                                            ' fg and gets the fallback colours below.
                                            If Not fallback AndAlso AddInSettings.TranslationStatusColours Then
                                                GetStatusColoursGrid(Translation.Status, col, fg)
                                            End If
                                        End If
                                    ' For a translatable node in the original-language column, the
                                    ' source text itself is shown.
                                    Case modGlobal.IsTranslatable(Node.NodeType) AndAlso pi.IsOriginalLanguage(ietf_tag)
                                        s = Node.OriginalText
                                End Select

                                ' Picks the cell colours: fallback colours, status colours (with
                                ' red text for out-of-date), or the not-selected pair for
                                ' translatable nodes whose type is not enabled. Fallback colours
                                ' apply even when the fallback lookup failed and OriginalText is
                                ' shown.
                                If modGlobal.IsEnabled(Node.NodeType) Then
                                    If fallback Then
                                        Cell.Style.BackColor = FallbackBackground
                                        Cell.Style.ForeColor = FallbackForeground
                                        Cell.Style.SelectionForeColor = Color.WhiteSmoke
                                    Else
                                        ' An out-of-date translation keeps its status background
                                        ' but forces red text, also when selected.
                                        If Translation IsNot Nothing AndAlso Translation.Status = MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOutOfDate Then
                                            Cell.Style.ForeColor = Color.Red
                                            Cell.Style.BackColor = col
                                            Cell.Style.SelectionForeColor = Color.Red
                                        Else
                                            Cell.Style.BackColor = col
                                            Cell.Style.ForeColor = fg
                                            Cell.Style.SelectionForeColor = SelectedTextForeground
                                        End If
                                    End If
                                ElseIf modGlobal.IsTranslatable(Node.NodeType) Then
                                    Cell.Style.BackColor = NotSelectedBackground
                                    Cell.Style.ForeColor = NotSelectedForeground
                                    Cell.Style.SelectionForeColor = SelectedTextForeground
                                End If

                                ' Escaping applies to source-code nodes, Razor included, and to
                                ' any node of a project that is not managed code, and only when
                                ' the project's ReallyShowEscapeSequences is set. It runs on
                                ' whichever text was chosen above, using the node's verbatim flag.
                                If IsSourceCodeInclRazor(Node.NodeType) OrElse Not pi.ManagedCode Then
                                    If pi.ReallyShowEscapeSequences Then
                                        s = MultiLangCommon.EscapeUtil.Escape(s, pi.ProgrammingLanguage, Node.IsVerbatim)
                                    End If
                                End If

                                If ID <> -1 AndAlso modGlobal.IsEnabled(Node.NodeType) Then
                                End If

                            End If
                        End If
                    End If
                    ' Written for every language cell that passes the casts, so values from an
                    ' earlier display of the cell are always replaced.
                    langcel.EditStatus = TranslationStatus
                    langcel.LanguageInProject = LangInProject
                    e.Value = s
                End If
            End If
        Catch ex As Exception
            ' Any error in building the cell is shown through ShowErrorAndCleanUpAsync instead of
            ' reaching the grid.
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try

    End Sub

    ''' <summary>
    ''' Decides whether a cell may be edited, and only while the UI is enabled and at least one
    ''' project is active. The checks run in order: read-only cell, missing node, node type not
    ''' enabled, then per column. Column 3 may be edited only for named resources or C++ defines.
    ''' The comment column is always allowed. Language columns are allowed and show a tip about the
    ''' Translation Memory.
    ''' </summary>
    Private Sub tgv_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles tgvControls.CellBeginEdit, tgvResources.CellBeginEdit, tgvSource.CellBeginEdit
        Try
            If Enabled_UI = True And ActiveProjects.Count > 0 Then
                Dim Cell As DataGridViewCell = Nothing
                Dim Node As clsLanguageGridRow = Nothing
                Dim tgv As TreeGridViewVirtual.TreeGridView
                ' A failed lookup leaves Cell or Node as Nothing, and the checks below read them.
                Try
                    tgv = DirectCast(sender, TreeGridViewVirtual.TreeGridView)
                    Cell = tgv.Rows(e.RowIndex).Cells(e.ColumnIndex)
                    Node = DirectCast(tgv.GetNodeForVirtualIndex(e.RowIndex), clsLanguageGridRow)
                    Dim col As DataGridViewColumn = tgv.Columns(e.ColumnIndex)
                Catch ex As Exception   'Can happen when Node = Nothing.
                End Try

                If Cell.ReadOnly Then
                    e.Cancel = True
                ElseIf Node Is Nothing Then
                    e.Cancel = True
                ElseIf Not IsEnabled(Node.NodeType) Then
                    e.Cancel = True

                ElseIf e.ColumnIndex = 3 Then
                    If Not IsNamedResource(Node.NodeType) AndAlso Not IsCppDefine(Node.NodeType) Then
                        e.Cancel = True

                    End If
                ElseIf e.ColumnIndex = gCommentCol Then

                ElseIf e.ColumnIndex >= 5 Then
                    ' The tip depends on whether the global database (gdb) is loaded.
                    If gdb Is Nothing Then
                        ShowTip(MLString.ml_string(954, "Translation Memory not available. Check configuration of global database."))
                    Else
                        ShowTip(MLString.ml_string(870, "Use F3 (or F12) for Translation Memory"))
                    End If
                End If
            End If

        Catch ex As Exception
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try

    End Sub

    ''' <summary>
    ''' Draws only the header cell of column 4 (row index -1) itself; every other cell is painted by
    ''' the grid as usual.
    ''' </summary>
    Private Sub tgv_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles tgvControls.CellPainting, tgvResources.CellPainting, tgvSource.CellPainting
        'Support multiline text in these cells.
        'Show the multiline text editor button.
        Try
            If e.RowIndex = -1 AndAlso e.ColumnIndex = 4 Then
                ' Paints every part except the content foreground, so the header text is left out
                ' and the image below replaces it.
                e.Paint(e.ClipBounds, DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border Or DataGridViewPaintParts.ContentBackground Or DataGridViewPaintParts.ErrorIcon Or DataGridViewPaintParts.Focus Or DataGridViewPaintParts.SelectionBackground)
                ' Centres the image by assuming it is 16 pixels square. For example, a header at
                ' X=100 with width 40 gives 100 + 20 - 8 = 112 for the left edge.
                e.Graphics.DrawImageUnscaled(ilToolbar.Images(90), CInt(e.CellBounds.X + e.CellBounds.Width / 2 - 8), CInt(e.CellBounds.Y + e.CellBounds.Height / 2 - 8))
                ' Setting Handled stops the grid from painting this header cell again over the
                ' image.
                e.Handled = True
            End If
        Catch ex As Exception
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try

    End Sub

    ''' <summary>
    ''' Only logs the grid and the cell position; e is not changed.
    ''' </summary>
    Private Sub tgv_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles tgvControls.DataError, tgvResources.DataError, tgvSource.DataError
        Log(String.Format("Data error in {0}, row={1}, col={2}", sender.ToString, e.RowIndex, e.ColumnIndex))
    End Sub

    ''' <summary>
    ''' Sets the shared edit state used by the LangEdit handlers, so it must run before them for
    ''' each edit. Because LangEdit is wired with Handles, assigning it moves those handlers onto
    ''' the new editing control.
    ''' </summary>
    Private Sub tgv_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles tgvControls.EditingControlShowing, tgvResources.EditingControlShowing, tgvSource.EditingControlShowing
        Try
            LangEdit = TryCast(e.Control, DataGridViewTextBoxEditingControl)
            Dim tgv As TreeGridViewVirtual.TreeGridView = DirectCast(sender, TreeGridViewVirtual.TreeGridView)
            mEditCell = tgv.CurrentCell
            mEditCancelled = False  'Only used when IncrementalSearch = True and Escape pressed.

            ' Normalises the line endings of the text before the user edits it.
            LangEdit.Text = NormalizeCRLF(LangEdit.Text)

            Dim langcel As clsDgvLanguageTextCell = TryCast(mEditCell, clsDgvLanguageTextCell)
            If langcel IsNot Nothing Then
                ' Runs after the normalisation above. If that normalisation changed the text and
                ' raised TextChanged, which sets tsEdited, this line puts the status back to the
                ' displayed one. An edit left without typing therefore keeps its previous status.
                langcel.NewEditStatus = langcel.EditStatus
            End If

        Catch ex As Exception
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try
    End Sub

    ''' <summary>
    ''' With incremental search on, a letter, digit or punctuation key starts a search with that
    ''' character. It then sends focus to the grid of the current tab; any other tab gets no focus
    ''' change.
    ''' </summary>
    Private Sub tgv_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tgvControls.KeyPress, tgvResources.KeyPress, tgvSource.KeyPress
        Try
            If GeneralSettings.IncrementalSearch Then
                If Char.IsLetterOrDigit(e.KeyChar) OrElse Char.IsPunctuation(e.KeyChar) Then
                    RaiseEvent StartIncrementalSearch(e.KeyChar)
                    'Send focus to treegridview.
                    Select Case UITabIndex
                        Case enumTabNumbers.tnControls
                            tgvControlsGlobal.Focus()
                        Case enumTabNumbers.tnSource
                            tgvSourceGlobal.Focus()
                        Case enumTabNumbers.tnResources
                            tgvResourcesGlobal.Focus()
                        Case Else
                    End Select
                End If

            End If
        Catch ex As Exception
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets a new row image only for project, child-object and string-array nodes; other node types
    ''' keep theirs. Errors are only logged.
    ''' </summary>
    Private Sub tgv_NodeCollapsing(sender As Object, e As TreeGridViewVirtual.CollapsingEventArgs) Handles tgvControls.NodeCollapsing, tgvResources.NodeCollapsing, tgvSource.NodeCollapsing
        Try
            Dim Node As clsLanguageGridRow = DirectCast(e.Node, clsLanguageGridRow)
            Select Case Node.NodeType
                Case enumNodeType.ntProject, enumNodeType.ntChildObject, enumNodeType.ntStringArrayObject
                    Node.ImageIndex = 87
            End Select
        Catch ex As Exception
            LoggingService.GetService.LogException(ex, "tgv_NodeCollapsing")
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as the collapse handler, with a different image index for the expanded state.
    ''' </summary>
    Private Sub tgv_NodeExpanding(sender As Object, e As TreeGridViewVirtual.ExpandingEventArgs) Handles tgvControls.NodeExpanding, tgvResources.NodeExpanding, tgvSource.NodeExpanding
        Try
            Dim Node As clsLanguageGridRow = DirectCast(e.Node, clsLanguageGridRow)
            Select Case Node.NodeType
                Case enumNodeType.ntProject, enumNodeType.ntChildObject, enumNodeType.ntStringArrayObject
                    Node.ImageIndex = 86
            End Select
        Catch ex As Exception
            LoggingService.GetService.LogException(ex, "tgv_NodeExpanding")
        End Try
    End Sub

    ''' <summary>
    ''' Runs before each row is painted. It calls the node's PrePaint and makes the comment cell
    ''' editable only when the node has a string ID. A row without a node gets a read-only comment
    ''' cell.
    ''' </summary>
    Private Sub tgv_RowPrePaint(sender As Object, e As DataGridViewRowPrePaintEventArgs) Handles tgvControls.RowPrePaint, tgvResources.RowPrePaint, tgvSource.RowPrePaint
        'Prepaint. Not called if NoGridMode = True.
        Try
            If e.RowIndex >= 0 Then
                Dim grid As TreeGridViewVirtual.TreeGridView = DirectCast(sender, TreeGridViewVirtual.TreeGridView)
                Dim node As clsLanguageGridRow = DirectCast(grid.GetNodeForVirtualIndex(e.RowIndex), clsLanguageGridRow)

                Dim ReadOnlyComment As Boolean = True
                If node IsNot Nothing Then
                    node.PrePaint()
                    If node.StringId <> -1 Then
                        ReadOnlyComment = False
                    End If
                End If

                Dim r As DataGridViewRow = grid.Rows(e.RowIndex)

                If r IsNot Nothing Then
                    If gCommentCol <> -1 Then
                        Dim CommentCell As DataGridViewCell = r.Cells(gCommentCol)
                        If CommentCell IsNot Nothing Then
                            ' ReadOnly is written only when it differs, so a repaint with no
                            ' change in state sets nothing on the cell.
                            If CommentCell.ReadOnly <> ReadOnlyComment Then
                                CommentCell.ReadOnly = ReadOnlyComment
                            End If
                        End If
                    End If
                End If

                ' A reference check on sender, so only the resource grid makes column 1 read-only
                ' for nodes that CannotBeRenamed reports as not renamable.
                If sender Is tgvResourcesGlobal Then
                    'Customisation just for DataGridView used for resources.
                    If r IsNot Nothing Then
                        r.Cells(1).ReadOnly = CannotBeRenamed(node.NodeType)
                    End If
                End If
            End If
        Catch ex As Exception
            LoggingService.GetService.LogException(ex, "tgv_RowPrePaint")
        End Try
    End Sub

#End Region

#Region "Helper functions"
    ''' <summary>
    ''' Changes a node's hidden state and the matching source code, but only when the state differs.
    ''' WasHidden ends up True exactly when the relevant flag differs from NewHiddenState:
    ''' IsHiddenString for double brackets, otherwise IsHidden. When set, the node flags, the grid
    ''' row and the cached scan rows are updated first, and then the Roslyn syntax. Double brackets
    ''' go through the caller's DocumentEditor. Other modes pass the caller's TriviaReplacementList
    ''' to AddMLHideToLineAsync.
    ''' </summary>
    Private Sub ShowOrHideUsingRoslyn(NewHiddenState As Boolean, HideMode As enumHideInSourceCode, Node As clsLanguageGridRow, LanguageName As String, RoslynDoc As Microsoft.CodeAnalysis.Document, RoslyinDocEditor As Microsoft.CodeAnalysis.Editing.DocumentEditor, TriviaReplacementList As Dictionary(Of Microsoft.CodeAnalysis.SyntaxTrivia, Microsoft.CodeAnalysis.SyntaxTrivia))
        Dim WasHidden As Boolean = True
        If HideMode = enumHideInSourceCode.HideWithDoubleBrackets Then
            If Node.IsHiddenString = NewHiddenState Then WasHidden = False
        Else
            If Node.IsHidden = NewHiddenState Then WasHidden = False
        End If
        If WasHidden Then
            'Was visible but is now hidden (and should not be shown) or was invisible but should now be visible.
            Dim db As MultiLangProject.ProjectInfoEx = Node.MLProject
            Dim SourceNode = TryCast(Node, clsSourceNode)
            If HideMode = enumHideInSourceCode.HideWithDoubleBrackets Then
                Node.IsHiddenString = NewHiddenState
            Else
                Node.IsHidden = NewHiddenState
            End If
            Node.InvalidateRow()
            If AddInSettings.CacheAdditionalInformation Then
                With db.FindBySourceScanID(SourceNode?.SourceScanID)
                    .IsHidden = Node.IsHidden
                    .IsHiddenString = Node.IsHiddenString
                End With
            End If

            ' For the line-comment mode, the other nodes on the same line get the same IsHidden
            ' value, but their IsHiddenString is left as it is.
            If HideMode = enumHideInSourceCode.HideLineWithComment Then
                'Also work for other entries for this line.
                If Node.OnSameLine IsNot Nothing Then
                    For Each r As clsLanguageGridRow In Node.OnSameLine
                        If r IsNot Node Then
                            r.IsHidden = NewHiddenState
                            r.InvalidateRow()
                            If AddInSettings.CacheAdditionalInformation Then
                                With db.FindBySourceScanID(TryCast(r, clsSourceNode)?.SourceScanID)
                                    .IsHidden = r.IsHidden
                                    .IsHiddenString = r.IsHiddenString
                                End With
                            End If
                        End If
                    Next
                End If
            End If

            If AddInSettings.CacheAdditionalInformation Then
                With db.FindBySourceScanID(SourceNode.SourceScanID)
                    .IsHiddenString = Node.IsHiddenString
                    .IsHidden = Node.IsHidden
                End With
            End If

            Dim pi = SourceNode.ParserInfo
            pi.IsVerbatim = SourceNode.IsVerbatim
            Dim n = SourceNode.ParserInfo.RoslynSyntaxNode
            Dim Path = SourceNode.ParserInfo.RoslynNodePath
            Dim Comment As Microsoft.CodeAnalysis.SyntaxNode = Nothing
            If n IsNot Nothing Then
                If HideMode = enumHideInSourceCode.HideWithDoubleBrackets Then
                    Comment = _RoslynUtil.HideWithDoubleBrackets(LanguageName, Path, n, RoslyinDocEditor, NewHiddenState)
                    Dim FLPS = Comment.GetLocation.GetMappedLineSpan   'GetLocation returns the span in the correct language.
                    Dim bb As Microsoft.CodeAnalysis.Text.LinePosition = FLPS.StartLinePosition
                    Dim cc As Microsoft.CodeAnalysis.Text.LinePosition = FLPS.EndLinePosition
                    'HideWithDoubleBrackets changes n (DocumentationComment or a statement).
                    pi.SetOuterPosStartEnd2(bb.Line - 1, bb.Character - 1, cc.Line - 1, cc.Character - 1, Comment.ToString)
                Else
                    _RoslynUtil.AddMLHideToLineAsync(LanguageName, n, TriviaReplacementList, Node.MLProject.MlHideCommentString, NewHiddenState)
                End If
            End If

            ' Hiding a string moves the UI from Visible to PartiallyHidden; showing one never
            ' changes HiddenModeForUI here.
            If NewHiddenState AndAlso HiddenModeForUI = HiddenModeUI.Visible Then
                HiddenModeForUI = HiddenModeUI.PartiallyHidden
                OnPropertyChanged("HiddenModeForUI")
            End If
        End If
    End Sub
#End Region

#Region "Multiple selected nodes"
    ''' <summary>
    ''' Appends one entry per selected row, in the order of SelectedRows, to the caller's list
    ''' without clearing it first.
    ''' </summary>
    Private Sub GetSelectedNodes(tgv As TreeGridViewVirtual.TreeGridView, Nodes As List(Of clsLanguageGridRow))
        Dim Row As DataGridViewRow
        For Each Row In tgv.SelectedRows  'Returns DataGridViewRow
            Dim Node As clsLanguageGridRow = DirectCast(tgv.GetNodeForVirtualIndex(Row.Index), clsLanguageGridRow)
            Nodes.Add(Node)
        Next
    End Sub

    ''' <summary>
    ''' Like GetSelectedNodes, but only translatable node types are appended.
    ''' </summary>
    Private Sub GetSelectedTranslatableNodes(tgv As TreeGridViewVirtual.TreeGridView, Nodes As List(Of clsLanguageGridRow))
        Dim Row As DataGridViewRow
        For Each Row In tgv.SelectedRows  'Returns DataGridViewRow
            Dim Node As clsLanguageGridRow = DirectCast(tgv.GetNodeForVirtualIndex(Row.Index), clsLanguageGridRow)
            If IsTranslatable(Node.NodeType) Then Nodes.Add(Node)
        Next
    End Sub

    ''' <summary>
    ''' Copies each node's OriginalText into its cached controls or source scan row, considering
    ''' only nodes of the given project. Each cache is saved at most once, and only if a row was
    ''' found. The single-line If makes both the assignment and the flag depend on the row existing.
    ''' </summary>
    Private Sub UpdateScanResultsCache(MLProject As ProjectInfoEx, Nodes As List(Of clsLanguageGridRow))
        'Changes in Non Name resource columns are not stored in the scan results.
        'Need to store OriginalText. 
        'Transfer current settings to database cache.
        'Pretty fast, so could be done every time a translation is updated.
        If AddInSettings.CacheAdditionalInformation Then
            Dim HasChangesControlsScanResults As Boolean = False
            Dim HasChangesSourceScanResults As Boolean = False
            Dim HasChangesHtmlScanResults As Boolean = False
            For Each node As clsLanguageGridRow In Nodes
                If node.MLProject Is MLProject Then
                    If IsControls(node.NodeType) Then
                        Dim ControlNode As clsControlsNodeBase = TryCast(node, clsControlsNodeBase)
                        If ControlNode IsNot Nothing Then
                            Dim row As ControlsScanResultsCache.ControlsScanResultsRow = MLProject.FindByControlsScanID(ControlNode.ControlsScanID)
                            If row IsNot Nothing Then row.OriginalText = node.OriginalText : HasChangesControlsScanResults = True
                        End If
                    ElseIf IsSourceCode(node.NodeType) Then
                        Dim SourceNode As clsSourceNode = TryCast(node, clsSourceNode)
                        If SourceNode IsNot Nothing Then
                            Dim row As SourceScanResultsCache.SourceScanResultsRow = MLProject.FindBySourceScanID(SourceNode.SourceScanID)
                            If row IsNot Nothing Then row.OriginalText = node.OriginalText : HasChangesSourceScanResults = True
                        End If
                    End If
                End If
            Next
            If HasChangesControlsScanResults Then MLProject.SaveControlsScanResults()
            If HasChangesSourceScanResults Then MLProject.SaveSourceScanResults()
            If HasChangesHtmlScanResults Then MLProject.SaveHtmlScanResults()
        End If

    End Sub

    ''' <summary>
    ''' Does the same for nodes of any project. The HashSets collect each project once per cache, so
    ''' three nodes (two controls nodes of project A and one source node of project B) save A's
    ''' controls cache once and B's source cache once.
    ''' </summary>
    Private Sub UpdateScanResultsCacheAllProjects(Nodes As List(Of clsLanguageGridRow))
        'Changes in Non Name resource columns are not stored in the scan results.
        'Need to store OriginalText. 
        'Transfer current settings to database cache.
        'Pretty fast, so could be done every time a translation is updated.
        If AddInSettings.CacheAdditionalInformation Then
            Dim HasChangesControlsScanResults As New HashSet(Of ProjectInfoEx)
            Dim HasChangesSourceScanResults As New HashSet(Of ProjectInfoEx)
            For Each node As clsLanguageGridRow In Nodes
                Dim MLProject As ProjectInfoEx = node.MLProject
                If IsControls(node.NodeType) Then
                    Dim ControlNode As clsControlsNodeBase = TryCast(node, clsControlsNodeBase)
                    If ControlNode IsNot Nothing Then
                        Dim row As ControlsScanResultsCache.ControlsScanResultsRow = MLProject.FindByControlsScanID(ControlNode.ControlsScanID)
                        If row IsNot Nothing Then row.OriginalText = node.OriginalText : HasChangesControlsScanResults.Add(MLProject)
                    End If
                ElseIf IsSourceCode(node.NodeType) Then
                    Dim SourceNode As clsSourceNode = TryCast(node, clsSourceNode)
                    If SourceNode IsNot Nothing Then
                        Dim row As SourceScanResultsCache.SourceScanResultsRow = MLProject.FindBySourceScanID(SourceNode.SourceScanID)
                        If row IsNot Nothing Then row.OriginalText = node.OriginalText : HasChangesSourceScanResults.Add(MLProject)
                    End If
                End If
            Next
            For Each mlp In HasChangesControlsScanResults : mlp.SaveControlsScanResults() : Next
            For Each mlp In HasChangesSourceScanResults : mlp.SaveSourceScanResults() : Next
        End If

    End Sub
#End Region

#Region "Language to translate textbox (for editing)"
    ''' <summary>
    ''' Every time the editor gets focus, its text is set back to black.
    ''' </summary>
    Private Sub LangEdit_Enter(sender As Object, e As EventArgs) Handles LangEdit.Enter
        Try
            LangEdit.ForeColor = Color.Black
        Catch ex As Exception
            LoggingService.GetService.LogException(ex, "LangEdit_Enter")
        End Try
    End Sub

    ''' <summary>
    ''' Alt+Enter marks the edited cell tsEdited even when the text is unchanged; mEditCell comes
    ''' from EditingControlShowing.
    ''' </summary>
    Private Sub LangEdit_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles LangEdit.PreviewKeyDown
        Try
            If e.Alt AndAlso e.KeyCode = Keys.Enter Then
                Dim tgv = DirectCast(LangEdit.EditingControlDataGridView, TreeGridViewVirtual.TreeGridView)
                Dim langcel As clsDgvLanguageTextCell = TryCast(mEditCell, clsDgvLanguageTextCell)
                If langcel IsNot Nothing Then
                    langcel.NewEditStatus = MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsEdited
                End If

            End If
        Catch ex As Exception
            LoggingService.GetService.LogException(ex, "LangEdit_PreviewKeyDown")
        End Try
    End Sub

    ''' <summary>
    ''' Any change to the editor's text marks the cell being edited as tsEdited.
    ''' </summary>
    Private Sub LangEdit_TextChanged(sender As Object, e As EventArgs) Handles LangEdit.TextChanged
        Try
            Dim tgv = DirectCast(LangEdit.EditingControlDataGridView, TreeGridViewVirtual.TreeGridView)
            Dim langcel As clsDgvLanguageTextCell = TryCast(mEditCell, clsDgvLanguageTextCell)

            If langcel IsNot Nothing Then
                langcel.NewEditStatus = MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsEdited  'Translation status.
            End If

        Catch ex As Exception
            LoggingService.GetService.LogException(ex, "LangEdit_TextChanged")
        End Try
    End Sub
#End Region

#Region "Hidden strings"
    ''' <summary>
    ''' Nodes waiting on a hidden-state change are cleared from each grid before the new
    ''' ShowHiddenNodes value is copied to all three grids.
    ''' </summary>
    Private Sub SetHiddenStateOfNodes()
        'Use the current AddInsettings.ShowHiddenProperties to set the ShowHiddenNodes state of the nodes in all TreeGridViews.
        'Any nodes that were not shown in their current state should be cleared before the grids are made visible.
        'Copy the state of the global setting into the TreeGridView object, so nodes will be displayed as expected.
        Dim NewState As Boolean = AddInSettings.ShowHiddenProperties
        ClearHiddenPendingNodes(tgvControlsGlobal)
        ClearHiddenPendingNodes(tgvSourceGlobal)
        ClearHiddenPendingNodes(tgvResourcesGlobal)
        tgvControlsGlobal.ShowHiddenNodes = NewState
        tgvSourceGlobal.ShowHiddenNodes = NewState
        tgvResourcesGlobal.ShowHiddenNodes = NewState
    End Sub

#End Region

End Class
