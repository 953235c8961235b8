Imports System.IO
Imports System.Runtime.CompilerServices
Imports ReportMiner
Imports Xunit

''' <summary>
''' The program started as its users start it, and its settings file.
''' </summary>
Public Class StartTests

    Private Shared Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    Private Shared Function BuiltProgram(<CallerFilePath> Optional ByVal source As String = "") As String
        Return Path.Combine(Path.GetDirectoryName(source), "..", "..", "004_ReportMiner", "src", "bin", "Debug", "net48", "ReportMiner5.exe")
    End Function

    ' Waits for the message box with this title on the display, and answers it with Enter.
    Private Shared Sub Answer(ByVal title As String)
        Dim xdotool = Process.Start("timeout", "30 xdotool search --sync --onlyvisible --name ""^" & title & "$"" windowfocus --sync %1 key Return")
        xdotool.WaitForExit()
        Assert.Equal(0, xdotool.ExitCode)
    End Sub

    <Fact>
    Public Sub StartedTheProgramWritesItsDefaultsThenEndsAtTheLicenceCheck()
        Dim data = NewFolder()
        Dim exe = BuiltProgram()
        Dim start As New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False}
        start.EnvironmentVariables("PROGRAMDATA") = data
        start.EnvironmentVariables("HOME") = data
        Using program = Process.Start(start)
            ' The first-run box asks for the paths to be reviewed; the licence box ends the program.
            Answer("ReportMiner5")
            Answer("Report Miner")
            Assert.True(program.WaitForExit(30000))
        End Using
        Dim settings = File.ReadAllText(Path.Combine(data, "ReportMiner", "RMConfig.XML"))
        Assert.Contains("<OutputTemplate>Classic</OutputTemplate>", settings)
        Assert.Contains("<CreateRMDFile>-1</CreateRMDFile>", settings)
        Assert.Contains("RptMiner5.mdb", settings)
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
    End Sub
End Class
