' Renames rows in the Properties table, keyed by component and property name, then saves through
' SavePropertiesIfNotBulkUpdateAsync. SetName edits one row in place, while RenameComponent and
' RenameControl move rows to a new key. A rename that changes only letter case edits the row;
' otherwise a clashing target row is removed, a copy is added under the new key, and the old row
' is removed.
Option Strict Off

Imports EnvDTE

Imports MultiLanguageForVSIP.ComponentModel
Imports MultiLanguage.DB
Imports System.Threading.Tasks
Imports MultiLanguageForVSIP

Partial Public Class MdbTranslationStore
    Inherits Global.System.Data.DataSet
    Implements ITranslationStore
    Implements IProjectInfo

    Async Function SetName(ControlProperty As IControlProperty, Name As String) As Task Implements IProjectInfo.SetNameAsync
        ' A Nothing argument leaves the table unchanged, but the save still runs.
        Dim PropertyRow As PropertiesRow = ControlProperty
        If PropertyRow IsNot Nothing Then
            PropertyRow.Name = Name
        End If
        Await SavePropertiesIfNotBulkUpdateAsync()
    End Function
    Async Function RenameComponent(OldName As String, NewName As String) As Task Implements IProjectInfo.RenameComponentAsync
        ' Single quotes are doubled so a name with an apostrophe still forms a valid filter
        ' literal.
        For Each row As PropertiesRow In CType(Properties.Select($"Component = '{Replace(OldName, "'", "''")}'"), PropertiesRow())
            ' Fields of deleted or detached rows cannot be read normally, so these rows are
            ' skipped.
            If row.RowState = DataRowState.Deleted Or row.RowState = DataRowState.Detached Then Continue For
            Dim p As IControlProperty = row
            ' A case-insensitive match means the key differs only in casing, so the row is renamed
            ' in place instead of copied.
            If String.Equals(OldName, NewName, StringComparison.CurrentCultureIgnoreCase) Then
                row.Component = NewName
                Continue For
            End If
            ' Clearing the target key first stops the new copy from duplicating a row already
            ' stored there.
            Await RemoveSinglePropertyAsync(NewName, p.Name)

            Dim NewRow As PropertiesRow = Properties.NewRow()
            NewRow.Component = NewName
            NewRow.Name = row.Name
            NewRow.Detected = row.Detected
            ' Each nullable column is copied together with its null state, because reading a null
            ' typed column would throw.
            If row.IsHiddenNull Then
                NewRow.SetHiddenNull()
            Else
                NewRow.Hidden = row.Hidden
            End If
            If row.IsResourceNameNull Then
                NewRow.SetResourceNameNull()
            Else
                NewRow.ResourceName = row.ResourceName
            End If
            If row.IsSelectedNull Then
                NewRow.SetSelectedNull()
            Else
                NewRow.Selected = row.Selected
            End If
            If row.IsStringIDNull Then
                NewRow.SetStringIDNull()
            Else
                NewRow.StringID = row.StringID
            End If

            Properties.Rows.Add(NewRow)
            Await RemoveSinglePropertyAsync(OldName, row.Name)
        Next

        Await SavePropertiesIfNotBulkUpdateAsync()
    End Function

    Async Function RenameControl(Component As String, OldName As String, NewName As String) As Task Implements IProjectInfo.RenameControlAsync
        ' The LIKE pattern selects names that start with the old control name followed by a dot.
        For Each row As PropertiesRow In CType(Properties.Select($"Component = '{Replace(Component, "'", "''")}' AND Name LIKE '{Replace(OldName, "'", "''")}.%'"), PropertiesRow())
            Dim OldRowName = row.Name
            Dim index = OldRowName.IndexOf("."c)
            If index <= 0 Then
                Continue For
            End If
            ' The part from the first dot onward is kept, so renaming Button1 to OkButton turns
            ' Button1.Text into OkButton.Text.
            Dim NewRowName = NewName & OldRowName.Substring(index)
            If String.Equals(OldRowName, NewRowName, StringComparison.CurrentCultureIgnoreCase) Then
                row.Name = NewRowName
                Continue For
            End If
            ' The steps run in the same order as in RenameComponent: clear the target, add the
            ' copy, then remove the old row.
            Await RemoveSinglePropertyAsync(Component, NewRowName)

            Dim NewRow As PropertiesRow = Properties.NewRow()
            NewRow.Component = row.Component
            NewRow.Name = NewRowName
            NewRow.Detected = row.Detected
            If row.IsHiddenNull Then
                NewRow.SetHiddenNull()
            Else
                NewRow.Hidden = row.Hidden
            End If
            If row.IsResourceNameNull Then
                NewRow.SetResourceNameNull()
            Else
                NewRow.ResourceName = row.ResourceName
            End If
            If row.IsSelectedNull Then
                NewRow.SetSelectedNull()
            Else
                NewRow.Selected = row.Selected
            End If
            If row.IsStringIDNull Then
                NewRow.SetStringIDNull()
            Else
                NewRow.StringID = row.StringID
            End If

            Properties.Rows.Add(NewRow)
            Await RemoveSinglePropertyAsync(Component, row.Name)
        Next

        Await SavePropertiesIfNotBulkUpdateAsync()
    End Function

End Class
