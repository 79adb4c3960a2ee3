' Removes one translation and refreshes the grid rows that share its string, and writes languages
' marked dirty out to .resx files. RemoveLanguageStringAsync works out replacement text and
' collects the affected rows into the caller's dirtyNodes list. It can let the user limit that
' list or cancel, and then drops the text from the project. The two store methods walk the
' project's forms and controls with designers and its global resource files. For each item they
' export the neutral file as "<name>.resx" and each dirty language as "<name>.<tag>.resx", add the
' files to the project, then clear the item's dirty languages and deleted resources.
Imports System.Threading.Tasks

Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.CodeAnalysis
Imports VSLangProj
Imports VSLangProj80

Imports MultiLangCommon
Imports MultiLangDLL
Imports MultiLangProjectDatabase
Imports MultiLangCS
Imports MultiLangDteUtil
Imports MultiLangBase
Imports MultiLangProject
Imports OutputTabs

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged


#Region "Not Categorized"

    ''' <summary>
    ''' Removes MyRow's translation for culture mci and pushes fallback text into every row using
    ''' the same string id. It exits with nothing changed when the node type is disabled or no
    ''' translation exists for mci.IetfTag. dirtyNodes belongs to the caller and collects the
    ''' affected rows. Cancelled is read after the multiple-use check and stops the drop.
    ''' </summary>
    Private Async Function RemoveLanguageStringAsync(MyRow As clsLanguageGridRow, mci As MyCultureInfo, AllowPersitant As Boolean, dirtyNodes As List(Of clsLanguageGridRow), Cancelled As Ref(Of Boolean)) As Task
        Dim StringId As Ref(Of Integer)
        Dim OrigText As String
        Dim _sngText As String
        Dim translation As MultiLangProjectDatabase.ITranslation
        Dim MLProject As MultiLangProject.ProjectInfoEx

        If Not IsEnabled(MyRow.NodeType) Then Exit Function

        MLProject = MyRow.MLProject

        translation = MLProject.TranslationStore.TranslationForIDAndLang(MyRow.StringId, mci.IetfTag)
        If translation Is Nothing Then Exit Function

        ' The removed text is kept so it can be handed to DropText2Async along with the original
        ' text.
        _sngText = translation.Text

        ' The default property of mci gives a second language tag for this project. An empty tag
        ' means no lookup, so the rows fall back to MyRow.OriginalText. For example, if the tag is
        ' "de" and a "de" translation exists, its text becomes OrigText.
        Dim lang = mci(MLProject)

        Dim Translation2 As MultiLangProjectDatabase.ITranslation = Nothing

        If lang.Length > 0 Then
            Translation2 = MLProject.TranslationStore.TranslationForIDAndLang(MyRow.StringId, lang)
        End If

        If Translation2 Is Nothing Then
            OrigText = MyRow.OriginalText
        Else
            OrigText = Translation2.Text
        End If

        ' The id and the row are wrapped in Ref because Async functions cannot take ByRef
        ' parameters, and the awaited helpers may replace them.
        StringId = New Ref(Of Integer)(MyRow.StringId)

        Dim RowRef = New Ref(Of clsLanguageGridRow)(MyRow)

        Dim l As List(Of clsLanguageGridRow) = dirtyNodes

        l.AddRange(Await GetNodesForStringIdWithLineCheckAsync(
                   MyRow.MLProject.TranslationStore,
                   StringId.Value,
                   RowRef))

        ' The helper may have swapped in a different row, so MyRow is read back before it is used
        ' again.
        MyRow = RowRef.Value

        ' The multiple-use check runs only when more than one row shares the string. Its result
        ' replaces dirtyNodes in place, so the caller's list sees the reduced set. StringId is
        ' passed so that the check can update the id used below.
        If dirtyNodes.Count > 1 Then
            Dim DirtyNodes2 As List(Of clsLanguageGridRow) = Await CheckForMultipleUse2Async(MyRow,
                                                                                             dirtyNodes,
                                                                                             String.Format(MLString.ml_string(1369, "Language: {0}"), mci.CultureInfo.DisplayName),
                                                                                             OrigText,
                                                                                             AllowPersitant,
                                                                                             True,
                                                                                             StringId,
                                                                                             Cancelled)

            dirtyNodes.Clear()
            dirtyNodes.AddRange(DirtyNodes2)
        End If

        ' This is tested after the check, so a cancel leaves the store untouched, although
        ' dirtyNodes may already hold rows.
        If Cancelled.Value Then Exit Function

        ' StringId.Value is used rather than MyRow.StringId because the multiple-use check may
        ' have changed it.
        Await MLProject.DropText2Async(StringId.Value, mci, MyRow.OriginalText, _sngText)

        UpdateControlsTranslationInProject(dirtyNodes, OrigText, mci.IetfTag)
        InvalidateNodes(dirtyNodes)
    End Function

    ''' <summary>
    ''' Writes local .resx files for items with designers. Windows Forms projects with native
    ''' support are first set localizable. Only web projects and managed-code projects with native
    ''' support export anything. dirtyNodes may be Nothing; the rows for a component are then
    ''' rebuilt from the controls tree.
    ''' </summary>
    Private Async Function StoreDirtyLocalResourcesAsync(dirtyNodes As List(Of clsLanguageGridRow), MLProject As MultiLangProject.ProjectInfoEx, ResxPitArray As clsProjectItemArray) As Task
        Dim WebProject As Boolean

        WebProject = MLProject.WebProject

        Dim origIetfTag = MLProject.OriginalIetfTag

        If MLProject.WindowsForms AndAlso MLProject.NativeSupport Then
            Await SetLocalizableAllAsync(MLProject, True)
        End If

        If Not WebProject AndAlso Not (MLProject.ManagedCode AndAlso MLProject.NativeSupport) Then Exit Function

        For Each fmc In MLProject.FormsAndControls.WithDesigner
            Dim MySrcFile As String
            Dim IsWpfItem As Boolean

            IsWpfItem = IsWPF(fmc.UiType)
            ' WPF items are skipped, so IsWpfItem is False in the rest of this loop. Global (named)
            ' resource files are stored by StoreDirtyNamedResourcesAsync.
            If IsWpfItem OrElse fmc.UiType = enumFormOrControl.GlobalResourceFile Then Continue For

            'Deleting Resources
            If fmc.AnyDeletedResources Then
                ' A deleted resource has to disappear from every language file, so all languages
                ' are marked dirty to force every file to be rewritten.
                For Each mci In MLProject.Languages()
                    fmc.SetDirtyLanguage(mci.IetfTag)
                Next
            End If

            ' handling of infragistics controls with RescanResourceNames
            If fmc.RescanResourceNames Then
                Await FixInfragisticsResourecNamesSingleComponentAsync(fmc)
                fmc.RescanResourceNames = False
            End If

            ' Skipping to ClearDirty still clears the deleted-resource list, so the item is not
            ' rechecked on the next store.
            If Not fmc.AnyDirtyLanguages Then GoTo ClearDirty

            Dim InfraGisticsFullDir As String
            Dim InfraGisticsFileName As String

            ' ASP.NET Core pages write into the project's resource directory, named by the
            ' localizer namespace. Other items start from the main file's directory, which
            ' FullPathOfResXFileForProjectItemCore then resolves to the final directory and base
            ' name.
            If MLProject.AspNetCore AndAlso fmc.UiType = enumFormOrControl.WebPage Then
                InfraGisticsFullDir = IO.Path.Combine(MLProject.BaseDirectory, MLProject.AspNetCoreResourceDirectory)
                InfraGisticsFileName = fmc.MainFile.LocalizerRelativeNamespace
                MySrcFile = InfraGisticsFileName & ".resx"
            Else
                InfraGisticsFullDir = IO.Path.GetDirectoryName(fmc.MainPit.FileNames(0))
                InfraGisticsFileName = Nothing

                FullPathOfResXFileForProjectItemCore(fmc.MainPit, WebProject, InfraGisticsFullDir, InfraGisticsFileName)

                MySrcFile = fmc.InternalName
            End If

            ' CreateDirectory makes any missing folders and does nothing if they already exist.
            IO.Directory.CreateDirectory(InfraGisticsFullDir)

            Dim globalResourceExport As String

            'Store Original Qt language as local resource
            Dim CreateLocalResx As Boolean = fmc.DirtyLanguages.Contains(origIetfTag)

            ' For non-web items whose designer is open in the neutral language, the neutral file
            ' is not written. Web projects still export it below, even when the original language
            ' is not dirty.
            If CreateLocalResx AndAlso Not WebProject AndAlso Not IsWpfItem AndAlso IsDesignerOpenInLanguage(fmc.MainPit, Nothing) Then

                CreateLocalResx = False
            End If

            If CreateLocalResx OrElse WebProject Then

                ' For example, base name Form1 gives "Form1.resx" in InfraGisticsFullDir.
                globalResourceExport = InfraGisticsFullDir & "\" & InfraGisticsFileName & ".resx"

                If Await MLProject.ResXUtil.ExportToResxSingleCultureAsync(globalResourceExport,
                                    MySrcFile,
                                    "",
                                    False,
                                    fmc.DeletedResources,
                                    False) Then
                    ' main resource file has been created
                    MLProject.ResXUtil.AddResxToProjectLocalOrGlobal(ResxPitArray, fmc.MainPit, globalResourceExport, IsWpfItem, True, True)
                End If

            End If

            'Store other Qt created resources as local resource
            If MLProject.Languages().Count > 1 Then
                ' Language files are written only when the project has more than one language. The
                ' original language is handled here only when ResxForOriginalLang is set.
                For Each mci In fmc.DirtyLanguages.ToArray

                    'The resource for the original language in Version 5 and before is stored in InfragisticsFileName & ".resx"
                    If Not MLProject.ResxForOriginalLang AndAlso mci = origIetfTag Then Continue For

                    ' While the designer is open in this language, strings are sent to the
                    ' designer instead of a file. If the caller gave no rows and the component is
                    ' not in the tree, nothing is written for this language, yet its dirty mark is
                    ' still cleared at ClearDirty.
                    If Not WebProject AndAlso Not IsWpfItem AndAlso IsDesignerOpenInLanguage(fmc.MainPit, mci) Then
                        'Never put language resources into components if the designer is open for binary forms
                        'otherwise the built in serialization of these forms will overwrite the strings
                        'loaded from indirect language resources
                        Dim dirtyNodes2 As List(Of clsLanguageGridRow) = dirtyNodes

                        If dirtyNodes2 Is Nothing Then
                            Dim compRow As clsLanguageGridRow

                            compRow = FindComponentInControlsTreeByRelativeName(fmc.MLProject, fmc.RelativePath)

                            If Not compRow Is Nothing Then
                                dirtyNodes2 = New List(Of clsLanguageGridRow)

                                GetTranslatableNodes(compRow.Nodes(), dirtyNodes2)
                            End If
                        End If

                        If Not dirtyNodes2 Is Nothing Then

                            Await UpdateNodesInDesignerWindowAsync(MLProject,
                                                            fmc.MainPit,
                                                            dirtyNodes2,
                                                            enumUpdateSource.Language,
                                                            mci)
                        End If

                        Continue For
                    End If

                    ' For example, Form1 with tag "de" gives "Form1.de.resx".
                    Dim ResxExportPath As String = InfraGisticsFullDir & "\" & InfraGisticsFileName & "." & mci & ".resx"

                    Log("Exporting to " & ResxExportPath)

                    If Await MLProject.ResXUtil.ExportToResxSingleCultureAsync(ResxExportPath,
                                                        MySrcFile,
                                        mci,
                                        False,
                                        fmc.DeletedResources,
                                        False) Then

                        MLProject.ResXUtil.AddResxToProjectLocalOrGlobal(ResxPitArray, fmc.MainPit, ResxExportPath, IsWpfItem, False, True)

                    End If

                Next
            End If

' Reached both by falling through and by the GoTo, so every item leaves the loop with no dirty
' languages and no pending deletions.
ClearDirty:
            fmc.ClearAllDirtyLanguages()
            fmc.ClearDeletedResources()
        Next

    End Function

    ''' <summary>
    ''' Stores the global (named) resource files. Windows Store projects hand the whole export to
    ''' ExportResourcesForWindowsStoreProjectAsync. Other projects write the files next to the main
    ''' file, and unlike the local pass there is no language-count or designer check.
    ''' </summary>
    Private Async Function StoreDirtyNamedResourcesAsync(
                                    MLProject As MultiLangProject.ProjectInfoEx,
                                    ResxPitArray As clsProjectItemArray) As Task

        Dim WebProject As Boolean

        WebProject = MLProject.WebProject


        Dim origIetfTag = MLProject.OriginalIetfTag

        For Each fmc In MLProject.FormsAndControls.GlobalResources

            'Deleting Resources
            If fmc.AnyDeletedResources Then
                For Each mci In MLProject.Languages()

                    fmc.SetDirtyLanguage(mci.IetfTag)
                Next
            End If

            If Not fmc.AnyDirtyLanguages Then Continue For

            Dim MainFile As ProjectItem


            MainFile = fmc.MainPit

            Dim ReferenceManagedCode As Boolean

            If MLProject.WindowsStoreApp Then

                ' After the Windows Store export, the GoTo skips the resx steps but still clears
                ' the item's state.
                Await ExportResourcesForWindowsStoreProjectAsync(MLProject, fmc.DirtyLanguages, fmc.DeletedResources)

                ' updating the namespace is done in ExportResourcesForWindowsStoreProject
                'und in the InstallResxClass template.

                GoTo PostProcess
            End If

            ' A case-insensitive match with the project's file for named resources decides the
            ' last export argument for both neutral and language files.
            ReferenceManagedCode = fmc.MainFile.InternalName.Equals(MLProject.FileForNamedResources, StringComparison.InvariantCultureIgnoreCase)

            Dim MainFileOrigInternalName As String
            Dim globalResourceExport As String
            Dim InfraGisticsFileName As String
            Dim InfraGisticsFullDir As String
            Dim IsWpfItem As Boolean

            InfraGisticsFullDir = IO.Path.GetDirectoryName(MainFile.FileNames(0))

            InfraGisticsFileName = IO.Path.GetFileNameWithoutExtension(fmc.InternalName)

            IsWpfItem = IsWPF(fmc.UiType)


            'Store Original Qt language as global resource
            If fmc.DirtyLanguages.Contains(origIetfTag) Then
                MainFileOrigInternalName = fmc.InternalName

                'If we leave the language folder view open, result in VS changing the resource file
                If MainFile.IsOpen(EnvDTE.Constants.vsViewKindDesigner) Then
                    MainFile.Open(EnvDTE.Constants.vsViewKindDesigner).Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
                End If

                globalResourceExport = InfraGisticsFullDir & "\" & InfraGisticsFileName & ".resx"

                Log("Exporting to " & globalResourceExport)

                If Await MLProject.ResXUtil.ExportToResxSingleCultureAsync(globalResourceExport,
                                    MainFileOrigInternalName,
                                    "",
                                    False,
                                    fmc.DeletedResources,
                                    ReferenceManagedCode) Then

                    ' The custom tool is set and run only after the neutral file is exported.
                    MLProject.ResXUtil.SetAndRunCustomTool(MainFile, False)
                End If

            End If

            'Store other Qt created resources as global resource
            For Each mci In fmc.DirtyLanguages
                Dim globalResourceExportLang As String

                ' Language files for the original tag are skipped unless the project stores one
                ' separately.
                If Not MLProject.ResxForOriginalLang AndAlso mci = origIetfTag Then Continue For

                globalResourceExportLang = InfraGisticsFullDir & "\" & InfraGisticsFileName & "." & mci & ".resx"

                Log("Exporting to " & globalResourceExportLang)

                If Await MLProject.ResXUtil.ExportToResxSingleCultureAsync(globalResourceExportLang,
                                    fmc.InternalName, ' The language specific resources must have symbols for the code behind resource file
                                    mci,
                                    False,
                                    fmc.DeletedResources,
                                    ReferenceManagedCode) Then

                    MLProject.ResXUtil.AddResxToProjectLocalOrGlobal(ResxPitArray, fmc.MainPit, globalResourceExportLang, IsWpfItem, False, False)

                End If

            Next

' Also reached from the Windows Store branch, so the dirty state is cleared on every path.
PostProcess:

            fmc.ClearAllDirtyLanguages()
            fmc.ClearDeletedResources()
        Next

    End Function

#End Region

End Class
