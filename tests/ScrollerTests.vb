''' <summary>
''' Runs a CDBScroller after StartScroll and follows the first row of dark ink in its drawn picture
''' as the timer ticks. It also reads the credit lines the control puts in its
''' AccessibleDescription.
''' </summary>
Public Class ScrollerTests
    Inherits FormTest

    ''' <summary>
    ''' The first row with dark ink, or -1 when nothing is drawn.
    ''' </summary>
    Private Shared Function FirstInkRow(ByVal control As Control) As Integer
        Dim bmp As Bitmap = Draw(control)
        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1 Step 2
                If bmp.GetPixel(x, y).R < 128 Then Return y
            Next
        Next
        Return -1
    End Function

    <Fact>
    Public Sub CreditsScrollUpBySteppingAndStartAgainAtTheBottom()
        Dim scroller As CDBScroller = Show(New CDBScroller With {.ForeColor = Color.Black, .BackColor = Color.White, _
            .CDBXPTeam = "Team", .Contributors = "Helpers", .Translators = "Languages", .SpecialThanks = "Thanks", _
            .Stepping = 60, .UpdateSpeed = 100})
        scroller.StartScroll()

        ' The credits are joined by line breaks. The first line is skipped, and the rest must be
        ' the four given sections set among fixed lines, ending with an empty line.
        Dim lines As String() = scroller.AccessibleDescription.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
        Assert.Equal(New String() {"Team", "Lead developer", "Developer", "Web and support", _
            "Helpers", "Controls", "Artwork", "Languages", "German", "French", "Spanish", "Thanks", "Testers", _
            "Users who sent reports", "This program is free of charge.", "All names and marks belong to their owners.", ""}, _
            lines.Skip(1).ToArray())

        Dim rows As New List(Of Integer) From {FirstInkRow(scroller)}
        Dim watch As Stopwatch = Stopwatch.StartNew()
        ' A row is recorded only when it differs from the last one. The loop stops after 8 s, or
        ' once there are at least three rows and the first row seen after scrolling began has come
        ' back.
        Do While watch.ElapsedMilliseconds < 8000 AndAlso (rows.Count < 3 OrElse rows.LastIndexOf(rows(1)) = 1)
            Application.DoEvents()
            Dim row As Integer = FirstInkRow(scroller)
            If row <> rows(rows.Count - 1) Then rows.Add(row)
        Loop

        ' Nothing is drawn at the start, and each step moves the text up by Stepping (60 px). The
        ' area goes blank once the text has left, and the text then starts again at the row where
        ' it first appeared.
        Assert.Equal(-1, rows(0))
        Assert.Equal(rows(1) - 60, rows(2))
        Assert.Equal(-1, rows(rows.Count - 2))
        Assert.Equal(rows(1), rows(rows.Count - 1))
    End Sub

End Class
