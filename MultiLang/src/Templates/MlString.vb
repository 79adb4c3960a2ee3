Imports System.Globalization
Imports System.Resources

''' <summary>
''' Multi-Language: gives the text of a string ID in the current UI culture, read from the project's
''' MultiLang.resx resources (key "_" and the ID); the text written beside the ID when none is found.
''' </summary>
Public Module MLString
  Public RootNamespace As String = "" 'MLHIDE
  Public SupportedCultures() As String = {} 'MLHIDE

  Private ResMgr As ResourceManager

  Public Function ml_string(ByVal StringID As Integer, ByVal Text As String) As String
    If ResMgr Is Nothing Then
      ResMgr = New ResourceManager(If(RootNamespace = "", "", RootNamespace & ".") & "MultiLang", GetType(MLString).Assembly) 'MLHIDE
    End If
    Dim s As String = Nothing
    Try
      s = ResMgr.GetString("_" & StringID.ToString(CultureInfo.InvariantCulture), CultureInfo.CurrentUICulture) 'MLHIDE
    Catch ex As MissingManifestResourceException
    End Try
    If s Is Nothing Then Return Text
    Return s
  End Function

End Module
