Imports MultiLangProject
Imports MultiLangProjectDatabase

''' <summary>
''' Lets the user point an entry at another string ID of its project: lists the project's
''' strings in the original language by ID, with the entry's current ID selected.
''' </summary>
Friend Class frmSelectDifferentString

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ml_UpdateControls()

        ' The event is shared, so the handler is removed again in Disposed.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub

    ''' <summary>
    ''' Shows the strings of MLProject. NewId is the chosen ID after OK, otherwise -1. The
    ''' component, and the name of the entry within it, are shown above the list.
    ''' </summary>
    Public Function SelectDifferentString(MLProject As ProjectInfoEx, Tab As enumTabNumbers, ComponentName As String, ContainingName As String, StringId As Integer, ByRef NewId As Integer) As DialogResult
        NewId = -1
        lblComponent.Text = If(String.IsNullOrEmpty(ContainingName), ComponentName, ComponentName & " - " & ContainingName)

        lvStrings.BeginUpdate()
        For Each Trans As ITranslation In MLProject.TranslationStore.TranslationsForLang(MLProject.OriginalIetfTag, ITranslationStore.SortTranslations.stStringIDAscending)
            Dim Item As New ListViewItem(New String() {Trans.ID.ToString(), Trans.Text}) With {.Tag = Trans.ID}
            lvStrings.Items.Add(Item)
            If Trans.ID = StringId Then Item.Selected = True
        Next
        lvStrings.EndUpdate()
        If lvStrings.SelectedItems.Count > 0 Then lvStrings.SelectedItems(0).EnsureVisible()

        SelectDifferentString = ShowDialog(controlToolWindow)
        If SelectDifferentString = DialogResult.OK AndAlso lvStrings.SelectedItems.Count > 0 Then
            NewId = CInt(lvStrings.SelectedItems(0).Tag)
        End If
    End Function

    Private Sub lvStrings_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvStrings.DoubleClick
        If lvStrings.SelectedItems.Count > 0 Then
            DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Protected Overridable Sub ml_UpdateControls()
        Text = ml_string(189, "Select a different String ID")
        colStringId.Text = ml_string(1172, "String ID")
        colText.Text = ml_string(876, "Original Text")
        btOK.Text = ml_string(40, "OK")
        btCancel.Text = ml_string(43, "Cancel")
    End Sub

    Private Sub frmSelectDifferentString_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
