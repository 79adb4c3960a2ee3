' Hides or unhides one string inside an ASP script block by editing the editor text directly, then
' updates the grid row and the tool window's hidden-mode flag to match. Disabled script strings
' are read back from the document and parsed with clsSourceParser. Then, depending on
' AddInSettings.HideInSourceCode, the line is commented through the parser or the string is
' wrapped in double brackets. Enabled script strings instead get an "<%--MLHIDE--%>" marker
' inserted or deleted. In every case, SourceStringInfo's stored positions are kept in step with
' the text so later toggles find the right spots.
Imports MultiLangCommon
Imports VSLangProj
Imports EnvDTE
Imports MultiLangCodeParser
Imports MLHTMLHelper
Imports EnvDTE80
Imports WPF = System.Windows.Controls
Imports System.Runtime.CompilerServices
Imports MultiLang.JsonData
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.TextManager.Interop
Imports System.Collections.Concurrent
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio.Text.UI.Wpf
Imports Microsoft.VisualStudio.Text.Operations
Imports MultiLangOnline
Imports Microsoft.VisualStudio.PlatformUI
Imports Microsoft.VisualStudio.Shell.TableControl
Imports System.Windows
Imports Microsoft.VisualStudio.Shell.TableManager
Imports System.Web.UI
Imports Microsoft.CodeAnalysis.CSharp
Imports MultiLangServices

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Returns without any change when the requested state already matches the row, or when the
    ''' row's AssociatedObject is not a SourceStringInfo.
    ''' </summary>
    Private Async Function ShowOrHideAspScriptNodeCoreAsync(NewHiddenState As Boolean, Node As clsLanguageGridRow, ViewWrapper As TextViewWrapper, ScriptLanguage As enumProgrammingLanguage) As System.Threading.Tasks.Task
        ' A row counts as hidden if either its line flag or its string flag is set, so hiding an
        ' already bracket-hidden row does nothing.
        If (Node.IsHidden OrElse Node.IsHiddenString) <> NewHiddenState Then
            Dim SourceStringInfo As SourceStringInfo = TryCast(Node.AssociatedObject, SourceStringInfo)
            If SourceStringInfo IsNot Nothing Then
                Select Case Node.NodeType
                    Case enumNodeType.ntAspScriptStringDisabled
                        ' Both edit points start at the view's start and are then moved
                        ' independently to bound the statement text.
                        Dim TempEditPoint = ViewWrapper.StartEditPoint
                        Dim ScriptEndPoint = ViewWrapper.StartEditPoint
                        Dim UseEndPoint As Boolean = False

                        Dim StartLine As Integer = SourceStringInfo.StartOfStatement
                        Dim StartColumn As Integer
                        If StartLine = SourceStringInfo.ScriptPos.Line Then
                            StartColumn = SourceStringInfo.ScriptPos.Column
                        Else
                            StartColumn = 1
                        End If
                        TempEditPoint.MoveToLineAndOffset(StartLine, StartColumn)

                        Dim EndLine As Integer = SourceStringInfo.EndOfStatement
                        ' Ends at the exact script end only when both fall on the same line;
                        ' otherwise the whole last line is taken. Only the first case refreshes
                        ' ScriptEnd later.
                        If EndLine = SourceStringInfo.ScriptEnd.Line Then
                            ScriptEndPoint.MoveToLineAndOffset(EndLine, SourceStringInfo.ScriptEnd.Column)
                            UseEndPoint = True
                        Else
                            ScriptEndPoint.MoveToLineAndOffset(EndLine, 1)
                            ScriptEndPoint.EndOfLine()
                        End If

                        Dim SourceCode As String = TempEditPoint.GetText(ScriptEndPoint)
                        ' The buffer carries the start line and column so that positions found by
                        ' the parser map back onto the document.
                        Dim myCodeBuffer = New MyCodeBuffer(SourceCode, StartLine, StartColumn)
                        Dim SourceParser As New clsSourceParser(ScriptLanguage, Node.MLProject.MlHideCommentString)
                        SourceParser.Parse(myCodeBuffer, Node.MLProject, Nothing, False, Nothing, Nothing)
                        ' Unhiding runs both this block and the bracket block below, while hiding
                        ' runs only the block chosen by the HideInSourceCode setting.
                        If NewHiddenState = False OrElse AddInSettings.HideInSourceCode = enumHideInSourceCode.HideLineWithComment Then
                            Await SourceParser.QuickSetHiddenAspScriptAsync(NewHiddenState, ViewWrapper, ScriptEndPoint, SourceStringInfo.ProgrammingLanguage)
                            ' When sibling rows share the line, each of them and its
                            ' SourceStringInfo is updated in place of Node alone, since commenting
                            ' affects the whole line.
                            If Node.OnSameLine Is Nothing Then
                                Node.IsHidden = NewHiddenState
                                SourceStringInfo.IsHiddenLine = NewHiddenState
                                Node.InvalidateRow()
                            Else
                                For Each NodeOnSameLine In Node.OnSameLine
                                    NodeOnSameLine.IsHidden = NewHiddenState
                                    Dim SameLineInfo As SourceStringInfo = TryCast(NodeOnSameLine.AssociatedObject, SourceStringInfo)
                                    If SameLineInfo IsNot Nothing Then
                                        SameLineInfo.IsHiddenLine = NewHiddenState
                                    End If
                                    NodeOnSameLine.InvalidateRow()
                                Next
                            End If
                        End If
                        If NewHiddenState = False OrElse AddInSettings.HideInSourceCode = enumHideInSourceCode.HideWithDoubleBrackets Then
                            ' StringID is reset to -1 before the outer string is rebuilt.
                            SourceStringInfo.StringID = -1
                            Dim OuterString As String = SourceStringInfo.FabricateOuterString(Node.MLProject.ProgrammingLanguage)
                            ' Hiding writes the rebuilt string wrapped as "((...))", and unhiding
                            ' writes it plain, replacing the old text.
                            If NewHiddenState Then
                                Await modSubStringInfo.QuickInsertOuterStringAsync(SourceStringInfo, "((" & OuterString & "))", ViewWrapper)
                            Else
                                Await modSubStringInfo.QuickInsertOuterStringAsync(SourceStringInfo, OuterString, ViewWrapper)
                            End If
                            Node.IsHiddenString = NewHiddenState
                            Node.InvalidateRow()
                        End If
                        ' ScriptEnd is refreshed from the edit point's position after the edits
                        ' above, so it stays valid for the next toggle.
                        If UseEndPoint Then
                            SourceStringInfo.ScriptEnd = New PosLineCol(ScriptEndPoint.AbsoluteCharOffset, ScriptEndPoint.Line, ScriptEndPoint.LineCharOffset)
                        End If
                        ' Hiding moves a NotHidden window to PartiallyHidden and notifies
                        ' bindings; unhiding never changes the mode here.
                        If NewHiddenState AndAlso HiddenModeForUI = HiddenModeUI.NotHidden Then
                            HiddenModeForUI = HiddenModeUI.PartiallyHidden
                            OnPropertyChanged("HiddenModeForUI")
                        End If
                    Case enumNodeType.ntAspScriptStringEnabled, enumNodeType.ntAspScriptStringDisabled
                        Dim MlHideStartPoint = ViewWrapper.StartEditPoint
                        Dim MlHideEndPoint = ViewWrapper.StartEditPoint
                        ' The stored IsHiddenLine flag, not NewHiddenState, decides whether the
                        ' marker is removed or inserted.
                        If SourceStringInfo.IsHiddenLine Then
                            MlHideStartPoint.MoveToLineAndOffset(SourceStringInfo.MlHidePos.Line, SourceStringInfo.MlHidePos.Column)
                            MlHideEndPoint.MoveToLineAndOffset(SourceStringInfo.MlHideEnd.Line, SourceStringInfo.MlHideEnd.Column)
                            Await ViewWrapper.DeleteAsync(MlHideStartPoint, MlHideEndPoint)
                            ' 14 is the length of "<%--MLHIDE--%>", so positions on the script
                            ' line move left by that much once it is deleted.
                            SourceStringInfo.ShiftRightOnLine(SourceStringInfo.ScriptPos.Line, -14)
                        Else
                            ' The marker goes three columns before the script column. MlHidePos is
                            ' recorded before the insert, and MlHideEnd is read from the same
                            ' point afterwards, so together they span the marker for a later
                            ' delete.
                            MlHideStartPoint.MoveToLineAndOffset(SourceStringInfo.ScriptPos.Line, SourceStringInfo.ScriptPos.Column - 3)
                            SourceStringInfo.MlHidePos = New PosLineCol(MlHideStartPoint.AbsoluteCharOffset, MlHideStartPoint.Line, MlHideStartPoint.LineCharOffset)
                            Await ViewWrapper.InsertAsync(MlHideStartPoint, "<%--MLHIDE--%>")
                            SourceStringInfo.MlHideEnd = New PosLineCol(MlHideStartPoint.AbsoluteCharOffset, MlHideStartPoint.Line, MlHideStartPoint.LineCharOffset)
                            ' Positions on the script line move right by the marker's 14
                            ' characters.
                            SourceStringInfo.ShiftRightOnLine(SourceStringInfo.ScriptPos.Line, 14)
                        End If
                        SourceStringInfo.IsHiddenLine = NewHiddenState
                        Node.IsHidden = NewHiddenState
                        Node.InvalidateRow()
                        If NewHiddenState AndAlso HiddenModeForUI = HiddenModeUI.NotHidden Then
                            HiddenModeForUI = HiddenModeUI.PartiallyHidden
                            OnPropertyChanged("HiddenModeForUI")
                        End If
                    ' Other node types leave the text and the row untouched.
                    Case Else
                        Exit Function
                End Select
            End If
        End If
    End Function
End Class
