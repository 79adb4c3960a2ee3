' Column whose cells are clsDgvCultureInfoCell and which holds the DefaultLanguage those cells
' show, greyed, when they have no culture of their own; Clone carries the default over.
Imports System.Globalization

Public Class clsDgvCultureInfoColumn
    Inherits DataGridViewTextBoxColumn
    Private mDefaultLanguage As CultureInfo = Nothing

    Public Sub New()
        CellTemplate = New clsDgvCultureInfoCell()
    End Sub

    Public Overrides Function Clone() As Object
        Dim result As clsDgvCultureInfoColumn = MyBase.Clone
        result.DefaultLanguage = mDefaultLanguage
        Return result
    End Function

    Public Property DefaultLanguage() As CultureInfo
        Get
            Return mDefaultLanguage
        End Get
        Set(value As CultureInfo)
            mDefaultLanguage = value
        End Set
    End Property

End Class
