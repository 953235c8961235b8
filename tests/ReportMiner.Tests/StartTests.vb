Imports System.IO
Imports System.Runtime.CompilerServices
Imports ReportMiner
Imports Xunit

''' <summary>
''' The program started as its users start it, and its settings file.
''' </summary>
Public Class StartTests

    Private Shared Function BuiltProgram(<CallerFilePath> Optional ByVal source As String = "") As String
        Return Path.Combine(Path.GetDirectoryName(source), "..", "..", "004_ReportMiner", "src", "bin", "Debug", "net48", "ReportMiner5.exe")
    End Function

    ' Waits for the message box with this title on the display, then answers it with Enter until
    ' it is gone (a key pressed while the box is still being shown can be lost).
    Private Shared Sub Answer(ByVal display As String, ByVal title As String)
        Assert.Equal(0, Xdotool(display, "search --sync --onlyvisible --name ""^" & title & "$"""))
        For i = 1 To 20
            If Xdotool(display, "search --onlyvisible --name ""^" & title & "$"" windowfocus --sync %1 key Return") <> 0 Then Return
            Threading.Thread.Sleep(500)
        Next
    End Sub

    Private Shared Function Xdotool(ByVal display As String, ByVal arguments As String) As Integer
        Dim command As New ProcessStartInfo("timeout", "60 xdotool " & arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        command.EnvironmentVariables("DISPLAY") = display
        Using search = Process.Start(command)
            search.WaitForExit()
            Return search.ExitCode
        End Using
    End Function

    <Fact>
    Public Sub StartedTheProgramWritesItsDefaultsThenEndsAtTheLicenceCheck()
        Dim data = NewFolder()
        ' The program gets a display of its own, where only its windows are.
        Using screen = Process.Start(New ProcessStartInfo("Xvfb", "-displayfd 1 -screen 0 1024x768x24") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim display = ":" & screen.StandardOutput.ReadLine()
            Dim start As New ProcessStartInfo("mono", """" & BuiltProgram() & """") With {.UseShellExecute = False}
            start.EnvironmentVariables("PROGRAMDATA") = data
            start.EnvironmentVariables("HOME") = data
            start.EnvironmentVariables("DISPLAY") = display
            Using program = Process.Start(start)
                ' The first-run box asks for the paths to be reviewed; the licence box ends the program.
                Answer(display, "ReportMiner5")
                Answer(display, "Report Miner")
                Assert.True(program.WaitForExit(60000))
            End Using
            screen.Kill()
        End Using
        Dim settings = File.ReadAllText(Path.Combine(data, "ReportMiner", "RMConfig.XML"))
        Assert.Contains("<OutputTemplate>Classic</OutputTemplate>", settings)
        Assert.Contains("<CreateRMDFile>-1</CreateRMDFile>", settings)
        Assert.Contains("RptMiner5.mdb", settings)
        ' The log is set up before its level and the start is logged.
        Assert.Contains("-MainForm loaded", File.ReadAllText(Path.Combine(data, "ReportMiner", "ReportMiner.log")))
    End Sub

    <Fact>
    Public Sub SettingsAreWrittenWithDefaultsThenReadBack()
        MainForm.strRMPath = NewFolder()
        RMConfig.DocPath = ""
        RMConfig.OutputTemplate = "Default"
        Using boxes As New MessageBoxes
            Main.GetRMConfig()
            Assert.Single(boxes.Texts)
        End Using
        Assert.Equal("Classic", RMConfig.OutputTemplate)
        Assert.True(File.Exists(MainForm.strRMPath & "\RMConfig.XML"))

        RMConfig.OutputTemplate = "Default"
        RMConfig.CreateWordDoc = -1
        RMConfig.ConnectionString = "x"
        Main.SaveXMLSettings(MainForm.strRMPath & "\RMConfig.XML")
        RMConfig.OutputTemplate = "Classic"
        RMConfig.CreateWordDoc = 0
        Main.GetRMConfig()
        Assert.Equal("Default", RMConfig.OutputTemplate)
        Assert.Equal(-1, RMConfig.CreateWordDoc)
        ' A connection string under five characters counts as missing and gets the default.
        Assert.Equal("Provider=Microsoft.JET.OLEDB.4.0;Data Source=" & RMConfig.DBPath & "RptMiner5.mdb;", RMConfig.ConnectionString)

        ' An empty setting reads back empty, and ShowOnlyUsed follows ShowAllValues.
        RMConfig.ReportOwner = ""
        RMConfig.ShowAllValues = -1
        Main.SaveXMLSettings(MainForm.strRMPath & "\RMConfig.XML")
        RMConfig.ShowOnlyUsed = -1
        Main.GetRMConfig()
        Assert.Equal("", CStr(RMConfig.ReportOwner))
        Assert.Equal(0, CInt(RMConfig.ShowOnlyUsed))
    End Sub
End Class
