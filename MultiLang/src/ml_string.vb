' Looks up localized strings by numeric ID in the assembly's "MultiLang.MultiLang" resources,
' using the UI culture from hidden settings and falling back to caller text. The attribute classes
' use this for descriptions, categories and display names when each attribute is constructed.
Imports System.ComponentModel
Imports System.Globalization
Imports MultiLangServices
Imports System.Resources

Friend Module MLString
    Private RootNamespace As String = "MultiLang"
   
    ''' <summary>
    ''' Field initializers run in declaration order, so RootNamespace is already set when this base
    ''' name is built.
    ''' </summary>
    Private ResMgr As ResourceManager = New ResourceManager(RootNamespace & ".MultiLang", System.Reflection.Assembly.GetExecutingAssembly)

    Public SupportedCultures() As String = {"en", "de", "fr"}

    Public Function ml_Culture() As CultureInfo
        Return SettingsService.HiddenSettings.UiCulture
    End Function

    Public Function ml_string(ByVal StringID As Integer, Optional ByVal Text As String = "") As String
        ' A missing key yields Nothing, so the default text is returned instead.
        Return If(ml_internal(StringID), Text)
    End Function
    Public Function ml_internal(ByVal StringID As Integer) As String
        ' ID 42 becomes key "_42"; with no settings object the culture is Nothing, so the current
        ' UI culture applies.
        Return ResMgr.GetString("_" & StringID.ToString, SettingsService.HiddenSettings?.UiCulture)
    End Function
    Public Function ml_resource(ByVal StringID As Integer) As String
        Return ResMgr.GetString("_" & StringID.ToString, SettingsService.HiddenSettings?.UiCulture)
    End Function
End Module
Friend Class ml_DescriptionAttribute
    Inherits DescriptionAttribute
    Public Sub New(ByVal StringID As Integer, ByVal text As String)
        MyBase.New(MLString.ml_string(StringID, text))
    End Sub
End Class
Friend Class ml_CategoryAttribute
    Inherits CategoryAttribute
    Public Sub New(ByVal StringID As Integer, ByVal text As String)
        MyBase.New(MLString.ml_string(StringID, text))
    End Sub
End Class
Friend Class ml_DisplayNameAttribute
    Inherits DisplayNameAttribute
    Public Sub New(ByVal StringID As Integer, ByVal text As String)
        MyBase.New(MLString.ml_string(StringID, text))
    End Sub
End Class
