''' <summary>
''' Lets the user make a set of designer-backed forms and controls Localizable or not, and shows
''' progress in a grid while it works. Each SetLocalizable overload builds mItems and records the
''' target state in mNewState. It opens the form modally only when at least one non-ignored item
''' differs from that state. The actual changes run in the first Activated event, one item at a
''' time, with the current row and status text refreshed between items, and then the form closes.
''' The constructor hooks the runtime's LanguageChanged event to re-translate the captions, and
''' Disposed unhooks it.
''' </summary>
Friend Class frmSetLocalizable
    Private mActivated As Boolean = False
    Private mItems As SortableBindingList(Of clsSetLocalizableItem)
    Private mNewState As Boolean

    Public Sub SetLocalizable(ByVal MLProject As MultiLangProject.ProjectInfoEx, ByVal NewState As Boolean)
        Log("In frmSetLocalizable.SetLocalizable(All)")
        mNewState = NewState
        ' Only Windows Forms or WPF projects are handled; for anything else, no list is built and
        ' no dialog appears.
        If (MLProject.WindowsForms OrElse MLProject.WPFProject) AndAlso (Not mNewState OrElse Not MLProject.AlternativeSupport) Then  'Alternative support: only setting NOT localizable allowed
            mItems = New SortableBindingList(Of clsSetLocalizableItem)
            For Each Foc In MLProject.FormsAndControls.WithDesigner
                If Not Foc.UiType.IsWPF Then  'Uses WPF classes/namespaces in EnvDte.CodeClass.getMembers/Children()
                    mItems.Add(New clsSetLocalizableItem(Foc))
                End If
            Next

            Dim Any As Boolean = False
            For Each Item In mItems
                ' An item needs work when its state differs from the target, e.g. IsLocalizable
                ' True Xor mNewState False gives True; ignored items never count.
                If Not Item.IsIgnored AndAlso (Item.IsLocalizable Xor mNewState) Then Any = True : Exit For
            Next
            ' If nothing needs changing, the dialog is never shown, so the work loop in the
            ' Activated handler never runs.
            If Any Then
                dgvComponents.AutoGenerateColumns = False
                dgvComponents.DataSource = mItems
                dgvComponents.Sort(colComponent, System.ComponentModel.ListSortDirection.Ascending)
                ' Modal call; it returns only after the Activated handler has finished and closed
                ' the form.
                ShowDialog(controlToolWindow)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works on the caller's list as given: there is no project-type check and no WPF filter here,
    ''' unlike the project-wide overload.
    ''' </summary>
    Public Sub SetLocalizable(ByVal SelectedFacs As List(Of clsFormOrControl), ByVal NewState As Boolean)
        Log("In frmSetLocalizable.SetLocalizable(SelectedFacs)")
        mNewState = NewState
        mItems = New SortableBindingList(Of clsSetLocalizableItem)
        For Each Foc In SelectedFacs
            mItems.Add(New clsSetLocalizableItem(Foc))
        Next

        Dim Any As Boolean = False
        For Each Item In mItems
            If Not Item.IsIgnored AndAlso (Item.IsLocalizable Xor mNewState) Then Any = True : Exit For
        Next
        If Any Then
            dgvComponents.AutoGenerateColumns = False
            dgvComponents.DataSource = mItems
            dgvComponents.Sort(colComponent, System.ComponentModel.ListSortDirection.Ascending)
            ShowDialog(controlToolWindow)
        End If
    End Sub

    Private Sub frmSetLocalizable_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Activated can fire again whenever the form regains focus; the flag keeps the work from
        ' running more than once.
        If Not mActivated Then
            mActivated = True
            Log("In frmSetLocalizable_Activated()")
            ' Paints the grid before the long-running loop starts.
            Refresh()

            For Each Item In New List(Of clsSetLocalizableItem)(mItems)  'Copy list, Item.IsLocalizable may remove item from mItems because of filter dependencies!
                If Not Item.IsIgnored AndAlso (Item.IsLocalizable Xor mNewState) Then
                    ' Rows may be in sorted order, so the row is found by its bound object rather
                    ' than by index.
                    For Each GridRow As DataGridViewRow In dgvComponents.Rows
                        If Item Is GridRow.DataBoundItem Then
                            dgvComponents.CurrentCell = GridRow.Cells(0)
                            Exit For
                        End If
                    Next

                    Item.InProgress = True
                    Item.StatusText = ml_string(3677, "In progress")
                    ' Lets the grid repaint the status text before the blocking call.
                    Application.DoEvents()

                    ' The grid state is updated only when the change succeeded; a failed item
                    ' keeps its old value.
                    If Item.Foc.SetLocalizableFoc(mNewState) Then
                        Item.IsLocalizable = mNewState
                    End If

                    Item.StatusText = ""
                    Item.InProgress = False
                    Application.DoEvents()
                End If
            Next

            ' Closing here ends the ShowDialog call made in SetLocalizable.
            Me.Close()
        End If
    End Sub

    Protected Overridable Sub ml_UpdateControls()
        colComponent.HeaderText = ml_string(190, "Component")
        colStatus.HeaderText = ml_string(1616, "Status")
        DataGridViewTextBoxColumn1.HeaderText = ml_string(190, "Component")
        DataGridViewTextBoxColumn2.HeaderText = ml_string(1616, "Status")
        lbTitle.Text = ml_string(1617, "Setting Localizable Property for Forms and Controls")
    End Sub

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ml_UpdateControls()

        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Sub frmSetLocalizable_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
