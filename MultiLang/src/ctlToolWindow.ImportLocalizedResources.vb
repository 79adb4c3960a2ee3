' Imports translated strings from per-language .resx files into the project's translation store.
' The Windows Forms import walks each selected designer component, finds its row in the controls
' tree, and for each chosen language compares every translatable child row's resource value with
' the stored text. It sends changed values through UpdateLanguageStringAsync and collects the
' affected rows in dirtyNodes. The named-resources import targets the single component named by
' FileForNamedResources and stores only translations that are still missing, assigning string IDs
' where none exist. ShowErrorAndCleanUpAsync reports an error and can undo a bulk update on every
' active project, then restore the UI and grid renumbering.
Imports System.ComponentModel
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.CommandBars
Imports MultiLangDteUtil
Imports Microsoft.VisualStudio.Shell.Interop
Imports VSLangProj
Imports System.Collections.Generic
Imports Microsoft.VisualStudio.TextManager.Interop
Imports System.Linq
Imports MultiLangProjectDatabase.UtilExtensionMethods
Imports MultiLangServices
Imports System.Runtime.InteropServices
Imports System.ComponentModel.Design
Imports MultiLangUtil.clsDotNetTranslationExtensions
Imports MultiLang.clsCodeParserExtensions
Imports Microsoft.VisualStudio
Imports sstrings = MultiLang.strSolutionExplorerStrings
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangCommon
Imports System.IO
Imports System.Resources

Partial Public Class ctlToolWindow
    Inherits UserControl

#Region "Import"

    Private Async Function ImportLocalResxForWindowsFormsAsync(MLProject As ProjectInfoEx,
                                                               SelectedLanguages As MyCultureInfoCollection,
                                                               dirtyNodes As List(Of clsLanguageGridRow)) As Task
        Const FunctionName = "ImportLocalResxForWindowsForms"
        Log(FunctionName)

        ' The progress bar is sized from this count, and IncrementProgressBar runs once per
        ' enumerated component, including components skipped for lack of a tree row.
        Dim CountOfLocalizedComponents = FormsAndControls(MLProject).WithDesignerSelectedCount()

        ' Shared with every UpdateLanguageStringAsync call; once it becomes True, the loops jump
        ' to all_done and abandon the remaining rows, languages and components.
        Dim cancelAllCanceled As New Ref(Of Boolean)(False)

        ' Saving all open documents first means the .resx files read below reflect any unsaved
        ' designer edits.
        oDte.ExecuteCommand("File.SaveAll")
        InitProgressBar(CountOfLocalizedComponents, MLString.ml_string(282, "Importing Properties"))

        ' Presets the multiple-usage answer to muHereOnly and marks it as applying to all, before
        ' any update runs in the loop.
        MultiUseInfo.ApplyToAll = True
        MultiUseInfo.StoredAction = enumMultipleUsage.muHereOnly

        For Each FOC As clsFormOrControl In FormsAndControls(MLProject).WithDesignerSelected

            Dim ComponentGridRow As clsLanguageGridRow =
                 FindComponentInControlsTreeByRelativeName(FOC.MLProject,
                                                          FOC.RelativePath)

            ' A component with no row in the controls tree has nothing to update, but the jump
            ' still lands before the progress increment.
            If ComponentGridRow Is Nothing Then
                GoTo skip
            End If

            Dim pit = FOC.MainPit
            ' The .resx sits beside the component's first file, e.g. InternalName "frmMain.vb"
            ' with tag "de-DE" gives "<dir>\frmMain.de-DE.resx".
            Dim FilePath As String = IO.Path.GetDirectoryName(pit.FileNames(0))
            Dim ComponentFileName As String =
                    Path.GetFileNameWithoutExtension(FOC.InternalName)

            For Each CI In SelectedLanguages
                Dim ResxFileName As String = ComponentFileName & "." & CI.IetfTag & ".resx"
                Dim ResxPath As String =
                        FilePath & "\" & ResxFileName

                If Not File.Exists(ResxPath) Then
                    GoTo skip_Lang
                End If

                Log("Importing resources from " & ResxPath)
                ' One reader per language file, disposed at End Using; the project's TypeResolver
                ' is used to resolve types named in the .resx.
                Using ResxResourceReader =
                    New ResxResourceReader(ResxPath,
                                           MLProject.TypeResolver)

                    If ResxResourceReader Is Nothing Then
                        GoTo skip_Lang
                    End If

                    ' Relative file references inside the .resx are resolved against this folder
                    ' rather than the process's current directory.
                    ResxResourceReader.BasePath =
                            IO.Path.GetDirectoryName(ResxPath)

                    Dim imported As ResourceSet = Nothing

                    Try
                        ' The ResourceSet constructor reads every entry at once, so a malformed
                        ' file fails here, is logged, and only this language is skipped.
                        imported = New ResourceSet(ResxResourceReader)
                    Catch ex As Exception
                        imported = Nothing

                        Log("Exception reading resx file: {0}", ResxPath)
                        Log(ex.GetType.ToString)
                        Log(ex.Message)
                        Log(ex.StackTrace)
                    End Try

                    If imported Is Nothing Then
                        GoTo skip_Lang
                    End If

                    Dim ChildNodes As New List(Of clsLanguageGridRow)
                    ' Gathers the translatable descendants of the component's row; each carries
                    ' the StringId and ResourceName used below.
                    GetTranslatableNodes(ComponentGridRow.Nodes, ChildNodes)

                    For Each childgridrow In ChildNodes
                        Dim ControlNode = TryCast(childgridrow, clsControlsNodeBase)

                        Dim tran = MLProject.TranslationStore.
                            TranslationForIDAndLang(
                               childgridrow.StringId,
                               CI.IetfTag)

                        ' Nothing means the .resx has no entry for this control property, which is
                        ' different from an entry with empty text.
                        Dim importedTranslation = GetStringFromResourceSet(imported,
                                                                           ControlNode.ResourceName)

                        If importedTranslation Is Nothing Then
                            GoTo skip_row
                        End If

                        ' A missing stored translation counts as "", so an empty imported value
                        ' with no translation is skipped, as is any value equal to the stored
                        ' text, leaving those rows out of dirtyNodes.
                        If importedTranslation.Equals(If(tran Is Nothing, "", tran.Text)) Then
                            GoTo skip_row
                        End If

                        ' Marks the value as imported localization and uses
                        ' MultipleUsageOnlyIfNoPreviousTranslation; dirtyNodes collects the rows
                        ' this changes for the caller.
                        Await UpdateLanguageStringAsync(childgridrow,
                                        importedTranslation,
                                        ITranslation.
                                                enumTranslationStatus.tsImportedLocalization,
                                        CI,
                                        False,
                                        enumMultipleUsageBehaviour.
                                            MultipleUsageOnlyIfNoPreviousTranslation,
                                        False,
                                        dirtyNodes,
                                        cancelAllCanceled)

skip_row:
                        ' Checked after every row, including skipped ones, so a cancel takes
                        ' effect at the next row.
                        If cancelAllCanceled.Value Then
                            GoTo all_done
                        End If
                    Next 'ControlNode
                End Using

skip_Lang:
            Next 'ci
skip:
            IncrementProgressBar()
        Next 'foc

all_done:

    End Function

    ''' <summary>
    ''' Unlike the Windows Forms import, this goes over all project languages, never overwrites an
    ''' existing translation, and stores text directly instead of through grid rows.
    ''' </summary>
    Private Async Function ImportLocalizedResourceStringsAsync(MLProject As ProjectInfoEx,
                                                               foc As clsFormOrControl) As Task
        Dim pit As ProjectItem
        Dim relPath, relResxPath As String

        Dim UnknownProperties As ICollection(Of IControlProperty)

        UnknownProperties = Nothing
        UnknownProperties = MLProject.ProjectInfo.PropertiesForComponent(foc.InternalName)

        ' A component with no known properties has nothing to import.
        If UnknownProperties.Count <= 0 Then
            Exit Function
        End If

        ' Store apps keep one folder per language under NamedResxDirectoryAbs, e.g.
        ' "<abs>\fr\Strings.resx"; other projects use a sibling file with the tag in its name,
        ' e.g. "<dir>\Strings.fr.resx".
        If MLProject.WindowsStoreApp Then
            relPath = MLProject.NamedResxDirectoryAbs
            relResxPath = Path.GetFileName(foc.InternalName)
        Else
            pit = foc.MainPit
            relPath = Path.GetDirectoryName(pit.FileNames(0))
            relResxPath = Path.GetFileNameWithoutExtension(foc.InternalName)
        End If

        Log("ImportLocalizedResourceStrings for {0}\{1}", relPath, relResxPath)

        For Each CI In MLProject.Languages

            Dim ResxPath As String

            If MLProject.WindowsStoreApp Then
                ResxPath = MLProject.NamedResxDirectoryAbs & "\" &
                                      CI.IetfTag &
                                      "\" & relResxPath
            Else
                Dim ResxFileName As String =
                    relResxPath & "." & CI.IetfTag & ".resx"
                ResxPath =
                    relPath & "\" & ResxFileName
            End If
            If Not File.Exists(ResxPath) Then
                GoTo skip_Lang
            End If

            Log("Importing resources from " & ResxPath)
            Using ResxResourceReader =
                New ResxResourceReader(ResxPath,
                                       MLProject.TypeResolver)
                If ResxResourceReader Is Nothing Then
                    GoTo skip_Lang
                End If

                ResxResourceReader.BasePath = Path.GetDirectoryName(ResxPath)

                Dim imported As ResourceSet = Nothing

                Try
                    imported = New ResourceSet(ResxResourceReader)
                Catch ex As Exception
                    imported = Nothing

                    Log("Exception reading resx file: {0}", ResxPath)
                    Log(ex.GetType.ToString)
                    Log(ex.Message)
                    Log(ex.StackTrace)
                End Try

                If imported Is Nothing Then
                    GoTo skip_Lang
                End If

                For Each prop In UnknownProperties
                    ' Only properties selected for translation are imported.
                    If prop.Selected = False Then
                        GoTo skip_row
                    End If

                    Dim lStringId As Int32 = prop.StringID

                    ' -1 means the property has no string ID yet; a new ID is allocated and
                    ' written to the property before any text is stored under it.
                    If lStringId = -1 Then
                        lStringId = Await MLProject.GetNewStringIDValueAsync(Nothing)

                        Await MLProject.ProjectInfo.SetStringIDAsync(prop, lStringId)
                    End If

                    Dim ExistingTranslation =
                                MLProject.TranslationStore.
                                    TranslationForIDAndLang(lStringId, CI.IetfTag)

                    ' An existing translation for this language always wins over the .resx value.
                    If ExistingTranslation IsNot Nothing Then
                        GoTo skip_row
                    End If

                    Dim importedTranslation = GetStringFromResourceSet(imported, prop.ResourceName)

                    ' Missing and empty resource values are both ignored, so no blank translation
                    ' is created.
                    If String.IsNullOrEmpty(importedTranslation) Then
                        GoTo skip_row
                    End If

                    Await MLProject.StoreTextAsync(lStringId,
                                            CI,
                                            importedTranslation,
                                            ITranslation.enumTranslationStatus.tsImportedLocalization)

skip_row:
                Next 'prop
            End Using

skip_Lang:
        Next 'ci

    End Function

    ''' <summary>
    ''' Saves all documents so the files on disk are current, then imports from the one component
    ''' holding the named resources, if the project has one.
    ''' </summary>
    Private Async Function ImportNamedResourcesAsync(MLProject As ProjectInfoEx
                            ) As Task

        Const FunctionName As String = "ImportNamedResources"

        Log(FunctionName)

        oDte.ExecuteCommand("File.SaveAll")

        Dim controlsFile As clsFormOrControl = FormsAndControls(MLProject).FindByInternalName(MLProject.FileForNamedResources)

        If controlsFile IsNot Nothing Then
            Await ImportLocalizedResourceStringsAsync(MLProject, controlsFile)
        Else
            'Do nothing. This is a Multilang project without a Windows 
            '   form or component to hold the translations
        End If
    End Function

    ''' <summary>
    ''' Shows the error, then, when EnableUI is True, winds down each active project and returns the
    ''' window to its normal interactive state.
    ''' </summary>
    Private Async Function ShowErrorAndCleanUpAsync(Exc As Exception,
                                                   Optional AdditionalInfo As String =
                                                        "Unhandled error",
                                                   Optional EnableUI As Boolean = True) As Task

        Await ErrorMessageService.ShowErrorDialogAsync(Exc, AdditionalInfo)

        If EnableUI Then
            ' A failure for one project is logged and the loop goes on, so the grid list, user interface and
            ' renumbering below are always restored.
            For Each P As ProjectInfoEx In ActiveProjects
                Try
                    ' Ends the bulk update on the translation store before the property data is
                    ' saved.
                    Await P.TranslationStore.DecrementBulkUpdateAsync
                    Await P.ProjectInfo.SavePropertiesAsync
                Catch ex As Exception
                    Log("Exception ending bulk update or saving properties: {0}", ex.Message)
                    Log(ex.GetType.ToString)
                    Log(ex.StackTrace)
                End Try
            Next

            ' Restores the project list and re-enables the user interface before grid renumbering
            ' resumes.
            ShowProjectsList()
            EnableUserInterface(True,
                                True)

            ' Renumbering is resumed for each of the three global grids in turn, on the main
            ' thread.
            Await ResumeRenumberingOnMainThreadAsync(tgvControlsGlobal)
            Await ResumeRenumberingOnMainThreadAsync(tgvSourceGlobal)
            Await ResumeRenumberingOnMainThreadAsync(tgvResourcesGlobal)

        End If
    End Function
#End Region

End Class
