Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Global.WizardBase

    ''' <summary>
    ''' One page of a <see cref="WizardControl"/>: a header with Title, Subtitle and Icon, an
    ''' optional gradient panel on the left showing BindingImage, and the ContentPanel that holds
    ''' the page's own controls.
    ''' </summary>
    Public Class WizardStep
        Inherits Panel

        ''' <summary>
        ''' Sets the header panel's height and the layout in Header_Paint: the icon is at most 64
        ''' pixels tall (80 - 16), the subtitle box is 40 pixels tall (80 - 40), and the separator
        ''' sits at y 79.
        ''' </summary>
        Private Const HeaderHeight As Integer = 80
        Private Const LeftPanelWidth As Integer = 164

        Private ReadOnly mHeader As New Panel
        Private ReadOnly mLeftPanel As New Panel
        Private ReadOnly mContentPanel As New Panel
        ''' <summary>
        ''' Only exposed read-only. LeftPanel_Paint reads its colours and angle anew on every paint
        ''' of the left panel.
        ''' </summary>
        Private ReadOnly mLeftPair As New ColorPair
        Private mTitle As String = ""
        Private mSubtitle As String = ""
        Private mIcon As Image
        Private mBindingImage As Image

        Public Sub New()
            mHeader.Dock = DockStyle.Top
            mHeader.Height = HeaderHeight
            mHeader.BackColor = Color.White
            mLeftPanel.Dock = DockStyle.Left
            mLeftPanel.Width = LeftPanelWidth
            mContentPanel.Dock = DockStyle.Fill
            AddHandler mHeader.Paint, AddressOf Header_Paint
            AddHandler mLeftPanel.Paint, AddressOf LeftPanel_Paint
            ' Docking runs from the last control to the first: the header takes the top, the left
            ' panel the rest of the left edge, and the content panel fills what remains.
            Controls.Add(mContentPanel)
            Controls.Add(mLeftPanel)
            Controls.Add(mHeader)
        End Sub

        ''' <summary>
        ''' Content visibility makes the designer write out the controls placed on the content
        ''' panel, not a reference to the panel.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property ContentPanel As Panel
            Get
                Return mContentPanel
            End Get
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property LeftPair As ColorPair
            Get
                Return mLeftPair
            End Get
        End Property

        Public Property LeftPanelVisible As Boolean
            Get
                Return mLeftPanel.Visible
            End Get
            Set(value As Boolean)
                ' Hiding the panel lets the content panel, docked Fill, take up its width.
                mLeftPanel.Visible = value
            End Set
        End Property

        Public Property Title As String
            Get
                Return mTitle
            End Get
            Set(value As String)
                mTitle = value
                ' Header_Paint reads the fields when it paints, so invalidating is what makes the
                ' new text appear.
                mHeader.Invalidate()
            End Set
        End Property

        Public Property Subtitle As String
            Get
                Return mSubtitle
            End Get
            Set(value As String)
                mSubtitle = value
                mHeader.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Image drawn at the right of the header.
        ''' </summary>
        Public Property Icon As Image
            Get
                Return mIcon
            End Get
            Set(value As Image)
                mIcon = value
                mHeader.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Image drawn at the bottom of the left panel, over its gradient.
        ''' </summary>
        Public Property BindingImage As Image
            Get
                Return mBindingImage
            End Get
            Set(value As Image)
                mBindingImage = value
                mLeftPanel.Invalidate()
            End Set
        End Property

        Private Sub Header_Paint(sender As Object, e As PaintEventArgs)
            Dim g = e.Graphics
            ' The text area's right limit is 8 pixels from the edge. With an icon, it moves left
            ' of the icon and its 8-pixel margins.
            Dim TextRight = mHeader.Width - 8
            If mIcon IsNot Nothing Then
                ' Only larger icons are scaled down, keeping their aspect. For a 128x96 icon in a
                ' 500-wide header: IconSize is Min(96, 64) = 64, IconWidth is CInt(128 * 64 / 96)
                ' = 85, TextRight is 500 - 16 - 85 = 399, and the icon is drawn at x 407, y (80 -
                ' 64) \ 2 = 8. Max(..., 1) keeps a zero-height image from dividing by zero.
                Dim IconSize = System.Math.Min(mIcon.Height, HeaderHeight - 16)
                Dim IconWidth = CInt(mIcon.Width * IconSize / System.Math.Max(mIcon.Height, 1))
                TextRight = mHeader.Width - 16 - IconWidth
                g.DrawImage(mIcon, New Rectangle(TextRight + 8, (HeaderHeight - IconSize) \ 2, IconWidth, IconSize))
            End If
            Using TitleFont As New Font(Font, FontStyle.Bold)
                ' The width is clamped at 0 for narrow headers, and a title too long to fit ends
                ' in an ellipsis.
                TextRenderer.DrawText(g, mTitle, TitleFont, New Rectangle(16, 12, System.Math.Max(TextRight - 16, 0), TitleFont.Height + 4), Color.Black, TextFormatFlags.EndEllipsis)
            End Using
            ' The subtitle is indented below the title and wraps within the remaining 40 pixels.
            TextRenderer.DrawText(g, mSubtitle, Font, New Rectangle(32, 36, System.Math.Max(TextRight - 32, 0), HeaderHeight - 40), Color.Black, TextFormatFlags.WordBreak Or TextFormatFlags.EndEllipsis)
            g.DrawLine(SystemPens.ControlDark, 0, HeaderHeight - 1, mHeader.Width, HeaderHeight - 1)
        End Sub

        Private Sub LeftPanel_Paint(sender As Object, e As PaintEventArgs)
            Dim Area = mLeftPanel.ClientRectangle
            ' A collapsed panel paints nothing, because LinearGradientBrush can't be built on an
            ' empty rectangle.
            If Area.Width <= 0 OrElse Area.Height <= 0 Then
                Exit Sub
            End If
            Using GradientBrush As New LinearGradientBrush(Area, mLeftPair.BackColor1, mLeftPair.BackColor2, mLeftPair.Gradient)
                e.Graphics.FillRectangle(GradientBrush, Area)
            End Using
            If mBindingImage IsNot Nothing Then
                ' The image keeps its own size. It is centred across the panel and bottom-aligned:
                ' a 100-wide image in the 164-wide panel is drawn at x 32, and a wider image gets
                ' a negative x and is clipped on both sides.
                e.Graphics.DrawImage(mBindingImage, (Area.Width - mBindingImage.Width) \ 2, Area.Height - mBindingImage.Height)
            End If
        End Sub

    End Class

End Namespace
