''' <summary>
''' Read-only view of one stored property, with its StringID, selection and hidden flags.
''' </summary>
Public Interface IControlProperty
  ReadOnly Property Name As String
  ReadOnly Property StringID As Integer
  ReadOnly Property Selected As Boolean
  ReadOnly Property ResourceName As String
  ReadOnly Property Hidden As Boolean
End Interface
