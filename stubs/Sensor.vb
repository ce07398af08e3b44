' Stand-in for the lightning sensor's receiver, a device these machines lack. A background thread
' reads standard input, one signal level a line (0 to 1000), and keeps the latest; with no input
' the level stays 0.
Friend Class Sensor

    Private Shared Level As Single

    Shared Sub New()
        Dim reader As New Threading.Thread(Sub()
                                               Dim s As String = Console.ReadLine()
                                               Do While s IsNot Nothing
                                                   Level = Val_Single(s)
                                                   s = Console.ReadLine()
                                               Loop
                                           End Sub)
        reader.IsBackground = True
        reader.Start()
    End Sub

    Friend Shared Function ReadValue() As Single
        Return Level
    End Function

End Class
