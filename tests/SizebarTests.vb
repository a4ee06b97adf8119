''' <summary>
''' Shows a CDBSizebar, calls UpdateSizeBar and reads the colours of chosen screen pixels with Hue.
''' The bar is checked as a screen capture because, per FormTest, it paints straight onto its
''' window.
''' </summary>
Public Class SizebarTests
    Inherits FormTest

    ''' <summary>
    ''' The strongest channel of a pixel: "R", "G", "B", "Y" for red and green together, or "" for
    ''' a dark one.
    ''' </summary>
    Private Shared Function Hue(ByVal c As Color) As String
        If c.R > 100 AndAlso c.G > 100 AndAlso c.B < 60 Then Return "Y"
        If c.R > 100 AndAlso c.G < 60 AndAlso c.B < 60 Then Return "R"
        If c.G > 100 AndAlso c.R < 60 AndAlso c.B < 60 Then Return "G"
        If c.B > 100 AndAlso c.R < 60 AndAlso c.G < 60 Then Return "B"
        Return ""
    End Function

    Private Function ShowBar(ByVal bar As CDBSizebar) As Bitmap
        Show(bar)
        bar.UpdateSizeBar()
        Return Capture(bar)
    End Function

    <Fact>
    Public Sub DataDiscShowsEachPieceInItsColourUpToTheCapacityLine()
        Dim shot As Bitmap = ShowBar(New CDBSizebar With {.OnDiscValue = 300, .BarValue = 500, .OverDiscValue = 700, .MaxValue = 800})

        ' At half a pixel per unit, OnDiscValue 300 ends near x 150 and the 700 capacity line
        ' stands near x 350. The 500 of BarValue fills green up to that line and blue past it, on
        ' to 800 units at x 400.
        Assert.Equal("R", Hue(shot.GetPixel(10, 13)))
        Assert.Equal("R", Hue(shot.GetPixel(148, 13)))
        Assert.Equal("G", Hue(shot.GetPixel(152, 13)))
        Assert.Equal("G", Hue(shot.GetPixel(348, 13)))
        Assert.Equal("B", Hue(shot.GetPixel(350, 4)))
        Assert.Equal("B", Hue(shot.GetPixel(352, 13)))
        Assert.Equal("B", Hue(shot.GetPixel(395, 13)))
    End Sub

    <Fact>
    Public Sub NothingOverCapacityDrawsNoOverPiece()
        Dim shot As Bitmap = ShowBar(New CDBSizebar With {.OnDiscValue = 300, .BarValue = 100, .OverDiscValue = 700, .MaxValue = 800})

        ' 300 + 100 = 400 units ends near x 200, short of the capacity line, so nothing is drawn
        ' past the line.
        Assert.Equal("G", Hue(shot.GetPixel(198, 13)))
        Assert.Equal("", Hue(shot.GetPixel(202, 13)))
        Assert.Equal("B", Hue(shot.GetPixel(350, 4)))
        Assert.Equal("", Hue(shot.GetPixel(352, 13)))
    End Sub

    <Fact>
    Public Sub AudioDiscMarksTheEndOfEachTrack()
        Dim shot As Bitmap = ShowBar(New CDBSizebar With {.DiscType = CDBSizebar.enmDiscType.AudioDisc, .BarValue = 422, _
            .OverDiscValue = 700, .MaxValue = 800, .DurationArray = New Integer() {180000, 240000}})

        ' Track ends at 180 s and 420 s are expected as yellow marks in columns 91 and 211 of the
        ' top ten rows, and nowhere in the neighbouring columns checked below.
        For Each x As Integer In New Integer() {91, 211}
            Assert.Contains("Y", Enumerable.Range(0, 10).Select(Function(y) Hue(shot.GetPixel(x, y))))
        Next
        For Each x As Integer In New Integer() {89, 93, 209}
            Assert.DoesNotContain("Y", Enumerable.Range(0, 10).Select(Function(y) Hue(shot.GetPixel(x, y))))
        Next
    End Sub

End Class
