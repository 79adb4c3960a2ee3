' Copies string text from a chosen source (the original text or a selected language's translation)
' to a chosen destination (the current text, the designer preview, one selected language or all
' languages), driven entirely by the settings held in CopyInfo. A single-string scope is handled
' first and returns without touching the progress bar or disabling the interface. Wider scopes
' disable the UI, then walk either the grid nodes (for language destinations) or the forms,
' controls and files of a component, project or solution (for current text and preview). The
' dirty-node list and a shared cancel flag are threaded through every update call, and the Finally
' block restores the projects list and the interface however the loops end.
#Region "Imports statements"

Imports System.ComponentModel
Imports System.Deployment.Internal.CodeSigning
Imports System.Runtime.InteropServices
Imports EnvDTE
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualBasic
Imports MultiLang.clsFormOrControl
Imports MultiLang.clsProjectOptions
Imports MultiLang.ctlToolWindow.SearchInfoType
Imports MultiLang.ctlToolWindow.TranslateOperation
Imports MultiLang.MultiLangProject
Imports MultiLangCodeParser.CodeModels
Imports MultiLangCommon
Imports MultiLangCommon.PackInfo
Imports MultiLangCommon.ProjectPackInfo
Imports MultiLangDteUtil.ProjectInfoBase
Imports MultiLangProjectDatabase
Imports MultiLangServices.ErrorMessageService
Imports MultiLangUI
Imports MultiLangUtil
Imports VB = Microsoft.VisualBasic
Imports VSLangProj
Imports Microsoft.VisualStudio.LanguageServices
Imports System.Threading.Tasks
Imports Microsoft.VisualStudio.Shell.Interop
Imports System.Windows.Forms
Imports Microsoft.VisualStudio.Imaging.Interop
Imports Microsoft.VisualStudio.Imaging
Imports System.Text.RegularExpressions.Regex
Imports Wintellect.PowerCollections

#End Region

#Region "Declarations"

' --- ctlToolWindow ---
Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

    Private Async Function DoCopyOperationAsync(dirtyNodes As List(Of clsLanguageGridRow)) As Task

        ClearCompareToResXMode()

        Dim originalText As String = Nothing
        Dim status As ITranslation.enumTranslationStatus = Nothing
        ' Shared by reference with every update call below; an update sets it to True to request
        ' cancellation, and the bulk node loop checks it after each update.
        Dim bCancel As New Ref(Of Boolean)(False)

        ' Precondition checks: a "Selected Language" source or destination needs the matching
        ' language object, since its IetfTag is read later; without one the user is told and
        ' nothing is copied.
        If (CopyInfo.SourceSelect = enumCopySelect.ctSelectedLang) AndAlso (CopyInfo.SourceLang Is Nothing) Then
            Await ShowMessageAsync(
                "Internal error in copy operation." & vbNewLine &
                "Copy from ""Selected Language"" was specified, but no language was selected.",
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Function
        End If
        If (CopyInfo.DestSelect = enumCopySelect.ctSelectedLang) AndAlso (CopyInfo.DestLang Is Nothing) Then
            Await ShowMessageAsync(
                "Internal error in copy operation." & vbNewLine &
                "Copy to ""Selected Language"" was specifued, but no language was selected.",
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Function
        ElseIf (CopyInfo.Scope1 = enumCopyScope.csCurrentText) Then

            Select Case CopyInfo.SourceSelect
                Case enumCopySelect.ctCurrentText, enumCopySelect.ctCopyToPreview
                    ' Copying from the original text always marks the copied value as edited,
                    ' whatever status the node had before.
                    originalText = CopyInfo.CurrentNode.OriginalText
                    status = ITranslation.enumTranslationStatus.tsEdited
                Case enumCopySelect.ctSelectedLang
                    Dim translation = CopyInfo.MLProject.TranslationStore.TranslationForIDAndLang(CopyInfo.StringID, CopyInfo.SourceLang.IetfTag)
                    ' If the source language has no translation for this ID, originalText stays
                    ' Nothing and status keeps its default, and both are still passed to the
                    ' destination update below.
                    If translation IsNot Nothing Then
                        originalText = translation.Text
                        status = translation.Status
                    End If
                Case enumCopySelect.ctAllLanguages
                    ' Copying from all languages is rejected by raising error 513, which leaves
                    ' the function immediately.
                    Err.Raise(513, , ml_string(294, "Cannot copy FROM All Languages"))
                Case enumCopySelect.ctResources
                    Err.Raise(513, , "Oops! Copy from resources not yet implemented")
            End Select

            Select Case CopyInfo.DestSelect
                Case enumCopySelect.ctCurrentText, enumCopySelect.ctCopyToPreview
                    ' The False at this position differs from the True passed in the bulk loop for
                    ' the same kind of update.
                    Await UpdateOriginalStringAsync(CopyInfo.CurrentNode, originalText, False, dirtyNodes, bCancel)
                Case enumCopySelect.ctSelectedLang
                    Await UpdateLanguageStringAsync(CopyInfo.CurrentNode, originalText, status, CopyInfo.DestLang, False, enumMultipleUsageBehaviour.ShowDialogForAnyStatus, False, dirtyNodes, bCancel)
                Case enumCopySelect.ctAllLanguages
                    Await UpdateAllLanguageStringAsync(CopyInfo.CurrentNode, originalText, status, False, dirtyNodes, bCancel)
            End Select
            Exit Function
        End If

        ' The Finally clause guarantees the projects list is shown and the interface re-enabled
        ' even after an exception, an Exit For or a cancellation.
        Try

            EnableUserInterface(False, False)
            ShowProgressBar()

            ' ApplyToAll is reset on every run and turned on only for a whole-project copy that
            ' covers all search modes, so a setting from an earlier run cannot carry over.
            MultiUseInfo.ApplyToAll = False
            If (CopyInfo.Scope1 = enumCopyScope.csProject) AndAlso (CopyInfo.Scope2 = enumSearchMode.smAll) Then
                MultiUseInfo.ApplyToAll = True
            End If


            ' Copy "to" evrerything in the source code
            '
            Select Case CopyInfo.DestSelect
                Case enumCopySelect.ctSelectedLang, enumCopySelect.ctAllLanguages
                    ' Several grid nodes can share one string ID; the ordered set makes sure each
                    ' ID is copied once, using the first node met with that ID.
                    Dim nodesToCopy = GetNodesForCopyOperation()
                    Dim processedIds As New OrderedSet(Of Integer)
                    ' The progress range is the node count, not the number of unique IDs; for
                    ' nodes with IDs 7, 7 and 9 there are two updates but three increments.
                    InitProgressBar(nodesToCopy.Count, ml_string(1215, "Copying strings"))
                    For Each node In nodesToCopy

                        ' Copy only once per string ID
                        If Not processedIds.Contains(node.StringId) Then
                            processedIds.Add(node.StringId)

                            ' Reset for each new ID, so a missing translation for one string does
                            ' not suppress the copy for the next.
                            Dim no_translation As Boolean = False

                            Select Case CopyInfo.SourceSelect
                                Case enumCopySelect.ctCurrentText, enumCopySelect.ctCopyToPreview
                                    originalText = node.OriginalText
                                    status = ITranslation.enumTranslationStatus.tsEdited

                                Case enumCopySelect.ctSelectedLang
                                    Dim translation = node.MLProject.TranslationStore.TranslationForIDAndLang(node.StringId, CopyInfo.SourceLang.IetfTag)
                                    If translation Is Nothing Then
                                        ' With no source translation the update is skipped,
                                        ' leaving the destination's existing text unchanged
                                        ' instead of overwriting it.
                                        no_translation = True
                                    Else
                                        originalText = translation.Text
                                        status = translation.Status
                                    End If

                                Case enumCopySelect.ctAllLanguages
                                    Await ShowMessageAsync(ml_string(294, "Cannot copy FROM All Languages"))
                                    ' Exit For ends the whole loop after the message, not just
                                    ' this node; the Finally block still restores the UI.
                                    Exit For

                                Case enumCopySelect.ctResources
                                    Await ShowMessageAsync("Oops! Copy from resources not yet implemented")
                                    Exit For

                                Case Else
                                    Exit For
                            End Select

                            If Not no_translation Then

                                ' Within this Case the destination can only be a selected language
                                ' or all languages, so the Else always means all languages.
                                If CopyInfo.DestSelect = enumCopySelect.ctSelectedLang Then
                                    Await UpdateLanguageStringAsync(node, originalText, status, CopyInfo.DestLang, True, enumMultipleUsageBehaviour.ShowDialogForAnyStatus, False, dirtyNodes, bCancel)
                                Else
                                    Await UpdateAllLanguageStringAsync(node, originalText, status, True, dirtyNodes, bCancel)
                                End If

                                ' Was the operation cancelled?
                                If bCancel.Value Then Exit For
                            End If
                        End If

                        ' Runs for every node, including duplicate IDs and skipped translations,
                        ' so the bar always advances once per entry in nodesToCopy.
                        IncrementProgressBar()
                    Next

                ' Up to three passes follow: control properties, source code strings, then
                ' additional resources, each with its own progress bar reset by InitProgressBar.
                Case enumCopySelect.ctCurrentText ' Copy to text in source code
                    If (CopyInfo.Scope2 = enumSearchMode.smSourceCode) OrElse (CopyInfo.Scope2 = enumSearchMode.smAll) Then
                        Dim sourceFacs As New List(Of clsFormOrControl)

                        ' Build a collection of FACs to get info from
                        '
                        Select Case CopyInfo.Scope1
                            Case enumCopyScope.csComponent
                                ' For a single component the lookup is by internal name; if
                                ' nothing matches, the list stays empty and the loop below does no
                                ' work.
                                Dim fac = CopyInfo.MLProject.FormsAndControls.FindByInternalName(CopyInfo.ComponentName)
                                If fac IsNot Nothing Then
                                    sourceFacs.Add(fac)
                                End If

                            Case enumCopyScope.csProject
                                sourceFacs.AddRange(CopyInfo.MLProject.FormsAndControls)

                            Case enumCopyScope.csSolution
                                ' Solution scope gathers forms and controls from every active
                                ' project, so the list can hold entries from several projects.
                                For Each fi As ProjectInfoEx In ActiveProjects
                                    sourceFacs.AddRange(fi.FormsAndControls)
                                Next
                        End Select
                        ' The collected list is handed to SetLocalizableFacs before any copying
                        ' starts.
                        SetLocalizableFacs(sourceFacs)


                        ' For each one, look for controls with source language
                        ' text in their properties
                        '
                        InitProgressBar(sourceFacs.Count, ml_string(1217, "Copying strings to properties"))
                        For Each fac In sourceFacs
                            ' Each form or control is routed by its own project's web flag, so a
                            ' solution scope can mix HTML and control handling in one loop; False
                            ' is passed here where the preview branch passes True.
                            If fac.MLProject.WebProject Then
                                Await CopyToCurrentForHTMLAsync(fac, False, Nothing)
                            Else
                                Await CopyToCurrentForControlsAsync(fac, False, Nothing)
                            End If
                            IncrementProgressBar()
                        Next

                    End If

                    ' Files are gathered with the same component, project or solution rules used
                    ' for the forms and controls above.
                    If (CopyInfo.Scope2 = enumSearchMode.smSourceCode) OrElse (CopyInfo.Scope2 = enumSearchMode.smAll) Then
                        Dim sourceFiles As New List(Of clsFile)

                        ' Build a collection of files to get info from
                        '
                        Select Case CopyInfo.Scope1
                            Case enumCopyScope.csComponent
                                ' Unlike the form lookup, the file lookup by internal name is
                                ' awaited; a missing file leaves the list empty.
                                Dim fileSource = Await CopyInfo.MLProject.FormsAndControls.Files.FindByInternalName(CopyInfo.ComponentName)
                                If fileSource IsNot Nothing Then
                                    sourceFiles.Add(fileSource)
                                End If

                            Case enumCopyScope.csProject
                                sourceFiles.AddRange(CopyInfo.MLProject.FormsAndControls.Files)

                            Case enumCopyScope.csSolution
                                For Each fi As ProjectInfoEx In ActiveProjects
                                    sourceFiles.AddRange(fi.FormsAndControls.Files)
                                Next
                        End Select


                        ' For each one, look for strings in the source
                        ' code not tied to controls or properties
                        '
                        InitProgressBar(sourceFiles.Count, ml_string(1218, "Copying strings to the source code"))
                        For Each fileSource In sourceFiles
                            ' This pass handles strings in the source code that are not tied to
                            ' controls or properties.
                            Await CopyToCurrentForSourceAsync(fileSource, Nothing)
                            IncrementProgressBar()
                        Next
                    End If

                    ' Only this third pass reacts to the additional-resources mode; with smAll all
                    ' three passes run in order.
                    If (CopyInfo.Scope2 = enumSearchMode.smAdditionalResources) OrElse (CopyInfo.Scope2 = enumSearchMode.smAll) Then
                        Dim sourceFacs As New List(Of clsFormOrControl)

                        ' Build a collection of FACs to get info from
                        '
                        Select Case CopyInfo.Scope1
                            Case enumCopyScope.csComponent
                                Dim fac = CopyInfo.MLProject.FormsAndControls.FindByInternalName(CopyInfo.ComponentName)
                                If fac IsNot Nothing Then
                                    sourceFacs.Add(fac)
                                End If

                            Case enumCopyScope.csProject
                                sourceFacs.AddRange(CopyInfo.MLProject.FormsAndControls)

                            Case enumCopyScope.csSolution
                                For Each fi As ProjectInfoEx In ActiveProjects
                                    sourceFacs.AddRange(fi.FormsAndControls)
                                Next
                        End Select

                        ' For each one, look for strings in other resources
                        '
                        InitProgressBar(sourceFacs.Count, ml_string(1364, "Copying strings to additional resources"))
                        For Each fac In sourceFacs
                            Await CopyToCurrentForResourcesAsync(fac, Nothing)
                            IncrementProgressBar()
                        Next
                    End If

                ' Preview branch: for web projects the HTML routine is called with True; for
                ' others, the enabled nodes of the component are collected from the controls tree
                ' and pushed into the designer window.
                Case enumCopySelect.ctCopyToPreview 'Copy to text not yet in source code
                    If (CopyInfo.Scope2 = enumSearchMode.smSourceCode) OrElse (CopyInfo.Scope2 = enumSearchMode.smAll) Then
                        Dim sourceFacs As New List(Of clsFormOrControl)

                        ' Build a collection of FACs to get info from
                        '
                        Select Case CopyInfo.Scope1
                            Case enumCopyScope.csComponent
                                Dim fac = CopyInfo.MLProject.FormsAndControls.FindByInternalName(CopyInfo.ComponentName)
                                If fac IsNot Nothing Then
                                    sourceFacs.Add(fac)
                                End If

                            Case enumCopyScope.csProject
                                sourceFacs.AddRange(CopyInfo.MLProject.FormsAndControls)

                            Case enumCopyScope.csSolution
                                For Each fi As ProjectInfoEx In ActiveProjects
                                    sourceFacs.AddRange(fi.FormsAndControls)
                                Next
                        End Select


                        ' For each one, look for controls with source language
                        ' text in their properties
                        '
                        InitProgressBar(sourceFacs.Count, ml_string(1217, "Copying strings to properties"))
                        For Each fac In sourceFacs
                            If fac.MLProject.WebProject Then
                                Await CopyToCurrentForHTMLAsync(fac, True, Nothing)
                            Else
                                Dim nodesFor As List(Of clsLanguageGridRow) = New List(Of clsLanguageGridRow)
                                ' nodesFor is filled by this call through its last argument and
                                ' starts empty for every form or control.
                                GetEnabledNodesForComponentInControlsTree(fac.MLProject, fac.InternalName, nodesFor)
                                ' The designer is fed either from each node's original text or
                                ' from the source language's tag; for any other source no designer
                                ' update happens, but the progress bar still advances.
                                Select Case CopyInfo.SourceSelect
                                    Case enumCopySelect.ctCurrentText, enumCopySelect.ctCopyToPreview
                                        Await UpdateNodesInDesignerWindowAsync(fac.MLProject, fac.MainPit, nodesFor, enumUpdateSource.OriginalText, "")
                                    Case enumCopySelect.ctSelectedLang
                                        Await UpdateNodesInDesignerWindowAsync(fac.MLProject, fac.MainPit, nodesFor, enumUpdateSource.Language, CopyInfo.SourceLang.IetfTag)
                                End Select
                            End If
                            IncrementProgressBar()
                        Next

                    End If
            End Select

        Finally
            ' Runs after both the bulk node loop and the current-text or preview passes, but not
            ' after the single-string path, which returns before the Try.
            ShowProjectsList()
            EnableUserInterface(True, False)
        End Try

    End Function

End Class

#End Region
