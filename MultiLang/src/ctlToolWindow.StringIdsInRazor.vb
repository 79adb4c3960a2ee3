' Rewrites Razor references in the editor so that selected grid rows point at a new string id,
' handled project by project and then file by file. For each file it corrects the rows' line
' numbers, then walks the rows from last to first. It either takes the resource name from a
' localizer row or rewrites the row's outer text and updates its stored positions. The resource
' name is kept across files and rows of the same project.
Imports System.Collections.Generic
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Threading.Tasks
Imports System.Linq
Imports System.Xml.Serialization
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualBasic
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.CommandBars
Imports Microsoft.VisualStudio.Editor
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.TextManager.Interop
Imports Microsoft.VisualStudio.OLE.Interop
Imports Microsoft.Win32
Imports Microsoft.CodeAnalysis
Imports MultiLangServices
Imports System.Web.Razor
Imports System.Web.Razor.Text
Imports System.Data.SqlServerCe

Partial Public Class ctlToolWindow

    Inherits UserControl
    Implements INotifyPropertyChanged

#Region "Local variables"
#End Region

#Region "Class variables"
#End Region

#Region "Member functions"
    Friend Async Function UpdateStringIdsInRazorForNodesAsync(SelectedNodes As List(Of clsLanguageGridRow), StringId As Integer) As Task
        Await Task.FromResult(True)

        ' Predicate for FirstOrDefault that picks the control property carrying the requested
        ' string id.
        Dim PropertySid = Function(p as MultiLangProjectDatabase.IControlProperty) (p.StringID = StringId)

        ' The HashSet drops duplicate rows, so each row is edited at most once.
        Dim RazorNodes = (From n In SelectedNodes Where IsRazor(n.NodeType)).ToHashSet

        For Each p In (From x In RazorNodes Select x.MLProject).ToHashSet
            Dim NodesInProject = (From n in RazorNodes Where n.MLProject Is p).ToHashSet
            Dim ResourceName As String = Nothing
            
            ' The lookup in the project's named-resource file runs only when some row in this
            ' project is a named resource.
            If (From n In NodesInProject Where IsNamedResource(n.NodeType)).Any
                Dim RProperty = p.ProjectInfo.PropertiesForComponent(p.FileForNamedResources).FirstOrDefault(PropertySid)
                ResourceName = RProperty.ResourceName
            End If

            Dim FilesToCheck = (From x In NodesInProject Select x.File).ToHashSet
            For Each Fl In FilesToCheck
                Dim InternalName =Fl.InternalName
                Dim pit = Fl.Pit
                Dim AddResourceTag = False
                ' Wraps the file's text view for edits and is disposed in the Finally block, even
                ' when an edit throws.
                Dim tvw  = New TextViewWrapper(pit, False)
                Try
                    'Update the resource tag in each node here.
                    Dim FileNodes = (From n In NodesInProject Where n.File Is Fl).ToHashSet
                    Dim SortedNodes = New SortedSet(Of clsLanguageGridRow)(FileNodes, New SortKeyComparer())

                    ' Line numbers are corrected before the loop below reads each row's OuterPos
                    ' and OuterEnd.
                    Await LineNumberCorrectRazorMultipleAsync(SortedNodes.ToList(), p , InternalName,tvw, Fl )

                    ' Rows are visited from last to first in the comparer's order. When that order
                    ' follows file position, replacing later text first keeps the stored positions
                    ' of earlier rows valid.
                    For i = SortedNodes.Count - 1 To 0 Step -1
                        Dim n As clsLanguageGridRow = SortedNodes(i)
                        Dim nOldResource = n.StringId
                        n.StringId = StringId
                        ' A localizer row is not edited. Its original text becomes the resource
                        ' name for the rows visited after it.
                        If IsLocalizer(n.NodeType) Then
                            ResourceName = n.OriginalText
                        ElseIf (n.FullName = ResourceName) Then
                            Continue For
                        Else
                            n.FullName = ResourceName

                            Dim RazorNode As clsRazorNode = TryCast(n, clsRazorNode)
                            Dim newOuterText As String = p.OuterTextForNamedResources(ResourceName)
                            AddResourceTag = True
                            If n.NodeType = enumNodeType.ntRazorHtmlStringEnabled Then
                                newOuterText = "@" & newOuterText
                            End If

                            Dim posStart = RazorNode.OuterPos
                            Dim posEnd = RazorNode.OuterEnd

                            Dim oStart = tvw.EditPointAtLineAndOffset(posStart.LineIndex + 1, posStart.CharacterIndex + 1)
                            Dim oEnd = tvw.EditPointAtLineAndOffset(posEnd.LineIndex + 1, posEnd.CharacterIndex + 1)

                            ' A zero-length span has no text to replace, so the new text is
                            ' inserted at that point.
                            If (posStart.AbsoluteIndex = posEnd.AbsoluteIndex) Then
                                Await tvw.InsertAsync(oEnd, newOuterText)
                                
                            Else
                                Await tvw.ReplaceTextAsync(oStart, oEnd, newOuterText, 0)
                            End If

                            ' The edit points now bracket the new text and are converted back to
                            ' zero-based positions.
                            posStart = New SourceLocation(oStart.AbsoluteCharOffset - 1, oStart.Line - 1, oStart.LineCharOffset - 1)
                            posEnd = New SourceLocation(oEnd.AbsoluteCharOffset - 1, oEnd.Line - 1, oEnd.LineCharOffset - 1)
                            RazorNode.SetPositions(posStart, posEnd)
                            RazorNode.OuterText = newOuterText
                        End If
                    Next

                    ' AddResourceTag is reset for each file and is set only when that file had a
                    ' row rewritten.
                    If AddResourceTag
                        Await p.CheckForUsingResourceNamespaceAsync(Fl)
                    End If

                    tvw.SaveConditional()
                Finally
                    tvw?.Dispose()
                End Try

            Next
        Next
    End Function
#End Region

#Region "Event handlers"
#End Region
End Class
