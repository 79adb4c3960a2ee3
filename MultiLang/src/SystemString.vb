''' <summary>
''' A message text that may hold {0}, {1}, ... placeholders, and the parameters that fill them
''' (ToString gives the finished text). A Structure, so a declared variable is ready for use.
''' </summary>
Friend Structure SystemString
    Public Value As String
    Private mParameters As List(Of Object)

    Public Sub AddParameter(Parameter As Object)
        If mParameters Is Nothing Then mParameters = New List(Of Object)
        mParameters.Add(Parameter)
    End Sub

    Public Overrides Function ToString() As String
        If mParameters Is Nothing Then Return Value
        Return String.Format(Value, mParameters.ToArray())
    End Function
End Structure
