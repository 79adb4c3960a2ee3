Imports System.ComponentModel

''' <summary>
''' Progress bar of the import and export dialogs: a continuous bar in ProgressBarColor from
''' Minimum to Value, with the control's Text (the current file or a status line) drawn centred
''' over it.
''' </summary>
Public Class SmoothProgress
    Inherits UserControl

    ''' <summary>
    ''' The setters keep mMinimum &lt;= mValue &lt;= mMaximum at all times, moving the other bounds
    ''' or the value along instead of rejecting input.
    ''' </summary>
    Private mMinimum As Integer = 0
    Private mMaximum As Integer = 100
    Private mValue As Integer = 0
    Private mProgressBarColor As Color = SystemColors.Highlight

    Public Sub New()
        ' User painting with double buffering and redraw on resize lets OnPaint draw the whole
        ' control itself without flicker.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
    End Sub

    Public Property Minimum As Integer
        Get
            Return mMinimum
        End Get
        Set(value As Integer)
            mMinimum = value
            ' Raising Minimum past Maximum drags Maximum along: with 0..100 and Value 40,
            ' Minimum=150 gives 150..150 and Value 150.
            If mMaximum < mMinimum Then mMaximum = mMinimum
            If mValue < mMinimum Then mValue = mMinimum
            Invalidate()
        End Set
    End Property

    Public Property Maximum As Integer
        Get
            Return mMaximum
        End Get
        Set(value As Integer)
            mMaximum = value
            If mMinimum > mMaximum Then mMinimum = mMaximum
            If mValue > mMaximum Then mValue = mMaximum
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Kept between Minimum and Maximum.
    ''' </summary>
    Public Property Value As Integer
        Get
            Return mValue
        End Get
        Set(value As Integer)
            ' Out-of-range input is clamped, not refused: with 0..100, Value=120 stores 100.
            mValue = Math.Min(Math.Max(value, mMinimum), mMaximum)
            Invalidate()
            ' Update repaints at once, so the bar moves even while the caller's loop keeps the UI
            ' thread busy.
            Update()
        End Set
    End Property

    Public Property ProgressBarColor As Color
        Get
            Return mProgressBarColor
        End Get
        Set(value As Color)
            mProgressBarColor = value
            Invalidate()
        End Set
    End Property

    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            MyBase.Text = value
            Invalidate()
            Update()
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim Inner As Rectangle = ClientRectangle
        ' One pixel is left on each side for the border drawn afterwards.
        Inner.Inflate(-1, -1)
        e.Graphics.Clear(BackColor)
        ' An empty range would divide by zero, so only background, border and text are drawn then.
        If mMaximum > mMinimum AndAlso Inner.Width > 0 Then
            ' Widening to Long avoids overflow: width 198, range 0..100, Value 25 gives 198*25\100
            ' = 49 pixels.
            Dim Filled As Integer = CInt(CLng(Inner.Width) * (mValue - mMinimum) \ (mMaximum - mMinimum))
            Using Brush As New SolidBrush(mProgressBarColor)
                e.Graphics.FillRectangle(Brush, Inner.X, Inner.Y, Filled, Inner.Height)
            End Using
        End If
        ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, Border3DStyle.SunkenOuter)
        If Not String.IsNullOrEmpty(Text) Then
            ' The text stays on one line inside the border and ends in an ellipsis when too long.
            TextRenderer.DrawText(e.Graphics, Text, Font, Inner, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)
        End If
    End Sub

End Class
