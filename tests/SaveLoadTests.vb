''' <summary>
''' Round-trip tests for the settings files written beside the program. Each test disturbs the live
''' Form2 and Language, then reloads and compares. Each test deletes its file in Finally, so a
''' failed assertion leaves nothing for the next run.
''' </summary>
Public Class SaveLoadTests

    ' The program's own default instance, the one SaveLoad reads and writes.
    Private Shared Function Form2() As Form2
        Return Global.DallaRa.My.MyProject.Forms.Form2
    End Function

    Private Shared Sub DeleteBesideProgram(ByVal name As String)
        IO.File.Delete(IO.Path.Combine(Application.StartupPath, name))
    End Sub

    <Fact>
    Public Sub Save_INI_Then_Load_INI_Restores_Form2_Place_And_Language()
        ' Set by hand because Form1_Load does not run here.
        GCI = Globalization.CultureInfo.InvariantCulture
        Try
            Form2().SetBounds(60, 50, 300, 200)
            Language = "Italiano"
            Save_INI()
            Assert.True(IO.File.Exists(IO.Path.Combine(Application.StartupPath, "DallaRa_INI.txt")))
            ' These values differ from the saved ones, so the assertions show that Load_INI
            ' restored the saved values.
            Form2().SetBounds(0, 0, 100, 100)
            Language = ""
            Load_INI()
            Assert.Equal(New Rectangle(60, 50, 300, 200), Form2().Bounds)
            Assert.Equal("Italiano", Language)
        Finally
            DeleteBesideProgram("DallaRa_INI.txt")
        End Try
    End Sub

    <Fact>
    Public Sub LimitFormPosition_Pulls_Back_A_Form_Off_Every_Screen()
        Form2().SetBounds(100000, -5000, 300, 200)
        ' The check passes if the bounds now overlap the working area of at least one screen.
        LimitFormPosition(Form2())
        Assert.True(Screen.AllScreens.Any(Function(s) s.WorkingArea.IntersectsWith(Form2().Bounds)))
    End Sub

    <Fact>
    Public Sub Load_Config_Shows_Defaults_Then_Saved_Text()
        DeleteBesideProgram("DallaRa_Config.txt")
        Try
            Load_Config()
            Assert.Equal(Global.DallaRa.My.Resources.ConfigDefaults, Form2().RTB.Text)
            Form2().RTB.Text = "alarm 10" & vbLf & "sound on"
            Save_Config()
            Form2().RTB.Text = ""
            Load_Config()
            ' The text comes back with a line feed after every line, including the last.
            Assert.Equal("alarm 10" & vbLf & "sound on" & vbLf, Form2().RTB.Text)
        Finally
            DeleteBesideProgram("DallaRa_Config.txt")
        End Try
    End Sub

    <Fact>
    Public Sub ExtractParamName_Splits_At_Equals_And_Numbers_Read_A_Comma()
        Dim s As String = " Form1_Top =   120 "
        Assert.Equal("Form1_Top", ExtractParamName(s))
        ' The argument is changed in place to the trimmed value. A line without an equals sign
        ' leaves it empty.
        Assert.Equal("120", s)
        s = " Program Params "
        Assert.Equal("Program Params", ExtractParamName(s))
        Assert.Equal("", s)
        ' A comma reads as a decimal point, and Val_Int drops the fraction, so 12,7 gives 12.
        Assert.Equal(12.7F, Val_Single("12,7"))
        Assert.Equal(12, Val_Int("12,7"))
    End Sub

End Class
