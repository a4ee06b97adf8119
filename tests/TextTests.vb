''' <summary>
''' Checks CDBText's moving text by finding, in a DrawToBitmap picture, the leftmost column of red
''' text. The frame colours are made transparent so that only the text can read as red.
''' </summary>
Public Class TextTests
    Inherits FormTest

    ''' <summary>
    ''' The leftmost column with red text, or -1 when none is shown.
    ''' </summary>
    Private Shared Function TextLeft(ByVal strip As CDBText) As Integer
        Dim bmp As Bitmap = Draw(strip)
        For x As Integer = 0 To bmp.Width - 1
            For y As Integer = 0 To bmp.Height - 1
                Dim c As Color = bmp.GetPixel(x, y)
                If c.R > 150 AndAlso c.G < 100 Then Return x
            Next
        Next
        Return -1
    End Function

    <Fact>
    Public Sub TextMovesLeftOnePixelATickAndWraps()
        Dim strip As CDBText = Show(New CDBText With {.Texts = "Writing", .TextsColor = Color.Red, _
            .FrameBaseColor = Color.Transparent, .FrameMidColor = Color.Transparent})
        strip.StartScroller()
        Dim lefts As New List(Of Integer) From {TextLeft(strip)}
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do While watch.ElapsedMilliseconds < 3000 AndAlso lefts.Count < 4
            Application.DoEvents()
            Dim left As Integer = TextLeft(strip)
            If left <> lefts(lefts.Count - 1) Then lefts.Add(left)
        Loop
        ' Text first shows up near the right edge, then moves left one pixel per tick.
        Assert.Equal(New Integer() {-1, lefts(1), lefts(1) - 1, lefts(1) - 2}, lefts.ToArray())
        Assert.True(lefts(1) > strip.Width - 10)

        strip.StopScroller()
        Dim stopped As Integer = TextLeft(strip)
        ' 25 rounds of 20 ms give the stopped strip half a second in which it must not move.
        For i As Integer = 1 To 25
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
        Assert.Equal(stopped, TextLeft(strip))

        Dim seen As New List(Of Integer)
        For i As Integer = 1 To 2 * strip.Width
            strip.Scroller()
            Dim left As Integer = TextLeft(strip)
            ' An entry is kept only when the strip switches between showing text and showing none.
            ' This makes seen(2) a blank and seen(3) the text coming back near the right edge.
            If seen.Count = 0 OrElse (left = -1) <> (seen(seen.Count - 1) = -1) Then seen.Add(left)
        Next
        Assert.Equal(-1, seen(2))
        Assert.True(seen(3) > strip.Width - 10)

        strip.Texts = ""
        Assert.Equal(-1, TextLeft(strip))
    End Sub

End Class
