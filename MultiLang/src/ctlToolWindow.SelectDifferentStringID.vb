' Handles the context-menu command that moves the right-clicked tool-window node to a different
' string ID. It first re-locates the node against the current file contents, using a Roslyn
' document, a text view or the HTML parse depending on the node kind, and picks the database name
' to show in the dialog. The selection dialog then runs on the main thread. When a new ID is
' chosen, it adjusts named-resource entries and rewrites the ID in the places that belong to the
' active tab. It then refreshes the original-language text and invalidates and stores the dirty
' nodes.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Diagnostics.CodeAnalysis
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio.LanguageServices
Imports MultiLang.clsWebDocument
Imports MultiLangCSTools
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.TextManager.Interop
Imports VSLangProj80
Imports System.IO
Imports System.Web.Razor.Parser.SyntaxConstants
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangOnline
Imports VBFileCodeModelEvents
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Globalization.CultureInfo
Imports TreeGridViewVirtual
Imports System.ComponentModel
Imports TextControlBoxNS
Imports MultiLangProject
Imports VBCStringEnumerators
Imports Microsoft.VisualStudio.Threading

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged


    Private Async Sub cmiSelectDifferentStringID_Click(sender As Object, e As EventArgs) Handles cmiSelectDifferentStringID.Click
        Dim theDoc As Microsoft.CodeAnalysis.Document = Nothing
        Dim dr As DialogResult
        Dim newId As Integer
        Dim mlProject As MultiLangProject.ProjectInfoEx
        Dim HasFoundNode As Boolean
        Dim containingDatabaseName As String
        Dim tab As enumTabNumbers
        Dim nodes As List(Of clsLanguageGridRow)
        Dim theError As Exception = Nothing
        Dim project As Microsoft.CodeAnalysis.Project
        Dim sar As HtmlStringInfo

        Try
            ' The tab is captured once, before any Await, so the Select Case near the end uses the
            ' tab that was active when the command started.
            tab = CType(UITabIndex, enumTabNumbers)
            dr = DialogResult.Cancel
            containingDatabaseName = ""
            ' HasFoundNode starts True so that controls nodes and other kinds, which are never
            ' re-located, pass the check further down.
            HasFoundNode = True

            If MouseClickNode IsNot Nothing Then
                mlProject = MouseClickNode.MLProject

                If IsControls(MouseClickNode.NodeType) Then
                    ' Controls nodes use their full name as the database name, while source nodes
                    ' use Name and ASP nodes use the HtmlStringInfo value.
                    containingDatabaseName = MouseClickNode.FullName
                ElseIf IsSourceCode(MouseClickNode.NodeType) Then

                    Dim containingProjectName As String = MouseClickNode.ComponentName
                    Dim codeFile As clsFile = MouseClickNode.File

                    project = mlProject.RoslynProject()

                    If project IsNot Nothing Then
                        ' The document is matched by name against the code file's Pit. A project
                        ' with no matching document falls through to the text-view path below.
                        theDoc = project.Documents.FirstOrDefault(Function(x) x.Name = codeFile.Pit.Name)
                    End If

                    If theDoc IsNot Nothing Then

                        Dim syntaxTree As SyntaxTree = Await theDoc.GetSyntaxTreeAsync
                        Dim syntaxTreeRoot As SyntaxNode = syntaxTree.GetRoot
                        Dim roslynSourceText As Microsoft.CodeAnalysis.Text.SourceText = Await theDoc.GetTextAsync

                        nodes = New List(Of clsLanguageGridRow)
                        ' LineNumberCorrectMultipleRoslynAsync works on a list, so the clicked
                        ' node is wrapped in a one-element list. When it returns True, an empty
                        ' list means the string no longer exists.
                        nodes.Add(MouseClickNode)

                        'If the line numbers are wrong because something has been modified since the last form save, correct them.
                        If Await LineNumberCorrectMultipleRoslynAsync(nodes, mlProject, containingProjectName, codeFile,
                                                                      syntaxTree, syntaxTreeRoot, roslynSourceText, True) Then
                            If nodes.Count = 0 Then
                                MouseClickNode = Nothing
                                HasFoundNode = False
                            Else
                                MouseClickNode = nodes(0)
                            End If
                        End If

                        ' The project is fetched again after the correction, and the document is
                        ' now matched by full file path rather than by name.
                        project = mlProject.RoslynProject()
                        theDoc = project.Documents.FirstOrDefault(Function(x) x.FilePath = codeFile.FullPath)

                    Else
                        ' Ref lets the async helper hand back a replacement node, because Visual
                        ' Basic Async methods cannot take ByRef parameters.
                        Dim newTVN As Ref(Of clsLanguageGridRow) = New Ref(Of clsLanguageGridRow)(MouseClickNode)

                        Using textView As TextViewWrapper = New TextViewWrapper(codeFile.Pit, False)
                            If textView.TextDoc IsNot Nothing Then
                                ' HasFoundNode is set here only when the text view has a document.
                                ' Otherwise it stays True and the node is used unchanged.
                                HasFoundNode = Await LineNumberCorrect2Async(textView, newTVN, True)
                            End If
                        End Using

                        MouseClickNode = newTVN.Value
                    End If

                    If MouseClickNode IsNot Nothing Then
                        containingDatabaseName = MouseClickNode.Name
                    End If
                ElseIf IsAsp(MouseClickNode.NodeType) Then
                    Dim newTVN As Ref(Of clsLanguageGridRow) = New Ref(Of clsLanguageGridRow)(MouseClickNode)
                    HasFoundNode = Await LineNumberCorrectHtmlAsync(newTVN, True)

                    MouseClickNode = newTVN.Value
                    ' For ASP nodes the database name comes from the HtmlStringInfo held in
                    ' AssociatedObject.
                    sar = CType(MouseClickNode.AssociatedObject, HtmlStringInfo)
                    containingDatabaseName = sar.DatabaseName
                Else
                    containingDatabaseName = ""
                End If

                ' Stops when the string could not be re-located or this node kind is not enabled.
                If Not HasFoundNode OrElse Not IsEnabled(MouseClickNode.NodeType) Then Return

                ' The modal dialog is shown only after switching to the main thread.
                Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync
                Using frm As New frmSelectDifferentString
                    dr = frm.SelectDifferentString(mlProject, tab, MouseClickNode.ComponentName, containingDatabaseName, MouseClickNode.StringId, newId)
                End Using

                ' Nothing changes when the dialog is not OK, the ID is -1, or the same ID is
                ' picked again, so the method exits.
                If dr <> DialogResult.OK OrElse newId = -1 OrElse newId = MouseClickNode.StringId Then Return

                nodes = New List(Of clsLanguageGridRow)

                nodes.Add(MouseClickNode)

                Dim newResourceNodes As List(Of clsLanguageGridRow) = Nothing
                Dim newResourceName As String = Nothing

                ' For named resources, the properties of the named-resources file are scanned for
                ' one that already uses newId. The first match gives newResourceName, which stays
                ' Nothing when no property has that ID.
                If IsNamedResource(MouseClickNode.NodeType) Then
                    For Each prop As MultiLangProjectDatabase.IControlProperty In mlProject.ProjectInfo.PropertiesForComponent(mlProject.FileForNamedResources)
                        If prop.StringID = newId Then
                            newResourceName = prop.ResourceName
                            Exit For
                        End If
                    Next

                    Dim origResourceName As String
                    Dim controlsNode As clsControlsNodeBase = TryCast(MouseClickNode, clsControlsNodeBase)

                    If controlsNode IsNot Nothing Then
                        ' Controls nodes carry the resource name found by the scan. Other nodes
                        ' fall back to their full name.
                        origResourceName = controlsNode.ResourceNameFromScan
                    Else
                        origResourceName = MouseClickNode.FullName
                    End If

                    newResourceNodes = New List(Of clsLanguageGridRow)

                    ' Every node in the source and controls trees that shares the original
                    ' resource name is collected.
                    GetNodesForNamedResource(mlProject.RootNodeSource.Nodes, newResourceNodes, origResourceName)
                    GetNodesForNamedResource(mlProject.RootNodeControls.Nodes, newResourceNodes, origResourceName)

                    ' The old property is removed, saved, and deleted from the resources tree and
                    ' the resource file only when the new ID already has a resource name and
                    ' exactly one node used the old name. For example, if two nodes share the old
                    ' name, Count is 2 and the old entry is kept.
                    If Not String.IsNullOrEmpty(newResourceName) AndAlso newResourceNodes.Count = 1 Then
                        Await mlProject.ProjectInfo.RemoveSinglePropertyAsync(mlProject.FileForNamedResources, MouseClickNode.FullName)
                        Await mlProject.ProjectInfo.SavePropertiesAsync

                        Dim resComp As clsLanguageGridRow = FindComponentInResourcesTreeByInternalName(mlProject, mlProject.FileForNamedResources)

                        If resComp IsNot Nothing Then
                            Dim resource As clsLanguageGridRow = FindNodeWithFullNameRecursive(resComp.Nodes, MouseClickNode.FullName)

                            If resource IsNot Nothing Then
                                resComp.Nodes.Remove(resource)
                                Dim file As clsFormOrControl = mlProject.FormsAndControls.FindByInternalName(mlProject.FileForNamedResources)
                                If file IsNot Nothing Then
                                    file.DeleteResource(resource.Name)
                                End If
                            End If
                        End If

                    End If
                End If

                ' Resource-name changes are applied before the per-tab rewrites below.
                Await UpdateStringIdsHandleResourceNamesAsync(nodes, newId, newResourceName, newResourceNodes)

                ' Controls rewrite properties and ASP script, Source rewrites code and Razor, and
                ' Resources rewrites resource entries. Any other tab gets no rewrite here.
                Select Case tab
                    Case enumTabNumbers.tnControls
                        Await UpdateStringIdsInPropertiesForNodesAsync(nodes, newId)
                        Await UpdateStringIdsInAspScriptForNodesAsync(nodes, newId)
                    Case enumTabNumbers.tnSource
                        Await UpdateStringIdsInSourceCodeForNodesAsync(nodes, newId)
                        Await UpdateStringIdsInRazorForNodesAsync(nodes, newId)
                    Case enumTabNumbers.tnResources
                        Await UpdateStringIdsInResourcesForNodesAsync(nodes, newId)
                End Select

                ' The original-language text for the new ID refreshes the nodes' original string.
                ' When no translation exists, the old text is left as it is.
                Dim translation As MultiLangProjectDatabase.ITranslation = mlProject.TranslationStore.TranslationForIDAndLang(newId, mlProject.OriginalIetfTag)

                If translation IsNot Nothing Then
                    Await Me.UpdateOriginalStringDirtyNodesAsync(nodes, translation.Text)
                End If

                ' Nodes are invalidated before the dirty resources are stored.
                InvalidateNodes(nodes)

                Await StoreDirtyResourcesAsync(nodes, mlProject)

                mlProject.CheckForInconsistentCase()
            End If
        Catch ex As Exception
            ' Visual Basic does not allow Await inside a Catch block, so the exception is kept and
            ' reported after End Try.
            theError = ex
        End Try

        If theError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(theError, "Unhandled error", True)
        End If
    End Sub

End Class
