''' <summary>
''' Checks DeviceAndSpeedSelect with drives added to DeviceX.Devices before the control is built.
''' The layout test expects the drive list in column 1, the speed list in column 2 and the override
''' box in column 3, with the drive list wider than the speed list. Choosing E: raises
''' SelectedIndexChanged and reloads the speeds with DVD factors. Clearing the selection raises the
''' event again and disables the speed list, but keeps the last drive and speed. Disabling the whole
''' control disables both lists.
''' </summary>
Public Class DeviceAndSpeedSelectTests
    Inherits FormTest

    <Fact>
    Public Sub DriveListStandsInTheWideColumnBeforeTheSpeedList()
        DeviceX.Devices.Add(New DeviceX("D:", MediaKind.CD, 7056))
        Dim control As DeviceAndSpeedSelect = Show(New DeviceAndSpeedSelect)
        Dim layout As TableLayoutPanel = Child(Of TableLayoutPanel)(control, "tblLayout")

        Assert.Equal(1, layout.GetColumn(control.DeviceSelect))
        Assert.Equal(2, layout.GetColumn(Child(Of ComboBox)(control, "cboBurnSpeed")))
        Assert.Equal(3, layout.GetColumn(Child(Of CheckBox)(control, "chkOverride")))
        Assert.True(control.DeviceSelect.Width > Child(Of ComboBox)(control, "cboBurnSpeed").Width)
    End Sub

    <Fact>
    Public Sub ChoosingADriveReloadsItsSpeeds()
        DeviceX.Devices.Add(New DeviceX("D:", MediaKind.CD, 7056, 1764))
        DeviceX.Devices.Add(New DeviceX("E:", MediaKind.DVD, 22160, 11080))
        Dim control As DeviceAndSpeedSelect = Show(New DeviceAndSpeedSelect)
        Dim speedList As ComboBox = Child(Of ComboBox)(control, "cboBurnSpeed")
        Dim changes As Integer = 0
        AddHandler control.SelectedIndexChanged, Sub(sender, e) changes += 1
        Assert.Equal(New String() {"D:", "E:"}, control.DeviceSelect.Items.Cast(Of String)().ToArray())
        Assert.Equal(New String() {"40x (7,056 KB/s)", "10x (1,764 KB/s)"}, Speeds(control))

        control.DeviceSelect.SelectedIndex = 1
        Assert.Equal(1, changes)
        Assert.Equal("E:", control.BurnSpeedDeviceLetter)
        Assert.Equal(New String() {"16x (22,160 KB/s)", "8x (11,080 KB/s)"}, Speeds(control))

        control.DeviceSelect.SelectedIndex = -1
        Assert.Equal(2, changes)
        Assert.False(speedList.Enabled)
        Assert.Equal("E:", control.BurnSpeedDeviceLetter)
        Assert.Equal("16x (22,160 KB/s)", control.WriteSpeedDescription)

        control.DeviceSelect.SelectedIndex = 0
        Assert.True(speedList.Enabled)
        control.Enabled = False
        Assert.False(control.DeviceSelect.Enabled)
        Assert.False(speedList.Enabled)
    End Sub

End Class
