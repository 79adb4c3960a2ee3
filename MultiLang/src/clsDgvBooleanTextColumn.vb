' Column that hosts clsDgvBooleanTextCell, supplying its true and false icons and the horizontal
' layout the cells use. The icon starts 3 pixels past the inherited left padding, and the text
' begins where the icon ends.
Imports System.ComponentModel

Public Class clsDgvBooleanTextColumn
    Inherits DataGridViewTextBoxColumn

    Private mImageFalse As Drawing.Icon
    Private mImageTrue As Drawing.Icon

    Public Sub New()
        CellTemplate = New clsDgvBooleanTextCell()
        mImageFalse = ProjectResources.RedCrossSmall
        mImageTrue = ProjectResources.CheckMarkSmallIcon
    End Sub

    <Browsable(False)>
    Public Property ImageFalse As Drawing.Icon
        Get
            Return mImageFalse
        End Get
        Set(value As Drawing.Icon)
            mImageFalse = value
        End Set
    End Property

    <Browsable(False)>
    Public Property ImageTrue As Drawing.Icon
        Get
            Return mImageTrue
        End Get
        Set(value As Drawing.Icon)
            mImageTrue = value
        End Set
    End Property

    ''' <summary>
    ''' ImageWidth, ImageLeft and ImageRight all measure ImageTrue, so a false icon of a different
    ''' width is laid out with the true icon's width.
    ''' </summary>
    Public ReadOnly Property ImageWidth() As Integer
        Get
            Return mImageTrue.Size.Width
        End Get
    End Property

    Public ReadOnly Property ImageLeft() As Integer
        Get
            Return InheritedStyle.Padding.Left + 3
        End Get
    End Property

    Public ReadOnly Property ImageRight() As Integer
        Get
            Return ImageLeft + mImageTrue.Size.Width
        End Get
    End Property

    Public Overrides Function Clone() As Object
        ' Copies the icons, which the base Clone does not know about.
        Dim result As clsDgvBooleanTextColumn = MyBase.Clone

        result.mImageFalse = mImageFalse
        result.mImageTrue = mImageTrue
        Return result
    End Function


End Class
