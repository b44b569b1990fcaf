''' <summary>
''' Checks the clock by reading single pixels of a white 200×200 face: a hand is found by its colour
''' at a point along its direction, and a missing hand by white. It also checks that the clock
''' follows system time while messages are pumped, until a time is set.
''' </summary>
Public Class Clox0rTests
    Private Shared Function DrawAt(clock As Clox0r) As Bitmap
        Dim face As New Bitmap(200, 200)
        Using surface As Graphics = Graphics.FromImage(face)
            surface.Clear(Color.White)
            ' Every face is drawn at 3:00:30, so the hour hand points to 3 and the second hand to
            ' 6, while the minute hand sits 3° past 12 (half a minute at 6° per minute).
            clock.Time = New TimeSpan(3, 0, 30)
            clock.Draw(surface)
        End Using
        Return face
    End Function

    <Fact>
    Public Sub DrawsEachHandWhereItsTimePoints()
        Dim clock As New Clox0r(New Point(100, 100), 80)
        Dim face As Bitmap = DrawAt(clock)
        Assert.Equal(Color.Red.ToArgb(), face.GetPixel(140, 100).ToArgb())
        ' Fifty pixels above the centre, a 3° lean puts the minute hand about 2.6 px to the right,
        ' hence x 103.
        Assert.Equal(Color.Blue.ToArgb(), face.GetPixel(103, 50).ToArgb())
        Assert.Equal(Color.Green.ToArgb(), face.GetPixel(100, 160).ToArgb())

        clock.Reflected = True
        face = DrawAt(clock)
        Assert.Equal(Color.Red.ToArgb(), face.GetPixel(60, 100).ToArgb())
        Assert.Equal(Color.White.ToArgb(), face.GetPixel(140, 100).ToArgb())

        Dim noSeconds As New Clox0r(New Rectangle(0, 0, 200, 200), False)
        noSeconds.SetHandColors(Brushes.Red, Brushes.Blue, Brushes.Green)
        face = DrawAt(noSeconds)
        Assert.Equal(Color.Red.ToArgb(), face.GetPixel(140, 100).ToArgb())
        ' Without a second hand, the point where it would point at 30 seconds stays white.
        Assert.Equal(Color.White.ToArgb(), face.GetPixel(100, 160).ToArgb())
    End Sub

    <Fact>
    Public Sub FollowsTheSystemTimeUntilTimeIsSet()
        Dim clock As New Clox0r(New Point(100, 100), 80)
        Dim updates As Integer = 0
        AddHandler clock.UpdateAvailable, Sub() updates += 1
        clock.FollowSystemTime = True
        Dim deadline As Date = Now.AddSeconds(3)
        Do While updates = 0 AndAlso Now < deadline
            Application.DoEvents()
        Loop
        Assert.True(updates > 0)
        ' The time is expected in whole seconds and no more than 1.5 s behind the system clock.
        Assert.Equal(0, clock.Time.Ticks Mod TimeSpan.TicksPerSecond)
        Assert.InRange((Now.TimeOfDay - clock.Time).TotalSeconds, 0, 1.5)

        clock.Time = New TimeSpan(1, 2, 3)
        updates = 0
        deadline = Now.AddSeconds(1.5)
        Do While Now < deadline
            Application.DoEvents()
        Loop
        Assert.Equal(0, updates)
        Assert.Equal(New TimeSpan(1, 2, 3), clock.Time)
    End Sub
End Class
