' Finds, gathers and creates rows in the three translation grids (controls, source code and
' resources), where each row is a clsLanguageGridRow under a project root row and then a component
' row. Most collectors walk a node collection depth-first in preorder and append matches to a list
' the caller passes in, so several calls can fill one list and its order follows the grid order.
' The project and translation-store filters only descend into rows that have no project or that
' belong to the requested one. The string-ID update routines join these pieces: they find the
' component row, locate the target row with a two-step search, and then pass it to the tool window
' for selection and ID rewriting.
Option Strict On
Option Explicit On


Imports MultiLangBase
Imports MultiLangServices
Imports TreeGridViewVirtual




''' <summary>
''' Holds no state of its own. It reads the global grid views tgvSourceGlobal, tgvControlsGlobal and
''' tgvResourcesGlobal, the global CopyInfo, and the root rows stored on each project.
''' </summary>
Module modNewGridsUtil


#Region "Finding Existing Nodes"

	' ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' ' Find component nodes in any of our grids:

	Friend Function FindComponentNodeByRelativeName(Nodes As TreeGridNodeCollection, ComponentName As String) As clsLanguageGridRow
		' Only the top-level entries of Nodes are tested, not their descendants. The first
		' component row whose Name equals ComponentName wins, and FirstOrDefault gives Nothing
		' when none matches. Every element is cast with CType, so the collection must hold only
		' clsLanguageGridRow rows or the cast throws.
		Return CType(Nodes.FirstOrDefault(Function(a) CType(a, clsLanguageGridRow).NodeType = enumNodeType.ntComponent AndAlso CType(a, clsLanguageGridRow).Name = ComponentName), clsLanguageGridRow)
	End Function

	Friend Function FindComponentNodeByInternalName(Nodes As TreeGridNodeCollection, ComponentName As String) As clsLanguageGridRow
		' Same search, but it compares ComponentName instead of the displayed Name.
		Return CType(Nodes.FirstOrDefault(Function(a) CType(a, clsLanguageGridRow).NodeType = enumNodeType.ntComponent AndAlso CType(a, clsLanguageGridRow).ComponentName = ComponentName), clsLanguageGridRow)
	End Function

	Friend Function FindComponentNodeByFileObject(Nodes As TreeGridNodeCollection, File As clsFile) As clsLanguageGridRow
		' Matches by reference identity with Is, so a different clsFile instance is not a match
		' even if it describes the same file.
		Return CType(Nodes.FirstOrDefault(Function(a) CType(a, clsLanguageGridRow).NodeType = enumNodeType.ntComponent AndAlso CType(a, clsLanguageGridRow).File Is File), clsLanguageGridRow)
	End Function

	''' <summary>
	''' Returns a component row for cf that has no children. An existing row at this level whose
	''' Name equals cf.RelativePath is reused; otherwise a new row is created and inserted in sort
	''' order.
	''' </summary>
	Friend Function FindOrCreateEmptyComponentNode(Nodes As TreeGridNodeCollection, cf As clsFile) As clsLanguageGridRow

		Dim sCurrentRelativeName As String = cf.RelativePath
		Dim CurrentComponentNode As clsLanguageGridRow = FindComponentNodeByRelativeName(Nodes, sCurrentRelativeName)

		If Not CurrentComponentNode Is Nothing Then
			If CurrentComponentNode.HasChildren Then
				' The children are first removed from the project's string-ID index while they can
				' still be enumerated, and only then cleared. After ClearNodes they are no longer
				' reachable from here.
				ProjectInfoExtensions.RemoveNodesFromStringIDIndex(CurrentComponentNode.MLProject, CurrentComponentNode.Nodes)
				CurrentComponentNode.ClearNodes()
			End If
			' A reused row may have been hidden before, so it is made visible again before it is
			' returned.
			CurrentComponentNode.IsHidden = False
			Return CurrentComponentNode
		End If

		' New rows get the generic closed-folder image. SetComponentNodeImageControls can replace
		' it based on the root type.
		CurrentComponentNode = clsLanguageGridRow.NewComponentNode(cf.MLProject, cf)
		CurrentComponentNode.ImageIndex = enumToolbarImages.tiClosedFolder
		InsertNodeAlphabetically(Nodes, CurrentComponentNode)

		Return CurrentComponentNode
	End Function


	''' <summary>
	''' Same lookup and creation as FindOrCreateEmptyComponentNode, but an existing row keeps its
	''' children and is only unhidden.
	''' </summary>
	Friend Function FindOrCreateComponentNode(Nodes As TreeGridNodeCollection, cf As clsFile) As clsLanguageGridRow

		Dim sCurrentRelativeName As String = cf.RelativePath
		Dim CurrentComponentNode As clsLanguageGridRow = FindComponentNodeByRelativeName(Nodes, sCurrentRelativeName)

		If Not CurrentComponentNode Is Nothing Then

			CurrentComponentNode.IsHidden = False
			Return CurrentComponentNode
		End If

		CurrentComponentNode = clsLanguageGridRow.NewComponentNode(cf.MLProject, cf)
		CurrentComponentNode.ImageIndex = enumToolbarImages.tiClosedFolder
		InsertNodeAlphabetically(Nodes, CurrentComponentNode)

		Return CurrentComponentNode
	End Function


	''' <summary>
	''' Looks up by the given ComponentName rather than by a file path. Unlike the two methods
	''' above, it leaves an existing row's hidden state alone. When FormOrControl is Nothing, the
	''' new component row is created without a file.
	''' </summary>
	Friend Function FindOrCreateComponentNodeInNodes(MLProject As MultiLangProject.ProjectInfoEx, Nodes As TreeGridNodeCollection, ComponentName As String, FormOrControl As clsFormOrControl) As clsLanguageGridRow

		Dim CurrentComponentNode As clsLanguageGridRow = FindComponentNodeByRelativeName(Nodes, ComponentName)

		If Not CurrentComponentNode Is Nothing Then
			Return CurrentComponentNode
		End If

		Dim cf As clsFile = Nothing
		If Not FormOrControl Is Nothing Then
			cf = FormOrControl.MainFile
		End If

		CurrentComponentNode = clsLanguageGridRow.NewComponentNode(MLProject, cf)
		CurrentComponentNode.ImageIndex = enumToolbarImages.tiClosedFolder
		InsertNodeAlphabetically(Nodes, CurrentComponentNode)

		Return CurrentComponentNode
	End Function


	' ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' ' Find component nodes in all grids of a project, by name:

	<System.Runtime.CompilerServices.Extension>
	Friend Function FindComponentInSourceTreeByRelativeName(MLProject As MultiLangProject.ProjectInfoEx, ComponentName As String) As clsLanguageGridRow
		' Extension on ProjectInfoEx. Only the direct children of the project's source root are
		' searched.
		Return FindComponentNodeByRelativeName(MLProject.RootNodeSource.Nodes, ComponentName)
	End Function

	''' <summary>
	''' Same search under the resources root. It has no Extension attribute, so it is called as an
	''' ordinary function.
	''' </summary>
	Friend Function FindComponentInResourcesTreeByRelativeName(MLProject As MultiLangProject.ProjectInfoEx, ComponentName As String) As clsLanguageGridRow
		Return FindComponentNodeByRelativeName(MLProject.RootNodeResources.Nodes, ComponentName)
	End Function

	Friend Function FindComponentInControlsTreeByRelativeName(MLProject As MultiLangProject.ProjectInfoEx, ComponentName As String) As clsLanguageGridRow
		Return FindComponentNodeByRelativeName(MLProject.RootNodeControls.Nodes, ComponentName)
	End Function


	' ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' ' Find component nodes in all grids of a project, by internal name:

	<System.Runtime.CompilerServices.Extension>
	Friend Function FindComponentInSourceTreeByInternalName(MLProject As MultiLangProject.ProjectInfoEx, InternalName As String) As clsLanguageGridRow
		' These three internal-name lookups are the ones used by the GetEnabledNodesForComponent*
		' and UpdateStringIdFor* routines further down.
		Return FindComponentNodeByInternalName(MLProject.RootNodeSource.Nodes, InternalName)
	End Function

	<System.Runtime.CompilerServices.Extension>
	Friend Function FindComponentInResourcesTreeByInternalName(MLProject As MultiLangProject.ProjectInfoEx, InternalName As String) As clsLanguageGridRow
		Return FindComponentNodeByInternalName(MLProject.RootNodeResources.Nodes, InternalName)
	End Function

	<System.Runtime.CompilerServices.Extension>
	Friend Function FindComponentInControlsTreeByInternalName(MLProject As MultiLangProject.ProjectInfoEx, InternalName As String) As clsLanguageGridRow
		Return FindComponentNodeByInternalName(MLProject.RootNodeControls.Nodes, InternalName)
	End Function


	' ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' ' Find component nodes in all grids of a project, by file object:


	Friend Function FindComponentInSourceTreeByFileObject(MLProject As MultiLangProject.ProjectInfoEx, File As clsFile) As clsLanguageGridRow
		' Reference-identity match on the clsFile, one method per tree.
		Return FindComponentNodeByFileObject(MLProject.RootNodeSource.Nodes, File)
	End Function

	Friend Function FindComponentInResourcesTreeByFileObject(MLProject As MultiLangProject.ProjectInfoEx, File As clsFile) As clsLanguageGridRow
		Return FindComponentNodeByFileObject(MLProject.RootNodeResources.Nodes, File)
	End Function

	Friend Function FindComponentInControlsTreeByFileObject(MLProject As MultiLangProject.ProjectInfoEx, File As clsFile) As clsLanguageGridRow
		Return FindComponentNodeByFileObject(MLProject.RootNodeControls.Nodes, File)
	End Function


	' ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' ' Find members in component node:

	Friend Function FindNodeWithFullNameSimple(Nodes As TreeGridNodeCollection, FullName As String) As clsLanguageGridRow
		' Direct children only; the first row whose FullName matches is returned.
		Return CType(Nodes.FirstOrDefault(Function(a) CType(a, clsLanguageGridRow).FullName = FullName), clsLanguageGridRow)
	End Function

	''' <summary>
	''' Preorder depth-first search: a row is tested before its children, and later siblings are
	''' reached only after the whole subtree of earlier ones. Example: if there is a match at depth
	''' three under the first child and another match directly as the second child, the deeper one
	''' under the first child is returned.
	''' </summary>
	Friend Function FindNodeWithFullNameRecursive(Nodes As TreeGridNodeCollection, FullName As String) As clsLanguageGridRow
		For Each node As clsLanguageGridRow In Nodes
			If node.FullName = FullName Then
				Return node
			Else
				If node.Nodes.Count > 0 Then
					Dim NodeWithName As clsLanguageGridRow = FindNodeWithFullNameRecursive(node.Nodes, FullName)
					If Not NodeWithName Is Nothing Then
						Return NodeWithName
					End If
				End If
			End If
		Next
		Return Nothing
	End Function


	' ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' ' Find nodes for String ID

	Friend Function FindResourceNodeForStringID(MLProject As MultiLangProject.ProjectInfoEx, StringID As Integer) As clsLanguageGridRow

		' We only need the top-most of these, so just return the first one:
		Dim NodesForStringID As New List(Of clsLanguageGridRow)
		' The whole matching list is built, even though only its first entry is used. Preorder
		' puts parents before their descendants, so that entry is the highest matching row in the
		' resources tree.
		GetNodesForStringIdRecursive(MLProject.RootNodeResources.Nodes, MLProject.TranslationStore, StringID, NodesForStringID)
		Return NodesForStringID.FirstOrDefault

	End Function

	' ' Returns a complete list of all control names in the project:
	Friend Sub GetControlNames(Nodes As TreeGridNodeCollection, Names As HashSet(Of String))
		' For each translatable row, adds the part of FullName before the first dot; for example
		' "Button1.Text" gives "Button1". A name with no dot (p = -1) or one starting with a dot
		' (p = 0) adds nothing. The HashSet drops repeats such as those from "Button1.Text" and
		' "Button1.ToolTip". Recursion visits every row, translatable or not.
		For Each node As clsLanguageGridRow In Nodes

			If IsTranslatable(node.NodeType) Then
				Dim sName As String = node.FullName

				Dim p As Integer = sName.IndexOf("."c)
				If p > 0 Then
					sName = sName.Substring(0, p)
					Names.Add(sName)
				End If
			End If

			If node.Nodes.Count > 0 Then
				GetControlNames(node.Nodes, Names)
			End If
		Next
	End Sub

	''' <summary>
	''' Overload that starts from an empty set and returns it.
	''' </summary>
	Friend Function GetControlNames(Nodes As TreeGridNodeCollection) As HashSet(Of String)
		Dim Names As New HashSet(Of String)()
		GetControlNames(Nodes, Names)
		Return Names
	End Function

	Friend Sub GetNodesForStringId(TransStore As MultiLangProjectDatabase.ITranslationStore, StringId As Integer, ByRef NodesForStringID As List(Of clsLanguageGridRow))

		' Because the parameter is ByRef, the caller's list is replaced by a new one here. Results
		' come from all three global grids in the order source, controls, resources.
		NodesForStringID = New List(Of clsLanguageGridRow)
		GetNodesForStringIdRecursive(tgvSourceGlobal.Nodes, TransStore, StringId, NodesForStringID)
		GetNodesForStringIdRecursive(tgvControlsGlobal.Nodes, TransStore, StringId, NodesForStringID)
		GetNodesForStringIdRecursive(tgvResourcesGlobal.Nodes, TransStore, StringId, NodesForStringID)

	End Sub

	''' <summary>
	''' A row is added when its type is enabled, its StringId equals StringId, and its project uses
	''' the same store instance. The walk enters rows with no project, which act as grouping rows,
	''' and rows of projects on TransStore. Whole subtrees of projects on other stores are skipped.
	''' </summary>
	Friend Sub GetNodesForStringIdRecursive(Nodes As TreeGridNodeCollection, TransStore As MultiLangProjectDatabase.ITranslationStore, StringId As Integer, ByRef NodesForStringID As List(Of clsLanguageGridRow))

		For Each CurrentNode As clsLanguageGridRow In Nodes
			If IsEnabled(CurrentNode.NodeType) AndAlso CurrentNode.StringId = StringId AndAlso CurrentNode.MLProject.TranslationStore Is TransStore Then
				NodesForStringID.Add(CurrentNode)
			End If
			If CurrentNode.MLProject Is Nothing OrElse CurrentNode.MLProject.TranslationStore Is TransStore Then
				GetNodesForStringIdRecursive(CurrentNode.Nodes, TransStore, StringId, NodesForStringID)
			End If
		Next

	End Sub

	Friend Sub InvalidateNodes(Nodes As List(Of clsLanguageGridRow))
		For Each clgr As clsLanguageGridRow In Nodes
			clgr.InvalidateRow()
		Next
	End Sub

	''' <summary>
	''' Marks for repaint every enabled row that shows StringID in any of the three grids, for
	''' projects using TransStore.
	''' </summary>
	Friend Sub InvalidateNodesForStringId(TransStore As MultiLangProjectDatabase.ITranslationStore, StringID As Integer)
		' Get all language grid nodes for the given StringID:
		Dim NodesForStringID As New List(Of clsLanguageGridRow)
		' The list created above is swapped for a new one inside GetNodesForStringId because of
		' ByRef. NodesForStringID still ends up pointing at the filled list.
		GetNodesForStringId(TransStore, StringID, NodesForStringID)

		' Invalidate rows so they get redrawn:
		InvalidateNodes(NodesForStringID)
	End Sub


	''' <summary>
	''' Preorder walk over the whole subtree of Nodes, appending each row for which Condition
	''' returns True. SelectedNodes is never cleared, so repeated calls add to it.
	''' </summary>
	Friend Sub Where(Nodes As TreeGridNodeCollection, SelectedNodes As List(Of clsLanguageGridRow), Condition As Func(Of clsLanguageGridRow, Boolean))

		For Each CurrentNode As clsLanguageGridRow In Nodes
			If Condition(CurrentNode) Then
				SelectedNodes.Add(CurrentNode)
			End If

			If CurrentNode.Nodes.Count > 0 Then
				Where(CurrentNode.Nodes, SelectedNodes, Condition)
			End If
		Next

	End Sub

	''' <summary>
	''' Gathers matching descendants of Node in preorder, leaving out Node itself. A child without
	''' children of its own just gives an empty inner loop.
	''' </summary>
	Friend Sub Where(Node As clsLanguageGridRow, SelectedNodes As List(Of clsLanguageGridRow), Condition As Func(Of clsLanguageGridRow, Boolean))

		For Each CurrentNode As clsLanguageGridRow In Node.Nodes
			If Condition(CurrentNode) Then
				SelectedNodes.Add(CurrentNode)
			End If

			If Node.HasChildren Then
				Where(CurrentNode, SelectedNodes, Condition)
			End If
		Next

	End Sub

	<System.Runtime.CompilerServices.Extension>
	Friend Function Where(Node As clsLanguageGridRow, Condition As Func(Of clsLanguageGridRow, Boolean)) As List(Of clsLanguageGridRow)
		Dim SelectedNodes As New List(Of clsLanguageGridRow)

		If Node.HasChildren Then
			Where(Node, SelectedNodes, Condition)
		End If

		Return SelectedNodes
	End Function

#End Region


#Region "GetNodes for different purposes"

	''' <summary>
	''' Builds the row list from the global CopyInfo. Scope1 sets the width (one text, one
	''' component, one project or the whole solution) and Scope2 sets which grids are read. With
	''' smAll the order is controls, source, resources, and the returned list follows that order.
	''' Any Scope1 or Scope2 value not handled below leaves the list empty. Only the single-text
	''' case skips the enabled filter and returns CopyInfo.CurrentNode as it is.
	''' </summary>
	Friend Function GetNodesForCopyOperation() As List(Of clsLanguageGridRow)

		Dim Nodes As New List(Of clsLanguageGridRow)

		Select Case CopyInfo.Scope1

			Case enumCopyScope.csSingleText
				Nodes.Add(CopyInfo.CurrentNode)

			Case enumCopyScope.csComponent

				Select Case CopyInfo.Scope2
					Case enumSearchMode.smControls
						' Component scope looks up CopyInfo.ComponentName as an internal name in
						' each chosen tree. A tree that lacks the component adds nothing.
						GetEnabledNodesForComponentInControlsTree(CopyInfo.MLProject, CopyInfo.ComponentName, Nodes)

					Case enumSearchMode.smSourceCode
						GetEnabledNodesForComponentInSourceTree(CopyInfo.MLProject, CopyInfo.ComponentName, Nodes)

					Case enumSearchMode.smAdditionalResources
						GetEnabledNodesForComponentInResourcesTree(CopyInfo.MLProject, CopyInfo.ComponentName, Nodes)

					Case enumSearchMode.smAll
						GetEnabledNodesForComponentInControlsTree(CopyInfo.MLProject, CopyInfo.ComponentName, Nodes)
						GetEnabledNodesForComponentInSourceTree(CopyInfo.MLProject, CopyInfo.ComponentName, Nodes)
						GetEnabledNodesForComponentInResourcesTree(CopyInfo.MLProject, CopyInfo.ComponentName, Nodes)
				End Select

			Case enumCopyScope.csProject
				Select Case CopyInfo.Scope2
					Case enumSearchMode.smControls
						' Project scope starts at the project's root row. Its descendants are
						' gathered, but the root row itself is not tested.
						GetEnabledNodes(CopyInfo.MLProject.RootNodeControls, Nodes)

					Case enumSearchMode.smSourceCode
						GetEnabledNodes(CopyInfo.MLProject.RootNodeSource, Nodes)

					Case enumSearchMode.smAdditionalResources
						GetEnabledNodes(CopyInfo.MLProject.RootNodeResources, Nodes)

					Case enumSearchMode.smAll
						GetEnabledNodes(CopyInfo.MLProject.RootNodeControls, Nodes)
						GetEnabledNodes(CopyInfo.MLProject.RootNodeSource, Nodes)
						GetEnabledNodes(CopyInfo.MLProject.RootNodeResources, Nodes)
				End Select

			Case enumCopyScope.csSolution
				Select Case CopyInfo.Scope2
					Case enumSearchMode.smControls
						' Solution scope walks the global grid collections, which hold every
						' project's root row. Here the root rows themselves also go through the
						' GetEnabledNodes test.
						GetEnabledNodes(tgvControlsGlobal.Nodes, Nodes)

					Case enumSearchMode.smSourceCode
						GetEnabledNodes(tgvSourceGlobal.Nodes, Nodes)

					Case enumSearchMode.smAdditionalResources
						GetEnabledNodes(tgvResourcesGlobal.Nodes, Nodes)

					Case enumSearchMode.smAll
						GetEnabledNodes(tgvControlsGlobal.Nodes, Nodes)
						GetEnabledNodes(tgvSourceGlobal.Nodes, Nodes)
						GetEnabledNodes(tgvResourcesGlobal.Nodes, Nodes)
				End Select

		End Select

		Return Nodes

	End Function


	''' <summary>
	''' Adds the component's enabled descendants using the optional-enabled test, since
	''' IncludeRequired is left at False. The component row itself is not included.
	''' </summary>
	Friend Sub GetEnabledNodesForComponentInControlsTree(MLProject As MultiLangProject.ProjectInfoEx, InternalName As String, NodesForComponent As List(Of clsLanguageGridRow))
		Dim ComponentControlsNode As clsLanguageGridRow = FindComponentInControlsTreeByInternalName(MLProject, InternalName)
		If Not ComponentControlsNode Is Nothing Then
			GetEnabledNodes(ComponentControlsNode, NodesForComponent)
		End If
	End Sub


	Friend Sub GetEnabledNodesForComponentInSourceTree(MLProject As MultiLangProject.ProjectInfoEx, InternalName As String, NodesForComponent As List(Of clsLanguageGridRow))
		Dim ComponentSourceNode As clsLanguageGridRow = FindComponentInSourceTreeByInternalName(MLProject, InternalName)
		If Not ComponentSourceNode Is Nothing Then
			GetEnabledNodes(ComponentSourceNode, NodesForComponent)
		End If
	End Sub


	Friend Sub GetEnabledNodesForComponentInResourcesTree(MLProject As MultiLangProject.ProjectInfoEx, InternalName As String, NodesForComponent As List(Of clsLanguageGridRow))

		Dim ComponentResourcesNode As clsLanguageGridRow = FindComponentInResourcesTreeByInternalName(MLProject, InternalName)
		If Not ComponentResourcesNode Is Nothing Then
			GetEnabledNodes(ComponentResourcesNode, NodesForComponent)
		End If
	End Sub

	''' <summary>
	''' Restricts the result to rows whose StringId is in StringIDs. Only the component's children
	''' are passed on, so the component row is never tested.
	''' </summary>
	Friend Sub GetEnabledNodesForComponentStringIDsInControlsTree(MLProject As MultiLangProject.ProjectInfoEx, InternalName As String, StringIDs As ICollection(Of Integer), SelectedNodes As List(Of clsLanguageGridRow))
		Dim ComponentControlsNode As clsLanguageGridRow = FindComponentInControlsTreeByInternalName(MLProject, InternalName)
		If Not ComponentControlsNode Is Nothing Then
			GetEnabledNodesForStringIDs(ComponentControlsNode.Nodes, StringIDs, SelectedNodes)
		End If
	End Sub

	Friend Sub GetEnabledNodesForComponentStringIDsInSourceTree(MLProject As MultiLangProject.ProjectInfoEx, InternalName As String, StringIDs As ICollection(Of Integer), SelectedNodes As List(Of clsLanguageGridRow))
		Dim ComponentSourceNode As clsLanguageGridRow = FindComponentInSourceTreeByInternalName(MLProject, InternalName)
		If Not ComponentSourceNode Is Nothing Then
			GetEnabledNodesForStringIDs(ComponentSourceNode.Nodes, StringIDs, SelectedNodes)
		End If
	End Sub

	Friend Sub GetEnabledNodesForComponentStringIDsInResourcesTree(MLProject As MultiLangProject.ProjectInfoEx, InternalName As String, StringIDs As ICollection(Of Integer), SelectedNodes As List(Of clsLanguageGridRow))
		Dim ComponentResourcesNode As clsLanguageGridRow = FindComponentInResourcesTreeByInternalName(MLProject, InternalName)
		If Not ComponentResourcesNode Is Nothing Then
			GetEnabledNodesForStringIDs(ComponentResourcesNode.Nodes, StringIDs, SelectedNodes)
		End If
	End Sub


	''' <summary>
	''' A row counts only when it belongs to MLProject. Rows with no project are containers and are
	''' searched again with the same filter. Inside MLProject's own subtree,
	''' GetEnabledNodesForStringIDs takes over without the project test. Subtrees of other projects
	''' are skipped entirely.
	''' </summary>
	Friend Sub GetEnabledNodesForProjectStringIDs(MLProject As MultiLangProject.ProjectInfoEx, Nodes As TreeGridNodeCollection, StringIDs As ICollection(Of Integer), SelectedNodes As List(Of clsLanguageGridRow))
		For Each CurrentNode As clsLanguageGridRow In Nodes
			' StringIDs.Contains runs once per row, so its cost is that of the collection's
			' lookup: constant for a HashSet, linear for a List.
			If CurrentNode.MLProject Is MLProject AndAlso IsEnabled(CurrentNode.NodeType) AndAlso StringIDs.Contains(CurrentNode.StringId) Then
				SelectedNodes.Add(CurrentNode)
			End If

			If CurrentNode.Nodes.Count > 0 Then
				If CurrentNode.MLProject Is Nothing Then
					GetEnabledNodesForProjectStringIDs(MLProject, CurrentNode.Nodes, StringIDs, SelectedNodes)
				ElseIf CurrentNode.MLProject Is MLProject Then
					GetEnabledNodesForStringIDs(CurrentNode.Nodes, StringIDs, SelectedNodes)
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Uses IsEnabled and has no StringId &lt;&gt; -1 check, unlike GetEnabledNodes.
	''' </summary>
	Friend Sub GetEnabledNodesForStringIDs(Nodes As TreeGridNodeCollection, StringIDs As ICollection(Of Integer), SelectedNodes As List(Of clsLanguageGridRow))
		For Each Node As clsLanguageGridRow In Nodes
			If IsEnabled(Node.NodeType) AndAlso StringIDs.Contains(Node.StringId) Then
				SelectedNodes.Add(Node)
			End If

			If Node.Nodes.Count > 0 Then
				GetEnabledNodesForStringIDs(Node.Nodes, StringIDs, SelectedNodes)
			End If
		Next
	End Sub

	''' <summary>
	''' IncludeRequired only affects the resources tree; controls and source rows always use the
	''' optional-enabled test. Example: with IncludeRequired True, a row that passes IsEnabled but
	''' not IsOptionalEnabledTranslation is returned from the resources tree but not from the
	''' controls tree.
	''' </summary>
	Friend Function GetEnabledNodesForProjectAllGrids(MLProject As MultiLangProject.ProjectInfoEx, Optional IncludeRequired As Boolean = False) As List(Of clsLanguageGridRow)
		Dim NodesForProject As List(Of clsLanguageGridRow) = New List(Of clsLanguageGridRow)
		GetEnabledNodes(MLProject.RootNodeControls, NodesForProject)
		GetEnabledNodes(MLProject.RootNodeSource, NodesForProject)
		GetEnabledNodes(MLProject.RootNodeResources, NodesForProject, IncludeRequired)
		Return NodesForProject
	End Function


	''' <summary>
	''' Same project-scoped walk as GetEnabledNodesForProjectStringIDs, without the ID filter.
	''' Inside the project's subtree it calls GetEnabledNodes with its default IncludeRequired
	''' False.
	''' </summary>
	Friend Sub GetEnabledNodesForProject(MLProject As MultiLangProject.ProjectInfoEx, Nodes As TreeGridNodeCollection, SelectedNodes As List(Of clsLanguageGridRow))
		For Each CurrentNode As clsLanguageGridRow In Nodes
			If CurrentNode.MLProject Is MLProject AndAlso IsEnabled(CurrentNode.NodeType) Then
				SelectedNodes.Add(CurrentNode)
			End If

			If CurrentNode.Nodes.Count > 0 Then
				If CurrentNode.MLProject Is Nothing Then
					GetEnabledNodesForProject(MLProject, CurrentNode.Nodes, SelectedNodes)
				ElseIf CurrentNode.MLProject Is MLProject Then
					GetEnabledNodes(CurrentNode.Nodes, SelectedNodes)
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Filters by translation store rather than by project, so rows of every project sharing
	''' TransStore are gathered. Rows with no project are only searched, never added.
	''' IncludeRequired is applied once the walk is inside a matching project.
	''' </summary>
	Friend Sub GetEnabledNodesForTranslationStore(TransStore As MultiLangProjectDatabase.ITranslationStore, Nodes As TreeGridNodeCollection, SelectedNodes As List(Of clsLanguageGridRow), IncludeRequired As Boolean)
		For Each CurrentNode As clsLanguageGridRow In Nodes
			If Not CurrentNode.MLProject Is Nothing AndAlso CurrentNode.MLProject.TranslationStore Is TransStore AndAlso IsEnabled(CurrentNode.NodeType) Then
				SelectedNodes.Add(CurrentNode)
			End If

			If CurrentNode.Nodes.Count > 0 Then
				If CurrentNode.MLProject Is Nothing Then
					GetEnabledNodesForTranslationStore(TransStore, CurrentNode.Nodes, SelectedNodes, IncludeRequired)
				ElseIf CurrentNode.MLProject.TranslationStore Is TransStore Then
					GetEnabledNodes(CurrentNode.Nodes, SelectedNodes, IncludeRequired)
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Rows with StringId -1 are never added, but their children are still visited. IncludeRequired
	''' True uses IsEnabled; False, the default, uses IsOptionalEnabledTranslation. Testing starts
	''' at the members of Nodes, so the row that owns Nodes is not itself considered.
	''' </summary>
	Friend Sub GetEnabledNodes(Nodes As TreeGridNodeCollection, SelectedNodes As List(Of clsLanguageGridRow), Optional IncludeRequired As Boolean = False)
		For Each Node As clsLanguageGridRow In Nodes
			If Node.StringId <> -1 Then
				If IncludeRequired Then
					If IsEnabled(Node.NodeType) Then
						SelectedNodes.Add(Node)
					End If
				Else
					If IsOptionalEnabledTranslation(Node.NodeType) Then
						SelectedNodes.Add(Node)
					End If
				End If
			End If

			If Node.Nodes.Count > 0 Then
				GetEnabledNodes(Node.Nodes, SelectedNodes, IncludeRequired)
			End If
		Next
	End Sub

	Friend Sub GetEnabledNodes(ParentNode As clsLanguageGridRow, SelectedNodes As List(Of clsLanguageGridRow), Optional IncludeRequired As Boolean = False)
		Call GetEnabledNodes(ParentNode.Nodes, SelectedNodes, IncludeRequired)
	End Sub

	''' <summary>
	''' Returns a new list of ParentNode's descendants, always using the optional-enabled test.
	''' ParentNode itself is never in the result.
	''' </summary>
	Friend Function GetEnabledNodes(ParentNode As clsLanguageGridRow) As List(Of clsLanguageGridRow)
		Dim SelectedNodes As New List(Of clsLanguageGridRow)
		Call GetEnabledNodes(ParentNode.Nodes, SelectedNodes, False)
		Return SelectedNodes
	End Function


	''' <summary>
	''' Same project-scoped walk as GetEnabledNodesForProject, but with the optional-enabled type
	''' test. Rows tested at this level are not checked for StringId -1. Inside the project's
	''' subtree, GetEnabledOptionalNodes adds that check.
	''' </summary>
	Friend Sub GetEnabledOptionalNodesForProject(MLProject As MultiLangProject.ProjectInfoEx, Nodes As TreeGridNodeCollection, SelectedNodes As List(Of clsLanguageGridRow))
		For Each CurrentNode As clsLanguageGridRow In Nodes
			If CurrentNode.MLProject Is MLProject AndAlso IsOptionalEnabledTranslation(CurrentNode.NodeType) Then
				SelectedNodes.Add(CurrentNode)
			End If

			If CurrentNode.Nodes.Count > 0 Then
				If CurrentNode.MLProject Is Nothing Then
					GetEnabledOptionalNodesForProject(MLProject, CurrentNode.Nodes, SelectedNodes)
				ElseIf CurrentNode.MLProject Is MLProject Then
					GetEnabledOptionalNodes(CurrentNode.Nodes, SelectedNodes)
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Gives the same selection as GetEnabledNodes with IncludeRequired False: an optional-enabled
	''' type and a StringId other than -1.
	''' </summary>
	Friend Sub GetEnabledOptionalNodes(Nodes As TreeGridNodeCollection, SelectedNodes As List(Of clsLanguageGridRow))
		For Each Node As clsLanguageGridRow In Nodes
			If IsOptionalEnabledTranslation(Node.NodeType) Then
				If Node.StringId <> -1 Then
					SelectedNodes.Add(Node)
				End If
			End If

			If Node.Nodes.Count > 0 Then
				GetEnabledOptionalNodes(Node.Nodes, SelectedNodes)
			End If
		Next
	End Sub

	''' <summary>
	''' Returns every translatable row in preorder, whatever its hidden state or StringId.
	''' </summary>
	Friend Sub GetTranslatableNodes(Nodes As TreeGridNodeCollection, SelectedNodes As List(Of clsLanguageGridRow))

		For Each Node As clsLanguageGridRow In Nodes
			If IsTranslatable(Node.NodeType) Then
				SelectedNodes.Add(Node)
			End If

			If Node.Nodes.Count > 0 Then
				GetTranslatableNodes(Node.Nodes, SelectedNodes)
			End If
		Next

	End Sub

	Friend Sub GetNonHiddenTranslatableNodes(Nodes As TreeGridNodeCollection, SelectedNodes As List(Of clsLanguageGridRow))

		For Each Node As clsLanguageGridRow In Nodes
			' A row must be visible on two counts, IsHidden and IsHiddenBlock, and
			' OriginalText.HasContent must be true. IsHiddenString is not checked here.
			If Not Node.IsHidden AndAlso Not Node.IsHiddenBlock AndAlso IsTranslatable(Node.NodeType) AndAlso Node.OriginalText.HasContent Then
				SelectedNodes.Add(Node)
			End If

			If Node.Nodes.Count > 0 Then
				GetNonHiddenTranslatableNodes(Node.Nodes, SelectedNodes)
			End If
		Next

	End Sub

	Friend Sub GetNonHiddenNonEnabledNodes(Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow))

		For Each Node As clsLanguageGridRow In Nodes
			' Skips rows hidden by any of the three flags. Only the disabled translatable types
			' pass IsTranslatableDisabled.
			If Not Node.IsHidden AndAlso Not Node.IsHiddenBlock AndAlso Not Node.IsHiddenString AndAlso IsTranslatableDisabled(Node.NodeType) Then
				FoundNodes.Add(Node)
			End If

			If Node.Nodes.Count > 0 Then
				GetNonHiddenNonEnabledNodes(Node.Nodes, FoundNodes)
			End If
		Next

	End Sub

	Friend Sub GetNonHiddenNonEnabledWithTextNodes(Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow), WithText As String)

		For Each Node As clsLanguageGridRow In Nodes
			' Same test as GetNonHiddenNonEnabledNodes, plus exact equality of OriginalText with
			' WithText using =. For example, "OK" and "OK " do not match.
			If Not Node.IsHidden AndAlso Not Node.IsHiddenBlock AndAlso Not Node.IsHiddenString AndAlso IsTranslatableDisabled(Node.NodeType) AndAlso Node.OriginalText = WithText Then
				FoundNodes.Add(Node)
			End If

			If Node.Nodes.Count > 0 Then
				GetNonHiddenNonEnabledWithTextNodes(Node.Nodes, FoundNodes, WithText)
			End If
		Next

	End Sub

	Friend Sub GetEnabledWithTextNodes(Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow), WithText As String)

		For Each Node As clsLanguageGridRow In Nodes
			' There are no hidden checks here, so enabled rows with this text are returned even
			' when hidden.
			If IsEnabled(Node.NodeType) AndAlso Node.OriginalText = WithText Then
				FoundNodes.Add(Node)
			End If

			If Node.Nodes.Count > 0 Then
				GetEnabledWithTextNodes(Node.Nodes, FoundNodes, WithText)
			End If
		Next

	End Sub

	Friend Sub GetHiddenWithTextNodes(Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow), WithText As String)

		For Each Node As clsLanguageGridRow In Nodes
			' Only IsHidden is checked. A row hidden only through IsHiddenBlock or IsHiddenString
			' is not returned.
			If Node.IsHidden AndAlso IsTranslatable(Node.NodeType) AndAlso Node.OriginalText = WithText Then
				FoundNodes.Add(Node)
			End If

			If Node.Nodes.Count > 0 Then
				GetHiddenWithTextNodes(Node.Nodes, FoundNodes, WithText)
			End If
		Next

	End Sub

	Friend Sub GetHiddenNodes(Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow))

		For Each Node As clsLanguageGridRow In Nodes
			If Node.IsHidden AndAlso IsTranslatable(Node.NodeType) Then
				FoundNodes.Add(Node)
			End If

			If Node.Nodes.Count > 0 Then
				GetHiddenNodes(Node.Nodes, FoundNodes)
			End If
		Next

	End Sub

	''' <summary>
	''' Rows at each level are added whatever project they belong to; the project only steers the
	''' descent. Rows with no project are searched again with the filter, MLProject's rows are
	''' searched without it, and other projects' subtrees are skipped.
	''' </summary>
	Friend Sub GetHiddenNodesForProject(MLProject As MultiLangProject.ProjectInfoEx, Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow))

		For Each Node As clsLanguageGridRow In Nodes
			If Node.IsHidden AndAlso IsTranslatable(Node.NodeType) Then
				FoundNodes.Add(Node)
			End If

			If Node.Nodes.Count > 0 Then
				If Node.MLProject Is Nothing Then
					GetHiddenNodesForProject(MLProject, Node.Nodes, FoundNodes)
				ElseIf Node.MLProject Is MLProject Then
					GetHiddenNodes(Node.Nodes, FoundNodes)
				End If
			End If
		Next

	End Sub

	''' <summary>
	''' A property row is recognised by a ControlsNodeInfo in AssociatedObject, and PropName is
	''' compared with its SimpleName. Rows whose associated object is of another type never match.
	''' </summary>
	Friend Sub GetNonHiddenNonEnabledPropertyNodes(Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow), PropName As String)

		For Each Node As clsLanguageGridRow In Nodes
			If Not Node.IsHidden AndAlso Not Node.IsHiddenBlock AndAlso IsTranslatableDisabled(Node.NodeType) Then
				Dim cni As ControlsNodeInfo = TryCast(Node.AssociatedObject, ControlsNodeInfo)
				If Not cni Is Nothing AndAlso cni.SimpleName = PropName Then
					FoundNodes.Add(Node)
				End If
			End If

			If Node.Nodes.Count > 0 Then
				GetNonHiddenNonEnabledPropertyNodes(Node.Nodes, FoundNodes, PropName)
			End If
		Next

	End Sub

	Friend Sub GetEnabledPropertyNodes(Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow), PropName As String)

		For Each Node As clsLanguageGridRow In Nodes
			If IsEnabled(Node.NodeType) Then
				Dim cni As ControlsNodeInfo = TryCast(Node.AssociatedObject, ControlsNodeInfo)
				If Not cni Is Nothing AndAlso cni.SimpleName = PropName Then
					FoundNodes.Add(Node)
				End If
			End If

			If Node.Nodes.Count > 0 Then
				GetEnabledPropertyNodes(Node.Nodes, FoundNodes, PropName)
			End If
		Next

	End Sub

	''' <summary>
	''' Hidden counterpart of the two methods above: only IsHidden is checked, and any translatable
	''' type qualifies.
	''' </summary>
	Friend Sub GetHiddenPropertyNodes(Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow), PropName As String)

		For Each Node As clsLanguageGridRow In Nodes
			If Node.IsHidden AndAlso IsTranslatable(Node.NodeType) Then
				Dim cni As ControlsNodeInfo = TryCast(Node.AssociatedObject, ControlsNodeInfo)
				If Not cni Is Nothing AndAlso cni.SimpleName = PropName Then
					FoundNodes.Add(Node)
				End If
			End If

			If Node.Nodes.Count > 0 Then
				GetHiddenPropertyNodes(Node.Nodes, FoundNodes, PropName)
			End If
		Next

	End Sub

	''' <summary>
	''' Same three-way split as the property variants above, but for rows that carry an
	''' HtmlStringInfo, matched on AttributeName.
	''' </summary>
	Friend Sub GetNonHiddenNonEnabledAttributeNodes(Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow), PropName As String)

		For Each Node As clsLanguageGridRow In Nodes
			If Not Node.IsHidden AndAlso Not Node.IsHiddenBlock AndAlso IsTranslatableDisabled(Node.NodeType) Then
				Dim cni As HtmlStringInfo = TryCast(Node.AssociatedObject, HtmlStringInfo)
				If Not cni Is Nothing AndAlso cni.AttributeName = PropName Then
					FoundNodes.Add(Node)
				End If
			End If

			If Node.Nodes.Count > 0 Then
				GetNonHiddenNonEnabledAttributeNodes(Node.Nodes, FoundNodes, PropName)
			End If
		Next

	End Sub

	Friend Sub GetEnabledAttributeNodes(Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow), PropName As String)

		For Each Node As clsLanguageGridRow In Nodes
			If IsEnabled(Node.NodeType) Then
				Dim cni As HtmlStringInfo = TryCast(Node.AssociatedObject, HtmlStringInfo)
				If Not cni Is Nothing AndAlso cni.AttributeName = PropName Then
					FoundNodes.Add(Node)
				End If
			End If

			If Node.Nodes.Count > 0 Then
				GetEnabledAttributeNodes(Node.Nodes, FoundNodes, PropName)
			End If
		Next

	End Sub

	Friend Sub GetHiddenAttributeNodes(Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow), PropName As String)

		For Each Node As clsLanguageGridRow In Nodes
			If Node.IsHidden AndAlso IsTranslatable(Node.NodeType) Then
				Dim cni As HtmlStringInfo = TryCast(Node.AssociatedObject, HtmlStringInfo)
				If Not cni Is Nothing AndAlso cni.AttributeName = PropName Then
					FoundNodes.Add(Node)
				End If
			End If

			If Node.Nodes.Count > 0 Then
				GetHiddenAttributeNodes(Node.Nodes, FoundNodes, PropName)
			End If
		Next

	End Sub


	''' <summary>
	''' Matches rows of a named-resource-enabled or C++ define type. For controls rows
	''' (clsControlsNodeBase), ResourceNameFromScan is compared; every other row is compared by
	''' FullName. Both comparisons are exact, using =.
	''' </summary>
	Friend Sub GetNodesForNamedResource(Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow), FullResourceName As String)

		For Each Node As clsLanguageGridRow In Nodes
			If IsNamedResourceEnabled(Node.NodeType) OrElse IsCppDefine(Node.NodeType) Then
				Dim controlsNode As clsControlsNodeBase = TryCast(Node, clsControlsNodeBase)
				If Not controlsNode Is Nothing Then
					If controlsNode.ResourceNameFromScan = FullResourceName Then
						FoundNodes.Add(Node)
					End If
				Else
					If Node.FullName = FullResourceName Then
						FoundNodes.Add(Node)
					End If
				End If
			End If

			If Node.Nodes.Count > 0 Then
				GetNodesForNamedResource(Node.Nodes, FoundNodes, FullResourceName)
			End If
		Next

	End Sub


	''' <summary>
	''' Only clsRazorNode rows of a localizer-enabled type can match, and both ClassName and
	''' FullName must be equal. The same resource name under another class is left out.
	''' </summary>
	Friend Sub GetNodesForLocalizerResource(Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow), ClassName As String, ResourceName As String)

		For Each Node As clsLanguageGridRow In Nodes
			If IsLocalizerEnabled(Node.NodeType) Then
				Dim razorNode As clsRazorNode = TryCast(Node, clsRazorNode)
				If Not razorNode Is Nothing AndAlso razorNode.ClassName = ClassName AndAlso Node.FullName = ResourceName Then
					FoundNodes.Add(Node)
				End If
			End If

			If Node.Nodes.Count > 0 Then
				GetNodesForLocalizerResource(Node.Nodes, FoundNodes, ClassName, ResourceName)
			End If
		Next

	End Sub


#End Region


#Region "Get Componet Nodes"

	''' <summary>
	''' Component rows are added without searching inside them, so a component nested in another
	''' component is not returned. Any other row is searched further, even when it has no children.
	''' </summary>
	Friend Sub GetComponentNodes(Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow))
		For Each Node As clsLanguageGridRow In Nodes
			If Node.NodeType = enumNodeType.ntComponent Then
				FoundNodes.Add(Node)
			Else
				GetComponentNodes(Node.Nodes, FoundNodes)
			End If
		Next
	End Sub

#End Region


#Region "Get All Nodes"

	''' <summary>
	''' Flattens the tree in preorder, including every row.
	''' </summary>
	Friend Sub GetAllNodes(Nodes As TreeGridNodeCollection, FoundNodes As List(Of clsLanguageGridRow))
		For Each Node As clsLanguageGridRow In Nodes
			FoundNodes.Add(Node)

			If Node.Nodes.Count > 0 Then
				GetAllNodes(Node.Nodes, FoundNodes)
			End If
		Next
	End Sub

#End Region

#Region "Get MlString Nodes"

	''' <summary>
	''' Selects by the exact type ntSourceCodeStringEnabled rather than through a helper predicate.
	''' </summary>
	Friend Sub GetMlStringNodes(Nodes As TreeGridNodeCollection, SelectedNodes As List(Of clsLanguageGridRow))

		For Each Node As clsLanguageGridRow In Nodes
			If Node.NodeType = enumNodeType.ntSourceCodeStringEnabled Then
				SelectedNodes.Add(Node)
			End If

			If Node.Nodes.Count > 0 Then
				GetMlStringNodes(Node.Nodes, SelectedNodes)
			End If
		Next

	End Sub

	''' <summary>
	''' Searches only the project's source tree.
	''' </summary>
	Friend Function GetMlStringNodes(MLProject As MultiLangProject.ProjectInfoEx) As List(Of clsLanguageGridRow)
		Dim SelectedNodes As New List(Of clsLanguageGridRow)
		GetMlStringNodes(MLProject.RootNodeSource.Nodes, SelectedNodes)
		Return SelectedNodes
	End Function

	Friend Sub GetPotentialNamedResourceNodesWPF(Nodes As TreeGridNodeCollection, SelectedNodes As List(Of clsLanguageGridRow))

		For Each Node As clsLanguageGridRow In Nodes
			If IsNotNamedResource_IsEnabled(Node.NodeType) Then
				SelectedNodes.Add(Node)
			End If

			If Node.Nodes.Count > 0 Then
				GetPotentialNamedResourceNodesWPF(Node.Nodes, SelectedNodes)
			End If
		Next

	End Sub

	''' <summary>
	''' Searches only the project's controls tree, using IsNotNamedResource_IsEnabled.
	''' </summary>
	Friend Function GetPotentialNamedResourceNodesWPF(MLProject As MultiLangProject.ProjectInfoEx) As List(Of clsLanguageGridRow)
		Dim SelectedNodes As New List(Of clsLanguageGridRow)
		GetPotentialNamedResourceNodesWPF(MLProject.RootNodeControls.Nodes, SelectedNodes)
		Return SelectedNodes
	End Function

	''' <summary>
	''' Returns at the first hit. The Count check only saves a call on rows without children.
	''' </summary>
	Friend Function AnyMlStringNodes(Nodes As TreeGridNodeCollection) As Boolean
		For Each Node As clsLanguageGridRow In Nodes
			If Node.NodeType = enumNodeType.ntSourceCodeStringEnabled Then
				Return True
			End If

			If Node.Nodes.Count > 0 AndAlso AnyMlStringNodes(Node.Nodes) Then
				Return True
			End If
		Next

		Return False
	End Function

	Friend Function AnyMlStringNodes(MLProject As MultiLangProject.ProjectInfoEx) As Boolean
		Return AnyMlStringNodes(MLProject.RootNodeSource.Nodes)
	End Function

	Friend Function AnyPotentialNamedResourceNodes_WPF(Nodes As TreeGridNodeCollection) As Boolean
		For Each Node As clsLanguageGridRow In Nodes
			If IsNotNamedResource_IsEnabled(Node.NodeType) Then
				Return True
			End If

			If Node.Nodes.Count > 0 AndAlso AnyPotentialNamedResourceNodes_WPF(Node.Nodes) Then
				Return True
			End If
		Next

		Return False
	End Function

	Friend Function AnyPotentialNamedResourceNodes_WPF(MLProject As MultiLangProject.ProjectInfoEx) As Boolean
		Return AnyPotentialNamedResourceNodes_WPF(MLProject.RootNodeControls.Nodes)
	End Function


#End Region

#Region "Get NamedResource Nodes"

	Friend Function AnyNamedResourceNodes(Nodes As TreeGridNodeCollection) As Boolean
		For Each Node As clsLanguageGridRow In Nodes
			If IsNamedResourceEnabled(Node.NodeType) Then
				Return True
			End If

			If Node.Nodes.Count > 0 AndAlso AnyNamedResourceNodes(Node.Nodes) Then
				Return True
			End If
		Next

		Return False
	End Function

	''' <summary>
	''' Applies the same predicate to the source tree here and to the controls tree in the _WPF
	''' variant below.
	''' </summary>
	Friend Function AnyNamedResourceNodes(MLProject As MultiLangProject.ProjectInfoEx) As Boolean
		Return AnyNamedResourceNodes(MLProject.RootNodeSource.Nodes)
	End Function

	Friend Function AnyNamedResourceNodes_WPF(MLProject As MultiLangProject.ProjectInfoEx) As Boolean
		Return AnyNamedResourceNodes(MLProject.RootNodeControls.Nodes)
	End Function

	Friend Sub GetNamedResourceNodes(Nodes As TreeGridNodeCollection, SelectedNodes As List(Of clsLanguageGridRow))

		For Each Node As clsLanguageGridRow In Nodes
			If IsNamedResourceEnabled(Node.NodeType) Then
				SelectedNodes.Add(Node)
			End If

			If Node.Nodes.Count > 0 Then
				GetNamedResourceNodes(Node.Nodes, SelectedNodes)
			End If
		Next

	End Sub

	Friend Function GetNamedResourceNodes(MLProject As MultiLangProject.ProjectInfoEx) As List(Of clsLanguageGridRow)
		Dim SelectedNodes As New List(Of clsLanguageGridRow)
		GetNamedResourceNodes(MLProject.RootNodeSource.Nodes, SelectedNodes)
		Return SelectedNodes
	End Function

	Friend Function GetNamedResourceNodes_WPF(MLProject As MultiLangProject.ProjectInfoEx) As List(Of clsLanguageGridRow)
		Dim SelectedNodes As New List(Of clsLanguageGridRow)
		GetNamedResourceNodes(MLProject.RootNodeControls.Nodes, SelectedNodes)
		Return SelectedNodes
	End Function

#End Region

#Region "Save / Restore Selected Nodes"

	Friend Function FindSourceGridIndex_Strategy_1(ComponentNode As clsLanguageGridRow, LineNumber As Integer, OldId As Integer, NewID As Integer, OriginalText As String) As clsLanguageGridRow

		' We will need to remember whether any node on the line has been found.
		' Therefor: Only exact matches of the StringID are processed here. In case of no match go to strategy 2.
		Dim FoundLineNumber As Boolean = False

		' Find the matching node in the selected component node's children, which must match the line number AND stringId; otherwise continue.
		' Only the nodes directly under the component node are examined.
		For Each filespecNode As clsLanguageGridRow In ComponentNode.Nodes
			Dim src As clsSourceNode = TryCast(filespecNode, clsSourceNode)

			' If this is a source node under the component:
			If Not src Is Nothing Then
				If LineNumber = src.LineNumber Then
					FoundLineNumber = True

					' Both IDs are checked on each row in list order, so the first row on the line
					' that carries either ID is returned.
					If filespecNode.StringId = OldId Then
						Log("Match found in source code grid at index {0}, line number {1} and (old) String ID {2}", filespecNode.VirtualIndex, LineNumber, OldId)
						Return filespecNode
					End If

					If filespecNode.StringId = NewID Then
						Log("Match found in source code grid at index {0}, line number {1} and (new) String ID {2}", filespecNode.VirtualIndex, LineNumber, NewID)
						Return filespecNode
					End If

					Continue For
				ElseIf FoundLineNumber Then
					' If the same line number was found but no node with an equal stringID, then no exact match exists.

					Exit For
				End If
			End If
		Next
		Log("Strategy 1 failed. Line number probably changed since export.")
		Return Nothing
	End Function

	''' <summary>
	''' Ignores the line number and both IDs. It looks for enabled direct children whose
	''' OriginalText equals OriginalText and succeeds only on a unique match. Example: "Cancel" on
	''' one row returns that row; "Cancel" on two rows leaves Counter at 2 and returns Nothing.
	''' </summary>
	Friend Function FindSourceGridIndex_Strategy_2(ComponentNode As clsLanguageGridRow, LineNumber As Integer, OldId As Integer, NewID As Integer, OriginalText As String) As clsLanguageGridRow
		' Original string not found at all. Change of original string id or original project language resulting in original string change?
		' Ok, lets try a search for the best match then.
		' The definition of "best match" is the original text only set once so far.
		Dim Counter As Integer = 0
		Dim FoundNode As clsLanguageGridRow = Nothing

		' Only the nodes directly under the component node are examined.
		For Each filespecNode As clsLanguageGridRow In ComponentNode.Nodes
			If IsEnabled(filespecNode.NodeType) AndAlso filespecNode.OriginalText = OriginalText Then
				FoundNode = filespecNode
				Counter += 1
				' Intentionally continue searching for expected match count of 1.
			End If
		Next

		If Counter = 1 Then
			Log("Text {0} found in source code grid at index {1}", OriginalText, FoundNode.VirtualIndex)
			Return FoundNode
		End If

		Log("Strategy 2 failed.")
		Return Nothing
	End Function

	''' <summary>
	''' Same two-phase scan as the line-number version, but a row is located by FunctionName
	''' together with RelativeLineNumber. The scan ends at the first source row outside that
	''' function and offset once matching rows have been seen.
	''' </summary>
	Friend Function FindSourceGridIndex_Strategy_1(ComponentNode As clsLanguageGridRow, ElementName As String, LineOffset As Integer, OldId As Integer, NewID As Integer, OriginalText As String) As clsLanguageGridRow

		' We will need to remember whether any node on the line has been found.
		' Therefor: Only exact matches of the StringID are processed here. In case of no match go to strategy 2.
		Dim FoundLineNumber As Boolean = False

		' Find the matching node in the selected component node's children, which must match the function, line offset AND stringId; otherwise continue.
		' Only the nodes directly under the component node are examined.
		For Each filespecNode As clsLanguageGridRow In ComponentNode.Nodes

			' If this is a source node under the component:
			Dim SourceNode As clsSourceNode = TryCast(filespecNode, clsSourceNode)
			If Not SourceNode Is Nothing Then
				If SourceNode.FunctionName = ElementName AndAlso SourceNode.RelativeLineNumber = LineOffset Then
					FoundLineNumber = True

					If filespecNode.StringId = OldId Then
						' The {2:D3} format pads the offset to three digits; for example, 7 is
						' logged as 007.
						Log("Match found in source code grid at index {0}, function {1}+{2:D3} and (old) String ID {3}", filespecNode.VirtualIndex, ElementName, LineOffset, OldId)
						Return filespecNode
					End If

					If filespecNode.StringId = NewID Then
						Log("Match found in source code grid at index {0}, function {1}+{2:D3} and (new) String ID {3}", filespecNode.VirtualIndex, ElementName, LineOffset, NewID)
						Return filespecNode
					End If

					Continue For
				ElseIf FoundLineNumber Then
					' If the same line was found but no node with an equal stringID, then no exact match exists.

					Exit For
				End If
			End If
		Next

		Log("Strategy 1 failed. Function probably edited since export.")
		Return Nothing
	End Function

	''' <summary>
	''' Considers only enabled source rows of ElementName and requires exactly one of them to have
	''' the given text. The scan ends at the first enabled source row of another function after the
	''' block has started.
	''' </summary>
	Friend Function FindSourceGridIndex_Strategy_2(ComponentNode As clsLanguageGridRow, ElementName As String, LineOffset As Integer, OldId As Integer, NewID As Integer, OriginalText As String) As clsLanguageGridRow
		' Original string not found at all. Change of original string id or original project language resulting in original string change?
		' Ok, lets try a search for the best match then.

		' The definition of "best match" is the original text only set once so far.
		Dim Counter As Integer = 0
		Dim FoundNode As clsLanguageGridRow = Nothing
		Dim FoundFunctionName As Boolean = False

		' Find the matching node in the selected component node's children.
		' Only the nodes directly under the component node are examined.
		For Each FunctionNode As clsLanguageGridRow In ComponentNode.Nodes
			Dim SourceNode As clsSourceNode = TryCast(FunctionNode, clsSourceNode)
			' Disabled rows and non-source rows neither count nor end the block, because the
			' function-name test sits inside this condition.
			If Not SourceNode Is Nothing AndAlso IsEnabled(FunctionNode.NodeType) Then
				If SourceNode.FunctionName = ElementName Then
					FoundFunctionName = True

					If FunctionNode.OriginalText = OriginalText Then
						FoundNode = FunctionNode
						Counter += 1
						' Intentionally continue searching for expected match count of 1.
					End If
				ElseIf FoundFunctionName Then
					Exit For
				End If
			End If
		Next

		If Counter = 1 Then
			Log("Text {0} found in source code grid at index {1}", OriginalText, FoundNode.VirtualIndex)
			Return FoundNode
		End If

		Log("Strategy 2 failed.")
		Return Nothing
	End Function

	''' <summary>
	''' Same algorithm as the source-line Strategy 1, but only ASP script rows count and their line
	''' is the OuterLine of the attached SourceStringInfo.
	''' </summary>
	Friend Function FindScriptGridIndex_Strategy_1(ComponentNode As clsLanguageGridRow, LineNumber As Integer, OldId As Integer, NewID As Integer, OriginalText As String) As clsLanguageGridRow

		' Only exact matches of the StringID are processed here. In case of no match go to strategy 2.
		Dim FoundLineNumber As Boolean = False

		' Only the nodes directly under the component node are examined.
		For Each scriptNode As clsLanguageGridRow In ComponentNode.Nodes

			' If this is a script node under the component:
			If IsAspScript(scriptNode.NodeType) Then
				' DirectCast throws InvalidCastException if an ASP script row carries any other
				' associated object, so such rows must hold a SourceStringInfo.
				Dim StringInfo As MultiLangCommon.SourceStringInfo = DirectCast(scriptNode.AssociatedObject, MultiLangCommon.SourceStringInfo)
				If LineNumber = StringInfo.OuterLine Then
					FoundLineNumber = True

					If scriptNode.StringId = OldId Then
						Log("Match found in source code grid at index {0}, line number {1} and (old) String ID {2}", scriptNode.VirtualIndex, LineNumber, OldId)
						Return scriptNode
					End If

					If scriptNode.StringId = NewID Then
						Log("Match found in source code grid at index {0}, line number {1} and (new) String ID {2}", scriptNode.VirtualIndex, LineNumber, NewID)
						Return scriptNode
					End If

					Continue For
				ElseIf FoundLineNumber Then
					' If the same line number was found but no node with an equal stringID, then no exact match exists.

					Exit For
				End If
			End If
		Next

		Log("Strategy 1 failed. Line number probably changed since export.")
		Return Nothing
	End Function

	''' <summary>
	''' The line number and IDs are not used. Unlike the source variants, a row need not be a script
	''' row; it only has to be enabled and carry the same text.
	''' </summary>
	Friend Function FindScriptGridIndex_Strategy_2(ComponentNode As clsLanguageGridRow, LineNumber As Integer, OldId As Integer, NewID As Integer, OriginalText As String) As clsLanguageGridRow
		' The definition of "best match" is the original text only set once so far.
		Dim Counter As Integer = 0
		Dim FoundNode As clsLanguageGridRow = Nothing

		For Each scriptNode As clsLanguageGridRow In ComponentNode.Nodes
			If IsEnabled(scriptNode.NodeType) AndAlso scriptNode.OriginalText = OriginalText Then
				FoundNode = scriptNode
				Counter += 1
				' Intentionally continue searching for expected match count of 1.
			End If
		Next

		If Counter = 1 Then
			Log("Text {0} found in source code grid at index {1}", OriginalText, FoundNode.VirtualIndex)
			Return FoundNode
		End If

		Log("Strategy 2 failed.")
		Return Nothing
	End Function

#End Region

#Region "Create Partial Component Node"

	''' <summary>
	''' For each extended-property child of ParentNode, removes at most one simple-property sibling
	''' whose ResourceName matches ignoring case (String.Compare with ignoreCase True). Both loops
	''' run from the end, so a removal does not shift indices that are still to be visited. Only
	''' direct children are handled; grandchildren are left alone.
	''' </summary>
	Friend Sub RemoveDuplicateProperties(ParentNode As clsLanguageGridRow)
		If ParentNode.Nodes.Count > 0 Then
			For i As Integer = ParentNode.Nodes.Count - 1 To 0 Step -1
				Dim ChildNode As clsLanguageGridRow = CType(ParentNode.Nodes(i), clsLanguageGridRow)
				Select Case ChildNode.NodeType
					Case enumNodeType.ntExtendedProperty, enumNodeType.ntExtendedPropertyDisabled
						Dim ExtendedProperty As clsControlsNodeBase = TryCast(ChildNode, clsControlsNodeBase)
						If Not ExtendedProperty Is Nothing Then

							Dim ExtendedPropertyResourceName As String = ExtendedProperty.ResourceName
							For k As Integer = ParentNode.Nodes.Count - 1 To 0 Step -1
								Dim SimpleChildNode As clsLanguageGridRow = CType(ParentNode.Nodes(k), clsLanguageGridRow)
								Select Case SimpleChildNode.NodeType
									Case enumNodeType.ntSimpleProperty, enumNodeType.ntSimplePropertyDisabled
										Dim SimpleProperty As clsControlsNodeBase = TryCast(SimpleChildNode, clsControlsNodeBase)
										If Not SimpleProperty Is Nothing Then

											Dim SimplePropertyResourceName As String = SimpleProperty.ResourceName
											If String.Compare(ExtendedPropertyResourceName, SimplePropertyResourceName, True) = 0 Then
												Log("Removing duplicate property: " & ExtendedPropertyResourceName)
												ParentNode.Nodes.Remove(SimpleChildNode)
												' If the removed simple row came after the extended
												' one (k > i), indices up to i are unchanged and the
												' inner search just ends. If it came before (k < i),
												' the rows after it shift down one, so i is
												' decremented to keep pointing at the extended row.
												' Example: extended at 5 and simple at 2: after
												' removal the extended row is at 4, i becomes 4, and
												' the outer Next then visits 3.
												If k >= i Then Exit For
												i -= 1
												Exit For
											End If

										End If
								End Select
							Next

						End If
				End Select
			Next
		End If
	End Sub

	Friend Sub SetComponentNodeImageControls(ComponentNode As clsLanguageGridRow, RootName As String)
		Try
			' The root base type name is compared exactly with =. Any name not listed, including
			' Nothing, gets the closed-folder image. An exception while setting the image is shown
			' in the error dialog instead of being passed up.
			If RootName = "System.Windows.Forms.Form" Then
				ComponentNode.ImageIndex = 32	' windows form
			ElseIf RootName = "System.Windows.Forms.UserControl" Then
				ComponentNode.ImageIndex = 81	' user control
			ElseIf RootName = "System.Web.UI.Page" Then
				ComponentNode.ImageIndex = enumToolbarImages.tiWebPage	' web form
			ElseIf RootName = "System.Web.UI.UserControl" Then
				ComponentNode.ImageIndex = enumToolbarImages.tiWebControl	' web control
			ElseIf RootName = "System.Web.UI.MasterPage" Then
				ComponentNode.ImageIndex = enumToolbarImages.tiMasterPage	' web master page

			ElseIf RootName = "Dialog" Then
				ComponentNode.ImageIndex = 32	' dialog box
			ElseIf RootName = "Menu" Then
				ComponentNode.ImageIndex = 85	' menu

			ElseIf RootName = "System.Windows.Controls.Page" Then
				ComponentNode.ImageIndex = 99
			ElseIf RootName = "System.Windows.Controls.UserControl" Then
				ComponentNode.ImageIndex = 100
			ElseIf RootName = "System.Windows.Window" Then
				ComponentNode.ImageIndex = 101
			ElseIf RootName = "System.Windows.Application" Then
				ComponentNode.ImageIndex = 102

			ElseIf RootName = "System.Web.Mvc.ViewPage" Then
				ComponentNode.ImageIndex = 109

			Else
				ComponentNode.ImageIndex = enumToolbarImages.tiClosedFolder	' closed folder
			End If
		Catch ex As Exception
			ErrorMessageService.ShowErrorDialog(ex, "Error setting ItemPicture")
		End Try
	End Sub

#End Region


#Region "Helper Routines"

	' ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' ' Helper Routines:

	Friend Sub InsertNodeAlphabetically(Nodes As TreeGridNodeCollection, Node As clsLanguageGridRow)

		' Get correct array index for node sort position:
		Dim Index As Integer = 0
		' Finds the first row whose Name sorts after the new one, using String.Compare, which is
		' culture-aware. Equal names do not stop the scan, so the new node goes after existing
		' rows with the same name. Example: with existing names A, C, C, inserting B gives index 1
		' and inserting C gives index 3. The order is only alphabetical if Nodes already was.
		While Index < Nodes.Count
			Dim ExistingNode As clsLanguageGridRow = CType(Nodes(Index), clsLanguageGridRow)
			If String.Compare(Node.Name, ExistingNode.Name) < 0 Then
				Exit While
			End If
			Index += 1
		End While

		' Add node at that sort position:
		Nodes.Insert(Index, Node)

	End Sub

	Friend Sub CreateProjectRootNodeControls(MLProject As MultiLangProject.ProjectInfoEx)
		' Builds the project's root row for the controls grid, with the project name as its name
		' and simple name, an empty resource name and ArrayIndexOrCount set to -1.
		Dim Node As New clsControlsNode(enumNodeType.ntProject, MLProject, MLProject.ProjectName, "", Nothing)
		Node.ImageIndex = enumToolbarImages.tiClosedFolder
		Node.SimpleName = MLProject.ProjectName
		Node.ArrayIndexOrCount = -1
		Node.ResourceName = ""

		InsertNodeAlphabetically(tgvControlsGlobal.Nodes, Node)

		' Registration happens after insertion, so the project's controls root refers to a row
		' that is already in the grid.
		MLProject.Set_RootNodeControls(Node)
	End Sub

	Friend Sub CreateProjectRootNodeSource(MLProject As MultiLangProject.ProjectInfoEx)
		Dim Node As New clsSourceNode(enumNodeType.ntProject, MLProject, MLProject.ProjectName, "", Nothing)
		Node.ImageIndex = enumToolbarImages.tiClosedFolder

		' Source root counterpart: the row is placed among the other projects' roots by name, then
		' stored on the project.
		InsertNodeAlphabetically(tgvSourceGlobal.Nodes, Node)

		MLProject.Set_RootNodeSource(Node)
	End Sub

	Friend Sub CreateProjectRootNodeResources(MLProject As MultiLangProject.ProjectInfoEx)
		Dim Node As clsLanguageGridRow = Nothing
		' Resources root counterpart; the row is a plain clsLanguageGridRow rather than a controls
		' or source subclass.
		Node = New clsLanguageGridRow(enumNodeType.ntProject, MLProject, MLProject.ProjectName, "", Nothing, Nothing)
		Node.ImageIndex = enumToolbarImages.tiClosedFolder

		InsertNodeAlphabetically(tgvResourcesGlobal.Nodes, Node)

		MLProject.Set_RootNodeResources(Node)
	End Sub


	Friend Sub ClearHiddenPendingNodes(Nodes As TreeGridNodeCollection)
		' Children are reset before their parent. Nodes that are not clsLanguageGridRow are still
		' searched but have no flag to clear.
		For Each Node As TreeGridNode In Nodes
			ClearHiddenPendingNodes(Node.Nodes)
			Dim clgr As clsLanguageGridRow = TryCast(Node, clsLanguageGridRow)
			If clgr IsNot Nothing Then clgr.HiddenPending = False
		Next
	End Sub

	Friend Sub MarkRequiredResourcesAspNetCore(MLProject As MultiLangProject.ProjectInfoEx, ComponentSourceNode As clsLanguageGridRow, ClassName As String)
		' Finds, among the direct children of the project's resources root, the component row with
		' the same ClassName. Nothing changes if either component row is missing. Each
		' translatable resource row whose FullName equals that of an optional-enabled source row
		' with a StringId is retyped to ntNamedResourceRequired. The HashSet keeps each name
		' lookup constant-time.
		Dim ComponentResourcesNode As clsLanguageGridRow = CType(RootNodeResources(MLProject).Nodes.FirstOrDefault(Function(a) CType(a, clsLanguageGridRow).NodeType = enumNodeType.ntComponent AndAlso CType(a, clsLanguageGridRow).ClassName = ClassName), clsLanguageGridRow)
		If Not ComponentSourceNode Is Nothing AndAlso Not ComponentResourcesNode Is Nothing Then

			Dim HashOfrEnabledSourceNodeFullNames As New HashSet(Of String)()
			Dim EnabledSourceNodes As New List(Of clsLanguageGridRow)()
			GetEnabledNodes(ComponentSourceNode, EnabledSourceNodes, False)
			For Each clgr As clsLanguageGridRow In EnabledSourceNodes
				HashOfrEnabledSourceNodeFullNames.Add(clgr.FullName)
			Next

			Dim TranslatableNodesInRessources As New List(Of clsLanguageGridRow)()
			GetTranslatableNodes(ComponentResourcesNode.Nodes, TranslatableNodesInRessources)

			For Each clgr As clsLanguageGridRow In TranslatableNodesInRessources
				If HashOfrEnabledSourceNodeFullNames.Contains(clgr.FullName) Then
					clgr.NodeType = enumNodeType.ntNamedResourceRequired
				End If
			Next

		End If
	End Sub


	Friend Sub MarkRequiredResourcesAspNetCore2(MLProject As MultiLangProject.ProjectInfoEx, ComponentResourcesNode As clsLanguageGridRow)

		Dim ClassName As String = ComponentResourcesNode.ClassName

		' The properties come from the project's database for the component's ClassName. Each
		' ResourceName is matched against translatable direct children only, and the first match
		' is retyped to ntNamedResourceRequired. Properties without a matching row are skipped.
		Dim Properties As ICollection(Of MultiLangProjectDatabase.IControlProperty) = MLProject.ProjectInfo.PropertiesForComponent(ClassName)
		For Each Property1 As MultiLangProjectDatabase.IControlProperty In Properties
			Dim ResourceName As String = Property1.ResourceName
			Dim PropertyResourceNode As clsLanguageGridRow = CType(ComponentResourcesNode.Nodes.FirstOrDefault(Function(a) IsTranslatable(CType(a, clsLanguageGridRow).NodeType) AndAlso CType(a, clsLanguageGridRow).FullName = ResourceName), clsLanguageGridRow)
			If Not PropertyResourceNode Is Nothing Then
				PropertyResourceNode.NodeType = enumNodeType.ntNamedResourceRequired
			End If
		Next

	End Sub


	Friend Sub ClearHiddenPendingNodes(tgv As TreeGridView)
		ClearHiddenPendingNodes(tgv.Nodes)
	End Sub


	Friend Sub EnsureRowVisible(tgv As TreeGridView, Index As Integer)
		' Indices outside 0 to RowCount - 1, including -1, are ignored. Otherwise the row is
		' scrolled to the top of the view and its first cell becomes the current cell.
		If Index >= 0 AndAlso Index < tgv.RowCount Then
			tgv.FirstDisplayedScrollingRowIndex = Index
			tgv.CurrentCell = tgv.Rows(Index).Cells(0)
		End If
	End Sub


	''' <summary>
	''' Applies a string-ID change to the matching source row. The row is found under the component
	''' by line and ID (Strategy 1), with a fallback to a unique original-text match (Strategy 2).
	''' Nothing happens when the component or the row is not found. A deselection is applied and
	''' ends the work. Otherwise a selection, if requested, comes first, and then the ID is
	''' rewritten when the row does not already carry NewId.
	''' </summary>
	Friend Async Function UpdateStringIdForSource(MLProject As MultiLangProject.ProjectInfoEx, OldId As Integer, NewId As Integer, InternalName As String, LineNumber As Integer, HasBeenSelected As Boolean, HasBeenDeselected As Boolean) As Task

		' ' Find the component grid node to be updated:
		Dim ComponentNode As clsLanguageGridRow = FindComponentInSourceTreeByInternalName(MLProject, InternalName)

		If Not ComponentNode Is Nothing Then
			' ' find the StringID node beneath the component node:

			' Get the old original string text:
			Dim TempLanguageLogic As String = MLProject.OriginalIetfTag
			Dim OriginalText As String
			Try
				' The original-language text for OldId is needed only by Strategy 2. Any exception
				' from the store lookup is caught and OriginalText becomes an empty string, so the
				' search still runs.
				OriginalText = MLProject.TranslationStore.TranslationForIDAndLang(OldId, TempLanguageLogic).Text

			Catch ex As Exception
				' The StringID node exists but Store entry is missing.
				OriginalText = ""
			End Try

			Dim NodeForStringID As clsLanguageGridRow = FindSourceGridIndex_Strategy_1(ComponentNode, LineNumber, OldId, NewId, OriginalText)
			If NodeForStringID Is Nothing Then
				NodeForStringID = FindSourceGridIndex_Strategy_2(ComponentNode, LineNumber, OldId, NewId, OriginalText)
			End If

			If Not NodeForStringID Is Nothing Then
				Dim NodesForMerging As New List(Of clsLanguageGridRow)
				NodesForMerging.Add(NodeForStringID)

				If HasBeenDeselected Then
					' Deselection wins when both flags are set, and no ID rewrite follows it.
					Await controlToolWindow.SelectOrDeselectSourceNodesAsync(False, NodesForMerging, False, False)
					Return
				End If

				If HasBeenSelected Then
					Await controlToolWindow.SelectOrDeselectSourceNodesAsync(True, NodesForMerging, False, False)
				End If

				' Skipped when the row already carries NewId, for example when Strategy 1 matched
				' it by the new ID.
				If Not NodeForStringID.StringId = NewId Then

					' Create collection of all component nodes that need to be changed (nodes containing the updated named resource):
					Dim AllResourceNodes As New List(Of clsLanguageGridRow)
					' Rows in the project's source and controls trees that reference this row's
					' FullName as a named resource are gathered, so their IDs are rewritten
					' together with it.
					GetNodesForNamedResource(RootNodeSource(MLProject).Nodes, AllResourceNodes, NodeForStringID.FullName)
					GetNodesForNamedResource(RootNodeControls(MLProject).Nodes, AllResourceNodes, NodeForStringID.FullName)

					' Change stringID of all nodes containing the resource to the new ID:
					Await controlToolWindow.UpdateStringIdsHandleResourceNamesAsync(NodesForMerging, NewId, Nothing, AllResourceNodes)

					' The source code and Razor updates run after the resource names, each awaited
					' in turn.
					Await controlToolWindow.UpdateStringIdsInSourceCodeForNodesAsync(NodesForMerging, NewId)
					Await controlToolWindow.UpdateStringIdsInRazorForNodesAsync(NodesForMerging, NewId)
				End If
			End If

		End If

	End Function

	''' <summary>
	''' Same flow as UpdateStringIdForSource, but the row is located by ElementName and LineOffset
	''' through the element-relative strategies.
	''' </summary>
	Friend Async Function UpdateStringIdForSourceElement(MLProject As MultiLangProject.ProjectInfoEx, OldId As Integer, NewId As Integer, InternalName As String, ElementName As String, LineOffset As Integer, HasBeenSelected As Boolean, HasBeenDeselected As Boolean) As Task

		' ' Find the component grid node to be updated:
		Dim ComponentNode As clsLanguageGridRow = FindComponentInSourceTreeByInternalName(MLProject, InternalName)

		If Not ComponentNode Is Nothing Then

			' ' find the StringID node beneath the component node:

			' Get the old original string text:
			Dim TempLanguageLogic As String = MLProject.OriginalIetfTag
			Dim OriginalText As String
			Try
				OriginalText = MLProject.TranslationStore.TranslationForIDAndLang(OldId, TempLanguageLogic).Text
			Catch ex As Exception
				' The StringID node exists but Store entry is missing.
				OriginalText = ""
			End Try

			Dim NodeForStringID As clsLanguageGridRow = FindSourceGridIndex_Strategy_1(ComponentNode, ElementName, LineOffset, OldId, NewId, OriginalText)
			If NodeForStringID Is Nothing Then
				NodeForStringID = FindSourceGridIndex_Strategy_2(ComponentNode, ElementName, LineOffset, OldId, NewId, OriginalText)
			End If

			If Not NodeForStringID Is Nothing Then
				Dim NodesForMerging As New List(Of clsLanguageGridRow)
				NodesForMerging.Add(NodeForStringID)

				If HasBeenDeselected Then
					Await controlToolWindow.SelectOrDeselectSourceNodesAsync(False, NodesForMerging, False, False)
					Return
				End If

				If HasBeenSelected Then
					Await controlToolWindow.SelectOrDeselectSourceNodesAsync(True, NodesForMerging, False, False)
				End If

				If Not NodeForStringID.StringId = NewId Then

					' Create collection of all component nodes that need to be changed (nodes containing the updated named resource):
					Dim AllResourceNodes As New List(Of clsLanguageGridRow)
					GetNodesForNamedResource(RootNodeSource(MLProject).Nodes, AllResourceNodes, NodeForStringID.FullName)
					GetNodesForNamedResource(RootNodeControls(MLProject).Nodes, AllResourceNodes, NodeForStringID.FullName)

					Await controlToolWindow.UpdateStringIdsHandleResourceNamesAsync(NodesForMerging, NewId, Nothing, AllResourceNodes)

					Await controlToolWindow.UpdateStringIdsInSourceCodeForNodesAsync(NodesForMerging, NewId)
					Await controlToolWindow.UpdateStringIdsInRazorForNodesAsync(NodesForMerging, NewId)
				End If
			End If

		End If

	End Function

	''' <summary>
	''' Script variant: the component is looked up in the controls tree, the row is found with the
	''' script strategies, and a changed ID is written only through the properties update.
	''' </summary>
	Friend Async Function UpdateStringIdForScript(MLProject As MultiLangProject.ProjectInfoEx, OldId As Integer, NewId As Integer, InternalName As String, LineNumber As Integer, HasBeenSelected As Boolean, HasBeenDeselected As Boolean) As Task

		' ' Find the component grid node to be updated:
		Dim ComponentNode As clsLanguageGridRow = FindComponentInControlsTreeByInternalName(MLProject, InternalName)

		If Not ComponentNode Is Nothing Then
			' ' find the StringID node beneath the component node:

			' Get the old original string text:
			Dim TempLanguageLogic As String = MLProject.OriginalIetfTag
			Dim OriginalText As String
			Try
				OriginalText = MLProject.TranslationStore.TranslationForIDAndLang(OldId, TempLanguageLogic).Text

			Catch ex As Exception
				' The StringID node exists but Store entry is missing.
				OriginalText = ""
			End Try

			Dim NodeForStringID As clsLanguageGridRow = FindScriptGridIndex_Strategy_1(ComponentNode, LineNumber, OldId, NewId, OriginalText)
			If NodeForStringID Is Nothing Then
				NodeForStringID = FindScriptGridIndex_Strategy_2(ComponentNode, LineNumber, OldId, NewId, OriginalText)
			End If

			If Not NodeForStringID Is Nothing Then
				Dim NodesForMerging As New List(Of clsLanguageGridRow)
				NodesForMerging.Add(NodeForStringID)

				If HasBeenDeselected Then
					Await controlToolWindow.SelectOrDeselectSourceNodesAsync(False, NodesForMerging, False, False)
					Return
				End If

				If HasBeenSelected Then
					Await controlToolWindow.SelectOrDeselectSourceNodesAsync(True, NodesForMerging, False, False)
				End If

				If Not NodeForStringID.StringId = NewId Then
					Await controlToolWindow.UpdateStringIdsInPropertiesForNodesAsync(NodesForMerging, NewId)
				End If
			End If

		End If

	End Function

#End Region



	''' <summary>
	''' The string IDs an export writes: the IDs used in the project (UsedOnly) or every ID of its
	''' store; with OnlySelectedStatus only those untranslated in a selected and filtered language.
	''' </summary>
	Friend Function GetStringIDListForProject(MLProject As MultiLangProject.ProjectInfoEx, OnlySelectedStatus As Boolean, UsedOnly As Boolean) As List(Of Integer)
		' Tags holds the IETF tags of the languages that are both Selected and Filtered.
		Dim Tags As New List(Of String)(ProjectInfoExtensions.Languages(MLProject).Where(Function(x) x.Selected AndAlso x.Filtered).Select(Function(x) x.IetfTag))
		If UsedOnly Then
			Dim UsedIDs As List(Of Integer) = ListOfUsedIDs(MLProject)
			Return If(OnlySelectedStatus, ListOfUntranslatedIds(MLProject.TranslationStore, UsedIDs, Tags), UsedIDs)
		End If
		' Without UsedOnly, the whole store is the base. The two-argument ListOfUntranslatedIds
		' overload is used when filtering by status; otherwise each ProjectStringIDs entry is
		' projected to its ID.
		Return If(OnlySelectedStatus, ListOfUntranslatedIds(MLProject.TranslationStore, Tags), MLProject.TranslationStore.ProjectStringIDs.Select(Function(x) x.ID).ToList())
	End Function

End Module
