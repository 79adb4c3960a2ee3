' Hosts the import-from-another-project dialog and builds its data grid columns in code, because
' the number of translation columns depends on the cultures the view model holds. The constructor
' links the window and the view model both ways and makes the view model the data context.
' Whenever the view model raises RegenerateColumns, the grid is rebuilt from scratch.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

''' <summary>
''' Interaction logic for wndImportFromAnotherProject.xaml
''' </summary>
Partial Public Class wndImportFromAnotherProject
    Inherits Window

    ''' <summary>
    ''' WithEvents lets the Handles clause below subscribe automatically as soon as _vm is assigned.
    ''' </summary>
    Private WithEvents _vm As vmImportFromAnotherProject

    Sub New(ByVal vm As vmImportFromAnotherProject)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _vm = vm
        _vm.win = Me
        DataContext = _vm

    End Sub

    Private Sub _vm_RegenerateColumns() Handles _vm.RegenerateColumns
        Try

            ' Clearing first keeps repeated regenerations from stacking duplicate columns.
            datagrid.Columns.Clear()

            Dim CheckboxColumn = MakeCheckBoxColumn(NameOf(clsImportFromResource.Selected))
            datagrid.Columns.Add(CheckboxColumn)

            Dim ResourceNameColumn As New DataGridTextColumn
            ResourceNameColumn.Header = "Resouce Name"
            ResourceNameColumn.Binding = New Binding(NameOf(clsImportFromResource.ResourceName))
            ' All the star-width text columns share the leftover width equally.
            ResourceNameColumn.Width = New DataGridLength(1, DataGridLengthUnitType.Star)
            datagrid.Columns.Add(ResourceNameColumn)

            Dim OriginalEnglishTextColumn As New DataGridTextColumn
            OriginalEnglishTextColumn.Header = "Original Text"
            OriginalEnglishTextColumn.Binding = New Binding(NameOf(clsImportFromResource.OriginalText))
            OriginalEnglishTextColumn.Width = New DataGridLength(1, DataGridLengthUnitType.Star)
            datagrid.Columns.Add(OriginalEnglishTextColumn)

            For Each culture In _vm.Cultures
                ' Each culture adds a checkbox column and a text column bound through the
                ' Translations indexer; for example, a culture named fr-FR gives the path
                ' Translations[fr-FR].Selected.
                Dim CellTemplate = MakeCheckBoxColumn($"Translations[{culture.Name}].{NameOf(clsImportFromTranslation.Selected)}")
                datagrid.Columns.Add(CellTemplate)

                Dim trans As New DataGridTextColumn
                trans.Header = culture.DisplayName
                trans.Binding = New Binding($"Translations[{culture.Name}].{NameOf(clsImportFromTranslation.ImportedTranslation)}")
                trans.Width = New DataGridLength(1, DataGridLengthUnitType.Star)
                datagrid.Columns.Add(trans)
            Next

        Catch ex As Exception
            ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Function MakeCheckBoxColumn(ByVal BindingSource As String) As DataGridTemplateColumn

        Dim CheckBoxFactory As New FrameworkElementFactory(GetType(CheckBox))
        Dim CheckboxBinding As New Binding(BindingSource)
        CheckboxBinding.Mode = BindingMode.TwoWay
        ' PropertyChanged pushes each tick to the source at once, instead of waiting for the row
        ' edit to be committed.
        CheckboxBinding.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
        CheckBoxFactory.SetValue(Primitives.ToggleButton.IsCheckedProperty, CheckboxBinding)
        Dim templ As New DataTemplate
        templ.VisualTree = CheckBoxFactory
        Return New DataGridTemplateColumn() With {.CellTemplate = templ}

    End Function

End Class
