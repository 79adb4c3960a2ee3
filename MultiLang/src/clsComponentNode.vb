''' -------------------------------------------------------------------------
''' Project	 : MultiLanguage
''' Class	 : clsComponentNode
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
Friend Class clsComponentNode
    Inherits clsLanguageGridRow

    Public Sub New(NType As enumNodeType,
                   Project As MultiLangProject.ProjectInfoEx,
                   Name As String,
                   ComponentName As String,
                   FileObject As clsFile)

        ' Passes Nothing as the associated object. A component node carries no per-string info
        ' object, unlike an HTML node.
        MyBase.New(NType, Project, Name, ComponentName, FileObject, Nothing)
    End Sub

End Class
