Option Strict Off
Option Explicit On

Partial Public Class PdbSqlCompact
    Inherits Global.System.Data.DataSet
    Implements IProjectInfo
    Implements ITranslationStore

#Region "IProjectInfo"

    Private Async Function IProjectInfo_SetBooleanAttribute(Name As String, NewValue As Boolean) As Task Implements IProjectInfo.SetBooleanAttributeAsync
        Await Me.SaveAttributeAsync(Name, If(NewValue = True, "True", "False"), If(NewValue = True, 1, 0))
    End Function

    Private Async Function IProjectInfo_SetIntegerAttribute(Name As String, NewValue As Integer) As Task Implements IProjectInfo.SetIntegerAttributeAsync
        Await Me.SaveAttributeAsync(Name, NewValue.ToString(), NewValue)
    End Function

    Private Async Function IProjectInfo_SetStringAttribute(Name As String, NewValue As String) As Task Implements IProjectInfo.SetStringAttributeAsync
        Await Me.SaveAttributeAsync(Name, NewValue, 0)
    End Function

    Private Async Function IProjectInfo_RemoveAttribute(Name As String) As Task Implements IProjectInfo.RemoveAttributeAsync
        Await Me.RemoveAttributeAsync(Name)
    End Function

    Private Async Function IProjectInfo_SetIgnoreModuleAsync(ModuleName As String, Ignore As Boolean) As Task Implements IProjectInfo.IgnoreModuleAsync
        Await Me.SaveIgnoreModuleAsync(ModuleName, Ignore)
    End Function

#End Region

#Region "Properties"

    Private Async Function IProjectInfo_SetStringID(ControlProperty As IControlProperty, StringID As Integer) As Task Implements IProjectInfo.SetStringIDAsync
        Await Task.CompletedTask
        Dim int_Prop As PropertyProxy = TryCast(ControlProperty, PropertyProxy)

        If int_Prop IsNot Nothing Then
            Dim int_PropRow As PropertiesRow = int_Prop.PropertyRow

            If StringID = -1 Then
                int_PropRow.SetStringIDNull()
            Else
                int_PropRow.StringID = StringID
            End If
            Me.mAdapterProperties.Update(int_PropRow)
        End If
    End Function

    Private Async Function IProjectInfo_SetSelected(ControlProperty As IControlProperty, Selected As Boolean) As Task Implements IProjectInfo.SetSelectedAsync
        Await Task.CompletedTask
        Dim int_Prop As PropertyProxy = TryCast(ControlProperty, PropertyProxy)

        If int_Prop IsNot Nothing Then
            Dim int_PropRow As PropertiesRow = int_Prop.PropertyRow

            int_PropRow.Selected = Selected
            If Selected = True Then
                int_PropRow.Hidden = False
            End If
            Me.mAdapterProperties.Update(int_PropRow)
        End If
    End Function

    Private Async Function IProjectInfo_SetResourceName(ControlProperty As IControlProperty, ResourceName As String) As Task Implements IProjectInfo.SetResourceNameAsync
        Await Task.CompletedTask
        Dim int_Prop As PropertyProxy = TryCast(ControlProperty, PropertyProxy)

        If int_Prop IsNot Nothing Then
            Dim Prop As PropertiesRow = int_Prop.PropertyRow

            If String.IsNullOrEmpty(ResourceName) Then
                Prop.SetResourceNameNull()
            Else
                Prop.ResourceName = ResourceName
            End If
            Me.mAdapterProperties.Update(Prop)
        End If
    End Function

    Private Async Function IProjectInfo_SetHidden(ControlProperty As IControlProperty, Hidden As Boolean) As Task Implements IProjectInfo.SetHiddenAsync
        Await Task.CompletedTask
        Dim int_Prop As PropertyProxy = TryCast(ControlProperty, PropertyProxy)

        If int_Prop IsNot Nothing Then
            Dim Prop As PropertiesRow = int_Prop.PropertyRow

            Prop.Hidden = Hidden
            If Hidden = True Then
                '   la propriété est masquée => perd le bénéfice de la
                '   sélection et de la stringId
                Prop.Selected = False
                Prop.SetStringIDNull()
            End If
            Me.mAdapterProperties.Update(Prop)
        End If
    End Function

    Private Async Function IProjectInfo_SetName(ControlProperty As IControlProperty, Name As String) As Task Implements IProjectInfo.SetNameAsync
        Dim int_Prop As PropertyProxy = TryCast(ControlProperty, PropertyProxy)
        Dim int_PropRow As PropertiesRow
        Dim int_PropOldTable As PropertiesDataTable

        If int_Prop IsNot Nothing Then
            '   Recherche de la propriété
            int_PropRow = int_Prop.PropertyRow
            '   Construit en passant la table de toutes propriétés accordant les deux valeurs
            int_PropOldTable = Me.mAdapterProperties.GetDataByComponentNameAndPropertyName(int_PropRow.Component, Name)
            '   Si la table est vide, cela veut dire l'inexistence du nouveau nom
            '   Si la table n'est pas vide, la première ligne trouvée reçoit les valeurs
            If int_PropOldTable.Count = 0 Then
                '   Ajouter nouvelle propriété : elle n'existe pas dans le fichier
                int_PropRow = int_PropOldTable.AddPropertiesRow(int_PropRow.Component, Name, int_PropRow.GeneralIDsRow, If(int_PropRow.IsSelectedNull, False, int_PropRow.Selected), If(int_PropRow.IsResourceNameNull, Nothing, int_PropRow.ResourceName), If(int_PropRow.IsHiddenNull, False, int_PropRow.Hidden))
                If int_Prop.PropertyRow.IsSelectedNull Then int_PropRow.SetSelectedNull()
                If int_Prop.PropertyRow.IsResourceNameNull Then int_PropRow.SetResourceNameNull()
                If int_Prop.PropertyRow.IsHiddenNull Then int_PropRow.SetHiddenNull()
                '   Met à jour l'état de détection pour que la proxy ne la traite pas
                int_PropRow.Detected = int_Prop.PropertyRow.Detected
            Else
                int_PropRow = CType(int_PropOldTable.Rows(0), PropertiesRow)
                '   Récupérer les valeurs renseignées
                If int_Prop.PropertyRow.IsSelectedNull = False Then int_PropRow.Selected = int_Prop.PropertyRow.Selected
                If int_Prop.PropertyRow.IsResourceNameNull = False Then int_PropRow.ResourceName = int_Prop.PropertyRow.ResourceName
                If int_Prop.PropertyRow.IsHiddenNull = False Then int_PropRow.Hidden = int_Prop.PropertyRow.Hidden
                If int_Prop.PropertyRow.IsStringIDNull = False Then int_PropRow.StringID = int_Prop.PropertyRow.StringID
                '   Met à jour l'état de détection pour que la proxy ne la traite pas
                int_PropRow.Detected = int_Prop.PropertyRow.Detected
            End If
            '   Enregistre la bonne et nouvelle ligne
            Me.mAdapterProperties.Update(int_PropRow)
            '   Supprimer l'ancienne propriété
            If int_PropRow.Name <> int_Prop.PropertyRow.Name Then
                Await Me.RemoveSinglePropertyAsync(int_Prop.PropertyRow.Component, int_Prop.PropertyRow.Name)
            End If
            '   Avoir la lien sur la nouvelle
            int_PropRow.Proxy = int_Prop
        End If
    End Function

#End Region
End Class
