Module Utils

    Friend Language As String = ""

    Friend ReadOnly OperatingSystemIsWindows As Boolean = (IO.Path.DirectorySeparatorChar = "\"c)

    ''' <summary>
    ''' Callers build paths with "\"; the result uses the platform's own separator. Ext is appended
    ''' to the name.
    ''' </summary>
    Friend Function PlatformAdjustedFileName(ByVal name As String, ByVal ext As String) As String
        Return (name & ext).Replace("\"c, IO.Path.DirectorySeparatorChar)
    End Function

End Module
