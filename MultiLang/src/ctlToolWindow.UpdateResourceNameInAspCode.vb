' Propagates a renamed named resource into the places that reference it and probes the online
' translation services. Both rename routines first collect every node carrying the old name under
' the project's control root, group them by component name, and then work one form or control at a
' time, re-reading that control's own subtree. The ASP routine edits page text through one text
' view per control and refreshes line positions before editing. The XAML routine updates the
' stored property and the node, then passes the nodes to the XAML parser. The three translator
' tests share one pattern: request the language list, initialise each active project, and fall
' back to tsServiceNotAvailable when disabled or on any exception.
Imports System.ComponentModel
Imports System.IO
Imports EnvDTE
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualStudio.Editor
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.Text.Outlining
Imports Microsoft.Web.Razor.Parser
Imports MultiLang.Constants
Imports MultiLang.Constants.HardCoded
Imports MultiLang.ModuleRegEx
Imports MultiLangCodeParser.CodeParser
Imports MultiLangCommon
Imports MultiLangGlobal
Imports MultiLangOnline
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports MultiLangUtil

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

#Region "Update items with a changed resource name when a named resource is renamed"

Friend Async Function UpdateResourceNameInAspCodeAsync(MLProject As ProjectInfoEx, OldResourceName As String,
                                                 NewResourceName As String, SourceParser As clsSourceParser) As Task
    'Gather all nodes matching the name and process them in one go per form/control
    Dim AllNodes As New List(Of clsLanguageGridRow)
    ' The whole tree is searched only to decide whether any work is needed and which components
    ' are involved; the per-control lists below are gathered again from each component's own
    ' subtree.
    GetNodesForNamedResource(MLProject.RootNodeControls.Nodes, AllNodes, OldResourceName)
    If AllNodes.Count > 0 Then
        'find the control containing the nodes
        Dim ResourceTextPrefix As String = MLProject.PrefixNamespaceForNamedResources(NewResourceName, GetResource.ForceLong)
        Dim HasRoot As Boolean = False
        ' A set, so each component's page is opened and edited once even when several of its nodes
        ' share the old name.
        Dim AllControlNames As HashSet(Of String) = AllNodes.Select(Function(x) x.ComponentName).ToHashSet
        For Each ControlName As String In AllControlNames
            Dim Control As clsFormOrControl = MLProject.FormsAndControls().FindByInternalName(ControlName)
            ' Components no longer found among the project's forms and controls are skipped
            ' without error.
            If Control Is Nothing Then
                Continue For
            End If
            Dim MainPit As EnvDTE.ProjectItem = Control.MainPit
            'retrieve the nodes for the current control
            Dim RootNode As clsLanguageGridRow = FindComponentInControlsTreeByInternalName(MLProject, ControlName)
            Dim Nodes As New List(Of clsLanguageGridRow)
            ' Nodes come from this component's subtree only, so the edits below touch only the
            ' page opened for it.
            GetNodesForNamedResource(RootNode.Nodes, Nodes, OldResourceName)

            ' The item is checked out before the text view opens it and before any text is
            ' changed.
            CheckOutProjectItem(MainPit)
            'use a single text view, load the entire page
            Using TextView As New TextViewWrapper(MainPit, False)
                'correct the line numbers
                Dim NodesChanged As Boolean = Await LineNumberCorrectHtmlMultipleAsync(Nodes, ControlName, TextView, Control, True)
                ' HasRoot accumulates, across all controls, whether any line-number correction
                ' changed nodes.
                HasRoot = HasRoot Or NodesChanged

                ' After a correction the list is rebuilt from the subtree, so the loop below works
                ' on refreshed nodes rather than those gathered before correcting.
                If NodesChanged Then
                    Nodes.Clear()
                    GetNodesForNamedResource(RootNode.Nodes, Nodes, OldResourceName)
                End If

                Dim RootHtml As HtmlStringInfo
                ' Only HTML string resources and node types enabled for named resources are
                ' rewritten; any other match is left untouched.
                For Each Node As clsLanguageGridRow In Nodes
                    If Node.NodeType = enumNodeType.ntHtmlStringResource Then
                        'correct the text
                        RootHtml = CType(Node.AssociatedObject, HtmlStringInfo)
                        Node.FullName = NewResourceName
                        ' Edit positions are loaded from the open view before inserting and saved
                        ' afterwards, so the stored positions follow the text moved by this
                        ' insertion.
                        RootHtml.LoadEditPositions(TextView)
                        Await RootHtml.InsertTextAsync(ResourceTextPrefix, TextView)
                        RootHtml.SaveEditPositions()
                    ElseIf IsNamedResourceEnabled(Node.NodeType) Then
                        'for C#/VB use the scanned resource name
                        Dim SourceInfo As SourceStringInfo = CType(Node.AssociatedObject, SourceStringInfo)
                        Node.FullName = NewResourceName
                        ' C# and VB script strings in the page go through the shared outer-string
                        ' insertion with the same prefix.
                        Await InsertAspScriptOuterStringAsync(TextView, SourceInfo, ResourceTextPrefix, True)
                    End If
                Next
                ' One save per page, after every node of this control has been edited through the
                ' same view.
                TextView.SaveConditional()
            End Using
        Next
        ' Scan results, now carrying the new names, are persisted only when caching of additional
        ' information is switched on.
        If AddInSettings.CacheAdditionalInformation Then
            MLProject.SaveSourceScanResults()
        End If
    End If
End Function

Friend Async Function UpdateResourceNameInXamlCode(MLProject As ProjectInfoEx, OldResourceName As String,
                                                 NewResourceName As String) As Task
    Await WaitABit()

    'Gather all nodes matching the name and process them in one go per form/control
    Dim AllNodes As New List(Of clsLanguageGridRow)
    GetNodesForNamedResource(MLProject.RootNodeControls.Nodes, AllNodes, OldResourceName)
    If AllNodes.Count > 0 Then
        Dim xamlNode As clsXamlNode
        Dim ControlName As String
        Dim Node As clsLanguageGridRow
        Dim Control As clsFormOrControl
        Dim AllControlNames As HashSet(Of String) = AllNodes.Select(Function(x) x.ComponentName).ToHashSet
        For Each ControlName In AllControlNames
            Control = MLProject.FormsAndControls().FindByInternalName(ControlName)
            ' Only WPF components are processed; missing components and other UI types are
            ' skipped.
            If Control Is Nothing OrElse Not IsWPF(Control.UiType) Then
                Continue For
            End If
            Dim RootNode As clsLanguageGridRow = FindComponentInControlsTreeByInternalName(MLProject, ControlName)
            Dim Nodes As New List(Of clsLanguageGridRow)
            GetNodesForNamedResource(RootNode.Nodes, Nodes, OldResourceName)

            For Each Node In Nodes
                ' Matches that are not XAML nodes are ignored.
                xamlNode = TryCast(Node, clsXamlNode)
                If xamlNode Is Nothing Then
                    Continue For
                End If
                ' The node's full name is used as the key for finding the control property whose
                ' resource name is changed.
                Dim JsonKey As String = Node.FullName
                Dim Prop As IControlProperty = MLProject.ProjectInfo.FindProperty(ControlName, JsonKey)
                ' The property is renamed first, then the node is given the same name, so both
                ' agree before the parser runs.
                Await MLProject.ProjectInfo.SetResourceNameAsync(Prop, NewResourceName)
                xamlNode.ResourceName = NewResourceName
            Next

            ' The parser receives the whole node list for this control at once, after every node
            ' carries the new name.
            Await XamlParser.UpdateResourceNameInNodes(Nodes, Control)
        Next
    End If
End Function
#End Region

#Region "Microsoft Translator"

    'Plugin needs to get info
    Private Async Sub TestMicrosoftTranslator()
        ' Any failure leaves the translator in tsServiceNotAvailable, so the status logged at the end is
        ' always set.
        Try
            ' The language list is requested only when the service is enabled; projects are
            ' initialised only after that call completes.
            If GeneralSettings.UseMicrosoftTranslator Then
                'quickly get the language list
                Await MTWrapper.GetLanguages()
                For Each MLProject In ActiveProjects
                    MLProject.InitMicrosoftTranslatorSupport()
                Next
            Else
                ' A disabled service is marked unavailable directly, without contacting it.
                MTWrapper.Status = enumTranslatorStatus.tsServiceNotAvailable
            End If
        Catch ex As FileNotFoundException
            Log("FileNotFoundException in MicrosoftTranslatorWrapper")
            Log(ex.Message)
            ' FusionLog carries the assembly binding details for the missing file, so it is logged
            ' only in this branch.
            Log(ex.FusionLog)
            MTWrapper.Status = enumTranslatorStatus.tsServiceNotAvailable
        Catch ex As Exception
            Log($"{ex.GetType.ToString} in MicrosoftTranslatorWrapper")
            Log(ex.Message)
            MTWrapper.Status = enumTranslatorStatus.tsServiceNotAvailable
        End Try

        ' Reached on every path, so the final status is always logged.
        Log($"Microsoft Translator status {MTWrapper.Status}")
    End Sub

#End Region

#Region "Google Translator"

    'Plugin needs to get info
    Private Async Sub TestGoogleTranslator()
        ' Same pattern as the Microsoft Translator test: any failure sets tsServiceNotAvailable.
        Try
            ' Same order as the Microsoft test: the language list first, then each active project.
            If GeneralSettings.UseGoogleTranslator Then
                'quickly get the language list
                Await GTWrapper.GetLanguages()
                For Each MLProject In ActiveProjects
                    MLProject.InitGoogleTranslatorSupport()
                Next
            Else
                GTWrapper.Status = enumTranslatorStatus.tsServiceNotAvailable
            End If
        Catch ex As FileNotFoundException
            Log("FileNotFoundException in GoogleTranslatorWrapper")
            Log(ex.Message)
            ' Assembly binding details for the missing file.
            Log(ex.FusionLog)
            GTWrapper.Status = enumTranslatorStatus.tsServiceNotAvailable
        Catch ex As Exception
            Log($"{ex.GetType.ToString} in GootleTranslatorWrapper")
            Log(ex.Message)
            GTWrapper.Status = enumTranslatorStatus.tsServiceNotAvailable
        End Try

        ' Logged on every path, whichever branch set the status.
        Log($"Google Translator status {GTWrapper.Status}")
    End Sub

#End Region

#Region "DeepL Translator"

    'Plugin needs to get info
    Private Async Sub TestDeepLTranslator()
        ' Same pattern as the Microsoft Translator test: any failure sets tsServiceNotAvailable.
        Try
            ' Same order as the other tests: the language list first, then each active project.
            If GeneralSettings.UseDeepLTranslator Then
                'quickly get the language list
                Await DLWrapper.GetLanguages()
                For Each MLProject In ActiveProjects
                    MLProject.InitDeepLTranslatorSupport()
                Next
            Else
                DLWrapper.Status = enumTranslatorStatus.tsServiceNotAvailable
            End If
        Catch ex As FileNotFoundException
            Log("FileNotFoundException in DeepLTranslationWrapper")
            Log(ex.Message)
            ' Assembly binding details for the missing file.
            Log(ex.FusionLog)
            DLWrapper.Status = enumTranslatorStatus.tsServiceNotAvailable
        Catch ex As Exception
            Log($"{ex.GetType.ToString} in DeepLTranslationWrapper")
            Log(ex.Message)
            DLWrapper.Status = enumTranslatorStatus.tsServiceNotAvailable
        End Try

        ' Logged on every path, whichever branch set the status.
        Log($"DeepL Translator status {DLWrapper.Status}")
    End Sub

#End Region

End Class
