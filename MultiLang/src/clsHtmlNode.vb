Imports MultiLangProjectDatabase

''' -------------------------------------------------------------------------
''' Project	 : MultiLanguage
''' Class	 : clsHtmlNode
''' 
''' -------------------------------------------------------------------------
''' <summary>
''' A node of a component (not of individual controls).
''' </summary>
''' <remarks>
''' A node of NodeType NODE corresponds to a node of the class clsFormOrControl
''' exept for the fact that it is located within the Xml of the language grid!
''' </remarks>
''' -------------------------------------------------------------------------
Friend Class clsHtmlNode
    Inherits clsLanguageGridRow

    Public Sub New(NType As enumNodeType,
                   Project As MultiLangProject.ProjectInfoEx,
                   Name As String,
                   ComponentName As String,
                   FileObject As clsFile,
                   hni As HtmlStringInfo)

        ' hni becomes the associated object. NodeInfo, DatabaseName and ResourceName all read
        ' through it, so they throw NullReferenceException when hni is Nothing.
        MyBase.New(NType, Project, Name, ComponentName, FileObject, hni)
    End Sub

    Public ReadOnly Property NodeInfo As HtmlStringInfo
        Get
            Return CType(mAssociatedObject, HtmlStringInfo)
        End Get
    End Property

    Public ReadOnly Property DatabaseName As String
        Get
            Return NodeInfo.DatabaseName
        End Get
    End Property

    ''' <summary>
    ''' Not Overridable and unrelated to clsControlsNodeBase.ResourceName. It comes only from
    ''' the HTML string info.
    ''' </summary>
    Public ReadOnly Property ResourceName As String
        Get
            Return NodeInfo.ResourceName
        End Get
    End Property

End Class
