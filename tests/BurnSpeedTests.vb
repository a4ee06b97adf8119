Public Class BurnSpeedTests
    Implements IDisposable

    Private ReadOnly m_Form As New Form

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Form.Dispose()
        DeviceX.Devices.Clear()
    End Sub

    Private Function Show(ByVal device As DeviceX) As CDBBurnSpeed
        Dim control As New CDBBurnSpeed
        m_Form.Controls.Add(control)
        m_Form.Show()
        control.BurnSpeedDevice = device
        Application.DoEvents()
        Return control
    End Function

    Private Shared Function Descriptions(ByVal control As CDBBurnSpeed) As String()
        Dim combo As ComboBox = DirectCast(control.Controls(0).Controls("cboBurnSpeed"), ComboBox)
        Dim list As New List(Of String)
        For Each item As BurnSpeed In combo.Items
            list.Add(item.SpeedDescription)
        Next
        Return list.ToArray()
    End Function

    <Fact>
    Public Sub ListsDriveSpeedsFastestFirstAndSelectsTheFastest()
        Dim control As New CDBBurnSpeed
        Dim raised As SpeedChangeEventArgs = Nothing
        AddHandler control.SpeedChanged, Sub(sender, e) raised = e
        m_Form.Controls.Add(control)
        m_Form.Show()
        control.BurnSpeedDevice = New DeviceX("D:", MediaKind.CD, 7056, 4234, 7056, 1764)

        Assert.Equal(New String() {"40x (7,056 KB/s)", "24x (4,234 KB/s)", "10x (1,764 KB/s)"}, Descriptions(control))
        Assert.Equal("40x (7,056 KB/s)", raised.speedDescription)
        Assert.Equal(7056, raised.speedLongValue)
        Assert.Equal("40x (7,056 KB/s)", control.WriteSpeedDescription)
        Assert.Equal(7056, control.WriteSpeedLongValue)
    End Sub

End Class
