''' <summary>
''' Each test shows its controls on a form of its own and adds the stand-in drives it needs.
''' </summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Protected ReadOnly Form As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0), .Size = New Size(600, 400)}

    Protected Function Show(Of T As Control)(ByVal control As T) As T
        Form.Controls.Add(control)
        Form.Show()
        Application.DoEvents()
        Return control
    End Function

    Protected Shared Function Child(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return DirectCast(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' The descriptions in a burn speed list, in their order.
    ''' </summary>
    Protected Shared Function Speeds(ByVal control As CDBBurnSpeed) As String()
        Dim list As New List(Of String)
        For Each speed As BurnSpeed In Child(Of ComboBox)(control, "cboBurnSpeed").Items
            list.Add(speed.SpeedDescription)
        Next
        Return list.ToArray()
    End Function

    ''' <summary>
    ''' What the control paints in OnPaint.
    ''' </summary>
    Protected Shared Function Draw(ByVal control As Control) As Bitmap
        Dim bmp As New Bitmap(control.Width, control.Height)
        control.DrawToBitmap(bmp, New Rectangle(Point.Empty, control.Size))
        Return bmp
    End Function

    ''' <summary>
    ''' What the shown control has on the screen, for the controls that paint straight onto their
    ''' window.
    ''' </summary>
    Protected Shared Function Capture(ByVal control As Control) As Bitmap
        Application.DoEvents()
        Dim bmp As New Bitmap(control.Width, control.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.CopyFromScreen(control.PointToScreen(Point.Empty), Point.Empty, control.Size)
        End Using
        Return bmp
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        DeviceX.Devices.Clear()
    End Sub

End Class
