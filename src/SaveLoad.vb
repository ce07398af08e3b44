''' <summary>
''' Saves and restores two windows' positions, sizes and states and a language setting as padded
''' "name=value" lines in an _INI.txt file in the startup folder, and saves and restores the text of
''' Form2.RTB in a _Config.txt file there. Save_INI builds lines with TabString. Load_INI splits
''' each line with ExtractParamName, parses values with the Val_ helpers, then clamps both forms
''' into the union of all screen working areas held in SB. Load_Config falls back to the
''' ConfigDefaults resource when its file is absent. Title, extension and existence helpers sit
''' beside these routines.
''' </summary>
Module SaveLoad

    Friend EventsAreEnabled As Boolean
    ''' <summary>
    ''' Culture that TabString passes to Double.ToString. On reading, Val_Single and Val_Double
    ''' accept either a comma or a dot as the decimal separator.
    ''' </summary>
    Friend GCI As System.Globalization.CultureInfo

#Region "  AppTitleAndVersion, GetExtension, RemoveExtension, FileExists, FolderExists"
    Friend Function AppTitleAndVersion(Optional ByVal Title As String = "") As String
        If Title = "" Then Title = Replace(My.Application.Info.AssemblyName, "_", " ")
        Dim v() As String = Split(My.Application.Info.Version.ToString, ".")
        Return Title & " - V" & v(0) & "." & v(1)
    End Function

    Function GetExtension(ByVal str As String) As String
        ' Any error ends the function and returns Nothing rather than raising it;
        ' "C:\Data\File.TXT" gives ".txt".
        On Error Resume Next
        Return LCase(System.IO.Path.GetExtension(str))
    End Function
    Function RemoveExtension(ByVal str As String) As String
        On Error Resume Next
        ' Rebuilds the path from its folder and its extensionless name joined by a backslash, so
        ' "C:\a\b.txt" becomes "C:\a\b" before platform adjustment.
        Return PlatformAdjustedFileName(System.IO.Path.GetDirectoryName(str) & "\" & System.IO.Path.GetFileNameWithoutExtension(str), "")
    End Function

    Public Function FileExists(ByVal fileName As String) As Boolean
        Return My.Computer.FileSystem.FileExists(fileName)
    End Function
    Public Function FolderExists(ByVal FolderName As String) As Boolean
        ' Strings under two characters are rejected before any file system call.
        If FolderName.Length < 2 Then Return False
        If OperatingSystemIsWindows Then
            ' Lowercasing lets "C:\" match, but only a bare root with its backslash is caught;
            ' "c:" falls through to DirectoryExists.
            FolderName = LCase(FolderName)
            Select Case FolderName
                Case "a:\", "b:\", "c:\", "d:\", "e:\", "f:\", "g:\", "h:\", "i:\", "j:\", "k:\"
                    ' avoid pop-up window asking for re-insert USB
                    Return True
            End Select
        End If
        Return My.Computer.FileSystem.DirectoryExists(FolderName)
    End Function
#End Region

#Region "  Form Rectangle"
    Friend Sub LimitFormPosition(ByVal f As Form)
        If f.WindowState <> FormWindowState.Normal Then Return
        GetMaxScreenBounds()
        EnsureFormVisible(f)
    End Sub
    ''' <summary>
    ''' Union of the screens' working areas. It starts as the empty rectangle at (0,0), so the union
    ''' also includes the origin.
    ''' </summary>
    Dim SB As Rectangle
    Private Sub GetMaxScreenBounds()
        ' Unify the WorkingAreas of all screens
        For Each s As Screen In Screen.AllScreens
            SB = Rectangle.Union(SB, s.WorkingArea)
        Next
    End Sub
    Private Sub EnsureFormVisible(ByVal frm As Form)
        With frm
            ' Size is clamped between 32x24 and the union size. Position then keeps at least 50 px
            ' inside the right edge and 100 px inside the left. With SB at 0,0,1920x1080 and a
            ' form 400 wide at Left -900, Left becomes Max(-900, 100-400) = -300.
            .Width = Math.Min(.Width, SB.Width)
            .Height = Math.Min(.Height, SB.Height)
            .Width = Math.Max(.Width, 32)
            .Height = Math.Max(.Height, 24)
            .Left = Math.Min(.Left, SB.Right - 50)
            .Top = Math.Min(.Top, SB.Bottom - 100)
            .Left = Math.Max(.Left, SB.Left + 100 - .Width)
            .Top = Math.Max(.Top, SB.Top - 10)
        End With
    End Sub
    Friend Function GetFormRectangle(ByVal frm As Form) As Rectangle
        ' A minimized or maximized form reports its RestoreBounds, so the saved values describe
        ' its normal-state rectangle.
        If frm.WindowState = FormWindowState.Normal Then Return frm.Bounds
        Return frm.RestoreBounds
    End Function
#End Region

#Region "  TabString, String to Number"
    Private Function TabString(ByVal Name As String, Optional ByVal Value As Double = Double.NaN, Optional ByVal fmt As String = "") As String
        ' Pads so values line up after a 22-character name column; "Form1_Top" (9 characters) gets
        ' 13 spaces after "=". A NaN value returns the bare name with no "=". Integer arguments
        ' such as rect.Top also land in this Double overload.
        Dim Sp As Integer = Math.Max(0, 22 - Name.Length)
        If Double.IsNaN(Value) Then Return Name
        Return Name & "=" & StrDup(Sp, " ") & Value.ToString(fmt, GCI)
    End Function
    Private Function TabString(ByVal Name As String, ByVal Value As Boolean) As String
        Dim Sp As Integer = Math.Max(0, 22 - Name.Length)
        Return Name & "=" & StrDup(Sp, " ") & Value.ToString
    End Function
    Private Function TabString(ByVal Name As String, ByVal Value As String) As String
        Dim Sp As Integer = Math.Max(0, 22 - Name.Length)
        Return Name & "=" & StrDup(Sp, " ") & Value
    End Function

    Friend Function Val_Single(ByVal l As String) As Single
        ' Val only treats a dot as a decimal point, so commas are swapped first: "1,5" gives 1.5.
        Return CSng(Val(l.Replace(",", ".")))
    End Function
    Friend Function Val_Double(ByVal l As String) As Double
        Return Val(l.Replace(",", "."))
    End Function
    Friend Function Val_Int(ByVal l As String) As Integer
        ' Commas are not replaced here, so "1,5" gives 1. CInt rounds halves to even, so "2.5"
        ' gives 2.
        Return CInt(Val(l))
    End Function
    ''' <summary>
    ''' Splits at the first "=" and returns the trimmed name, leaving the trimmed value in s through
    ''' ByRef. "Form1_Top=   120" returns "Form1_Top" with s = "120". A line without "=" becomes the
    ''' name and s is emptied.
    ''' </summary>
    Friend Function ExtractParamName(ByRef s As String) As String
        Dim i As Integer = InStr(s, "=")
        If i > 0 Then
            ExtractParamName = Trim(Left(s, i - 1))
            s = Trim(Mid(s, i + 1))
        Else
            ExtractParamName = Trim(s)
            s = ""
        End If
    End Function
#End Region

#Region "  Save Load INI"
    Private Function AssemblyName() As String
        Return System.Reflection.Assembly.GetExecutingAssembly.GetName().Name
    End Function

    Friend Sub Save_INI()
        Dim f_name As String = PlatformAdjustedFileName(Application.StartupPath & "\" & AssemblyName() & "_INI.txt", "")
        Dim F_Write As System.IO.StreamWriter = Nothing

        Try
            F_Write = System.IO.File.CreateText(f_name)

            F_Write.WriteLine("")
            F_Write.WriteLine("===========================================")
            F_Write.WriteLine(" Program Params")
            F_Write.WriteLine("===========================================")

            ' ---------------------------------  Form1
            Dim rect As Rectangle = GetFormRectangle(Form1)
            F_Write.WriteLine(TabString("Form1_Top", rect.Top))
            F_Write.WriteLine(TabString("Form1_Left", rect.Left))
            ' Window state is written as its integer value, and Load_INI casts it back.
            F_Write.WriteLine(TabString("Form1_WindowState", CInt(Form1.WindowState)))

            ' ---------------------------------  Form2
            rect = GetFormRectangle(Form2)
            F_Write.WriteLine(TabString("Form2_Top", rect.Top))
            F_Write.WriteLine(TabString("Form2_Left", rect.Left))
            F_Write.WriteLine(TabString("Form2_Width", rect.Width))
            F_Write.WriteLine(TabString("Form2_Height", rect.Height))
            F_Write.WriteLine(TabString("Form2_WindowState", CInt(Form2.WindowState)))

            ' ---------------------------------  Others
            F_Write.WriteLine("")
            F_Write.WriteLine(TabString("Language", Language))

        Catch
        End Try

        ' Close runs in its own Try so the file is still closed after a write failure. If
        ' CreateText failed, F_Write is Nothing and the resulting error is swallowed.
        Try
            F_Write.Close()
        Catch
        End Try
    End Sub

    Friend Sub Load_INI()
        ' A failing line or assignment resumes at the next statement, so the remaining settings
        ' still load.
        On Error Resume Next
        Dim f_name As String = PlatformAdjustedFileName(Application.StartupPath & "\" & AssemblyName() & "_INI.txt", "")

        If My.Computer.FileSystem.FileExists(f_name) Then

            Dim s As String
            Dim F_Read As System.IO.StreamReader = System.IO.File.OpenText(f_name)

            Do While Not F_Read.EndOfStream
                s = F_Read.ReadLine
                ' Matching is case-sensitive, and unknown names are ignored. A repeated name
                ' overwrites the earlier value.
                Select Case ExtractParamName(s)
                    Case "Form1_Top" : Form1.Top = Val_Int(s)
                    Case "Form1_Left" : Form1.Left = Val_Int(s)
                    Case "Form1_WindowState" : Form1.WindowState = CType(CInt(Val(s)), FormWindowState) : Form1.Refresh()

                    Case "Form2_Top" : Form2.Top = Val_Int(s)
                    Case "Form2_Left" : Form2.Left = Val_Int(s)
                    Case "Form2_Width" : Form2.Width = Val_Int(s)
                    Case "Form2_Height" : Form2.Height = Val_Int(s)
                    Case "Form2_WindowState" : Form2.WindowState = CType(CInt(Val(s)), FormWindowState) : Form2.Refresh()

                    Case "Language" : Language = s
                End Select
            Loop

            F_Read.Close()
        End If
        ' Clamping runs after all values are applied, and also when the file is missing. It does
        ' nothing to a form that is not in the Normal state.
        LimitFormPosition(Form1)
        LimitFormPosition(Form2)
    End Sub
#End Region

#Region "  Save Load Config"
    Friend Sub Save_Config()
        Dim f_name As String = PlatformAdjustedFileName(Application.StartupPath & "\" & AssemblyName() & "_Config.txt", "")
        Dim F_Write As System.IO.StreamWriter = Nothing

        Try
            F_Write = System.IO.File.CreateText(f_name)

            ' ---------------------------------  Form2
            For i As Integer = 0 To Form2.RTB.Lines.Length - 1
                F_Write.WriteLine(Form2.RTB.Lines(i))
            Next

        Catch
        End Try

        Try
            F_Write.Close()
        Catch
        End Try
    End Sub

    Friend Sub Load_Config()
        On Error Resume Next
        Dim f_name As String = PlatformAdjustedFileName(Application.StartupPath & "\" & AssemblyName() & "_Config.txt", "")

        If My.Computer.FileSystem.FileExists(f_name) Then

            Dim s As String
            Dim F_Read As System.IO.StreamReader = System.IO.File.OpenText(f_name)
            Dim Txt As String = ""
            Do While Not F_Read.EndOfStream
                s = F_Read.ReadLine
                ' Joins lines with a line feed, which also adds one after the last line.
                Txt &= s & vbLf
            Loop
            Form2.RTB.Text = Txt

            F_Read.Close()
        Else
            ' With no saved file, the editor starts from the embedded ConfigDefaults text.
            Form2.RTB.Text = My.Resources.ConfigDefaults
        End If
    End Sub
#End Region

End Module
