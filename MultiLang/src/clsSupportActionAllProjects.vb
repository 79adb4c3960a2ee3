''' <summary>
''' Tracks one named support action across projects: whether it is selected to run, whether it has
''' been performed for each project, and a status message. A new instance starts selected with an
''' empty status and no projects recorded. The default indexer is the per-project interface, and a
''' project that was never set reads as False.
''' </summary>
Friend Class clsSupportActionAllProjects

#Region "Data"
    Private mActionName As String
    Private mSelected As Boolean
    ''' <summary>
    ''' Keyed by project object. Entries are added only through the indexer setter, and setting the
    ''' same project again overwrites its flag instead of adding a duplicate.
    ''' </summary>
    Private mPerformed As New Dictionary(Of MultiLangProject.ProjectInfoEx, Boolean)
    Private mStatusText As String
#End Region

#Region "Constructors"

    Public Sub New(ActionName As String)
        mActionName = ActionName
        mSelected = True
        mStatusText = ""
    End Sub
#End Region

#Region "Properties"

    Public Property ActionName As String
        Get
            Return mActionName
        End Get
        Set(value As String)
            mActionName = value
        End Set
    End Property

    Public Property Selected As Boolean
        Get
            Return mSelected
        End Get
        Set(value As Boolean)
            mSelected = value
        End Set
    End Property

    Default Public Property Item(MLProject As MultiLangProject.ProjectInfoEx) As Boolean
        Get
            ' Checking the key first avoids a KeyNotFoundException for projects never marked.
            If mPerformed.ContainsKey(MLProject) Then
                Return mPerformed(MLProject)
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            mPerformed(MLProject) = value
        End Set
    End Property

    Public Property StatusText As String
        Get
            Return mStatusText
        End Get
        Set(value As String)
            mStatusText = value
        End Set
    End Property

#End Region

End Class
