' A DataGridView subclass that shows a tree of TreeGridNode objects by running the base grid in
' virtual mode, with a hidden root node holding the top-level nodes. NumberVirtualRows rebuilds
' the grid's row count from the tree whenever nodes expand or collapse, or when hidden-node
' display changes. ExpandNode and CollapseNode raise cancellable events before changing a node and
' renumber afterwards. The bulk operations ExpandAll and CollapseAll suspend renumbering so the
' rows are rebuilt once on resume. Mouse and key presses set a flag so user-driven current-cell
' changes and in-edit validations are reported later through 50 ms timers, while data binding and
' user add/delete of rows are blocked.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Reflection
Imports System.ComponentModel.Design

Imports System.Drawing.Design
Imports System.ComponentModel.Design.Serialization

Imports System.CodeDom
Imports System.Windows.Forms.Design


<DesignerCategory("code"), Designer(GetType(ControlDesigner)), ComplexBindingProperties(), Docking(DockingBehavior.Ask)>
Public Class TreeGridView
    Inherits DataGridView

    ''' <summary>
    ''' Turns on base virtual mode so rows carry no stored content and only RowCount is driven from
    ''' the node tree; the root node is created bound to this grid.
    ''' </summary>
    Sub New()
        MyBase.New()
        MyBase.VirtualMode = True
        ' Cells enter edit mode only when code begins the edit, never from a click or keystroke.
        Me.EditMode = DataGridViewEditMode.EditProgrammatically

        AllowUserToAddRows = False ' Disable the default last row
        AllowUserToDeleteRows = False

        ' The root is never shown as a row; its Nodes collection is what the public Nodes property
        ' returns, and renumbering starts from it.
        _root = New TreeGridNode(Me)
        _root.IsRoot = True

        AddHandler MyBase.Rows.CollectionChanged, AddressOf CollectionChangedHandler

    End Sub 'New

    Private Sub CollectionChangedHandler(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)

    End Sub

#Region "Handle properties for datasource and rows"
    ' Handle properties that should not b supported
    '***********************************************
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overloads Property DataSource() As Object
        Get
            ' Always reads as Nothing, and any assignment throws, so the grid cannot be bound to a
            ' source.
            Return Nothing
        End Get
        Set(ByVal Value As Object)
            Throw New NotSupportedException("The TreeGridView does not support databinding")
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overloads Property DataMember() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Object)
            Throw New NotSupportedException("The TreeGridView does not support databinding")
        End Set
    End Property

    ''' <summary>
    ''' Returns the base collection unchanged and only hides it from the designer; row objects do
    ''' not persist, because every renumbering clears them.
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows ReadOnly Property Rows() As DataGridViewRowCollection
        Get
            Return MyBase.Rows
        End Get
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property VirtualMode() As Boolean
        Get
            ' The getter returns False whatever the base setting is, and the setter throws, so the
            ' virtual mode set in the constructor cannot be switched off through this property.
            Return False
        End Get
        Set(ByVal Value As Boolean)
            Throw New NotSupportedException("The TreeGridView does not support virtual mode")
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property RowTemplate() As System.Windows.Forms.DataGridViewRow
        Get
            Return MyBase.RowTemplate
        End Get
        Set(ByVal Value As System.Windows.Forms.DataGridViewRow)
            MyBase.RowTemplate = Value
        End Set
    End Property

#End Region

#Region "Simulate keys"
    ' Methods to simulate pressing of keys
    '*************************************

    Public Sub SimulateUpKey()
        ' Calls the base key handler directly, so the current cell moves as for a real key press;
        ' OnKeyDown is not involved, so mMouseOrKeyDown stays False and no
        ' DelayedCellChangedInteractive is scheduled.
        ProcessUpKey(System.Windows.Forms.Keys.Up)
    End Sub
    Public Sub SimulateDownKey()
        ProcessDownKey(System.Windows.Forms.Keys.Down)
    End Sub
    Public Sub SimulateLeftKey()
        ProcessLeftKey(System.Windows.Forms.Keys.Left)
    End Sub
    Public Sub SimulateRightKey()
        ProcessRightKey(System.Windows.Forms.Keys.Right)
    End Sub

#End Region

#Region "Collection/Nodes properties"
    ''' <summary>
    ''' Drops any pending interactive cell-changed notification; clearing the args lets the next
    ''' interactive cell change start the timer again.
    ''' </summary>
    Public Sub CancelDelayedCellChangedTimer()
        Me.mDelayedCellChangedTimer.Stop()
        Me.mCellChangedEventArgs = Nothing
    End Sub

    ' Properties for handling nodes and rows
    '***************************************

    Private _root As TreeGridNode

    ''' <summary>
    ''' Holds the first TreeGridColumn added to the grid, as set in OnColumnAdded; later
    ''' TreeGridColumns do not replace it.
    ''' </summary>
    Private _expandableColumn As TreeGridColumn

    <Category("Data"), _
    Description("The collection of root nodes in the treelist."), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
    Editor(GetType(System.ComponentModel.Design.CollectionEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public ReadOnly Property Nodes() As TreeGridNodeCollection
        Get
            Return (_root.Nodes)
        End Get
    End Property

    ''' <summary>
    ''' Set once Dispose begins.
    ''' </summary>
    Private _disposing As Boolean = False
    Friend _imageList As ImageList
    Private _inExpandCollapse As Boolean = False
    ''' <summary>
    ''' While True, OnMouseMove skips base handling; OnMouseUp always clears it.
    ''' </summary>
    Friend _inExpandCollapseMouseCapture As Boolean = False

    Private hideScrollBarControl As Control

    ''' <summary>
    ''' When True, ExpandNode raises NodeExpanding even for a node already expanded, so handlers can
    ''' add child nodes each time it is expanded.
    ''' </summary>
    <DefaultValue(False), _
    Description("Causes nodes to always show As expandable. Use the NodeExpanding event to add nodes.")> _
    Public Property VirtualNodes() As Boolean
        Get
            Return (_virtualNodes)
        End Get
        Set(ByVal Value As Boolean)
            _virtualNodes = Value
        End Set
    End Property
    Private _virtualNodes As Boolean = False

    ''' <summary>
    ''' Maps the current row's index to its node; with no current row it returns the node at virtual
    ''' index 0.
    ''' </summary>
    Public ReadOnly Property CurrentNode() As TreeGridNode
        Get
            If (Me.CurrentRow Is Nothing) Then
                Return (GetNodeForVirtualIndex(0))
            End If
            Return (GetNodeForVirtualIndex(Me.CurrentRow.Index))
        End Get
    End Property

    ' Properties for handling appearance
    '***********************************

    <DefaultValue(True)> _
    Public Property ShowLines() As Boolean
        Get
            Return (_showLines)
        End Get
        Set(ByVal Value As Boolean)
            ' Repaints only on an actual change, so setting the same value costs nothing.
            If Value <> _showLines Then
                _showLines = Value
                Me.Invalidate()
            End If
        End Set
    End Property
    Private _showLines As Boolean = True

    Public Property ImageList() As ImageList
        Get
            Return _imageList
        End Get
        Set(ByVal value As ImageList)
            _imageList = value
        End Set
    End Property

    ''' <summary>
    ''' InUnsiting is True while this counter is above zero; nothing in this class changes it.
    ''' </summary>
    Private mUnsitingCounter As Integer = 0
    Public ReadOnly Property InUnsiting() As Boolean
        Get
            Return (mUnsitingCounter > 0)
        End Get
    End Property

    Private mMouseOrKeyDown As Boolean = False
    Public ReadOnly Property MouseOrKeyDown() As Boolean
        Get
            Return (mMouseOrKeyDown)
        End Get
    End Property

    Private mShowHiddenNodes As Boolean = False
    Public Property ShowHiddenNodes() As Boolean
        Get
            Return (mShowHiddenNodes)
        End Get
        Set(ByVal value As Boolean)
            ' Renumbers immediately, or only marks renumbering pending if it is suspended, so rows
            ' for hidden nodes appear or vanish.
            mShowHiddenNodes = value
            NumberVirtualRows()
        End Set
    End Property

    Private mRenumberingSuspended As Boolean = False
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property RenumberingSuspended() As Boolean
        Get
            Return (mRenumberingSuspended)
        End Get
    End Property

    Private mRenumberingPending As Boolean = False

    ''' <summary>
    ''' Always reads False. Setting True shows a message, and the base value is forced to False
    ''' either way; the constructor assigns False, so no message appears at construction.
    ''' </summary>
    Public Shadows Property AllowUserToAddRows() As Boolean
        Get
            Return (False)
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                MessageBox.Show("The property AllowUserToAddRows is disabled for TreeGridView")
            End If
            MyBase.AllowUserToAddRows = False
        End Set
    End Property

    Public Shadows Property AllowUserToDeleteRows() As Boolean
        Get
            Return (False)
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                MessageBox.Show("The property AllowUserToDeleteRows is disabled for TreeGridView")
            End If
            MyBase.AllowUserToDeleteRows = False
        End Set
    End Property

#End Region

#Region "Expand/collapse"

#Region "Expand/collapse single nodes"

    ''' <summary>
    ''' Returns True only when the node was expanded and no handler cancelled NodeCollapsing. Order
    ''' matters: the node's state changes and NodeCollapsed fires while _inExpandCollapse is set,
    ''' and renumbering runs last, after layout resumes, so the row count matches the new set of
    ''' visible nodes.
    ''' </summary>
    Protected Friend Overridable Function CollapseNode(ByVal node As TreeGridNode) As Boolean
        If node.IsExpanded Then
            Dim ce As New CollapsingEventArgs(node)
            Me.OnNodeCollapsing(ce)
            If Not ce.Cancel Then
                Me.LockVerticalScrollBarUpdate(True)
                Me.SuspendLayout()
                _inExpandCollapse = True
                node.IsExpanded = False

                Dim ed As New CollapsedEventArgs(node)
                Me.OnNodeCollapsed(ed)

                _inExpandCollapse = False
                Me.LockVerticalScrollBarUpdate(False)
                Me.ResumeLayout(True)

                NumberVirtualRows()
            End If
            Return (Not ce.Cancel)
        End If
        Return (False)
    End Function

    ''' <summary>
    ''' The expanding event fires for a collapsed node, or for any node when VirtualNodes is on. For
    ''' example, an already-expanded node with VirtualNodes off returns False and raises no events;
    ''' with VirtualNodes on it raises both events again and renumbers.
    ''' </summary>
    Protected Friend Overridable Function ExpandNode(ByVal node As TreeGridNode) As Boolean
        If node.IsExpanded = False OrElse _virtualNodes Then
            Dim ee As New ExpandingEventArgs(node)
            Me.OnNodeExpanding(ee)
            If Not ee.Cancel Then

                Me.LockVerticalScrollBarUpdate(True)
                Me.SuspendLayout()
                _inExpandCollapse = True
                node.IsExpanded = True

                Dim ee2 As New ExpandedEventArgs(node)
                Me.OnNodeExpanded(ee2)

                _inExpandCollapse = False
                Me.LockVerticalScrollBarUpdate(False)
                Me.ResumeLayout(True)

                NumberVirtualRows()
            End If
            Return (Not ee.Cancel)
        End If
        Return (False)
    End Function

#End Region

#Region "Expand/collapse hierarchy"
    ''' <summary>
    ''' Sets IsExpanded directly on every node of the subtree without raising events or renumbering,
    ''' so descendants are already open when their ancestor is expanded.
    ''' </summary>
    Private Sub SetExpandedOnUnsitedNodes(ByVal Nodes As TreeGridNodeCollection)
        Dim Node As TreeGridNode
        For Each Node In Nodes

            Node.IsExpanded = True
            SetExpandedOnUnsitedNodes(Node.Nodes)

        Next

    End Sub
    ''' <summary>
    ''' An expanded node only needs its children handled. A collapsed node has its whole subtree
    ''' marked expanded first, then is expanded itself through Expand, so its descendants become
    ''' visible together in one expansion.
    ''' </summary>
    Private Sub ExpandAllNodesInternal(ByVal Node As TreeGridNode)
        If Node.IsExpanded = True Then
            ExpandAllNodes(Node.Nodes)
        Else
            SetExpandedOnUnsitedNodes(Node.Nodes)
            Node.Expand()
        End If
    End Sub
    Private Sub ExpandAllNodes(ByVal Nodes As TreeGridNodeCollection)
        Dim Node As TreeGridNode
        For Each Node In Nodes
            ExpandAllNodesInternal(Node)
        Next
    End Sub
    ''' <summary>
    ''' Suspends renumbering so each single expansion only marks renumbering pending;
    ''' ResumeRenumbering then rebuilds the rows once for the whole tree.
    ''' </summary>
    Public Sub ExpandAll()
        MultiLangServices.TraceBufferService.GetService().Add("ExpandAll - Start")

        SuspendRenumbering()
        ExpandAllNodes(Me.Nodes)
        ResumeRenumbering()

        MultiLangServices.TraceBufferService.GetService().Add("ExpandAll - End")
    End Sub

    ''' <summary>
    ''' Expands the ancestors first so the node's rows become reachable, then its subtree;
    ''' renumbering is not suspended here.
    ''' </summary>
    Public Sub ExpandAll(ByVal Node As TreeGridNode)
        Node.ExpandParent()
        ExpandAllNodesInternal(Node)
    End Sub

    ''' <summary>
    ''' Each parent is collapsed before its children, so the children are collapsed while already
    ''' hidden.
    ''' </summary>
    Private Sub CollapseAllNodes(ByVal Nodes As TreeGridNodeCollection)
        Dim Node As TreeGridNode
        For Each Node In Nodes
            Node.Collapse()
            If Node.Nodes.Count > 0 Then
                CollapseAllNodes(Node.Nodes)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs without suspending renumbering, unlike the parameterless overload.
    ''' </summary>
    Public Sub CollapseAll(ByVal Node As TreeGridNode)
        Node.Collapse()
        If Node.Nodes.Count > 0 Then
            CollapseAllNodes(Node.Nodes)
        End If
    End Sub


    Public Sub CollapseAll()
        MultiLangServices.TraceBufferService.GetService().Add("CollapseAll - Start")

        SuspendRenumbering()
        Me.CollapseAllNodes(Me.Nodes)
        ResumeRenumbering()
        MultiLangServices.TraceBufferService.GetService().Add("CollapseAll - End")
    End Sub


    ''' <summary>
    ''' Level 0 collapses the nodes in this collection. A positive Level makes sure each node is
    ''' expanded, first collapsing its direct children if it was closed, then recurses with Level -
    ''' 1. For example, Level 1 leaves top-level nodes open and their children closed. A negative
    ''' Level never reaches 0, so every level opens down to the leaves.
    ''' </summary>
    Public Sub ExpandLevels(ByVal Level As Integer, ByVal Nodes As TreeGridNodeCollection)
        Dim Node As TreeGridNode
        For Each Node In Nodes
            If Level = 0 Then

                Node.Collapse()

            Else

                If Node.IsExpanded = False Then
                    Dim ChildNode As TreeGridNode
                    For Each ChildNode In Node.Nodes
                        ChildNode.Collapse()
                    Next
                    Node.Expand()
                End If

                ExpandLevels(Level - 1, Node.Nodes)

            End If
        Next

    End Sub

    Public Sub ExpandLevels(ByVal Level As Integer)
        ExpandLevels(Level, Me.Nodes)
    End Sub

#End Region

#End Region

#Region "Row renumbering/locating"
    ''' <summary>
    ''' When suspended, it only records that renumbering is needed, for ResumeRenumbering to act on.
    ''' </summary>
    Public Sub NumberVirtualRows()
        MultiLangServices.TraceBufferService.GetService().Add("NumberVirtualRows - Start")

        If mRenumberingSuspended Then
            mRenumberingPending = True
        Else
            mRenumberingPending = False
            Dim CountRows As Integer = -1
            ' CountRows starts at -1 and is handed to the root's numbering; the value it holds
            ' afterwards becomes the grid's row count.
            _root.NumberVirtualRows(CountRows, Me.mShowHiddenNodes, 0, 0, 1)

            'Keep position of scroll box
            Dim ScrollBoxPosition As Integer = Me.FirstDisplayedScrollingRowIndex

            ' Clearing the rows before setting RowCount makes the grid rebuild every row and query
            ' cell values again for the new tree layout.
            Me.Rows.Clear()
            Me.RowCount = CountRows

            ' Restores the scroll position only if it is still in range; for example, a view
            ' scrolled to row 40 is not restored after a collapse leaves 30 rows.
            If (ScrollBoxPosition >= 0) AndAlso (ScrollBoxPosition < CountRows) Then _
            Me.FirstDisplayedScrollingRowIndex = ScrollBoxPosition
        End If
        MultiLangServices.TraceBufferService.GetService().Add("NumberVirtualRows - End")
    End Sub

    ''' <summary>
    ''' Also cancels a pending delayed cell-changed notification. Suspension does not nest: one
    ''' ResumeRenumbering ends it however many times this was called.
    ''' </summary>
    Public Sub SuspendRenumbering()
        mRenumberingSuspended = True
        CancelDelayedCellChangedTimer()
    End Sub

    ''' <summary>
    ''' Renumbers only if a NumberVirtualRows call arrived while suspended.
    ''' </summary>
    Public Sub ResumeRenumbering()
        mRenumberingSuspended = False
        If mRenumberingPending Then
            NumberVirtualRows()
        End If
    End Sub

    ''' <summary>
    ''' The index lookup is done entirely by the root node.
    ''' </summary>
    Public Function GetNodeForVirtualIndex(ByVal Pos As Integer) As TreeGridNode
        Return _root.GetNodeForVirtualIndex(Pos)
    End Function
#End Region

#Region "events"

#Region "Event liftoff"
    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        _inExpandCollapseMouseCapture = False
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        ' Skips base mouse-move handling while an expand/collapse click holds the mouse.
        If Not _inExpandCollapseMouseCapture Then MyBase.OnMouseMove(e)
    End Sub

    ''' <summary>
    ''' The flag is True only during base handling, so only current-cell changes raised inside that
    ''' call count as interactive; the Finally clears it even if the base handler throws.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        Try
            mMouseOrKeyDown = True
            MyBase.OnMouseDown(e)
        Finally
            mMouseOrKeyDown = False
        End Try
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        Try
            mMouseOrKeyDown = True
            MyBase.OnKeyDown(e)
        Finally
            mMouseOrKeyDown = False
        End Try
    End Sub


#End Region

#Region "TreeNodeCollection events"

    Public Event NodeExpanding As ExpandingEventHandler
    Public Event NodeExpanded As ExpandedEventHandler
    Public Event NodeCollapsing As CollapsingEventHandler
    Public Event NodeCollapsed As CollapsedEventHandler

    Protected Overridable Sub OnNodeExpanding(ByVal e As ExpandingEventArgs)
        RaiseEvent NodeExpanding(Me, e)
    End Sub

    Protected Overridable Sub OnNodeExpanded(ByVal e As ExpandedEventArgs)
        RaiseEvent NodeExpanded(Me, e)
    End Sub

    Protected Overridable Sub OnNodeCollapsing(ByVal e As CollapsingEventArgs)
        RaiseEvent NodeCollapsing(Me, e)
    End Sub

    Protected Overridable Sub OnNodeCollapsed(ByVal e As CollapsedEventArgs)
        RaiseEvent NodeCollapsed(Me, e)
    End Sub

#End Region

#Region "TextImageCellGadget events"
    ' Handle events on the text/image cell
    '*************************************
    Public Event TreeGridCellImageClick As TreeGridCellImageClickEventHandler

    Public Overridable Sub OnTreeGridCellImageClick(ByVal e As TreeGridCellImageClickEventArgs)
        RaiseEvent TreeGridCellImageClick(Me, e)
    End Sub

#End Region

#End Region

#Region "Dispose"
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        _disposing = True
        MyBase.Dispose(disposing)

    End Sub

#End Region

#Region "OnHandleCreated"

    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)

        MyBase.OnHandleCreated(e)

        If Me.hideScrollBarControl Is Nothing Then
            Me.hideScrollBarControl = New Control()
            Me.hideScrollBarControl.Visible = False
            Me.hideScrollBarControl.Enabled = False
            Me.hideScrollBarControl.TabStop = False

            Me.Controls.Add(Me.hideScrollBarControl)
        End If
    End Sub

#End Region

#Region "Cell validating/changed"
    Private WithEvents mDelayedValidatingTimer As New Timer
    Private mValidatingEventArgs As TreeGridDelayedValidatingEvents = Nothing

    ''' <summary>
    ''' In edit mode, the first validation captures its column, row and formatted text and starts a
    ''' 50 ms single-shot timer. Later validations before the tick are ignored, and the delayed
    ''' event cannot cancel the validation, which the base has already finished.
    ''' </summary>
    Protected Overrides Sub OnCellValidating(e As DataGridViewCellValidatingEventArgs)
        MyBase.OnCellValidating(e)
        If IsCurrentCellInEditMode Then
            If mValidatingEventArgs Is Nothing Then
                mValidatingEventArgs = New TreeGridDelayedValidatingEvents(e.ColumnIndex, e.RowIndex, CStr(e.FormattedValue))
                Me.mDelayedValidatingTimer.Interval = 50
                mDelayedValidatingTimer.Start()
            End If

        End If


    End Sub

    ''' <summary>
    ''' Stops first so the timer fires once, then clears the args after raising so the next
    ''' validation can schedule a new event.
    ''' </summary>
    Private Sub mDelayedValidatingTimer_Tick(sender As Object, e As EventArgs) Handles mDelayedValidatingTimer.Tick
        Me.mDelayedValidatingTimer.Stop()
        RaiseEvent DelayedValidating(Me, mValidatingEventArgs)
        mValidatingEventArgs = Nothing
    End Sub


    Private WithEvents mDelayedCellChangedTimer As New Timer
    Private mCellChangedEventArgs As EventArgs = Nothing

    ''' <summary>
    ''' Only changes made during mouse or key down are scheduled; programmatic moves, renumbering
    ''' and simulated keys are not. Only the first change before the tick is kept.
    ''' </summary>
    Protected Overrides Sub OnCurrentCellChanged(e As EventArgs)
        MyBase.OnCurrentCellChanged(e)
        If Me.mMouseOrKeyDown Then
            If mCellChangedEventArgs Is Nothing Then
                mCellChangedEventArgs = e
                Me.mDelayedCellChangedTimer.Interval = 50
                mDelayedCellChangedTimer.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Single-shot like the validating timer; clearing the args re-arms scheduling.
    ''' </summary>
    Private Sub mDelayedCellChangedTimer_Tick(sender As Object, e As EventArgs) Handles mDelayedCellChangedTimer.Tick
        Me.mDelayedCellChangedTimer.Stop()
        RaiseEvent DelayedCellChangedInteractive(Me, mCellChangedEventArgs)
        mCellChangedEventArgs = Nothing
    End Sub


    Public Event DelayedValidating As DelayedValidatingEventHandler
    Public Event DelayedCellChangedInteractive As EventHandler

#End Region

#Region "LockVerticalScrollBarUpdate"

    Private Sub LockVerticalScrollBarUpdate(ByVal lockUpdate As Boolean)

    End Sub
#End Region

#Region "Handle columns"
    ''' <summary>
    ''' Every column is made non-sortable, since the row order comes from the tree numbering and not
    ''' from cell values.
    ''' </summary>
    Protected Overrides Sub OnColumnAdded(ByVal e As DataGridViewColumnEventArgs)
        If GetType(TreeGridColumn).IsAssignableFrom(e.Column.GetType()) AndAlso Me._expandableColumn Is Nothing Then
            Me._expandableColumn = DirectCast(e.Column, TreeGridColumn)
        End If
        e.Column.SortMode = DataGridViewColumnSortMode.NotSortable
        MyBase.OnColumnAdded(e)
    End Sub

    Protected Overrides Sub OnColumnRemoved(ByVal e As DataGridViewColumnEventArgs)
        MyBase.OnColumnRemoved(e)
    End Sub


#End Region


End Class

''' <summary>
''' Handler signatures for the expand/collapse, delayed validating and cell image click events
''' raised by TreeGridView.
''' </summary>
Public Delegate Sub CollapsedEventHandler(ByVal sender As Object, ByVal e As CollapsedEventArgs)
Public Delegate Sub CollapsingEventHandler(ByVal sender As Object, ByVal e As CollapsingEventArgs)
Public Delegate Sub DelayedValidatingEventHandler(ByVal sender As Object, ByVal e As TreeGridDelayedValidatingEvents)
Public Delegate Sub ExpandedEventHandler(ByVal sender As Object, ByVal e As ExpandedEventArgs)
Public Delegate Sub ExpandingEventHandler(ByVal sender As Object, ByVal e As ExpandingEventArgs)
Public Delegate Sub TreeGridCellImageClickEventHandler(ByVal sender As Object, ByVal e As TreeGridCellImageClickEventArgs)
