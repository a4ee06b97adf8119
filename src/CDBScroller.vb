' Renders a credits list from an embedded XML resource onto one tall bitmap, then scrolls that
' bitmap upward inside the control. StartScroll builds the bitmap through LoadCredits, resets the
' offset to the control's bottom edge and starts the timer. Each timer tick moves the offset
' PaintAtY up and invalidates the control, and OnPaint draws the bitmap at that offset. The text
' properties supply the section headings and must be set before StartScroll, because they are read
' only while the bitmap is built.
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.ComponentModel
Imports System.Reflection

<ToolboxBitmap(GetType(CDBScroller))> _
Public Class CDBScroller

    Private Lic As License
    ''' <summary>
    ''' Starts as a 1 by 1 bitmap so that OnPaint, the tick handler and StartScroll's Dispose call
    ''' have an image to work on before the first scroll.
    ''' </summary>
    Private DrawImages As Image = New Bitmap(1, 1)
    ''' <summary>
    ''' Single rather than Integer so that fractional steps such as 0.8 add up across ticks instead
    ''' of being rounded away.
    ''' </summary>
    Private PaintAtY As Single = 0
    ''' <summary>
    ''' Top of the last line drawn into the bitmap; LoadCredits resets and advances it.
    ''' </summary>
    Private currenty As Integer = 0
    Private _CDBXPTeam As String = "CDBurnerXP Team"
    Private _Contributors As String = "Contributers"
    Private _Translators As String = "Translators"
    Private _SpecialThanks As String = "Special Thanks"
    ''' <summary>
    ''' Pixels the image moves up on each timer tick.
    ''' </summary>
    Private _Stepping As Single = 0.8

    Private _UpdateSpeed As Integer = 60

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.SetStyle(ControlStyles.UserPaint, True)
        ' Together with UserPaint and DoubleBuffer, this makes each Invalidate repaint in one
        ' buffered pass, so the moving text does not flicker.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)

    End Sub

    Public Property UpdateSpeed() As Integer
        Get
            Return _UpdateSpeed
        End Get
        Set(ByVal Value As Integer)
            _UpdateSpeed = Value
            ' A Windows Forms timer rejects an interval below 1, so a zero or negative value
            ' throws here after the field has already been changed.
            tmrScroll.Interval = Value
        End Set
    End Property

    Public Property Stepping() As Single
        Get
            Return _Stepping
        End Get
        Set(ByVal Value As Single)
            _Stepping = Value
        End Set
    End Property

    Public Property SpecialThanks() As String
        Get
            Return _SpecialThanks
        End Get
        Set(ByVal Value As String)
            _SpecialThanks = Value
        End Set
    End Property

    Public Property Translators() As String
        Get
            Return _Translators
        End Get
        Set(ByVal Value As String)
            _Translators = Value
        End Set
    End Property

    Public Property Contributors() As String
        Get
            Return _Contributors
        End Get
        Set(ByVal Value As String)
            _Contributors = Value
        End Set
    End Property

    Public Property CDBXPTeam() As String
        Get
            Return _CDBXPTeam
        End Get
        Set(ByVal Value As String)
            _CDBXPTeam = Value
        End Set
    End Property

    Public Sub StartScroll()
        ' Starting at the control's height places the image just below the visible area, so the
        ' credits roll in from the bottom.
        PaintAtY = Me.Height
        DrawImages.Dispose()
        DrawImages = LoadCredits()
        tmrScroll.Start()
    End Sub

    Private Function LoadCredits() As Image
        Dim CreditsText As New System.Text.StringBuilder
        Dim LastElement As String = ""
        ' The bitmap's width follows the control's current width, but its height is fixed at 1300
        ' pixels however many names the XML holds.
        Dim newImage As New Bitmap(Me.Width, 1300)
        Dim g As Graphics = Graphics.FromImage(newImage)
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        Dim M As IO.Stream = Assembly.GetExecutingAssembly.GetManifestResourceStream("CDBurnerXP.Controls.credits.xml")

        Dim xtr As New Xml.XmlTextReader(M)
        ' With no resolver, the reader does not fetch external DTDs or entities referenced by the
        ' resource.
        xtr.XmlResolver = Nothing
        ' An alpha of 240 out of 255 draws the text slightly translucent in the control's fore
        ' colour.
        Dim TextBrush As SolidBrush = New SolidBrush(Color.FromArgb(240, Me.ForeColor))
        Dim s As String = "CDBurnerXP 4"
        Dim Msize As SizeF = g.MeasureString(s, lblHeader.Font)
        CreditsText.AppendLine(s)
        ' Lines are centred by integer division: text 80 pixels wide in a 200-pixel control starts
        ' at (200 - 80) \ 2 = 60.
        g.DrawString(s, lblHeader.Font, TextBrush, CType((Me.Width - Msize.Width), Long) \ 2, 0)
        currenty = Msize.Height
        While xtr.Read
            ' A heading is drawn only when the element name differs from the one before, so
            ' consecutive names of one kind share a heading. Each line's top is the previous
            ' line's top plus that line's own height, and the Single height is rounded into the
            ' Integer y.
            If xtr.Name = "cdbxpteam" Then
                If LastElement <> "cdbxpteam" Then
                    s = Me._CDBXPTeam
                    Msize = g.MeasureString(s, lblSemiHeader.Font)
                    currenty += Msize.Height
                    CreditsText.AppendLine(s)
                    g.DrawString(s, lblSemiHeader.Font, TextBrush, CType((Me.Width - Msize.Width), Long) \ 2, currenty)
                End If
                s = xtr.ReadElementString(xtr.Name)
                Msize = g.MeasureString(s, lblNames.Font)
                currenty += Msize.Height
                CreditsText.AppendLine(s)
                g.DrawString(s, lblNames.Font, TextBrush, CType((Me.Width - Msize.Width), Long) \ 2, currenty)
                LastElement = "cdbxpteam"
            ElseIf xtr.Name = "contributors" Then
                If LastElement <> "contributors" Then
                    s = Me._Contributors
                    Msize = g.MeasureString(s, lblSemiHeader.Font)
                    currenty += Msize.Height
                    CreditsText.AppendLine(s)
                    g.DrawString(s, lblSemiHeader.Font, TextBrush, CType((Me.Width - Msize.Width), Long) \ 2, currenty)
                End If
                s = xtr.ReadElementString(xtr.Name)
                Msize = g.MeasureString(s, lblNames.Font)
                currenty += Msize.Height
                CreditsText.AppendLine(s)
                g.DrawString(s, lblNames.Font, TextBrush, CType((Me.Width - Msize.Width), Long) \ 2, currenty)
                LastElement = "contributors"
            ElseIf xtr.Name = "translation" Then
                If LastElement <> "translation" Then
                    s = Me._Translators
                    Msize = g.MeasureString(s, lblSemiHeader.Font)
                    currenty += Msize.Height
                    CreditsText.AppendLine(s)
                    g.DrawString(s, lblSemiHeader.Font, TextBrush, CType((Me.Width - Msize.Width), Long) \ 2, currenty)
                End If
                s = xtr.ReadElementString(xtr.Name)
                Msize = g.MeasureString(s, lblNames.Font)
                currenty += Msize.Height
                CreditsText.AppendLine(s)
                g.DrawString(s, lblNames.Font, TextBrush, CType((Me.Width - Msize.Width), Long) \ 2, currenty)
                LastElement = "translation"
            ElseIf xtr.Name = "specialthanks" Then
                If LastElement <> "specialthanks" Then
                    s = _SpecialThanks
                    Msize = g.MeasureString(s, lblSemiHeader.Font)
                    currenty += Msize.Height
                    CreditsText.AppendLine(s)
                    g.DrawString(s, lblSemiHeader.Font, TextBrush, CType((Me.Width - Msize.Width), Long) \ 2, currenty)
                End If
                s = xtr.ReadElementString(xtr.Name)
                Msize = g.MeasureString(s, lblNames.Font)
                currenty += Msize.Height
                CreditsText.AppendLine(s)
                g.DrawString(s, lblNames.Font, TextBrush, CType((Me.Width - Msize.Width), Long) \ 2, currenty)
                LastElement = "specialthanks"
            ElseIf xtr.Name = "license" Then
                If LastElement <> xtr.Name Then

                End If
                s = xtr.ReadElementString(xtr.Name)
                ' Turns the literal two-character sequence backslash-n in the text into real line
                ' breaks.
                s = s.Replace("\n", Environment.NewLine)
                ' The current y is the top of the last line drawn, whose height Msize still holds,
                ' so the licence starts below it.
                currenty += Msize.Height
                ' Measuring with the control's width as the limit wraps long text, and the
                ' returned height covers every wrapped line.
                Msize = g.MeasureString(s, lblNames.Font, Me.Width)
                CreditsText.AppendLine(s)
                g.DrawString(s, lblNames.Font, TextBrush, New RectangleF(0, currenty, Me.Width, Msize.Height))
                ' Its rectangle starts at the current y, so y passes its height after drawing.
                currenty += Msize.Height
                LastElement = xtr.Name
            End If
        End While
        xtr.Close()
        M.Close()
        TextBrush.Dispose()
        g.Save()
        g.Dispose()
        ' Holds the same text that was drawn as an image, so screen readers can reach it.
        Me.AccessibleDescription = CreditsText.ToString
        Return newImage
    End Function

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.DrawImage(DrawImages, 0, PaintAtY, DrawImages.Width, DrawImages.Height)
    End Sub

    Private Sub tmrScroll_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrScroll.Tick
        PaintAtY -= Me._Stepping
        ' The image restarts once its bottom edge is 100 pixels above the top. With a 300-pixel
        ' control the reset happens below 300 - 1300 - 100 = -1100, which is 1400 pixels of
        ' travel, or 1750 ticks at a step of 0.8.
        If PaintAtY < (Me.Height - DrawImages.Height - 100) Then
            PaintAtY = Me.Height
        End If
        ' Invalidate only queues a repaint, and OnPaint then draws the image at the new offset.
        Me.Invalidate()
    End Sub

End Class
