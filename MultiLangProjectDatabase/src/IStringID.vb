''' <summary>
''' Exposes a read-only integer ID with its comment and resource name.
''' </summary>
Public Interface IStringID
  ReadOnly Property ID As Integer
  ReadOnly Property Comment As String
  ReadOnly Property ResourceName As String
End Interface
