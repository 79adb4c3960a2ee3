' Shows a four-page wizard that finds stale data in the project databases of the active projects
' and lets the user repair or delete it. The pages list three kinds of stale data: components
' stored in the database but no longer present, controls named in stored properties but not found
' in the component's trees, and translations whose string IDs are no longer used.
' Wiz_AfterMovePage rebuilds each list whenever its page is entered and binds it to a grid through
' a binding source. The buttons then rename or remove entries, save the project properties and
' drop the handled row. Deleted string IDs are collected in mRemoved, and ShowCleanupDialog clears
' matching references in the global grids after the modal dialog closes.
Imports System.ComponentModel
Imports MultiLangBase
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices

Public Class frmCleanup
    ''' <summary>
    ''' Reset to Cancel on each showing; the Finish and Cancel handlers set it just before hiding
    ''' the form.
    ''' </summary>
    Private Response As DialogResult = DialogResult.Cancel
    ''' <summary>
    ''' Rebuilt each time the components page is entered; a row is removed only after its rename or
    ''' removal has been saved.
    ''' </summary>
    Private MissingComponents As BindingList(Of clsProjectAndComponent)
    ''' <summary>
    ''' Rebuilt each time the controls page is entered; rows are removed the same way as
    ''' MissingComponents.
    ''' </summary>
    Private MissingControls As BindingList(Of clsProjectAndComponent)
    ''' <summary>
    ''' Project whose existing items are currently bound, so moving between rows of the same project
    ''' does not rebind the list; set to Nothing on each rebuild so that the first selection binds.
    ''' </summary>
    Private mSelectedProject As ProjectInfoEx = Nothing
    ''' <summary>
    ''' Filled when the string-ID page is entered, with one entry per translation store.
    ''' btDelete_Click brackets every key in a bulk update and reads each value's project list.
    ''' </summary>
    Private mMapOfUsedIDs As Dictionary(Of ITranslationStore, UsedIDsInStore)
    ''' <summary>
    ''' Stays Nothing until the string-ID page is entered; ShowCleanupDialog touches the global
    ''' grids only when it is not Nothing.
    ''' </summary>
    Private mRemoved As List(Of UnusedID) = Nothing
    ''' <summary>
    ''' Unused translations shown in dgvStrings; each item's Selected flag decides whether
    ''' btDelete_Click deletes it.
    ''' </summary>
    Private mBlTranslations As SortableBindingList(Of clsBooleanAndTranslation)

    Private Enum enumCheckBoxImages As Integer
        cbiChecked = 0
        cbiUnchecked = 1
    End Enum

    Private Enum enumUpDownImages As Integer
        imageUp = 0
        imageDown = 1
    End Enum

    ''' <summary>
    ''' Sets the localized captions once, then subscribes so they are refreshed on every language
    ''' change; frmCleanup_Disposed removes the same handler.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ml_UpdateControls()
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    ''' <summary>
    ''' Unsubscribing here stops the runtime event from calling ml_UpdateControls on a disposed
    ''' form.
    ''' </summary>
    Private Sub frmCleanup_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    ''' <summary>
    ''' Each caption is fetched by a numeric text ID together with an English default; both grids
    ''' reuse IDs 1610 and 190 for their Project and Component headers.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Me.Text = ml_string(1885, "Clean up project database")
        brRemoveControl.Text = ml_string(1891, "Remove references to this control")
        btAll.Text = ml_string(123, "All")
        btComponentRenamed.Text = ml_string(1890, "Component has been renamed to...")
        btControlRenamed.Text = ml_string(1892, "Control has been renamed to...")
        btDelete.Text = ml_string(493, "Delete selected String IDs")
        btInvert.Text = ml_string(125, "Invert")
        btNone.Text = ml_string(124, "None")
        btRemoveComponent.Text = ml_string(1889, "Remove references to this component")
        colComponent.HeaderText = ml_string(190, "Component")
        colControl.HeaderText = ml_string(1893, "Control")
        colProject.HeaderText = ml_string(1610, "Project")
        colStringID.HeaderText = ml_string(1172, "String ID")
        colText.HeaderText = ml_string(984, "Text")
        DataGridViewTextBoxColumn1.HeaderText = ml_string(1610, "Project")
        DataGridViewTextBoxColumn2.HeaderText = ml_string(190, "Component")
        Projects.HeaderText = ml_string(1606, "Projects")
        stepComponents.Subtitle = ml_string(3794, "The following list shows components which are no longer present")
        stepComponents.Title = ml_string(3795, "Missing components")
        stepControls.Subtitle = ml_string(3796, "The following list shows controls which are no longer present")
        stepControls.Title = ml_string(3797, "Missing controls")
        stepInfo.Title = ml_string(3793, "Clean up the project database")
        stepStringIDs.Subtitle = ml_string(3798, "The following list shows String IDs which are no longer used")
        stepStringIDs.Title = ml_string(494, "Unused String IDs")
        Wiz.BackCaption = ml_string(1857, "< Back")
        Wiz.CancelCaption = ml_string(43, "Cancel")
        Wiz.FinishCaption = ml_string(112, "Finish")
        Wiz.HelpCaption = ml_string(44, "Help")
        Wiz.NextCaption = ml_string(1858, "Next >")
        Wiz.PageInformationMask = ml_string(1859, "Page {0} of {1}")
    End Sub

    ''' <summary>
    ''' Shows the wizard modally, owned by controlToolWindow, and then applies any string-ID
    ''' deletions to the rows of the global grids.
    ''' </summary>
    Public Function ShowCleanupDialog() As DialogResult
        Response = DialogResult.Cancel
        Response = Me.ShowDialog(controlToolWindow)
        If mRemoved IsNot Nothing Then
            RemoveReferencesToRemovedIDs(mRemoved)
        End If
        Return DialogResult.OK
    End Function

    ''' <summary>
    ''' Opens the help file at the keyword that HelpProvider1 holds for this form; any failure is
    ''' shown in an error dialog.
    ''' </summary>
    Private Sub Wiz_HelpButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Wiz.HelpButtonClick
        Try
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Empty handler: Cancel is never set, so every page move is allowed.
    ''' </summary>
    Private Sub Wiz_BeforeMovePage(ByVal Direction As WizardBase.GHPWizNavMoveDirection, ByVal WizPageCurrent As WizardBase.WizardStep, _
    ByVal WizPageMoveTo As WizardBase.WizardStep, ByVal PageCurrentNum As Integer, ByRef PageMoveToNum As Integer, _
    ByRef Cancel As Boolean) Handles Wiz.BeforeMovePage
    End Sub


    ''' <summary>
    ''' Each list is recomputed every time its page becomes current, so going Back and then Next
    ''' again discards the earlier list and binding.
    ''' </summary>
    Private Sub Wiz_AfterMovePage(ByVal Direction As WizardBase.GHPWizNavMoveDirection, ByVal WizPageLast As WizardBase.WizardStep, _
    ByVal WizPageCurrent As WizardBase.WizardStep, ByVal PageMoveFromNum As Integer, ByVal PageCurrentNum As Integer) Handles Wiz.AfterMovePage
        Try
            If WizPageCurrent Is stepInfo Then
                ' The intro is HTML assembled from localized fragments; fragments 1915 to 1917
                ' carry their own li tags, so translations of them must keep that markup.
                WebBrowser1.DocumentText = "<div style='font-family: Sans-serif;line-height:1.3em'>" & _
                    ml_string(1914, "The project database may contain information which is out of date:") & "<ul>" & _
                    ml_string(1915, "  <li>References to component which have been removed or renamed</li>") & _
                    ml_string(1916, "  <li>References to controls which have been removed or renamed</li>") & _
                    ml_string(1917, "  <li>String IDs and translations which are no longer used</li>") & _
                    "</ul>" & ml_string(1918, "This wizard shows these items in three steps.<br><br>") & _
                    ml_string(1919, "If a component or a control has been renamed, you can fix it by selecting the new name from a list.") & _
                    "</div>"
            ElseIf WizPageCurrent Is stepComponents Then
                ' A component is missing when the database names it but no current form or control
                ' has that internal name. For example, a database holding Form1 and Form2 in a
                ' project containing Form1 and Form3 lists Form2, with Form1 and Form3 offered as
                ' rename targets.
                MissingComponents = New BindingList(Of clsProjectAndComponent)
                For Each pai In ActiveProjects
                    Dim cn = pai.ProjectInfo.Components
                    ' Internal names of the forms and controls currently in the project; the same
                    ' list is handed to each row as its rename candidates.
                    Dim l As New List(Of String)
                    For Each fc In pai.FormsAndControls
                        l.Add(fc.InternalName)
                    Next
                    For Each nt In cn
                        If Not l.Contains(nt) Then
                            MissingComponents.Add(New clsProjectAndComponent(pai, nt, l))
                        End If
                    Next
                Next
                bsMissingComponents.DataSource = MissingComponents
                ' Cleared so that the first CurrentItemChanged after rebinding sets up the
                ' existing-components list.
                mSelectedProject = Nothing
            ElseIf WizPageCurrent Is stepControls Then
                ' A control is missing when a present component stores properties named
                ' "Control.Property" but no control of that name is found in the component's
                ' controls or resources tree.
                MissingControls = New BindingList(Of clsProjectAndComponent)
                For Each pai In ActiveProjects
                    Dim pb = pai.ProjectInfo
                    Dim l As New List(Of String)
                    For Each fc In pai.FormsAndControls
                        l.Add(fc.InternalName)
                    Next
                    For Each nt In l
                        Dim pch = pb.PropertiesForComponent(nt)
                        ' Components without stored properties cannot reference a missing control,
                        ' so they are skipped.
                        If pch.Count > 0 Then
                            Dim cn As New HashSet(Of String)
                            ' Both trees are searched, and the names from each are merged into cn,
                            ' because a control may appear in either tree.
                            Dim rn = FindComponentInControlsTreeByInternalName(pai, nt)
                            If rn IsNot Nothing Then
                                GetControlNames(rn.Nodes, cn)
                            End If
                            rn = FindComponentInResourcesTreeByInternalName(pai, nt)
                            If rn IsNot Nothing Then
                                GetControlNames(rn.Nodes, cn)
                            End If
                            Dim ln As New HashSet(Of String) 'list of controls for which property has not been cleared
                            ' For example, "btOK.Text" and "btOK.Font" both yield "btOK", and the
                            ' HashSet stores it once. Names with no dot, or with the dot at
                            ' position 0, are ignored because dt must be greater than 0.
                            For Each pp In pch
                                Dim p = pp.Name
                                Dim dt = p.IndexOf("."c)
                                If dt > 0 Then
                                    p = p.Substring(0, dt)
                                    ln.Add(p)
                                End If
                            Next
                            For Each p In ln
                                If Not cn.Contains(p) Then
                                    ' cn goes with the row as the list of existing control names
                                    ' that can be chosen as the rename target.
                                    MissingControls.Add(New clsProjectAndComponent(pai, nt, p, cn))
                                End If
                            Next
                        End If
                    Next
                Next
                bsMissingControls.DataSource = MissingControls
                mSelectedProject = Nothing
            ElseIf WizPageCurrent Is stepStringIDs Then
                mMapOfUsedIDs = New Dictionary(Of ITranslationStore, UsedIDsInStore) 'dictionary of used string IDs
                mRemoved = New List(Of UnusedID)
                mBlTranslations = New SortableBindingList(Of clsBooleanAndTranslation)
                ' Fills mMapOfUsedIDs; each value carries the store, the projects using it and a
                ' Boolean array of used IDs indexed by string ID.
                ArrayOfUsedStringIDs(Nothing, mMapOfUsedIDs)
                For Each usir In mMapOfUsedIDs.Values
                    ' Translations are read in the original language of the first project on the
                    ' store, so each entry needs at least one project.
                    Dim lr = usir.ProjectList(0).OriginalIetfTag
                    Dim usts = usir.TransStore
                    Dim usln = usts.TranslationsForLang(lr, ITranslationStore.SortTranslations.stStringIDAscending)
                    Dim prjs = ""
                    ' Produces a comma-joined list such as "ProjA,ProjB" that is shown for every
                    ' unused translation of this store.
                    For Each pri In usir.ProjectList
                        'build a string including names of all projects using this store
                        If String.IsNullOrEmpty(prjs) Then
                            prjs = pri.ProjectName
                        Else
                            prjs &= "," & pri.ProjectName
                        End If
                    Next
                    For Each t In usln
                        'check whether there are translations with ID which is not used
                        'populate the binding list with unused strings
                        Dim ID = t.ID
                        ' Three cases count as unused: a negative ID, an ID beyond the upper bound
                        ' of UsedIDs, or a False flag. The bounds checks come first so that
                        ' UsedIDs is never indexed out of range. With bounds 0 to 99, ID 150 is
                        ' unused, and ID 42 is unused when UsedIDs(42) is False.
                        If ID < 0 Then
                            mBlTranslations.Add(New clsBooleanAndTranslation(t, usts, prjs))
                            Continue For
                        End If
                        If ID > UBound(usir.UsedIDs) Then
                            mBlTranslations.Add(New clsBooleanAndTranslation(t, usts, prjs))
                            Continue For
                        End If
                        If Not usir.UsedIDs(ID) Then
                            mBlTranslations.Add(New clsBooleanAndTranslation(t, usts, prjs))
                        End If
                    Next
                Next
                ' Keeps only the designer-defined columns, then sorts the rows by string ID in
                ' ascending order.
                dgvStrings.AutoGenerateColumns = False
                dgvStrings.DataSource = mBlTranslations
                dgvStrings.Sort(colStringID, System.ComponentModel.ListSortDirection.Ascending)
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Hiding the modal form ends the ShowDialog call in ShowCleanupDialog while keeping this
    ''' instance and its fields alive.
    ''' </summary>
    Private Sub Wiz_FinishButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Wiz.FinishButtonClick
        Response = DialogResult.OK
        Me.Hide()
    End Sub
    Private Sub Wiz_CancelButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Wiz.CancelButtonClick
        Response = DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Rebinds the existing-components list only when the selected row belongs to a different
    ''' project. Rows from the same project share one name list, so rebinding is not needed within a
    ''' project.
    ''' </summary>
    Private Sub bsProjectAndComponent_CurrentItemChanged(sender As Object, e As EventArgs) Handles bsMissingComponents.CurrentItemChanged
        Dim pac = TryCast(bsMissingComponents.Current, clsProjectAndComponent)
        If pac Is Nothing Then
            mSelectedProject = Nothing
            bsExistingComponents.DataSource = Nothing
            Exit Sub
        End If
        If mSelectedProject IsNot pac.Project Then
            mSelectedProject = pac.Project
            bsExistingComponents.DataSource = pac.ExistingItems
        End If
    End Sub

    ''' <summary>
    ''' Binds the existing control names offered for the selected missing control; an empty
    ''' selection clears the list.
    ''' </summary>
    Private Sub bsMissingControls_CurrentItemChanged(sender As Object, e As EventArgs) Handles bsMissingControls.CurrentItemChanged
        Dim pac = TryCast(bsMissingControls.Current, clsProjectAndComponent)
        If pac Is Nothing Then
            bsExistingControls.DataSource = Nothing
            Exit Sub
        End If
        If mSelectedProject IsNot pac.Project Then
            bsExistingControls.DataSource = pac.ExistingItems
        End If
    End Sub

    ''' <summary>
    ''' Sets every Selected flag, then repaints the grid so its check boxes show the new state.
    ''' </summary>
    Private Sub btAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAll.Click
        Try
            For Each bl In mBlTranslations
                bl.Selected = True
            Next
            dgvStrings.Refresh()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Clears every Selected flag and repaints the grid.
    ''' </summary>
    Private Sub btNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNone.Click
        Try
            For Each bl In mBlTranslations
                bl.Selected = False
            Next
            dgvStrings.Refresh()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Flips each Selected flag, so rows that were checked become unchecked and the other way
    ''' round.
    ''' </summary>
    Private Sub btInvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btInvert.Click
        Try
            For Each bl In mBlTranslations
                bl.Selected = Not bl.Selected
            Next
            dgvStrings.Refresh()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Gathers the translatable rows of the three global tree grids, and resets to -1 each row
    ''' whose node type passes IsNotEnabled and whose ID was deleted from the same store. The stores
    ''' are compared by reference, so with ID 17 deleted from store S, a row in a project on S with
    ''' ID 17 becomes -1, while a row on another store with ID 17 is left unchanged.
    ''' </summary>
    Private Sub RemoveReferencesToRemovedIDs(ByVal lr As List(Of UnusedID))
        Dim ln As New List(Of clsLanguageGridRow)
        GetTranslatableNodes(tgvControlsGlobal.Nodes, ln)
        GetTranslatableNodes(tgvSourceGlobal.Nodes, ln)
        GetTranslatableNodes(tgvResourcesGlobal.Nodes, ln)
        For Each rw In ln
            ' A StringId of -1 marks a row with no string, so such rows are skipped.
            If IsNotEnabled(rw.NodeType) AndAlso rw.StringId <> -1 Then
                Dim ts = rw.MLProject.TranslationStore
                For Each rn In lr
                    If rn.TransStore Is ts Then
                        If rn.StringID = rw.StringId Then
                            rw.StringId = -1
                            ' Redraws the row so that the cleared ID shows immediately.
                            rw.InvalidateRow()
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pairs an ID with its store, because the same numeric ID in two stores refers to different
    ''' strings.
    ''' </summary>
    Private Class UnusedID
        Public TransStore As ITranslationStore
        Public StringID As Integer

        Public Sub New(ByVal ts As ITranslationStore, ByVal id As Integer)
            TransStore = ts
            StringID = id
        End Sub
    End Class

    ''' <summary>
    ''' Needs both a selected missing component and a selected existing name. The row is removed
    ''' only after the rename and the save both complete, so on an exception it stays in the list.
    ''' </summary>
    Private Async Sub btRenamed_Click(sender As Object, e As EventArgs) Handles btComponentRenamed.Click
        Try
            Dim prln = TryCast(bsMissingComponents.Current, clsProjectAndComponent)
            If prln Is Nothing Then
                Await ErrorMessageService.ShowMessageAsync(ml_string(1920, "Nothing seleted in the list of missing components"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            Dim lbl = TryCast(bsExistingComponents.Current, String)
            If String.IsNullOrEmpty(lbl) Then
                Await ErrorMessageService.ShowMessageAsync(ml_string(1921, "Nothing seleted in the list of existing components"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            Dim pri = prln.Project
            Dim pbi = pri.ProjectInfo
            ' Renames the component within the database of the row's own project, then saves that
            ' project's properties.
            Await pri.ProjectInfo.RenameComponentAsync(prln.ComponentName, lbl)
            Await pri.ProjectInfo.SavePropertiesAsync()
            MissingComponents.Remove(prln)
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Removes every stored reference to the selected missing component; no target name is needed.
    ''' </summary>
    Private Async Sub btRemove_Click(sender As Object, e As EventArgs) Handles btRemoveComponent.Click
        Try
            Dim prln = TryCast(bsMissingComponents.Current, clsProjectAndComponent)
            If prln Is Nothing Then
                Await ErrorMessageService.ShowMessageAsync(ml_string(1920, "Nothing seleted in the list of missing components"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            Dim pri = prln.Project
            Dim pbi = pri.ProjectInfo
            Await pri.ProjectInfo.RemoveComponentAsync(prln.ComponentName)
            Await pri.ProjectInfo.SavePropertiesAsync()
            MissingComponents.Remove(prln)
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Renames a control within its component, from the stored control name to the chosen existing
    ''' name, and removes the row only after the save succeeds.
    ''' </summary>
    Private Async Sub btControlRenamed_Click(sender As Object, e As EventArgs) Handles btControlRenamed.Click
        Try
            Dim prln = TryCast(bsMissingControls.Current, clsProjectAndComponent)
            If prln Is Nothing Then
                Await ErrorMessageService.ShowMessageAsync(ml_string(1922, "Nothing seleted in the list of missing controls"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            Dim lbl = TryCast(bsExistingControls.Current, String)
            If String.IsNullOrEmpty(lbl) Then
                Await ErrorMessageService.ShowMessageAsync(ml_string(1923, "Nothing seleted in the list of existing controls"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            Dim pri = prln.Project
            Dim pbi = pri.ProjectInfo
            Await pri.ProjectInfo.RenameControlAsync(prln.ComponentName, prln.ControlName, lbl)
            Await pri.ProjectInfo.SavePropertiesAsync()
            MissingControls.Remove(prln)
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the stored properties of the selected control within its component, then saves and
    ''' drops the row.
    ''' </summary>
    Private Async Sub btRemoveControl_Click(sender As Object, e As EventArgs) Handles brRemoveControl.Click
        Try
            Dim prln = TryCast(bsMissingControls.Current, clsProjectAndComponent)
            If prln Is Nothing Then
                Await ErrorMessageService.ShowMessageAsync(ml_string(1922, "Nothing seleted in the list of missing controls"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            Dim pri = prln.Project
            Dim pbi = pri.ProjectInfo
            Await pri.ProjectInfo.RemovePropertiesAsync(prln.ComponentName, prln.ControlName)
            Await pri.ProjectInfo.SavePropertiesAsync()
            MissingControls.Remove(prln)
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Every store is put into bulk update before any deletion. The inner Try catches failures into
    ''' deleteError, so the matching DecrementBulkUpdateAsync calls always run and keep the counts
    ''' balanced before the error is shown.
    ''' </summary>
    Private Async Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click
        Try
            For Each ts In mMapOfUsedIDs.Keys
                ts.IncrementBulkUpdate()
            Next
            Dim deleteError As Exception = Nothing
            Try
            ' Iterates backwards because RemoveAt shifts the later items. If an exception stops
            ' the loop midway, rows already processed are gone from the list and the rest remain.
            For bln = mBlTranslations.Count - 1 To 0 Step -1
                Dim bl = mBlTranslations(bln)
                If Not bl.Selected Then
                    Continue For
                End If
                Dim sid = bl.ID
                Dim ts = bl.TranslationStore
                ' With cached information enabled, source-scan rows of every project on the store
                ' that point at the ID are cleared and saved. The filter reads, for example,
                ' "StringID = 17".
                If AddInSettings.CacheAdditionalInformation Then
                    ' The key is always present, because each item's store came from the values of
                    ' this map.
                    Dim usr = mMapOfUsedIDs(bl.TranslationStore)
                    For Each pri In usr.ProjectList
                        Dim srd = CType(pri.GetSourceScanResults.Select("StringID = " & sid), SourceScanResultsCache.SourceScanResultsRow())
                        For sri = 0 To srd.Length - 1
                            Dim sr As SourceScanResultsCache.SourceScanResultsRow = srd(sri)
                            sr.SetStringIDNull()
                        Next
                        pri.SaveSourceScanResults()
                    Next
                End If
                ' The ID is recorded in mRemoved even when the store no longer returns it, so the
                ' grid references are still cleared.
                Dim si = ts.GetStringID(sid)
                If si IsNot Nothing Then
                    Await ts.RemoveStringIDAsync(si)
                End If
                mRemoved.Add(New UnusedID(ts, sid))
                mBlTranslations.RemoveAt(bln)
            Next
            dgvStrings.Refresh()
            Catch ex As Exception
                deleteError = ex
            End Try
            For Each ts In mMapOfUsedIDs.Keys
                Await ts.DecrementBulkUpdateAsync()
            Next
            If deleteError IsNot Nothing Then
                ErrorMessageService.ShowErrorDialog(deleteError, "Unhandled error")
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

End Class
