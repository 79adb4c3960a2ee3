'MLHIDEFILE
#Const USE_PROJECT_MLRUNTIME = False
Imports System.Globalization
Imports System.Resources
Imports System.Windows
Imports System.Windows.Markup

Namespace Global.MultiLanguageMarkup

  ''' <summary>
  ''' Multi-Language: {m:Lang Name} in XAML gives the named resource Name of the project's Resources.resx in the
  ''' current UI culture, the name itself when none is found. With the project's runtime library it follows each
  ''' language change.
  ''' </summary>
  Public Class LangExtension
    Inherits MarkupExtension

    Public Const ML_EXTENSION_VERSION As Integer = 5
    Public Shared RootNamespace As String = ""

    Private Shared ResMgr As ResourceManager

    Public Sub New(ByVal name As String)
      Me.Name = name
    End Sub

    <ConstructorArgument("name")>
    Public Property Name As String

    Public Shared Function GetText(ByVal Name As String) As String
      If ResMgr Is Nothing Then
        ResMgr = New ResourceManager(If(RootNamespace = "", "", RootNamespace & ".") & "Resources", GetType(LangExtension).Assembly)
      End If
      Dim s As String = Nothing
      Try
        s = ResMgr.GetString(Name, CultureInfo.CurrentUICulture)
      Catch ex As MissingManifestResourceException
      End Try
      If s Is Nothing Then Return Name
      Return s
    End Function

    Public Overrides Function ProvideValue(ByVal serviceProvider As IServiceProvider) As Object
#If USE_PROJECT_MLRUNTIME Then
      Dim target = TryCast(serviceProvider.GetService(GetType(IProvideValueTarget)), IProvideValueTarget)
      Dim obj = TryCast(target?.TargetObject, DependencyObject)
      Dim prop = TryCast(target?.TargetProperty, DependencyProperty)
      If obj IsNot Nothing AndAlso prop IsNot Nothing Then
        Dim name As String = Me.Name
        AddHandler MLRuntime.MLRuntime.LanguageChanged, Sub() obj.SetValue(prop, GetText(name))
      End If
#End If
      Return GetText(Name)
    End Function

  End Class

  ''' <summary>What the tool leaves out of localization: the element (node), it and its children (tree), or nothing.</summary>
  Public Enum HideOption
    node = 0
    tree
    none
  End Enum

  ''' <summary>m:Hide.Option: read by the tool from the XAML; nothing at run time.</summary>
  Public NotInheritable Class Hide
    Public Shared Function GetOption(ByVal obj As Object) As HideOption
      Return HideOption.node
    End Function

    Public Shared Sub SetOption(ByVal obj As Object, ByVal value As HideOption)
    End Sub
  End Class

  ''' <summary>m:Design.Culture: the culture the tool shows the window in; inherited by the children.</summary>
  Public NotInheritable Class Design
    Public Shared ReadOnly CultureProperty As DependencyProperty =
      DependencyProperty.RegisterAttached("Culture", GetType(CultureInfo), GetType(Design),
        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.Inherits))

    Public Shared Function GetCulture(ByVal obj As DependencyObject) As CultureInfo
      Return CType(obj.GetValue(CultureProperty), CultureInfo)
    End Function

    Public Shared Sub SetCulture(ByVal obj As DependencyObject, ByVal value As CultureInfo)
      obj.SetValue(CultureProperty, value)
    End Sub
  End Class

End Namespace
