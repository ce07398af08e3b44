''' <summary>
''' Turns a stream of signal samples, passed one at a time to Update, into discrete strikes. A
''' sample at or above the adaptive threshold MinValue opens a strike, and the first sample below it
''' after 50 ms closes it. The strike's mean is mapped to a distance by CalcRawDistance. Strikes
''' lasting over 100 ms play a click chosen by distance and are queued in StrikeFifo. The highest
''' sample is held until GetPeakValue reads it.
''' </summary>
Public Class Class_StrikeDetector

#Region "Declares"
    ''' <summary>
    ''' Reused for every strike: only StartTime and MeanValue are reset when a new one begins, and
    ''' being a Structure it is copied into the queue.
    ''' </summary>
    Dim LastStrike As Strike
    Friend MinValue As Single = 200
    Friend StrikeFifo As New Class_StrikeFifo

    Private PeakValue As Single
    Private StrikeFinished As Boolean = True

    Friend Structure Strike
        Dim StartTime As Date
        Dim TotalTime As TimeSpan

        Dim MeanValue As Single
        Dim RawDistanceKm As Single
    End Structure
#End Region

#Region "Get_Peak"
    Friend Function GetPeakValue() As Single
        GetPeakValue = PeakValue
        ' Reading clears the peak, so each call returns the maximum since the previous call.
        PeakValue = 0
    End Function
#End Region

#Region "Update Strike"
    Friend Sub Update(ByVal value As Single)
        ' The threshold drifts slowly toward value + 30: with MinValue 200, a sample of 170 leaves
        ' it unchanged and one of 270 raises it by 0.01.
        MinValue += (value - MinValue + 30) * 0.0001F

        Form1.Text = MinValue.ToString
        Form1.Invalidate()

        If value > PeakValue Then PeakValue = value


        Dim Now = Date.Now
        Dim elapsed = Now.Subtract(LastStrike.StartTime)

        ' Only the first 50 ms of a strike update its mean, as an exponential average giving each
        ' new sample a weight of 0.1.
        If elapsed.TotalMilliseconds < 50 Then
            If value > MinValue Then LastStrike.MeanValue = LastStrike.MeanValue + (value - LastStrike.MeanValue) * 0.1F
        Else
            If value >= MinValue Then
                If StrikeFinished Then
                    LastStrike.StartTime = Now
                    LastStrike.MeanValue = value
                    StrikeFinished = False
                End If

            ElseIf StrikeFinished = False Then
                StrikeFinished = True

                LastStrike.TotalTime = elapsed

                LastStrike.RawDistanceKm = CalcRawDistance(LastStrike.MeanValue)

                If LastStrike.TotalTime.TotalMilliseconds > 100 Then
                    PlayStrikeSound()
                    StrikeFifo.AddStrike(LastStrike)
                End If
            End If

        End If
    End Sub


    Private Sub PlayStrikeSound()
        If LastStrike.RawDistanceKm > 100 Then
            My.Computer.Audio.Play(My.Resources.Click1, AudioPlayMode.Background)
        ElseIf LastStrike.RawDistanceKm >= 30 Then
            My.Computer.Audio.Play(My.Resources.Click3, AudioPlayMode.Background)
        ElseIf LastStrike.RawDistanceKm >= 10 Then
            My.Computer.Audio.Play(My.Resources.Click5, AudioPlayMode.Background)
        ElseIf LastStrike.RawDistanceKm >= 3 Then
            My.Computer.Audio.Play(My.Resources.Click6, AudioPlayMode.Background)
        Else
            My.Computer.Audio.Play(My.Resources.Click7, AudioPlayMode.Background)
        End If
    End Sub
#End Region

#Region "Distance calc"
    ''' <summary>
    ''' Each 200 drop in value multiplies the distance by ten, so 500 gives 10^0.5, about 3.16 km.
    ''' </summary>
    Private Function CalcRawDistance(ByVal value As Single) As Single
        ' 1000 ---> 0.01 Km 
        '  800 ---> 0.10 Km
        '  600 ---> 1.00 Km
        '  400 ---> 10.00 Km
        '  200 ---> 100.00 Km
        '  0   ---> 1000.00 Km   

        Return Math.Pow(10, (1000 - value) / 200 - 2)

    End Function
#End Region
End Class
