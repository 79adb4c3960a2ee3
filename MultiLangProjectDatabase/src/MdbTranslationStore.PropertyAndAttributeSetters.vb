' Edits the rows of the Properties table and the project attributes held in this DataSet-backed
' store. The removal methods pick rows with a DataTable filter expression. The per-property
' setters change one row reached through its IControlProperty. The typed attribute setters all
' pass through SaveAttributeAsync with a text and a numeric form of the value. Every method ends
' by awaiting the shared SavePropertiesIfNotBulkUpdateAsync helper. SetSelectedAsync and
' SetHiddenAsync keep a row from being both selected and hidden.
Imports System.Data.SqlServerCe
Imports EnvDTE
Imports MultiLanguageForProject
Imports MultiLangServices
Imports System.Threading.Tasks
Imports MultiLangCommon

Partial Public Class MdbTranslationStore
    Inherits System.Data.DataSet
    Implements ITranslationStore, IProjectInfo
    '------------------------------------------------------------------------------------
    '   MdbTranslationStore.RemoveSinglePropertyAsync
    '
    '   Removes a property for a component. This may be removed when the corresponding
    '   code lines are removed in the Project code.
    '
    '------------------------------------------------------------------------------------
    Private Async Function RemoveSinglePropertyAsync(Component As String, PropertyName As String) As Task Implements IProjectInfo.RemoveSinglePropertyAsync
        Dim sFilter As String

        ' Single quotes are doubled so the values stay valid literals in the Select expression, so
        ' O'Brien becomes 'O''Brien'. A Nothing argument formats as an empty literal and matches
        ' only rows whose value is empty.
        sFilter = String.Format("Component = '{0}' AND Name = '{1}'", Component?.Replace("'", "''"), PropertyName?.Replace("'", "''"))
        ' Select returns an array of rows, so deleting rows inside the loop does not change the
        ' sequence being iterated.
        For Each Rw As PropertiesRow In Properties.Select(sFilter)
            Rw.Delete()
        Next

        Await SavePropertiesIfNotBulkUpdateAsync()
    End Function

    '------------------------------------------------------------------------------------
    '   MdbTranslationStore.RemoveComponentAsync
    '
    '   Removes a component
    '
    '------------------------------------------------------------------------------------
    Private Async Function RemoveComponentAsync(Component As String) As Task Implements IProjectInfo.RemoveComponentAsync
        Dim sFilter As String

        ' The filter uses only the component, so it deletes every property row of that component
        ' whatever its name.
        sFilter = String.Format("Component = '{0}'", Component?.Replace("'", "''"))
        For Each Rw As PropertiesRow In Properties.Select(sFilter)
            Rw.Delete()
        Next
        Await SavePropertiesIfNotBulkUpdateAsync()
    End Function

    '------------------------------------------------------------------------------------
    '   MdbTranslationStore.SetBooleanAttributeAsync, SetIntegerAttributeAsync,SetStringAttributeAsync
    '
    '   Each of these is optimized for a particular type of data
    '
    '------------------------------------------------------------------------------------
    Private Async Function SetBooleanAttributeAsync(Name As String, NewValue As Boolean) As Task Implements IProjectInfo.SetBooleanAttributeAsync


        ' Booleans are stored both as the text "True" or "False" and as the number 1 or 0.
        Await SaveAttributeAsync(Name, If(NewValue, "True", "False"), If(NewValue, 1, 0))
    End Function

    Private Async Function SetIntegerAttributeAsync(Name As String, NewValue As Integer) As Task Implements IProjectInfo.SetIntegerAttributeAsync
        ' The text and the numeric form carry the same integer, so 42 is passed as "42" and 42.
        Await SaveAttributeAsync(Name, NewValue.ToString, NewValue)
    End Function

    Private Async Function SetStringAttributeAsync(Name As String, NewValue As String) As Task Implements IProjectInfo.SetStringAttributeAsync
        ' String attributes carry their value only as text, and the numeric slot is always 0.
        Await SaveAttributeAsync(Name, NewValue, 0)
    End Function

    '------------------------------------------------------------------------------------
    '   MdbTranslationStore.SetStringIDAsync
    '   MdbTranslationStore.SetSelectedAsync
    '
    '   Called to adjust the selected value of a property
    '
    '------------------------------------------------------------------------------------
    Private Async Function SetStringIDAsync(ControlProperty As IControlProperty, StringID As Integer) As Task Implements IProjectInfo.SetStringIDAsync
        Dim prRow As PropertiesRow

        ' The row is taken directly from the passed object, so this relies on ControlProperty
        ' being a PropertiesRow of this store.
        prRow = ControlProperty

        ' When ControlProperty is Nothing no row changes, but the save below still runs.
        If Not prRow Is Nothing Then
            ' -1 means that no string is assigned, and it is stored as a database null rather than
            ' as the number -1.
            If StringID = -1 Then
                prRow.SetStringIDNull()
            Else
                prRow.StringID = StringID
            End If
        End If

        Await SavePropertiesIfNotBulkUpdateAsync()
    End Function

    Private Async Function SetSelectedAsync(ControlProperty As IControlProperty, Selected As Boolean) As Task Implements IProjectInfo.SetSelectedAsync
        Dim prRow As PropertiesRow

        prRow = ControlProperty
        If Not prRow Is Nothing Then
            prRow.Selected = Selected
            ' Selecting a row also unhides it, but deselecting leaves Hidden unchanged.
            If Selected Then prRow.Hidden = False
        End If

        Await SavePropertiesIfNotBulkUpdateAsync()
    End Function

    '------------------------------------------------------------------------------------
    '   MdbTranslationStore.SetResourceNameAsync
    '   MdbTranslationStore.SetHiddenAsync
    '
    '   Called to change these values
    '
    '------------------------------------------------------------------------------------
    Private Async Function SetResourceNameAsync(ControlProperty As IControlProperty, ResourceName As String) As Task Implements IProjectInfo.SetResourceNameAsync
        Dim prRow As PropertiesRow

        prRow = ControlProperty

        If Not prRow Is Nothing Then
            ' Both Nothing and "" clear the resource name to null, so no empty string is ever
            ' written to the column.
            If String.IsNullOrEmpty(ResourceName) Then
                prRow.SetResourceNameNull()
            Else
                prRow.ResourceName = ResourceName
            End If
        End If

        Await SavePropertiesIfNotBulkUpdateAsync()
    End Function

    Private Async Function SetHiddenAsync(ControlProperty As IControlProperty, Hidden As Boolean) As Task Implements IProjectInfo.SetHiddenAsync
        Dim prRow As PropertiesRow

        prRow = ControlProperty

        If Not prRow Is Nothing Then
            prRow.Hidden = Hidden
            ' Hiding a row also deselects it and drops its StringID. Unhiding restores neither
            ' value, so a later call to SetSelectedAsync or SetStringIDAsync is needed.
            If Hidden Then
                prRow.Selected = False
                prRow.SetStringIDNull()
            End If
        End If

        Await SavePropertiesIfNotBulkUpdateAsync()
    End Function
End Class
