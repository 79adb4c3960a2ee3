' Works out how each source class is localized, moves XAML files from old-style localization
' (x:Static or Binding) to named resources, and keeps the grid rows in step with code-analyzer
' events. The migration runs in a fixed order: find the affected nodes, ask the user on the main
' thread, give each node a resource name, then rewrite each WPF file's XAML and code-behind. All
' three routines read and change state held on ProjectInfoEx, such as SuppportModeInClass and the
' node trees. The async methods catch errors in Try and show them only after End Try, because
' Visual Basic does not allow Await inside a Catch block.
#Region "Imports statements"

Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports CodeElement = EnvDTE.CodeElement
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.CommandBars
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.Text.Operations
Imports Microsoft.VisualStudio.TextManager.Interop
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports MultiLanguage
Imports MultiLangBase
Imports MultiLangBase.ExtensionMethodsBase
Imports MultiLangBase.VsBugFixes
Imports MultiLangCodeParser
Imports MultiLangCommon
Imports MultiLangCS
Imports MultiLangDteUtil
Imports MultiLangLegacy
Imports MultiLangOnline
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports MultiLangUI
Imports MultiLangUtil
Imports WizardBase
Imports Task = System.Threading.Tasks.Task

#End Region

#Region "Partial class definition for the tool window"

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

    Private Delegate Sub MarkDirtyDelegate(StringId As Integer)
    Public Delegate Sub OnFirstProjectSelectedEventHandler()
    Public Delegate Sub SetFocusControlsGridEventHandler()
    Public Delegate Sub SetFocusResourcesGridEventHandler()
    Public Delegate Sub SetFocusSourceGridEventHandler()
    Public Delegate Sub ShowBarEventHandler(bar As VisibleBar, tip As String)
    Public Delegate Sub StartIncrementalSearchEventHandler(FirstCharacter As Char)

    Private Enum enumUpdateSource As Integer
        OriginalText = 0
        TextForUpdate = 1
        Language = 2
    End Enum

    ''' <summary>
    ''' Fills MLProject.SuppportModeInClass in place. Classes already in the dictionary keep their
    ''' entry, and the first qualifying row of a new class decides its mode.
    ''' </summary>
    Private Async Function GetSuppportModeInClassAsync(MLProject As ProjectInfoEx) As Task
        Dim CaughtException As Exception = Nothing
        Try
            ' Request a SourceCodeSupport value for every class that has user code
            Dim SuppportModeInClass As Dictionary(Of String, enumSourceCodeSupport) = MLProject.SuppportModeInClass
            Dim StringTableNodes As New List(Of clsLanguageGridRow)
            Call GetEnabledNodes(MLProject.RootNodeSource, StringTableNodes, False)
            For Each GridNode In StringTableNodes
                If (IsSourceCode(GridNode.NodeType)) Then
                    Dim SourceNode = TryCast(GridNode, clsSourceNode)
                    If (SourceNode IsNot Nothing) Then
                        Dim ClassName = SourceNode.ClassName
                        ' HasContent skips rows without a class name, and ContainsKey makes the
                        ' first row win: if class A yields a named-resource row and then a
                        ' localizer row, A stays NamedResources.
                        If (ClassName.HasContent AndAlso Not SuppportModeInClass.ContainsKey(ClassName)) Then
                            ' Named resources are tested before localizers, so a node type that
                            ' passes both checks is recorded as NamedResources.
                            If (IsNamedResource(GridNode.NodeType)) Then
                                SuppportModeInClass.Add(ClassName, enumSourceCodeSupport.NamedResources)
                            ElseIf (IsLocalizer(GridNode.NodeType)) Then
                                SuppportModeInClass.Add(ClassName, enumSourceCodeSupport.StringLocalizer)
                            Else
                                SuppportModeInClass.Add(ClassName, enumSourceCodeSupport.None)
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            CaughtException = ex
        End Try
        If (CaughtException IsNot Nothing) Then
            Await ErrorMessageService.ShowErrorDialogAsync(CaughtException, "Unhandled error in GetSuppportModeInClass")
        End If
    End Function

    Private Function RemoveOldStyleXamlLocalizationAsync(MLProject As ProjectInfoEx) As Task
        ' Passes the dialog-based query into the general overload, which only needs a function
        ' that returns True to migrate.
        Return RemoveOldStyleXamlLocalizationAsync(MLProject, AddressOf QueryUpdateOldXamlLocalization)
    End Function

    ' The WPF window stays out of the Async state machine, so that it loads where WPF is missing.
    Private Function QueryUpdateOldXamlLocalization(ComponentList As IEnumerable(Of String)) As Boolean?
        ' The view model's list is filled before ShowDialog, so the window shows every file name
        ' it was given.
        Dim ViewModel As New vmUpdateOldXamlLocalization
        Dim UpdateOldXamlLocalization = New wndUpdateOldXamlLocalization(ViewModel)
        For Each FileName In ComponentList
            ViewModel.ComponentList.Add(FileName)
        Next
        UpdateOldXamlLocalization.Owner = System.Windows.Window.GetWindow(GlobalService.WPFToolWindow)
        ' ShowDialog returns a nullable Boolean, and the caller migrates only on True.
        Return UpdateOldXamlLocalization.ShowDialog
    End Function

    ''' <summary>
    ''' Query gets the XAML files with old-style localization and answers whether to migrate them.
    ''' </summary>
    Private Async Function RemoveOldStyleXamlLocalizationAsync(MLProject As ProjectInfoEx, Query As Func(Of IEnumerable(Of String), Boolean?)) As Task
        ' The idea here is to replace the old-style localization with new-style localization
        Dim NodesWithOldStyleXamlLocalization = MLProject.RootNodeControls.
            [Where](Function(x) If(TryCast(x, clsXamlNode)?.
            LocalizationMethod = clsXamlNode.XamlLocalizationMethod.XStatic OrElse
            TryCast(x, clsXamlNode)?.
            LocalizationMethod = clsXamlNode.XamlLocalizationMethod.Binding, False))

        ' Even when nothing is found, execution still reaches Clear_OldStyleXamlLocalization at
        ' the end.
        If (NodesWithOldStyleXamlLocalization.Count = 0) Then
            ' No need to show the window as it will be empty
        Else
            ' Get the names of all XAML files with old-style localization
            Dim HashOfComponent = NodesWithOldStyleXamlLocalization.Where(Function(x) IsTranslatable(x.NodeType) AndAlso x.MLProject Is MLProject).Select(Function(x) x.ComponentName).ToHashSet
            ' The dialog, the DTE project items and the text views below are used from the main
            ' thread.
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
            Dim Result As Boolean? = Query(HashOfComponent)
            ' A Nothing result, such as a dialog closed without an answer, counts as False here,
            ' so nothing is changed.
            If (Result) Then

                For Each NodeWithOldStyleXamlLocalization In NodesWithOldStyleXamlLocalization
                    Dim XamlNode As clsXamlNode = TryCast(NodeWithOldStyleXamlLocalization, clsXamlNode)
                    If (XamlNode IsNot Nothing) Then
                        Dim ResourceName As String = Nothing
                        ' The resource name comes from the node's StringId and OriginalText, and
                        ' the same name is then written to the node and to its property row.
                        ResourceName = Await MLProject.GetOrFabricateResourceNameAsync(NodeWithOldStyleXamlLocalization.StringId, NodeWithOldStyleXamlLocalization.OriginalText, Nothing)
                        XamlNode.ResourceName = ResourceName
                        Dim XamlControlPropertyRow = Await GetPropertyRowAsync(MLProject, NodeWithOldStyleXamlLocalization.ComponentName, NodeWithOldStyleXamlLocalization.FullName)
                        Await MLProject.ProjectInfo.SetResourceNameAsync(XamlControlPropertyRow, ResourceName)
                    End If
                Next

                ' Each Count enumerates the deferred query again.
                Log($"Replacing numbered resources with named resources for {NodesWithOldStyleXamlLocalization.Count} node(s) in {HashOfComponent.Count} XAML file(s)")

                For Each FileName In HashOfComponent
                    Dim XamlForm = MLProject.FormsAndControls.FindByInternalName(FileName)
                    ' A file name that is not found among the forms is skipped without a message.
                    If (XamlForm Is Nothing) Then Continue For
                    Log($"Processing {FileName}")
                    ' Only WPF forms have their XAML and code-behind rewritten. Nodes of other
                    ' forms keep the resource names assigned above.
                    If (IsWPF(XamlForm.UiType)) Then
                        ' The full node set is passed together with this form.
                        Await XamlParser.SelectOrDeselectNodes(True, NodesWithOldStyleXamlLocalization, XamlForm)

                        Dim CodePit As EnvDTE.ProjectItem = XamlForm.UserCodePit
                        ' A WPF form without a code-behind item still had its XAML handled above,
                        ' and only the code removal is skipped.
                        If (CodePit Is Nothing) Then Continue For
                        ' Both Using blocks release the text view and class array after each file,
                        ' even when a removal throws.
                        Using TextViewWrapper As New TextViewWrapper(CodePit, False)
                            Using ClassArray = New clsClassArray(CodePit)
                                Dim PageClass As CodeElement = ClassArray.FormControlPageClass

                                If (PageClass IsNot Nothing) Then
                                    ' ClassItem carries the form, this control's name and the page
                                    ' class's full name into all three removal calls.
                                    Dim ClassItem As New clsLanguageSwitchingCompListItem(XamlForm, Me.Name)
                                    ClassItem.ClassName = PageClass.FullName
                                    ' The three removals edit the same text view in turn, and one
                                    ' Save at the end writes all their changes together.
                                    Await RemoveMlUpdateControlsProjectItemAsync(TextViewWrapper, PageClass, ClassItem)
                                    Await RemoveAddHandlerStatementProjectItemAsync(MLProject, TextViewWrapper, PageClass, ClassItem)
                                    Await RemoveRemoveHandlerStatementProjectItemAsync(MLProject, TextViewWrapper, PageClass, ClassItem)
                                    TextViewWrapper.Save()
                                End If
                            End Using

                        End Using
                    End If

                Next
            End If
        End If
        ' This runs whenever no exception escapes, so the old-style flags are cleared even when
        ' the user declines or nothing was found.
        MLProject.Clear_OldStyleXamlLocalization()
    End Function

    ''' <summary>
    ''' Runs as an Async Sub event handler, so no caller can observe its exceptions. Every error
    ''' is caught here and shown in an error dialog.
    ''' </summary>
    Private Async Sub CodeAnalyzerEventHandler(sender As Object, args As AnalzerEventArgs)
        Dim CaughtException As Exception = Nothing
        Try
            Dim MLProject As ProjectInfoEx = Nothing
            ' When the event has no project file, the project is found from the source file
            ' instead.
            If (args.ProjectFile Is Nothing) Then
                MLProject = ProjectService.GetProjectInfoForSourceFile(args.SourceFile)
            Else
                MLProject = ProjectService.GetProjectInfo(args.ProjectFile)
            End If
            ' Events for unknown projects, or for projects without loaded form data, are ignored.
            If (MLProject Is Nothing OrElse MLProject.FormsAndControls Is Nothing OrElse MLProject.FormsAndControls.Files Is Nothing) Then Exit Sub
            ' The changed file is matched by full path, ignoring case, and the first match is
            ' used.
            Dim ParentOfChanged = MLProject.FormsAndControls.Files.FirstOrDefault(Function(x) x.FullPath.Equals(args.SourceFile, StringComparison.InvariantCultureIgnoreCase))
            If (ParentOfChanged Is Nothing) Then Exit Sub
            ' IgnoreModule marks the whole module as ignored and empties its rows. Every other
            ' event type updates single string rows.
            If (args.EventType = AnalyzerEventType.IgnoreModule) Then
                Dim InternalName = ParentOfChanged.InternalName
                Await MLProject.ProjectInfo.IgnoreModuleAsync(InternalName, True)
                Dim AllHitsControl As New HashSet(Of clsLanguageGridRow)
                ' AddNonNull skips trees without the component, and the HashSet keeps a row only
                ' once when the same row comes back from two lookups.
                AddNonNull(AllHitsControl, MLProject.FindComponentInControlsTreeByInternalName(InternalName))
                AddNonNull(AllHitsControl, MLProject.FindComponentInSourceTreeByInternalName(InternalName))
                AddNonNull(AllHitsControl, MLProject.FindComponentInResourcesTreeByInternalName(InternalName))
                For Each ControlNode In AllHitsControl
                    ControlNode.ImageIndex = 93
                    ' Whether an ignored module stays visible follows the HideIgnoredModules
                    ' setting.
                    ControlNode.IsHidden = AddInSettings.HideIgnoredModules
                    If (ParentOfChanged.ParentFOC IsNot Nothing) Then
                        ' Child nodes are removed from the string-id index before Nodes.Clear.
                        ' Doing it in the other order would leave nothing to remove and keep stale
                        ' index entries.
                        ParentOfChanged.ParentFOC.MLProject.RemoveNodesFromStringIDIndex(ControlNode.Nodes)
                    End If
                    ControlNode.Nodes.Clear()
                Next
            Else
                ' Other events work only on the component's rows in the source tree, found by
                ' relative path.
                Dim ParentNode = MLProject.FindComponentInSourceTreeByRelativeName(ParentOfChanged.RelativePath)
                If (ParentNode Is Nothing) Then Exit Sub
                ' The changed node's path is computed once and compared with each row's path.
                Dim PathChanged = RoslynPath.PathFromNode(args.Node)
                Dim NodeChanged As Boolean = False
                Dim NodeList As New List(Of clsLanguageGridRow)
                ' GetTranslatableNodes collects the component's translatable rows into NodeList.
                GetTranslatableNodes(ParentNode.Nodes, NodeList)
                For Each SourceNode In NodeList

                    Dim MLNode = TryCast(SourceNode, clsSourceNode)
                    Dim ParserInfo = MLNode?.ParserInfo
                    If (ParserInfo IsNot Nothing) Then
                        Dim SourceStringPath = TryCast(ParserInfo.RoslynNodePath, RoslynPath)
                        ' A row without a stored path gets one from its cached syntax node, along
                        ' with the node's text. Later events reuse both values.
                        If (SourceStringPath Is Nothing) Then
                            Dim SourceStringSyntaxNode = TryCast(ParserInfo.RoslynSyntaxNode, Microsoft.CodeAnalysis.SyntaxNode)
                            If (SourceStringSyntaxNode IsNot Nothing) Then
                                SourceStringPath = RoslynPath.PathFromNode(SourceStringSyntaxNode)
                                ParserInfo.RoslynNodePath = SourceStringPath
                                ParserInfo.RoslynNodeText = SourceStringSyntaxNode.ToString
                            End If
                        End If
                        ' Only rows whose stored path matches the changed node's path through
                        ' ShorterPathMatches are updated.
                        If (SourceStringPath IsNot Nothing AndAlso SourceStringPath.ShorterPathMatches(PathChanged)) Then
                            ' A difference between the cached text and the analyzer's node text
                            ' marks the node as changed.
                            If (ParserInfo.RoslynNodeText <> args.Node.ToString) Then
                                NodeChanged = True
                            End If
                            ' New, Replaced, Update and the code fixes' MLStringInserted and
                            ' ResourceInserted re-enable the row with the analyzer's string id. The cached text becomes the new node string, so the
                            ' next event compares against it.
                            If (args.EventType = AnalyzerEventType.New OrElse args.EventType = AnalyzerEventType.Replaced OrElse args.EventType = AnalyzerEventType.Update OrElse args.EventType = AnalyzerEventType.MLStringInserted OrElse args.EventType = AnalyzerEventType.ResourceInserted) Then
                                SourceNode.StringId = args.StringID
                                SourceNode.Enabled = True
                                SourceNode.IsHiddenString = False
                                ParserInfo.RoslynNodeText = args.NewNodeString
                            ElseIf (args.EventType = AnalyzerEventType.TooLong) Then
                                SourceNode.Enabled = False
                                SourceNode.IsHiddenString = True
                            ElseIf (args.EventType = AnalyzerEventType.Ignore OrElse args.EventType = AnalyzerEventType.Hide) Then
                                SourceNode.Enabled = False
                                SourceNode.IsHidden = True
                            ElseIf (args.EventType = AnalyzerEventType.NoAdd) Then
                                SourceNode.Enabled = False
                                SourceNode.IsHiddenBlock = True
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            CaughtException = ex
        End Try
        ' The error dialog runs after End Try, so any exception from this handler ends up in it.
        If (CaughtException IsNot Nothing) Then
            Await ErrorMessageService.ShowErrorDialogAsync(CaughtException, "Unhandled error in CodeAnalyzerEventHandler")
        End If
    End Sub

End Class

#End Region
