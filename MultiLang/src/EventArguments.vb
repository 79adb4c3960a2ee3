' Two EventArgs subclasses that hand a VB_CS_FileItem, a node id and text values to event
' handlers; each constructor copies its arguments into matching auto-properties, which stay
' writable afterward.
Imports MultiLangCodeParser

Public Class EventArgsContinueSearchTextHandler
    Inherits EventArgs
#Region "Shared constructors"
    ''' <summary>
    ''' Constructor for EventArgsContinueSearchTextHandler
    ''' </summary>
    Public Sub New(vbNode As VB_CS_FileItem, objText As String, NodeStringId As String, NodeId As Integer)
        ' Each argument, Nothing included, is stored as given with no validation.
        MyBase.New()
        Me.VBCodeItem = vbNode
        Me.objText = objText
        Me.NodeStringId = NodeStringId
        Me.NodeId = NodeId
    End Sub

#End Region

    Property VBCodeItem As VB_CS_FileItem
    Property NodeId As Integer
    Property objText As String
    Property NodeStringId As String

End Class


''' <summary>
''' Shares VBCodeItem, NodeId and objText with EventArgsContinueSearchTextHandler but carries
''' NewText where that class carries NodeStringId.
''' </summary>
Public Class EventArgsArgsTextHandler
    Inherits EventArgs
#Region "Shared constructors"
    ''' <summary>
    ''' Constructor for EventArgsArgsTextHandler
    ''' </summary>
    Public Sub New(vbNode As VB_CS_FileItem, objText As String, newtext As String, NodeId As Integer)
        MyBase.New()
        Me.VBCodeItem = vbNode
        Me.objText = objText
        Me.NewText = newtext
        Me.NodeId = NodeId
    End Sub

#End Region

    Property VBCodeItem As VB_CS_FileItem
    Property NodeId As Integer
    Property objText As String
    Property NewText As String

End Class
