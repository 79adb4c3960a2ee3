Option Strict On
Option Explicit On


<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.9.0.0")>  _
Friend NotInheritable Class Settings
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As Settings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New Settings()),Settings)
    
    Public Shared ReadOnly Property [Default]() As Settings
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=F:\MultiLang.NET\GlobalDataba"& _ 
        "se\GlobalTranslations.mdb")>  _
    Public ReadOnly Property GlobalTranslationsConnectionString() As String
        Get
            Return CType(Me("GlobalTranslationsConnectionString"),String)
        End Get
    End Property
    
    <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=""..\Templates\ProjectTemplate.md"& _ 
        "b""")>  _
    Public ReadOnly Property ProjectTemplateConnectionString() As String
        Get
            Return CType(Me("ProjectTemplateConnectionString"),String)
        End Get
    End Property
    
    <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Data Source=F:\MultiLang.NET\GlobalDatabase\CompactEdition\GlobalTranslations.s"& _ 
        "df")>  _
    Public ReadOnly Property GlobalTranslationsConnectionString1() As String
        Get
            Return CType(Me("GlobalTranslationsConnectionString1"),String)
        End Get
    End Property
    
    <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Data Source=""F:\Multi-Language VSPackage\VS2013\MultiLang\Templates\ProjectTem"& _ 
        "plate.sdf""")>  _
    Public ReadOnly Property ProjectTemplateConnectionString1() As String
        Get
            Return CType(Me("ProjectTemplateConnectionString1"),String)
        End Get
    End Property
    
    <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString),  _
     Global.System.Configuration.DefaultSettingValueAttribute("data source=""F:\Multi-Language VSPackage\VS2013\MultiLang\GlobalTranslations.sqli"& _ 
        "te""")>  _
    Public ReadOnly Property GlobalTranslationsConnectionString2() As String
        Get
            Return CType(Me("GlobalTranslationsConnectionString2"),String)
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property ImportFromResxFile() As String
        Get
            Return CType(Me("ImportFromResxFile"),String)
        End Get
        Set
            Me("ImportFromResxFile") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property ImportFromProjectFile() As String
        Get
            Return CType(Me("ImportFromProjectFile"),String)
        End Get
        Set
            Me("ImportFromProjectFile") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property ImportFromSource() As Integer
        Get
            Return CType(Me("ImportFromSource"),Integer)
        End Get
        Set
            Me("ImportFromSource") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property ImportFromTranslations() As Integer
        Get
            Return CType(Me("ImportFromTranslations"),Integer)
        End Get
        Set
            Me("ImportFromTranslations") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property ImportFromMatching() As Integer
        Get
            Return CType(Me("ImportFromMatching"),Integer)
        End Get
        Set
            Me("ImportFromMatching") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property ImportFromMissingResources() As Boolean
        Get
            Return CType(Me("ImportFromMissingResources"),Boolean)
        End Get
        Set
            Me("ImportFromMissingResources") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property ImportFromPresentResources() As Boolean
        Get
            Return CType(Me("ImportFromPresentResources"),Boolean)
        End Get
        Set
            Me("ImportFromPresentResources") = value
        End Set
    End Property
End Class
