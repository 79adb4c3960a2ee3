' Grid column whose cells are clsDgvFilterCell, holding a filter icon, an unfilter icon and a
' right-border switch that is off by default. ImageLeft and ImageRight give the horizontal span of
' an icon centred in the column, measured from the unfilter icon's width.
Imports System.ComponentModel

Public Class clsDgvFilterColumn
    Inherits DataGridViewColumn

    Private mImageFilter As Drawing.Icon
    Private mImageUnfilter As Drawing.Icon
    Private mShowRightBorder As Boolean

    Public Sub New()
        CellTemplate = New clsDgvFilterCell()
        mImageFilter = ProjectResources.FilterIcon
        mImageUnfilter = ProjectResources.filter_red_cross
        mShowRightBorder = False
    End Sub

    ''' <summary>
    ''' Hidden from the designer's property browser; the default icons come from the project
    ''' resources.
    ''' </summary>
    <Browsable(False)>
    Public Property ImageFilter As Drawing.Icon
        Get
            Return mImageFilter
        End Get
        Set(value As Drawing.Icon)
            mImageFilter = value
        End Set
    End Property

    <Browsable(False)>
    Public Property ImageUnfilter As Drawing.Icon
        Get
            Return mImageUnfilter
        End Get
        Set(value As Drawing.Icon)
            mImageUnfilter = value
        End Set
    End Property

    Public ReadOnly Property ImageWidth() As Integer
        Get
            Return mImageUnfilter.Size.Width
        End Get
    End Property

    ''' <summary>
    ''' Integer division centres the icon; e.g. a 30-pixel column and a 16-pixel icon give 7, and
    ''' ImageRight gives 23.
    ''' </summary>
    Public ReadOnly Property ImageLeft() As Integer
        Get
            Return (Width - mImageUnfilter.Size.Width) \ 2
        End Get
    End Property

    Public ReadOnly Property ImageRight() As Integer
        Get
            Return ImageLeft + mImageUnfilter.Size.Width
        End Get
    End Property

    Public Property ShowRightBorder As Boolean
        Get
            Return mShowRightBorder
        End Get
        Set(value As Boolean)
            mShowRightBorder = value
        End Set
    End Property

    Public Overrides Function Clone() As Object
        ' Copies both icons and the border flag, which the base Clone leaves out.
        Dim result As clsDgvFilterColumn = MyBase.Clone

        result.mImageFilter = mImageFilter
        result.mImageUnfilter = mImageUnfilter
        result.mShowRightBorder = mShowRightBorder
        Return result
    End Function

End Class
