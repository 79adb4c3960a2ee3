' A language-grid row that keeps its per-control details in a ControlsNodeInfo object, created by
' the constructor and stored in the inherited mAssociatedObject. Most properties read or write
' straight through to that object via NodeInfo. The resource name is the exception: it lives in
' _ResourceNameFromScan on the row itself. ResourceName is overridable, so a subclass can answer
' from another source while ResourceNameFromScan still returns the scanned value.
Imports MultiLangProjectDatabase

''' ----------------------------------------------------------------------------
''' Project	 : MultiLanguage
''' Class	 : clsControlsNodeBase
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' This is the base class for both clsControlsNode and clsCompiledNode
''' </summary>
''' ----------------------------------------------------------------------------
Friend Class clsControlsNodeBase
    Inherits clsLanguageGridRow

    ''' <summary>
    ''' Holds the resource name found during a scan; it stays Nothing until ResourceName is set.
    ''' </summary>
    Protected _ResourceNameFromScan As String = Nothing

    Public Sub New(NType As enumNodeType, Project As MultiLangProject.ProjectInfoEx, Name As String, ComponentName As String, FileObject As clsFile)
        MyBase.New(NType, Project, Name, ComponentName, FileObject, Nothing)
        ' The base constructor receives Nothing as the associated object, so it is replaced here;
        ' NodeInfo and every pass-through property below depend on this assignment.
        mAssociatedObject = New ControlsNodeInfo
    End Sub

    Public ReadOnly Property NodeInfo As ControlsNodeInfo
        Get
            ' If mAssociatedObject were Nothing this returns Nothing, and every pass-through
            ' property would then throw on access.
            Return CType(mAssociatedObject, ControlsNodeInfo)
        End Get
    End Property

    Public Property SimpleName As String
        Get
            Return NodeInfo.SimpleName
        End Get
        Set(value As String)
            NodeInfo.SimpleName = value
        End Set
    End Property
    Public Property ArrayIndexOrCount As Integer
        Get
            Return NodeInfo.ArrayIndexOrCount
        End Get
        Set(value As Integer)
            NodeInfo.ArrayIndexOrCount = value
        End Set
    End Property

    Public Overridable Property ResourceName As String
        Get
            Return _ResourceNameFromScan
        End Get
        Set(value As String)
            _ResourceNameFromScan = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only access to the scanned name that bypasses any override of ResourceName.
    ''' </summary>
    Friend ReadOnly Property ResourceNameFromScan As String
        Get
            Return _ResourceNameFromScan
        End Get
    End Property

    Public Property ControlsScanID As Integer
        Get
            Return NodeInfo.ControlsScanID
        End Get
        Set(value As Integer)
            NodeInfo.ControlsScanID = value
        End Set
    End Property

    Public Property ProgID As String
        Get
            Return NodeInfo.ProgID
        End Get
        Set(value As String)
            NodeInfo.ProgID = value
        End Set
    End Property

    Public Property CompilerName As String
        Get
            Return NodeInfo.CompilerName
        End Get
        Set(value As String)
            NodeInfo.CompilerName = value
        End Set
    End Property

End Class
