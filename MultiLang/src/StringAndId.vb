''' <summary>
''' Identify a string from a Node
''' </summary>
Public Class StringAndId
    ''' <summary>
    ''' Pairs a string id with the id of the node it came from.
    ''' </summary>
    Public Sub New(StringId As String, NodeId As Integer)
        Me.StringId = StringId
        Me.NodeId = NodeId
    End Sub

    Public Property StringId As String
    Public Property NodeId As Integer
End Class
