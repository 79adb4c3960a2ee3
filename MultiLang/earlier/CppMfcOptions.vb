' Holds the options page for the C++/MFC side of the add-in: the template file paths, the MFC
' satellite DLL and string table defaults, and fifteen switches that choose which resource types
' are copied into every language. DialogPage supplies storage and the property grid, and the
' attributes decide how each property is grouped and labelled there. SetDefaultValues is the
' single source of starting values and is called from both the constructor and ResetSettings, so
' both paths give the same state. OnApply passes through to the base class and then raises Apply
' for listeners.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Microsoft.VisualStudio.Shell

''' <summary>
''' AutoDual with ComVisible lets COM automation clients reach the page's public properties through
''' a dual interface built from the class.
''' </summary>
<ClassInterface(ClassInterfaceType.AutoDual)>
<ComVisible(True)>
Public Class CppMfcOptions
    Inherits DialogPage

    ''' <summary>
    ''' Backing fields for the Unmanaged C++/MFC properties further down. They start as Nothing or
    ''' False until SetDefaultValues runs in the constructor.
    ''' </summary>
    Private mUnmanaged_MlString_cpp As String
    Private mUnmanaged_MlString_h As String
    Private mUnmanaged_SatelliteDll_prj As String
    Private mUnmanaged_SelectTemplate_cpp As String
    Private mUnmanaged_SelectTemplate_h As String
    Private mUnmanaged_SelectTemplate_ini As String
    ''' <summary>
    ''' These three flags must keep the starting values written in SetDefaultValues in step with the
    ''' DefaultValue attributes on their properties.
    ''' </summary>
    Private mMfcSatelliteDllDefault As Boolean
    Private mMfcAllStringsInStringTable As Boolean
    Private mGenerateMfcSatelliteDllsDefault As Boolean

    ''' <summary>
    ''' Defaults are assigned here, before the base class loads any stored settings. Values that
    ''' were never saved therefore keep these defaults rather than Nothing.
    ''' </summary>
    Public Sub New()
        SetDefaultValues()
    End Sub

    ''' <summary>
    ''' Every resource-type toggle has this same shape: a private field and a public property that
    ''' reads and writes it with no further logic. SetDefaultValues sets all fifteen to True.
    ''' </summary>
    Private _mLocalizedCopyOf_BITMAP As Boolean
    ''' <summary>
    ''' All toggles share this category, so the property grid lists them together.
    ''' DefaultValue(True) must match the value set in SetDefaultValues, or the grid will mark an
    ''' unchanged value as modified.
    ''' </summary>
    <Category("Create Localized Resources")>
    <DisplayName("BITMAP")>
    <Description("Copy BITMAP resources to all languages.")>
    <DefaultValue(True)>
    Public Property mLocalizedCopyOf_BITMAP As Boolean
        Get
            Return Me._mLocalizedCopyOf_BITMAP
        End Get
        Set(value As Boolean)
            Me._mLocalizedCopyOf_BITMAP = value
        End Set
    End Property

    Private _mLocalizedCopyOf_CURSOR As Boolean
    <Category("Create Localized Resources")>
    <DisplayName("CURSOR")>
    <Description("Copy CURSOR resources to all languages.")>
    <DefaultValue(True)>
    Public Property mLocalizedCopyOf_CURSOR As Boolean
        Get
            Return Me._mLocalizedCopyOf_CURSOR
        End Get
        Set(value As Boolean)
            Me._mLocalizedCopyOf_CURSOR = value
        End Set
    End Property

    Private _mLocalizedCopyOf_FONT As Boolean
    <Category("Create Localized Resources")>
    <DisplayName("FONT")>
    <Description("Copy FONT resources to all languages.")>
    <DefaultValue(True)>
    Public Property mLocalizedCopyOf_FONT As Boolean
        Get
            Return Me._mLocalizedCopyOf_FONT
        End Get
        Set(value As Boolean)
            Me._mLocalizedCopyOf_FONT = value
        End Set
    End Property

    Private _mLocalizedCopyOf_HTML As Boolean
    <Category("Create Localized Resources")>
    <DisplayName("HTML")>
    <Description("Copy HTML resources to all languages.")>
    <DefaultValue(True)>
    Public Property mLocalizedCopyOf_HTML As Boolean
        Get
            Return Me._mLocalizedCopyOf_HTML
        End Get
        Set(value As Boolean)
            Me._mLocalizedCopyOf_HTML = value
        End Set
    End Property

    Private _mLocalizedCopyOf_ICON As Boolean
    <Category("Create Localized Resources")>
    <DisplayName("ICON")>
    <Description("Copy ICON resources to all languages.")>
    <DefaultValue(True)>
    Public Property mLocalizedCopyOf_ICON As Boolean
        Get
            Return Me._mLocalizedCopyOf_ICON
        End Get
        Set(value As Boolean)
            Me._mLocalizedCopyOf_ICON = value
        End Set
    End Property

    Private _mLocalizedCopyOf_MESSAGETABLE As Boolean
    <Category("Create Localized Resources")>
    <DisplayName("MESSAGETABLE")>
    <Description("Copy MESSAGETABLE resources to all languages.")>
    <DefaultValue(True)>
    Public Property mLocalizedCopyOf_MESSAGETABLE As Boolean
        Get
            Return Me._mLocalizedCopyOf_MESSAGETABLE
        End Get
        Set(value As Boolean)
            Me._mLocalizedCopyOf_MESSAGETABLE = value
        End Set
    End Property

    Private _mLocalizedCopyOf_RT_RIBBON_XML As Boolean
    <Category("Create Localized Resources")>
    <DisplayName("RT_RIBBON_XML")>
    <Description("Copy RT_RIBBON_XML resources to all languages.")>
    <DefaultValue(True)>
    Public Property mLocalizedCopyOf_RT_RIBBON_XML As Boolean
        Get
            Return Me._mLocalizedCopyOf_RT_RIBBON_XML
        End Get
        Set(value As Boolean)
            Me._mLocalizedCopyOf_RT_RIBBON_XML = value
        End Set
    End Property

    Private _mLocalizedCopyOf_CODE As Boolean
    <Category("Create Localized Resources")>
    <DisplayName("CODE")>
    <Description("Copy CODE resources to all languages.")>
    <DefaultValue(True)>
    Public Property mLocalizedCopyOf_CODE As Boolean
        Get
            Return Me._mLocalizedCopyOf_CODE
        End Get
        Set(value As Boolean)
            Me._mLocalizedCopyOf_CODE = value
        End Set
    End Property

    Private _mLocalizedCopyOf_TYPELIB As Boolean
    <Category("Create Localized Resources")>
    <DisplayName("TYPELIB")>
    <Description("Copy TYPELIB resources to all languages.")>
    <DefaultValue(True)>
    Public Property mLocalizedCopyOf_TYPELIB As Boolean
        Get
            Return Me._mLocalizedCopyOf_TYPELIB
        End Get
        Set(value As Boolean)
            Me._mLocalizedCopyOf_TYPELIB = value
        End Set
    End Property

    Private _mLocalizedCopyOf_FILE As Boolean
    <Category("Create Localized Resources")>
    <DisplayName("FILE")>
    <Description("Copy FILE resources to all languages.")>
    <DefaultValue(True)>
    Public Property mLocalizedCopyOf_FILE As Boolean
        Get
            Return Me._mLocalizedCopyOf_FILE
        End Get
        Set(value As Boolean)
            Me._mLocalizedCopyOf_FILE = value
        End Set
    End Property

    Private _mLocalizedCopyOf_PNG As Boolean
    <Category("Create Localized Resources")>
    <DisplayName("PNG")>
    <Description("Copy PNG resources to all languages.")>
    <DefaultValue(True)>
    Public Property mLocalizedCopyOf_PNG As Boolean
        Get
            Return Me._mLocalizedCopyOf_PNG
        End Get
        Set(value As Boolean)
            Me._mLocalizedCopyOf_PNG = value
        End Set
    End Property

    Private _mLocalizedCopyOf_RT_MANIFEST As Boolean
    <Category("Create Localized Resources")>
    <DisplayName("RT_MANIFEST")>
    <Description("Copy RT_MANIFEST resources to all languages.")>
    <DefaultValue(True)>
    Public Property mLocalizedCopyOf_RT_MANIFEST As Boolean
        Get
            Return Me._mLocalizedCopyOf_RT_MANIFEST
        End Get
        Set(value As Boolean)
            Me._mLocalizedCopyOf_RT_MANIFEST = value
        End Set
    End Property

    Private _mLocalizedCopyOf_ACCELERATORS As Boolean
    <Category("Create Localized Resources")>
    <DisplayName("ACCELERATORS")>
    <Description("Copy ACCELERATORS resources to all languages.")>
    <DefaultValue(True)>
    Public Property mLocalizedCopyOf_ACCELERATORS As Boolean
        Get
            Return Me._mLocalizedCopyOf_ACCELERATORS
        End Get
        Set(value As Boolean)
            Me._mLocalizedCopyOf_ACCELERATORS = value
        End Set
    End Property

    Private _mLocalizedCopyOf_TOOLBAR As Boolean
    <Category("Create Localized Resources")>
    <DisplayName("TOOLBAR")>
    <Description("Copy TOOLBAR resources to all languages.")>
    <DefaultValue(True)>
    Public Property mLocalizedCopyOf_TOOLBAR As Boolean
        Get
            Return Me._mLocalizedCopyOf_TOOLBAR
        End Get
        Set(value As Boolean)
            Me._mLocalizedCopyOf_TOOLBAR = value
        End Set
    End Property

    ''' <summary>
    ''' RCDATA is the last of the fifteen toggles. Adding another resource type means adding a
    ''' field, a property and a matching line in SetDefaultValues.
    ''' </summary>
    Private _mLocalizedCopyOf_RCDATA As Boolean
    <Category("Create Localized Resources")>
    <DisplayName("RCDATA")>
    <Description("Copy RCDATA resources to all languages.")>
    <DefaultValue(True)>
    Public Property mLocalizedCopyOf_RCDATA As Boolean
        Get
            Return Me._mLocalizedCopyOf_RCDATA
        End Get
        Set(value As Boolean)
            Me._mLocalizedCopyOf_RCDATA = value
        End Set
    End Property

    ''' <summary>
    ''' The base reset runs first and this class's defaults are written afterwards. If the order
    ''' were reversed, whatever the base class does during reset could overwrite the freshly set
    ''' defaults.
    ''' </summary>
    Public Overrides Sub ResetSettings()
        MyBase.ResetSettings()
        SetDefaultValues()
    End Sub

    ''' <summary>
    ''' Fields and properties are both written here. Running it again at any time returns the page
    ''' to the same known state, which is why both the constructor and ResetSettings share it.
    ''' </summary>
    Private Sub SetDefaultValues()
        ' Path.Combine only joins the two parts, giving
        ' "%MultiLangRoot%\Templates\Unmanaged\MlString.cpp". The %MultiLangRoot% token stays in
        ' the stored string exactly as written.
        mUnmanaged_MlString_cpp = IO.Path.Combine("%MultiLangRoot%", "Templates\Unmanaged\MlString.cpp")
        mUnmanaged_MlString_h = IO.Path.Combine("%MultiLangRoot%", "Templates\Unmanaged\MlString.h")
        mUnmanaged_SatelliteDll_prj = IO.Path.Combine("%MultiLangRoot%", "Templates\MfcSatelliteDll\Satellite.vcxproj")
        mUnmanaged_SelectTemplate_cpp = IO.Path.Combine("%MultiLangRoot%", "Templates\Unmanaged\SelectLanguage.cpp")
        mUnmanaged_SelectTemplate_h = IO.Path.Combine("%MultiLangRoot%", "Templates\Unmanaged\SelectLanguage.h")
        mUnmanaged_SelectTemplate_ini = IO.Path.Combine("%MultiLangRoot%", "Templates\Unmanaged\SelectLanguage.ini")
        ' Satellite DLLs are on by default and the all-strings-to-STRINGTABLE option is off,
        ' matching the DefaultValue attributes on the properties below.
        mMfcSatelliteDllDefault = True
        mMfcAllStringsInStringTable = False
        mGenerateMfcSatelliteDllsDefault = True
        ' The toggles are set through their properties rather than their fields. Since the setters
        ' only store the value, the result is the same either way.
        Me.mLocalizedCopyOf_ACCELERATORS = True
        Me.mLocalizedCopyOf_BITMAP = True
        Me.mLocalizedCopyOf_CURSOR = True
        Me.mLocalizedCopyOf_FONT = True
        Me.mLocalizedCopyOf_HTML = True
        Me.mLocalizedCopyOf_ICON = True
        Me.mLocalizedCopyOf_MESSAGETABLE = True
        Me.mLocalizedCopyOf_RT_RIBBON_XML = True
        Me.mLocalizedCopyOf_CODE = True
        Me.mLocalizedCopyOf_TOOLBAR = True
        Me.mLocalizedCopyOf_TYPELIB = True
        Me.mLocalizedCopyOf_FILE = True
        Me.mLocalizedCopyOf_PNG = True
        Me.mLocalizedCopyOf_RCDATA = True
        Me.mLocalizedCopyOf_RT_MANIFEST = True

    End Sub

    ''' <summary>
    ''' The display name and description come from ml_DisplayName and ml_Description, each given a
    ''' number and an English text. The Editor attribute attaches MLFileNameEditor as the grid's
    ''' editor for this string.
    ''' </summary>
    <Category("Unmanaged C++/MFC")>
    <ml_DisplayName(1753, "mlstring.cpp template file")>
    <ml_Description(1754, "This is the template file for the module mlstring.cpp.")>
    <Editor(GetType(MLFileNameEditor), GetType(Drawing.Design.UITypeEditor))>
    Public Property Unmanaged_MlString_cpp As String
        Get
            ' The path is returned as stored, so a default value still contains the
            ' %MultiLangRoot% token.
            Return mUnmanaged_MlString_cpp
        End Get
        Set(Value As String)
            ' Whatever the grid or a caller supplies is stored as is, including an empty string.
            mUnmanaged_MlString_cpp = Value
        End Set
    End Property

    <Category("Unmanaged C++/MFC")>
    <ml_DisplayName(1755, "mlstring.h template file")>
    <ml_Description(1756, "This is the template file for the module mlstring.h.")>
    <Editor(GetType(MLFileNameEditor), GetType(Drawing.Design.UITypeEditor))>
    Public Property Unmanaged_MlString_h As String
        Get
            Return mUnmanaged_MlString_h
        End Get
        Set(Value As String)
            mUnmanaged_MlString_h = Value
        End Set
    End Property

    <Category("Unmanaged C++/MFC")>
    <ml_DisplayName(1764, "Satellite DLL project template file")>
    <ml_Description(1765, "This is the template file for a satellite DLL project.")>
    <Editor(GetType(MLFileNameEditor), GetType(Drawing.Design.UITypeEditor))>
    Public Property Unmanaged_SatelliteDll_prj As String
        Get
            Return mUnmanaged_SatelliteDll_prj
        End Get
        Set(Value As String)
            mUnmanaged_SatelliteDll_prj = Value
        End Set
    End Property

    <Category("Unmanaged C++/MFC")>
    <ml_DisplayName(1757, "Language selection template (.cpp)")>
    <ml_Description(1758, "This is the template file for the language selection dialog (.cpp file).")>
    <Editor(GetType(MLFileNameEditor), GetType(Drawing.Design.UITypeEditor))>
    Public Property Unmanaged_SelectTemplate_cpp As String
        Get
            Return mUnmanaged_SelectTemplate_cpp
        End Get
        Set(Value As String)
            mUnmanaged_SelectTemplate_cpp = Value
        End Set
    End Property

    <Category("Unmanaged C++/MFC")>
    <ml_DisplayName(1759, "Language selection template (.h)")>
    <ml_Description(1760, "This is the template file for the language selection dialog (.h file).")>
    <Editor(GetType(MLFileNameEditor), GetType(Drawing.Design.UITypeEditor))>
    Public Property Unmanaged_SelectTemplate_h As String
        Get
            Return mUnmanaged_SelectTemplate_h
        End Get
        Set(Value As String)
            mUnmanaged_SelectTemplate_h = Value
        End Set
    End Property

    <Category("Unmanaged C++/MFC")>
    <ml_DisplayName(1766, "Language selection resources (.ini)")>
    <ml_Description(1767, "This INI file contains the dialog resource and resource symbols for the language selection dialog.")>
    <Editor(GetType(MLFileNameEditor), GetType(Drawing.Design.UITypeEditor))>
    Public Property Unmanaged_SelectTemplate_ini As String
        Get
            Return mUnmanaged_SelectTemplate_ini
        End Get
        Set(Value As String)
            mUnmanaged_SelectTemplate_ini = Value
        End Set
    End Property

    ''' <summary>
    ''' The "(default)" wording suggests a starting value for new projects, but this code only
    ''' stores and returns the flag.
    ''' </summary>
    <Category("Unmanaged C++/MFC")>
    <ml_DisplayName(1846, "MFC satellite DLLs (default)")>
    <ml_Description(1847, "Default option for MFC satellite DLLs in new projects.")>
    <DefaultValue(True)>
    Public Property MfcSatelliteDllDefault() As Boolean
        Get
            Return mMfcSatelliteDllDefault
        End Get
        Set(value As Boolean)
            mMfcSatelliteDllDefault = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike its neighbours, this property uses the plain DisplayName and Description attributes
    ''' instead of the numbered ml_ versions.
    ''' </summary>
    <Category("Unmanaged C++/MFC")>
    <DisplayName("Generate MFC satellite DLLs automatically (default)")>
    <Description("Default value for the option to generate for MFC satellite DLLs automatically.")>
    <DefaultValue(True)>
    Public Property GenerateMfcSatelliteDllsDefault() As Boolean
        Get
            Return mGenerateMfcSatelliteDllsDefault
        End Get
        Set(value As Boolean)
            mGenerateMfcSatelliteDllsDefault = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False here and in SetDefaultValues.
    ''' </summary>
    <Category("Unmanaged C++/MFC")>
    <ml_DisplayName(1848, "Save all to STRINGTABLE")>
    <ml_Description(1849, "Save all strings to the STRINGTABLE in the .rc file.")>
    <DefaultValue(False)>
    Public Property MfcAllStringsInStringTable() As Boolean
        Get
            Return mMfcAllStringsInStringTable
        End Get
        Set(value As Boolean)
            mMfcAllStringsInStringTable = value
        End Set
    End Property

    ''' <summary>
    ''' The base OnApply runs first and Apply is raised afterwards, so subscribers read the page
    ''' after the base class has handled the apply. Apply is raised on every call, whatever
    ''' e.ApplyBehavior is.
    ''' </summary>
    Protected Overrides Sub OnApply(ByVal e As DialogPage.PageApplyEventArgs)
        MyBase.OnApply(e)
        RaiseEvent Apply()
    End Sub

    ''' <summary>
    ''' The event carries no arguments, so handlers read the current values straight from this
    ''' page's properties.
    ''' </summary>
    Public Event Apply()

End Class
