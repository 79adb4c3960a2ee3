''' <summary>
''' Column for clsDgvSunMoonStarsCell that holds the four state bitmaps and the icon's horizontal
''' span. The cell uses this span both to place the icon and to test clicks. Both edges are relative
''' to the cell, and the width comes from the sun bitmap.
''' </summary>
Public Class clsDgvSunMoonStarsColumn
    Inherits DataGridViewColumn

    Private mImageSun As Bitmap
    Private mImageMoon As Bitmap
    Private mImageStars As Bitmap
    Private mImageSolarEclipse As Bitmap

    Public Sub New()
        CellTemplate = New clsDgvSunMoonStarsCell
        mImageSun = My.Resources.sun_16_16
        mImageMoon = My.Resources.moon_16_16
        mImageStars = My.Resources.stars_16_16
        mImageSolarEclipse = My.Resources.solar_eclipse_6
    End Sub

    Public ReadOnly Property ImageSun() As Bitmap
        Get
            Return mImageSun
        End Get
    End Property

    Public ReadOnly Property ImageMoon() As Bitmap
        Get
            Return mImageMoon
        End Get
    End Property

    Public ReadOnly Property ImageStars() As Bitmap
        Get
            Return mImageStars
        End Get
    End Property

    Public ReadOnly Property ImageSolarEclipse() As Bitmap
        Get
            Return mImageSolarEclipse
        End Get
    End Property

    Public ReadOnly Property ImageWidth() As Integer
        Get
            Return mImageSun.Size.Width
        End Get
    End Property

    Public ReadOnly Property ImageLeft() As Integer
        Get
            ' Three pixels inside the inherited left padding; a padding of 2 puts the icon at x 5.
            Return InheritedStyle.Padding.Left + 3
        End Get
    End Property


    Public ReadOnly Property ImageRight() As Integer
        Get
            ' Exclusive right edge: ImageLeft plus the sun width, for example 5 + 16 = 21.
            Return ImageLeft + mImageSun.Size.Width
        End Get
    End Property

    ''' <summary>
    ''' Copies the bitmap references, so the clone shares the same images.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim dgc As clsDgvSunMoonStarsColumn
        dgc = DirectCast(MyBase.Clone(), clsDgvSunMoonStarsColumn)
        dgc.mImageSun = Me.mImageSun
        dgc.mImageMoon = Me.mImageMoon
        dgc.mImageStars = Me.mImageStars
        dgc.mImageSolarEclipse = Me.mImageSolarEclipse
        Return dgc
    End Function
End Class
