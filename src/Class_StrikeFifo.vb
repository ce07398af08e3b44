''' <summary>
''' Holds the most recent strikes, at most 1000, and on request summarizes those begun within a
''' given number of seconds. CalcLastStrikes stores the rate and the mean and minimum distances in
''' fields that callers read after calling it.
''' </summary>
Public Class Class_StrikeFifo
    Friend StrikesPerMinute As Single
    Friend MeanDistanceKm As Single
    Friend MinDistanceKm As Single

    Private fifo As Queue(Of Class_StrikeDetector.Strike)

    Public Sub New()
        fifo = New Queue(Of Class_StrikeDetector.Strike)
    End Sub

    Friend Sub AddStrike(ByVal s As Class_StrikeDetector.Strike)
        fifo.Enqueue(s)
        If fifo.Count > 1000 Then
            fifo.Dequeue()
        End If
    End Sub


    Friend Sub CalcLastStrikes(ByVal seconds As Single)
        Dim count As Integer, MinDistance As Single
        Dim sumDistance As Single

        Dim enume = fifo.GetEnumerator()
        count = 0
        MinDistance = 999
        sumDistance = 0
        Do While enume.MoveNext()
            Dim s = enume.Current
            Dim elapsed = Date.Now.Subtract(s.StartTime)
            If elapsed.TotalSeconds <= seconds Then
                count += 1
                sumDistance += s.RawDistanceKm
                If s.RawDistanceKm < MinDistance Then
                    MinDistance = s.RawDistanceKm
                End If
            End If
        Loop

        ' Scales the window count to a per-minute rate: 5 strikes in 30 seconds give 10.
        StrikesPerMinute = (count * 60) / seconds
        ' With no strike in the window, the mean becomes 9999 and the minimum keeps its starting
        ' 999.
        If count > 0 Then
            MeanDistanceKm = sumDistance / count
        Else
            MeanDistanceKm = 9999
        End If
        MinDistanceKm = MinDistance
    End Sub

End Class
