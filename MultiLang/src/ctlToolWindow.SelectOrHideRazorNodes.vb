' Edits Razor string nodes in the open editor as the user toggles them in the language grid.
' Enabling a node rewrites its string into a localizer call or a named resource reference.
' Disabling restores the literal, and hiding wraps it in double parentheses. Both edit paths turn
' the node's stored zero-based span into one-based edit points, insert or replace the text, then
' store the new span and text back on the node. LineNumberCorrectRazorMultipleAsync compares that
' stored text with the buffer to detect drift and rescans the component when a span no longer
' matches, while SetTabIndexAsync moves focus between the three grids on the UI thread.
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Imaging
Imports Microsoft.VisualStudio.Imaging.Interop
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Text.Tagging
Imports Microsoft.VisualStudio.TextManager.Interop
Imports MultiLang.DteUtil
Imports MultiLang.MetaDataProject
Imports MultiLangProject
Imports MS.VisualStudio.Shell.Interop
Imports MultiLang.CodeParser
Imports System.IO
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Classification
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.Text.Formatting
Imports Microsoft.VisualStudio.Text.Operations
Imports Microsoft.VisualStudio.Utilities
Imports Microsoft.VisualStudio.Language.Intellisense
Imports MultiLang.AutomatedStringId
Imports System.Collections.Immutable
Imports Microsoft.VisualStudio.Editor
Imports Microsoft.VisualStudio.Language.Intellisense.Utilities
Imports Microsoft.VisualStudio.Text.Adornments
Imports MultiLang.PropertyGridNotifier
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic
Imports Microsoft.CodeAnalysis.CSharp
Imports Microsoft.CodeAnalysis.Editing
Imports Microsoft.VisualStudio.ComponentModelHost
Imports System.EventArgs
Imports System.Runtime.CompilerServices
Imports System.Web.Razor

Imports TextSpan = Microsoft.VisualStudio.TextManager.Interop.TextSpan


Partial Public Class ctlToolWindow
    Inherits UserControl


    ''' <summary>
    ''' Turns translation on or off for one Razor node and rewrites its source text, returning True
    ''' on every path. The current state is read from the NodeType flags rather than Node.Enabled.
    ''' </summary>
    Private Async Function SelectOrDeselectRazorNodeCoreAsync(NewState As Boolean,
                                                         Node As clsLanguageGridRow,
                                                         ViewWrapper As TextViewWrapper,
                                                         cf As clsFile) As Task(Of Boolean)
        Dim RazorNode As clsRazorNode
        RazorNode = TryCast(Node, clsRazorNode)
        If RazorNode Is Nothing Then Return True  'should not happen

        Dim EditStringId As Integer = Node.StringId
        Dim proj As ProjectInfoEx = Node.MLProject
        Dim razorHtml As Boolean = IsEnabled(Node.NodeType)
        Dim OldName As String = Nothing
        Dim NewString As String = Nothing

        ' Asking for the state the NodeType flags already hold makes no edit at all.
        If NewState = razorHtml Then Return True

        If NewState Then  'Razor html part will be translated
            Node.Enabled = True
            Node.IsHiddenString = False

            ' StringLocalizer projects get an indexer call on the file's localizer, keyed by the
            ' original text itself; other projects get a named resource reference.
            If proj.SourceCodeSupport = enumSourceCodeSupport.StringLocalizer Then
                SetEnabled(Node.NodeType)
                ClearNamedResource(Node.NodeType)
                SetLocalizer(Node.NodeType)

                OldName = Node.OriginalText 'automated, we are not using oldName (it is Nothing here) but update the fullname, so linenumber correct can be used
                Node.FullName = OldName

                ' Example: with localizer L and text Hello, C# yields L["Hello"] and VB yields
                ' L("Hello"); any other language leaves NewString as Nothing.
                Select Case proj.ProgrammingLanguage
                    Case enumProgrammingLanguage.clCSharp
                        NewString = $"{cf.RazorLocalizer}[""{OldName}""]"
                    Case enumProgrammingLanguage.clVisualBasic
                        NewString = $"{cf.RazorLocalizer}(""{OldName}"")"
                End Select
                ' Html parts need a leading "@" so Razor evaluates the expression instead of
                ' emitting it as markup.
                If IsRazorHtml(Node.NodeType) Then
                    NewString = "@" & NewString
                End If

                ' The resource name comes from the file path: Pages\Index.cshtml becomes
                ' Pages.Index, and with root namespace MyApp the result is MyApp.Pages.Index.
                Dim ns As String = Path.ChangeExtension(cf.RelativePath, Nothing).Replace("\"c, "."c)
                Dim res As String = $"{proj.RootNamespace}.{ns}"
                Await proj.SimilarStuffLocalizerResourcesAsync(EditStringId, res, Node.OriginalText)
                ' Each language that already has a translation for this string is marked dirty for
                ' that resource.
                For Each ms As MultiLangProjectDatabase.ITranslation In proj.TranslationStore.TranslationsForID(EditStringId)
                    proj.DirtyAspCoreLanguages.Add(res, ms.IetfTag)
                Next
            Else
                SetEnabled(Node.NodeType)
                SetNamedResource(Node.NodeType)
                ClearLocalizer(Node.NodeType)

                ' Named resource mode reuses the name already tied to the string id or fabricates
                ' one from the text, and FullName keeps it for later.
                Dim OldNameR As String = Await proj.GetOrFabricateResourceNameAsync(EditStringId, Node.OriginalText, Nothing)
                OldName = OldNameR
                Node.FullName = OldName

                NewString = PrefixNamespaceForNamedResources(proj, OldName, GetResource.UseSetting)
                If IsRazorHtml(Node.NodeType) Then
                    NewString = "@" & NewString
                End If
            End If

        Else   'Razor html part will not be translated
            ' Read before the flags are cleared; in StringLocalizer projects it is replaced by the
            ' original text below.
            OldName = Node.FullName

            Node.Enabled = False
            ClearEnabled(Node.NodeType)
            ClearNamedResource(Node.NodeType)
            ClearLocalizer(Node.NodeType)
            Dim IsHtml As Boolean = IsRazorHtml(Node.NodeType)

            ' Setting -1 detaches the node from any string id. The old id is kept so it can be
            ' removed from the translation store, which happens only when the original text is
            ' empty.
            Dim OldStringID = EditStringId
            EditStringId = -1
            Node.StringId = EditStringId
            If String.IsNullOrEmpty(Node.OriginalText) Then
                Await RemoveStringIdIfUnusedAsync(Node.MLProject.TranslationStore, OldStringID, True)
            End If

            ' Html parts go back to bare markup text; code parts become a quoted literal again.
            If IsRazorHtml(Node.NodeType) Then
                NewString = Node.OriginalText
            Else
                NewString = """" & Node.OriginalText & """"
            End If

            ' Localizer resources are keyed by original text, so this class's entry is removed
            ' only when nothing else still uses it.
            If proj.SourceCodeSupport = enumSourceCodeSupport.StringLocalizer Then
                OldName = Node.OriginalText
                If Not String.IsNullOrEmpty(OldName) Then
                    Await proj.RemoveLocalizerResoourceIfNotUsedAsync(Node.ClassName, OldName)
                End If
            End If

        End If

        ' Stored positions are zero-based, while EditPointAtLineAndOffset takes a one-based line
        ' and column, hence the +1.
        Dim PosStart = RazorNode.OuterPos
        Dim PosEnd = RazorNode.OuterEnd

        Dim StringStartEdit As EditPoint = ViewWrapper.EditPointAtLineAndOffset(PosStart.LineIndex + 1, PosStart.CharacterIndex + 1)
        Dim StringEndEdit As EditPoint = ViewWrapper.EditPointAtLineAndOffset(PosEnd.LineIndex + 1, PosEnd.CharacterIndex + 1)
        ' An end that falls at the start of a line is pulled back to the end of the previous line,
        ' so the replaced range stops before that line break.
        If StringEndEdit.AtStartOfLine Then
            StringEndEdit.LineUp(1)
            StringEndEdit.EndOfLine()
        End If
        ' An empty span has no text to replace, so the new string is inserted at the end point.
        If PosStart.AbsoluteIndex = PosEnd.AbsoluteIndex Then
            Await ViewWrapper.InsertAsync(StringEndEdit, NewString)
        Else
            Await ViewWrapper.ReplaceTextAsync(StringStartEdit, StringEndEdit, NewString, 0)
        End If
        ' Positions are read back from the edit points after the edit and made zero-based again,
        ' so the span and OuterText describe the text now in the buffer;
        ' LineNumberCorrectRazorMultipleAsync relies on that match.
        PosStart = New Text.SourceLocation(StringStartEdit.AbsoluteCharOffset - 1, StringStartEdit.Line - 1, StringStartEdit.LineCharOffset - 1)
        PosEnd = New Text.SourceLocation(StringEndEdit.AbsoluteCharOffset - 1, StringEndEdit.Line - 1, StringEndEdit.LineCharOffset - 1)
        RazorNode.SetPositions(PosStart, PosEnd)
        RazorNode.OuterText = NewString
        Node.InvalidateRow()

        Return True
    End Function


    ''' <summary>
    ''' Wraps or unwraps a Razor string literal in double parentheses: text Hi hidden becomes
    ''' (("Hi")), and shown again becomes "Hi". The buffer is only edited when the hidden state
    ''' actually changes.
    ''' </summary>
    Private Async Function ShowOrHideRazorNodeCoreAsync(NewHiddenState As Boolean,
                                                            Node As clsLanguageGridRow,
                                                            ViewWrapper As TextViewWrapper) As Task
        Dim RazorNode As clsRazorNode
        RazorNode = TryCast(Node, clsRazorNode)
        If RazorNode Is Nothing Then Return  'should not happen

        If Not Node.IsHiddenString = NewHiddenState Then

            Node.IsHiddenString = NewHiddenState
            Dim NewString As String = Nothing

            If NewHiddenState Then  'string and ../string will be hidden
                NewString = "((""" & Node.OriginalText & """))"
            Else   'string and ../string won't be hidden
                NewString = """" & Node.OriginalText & """"
            End If

            Dim PosStart = RazorNode.OuterPos
            Dim PosEnd = RazorNode.OuterEnd
            Dim StringStartEdit As EditPoint = ViewWrapper.EditPointAtLineAndOffset(PosStart.LineIndex + 1, PosStart.CharacterIndex + 1)
            Dim StringEndEdit As EditPoint = ViewWrapper.EditPointAtLineAndOffset(PosEnd.LineIndex + 1, PosEnd.CharacterIndex + 1)
            ' Same insert-or-replace step as in selection, but an end at the start of a line is
            ' not pulled back here.
            If PosStart.AbsoluteIndex = PosEnd.AbsoluteIndex Then
                Await ViewWrapper.InsertAsync(StringEndEdit, NewString)
            Else
                Await ViewWrapper.ReplaceTextAsync(StringStartEdit, StringEndEdit, NewString, 0)
            End If
            PosStart = New Text.SourceLocation(StringStartEdit.AbsoluteCharOffset - 1, StringStartEdit.Line - 1, StringStartEdit.LineCharOffset - 1)
            PosEnd = New Text.SourceLocation(StringEndEdit.AbsoluteCharOffset - 1, StringEndEdit.Line - 1, StringEndEdit.LineCharOffset - 1)
            RazorNode.SetPositions(PosStart, PosEnd)
            RazorNode.OuterText = NewString
            Node.InvalidateRow()
        End If
    End Function


    ''' <summary>
    ''' Checks whether the Razor nodes of this project and component still match the buffer at their
    ''' stored spans. On the first mismatch, or when a span cannot be read, it rescans the component
    ''' and drops nodes left without a parent.
    ''' </summary>
    Private Async Function LineNumberCorrectRazorMultipleAsync(Nodes As List(Of clsLanguageGridRow),
                                                 MLProject As ProjectInfoEx,
                                                 CompName As String,
                                                 ViewWrapper As TextViewWrapper,
                                                 cf As clsFile) As Task

        Dim spanChanged As Boolean = False

        For Each Node In Nodes
            ' Nodes of other projects or components are skipped and never end the loop early.
            If IsRazor(Node.NodeType) AndAlso Node.MLProject Is MLProject AndAlso Node.ComponentName = CompName Then

                Dim RazorNode As clsRazorNode = TryCast(Node, clsRazorNode)
                If RazorNode IsNot Nothing Then
                    Try
                        Dim PosStart = RazorNode.OuterPos
                        Dim PosEnd = RazorNode.OuterEnd
                        Dim StringStartEdit As EditPoint = ViewWrapper.EditPointAtLineAndOffset(PosStart.LineIndex + 1, PosStart.CharacterIndex + 1)
                        Dim StringEndEdit As EditPoint = ViewWrapper.EditPointAtLineAndOffset(PosEnd.LineIndex + 1, PosEnd.CharacterIndex + 1)
                        Dim WholeNodeText As String = StringStartEdit.GetText(StringEndEdit)
                        If WholeNodeText <> RazorNode.OuterText Then
                            spanChanged = True
                        End If
                    Catch ex As Exception
                        ' A span that cannot be read, such as positions beyond the end after text
                        ' was removed, counts as changed.
                        spanChanged = True
                    End Try

                End If

                If spanChanged Then Exit For
            End If

        Next

        ' When every stored span still matches, no rescan is needed.
        If Not spanChanged Then Return

        'managing aspnet core project 27: automatic resources in Razor file: (re)scan from the beginning when string is added or removed (or length changed!)

        Using razor = New clsRazorParser()
            Dim tbl = Await razor.ScanRazorSingleComponentAsync(cf, 100, MLProject)

            'after adding or removing a string, the rest of the code might be modified, we have to merge old nodes (that can be moved but can't be modified by uses) with the rescanned new nodes
            For i = Nodes.Count - 1 To 0 Step -1
                If Nodes(i).Parent Is Nothing Then
                    Nodes.RemoveAt(i)
                End If
            Next
        End Using

    End Function
    ''' <summary>
    ''' Focusing controls must happen on the UI thread, so the switch comes first. Values other than
    ''' the three listed tabs set UITabIndex without moving focus.
    ''' </summary>
    Private Async Function SetTabIndexAsync(tb As enumTabNumbers) As Task
        Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
        UITabIndex = tb

        Select Case tb
            Case enumTabNumbers.tnControls
                tgvControlsGlobal.Focus()
            Case enumTabNumbers.tnSource
                tgvSourceGlobal.Focus()
            Case enumTabNumbers.tnResources
                tgvResourcesGlobal.Focus()
        End Select
    End Function

End Class
