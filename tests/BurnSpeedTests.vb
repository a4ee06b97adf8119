Imports System.Reflection
Imports CDBurnerXP.Burning

Public Class BurnSpeedTests
    Inherits FormTest

    ''' <summary>
    ''' The control is shown before it gets a drive, so its list is filled by setting
    ''' BurnSpeedDevice on a visible control.
    ''' </summary>
    Private Function ShowWith(ByVal device As DeviceX) As CDBBurnSpeed
        Dim control As CDBBurnSpeed = Show(New CDBBurnSpeed)
        control.BurnSpeedDevice = device
        Return control
    End Function

    <Fact>
    Public Sub ListsDriveSpeedsFastestFirstAndSelectsTheFastest()
        Dim control As CDBBurnSpeed = Show(New CDBBurnSpeed)
        Dim raised As SpeedChangeEventArgs = Nothing
        AddHandler control.SpeedChanged, Sub(sender, e) raised = e
        ' The speeds come unsorted and 7056 appears twice. The expected list runs fastest first
        ' with 7056 only once, and each entry gives its x-factor (7056 / 176.4 = 40) and its KB/s.
        control.BurnSpeedDevice = New DeviceX("D:", MediaKind.CD, 7056, 4234, 7056, 1764)

        Assert.Equal(New String() {"40x (7,056 KB/s)", "24x (4,234 KB/s)", "10x (1,764 KB/s)"}, Speeds(control))
        Assert.Equal("40x (7,056 KB/s)", raised.speedDescription)
        Assert.Equal(7056, raised.speedLongValue)
        Assert.Equal("40x (7,056 KB/s)", control.WriteSpeedDescription)
        Assert.Equal(7056, control.WriteSpeedLongValue)
    End Sub

    <Fact>
    Public Sub OverrideListsStepsOfTwoDownToOneAndSelectsTheFastest()
        Dim control As CDBBurnSpeed = ShowWith(New DeviceX("D:", MediaKind.CD, 7056, 1764))
        ' The slower speed is selected first, so the assertions below show that checking the
        ' override moves the choice back to the fastest.
        Child(Of ComboBox)(control, "cboBurnSpeed").SelectedIndex = 1

        Child(Of CheckBox)(control, "chkOverride").Checked = True

        Assert.True(control.BurnSpeedCheckBoxChecked)
        Dim list As String() = Speeds(control)
        ' With override on, the list steps down by 2x from 40x to 2x (20 entries) and ends with
        ' 1x, for 21 entries in all. Each KB/s value is 176 times its factor, so 40x is 7,040
        ' rather than 7,056.
        Assert.Equal(21, list.Length)
        Assert.Equal("40x (7,040 KB/s)", list(0))
        Assert.Equal("38x (6,688 KB/s)", list(1))
        Assert.Equal("2x (352 KB/s)", list(19))
        Assert.Equal("1x (176 KB/s)", list(20))
        Assert.Equal(7040, control.WriteSpeedLongValue)
    End Sub

    <Fact>
    Public Sub OverrideFromAnOddMaximumReachesOneOnce()
        Dim control As CDBBurnSpeed = ShowWith(New DeviceX("D:", MediaKind.CD, 4410))
        control.BurnSpeedCheckBoxChecked = True

        Dim list As String() = Speeds(control)
        ' 4410 KB/s is 25x. Steps of 2 give 25 down to 3 (12 entries), and 1x is added once at the
        ' end, for 13.
        Assert.Equal(13, list.Length)
        Assert.Equal("25x (4,400 KB/s)", list(0))
        Assert.Equal("3x (528 KB/s)", list(11))
        Assert.Equal("1x (176 KB/s)", list(12))
    End Sub

    <Fact>
    Public Sub LastWriteSpeedSelectsAnExactMatchOnly()
        Dim control As CDBBurnSpeed = ShowWith(New DeviceX("D:", MediaKind.CD, 7056, 4234, 1764))

        control.SetLastWriteSpeed = 4234
        Assert.Equal(4234, control.WriteSpeedLongValue)

        ' 4233 matches no listed speed, so 4234 stays selected.
        control.SetLastWriteSpeed = 4233
        Assert.Equal(4234, control.WriteSpeedLongValue)
    End Sub

    <Fact>
    Public Sub MaximumEntryForOtherDiscsAndForDrivesWithoutSpeeds()
        Dim other As CDBBurnSpeed = ShowWith(New DeviceX("D:", MediaKind.Other, 7056, 4234))
        ' A disc that is neither a CD nor a DVD gets a single Maximum entry worth the drive's top
        ' speed. A drive with no speeds gives 0, which is what GetMaxWriteSpeed returns for an
        ' empty list.
        Assert.Equal(New String() {"Maximum"}, Speeds(other))
        Assert.Equal(7056, other.WriteSpeedLongValue)

        Dim noSpeeds As CDBBurnSpeed = ShowWith(New DeviceX("E:", MediaKind.CD))
        Assert.Equal(New String() {"Maximum"}, Speeds(noSpeeds))
        Assert.Equal(0, noSpeeds.WriteSpeedLongValue)
    End Sub

    <Fact>
    Public Sub DiscChangeReloadsOnTheUIThreadAndSparesDisposedControls()
        Dim drive As New DeviceX("D:", MediaKind.CD, 7056)
        Dim control As CDBBurnSpeed = ShowWith(drive)
        drive.Media = MediaKind.DVD
        drive.WriteSpeeds(0) = 22160

        ' The report is raised on a pool thread and the test waits for it to finish. The old
        ' description still shows until DoEvents runs the update that was queued for the UI
        ' thread.
        Threading.Tasks.Task.Run(Sub() CDNotifier.Instance.ReportMediaInserted("D:")).Wait()
        Assert.Equal("40x (7,056 KB/s)", control.WriteSpeedDescription)
        Application.DoEvents()
        Assert.Equal("16x (22,160 KB/s)", control.WriteSpeedDescription)

        drive.Media = MediaKind.None
        Threading.Tasks.Task.Run(Sub() CDNotifier.Instance.ReportMediaRemoved("D:")).Wait()
        Application.DoEvents()
        Assert.Equal("Maximum", control.WriteSpeedDescription)

        Dim disposed As New CDBBurnSpeed
        disposed.Dispose()
        For Each name As String In New String() {"MediaInsertedEvent", "MediaRemovedEvent"}
            ' MediaInsertedEvent and MediaRemovedEvent are the hidden fields Visual Basic creates
            ' behind the two events. Reading them shows that the live control is still subscribed
            ' and the disposed one is not.
            Dim handlers As [Delegate] = GetType(CDNotifier).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(CDNotifier.Instance)
            Assert.Contains(handlers.GetInvocationList(), Function(d) d.Target Is control)
            Assert.DoesNotContain(handlers.GetInvocationList(), Function(d) d.Target Is disposed)
        Next
    End Sub

End Class
