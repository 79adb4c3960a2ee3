' Handles a value committed in the resources, controls or source tree grid, and picks the work by
' column. Columns 1 and 3 rename a resource, the comment column updates a string's comment, and
' columns 5 and up store translated text for one language. A rename first makes the name unique.
' It then updates the grid node, the project property or translation store entry, and usages in
' source, ASP or XAML code. It also re-keys the resx map or header symbol table and finally stores
' dirty resources. Any exception is captured and reported once, after the outer Try block.
Imports System.Data
Imports System.Data.Common
Imports System.Windows.Forms.DataGridViewAutoSizeColumnsMode
Imports EnvDTE
Imports MultiLangBase
Imports MultiLangCodeParser
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangOnline
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangUI
Imports MultiLangUtil
Imports ResFileUtil
Imports TreeGridViewVirtual
Imports WizardBase


Partial Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Async Sub event handler. Work that fails inside the Try sets ex, and the error is shown
    ''' after End Try, because Visual Basic does not allow Await inside a Catch block.
    ''' </summary>
    Private Async Sub tgv_CellValuePushed(sender As Object, e As DataGridViewCellValueEventArgs) Handles tgvResources.CellValuePushed, tgvControls.CellValuePushed, tgvSource.CellValuePushed
        Dim ex As Exception = Nothing
        Try
            ' Exit Try jumps to the error check at the end, where ex is still Nothing, so the edit
            ' is silently ignored.
            If Not Enabled_UI OrElse mEditCancelled Then Exit Try
            Dim tgv As TreeGridView = Nothing
            Dim c As DataGridViewCell = Nothing
            Dim lrow As clsLanguageGridRow = Nothing
            Dim nd As clsControlsNodeBase = Nothing
            Dim NewEditStatus As String

            Dim pi As ProjectInfoEx = Nothing
            ' A Ref wrapper is used because Async methods cannot take ByRef parameters, and
            ' UpdateLanguageStringAsync must report back whether rows with usages were touched.
            Dim rowsWithUsages As New Ref(Of Boolean)(False)
            Dim dirtyRows As List(Of clsLanguageGridRow) = Nothing
            Dim sComponentName As String = Nothing
            Dim f As clsFile = Nothing
            Dim bNameInFirstFile As Boolean = False
            Dim sHiddenItemName As String = Nothing

            ' CStr of Nothing yields Nothing, which the next lines normalize to an empty string.
            NewEditStatus = CStr(e.Value)
            dirtyRows = New List(Of clsLanguageGridRow)
            If String.IsNullOrEmpty(NewEditStatus) Then
                NewEditStatus = ""
            End If
            ' Lookup failures are swallowed on purpose; lrow then stays Nothing and the next check
            ' exits.
            Try
                tgv = CType(sender, TreeGridView)
                c = tgv.Rows(e.RowIndex).Cells(e.ColumnIndex)
                lrow = CType(tgv.GetNodeForVirtualIndex(e.RowIndex), clsLanguageGridRow)
            Catch ex2 As Exception
            End Try
            ' The null-conditional operator covers a missing row as well as a row without a
            ' project or translation store.
            If lrow?.MLProject Is Nothing OrElse lrow.MLProject.TranslationStore Is Nothing Then Exit Try
            pi = lrow.MLProject
            If pi Is Nothing Then Exit Try
            If e.ColumnIndex = 1 OrElse e.ColumnIndex = 3 Then
                ' AndAlso binds tighter than OrElse. Column 1 is accepted only from
                ' tgvResourcesGlobal, column 3 from any grid, and an empty new name always exits.
                If e.ColumnIndex <> 3 AndAlso tgv IsNot tgvResourcesGlobal OrElse String.IsNullOrEmpty(NewEditStatus) Then Exit Try

                sComponentName = vbNullString
                f = Nothing
                bNameInFirstFile = False
                sHiddenItemName = vbNullString
                ' Column 3 names a resource in the project's named-resources file. Control nodes
                ' use their ResourceName and other rows use FullName as the old name.
                If e.ColumnIndex = 3 Then
                    ' Name of resource
                    nd = TryCast(lrow, clsControlsNodeBase)
                    sComponentName = pi.FileForNamedResources
                    f = Await pi.FormsAndControls.Files.FindByInternalName(sComponentName)
                    bNameInFirstFile = True
                    sHiddenItemName = If(nd IsNot Nothing, nd.ResourceName, lrow.FullName)
                Else
                    ' Name of resource
                    sComponentName = lrow.ComponentName
                    f = lrow.File
                    ' This is a case-insensitive check of whether the row's own component is the
                    ' named-resources file.
                    bNameInFirstFile = sComponentName.EqualsNoCase(pi.FileForNamedResources)
                    sHiddenItemName = lrow.FullName
                End If
                Dim frm As clsFormOrControl = Nothing
                Dim sNamespaceAndClass As String = vbNullString
                Dim dicResourcesWithoutUsage As Dictionary(Of String, ResourceString) = Nothing
                NewEditStatus = ResourceNameUtil.CheckEditedResourceName(NewEditStatus)
                If pi.ManagedCode Then
                    ' In .NET update resx files
                    frm = pi.FormsAndControls.FindByMainFile(f)
                    sNamespaceAndClass = frm.ResourcePrefixInfo.NamespaceAndClass
                    dicResourcesWithoutUsage = pi.GetOrCreateResMapForNamedResources(sNamespaceAndClass)
                    Dim hsetNonStringResources As HashSet(Of String) = pi.GetOrCreateNonStringResSetForNamedResources(sNamespaceAndClass)
                    ' Uniqueness is enforced only when the name changes, ignoring case. The set
                    ' holds property resource names, string resources without usage and non-string
                    ' resources of the same namespace and class.
                    If Not sHiddenItemName.EqualsNoCase(NewEditStatus) Then
                        ' Name changed
                        Dim hs As HashSet(Of String) = pi.ProjectInfo.PropertiesForComponent(sComponentName).Select(Function(prop) prop.ResourceName).ToHashSet

                        ' These are the resource names of properties of controls, if any
                        hs.UnionWith(dicResourcesWithoutUsage.Keys)
                        ' Now I have a HashSet with all resource names used in this .resx file at control level and/or static level
                        hs.UnionWith(hsetNonStringResources)
                        NewEditStatus = ResourceNameUtil.CheckUniqueResourceName(NewEditStatus, hs)
                    End If
                Else
                    ' For native projects, a counter starting at 0 is appended until the symbol is
                    ' unused. For example, if IDS_X and IDS_X0 both exist, the result is IDS_X1.
                    If pi.ResourceHSymbols.ContainsKey(NewEditStatus) Then
                        Dim s As String
                        Dim i As Integer = 0
                        Do
                            s = NewEditStatus & i.ToString
                            i += 1
                        Loop Until Not pi.ResourceHSymbols.ContainsKey(s)
                        NewEditStatus = s
                    End If
                End If
                ' Column 1 edits the clicked row directly. Column 3 renames the matching node in
                ' the resources tree, found by component and old full name in .NET, or by string
                ' ID otherwise.
                If e.ColumnIndex = 1 Then
                    lrow.Name = NewEditStatus
                    lrow.FullName = NewEditStatus
                Else
                    If pi.ManagedCode Then
                        Dim nodeComponent As clsLanguageGridRow = modNewGridsUtil.FindComponentInResourcesTreeByInternalName(pi, sComponentName)
                        If nodeComponent IsNot Nothing Then
                            Dim nodeResource As clsLanguageGridRow = modNewGridsUtil.FindNodeWithFullNameRecursive(nodeComponent.Nodes, sHiddenItemName)
                            If nodeResource IsNot Nothing Then
                                nodeResource.Name = NewEditStatus
                                nodeResource.FullName = NewEditStatus
                            End If
                        End If
                    Else
                        Dim nodeResource As clsLanguageGridRow = modNewGridsUtil.FindResourceNodeForStringID(pi, lrow.StringId)
                        If nodeResource IsNot Nothing Then
                            nodeResource.Name = NewEditStatus
                            nodeResource.FullName = NewEditStatus
                        End If
                    End If
                End If
                If pi.ManagedCode Then
                    Dim proj As IProjectInfo = pi.ProjectInfo
                    ' The property is looked up by its old name, renamed, saved, and only then
                    ' given its new resource name.
                    Dim prop As IControlProperty = proj.FindProperty(sComponentName, sHiddenItemName)
                    Await proj.SetNameAsync(prop, NewEditStatus)
                    Await proj.SavePropertiesAsync
                    Await proj.SetResourceNameAsync(prop, NewEditStatus)
                    proj = Nothing
                Else
                    pi.TranslationStore.SetResourceName(lrow.StringId, NewEditStatus)
                End If
                ' One parser, built from the project's language and hide-comment string, is shared
                ' by the source and ASP updates.
                Dim srcParser As New clsSourceParser(pi.ProgrammingLanguage, pi.MlHideCommentString)
                ' frm is Nothing for native projects, so no resource prefix information is passed
                ' there.
                Await UpdateResourceNameInSourceCodeAsync(pi, sHiddenItemName, NewEditStatus, If(frm IsNot Nothing, frm.ResourcePrefixInfo, Nothing), bNameInFirstFile, srcParser)
                If pi.ManagedCode Then
                    If pi.WebProject Then
                        Await UpdateResourceNameInAspCodeAsync(pi, sHiddenItemName, NewEditStatus, srcParser)
                    Else
                        Await UpdateResourceNameInXamlCode(pi, sHiddenItemName, NewEditStatus)
                    End If
                End If
                If pi.ManagedCode Then
                    ' In .NET we edit also the resx file:
                    ' Remove the old resource
                    Dim resFile As New ResourceFile(sComponentName, sNamespaceAndClass)
                    ' The resx map entry is re-keyed: the old key is dropped and the new name is
                    ' added with the row's original text.
                    If dicResourcesWithoutUsage.ContainsKey(sHiddenItemName) Then
                        dicResourcesWithoutUsage.Remove(sHiddenItemName)
                    End If
                    dicResourcesWithoutUsage.Add(NewEditStatus, New ResourceString(resFile, NewEditStatus, lrow.OriginalText))
                Else
                    ' The header symbol keeps the same string ID under its new name, and the .rc
                    ' data is renamed to match.
                    pi.ResourceHSymbols.Remove(sHiddenItemName)
                    pi.ResourceHSymbols.Add(NewEditStatus, lrow.StringId)
                    Await pi.RcUtil.RenameSymbolAsync(sHiddenItemName, NewEditStatus, lrow.StringId)
                End If
                If frm IsNot Nothing Then
                    frm.DeleteResource(sHiddenItemName)
                End If
                ' Only native projects are flagged dirty here; .NET changes were already saved
                ' through the project properties.
                If Not pi.ManagedCode Then pi.Dirty = True
                Await StoreDirtyResourcesAsync(dirtyRows, pi)
                lrow.InvalidateRow()
            ElseIf e.ColumnIndex = gCommentCol Then
                ' The comment is written only when it differs from both the cell value and the
                ' stored comment, and only for enabled node types.
                If c.Value <> NewEditStatus AndAlso IsEnabled(lrow.NodeType) Then
                    Dim s As IStringID = pi.TranslationStore.GetStringID(lrow.StringId)
                    If s IsNot Nothing AndAlso s.Comment <> NewEditStatus Then
                        Dim commentRows As List(Of clsLanguageGridRow) = Await UpdateCommentAsync(lrow, NewEditStatus)
                        Await StoreDirtyResourcesForDirtyNodesAsync(commentRows)
                        commentRows = Nothing
                    End If
                End If
            ElseIf e.ColumnIndex >= 5 Then
                Dim ctl As clsDgvLanguageTextCell = Nothing
                Dim dc As clsDgvLanguageTextColumn = Nothing
                Try
                    ctl = TryCast(c, clsDgvLanguageTextCell)
                    dc = TryCast(tgv.Columns(e.ColumnIndex), clsDgvLanguageTextColumn)
                Catch ex2_2 As Exception
                End Try
                ' Both the custom cell and the custom column type are required, because the column
                ' supplies the language tag and the cell supplies the pending edit status.
                If dc IsNot Nothing AndAlso ctl IsNot Nothing AndAlso c.Value <> NewEditStatus Then
                    ' New value of a text for a language in a grid
                    ' Store this new value in the translation database and if combined translations exist set the
                    ' dirty flag to store them in the .*rc or VB.dll file.
                    Dim ci As MyCultureInfo = pi.Languages.GetByIetfTag(dc.LanguageIetfTag)
                    ' Escaped text typed into the grid is converted back to raw characters for
                    ' source-code nodes and for all native projects, honoring verbatim strings.
                    If IsSourceCodeInclRazor(lrow.NodeType) OrElse Not pi.ManagedCode Then
                        If pi.ReallyShowEscapeSequences Then
                            NewEditStatus = EscapeUtil.UnEscape(NewEditStatus, pi.ProgrammingLanguage, lrow.IsVerbatim)
                        End If
                    End If
                    Await UpdateLanguageStringAsync(lrow, NewEditStatus, ctl.NewEditStatus, ci, False, enumMultipleUsageBehaviour.MultipleUsageAlwaysForGlobalOrOnline, True, dirtyRows, rowsWithUsages)

                    ' When usages were involved, only the row is repainted. Otherwise the dirty
                    ' rows collected by the update are written out.
                    If rowsWithUsages.Value Then
                        ' Some modifications
                        lrow.InvalidateRow()
                    Else
                        ' Store modifications in resx file
                        Await StoreDirtyResourcesForDirtyNodesAsync(dirtyRows)
                        dirtyRows = Nothing
                    End If
                    ' Commits the cell's pending edit status as its current one.
                    ctl.EditStatus = ctl.NewEditStatus
                End If
            End If
        Catch ex2 As Exception
            ex = ex2
        End Try
        ' The error is reported here rather than in a Catch block, so the Await is allowed.
        If ex IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End If
    End Sub

End Class
