' Draws a ring-shaped pie chart with a title, a value label per slice and a legend panel in the
' lower left corner. Each property setter stores its value and calls DrawChart at once, so the
' chart is redrawn after every change. DrawChart renders everything into a DBLBuffering object and
' then paints that buffer onto the control. MyPie items sit in a MyPies collection, which turns
' any add, remove, replace or pie property change into its MypiesChanged event; the control
' handles that event by redrawing. The control also forces itself square whenever its size
' changes.
<ComponentModel.LicenseProvider(GetType(ComponentModel.LicFileLicenseProvider))> _
<System.Drawing.ToolboxBitmap(GetType(CDBChart))> _
Partial Public Class CDBChart
    Inherits System.Windows.Forms.UserControl
    Dim Lic As ComponentModel.License
    ''' <summary>
    ''' Alpha used for every slice fill; the AlphaValue setter takes 0 to 255.
    ''' </summary>
    Dim _AlphaValue As Integer = 150 'Setze Alpha-Wert auf 150
    ''' <summary>
    ''' Value that equals a full 360 degree circle: each slice sweeps PieValue / _MaxValue * 360
    ''' degrees.
    ''' </summary>
    Dim _MaxValue As Double = 100
    ''' <summary>
    ''' WithEvents wires _Pies_MypiesChanged to whatever collection this field holds, so assigning a
    ''' new collection through Pies moves the handler to it.
    ''' </summary>
    WithEvents _Pies As New MyPies
    Dim _ChartTitle As String = Me.Name 'Titel des Charts
    Dim _UnitText As String = "MB" 'Einheitentext
    Dim _ChartTitleFont As Font = Me.Font
    Dim _ChartTitleColor As Color = Color.Black
    ''' <summary>
    ''' The three alpha fields start at 200, and their setters accept only 1 to 255, so 0 is
    ''' rejected here though AlphaValue allows it.
    ''' </summary>
    Dim _ChartTitleColorAlpha As Integer = 200
    Dim _PanelFont As Font = Me.Font
    Dim _PanelFontColor As Color = Color.Black
    Dim _PanelFontColorAlpha As Integer = 200
    Dim _PanelBackColor As Color = Color.White
    Dim _PanelBackColorAlpha As Integer = 200
    Dim _UsePieSeparators As Boolean = True
    Dim _SeparatorThickness As Integer = 1
    Dim _SeparatorColor As Color = Color.Black

    ''' <summary>
    ''' Content serialization makes the designer write out the pies inside the collection rather
    ''' than replace the collection object.
    ''' </summary>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property Pies() As MyPies
        Get
            Return _Pies
        End Get
        Set(ByVal Value As MyPies)
            _Pies = Value
            DrawChart()
        End Set
    End Property


    Public Property ChartTitle() As String
        Get
            Return _ChartTitle
        End Get
        Set(ByVal Value As String)
            _ChartTitle = Value
            DrawChart()
        End Set
    End Property


    Public Property UnitText() As String
        Get
            Return _UnitText
        End Get
        Set(ByVal Value As String)
            _UnitText = Value
            DrawChart()
        End Set
    End Property


    Public Property ChartTitleColor() As Color
        Get
            Return _ChartTitleColor
        End Get
        Set(ByVal Value As Color)
            _ChartTitleColor = Value
            DrawChart()
        End Set
    End Property


    Public Property ChartTitleColorAlpha() As Integer
        Get
            Return _ChartTitleColorAlpha
        End Get
        Set(ByVal Value As Integer)
            ' Out-of-range values are dropped silently and no redraw happens.
            If Value > 0 And Value < 256 Then
                _ChartTitleColorAlpha = Value
                DrawChart()
            End If
        End Set
    End Property

    Public Property ChartTitleFont() As Font
        Get
            Return _ChartTitleFont
        End Get
        Set(ByVal Value As Font)
            _ChartTitleFont = Value
            DrawChart()
        End Set
    End Property


    Public Property SeparatorColor() As Color
        Get
            Return _SeparatorColor
        End Get
        Set(ByVal Value As Color)
            _SeparatorColor = Value
            DrawChart()
        End Set
    End Property


    Public Property SeparatorThickness() As Integer
        Get
            Return _SeparatorThickness
        End Get
        Set(ByVal Value As Integer)
            _SeparatorThickness = Value
            DrawChart()
        End Set
    End Property


    Public Property UsePieSeparators() As Boolean
        Get
            Return _UsePieSeparators
        End Get
        Set(ByVal Value As Boolean)
            _UsePieSeparators = Value
            DrawChart()
        End Set
    End Property

    Public Property PanelBackColor() As Color
        Get
            Return _PanelBackColor
        End Get
        Set(ByVal Value As Color)
            _PanelBackColor = Value
            DrawChart()
        End Set
    End Property


    Public Property PanelBackColorAlpha() As Integer
        Get
            Return _PanelBackColorAlpha
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 And Value < 256 Then
                _PanelBackColorAlpha = Value
                DrawChart()
            End If
        End Set
    End Property


    Public Property PanelFontColorAlpha() As Integer
        Get
            Return _PanelFontColorAlpha
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 And Value < 256 Then
                _PanelFontColorAlpha = Value
                DrawChart()
            End If
        End Set
    End Property

    Public Property PanelFontColor() As Color
        Get
            Return _PanelFontColor
        End Get
        Set(ByVal Value As Color)
            _PanelFontColor = Value
            DrawChart()
        End Set
    End Property


    Public Property PanelFont() As Font
        Get
            Return _PanelFont
        End Get
        Set(ByVal Value As Font)
            _PanelFont = Value
            DrawChart()
        End Set
    End Property


    ''' <summary>
    '''   Gets or sets the Alpha Value that is applied to each pie.
    ''' </summary>
    ''' <value>
    '''   Value for the Alpha setting (between 0 and 255)
    ''' </value>
    Public Property AlphaValue() As Integer
        Get
            Return _AlphaValue
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other alpha setters, this one redraws even when the value is rejected.
            If Value <= 255 And Value >= 0 Then
                _AlphaValue = Value 'Alpha-Wert von Value wird übernommen
            End If
            DrawChart()
        End Set
    End Property

    ''' <summary>
    '''   Gets or sets the 100 percent value that the Chart should be drawn in relation to.
    ''' </summary>
    ''' <value>
    '''   The value that is used as the 100% base
    ''' </value>
    ''' <remarks>
    '''   This Base value can easily be used like "MaxDiskCapacity" value.
    ''' </remarks>
    Public Property MaxValue() As Double
        Get
            Return _MaxValue
        End Get
        Set(ByVal Value As Double)
            _MaxValue = Value
            DrawChart()
        End Set
    End Property


    ''' <summary>
    '''   Draws all the content to the Control's panel.
    ''' </summary>
    ''' <remarks>
    '''   Only this method is responsible for drawing, other methods should only handle property changes.
    ''' </remarks>
    Public Sub DrawChart()
        ' Drawing is skipped when the control has no width or height, so no empty buffer is
        ' created.
        If DisplayRectangle.Width < 1 Then Exit Sub
        If Me.DisplayRectangle.Height < 1 Then Exit Sub

        Dim blnbuf As New DBLBuffering(Me.DisplayRectangle.Width, Me.DisplayRectangle.Height)
        blnbuf.Smoothing = Drawing2D.SmoothingMode.AntiAlias
        Dim g As Graphics = blnbuf.Store


        ' Bounding box of the pie: 11.5% in from the left, 10.5% down, 76.5% by 77% of the
        ' control's size. For a 200 by 200 control that is (23, 21, 153, 154).
        Dim rect As New Rectangle(Me.Width * 0.115, Me.Height * 0.105, Me.Width * 0.765, Me.Height * 0.77) 'Begrenzungsrechteck
        Dim RoundingPath As New Drawing2D.GraphicsPath
        Dim startangle As Single = 0 'Anfangswinkel
        Dim sweepangle As Single = 0 'Maximal Winkel
        Dim maxlen As Single = 0

        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        RoundingPath.StartFigure()
        ' A circle 22% across, near the pie's center; it is excluded from drawing below, which
        ' turns the pie into a ring. At 200 by 200 it is (76, 74, 44, 44).
        RoundingPath.AddEllipse(CSng(Me.Width * 0.38), CSng(Me.Height * 0.37), CSng(Me.Width * 0.22), CSng(Me.Height * 0.22))
        Dim RoundingRegion As New Region(RoundingPath)
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        g.Clear(Me.BackColor)
        g.DrawImage(Me.picBackGround.Image, Me.DisplayRectangle)
        ' The background is drawn before the clip so it shows through the hole; everything drawn
        ' after this, the title and legend included, skips the inner circle.
        g.SetClip(RoundingRegion, Drawing2D.CombineMode.Exclude)
        Dim strBrush As New SolidBrush(Color.FromArgb(_ChartTitleColorAlpha, _ChartTitleColor.R, _ChartTitleColor.G, _ChartTitleColor.B))
        ' Title width is estimated as character count times font size in points. A 10-character
        ' title at 10 pt on a 200 pixel control starts at x = (200 - 100) / 2 = 50.
        g.DrawString(_ChartTitle, _ChartTitleFont, strBrush, (Me.DisplayRectangle.Width - _ChartTitle.Length * _ChartTitleFont.SizeInPoints) / 2, 5)
        strBrush.Dispose()
        ' GDI+ measures angles clockwise from 3 o'clock, so slices begin at the top and follow
        ' each other clockwise.
        startangle = -90 'Startet im 12-Uhr Punkt
        Dim PiesCounter As Integer = 1
        If Not Pies Is Nothing Then
            For Each Pie As MyPie In Pies
                ' With _MaxValue 100 and PieValue 25 the slice sweeps 90 degrees. Values that add
                ' up to less than _MaxValue leave part of the ring unfilled.
                sweepangle = CSng(Pie.PieValue / _MaxValue * 360)
                Dim Col As Color = Color.FromArgb(_AlphaValue, Pie.PieColor.R, Pie.PieColor.G, Pie.PieColor.B)
                Dim pieBrush As New SolidBrush(Col)
                g.FillPie(pieBrush, rect, startangle, sweepangle)
                ' The longest PieText length is kept for the legend panel's width.
                If Pie.PieText.Length > maxlen Then maxlen = Pie.PieText.Length
                If _UsePieSeparators Then
                    Col = _SeparatorColor
                    Dim separatorPen As New Pen(Col, _SeparatorThickness)
                    ' The separator runs from the pie's center along the slice's starting edge.
                    ' Both offsets use rect.Height / 2 as the radius, so the line meets the edge
                    ' only while rect stays close to square.
                    g.DrawLine(separatorPen, CSng(rect.Left + (rect.Width / 2)), CSng(rect.Top + (rect.Height / 2)), CSng(rect.Left + (rect.Width / 2)) + CSng(rect.Height / 2 * Math.Cos(startangle * Math.PI / 180)), CSng(rect.Top + (rect.Height / 2)) + CSng(rect.Height / 2 * Math.Sin(startangle * Math.PI / 180)))
                    separatorPen.Dispose()
                End If
                Col = Color.Black
                pieBrush.Color = Col
                ' The label sits one third of the box size out from the center, on the slice's
                ' middle angle; subtracting 360 leaves cos and sin unchanged. With start -90 and
                ' sweep 90 the middle is -45 degrees, which puts the label up and to the right.
                Dim x As Single = rect.Width / 3 * Math.Cos((startangle + sweepangle / 2 - 360) * Math.PI / 180)
                Dim y As Single = rect.Height / 3 * Math.Sin((startangle + sweepangle / 2 - 360) * Math.PI / 180)
                Dim Strwidth As Single = (Pie.PieText.Length) * _PanelFont.SizeInPoints
                ' Labels on the left half are moved left by half their estimated width so they
                ' extend toward the center.
                If x < 0 Then x -= Strwidth / 2
                x += rect.Left + (rect.Width / 2)
                y += rect.Top + (rect.Height / 2)

                ' The in-chart label is the value rounded to two decimals followed by UnitText. It
                ' is always black because the brush was recolored above, not in PanelFontColor.
                g.DrawString(Math.Round(Pie.PieValue, 2).ToString & UnitText, _PanelFont, pieBrush, x, y)
                PiesCounter += 1
                startangle += sweepangle
                pieBrush.Dispose()
            Next

            Dim PanelBrush As New SolidBrush(Color.FromArgb(_PanelBackColorAlpha, _PanelBackColor.R, _PanelBackColor.G, _PanelBackColor.B))
            ' The panel is one font line high per pie and sits at the bottom-left. Its width comes
            ' from the raw PieText length (the format string, not the formatted text) times the
            ' font size, plus 3.
            g.FillRectangle(PanelBrush, 0, Me.DisplayRectangle.Height - (Pies.Count * _PanelFont.GetHeight), maxlen * _PanelFont.SizeInPoints + 3, Pies.Count * _PanelFont.GetHeight)
            PanelBrush.Dispose()
            ' Legend rows count upward from the bottom: row n starts at Height - n * line height,
            ' so the first pie is on the lowest row.
            PiesCounter = 1
            For Each Pie As MyPie In Pies
                Dim col As Color = Color.FromArgb(200, Pie.PieColor.R, Pie.PieColor.G, Pie.PieColor.B)
                Dim pieBrush As New SolidBrush(col)
                Dim BoxPen As New Pen(Color.Black, 1)
                ' A small wedge from 30 to 80 degrees serves as the color key. Its box starts half
                ' a line left of the control, so part of it falls outside.
                g.DrawPie(BoxPen, -_PanelFont.GetHeight / 2, Me.DisplayRectangle.Height - (PiesCounter * _PanelFont.GetHeight) - _PanelFont.GetHeight / 2, _PanelFont.GetHeight * 2, _PanelFont.GetHeight * 4 / 3, 30, 80)
                g.FillPie(pieBrush, -_PanelFont.GetHeight / 2, Me.DisplayRectangle.Height - (PiesCounter * _PanelFont.GetHeight) - _PanelFont.GetHeight / 2, _PanelFont.GetHeight * 2, _PanelFont.GetHeight * 4 / 3, 30, 80)
                col = Color.FromArgb(_PanelFontColorAlpha, _PanelFontColor.R, _PanelFontColor.G, _PanelFontColor.B)
                pieBrush.Color = col
                ' PieText is used as a composite format string with the rounded value as {0}. The
                ' default "{0}%" with 12.3456 gives "12.35%", so any literal braces must be
                ' escaped.
                g.DrawString(String.Format(Pie.PieText, Math.Round(Pie.PieValue, 2)), _PanelFont, pieBrush, _PanelFont.SizeInPoints * 2, Me.DisplayRectangle.Height - (PiesCounter * _PanelFont.GetHeight))
                pieBrush.Dispose()
                BoxPen.Dispose()
                PiesCounter += 1
            Next
        End If

        ' Copies the finished buffer onto the control in one step.
        blnbuf.Paint(Me)

        blnbuf.Dispose()
        g.Dispose() 'WICHTIG, spart Resourcen wenn dieser dispose darimmer drin ist
        RoundingPath.Dispose()
        RoundingRegion.Dispose()
    End Sub

    Private Sub ChartControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    End Sub

    Private Sub ChartControl_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        'Generell gesehen, sollte das Control quadratisch sein, entsprechend ist das hier nur für die folgenden Codes relevant.
        If Me.Width <> Me.Height Then
            If Me.Width > Me.Height Then
                Me.Height = Me.Width
            Else
                Me.Width = Me.Height
            End If
        End If
        DrawChart()
    End Sub


    Private Sub ChartControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    End Sub

    ''' <summary>
    ''' Refresh only redraws through the buffer and does not call the base implementation.
    ''' </summary>
    Public Overrides Sub Refresh()
        DrawChart()
    End Sub

    ''' <summary>
    ''' Raised for additions, removals and replacements in the collection, and for any property
    ''' change on a pie in it.
    ''' </summary>
    Private Sub _Pies_MypiesChanged() Handles _Pies.MypiesChanged
        DrawChart()
        Debug.WriteLine("Changed")
    End Sub

    Private Sub ChartControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        DrawChart()
    End Sub

    ''' <summary>
    ''' Paint is handled by redrawing through the buffer; e.Graphics is not used.
    ''' </summary>
    Private Sub ChartControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        DrawChart()
    End Sub
End Class

  ''' <summary>
  ''' One slice: a color, a value measured against the chart's MaxValue, and a legend format text.
  ''' Each setter raises MyPieChanged.
  ''' </summary>
  <System.ComponentModel.DesignTimeVisible(False), _
       System.ComponentModel.ToolboxItem(False)> _
  Public Class MyPie
    Inherits System.ComponentModel.Component
    Event MyPieChanged(ByVal sender As MyPie)
    Dim _PieColor As Color = Color.Red
    Dim _PieValue As Double = 0
    ''' <summary>
    ''' Composite format for the legend line; {0} becomes the value rounded to two decimals.
    ''' </summary>
    Dim _PieText As String = "{0}%"

    Public Sub New()
      MyBase.New()
      RaiseEvent MyPieChanged(Me)
    End Sub

    Public Sub New(ByVal col As Color, ByVal val As Double)
      MyBase.New()
      Me._PieColor = col
      Me._PieValue = val
      RaiseEvent MyPieChanged(Me)
    End Sub
    Public Property PieColor() As Color
      Get
        Return Me._PieColor
      End Get
      Set(ByVal Value As Color)
        Me._PieColor = Value
        RaiseEvent MyPieChanged(Me)
      End Set
    End Property
    Public Property PieText() As String
      Get
        Return _PieText
      End Get
      Set(ByVal Value As String)
        _PieText = Value
        RaiseEvent MyPieChanged(Me)
      End Set
    End Property

    Public Property PieValue() As Double
      Get
        Return Me._PieValue
      End Get
      Set(ByVal Value As Double)
        Me._PieValue = Value
        RaiseEvent MyPieChanged(Me)
      End Set
    End Property
  End Class

''' <summary>
''' Pie collection that subscribes to each pie it holds and reports every change through one
''' parameterless MypiesChanged event.
''' </summary>
Public Class MyPies
  Inherits CollectionBase
  Event MypiesChanged()
  Default Public Property Item(ByVal index As Integer) As MyPie
    Get
      Return CType(List(index), MyPie)
    End Get
    Set(ByVal Value As MyPie)
      ' The old pie is unsubscribed before the swap, so its later edits no longer trigger redraws,
      ' and the new pie is then subscribed.
      RemoveHandler CType(List(index), MyPie).MyPieChanged, AddressOf Pie_Changed
      List(index) = Value
      AddHandler Value.MyPieChanged, AddressOf Pie_Changed
      RaiseEvent MypiesChanged()
    End Set
  End Property


  Public Function Add(ByVal Pie As MyPie) As Integer
    ' Every pie added here is subscribed, so editing its color, value or text redraws the chart.
    AddHandler Pie.MyPieChanged, AddressOf Pie_Changed
    Dim index As Integer = List.Add(Pie)
    RaiseEvent MypiesChanged()
    Return index
  End Function

  Public Sub Remove(ByVal index As Integer)
    ' An invalid index shows a message box instead of throwing, and nothing is removed.
    If index > Count - 1 Or index < 0 Then
      MessageBox.Show("Index not valid!")
    Else
      RemoveHandler CType(List(index), MyPie).MyPieChanged, AddressOf Pie_Changed
      List.RemoveAt(index)
      RaiseEvent MypiesChanged()
    End If
  End Sub

  Public Overrides Function ToString() As String
    ' Returns the pie count as text, for example "3".
    Return List.Count.ToString()
  End Function

  ''' <summary>
  ''' Forwards a single pie's change as a change of the whole collection.
  ''' </summary>
  Public Sub Pie_Changed(ByVal sender As MyPie)
    RaiseEvent MypiesChanged()
  End Sub
End Class
