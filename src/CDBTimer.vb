' Shows a time as an LED-style image with a label above it, and switches between elapsed and
' remaining time on each click. Every setter that affects the display calls RefreshTimer.
' RefreshTimer formats the time as minutes and seconds, asks LED for a new image and invalidates.
' OnPaint only draws that cached image and the label. Colour and digit-size setters first replace
' LED with a new LEDImage built from all five current values, because those values are passed only
' through its constructor.
<System.Drawing.ToolboxBitmapAttribute(GetType(CDBTimer))> _
Partial Public Class CDBTimer
    Inherits System.Windows.Forms.UserControl
    Dim LED As LEDImage
    Dim CurrentImage As Image
    Dim _CurrentTimeInMilliSeconds As Long = 0
    Dim _OuterColor As Color = Color.FromArgb(180, Color.LimeGreen)
    Dim _InnerColor As Color = Color.FromArgb(180, Color.LimeGreen)
    Dim _DigitWidth As Integer = 14
    Dim _DigitHeight As Integer = 20
    Dim _NotActiveColor As Color = Color.FromArgb(120, Color.Black)
    Dim _CurrentTimeInSeconds As Integer = 0
    Dim _ElapsedText As String = "Elapsed"
    Dim _ElapsedTextColor As Color = Color.FromArgb(180, Color.LimeGreen)
    Dim _ElapsedRemainingFont As Font = Me.Font
    Dim _RemainingTextColor As Color = Color.FromArgb(180, Color.LimeGreen)
    Dim _RemainingText As String = "Remaining"
    Dim _TotalTimeInSeconds As Integer = 40
    ''' <summary>
    ''' True shows the elapsed time and label, false the remaining ones. Clicks toggle it.
    ''' </summary>
    Dim ShowElapsed As Boolean = True
    Dim Lic As System.ComponentModel.License

    Public Sub New()
        Call Me.InitializeComponent()
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        LED = New LEDImage(_InnerColor, _OuterColor, _NotActiveColor, _DigitWidth, _DigitHeight)
        ' This image is shown until a setter first calls RefreshTimer.
        CurrentImage = LED.CreateLEDDisplay("0:00")

    End Sub

    Public Property CurrentTimeInMilliSeconds() As Long
        Get
            Return _CurrentTimeInMilliSeconds
        End Get
        Set(ByVal value As Long)
            _CurrentTimeInMilliSeconds = value
            ' RefreshTimer builds the display from the seconds fields, so this value does not
            ' appear in the image.
            RefreshTimer()
        End Set
    End Property
    Private Sub RefreshTimer()

        ' TimeSpan is a structure, so tsp starts at zero. When the current time has reached the
        ' total, remaining mode keeps that zero and shows 00:00.
        Dim tsp As TimeSpan
        If ShowElapsed Then
            tsp = TimeSpan.FromSeconds(_CurrentTimeInSeconds)
        Else
            If _TotalTimeInSeconds > CurrentTimeInSeconds Then
                tsp = TimeSpan.FromSeconds(_TotalTimeInSeconds - CurrentTimeInSeconds)
            End If
        End If
        ' Hours are folded into the minutes. For example, 3725 seconds is 1 h 2 min 5 s and shows
        ' 62:05. In remaining mode with a total of 40 and a current value of 15, it shows 00:25.
        CurrentImage = LED.CreateLEDDisplay(String.Format("{0}:{1}",(tsp.Hours * 60 + tsp.Minutes).ToString("00"), tsp.Seconds.ToString("00")))

        Invalidate()
    End Sub

    Public Property ElapsedRemainingFont() As Font
        Get
            Return _ElapsedRemainingFont
        End Get
        Set(ByVal value As Font)
            _ElapsedRemainingFont = value
            ' Text, font and label colour only affect what OnPaint draws. These setters call
            ' RefreshTimer for its Invalidate, so the label is redrawn.
            RefreshTimer()
        End Set
    End Property
    Public Property RemainingTextColor() As Color
        Get
            Return _RemainingTextColor
        End Get
        Set(ByVal value As Color)
            _RemainingTextColor = value
            RefreshTimer()
        End Set
    End Property
    Public Property ElapsedTextColor() As Color
        Get
            Return _ElapsedTextColor
        End Get
        Set(ByVal value As Color)
            _ElapsedTextColor = value
            RefreshTimer()
        End Set
    End Property
    Public Property RemainingText() As String
        Get
            Return _RemainingText
        End Get
        Set(ByVal value As String)
            _RemainingText = value
            RefreshTimer()
        End Set
    End Property
    Public Property ElapsedText() As String
        Get
            Return _ElapsedText
        End Get
        Set(ByVal value As String)
            _ElapsedText = value
            RefreshTimer()
        End Set
    End Property
    Public Property DigitHeight() As Integer
        Get
            Return _DigitHeight
        End Get
        Set(ByVal value As Integer)
            _DigitHeight = value
            LED = New LEDImage(_InnerColor, _OuterColor, _NotActiveColor, _DigitWidth, _DigitHeight)
            RefreshTimer()
        End Set
    End Property
    Public Property DigitWidth() As Integer
        Get
            Return _DigitWidth
        End Get
        Set(ByVal value As Integer)
            _DigitWidth = value
            LED = New LEDImage(_InnerColor, _OuterColor, _NotActiveColor, _DigitWidth, _DigitHeight)
            RefreshTimer()
        End Set
    End Property
    Public Property TotalTimeInSeconds() As Integer
        Get
            Return _TotalTimeInSeconds
        End Get
        Set(ByVal value As Integer)
            _TotalTimeInSeconds = value
            RefreshTimer()
        End Set
    End Property
    Public Property CurrentTimeInSeconds() As Integer
        Get
            Return _CurrentTimeInSeconds
        End Get
        Set(ByVal value As Integer)
            ' An unchanged value returns early, so a caller that sets the same second repeatedly
            ' does not rebuild the image each time.
            If _CurrentTimeInSeconds <> value Then
                _CurrentTimeInSeconds = value
                RefreshTimer()
            End If
        End Set
    End Property
    Public Property NotActiveColor() As Color
        Get
            Return _NotActiveColor
        End Get
        Set(ByVal value As Color)
            _NotActiveColor = value
            LED = New LEDImage(_InnerColor, _OuterColor, _NotActiveColor, _DigitWidth, _DigitHeight)
            RefreshTimer()
        End Set
    End Property
    Public Property InnerColor() As Color
        Get
            Return _InnerColor
        End Get
        Set(ByVal value As Color)
            _InnerColor = value
            LED = New LEDImage(_InnerColor, _OuterColor, _NotActiveColor, _DigitWidth, _DigitHeight)
            RefreshTimer()
        End Set
    End Property
    Public Property OuterColor() As Color
        Get
            Return _OuterColor
        End Get
        Set(ByVal value As Color)
            _OuterColor = value
            LED = New LEDImage(_InnerColor, _OuterColor, _NotActiveColor, _DigitWidth, _DigitHeight)
            RefreshTimer()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        If CurrentImage Is Nothing Then Exit Sub
        ' The digits sit below the height measured for the elapsed text in both modes, so they do
        ' not move when the label switches.
        Dim tsz As SizeF = e.Graphics.MeasureString(_ElapsedText, _ElapsedRemainingFont)
        e.Graphics.DrawImage(CurrentImage, 0, tsz.Height)
        If ShowElapsed = True Then
            Dim SB As New SolidBrush(_ElapsedTextColor)
            e.Graphics.DrawString(_ElapsedText, _ElapsedRemainingFont, SB, 0, 0)
            SB.Dispose()
        Else
            Dim SB As New SolidBrush(_RemainingTextColor)
            e.Graphics.DrawString(_RemainingText, _ElapsedRemainingFont, SB, 0, 0)
            SB.Dispose()
        End If

    End Sub

    Private Sub CDBTimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' A total of 0 leaves no remaining time to show, so a click keeps elapsed mode instead of
        ' toggling.
        If _TotalTimeInSeconds = 0 Then
            ShowElapsed = True
            RefreshTimer()
        Else
            ShowElapsed = Not ShowElapsed
            RefreshTimer()
        End If
    End Sub
End Class
