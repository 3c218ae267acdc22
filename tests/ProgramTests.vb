' The built program in a process of its own, clicked as a user clicks it (xdotool, under Xvfb).
Public Class ProgramTests
    Private ReadOnly Server As New ServerSide
    Private ReadOnly Program As String = GetType(BBSIML).Assembly.Location
    Private Const MenuAt As String = "38 14", ExitAt As String = "71 84", DownloadAt As String = "115 14", DeltaDownloadAt As String = "171 62"

    ' Starts WELRARA.exe in the working folder, as the README's start command does.
    Private Sub StartProgram()
        Dim lStart As New ProcessStartInfo("mono", """" & Program & """") With {.UseShellExecute = False}
        lStart.EnvironmentVariables("MONO_IOMAP") = "all"
        Process.Start(lStart)
    End Sub

    ' Clicks the main window, found by its title, at a point given from its top left corner.
    Private Sub Click(ByVal pPoint As String)
        Dim lClick As Process = Process.Start(New ProcessStartInfo("xdotool", "search --sync --name ""^ONLINE TRADE DOWNLOAD - BANK Ver 3\.1$"" mousemove --window %1 " & pPoint & " click 1") With {.UseShellExecute = False})
        If Not lClick.WaitForExit(10000) Then lClick.Kill()
        Assert.Equal(0, lClick.ExitCode)
        Threading.Thread.Sleep(500)
    End Sub

    Private Sub StopPrograms()
        Process.Start("pkill", "-f """ & Program & """").WaitForExit()
    End Sub

    <Fact>
    Public Sub StartedProgramLogsInAndMenuExitLogsOut()
        NewWorkFolder(Server.Port)
        Try
            StartProgram()
            Assert.EndsWith("00000000Y TM3.1  ", Server.Accept())
            Server.Send("7000WELCOME")
            Assert.StartsWith("EXE STARTED AT ", System.IO.File.ReadAllText("LogFile" & Today.Day & Today.Month & Today.Year))
            Click(MenuAt)
            Click(ExitAt)
            Assert.Equal("6001USER01         M1001     PASS01  BBS01          1.1  ", Server.ReadLine())
        Finally
            StopPrograms()
        End Try
    End Sub

    <Fact>
    Public Sub DeltaDownloadSetsAllowDownloadAndRestartsTheProgram()
        NewWorkFolder(Server.Port, "ALLOWDOWNLOAD=N")
        Try
            StartProgram()
            Assert.EndsWith("00000000N TM3.1  ", Server.Accept())
            Server.Send("7000WELCOME")
            Click(DownloadAt)
            Click(DeltaDownloadAt)
            Assert.StartsWith("6001", Server.ReadLine())
            Assert.Equal("Y", Setting("ALLOWDOWNLOAD"))
            Assert.EndsWith("00000000Y TM3.1  ", Server.Accept())
        Finally
            StopPrograms()
        End Try
    End Sub
End Class
