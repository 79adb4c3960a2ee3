' Rescans the single component under the last right-clicked tree node and pushes an edited
' original text to every grid row that shares its string. The rescan picks a scanner by the
' component's kind, then runs the project-wide passes: modified-text check, resource marking,
' support mode, storing dirty resources and the case check. The update path first collects the
' rows sharing the string id and lets the multiple-use check narrow them. Then it writes the text
' and invalidates those rows.
Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.FileIO
Imports MultiLang.ctlTreeGridSettings
Imports MultiLangCodeParser
Imports MultiLangCommon
Imports MultiLangCS
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangUtil
Imports VB = Microsoft.VisualBasic
Imports VSLangProj
Imports VSLangProj2
Imports VSLangProj80
Imports VSLangProj90
Imports MultiLangCS.modHelper
Imports MultiLang.modLegacyGrids
Imports MultiLang.modNewGrids
Imports WizardBase
Imports TreeGridViewVirtual
Imports System.IO
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Shell.Interop.Constants
Imports Microsoft.VisualStudio.TextManager.Interop
Imports MultiLangOnline
Imports Microsoft.VisualStudio.OLE.Interop
Imports Microsoft.VisualStudio.TextManager
Imports MultiLangBase
Imports Microsoft.CodeAnalysis.MSBuild
Imports Microsoft.VisualStudio.LanguageServer
Imports Microsoft.ServiceHub
Imports System.Xaml
Imports Microsoft.VisualStudio.CommandBars
Imports Microsoft
Imports Microsoft.VisualStudio.Text.UI
Imports Microsoft.VisualStudio.Text
Imports MultiLangOnline.modDatabase
Imports Microsoft.CodeAnalysis.Formatting
Imports Microsoft.VisualStudio.Utilities
Imports Microsoft.VisualStudio.ProjectSystem
Imports MultiLang.modHelperUIThread
Imports Prodige.Drawing
Imports MultiLangUI
Imports Microsoft.VisualStudio.ProjectSystem.VS.UI
Imports MultiLang.DbWorker
Imports MultiLangUtil.ErrorWorker
Imports MultiLang.modLegacyGridEvents
Imports MultiLang.modGlobal
Imports System.Runtime.CompilerServices

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Rescan only the selected resource
    ''' </summary>
    Private Async Sub cmiRescanThisModule_Click(sender As Object, e As EventArgs) Handles cmiRescanThisModule.Click
        ' The exception is kept and reported after the Try block because Visual Basic does not
        ' allow Await inside a Catch block.
        Dim lastError As Exception = Nothing
        Try
            ' With no clicked node or no project there is nothing to rescan, so the handler
            ' returns without reporting anything.
            If MouseClickNode Is Nothing OrElse MouseClickNode.MLProject Is Nothing Then Return
            Dim MyProject = MouseClickNode.MLProject

            ' A node without a file gives a Nothing foc, which falls through to the lookup by
            ' component name in the Else branch.
            Dim foc = MouseClickNode.File?.ParentFOC
            If foc IsNot Nothing AndAlso foc.HasDesigner Then
                Await RescanSingleComponentAsync(foc)
            ElseIf foc IsNot Nothing AndAlso foc.UiType = enumFormOrControl.GlobalResourceFile Then
                Await ScanSingleAdditionalResourceFileGlobalAsync(MyProject, foc)
            ElseIf foc IsNot Nothing AndAlso foc.UiType = enumFormOrControl.AspCoreResourceFile Then
                Dim row = Await ScanSingleAdditionalResourceFileAspCoreAsync(MyProject, foc.MainFile)
                ' The row from the ASP.NET Core scan is passed on so only its required resources
                ' are marked.
                MarkRequiredResourcesAspNetCore2(MyProject, row)
            Else
                Dim file = Await MyProject.FormsAndControls().Files.FindByInternalName(MouseClickNode.ComponentName)
                If file IsNot Nothing Then
                    Dim row = Await RescanSourceSingleComponentAsync(file)
                    ' The parent is expanded first so the row has a visible position before the
                    ' grid scrolls to it; hidden rows are skipped.
                    If row IsNot Nothing AndAlso Not row.IsHidden Then
                        row.ExpandParent()
                        Global.MultiLang.modNewGridsUtil.EnsureRowVisible(tgvSourceGlobal, row.VirtualIndex)
                    End If
                End If
            End If

            ' These steps run after every branch, since one rescan can change texts and resources
            ' across the project.
            Dim DirtyNodes = Await CheckForModifiedTextsAsync(MyProject)
            MarkRequiredResources(MyProject)
            Await GetSuppportModeInClassAsync(MyProject)
            Await StoreDirtyResourcesAsync(DirtyNodes, MyProject)

            MyProject.CheckForInconsistentCase()
        Catch ex As Exception
            lastError = ex
        End Try
        If lastError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(lastError, "Unhandled error", True)
        End If
    End Sub

    Private Async Function UpdateOriginalStringAsync(MyRow As clsLanguageGridRow, NewText As String, AllowPersitant As Boolean, dirtyNodes As List(Of clsLanguageGridRow), Cancelled As Ref(Of Boolean)) As Task
        ' Only rows of enabled node types with a real string id (not -1) can share a string; any
        ' other row is updated on its own.
        If IsEnabled(MyRow.NodeType) AndAlso MyRow.StringId <> -1 Then
            ' The Ref wrapper lets the lookup hand back a replacement row, because a rescan may
            ' rebuild or remove the current one.
            Dim MyRow2 = New Ref(Of clsLanguageGridRow)(MyRow)
            dirtyNodes.AddRange(Await GetNodesForStringIdWithLineCheckAsync(MyRow.MLProject.TranslationStore, MyRow.StringId, MyRow2))
            MyRow = MyRow2.Value
            If MyRow Is Nothing Then
                Cancelled.Value = True
                Log("Cancelling UpdateLanguageString(), because current node was removed after a rescan!")
            ElseIf dirtyNodes.Count > 1 Then
                Dim StringId = New Ref(Of Integer)(MyRow.StringId)
                Dim ret = Await CheckForMultipleUse2Async(MyRow, dirtyNodes, ml_string(876, "Original Text"), NewText, AllowPersitant, False, StringId, Cancelled)
                dirtyNodes.Clear()
                dirtyNodes.AddRange(ret)
            End If
        Else
            dirtyNodes.Add(MyRow)
        End If
        ' Cancelled can also have been set by the multiple-use check, and then no row is changed.
        If Not Cancelled.Value Then
            Await UpdateOriginalStringDirtyNodesAsync(dirtyNodes, NewText)
            InvalidateNodes(dirtyNodes)
        End If
    End Function

    ''' <summary>
    ''' Each row gets the same text in TextForUpdate before the single-argument overload runs on the
    ''' list.
    ''' </summary>
    Private Async Function UpdateOriginalStringDirtyNodesAsync(dirtyNodes As List(Of clsLanguageGridRow), NewText As String) As Task
        For Each DirtyCurrent In dirtyNodes
            DirtyCurrent.TextForUpdate = NewText
        Next
        Await UpdateOriginalStringDirtyNodesAsync(dirtyNodes)
    End Function

End Class
