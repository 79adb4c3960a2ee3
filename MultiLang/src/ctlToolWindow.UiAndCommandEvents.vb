Option Explicit On

Imports System.ComponentModel
Imports EnvDTE
Imports VSLangProj
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports EnvDTE80
Imports MultiLangDteUtil
Imports MultiLangProjectDatabase.TranslationStore
Imports MultiLangCodeParser
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports System.Text.RegularExpressions
Imports MultiLangProjectDatabase
Imports MultiLangUI
Imports System.Reflection
Imports Microsoft.CodeAnalysis
Imports Microsoft
Imports Microsoft.VisualStudio
Imports MultiLangBase
Imports VB = Microsoft.CodeAnalysis.VisualBasic
Imports System.Resources
Imports MultiLangServices
Imports Microsoft.CodeAnalysis.Text
Imports TreeGridViewVirtual
Imports System.Web.Razor
Imports MultiLang.modGlobal
Imports System.IO

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

#Region " Methods "

    ''' <summary>
    ''' Handles the tool window's project-file clean-up, Windows Forms local resources,
    ''' user-interface state and intercepted IDE commands. Files are removed through the automation
    ''' model: each routine tries ProjectItem.Delete first and falls back to ProjectItem.Remove,
    ''' swallowing any failure. ShowProgressBar, ShowProjectsList and ShowTip record the visible bar
    ''' in UIVsibleBar, and the F3 and Escape command handlers act only while that value is the
    ''' tooltip bar and an editor is open. EnableUserInterface keeps a nesting counter, so disable
    ''' and enable calls must be paired. The remaining routines infer ASP.NET texts from resources,
    ''' fill the HTML scan cache and keep the three grids' wrap mode and ID column width in step.
    ''' </summary>
    Private Sub DeleteResW(ByVal MLProject As MultiLangProject.ProjectInfoEx, ByVal IetfTag As String)
        Dim ResName As String = MLProject.FileForNamedResources
        Dim ResourcesFolder As EnvDTE.ProjectItem = Nothing
        'Resources folder
        For Each oPITr As EnvDTE.ProjectItem In MLProject.Project.ProjectItems
            ' The Strings folder is matched case-insensitively and only among the project's
            ' top-level items; a Strings folder nested deeper is not found.
            If oPITr.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFolder AndAlso
                    oPITr.Name.EqualsNoCase("Strings") Then
                ResourcesFolder = oPITr
                Exit For
            End If
        Next

        If ResourcesFolder IsNot Nothing Then
            'Language folder
            Dim LanguageFolder As EnvDTE.ProjectItem = Nothing
            ' Unlike the Strings lookup, the language folder name must equal the IETF tag exactly,
            ' including letter case.
            For Each oPITr2 As EnvDTE.ProjectItem In ResourcesFolder.ProjectItems
                If oPITr2.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFolder AndAlso
                        oPITr2.Name = IetfTag Then
                    LanguageFolder = oPITr2
                    Exit For
                End If
            Next
            If LanguageFolder IsNot Nothing Then
                Dim ResWFile As EnvDTE.ProjectItem = Nothing
                For Each oPITr3 As EnvDTE.ProjectItem In LanguageFolder.ProjectItems
                    If oPITr3.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFile AndAlso
                            oPITr3.Name = ResName Then
                        ResWFile = oPITr3
                        Exit For
                    End If
                Next
                ' Delete removes the item from the project and from disk; if that throws, Remove
                ' still detaches it from the project. Errors from both are ignored, so the routine
                ' never reports failure.
                Dim Deleted As Boolean = False
                If ResWFile IsNot Nothing Then
                    Deleted = False
                    Try
                        ResWFile.Delete()
                        Deleted = True
                    Catch ex As Exception
                        'Do nothing
                    End Try
                    If Deleted = False Then
                        Try
                            ResWFile.Remove()
                        Catch ex As Exception
                            'Do nothing
                        End Try
                    End If
                End If
                ' The language folder is deleted even when no matching file was found in it, with
                ' the same Delete-then-Remove fallback.
                Deleted = False
                Try
                    LanguageFolder.Delete()
                    Deleted = True
                Catch ex As Exception
                    'Do nothing
                End Try
                If Deleted = False Then
                    Try
                        LanguageFolder.Remove()
                    Catch ex As Exception
                        'Do nothing
                    End Try
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Walks the project item tree depth-first and deletes every physical file whose name matches
    ''' the pattern, using the same Delete-then-Remove fallback.
    ''' </summary>
    Private Sub DeleteMatchRecursive(ByVal RegExResFile As Regex, ByVal Pits As ProjectItems)
        Dim Matched As Boolean
        For Each Pit As EnvDTE.ProjectItem In Pits
            Matched = False
            ' Folders never match, because only physical files are tested against the pattern, so
            ' a folder is always descended into rather than removed.
            If (Pit.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFile) AndAlso RegExResFile.IsMatch(Pit.Name) Then
                Matched = True
            End If

            If Matched Then
                Dim Deleted As Boolean = False
                Try
                    Pit.Delete()
                    Deleted = True
                Catch ex As Exception
                    'Do nothing
                End Try
                If Deleted = False Then
                    Try
                        Pit.Remove()
                    Catch ex As Exception
                        'Do nothing
                    End Try
                End If
            ElseIf Pit.ProjectItems IsNot Nothing Then
                DeleteMatchRecursive(RegExResFile, Pit.ProjectItems)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes sure the form or user control of a Controls-tab row has a local .resx, that the .resx
    ''' appears in the Resources tree, and that it holds a required named-resource row mirroring the
    ''' control row. The routine does nothing when the row's file has no parent form or control.
    ''' </summary>
    Private Sub AddWindowsFormsLocalResource(ByVal ControlsNode As clsLanguageGridRow)
        Dim FOC As clsFormOrControl = ControlsNode.File.ParentFOC
        Dim MLProject As MultiLangProject.ProjectInfoEx = ControlsNode.MLProject
        If FOC IsNot Nothing Then
            Dim LocRes As clsFile = FOC.LocalResourceFile
            Dim ResourcesNode As clsLanguageGridRow
            If LocRes Is Nothing Then
                ' The new .resx sits beside the form's main file with the extension swapped, e.g.
                ' a main file Form1.vb gives Form1.resx in the same folder.
                Dim WinFormFileName As String = FOC.MainFile.FullPath
                Dim ResXFileName As String = Path.GetDirectoryName(WinFormFileName)
                ResXFileName = Path.Combine(ResXFileName, Path.GetFileNameWithoutExtension(WinFormFileName) & ".resx")
                Dim ResXNewItem As EnvDTE.ProjectItem
                Using ResXwriter = New ResXResourceWriter(ResXFileName)
                    ' Generate writes the resource file with no entries. The file is added to the
                    ' project only after Close, so it already exists on disk when the project
                    ' picks it up.
                    ResXwriter.Generate()
                    ResXwriter.Close()
                    ResXNewItem = MLProject.ResXUtil.AddResxFileToProject(MLProject.Project.ProjectItems, ResXFileName)
                End Using
                ' The new file is registered with the project's file list and linked to the form
                ' before its tree node is built, so later calls take the Else branch instead of
                ' creating a second file.
                LocRes = New clsFile(MLProject, ResXNewItem)
                MLProject.FormsAndControls.Files.Add(LocRes)
                FOC.LocalResourceFile = LocRes
                ResourcesNode = clsLanguageGridRow.NewComponentNode(MLProject, LocRes)
                ResourcesNode.ImageIndex = enumToolbarImages.tiResourceResx
                modNewGridsUtil.InsertNodeAlphabetically(MLProject.RootNodeResources.Nodes, ResourcesNode)
            Else
                ' An existing .resx may not have a node yet when the Resources view has not parsed
                ' it, so the node is created in that case too.
                ResourcesNode = modNewGridsUtil.FindComponentInResourcesTreeByRelativeName(MLProject, LocRes.RelativePath)
                If ResourcesNode Is Nothing Then
                    'Not parsed in resources view yet
                    ResourcesNode = clsLanguageGridRow.NewComponentNode(MLProject, LocRes)
                    ResourcesNode.ImageIndex = enumToolbarImages.tiResourceResx
                    modNewGridsUtil.InsertNodeAlphabetically(MLProject.RootNodeResources.Nodes, ResourcesNode)
                End If
            End If
            Dim ObjCBNode As clsControlsNodeBase = ControlsNode
            Dim ResName As String = ObjCBNode.ResourceName
            ' The child row is found by a case-insensitive comparison of FullName with the
            ' control's resource name; a row is added only when none matches.
            Dim ChildNode As clsLanguageGridRow = ResourcesNode.Nodes.FirstOrDefault(Function(x) CType(x, clsLanguageGridRow).FullName.EqualsNoCase(ResName))
            If ChildNode Is Nothing Then
                ChildNode = New clsLanguageGridRow(enumNodeType.ntNamedResourceRequired,
                                                   MLProject,
                                                   ResName,
                                                   LocRes.InternalName, LocRes, Nothing)
                ResourcesNode.Nodes.Add(ChildNode)
            End If
            ' Whether the row is new or reused, its text, string ID, visibility and node type are
            ' overwritten from the control row, and InvalidateRow makes the grid repaint it.
            ChildNode.OriginalText = ControlsNode.OriginalText
            ChildNode.StringId = ControlsNode.StringId
            ChildNode.IsHidden = False
            ChildNode.FullName = ResName
            ChildNode.NodeType = enumNodeType.ntNamedResourceRequired
            ChildNode.InvalidateRow()
        End If
    End Sub

    ''' <summary>
    ''' After a string ID is removed from a translation store, detaches that ID from the rows of
    ''' every active project that uses the same store instance.
    ''' </summary>
    Private Sub UnusedStringIdRemoved(ByVal TransStore As ITranslationStore, ByVal EditedStringID As Integer)
        Dim NodeList As New List(Of clsLanguageGridRow)
        For Each MLProject As MultiLangProject.ProjectInfoEx In ActiveProjects
            ' Projects are matched by reference, so only projects holding this exact store object
            ' are searched.
            If TransStore Is MLProject.TranslationStore Then
                ' Rows are gathered from all three trees (controls, source and resources) before
                ' any are changed.
                GetTranslatableNodes(MLProject.RootNodeControls.Nodes, NodeList)
                GetTranslatableNodes(MLProject.RootNodeSource.Nodes, NodeList)
                GetTranslatableNodes(MLProject.RootNodeResources.Nodes, NodeList)
            End If
        Next

        For Each FoundNode As clsLanguageGridRow In NodeList
            ' Only rows whose node type IsTranslatableDisabled accepts are changed; their string
            ' ID becomes -1 and the row is repainted.
            If IsTranslatableDisabled(FoundNode.NodeType) AndAlso FoundNode.StringId = EditedStringID Then
                FoundNode.StringId = -1
                FoundNode.InvalidateRow()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Disable requests nest. Each False call increments _DisableUICounter, each True call
    ''' decrements it, and the UI is enabled only at zero. For example, two disables give 2, one
    ''' enable gives 1 and the UI stays disabled, and a second enable gives 0 and enables it. Reset
    ''' forces the count back to 0.
    ''' </summary>
    Private Sub EnableUserInterface(ByVal UiEnabled As Boolean, Optional ByVal Reset As Boolean = False)
        If Reset Then
            _DisableUICounter = 0
        ElseIf UiEnabled Then
            _DisableUICounter -= 1
        Else
            _DisableUICounter += 1
        End If

        ' An enable with no matching disable would make the count negative, so it is clamped at
        ' zero.
        If _DisableUICounter < 0 Then
            _DisableUICounter = 0
        End If

        Enabled_UI = (_DisableUICounter = 0)
        OnPropertyChanged("Enabled_UI")

        ' The language list follows this call's argument, not the counter. It also needs an active
        ' project, an active form or control, design mode in the IDE and no build in progress.
        LanguageListEnabled = UiEnabled AndAlso ActiveProjects.Count > 0 AndAlso ActiveFoc IsNot Nothing AndAlso
            oDte.Mode = vsIDEMode.vsIDEModeDesign AndAlso
            oDte.Solution.SolutionBuild.BuildState <> vsBuildState.vsBuildStateInProgress

        ' Only the grid on the selected tab gets the new enabled state and a focus request; the
        ' other grids are left as they are.
        Select Case UITabIndex
            Case enumTabNumbers.tnControls
                ControlsGridEnabled = Enabled_UI
                RaiseEvent SetFocusControlsGrid()
            Case enumTabNumbers.tnSource
                SourceGridEnabled = Enabled_UI
                RaiseEvent SetFocusSourceGrid()
            Case enumTabNumbers.tnResources
                ResourcesGridEnabled = Enabled_UI
                RaiseEvent SetFocusResourcesGrid()
        End Select

    End Sub

    Private Sub ShowProgressBar()
        ' UIVsibleBar is what the F3 and Escape handlers test to decide whether an edit is in
        ' progress.
        UIVsibleBar = VisibleBar.ProgressBar
        RaiseEvent ShowBar(VisibleBar.ProgressBar, "")

    End Sub

    Private Sub ShowProjectsList()

        UIVsibleBar = VisibleBar.ProjectsBar

        RaiseEvent ShowBar(VisibleBar.ProjectsBar, "")

    End Sub

    Private Sub ShowTip(ByVal Tip As String)
        UIVsibleBar = VisibleBar.ToolTipBar
        ' TipBarText is set before the event is raised, so the tip text and the visible bar change
        ' together.
        TipBarText = Tip
        RaiseEvent ShowBar(VisibleBar.ToolTipBar, Tip)
    End Sub

    ''' <summary>
    ''' Reapplies the localized menu texts, then picks the first tab's caption. With no active
    ''' projects it reads Controls; when the first active project is a web project it reads ASP /
    ''' HTML; otherwise it reads Controls. Any exception is logged and not shown to the user.
    ''' </summary>
    Private Sub LanguageChangedHandler()
        Try
            ml_UpdateControls()
            If ActiveProjects.Count = 0 Then
                Caption_controls_tab = ml_string(25, "Controls")
                OnPropertyChanged("Caption_controls_tab")
            ElseIf ActiveProjects.First.WebProject Then
                Caption_controls_tab = ml_string(805, "ASP / HTML")
                OnPropertyChanged("Caption_controls_tab")
            Else
                Caption_controls_tab = ml_string(25, "Controls")
                OnPropertyChanged("Caption_controls_tab")
            End If

        Catch ex As Exception
            LoggingService.GetService.LogException(ex, NameOf(LanguageChangedHandler))
        End Try
    End Sub

    ''' <summary>
    ''' Each menu text is fetched by a numeric string ID with English fallback text. Items sharing
    ''' an ID, such as the three regular-expression filter entries, always show identical wording.
    ''' Being Overridable, derived controls can extend the refresh.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        cmiAdvancedCopy.Text = ml_string(255, "Advanced Copy")
        cmiCBDeselectProperty.Text = ml_string(1354, "Deselect this property everywhere")
        cmiCBDeselectText.Text = ml_string(1356, "Deselect this text everywhere")
        cmiCBFilterRegEx.Text = ml_string(767, "Filter using regular expressions")
        cmiCBSelectProperty.Text = ml_string(1353, "Select this property everywhere")
        cmiCBSelectText.Text = ml_string(1355, "Select this text everywhere")
        cmiChangeLanguageIdentification.Text = ml_string(1193, "Change Language Identification")
        cmiConflicted.Text = ml_string(3977, "Conflicted")
        cmiCopyFromCurrentText.Text = ml_string(1195, "Copy FROM current text")
        cmiCopyFromResourceString.Text = ml_string(253, "Copy FROM Resource String")
        cmiCopyToCurrentText.Text = ml_string(1194, "Copy TO current text")
        cmiDeleteResource.Text = ml_string(1883, "Delete resource")
        cmiEdited.Text = ml_string(1263, "Edited")
        cmiFallback.Text = ml_string(2211, "Fallback")
        cmiFilterUsingRegex.Text = ml_string(767, "Filter using regular expressions")
        cmiGlobalDatabase.Text = ml_string(1508, "Global database")
        cmiGotoNextLineBreakConflict.Text = ml_string(1199, "Go to next line-break conflict")
        cmiGotoNextMissingTranslation.Text = ml_string(1197, "Go to next missing translation")
        cmiGotoNextOutOfDate.Text = ml_string(1431, "Go to next 'out of date' translation")
        cmiHideAllNonSelected.Text = ml_string(456, "Hide all non-selected strings")
        cmiIgnoreThisComponent.Text = ml_string(1235, "Ignore this component (Control+Shift+Space)")
        cmiImportedLocalization.Text = ml_string(1267, "Imported localization")
        cmiLanguage.Text = ml_string(396, "Language")
        cmiLanguageAddToProject.Text = ml_string(1570, "Add language to project")
        cmiLanguageDeepLTranslator.Text = ml_string(4023, "DeepL Translator (online)")
        cmiLanguageGoogleTranslator.Text = ml_string(1333, "Google Translator (online)")
        cmiLanguageGoToNextMissingTranslation.Text = ml_string(1197, "Go to next missing translation")
        cmiLanguageMicrosoftTranslator.Text = ml_string(1234, "Microsoft Translator (online)")
        cmiLanguageOriginal.Text = ml_string(1352, "Original language of project")
        cmiOnlineTranslation.Text = ml_string(1509, "Online translation")
        cmiOriginalText.Text = ml_string(876, "Original Text")
        cmiOutOfDate.Text = ml_string(1428, "Out of date")
        cmiRemoveLanguage.Text = ml_string(154, "Remove Language")
        cmiRemoveTranslation.Text = ml_string(1196, "Remove translation")
        cmiRescanThisModule.Text = ml_string(408, "Rescan this module")
        cmiSelectAllNonHidden.Text = ml_string(269, "Select all non-hidden strings")
        cmiSelectDifferentStringID.Text = ml_string(189, "Select a different String ID")
        cmiSetFontForLanguage.Text = ml_string(1351, "Set Font for Language")
        cmiSMFilterRegEx.Text = ml_string(767, "Filter using regular expressions")
        cmiSMHideAllNonSelected.Text = ml_string(455, "Hide all non selected properties")
        cmiSMHideIndividualString.Text = ml_string(2206, "Hide with double brackets ((""Text""))")
        cmiSMHideLine.Text = ml_string(2207, "Hide with comment MLHIDE")
        cmiSMHideProperty.Text = ml_string(1358, "Hide this property everywhere")
        cmiSMHideText.Text = ml_string(1360, "Hide this text everywhere")
        cmiSMShowProperty.Text = ml_string(1359, "Show this property everywhere")
        cmiSMShowText.Text = ml_string(1361, "Show this text everywhere")
        cmiSpreadsheetImport.Text = ml_string(1265, "Spreadsheet import")
        cmiSyncWithGlobalDatabase.Text = ml_string(775, "Synchronise with Global DB")
        cmiTranslationMemory.Text = ml_string(891, "Translation Memory (F3 or F12 during edit)")
        cmiTranslationStatus.Text = ml_string(1261, "Translation status")
        cmiUseBackgroundColours.Text = ml_string(1269, "Use background colours")
        cmiUseBackgroundColours.ToolTipText = ml_string(1429, "Indicate the translation status with the background colour.")
        cmiUseStatusTooltip.Text = ml_string(1430, "Show status as tooltip")
        ' Only the first line of the status tooltip explanation is set here.
        cmiUseStatusTooltip.ToolTipText = ml_string(1341, "If selected:")
    End Sub

    ''' <summary>
    ''' Brings the designer window of a project item to the front and selects the component named by
    ''' the part of FullPropName before the first dot.
    ''' </summary>
    Private Sub ActivateControlInDesigner(ByVal MLProject As MultiLangProject.ProjectInfoEx, ByVal Pit As EnvDTE.ProjectItem, ByVal FullPropName As String)
        Dim DesignerHost As ComponentModel.Design.IDesignerHost = Nothing
        Dim Doc As EnvDTE.Document = Nothing
        Dim DesignerWin As EnvDTE.Window = Nothing

        Dim Found, NeedsReload, NeedsSave As Boolean
        GetDesignerWindow(Pit, False, DesignerHost, Doc, DesignerWin, Found, NeedsReload, NeedsSave)
        ' When no designer window is found, nothing is shown or selected.
        If Found Then 'Bring window to foreground
            Try
                DesignerWin.Visible = True
            Catch ex As Exception
                Log(ex.ToString & " making window visible in ActivateControlInDesigner()")
            End Try

            Dim oCss As ComponentModel.Design.ISelectionService
            oCss = DesignerHost.GetService(GetType(ComponentModel.Design.ISelectionService))
            ' Splitting into at most two parts keeps only the component name in element 0, e.g.
            ' Button1.Font.Size gives Button1.
            Dim StubPropName() As String = FullPropName.Split(DelimiterDot, 2)

            Dim CompCont As IContainer = DesignerHost.Container
            Dim Comp As Object = CompCont.Components(StubPropName(0))
            Log("Select control: " & StubPropName(0))
            ' A component already selected is left alone. Otherwise the selection is replaced by a
            ' one-element array holding just this component. An unknown name returns Nothing and
            ' changes nothing.
            If Comp IsNot Nothing AndAlso oCss.GetComponentSelected(Comp) = False Then
                Dim oComps(0) As Object
                oComps(0) = Comp
                oCss.SetSelectedComponents(oComps)
            End If

        End If

    End Sub


#Region " Event Handlers OnXxxx for _Dte "

    ''' <summary>
    ''' Runs before the IDE's F3 command. While a translation cell is being edited and the active
    ''' window's ObjectKind equals the fixed GUID, the default F3 action is cancelled.
    ''' </summary>
    Private Sub F3Ev_BeforeExecute(ByVal Guid As String, ByVal ID As Integer, ByVal CustomIn As Object, ByVal CustomOut As Object, ByRef CancelDefault As Boolean)
        Try
            If UIVsibleBar = VisibleBar.ToolTipBar AndAlso LangEdit IsNot Nothing AndAlso
                    String.Compare(oDte.ActiveWindow.ObjectKind, "{486f2a74-1a11-424a-8c4a-eb68dabce390}", True) = 0 Then
                CancelDefault = True
                ' The press is passed on to the editor's key handler as a synthetic F12, so F3 and
                ' F12 do the same thing during an edit.
                Dim elArgs As New KeyEventArgs(Keys.F12)
                LangEdit_KeyDown(LangEdit, elArgs)
            End If
        Catch ex As Exception
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before the IDE's Escape command. During an edit it undoes the typed text and leaves the
    ''' cell instead of letting the IDE handle the key.
    ''' </summary>
    Private Sub EscapeEv_BeforeExecute(ByVal Guid As String, ByVal ID As Integer, ByVal CustomIn As Object, ByVal CustomOut As Object, ByRef CancelDefault As Boolean)
        Try
            If UIVsibleBar = VisibleBar.ToolTipBar AndAlso LangEdit IsNot Nothing Then
                Dim tgvView As TreeGridView = LangEdit.EditingControlDataGridView
                ' The editor text goes back to the cell's stored value, and mEditCancelled is set
                ' before the current cell moves. The flag is therefore already in place when the
                ' grid ends the edit.
                LangEdit.Text = mEditCell.Value
                mEditCancelled = True
                ' Moving the current cell to column 0 of the same row takes the grid out of edit
                ' mode.
                tgvView.CurrentCell = tgvView.Rows(LangEdit.EditingControlRowIndex).Cells(0)
                CancelDefault = True
            End If
        Catch ex As Exception
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the IDE's Options command. The editor colours are re-read only when the add-in is
    ''' set to follow text editor colours, so edits made in the Options dialog reach the grids.
    ''' </summary>
    Private Sub OptionsEv_AfterExecute(ByVal Guid As String, ByVal ID As Integer, ByVal CustomIn As Object, ByVal CustomOut As Object)
        Try
            If AddInSettings.ColourConfig = enumColourConfig.UseTextEditorColours Then
                GetTextEditorColours()
                SetupColours()
            End If
        Catch ex As Exception
            LoggingService.GetService.LogException(ex, NameOf(OptionsEv_AfterExecute))
        End Try
    End Sub

    ''' <summary>
    ''' Fills in texts for ASP.NET tags that carry a resource key. For each string-typed property
    ''' the resource set holds, it adds a missing attribute, or for Text, the inferred inner text.
    ''' The routine then recurses into all children whether or not this node qualified.
    ''' </summary>
    Private Sub GetInferredAttributesForAspNodes(ByVal hni As HtmlStringInfo, ByVal ResSet As ResourceSet)
        If hni.AspNodeType = enumAspNodeType.AspTag AndAlso hni.Type IsNot Nothing AndAlso
                    hni.ResourceKeyPresent AndAlso hni.ResourceKey.Length > 0 Then
            For Each PropInfo As PropertyInfo In hni.Type.GetProperties
                ' With WebShowAllProperties on, every public property of the tag's type is
                ' considered; otherwise only those IsLocalizable accepts.
                If AddInSettings.WebShowAllProperties OrElse IsLocalizable(PropInfo) Then
                    If PropInfo.PropertyType Is GetType(String) Then
                        If String.Compare(PropInfo.Name, "Text", True) <> 0 Then
                            ' Resource names are the key plus the property name, e.g. key
                            ' Label1Resource1 and property ToolTip give Label1Resource1.ToolTip.
                            ' GetString is called with ignoreCase set to True.
                            Dim ResName As String = hni.ResourceKey & "." & PropInfo.Name
                            Dim OrigText As String
                            ' A lookup that throws, for example because the entry is not a string,
                            ' is treated the same as a missing entry.
                            Try
                                OrigText = ResSet.GetString(ResName, True)
                            Catch ex As Exception
                                OrigText = Nothing
                            End Try

                            If OrigText IsNot Nothing Then
                                'Test whether there already exists an attribute with this name
                                Dim AttPresent As Boolean = False
                                For Each ChildHni As HtmlStringInfo In hni.ChildNodes
                                    If ChildHni.AspNodeType = enumAspNodeType.AspAttribute AndAlso
                                                ChildHni.AttributeName = PropInfo.Name Then
                                        AttPresent = True
                                        Exit For
                                    End If
                                Next
                                ' An attribute already written in the markup wins; the resource
                                ' value is added only when no attribute of that name exists, with
                                ' the attribute name compared case-sensitively.
                                If Not AttPresent Then
                                    hni.AddAttribute(PropInfo.Name, OrigText, True)
                                End If
                            End If
                        ElseIf String.IsNullOrEmpty(hni.Text) Then
                            Dim ResName As String = hni.ResourceKey & "." & PropInfo.Name
                            Dim OrigText As String
                            Try
                                OrigText = ResSet.GetString(ResName, True)
                            Catch ex As Exception
                                OrigText = Nothing
                            End Try
                            If OrigText IsNot Nothing Then
                                hni.SetInferredText(OrigText)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' Attributes added above are already child nodes, so this loop visits them as well.
        For Each ChildHni As HtmlStringInfo In hni.ChildNodes
            GetInferredAttributesForAspNodes(ChildHni, ResSet)
        Next
    End Sub

    ''' <summary>
    ''' Records, for each row directly in the given collection, the HTML node's expanded state,
    ''' original text and, for component rows, the form's current language. Rows are keyed by
    ''' ComponentName. Child rows are not visited.
    ''' </summary>
    Private Sub InitHtmlCache(ByVal MLProject As MultiLangProject.ProjectInfoEx, ByVal Nodes As TreeGridNodeCollection, ByVal hsrDataTable As HtmlScanResultsCache.HtmlScanResultsDataTable)
        For Each TgvNd As clsLanguageGridRow In Nodes
            Select Case TgvNd.NodeType
                Case enumNodeType.ntProject
                    'Nothing to cache
                Case Else
                    Dim LanguageIetfTag As String = Nothing
                    ' Only component rows look up their form or control. Other rows store Nothing
                    ' as the language, as do forms without a current language.
                    If TgvNd.NodeType = enumNodeType.ntComponent Then
                        Dim FOC As clsFormOrControl = MLProject.FormsAndControls.FindByInternalName(TgvNd.ComponentName)
                        If FOC IsNot Nothing Then
                            If FOC.CurrentLanguage IsNot Nothing Then
                                LanguageIetfTag = FOC.CurrentLanguage.IetfTag
                            End If
                        End If
                    End If
                    Dim hni As HtmlStringInfo = TryCast(TgvNd.AssociatedObject, HtmlStringInfo)
                    If hni IsNot Nothing Then
                        Dim NodeName As String = TgvNd.ComponentName
                        ' Node names must be unique in the table. On a duplicate the first row is
                        ' kept, and the later one is only logged.
                        If hsrDataTable.FindByNodeName(NodeName) Is Nothing Then
                            hsrDataTable.AddHtmlScanResultsRow(NodeName, TgvNd.IsExpanded, hni.OriginalText, LanguageIetfTag)
                        Else
                            Log("Unexpected duplicate node name for HTML cache {0}", NodeName)
                        End If
                    End If
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Applies the WrapText setting to all three global grids. AutoResizeRows is called after each
    ''' change because wrapping alters the row heights.
    ''' </summary>
    Private Sub EnableDisableWordWrap()

        Dim WrapModeGlobal As DataGridViewTriState
        If AddInSettings.WrapText Then
            WrapModeGlobal = DataGridViewTriState.True
        Else
            WrapModeGlobal = DataGridViewTriState.False
        End If

        tgvControlsGlobal.DefaultCellStyle.WrapMode = WrapModeGlobal
        tgvControlsGlobal.AutoResizeRows()

        tgvSourceGlobal.DefaultCellStyle.WrapMode = WrapModeGlobal
        tgvSourceGlobal.AutoResizeRows()

        tgvResourcesGlobal.DefaultCellStyle.WrapMode = WrapModeGlobal
        tgvResourcesGlobal.AutoResizeRows()
    End Sub


    ''' <summary>
    ''' Shared by the three grids. A change to column 2 in one grid is copied to column 2 of the
    ''' other two, and the width is saved. Changes to any other column are ignored.
    ''' </summary>
    Private Sub tgvControls_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles tgvControls.ColumnWidthChanged, tgvResources.ColumnWidthChanged, tgvSource.ColumnWidthChanged
        Try
            Dim NewWidth As Integer = e.Column.Width
            Dim Changed As Boolean = False
            If tgvControls.Columns(2) Is e.Column Then
                tgvSource.Columns(2).Width = NewWidth
                tgvResources.Columns(2).Width = NewWidth
                Changed = True
            ElseIf tgvSource.Columns(2) Is e.Column Then
                tgvControls.Columns(2).Width = NewWidth
                tgvResources.Columns(2).Width = NewWidth
                Changed = True
            ElseIf tgvResources.Columns(2) Is e.Column Then
                tgvControls.Columns(2).Width = NewWidth
                tgvSource.Columns(2).Width = NewWidth
                Changed = True
            End If
            ' The width is stored as a DWORD named IDColumnWidth under the settings key in the
            ' current user's registry hive, which CreateSubKey creates if it does not exist.
            If Changed Then
                Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey(AddInSettings.RegKeySettings)
                    regKey.SetValue("IDColumnWidth", NewWidth, RegistryValueKind.DWord)
                End Using
            End If
        Catch ex As Exception
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try
    End Sub


#End Region

#End Region

End Class
