' Defines the column that hosts clsDgvBooleanCell and holds the settings those cells read while
' painting: the icons for true and false, and whether the right border is drawn. The icons default
' to the project's check-mark and red-cross resources, and the right border is shown unless
' ShowRightBorder is cleared.
Imports System.ComponentModel

Public Class clsDgvBooleanColumn
    Inherits DataGridViewCheckBoxColumn

    Private mImageFalse As Drawing.Icon
    Private mImageTrue As Drawing.Icon
    Private mShowRightBorder As Boolean

    Public Sub New()
        CellTemplate = New clsDgvBooleanCell()
        mImageFalse = ProjectResources.RedCrossSmall
        mImageTrue = ProjectResources.CheckMarkSmallIcon
        mShowRightBorder = True
    End Sub

    ''' <summary>
    ''' Hidden from the designer's property browser, so the icons are set in code.
    ''' </summary>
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

    Public Property ShowRightBorder As Boolean
        Get
            Return mShowRightBorder
        End Get
        Set(value As Boolean)
            mShowRightBorder = value
        End Set
    End Property

    Public Overrides Function Clone() As Object
        ' Base Clone does not know these fields, so they are copied here to keep custom icons and
        ' the border setting on the copy.
        Dim dgvColumn As clsDgvBooleanColumn = MyBase.Clone

        dgvColumn.mImageFalse = mImageFalse
        dgvColumn.mImageTrue = mImageTrue
        dgvColumn.mShowRightBorder = mShowRightBorder
        Return dgvColumn
    End Function

End Class
