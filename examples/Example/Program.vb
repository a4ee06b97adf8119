''' <summary>
''' Shows one of each control on a form. The two drives are stand-ins from stubs/NMSDVDXLib.
''' </summary>
Module Program

    Sub Main()
        ' Drives are added to the shared DeviceX.Devices list before the form is built, because
        ' DeviceSelect reads that list only in its constructor. This drive holds a CD, so each
        ' KB/s speed is divided by 176.4: 7056 is 40x and 1764 is 10x.
        DeviceX.Devices.Add(New DeviceX("D:", MediaKind.CD, 7056, 5645, 4234, 1764))
        ' On a DVD, 1x is 1385 KB/s, so 22160 shows as 16x and 3324 rounds to 2.4x.
        DeviceX.Devices.Add(New DeviceX("E:", MediaKind.DVD, 22160, 11080, 5540, 3324))
        Application.Run(New ExampleForm)
    End Sub

End Module

Public Class ExampleForm
    Inherits Form

    Public Sub New()
        Text = "Controls"
        ClientSize = New Size(860, 440)
        Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        Controls.Add(panel)

        panel.Controls.Add(New CDBBurnSpeed With {.BurnSpeedDevice = DeviceX.Devices(0)})
        panel.Controls.Add(New DeviceAndSpeedSelect)

        Dim chart As New CDBChart With {.MaxValue = 700, .ChartTitle = "Disc"}
        chart.Pies.Add(New MyPie(Color.Red, 350))
        chart.Pies.Add(New MyPie(Color.Blue, 150))
        panel.Controls.Add(chart)

        Dim scroller As New CDBScroller With {.ForeColor = Color.Navy}
        panel.Controls.Add(scroller)
        AddHandler Load, Sub() scroller.StartScroll()

        ' 3725 s elapsed reads 62:05. A click switches to the remaining 4800 - 3725 = 1075 s,
        ' shown as 17:55.
        Dim timer As New CDBTimer With {.TotalTimeInSeconds = 4800, .CurrentTimeInSeconds = 3725, .Height = 48}
        panel.Controls.Add(timer)

        Dim dataBar As New CDBSizebar With {.OnDiscValue = 300, .BarValue = 400, .OverDiscValue = 700, .MaxValue = 800}
        panel.Controls.Add(dataBar)
        ' DurationArray holds track lengths in milliseconds, here 3 and 4 minutes.
        Dim audioBar As New CDBSizebar With {.DiscType = CDBSizebar.enmDiscType.AudioDisc, .BarValue = 422, _
            .OverDiscValue = 480, .MaxValue = 600, .DurationArray = New Integer() {180000, 240000}}
        panel.Controls.Add(audioBar)

        panel.Controls.Add(New CDBLabel With {.StatusText = "Writing track 1 of 2", .Width = 200})
        Dim strip As New CDBText With {.Texts = "Writing the lead-in", .TextsColor = Color.Black}
        panel.Controls.Add(strip)
        strip.StartScroller()
    End Sub

End Class
