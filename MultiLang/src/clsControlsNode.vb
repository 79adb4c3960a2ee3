Imports MultiLangProjectDatabase

''' ----------------------------------------------------------------------------
''' Project	 : MultiLanguage
''' Class	 : clsControlsNode
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' A node of a code module
''' </summary>
''' <remarks>
''' A node of NodeType NODE corresponds to a node of the class clsFormOrControl
''' exept for the fact that it is located within the Xml of the language grid!
''' </remarks>
''' ----------------------------------------------------------------------------
Friend Class clsControlsNode
    Inherits clsControlsNodeBase

    ''' <summary>
    ''' Stays Nothing until a caller assigns a dictionary.
    ''' </summary>
    Public OriginalTexts As Dictionary(Of String, String) = Nothing

    Public Sub New(NType As enumNodeType,
                   Project As MultiLangProject.ProjectInfoEx,
                   Name As String,
                   ComponentName As String,
                   FileObject As clsFile)

        MyBase.New(NType, Project, Name, ComponentName, FileObject)
    End Sub

    Public Overrides Property ResourceName As String
        Get
            Dim PartName As String
            ' The property from the project database takes priority. The scanned name is used
            ' only when no property is found for ComponentName and FullName.
            Dim CtlProp As IControlProperty = mProject.ProjectInfo.FindProperty(ComponentName, FullName)
            If (Not CtlProp Is Nothing) Then
                PartName = CtlProp.ResourceName
            Else
                PartName = _ResourceNameFromScan
            End If
            Return PartName
        End Get
        Set(value As String)
            ' The setter writes only the scanned name. A later read can still return the
            ' database value instead of the value that was set.
            _ResourceNameFromScan = value
        End Set
    End Property

End Class
