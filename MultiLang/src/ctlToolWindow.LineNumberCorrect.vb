Imports System.IO
Imports System.Linq
Imports System.Threading
Imports System.Windows.Forms

Imports EnvDTE
Imports EnvDTE80
Imports MultiLangCodeParser.PresentationLayer
Imports MultiLangCodeParser.PresentationLayer.XamlCodeElements
Imports Wintellect.PowerCollections

Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.ComponentModelHost

Imports MultiLangOnline.OnlineVSTools
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Imports translator
Imports MultiLangCS.Resources
Imports MultiLangProject
Imports Microsoft.VisualStudio.LanguageServices
Imports Microsoft.VisualStudio.Text

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Verifies a stored source location by reparsing only the statement span and checking that the
    ''' token at IndexOnLine still equals the expected text. Throws for non-source node types and
    ''' returns False when there is no text document, the node is not a clsSourceNode, or the line
    ''' is past the end.
    ''' </summary>
    Private Async Function LineNumberCorrect1Async(ViewWrapper As TextViewWrapper, Node As clsLanguageGridRow) As Task(Of Boolean)
        If Not IsSourceCode(Node.NodeType) Then
            Throw New ApplicationException($"LineNumberCorrect1 called with NodeType {Node.NodeType} = {Node.NodeType.ToString}")
        End If
        Dim Ok As Boolean = False
        Dim SourceNode As clsSourceNode
        If ViewWrapper.TextDoc Is Nothing Then GoTo Done
        SourceNode = TryCast(Node, clsSourceNode)
        If SourceNode Is Nothing Then GoTo Done

        Dim SrcProject As ProjectInfoEx = Node.MLProject
        Dim File As clsFile = Await SrcProject.FormsAndControls.Files.FindByInternalName(Node.ComponentName)
        If File Is Nothing Then Throw New ApplicationException(String.Format("Failed to get ProjectItem for Component {0} in LineNumberCorrect1", Node.ComponentName))
        Dim LineNumber As Integer = SourceNode.LineNumber
        Dim indx As Integer = SourceNode.IndexOnLine
        Dim OriginalText As String = Node.OriginalText
        Dim nLines As Integer = ViewWrapper.LineCount()
        ' Localizer and validation attribute nodes are matched by FullName instead of their
        ' original text.
        If IsLocalizer(Node.NodeType) OrElse IsValidationAttribute(Node.NodeType) Then
            OriginalText = Node.FullName
        End If
        If LineNumber > nLines Then GoTo Done
        Dim MembStartDic As Wintellect.PowerCollections.OrderedMultiDictionary(Of Integer, EnvDTE.CodeAttribute) = Nothing
        If IsAttribute(Node.NodeType) Then
            MembStartDic = GetAttributesMap(File.Pit)
        End If
        Dim CodeInfo As clsFileCodeInfo = Nothing
        If SrcProject.ManagedCode Then
            CodeInfo = New clsFileCodeInfo
            Await CodeInfo.InitFromFileCodeModel(SrcProject, File.Pit)
        Else
            Dim CompName As String = Node.ComponentName
            If SrcProject.FuntionsInSourceFile().ContainsKey(CompName) Then
                CodeInfo = SrcProject.FuntionsInSourceFile()(CompName)
            End If
            If CodeInfo Is Nothing Then CodeInfo = New clsFileCodeInfo
        End If
        Dim Prs As New clsSourceParser(File.ProgLang, SrcProject.MlHideCommentString)
        Dim StatementBuffer As New MyCodeBuffer(ViewWrapper, SourceNode.ParserInfo.StartOfStatement, SourceNode.ParserInfo.EndOfStatement)
        ' Parse returns the token count, so it must exceed indx before Prs(indx) is read; for
        ' example, indx 2 needs at least 3 tokens.
        If Prs.Parse(StatementBuffer, SrcProject, File, False, MembStartDic, CodeInfo) > indx Then
            If Prs(indx).Text = OriginalText Then Ok = True
        End If
        ' Only a CodeInfo created here is disposed; the one taken from FuntionsInSourceFile
        ' belongs to the project and stays alive.
        If SrcProject.ManagedCode Then
            CodeInfo.Dispose()
            CodeInfo = Nothing
        End If
Done:
        If Not Ok Then Log("LineNumberCorrect1() returns false")
        Return Ok
    End Function

    ''' <summary>
    ''' If the quick check fails, the whole file is rescanned and the node is matched again. On
    ''' success RefNode points to the new node; returns False when there is no document, the rescan
    ''' yields nothing, or no match is found.
    ''' </summary>
    Private Async Function LineNumberCorrect2Async(ViewWrapper As TextViewWrapper, RefNode As MultiLangCommon.Ref(Of clsLanguageGridRow), Reselect As Boolean) As Task(Of Boolean)
        ' Testing shows, that the LineNumber of the Node may be incorrect. 
        ' As a consequence, the SpanOfStatement of the Node may cover the wrong Statement.
        ' Two Tasks are rendered incosistent. 
        '       replace the topmost "using" Statement with a "#Region ...".
        '       The statements within the "using" now have to be indiced and colorized one level deeper
        '       than any ot the other statements following the "using". In VB, there are "End Using" 
        '       Statements, which form a range of their own. In CS there are "}", for which no range is
        '       formed.
        ' It proves very difficult to insert a Node which has been created in the "wrong" place.
        ' Suppose the "#Region" of our example is not preceded by any other Statement. 
        ' It is very difficult to decide, whether this Node is before or after some other Node.
        ' If no code inserts have occured in the meantime, the optimal approach is to rescan the 
        ' file and to insert it as a "new" Node.
        ' Here we try to detect this situation and circumvent it by rescanning the Page and Selecting 
        ' the corresponding (new) Node.
        Dim Changes As List(Of clsLanguageGridRow)
        Dim NewFileNode As clsLanguageGridRow
        Dim NewNode As clsLanguageGridRow
        Dim Ok As Boolean = False
        If ViewWrapper.TextDoc Is Nothing Then Return Ok
        Dim Node As clsLanguageGridRow = RefNode.Value
        Ok = Await LineNumberCorrect1Async(ViewWrapper, Node)
        If Ok Then Return Ok
        Dim CompName As String = Node.ComponentName
        Dim StrId As String = Node.StringId
        Dim OriginalText As String = Node.OriginalText

        Dim File As clsFile = Await Node.MLProject.FormsAndControls.Files.FindByInternalName(CompName)
        If File Is Nothing Then Throw New ApplicationException(String.Format("Failed to get ProjectItem for Component {0} in LineNumberCorrect2", CompName))
        Log("Rescanning {0} in LineNumberCorrect2", File.InternalName)

        ' RescanSourceSingleComponent creates a new node for this StringId.
        NewFileNode = Await RescanSourceSingleComponentAsync(File)
        If NewFileNode Is Nothing Then Return Ok
        Changes = New List(Of clsLanguageGridRow)()
        NewNode = MatchUpNodeSourceCode(Node, NewFileNode.Nodes, Changes)
        If NewNode IsNot Nothing Then
            Ok = True
            ' The old node object is replaced, so pending edit text must move to the new one.
            NewNode.TextForUpdate = Node.TextForUpdate
            RefNode.Value = NewNode
            If Reselect Then
                NewNode.Selected = True
            End If
        End If
        Return Ok
    End Function

    ''' <summary>
    ''' Each project gets one bulk update bracket around all of its nodes; an empty list does
    ''' nothing.
    ''' </summary>
    Private Async Function ShowOrHideResourceNodesAsync(NewHiddenState As Boolean, Nodes As List(Of clsLanguageGridRow)) As Task
        Dim Projects As HashSet(Of ProjectInfoEx) = Nodes.Select(Function(x) x.MLProject).ToHashSet()
        For Each Proj As ProjectInfoEx In Projects
            Proj.TranslationStore.IncrementBulkUpdate()
            Proj.ProjectInfo.IncrementBulkUpdate()
            For Each NodeX As clsLanguageGridRow In Nodes.Where(Function(x) x.MLProject Is Proj)
                If IsTranslatableDisabled(NodeX.NodeType) Then
                    ' Only nodes whose state actually changes are updated and saved.
                    If NodeX.IsHidden Xor NewHiddenState Then
                        NodeX.IsHidden = NewHiddenState
                        Dim Ctrl As MultiLangProjectDatabase.IControlProperty = NodeX.MLProject.ProjectInfo.FindProperty(NodeX.ComponentName, NodeX.FullName)
                        ' A disabled entry without a stored property gets one created with the
                        ' requested hidden state.
                        If Ctrl Is Nothing Then
                            Ctrl = Await NodeX.MLProject.ProjectInfo.AddPropertyAsync(NodeX.ComponentName, NodeX.FullName, -1, False, NodeX.FullName, NewHiddenState)
                        Else
                            Await NodeX.MLProject.ProjectInfo.SetHiddenAsync(Ctrl, NewHiddenState)
                        End If
                        Await NodeX.MLProject.ProjectInfo.SavePropertyAsync(Ctrl)
                        NodeX.InvalidateRow()
                    End If
                End If
            Next
            Await Proj.TranslationStore.DecrementBulkUpdateAsync()
            Await Proj.ProjectInfo.DecrementBulkUpdateAsync()
        Next
        ' update UI:
        If NewHiddenState AndAlso HiddenModeForUI = HiddenModeUI.Shown Then
            HiddenModeForUI = HiddenModeUI.PartiallyHidden
            OnPropertyChanged(NameOf(HiddenModeForUI))
        End If
    End Function

End Class
