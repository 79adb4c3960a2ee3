''' <summary>
''' Cell display of error flags  
''' </summary>
Public Class clsDvgFlagIconsColumn
    Inherits DataGridViewImageColumn

    ''' <summary>
    ''' Each bitmap is taken from ProjectResources when the column is created and exposed through
    ''' the read-only properties below. Apart from construction, only Clone writes these fields.
    ''' </summary>
    Private mImageVerbatim As System.Drawing.Bitmap = ProjectResources.Verbatim_image
    Private mImageEscape As System.Drawing.Bitmap = ProjectResources.Escape_image
    Private mImageLineBreak As System.Drawing.Bitmap = ProjectResources.WrapText_Grey
    Private mImageAttribute As System.Drawing.Bitmap = ProjectResources.Attribute_image
    Private mImageDuplicate As System.Drawing.Bitmap = ProjectResources.duplicate4
    Private mImageInconsistentCase As System.Drawing.Bitmap = ProjectResources.duplicate3
    Private mImageInterpolatedString As System.Drawing.Bitmap = ProjectResources.Interpolated_image
    Private mImageConflictHere As System.Drawing.Bitmap = ProjectResources.conflict_here
    Private mImageConflictNotHere As System.Drawing.Bitmap = ProjectResources.conflict_not_here


    Public Sub New()
        ' Every cell of the column is cloned from this clsDvgFlagIconsCell template.
        Me.CellTemplate = New clsDvgFlagIconsCell()
    End Sub

    Public ReadOnly Property ImageVerbatim As System.Drawing.Bitmap
        Get
            Return mImageVerbatim
        End Get
    End Property
    Public ReadOnly Property ImageEscape As System.Drawing.Bitmap
        Get
            Return mImageEscape
        End Get
    End Property
    Public ReadOnly Property ImageLineBreak As System.Drawing.Bitmap
        Get
            Return mImageLineBreak
        End Get
    End Property
    Public ReadOnly Property ImageAttribute As System.Drawing.Bitmap
        Get
            Return mImageAttribute
        End Get
    End Property
    Public ReadOnly Property ImageDuplicate As System.Drawing.Bitmap
        Get
            Return mImageDuplicate
        End Get
    End Property
    Public ReadOnly Property ImageInconsistentCase As System.Drawing.Bitmap
        Get
            Return mImageInconsistentCase
        End Get
    End Property

    Public ReadOnly Property ImageInterpolatedString As System.Drawing.Bitmap
        Get
            Return mImageInterpolatedString
        End Get
    End Property
    Public ReadOnly Property ImageConflictHere As System.Drawing.Bitmap
        Get
            Return mImageConflictHere
        End Get
    End Property
    Public ReadOnly Property ImageConflictNotHere As System.Drawing.Bitmap
        Get
            Return mImageConflictNotHere
        End Get
    End Property

    ''' <summary>
    ''' The distance from the left of the column to the left of the images
    ''' </summary>
    Public ReadOnly Property ImageLeft As Integer
        Get
            ' Offsets count from the cell's left edge: inherited left padding plus a 1-pixel gap,
            ' so a padding of 2 puts the first image at 3.
            Return Me.InheritedStyle.Padding.Left + 1
        End Get
    End Property

    ''' <summary>
    ''' The distance from the left of the column to the right of the first image
    ''' </summary>
    Public ReadOnly Property ImageRight As Integer
        Get
            ' Only the verbatim image's width is used; with ImageLeft 3 and a 16-pixel-wide image
            ' this is 19.
            Return ImageLeft + mImageVerbatim.Size.Width
        End Get
    End Property

    ''' <summary>
    ''' The distance from the top of the column to the top of the image
    ''' </summary>
    Public ReadOnly Property ImageTop As Integer
        Get
            ' The same rule applies vertically: inherited top padding plus 1, so a top padding of
            ' 0 gives 1.
            Return Me.InheritedStyle.Padding.Top + 1
        End Get
    End Property


    ''' <summary>
    ''' Clone a new column (only used for code completion).
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object
        ' Base Clone creates a new column of this type whose fields come from their initialisers.
        ' Each image field is then set to this column's bitmap, so both columns refer to the same
        ' Bitmap objects.
        Dim oColumn As clsDvgFlagIconsColumn = CType(MyBase.Clone(), clsDvgFlagIconsColumn)
        oColumn.mImageVerbatim = Me.mImageVerbatim
        oColumn.mImageEscape = Me.mImageEscape
        oColumn.mImageLineBreak = Me.mImageLineBreak
        oColumn.mImageAttribute = Me.mImageAttribute
        oColumn.mImageDuplicate = Me.mImageDuplicate
        oColumn.mImageInconsistentCase = Me.mImageInconsistentCase
        oColumn.mImageInterpolatedString = Me.mImageInterpolatedString
        oColumn.mImageConflictHere = Me.mImageConflictHere
        oColumn.mImageConflictNotHere = Me.mImageConflictNotHere
        Return oColumn
    End Function
End Class
