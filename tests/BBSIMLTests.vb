' The main window against the server's side played by the test: login, trades, custom download,
' status and broadcast messages and the health check.
Public Class BBSIMLTests
    ''' <summary>
    ''' Each test gets its own listener on a free loopback port, given to NewWorkFolder as
    ''' REMOTESERVERPORT so that the window connects to it.
    ''' </summary>
    Private ReadOnly Server As New ServerSide
    ''' <summary>
    ''' A login reply: code 7000 accepts the login, and the text after those four characters is what
    ''' the status label shows.
    ''' </summary>
    Private Const Ok As String = "7000WELCOME M1001"

    Private Shared Function Contents(ByVal pFile As String) As String
        Return System.IO.File.ReadAllText(pFile)
    End Function

    <Fact>
    Public Sub LoginAcceptedShowsTheServerTextInBlue()
        ' EncryptPassword=Y makes the client undo the stored PASSWORD before it builds the login.
        NewWorkFolder(Server.Port, "EncryptPassword=Y", "PASSWORD=ZK]]:;")
        Dim lWindow As BBSIML = OpenMainWindow()
        ' The login is fixed-width: "1900" padded to 10, member id to 10, login id to 15, BBS id
        ' to 10, password to 8, then the timestamp, the ALLOWDOWNLOAD flag, a space, the member
        ' type and the version "3.1  ".
        Assert.Equal("1900      M1001     USER01         BBS01     PASS01  00000000Y TM3.1  ", Server.Accept())
        Server.Send(Ok)
        Dim lStatus As Control = Find(lWindow, "lbl_RemoteStatus")
        ' Pump lets the window's thread handle the reply until the label changes; blue marks an
        ' accepted login.
        Pump(Function() lStatus.Text = "REMOTE SERVER STATUS : WELCOME M1001")
        Assert.Equal(Color.Blue, lStatus.ForeColor)
        EndSession(lWindow, Server)
    End Sub

    <Fact>
    Public Sub LoginRefusedShowsTheServerTextInRedAndCloses()
        NewWorkFolder(Server.Port, "MEMBERID=MEMBER12345", "ALLOWDOWNLOAD=n", "MEMBERTYPE=cm")
        Dim lWindow As BBSIML = OpenMainWindow()
        ' MEMBER12345 has 11 characters, more than 8, so its field widens to 20; the lower-case
        ' "n" and "cm" settings reach the server upper-cased.
        Assert.Equal("1900      MEMBER12345         USER01         BBS01     PASS01  00000000N CM3.1  ", Server.Accept())
        Server.Send("8001INVALID PASSWORD")
        ' After an 8001 reply the client closes the connection, so the read gives Nothing.
        Assert.Null(Server.ReadLine())
        Dim lStatus As Control = Find(lWindow, "lbl_RemoteStatus")
        Pump(Function() lStatus.Text = "REMOTE SERVER STATUS : INVALID PASSWORD")
        Assert.Equal(Color.Red, lStatus.ForeColor)
        lWindow.Dispose()
    End Sub

    <Fact>
    Public Sub FullDownloadOfFileType1WritesSegment3AfterABackupAndEndsWithAllowDownloadN()
        NewWorkFolder(Server.Port)
        ' An existing trade file must be backed up before the download writes into it.
        System.IO.File.WriteAllText("T1.txt", "OLD" & vbCrLf)
        Dim lWindow As BBSIML = OpenMainWindow()
        Server.Accept()
        Server.Send(Ok)
        ' A message is code, srno and rows joined by "{"; rows are split by "}", and each row is
        ' its lines joined by "#@#", then "^" and the segment. A line is the trade text, "?>" and
        ' the trade file name. With file type 1 only the segment 3 row is written, and both
        ' C:\OTD\T1.txt and T1.txt end up in T1.txt in the working folder, since FilePath is
        ' empty.
        Server.Send("1{7{A1?>C:\OTD\T1.txt#@#A2?>T1.txt^3}B1?>E1.txt^1")
        ' Each batch is acknowledged with 1111, Success, its srno and the version, joined by "~".
        Assert.Equal("1111~Success~7~3.1  ", Server.ReadLine())
        ' Code 2 marks the last batch of a full download; a segment 3 line with no trade file name
        ' goes to a file named Other.
        Server.Send("2{8{A3?>T1.txt^3}C1?>^3")
        Assert.Equal("1111~Success~8~3.1  ", Server.ReadLine())
        ' After the last batch the client sets ALLOWDOWNLOAD to N, so the next login asks for a
        ' delta.
        Pump(Function() Setting("ALLOWDOWNLOAD") = "N")
        Assert.Equal("A1" & vbCrLf & "A2" & vbCrLf & "A3" & vbCrLf, Contents("T1.txt"))
        Assert.Equal("C1" & vbCrLf, Contents("Other"))
        ' Two batches wrote T1.txt, yet there is exactly one backup, and it holds the content from
        ' before the download.
        Assert.Equal("OLD" & vbCrLf, Contents(System.IO.Directory.GetFiles(".", "T1.txt_Backup_*").Single()))
        ' E1.txt belongs to segment 1, which file type 1 leaves out of a full download.
        Assert.False(System.IO.File.Exists("E1.txt"))
        EndSession(lWindow, Server)
    End Sub

    <Fact>
    Public Sub FullDownloadOfFileType2WritesEachTradeAloneInItsFile()
        NewWorkFolder(Server.Port, "FILETYPE=2")
        System.IO.File.WriteAllText("F1", "OLD")
        Dim lWindow As BBSIML = OpenMainWindow()
        Server.Accept()
        Server.Send(Ok)
        ' File type 2 writes each segment's trade, here segments 1, 2, 3, 4 and 9, into its own
        ' named file. It replaces what was there and adds no line end.
        Server.Send("2{3{A?>F1^1}B?>F2^2}C?>F3^3}D?>F4^4}E?>F5^9")
        Assert.Equal("1111~Success~3~3.1  ", Server.ReadLine())
        Pump(Function() Setting("ALLOWDOWNLOAD") = "N")
        Assert.Equal({"A", "B", "C", "D", "E"}, {"F1", "F2", "F3", "F4", "F5"}.Select(AddressOf Contents))
        EndSession(lWindow, Server)
    End Sub

    <Fact>
    Public Sub DeltaDownloadOfFileType1WritesEverySegmentIntoFilePath()
        Dim lFolder As String = NewWorkFolder(Server.Port, "ALLOWDOWNLOAD=N")
        ' This second FilePath line wins because the settings reader takes the last of a repeated
        ' key; trade file names are placed after it.
        System.IO.File.AppendAllLines("Settings.ini", {"FilePath=" & lFolder & "/trades/"})
        System.IO.Directory.CreateDirectory("trades")
        System.IO.File.WriteAllText("trades/S1", "OLD" & vbCrLf)
        System.IO.File.WriteAllText("trades/S2", "OLD" & vbCrLf)
        System.IO.File.WriteAllText("trades/S3", "X1" & vbCrLf)
        Dim lWindow As BBSIML = OpenMainWindow()
        Assert.EndsWith("00000000N TM3.1  ", Server.Accept())
        Server.Send(Ok)
        Server.Send("1{9{A?>S1^1}B?>S2^2}X1?>S3#@#X2?>S3^3}D?>S4^4}E?>S5^0")
        Assert.Equal("1111~Success~9~3.1  ", Server.ReadLine())
        ' Traced by segment: 1 replaces S1, 2 appends to S2, 3 appends only X2 because X1 is
        ' already in S3, 4 goes to OTHERS instead of S4, and 0 writes S5.
        Assert.Equal({"A", "OLD" & vbCrLf & "B", "X1" & vbCrLf & "X2", "D", "E"}.Select(Function(l) l & vbCrLf), {"S1", "S2", "S3", "OTHERS", "S5"}.Select(Function(f) Contents("trades/" & f)))
        ' A delta batch leaves ALLOWDOWNLOAD unchanged.
        Assert.Equal("N", Setting("ALLOWDOWNLOAD"))
        EndSession(lWindow, Server)
    End Sub

    <Fact>
    Public Sub DeltaDownloadOfFileType2ReplacesTradesButKeepsAFilledSegment3File()
        NewWorkFolder(Server.Port, "ALLOWDOWNLOAD=N", "FILETYPE=2")
        System.IO.File.WriteAllText("F1", "OLD")
        ' F3 is empty and F6 is filled: segment 3 fills an empty file but leaves one with content
        ' alone.
        System.IO.File.WriteAllText("F3", "")
        System.IO.File.WriteAllText("F6", "KEEP")
        Dim lWindow As BBSIML = OpenMainWindow()
        Server.Accept()
        Server.Send(Ok)
        ' On this type 2 delta, F1 is replaced and C goes into the empty F3 while F6 keeps KEEP.
        ' Segment 4 again goes to OTHERS, and the segment named x writes F5.
        Server.Send("1{4{A?>F1^1}B?>F2^2}C?>F3#@#K?>F6^3}D?>F4^4}E?>F5^x")
        Assert.Equal("1111~Success~4~3.1  ", Server.ReadLine())
        Assert.Equal({"A", "B", "C", "KEEP", "D", "E"}, {"F1", "F2", "F3", "F6", "OTHERS", "F5"}.Select(AddressOf Contents))
        EndSession(lWindow, Server)
    End Sub

    <Fact>
    Public Sub CustomDownloadWritesTheOrdersTradesOnceIntoFilePath()
        Dim lFolder As String = NewWorkFolder(Server.Port, "ALLOWDOWNLOAD=N")
        System.IO.Directory.CreateDirectory("trades")
        System.IO.File.AppendAllLines("Settings.ini", {"FilePath=" & lFolder & "/trades/"})
        Dim lWindow As BBSIML = OpenMainWindow()
        Server.Accept()
        Server.Send(Ok)
        For lTime As Integer = 1 To 2
            MenuItem(lWindow, "CustomDownloadToolStripMenuItem").PerformClick()
            Find(lWindow, "txt_orderno").Text = "ORD1"
            CType(Find(lWindow, "btn_download"), Button).PerformClick()
            ' The order number goes out as 9000, the order number and the version, joined by "~".
            Assert.Equal("9000~ORD1~3.1  ", Server.ReadLine())
            ' The watcher starts before the reply, so it is already looking when the client shows
            ' its message box.
            Dim lBox = CloseNextMessageBox()
            Server.Send("3{5{A1?>T1.txt#@#A2?>T1.txt^3}Z1?>Z.txt^1")
            ' Code 3 replies are acknowledged with 9001 instead of 1111.
            Assert.Equal("9001~Success~5~3.1  ", Server.ReadLine())
            Pump(Function() lBox.IsCompleted)
            Assert.True(lBox.Result)
        Next
        ' Two downloads of the same order leave its two segment 3 lines in the file once, and
        ' segment 1's Z.txt is never written.
        Assert.Equal("A1" & vbCrLf & "A2" & vbCrLf, Contents("trades/T1.txt"))
        Assert.False(System.IO.File.Exists("trades/Z.txt"))
        EndSession(lWindow, Server)
    End Sub

    <Fact>
    Public Sub CustomDownloadNotFoundIsLoggedOnlyWhileErrorLogIsChecked()
        NewWorkFolder(Server.Port)
        ' The error log's name joins day, month and year without padding.
        Dim lErrorFile As String = "ErrorFile" & Today.Day & Today.Month & Today.Year
        Dim lWindow As BBSIML = OpenMainWindow()
        Server.Accept()
        Server.Send(Ok)
        ' The menu item starts checked, so the first click turns logging off and the second turns
        ' it back on.
        For Each lLogged As Boolean In {False, True}
            MenuItem(lWindow, "MesaageLogToolStripMenuItem").PerformClick()
            Assert.Equal(lLogged, MenuItem(lWindow, "MesaageLogToolStripMenuItem").Checked)
            lWindow.CustomDownload("ORD9")
            Assert.Equal("9000~ORD9~3.1  ", Server.ReadLine())
            Dim lBox = CloseNextMessageBox()
            ' Srno 0 followed by text instead of rows is the not-found reply; the client shows the
            ' text, and writes it to the error file only while logging is on.
            Server.Send("3{0{NO TRADES FOR ORDER ORD9")
            Pump(Function() lBox.IsCompleted)
            Assert.True(lBox.Result)
            Assert.Equal(lLogged, System.IO.File.Exists(lErrorFile))
        Next
        ' Only the second, logged round wrote to the file, and its line ends with a bare line
        ' feed.
        Assert.Equal("NO TRADES FOR ORDER ORD9" & vbLf, Contents(lErrorFile))
        EndSession(lWindow, Server)
    End Sub

    <Fact>
    Public Sub StatusAndBroadcastShowAndAClosingBroadcastEndsTheSession()
        NewWorkFolder(Server.Port)
        Dim lWindow As BBSIML = OpenMainWindow()
        Server.Accept()
        Server.Send(Ok)
        Dim lStatus As Control = Find(lWindow, "lbl_RemoteStatus")
        Dim lBroadcast As Control = Find(lWindow, "lbl_BroadCastMsg")
        Server.Send("7001MARKET OPEN")
        Pump(Function() lStatus.Text = "REMOTE SERVER STATUS : MARKET OPEN")
        ' A broadcast carries the version at its end, and the label drops it.
        Server.Send("9999Holiday tomorrow3.1  ")
        Pump(Function() lBroadcast.Text = "BROADCAST STATUS : Holiday tomorrow")
        Assert.Equal(Color.Blue, lStatus.ForeColor)
        ' CLS after the version ends the session, and the status turns red.
        Server.Send("9999Server going down3.1  CLS")
        Pump(Function() lBroadcast.Text = "BROADCAST STATUS : Server going down")
        Pump(Function() lStatus.ForeColor = Color.Red)
        ' A health check after the session has ended shows that the server can't be reached.
        lWindow.sendHealthCheck()
        Pump(Function() lStatus.Text = "REMOTE SERVER STATUS : Unable to Connect Remote Machine")
        lWindow.Dispose()
    End Sub

    <Fact>
    Public Sub ProxyConnectionThatFailsShowsUnableToConnect()
        ' Starting and then stopping a listener gives a loopback port that nothing listens on, so
        ' the connection is refused.
        Dim lClosed As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        lClosed.Start()
        lClosed.Stop()
        Dim lShift As New ProxySettings
        Dim lAddress As String = "http://127.0.0.1:" & CType(lClosed.LocalEndpoint, Net.IPEndPoint).Port & "/"
        ' Proxy=Y makes the client use RemoteWEBAddress and proxyserverAndPort, which are stored
        ' shifted.
        NewWorkFolder(0, "Proxy=Y")
        ' The trailing ":" is the character that the proxy connection drops from the decoded
        ' value.
        System.IO.File.AppendAllLines("Settings.ini", {"RemoteWEBAddress=" & lShift.encrypts(lAddress, lAddress.Length), "proxyserverAndPort=" & lShift.encrypts("127.0.0.1:3128", 14) & ":"})
        Dim lWindow As BBSIML = OpenMainWindow()
        Pump(Function() Find(lWindow, "lbl_RemoteStatus").Text = "REMOTE SERVER STATUS : Unable to Connect Remote Machine")
        lWindow.Dispose()
    End Sub

    <Fact>
    Public Sub HealthCheckIsSentWhileConnected()
        NewWorkFolder(Server.Port)
        Dim lWindow As BBSIML = OpenMainWindow()
        Server.Accept()
        Server.Send(Ok)
        ' Waiting for blue makes sure the login reply has been handled before the check goes out.
        Pump(Function() Find(lWindow, "lbl_RemoteStatus").ForeColor = Color.Blue)
        lWindow.sendHealthCheck()
        ' The check is the bare line Healthcheckup, with no code and no version.
        Assert.Equal("Healthcheckup", Server.ReadLine())
        EndSession(lWindow, Server)
    End Sub
End Class
