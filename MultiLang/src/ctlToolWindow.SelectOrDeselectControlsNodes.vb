' Turns translation on or off for a batch of language grid rows that belong to one project.
' SelectOrDeselectControlsNodesAsync keeps only rows of that project that are translatable and not
' yet in the requested state. For each such row it updates the property database, creates or
' releases the row's string ID and resource, and marks the affected forms or controls dirty. XAML
' files are handled per component, before the loop for Windows Store apps and after it for other
' managed projects. Properties and scan results are then saved, dirty resources are stored, and
' casing is checked.
Imports System.Collections.Immutable
Imports System.ComponentModel
Imports System.Web
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.TextManager.Interop
Imports MultiLang.BaseUtils
Imports MultiLang.GlobalConstants
Imports MultiLang.LanguageHandlerBase
Imports MultiLang.MLHTMLAgilityExtensions
Imports MultiLang.ModGlobal
Imports MultiLang.XamlParser
Imports MultiLangCodeParser
Imports MultiLangServices
Imports MultiLangUI.clsRTFPacker
Imports MultiLangUtil
Imports TreeGridViewVirtual
Imports EnvDTE
Imports EnvDTE80
Imports EnvDTE100
Imports MultiLang.MetadataUtils
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.CodeAnalysis


Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

    Friend Async Function SelectOrDeselectControlsNodesAsync(MLProject As MultiLangProject.ProjectInfoEx, NewState As Boolean,
                                                             Nodes As List(Of clsLanguageGridRow)) As Task
        ' Both bulk-update counters stay raised until the properties and scan results have been
        ' saved, or until a step fails. They are lowered before the dirty resources are stored.
        MLProject.TranslationStore.IncrementBulkUpdate()
        MLProject.ProjectInfo.IncrementBulkUpdate()

        ' Holds any exception from the try block so that both counters can be lowered first, and
        ' the exception is then rethrown with its original stack trace.
        Dim Failure As System.Runtime.ExceptionServices.ExceptionDispatchInfo = Nothing
        Try

        ' ToHashSet removes duplicate component names, so three selected rows from one form cause
        ' only one XAML pass for that form.
        If MLProject.WindowsStoreApp AndAlso NewState Then
            For Each Cmp As String In (From x As clsLanguageGridRow In Nodes Where x.MLProject Is MLProject Select x.ComponentName).ToHashSet()
                Dim FOC As clsFormOrControl = MLProject.FormsAndControls.FindByInternalName(Cmp)
                If FOC IsNot Nothing AndAlso IsWPF(FOC.UiType) Then
                    Await XamlParser.SelectOrDeselectNodes(NewState, Nodes, FOC)
                End If
            Next
        End If

        Dim ControlNode As clsControlsNodeBase
        Dim XamlNode As clsXamlNode

        For Each LanguageGridRow As clsLanguageGridRow In Nodes
            ' Rows from other projects, rows that are not translatable, and rows whose type
            ' already matches NewState are left untouched.
            If LanguageGridRow.MLProject IsNot MLProject OrElse Not IsTranslatable(LanguageGridRow.NodeType) OrElse IsEnabled(LanguageGridRow.NodeType) = NewState Then
                Continue For
            End If

            ' This stays -1 when selecting a row that gets no string, such as a row with empty
            ' original text or an IDC_STATIC row.
            Dim StringId As Integer = -1

            If NewState Then
                LanguageGridRow.Enabled = True
                LanguageGridRow.IsHidden = False
            Else
                LanguageGridRow.Enabled = False
            End If

            ControlNode = TryCast(LanguageGridRow, clsControlsNodeBase)
            XamlNode = TryCast(LanguageGridRow, clsXamlNode)
            Dim ComponentName As String = LanguageGridRow.ComponentName
            Dim PropertyName As String = LanguageGridRow.FullName
            ' The resource name is wrapped in a Ref because NewNamedResourcePropertyWithString can
            ' change it, and the new value is copied to the XAML node afterwards.
            Dim ResName As New MultiLangCommon.Ref(Of String)(ControlNode.ResourceName)
            Dim FOC As clsFormOrControl = LanguageGridRow.File.ParentFOC

            ' For WPF, an Inlines property is stored as Text, so "lbl.Inlines" becomes "lbl.Text"
            ' in both the property name and the resource name.
            If FOC IsNot Nothing AndAlso
                    IsWPF(FOC.UiType) AndAlso
                    PropertyName.EndsWith(".Inlines") Then
                PropertyName = PropertyName.Replace(".Inlines", ".Text")
                ResName.Value = ResName.Value.Replace(".Inlines", ".Text")
            End If

            Dim Prop As MultiLangProjectDatabase.IControlProperty = Nothing

            ' XAML nodes are not tracked in the property database, so Prop stays Nothing and
            ' SetStringIDAsync is skipped for them further down.
            If XamlNode IsNot Nothing Then
                Prop = Nothing
            Else
                Prop = MLProject.ProjectInfo.FindProperty(ComponentName, PropertyName)

                ' A missing property is added with string ID -1 and the new selection state, while
                ' an existing property only has its selection flag changed.
                If Prop Is Nothing Then
                    Prop = Await MLProject.ProjectInfo.AddPropertyAsync(ComponentName, PropertyName, -1, NewState, ResName.Value, False)
                Else
                    Await MLProject.ProjectInfo.SetSelectedAsync(Prop, NewState)
                End If
            End If

            If NewState Then
                ' In unmanaged projects an IDC_STATIC row only gets a message. By this point the
                ' row is already enabled and its property already selected.
                If Not MLProject.ManagedCode AndAlso ControlNode.SimpleName = "IDC_STATIC" Then
                    Await MultiLangServices.ErrorMessageService.ShowMessageAsync(ml_string(1368, "Not allowed for IDC_STATIC. Assign a different ID"))
                ElseIf MLProject.OriginalLanguageDefined AndAlso LanguageGridRow.OriginalText.Length > 0 Then
                    If MLProject.WindowsStoreApp Then
                        StringId = Await NewPropertyWithStringAwait(MLProject, ComponentName, PropertyName, ResName.Value, LanguageGridRow.OriginalText)
                        LanguageGridRow.StringId = StringId
                        Await MLProject.CommonStuffNamedResourcesAsync(StringId, LanguageGridRow.OriginalText, ResName.Value, False)
                    ElseIf FOC IsNot Nothing AndAlso IsWPF(FOC.UiType) Then
                        StringId = Await NewNamedResourcePropertyWithString(MLProject, ComponentName, PropertyName, LanguageGridRow.OriginalText, ResName)

                        LanguageGridRow.StringId = StringId
                        If XamlNode IsNot Nothing Then
                            With XamlNode
                                SetNamedResource(.NodeType)
                                XamlNode.ResourceName = ResName.Value
                            End With
                        End If
                    Else
                        StringId = Await NewPropertyWithStringAwait(MLProject, ComponentName, PropertyName, ResName.Value, LanguageGridRow.OriginalText)
                        LanguageGridRow.StringId = StringId
                        If FOC IsNot Nothing AndAlso IsWinForms(FOC.UiType) AndAlso AddInSettings.ScanLocalResources Then
                            AddWindowsFormsLocalResource(LanguageGridRow)
                        End If
                    End If
                    ' A newly created string ID is compared against the global database when that
                    ' setting is on.
                    If AddInSettings.GlobalDBAlwaysScan Then
                        Await FindGlobalTextsNewStringIDAsync(LanguageGridRow)
                    End If
                End If
            Else
                ' The old ID is kept before it is cleared, because the dirty marking and unused-ID
                ' cleanup below still need it.
                StringId = LanguageGridRow.StringId
                If XamlNode Is Nothing Then
                    Await MLProject.ProjectInfo.SetStringIDAsync(Prop, -1)
                End If
                LanguageGridRow.StringId = -1

                ' The Store-app named resource is deleted only if no other row still uses it.
                If MLProject.WindowsStoreApp AndAlso MultiLangBase.ExtensionMethodsBase.HasContent(ResName.Value) Then
                    Await RemoveNamedResourceIfUnusedAsync(LanguageGridRow.MLProject, ResName.Value)
                End If
                If MLProject.WindowsForms AndAlso AddInSettings.ScanLocalResources Then
                    Await RemoveWindowsFormsLocalResourceAsync(LanguageGridRow)
                End If
            End If

            ' Marks every language that has a translation for this ID as dirty on the form. For
            ' Infragistics and Telerik controls, it also asks for a resource-name rescan when the
            ' row's name is the control's own resource name.
            If MLProject.ManagedCode AndAlso
                    MLProject.NativeSupport AndAlso
                    FOC IsNot Nothing Then
                For Each Trln As MultiLangProjectDatabase.ITranslation In MLProject.TranslationStore.TranslationsForID(StringId)
                    FOC.SetDirtyLanguage(Trln.IetfTag)
                    If RegExInfragistics.IsMatch(ControlNode.ProgID) Then
                        If LanguageGridRow.FullName = ControlNode.ResourceName Then
                            FOC.RescanResourceNames = True
                        End If
                    End If
                    If ControlNode.ProgID.StartsWith("Telerik.", True, Nothing) Then
                        If LanguageGridRow.FullName = ControlNode.ResourceName Then
                            FOC.RescanResourceNames = True
                        End If
                    End If
                Next
            End If

            ' Deselecting a row with empty original text lets its string ID be removed if nothing
            ' else uses it.
            If NewState = False AndAlso LanguageGridRow.OriginalText.Length = 0 Then
                Await RemoveStringIdIfUnusedAsync(MLProject.TranslationStore, StringId, True)
            End If

            ' Keeps the cached scan entry's node type in step with the row, matched by
            ' ControlsScanID.
            If Not MLProject.WPFProject AndAlso
                    AddInSettings.CacheAdditionalInformation Then
                MLProject.FindByControlsScanID(ControlNode.ControlsScanID).NodeType = LanguageGridRow.NodeType
            End If

            ' Redraws the row so it shows the new state.
            LanguageGridRow.InvalidateRow()
        Next

        ' Managed projects mark each affected component for control-code regeneration when
        ' alternative support or runtime switching is on. Unmanaged projects mark the whole
        ' project dirty.
        If MLProject.ManagedCode Then
            For Each Cmp As String In (From x As clsLanguageGridRow In Nodes Where x.MLProject Is MLProject Select x.ComponentName).ToHashSet()
                Dim FOC As clsFormOrControl = MLProject.FormsAndControls.FindByInternalName(Cmp)
                If FOC Is Nothing Then
                    Continue For
                End If
                If Not MLProject.WindowsStoreApp Then
                    If IsWPF(FOC.UiType) Then
                        Await XamlParser.SelectOrDeselectNodes(NewState, Nodes, FOC)
                    End If
                End If
                If MLProject.AlternativeSupport OrElse MLProject.RuntimeSwitching Then
                    FOC.MlUpdateControlsDirty = True
                End If
            Next
        Else
            MLProject.Dirty = True
        End If

        ' Saving happens inside the try block, so a failed save still lowers the bulk-update
        ' counters.
        Await MLProject.ProjectInfo.SavePropertiesAsync()
        MLProject.SaveControlsScanResults()
        Catch ex As Exception
            Failure = System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex)
        End Try
        ' Both counters are lowered whether the try block succeeded or failed, and only after that
        ' is a captured failure rethrown.
        Await MLProject.TranslationStore.DecrementBulkUpdateAsync()
        Await MLProject.ProjectInfo.DecrementBulkUpdateAsync()
        If Failure IsNot Nothing Then
            Failure.Throw()
        End If

        ' Runs only on success, after the bulk-update counters have been lowered.
        Await StoreDirtyResourcesAsync(Nodes, MLProject)

        MLProject.CheckForInconsistentCase()
    End Function
End Class
