Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports MultiLangBase
Imports MultiLangCommon
Imports System.Windows.Forms.VisualStyles.ListViewItemStates
Imports System.Drawing

''' <summary>
''' Class for modeling a data grid view text column
''' </summary>
''' <remarks></remarks>
Public Class clsDgvGdbTextColumn
    Inherits DataGridViewTextBoxColumn
    Private mAlternativeIcon As Icon                    'MultipleBox icon
    Private mLanguageIetfTag As String = ""   'Language Ietf tag
    Private mFont As Font                     'Font
    Private mRow As IGdbLanguagesRow          'Row of the Languages database table

    ''' <summary>
    ''' Internal default constructur
    ''' </summary>
    ''' <param name="Row">Related entry of the Languages database table</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal Row As IGdbLanguagesRow)
        MyBase.New()
        ' Every cell of this column is built from this template, so each one gets the icon
        ' painting and the click handling of clsDgvGdbTextCell.
        CellTemplate = New clsDgvGdbTextCell
        mAlternativeIcon = ProjectResources.AlternativeIcon
        mRow = Row
        HeaderText = Row.LanguageName
        [ReadOnly] = False
        Resizable = DataGridViewTriState.True
        AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
        FillWeight = 100
        MinimumWidth = 75
        ' Clicking the header does not sort by itself; any sorting has to be done from code.
        SortMode = DataGridViewColumnSortMode.Programmatic
        DefaultCellStyle.WrapMode = DataGridViewTriState.True
        mLanguageIetfTag = Row.IetfLanguageTag
        ' With no preferred font or size in the Languages row, Arial at 8 points is used.
        Dim mFontName = If(Row.IsPreferredFontNull, "Arial", Row.PreferredFont)
        Dim mFontSize = If(Row.IsPreferredSizeNull, 8, Row.PreferredSize)
        ' This goes through the Font property, which also sets DefaultCellStyle.Font, so the cells
        ' draw with this font.
        Font = New Font(mFontName, mFontSize)
    End Sub

    'Internal row property
    Friend ReadOnly Property Row As IGdbLanguagesRow
        Get
            Return mRow
        End Get
    End Property

    ''' <summary>
    ''' Language name property (read only)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LanguageName As String
        Get
            Return mRow.LanguageName
        End Get
    End Property

    ''' <summary>
    ''' Language Ietf tag property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LanguageIetfTag As String
        Get
            Return mLanguageIetfTag
        End Get
        Set(value As String)
            ' Cells use this tag to look up their text in the bound clsGdbRow; changing it changes
            ' what the whole column shows.
            mLanguageIetfTag = value
        End Set
    End Property

    ''' <summary>
    ''' Font property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Font As Font
        Get
            Return mFont
        End Get
        Set(value As Font)
            mFont = value
            DefaultCellStyle.Font = mFont
        End Set
    End Property

    ''' <summary>
    ''' Multiple box icon property (read only)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ImageMultiple As Icon
        Get
            Return mAlternativeIcon
        End Get
    End Property

    ''' <summary>
    ''' Multiple box icon width property(read only)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ImageWidth As Integer
        Get
            ' Cells use this width both as extra left padding and as the clickable area for the
            ' alternatives icon.
            Return mAlternativeIcon.Size.Width
        End Get
    End Property

    ''' <summary>
    ''' Add new column to the GDB DataGridView object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object
        ' The base clone does not know these private fields, so they are copied here; row, font
        ' and icon are shared with the original, not duplicated.
        Dim clone_Renamed As clsDgvGdbTextColumn = CType(MyBase.Clone, clsDgvGdbTextColumn)
        clone_Renamed.mLanguageIetfTag = mLanguageIetfTag
        clone_Renamed.mRow = mRow
        clone_Renamed.mFont = mFont
        clone_Renamed.mAlternativeIcon = mAlternativeIcon
        Return clone_Renamed
    End Function
End Class
