''' <summary>
''' The cell of a TreeGridColumn. The row's node comes from the grid by the row index. The text is
''' moved right by the node's indentation, the glyph and the image; a click on the glyph expands or
''' collapses the node, a click on the image raises the grid's TreeGridCellImageClick.
''' </summary>
Public Class TreeGridCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' INDENT_WIDTH is both the step per tree level and the width of the glyph column, so the image
    ''' always starts one INDENT_WIDTH right of the glyph offset.
    ''' </summary>
    Private Const INDENT_WIDTH As Integer = 20
    Private Const GLYPH_SIZE As Integer = 9
    Private Const IMAGE_MARGIN As Integer = 2

    ''' <summary>
    ''' Cleared at the start of every mouse press and set only when that press lands inside the node
    ''' image, so it describes just the most recent press.
    ''' </summary>
    Private _lastClickWasOnImage As Boolean = False

    ''' <summary>
    ''' True when the last mouse press in this cell was on the node image.
    ''' </summary>
    Public ReadOnly Property LastClickWasOnImage() As Boolean
        Get
            Return _lastClickWasOnImage
        End Get
    End Property

    Public Overrides Function Clone() As Object
        ' The copy is made from this cell, and the flag is carried over by hand so the clone
        ' reports the same last click.
        Dim c As TreeGridCell = DirectCast(MyBase.Clone(), TreeGridCell)
        c._lastClickWasOnImage = Me._lastClickWasOnImage
        Return c
    End Function

    Private Function GetNode(ByVal rowIndex As Integer) As TreeGridNode
        Dim grid As TreeGridView = TryCast(Me.DataGridView, TreeGridView)
        ' Nothing comes back when the cell is not hosted in a TreeGridView or the row index is
        ' negative; Paint and OnMouseDown then fall back to the plain text-cell behaviour.
        If grid Is Nothing OrElse rowIndex < 0 Then Return Nothing
        Return grid.GetNodeForVirtualIndex(rowIndex)
    End Function

    Private Function GetNodeImage(ByVal node As TreeGridNode) As Image
        ' The DirectCast relies on callers having already got a node from GetNode, which succeeds
        ' only inside a TreeGridView.
        Dim images As ImageList = DirectCast(Me.DataGridView, TreeGridView)._imageList
        ' An ImageIndex outside 0 to Count-1, or a missing ImageList, falls through to the
        ' column's DefaultNodeImage, which may itself be Nothing.
        If images IsNot Nothing AndAlso node.ImageIndex >= 0 AndAlso node.ImageIndex < images.Images.Count Then
            Return images.Images(node.ImageIndex)
        End If
        Dim column As TreeGridColumn = TryCast(Me.OwningColumn, TreeGridColumn)
        If column Is Nothing Then Return Nothing
        Return column.DefaultNodeImage
    End Function

    ''' <summary>
    ''' Offset of the glyph from the cell's left edge: one indent per level below the top.
    ''' </summary>
    Private Shared Function GlyphOffset(ByVal node As TreeGridNode) As Integer
        ' A node at Level 1 gets offset 0, and a node at Level 3 gets 40 pixels.
        Return (node.Level - 1) * INDENT_WIDTH
    End Function

    Private Function ShowsGlyph(ByVal node As TreeGridNode) As Boolean
        ' With VirtualNodes set, every node shows a glyph, even when HasChildren is false.
        Return node.HasChildren OrElse DirectCast(Me.DataGridView, TreeGridView).VirtualNodes
    End Function

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        Dim node As TreeGridNode = GetNode(rowIndex)
        If node Is Nothing Then
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
            Return
        End If

        Dim image As Image = GetNodeImage(node)
        ' Trace for Level 2, cellBounds.X 100 and a 16-pixel image: glyphLeft 120, imageLeft 140,
        ' textLeft 40 + 16 + 2 = 58, so the text padding grows by 58.
        Dim glyphLeft As Integer = cellBounds.X + GlyphOffset(node)
        Dim imageLeft As Integer = glyphLeft + INDENT_WIDTH
        Dim textLeft As Integer = imageLeft - cellBounds.X
        If image IsNot Nothing Then textLeft += image.Width + IMAGE_MARGIN
        Dim pad As Padding = cellStyle.Padding
        cellStyle.Padding = New Padding(pad.Left + textLeft, pad.Top, pad.Right, pad.Bottom)

        ' The base paints the background and the text inside the widened padding first; lines,
        ' glyph and image are then drawn over it.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)

        ' Saving the state and clipping to the cell keeps the tree drawing inside this cell;
        ' Restore at the end undoes the clip.
        Dim state As Drawing2D.GraphicsState = graphics.Save()
        graphics.SetClip(cellBounds)
        Dim midY As Integer = cellBounds.Y + cellBounds.Height \ 2
        ' lineX is the centre of the glyph column, for example 120 + 10 = 130.
        Dim lineX As Integer = glyphLeft + INDENT_WIDTH \ 2

        If DirectCast(Me.DataGridView, TreeGridView).ShowLines Then
            Using pen As New Pen(SystemColors.ControlDark)
                pen.DashStyle = Drawing2D.DashStyle.Dot
                graphics.DrawLine(pen, lineX, midY, imageLeft, midY)
                ' A last sibling's vertical line stops at mid-row, forming an elbow; other nodes
                ' draw it through the full height toward the next sibling.
                graphics.DrawLine(pen, lineX, cellBounds.Top, lineX, If(node._isLastSibling, midY, cellBounds.Bottom))
                ' Ancestors that have later siblings continue their line through this row.
                Dim ancestor As TreeGridNode = node.Parent
                ' Each level up moves the line one INDENT_WIDTH left, and the walk stops before
                ' the root, which has no column.
                Dim ancestorX As Integer = lineX - INDENT_WIDTH
                While ancestor IsNot Nothing AndAlso Not ancestor.IsRoot
                    If Not ancestor._isLastSibling Then graphics.DrawLine(pen, ancestorX, cellBounds.Top, ancestorX, cellBounds.Bottom)
                    ancestor = ancestor.Parent
                    ancestorX -= INDENT_WIDTH
                End While
            End Using
        End If

        If ShowsGlyph(node) Then
            ' The box is centred on lineX and midY; width and height are GLYPH_SIZE-1 because
            ' DrawRectangle covers one pixel more than its size.
            Dim box As New Rectangle(lineX - GLYPH_SIZE \ 2, midY - GLYPH_SIZE \ 2, GLYPH_SIZE - 1, GLYPH_SIZE - 1)
            graphics.FillRectangle(SystemBrushes.Window, box)
            graphics.DrawRectangle(SystemPens.ControlDark, box)
            graphics.DrawLine(SystemPens.ControlText, box.Left + 2, midY, box.Right - 2, midY)
            ' The minus stroke is always drawn, and a collapsed node adds the vertical stroke to
            ' make a plus.
            If Not node.IsExpanded Then graphics.DrawLine(SystemPens.ControlText, lineX, box.Top + 2, lineX, box.Bottom - 2)
        End If

        If image IsNot Nothing Then
            graphics.DrawImage(image, imageLeft, midY - image.Height \ 2, image.Width, image.Height)
        End If
        graphics.Restore(state)
    End Sub

    ''' <summary>
    ''' e.X is relative to the cell. A press on the glyph toggles the node and is not passed on.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As DataGridViewCellMouseEventArgs)
        _lastClickWasOnImage = False
        Dim node As TreeGridNode = GetNode(e.RowIndex)
        If node IsNot Nothing Then
            Dim grid As TreeGridView = DirectCast(Me.DataGridView, TreeGridView)
            ' Unlike Paint, no cellBounds.X is added here, because e.X is already relative to the
            ' cell.
            Dim glyphLeft As Integer = GlyphOffset(node)
            ' The hit zone is the whole INDENT_WIDTH column at this level, not just the 9-pixel
            ' box.
            If ShowsGlyph(node) AndAlso e.X >= glyphLeft AndAlso e.X < glyphLeft + INDENT_WIDTH Then
                ' The grid's flag is set before the toggle, and the Return below keeps
                ' MyBase.OnMouseDown from running for this press.
                grid._inExpandCollapseMouseCapture = True
                If node.IsExpanded Then
                    node.Collapse()
                Else
                    node.Expand()
                End If
                Return
            End If
            Dim image As Image = GetNodeImage(node)
            ' The image range starts where the glyph column ends; with glyphLeft 20 and a 16-pixel
            ' image, e.X from 40 to 55 counts.
            If image IsNot Nothing AndAlso e.X >= glyphLeft + INDENT_WIDTH AndAlso e.X < glyphLeft + INDENT_WIDTH + image.Width Then
                _lastClickWasOnImage = True
                ' The image click event is raised before the base mouse-down handling runs.
                grid.OnTreeGridCellImageClick(New TreeGridCellImageClickEventArgs(node, grid.Rows(e.RowIndex)))
            End If
        End If
        MyBase.OnMouseDown(e)
    End Sub

End Class
