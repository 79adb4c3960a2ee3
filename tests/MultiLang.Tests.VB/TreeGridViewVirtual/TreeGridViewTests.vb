Imports System.Drawing
Imports System.Windows.Forms
Imports TreeGridViewVirtual

Public Class TreeGridViewTests

    Private Class TestGrid
        Inherits TreeGridView
        ''' <summary>
        ''' Calls the protected OnMouseDown and OnMouseUp directly with a left-button event at
        ''' client point (x, y), so the grid's click handling runs as if the cell were clicked,
        ''' without real input.
        ''' </summary>
        Public Sub Press(ByVal x As Integer, ByVal y As Integer)
            OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
            OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        End Sub
    End Class

    ' A(A1(A1a), A2), B in a shown form; returns the grid and the nodes by name.
    Private Shared Function MakeGrid(ByRef n As Dictionary(Of String, TreeGridNode)) As TestGrid
        ' The form is shown and DoEvents is pumped before returning, so the grid has a handle and
        ' layout, and cell rectangles used by the click test are real screen geometry.
        Dim grid As New TestGrid With {.Dock = DockStyle.Fill}
        grid.Columns.Add(New TreeGridColumn With {.Width = 200})
        Dim f As New Form With {.Width = 400, .Height = 300}
        f.Controls.Add(grid)
        f.Show()
        n = New Dictionary(Of String, TreeGridNode)
        For Each name In {"A", "A1", "A1a", "A2", "B"}
            n(name) = New TreeGridNode
        Next
        ' Each node is filled with its children before it is attached to its parent, and the grid
        ' gets only the two roots.
        n("A1").Nodes.Add(n("A1a"))
        n("A").Nodes.Add(n("A1"))
        n("A").Nodes.Add(n("A2"))
        grid.Nodes.Add(n("A"))
        grid.Nodes.Add(n("B"))
        Application.DoEvents()
        Return grid
    End Function

    Private Shared Function Shown(grid As TreeGridView, n As Dictionary(Of String, TreeGridNode)) As String
        ' Maps each visible row index from 0 to RowCount minus 1 back to its dictionary key by
        ' reference; First throws if a row's node is not in the dictionary.
        Return String.Join(",", Enumerable.Range(0, grid.RowCount).Select(Function(i) n.First(Function(p) p.Value Is grid.GetNodeForVirtualIndex(i)).Key))
    End Function

    <Fact>
    Public Sub ExpandAndCollapse_ShowTheRightRows()
        Dim n As Dictionary(Of String, TreeGridNode) = Nothing
        Dim grid = MakeGrid(n)
        Try
            Assert.Equal("A,B", Shown(grid, n))
            ' A starts collapsed, so its child A1 has no visible row and reports -1.
            Assert.Equal(-1, n("A1").VirtualIndex)
            Assert.True(n("A").Expand())
            Assert.Equal("A,A1,A2,B", Shown(grid, n))
            grid.ExpandAll()
            Assert.Equal("A,A1,A1a,A2,B", Shown(grid, n))
            ' Root nodes are level 1, so A1a, two steps down, is level 3.
            Assert.Equal({1, 2, 3, 1}, {n("A").Level, n("A1").Level, n("A1a").Level, n("B").Level})
            ' With everything expanded the rows run A=0, A1=1, A1a=2, A2=3, B=4.
            Assert.Equal({2, 3, 4}, {n("A1a").VirtualIndex, n("A2").VirtualIndex, n("B").VirtualIndex})
            Assert.True(n("A").Collapse())
            Assert.Equal("A,B", Shown(grid, n))
            Assert.False(n("A1a").IsSited)
            ' Collapsing A hides A1a but keeps A1's own expanded flag, which is why re-expanding A
            ' brings A1a back.
            Assert.True(n("A1").IsExpanded)
            n("A").Expand()
            Assert.Equal("A,A1,A1a,A2,B", Shown(grid, n))
        Finally
            grid.FindForm().Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub NodeChanges_Renumber_HiddenAndCancelledAreRespected()
        Dim n As Dictionary(Of String, TreeGridNode) = Nothing
        Dim grid = MakeGrid(n)
        Try
            ' Cancels expansion only for B, so A can still expand below.
            AddHandler grid.NodeExpanding, Sub(s, e) e.Cancel = e.Node Is n("B")
            ' B gets a child so it has something to expand; the cancelled Expand then returns
            ' False and leaves B collapsed.
            n("B").Nodes.Add(New TreeGridNode)
            Assert.False(n("B").Expand())
            Assert.False(n("B").IsExpanded)
            n("A").Expand()
            n("A1").IsHidden = True
            ' Rows are renumbered explicitly after hiding A1 and before the visible rows are
            ' checked.
            grid.NumberVirtualRows()
            Assert.Equal("A,A2,B", Shown(grid, n))
            grid.ShowHiddenNodes = True
            Assert.Equal("A,A1,A2,B", Shown(grid, n))
            grid.SuspendRenumbering()
            n("A").Nodes.Remove(n("A1"))
            ' While renumbering is suspended the removal does not change RowCount; the resume at
            ' the next step brings it to three.
            Assert.Equal(4, grid.RowCount)
            grid.ResumeRenumbering()
            Assert.Equal("A,A2,B", Shown(grid, n))
            Assert.Null(n("A1").Parent)
            Assert.False(n("A1").IsSited)
            ' A2 becomes A's first child (Index 0) and the second visible row (VirtualIndex 1),
            ' right after A.
            Assert.Equal({0, 1}, {n("A2").Index, n("A2").VirtualIndex})
        Finally
            grid.FindForm().Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ClickOnImage_RaisesImageClick_ClickOnGlyph_Toggles()
        Dim n As Dictionary(Of String, TreeGridNode) = Nothing
        Dim grid = MakeGrid(n)
        Try
            grid.ImageList = New ImageList()
            grid.ImageList.Images.Add(New Bitmap(16, 16))
            n("B").ImageIndex = 0
            Dim clicked As TreeGridCellImageClickEventArgs = Nothing
            AddHandler grid.TreeGridCellImageClick, Sub(s, e) clicked = e
            Dim r = grid.GetCellDisplayRectangle(0, 1, False)
            ' With A collapsed, row 1 is B; 25 pixels in is aimed at the node image, and the
            ' vertical midpoint of the cell is used.
            grid.Press(r.X + 25, r.Y + r.Height \ 2)
            Assert.Same(n("B"), clicked.Node)
            Assert.Equal(1, clicked.Row.Index)
            Assert.True(DirectCast(grid.Rows(1).Cells(0), TreeGridCell).LastClickWasOnImage)
            clicked = Nothing
            r = grid.GetCellDisplayRectangle(0, 0, False)
            ' Ten pixels in on row 0 targets A's expand glyph, which toggles A without raising the
            ' image-click event.
            grid.Press(r.X + 10, r.Y + r.Height \ 2)
            Assert.Null(clicked)
            Assert.True(n("A").IsExpanded)
            Assert.Equal("A,A1,A2,B", Shown(grid, n))
        Finally
            grid.FindForm().Dispose()
        End Try
    End Sub

End Class
