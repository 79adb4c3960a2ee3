' Reads the XAML file of one form or control, turns its translatable attribute values and element
' texts into grid rows, and rewrites the file when rows are switched to named resources, renamed,
' hidden, retexted or given a design culture. Each public entry point stores the target in mFoc,
' mCompName and mMLProject, loads the file with LoadXDocmuent, and runs ProcessNamespaces to fill
' the namespace manager, prefix fields and prefix-dependent XPath strings; editing methods then
' call SaveXmlDocument, and nearly all end with FreeSomeStuff. Rows remember the XPath built for
' them during the scan, and XPathInXDocument later turns that string back into an element,
' attribute or text node. ApplicationResourcesMap and ResourcesForWindowsStoreScan outlive a
' single call: CheckAppRes and GetResourcesForWindowsStoreScan fill them before a scan, and
' PostScan clears them afterwards.
Imports System.IO
Imports System.Resources
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.XPath
Imports EnvDTE
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangServices
Imports TreeGridViewVirtual

''' <summary>
''' Every public method overwrites the same per-file fields (document, namespace manager, prefixes,
''' patterns), so an instance works on one file at a time and calls must not overlap; Dispose
''' releases the cached resx ResourceSet.
''' </summary>
Friend Class clsXamlParser
    Implements IDisposable

    ''' <summary>
    ''' The form or control being processed; its MainPit is the project item whose file is loaded
    ''' and saved.
    ''' </summary>
    Private mFoc As clsFormOrControl
    ''' <summary>
    ''' Component name matched against row ComponentName to pick the rows that belong to this file.
    ''' </summary>
    Private mCompName As String
    Private mMLProject As ProjectInfoEx

    ''' <summary>
    ''' ResourceSet cached across FindStaticProperty2 calls; it is reused while mResxFilePath names
    ''' the same resx file and is rebuilt when another file is asked for.
    ''' </summary>
    Private mResSet As ResourceSet = Nothing
    Private mResxFilePath As String = Nothing

    ''' <summary>
    ''' Single-character separator arrays handed to String.Split when parsing namespace values,
    ''' key=value pairs and dotted names.
    ''' </summary>
    Private readonly mDelimiterColon() As Char = {":"c}
    Private readonly mDelimiterSemiColon() As Char = {";"c}
    Private readonly mDelimiterEquals() As Char = {"="c}
    Private readonly mDelimiterDot() As Char = {"."c}
    ''' <summary>
    ''' Built by AddNamespaces from the XAML language prefix; with prefix "x" it matches "{x:Static
    ''' p:Resources.Title}" and captures "p:Resources.Title" in the value group.
    ''' </summary>
    Private RegExMarkupExtensionStatic As Regex
    Private KeyMlPath As String
    Private KeyRsPath As String
    ''' <summary>
    ''' Selects elements whose x:Key ends in "_ml": for the key "app_ml" the string length is 6, so
    ''' substring from position 4 yields "_ml" and the element matches.
    ''' </summary>
    Private KeyEndsWithMlPath As String
    ''' <summary>
    ''' Used by GetMaxMLID to find elements whose x:Name or x:Uid starts with "ML_" under whatever
    ''' prefix the file binds to the XAML language namespace.
    ''' </summary>
    Private Path_StartsWith_x_Name_ML As String
    Private Path_StartsWith_x_Uid_ML As String
    ''' <summary>
    ''' Matches a binding to a static resource, e.g. "{Binding Path=_12, Source={StaticResource
    ''' ml}}" gives prop "_12" and key "ml"; the "Path=" part is optional, so "{Binding _12,
    ''' Source={StaticResource ml}}" also matches.
    ''' </summary>
    Private ReadOnly RegExMarkupExtensionBinding As New Regex("\{\s*Binding\s+(Path\s*=\s*)?(?<prop>[^\s,]+)\s*,\s*Source\s*=\s*\{\s*StaticResource\s*(?<key>[^\s\}]*)\s*\}\s*\}", RegexOptions.IgnoreCase)
    ''' <summary>
    ''' Captures the numeric suffix of an old-style identifier, e.g. "MultiLang._42" gives id "42".
    ''' </summary>
    Private ReadOnly RegExMultiLangResource As New Regex("MultiLang\._(?<id>[0-9]+)", RegexOptions.IgnoreCase)

    ''' <summary>
    ''' Splits an XPath ending in an indexed text step, e.g.
    ''' "/def:Window[1]/def:TextBlock[2]/text()[3]" gives base "/def:Window[1]/def:TextBlock[2]" and
    ''' index 3.
    ''' </summary>
    Private ReadOnly RegExXPathText As New Regex("(?<base>.*)/text\(\)\[(?<index>[0-9]+)\]$", RegexOptions.IgnoreCase)
    ''' <summary>
    ''' Matches a trailing "/text()" step with or without an index so it can be replaced.
    ''' </summary>
    Private ReadOnly RegExXPathTextReplace As New Regex("/text\(\)(\[[0-9]+\])?$", RegexOptions.IgnoreCase)
    ''' <summary>
    ''' Splits an XPath ending in an indexed node step, e.g. ".../def:Button[1]/node()[2]" gives the
    ''' Button path and index 2; this is the form ProcessNodeAsync writes for text content.
    ''' </summary>
    Private ReadOnly RegExXPathNode As New Regex("(?<base>.*)/node\(\)\[(?<index>[0-9]+)\]$", RegexOptions.IgnoreCase)
    Private ReadOnly RegExXPathNodeReplace As New Regex("/node\(\)(\[[0-9]+\])?$", RegexOptions.IgnoreCase)
    ''' <summary>
    ''' Matches "{m:Lang Name}" with the literal prefix "m" and captures Name in the res group; the
    ''' value written by SelectOrDeselectNodes has this same form.
    ''' </summary>
    Private ReadOnly RegExMarkupExtensionLang As New Regex("\{\s*m:Lang\s+(?<res>[^\s\}]+)\s*\}", RegexOptions.IgnoreCase)

    ''' <summary>
    ''' Takes the leading name of an attribute's markup text, e.g. 'x:Uid="ML_0001"' gives "x:Uid",
    ''' so the prefix stays part of the name that AddAttributeNodesAsync compares and looks up.
    ''' </summary>
    Private ReadOnly RegExAttributeNameWithPrefix As New Regex("\s*(?<attrname>[^\s=\}]+)", RegexOptions.IgnoreCase)

    ''' <summary>
    ''' Exact text read from disk; SaveXmlDocument diffs the serialised document against it so
    ''' unchanged layout is written back as it was.
    ''' </summary>
    Private OriginalText As String
    ''' <summary>
    ''' Document state set by LoadXDocmuent; xn gets prefix bindings from AddNamespaces, including
    ''' "def" for a default namespace.
    ''' </summary>
    Private RootNode As XElement
    Private xd As XDocument
    Private xn As XmlNamespaceManager
    ''' <summary>
    ''' XAML language namespace (x:Name, x:Uid, x:Key), set by HandleXamlNamespace or
    ''' Check_x_Namespace; it stays Nothing while the file declares no such namespace.
    ''' </summary>
    Private xx As XNamespace
    ''' <summary>
    ''' Presentation namespace, used to create Run elements.
    ''' </summary>
    Private xdef As XNamespace
    ''' <summary>
    ''' Namespace bound to clr-namespace:MultiLanguageMarkup, used for Hide.Option and
    ''' Design.Culture; it stays Nothing while that namespace is undeclared.
    ''' </summary>
    Private xm As XNamespace

    ''' <summary>
    ''' Prefixes used when composing XPath strings: Xaml_def_Prefix is "def" when the presentation
    ''' namespace is the default one, and Xaml_x_Prefix is empty when the XAML language namespace is
    ''' the default one.
    ''' </summary>
    Private Xaml_x_Prefix As String
    Private Xaml_def_Prefix As String
    Private Xaml_m_Prefix As String

    ''' <summary>
    ''' Resource key to CLR class full name, e.g. "rs" to "MyApp.Properties.Resources"; filled from
    ''' the application definition by CheckAppRes.
    ''' </summary>
    Private ApplicationResourcesMap As Dictionary(Of String, String)
    ''' <summary>
    ''' Per-file copy of ApplicationResourcesMap extended with keys from the file's own Resources
    ''' property elements, so file keys never enter the application map.
    ''' </summary>
    Private FileResourcesMap As Dictionary(Of String, String)
    ' Mapping non-translatable resource names to translatable resource instances
    ' it is assumed that the resource name is composed of a resource individual name and the name of the resource file, AKA the container
    Private ResourcesForWindowsStoreScan As Wintellect.PowerCollections.MultiDictionary(Of String, Tuple(Of String, String))

    ''' <summary>
    ''' Releases the cached ResourceSet if one is open; other state is plain managed objects.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If mResSet IsNot Nothing Then
            DirectCast(mResSet, IDisposable)?.Dispose()
            mResSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the highest number after "ML_" in Name, x:Name or x:Uid values of the file, or -1
    ''' when there are none, the file fails to parse, or an error is reported through the dialog.
    ''' </summary>
    Public Function GetMaxMLIdForXamlInFile(foc As clsFormOrControl) As Integer
        Dim MaxId As Integer = -1
        mFoc = foc
        mCompName = mFoc.InternalName
        mMLProject = mFoc.MLProject
        Try
            Log("GetMaxMLIdForXamlInFile: {0}", mCompName)
            ' The namespaces must be processed first because GetMaxMLID relies on xn and the
            ' x-prefix XPath strings that ProcessNamespaces builds.
            If LoadXDocmuent(foc.MainPit) Then
                ProcessNamespaces(RootNode, xn)
                MaxId = GetMaxMLID()
                FreeSomeStuff()
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, $"Error getting max ID in XAML file {mCompName}")
        End Try
        Return MaxId
    End Function

    ''' <summary>
    ''' Scan a single Xaml file.
    ''' </summary>
    ''' <param name="foc">The FormOrControl to be scanned</param>
    ''' <returns>The resulting rows.</returns>
    Public Async Function ScanSingleXamlFileAsync(foc As clsFormOrControl) As Task(Of clsLanguageGridRow)
        Dim row As clsLanguageGridRow = Nothing
        mFoc = foc
        mCompName = mFoc.InternalName
        mMLProject = mFoc.MLProject
        Try
            Log("ScanSingleXamlFile: {0}", mCompName)
            ' A parse error was already shown by LoadXDocmuent, so the scan just yields no row.
            If Not LoadXDocmuent(foc.MainPit) Then
                Return Nothing
            End If

            ' Starting from a copy keeps the file's own resource keys, added by
            ' GetDeclaredResources during the walk, out of the application-wide map.
            If ApplicationResourcesMap IsNot Nothing Then
                FileResourcesMap = New Dictionary(Of String, String)(ApplicationResourcesMap)
            Else
                FileResourcesMap = New Dictionary(Of String, String)
            End If

            ' Start node processing using the query axes
            ProcessNamespaces(RootNode, xn)
            ' Root call: an empty parent type and a Nothing parent row make ProcessNodeAsync treat
            ' the root element as the component and return its row; it returns Nothing for
            ' Application and FlowDocument roots.
            row = Await ProcessNodeAsync(RootNode, "", Nothing, Nothing, Nothing, Nothing, Nothing, "", False, False, False)
            FreeSomeStuff()

            ' Free resources
            If mResSet IsNot Nothing Then
                mResSet.Dispose()
                mResSet = Nothing
            End If
            Log("ScanSingleXamlFile done: {0}", mCompName)

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, $"Error scanning XAML file {mCompName}")
        End Try

        Return row
    End Function

    ''' <summary>
    ''' NewState True rewrites the rows' attributes as {m:Lang ...} references and moves element
    ''' text into attributes; False puts the rows' original text back into attributes, the only case
    ''' it restores.
    ''' </summary>
    Public Async Function SelectOrDeselectNodes(NewState As Boolean, Nodes As List(Of clsLanguageGridRow),
                                                foc As clsFormOrControl) As Task
        Dim CodeNode As clsXamlNode

        mFoc = foc
        mCompName = mFoc.InternalName
        mMLProject = mFoc.MLProject
        Dim MyNodes As New List(Of clsXamlNode)
        ' Find the nodes to be processed
        For Each row In Nodes
            CodeNode = TryCast(row, clsXamlNode)
            ' Rows that are not XAML rows or that belong to another component are skipped; nothing
            ' is loaded or saved when none remain.
            If CodeNode?.ComponentName = mCompName Then
                MyNodes.Add(CodeNode)
            End If
        Next
        If MyNodes.Count > 0 Then
            Dim PitControl As ProjectItem = foc.MainPit
            Dim AddMLNamespace = False
            Dim FoundSomethingToTranslate = False
            Dim AttrNameFromXPath As String
            Dim AddNamedResourceMarkupExtensionNamespace = False
            Dim ApplyNamedResources = False
            Dim NodesLineText As String
            Dim TransformedInline As Boolean

            ' The file is checked out before any edit since it is written back by SaveXmlDocument.
            CheckOutProjectItem(PitControl)
            If mMLProject.MetaData Is Nothing Then mMLProject.LoadMetaData()
            If LoadXDocmuent(PitControl) Then
                ' Start node processing using the query axes
                ProcessNamespaces(RootNode, xn)
                ' Makes sure an x prefix exists, because MakeSureElementHasNameAsync may add x:Uid
                ' attributes.
                Check_x_Namespace()
                ' Rows are handled from the end of the file backwards (higher line first, then
                ' higher column). Edits such as removing a text node or inserting a Run shift the
                ' node()[n] and text()[n] indexes only of later siblings, so earlier rows' XPaths
                ' stay valid; e.g. removing node()[1] first would turn a sibling node()[3] into
                ' node()[2].
                MyNodes.Sort(Function(x As clsXamlNode, y As clsXamlNode) If(x.LineNumber = y.LineNumber, y.LinePosition.CompareTo(x.LinePosition), y.LineNumber.CompareTo(x.LineNumber)))
                For Each row In MyNodes
                    Dim xpNode As String = row.XPath
                    Dim element As XElement = Nothing
                    Dim att As XAttribute = Nothing
                    Dim txt As XText = Nothing
                    Dim newElement As XElement = Nothing

                    ' Resolves the row's XPath to the element plus, when the path names one, its
                    ' attribute or text node; all three stay Nothing when nothing matches.
                    XPathInXDocument(xpNode, xd, xn, element, att, txt)

                    If element IsNot Nothing Then
                        If att IsNot Nothing Then
                            ' attribute
                            If Not mMLProject.WindowsStoreApp Then
                                If NewState Then
                                    ' node is converted to named resource node
                                    If Not mMLProject.WindowsStoreApp Then
                                        ' E.g. ResourceName "ML_0005.Content" gives the attribute
                                        ' value "{m:Lang ML_0005.Content}"; the doubled braces
                                        ' emit literal braces in the interpolated string.
                                        att.Value = $"{{m:Lang {row.ResourceName}}}"
                                        ApplyNamedResources = True
                                        SetNamedResource(row.NodeType)
                                    End If
                                Else
                                    ' node is converted to translatable node
                                    att.Value = row.OriginalText
                                End If
                            End If
                            ' The element is kept so the Uid step below can name it.
                            If NewState Then newElement = element
                        ElseIf txt IsNot Nothing Then
                            ' text of property element
                            If NewState Then
                                NodesLineText = Regex.Replace(txt.Value.Trim, "\s+", " ")
                                newElement = element
                                ' Only rows named "Inlines" are transformed; then txt and
                                ' newElement are replaced ByRef by the new Run's text and the Run,
                                ' and the row's XPath and SimpleName change.
                                TransformedInline = TransformInlineElement(row, txt, newElement)
                                FoundSomethingToTranslate = FoundSomethingToTranslate Or TransformedInline
                                If Not mMLProject.WindowsStoreApp Then
                                    ' for WPF existing text node shall be replaced by element attribute
                                    ' remove whitespace text node
                                    txt.Remove()

                                    ' set name of ccontrol property
                                    AttrNameFromXPath = Nothing
                                    AttrNameFromXPath = $"{{m:Lang {row.ResourceName}}}"
                                    ApplyNamedResources = True
                                    SetNamedResource(row.NodeType)

                                    newElement.SetAttributeValue(row.SimpleName, AttrNameFromXPath)
                                    ' The stored XPath follows the change, e.g.
                                    ' ".../def:TextBlock[1]/node()[2]" becomes
                                    ' ".../def:TextBlock[1]/@Text", so later updates find the
                                    ' attribute.
                                    xpNode = RegExXPathNodeReplace.Replace(row.XPath, $"/@{row.SimpleName}")
                                    row.XPath = xpNode
                                End If
                            End If
                        Else
                            ' text is null - in LINQ to XML it can be an empty element
                            ' replace it by an attribute
                            newElement = element
                            ' With neither attribute nor text the element's content is absent, so
                            ' the original text is set as an attribute and the row's XPath gains
                            ' "/@" plus the property name.
                            newElement.SetAttributeValue(row.SimpleName, row.OriginalText)
                            xpNode = row.XPath & "/@" & row.SimpleName
                            row.XPath = xpNode
                        End If
                        ' Every element that received a value in this loop gets an x:Uid and the
                        ' row's names are set to "Uid.Property".
                        If mMLProject.WindowsStoreApp OrElse WPFProjectSettings.WpfGenerateUid Then
                            Await MakeSureElementHasNameAsync(newElement, row)
                        End If
                    End If
                Next row
                If Not mMLProject.WindowsStoreApp Then
                    If AddMLNamespace Then
                        AddMultiLangNamespaceInternal(mFoc.MLProject)
                    End If

                    If AddNamedResourceMarkupExtensionNamespace Then
                        AddNamedResourceNamespaceInternal(mFoc.MLProject)
                    End If

                    ' AddNamespaceInternal compares by namespace value, so xmlns:m is added only
                    ' when no declaration of clr-namespace:MultiLanguageMarkup exists under any
                    ' prefix.
                    If ApplyNamedResources Then
                        AddNamespaceInternal("m", "clr-namespace:MultiLanguageMarkup")
                    End If
                End If

                mFoc.MLProject.Dirty = True
                ' Saved before any rescan, because the rescan below reads the file from disk.
                SaveXmlDocument(PitControl)
                ' add translatable resources
                If FoundSomethingToTranslate Then
                    If mMLProject.WindowsStoreApp Then GetResourcesForWindowsStoreScan(mMLProject)
                    ' CheckAppRes runs ProcessNamespaces on the application file, which overwrites
                    ' the prefix fields and XPath strings, so the XAML file must be reloaded and
                    ' its namespaces processed again before the walk.
                    Await CheckAppRes(mMLProject)
                    Call LoadXDocmuent(PitControl)
                    ' Build resource string table from application definition
                    If ApplicationResourcesMap IsNot Nothing Then
                        FileResourcesMap = New Dictionary(Of String, String)(ApplicationResourcesMap)
                    Else
                        FileResourcesMap = New Dictionary(Of String, String)
                    End If
                    ' Start node processing using the query axes
                    ProcessNamespaces(RootNode, xn)
                    Dim ComponentNode = Await ProcessNodeAsync(RootNode, "", Nothing, Nothing, Nothing, Nothing, Nothing, "", False, False, False)
                    ' The rebuilt component row is expanded so the new rows show.
                    Await ExpandOnMainThreadAsync(ComponentNode)
                    ' Free resources
                    If mResSet IsNot Nothing Then
                        mResSet.Dispose()
                        mResSet = Nothing
                    End If
                    ' Clears the resource maps filled for this rescan so they are not reused by a
                    ' later, unrelated scan.
                    PostScan()
                End If

                FreeSomeStuff()
            End If
        End If

    End Function

    ''' <summary>
    ''' Update the resource name references in the Xaml.
    ''' </summary>
    ''' <param name="Nodes">The nodes to be updated</param>
    ''' <param name="foc">The FormOrControl to be updated</param>
    Public Async Function UpdateResourceNameInNodes(Nodes As List(Of clsLanguageGridRow),
                                                    foc As clsFormOrControl) As Task
        Dim CodeNode As clsXamlNode

        mFoc = foc
        mCompName = mFoc.InternalName
        mMLProject = mFoc.MLProject

        Await WaitABit()

        Dim MyNodes As New List(Of clsXamlNode)
        ' Find the nodes to be processed
        For Each row In Nodes
            CodeNode = TryCast(row, clsXamlNode)
            If CodeNode?.ComponentName = mCompName Then
                MyNodes.Add(CodeNode)
            End If
        Next
        If MyNodes.Count > 0 Then
            Dim PitControl As ProjectItem = foc.MainPit

            CheckOutProjectItem(PitControl)
            If mMLProject.MetaData Is Nothing Then mMLProject.LoadMetaData()
            If LoadXDocmuent(PitControl) Then
                ' Start node processing using the query axes
                ProcessNamespaces(RootNode, xn)
                Check_x_Namespace()
                ' Same end-to-start order as in SelectOrDeselectNodes, so index-based XPaths
                ' resolve to the nodes they were built for.
                MyNodes.Sort(Function(x As clsXamlNode, y As clsXamlNode) If(x.LineNumber = y.LineNumber, y.LinePosition.CompareTo(x.LinePosition), y.LineNumber.CompareTo(x.LineNumber)))
                For Each row In MyNodes
                    Dim xpNode As String = row.XPath
                    Dim elem As XElement = Nothing
                    Dim att As XAttribute = Nothing
                    Dim txt As XText = Nothing

                    XPathInXDocument(xpNode, xd, xn, elem, att, txt)

                    If (att IsNot Nothing) AndAlso
                        Not mMLProject.WindowsStoreApp Then
                        ' node is converted to named resource node
                        att.Value = $"{{m:Lang {row.ResourceName}}}"
                        SetNamedResource(row.NodeType)
                    End If

                Next row
                mFoc.MLProject.Dirty = True
                SaveXmlDocument(PitControl)
                FreeSomeStuff()
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds ApplicationResourcesMap from the direct children of Application.Resources in the
    ''' application definition file; the map stays empty when the project has no such file or
    ''' section.
    ''' </summary>
    Public Async Function CheckAppRes(MLProject As ProjectInfoEx) As Task
        mMLProject = MLProject
        Dim AppDefPit As ProjectItem = mMLProject.FormsAndControls.ApplicationDefinitionPit

        Await WaitABit()

        ApplicationResourcesMap = New Dictionary(Of String, String)
        If AppDefPit IsNot Nothing Then
            Dim doc As EnvDTE.Document = AppDefPit.Document
            ' An unsaved editor buffer is saved first so the text read from disk matches what the
            ' user sees.
            If doc IsNot Nothing AndAlso Not doc.Saved Then
                doc.Save()
            End If
            ' ISO-8859-1 maps every byte to one character, so reading never fails on the file's
            ' bytes; whitespace and line info are kept as in LoadXDocmuent.
            Dim AppDoc As XDocument = XDocument.Parse(File.ReadAllText(AppDefPit.FileNames(0), System.Text.Encoding.GetEncoding("ISO-8859-1")), LoadOptions.PreserveWhitespace Or LoadOptions.SetLineInfo)
            Dim reader As XmlReader = AppDoc.CreateReader()
            Dim AppNamespaceManager As New XmlNamespaceManager(reader.NameTable)
            ' Registers the application file's prefixes, including "def" for its default
            ' namespace, which the following XPath needs; this also resets the class-wide prefix
            ' fields from this file.
            ProcessNamespaces(AppDoc.Root, AppNamespaceManager)
            ' Finds the resources property element anywhere in the file under the presentation
            ' namespace bound to "def".
            Dim ResNode As XElement = AppDoc.XPathSelectElement("//def:Application.Resources", AppNamespaceManager)
            If ResNode IsNot Nothing Then
                GetDeclaredResources(ResNode, ApplicationResourcesMap)
                ResNode.XPathSelectElement(KeyMlPath, AppNamespaceManager)
                ResNode.XPathSelectElement(KeyRsPath, AppNamespaceManager)
            End If
        Else
            Log("No application definition file found for {0}", mMLProject.ProjectName)
        End If
    End Function

    ''' <summary>
    ''' Removes the xmlns:ml declaration from the root element; setting an attribute value to
    ''' Nothing deletes it, and nothing is loaded when the project has no root namespace.
    ''' </summary>
    Public Sub RemoveMultiLangNamespace(foc As clsFormOrControl)
        mFoc = foc
        mCompName = mFoc.InternalName
        mMLProject = mFoc.MLProject
        If mFoc.MLProject.RootNamespace IsNot Nothing Then
            Dim PitControl As ProjectItem = foc.MainPit
            CheckOutProjectItem(PitControl)
            If LoadXDocmuent(PitControl) Then
                ' GetNamespaceOfPrefix("xmlns") yields the reserved namespace of namespace
                ' declarations, so the name built here is that of the attribute xmlns:ml.
                RootNode.SetAttributeValue(xd.Root.GetNamespaceOfPrefix("xmlns") + "ml", Nothing)
                SaveXmlDocument(PitControl)
                FreeSomeStuff()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes each row's TextForUpdate back into its attribute or text node; this happens only for
    ''' projects flagged WindowsStoreApp, other projects are left untouched.
    ''' </summary>
    Public Sub UpdateOriginalString(Nodes As List(Of clsLanguageGridRow), foc As clsFormOrControl)
        Dim PitControl As ProjectItem

        If foc.MLProject.WindowsStoreApp Then
            mFoc = foc
            mCompName = mFoc.InternalName
            mMLProject = mFoc.MLProject
            PitControl = foc.MainPit
            CheckOutProjectItem(PitControl)
            If LoadXDocmuent(PitControl) Then
                ProcessNamespaces(RootNode, xn)
                For Each row In Nodes
                    Dim CodeNode As clsXamlNode = TryCast(row, clsXamlNode)
                    If CodeNode IsNot Nothing AndAlso row.ComponentName = mCompName Then
                        Dim xpNode As String = CodeNode.XPath
                        Dim elem As XElement = Nothing
                        Dim att As XAttribute = Nothing
                        Dim txt As XText = Nothing

                        XPathInXDocument(xpNode, xd, xn, elem, att, txt)

                        If att IsNot Nothing Then
                            att.Value = row.TextForUpdate
                        ElseIf txt IsNot Nothing Then
                            txt.Value = row.TextForUpdate
                        End If
                    End If
                Next
                SaveXmlDocument(PitControl)
                FreeSomeStuff()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds where a row's node lies in the file and returns True with start and end positions, or
    ''' False when the row is not a XAML row, its component is unknown, the file fails to parse, or
    ''' the XPath matches nothing.
    ''' </summary>
    Public Function GetLineAndColumn(Node As clsLanguageGridRow, ByRef StartLine As Integer, ByRef StartColumn As Integer, ByRef EndLine As Integer, ByRef EndColumn As Integer, ByRef Length As Integer) As Boolean
        Dim CodeNode As clsXamlNode

        GetLineAndColumn = False
        CodeNode = TryCast(Node, clsXamlNode)
        If CodeNode IsNot Nothing Then
            mMLProject = Node.MLProject
            mCompName = Node.ComponentName
            mFoc = mMLProject.FormsAndControls.FindByInternalName(mCompName)
            If mFoc IsNot Nothing Then
                Dim PitControl As ProjectItem = mFoc.MainPit

                If mMLProject.MetaData Is Nothing Then mMLProject.LoadMetaData()
                If LoadXDocmuent(PitControl) Then
                    ' Start node processing using the query axes
                    ProcessNamespaces(RootNode, xn)
                    Dim xpNode As String = CodeNode.XPath
                    Dim navi As XPathDocument
                    Dim xpexp As XPathExpression
                    Dim lines As XPathNodeIterator

                    ' Create a StreamReader by passing file path to the constructor
                    ' Create an XPathNavigator-based IXpathNavigable object.
                    Using FileReader As StreamReader = New StreamReader(PitControl.FileNames(0), System.Text.Encoding.GetEncoding("ISO-8859-1"))
                        ' we need to specify LoadOptions.SetLineInfo to enable later access of the line number information
                        Dim doc1 = XDocument.Load(FileReader, LoadOptions.PreserveWhitespace Or LoadOptions.SetLineInfo)

                        navi = New XPathDocument(doc1.CreateReader(), XmlSpace.Preserve)
                    End Using
                    Dim selection As XPathNavigator = navi.CreateNavigator

                    ' Create a compiled XPath expression.
                    xpexp = selection.Compile(xpNode)
                    ' The navigator resolves the XPath's prefixes (such as "def" or "x") through
                    ' the manager filled by ProcessNamespaces.
                    xpexp.SetContext(xn)

                    ' Run the query.
                    lines = selection.Select(xpexp)
                    If lines.MoveNext Then
                        Dim line As XPathNavigator = lines.Current
                        Dim xmlInterface As IXmlLineInfo = CType(line, IXmlLineInfo)

                        StartLine = xmlInterface.LineNumber
                        StartColumn = xmlInterface.LinePosition
                        ' LinePosition is 1-based; the start column is moved one place to the
                        ' left.
                        StartColumn -= 1
                        ' The end is taken as the start of the next sibling, or of the next node
                        ' of any kind when there is no sibling, so the range covers the whole
                        ' selected node.
                        If Not line.MoveToNext Then
                            line.MoveToFollowing(XPathNodeType.All)
                        End If
                        EndLine = xmlInterface.LineNumber
                        EndColumn = xmlInterface.LinePosition
                        ' No length is computed; the range is given by the start and end positions
                        ' alone.
                        Length = -1
                        ' When the following node is markup beginning with "<", the end column is
                        ' moved one place left as well.
                        If line.OuterXml.StartsWith("<") Then
                            EndColumn -= 1
                        End If
                        GetLineAndColumn = True
                    End If
                    FreeSomeStuff()
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Sets m:Hide.Option="node" on each row's element when hiding and removes the attribute when
    ''' unhiding; the file is saved only if an attribute changed.
    ''' </summary>
    Public Sub SetHideOption(Nodes As List(Of clsXamlNode), foc As clsFormOrControl, NewHiddenState As Boolean)
        mFoc = foc
        mCompName = mFoc.InternalName
        mMLProject = mFoc.MLProject
        Dim PitControl As ProjectItem = foc.MainPit
        Dim Changed As Boolean = False

        CheckOutProjectItem(PitControl)
        If mMLProject.MetaData Is Nothing Then mMLProject.LoadMetaData()
        If LoadXDocmuent(PitControl) Then
            ' Adding the MultiLanguageMarkup declaration before ProcessNamespaces lets that method
            ' bind xm, which the attribute names below need.
            AddNamespaceInternal("m", "clr-namespace:MultiLanguageMarkup")
            ProcessNamespaces(RootNode, xn)
            Check_x_Namespace()
            For Each row In Nodes
                Dim xpNode As String = row.XPath
                Dim elem As XElement = Nothing
                Dim att As XAttribute = Nothing
                Dim txt As XText = Nothing

                XPathInXDocument(xpNode, xd, xn, elem, att, txt)

                If elem IsNot Nothing Then
                    ' The row's flag is updated even when the attribute already had the wanted
                    ' state.
                    row.IsHidden = NewHiddenState
                    Dim HideAttr As XAttribute = elem.Attribute(xm + "Hide.Option")
                    If NewHiddenState Then
                        If HideAttr Is Nothing Then
                            elem.SetAttributeValue(xm + "Hide.Option", "node")
                            Changed = True
                        ElseIf HideAttr.Value <> "node" Then
                            HideAttr.Value = "node"
                            Changed = True
                        End If
                    ElseIf HideAttr IsNot Nothing Then
                        HideAttr.Remove()
                        Changed = True
                    End If
                End If
            Next
            If Changed Then
                SaveXmlDocument(PitControl)
            End If
            FreeSomeStuff()
        End If
    End Sub

    ''' <summary>
    ''' Reads the Startup handler name and the x:Class value of the application root; both stay
    ''' empty when absent.
    ''' </summary>
    Public Sub FindStartupHandler(Pit As ProjectItem, MLProject As ProjectInfoEx, ByRef ClassName As String, ByRef StartupHandlerName As String)
        Dim AppNode As XElement = Nothing
        Dim attr As XAttribute = Nothing

        mFoc = Nothing
        mCompName = Nothing
        mMLProject = MLProject
        ClassName = ""
        StartupHandlerName = ""
        If mMLProject.MetaData Is Nothing Then mMLProject.LoadMetaData()
        If LoadXDocmuent(Pit) Then
            ProcessNamespaces(RootNode, xn)
            AppNode = xd.XPathSelectElement("/def:Application", xn)
            attr = AppNode.Attribute("Startup")
            If attr IsNot Nothing Then
                StartupHandlerName = attr.Value
            End If
            If xx IsNot Nothing Then
                attr = AppNode.Attribute(xx + "Class")
                If attr IsNot Nothing Then
                    ClassName = attr.Value
                    Dim RootNs As String = mMLProject.RootNamespace
                    ' The class name is qualified with the project's root namespace unless it
                    ' already starts with it, e.g. root "MyApp" and x:Class "App" give
                    ' "MyApp.App", while "MyApp.App" is kept.
                    If RootNs.HasContent() Then
                        Dim NsPrefix As String = RootNs & "."
                        If Not ClassName.StartsWith(NsPrefix) Then
                            ClassName = NsPrefix & ClassName
                        End If
                    End If
                End If
            End If
            FreeSomeStuff()
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as FindStartupHandler, but a missing Startup attribute is added with the handler
    ''' name "Application_Startup" and the file is saved.
    ''' </summary>
    Public Sub AddStartupHandler(Pit As ProjectItem, MLProject As ProjectInfoEx, ByRef ClassName As String, ByRef StartupName As String)
        Dim attr As XAttribute = Nothing

        mFoc = Nothing
        mCompName = Nothing
        mMLProject = MLProject
        ClassName = ""
        StartupName = ""
        If LoadXDocmuent(Pit) Then
            ProcessNamespaces(RootNode, xn)
            Dim AppNode As XElement = xd.XPathSelectElement("/def:Application", xn)
            If xx IsNot Nothing Then
                attr = AppNode.Attribute(xx + "Class")
                If attr IsNot Nothing Then
                    ClassName = attr.Value
                    Dim RootNs As String = mMLProject.RootNamespace
                    If RootNs.HasContent() Then
                        Dim NsPrefix As String = RootNs & "."
                        If Not ClassName.StartsWith(NsPrefix) Then
                            ClassName = NsPrefix & ClassName
                        End If
                    End If
                End If
            End If
            attr = AppNode.Attribute("Startup")
            If attr IsNot Nothing Then
                StartupName = attr.Value
            Else
                StartupName = "Application_Startup"
                AppNode.SetAttributeValue("Startup", StartupName)
                SaveXmlDocument(Pit)
            End If
            FreeSomeStuff()
        End If
    End Sub

    ''' <summary>
    ''' Collects the named resources of the project's resource file as Uid to (property, text)
    ''' entries for the scan; for other projects the map is set to Nothing.
    ''' </summary>
    Public Sub GetResourcesForWindowsStoreScan(MLProject As ProjectInfoEx)
        If MLProject.WindowsStoreApp Then
            Static DelimiterDot() As Char = {"."c}
            Dim ResourcesComponent As clsLanguageGridRow

            ResourcesForWindowsStoreScan = New Wintellect.PowerCollections.MultiDictionary(Of String, Tuple(Of String, String))(False)
            ResourcesComponent = FindComponentInResourcesTreeByInternalName(MLProject, MLProject.FileForNamedResources)
            If ResourcesComponent IsNot Nothing Then
                Dim TranslatableNodes As New List(Of clsLanguageGridRow)
                GetTranslatableNodes(ResourcesComponent.Nodes, TranslatableNodes)
                For Each row In TranslatableNodes
                    ' Splitting into at most two parts cuts at the first dot, e.g. "ML_0003.Text"
                    ' gives "ML_0003" and "Text", and "Btn.Content.Tip" gives "Btn" and
                    ' "Content.Tip"; names without a dot are skipped.
                    Dim NameParts() As String = row.FullName.Split(DelimiterDot, 2)
                    If NameParts.Length = 2 Then
                        Dim ResourceName As String = NameParts(0)
                        Dim PropertyName As String = NameParts(1)
                        Dim ResourceText As String = row.OriginalText
                        ResourcesForWindowsStoreScan.Add(ResourceName, New Tuple(Of String, String)(PropertyName, ResourceText))
                    End If
                Next
            End If
        Else
            ResourcesForWindowsStoreScan = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Drops the maps that survive between calls, so each scan must be preceded by CheckAppRes or
    ''' GetResourcesForWindowsStoreScan again where those maps are needed.
    ''' </summary>
    Public Sub PostScan()
        ResourcesForWindowsStoreScan = Nothing
        ApplicationResourcesMap = Nothing
        FileResourcesMap = Nothing
    End Sub

    ''' <summary>
    ''' Read the design culture stored in the root node of the Xaml file.
    ''' </summary>
    ''' <param name="foc">The FormOrControl to be read</param>
    ''' <returns>The design culture, or the invariant culture if none is set.</returns>
    Public Function GetXamlDesignCulture(foc As clsFormOrControl) As System.Globalization.CultureInfo
        Dim cultureName As XAttribute

        GetXamlDesignCulture = System.Globalization.CultureInfo.InvariantCulture
        mFoc = foc
        mCompName = mFoc.InternalName
        mMLProject = mFoc.MLProject
        Dim PitControl As ProjectItem = foc.MainPit

        If mMLProject.MetaData Is Nothing Then mMLProject.LoadMetaData()
        If LoadXDocmuent(PitControl) Then
            ' Start node processing using the query axes
            ProcessNamespaces(RootNode, xn)
            ' Without a MultiLanguageMarkup declaration xm is Nothing and no attribute can exist,
            ' so the invariant culture is returned.
            cultureName = If(xm Is Nothing, Nothing, RootNode.Attribute(xm + "Design.Culture"))
            If cultureName IsNot Nothing Then
                Try
                    ' An unknown culture name makes the constructor throw; the invariant culture
                    ' is returned instead.
                    GetXamlDesignCulture = New System.Globalization.CultureInfo(cultureName.Value)
                Catch ex As Exception
                    GetXamlDesignCulture = System.Globalization.CultureInfo.InvariantCulture
                End Try
            End If
            FreeSomeStuff()
        End If
    End Function

    ''' <summary>
    ''' Stores ci.Name as m:Design.Culture on the root element, or removes that attribute when ci is
    ''' Nothing; the file is saved in every case.
    ''' </summary>
    Public Sub SetXamlDesignCulture(foc As clsFormOrControl, ci As Globalization.CultureInfo)
        Dim cultureName As XAttribute

        mFoc = foc
        mCompName = mFoc.InternalName
        mMLProject = mFoc.MLProject
        Dim PitControl As ProjectItem = foc.MainPit

        CheckOutProjectItem(PitControl)
        If mMLProject.MetaData Is Nothing Then mMLProject.LoadMetaData()
        If LoadXDocmuent(PitControl) Then
            ' The namespace is added before ProcessNamespaces so xm is bound when the attribute
            ' name is built.
            AddNamespaceInternal("m", "clr-namespace:MultiLanguageMarkup")
            ' Start node processing using the query axes
            ProcessNamespaces(RootNode, xn)
            cultureName = RootNode.Attribute(xm + "Design.Culture")
            If cultureName IsNot Nothing Then
                If ci Is Nothing Then
                    cultureName.Remove()
                Else
                    cultureName.Value = ci.Name
                End If
            Else
                If ci IsNot Nothing Then
                    RootNode.SetAttributeValue(xm + "Design.Culture", ci.Name)
                End If
            End If

            SaveXmlDocument(PitControl)
            FreeSomeStuff()
        End If
    End Sub

    ''' <summary>
    ''' For each direct child with an x:Key, maps the key to the child's CLR type, e.g.
    ''' &lt;res:Resources x:Key="rs"/&gt; with xmlns:res="clr-namespace:MyApp.Properties" gives "rs"
    ''' to "MyApp.Properties.Resources". The first child with a key wins, later duplicates are
    ''' ignored, and children whose prefix has no CLR mapping are left out.
    ''' </summary>
    Public Sub GetDeclaredResources(ResNode As XElement, ResMap As Dictionary(Of String, String))
        ' enumerate all declared resources in App Definition file
        ' for the moment we do exclusively consider resourcees with x:Key attribute
        If xx IsNot Nothing Then
            For Each child As XElement In ResNode.Elements()
                Dim keyAttr As XAttribute = child.Attribute(xx + "Key")
                If keyAttr IsNot Nothing Then
                    Dim res As String = keyAttr.Value
                    If Not ResMap.ContainsKey(res) Then
                        Dim nsp As String = child.GetPrefixOfNamespace(child.Name.NamespaceName)
                        Dim TypeName As String = child.Name.LocalName
                        If Not mMLProject.MetaData.PrefixClrMapContainsKey(nsp) Then
                            Log("Calling AddNamespaces() for node {0}", child.Name.LocalName)
                            ' A prefix declared on the child itself is unknown until that child's
                            ' own declarations are processed, so they are added and the lookup is
                            ' tried again.
                            AddNamespaces(child, xn)
                        End If
                        If mMLProject.MetaData.PrefixClrMapContainsKey(nsp) Then
                            Dim cls As String = mMLProject.MetaData.GetFirstClrNamespace(nsp) + "." + TypeName
                            ResMap.Add(res, cls)
                        End If
                    End If
                End If
            Next
        End If
    End Sub

#Region "Private Methods"

    ''' <summary>
    ''' Declares xmlns:Prefix=NamespaceValue on the root unless some declaration already has that
    ''' value, and returns True only when it added one.
    ''' </summary>
    Private Function AddNamespaceInternal(Prefix As String, NamespaceValue As String) As Boolean
        Dim Added As Boolean = False
        Dim Found As Boolean = False

        For Each attr As XAttribute In RootNode.Attributes()
            If RootNode.GetPrefixOfNamespace(attr.Name.Namespace) = "xmlns" AndAlso attr.Value = NamespaceValue Then
                Found = True
                Exit For
            End If
        Next
        If Not Found Then
            RootNode.SetAttributeValue(xd.Root.GetNamespaceOfPrefix("xmlns") + Prefix, NamespaceValue)
            Added = True
        End If
        Return Added
    End Function

    ''' <summary>
    ''' Returns the namespace of the first declaration whose value equals NamespaceValue, or Nothing
    ''' when none does.
    ''' </summary>
    Private Function TryGetNamespace(NamespaceValue As String) As XNamespace
        Dim FoundNamespace As XNamespace = Nothing

        For Each attr As XAttribute In RootNode.Attributes()
            If RootNode.GetPrefixOfNamespace(attr.Name.Namespace) = "xmlns" AndAlso attr.Value = NamespaceValue Then
                FoundNamespace = RootNode.GetNamespaceOfPrefix(attr.Name.LocalName)
                Exit For
            End If
        Next
        Return FoundNamespace
    End Function

    ''' <summary>
    ''' E.g. root namespace "MyApp" gives xmlns:ml="clr-namespace:MyApp.ml_resources"; nothing is
    ''' added without a root namespace.
    ''' </summary>
    Private Function AddMultiLangNamespaceInternal(MLProject As ProjectInfoEx) As Boolean
        Dim Added As Boolean = False
        Dim RootNs As String = MLProject.RootNamespace
        If RootNs IsNot Nothing Then
            Dim NamespaceValue As String = $"clr-namespace:{RootNs}.ml_resources"
            Added = AddNamespaceInternal("ml", NamespaceValue)
        End If
        Return Added
    End Function

    ''' <summary>
    ''' Visual Basic projects get "{root}.My.Resources" and all other languages "{root}.Properties",
    ''' declared under the prefix "res".
    ''' </summary>
    Private Function AddNamedResourceNamespaceInternal(MLProject As ProjectInfoEx) As Boolean
        Dim Added As Boolean = False
        Dim RootNs As String = MLProject.RootNamespace
        If RootNs IsNot Nothing Then
            Dim NamespaceValue As String = Nothing
            Select Case MLProject.ProgrammingLanguage
                Case enumProgrammingLanguage.clVisualBasic
                    NamespaceValue = $"clr-namespace:{RootNs}.My.Resources"
                Case enumProgrammingLanguage.clCSharp
                    NamespaceValue = $"clr-namespace:{RootNs}.Properties"
                Case Else
                    NamespaceValue = $"clr-namespace:{RootNs}.Properties"
            End Select
            Added = AddNamespaceInternal("res", NamespaceValue)
        End If
        Return Added
    End Function

    ''' <summary>
    ''' Resets the project's prefix-to-CLR map before reading the root's declarations, so prefixes
    ''' from a previously processed file do not remain.
    ''' </summary>
    Private Sub ProcessNamespaces(TheRootNode As XElement, NamespaceManager As XmlNamespaceManager)
        mMLProject.MetaData.CreatePrefixClrMap()
        Log("Calling AddNamespaces() for root node")
        AddNamespaces(TheRootNode, NamespaceManager)
    End Sub

    ''' <summary>
    ''' Reads the namespace declarations on one element into the project's prefix map and the
    ''' XmlNamespaceManager, records the special XAML prefixes, and rebuilds the prefix-dependent
    ''' XPath strings and the x:Static pattern; ProcessNodeAsync and GetDeclaredResources also call
    ''' it for nested elements that declare their own prefixes.
    ''' </summary>
    Private Sub AddNamespaces(TheRootNode As XElement, NamespaceManager As XmlNamespaceManager)
        Dim StaticPattern As String

        If TheRootNode Is Nothing Then
            Log("AddNamespaces(): Ignoring RootNode=Nothing")
        ElseIf TheRootNode.Attributes() Is Nothing Then
            Log("AddNamespaces(): Ignoring RootNode.Attributes=Nothing")
        Else
            For Each attr As XAttribute In TheRootNode.Attributes()
                If TheRootNode.GetPrefixOfNamespace(attr.Name.Namespace) = "xmlns" Then
                    If attr.Value.StartsWith("clr-namespace:") Then
                        ' E.g. "clr-namespace:MyApp.Controls;assembly=MyLib" gives CLR namespace
                        ' "MyApp.Controls" and assembly "MyLib"; the first part is cut only at its
                        ' first colon.
                        Dim NamespaceParts() As String = attr.Value.Split(mDelimiterSemiColon)
                        Dim ClrNamespace As String = NamespaceParts(0).Split(mDelimiterColon, 2)(1)
                        Dim AssemblyName As String = Nothing
                        If NamespaceParts.Length > 1 Then
                            ' The first part has no "=", so only "assembly=..." parts set the
                            ' assembly name.
                            For Each NamespacePart As String In NamespaceParts
                                Dim KeyValue() As String = NamespacePart.Split(mDelimiterEquals, 2)
                                If KeyValue(0) = "assembly" Then
                                    AssemblyName = KeyValue(1)
                                End If
                            Next
                        End If
                        If AssemblyName IsNot Nothing Then
                            mMLProject.MetaData.AddToPrefixClrMap(attr.Name.LocalName, ClrNamespace, AssemblyName)
                        Else
                            mMLProject.MetaData.AddToPrefixClrMap(attr.Name.LocalName, ClrNamespace)
                        End If
                        ' The element's prefix for MultiLanguageMarkup becomes Xaml_m_Prefix and
                        ' its namespace xm, used for Hide.Option and Design.Culture.
                        If ClrNamespace = "MultiLanguageMarkup" Then
                            Xaml_m_Prefix = attr.Name.LocalName
                            xm = TheRootNode.GetNamespaceOfPrefix(attr.Name.LocalName)
                        End If
                    ElseIf attr.Value.StartsWith("using:") Then
                        Dim UsingNamespace As String = attr.Value.Split(mDelimiterColon, 2)(1)
                        mMLProject.MetaData.AddToPrefixClrMap(attr.Name.LocalName, UsingNamespace)
                    Else
                        HandleXamlNamespace(TheRootNode, attr.Name.LocalName, attr.Value)
                    End If
                    ' Every prefixed declaration is also registered in the manager, so XPath
                    ' strings can use the file's own prefixes.
                    NamespaceManager.AddNamespace(attr.Name.LocalName, attr.Value)
                ElseIf attr.Name.Namespace = XNamespace.None AndAlso attr.Name.LocalName = "xmlns" Then
                    HandleXamlNamespace(TheRootNode, "", attr.Value)
                    NamespaceManager.AddNamespace("def", attr.Value)
                End If
            Next
        End If

        ' Nothing means no XAML language namespace was seen yet and "x" is assumed; an empty
        ' prefix means it is the default namespace, so names stay unprefixed; otherwise the file's
        ' own prefix is used.
        If Xaml_x_Prefix Is Nothing Then
            StaticPattern = "\{x:Static\s+(?<value>[^\}]+)\}"
            KeyMlPath = "//*[@x:Key='ml']"
            KeyRsPath = "//*[@x:Key='rs']"
            KeyEndsWithMlPath = "//*['_ml' = substring(@x:Key, string-length(@x:Key) - 2)]"
            Path_StartsWith_x_Name_ML = "//*[starts-with(@x:Name,'ML_')]"
            Path_StartsWith_x_Uid_ML = "//*[starts-with(@x:Uid,'ML_')]"
        ElseIf Xaml_x_Prefix.Length = 0 Then
            StaticPattern = "\{Static\s+(?<value>[^\}]+)\}"
            KeyMlPath = "//*[@Key='ml']"
            KeyRsPath = "//*[@Key='rs']"
            KeyEndsWithMlPath = "//*['_ml' = substring(@Key, string-length(@Key) - 2)]"
            Path_StartsWith_x_Name_ML = "//*[starts-with(@Name,'ML_')]"
            Path_StartsWith_x_Uid_ML = "//*[starts-with(@Uid,'ML_')]"
        Else
            StaticPattern = "\{" & Xaml_x_Prefix & ":Static\s+(?<value>[^\}]+)\}"
            KeyMlPath = "//*[@" & Xaml_x_Prefix & ":Key='ml']"
            KeyRsPath = "//*[@" & Xaml_x_Prefix & ":Key='rs']"
            KeyEndsWithMlPath = "//*['_ml' = substring(@" & Xaml_x_Prefix & ":Key, string-length(@" & Xaml_x_Prefix & ":Key) - 2)]"
            Path_StartsWith_x_Name_ML = "//*[starts-with(@" & Xaml_x_Prefix & ":Name,'ML_')]"
            Path_StartsWith_x_Uid_ML = "//*[starts-with(@" & Xaml_x_Prefix & ":Uid,'ML_')]"
        End If
        RegExMarkupExtensionStatic = New Regex(StaticPattern, RegexOptions.IgnoreCase)
    End Sub

    ''' <summary>
    ''' Passes the prefix and URI to the project metadata, then records whether the URI is the WPF
    ''' presentation namespace (xdef, "def" when it is the default) or the XAML language namespace
    ''' (xx and Xaml_x_Prefix); the comparisons ignore case.
    ''' </summary>
    Private Sub HandleXamlNamespace(TheRootNode As XElement, Prefix As String, uri As String)
        mMLProject.MetaData.CopyFromXmlClrMapToPrefixClrMap(Prefix, uri, mMLProject.WindowsStoreApp)
        If String.Compare(uri, "http://schemas.microsoft.com/winfx/2006/xaml/presentation", True) = 0 Then
            If ExtensionMethodsBase.IsNullOrEmpty(Prefix) Then
                Xaml_def_Prefix = "def"
                xdef = TheRootNode.GetDefaultNamespace()
            Else
                Xaml_def_Prefix = Prefix
                xdef = TheRootNode.GetNamespaceOfPrefix(Prefix)
            End If
        ElseIf String.Compare(uri, "http://schemas.microsoft.com/winfx/2006/xaml", True) = 0 Then
            Xaml_x_Prefix = Prefix
            xx = TheRootNode.GetNamespaceOfPrefix(Prefix)
        End If
    End Sub

    ''' <summary>
    ''' Appends "/prefix:Name[i]" where i is the node's 1-based position among same-named siblings;
    ''' e.g. the third Button under a Grid gives ".../def:Button[3]". The root element is looked up
    ''' from the document; when no sibling is the node, the path is returned unchanged.
    ''' </summary>
    Private Function ExtendXPathWithIndexedElement(Node As XElement, XpPrefix As String, LocalName As String, XPathNode As String) As String
        Dim ParentElement As XElement = Node.Parent
        If ParentElement IsNot Nothing Then
            Dim xpChild As String = $"{XpPrefix}:{LocalName}"
            Dim Siblings As IEnumerable(Of XElement) = ParentElement.XPathSelectElements(xpChild, xn)
            For i As Integer = 1 To Siblings.Count
                If Siblings(i - 1) Is Node Then
                    XPathNode = $"{XPathNode}/{XpPrefix}:{LocalName}[{i}]"
                    Exit For
                End If
            Next
        Else
            Dim ParentDocument As XDocument = Node.Document
            If ParentDocument IsNot Nothing Then
                Dim xpChild As String = $"{XpPrefix}:{LocalName}"
                Dim Siblings As IEnumerable(Of XElement) = ParentDocument.XPathSelectElements(xpChild, xn)
                For i As Integer = 1 To Siblings.Count
                    If Siblings(i - 1) Is Node Then
                        XPathNode = $"{XPathNode}/{XpPrefix}:{LocalName}[{i}]"
                        Exit For
                    End If
                Next
            End If
        End If
        Return XPathNode
    End Function

    ''' <summary>
    ''' Appends "/text()[i]" where i counts only text children up to this one; e.g. text, element,
    ''' text gives index 2 for the second text. The path is unchanged when the node is not found.
    ''' </summary>
    Private Function ExtendXPathWithIndexedText(Text As XText, XPathNode As String) As String
        Dim ParentElement As XElement = Text.Parent
        If ParentElement IsNot Nothing Then
            Dim iTextNode As Integer = 0
            For Each ChildNode As XNode In ParentElement.Nodes()
                Dim ChildText As XText = TryCast(ChildNode, XText)
                If ChildText IsNot Nothing Then
                    iTextNode += 1
                    If ChildText Is Text Then
                        XPathNode = $"{XPathNode}/text()[{iTextNode}]"
                        Exit For
                    End If
                End If
            Next
        Else
            Dim ParentDocument As XDocument = Text.Document
            If ParentDocument IsNot Nothing Then
                Dim iTextNode As Integer = 0
                For Each ChildNode As XNode In ParentDocument.Nodes()
                    Dim ChildText As XText = TryCast(ChildNode, XText)
                    If ChildText IsNot Nothing Then
                        iTextNode += 1
                        If ChildText Is Text Then
                            XPathNode = $"{XPathNode}/text()[{iTextNode}]"
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
        Return XPathNode
    End Function

    ''' <summary>
    ''' Writes the edited document back while keeping the original layout: it diffs OriginalText
    ''' against xd.ToString() and applies only the intended edits to the original text.
    ''' </summary>
    Private Sub SaveXmlDocument(Pit As ProjectItem)
        Dim isOpen As Boolean = Pit.IsOpen(EnvDTE.Constants.vsViewKindTextView)
        Dim fileEncoding As System.Text.Encoding = GetEncoding(Pit.FileNames(0))

        Dim ModifiedText As String = xd.ToString()
        Dim dmp As DiffMatchPatch.diff_match_patch = New DiffMatchPatch.diff_match_patch()
        Dim diffs As List(Of DiffMatchPatch.Diff) = dmp.diff_main(OriginalText, ModifiedText)
        For i As Integer = 0 To diffs.Count - 1
            Dim diff = diffs(i)
            ' Whitespace-only deletions come from reserialisation, so they are turned into EQUAL
            ' and the original whitespace survives; a deletion directly followed by an insertion
            ' of "_", of text starting with }" or ending with "{m:Lang" is kept as a real edit.
            If diff.operation = DiffMatchPatch.Operation.DELETE AndAlso String.IsNullOrWhiteSpace(diff.text) Then
                If i < diffs.Count - 1 Then
                    Dim nextDiff = diffs(i + 1)
                    If nextDiff.operation = DiffMatchPatch.Operation.INSERT AndAlso
                            (nextDiff.text = "_" OrElse nextDiff.text.StartsWith("}""") OrElse nextDiff.text.EndsWith("{m:Lang")) Then
                        Continue For
                    End If
                End If
                ' A deletion of a single space is still applied.
                If Not diff.text = " " Then
                    diff.operation = DiffMatchPatch.Operation.EQUAL
                End If
            End If
        Next

        ' patch_apply returns an object array whose first element is the patched text.
        Dim NewText = CStr(CType(dmp.patch_apply(dmp.patch_make(diffs), OriginalText), Object())(0))

        ' An open editor buffer is replaced as a whole and saved through the project item so the
        ' editor shows the new text; otherwise the file is written with the encoding returned by
        ' GetEncoding.
        If isOpen Then
            Dim doc As TextDocument = CType(Pit.Document.Object(), TextDocument)
            doc.StartPoint.CreateEditPoint().ReplaceText(doc.EndPoint, NewText, 0)
            SaveProjectItem(Pit)
        Else
            IO.File.WriteAllText(Pit.FileNames(0), NewText, fileEncoding)
        End If

    End Sub

    ''' <summary>
    ''' Unprefixed Name values are always checked; x:Name and x:Uid only when the XAML namespace is
    ''' known, and a failing XPath there makes that query be skipped. The text after "ML_" is
    ''' parsed, e.g. "ML_0042" gives 42; a suffix that is not an unsigned number throws to the
    ''' caller's Try.
    ''' </summary>
    Private Function GetMaxMLID() As Integer
        ' Start node processing using the query axes
        Dim MaxMLID As Integer = -1
        Dim i As Integer

        Dim xnodes = xd.XPathSelectElements("//*[starts-with(@Name,'ML_')]", xn)
        For Each elem In xnodes
            i = CInt(Convert.ToUInt32(elem.Attribute("Name").Value.Substring(3)))
            If i > MaxMLID Then MaxMLID = i
        Next
        If xx IsNot Nothing Then
            ' check attached properties
            Try
                xnodes = xd.XPathSelectElements(Path_StartsWith_x_Name_ML, xn)
            Catch ex As Exception
                xnodes = Nothing
            End Try
            If xnodes IsNot Nothing Then
                For Each elem In xnodes
                    i = CInt(Convert.ToUInt32(elem.Attribute(xx + "Name").Value.Substring(3)))
                    If i > MaxMLID Then MaxMLID = i
                Next
            End If
            Try
                xnodes = xd.XPathSelectElements(Path_StartsWith_x_Uid_ML, xn)
            Catch ex As Exception
                xnodes = Nothing
            End Try
            If xnodes IsNot Nothing Then
                For Each elem In xnodes
                    i = CInt(Convert.ToUInt32(elem.Attribute(xx + "Uid").Value.Substring(3)))
                    If i > MaxMLID Then MaxMLID = i
                Next
            End If
        End If
        Return MaxMLID
    End Function

    ''' <summary>
    ''' Saves an open editor buffer, then parses the file text into xd and sets RootNode and a fresh
    ''' namespace manager. Whitespace is preserved so node() and text() indexes match the file, and
    ''' line info is kept for row positions. Only an XmlException is caught, shown in a popup, and
    ''' turned into False.
    ''' </summary>
    Private Function LoadXDocmuent(Pit As ProjectItem) As Boolean
        Dim ret As Boolean = True
        Dim doc As EnvDTE.Document = Pit.Document
        If doc IsNot Nothing Then
            If Not doc.Saved Then doc.Save()
        End If
        Try
            OriginalText = System.IO.File.ReadAllText(Pit.FileNames(0), System.Text.Encoding.GetEncoding("ISO-8859-1"))
            xd = XDocument.Parse(OriginalText, LoadOptions.PreserveWhitespace Or LoadOptions.SetLineInfo)
            Dim reader As XmlReader = xd.CreateReader()
            xn = New XmlNamespaceManager(reader.NameTable)
            RootNode = xd.Root
        Catch ex As XmlException
            Dim MsgText As New System.Text.StringBuilder
            MsgText.AppendLine("XAML parse error in:")
            MsgText.AppendLine(Pit.FileNames(0))
            MsgText.AppendLine()
            MsgText.AppendLine(ex.Message)
            Call PopupService.StaticShowMessage("XAML parse error", MsgText.ToString())
            ret = False
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Drops the per-file document and the x-prefix state so the next file starts from its own
    ''' declarations.
    ''' </summary>
    Private Sub FreeSomeStuff()
        RootNode = Nothing
        xn = Nothing
        xd = Nothing
        xx = Nothing
        Xaml_def_Prefix = Nothing
        Xaml_x_Prefix = Nothing
        RegExMarkupExtensionStatic = Nothing
        KeyMlPath = Nothing
        KeyRsPath = Nothing
        KeyEndsWithMlPath = Nothing
        Path_StartsWith_x_Name_ML = Nothing
        OriginalText = Nothing
    End Sub

    Private Sub XPathInXDocument(xp As String, xd As XDocument, xn As XmlNamespaceManager,
                                 ByRef element As XElement, ByRef attribute As XAttribute, ByRef text As XText)
        element = Nothing
        attribute = Nothing
        text = Nothing
        Log("Evaluating XPath {0}", xp)
        Dim indexOfAttribute As Integer = xp.LastIndexOf("/@")
        Dim matchTextNode As Match = RegExXPathText.Match(xp)
        Dim matchNode As Match = RegExXPathNode.Match(xp)
        If indexOfAttribute >= 0 Then
            ' attribute of element
            Dim xpBase As String = xp.Substring(0, indexOfAttribute)
            Dim xpAttr As String = xp.Substring(indexOfAttribute + 2)

            Log("Evaluating XPath {0}", xpBase)
            element = xd.XPathSelectElement(xpBase, xn)
            If element IsNot Nothing Then
                Dim indexOfPrefix As Integer = xpAttr.IndexOf(":")
                If indexOfPrefix >= 0 Then
                    Dim prefix As String = xpAttr.Substring(0, indexOfPrefix)
                    Dim name As String = xpAttr.Substring(indexOfPrefix + 1)
                    ' A prefixed attribute name is resolved through the root element's namespace
                    ' bindings, e.g. "x:Uid" gives the XAML language namespace plus "Uid".
                    attribute = element.Attribute(xd.Root.GetNamespaceOfPrefix(prefix) + name)
                    Return
                Else
                    attribute = element.Attribute(xpAttr)
                    Return
                End If
            End If
        ElseIf xp.EndsWith("/text()") Then
            ' text node
            Dim ParentXpath As String = xp.Substring(0, xp.Length - 7)
            Log("Evaluating XPath {0}", ParentXpath)
            element = xd.XPathSelectElement(ParentXpath, xn)
            If element IsNot Nothing Then
                For Each xRow As XNode In element.Nodes
                    text = TryCast(xRow, XText)
                    If text IsNot Nothing Then
                        Return
                    End If
                Next
            End If
        ElseIf matchTextNode.Success Then
            ' text node
            Dim ParentXpath As String = matchTextNode.Groups("base").Value
            Dim index As Integer = Integer.Parse(matchTextNode.Groups("index").Value)
            Dim iTextNode As Integer = 0

            Log("Evaluating XPath {0}", ParentXpath)
            element = xd.XPathSelectElement(ParentXpath, xn)
            If element IsNot Nothing Then
                For Each xRow As XNode In element.Nodes
                    text = TryCast(xRow, XText)
                    If text IsNot Nothing Then
                        iTextNode += 1
                        If iTextNode = index Then
                            Return
                        End If
                    End If
                Next
            End If
        ElseIf matchNode.Success Then
            ' child node
            Dim ParentXpath As String = matchNode.Groups("base").Value
            Dim index As Integer = Integer.Parse(matchNode.Groups("index").Value)

            Log("Evaluating XPath {0}", ParentXpath)
            element = xd.XPathSelectElement(ParentXpath, xn)
            ' The index is checked against the child count; a text child sets text, while an
            ' element child replaces element, so callers then edit the child element itself.
            If element IsNot Nothing AndAlso index > 0 AndAlso index <= element.Nodes.Count Then
                Dim x = element.Nodes(index - 1)
                text = TryCast(x, XText)
                If text Is Nothing Then
                    element = TryCast(x, XElement)
                End If
            End If
        Else
            element = xd.XPathSelectElement(xp, xn)
        End If

    End Sub

    ''' <summary>
    ''' Declares xmlns:x for the XAML language namespace on the root when the file has none, so
    ''' x:Uid and x:Name attributes can be written.
    ''' </summary>
    Private Sub Check_x_Namespace()
        If Xaml_x_Prefix Is Nothing Then
            Xaml_x_Prefix = "x"
            RootNode.SetAttributeValue(xd.Root.GetNamespaceOfPrefix("xmlns") + Xaml_x_Prefix, "http://schemas.microsoft.com/winfx/2006/xaml")
            xx = RootNode.GetNamespaceOfPrefix(Xaml_x_Prefix)
        End If
    End Sub

    Private Function TransformInlineElement(XamlNode As clsXamlNode, ByRef PropertyText As XText, ByRef ParentElement As XElement) As Boolean
        Dim Transformed As Boolean = False
        If XamlNode.SimpleName = "Inlines" AndAlso PropertyText IsNot Nothing Then
            Dim NewXPath As String = Nothing
            Dim RunElement As New XElement(xdef + "Run")
            If mMLProject.WindowsStoreApp Then
                RunElement.SetAttributeValue(xx + "Uid", XamlNode.Uid)
                NewXPath = String.Format("/{0}:Run[@{1}:Uid=""{2}""]/node()[1]", Xaml_def_Prefix, Xaml_x_Prefix, XamlNode.Uid)
            Else
                RunElement.SetAttributeValue(xx + "Name", XamlNode.ControlName)
                NewXPath = String.Format("/{0}:Run[@{1}:Name=""{2}""]/node()[1]", Xaml_def_Prefix, Xaml_x_Prefix, XamlNode.ControlName)
            End If
            RunElement.Value = XamlNode.OriginalText
            PropertyText.AddAfterSelf(RunElement)
            PropertyText.Remove()
            ' The ByRef arguments now refer to the Run and its text, so the caller's later steps
            ' act on the new element.
            PropertyText = CType(RunElement.Nodes(0), XText)
            XamlNode.XPath = RegExXPathNodeReplace.Replace(XamlNode.XPath, NewXPath)
            XamlNode.SimpleName = "Text"
            ParentElement = RunElement
            Transformed = True
        End If
        Return Transformed
    End Function

    ''' <summary>
    ''' Finds the property StaticProperty in the project's code model and reads its text from the
    ''' resx file next to the property's source file, named by the source file name up to its first
    ''' dot, e.g. "Resources.Designer.vb" gives "Resources.resx". PropertyFound is True only when
    ''' the resx loaded; the text comes from GetStringFromResourceSet.
    ''' </summary>
    Private Sub FindStaticProperty2(StaticProperty As String, ByRef ResourceFile As String, ByRef ResourceName As String, ByRef PropertyText As String, ByRef PropertyFound As Boolean)
        ResourceFile = Nothing
        ResourceName = Nothing
        PropertyText = Nothing
        PropertyFound = False
        Dim Elem As EnvDTE.CodeElement = RecursiveFindCodeElement(StaticProperty, vsCMElement.vsCMElementProperty, mFoc.MLProject.Project.CodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, True, 0)
        If Elem IsNot Nothing Then
            Dim ItemPath As String = Elem.ProjectItem.FileNames(0)
            Dim ItemDir As String = IO.Path.GetDirectoryName(ItemPath)
            Dim FileName As String = IO.Path.GetFileName(ItemPath).Split(mDelimiterDot, 2)(0) + ".resx"
            Dim ResFile As String = ItemDir & "\" & FileName
            If IO.File.Exists(ResFile) Then
                ' The cached set is kept when the same resx is asked for again and replaced when
                ' another file is needed.
                If mResSet IsNot Nothing Then
                    If mResxFilePath <> ResFile Then
                        mResSet.Dispose()
                        mResSet = Nothing
                    End If
                End If
                If mResSet Is Nothing Then
                    Using rr As ResXResourceReader = New ResXResourceReader(ResFile, mFoc.MLProject.TypeResolver)
                        If rr IsNot Nothing Then
                            rr.BasePath = ItemDir
                            Try
                                ' Any error while reading the resx is logged and leaves the set
                                ' Nothing, so the property counts as not found.
                                mResSet = New ResourceSet(rr)
                                mResxFilePath = ResFile
                                Log("Resx file opened: {0}", ResFile)
                            Catch ex As Exception
                                mResSet = Nothing
                                Log("Exception reading resx file: {0}", ResFile)
                                Log(ex.GetType.ToString)
                                Log(ex.Message)
                                Log(ex.StackTrace)
                            End Try
                        Else
                            Log("Failed to open resx file: {0}", ResFile)
                        End If
                    End Using
                End If

                If mResSet IsNot Nothing Then
                    PropertyFound = True
                    ResourceName = Elem.Name
                    ResourceFile = FileName
                    PropertyText = GetStringFromResourceSet(mResSet, Elem.Name)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the document recursively and adds rows to the component row. For an element it works
    ''' out the type and property, the hide state and the XPath, adds attribute rows, recurses into
    ''' child nodes and adds inferred rows; for a text node it adds a row when the parent property
    ''' takes text. Only the root call returns the component row; others return Nothing.
    ''' </summary>
    Private Async Function ProcessNodeAsync(Node As XNode, ParentTypeFullName As String, ParentElementName As String, ParentNode As clsLanguageGridRow,
                                            ControlName As String, UidName As String, LocalName As String, XPathNode As String,
                                            IsXamlResource As Boolean, HideTree As Boolean, HideParentNode As Boolean) As Task(Of clsLanguageGridRow)
        Dim ComponentNode As clsLanguageGridRow = Nothing
        Dim ElementNode As XElement = TryCast(Node, XElement)
        Dim TextNode As XText = TryCast(Node, XText)
        Dim LineInfo As IXmlLineInfo = Node
        Dim HideNode As Boolean = HideTree

        If ElementNode IsNot Nothing Then
            LocalName = ElementNode.Name.LocalName
            Dim Prefix As String = ElementNode.GetPrefixOfNamespace(ElementNode.Name.Namespace)
            Dim XpPrefix As String = Prefix
            Dim TypeFullName As String = ""
            Dim PropertyName As String = "Content"
            ' Unprefixed elements are in the default namespace, which XPath strings address
            ' through "def".
            If String.IsNullOrEmpty(Prefix) Then
                Prefix = ""
                XpPrefix = "def"
            End If
            ' An element whose prefix has no CLR mapping may declare it itself; its declarations
            ' are processed before lookups. The root is skipped because ProcessNamespaces already
            ' did it.
            If ParentTypeFullName.HasContent() AndAlso Not mMLProject.MetaData.PrefixClrMapContainsKey(Prefix) Then
                Log("Calling AddNamespaces() for node {0}", ElementNode.Name.LocalName)
                AddNamespaces(ElementNode, xn)
            End If
            If xm IsNot Nothing Then
                Dim HideAttr As XAttribute = ElementNode.Attribute(xm + "Hide.Option")
                ' "node" hides this element's rows, "tree" also hides everything below, and "none"
                ' stops an inherited tree hide for the descendants; the element itself keeps the
                ' hide state it inherited.
                If HideAttr IsNot Nothing Then
                    If HideAttr.Value = "node" Then
                        HideNode = True
                    ElseIf HideAttr.Value = "tree" Then
                        HideNode = True
                        HideTree = True
                    ElseIf HideAttr.Value = "none" Then
                        HideTree = False
                    End If
                End If
            End If

            If ParentNode Is Nothing Then
                ' root element of the file
                TypeFullName = mMLProject.MetaData.GetTypeFullNameForPrefixAndTypeName(Prefix, LocalName)
                ' Application and FlowDocument roots produce no component row, so the scan returns
                ' Nothing for them.
                If String.Compare(TypeFullName, "System.Windows.Application", True) = 0 OrElse
                        String.Compare(TypeFullName, "System.Windows.Documents.FlowDocument", True) = 0 Then
                    Return ComponentNode
                End If
                ' The component row is found or created under the project's controls root and
                ' starts collapsed.
                ParentNode = FindOrCreateEmptyComponentNode(mFoc.MLProject.RootNodeControls.Nodes, mFoc.MainFile)
                SetComponentNodeImageControls(ParentNode, TypeFullName)
                Await CollapseOnMainThreadAsync(ParentNode)
                ComponentNode = ParentNode
                XPathNode = ExtendXPathWithIndexedElement(ElementNode, XpPrefix, LocalName, "")
                ' The "B" prefix gives XAML components their own group when rows are sorted.
                ParentNode.SortKey = "B" & mCompName
                If Not mMLProject.WindowsStoreApp Then
                    ' For non-store projects the root element's own attributes also become rows.
                    Await AddAttributeNodesAsync(ElementNode, ParentNode, TypeFullName, XPathNode, "", Nothing, LocalName, IsXamlResource, HideNode)
                End If
            ElseIf mMLProject.MetaData.PrefixClrMapContainsKey(Prefix) Then
                ' A property element is named after its parent, e.g. "Button.Content" under
                ' "Button" gives the property "Content" on the Button's type; its XPath step has
                ' no index.
                If ElementNode.Parent IsNot Nothing AndAlso LocalName.StartsWith(ElementNode.Parent.Name.LocalName & ".") Then
                    ' property element
                    Log("XAML property node {0}", LocalName)
                    PropertyName = LocalName.Substring(ElementNode.Parent.Name.LocalName.Length + 1)
                    TypeFullName = ParentTypeFullName
                    XPathNode = String.Format("{0}/{1}:{2}", XPathNode, XpPrefix, LocalName)
                    ' Keys declared in a Resources section join FileResourcesMap, and rows below
                    ' it are flagged as resource rows.
                    If PropertyName = "Resources" Then
                        GetDeclaredResources(ElementNode, FileResourcesMap)
                        IsXamlResource = True
                    End If
                ElseIf LocalName.Contains(".") Then
                    ' attached property
                    Dim NameParts() As String = LocalName.Split(mDelimiterDot, 2)
                    TypeFullName = mMLProject.MetaData.GetTypeFullNameForPrefixAndTypeName(Prefix, NameParts(0))
                    If ExtensionMethodsBase.IsNullOrEmpty(TypeFullName) Then
                        Log("Could not find type information for attached property {0}{1}{2}", Prefix, If(Prefix.HasContent(), ":", ""), LocalName)
                    End If
                    PropertyName = NameParts(1)
                    XPathNode = String.Format("{0}/{1}:{2}", XPathNode, XpPrefix, LocalName)
                Else
                    TypeFullName = mMLProject.MetaData.GetTypeFullNameForPrefixAndTypeName(Prefix, LocalName)
                    If TypeFullName.HasContent() Then
                        Log("XAML node {0} type {1}", LocalName, TypeFullName)
                        ' Text content of a plain element belongs to the type's default property,
                        ' looked up here.
                        PropertyName = mMLProject.MetaData.DefaultPropertyName(TypeFullName)
                        ' An unprefixed Name is tried before x:Name.
                        Dim NameAttr As XAttribute = ElementNode.Attribute("Name")
                        Dim UidAttr As XAttribute = If(xx Is Nothing, Nothing, ElementNode.Attribute(xx + "Uid"))
                        Dim IsXName As Boolean = False
                        If NameAttr Is Nothing AndAlso xx IsNot Nothing Then
                            NameAttr = ElementNode.Attribute(xx + "Name")
                            IsXName = True
                        End If
                        UidName = UidAttr?.Value
                        ControlName = NameAttr?.Value
                        ' The XPath step prefers x:Uid, then Name, then the sibling index, e.g.
                        ' "/def:Window[1]/def:Button[@x:Uid=\"ML_0002\"]"; a Name step is prefixed
                        ' with x only when the value came from x:Name.
                        If UidName IsNot Nothing Then
                            XPathNode = String.Format("{0}/{1}:{2}[@{3}:Uid=""{4}""]", XPathNode, XpPrefix, LocalName, Xaml_x_Prefix, UidName)
                        ElseIf ControlName IsNot Nothing Then
                            XPathNode = String.Format("{0}/{1}:{2}[@{3}Name=""{4}""]", XPathNode, XpPrefix, LocalName, If(IsXName, Xaml_x_Prefix & ":", ""), ControlName)
                        Else
                            XPathNode = ExtendXPathWithIndexedElement(ElementNode, XpPrefix, LocalName, XPathNode)
                        End If
                        ' When the path does not select this very node, for example because
                        ' another element has the same Name, no attribute rows are added, yet the
                        ' children are still walked.
                        If xd.XPathSelectElement(XPathNode, xn) IsNot Node Then
                            Log("Skipping node which does not match XPath {0}", XPathNode)
                        Else
                            Await AddAttributeNodesAsync(ElementNode, ParentNode, TypeFullName, XPathNode, ControlName, UidName, LocalName, IsXamlResource, HideNode)
                        End If
                    End If
                End If
            Else
                Log("No entries in Prefix to CLR-Namespace map for {0}", If(Prefix.HasContent(), Prefix, "<empty>"))
                XPathNode = ExtendXPathWithIndexedElement(ElementNode, XpPrefix, LocalName, XPathNode)
            End If

            ' An Inlines property with a single child node is treated as Text when the type has a
            ' Text property.
            If PropertyName = "Inlines" AndAlso ElementNode.Nodes().Count = 1 Then
                Dim IsProperty As Boolean = False
                Dim IsString As Boolean = False
                Dim IsObject As Boolean = False
                Dim IsInlines As Boolean = False
                mMLProject.MetaData.PropertyInfo(TypeFullName, "Text", IsProperty, IsString, IsObject, IsInlines)
                If IsProperty Then
                    PropertyName = "Text"
                End If
            End If

            ' Children inherit this element's type, property, names and XPath; every row goes
            ' directly under the component row, whatever the nesting depth.
            For Each ChildNode As XNode In ElementNode.Nodes()
                Await ProcessNodeAsync(ChildNode, TypeFullName, PropertyName, ParentNode, ControlName, UidName, LocalName, XPathNode, IsXamlResource, HideTree, HideNode)
            Next
            Await GetInferredAttributesAsync(ElementNode, ParentNode, TypeFullName, XPathNode, ControlName, UidName, LocalName, IsXamlResource)

        ElseIf TextNode IsNot Nothing Then
            Log("XAML text node {0}", TextNode.Value)
            HideNode = HideParentNode
            ' Text outside a typed element, such as whitespace at the root level, is ignored.
            If ParentTypeFullName.Length > 0 Then
                Dim IsProperty As Boolean = False
                Dim IsString As Boolean = False
                Dim IsObject As Boolean = False
                Dim IsInlines As Boolean = False
                mMLProject.MetaData.PropertyInfo(ParentTypeFullName, ParentElementName, IsProperty, IsString, IsObject, IsInlines)
                Log("Property {0} Type {1}", ParentElementName, ParentTypeFullName)
                ' Only text assigned to a string, object or Inlines property becomes a row.
                If IsProperty AndAlso (IsString OrElse IsObject OrElse IsInlines) Then
                    ' The step is node()[k], with k the 1-based position among all child nodes,
                    ' e.g. text after an element and a comment gives node()[3]; XPathInXDocument
                    ' resolves the same form.
                    Dim TextXPath As String = String.Format("{0}/node()[{1}]", XPathNode, TextNode.NodesBeforeSelf().Count + 1)
                    Dim NodeText As String = TextNode.Value
                    ' Whitespace is trimmed and runs are collapsed, e.g. "  Hello\r\n   World "
                    ' gives "Hello World"; text that is only whitespace adds no row.
                    NodeText = NodeText.Trim()
                    NodeText = Regex.Replace(NodeText, "\s+", " ")
                    If NodeText.HasContent() Then
                        If IsInlines Then
                            ' Inline text gets a fresh id as its control name, e.g. 12 gives
                            ' "ML_0012"; the format pads to four digits and longer numbers keep
                            ' all their digits.
                            ControlName = String.Format("ML_{0:0000}", Await mMLProject.NextMLIdForXamlAsync())
                            Dim SimpleName As String = "Text"
                            Dim InlineNode As New clsXamlNode(enumNodeType.ntSimplePropertyDisabled, mFoc.MLProject, SimpleName, mCompName, mFoc.MainFile)
                            InlineNode.AddTextNodeInlineElement(ParentTypeFullName, ControlName, LocalName, ParentElementName, NodeText, TextXPath, LineInfo, NodeText.Length, IsXamlResource)
                            ParentNode.Nodes.Add(InlineNode)
                        Else
                            Dim TextXamlNode As New clsXamlNode(enumNodeType.ntSimplePropertyDisabled, mFoc.MLProject, ParentElementName, mCompName, mFoc.MainFile)
                            Await TextXamlNode.AddTextNodeWithTextAsync(ResourcesForWindowsStoreScan, ParentTypeFullName, ControlName, UidName, LocalName, ParentElementName, NodeText, TextXPath, LineInfo, NodeText.Length, IsXamlResource, HideNode)
                            ParentNode.Nodes.Add(TextXamlNode)
                        End If
                    End If
                End If
            End If
            Log("XAML text node done")
        End If

        Return ComponentNode
    End Function

    ''' <summary>
    ''' Adds a row for each attribute that is a property of the type other than Name or Uid. Markup
    ''' extensions become rows only when recognised: x:Static to a numbered id or a resx property, a
    ''' Binding to a StaticResource, or {m:Lang ...}. Plain values become rows unless empty or
    ''' numeric, and boolean or colour values are added hidden.
    ''' </summary>
    Private Async Function AddAttributeNodesAsync(Node As XElement, ComponentNode As clsLanguageGridRow, TypeFullName As String, XPathNode As String,
                                                  ControlName As String, UidName As String, LocalName As String,
                                                  IsXamlResource As Boolean, HideNode As Boolean) As Task
        For Each attr As XAttribute In Node.Attributes()
            Dim AttrName As String = attr.Name.LocalName
            Dim AttrValue As String = attr.Value
            Dim IsProperty As Boolean = False
            Dim IsString As Boolean = False
            Dim IsObject As Boolean = False
            Dim IsInlines As Boolean = False
            Dim LineInfo As IXmlLineInfo = attr

            Dim MatchName As Match = RegExAttributeNameWithPrefix.Match(attr.ToString())
            If MatchName.Success Then
                AttrName = MatchName.Groups("attrname").Value
            End If
            ' PropertyInfo tells whether the name is a property of the type and whether it takes a
            ' string, an object or inlines.
            mMLProject.MetaData.PropertyInfo(TypeFullName, AttrName, IsProperty, IsString, IsObject, IsInlines)
            If String.Compare(AttrName, "Name", True) <> 0 AndAlso String.Compare(AttrName, "Uid", True) <> 0 AndAlso IsProperty Then
                Log("Property {0}", AttrName)
                Dim xpAttr As String = XPathNode & "/@" & AttrName
                If AttrValue.StartsWith("{") AndAlso AttrValue.EndsWith("}") Then
                    Log("Detected markup extension {0}", AttrValue)
                    Dim MatchStatic As Match = RegExMarkupExtensionStatic.Match(AttrValue)
                    If MatchStatic.Success Then
                        Dim StaticValue As String = MatchStatic.Groups("value").Value
                        ' "p:Resources.Title" splits at the first colon into the prefix "p" and
                        ' "Resources.Title"; a value without a prefix gives one part and is
                        ' skipped.
                        Dim StaticParts() As String = StaticValue.Split(mDelimiterColon, 2)
                        Log("Matched to static reference {0}", StaticValue)
                        If StaticParts.Length > 1 Then
                            Dim StringID As Integer = -1
                            Dim MatchResource As Match = RegExMultiLangResource.Match(StaticParts(1))
                            If MatchResource.Success Then
                                ' E.g. "MultiLang._42" gives id 42; a number too large for Integer
                                ' leaves -1 and the next branch is taken.
                                If Not Integer.TryParse(MatchResource.Groups("id").Value, StringID) Then
                                    StringID = -1
                                End If
                                Log("Matched to multilanguage with StringID = {0}", StringID)
                            End If
                            If StringID <> -1 Then
                                Dim XamlNode As New clsXamlNode(enumNodeType.ntSimpleProperty, mFoc.MLProject, AttrName, mCompName, ComponentNode.File)
                                Await XamlNode.AddTextNodeWithStringIDAsync(TypeFullName, ControlName, UidName, LocalName, AttrName, xpAttr, StringID, LineInfo, attr.ToString().Length, IsXamlResource, clsXamlNode.XamlLocalizationMethod.XStatic)
                                ComponentNode.Nodes.Add(XamlNode)
                                mMLProject.Set_OldStyleXamlLocalization()
                            Else
                                ' The prefix is resolved on the element, so declarations on it or
                                ' its ancestors count.
                                Dim StaticNamespace As XNamespace = Node.GetNamespaceOfPrefix(StaticParts(0))
                                If StaticNamespace Is Nothing Then
                                    Log("Node.GetNamespaceOfPrefix(""{0}"") returned null", StaticParts(0))
                                Else
                                    Dim StaticProperty As String = Nothing
                                    Dim NamespaceName As String = StaticNamespace.NamespaceName
                                    Log("Namespace {0} translated to {1}", StaticParts(0), NamespaceName)
                                    Dim iColon As Integer = NamespaceName.IndexOf(":"c)
                                    If iColon >= 0 Then
                                        ' The text after the first colon of the namespace plus the
                                        ' member gives the lookup name, e.g.
                                        ' "clr-namespace:MyApp.My.Resources" and "Resources.Title"
                                        ' give "MyApp.My.Resources.Resources.Title".
                                        StaticProperty = NamespaceName.Substring(iColon + 1) & "." & StaticParts(1)
                                    End If
                                    If StaticProperty IsNot Nothing Then
                                        Dim ResourceFile As String = Nothing
                                        Dim ResourceName As String = Nothing
                                        Dim PropertyText As String = Nothing
                                        Dim PropertyFound As Boolean = False
                                        FindStaticProperty2(StaticProperty, ResourceFile, ResourceName, PropertyText, PropertyFound)
                                        If PropertyFound Then
                                            Log("Static property {0} translated to text {1}", StaticProperty, PropertyText)
                                            Dim XamlNode As New clsXamlNode(enumNodeType.ntSimpleProperty, mFoc.MLProject, AttrName, mCompName, ComponentNode.File)
                                            Await XamlNode.AddTextNodeWithResourceNameAsync(TypeFullName, ControlName, UidName, LocalName, ResourceFile, ResourceName, AttrName, PropertyText, xpAttr, LineInfo, attr.ToString().Length, IsXamlResource, clsXamlNode.XamlLocalizationMethod.XStatic)
                                            ComponentNode.Nodes.Add(XamlNode)
                                            mMLProject.Set_OldStyleXamlLocalization()
                                        Else
                                            Log("Static property {0} not found", StaticProperty)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else
                        Dim MatchBinding As Match = RegExMarkupExtensionBinding.Match(AttrValue)
                        If MatchBinding.Success Then
                            Dim BindingProperty As String = MatchBinding.Groups("prop").Value
                            Dim BindingKey As String = MatchBinding.Groups("key").Value
                            Log("Matched to binding Property={0}, Key={1}", BindingProperty, BindingKey)
                            Dim StringID As Integer = -1
                            ' A binding to the key "ml" whose path is "_" plus a number is an
                            ' old-style id, e.g. path "_17" gives 17.
                            If BindingKey = "ml" AndAlso BindingProperty.StartsWith("_") Then
                                If Not Integer.TryParse(BindingProperty.Substring(1), StringID) Then
                                    StringID = -1
                                End If
                                Log("Matched to multilanguage with StringID = {0}", StringID)
                            End If
                            If StringID <> -1 Then
                                Dim XamlNode As New clsXamlNode(enumNodeType.ntSimpleProperty, mFoc.MLProject, AttrName, mCompName, ComponentNode.File)
                                Await XamlNode.AddTextNodeWithStringIDAsync(TypeFullName, ControlName, UidName, LocalName, AttrName, xpAttr, StringID, LineInfo, attr.ToString().Length, IsXamlResource, clsXamlNode.XamlLocalizationMethod.Binding)
                                ComponentNode.Nodes.Add(XamlNode)
                                mMLProject.Set_OldStyleXamlLocalization()
                            ElseIf FileResourcesMap.ContainsKey(BindingKey) Then
                                Dim StaticProperty As String = FileResourcesMap(BindingKey) & "." & BindingProperty
                                Dim ResourceFile As String = Nothing
                                Dim ResourceName As String = Nothing
                                Dim PropertyText As String = Nothing
                                Dim PropertyFound As Boolean = False
                                Log("Looking for property={0}", StaticProperty)
                                FindStaticProperty2(StaticProperty, ResourceFile, ResourceName, PropertyText, PropertyFound)
                                If PropertyFound Then
                                    Log("property={0} translated to {1}", StaticProperty, PropertyText)
                                    Dim XamlNode As New clsXamlNode(enumNodeType.ntSimpleProperty, mFoc.MLProject, AttrName, mCompName, ComponentNode.File)
                                    Await XamlNode.AddTextNodeWithResourceNameAsync(TypeFullName, ControlName, UidName, LocalName, ResourceFile, ResourceName, AttrName, PropertyText, xpAttr, LineInfo, attr.ToString().Length, IsXamlResource, clsXamlNode.XamlLocalizationMethod.Binding)
                                    ComponentNode.Nodes.Add(XamlNode)
                                    mMLProject.Set_OldStyleXamlLocalization()
                                End If
                            End If
                        Else
                            Dim MatchLang As Match = RegExMarkupExtensionLang.Match(AttrValue)
                            If MatchLang.Success Then
                                Dim ResName As String = MatchLang.Groups("res").Value
                                Log("Matched to m:Lang resource={0}", ResName)
                                Dim ResMap As Dictionary(Of String, ResourceString) = Nothing
                                Dim ResString As ResourceString = Nothing
                                ' When the project's resource maps lack the name, the row still
                                ' gets added with the resource name as its text and the project's
                                ' named-resource file as its file.
                                Dim ResText As String = ResName
                                Dim ResFileName As String = mMLProject.FileForNamedResources
                                If mMLProject.NamespaceResourceMap.TryGetValue(mMLProject.NamespaceForNamedResources, ResMap) Then
                                    If ResMap.TryGetValue(ResName, ResString) Then
                                        ResText = ResString.Text
                                        ResFileName = ResString.ResourceFile.Filename
                                        Log("Resource {0} translated to text {1}", ResName, ResText)
                                    Else
                                        Log("Resource {0} not found", ResName)
                                    End If
                                Else
                                    Log("Resources for {0} not found", mMLProject.NamespaceForNamedResources)
                                End If
                                Dim XamlNode As New clsXamlNode(enumNodeType.ntSimpleProperty, mFoc.MLProject, AttrName, mCompName, ComponentNode.File)
                                Await XamlNode.AddTextNodeWithResourceNameAsync(TypeFullName, ControlName, UidName, LocalName, ResFileName, ResName, AttrName, ResText, xpAttr, LineInfo, attr.ToString().Length, IsXamlResource, clsXamlNode.XamlLocalizationMethod.MarkupExtension)
                                ComponentNode.Nodes.Add(XamlNode)
                            End If
                        End If
                    End If
                ElseIf ExtensionMethodsBase.IsNullOrEmpty(AttrValue) Then
                    Log("Ignoring property={0} with empty string", AttrName)
                ElseIf modGlobal.IsNumeric(AttrValue) Then
                    Log("Ignoring property={0} with numeric value {1}", AttrName, AttrValue)
                ElseIf IsString OrElse IsObject Then
                    If IsString Then
                        Log("String property={0} with text {1}", AttrName, AttrValue)
                    ElseIf IsObject Then
                        Log("Object property={0} with text {1}", AttrName, AttrValue)
                    End If
                    Dim HideProperty As Boolean = HideNode
                    ' Boolean and colour values still become rows, but hidden ones.
                    If modGlobal.IsBoolean(AttrValue) Then
                        Log("Hiding property={0} with boolean value {1}", AttrName, AttrValue)
                        HideProperty = True
                    ElseIf modGlobal.IsColor(AttrValue) Then
                        Log("Hiding property={0} with colour value {1}", AttrName, AttrValue)
                        HideProperty = True
                    End If
                    Dim XamlNode As New clsXamlNode(enumNodeType.ntSimplePropertyDisabled, mFoc.MLProject, AttrName, mCompName, ComponentNode.File)
                    Await XamlNode.AddTextNodeWithTextAsync(ResourcesForWindowsStoreScan, TypeFullName, ControlName, UidName, LocalName, AttrName, AttrValue, xpAttr, LineInfo, attr.ToString().Length, IsXamlResource, HideProperty)
                    ComponentNode.Nodes.Add(XamlNode)
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' For projects flagged WindowsStoreApp, adds a row for each resource stored under the
    ''' element's Uid whose property has no row yet, since such values come from the resource file
    ''' and not from an attribute. The search covers every row of the component, matching Uid and
    ''' property.
    ''' </summary>
    Private Async Function GetInferredAttributesAsync(Node As XElement, ComponentNode As clsLanguageGridRow, TypeFullName As String, XPathNode As String,
                                                      ControlName As String, UidName As String, LocalName As String, IsXamlResource As Boolean) As Task
        If mMLProject.WindowsStoreApp AndAlso UidName.HasContent() AndAlso ResourcesForWindowsStoreScan.ContainsKey(UidName) Then
            For Each InferredResource As Tuple(Of String, String) In ResourcesForWindowsStoreScan(UidName)
                Dim Found As Boolean = False
                For Each ChildRow As clsLanguageGridRow In ComponentNode.Nodes
                    Dim ChildNode As clsXamlNode = TryCast(ChildRow, clsXamlNode)
                    If ChildNode IsNot Nothing AndAlso ChildNode.Uid = UidName AndAlso ChildNode.SimpleName = InferredResource.Item1 Then
                        Found = True
                        Exit For
                    End If
                Next
                If Not Found Then
                    Dim LineInfo As IXmlLineInfo = Node
                    ' The length defaults to the element's markup length; when the next node
                    ' starts on the same line it becomes the distance between the two starts, e.g.
                    ' positions 5 and 40 give 35.
                    Dim Length As Integer = Node.ToString().Length
                    Dim NextLineInfo As IXmlLineInfo
                    If Node.NextNode IsNot Nothing Then
                        NextLineInfo = Node.NextNode
                        If LineInfo IsNot Nothing AndAlso NextLineInfo IsNot Nothing AndAlso LineInfo.LineNumber = NextLineInfo.LineNumber Then
                            Length = NextLineInfo.LinePosition - LineInfo.LinePosition
                        End If
                    End If
                    Dim InferredNode As New clsXamlNode(enumNodeType.ntSimplePropertyDisabled, mFoc.MLProject, InferredResource.Item1, mCompName, ComponentNode.File)
                    ' The resource name is "Uid.Property", the same form
                    ' GetResourcesForWindowsStoreScan split into key and property.
                    Await InferredNode.AddTextNodeWithResourceNameAsync(TypeFullName, ControlName, UidName, LocalName, mMLProject.FileForNamedResources, UidName & "." & InferredResource.Item1, InferredResource.Item1, InferredResource.Item2, XPathNode, LineInfo, Length, IsXamlResource, clsXamlNode.XamlLocalizationMethod.Inferred)
                    ComponentNode.Nodes.Add(InferredNode)
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Gives the row a Uid from the next free id when it has none and sets its resource, full and
    ''' display names to "Uid.Property"; the root element is skipped since its parent is not an
    ''' element. An x:Uid is written only when the element has none, and the return value tells
    ''' whether one was added.
    ''' </summary>
    Private Async Function MakeSureElementHasNameAsync(ElementNode As XElement, XamlNode As clsXamlNode) As Task(Of Boolean)
        Dim Changed As Boolean = False
        If ElementNode IsNot Nothing AndAlso ElementNode.Parent IsNot Nothing AndAlso ElementNode.Parent.NodeType <> XmlNodeType.Document Then
            If ExtensionMethodsBase.IsNullOrEmpty(XamlNode.Uid) Then
                XamlNode.Uid = String.Format("ML_{0:0000}", Await mMLProject.NextMLIdForXamlAsync())
            End If
            XamlNode.ResourceName = XamlNode.Uid & "." & XamlNode.SimpleName
            XamlNode.FullName = XamlNode.ResourceName
            XamlNode.Name = XamlNode.ResourceName
            If ElementNode.Attribute(xx + "Uid") Is Nothing Then
                ElementNode.SetAttributeValue(xx + "Uid", XamlNode.Uid)
                Changed = True
            End If
        End If
        Return Changed
    End Function

#End Region

End Class
