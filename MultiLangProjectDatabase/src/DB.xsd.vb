' Implements the IProjectInfo setters on the project dataset, either by writing a named attribute
' through SaveAttributeAsync or by editing a PropertiesRow passed in as an IControlProperty. After
' each change it calls InternalWriteXmlIfNotBulkUpdateAsync, so every setter persists the dataset
' unless a bulk update is running. The row setters keep Selected and Hidden mutually exclusive.
Option Strict Off
Option Explicit On

Partial Public Class PdbXml_ProjectInfo
    Inherits Global.System.Data.DataSet
    Implements IProjectInfo

    Private Async Function SetBooleanAttributeAsync(ByVal Name As String, ByVal NewValue As Boolean) As Task Implements IProjectInfo.SetBooleanAttributeAsync
        ' Each attribute is saved in both a text and an integer form; for example, True is stored
        ' as "True" and 1.
        Await SaveAttributeAsync(Name, If(NewValue, "True", "False"), If(NewValue, 1, 0))
    End Function

    Private Async Function SetIntegerAttributeAsync(ByVal Name As String, ByVal NewValue As Integer) As Task Implements IProjectInfo.SetIntegerAttributeAsync
        Await SaveAttributeAsync(Name, NewValue.ToString(), NewValue)
    End Function

    Private Async Function SetStringAttributeAsync(ByVal Name As String, ByVal NewValue As String) As Task Implements IProjectInfo.SetStringAttributeAsync
        ' String attributes have no numeric meaning, so the integer form is always 0.
        Await SaveAttributeAsync(Name, NewValue, 0)
    End Function

    ''' <summary>
    ''' Forget an attribute. INTERNAL AND SLOW
    ''' Use SetBooleanAttribute, SetIntegerAttribute and SetStringAttribute instead.
    ''' </summary>
    Private Async Function RemoveAttributeAsync(ByVal Name As String) As Task Implements IProjectInfo.RemoveAttributeAsync
        Dim attr As GeneralAttributesRow = GeneralAttributes.FindByName(Name)
        ' An unknown name is ignored, and nothing is written because nothing changed.
        If attr IsNot Nothing Then
            attr.Delete()
            Await InternalWriteXmlIfNotBulkUpdateAsync()
        End If
    End Function

    Private Async Function SetStringIDAsync(ByVal ControlProperty As IControlProperty, ByVal StringID As Integer) As Task Implements IProjectInfo.SetStringIDAsync
        ' CType throws if ControlProperty is not a PropertiesRow; Nothing passes through, so only the save
        ' runs.
        Dim r = CType(ControlProperty, PropertiesRow)
        If r IsNot Nothing Then
            ' -1 means "no string", so StringID becomes DBNull instead of storing -1.
            If StringID = -1 Then
                r.SetStringIDNull()
            Else
                r.StringID = StringID
            End If
        End If
        Await InternalWriteXmlIfNotBulkUpdateAsync()
    End Function

    Private Async Function SetSelectedAsync(ByVal ControlProperty As IControlProperty, ByVal Selected As Boolean) As Task Implements IProjectInfo.SetSelectedAsync
        Dim r = CType(ControlProperty, PropertiesRow)
        If r IsNot Nothing Then
            r.Selected = Selected
            ' A selected property must be visible, so selecting clears Hidden; SetHiddenAsync
            ' enforces the reverse.
            If Selected Then
                r.Hidden = False
            End If
        End If
        Await InternalWriteXmlIfNotBulkUpdateAsync()
    End Function

    Private Async Function SetResourceNameAsync(ByVal ControlProperty As IControlProperty, ByVal ResourceName As String) As Task Implements IProjectInfo.SetResourceNameAsync
        Dim r = CType(ControlProperty, PropertiesRow)
        If r IsNot Nothing Then
            ' Both Nothing and "" clear the column to DBNull, so an empty resource name is never
            ' stored.
            If String.IsNullOrEmpty(ResourceName) Then
                r.SetResourceNameNull()
            Else
                r.ResourceName = ResourceName
            End If
        End If
        Await InternalWriteXmlIfNotBulkUpdateAsync()
    End Function

    Private Async Function SetHiddenAsync(ByVal ControlProperty As IControlProperty, ByVal Hidden As Boolean) As Task Implements IProjectInfo.SetHiddenAsync
        Dim r = CType(ControlProperty, PropertiesRow)
        If r IsNot Nothing Then
            r.Hidden = Hidden
            ' Hiding also deselects the property and drops its StringID; unhiding restores neither
            ' value.
            If Hidden Then
                r.Selected = False
                r.SetStringIDNull()
            End If
        End If
        Await InternalWriteXmlIfNotBulkUpdateAsync()
    End Function

    Private Async Function SetNameAsync(ByVal ControlProperty As IControlProperty, ByVal Name As String) As Task Implements IProjectInfo.SetNameAsync
        Dim r = CType(ControlProperty, PropertiesRow)
        If r IsNot Nothing Then
            ' Unlike the other setters, the name is stored as given, with no null or empty
            ' handling.
            r.Name = Name
        End If
        Await InternalWriteXmlIfNotBulkUpdateAsync()
    End Function

End Class
