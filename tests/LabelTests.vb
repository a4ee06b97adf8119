''' <summary>
''' Draws a CDBLabel with DrawToBitmap and expects a black corner and more than 20 gold pixels of
''' status text. It then checks that disposing the label turns OccasionalUpdate back off.
''' </summary>
Public Class LabelTests
    Inherits FormTest

    <Fact>
    Public Sub StatusTextIsDrawnInGoldOnBlack()
        Dim label As CDBLabel = Show(New CDBLabel)
        label.StatusText = "Writing"
        Dim bmp As Bitmap = Draw(label)

        Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(2, 2).ToArgb())
        Dim gold As Integer = 0
        For x As Integer = 0 To bmp.Width - 1
            For y As Integer = 0 To bmp.Height - 1
                Dim c As Color = bmp.GetPixel(x, y)
                If c.R > 200 AndAlso c.G > 150 AndAlso c.B < 50 Then gold += 1
            Next
        Next
        Assert.True(gold > 20)

        ' Disposing the label stops its refresh timer.
        label.OccasionalUpdate = True
        label.Dispose()
        Assert.False(label.OccasionalUpdate)
    End Sub

End Class
