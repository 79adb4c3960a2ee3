' Loads .NET metadata for a Visual Studio project's referenced assemblies and its own build output
' through MetaDataUtilCLR, and answers XAML questions: which CLR type an element name with a
' namespace prefix denotes, what its content property is, and what a property's kind is. The
' constructor builds per-xmlns tables keyed by simple type name. Store apps get two fixed xmlns
' keys filled from hard-coded CLR namespace lists. Other projects get keys from the
' XmlnsDefinition attributes found in the references. While a XAML document is parsed,
' CreatePrefixClrMap must run first, then each xmlns declaration is bound to a prefix with
' CopyFromXmlClrMapToPrefixClrMap or AddToPrefixClrMap. GetTypeFullNameForPrefixAndTypeName
' resolves names and caches each TypeDef by full name, and DefaultPropertyName and PropertyInfo
' only know types that were resolved this way first.
Imports EnvDTE
Imports VSLangProj
Imports Wintellect.PowerCollections
Imports MultiLangBase.ExtensionMethodsBase

Public Class clsMetaData
    Implements IDisposable
    ''' <summary>
    ''' Opens every metadata scope, both for references and for the project output.
    ''' </summary>
    Private mMetaDataUtil As MetaDataUtilCLR.MetaData = Nothing

    ''' <summary>
    ''' Keyed by Scope.Name. AddToPrefixClrMap looks assemblies up by name here, and base classes
    ''' from other assemblies are resolved by AssemblyRef.Name here.
    ''' </summary>
    Private mMetaDataScopes As New OrderedDictionary(Of String, MetaDataUtilCLR.MetaDataScope)
    ''' <summary>
    ''' One xmlns can map to several CLR namespaces, each paired with the scope whose
    ''' XmlnsDefinition attribute declared it.
    ''' </summary>
    Private mXmlClrMap2 As MultiDictionary(Of String, clsClrNamespace2)
    ''' <summary>
    ''' Metadata of the project's own .exe or .dll. It stays Nothing when that file cannot be
    ''' located or opened, and it is disposed separately because it is not in mMetaDataScopes.
    ''' </summary>
    Private mProjectScope As MetaDataUtilCLR.MetaDataScope
    ''' <summary>
    ''' Lookup table from ClrNamespace.ClrTypename -> MetaDataUtilCLR.TypeDef
    ''' </summary>
    Private mTypeCache As Dictionary(Of String, MetaDataUtilCLR.TypeDef)
    ''' <summary>
    ''' Lookup table from Xmlns -> ClrTypename -> MetaDataUtilCLR.TypeDef
    ''' </summary>
    Private mXmlTypeLookup As OrderedDictionary(Of String, OrderedDictionary(Of String, MetaDataUtilCLR.TypeDef))
    ' Specify a [key namespace prefix] -> [typelookup] dictionary
    Private mPrefixTypeLookup As OrderedDictionary(Of String, OrderedDictionary(Of String, MetaDataUtilCLR.TypeDef))


    ' -----------------------------------
    ' These are the OOTB Windows Store App namespaces which we MUST honor when
    ' creating for a Windows Store App. We don't want automatically to default
    ' to the project namespace because we can then break the code, as
    ' the type may not exist in that namespace.
    ' -----------------------------------
    Private WindowsStoreNamespacesDefault As String() = { _
    "Windows.ApplicationModel", _
    "Windows.ApplicationModel.Activation", _
    "Windows.ApplicationModel.Appointments", _
    "Windows.ApplicationModel.Appointments.AppointmentsProvider", _
    "Windows.ApplicationModel.Background", _
    "Windows.ApplicationModel.Calls", _
    "Windows.ApplicationModel.Contacts", _
    "Windows.ApplicationModel.Contacts.Provider", _
    "Windows.ApplicationModel.Core", _
    "Windows.ApplicationModel.DataTransfer", _
    "Windows.ApplicationModel.DataTransfer.ShareTarget", _
    "Windows.ApplicationModel.Resources", _
    "Windows.ApplicationModel.Resources.Core", _
    "Windows.ApplicationModel.Resources.Management", _
    "Windows.ApplicationModel.Search", _
    "Windows.ApplicationModel.Search.Core", _
    "Windows.ApplicationModel.Store", _
    "Windows.Data.Html", _
    "Windows.Data.Json", _
    "Windows.Data.Pdf", _
    "Windows.Data.Text", _
    "Windows.Data.Xml.Dom", _
    "Windows.Data.Xml.Xsl", _
    "Windows.Foundation", _
    "Windows.Foundation.Collections", _
    "Windows.Foundation.Diagnostics", _
    "Windows.Foundation.Metadata", _
    "Windows.Globalization", _
    "Windows.Globalization.Collation", _
    "Windows.Globalization.DateTimeFormatting", _
    "Windows.Globalization.Fonts", _
    "Windows.Globalization.NumberFormatting", _
    "Windows.Graphics.Display", _
    "Windows.Graphics.Imaging", _
    "Windows.Graphics.Printing", _
    "Windows.Graphics.Printing.OptionDetails", _
    "Windows.Management.Core", _
    "Windows.Management.Deployment", _
    "Windows.Management.Workplace", _
    "Windows.Media", _
    "Windows.Media.Capture", _
    "Windows.Media.ContentRestrictions", _
    "Windows.Media.Core", _
    "Windows.Media.Devices", _
    "Windows.Media.Effects", _
    "Windows.Media.MediaProperties", _
    "Windows.Media.Playlists", _
    "Windows.Media.PlayTo", _
    "Windows.Media.Protection", _
    "Windows.Media.Render", _
    "Windows.Media.SpeechSynthesis", _
    "Windows.Media.Transcoding", _
    "Windows.Networking", _
    "Windows.Networking.BackgroundTransfer", _
    "Windows.Networking.Connectivity", _
    "Windows.Networking.NetworkOperators", _
    "Windows.Networking.Proximity", _
    "Windows.Networking.PushNotifications", _
    "Windows.Networking.Sockets", _
    "Windows.Networking.Vpn", _
    "Windows.Security.Authentication.OnlineId", _
    "Windows.Security.Authentication.Web", _
    "Windows.Security.Credentials", _
    "Windows.Security.Credentials.UI", _
    "Windows.Security.Cryptography", _
    "Windows.Security.Cryptography.Certificates", _
    "Windows.Security.Cryptography.Core", _
    "Windows.Security.Cryptography.DataProtection", _
    "Windows.Security.EnterpriseData", _
    "Windows.Security.ExchangeActiveSyncProvisioning", _
    "Windows.Storage", _
    "Windows.Storage.AccessCache", _
    "Windows.Storage.BulkAccess", _
    "Windows.Storage.Compression", _
    "Windows.Storage.FileProperties", _
    "Windows.Storage.Pickers", _
    "Windows.Storage.Pickers.Provider", _
    "Windows.Storage.Provider", _
    "Windows.Storage.Search", _
    "Windows.Storage.Streams", _
    "Windows.System", _
    "Windows.System.Display", _
    "Windows.System.Profile", _
    "Windows.System.Profile.SystemManufacturers", _
    "Windows.System.RemoteDesktop", _
    "Windows.System.Threading", _
    "Windows.System.Threading.Core", _
    "Windows.System.UserProfile", _
    "Windows.UI", _
    "Windows.UI.ApplicationSettings", _
    "Windows.UI.Core", _
    "Windows.UI.Core.AnimationMetrics", _
    "Windows.UI.Input", _
    "Windows.UI.Input.Inking", _
    "Windows.UI.Notifications", _
    "Windows.UI.Popups", _
    "Windows.UI.StartScreen", _
    "Windows.UI.Text", _
    "Windows.UI.ViewManagement", _
    "Windows.UI.Xaml", _
    "Windows.UI.Xaml.Automation", _
    "Windows.UI.Xaml.Automation.Peers", _
    "Windows.UI.Xaml.Automation.Provider", _
    "Windows.UI.Xaml.Automation.Text", _
    "Windows.UI.Xaml.Controls", _
    "Windows.UI.Xaml.Controls.Primitives", _
    "Windows.UI.Xaml.Data", _
    "Windows.UI.Xaml.Documents", _
    "Windows.UI.Xaml.Hosting", _
    "Windows.UI.Xaml.Input", _
    "Windows.UI.Xaml.Interop", _
    "Windows.UI.Xaml.Markup", _
    "Windows.UI.Xaml.Media", _
    "Windows.UI.Xaml.Media.Animation", _
    "Windows.UI.Xaml.Media.Imaging", _
    "Windows.UI.Xaml.Media.Media3D", _
    "Windows.UI.Xaml.Navigation", _
    "Windows.UI.Xaml.Printing", _
    "Windows.UI.Xaml.Resources", _
    "Windows.UI.Xaml.Shapes", _
    "Windows.Web", _
    "Windows.Web.AtomPub", _
    "Windows.Web.Http", _
    "Windows.Web.Http.Filters", _
    "Windows.Web.Http.Headers", _
    "Windows.Web.Syndication"}

    ''' <summary>
    ''' CLR namespaces whose types are filed under the XAML language xmlns (winfx/2006/xaml) for
    ''' Store apps, while WindowsStoreNamespacesDefault feeds the presentation xmlns.
    ''' </summary>
    Private WindowsStoreNamespacesX As String() = { _
    "System.Collections.Concurrent", _
    "System.Collections", _
    "System.ComponentModel.Annotations", _
 "System.ComponentModel.DataAnnotations", _
 "System.ComponentModel", _
 "System.ComponentModel.EventBasedAsync", _
 "System.Core", _
 "System.Diagnostics.Contracts", _
 "System.Diagnostics.Debug", _
 "System.Diagnostics.Tools", _
 "System.Diagnostics.Tracing", _
 "System", _
 "System.Dynamic.Runtime", _
 "System.Globalization", _
 "System.IO.Compression", _
 "System.IO", _
 "System.Linq", _
 "System.Linq.Expressions", _
 "System.Linq.Parallel", _
 "System.Linq.Queryable", _
 "System.Net", _
 "System.Net.Http", _
 "System.Net.Http.Rtc", _
 "System.Net.NetworkInformation", _
 "System.Net.Primitives", _
 "System.Net.Requests", _
 "System.Numerics", _
 "System.ObjectModel", _
 "System.Reflection.Context", _
  "System.Reflection", _
  "System.Reflection.Extensions", _
 "System.Reflection.Primitives", _
 "System.Resources.ResourceManager", _
 "System.Runtime", _
 "System.Runtime.Extensions", _
 "System.Runtime.InteropServices", _
 "System.Runtime.InteropServices.WindowsRuntime", _
 "System.Runtime.Numerics", _
 "System.Runtime.Serialization", _
 "System.Runtime.Serialization.Json", _
 "System.Runtime.Serialization.Primitives", _
 "System.Runtime.Serialization.Xml", _
 "System.Runtime.WindowsRuntime", _
 "System.Runtime.WindowsRuntime.UI.Xaml", _
 "System.Security.Principal", _
 "System.ServiceModel", _
 "System.ServiceModel.Duplex", _
 "System.ServiceModel.Http", _
 "System.ServiceModel.NetTcp", _
 "System.ServiceModel.Primitives", _
 "System.ServiceModel.Security", _
 "System.ServiceModel.Web", _
 "System.Text.Encoding", _
 "System.Text.Encoding.Extensions", _
 "System.Text.RegularExpressions", _
 "System.Threading", _
 "System.Threading.Tasks", _
 "System.Threading.Tasks.Parallel", _
 "System.Threading.Timer", _
 "System.Windows", _
 "System.Xml", _
 "System.Xml.Linq", _
 "System.Xml.ReaderWriter", _
 "System.Xml.Serialization", _
 "System.Xml.XDocument", _
 "System.Xml.XmlSerializer"}


    ''' <summary>
    ''' The constructor runs in three stages: open the scope of each reference, build
    ''' mXmlTypeLookup, then open the project output. Each stage logs failures and goes on, so
    ''' construction completes even with nothing loaded.
    ''' </summary>
    Public Sub New(ByVal Prj As Project, ByVal IsWindowsStoreApp As Boolean)
        mMetaDataUtil = New MetaDataUtilCLR.MetaData
        mMetaDataScopes = New OrderedDictionary(Of String, MetaDataUtilCLR.MetaDataScope)
        mXmlClrMap2 = New MultiDictionary(Of String, clsClrNamespace2)(False)
        mTypeCache = New Dictionary(Of String, MetaDataUtilCLR.TypeDef)
        ' Projects that are not VSLangProj projects give Nothing here, so no references are read,
        ' although the lookup and project scope stages still run.
        Dim VsPrj As VSLangProj.VSProject = TryCast(Prj.Object, VSLangProj.VSProject)
        If VsPrj IsNot Nothing Then
            ' -----------------------------------
            ' Read all referenced .NET DLLs
            ' -----------------------------------
            For Each ref As VSLangProj.Reference In VsPrj.References
                ' References without a path, or whose file is missing, are skipped without
                ' logging.
                If Not String.IsNullOrEmpty(ref.Path) Then
                    If System.IO.File.Exists(ref.Path) Then
                        ' Any exception for one reference is logged by the outer Catch and the
                        ' loop moves to the next reference, so one unreadable assembly does not
                        ' stop the rest.
                        Try
                            Log(String.Format("XAML meta data: Reading {0}", ref.Path))
                            Dim Scope As MetaDataUtilCLR.MetaDataScope = mMetaDataUtil.OpenScope(ref.Path)
                            Log(String.Format("XAML meta data: Done"))
                            Try
                                ' Add throws on a second scope with the same name. The new scope
                                ' is then disposed and the exception rethrown to the outer Catch,
                                ' so the first assembly of that name is kept and the duplicate's
                                ' xmlns attributes are not recorded.
                                mMetaDataScopes.Add(Scope.Name, Scope)
                            Catch
                                Scope.Dispose()
                                Throw
                            End Try

                            ' -----------------
                            ' Save all meta data for multiple xmlns attributes.
                            ' xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation"
                            ' -----------------
                            For Each xRef As MetaDataUtilCLR.XmlnsAttribute In Scope.XmlnsAttributes
                                Dim r As Object = xRef
                                ' Each attribute keeps its own scope, so the later type search
                                ' only looks inside the assembly that declared the mapping.
                                Dim c As New clsClrNamespace2(xRef.ClrNamespace, Scope)
                                mXmlClrMap2.Add(xRef.XmlNamespace, c)
                                Log(String.Format("XAML meta data: XmlnsDefinitionAttribute {0} {1}", r.XmlNamespace, r.ClrNamespace))
                            Next
                        Catch ex As Exception
                            Log(String.Format("XAML meta data: Exception"))
                            Log(ex.GetType.ToString)
                            Log(ex.Message)
                            Log(ex.StackTrace)
                        End Try
                    End If
                End If
            Next
        End If

        ' -----------------------------------
        ' Map from TypeDefs to XMLNS
        ' -----------------------------------
        If IsWindowsStoreApp Then
            Log("Creating type lookup")

            ' --------------------------------------------------------
            ' Create default Windows Store App XMLNS namespace definitions
            ' --------------------------------------------------------
            mXmlTypeLookup = New OrderedDictionary(Of String, OrderedDictionary(Of String, MetaDataUtilCLR.TypeDef))
            ' The namespace arrays are wrapped in sets for the Contains tests in the loop below.
            Dim LookupClrNamespaces As New OrderedSet(Of String)(WindowsStoreNamespacesDefault)
            Dim LookupClrNamespacesX As New OrderedSet(Of String)(WindowsStoreNamespacesX)

            Dim Lookup As New OrderedDictionary(Of String, MetaDataUtilCLR.TypeDef)
            Dim LookupX As New OrderedDictionary(Of String, MetaDataUtilCLR.TypeDef)
            ' In this branch only these two xmlns keys exist; the XmlnsDefinition data gathered
            ' above is not used.
            mXmlTypeLookup.Add("http://schemas.microsoft.com/winfx/2006/xaml/presentation", Lookup)
            mXmlTypeLookup.Add("http://schemas.microsoft.com/winfx/2006/xaml", LookupX)
            ' Scopes are visited in reference order, and the keys are simple names without
            ' namespace. If two listed namespaces each contain a type of the same name, the first
            ' one seen is kept and the later one is logged as a duplicate.
            For Each item As MetaDataUtilCLR.MetaDataScope In mMetaDataScopes.Values
                For Each itemT As MetaDataUtilCLR.TypeDef In item.TypeDefs.Values
                    Dim Name As String = itemT.Name
                    Dim [Namespace] As String = itemT.Namespace
                    If Name = "Panel" Then
                        Log("Namespace {0}.{1}", [Namespace], Name)
                    End If
                    ' Names are used as stored here, so a generic type keeps its metadata name
                    ' with the backtick suffix, unlike the other branch.
                    If LookupClrNamespaces.Contains([Namespace]) Then
                        If Lookup.ContainsKey(Name) Then
                            Log("Duplicate key {0}", Name)
                        Else
                            Lookup.Add(Name, itemT)
                        End If
                    End If
                    If LookupClrNamespacesX.Contains([Namespace]) Then
                        If LookupX.ContainsKey(Name) Then
                            Log("Duplicate key {0}", Name)
                        Else
                            LookupX.Add(Name, itemT)
                        End If
                    End If
                Next
            Next
        Else
            Log("Creating type lookup")
            mXmlTypeLookup = New OrderedDictionary(Of String, OrderedDictionary(Of String, MetaDataUtilCLR.TypeDef))
            ' All CLR namespaces mapped to one xmlns are merged into a single table for that
            ' xmlns.
            For Each Xmln As String In mXmlClrMap2.Keys
                Dim typeLookup0 As New OrderedDictionary(Of String, MetaDataUtilCLR.TypeDef)
                mXmlTypeLookup.Add(Xmln, typeLookup0)
                For Each xN As clsClrNamespace2 In mXmlClrMap2(Xmln)
                    For Each typeDef As MetaDataUtilCLR.TypeDef In xN.Scope.TypeDefs.Values
                        ' Exact string match, so types in child namespaces are not included.
                        If typeDef.Namespace = xN.Name_Space Then
                            Dim key = typeDef.Name
                            ' Strips generic arity so XAML can use the plain name:
                            ' "ObservableCollection`1" has the backtick at index 20 and becomes
                            ' the key "ObservableCollection".
                            Dim i = key.IndexOf("`"c)
                            If i >= 0 Then
                                key = key.Substring(0, i)
                            End If
                            ' On a name clash within the same xmlns, the first type added wins.
                            If typeLookup0.ContainsKey(key) Then
                                Log("Duplicate key {0}", key)
                            Else
                                typeLookup0.Add(key, typeDef)
                            End If
                        End If
                    Next
                Next
            Next
            Log("Creating type lookup done")
        End If

        ' -----------------------------------
        ' Get name of output file and open META data
        ' -----------------------------------
        Dim f As String = Nothing
        ' Any failure while reading properties, casting or opening the file lands in the Catch and
        ' leaves mProjectScope Nothing. Later clr-namespace mappings without an assembly then
        ' register empty tables.
        Try
            Dim outputPath As String = CStr(Prj.ConfigurationManager.ActiveConfiguration.Properties.Item("OutputPath").Value)
            ' OutputPath is combined with the project's FullPath: "C:\Proj\" with "bin\Debug\"
            ' gives "C:\Proj\bin\Debug\". If OutputPath is absolute, Path.Combine returns it
            ' unchanged.
            Dim fullOutputPath As String = IO.Path.Combine(
                CStr(Prj.Properties.Item("FullPath").Value), outputPath)
            Dim assemblyName As String = Prj.Properties.Item("AssemblyName").Value.ToString
            Dim outputType As prjOutputType = CType(Prj.Properties.Item("OutputType").Value, prjOutputType)
            ' Exe and WinExe outputs get ".exe", and every other output type gets ".dll". For
            ' example, AssemblyName "App" with WinExe gives "...\bin\Debug\App.exe".
            If outputType = prjOutputType.prjOutputTypeWinExe OrElse _
                outputType = prjOutputType.prjOutputTypeExe Then
                f = IO.Path.Combine(fullOutputPath, assemblyName & ".exe")
            Else
                f = IO.Path.Combine(fullOutputPath, assemblyName & ".dll")
            End If
            mProjectScope = mMetaDataUtil.OpenScope(f)
        Catch
            Log(String.Format("XAML: Failed to read meta data from file {0}", f))
            mProjectScope = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Create prefix to class map. We do not know the Prefix, so wait for the XAML stream to parse the xmlns definitions
    ''' </summary>
    Sub CreatePrefixClrMap()
        ' mPrefixTypeLookup is Nothing until this runs, so the other prefix methods need it first.
        ' Calling it again drops every prefix bound so far.
        mPrefixTypeLookup = New OrderedDictionary(Of String, OrderedDictionary(Of String, MetaDataUtilCLR.TypeDef))
    End Sub

    ''' <summary>
    ''' Copy type information
    ''' </summary>
    Sub CopyFromXmlClrMapToPrefixClrMap(ByVal Prefix As String, ByVal XmlNamespace As String,
        ByVal IsWindowsStoreApp As Boolean)
        ' ----------------------------------------------------
        ' We can map directly from the XMLNS references when using a Windows Store App.
        ' With .NET projects, there is too much inheritance, so we have to use the
        ' clrNamespace definition instead.
        ' ----------------------------------------------------
        Log(String.Format("XAML meta data: Prefix: {0} XMLNamespace: {1}", If(Prefix.HasContent, Prefix, "<empty>"), XmlNamespace))
        ' The first binding of a prefix wins, and a later declaration of the same prefix is
        ' ignored.
        If mPrefixTypeLookup.ContainsKey(Prefix) Then
            Log(String.Format("Prefix {0} already defined", If(Prefix.HasContent, Prefix, "<empty>")))
            Exit Sub
        End If
        ' For an xmlns without a table, no entry is made, so PrefixClrMapContainsKey returns False
        ' for the prefix and names under it resolve to "".
        If mXmlTypeLookup.ContainsKey(XmlNamespace) Then
            Dim Lookup As OrderedDictionary(Of String, MetaDataUtilCLR.TypeDef) = mXmlTypeLookup(XmlNamespace)
            ' The prefix points to the same table object stored in mXmlTypeLookup, so several
            ' prefixes for one xmlns share one table.
            mPrefixTypeLookup.Add(Prefix, Lookup)
        End If
    End Sub

    ''' <summary>
    ''' Add to prefix to class map
    ''' </summary>
    Sub AddToPrefixClrMap(ByVal Prefix As String, ByVal ClrNamespace As String, ByVal Scope As MetaDataUtilCLR.MetaDataScope)
        If Scope IsNot Nothing Then
            Log(String.Format("XAML: clr-namespace: Prefix: {0} Namespace: {1} Scope.Name: {2}", Prefix, ClrNamespace, Scope.Name))
            Dim Lookup As New OrderedDictionary(Of String, MetaDataUtilCLR.TypeDef)
            ' The first mapping of a prefix wins, as in CopyFromXmlClrMapToPrefixClrMap.
            If mPrefixTypeLookup.ContainsKey(Prefix) Then
                Log(String.Format("Prefix {0} already defined", Prefix))
                Exit Sub
            End If
            ' The table is registered while still empty and filled by the loop below through the
            ' same reference.
            mPrefixTypeLookup.Add(Prefix, Lookup)
            For Each typeDef As MetaDataUtilCLR.TypeDef In Scope.TypeDefs.Values
                ' Only types whose namespace equals ClrNamespace exactly are taken, with the same
                ' backtick stripping as the constructor.
                If typeDef.Namespace = ClrNamespace Then
                    Dim key = typeDef.Name
                    Dim intIndexOfBacktick As Integer = key.IndexOf("`"c)
                    If intIndexOfBacktick >= 0 Then
                        key = key.Substring(0, intIndexOfBacktick)
                    End If
                    If Lookup.ContainsKey(key) Then
                        Log("Duplicate key {0}", key)
                    Else
                        Lookup.Add(key, typeDef)
                    End If
                End If
            Next
        Else
            Log(String.Format("XAML: clr-namespace: Prefix: {0} Namespace: {1} Scope not loaded", Prefix, ClrNamespace))
            ' With no scope, the prefix is still registered with an empty table, so it counts as
            ' known while every name under it resolves to "".
            If Not mPrefixTypeLookup.ContainsKey(Prefix) Then
                Dim Lookup As New OrderedDictionary(Of String, MetaDataUtilCLR.TypeDef)
                mPrefixTypeLookup.Add(Prefix, Lookup)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Add to prefix to class map
    ''' </summary>
    Sub AddToPrefixClrMap(ByVal Prefix As String, ByVal ClrNamespace As String, ByVal AssemblyName As String)
        ' The name must match a Scope.Name key. For an assembly that was never loaded, nothing is
        ' registered, unlike the Nothing-scope case, which adds an empty table.
        If mMetaDataScopes.ContainsKey(AssemblyName) Then
            Dim Scope As MetaDataUtilCLR.MetaDataScope = mMetaDataScopes(AssemblyName)
            AddToPrefixClrMap(Prefix, ClrNamespace, Scope)
        Else
            Log(String.Format("XAML: clr-namespace: ASSEMBLY NOT LOADED: Prefix: {0} Namespace: {1} Assembly: {2}", Prefix, ClrNamespace, AssemblyName))
        End If
    End Sub

    ''' <summary>
    ''' Add to prefix to class map
    ''' </summary>
    Sub AddToPrefixClrMap(ByVal Prefix As String, ByVal ClrNamespace As String)
        ' Used for clr-namespace declarations without an assembly part, which refer to the
        ' project's own output.
        AddToPrefixClrMap(Prefix, ClrNamespace, mProjectScope)
    End Sub

    ''' <summary>
    ''' Test whether prefix exists in the prefix to class map
    ''' </summary>
    Function PrefixClrMapContainsKey(ByVal Prefix As String) As Boolean
        Return mPrefixTypeLookup.ContainsKey(Prefix)
    End Function

    ''' <summary>
    ''' Returns "Namespace.Name" for the type bound to the prefix, or "" when the prefix or name is
    ''' unknown. A successful call also puts the TypeDef into mTypeCache.
    ''' </summary>
    Function GetTypeFullNameForPrefixAndTypeName(ByVal NameSpacePrefix As String, ByVal LocalName As String) As String
        Log("GetTypeFullNameForPrefixAndTypeName {0}.{1}", NameSpacePrefix, LocalName)
        Dim tDef As MetaDataUtilCLR.TypeDef = Nothing
        If mPrefixTypeLookup.ContainsKey(NameSpacePrefix) Then
            Dim Lookup As OrderedDictionary(Of String, MetaDataUtilCLR.TypeDef) = mPrefixTypeLookup(NameSpacePrefix)
            ' LocalName is matched against the keys, which for non-Store tables have the generic
            ' arity removed.
            If Lookup.ContainsKey(LocalName) Then
                tDef = Lookup(LocalName)
            End If
        End If
        Log("GetTypeFullNameForPrefixAndTypeName() Done")
        If tDef IsNot Nothing Then
            ' Built from the metadata name, so a generic keeps its suffix:
            ' "System.Collections.ObjectModel" and "ObservableCollection`1" give
            ' "System.Collections.ObjectModel.ObservableCollection`1".
            Dim TypeName As String = String.Concat(tDef.Namespace, ".", tDef.Name)
            ' This cache entry is the only way DefaultPropertyName and PropertyInfo find a type,
            ' so they must be called with a name returned here.
            If Not mTypeCache.ContainsKey(TypeName) Then
                mTypeCache.Add(TypeName, tDef)
            End If
            Return TypeName
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Get the default Clr Namespace for a given namespace prefix.
    ''' </summary>
    Function GetFirstClrNamespace(ByVal NameSpacePrefix As String) As String
        Dim RetVal As String = ""
        If mPrefixTypeLookup.ContainsKey(NameSpacePrefix) Then
            ' Takes the namespace of the first type in insertion order. For an xmlns table merged
            ' from several CLR namespaces, that is whichever namespace was added first; for an
            ' empty table the result is "".
            If mPrefixTypeLookup(NameSpacePrefix).Count > 0 Then
                RetVal = mPrefixTypeLookup(NameSpacePrefix).First.Value.Namespace
            End If
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Get a Type's default property name
    ''' </summary>
    Function DefaultPropertyName(ByVal TypeFullName As String) As String
        ' Returned when the type is not in mTypeCache, or when no class in its base chain declares
        ' a content property.
        Dim PropertyName As String = "Content"
        If mTypeCache.ContainsKey(TypeFullName) Then
            Dim tDef As MetaDataUtilCLR.TypeDef = mTypeCache(TypeFullName)
            Dim PN As String ' temp property name used as there can be inheritance
            ' Walks from the type up through its base classes until one of them declares a content
            ' property.
            Do
                PN = tDef.ContentProperty
                If PN.HasContent Then
                    PropertyName = PN
                    Exit Do
                End If
                ' Parent is set when the base class lies in the same scope; otherwise
                ' ExternalParent gives the base class name and the assembly that holds it.
                Dim ptDef As MetaDataUtilCLR.TypeDef = tDef.Parent
                If ptDef Is Nothing Then
                    Dim pClass As String = Nothing
                    Dim pAssembly As MetaDataUtilCLR.AssemblyRef = Nothing
                    tDef.ExternalParent(pClass, pAssembly)
                    If pClass.HasContent And pAssembly IsNot Nothing Then
                        Dim n As String = pAssembly.Name
                        If mMetaDataScopes.ContainsKey(n) Then
                            ' The base class can only be found if its assembly was loaded as a
                            ' reference, and the lookup is by name within that scope.
                            ptDef = mMetaDataScopes.Item(n).TypeDefs.GetByName(pClass)
                            If ptDef IsNot Nothing Then
                                ' Storing the resolved base on the TypeDef lets later walks, here
                                ' and in PropertyInfo, skip the lookup.
                                tDef.Parent = ptDef
                            End If
                        End If
                    End If
                    ' The walk ends at a base class whose assembly is not loaded, and the
                    ' "Content" default is then kept.
                    If ptDef Is Nothing Then
                        Exit Do
                    End If
                End If
                tDef = ptDef
            Loop Until PN.HasContent()
        End If
        Return PropertyName
    End Function

    Sub PropertyInfo(ByVal TypeFullName As String, ByVal PropertyName As String,
                     ByRef Exists As Boolean, ByRef IsString As Boolean, ByRef IsObject As Boolean,
                     ByRef IsInlineCollection As Boolean)
        ' All outputs are reset first, so a type that is not cached or a property that is not
        ' found yields all False.
        Exists = False
        IsString = False
        IsObject = False
        IsInlineCollection = False
        If mTypeCache.ContainsKey(TypeFullName) Then
            Dim tDef As MetaDataUtilCLR.TypeDef = mTypeCache.Item(TypeFullName)
            Dim pDef As MetaDataUtilCLR.PropertyDef = tDef.GetProperty(PropertyName)
            ' ----------------------------------------------------
            ' Check whether property is defined in base class(es).
            ' ----------------------------------------------------
            Do While pDef Is Nothing
                Dim ptDef As MetaDataUtilCLR.TypeDef = tDef.Parent
                If ptDef Is Nothing Then
                    Dim pClass As String = Nothing
                    Dim pAssembly As MetaDataUtilCLR.AssemblyRef = Nothing
                    tDef.ExternalParent(pClass, pAssembly)
                    If pClass.HasContent AndAlso pAssembly IsNot Nothing Then
                        Dim n As String = pAssembly.Name
                        If mMetaDataScopes.ContainsKey(n) Then
                            ptDef = mMetaDataScopes.Item(n).TypeDefs.GetByName(pClass)
                            If ptDef IsNot Nothing Then
                                tDef.Parent = ptDef
                            End If
                        End If
                    End If
                End If
                ' An unresolvable base ends the search with pDef still Nothing, leaving Exists
                ' False.
                If ptDef Is Nothing Then
                    Exit Do
                End If
                tDef = ptDef
                pDef = tDef.GetProperty(PropertyName)
            Loop
            ' ----------------------------------------------------
            If pDef IsNot Nothing Then
                Exists = True
                IsString = pDef.IsString
                IsObject = pDef.IsObject
                IsInlineCollection = pDef.IsInlineCollection
            End If
        End If
    End Sub

    Private mDisposed As Boolean = False
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' mDisposed makes repeated calls do nothing.
        If Not mDisposed Then
            If disposing Then
                ' All managed resources
                If mMetaDataScopes IsNot Nothing Then
                    For Each ms As MetaDataUtilCLR.MetaDataScope In mMetaDataScopes.Values
                        ms.Dispose()
                    Next
                    mMetaDataScopes.Clear()
                    mMetaDataScopes = Nothing
                End If
                ' The project scope is not in mMetaDataScopes, so it is disposed on its own.
                If mProjectScope IsNot Nothing Then
                    mProjectScope.Dispose()
                    mProjectScope = Nothing
                End If
                If mXmlClrMap2 IsNot Nothing Then
                    mXmlClrMap2.Clear()
                    mXmlClrMap2 = Nothing
                End If
                If mTypeCache IsNot Nothing Then
                    mTypeCache.Clear()
                    mTypeCache = Nothing
                End If
                If mXmlTypeLookup IsNot Nothing Then
                    mXmlTypeLookup.Clear()
                    mXmlTypeLookup = Nothing
                End If
                If mPrefixTypeLookup IsNot Nothing Then
                    mPrefixTypeLookup.Clear()
                    mPrefixTypeLookup = Nothing
                End If
            End If
            mDisposed = True
        End If
    End Sub
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Dispose of managed resources.
        Dispose(True)
        ' This object will be cleaned up by the Dispose method.
        ' Therefore, you should call GC.SupressFinalize to
        ' take this object off the finalization queue
        ' and prevent finalization code for this object
        ' from executing a second time.
        GC.SuppressFinalize(Me)
    End Sub

End Class
