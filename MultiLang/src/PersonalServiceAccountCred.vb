''' <summary>
''' Holds a service-account credential as plain string properties whose snake_case names match the
''' credential's JSON keys, so a name-matching serializer can fill them.
''' </summary>
Public Class PersonalServiceAccountCred
    Property type As String
    Property project_id As String
    Property private_key_id As String
    Property private_key As String
    Property client_email As String
    Property client_id As String
    Property auth_uri As String
    Property token_uri As String
    Property auth_provider_x509_cert_url As String
    Property client_x509_cert_url As String

End Class
