''' <summary>
''' Draws a framed marquee. A timer moves a cached text bitmap one pixel left on each tick, and a
''' rounded frame bitmap with a gradient fill is drawn on top of it. Each cached bitmap is rebuilt
''' only by the setters that affect it: text settings rebuild the text image, while frame settings
''' or a resize rebuild the frame image. Painting therefore only copies the two bitmaps. Each
''' rebuild disposes the image it replaces. StartScroller and StopScroller run and halt the timer,
''' and both reset the offset to just past the right edge.
''' </summary>
<System.Drawing.ToolboxBitmapAttribute(GetType(CDBText))> _
Public Class CDBText
    Inherits System.Windows.Forms.UserControl
    Private Lic As System.ComponentModel.License
    Dim _Texts As String = "Not Set"
    Dim _TextsFont As Font = Me.Font
    Dim _TextsColor As Color = Color.FromArgb(180, Color.Black)
    ''' <summary>
    ''' Copied to tmrScroll.Interval. Each tick moves the text one pixel, so a larger value scrolls
    ''' more slowly.
    ''' </summary>
    Dim _ScrollingSpeed As Integer = 41
    Dim _TextTexture As Image
    Dim _FrameBorderColor As Color = Color.FromArgb(180, Color.Black)
    Dim _FrameBorderWidth As Integer = 2
    Dim _FrameBaseColor As Color = Color.FromArgb(180, Color.Black)
    Dim _FrameMidColor As Color = Color.FromArgb(180, Color.Black)
    Dim FGImage As Image
    ''' <summary>
    ''' This initializer runs before the constructor body and after the fields declared above it.
    ''' That is why _Texts, _TextsFont, _TextsColor and _TextTexture must stay declared earlier than
    ''' this line.
    ''' </summary>
    Dim TextImage As Image = CreateTextImage()
    ''' <summary>
    ''' Left edge of the text image in client coordinates. It starts at the right edge and falls as
    ''' the text moves left.
    ''' </summary>
    Dim xPos As Integer = Me.Width
    Dim Scrolling As Boolean = True
    Dim Directionswitch As Boolean = False

    Sub New()
        Call Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        tmrScroll.Interval = _ScrollingSpeed

        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' Set again after InitializeComponent so the text starts at the size the control actually
        ' has.
        xPos = Me.Width
        ' The frame bitmap is sized from Width and Height, so it is built only once
        ' InitializeComponent has run.
        FGImage = CreateForeGroundImage()
    End Sub

    Public Property FrameMidColor() As Color
        Get
            Return _FrameMidColor
        End Get
        Set(ByVal value As Color)
            _FrameMidColor = value
            FGImage = CreateForeGroundImage()
            Invalidate()
        End Set
    End Property

    Public Property FrameBaseColor() As Color
        Get
            Return _FrameBaseColor
        End Get
        Set(ByVal value As Color)
            _FrameBaseColor = value
            FGImage = CreateForeGroundImage()
            Invalidate()
        End Set
    End Property

    Public Property FrameBorderWidth() As Integer
        Get
            Return _FrameBorderWidth
        End Get
        Set(ByVal value As Integer)
            _FrameBorderWidth = value
            FGImage = CreateForeGroundImage()
            Invalidate()
        End Set
    End Property

    Public Property FrameBorderColor() As Color
        Get
            Return _FrameBorderColor
        End Get
        Set(ByVal value As Color)
            _FrameBorderColor = value
            FGImage = CreateForeGroundImage()
            Invalidate()
        End Set
    End Property
    Public Property TextTexture() As Image
        Get
            Return _TextTexture
        End Get
        Set(ByVal value As Image)
            _TextTexture = value
            TextImage = CreateTextImage()
            Invalidate()
        End Set
    End Property
    Public Property ScrollingSpeed() As Integer
        Get
            Return _ScrollingSpeed
        End Get
        Set(ByVal value As Integer)
            ' Neither cached image depends on the speed, so only the timer changes and no repaint
            ' is requested.
            _ScrollingSpeed = value
            tmrScroll.Interval = value
        End Set
    End Property
    Public Property TextsColor() As Color
        Get
            Return _TextsColor
        End Get
        Set(ByVal value As Color)
            _TextsColor = value
            TextImage = CreateTextImage()
            Invalidate()
        End Set
    End Property
    Public Property TextsFont() As Font
        Get
            Return _TextsFont
        End Get
        Set(ByVal value As Font)
            _TextsFont = value
            TextImage = CreateTextImage()
            Invalidate()
        End Set
    End Property
    Public Property Texts() As String
        Get
            Return _Texts
        End Get
        Set(ByVal value As String)
            _Texts = value
            TextImage = CreateTextImage()
            Invalidate()
        End Set
    End Property
    Private Function CreateTextImage() As Image
        ' The image this one replaces is freed first.
        If TextImage IsNot Nothing Then TextImage.Dispose()
        ' This throwaway bitmap only supplies a Graphics for measuring, because the output size
        ' must be known before the real bitmap can be created.
        Dim Dummy As Image = New Bitmap(10, 10)
        Dim GFX As Graphics = Graphics.FromImage(Dummy)
        Dim MySize As SizeF = GFX.MeasureString(_Texts, _TextsFont)
        GFX.Dispose()
        Dummy.Dispose()
        ' Convert.ToInt32 rounds to nearest, e.g. 52.6 gives 53. An empty text measures 0, so
        ' each side is at least 1 pixel.
        Dim Retimg As New Bitmap(Math.Max(1, Convert.ToInt32(MySize.Width)), Math.Max(1, Convert.ToInt32(MySize.Height)))
        Dim GFX2 As Graphics = Graphics.FromImage(Retimg)
        GFX2.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        GFX2.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        If _TextTexture Is Nothing Then
            Dim SB As New SolidBrush(_TextsColor)
            GFX2.DrawString(_Texts, _TextsFont, SB, 0, 0)
            SB.Dispose()
        Else
            ' The texture brush tiles the image across the glyphs in place of a solid colour.
            Dim TB As New TextureBrush(_TextTexture)
            GFX2.DrawString(_Texts, _TextsFont, TB, 0, 0)
            TB.Dispose()
        End If
        GFX2.Save()
        GFX2.Dispose()
        Return Retimg
    End Function
    Private Function CreateForeGroundImage() As Image
        If FGImage IsNot Nothing Then FGImage.Dispose()
        ' After any resize, the Resize handler keeps this bitmap at least 5 by 2 pixels.
        Dim Retimg As New Bitmap(Width, Height)
        Dim GFX As Graphics = Graphics.FromImage(Retimg)
        Dim Path As Drawing2D.GraphicsPath
        ' The box spans from 0 to width minus 2 and height minus 2 inside the bitmap, with corners
        ' of radius 4.
        Path = CreateRoundedBoxPath(0, 0, 4, Me.DisplayRectangle.Width - 2, Me.DisplayRectangle.Height - 2)
        GFX.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' Covers the top half only. TileFlipXY mirrors it below, so the fill runs base, mid, base.
        ' At height 16 the rectangle is 7 pixels high, and it is never less than 1.
        Dim gRect As New Rectangle(0, 0, Me.DisplayRectangle.Width - 2, Math.Max(1, Me.DisplayRectangle.Height \ 2 - 1))
        Dim gBrush As New Drawing2D.LinearGradientBrush(gRect, _FrameBaseColor, _FrameMidColor, Drawing2D.LinearGradientMode.Vertical)
        ' TileFlipXY repeats the half-height gradient mirrored, so one brush covers the full frame
        ' height.
        gBrush.WrapMode = Drawing2D.WrapMode.TileFlipXY
        Dim Border As New Pen(_FrameBorderColor, _FrameBorderWidth)
        GFX.FillPath(gBrush, Path)
        GFX.DrawPath(Border, Path)
        Border.Dispose()
        gBrush.Dispose()
        GFX.Save()
        GFX.Dispose()
        Path.Dispose()
        Return Retimg
    End Function

    Public Sub StartScroller()
        ' Starting 2 pixels past the right edge keeps the text fully out of view on the first
        ' frame.
        xPos = Me.Width + 2
        tmrScroll.Enabled = True
        tmrScroll.Start()
        Scrolling = True
    End Sub
    Public Sub StopScroller()
        tmrScroll.Stop()
        tmrScroll.Enabled = False
        Scrolling = False
        ' The offset goes back past the right edge, so the next repaint shows only the frame.
        xPos = Me.Width + 2
    End Sub
    Private Sub tmrScroll_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrScroll.Tick
        Scroller()
    End Sub

    Public Sub Scroller()
        ' The text wraps only after it has fully left the left edge. For example, with width 216
        ' and a 100 pixel text, it steps from 216 down to -101 and then resets: 318 ticks, about
        ' 13 seconds at 41 ms.
        If xPos < -TextImage.Width Then
            xPos = Width
            Invalidate()
        Else
            xPos -= 1
            Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim ClipRect As RectangleF = Me.ClientRectangle
        ' Narrows the control's area by the border width on each side so the text is not drawn over
        ' the left and right frame edges. A 216 wide control with border 2 leaves 211 pixels from
        ' x = 2.
        Dim R1 As New Rectangle(CType(ClipRect.X + _FrameBorderWidth, Integer), _
                    CType(ClipRect.Y, Integer), _
                    CType(ClipRect.Width - 2 * _FrameBorderWidth - 1, Integer), _
                    CType(ClipRect.Height, Integer))
        Dim MyRegion As Region = New Region(R1)
        e.Graphics.Clip = MyRegion
        ' The text is centred vertically on the frame. For example, a frame 30 high with text 18
        ' high gives y = 6, and taller text gets a negative y, so it is cropped evenly at top and
        ' bottom.
        e.Graphics.DrawImage(TextImage, xPos, (FGImage.Height - TextImage.Height) \ 2)
        ' The clip is widened to the whole control before the frame is drawn on top. The frame
        ' colours' alpha decides how much of the text shows through.
        MyRegion.Dispose()
        MyRegion = New Region(ClipRect)
        e.Graphics.Clip = MyRegion
        e.Graphics.DrawImage(FGImage, 0, 0)
        MyRegion.Dispose()

    End Sub

    ''' <summary>
    ''' Builds the outline clockwise: top edge, top-right arc, right edge, bottom-right arc, bottom
    ''' edge, bottom-left arc, left edge, top-left arc. Each arc sits in a square of side 2 times
    ''' radius. FillPath closes the figure implicitly.
    ''' </summary>
    Private Function CreateRoundedBoxPath(ByVal x0 As Integer, ByVal y0 As Integer, ByVal radius As Integer, ByVal width As Integer, ByVal height As Integer) As Drawing2D.GraphicsPath

        Dim Retpath As New Drawing2D.GraphicsPath
        Retpath.AddLine(x0 + radius, y0, x0 + width - radius, y0)
        Retpath.AddArc(New Rectangle(x0 + width - radius * 2, y0, radius * 2, radius * 2), -90, 90)
        Retpath.AddLine(x0 + width, y0 + radius, _
                        x0 + width, y0 + height - radius)
        Retpath.AddArc(New Rectangle(x0 + width - radius * 2, _
                        y0 + height - radius * 2, radius * 2, radius * 2), 0, 90)
        Retpath.AddLine(x0 + width - radius, y0 + height, x0 + radius, y0 + height)
        Retpath.AddArc(New Rectangle(x0, y0 + height - radius * 2, radius * 2, _
                        radius * 2), 90, 90)
        Retpath.AddLine(x0, y0 + height - radius, x0, y0 + radius)
        Retpath.AddArc(New Rectangle(x0, y0, radius * 2, radius * 2), 180, 90)

        Return Retpath
    End Function

    Private Sub CDBText_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Assigning Width or Height here raises Resize again. The second pass finds the values
        ' already in range.
        If Width < 5 Then Width = 5
        If Height < 2 Then Height = 2
        ' The offset restarts from the new right edge, since the old position may no longer suit
        ' the new width.
        xPos = Me.Width
        FGImage = CreateForeGroundImage()

    End Sub

End Class
