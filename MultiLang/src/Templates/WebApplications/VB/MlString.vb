Imports System.Globalization
Imports System.Resources
Imports System.Web

''' <summary>
''' Multi-Language: gives the text of a string ID in the current UI culture, read from the project's
''' MultiLang.resx resources (key "_" and the ID); the text written beside the ID when none is found.
''' ml_j1_string and ml_j2_string give it escaped for a JavaScript string in single or double quotes.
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

  Public Function ml_j1_string(ByVal StringID As Integer, ByVal Text As String) As String
    Return HttpUtility.JavaScriptStringEncode(ml_string(StringID, Text))
  End Function

  Public Function ml_j2_string(ByVal StringID As Integer, ByVal Text As String) As String
    Return HttpUtility.JavaScriptStringEncode(ml_string(StringID, Text))
  End Function

End Module
