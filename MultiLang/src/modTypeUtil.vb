' Reflection helpers that look up public properties and events by name while ignoring case. They
' also decide whether a property carries a LocalizableAttribute whose IsLocalizable is true.
' IsLocalizableEx extends that check up the base-type chain, looking the property up again by name
' on each ancestor until one reports it as localizable.
Imports System.Reflection
Imports System.ComponentModel

Module modTypeUtil
    'Gets a public property info, does not handle namespace style property names (like A.B)
    Friend Function GetPropertyCaseInsensitive(ByVal T As Type, ByVal PropertyName As String) As PropertyInfo
        For Each PI As PropertyInfo In T.GetProperties()
            ' The first member whose name matches wins, so "text" finds "Text"; when two names
            ' differ only in case, the order of GetProperties decides which is returned.
            If String.Compare(PI.Name, PropertyName, True) = 0 Then
                Return PI
            End If
        Next PI
        Return Nothing
    End Function
    'Gets a public event info
    Friend Function GetEventCaseInsensitive(ByVal T As Type, ByVal EventName As String) As EventInfo
        For Each EI As EventInfo In T.GetEvents()
            If String.Compare(EI.Name, EventName, True) = 0 Then
                Return EI
            End If
        Next EI
        Return Nothing
    End Function
    Friend Function IsLocalizable(ByVal pi As PropertyInfo) As Boolean
        Dim bIsLocalizable As Boolean = False
        ' Inherit is False, so only attributes declared directly on this PropertyInfo count; a
        ' null pi or a missing attribute gives False.
        If pi IsNot Nothing AndAlso pi.IsDefined(LocalizableAttributeType, False) Then
            Dim oa As Object() = Nothing
            oa = pi.GetCustomAttributes(LocalizableAttributeType, False)
            If oa.Length > 0 Then
                bIsLocalizable = DirectCast(oa(0), LocalizableAttribute).IsLocalizable
            End If
        End If
        Return bIsLocalizable
    End Function
    Friend Function IsLocalizableEx(ByVal pi As PropertyInfo, ByVal T As Type, ByVal PropertyName As String) As Boolean
        Dim bIsLocalizable As Boolean = False
        bIsLocalizable = IsLocalizable(pi)
        If bIsLocalizable = False Then
            Dim BT As Type
            BT = T.BaseType
            ' Walks ancestors until one reports the property as localizable or the chain ends,
            ' where BaseType of Object is Nothing.
            Do While bIsLocalizable = False AndAlso BT IsNot Nothing
                ' Unlike GetPropertyCaseInsensitive, this lookup matches the name exactly, so an
                ' ancestor property differing only in case is not found.
                pi = BT.GetProperty(PropertyName)
                If pi IsNot Nothing Then
                    bIsLocalizable = IsLocalizable(pi)
                End If
                BT = BT.BaseType
            Loop
        End If
        Return bIsLocalizable
    End Function
End Module
