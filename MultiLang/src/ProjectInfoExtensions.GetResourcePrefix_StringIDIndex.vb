' Extension methods on ProjectInfoEx that keep per-project side data in ExtensionData(p) and
' StringIDIndex(p). That data covers sets of non-string named resources, an index from string IDs
' to language-grid rows, and case-sensitive and case-insensitive duplicate flags for
' original-language texts. Other methods remove duplicate rows from the cached scan-result tables,
' then turn their constraints back on. GetResourcePrefix works out the namespace, using and prefix
' parts of the resource class for a project item, and may write a default CustomTool back to that
' item. Callers must keep the index in step: re-adding a row after its ID changes needs the old
' ID, and removing a row also removes its children.
Imports System.Runtime.CompilerServices
Imports System.Collections.Generic
Imports MultiLangCommon
Imports MultiLangProject
Imports EnvDTE
Imports VSLangProj
Imports System.IO
Imports MultiLangBase
Partial Public Module ProjectInfoExtensions
 ''' <summary>
 ''' Creates the set on first request and stores it under the key, so every later caller with the
 ''' same key gets and fills the same HashSet instance.
 ''' </summary>
 <Extension()>
 Public Function GetOrCreateNonStringResSetForNamedResources(p As ProjectInfoEx, KeyForNamedResources As String) As HashSet(Of String)
  Dim ret As HashSet(Of String) = Nothing
  If ExtensionData(p).NSNonStringResSet.ContainsKey(KeyForNamedResources) Then
   ret = ExtensionData(p).NSNonStringResSet(KeyForNamedResources)
  Else
   ret = New HashSet(Of String)
   ExtensionData(p).NSNonStringResSet.Add(KeyForNamedResources, ret)
  End If
  Return ret
 End Function
 ''' <summary>
 ''' Uses the project's default named-resource key from KeyForNamespaceForNamedResources, so it
 ''' shares one map with the two-argument overload.
 ''' </summary>
 <Extension()>
 Public Function GetOrCreateResMapForNamedResources(p As ProjectInfoEx) As Dictionary(Of String, ResourceString)
  Return GetOrCreateResMapForNamedResources(p, KeyForNamespaceForNamedResources(p))
 End Function
 <Extension()>
 Public Function GetOrCreateNonStringResSetForNamedResources(p As ProjectInfoEx) As HashSet(Of String)
  Return GetOrCreateNonStringResSetForNamedResources(p, KeyForNamespaceForNamedResources(p))
 End Function
 ''' <summary>
 ''' Rebuilds the function list from the project code model only when the project is not managed
 ''' code; for managed projects the stored list is left as it was.
 ''' </summary>
 <Extension()>
 Public Sub GetFunctionsInSourceFiles(p As ProjectInfoEx)
  If Not p.ManagedCode Then
   ExtensionData(p).FuntionsInSourceFile = clsFileCodeInfo.InitFromProjectCodeModel(p.Project)
  End If
 End Sub
 ''' <summary>
 ''' Compares the tag strings directly. The CultureInfo and MyCultureInfo overloads both reduce to
 ''' this by passing the culture name, e.g. "en-US".
 ''' </summary>
 <Extension()>
 Public Function IsOriginalLanguage(p As ProjectInfoEx, IetfTag As String) As Boolean
  Return p.OriginalIetfTag = IetfTag
 End Function
 <Extension()>
 Public Function IsOriginalLanguage(p As ProjectInfoEx, ci As System.Globalization.CultureInfo) As Boolean
  Return IsOriginalLanguage(p, ci.Name)
 End Function

 <Extension()>
 Public Function IsOriginalLanguage(p As ProjectInfoEx, mci As MyCultureInfo) As Boolean
  Return IsOriginalLanguage(p, mci.CultureInfo)
 End Function
 ''' <summary>
 ''' Flags grid rows whose original-language text repeats. Take the texts "Save", "SAVE", "Save":
 ''' dups holds "SAVE", so all three IDs go into the case-insensitive list. ddups holds "Save", so
 ''' only the two exact matches go into the case-sensitive list.
 ''' </summary>
 <Extension()>
 Public Sub CheckForInconsistentCase(p As ProjectInfoEx)
  Dim origTrans = p.TranslationStore.TranslationsForLang(p.OriginalIetfTag, MultiLangProjectDatabase.ITranslationStore.SortTranslations.stNone)
  ' Null and empty texts are left out, so blank entries are never reported as duplicates.
  Dim dups = (From Translation In origTrans
              Where Not String.IsNullOrEmpty(Translation.Text)
              Group Translation By UCText = Translation.Text.ToUpper Into Group
              Where Group.Count > 1).Select(Function(g) g.UCText)
  Dim ddups = (From Translation In origTrans
               Where Not String.IsNullOrEmpty(Translation.Text)
               Group Translation By Text = Translation.Text Into Group
               Where Group.Count > 1).Select(Function(g) g.Text)

  ' The null guard keeps ToUpper from failing; a null text becomes empty and cannot match, because
  ' dups holds no empty keys.
  ExtensionData(p).DuplicateTrans_CI = New List(Of Integer)((From Translation In origTrans Join Text In dups On If(Translation.Text, String.Empty).ToUpper Equals Text Select Translation.ID))
  ExtensionData(p).DuplicateTrans_CS = New List(Of Integer)((From Translation In origTrans Join Text In ddups On Translation.Text Equals Text Select Translation.ID))
  ' Every enabled row in all grids gets both flags recomputed, so flags from an earlier run are
  ' cleared too.
  Dim nodes = GetEnabledNodesForProjectAllGrids(p, False)
  For Each node In nodes
   node.TextIsDuplicate_CI = ExtensionData(p).DuplicateTrans_CI.Contains(node.StringId)
   node.TextIsDuplicate_CS = ExtensionData(p).DuplicateTrans_CS.Contains(node.StringId)
  Next
 End Sub
 ''' <summary>
 ''' Pass OldID = -1 when the row was not indexed before. Otherwise its entry under the old ID is
 ''' removed first, so a row whose ID changed is not found under both IDs. Rows whose current ID is
 ''' -1 are left out of the index.
 ''' </summary>
 <Extension()>
 Public Sub AddToStringIDIndex(p As ProjectInfoEx, Node As clsLanguageGridRow, OldID As Integer)
  If OldID <> -1 Then
   StringIDIndex(p).Remove(OldID, Node)
  End If
  Dim StringId = Node.StringId
  If StringId <> -1 Then
   StringIDIndex(p).Add(StringId, Node)
  End If
 End Sub
 ''' <summary>
 ''' A Nothing collection is ignored. Each entry is cast to clsLanguageGridRow, so the collection
 ''' must hold only such rows.
 ''' </summary>
 <Extension()>
 Public Sub RemoveNodesFromStringIDIndex(p As ProjectInfoEx, Nodes As TreeGridViewVirtual.TreeGridNodeCollection)
  If Nodes IsNot Nothing Then
   For Each Node As clsLanguageGridRow In Nodes
    RemoveNodeFromStringIDIndex(p, Node)
   Next
  End If
 End Sub

 ''' <summary>
 ''' Removes children before the row itself. Together with RemoveNodesFromStringIDIndex, this clears
 ''' the whole subtree from the index.
 ''' </summary>
 <Extension()>
 Public Sub RemoveNodeFromStringIDIndex(p As ProjectInfoEx, Node As clsLanguageGridRow)
  If Node.HasChildren Then
   RemoveNodesFromStringIDIndex(p, Node.Nodes)
  End If
  Dim StringId = Node.StringId
  If StringId <> -1 Then
   StringIDIndex(p).Remove(StringId, Node)
  End If
 End Sub
 <Extension()>
 Public Sub ClearStringIDIndex(p As ProjectInfoEx)
  StringIDIndex(p).Clear()
 End Sub
 ''' <summary>
 ''' Keeps the first row for each ControlsScanID and each Component and deletes later duplicates.
 ''' This way, switching EnforceConstraints back on does not raise a constraint error for those
 ''' keys.
 ''' </summary>
 <Extension()>
 Private Sub FixConstraintsInControlsResults(p As ProjectInfoEx)
  Dim ControlIDs = New HashSet(Of Integer)
  ' Select() returns an array of the rows, so deleting rows inside the loop does not disturb the
  ' enumeration.
  For Each ScanRes As ControlsScanResultsCache.ControlsScanResultsRow In DirectCast(ExtensionData(p).ControlsResultsSet.ControlsScanResults.Select, ControlsScanResultsCache.ControlsScanResultsRow())
   If ControlIDs.Contains(ScanRes.ControlsScanID) Then
    ScanRes.Delete()
   Else
    ControlIDs.Add(ScanRes.ControlsScanID)
   End If
  Next
  Dim Components = New HashSet(Of String)
  For Each SelComp As ControlsScanResultsCache.SelectedComponentsRow In DirectCast(ExtensionData(p).ControlsResultsSet.SelectedComponents.Select, ControlsScanResultsCache.SelectedComponentsRow())
   If Components.Contains(SelComp.Component) Then
    SelComp.Delete()
   Else
    Components.Add(SelComp.Component)
   End If
  Next
  ExtensionData(p).ControlsResultsSet.EnforceConstraints = True
 End Sub
 ''' <summary>
 ''' Same pattern as the controls cache: the first row per SourceScanID is kept, then constraints
 ''' are enforced again.
 ''' </summary>
 <Extension()>
 Private Sub FixConstraintsInSourceResults(p As ProjectInfoEx)
  Dim SourceIDs = New HashSet(Of Integer)
  For Each ScanRes As SourceScanResultsCache.SourceScanResultsRow In DirectCast(ExtensionData(p).SourceResultsSet.SourceScanResults.Select, SourceScanResultsCache.SourceScanResultsRow())
   If SourceIDs.Contains(ScanRes.SourceScanID) Then
    ScanRes.Delete()
   Else
    SourceIDs.Add(ScanRes.SourceScanID)
   End If
  Next
  ExtensionData(p).SourceResultsSet.EnforceConstraints = True
 End Sub
 ''' <summary>
 ''' For HTML results the key is NodeName; the first row with each name survives.
 ''' </summary>
 <Extension()>
 Private Sub FixConstraintsInHtmlResults(p As ProjectInfoEx)
  Dim nodeNames = New HashSet(Of String)
  For Each ScanRes As HtmlScanResultsCache.HtmlScanResultsRow In DirectCast(ExtensionData(p).HtmlResultsSet.HtmlScanResults.Select, HtmlScanResultsCache.HtmlScanResultsRow())
   If nodeNames.Contains(ScanRes.NodeName) Then
    ScanRes.Delete()
   Else
    nodeNames.Add(ScanRes.NodeName)
   End If
  Next
  ExtensionData(p).HtmlResultsSet.EnforceConstraints = True
 End Sub
 ''' <summary>
 ''' Returns a ResourcePrefix whose parts depend on project type. Websites use fixed "Resources." or
 ''' App_GlobalResources names. For other projects the parts follow from the item's CustomTool and
 ''' CustomToolNamespace properties. WPF projects get an empty UsingPart and use the relative
 ''' namespace plus class as the prefix; others use the full namespace as UsingPart and only the
 ''' form name as prefix.
 ''' </summary>
 <Extension()>
 Public Function GetResourcePrefix(p As ProjectInfoEx, Pit As ProjectItem) As ResourcePrefix
  Dim rp As New ResourcePrefix
  Dim CustomToolNamespace As String = Nothing
  Dim Namespace1 As String = Nothing
  'assume form is at the root folder of the project
  Dim RootNamespace = p.RootNamespace
  Dim SearchPrefix = RootNamespace & "."
  ' FormName comes from the item's first file name, e.g. "Main.resx" gives "Main".
  Dim Name = Pit.FileNames(0)
  Dim FormName = Path.GetFileNameWithoutExtension(Name) 'can be pagename for web projects or winforms name for desktop projects
  If p.WebSite Then
   If p.AspNetCore Then
    rp.UsingPart = WithDotSuffix(RootNamespace, "App_GlobalResources")
    rp.RelativeNamespaceAndClass = "App_GlobalResources." & FormName
    rp.NamespaceAndClass = WithDotSuffix(rp.UsingPart, FormName)
    rp.PrefixPart = FormName
   Else
    rp.UsingPart = String.Empty
    rp.RelativeNamespaceAndClass = "Resources." & FormName
    rp.NamespaceAndClass = "Resources." & FormName
    rp.PrefixPart = "Resources." & FormName
   End If
  Else
   Dim CustomTool As String = Nothing
   ' A missing or unreadable CustomTool property is treated as no tool.
   Try
    CustomTool = Pit.Properties.Item("CustomTool").Value
   Catch ex As Exception
    CustomTool = Nothing
   End Try
   ' With no tool set, a VB or C# default generator is chosen (the non-Public one for web
   ' projects) and stored on the project item, so this call changes the project.
   If String.IsNullOrEmpty(CustomTool) Then
    Select Case p.ProgrammingLanguage
     Case enumProgrammingLanguage.clVisualBasic
      If p.WebProject Then
       CustomTool = "VbMyResourcesResXFileCodeGenerator"
      Else
       CustomTool = "PublicVbMyResourcesResXFileCodeGenerator"
      End If
      Pit.Properties.Item("CustomTool").Value = CustomTool
     Case enumProgrammingLanguage.clCSharp
      If p.WebProject Then
       CustomTool = "ResXFileCodeGenerator"
      Else
       CustomTool = "PublicResXFileCodeGenerator"
      End If
      Pit.Properties.Item("CustomTool").Value = CustomTool
    End Select
   End If
   ' A missing CustomToolNamespace property is treated as empty, which the C# branch below needs
   ' to be non-null.
   Try
    CustomToolNamespace = Pit.Properties.Item("CustomToolNamespace").Value
   Catch ex As Exception
    CustomToolNamespace = ""
   End Try
   Dim AdjustedToolNamespace As String = Nothing
   Select Case p.ProgrammingLanguage
    Case enumProgrammingLanguage.clVisualBasic
     ' With the VB My generators, the namespace property counts as relative and is joined to
     ' RootNamespace. With the plain ResX generators it is used as it stands. Any other tool
     ' leaves the prefix parts unset.
     Select Case CustomTool
      Case "VbMyResourcesResXFileCodeGenerator", "PublicVbMyResourcesResXFileCodeGenerator"
       'we have a namespace from folder structure concatenate with RootNameSpace
       AdjustedToolNamespace = CustomToolNamespace
       CustomToolNamespace = WithDotSuffix(RootNamespace, CustomToolNamespace)
       If p.WPFProject Then
        rp.RelativeNamespaceAndClass = WithDotSuffix(AdjustedToolNamespace, FormName)
        rp.NamespaceAndClass = WithDotSuffix(CustomToolNamespace, FormName)
        rp.UsingPart = String.Empty
        rp.PrefixPart = rp.RelativeNamespaceAndClass
       Else
        rp.RelativeNamespaceAndClass = WithDotSuffix(AdjustedToolNamespace, FormName)
        rp.NamespaceAndClass = WithDotSuffix(CustomToolNamespace, FormName)
        rp.UsingPart = CustomToolNamespace
        rp.PrefixPart = FormName
       End If

      Case "ResXFileCodeGenerator", "PublicResXFileCodeGenerator"
       'we have a namespace from folder structure concatenate with RootNameSpace
       AdjustedToolNamespace = CustomToolNamespace
       If p.WPFProject Then
        rp.RelativeNamespaceAndClass = WithDotSuffix(AdjustedToolNamespace, FormName)
        rp.NamespaceAndClass = WithDotSuffix(CustomToolNamespace, FormName)
        rp.UsingPart = String.Empty
        rp.PrefixPart = rp.RelativeNamespaceAndClass
       Else
        rp.RelativeNamespaceAndClass = WithDotSuffix(AdjustedToolNamespace, FormName)
        rp.NamespaceAndClass = WithDotSuffix(CustomToolNamespace, FormName)
        rp.UsingPart = CustomToolNamespace
        rp.PrefixPart = FormName
       End If
      Case Else
     End Select
    Case enumProgrammingLanguage.clCSharp
     ' A namespace typed by the user is kept whole. The relative part is derived only when it
     ' begins with "Root."; e.g. with root "App", "App.Res" gives "Res", and otherwise the
     ' relative part stays Nothing.
     If CustomToolNamespace.HasContent Then
      If CustomToolNamespace.StartsWith(SearchPrefix) Then
       AdjustedToolNamespace = CustomToolNamespace.Substring(SearchPrefix.Length)
       'NO reason to check FolderNameSpace,
       'if something was already entered in custom tool namespace 
       'take it as is
      End If
     Else
      ' With no namespace set, it is derived from the item's folder. Base "C:\P", file
      ' "C:\P\Forms\Main.resx", item "Main.resx": length 20-4-9-2 = 5, Substring(5, 5) = "Forms".
      ' The 2 covers the two separators. An item in the root gives -1, so no folder part is added.
      If Name.StartsWith(p.BaseDirectory, StringComparison.CurrentCultureIgnoreCase) Then
       Dim tmpLength As Integer = Name.Length - p.BaseDirectory.Length - Pit.Name.Length - 2
       If tmpLength > 0 Then
        AdjustedToolNamespace = Name.Substring(p.BaseDirectory.Length + 1, tmpLength)
        AdjustedToolNamespace = AdjustedToolNamespace.Replace("\"c, "."c)
       End If
      End If
      CustomToolNamespace = WithDotSuffix(RootNamespace, AdjustedToolNamespace)
     End If
     If p.WPFProject Then
      rp.RelativeNamespaceAndClass = WithDotSuffix(AdjustedToolNamespace, FormName)
      rp.NamespaceAndClass = WithDotSuffix(CustomToolNamespace, FormName)
      rp.UsingPart = String.Empty
      rp.PrefixPart = rp.RelativeNamespaceAndClass
     Else
      rp.RelativeNamespaceAndClass = WithDotSuffix(AdjustedToolNamespace, FormName)
      rp.NamespaceAndClass = WithDotSuffix(CustomToolNamespace, FormName)
      rp.UsingPart = CustomToolNamespace
      rp.PrefixPart = FormName
     End If
    Case Else
   End Select
  End If
  Return rp
 End Function
 ''' <summary>
 ''' Returns Proj if one of its references points to the target by object or by name, or is named
 ''' "Windows" ignoring case. Container projects are searched through their sub-projects and the
 ''' first match found is returned; all other cases return Nothing.
 ''' </summary>
 Private Function CheckForReferenceToSharedProject(p As ProjectInfoEx, Proj As EnvDTE.Project, TargetSharedProject As EnvDTE.Project) As EnvDTE.Project
  Dim ret As EnvDTE.Project = Nothing
  ' Kind is upper-cased so GUID strings match whatever their letter case.
  Select Case Proj.Kind.ToUpper
   Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}", "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
    ' Projects of these kinds that do not expose a VSLangProj.VSProject are skipped and give
    ' Nothing.
    Dim vsProj = TryCast(Proj.Object, VSLangProj.VSProject)
    If vsProj IsNot Nothing Then
     For Each Ref As VSLangProj.Reference In vsProj.References
      If Ref.SourceProject Is TargetSharedProject OrElse Ref.Name = TargetSharedProject.Name OrElse Ref.Name.EqualsNoCase("Windows") Then
       ret = Proj
       Exit For
      End If
     Next
    End If
   Case "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}"
    For Each subPit As EnvDTE.ProjectItem In Proj.ProjectItems
     If subPit.SubProject IsNot Nothing AndAlso TypeOf subPit.SubProject Is EnvDTE.Project Then
      Dim subProj = DirectCast(subPit.SubProject, EnvDTE.Project)
      ret = CheckForReferenceToSharedProject(p, subProj, TargetSharedProject)
      If ret IsNot Nothing Then
       Exit For
      End If
     End If
    Next
   Case Else
  End Select
  Return ret
 End Function

End Module
