' Grid column for one translation language. It carries the language's name and IETF tag for its
' clsDgvLanguageTextCell cells, plus a font that becomes the column's default cell font.
Option Strict On
Imports MultiLangProjectDatabase
''' <summary>
'''  Translation text grid column
''' </summary>
Public Class clsDgvLanguageTextColumn
    Inherits DataGridViewTextBoxColumn
    Private mLanguageName As String = ""
    Private mLanguageIetfTag As String = ""
    Private mFont As Font
    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        Me.CellTemplate = New clsDgvLanguageTextCell()
    End Sub

    Public Property LanguageName As String
        Get
            Return mLanguageName
        End Get
        Set(ByVal value As String)
            mLanguageName = value
        End Set
    End Property
    Public Property LanguageIetfTag As String
        Get
            Return mLanguageIetfTag
        End Get
        Set(ByVal value As String)
            mLanguageIetfTag = value
        End Set
    End Property

    Public Property Font As Font
        Get
            Return mFont
        End Get
        Set(value As Font)
            mFont = value
            ' Pushing the font into DefaultCellStyle lets every cell in the column inherit it
            ' without needing its own style.
            Me.DefaultCellStyle.Font = mFont
        End Set
    End Property

    ''' <summary>
    ''' Clone a new column (only used for code completion).
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object
        ' Base Clone builds a fresh instance of this type, so the fields are copied by hand; the
        ' clone shares the same Font object.
        Dim oNewColumn As clsDgvLanguageTextColumn = CType(MyBase.Clone(), clsDgvLanguageTextColumn)
        oNewColumn.mLanguageName = Me.mLanguageName
        oNewColumn.mLanguageIetfTag = Me.mLanguageIetfTag
        oNewColumn.mFont = Me.mFont
        Return oNewColumn
    End Function

End Class
