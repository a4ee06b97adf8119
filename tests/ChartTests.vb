''' <summary>
''' Checks CDBChart by screenshot and by counting events. One red pie worth 350 of a MaxValue of 700
''' must fill the right half of the ring, leaving the left half and the hole near the centre clear;
''' at 700 the whole ring turns red. Setting a 200x150 size must give a square. Removing a pie
''' raises MypiesChanged once, and after that only the kept pie's changes raise it.
''' </summary>
Public Class ChartTests
    Inherits FormTest

    Private Shared Function IsRed(ByVal c As Color) As Boolean
        Return c.R > 200 AndAlso c.G < 150 AndAlso c.B < 150
    End Function

    <Fact>
    Public Sub PieFillsItsShareOfTheRingClockwiseFromTwelve()
        Dim chart As New CDBChart With {.MaxValue = 700}
        Dim pie As New MyPie(Color.Red, 350)
        chart.Pies.Add(pie)
        Show(chart)

        Dim shot As Bitmap = Capture(chart)
        Assert.True(IsRed(shot.GetPixel(100, 40)))
        Assert.True(IsRed(shot.GetPixel(100, 110)))
        Assert.False(IsRed(shot.GetPixel(50, 40)))
        Assert.False(IsRed(shot.GetPixel(50, 110)))
        Assert.False(IsRed(shot.GetPixel(78, 73)))

        pie.PieValue = 700
        shot = Capture(chart)
        Assert.True(IsRed(shot.GetPixel(50, 40)))
        Assert.True(IsRed(shot.GetPixel(50, 110)))
        Assert.False(IsRed(shot.GetPixel(78, 73)))

        chart.Size = New Size(200, 150)
        Assert.Equal(New Size(200, 200), chart.Size)
    End Sub

    <Fact>
    Public Sub RemovedPieNoLongerRedraws()
        Dim pies As MyPies = New CDBChart().Pies
        Dim kept As New MyPie(Color.Red, 100)
        Dim removed As New MyPie(Color.Blue, 200)
        pies.Add(kept)
        pies.Add(removed)
        Dim changes As Integer = 0
        AddHandler pies.MypiesChanged, Sub() changes += 1

        pies.Remove(1)
        Assert.Equal(1, changes)
        removed.PieValue = 300
        Assert.Equal(1, changes)
        kept.PieValue = 300
        Assert.Equal(2, changes)
    End Sub

End Class
