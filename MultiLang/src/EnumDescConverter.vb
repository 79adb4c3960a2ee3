' Converts enum values to and from display text for a `TypeConverter`, preferring a member's
' `DisplayAttribute` name, then its `DescriptionAttribute` text, then the member name itself. The
' culture picks the mode. A null or invariant culture works with plain member names, and any other
' culture works with the attribute text. `_val` is set once in the constructor and supplies the
' enum type to every reflection lookup. `GetStandardValues` offers only the members that carry one
' of the two attributes.
Imports System.Collections
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Public Class EnumDescConverter
    Inherits EnumConverter
    ''' <summary>
    ''' Enum type given to the constructor; the name- and description-based lookups reflect over
    ''' this rather than over a value's runtime type.
    ''' </summary>
    Protected _val As Type

    Public Sub New(ByVal type As Type)
        MyBase.New(type)
        _val = type
    End Sub

    ''' <summary> 
    ''' Get the description for a value. 
    ''' </summary> 
    ''' <param name="value"></param> 
    ''' <returns></returns> 
    Public Function GetEnumDescription_FromValue(ByVal value As [Enum]) As String
        ' A value with no single named member, such as an undefined number or a combined flags
        ' value whose text is "3" or "A, B", has no matching field, so its raw text is returned.
        Dim fieldInfo As FieldInfo = value.GetType().GetField(value.ToString())
        If fieldInfo Is Nothing Then Return value.ToString()
        Return GetEnumDescription_FromFieldInfo(fieldInfo)
    End Function

    Public Function GetEnumDescription_FromName(ByVal name As String) As String
        ' `GetField` matches case-sensitively, so the name must be spelled exactly as the member
        ' is declared.
        Dim fieldInfo As FieldInfo = _val.GetField(name)
        Return GetEnumDescription_FromFieldInfo(fieldInfo)
    End Function

    Private Function GetEnumDescription_FromFieldInfo(fi As FieldInfo) As String
        ' Attributes are read without inheritance, and a `DisplayAttribute` wins over a
        ' `DescriptionAttribute` when a member carries both.
        Dim aliasAttributes() As Object = fi.GetCustomAttributes(GetType(System.ComponentModel.DataAnnotations.
                                                                     DisplayAttribute), False)
        ' 優先使用Alias Attribute 
        If aliasAttributes.Length > 0 Then
            Return (CType(aliasAttributes(0), System.ComponentModel.DataAnnotations.DisplayAttribute)).Name
        End If

        'If alias attribute is not found, then use Description Attribute
        Dim descriptionAttributes() As Object = fi.GetCustomAttributes(GetType(DescriptionAttribute), False)
        If descriptionAttributes.Length > 0 Then
            Return (CType(descriptionAttributes(0), DescriptionAttribute)).Description
        End If

        'if both attribute are not found, return the name
        Return fi.Name
    End Function

    Public Function GetEnumValue_FromDescription(ByVal description As String) As Object
        ' Fields are tried in order, and within each field Display, then Description, then the
        ' name are compared; the first field matching any of them wins. For example, member `Red`
        ' with Display "Rot" and Description "Red colour" is returned for "Rot", "Red colour" or
        ' "Red".
        For Each fieldInfo As FieldInfo In _val.GetFields()
            Dim aliasAttributes()
            aliasAttributes = fieldInfo.GetCustomAttributes(GetType(System.ComponentModel.DataAnnotations.
                                                            DisplayAttribute), False)
            '優先使用Alias Attribute 
            If aliasAttributes.Length > 0 AndAlso
            (CType(aliasAttributes(0), System.ComponentModel.DataAnnotations.DisplayAttribute)).Name = description Then
                ' For a static enum field the argument to `GetValue` is ignored, and the boxed
                ' member value is returned.
                Return fieldInfo.GetValue(fieldInfo.Name)
            End If

            Dim attributes()
            attributes = fieldInfo.GetCustomAttributes(GetType(DescriptionAttribute), False)
            '只有當沒有找到Alias Attribute 才會使用Description Attribute
            If attributes.Length > 0 AndAlso (CType(attributes(0), DescriptionAttribute)).Description = description Then
                Return fieldInfo.GetValue(fieldInfo.Name)
            End If

            If fieldInfo.Name = description Then
                Return fieldInfo.GetValue(fieldInfo.Name)
            End If
        Next
        ' With no match, the result is a boxed `Integer` 0 rather than a value of the enum type.
        Return 0
    End Function

    ''' <summary>
    ''' Exact, case-sensitive name match that ignores attributes, with the same `Integer` 0 result
    ''' when nothing matches.
    ''' </summary>
    Public Function GetEnumValue_FromName(ByVal name As String) As Object
        For Each fieldInfo As FieldInfo In _val.GetFields()
            If fieldInfo.Name = name Then
                Return fieldInfo.GetValue(fieldInfo.Name)
            End If
        Next
        Return 0
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If destinationType Is GetType(String) Then
            ' Null or invariant culture yields the plain `ToString` text (the member name, a
            ' number or a comma list), so round-tripping through `GetEnumValue_FromName` works.
            If culture Is Nothing OrElse culture Is CultureInfo.InvariantCulture Then
                Return value.ToString()
            End If
            If TypeOf value Is String Then
                ' A string value is taken as a member name and mapped to its display text.
                Return GetEnumDescription_FromName(DirectCast(value, String))
            End If
            If TypeOf value Is [Enum] Then
                Return GetEnumDescription_FromValue(DirectCast(value, [Enum]))
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            ' Mirrors `ConvertTo`: the invariant culture parses member names, while other cultures
            ' match display or description text. Non-string input falls through to
            ' `EnumConverter`.
            If culture Is Nothing OrElse culture Is CultureInfo.InvariantCulture Then
                Return GetEnumValue_FromName(DirectCast(value, String))
            Else
                Return GetEnumValue_FromDescription(DirectCast(value, String))
            End If
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        Dim list As ArrayList = New ArrayList()

        For Each fieldInfo As FieldInfo In _val.GetFields()
            Dim aliasAttributes = fieldInfo.GetCustomAttributes(GetType(System.ComponentModel.DataAnnotations.DisplayAttribute), False)
            Dim attributes = fieldInfo.GetCustomAttributes(GetType(DescriptionAttribute), False)

            ' Members carrying neither attribute are left out of the drop-down list; if no member
            ' is annotated, the collection is empty.
            If aliasAttributes.Length > 0 OrElse attributes.Length > 0 Then
                list.Add(fieldInfo.GetValue(fieldInfo.Name))
            End If
        Next

        Return New StandardValuesCollection(list)
    End Function
End Class
