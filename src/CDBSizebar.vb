' A horizontal bar control that shows how much of a disc is already used, how much the current
' selection would add, and how far the total goes past a limit. Each setter only stores a value,
' and the bar is drawn in one pass by DrawSizebar. That pass paints the used part, then the added
' part, then the overflow part, the limit line, the value text, any warning, track markers for
' audio discs, and finally the border. Setters for value, color and range do not repaint, so
' callers change several of them and then call UpdateSizeBar. Load, Resize and Paint all run the
' same full redraw.
Imports System.Drawing
Imports System.Windows.Forms
Imports CDBurnerXP.Forms

<System.Drawing.ToolboxBitmap(GetType(CDBurnerXP.Controls.CDBSizebar))> _
Public Class CDBSizebar

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Control Designer.
        InitializeComponent()
    End Sub

    Private Lic As System.ComponentModel.License

    Dim OnDiscTipSet As Boolean
    Dim AddedTipSet As Boolean
    Dim OverTipSet As Boolean

#Region "Properties"

    Public Event BarValueChange()
    Public Event OnDiscColorChange()
    Public Event AddedToDiscColorChange()
    Public Event OverDiscColorChange()
    Public Event MaxValueChange()
    Public Event MinValueChange()

    ''' <summary>
    ''' Track count, durations and track styling are used only when DiscType is AudioDisc.
    ''' </summary>
    Private varNumTracks As Integer
    Private varDurationArray() As Integer
    Private varTrackLinesColor As Color = Color.Yellow
    ''' <summary>
    ''' Field initializers run after MyBase.New, so these fonts take the control's Font object at
    ''' construction. Assigning a new Font to the control later does not change them.
    ''' </summary>
    Private varTrackIndicatorFont As Font = Me.Font
    Private varTrackIndicatorColor As Color = Color.Yellow

    Public Property TrackIndicatorColor() As Color
        Get
            Return varTrackIndicatorColor
        End Get
        Set(ByVal Value As Color)
            varTrackIndicatorColor = Value
        End Set
    End Property
    Public Property TrackLinesColor() As Color
        Get
            Return varTrackLinesColor
        End Get
        Set(ByVal Value As Color)
            varTrackLinesColor = Value
        End Set
    End Property
    Public Property TrackIndicatorFont() As Font
        Get
            Return varTrackIndicatorFont
        End Get
        Set(ByVal Value As Font)
            varTrackIndicatorFont = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds each track's length in milliseconds. DrawSizebar divides each entry by 1000 and places
    ''' the track separators on the same seconds scale as the bar values.
    ''' </summary>
    Public Property DurationArray() As Integer()
        Get
            Return varDurationArray
        End Get
        Set(ByVal Value As Integer())
            ' Nothing clears the track list, so no separators or track labels are drawn.
            If Value Is Nothing Then
                varDurationArray = Nothing
                Exit Property
            End If
            ' The array is copied into a private one, so later edits to the caller's array do not
            ' move the track lines until this property is set again.
            ReDim varDurationArray(Value.Length - 1)
            Array.Copy(Value, varDurationArray, Value.Length)
        End Set
    End Property
    Public Property NumberOfTracks() As Integer
        Get
            Return varNumTracks
        End Get
        Set(ByVal Value As Integer)
            varNumTracks = Value
        End Set
    End Property

    Private varBorderStyle As BorderStyle = BorderStyle.Fixed3D
    Public Property SizeBarBorderStyle() As BorderStyle
        Get
            Return varBorderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            varBorderStyle = Value
            ' varBorderCorr is how many pixels DrawSizebar subtracts from the canvas width and
            ' height, which keeps the bars out of the border area. For example, Fixed3D on a
            ' 200-pixel control gives a 198-pixel drawing range.
            Select Case varBorderStyle
                Case BorderStyle.None : varBorderCorr = 0
                Case BorderStyle.FixedSingle : varBorderCorr = 1
                Case BorderStyle.Fixed3D : varBorderCorr = 2
            End Select
            DrawSizebar()
        End Set
    End Property

    Public Enum enmDiscType
        DataDisc = 0
        AudioDisc = 1
    End Enum
    Private varDiscType As enmDiscType = enmDiscType.DataDisc
    Private varBorderCorr As Integer = 0
    ''' <summary>
    ''' Selects the text format: DataDisc shows a decimal amount with UnitText, and AudioDisc shows
    ''' minutes:seconds and enables the track markers. Setting it redraws the bar right away.
    ''' </summary>
    Public Property DiscType() As enmDiscType
        Get
            Return varDiscType
        End Get
        Set(ByVal Value As enmDiscType)
            varDiscType = Value
            DrawSizebar()
        End Set
    End Property

    Private varUseWarning As Boolean = True
    Public Property UseWarning() As Boolean
        Get
            Return varUseWarning
        End Get
        Set(ByVal Value As Boolean)
            varUseWarning = Value
        End Set
    End Property
    ''' <summary>
    ''' Added to the warning line only while BarValue plus OnDiscValue is greater than
    ''' OverDiscValue.
    ''' </summary>
    Private varWarningText As String = "Data exceeds the size of the media"
    Public Property WarningText() As String
        Get
            Return varWarningText
        End Get
        Set(ByVal Value As String)
            varWarningText = Value
        End Set
    End Property

    ''' <summary>
    ''' Shown whenever UseWarning is on, even when nothing overflows. It comes before WarningText,
    ''' joined by "; ".
    ''' </summary>
    Private varAdditionalWarningText As String = String.Empty
    <System.ComponentModel.Browsable(False)> _
    Public Property AdditionalWarningText() As String
        Get
            Return varAdditionalWarningText
        End Get
        Set(ByVal Value As String)
            varAdditionalWarningText = Value
        End Set
    End Property

    Private varUnitText As String = "MB"
    Public Property UnitText() As String
        Get
            Return varUnitText
        End Get
        Set(ByVal Value As String)
            varUnitText = Value
        End Set
    End Property

    Private varWarningTextFont As Font = Me.Font
    Public Property WarningTextFont() As Font
        Get
            Return varWarningTextFont
        End Get
        Set(ByVal Value As Font)
            varWarningTextFont = Value
            DrawSizebar()
        End Set
    End Property

    Private varWarningTextFontColor As Color = Me.ForeColor
    Public Property WarningTextFontColor() As Color
        Get
            Return varWarningTextFontColor
        End Get
        Set(ByVal Value As Color)
            varWarningTextFontColor = Value
            DrawSizebar()
        End Set
    End Property

    Private varValueTextFontColor As Color = Me.ForeColor
    Public Property ValueTextFontColor() As Color
        Get
            Return varValueTextFontColor
        End Get
        Set(ByVal Value As Color)
            varValueTextFontColor = Value
            DrawSizebar()
        End Set
    End Property

    Private varValueTextFont As Font = Me.Font
    Public Property ValueTextFont() As Font
        Get
            Return varValueTextFont
        End Get
        Set(ByVal Value As Font)
            varValueTextFont = Value
            DrawSizebar()
        End Set
    End Property

    ''' <summary>
    ''' Used amount, in the same units as MaxValue (seconds for audio discs). Setting it does not
    ''' redraw, so call UpdateSizeBar afterwards.
    ''' </summary>
    Private varOnDiscValue As Single = 0.0F
    Public Property OnDiscValue() As Single
        Get
            Return varOnDiscValue
        End Get
        Set(ByVal Value As Single)
            varOnDiscValue = Value
        End Set
    End Property

    ''' <summary>
    ''' There is no public property for this field. DrawSizebar recomputes it as the end of the
    ''' added segment, capped at OverDiscValue.
    ''' </summary>
    Private varAddedToDiscValue As Single = 0.0F

    ''' <summary>
    ''' The limit position. The thin limit line is drawn here, and anything beyond it is painted in
    ''' OverDiscColor.
    ''' </summary>
    Private varOverDiscValue As Single = 0.0F
    Public Property OverDiscValue() As Single
        Get
            Return varOverDiscValue
        End Get
        Set(ByVal Value As Single)
            varOverDiscValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Every horizontal position is MaxXRange times a value divided by (MaxValue - MinValue). If
    ''' the two values are equal, that divisor is zero.
    ''' </summary>
    Private varMaxValue As Single = 100.0F
    Public Property MaxValue() As Single
        Get
            Return varMaxValue
        End Get
        Set(ByVal Value As Single)
            varMaxValue = Value
        End Set
    End Property

    Private varMinValue As Single = 0.0F
    Public Property MinValue() As Single
        Get
            Return varMinValue
        End Get
        Set(ByVal Value As Single)
            varMinValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Amount the current selection would add on top of OnDiscValue. Setting it does not redraw.
    ''' </summary>
    Private varBarvalue As Single = 0.0F
    Public Property BarValue() As Single
        Get
            Return varBarvalue
        End Get
        Set(ByVal Value As Single)
            varBarvalue = Value
        End Set
    End Property

    Private varOnDiscColor As Color = Color.Red
    Public Property OnDiscColor() As Color
        Get
            Return varOnDiscColor
        End Get
        Set(ByVal Value As Color)
            varOnDiscColor = Value
        End Set
    End Property

    Private varAddedToDiscColor As Color = Color.Green
    Public Property AddedToDiscColor() As Color
        Get
            Return varAddedToDiscColor
        End Get
        Set(ByVal Value As Color)
            varAddedToDiscColor = Value
            DrawSizebar()
        End Set
    End Property

    Private varOverDiscColor As Color = Color.Blue
    Public Property OverDiscColor() As Color
        Get
            Return varOverDiscColor
        End Get
        Set(ByVal Value As Color)
            varOverDiscColor = Value
            DrawSizebar()
        End Set
    End Property
#End Region

#Region "Private Subs"

    ''' <summary>
    ''' Paints the whole control from scratch on every call, into the Graphics returned by
    ''' DBLBuffering.Store. The result goes to the control through dbl.Paint at the end. The step
    ''' order sets the stacking: later segments, text and the border are drawn over earlier ones.
    ''' </summary>
    Private Sub DrawSizebar()
        Dim AdditionalSpace As Single
        Dim MaxXRange As Single
        Dim MaxYRange As Single

        ' Exits when the control has no area, for example while it is collapsed to zero size, so
        ' no zero-sized drawing surface is requested.
        If Me.DisplayRectangle.Width < 1 Or Me.DisplayRectangle.Height < 1 Then Exit Sub

        Dim dbl As New DBLBuffering(Me.DisplayRectangle.Width, Me.DisplayRectangle.Height)
        Dim gr As Graphics = dbl.Store()

        Dim OnDiscTextBrush As New SolidBrush(varValueTextFontColor)
        Dim WarningTextBrush As New SolidBrush(varWarningTextFontColor)
        Dim OverDiscLinePen As New Pen(varOverDiscColor, 1)

        ' The drawing range excludes the border correction, so a full bar ends just inside the
        ' border.
        MaxXRange = dbl.Canvas.Width - varBorderCorr
        MaxYRange = dbl.Canvas.Height - varBorderCorr

        gr.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        gr.CompositingMode = Drawing.Drawing2D.CompositingMode.SourceOver
        gr.Clear(Me.BackColor)

        Dim txt As String
        Dim WarnTxt As String
        Dim ValueTextX As Integer
        ' Each segment is filled as three horizontal bands. The top 40% fades from BackColor into
        ' the color, 40–60% is solid, and the bottom fades back to BackColor, which gives a
        ' rounded look.
        If varOnDiscValue > 0.0F Then

            Dim ondiscbrush As Drawing2D.LinearGradientBrush = _
            New Drawing2D.LinearGradientBrush(New RectangleF(0, 0, 1, CSng(MaxYRange * 0.4)), Me.BackColor, varOnDiscColor, _
            Drawing2D.LinearGradientMode.Vertical)

            Dim ondiscbrush2 As Drawing2D.LinearGradientBrush = _
            New Drawing2D.LinearGradientBrush(New RectangleF(0, CSng(MaxYRange * 0.6), 1, MaxYRange), varOnDiscColor, Me.BackColor, _
            Drawing2D.LinearGradientMode.Vertical)

            Dim ondiscbrush3 As Drawing2D.LinearGradientBrush = _
            New Drawing2D.LinearGradientBrush(New RectangleF(0, CSng(MaxYRange * 0.4), 1, CSng(MaxYRange * 0.6)), varOnDiscColor, varOnDiscColor, _
            Drawing2D.LinearGradientMode.Vertical)
            ' Width is proportional to the value. For example, MaxXRange 198, range 0–100 and
            ' OnDiscValue 25 give a fill from x=0 to 49.5.
            gr.FillRectangle(ondiscbrush, 0, 0, MaxXRange * varOnDiscValue / (varMaxValue - varMinValue), CSng(MaxYRange * 0.4))
            gr.FillRectangle(ondiscbrush3, 0, CSng(MaxYRange * 0.4), MaxXRange * varOnDiscValue / (varMaxValue - varMinValue), CSng(MaxYRange * 0.6))
            gr.FillRectangle(ondiscbrush2, 0, CSng(MaxYRange * 0.6), MaxXRange * varOnDiscValue / (varMaxValue - varMinValue), MaxYRange)

            ondiscbrush.Dispose()
            ondiscbrush2.Dispose()
            ondiscbrush3.Dispose()
        End If

        If varBarvalue > 0.0F Then
            ' The added segment stops at the limit. For example, OnDisc 25, BarValue 30 and
            ' OverDisc 50 give an end of 50, not 55.
            If varBarvalue + varOnDiscValue <= varOverDiscValue Then
                varAddedToDiscValue = varBarvalue + varOnDiscValue
            Else
                varAddedToDiscValue = varOverDiscValue
            End If

            'draw added to disc bar
            Dim addpiecebrush As Drawing2D.LinearGradientBrush = _
            New Drawing2D.LinearGradientBrush(New RectangleF(0, 0, 1, CSng(MaxYRange * 0.4)), Me.BackColor, varAddedToDiscColor, _
            Drawing2D.LinearGradientMode.Vertical)

            Dim addpiecebrush2 As Drawing2D.LinearGradientBrush = _
            New Drawing2D.LinearGradientBrush(New RectangleF(0, CSng(MaxYRange * 0.6), 1, MaxYRange), varAddedToDiscColor, Me.BackColor, _
            Drawing2D.LinearGradientMode.Vertical)

            Dim addpiecebrush3 As Drawing2D.LinearGradientBrush = _
            New Drawing2D.LinearGradientBrush(New RectangleF(0, CSng(MaxYRange * 0.4), 1, CSng(MaxYRange * 0.6)), varAddedToDiscColor, varAddedToDiscColor, _
            Drawing2D.LinearGradientMode.Vertical)

            ' Starts where the used segment ends and spans the added amount after the cap. In the
            ' example above it runs from x=49.5 to 99.
            gr.FillRectangle(addpiecebrush, MaxXRange * varOnDiscValue / (varMaxValue - varMinValue), 0, MaxXRange * (varAddedToDiscValue - varOnDiscValue) / (varMaxValue - varMinValue), CSng(MaxYRange * 0.4))
            gr.FillRectangle(addpiecebrush3, MaxXRange * varOnDiscValue / (varMaxValue - varMinValue), CSng(MaxYRange * 0.4), MaxXRange * (varAddedToDiscValue - varOnDiscValue) / (varMaxValue - varMinValue), CSng(MaxYRange * 0.6))
            gr.FillRectangle(addpiecebrush2, MaxXRange * varOnDiscValue / (varMaxValue - varMinValue), CSng(MaxYRange * 0.6), MaxXRange * (varAddedToDiscValue - varOnDiscValue) / (varMaxValue - varMinValue), MaxYRange)
            addpiecebrush.Dispose()
            addpiecebrush2.Dispose()
            addpiecebrush3.Dispose()
        End If

        'draw over limit
        If varBarvalue + varOnDiscValue > varOverDiscValue Then
            ' Covers the part of used plus added that lies past OverDiscValue. This can happen
            ' even when BarValue is 0, if OnDiscValue alone passes the limit. For example, 55
            ' against 50 paints from x=99 with width 9.9.
            Dim overpiecebrush As Drawing2D.LinearGradientBrush = _
             New Drawing2D.LinearGradientBrush(New RectangleF(0, 0, 1, CSng(MaxYRange * 0.4)), Me.BackColor, varOverDiscColor, _
            Drawing2D.LinearGradientMode.Vertical)

            Dim overpiecebrush2 As Drawing2D.LinearGradientBrush = _
            New Drawing2D.LinearGradientBrush(New RectangleF(0, CSng(MaxYRange * 0.6), 1, MaxYRange), varOverDiscColor, Me.BackColor, _
            Drawing2D.LinearGradientMode.Vertical)

            Dim overpiecebrush3 As Drawing2D.LinearGradientBrush = _
            New Drawing2D.LinearGradientBrush(New RectangleF(0, CSng(MaxYRange * 0.4), 1, CSng(MaxYRange * 0.6)), varOverDiscColor, varOverDiscColor, _
            Drawing2D.LinearGradientMode.Vertical)
            gr.FillRectangle(overpiecebrush, MaxXRange * varOverDiscValue / (varMaxValue - varMinValue), 0, MaxXRange * (varBarvalue + varOnDiscValue - varOverDiscValue) / (varMaxValue - varMinValue), CSng(MaxYRange * 0.4))
            gr.FillRectangle(overpiecebrush3, MaxXRange * varOverDiscValue / (varMaxValue - varMinValue), CSng(MaxYRange * 0.4), MaxXRange * (varBarvalue + varOnDiscValue - varOverDiscValue) / (varMaxValue - varMinValue), CSng(MaxYRange * 0.6))
            gr.FillRectangle(overpiecebrush2, MaxXRange * varOverDiscValue / (varMaxValue - varMinValue), CSng(MaxYRange * 0.6), MaxXRange * (varBarvalue + varOnDiscValue - varOverDiscValue) / (varMaxValue - varMinValue), MaxYRange)
            overpiecebrush.Dispose()
            overpiecebrush2.Dispose()
            overpiecebrush3.Dispose()
        End If


        ' The limit marker is drawn every time, over the segments. With OverDiscValue 0 it sits at
        ' the left edge.
        gr.DrawLine(OverDiscLinePen, CInt(MaxXRange * varOverDiscValue / (varMaxValue - varMinValue)), 0, CInt(MaxXRange * varOverDiscValue / (varMaxValue - varMinValue)), MaxYRange)
        OverDiscLinePen.Dispose()

        ' The text shows the combined total (used plus added), not the capped end of the added
        ' segment.
        If varDiscType = enmDiscType.DataDisc Then
            'display value inside of bar
            txt = (varOnDiscValue + varBarvalue).ToString("0.00") & " " & UnitText
        Else

            'calculate length of the new selected tracks
            Dim SecTotal As Single = varOnDiscValue + varBarvalue
            Dim tmpTime As System.DateTime
            ' Adding the seconds to a default DateTime turns a second count into hours, minutes
            ' and seconds. Hours are folded into minutes, so 3725 seconds shows as "62:05".
            If SecTotal > 0 Then
                tmpTime = tmpTime.AddSeconds(SecTotal)
                txt = BaseForm.FormatTranslation("{0:00}:{1:00} minutes", CInt(tmpTime.Hour * 60 + tmpTime.Minute), tmpTime.Second)
            Else
                txt = BaseForm.FormatTranslation("{0:00}:{1:00} minutes", 0, 0)
            End If
            tmpTime = tmpTime.AddSeconds(-SecTotal)
        End If


        ValueTextX = 0
        ' Text width is estimated as characters times font size in points. With "55.00 MB" (8
        ' characters) at 8 pt the estimate is 64. If the bar's end x minus 64 is negative, the
        ' text starts at x=3 and ValueTextX stays 0.
        If CInt(MaxXRange * (varOnDiscValue + varBarvalue) / (varMaxValue - varMinValue)) - txt.Length * varValueTextFont.SizeInPoints < 0 Then
            gr.DrawString(txt, varValueTextFont, OnDiscTextBrush, CSng(3), (MaxYRange - varValueTextFont.Size) / 2)
        Else
            ' When the total runs past the drawing range, the text is right-aligned to MaxXRange
            ' using the same width estimate.
            If CInt(MaxXRange * (varOnDiscValue + varBarvalue) / (varMaxValue - varMinValue)) > MaxXRange Then
                ValueTextX = CInt(MaxXRange - txt.Length * varValueTextFont.SizeInPoints)
                gr.DrawString(txt, varValueTextFont, OnDiscTextBrush, ValueTextX, (MaxYRange - varValueTextFont.Size) / 2)
            Else
                ' Otherwise the text ends 2 pixels before the bar's end. For example, end x 109
                ' with estimate 64 gives ValueTextX 43.
                ValueTextX = CInt(CInt(MaxXRange * (varOnDiscValue + varBarvalue) / (varMaxValue - varMinValue)) - txt.Length * varValueTextFont.SizeInPoints - 2)
                gr.DrawString(txt, varValueTextFont, OnDiscTextBrush, ValueTextX, (MaxYRange - varValueTextFont.Size) / 2)
            End If
        End If

        'display warning
        If varUseWarning Then
            WarnTxt = AdditionalWarningText
            If varBarvalue + varOnDiscValue > varOverDiscValue Then
                ' If AdditionalWarningText is empty, only WarningText is used; otherwise the two
                ' are joined with "; ".
                WarnTxt &= If(String.IsNullOrEmpty(WarnTxt), WarningText, "; " + WarningText)
            End If

            If Not String.IsNullOrEmpty(WarnTxt) Then
                ' The warning sits near the bottom edge. When there is not enough estimated room
                ' left of the value text, it is placed just to the right of the value text;
                ' otherwise it starts at x=3.
                If ValueTextX <= WarnTxt.Length * varWarningTextFont.SizeInPoints Then
                    gr.DrawString(WarnTxt, varWarningTextFont, WarningTextBrush, ValueTextX + txt.Length * varValueTextFont.SizeInPoints + 10, MaxYRange - (varWarningTextFont.SizeInPoints * 2))
                Else
                    gr.DrawString(WarnTxt, varWarningTextFont, WarningTextBrush, 3, MaxYRange - (varWarningTextFont.SizeInPoints * 2))
                End If
            End If
        End If


        ' Track markers need a non-empty duration list and an AudioDisc type.
        If Not varDurationArray Is Nothing AndAlso varDurationArray.Length > 0 AndAlso (varDiscType = enmDiscType.AudioDisc And Not varDurationArray.Length = 0) Then

            Dim p As New Pen(Color.FromArgb(180, varTrackLinesColor), 0.5F)
            p.DashStyle = Drawing2D.DashStyle.Dot

            Dim b As New SolidBrush(Color.FromArgb(180, varTrackIndicatorColor))

            Dim LineX As Single = 0
            Dim Counter As Integer = 0
            Dim LastX As Single = 0
            For Each durtrack As Integer In varDurationArray
                ' Each track advances the marker position by its seconds plus a 2-second gap,
                ' except the last track. For durations {180000, 240000} the markers fall at 182
                ' and 422.
                Dim trksecs As Single = CSng(durtrack / 1000)
                LineX += trksecs + 2
                If Counter = varDurationArray.Length - 1 Then
                    LineX -= 2
                End If

                ' Markers are shifted by OnDiscValue, so the new tracks line up after the content
                ' already on the disc.
                gr.DrawLine(p, MaxXRange * (LineX + varOnDiscValue) / (varMaxValue - varMinValue), 0, MaxXRange * (LineX + varOnDiscValue) / (varMaxValue - varMinValue), MaxYRange)

                'draw track numbers
                Dim name As String = "#" & CStr(Counter + 1)

                ' A "#n" label is drawn only if the track's width on screen is larger than the
                ' label's measured width. It is placed near the middle of that track's span, 2
                ' pixels from the top.
                If MaxXRange * (LineX - LastX) / (varMaxValue - varMinValue) > gr.MeasureString(name, varTrackIndicatorFont).Width Then
                    gr.DrawString(name, varTrackIndicatorFont, b, MaxXRange * (LineX + varOnDiscValue - (LineX - LastX) / 2 - gr.MeasureString(name, varTrackIndicatorFont).Width / 2) / (varMaxValue - varMinValue), 2)
                End If

                Counter += 1
                LastX = LineX

            Next
            p.Dispose()
            b.Dispose()

        End If

        ' The border is drawn last so no segment or text covers it.
        DrawBorder(gr, Me.DisplayRectangle, varBorderStyle)

        ' Only at this point does the finished drawing reach the control. The buffer and brushes
        ' are then disposed, because a new set is created on every call.
        dbl.Paint(Me)
        dbl.Dispose()
        OnDiscTextBrush.Dispose()
        WarningTextBrush.Dispose()

    End Sub

    ''' <summary>
    ''' For FixedSingle, the rectangle is shrunk by one pixel so its right and bottom edges fall
    ''' inside the area. For Fixed3D, two nested line pairs are drawn with system colors. Any other
    ''' style draws nothing.
    ''' </summary>
    Private Sub DrawBorder(ByRef gr As Graphics, ByVal rect As Rectangle, ByVal border_style As BorderStyle, Optional ByVal sunken As Boolean = True)
        Select Case border_style
            Case BorderStyle.FixedSingle
                rect.Width -= 1
                rect.Height -= 1
                gr.DrawRectangle(Pens.Black, rect)

            Case BorderStyle.Fixed3D

                Dim clrs() As Color
                ' When sunken, the top and left lines use the dark colors and the bottom and right
                ' lines use the light ones, so the area looks pressed in. Raised reverses this.
                If sunken Then
                    clrs = New Color() { _
                        SystemColors.ControlDark, _
                        SystemColors.ControlDarkDark, _
                        SystemColors.ControlLightLight, _
                        SystemColors.ControlLight}
                Else
                    clrs = New Color() { _
                        SystemColors.ControlLightLight, _
                        SystemColors.ControlLight, _
                        SystemColors.ControlDark, _
                        SystemColors.ControlDarkDark}
                End If

                ' Outer top-left pair on the edge pixels. p2 draws the inner pair one pixel
                ' further in.
                Dim p1 As New Pen(clrs(0))
                gr.DrawLine(p1, rect.X, rect.Y + rect.Height - 1, rect.X, rect.Y)
                gr.DrawLine(p1, rect.X, rect.Y, rect.X + rect.Width - 1, rect.Y)
                p1.Dispose()

                Dim p2 As New Pen(clrs(1))
                gr.DrawLine(p2, rect.X + 1, rect.Y + rect.Height - 2, rect.X + 1, rect.Y + 1)
                gr.DrawLine(p2, rect.X + 1, rect.Y + 1, rect.X + rect.Width - 2, rect.Y + 1)
                p2.Dispose()

                Dim p3 As New Pen(clrs(2))
                ' Outer bottom-right pair, with p4 one pixel inside it, mirroring the top-left
                ' lines.
                gr.DrawLine(p3, rect.X, rect.Y + rect.Height - 1, rect.X + rect.Width - 1, rect.Y + rect.Height - 1)
                gr.DrawLine(p3, rect.X + rect.Width - 1, rect.Y + rect.Height - 1, rect.X + rect.Width - 1, rect.Y)
                p3.Dispose()

                Dim p4 As New Pen(clrs(3))
                gr.DrawLine(p4, rect.X + 1, rect.Y + rect.Height - 2, rect.X + rect.Width - 2, rect.Y + rect.Height - 2)
                gr.DrawLine(p4, rect.X + rect.Width - 2, rect.Y + rect.Height - 2, rect.X + rect.Width - 2, rect.Y + 1)
                p4.Dispose()

        End Select
    End Sub

    ''' <summary>
    ''' Public trigger for a repaint after changing properties whose setters do not redraw, such as
    ''' values, range and track data.
    ''' </summary>
    Public Sub UpdateSizeBar()
        DrawSizebar()
    End Sub

#End Region


    Private Sub SizeBar3_NET_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DrawSizebar()
    End Sub

    Private Sub SizeBar3_NET_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        DrawSizebar()
    End Sub

    ''' <summary>
    ''' Every paint message causes a full redraw through DrawSizebar, so the control shows the
    ''' current property values after being covered or invalidated.
    ''' </summary>
    Private Sub SizeBar3_NET_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        DrawSizebar()
    End Sub
End Class
