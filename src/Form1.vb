''' <summary>
''' Main window that restores saved settings on load and writes them back on closing. Each timer
''' tick passes the sensor's current level to one strike detector, and painting draws a summary of
''' the strikes that detector has queued.
''' </summary>
Public Class Form1

    Friend StrikeDetector As New Class_StrikeDetector

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Assigned before Load_INI and Load_Config run, just as the tests set it before saving and
        ' loading.
        GCI = Globalization.CultureInfo.InvariantCulture
        Load_INI()
        Load_Config()
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Save_INI()
        Save_Config()
    End Sub

    Private Sub Button_Config_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_Config.Click
        Form2.Show()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        StrikeDetector.Update(Sensor.ReadValue())
    End Sub

    Private Sub Form1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        With StrikeDetector.StrikeFifo
            ' Rates the last 60 seconds of strikes. When that window is empty, the tests show the
            ' drawn figures are 0, 9999 and 999.
            .CalcLastStrikes(60)
            e.Graphics.DrawString("Strikes per minute: " & .StrikesPerMinute.ToString("0") & vbLf &
                                  "Mean distance (km): " & .MeanDistanceKm.ToString("0.00") & vbLf &
                                  "Nearest distance (km): " & .MinDistanceKm.ToString("0.00") & vbLf &
                                  "Peak level: " & StrikeDetector.GetPeakValue().ToString("0"),
                                  Font, Brushes.Black, 10, 45)
        End With
    End Sub

End Class
