' Lets an editor such as a property grid pick a CultureInfo from a drop-down of the cultures
' returned by GetCultures(AllCultures), shown by display name. The comparer orders cultures
' case-insensitively by DisplayName, and the converter uses it to sort its standard-values list.
' The converter turns a culture into its DisplayName and turns text back into a culture by
' matching either DisplayName or Name. Both standard-value flags return True, so an editor offers
' only the listed cultures.
Imports System.ComponentModel
Imports System.Globalization

Public Class CultureDisplayNameComparer
    Implements IComparer(Of CultureInfo)
    ''' <summary>
    ''' Compares by DisplayName alone, so two cultures with the same display text sort as equal;
    ''' CaseInsensitiveComparer.Default applies the current thread culture's casing rules.
    ''' </summary>
    Public Function Compare(ByVal x As CultureInfo, ByVal y As CultureInfo) As Integer Implements System.Collections.Generic.IComparer(Of System.Globalization.CultureInfo).Compare
        Return System.Collections.CaseInsensitiveComparer.Default.Compare(x.DisplayName, y.DisplayName)
    End Function
End Class

Public Class CultureDisplayNameConverter
    Inherits TypeConverter
    Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
        If destinationType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertTo(context, destinationType)
    End Function


    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean

        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        If destinationType Is GetType(String) Then
            Dim ci As CultureInfo = TryCast(value, CultureInfo)
            ' Anything that is not a CultureInfo, including Nothing, becomes this literal text
            ' instead of throwing.
            If ci Is Nothing Then
                Return "Not a CultureInfo"
            Else
                Return ci.DisplayName
            End If
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)

    End Function

    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        Dim s As String = TryCast(value, String)
        If Not (s Is Nothing) Then

            ' Scans cultures in GetCultures order and returns the first whose DisplayName or Name
            ' equals the text, e.g. "fr-FR" matches by Name; unmatched text yields Nothing rather
            ' than an exception.
            For Each ci As CultureInfo In System.Globalization.CultureInfo.GetCultures(CultureTypes.AllCultures)
                If ci.DisplayName = s OrElse ci.Name = s Then
                    Return ci
                End If
            Next
            Return Nothing
        End If
        Return MyBase.ConvertFrom(context, culture, value)

    End Function
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Dim languages As CultureInfo() = CultureInfo.GetCultures(CultureTypes.AllCultures)
        ' Sorting here is what makes the drop-down alphabetical by display name; without it the
        ' list would follow GetCultures order.
        Array.Sort(languages, New CultureDisplayNameComparer)
        Return New TypeConverter.StandardValuesCollection(languages)
    End Function


End Class
