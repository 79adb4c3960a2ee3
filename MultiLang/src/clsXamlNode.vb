' Records one localizable property found while scanning XAML: its name, position, resource link
' and localization method. It also syncs that property with the project database and the
' translation store. Every Add method first runs AddTextNodeBase_Ex, which sets naming, sort key
' and position. Each wrapper then sets selection, visibility, node type and string ID, depending
' on whether a scan resource, a named resource, a detected string ID or nothing was found. The
' async methods must be awaited before StringId or OriginalText are read.
Imports System.Threading.Tasks
Imports MultiLangBase
Imports MultiLangDteUtil
Imports MultiLangProjectDatabase
Imports Wintellect.PowerCollections
Imports XmlTextWriterVB
Imports MultiLangUtil
Imports System.Xml
Imports Microsoft.VisualStudio.Shell.Interop

Friend Class clsXamlNode
    Inherits clsControlsNodeBase

    ''' <summary>
    ''' LineNumber and LinePosition stay -1 unless a call supplies LineInfo whose HasLineInfo is
    ''' true.
    ''' </summary>
    Public Property LineNumber As Integer = -1
    Public Property LinePosition As Integer = -1
    ''' <summary>
    ''' AddTextNodeBase_Ex always overwrites this with OuterLength, so -1 means no Add method has
    ''' run yet.
    ''' </summary>
    Public Property Length As Integer = -1 'don't take over from IXmlLineInfo as LinePosition+Length would result in problematic length for multi-line text

    Public Property IsXamlResource As Boolean = False
    Public Property XPath As String = ""
    Public Property Uid As String = Nothing

    Public Property ControlName() As String = Nothing
    Public Property LocalName() As String = Nothing

    ''' <summary>
    ''' Records how the property's text was found to be localized. In this class only Inferred is
    ''' chosen directly (for Windows Store scan resources); other values arrive from callers through
    ''' the Method parameters.
    ''' </summary>
    Public Enum XamlLocalizationMethod
        None = 0
        XStatic = 1
        Binding = 2
        MarkupExtension = 3
        Inferred = 4
    End Enum

    ''' <summary>
    ''' Stays None for nodes made by AddTextNodeBase, AddTextNodeInlineElement or the plain branch
    ''' of AddTextNodeWithTextAsync.
    ''' </summary>
    Public Property LocalizationMethod As XamlLocalizationMethod = XamlLocalizationMethod.None

    Public Sub New(NType As enumNodeType, Project As MultiLangProject.ProjectInfoEx, Name As String, ComponentName As String, FileObject As clsFile)
        MyBase.New(NType, Project, Name, ComponentName, FileObject)
    End Sub

    ''' <summary>
    ''' Adding an object, not tied to control, but backed by a resource (element IDx)
    ''' </summary>
    ''' <param name="NodeTypeName"></param>
    ''' <param name="ControlName"></param>
    ''' <param name="LocalName"></param>
    ''' <param name="PropertyName"></param>        
    ''' <param name="PropertyValue"></param>
    ''' <param name="xp"></param>
    ''' <param name="LineInfo"></param>
    ''' <param name="OuterLength">The complete length of the outer XMLtext</param>
    ''' <param name="IsXamlResource"></param>
    Public Sub AddTextNodeInlineElement(NodeTypeName As String,
            ControlName As String, LocalName As String,
            PropertyName As String, PropertyValue As String,
            xp As String,
            LineInfo As IXmlLineInfo,
            OuterLength As Integer,
            IsXamlResource As Boolean)
        ' The control name doubles as Uid, so in a Windows Store app FullName and ResourceName are
        ' built from the control name.
        Dim Uid = ControlName
        Log("AddTextNodeInlineElement: XAML Object property {0}={1}", PropertyName, PropertyValue)
        ' PropertyName goes into FullName while SimpleName becomes "Text". For example, a store
        ' app with ControlName "hdr" and PropertyName "Content" gives FullName "hdr.Content" and
        ' SimpleName "Text".
        AddTextNodeBase_Ex(NodeTypeName, ControlName, Uid, LocalName, PropertyName, "Text", PropertyValue, xp, LineInfo, OuterLength, IsXamlResource) 'replace only Text on scan                     
        ' These three settings run after the base call, so they override anything the base set.
        StringId = -1 'translation is replaced
        IsHidden = False 'ensure to show it as selected if within a SL scan string ID replacement is selected but no control property yet exist
        NodeType = enumNodeType.ntSimplePropertyDisabled 'disable actually
    End Sub

    Public Sub AddTextNodeBase(NodeTypeName As String,
            ControlName As String, UidName As String,
            LocalName As String,
            PropertyName As String, PropertyValue As String,
            xp As String,
            LineInfo As IXmlLineInfo,
            OuterLength As Integer,
            IsXamlResource As Boolean
            )
        AddTextNodeBase_Ex(NodeTypeName, ControlName, UidName, LocalName, PropertyName, PropertyName, PropertyValue, xp, LineInfo, OuterLength, IsXamlResource)
    End Sub

    ''' <summary>
    ''' Builds all identity fields. PropertyName forms FullName and ResourceName, while
    ''' UsedPropertyName only becomes SimpleName.
    ''' </summary>
    Public Sub AddTextNodeBase_Ex(NodeTypeName As String,
            ControlName As String, UidName As String,
            LocalName As String,
            PropertyName As String, UsedPropertyName As String, PropertyValue As String,
            xp As String,
            LineInfo As IXmlLineInfo,
            OuterLength As Integer,
            IsXamlResource As Boolean
            )
        Log("AddTextNodeBase: XAML Object property {0}={1}", PropertyName, PropertyValue)

        ' Cleared first, so ResourceName stays empty unless the store-app Uid branch sets it.
        ' Non-store nodes and nodes without a Uid keep it empty.
        ResourceName = ""

        ' Naming precedence for store apps is Uid, then ControlName, then LocalName. For example,
        ' Uid "Title1" with property "Text" gives "Title1.Text" even if ControlName is "txt".
        ' Non-store projects ignore the Uid.
        If MLProject.WindowsStoreApp Then
            If UidName.HasContent Then
                FullName = $"{UidName}.{PropertyName}" 'We have to use UID to prevent duplication of same property of the same control
                ResourceName = $"{UidName}.{PropertyName}"
            ElseIf ControlName.HasContent Then
                FullName = $"{ControlName}.{PropertyName}"
            Else
                FullName = $"{LocalName}.{PropertyName}"
            End If
        Else
            If ControlName.HasContent Then
                FullName = ControlName & "." & PropertyName
            Else
                FullName = $"{LocalName}.{PropertyName}"
            End If
        End If

        If LineInfo IsNot Nothing AndAlso LineInfo.HasLineInfo Then
            SortKey = String.Format("L{0:00000}C{1:0000}", LineInfo.LineNumber, LineInfo.LinePosition)
        End If

        SimpleName = UsedPropertyName
        Me.ControlName = ControlName
        Me.Uid = UidName
        Me.LocalName = LocalName

        ArrayIndexOrCount = -1
        ProgID = NodeTypeName 'usually 'TextBlock'

        Me.XPath = xp
        If LineInfo IsNot Nothing AndAlso LineInfo.HasLineInfo Then
            LineNumber = LineInfo.LineNumber
            LinePosition = LineInfo.LinePosition
        End If
        Length = OuterLength
        Me.IsXamlResource = IsXamlResource


        ' Name is copied from FullName last, after the branches above have settled it.
        OriginalText = PropertyValue
        Name = FullName
    End Sub

    Public Async Function AddTextNodeWithTextAsync(ResourcesForWindowsStoreScan As MultiDictionary(Of String, Tuple(Of String, String)),
                                                   NodeTypeName As String,
                                                   ControlName As String, UidName As String, LocalName As String,
                                                   PropertyName As String,
                                                   PropertyValue As String, xp As String, LineInfo As IXmlLineInfo, OuterLength As Integer, IsXamlResource As Boolean, HideNode As Boolean) As Task
        Log("AddTextNodeWithText: XAML Object property {0}={1}", PropertyName, PropertyValue)

        Dim IsStoreAppResourceInScanLookedUp As Boolean = False

        ' The lookup only happens for store apps with a non-empty Uid present in the scan
        ' dictionary. Among that Uid's tuples, the first whose Item1 equals PropertyName wins, and
        ' its Item2 replaces the value read from XAML.
        If Not IsStoreAppResourceInScanLookedUp AndAlso MLProject.WindowsStoreApp AndAlso ResourcesForWindowsStoreScan IsNot Nothing AndAlso UidName.HasContent AndAlso ResourcesForWindowsStoreScan.ContainsKey(UidName) Then
            Dim ResourceItem = ResourcesForWindowsStoreScan(UidName).FirstOrDefault(Function(x) x.Item1 = PropertyName)
            If ResourceItem IsNot Nothing Then
                PropertyValue = ResourceItem.Item2
                IsStoreAppResourceInScanLookedUp = True
            End If
        End If

        If IsStoreAppResourceInScanLookedUp Then
            ' The resource is addressed as "Uid.PropertyName" in the project's named-resource file
            ' and marked Inferred.
            Await AddTextNodeWithResourceNameAsync(NodeTypeName, ControlName, UidName, LocalName, MLProject.FileForNamedResources, $"{UidName}.{PropertyName}", PropertyName, PropertyValue, xp, LineInfo, OuterLength, IsXamlResource, XamlLocalizationMethod.Inferred)
        Else
            ' Without a matching scan resource the node is still added, but unselected, disabled
            ' and without a string ID; HideNode decides its visibility.
            AddTextNodeBase(NodeTypeName, ControlName, UidName, LocalName, PropertyName, PropertyValue, xp, LineInfo, OuterLength, IsXamlResource) 'Always add, can be clicked on process
            Selected = False 'by default not selected
            NodeType = enumNodeType.ntSimplePropertyDisabled 'disable actually
            StringId = -1 'translation is replaced
            IsHidden = HideNode
        End If
    End Function

    ''' <summary>
    ''' Links the node to a named resource in the project database. An existing entry's StringID is
    ''' reused and the entry is unhidden and selected. Otherwise a new string ID with empty text is
    ''' allocated and a property entry is added.
    ''' </summary>
    Public Async Function AddTextNodeWithResourceNameAsync(NodeTypeName As String, ControlName As String, UidName As String, LocalName As String, DetectedResourceFile As String, DetectedResourceName As String, PropertyName As String, PropertyValue As String, xp As String, LineInfo As IXmlLineInfo, OuterLength As Integer, IsXamlResource As Boolean, Method As XamlLocalizationMethod) As Task
        Log("AddTextNodeWithResourceName: XAML Object property {0}={1}", PropertyName, PropertyValue)

        AddTextNodeBase(NodeTypeName, ControlName, UidName, LocalName, PropertyName, PropertyValue, xp, LineInfo, OuterLength, IsXamlResource)
        Me.LocalizationMethod = Method
        Selected = True 'Auto select ALL Control properties to work with StringIDs in one run!
        IsHidden = False 'force show, so we can see the property has been detected in Scan earlier
        ' This overrides the ResourceName the base call may have set from the Uid.
        Me.ResourceName = DetectedResourceName
        NodeType = enumNodeType.ntNamedResourceProperty

        Dim PropertyEnt As MultiLangProjectDatabase.IControlProperty = Me.MLProject.ProjectInfo.FindProperty(DetectedResourceFile, DetectedResourceName)
        If PropertyEnt Is Nothing Then
            ' The new string ID must exist before AddPropertyAsync stores it in the new property
            ' entry.
            StringId = Await MLProject.TranslationStore.NewStringIDAsync(String.Empty)
            PropertyEnt = Await Me.MLProject.ProjectInfo.AddPropertyAsync(DetectedResourceFile, DetectedResourceName, StringId, True, DetectedResourceName, False)
        Else
            StringId = PropertyEnt.StringID
            Await Me.MLProject.ProjectInfo.SetHiddenAsync(PropertyEnt, False)
            Await Me.MLProject.ProjectInfo.SetSelectedAsync(PropertyEnt, True)
        End If

    End Function

    ''' <summary>
    ''' Reconciles a string ID found in XAML with the database entry for this component and
    ''' FullName. The detected ID is adopted only when the translation store knows it.
    ''' </summary>
    Public Async Function AddTextNodeWithStringIDAsync(NodeTypeName As String, ControlName As String, UidName As String, LocalName As String, PropertyName As String, xp As String, DetectedStringID As Integer, LineInfo As IXmlLineInfo, OuterLength As Integer, IsXamlResource As Boolean, Method As XamlLocalizationMethod) As Task
        Log("AddTextNodeWithStringID: XAML property {0} with detected string ID {1}", PropertyName, DetectedStringID)
        ' The value is passed empty; OriginalText is filled from the translation store at the end.
        AddTextNodeBase(NodeTypeName, ControlName, UidName, LocalName, PropertyName, String.Empty, xp, LineInfo, OuterLength, IsXamlResource)
        Me.LocalizationMethod = Method

        ' Relies on the FullName just set by the base call, so this lookup must follow it.
        Dim PropertyEnt = MLProject.ProjectInfo.FindProperty(Me.ComponentName, Me.FullName)
        Dim StoredStringID = MLProject.TranslationStore.GetStringID(DetectedStringID)

        If PropertyEnt IsNot Nothing Then
            ' The database entry holds a different ID. A known detected ID replaces it and the
            ' entry is selected and unhidden; an unknown detected ID leaves the stored ID in use.
            If PropertyEnt.StringID <> DetectedStringID Then
                If StoredStringID IsNot Nothing Then
                    Await MLProject.ProjectInfo.SetSelectedAsync(PropertyEnt, True)
                    Await MLProject.ProjectInfo.SetHiddenAsync(PropertyEnt, False)
                    Await MLProject.ProjectInfo.SetStringIDAsync(PropertyEnt, DetectedStringID)
                    Me.NodeType = enumNodeType.ntSimpleProperty
                    Me.StringId = DetectedStringID
                Else
                    Me.NodeType = enumNodeType.ntSimpleProperty
                    Me.StringId = PropertyEnt.StringID
                End If
            Else
                ' The IDs already match, so the entry is only selected and unhidden.
                Await MLProject.ProjectInfo.SetSelectedAsync(PropertyEnt, True)
                Await MLProject.ProjectInfo.SetHiddenAsync(PropertyEnt, False)
                Me.NodeType = enumNodeType.ntSimpleProperty
                Me.StringId = DetectedStringID
            End If
        Else
            ' No database entry exists yet. A known ID gets a new selected entry, while an unknown
            ' ID leaves the node disabled with StringId -1.
            If StoredStringID IsNot Nothing Then
                Await Me.MLProject.ProjectInfo.AddPropertyAsync(Me.ComponentName, Me.FullName, DetectedStringID, True, Me.ResourceNameFromScan, False)
                Me.NodeType = enumNodeType.ntSimpleProperty
                Me.StringId = DetectedStringID
            Else
                Me.NodeType = enumNodeType.ntSimplePropertyDisabled
                Me.StringId = -1
            End If
        End If


        IsHidden = False 'force show, so we can see the property has been detected in Scan earlier 
        ' With no usable ID the text stays empty. Otherwise it is the original-language
        ' translation, or empty if that language has no entry.
        If Me.StringId = -1 Then
            Me.OriginalText = String.Empty 'set to empty so autoscan can try to push the text
        Else
            Dim Ent = Me.MLProject.TranslationStore.TranslationForIDAndLang(Me.StringId, Me.MLProject.OriginalIetfTag)
            If Ent IsNot Nothing Then Me.OriginalText = Ent.Text Else Me.OriginalText = ""
        End If

    End Function

End Class
