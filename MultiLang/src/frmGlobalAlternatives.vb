' Shows every stored translation of one string as a tree grid and lets the user edit, add, delete
' and choose the preferred one. ShowAlternativeTranslations loads the texts and builds one
' top-level node per language, with that language's other texts as children, then shows the form
' modally. The grid is virtual: CellValueNeeded reads each cell from the node's fields, so edits
' are written both to the database and to DisplayText. Every database change sets Response to OK,
' which the caller gets back after the dialog closes; otherwise it gets Cancel.
Imports MultiLangServices
Imports TreeGridViewVirtual

''' <summary>
''' Level-1 nodes are treated as the preferred translation of their language and level-2 nodes as
''' its alternatives.
''' </summary>
Friend Class frmGlobalAlternatives
    Private Response As DialogResult

    ''' <summary>
    ''' One grid row, holding the database text id, language row and font that CellValueNeeded uses
    ''' to draw it.
    ''' </summary>
    Private Class clsGlobalAlternativesRow
        Inherits TreeGridNode
        Public TextId As Integer
        Public LangRow As IGdbLanguagesRow
        Public DisplayText As String
        Public FontName As String
        Public FontSize As Integer

        ''' <summary>
        ''' Builds a node from a stored text and adds it to the given collection, using the
        ''' language's preferred font and size.
        ''' </summary>
        Public Sub New(ByVal Nodes As TreeGridNodeCollection, ByVal TRow As IGdbGeneralTextsRow)
            Dim LRow As IGdbLanguagesRow = TRow.LanguagesRow

            TextId = TRow.TextID
            LangRow = TRow.LanguagesRow
            FontName = LRow.PreferredFont
            FontSize = LRow.PreferredSize
            Nodes.Add(Me)
            DisplayText = TRow.TextWithAccelerator
        End Sub

        ''' <summary>
        ''' Builds an empty, unsaved child under ParentNode with the same language and font. TextId
        ''' -1 marks "not stored yet": delete skips the database for it and Prefer refuses it.
        ''' </summary>
        Public Sub New(ByVal ParentNode As clsGlobalAlternativesRow)
            TextId = -1
            LangRow = ParentNode.LangRow
            DisplayText = ""
            FontName = ParentNode.FontName
            FontSize = ParentNode.FontSize
            ParentNode.Nodes.Add(Me)
        End Sub

    End Class

    ''' <summary>
    ''' String id whose translations are shown; set by ShowAlternativeTranslations and used by
    ''' saving and by Prefer.
    ''' </summary>
    Private mStringID As Integer
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        ml_UpdateControls()

        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        ' Captions are refreshed whenever the runtime language changes; the Disposed handler
        ' removes this subscription again.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub

    Public Function ShowAlternativeTranslations(ByVal StringID As Integer) As DialogResult
        Dim LastLanguageID As Integer
        Dim TLNode As clsGlobalAlternativesRow
        Dim ThisTLNode As clsGlobalAlternativesRow = Nothing
        Dim NewLng As Boolean

        mStringID = StringID
        ' Stays Cancel unless an edit, delete or Prefer changes the database.
        Response = DialogResult.Cancel

        ' fill out the grid with current alternatives
        gdb.GeneralTexts_FillByStringIDOrdered(StringID)
        ' -1 makes the first row always start a new language group, as long as no language uses id
        ' -1.
        LastLanguageID = -1

        ' The grouping depends on rows of the same language arriving next to each other. For
        ' example, rows of languages 1,1,2 give node 1 with one child, then node 2 with no
        ' children.
        For Each TRow As IGdbGeneralTextsRow In gdb.GeneralTexts
            If TRow.LanguageID <> LastLanguageID Then
                LastLanguageID = TRow.LanguageID
                NewLng = True
            End If
            Dim Nodes As TreeGridNodeCollection
            If NewLng Then
                Nodes = tgvAlternatives.Nodes
            Else
                ' ThisTLNode is always set by this point, because the first row always sets
                ' NewLng.
                Nodes = ThisTLNode.Nodes
            End If
            TLNode = New clsGlobalAlternativesRow(Nodes, TRow)
            If NewLng Then
                ' this is the node to add sub nodes to
                ThisTLNode = TLNode
                ' Expanded so the children become visible rows in the virtual grid.
                ThisTLNode.Expand()
            End If
            NewLng = False
        Next

        ' then show the form
        ShowDialog(controlToolWindow)
        Return Response
    End Function

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Try
            Me.Hide()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        Try
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub tgvAlternatives_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles tgvAlternatives.CellValidating
        Try
            Dim CNEW As String
            ' Only column 1, the text, can be edited; column 0 shows the language name.
            If e.ColumnIndex = 1 Then
                Dim CTRow As clsGlobalAlternativesRow = CType(tgvAlternatives.GetNodeForVirtualIndex(e.RowIndex), clsGlobalAlternativesRow)

                Dim C As DataGridViewCell = tgvAlternatives.Rows(e.RowIndex).Cells(e.ColumnIndex)
                CNEW = e.FormattedValue.ToString

                ' Unchanged text is not saved again, so moving through cells without typing does
                ' not set Response.
                If CNEW <> C.Value Then
                    If String.IsNullOrEmpty(CNEW) Then
                        ' Cancelling keeps the editor open, so a text cannot be cleared to empty.
                        e.Cancel = True
                    Else
                        ' Saves under the row's TextId; a new row reaches this with TextId -1.
                        ' DisplayText is updated so the virtual grid shows the new value.
                        gdb.SaveString(mStringID, CTRow.TextId, CTRow.LangRow, CNEW)
                        CTRow.DisplayText = CNEW
                        Response = DialogResult.OK
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub tgvAlternatives_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tgvAlternatives.SelectionChanged
        Try
            Dim TR As clsGlobalAlternativesRow = CType(tgvAlternatives.CurrentNode, clsGlobalAlternativesRow)
            If TR Is Nothing Then
                cmdAdd.Enabled = False
                cmdDelete.Enabled = False
                cmdPrefer.Enabled = False
            Else
                cmdAdd.Enabled = True
                ' Level-1 rows (the preferred text) cannot be deleted or preferred again; Add is
                ' allowed from any row.
                If TR.Level = 1 Then
                    cmdDelete.Enabled = False
                    cmdPrefer.Enabled = False
                Else
                    cmdDelete.Enabled = True
                    cmdPrefer.Enabled = True
                End If
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub tgvAlternatives_CellValueNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles tgvAlternatives.CellValueNeeded
        Dim LR As clsGlobalAlternativesRow = CType(tgvAlternatives.GetNodeForVirtualIndex(e.RowIndex), clsGlobalAlternativesRow)
        Dim NewFont As Font = Nothing

        If LR IsNot Nothing Then
            Select Case e.ColumnIndex
                Case 0  'language
                    e.Value = LR.LangRow.LanguageName
                Case 1  'Alternative Text
                    e.Value = LR.DisplayText
                    ' The font is set per cell from the node's language, so each language is drawn
                    ' in its own preferred font.
                    Dim R As DataGridViewRow = tgvAlternatives.Rows(e.RowIndex)

                    Dim OldFont As Font = R.Cells(1).Style.Font
                    ' A new Font is created only when name or size differ. For example, a cell
                    ' already in Arial 10 for an Arial 10 language is left alone, so nothing new
                    ' is made on each repaint.
                    If OldFont Is Nothing OrElse OldFont.Name <> LR.FontName OrElse OldFont.Size <> LR.FontSize Then
                        NewFont = New Font(LR.FontName, LR.FontSize)

                        R.Cells(1).Style.Font = NewFont
                    End If
            End Select
        End If
    End Sub

    Protected Overridable Sub ml_UpdateControls()

        ' Each ml_string call takes an id and the English text shown as its default.
        Text = ml_string(532, "Alternative Translations")
        cmdAdd.Text = ml_string(533, "Add")
        cmdClose.Text = ml_string(63, "Close")
        cmdDelete.Text = ml_string(534, "Delete")
        cmdHelp.Text = ml_string(44, "Help")
        cmdPrefer.Text = ml_string(535, "Prefer")

        colLanguage.HeaderText = ml_string(396, "Language")
        colText.HeaderText = ml_string(984, "Text")
    End Sub

    Private Sub frmGlobalAlternatives_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Async Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdd.Click
        Try
            Dim Parent As clsGlobalAlternativesRow = CType(GetVirtualNode(tgvAlternatives, tgvAlternatives.CurrentRow.Index), clsGlobalAlternativesRow)
            If Parent IsNot Nothing Then
                ' Adding from an alternative row puts the new row next to it under the same
                ' language node, so the tree stays two levels deep.
                If Parent.Level > 1 Then
                    Parent = CType(Parent.Parent, clsGlobalAlternativesRow)
                End If
                Dim LR As New clsGlobalAlternativesRow(Parent)
                ' The parent is expanded before LR.VirtualIndex is used, so the new child has a
                ' grid row to select and edit.
                Await ExpandOnMainThreadAsync(Parent)
                Dim R As DataGridViewRow = tgvAlternatives.Rows(LR.VirtualIndex)
                tgvAlternatives.CurrentCell = R.Cells(1)
                tgvAlternatives.BeginEdit(False)

                ' The new empty row becomes current, so Delete and Prefer apply to it.
                cmdDelete.Enabled = True
                cmdPrefer.Enabled = True
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Async Sub cmdDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDelete.Click
        Try
            Dim R As clsGlobalAlternativesRow = CType(tgvAlternatives.CurrentNode, clsGlobalAlternativesRow)
            If R IsNot Nothing Then
                ' The top node is the preferred text; another text must be preferred first.
                If R.Level <= 1 Then
                    Await ErrorMessageService.ShowMessageAsync(ml_string(571, "You cannot delete the preferred translation.") & vbCrLf _
                            & ml_string(572, "First select an alternative text as the preferred translation."), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)

                Else
                    ' Unsaved rows (TextId -1) exist only in the tree, so only stored rows are
                    ' deleted through GeneralTexts.
                    If R.TextId <> -1 Then
                        gdb.GeneralTexts_FillByTextID(R.TextId)
                        For Each TRow As IGdbGeneralTextsRow In gdb.GeneralTexts
                            TRow.DeleteMe()
                        Next
                        gdb.GeneralTexts_Update()
                    End If
                    ' Set even for an unsaved row, so the caller may get OK without any database
                    ' change.
                    Response = DialogResult.OK
                    R.Parent.Nodes.Remove(R)
                End If
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Async Sub cmdPrefer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPrefer.Click
        Try
            Dim TGR As clsGlobalAlternativesRow = CType(tgvAlternatives.CurrentNode, clsGlobalAlternativesRow)
            If TGR IsNot Nothing Then
                If TGR.Level = 1 Then
                    Await ErrorMessageService.ShowMessageAsync(ml_string(573, "To make this text 'non preferred', select an alternative text") & vbCrLf _
                        & ml_string(574, "as 'preferred'."), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                Else
                    If TGR.TextId = -1 Then
                        Await ErrorMessageService.ShowMessageAsync(ml_string(1394, "Enter a text before making it the preferred translation."), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    ElseIf TGR.Level = 2 Then

                        ' if this row is selected and is not the preferred translation then
                        Dim PTR As clsGlobalAlternativesRow = CType(TGR.Parent, clsGlobalAlternativesRow)
                        Dim TI As Integer = PTR.Index
                        Dim NewNodes As New List(Of clsGlobalAlternativesRow)
                        For Each GAR As clsGlobalAlternativesRow In PTR.Nodes
                            If GAR Is TGR Then
                                NewNodes.Add(PTR)
                            Else
                                NewNodes.Add(GAR)
                            End If
                        Next
                        ' PTR's children are cleared before it is moved, so it goes under TGR with
                        ' no children of its own.
                        PTR.Nodes.Clear()
                        ' The node at PTR's top-level index is replaced by TGR, so the language
                        ' keeps its position in the grid.
                        tgvAlternatives.Nodes.RemoveAt(TI)
                        tgvAlternatives.Nodes.Insert(TI, TGR)

                        Await ExpandOnMainThreadAsync(TGR)

                        For Each NR As clsGlobalAlternativesRow In NewNodes
                            TGR.Nodes.Add(NR)
                        Next

                        tgvAlternatives.CurrentCell = tgvAlternatives.Rows(TGR.VirtualIndex).Cells(0)

                        ' Repaints so the virtual cells ask CellValueNeeded again for the moved
                        ' rows.
                        tgvAlternatives.Refresh()

                        ' In the database, only the row whose TextID matches TGR is marked
                        ' preferred; every other text of this string and language is cleared.
                        gdb.GeneralTexts_FillByStringIDAndLanguageID(mStringID, TGR.LangRow.LanguageID)
                        For Each ATRow As IGdbGeneralTextsRow In gdb.GeneralTexts
                            If ATRow.TextID = TGR.TextId Then
                                ATRow.PreferredTranslation = True
                            Else
                                ATRow.PreferredTranslation = False
                            End If
                        Next
                        gdb.GeneralTexts_Update()

                        Response = DialogResult.OK
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub
End Class
