''' <summary>
''' Tests the strike detector with timed level sequences and checks the strike queue's statistics.
''' Detect puts a pulse between stretches at level 100 and reads the last 60 seconds. Other tests
''' fill a Class_StrikeFifo directly with strikes dated relative to now.
''' </summary>
Public Class StrikeTests

    Private Shared Sub Hold(ByVal detector As Class_StrikeDetector, ByVal value As Single, ByVal ms As Integer)
        Dim sw = Diagnostics.Stopwatch.StartNew()
        ' Calls Update about once per millisecond until ms have passed, so the level is held for
        ' that long.
        Do While sw.ElapsedMilliseconds < ms
            detector.Update(value)
            Threading.Thread.Sleep(1)
        Loop
    End Sub

    Private Shared Function Detect(ByVal level As Single, ByVal ms As Integer) As Class_StrikeFifo
        Dim detector As New Class_StrikeDetector
        Hold(detector, 100, 50)
        Hold(detector, level, ms)
        Hold(detector, 100, 80)
        detector.StrikeFifo.CalcLastStrikes(60)
        Return detector.StrikeFifo
    End Function

    <Fact>
    Public Sub Update_Records_A_Held_Level_As_A_Strike_At_Its_Distance()
        ' A level of 600 held for 300 ms yields one strike at 1 km. A level of 500 yields about
        ' 3.162 km.
        Dim fifo = Detect(600, 300)
        Assert.Equal(1, fifo.StrikesPerMinute)
        Assert.Equal(1, fifo.MeanDistanceKm, 2)
        Assert.Equal(3.162, Detect(500, 300).MinDistanceKm, 2)
    End Sub

    <Fact>
    Public Sub Update_Skips_A_Pulse_Of_100_ms_Or_Less()
        ' A pulse held for 60 ms is too short to be recorded.
        Assert.Equal(0, Detect(600, 60).StrikesPerMinute)
    End Sub

    Private Shared Function NewStrike(ByVal km As Single, Optional ByVal secondsAgo As Integer = 0) As Class_StrikeDetector.Strike
        Return New Class_StrikeDetector.Strike With {.StartTime = Date.Now.AddSeconds(-secondsAgo), .RawDistanceKm = km}
    End Function

    <Fact>
    Public Sub CalcLastStrikes_Counts_Only_The_Window()
        Dim fifo As New Class_StrikeFifo
        fifo.CalcLastStrikes(60)
        Assert.Equal(0, fifo.StrikesPerMinute)
        Assert.Equal(9999, fifo.MeanDistanceKm)
        Assert.Equal(999, fifo.MinDistanceKm)
        fifo.AddStrike(NewStrike(0.5, 120))
        fifo.AddStrike(NewStrike(2))
        fifo.AddStrike(NewStrike(4))
        ' The strike from 120 seconds ago falls outside the 30 s window. The two strikes inside
        ' scale to 4 per minute, with a mean of (2+4)/2 = 3 and a minimum of 2.
        fifo.CalcLastStrikes(30)
        Assert.Equal(4, fifo.StrikesPerMinute)
        Assert.Equal(3, fifo.MeanDistanceKm)
        Assert.Equal(2, fifo.MinDistanceKm)
    End Sub

    <Fact>
    Public Sub AddStrike_Keeps_Only_The_Newest_1000()
        Dim fifo As New Class_StrikeFifo
        fifo.AddStrike(NewStrike(0.5))
        For i As Integer = 1 To 1000
            fifo.AddStrike(NewStrike(10))
        Next
        fifo.CalcLastStrikes(60)
        ' After 1001 adds, the oldest strike (0.5 km) has been dropped, so the minimum is 10.
        Assert.Equal(1000, fifo.StrikesPerMinute)
        Assert.Equal(10, fifo.MinDistanceKm)
    End Sub

End Class
