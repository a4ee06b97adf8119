Public Class TimerTests
    Inherits FormTest

    Private Class ClickableTimer
        Inherits CDBTimer
        Public Sub PerformClick()
            OnClick(EventArgs.Empty)
        End Sub
    End Class

    ' Lit segments of the digits 0 to 9: top, upper left, upper right, middle, lower left, lower
    ' right, bottom.
    Private Shared ReadOnly Digits As String() = {"1110111", "0010010", "1011101", "1011011", "0111010", "1101011", "1101111", "1010010", "1111111", "1111011"}
    Private Shared ReadOnly SegmentPoints As Point() = {New Point(7, 2), New Point(3, 5), New Point(12, 5), New Point(7, 10), New Point(3, 15), New Point(12, 15), New Point(7, 18)}

    ''' <summary>
    ''' Reads the four digits of the default 14x20 cells, two before the colon and two after it. The
    ''' colon reads as one only when both its dots lie whole inside its 4 px cell.
    ''' </summary>
    Private Shared Function Shown(ByVal timer As CDBTimer) As String
        Dim top As Integer
        Using g As Graphics = Graphics.FromImage(New Bitmap(1, 1))
            top = CInt(g.MeasureString("Elapsed", timer.Font).Height)
        End Using
        Dim bmp As Bitmap = Draw(timer)
        Dim text As String = ""
        For Each left As Integer In New Integer() {0, 14, 32, 46}
            Dim lit As String = ""
            For Each p As Point In SegmentPoints
                Dim c As Color = bmp.GetPixel(left + p.X, top + p.Y)
                lit &= If(CInt(c.G) - c.R > 50, "1", "0")
            Next
            text &= Array.IndexOf(Digits, lit)
        Next
        Dim colon As Boolean = CInt(bmp.GetPixel(29, top + 5).G) - bmp.GetPixel(29, top + 5).R > 50 _
            AndAlso CInt(bmp.GetPixel(29, top + 15).G) - bmp.GetPixel(29, top + 15).R > 50
        Return text.Insert(2, If(colon, ":", " "))
    End Function

    <Fact>
    Public Sub ShowsElapsedThenRemainingOnClick()
        Dim timer As ClickableTimer = Show(New ClickableTimer With {.Height = 48, .TotalTimeInSeconds = 4800})
        timer.CurrentTimeInSeconds = 3725
        Assert.Equal("62:05", Shown(timer))

        timer.PerformClick()
        Assert.Equal("17:55", Shown(timer))
        timer.PerformClick()
        Assert.Equal("62:05", Shown(timer))

        timer.TotalTimeInSeconds = 0
        timer.PerformClick()
        Assert.Equal("62:05", Shown(timer))
    End Sub

End Class
