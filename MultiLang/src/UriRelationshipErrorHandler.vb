' Answers every malformed-relationship rewrite request with one fixed placeholder URI, ignoring
' all three inputs.
Imports DocumentFormat.OpenXml.Packaging

Public Class UriRelationshipErrorHandler
    Inherits RelationshipErrorHandler

    Public Overrides Function Rewrite(partUri As Uri, id As String, uri As String) As String
        Return "https://broken-link"
    End Function
End Class
