' Temporarily rewrites a WinForms component's resx so that most string resources hold their own
' key names, rescans the component's controls in the designer against that file, and then restores
' the original resx from a backup. It also exports resources for web and unmanaged projects and
' imports rc strings for unmanaged projects. The translation store and project info are put into
' bulk-update mode around the rewrite. The export methods disable the user interface and re-enable
' it in a Finally block.
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualBasic.FileIO
Imports MultiLang.MainRefactorFuncs
Imports MultiLangBase.Base.Utils.Common
Imports MultiLangCommon
Imports MultiLangCommon.Infragistics
Imports MultiLangProject
Imports VSLangProj

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

#Region "Updates for new resource files and translations"

    ''' <summary>
    ''' Increments both bulk-update counters before the core work and decrements them afterwards, so
    ''' changes made during the rescan are batched. The decrements must follow the awaited core
    ''' call, in the same pairing as the increments.
    ''' </summary>
    Private Async Function FixInfragisticsResourecNamesSingleComponentAsync(foc As clsFormOrControl) As Task

        Dim MLProject As ProjectInfoEx = foc.MLProject

        InitProgressBar(10, MLString.ml_string(915, "Determining Resource Names"))

        MLProject.TranslationStore.IncrementBulkUpdate()
        MLProject.ProjectInfo.IncrementBulkUpdate()

        Await FixInfragisticsResourecNamesCoreAsync(foc)

        Await MLProject.TranslationStore.DecrementBulkUpdateAsync()

        Await MLProject.ProjectInfo.DecrementBulkUpdateAsync()

    End Function

    ''' <summary>
    ''' Returns without changes for ignored modules, non-WinForms components, components without a
    ''' main project item, and components that have no child resx with a matching name.
    ''' </summary>
    Private Async Function FixInfragisticsResourecNamesCoreAsync(foc As clsFormOrControl) As Task


        Dim MLProject As ProjectInfoEx = foc.MLProject

        If MLProject.ProjectInfo.IsIgnoredModule(foc.InternalName) Then
            Exit Function
        End If

        ' If the component is a Winform, process it
        If IsWinForms(foc.UiType) = False Then
            Exit Function
        End If

        Dim pi As ProjectItem = foc.MainPit

        If pi Is Nothing Then
            Exit Function
        End If

        ' Ensure the designer window is closed to avoid locking of the file
        If pi.IsOpen(EnvDTE.Constants.vsViewKindDesigner) Then
            ' Closing the designer with save writes its current state to disk and releases the
            ' resx, so the backup and rewrite below work on the latest file.
            pi.Open(EnvDTE.Constants.vsViewKindDesigner).Close(vsSaveChanges.vsSaveChangesYes)
        End If


        Dim pi2 As ProjectItem = Nothing
        Dim pil As ProjectItem = Nothing
        Dim resxname As String = Nothing
        Dim resxpath As String = Nothing
        Dim resxbakPath As String = Nothing


        ' For example, a project item named "Form1.vb" gives "Form1.resx", which is matched
        ' case-insensitively against the item's child items.
        resxname = Path.GetFileNameWithoutExtension(pi.Name) & ".resx"

        For Each pi2 In pi.ProjectItems
            If String.Compare(pi2.Name, resxname, True) = 0 Then
                pil = pi2
                Exit For
            End If
        Next

        If pil Is Nothing Then
            Exit Function
        End If

        ' The first file name of the resx item is the path that gets rewritten; the ".mlbak" copy
        ' beside it holds the original content, and any existing backup is overwritten.
        resxpath = pil.FileNames(0)
        resxbakPath = resxpath & ".mlbak"

        RemoveReadOnlyIfFileExists(resxbakPath)
        Dim fi As New FileInfo(resxpath)
        fi.CopyTo(resxbakPath, True)


        Try
            RemoveReadOnly(resxpath)
            ' The type resolver from the project lets the reader deserialize resource types that
            ' belong to the project.
            Using resx As New System.Resources.ResXResourceReader(resxpath, MLProject.TypeResolver)
                Using resxw As New System.Resources.ResXResourceWriter(resxpath)
                    Dim resenum As System.Resources.IResourceReader = CType(resx, System.Resources.IResourceReader)

                    If resenum Is Nothing = False Then
                        ' Relative file references inside the resx are resolved against the resx's
                        ' own folder.
                        resx.BasePath = Path.GetDirectoryName(resxpath)

                        For Each ee As DictionaryEntry In resenum
                            Dim str As String = ee.Key.ToString
                            Try
                                If ee.Value Is Nothing Then
                                    AddError(String.Format(MLString.ml_string(511, "Value of existing resource {0} is NULL/Nothing!"), ee.Key))
                                ElseIf TypeOf ee.Value Is String Then
                                    Dim value As String = CType(ee.Value, String)
                                    ' Only plain string values are changed. For example,
                                    ' ">>button1.Name" and "openFileDialog1.Filter" keep their
                                    ' text, while "button1.Text" with value "OK" is written as
                                    ' "button1.Text". A failure on one entry is logged, and the
                                    ' loop moves on to the next entry.
                                    If str(0) = ">" AndAlso str(1) = ">" Then
                                        resxw.AddResource(str, value)
                                    ElseIf str.EndsWith(".Filter", StringComparison.CurrentCultureIgnoreCase) Then
                                        resxw.AddResource(str, value)
                                    Else
                                        resxw.AddResource(str, str)
                                    End If
                                ElseIf TypeOf ee.Value Is Byte() Then
                                    Dim bytes As Byte() = CType(ee.Value, Byte())
                                    resxw.AddResource(str, bytes)
                                Else
                                    resxw.AddResource(str, ee.Value)
                                End If
                            Catch ex As Exception
                                AddError(String.Format(MLString.ml_string(512, "Error reexporting existing resource. Name={0}"), ee.Key))
                            End Try
                        Next

                        ' Metadata entries are copied unchanged by type, and errors are logged per
                        ' entry in the same way as resources.
                        Dim metaEnum As IDictionaryEnumerator = resx.GetMetadataEnumerator
                        While metaEnum.MoveNext
                            Try
                                Dim str As String = metaEnum.Key.ToString
                                If metaEnum.Value Is Nothing Then
                                    AddError(String.Format(MLString.ml_string(511, "Value of existing resource {0} is NULL/Nothing!"), metaEnum.Key))
                                ElseIf TypeOf metaEnum.Value Is String Then
                                    Dim value As String = CType(metaEnum.Value, String)
                                    resxw.AddMetadata(str, value)
                                ElseIf TypeOf metaEnum.Value Is Byte() Then
                                    Dim bytes As Byte() = CType(metaEnum.Value, Byte())
                                    resxw.AddMetadata(str, bytes)
                                Else
                                    resxw.AddMetadata(str, metaEnum.Value)
                                End If
                            Catch ex As Exception
                                AddError(String.Format(MLString.ml_string(512, "Error reexporting existing resource. Name={0}"), metaEnum.Key))
                            End Try


                        End While

                    End If

                    ' Generate writes the collected resources to the resx path, replacing the file
                    ' that the designer will load next.
                    resxw.Generate()

                    resxw.Close()
                End Using
            End Using
            Log("Open the designer window for " & foc.InternalName)
            ' The designer reopens on the rewritten resx, so string properties whose values were
            ' replaced carry their resource keys while the controls are scanned.
            Using dw As clsDesignerWindowInfo = GetDesignerWindowInfo(pi, False)

                If dw.HasDesigner Then
                    If RootIsFormControlWebPage(dw.IDH) Then
                        Await ScanControlsSingleComponentAsync(foc, dw.IDH, dw.Doc, True)
                    End If

                    ' We have opened it. It should be now closed again.
                    dw.SaveOnClose = False


                End If

            End Using

            pi = Nothing
        Finally
            ' Runs even if the rewrite or the scan fails. The backup is copied over the resx, then
            ' its read-only flag is cleared so that the delete succeeds.
            Dim fi2 As New FileInfo(resxbakPath)
            fi2.CopyTo(resxpath, True)
            fi2.Attributes = fi2.Attributes And Not FileAttributes.ReadOnly
            fi2.Delete()
        End Try


    End Function


#End Region

#Region "Import and export rc and resx resources"

    ''' <summary>
    ''' Uses the new export to multilang.resx for web projects introduced in V6
    ''' Fixes export problems caused by Microsoft
    ''' bugs in .NET DLL function concerning resource modifications of designer files for 
    ''' Web projects.
    ''' </summary>
    Private Async Function ExportResourcesForWebProjectAsync(MLProject As ProjectInfoEx) As Task

        Dim ProgressMax As Integer
        ' One step per language plus one, multiplied by the components with a designer plus one.
        ' For example, 3 languages and 4 designer components give 4 * 5 = 20 steps.
        ProgressMax = (MLProject.Languages.Count + 1) * (MLProject.FormsAndControls.WithDesignerCount + 1)
        Try
            EnableUserInterface(False, False)

            ShowProgressBar()

            InitProgressBar(ProgressMax, MLString.ml_string(1061, "Exporting to resx files"))
            ' All resx items of the project are collected once and shared by every export step
            ' below.
            Dim resxList As New clsProjectItemArray(MLProject.Project, clsProjectItemArray.enumFilter.OnlyResX)

            ' The combined all-languages resx is written only when the project asks for it; the
            ' local, ASP Core and global exports always run.
            If MLProject.GenerateMultilangResx Then
                ' Note: English is included as language.
                Await MLProject.ResXUtil.ExportToResx_AllStr_AllLangAsync(resxList, enumProgress.WithProgress)
            End If

            Await MLProject.ResXUtil.ExportLocalResxForWebProjectsAsync(resxList)

            Await MLProject.ResXUtil.StoreAspCoreResourcesAsync(resxList)

            Await MLProject.ResXUtil.ExportAdditionalGlobalResourcesAsync(resxList, MLProject.Languages, enumProgress.WithoutProgress)

            ' The project is marked clean only after every export step completes without throwing.
            MLProject.Dirty = False
        Finally
            ' The project list is shown again and the interface re-enabled even when an export
            ' throws.
            ShowProjectsList()
            EnableUserInterface(True, False)
        End Try
    End Function

    Private Async Function ExportResourcesForUnmanagedProjectsAsync(MLProject As ProjectInfoEx) As Task
        ' Only rc strings are written here; the False argument is passed through unchanged to the
        ' rc export.
        Await MLProject.RcUtil.ExportRcStringsAsync(False)

        ' No export for resx files here, because Visual Studio does this automatically.

        ' No need to process the resx / rc files other translated languages.

        MLProject.Dirty = False
    End Function

    Private Async Function ImportResourcesForUnmanagedProjectsAsync(MLProject As ProjectInfoEx) As Task
        ' The import sets this shared flag when any rc string changed, and the flag decides
        ' whether anything below runs.
        Dim HasChanges As New Ref(Of Boolean)(False)
        Await MLProject.RcUtil.ImportAllRcStringsAsync(HasChanges)

        ClearCompareToResXMode()
        ' Dirty resources are stored first, then the three global grids are invalidated so that
        ' they redraw with the imported values.
        If HasChanges.Value = True Then
            ' Enable the export.
            Await StoreDirtyResourcesAsync(Nothing, MLProject)

            ' Mark all windows, so that they are redrawn
            tgvControlsGlobal.Invalidate()
            tgvSourceGlobal.Invalidate()
            tgvResourcesGlobal.Invalidate()
        End If


    End Function


#End Region

End Class
