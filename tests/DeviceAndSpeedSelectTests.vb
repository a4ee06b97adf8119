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

End Class
