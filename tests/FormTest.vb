''' <summary>
''' Each test shows its controls on a form of its own and adds the stand-in drives it needs.
''' </summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Protected ReadOnly Form As New Form With {.Width = 600, .Height = 400}

    Protected Function Show(Of T As Control)(ByVal control As T) As T
        Form.Controls.Add(control)
        Form.Show()
        Application.DoEvents()
        Return control
    End Function

    Protected Shared Function Child(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return DirectCast(parent.Controls.Find(name, True)(0), T)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        DeviceX.Devices.Clear()
    End Sub

End Class
