''' <summary>
''' Two xUnit tests check the WinForms program: one starts the built executable under mono and
''' expects it to still be running after five seconds; the other shows Form1, clicks Button1, copies
''' PictureBox1 from the screen and checks black axis pixels and the red curve's row in three
''' columns, found by RedRow.
''' </summary>
Public Class Form1Tests

    <Fact>
    Public Sub ProgramStartsAndKeepsRunning()
        Dim exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VBDSGE02.exe")
        Dim program As Process = Process.Start("mono", """" & exe & """")
        Try
            ' WaitForExit returns False on timeout, so the test passes only if the process lives
            ' past 5000 ms.
            Assert.False(program.WaitForExit(5000), "VBDSGE02.exe ended at start")
        Finally
            ' Kill sits in Finally so the process is stopped even when the assert fails.
            If Not program.HasExited Then program.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub Button1DrawsTheLabourPathAndAxes()
        Dim form As New VBDSGE02.Form1
        form.Show()
        ' Pumping messages for about one second lets the form paint before the click.
        For i As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Next
        CType(form.Controls("Button1"), Button).PerformClick()
        Application.DoEvents()
        Threading.Thread.Sleep(500)
        Dim box As Control = form.Controls("PictureBox1")
        Dim shot As New Bitmap(box.Width, box.Height)
        Using screen As Graphics = Graphics.FromImage(shot)
            ' CopyFromScreen reads real screen pixels, so the form must be visible and uncovered,
            ' and the capture must happen before Close.
            screen.CopyFromScreen(box.PointToScreen(Point.Empty), Point.Empty, box.Size)
        End Using
        form.Close()

        Assert.Equal(Color.Black.ToArgb(), shot.GetPixel(150, 100).ToArgb())
        Assert.Equal(Color.Black.ToArgb(), shot.GetPixel(0, 150).ToArgb())
        ' The labour path starts at its lowest value (y = 100), is halfway up by x = 30 and reaches the top.
        Assert.InRange(RedRow(shot, 1), 90, 100)
        Assert.InRange(RedRow(shot, 30), 40, 60)
        ' Math.Min keeps the column inside narrow boxes; for a box 297 or wider it checks x = 295.
        Assert.InRange(RedRow(shot, Math.Min(box.Width, 297) - 2), 0, 3)
    End Sub

    Private Function RedRow(ByVal shot As Bitmap, ByVal x As Integer) As Integer
        For y As Integer = 0 To shot.Height - 1
            Dim c As Color = shot.GetPixel(x, y)
            ' Scanning downward returns the topmost strong red pixel; -1 means none, which fails
            ' every InRange check.
            If c.R > 200 AndAlso c.G < 100 AndAlso c.B < 100 Then Return y
        Next
        Return -1
    End Function

End Class
