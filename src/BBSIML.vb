Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Threading

Public Class BBSIML

    Private lRemoteThreadProcess As Threading.Thread
    Private lConnected As Boolean = True
    Private lStopLocal As Boolean = False
    Private lStopRemote As Boolean = False
    Private lRemoteWriteStream As StreamWriter
    Private lRemoteReadStream As StreamReader
    Private lTCPClientRemote As TcpClient
    Private lNetworkStreamRemote As NetworkStream
    Private lNetWorkID As String = ""
    Private lClientMessage As New Text.StringBuilder
    Private lRequestCode As String = "1900"
    Private lLogFile, lErrorFile, lRemoteSendFile, lFilePath, lBackupFilePath, CurrentDirPath As String
    Private lRemoteReceiveFile As String
    Private lTradeMessageFile As String
    Private lCTCLReceiveFile As String
    Dim lFile As New File
    Dim lServerIp As String
    Dim lServerPort As String
    Private lERROR As Integer = 1
    Private lLOG As Integer = 2
    Public lLastSrno As String

    Public lMemberID As String
    Public lLoginID As String
    Public lBBSID As String
    Public lPASSWORD As String
    Public lTIMESTAMP As String
    Public lALLOWDOWNLOAD As String


    Private lrowcountArray() As String
    Private lrowcount As String

    Private lMemberType As String
    Private File1 = 0, file2 = 0, file4 = 0, file5 = 0, file6 = 0
    Private file3 As Integer = 0

    Public gMessageList As New ArrayList

    Public Function getMemberID() As String
        Return lMemberID
    End Function
    Public Sub setMemberID(ByVal pMemberID As String)
        lMemberID = pMemberID
    End Sub

    Public Function getLoginID() As String
        Return lLoginID
    End Function
    Public Sub setLoginID(ByVal pLoginID As String)
        lLoginID = pLoginID
    End Sub

    Public Function getBBSID() As String
        Return lBBSID
    End Function
    Public Sub setBBSID(ByVal pBBSID As String)
        lBBSID = pBBSID
    End Sub

    Public Function getPASSWORD() As String
        Return lPASSWORD
    End Function
    Public Sub setPASSWORD(ByVal pPASSWORD As String)
        lPASSWORD = pPASSWORD
    End Sub


    Public Function getTIMESTAMP() As String
        Return lTIMESTAMP
    End Function
    Public Sub setTIMESTAMP(ByVal pTIMESTAMP As String)
        lTIMESTAMP = pTIMESTAMP
    End Sub


    Public Function getALLOWDOWNLOAD() As String
        Return lALLOWDOWNLOAD
    End Function
    Public Sub setALLOWDOWNLOAD(ByVal pALLOWDOWNLOAD As String)
        lALLOWDOWNLOAD = pALLOWDOWNLOAD
    End Sub

    Public Sub setMemberType(ByVal pMemberType As String)
        lMemberType = pMemberType
    End Sub

    Public Function getMemberType() As String
        Return lMemberType
    End Function

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load



        Me.lblDate.Text = Now.ToString("dd/MMM/yy")

        MesaageLogToolStripMenuItem.Checked = True

        lbl_RemoteStatus.Visible = False
        NotifyIcon1.Visible = False

        Me.Location = New Drawing.Point(0, 0)


        lLogFile = "LogFile" + System.DateTime.Today.Day.ToString + System.DateTime.Today.Month.ToString + System.DateTime.Today.Year.ToString


        lErrorFile = "ErrorFile" + System.DateTime.Today.Day.ToString + System.DateTime.Today.Month.ToString() + System.DateTime.Today.Year.ToString

        lRemoteSendFile = "ToRemoteSendFile" + System.DateTime.Today.Day.ToString() + System.DateTime.Today.Month.ToString() + System.DateTime.Today.Year.ToString
        lRemoteReceiveFile = "ToRemoteReceiveFile" + System.DateTime.Today.Day.ToString() + System.DateTime.Today.Month.ToString() + System.DateTime.Today.Year.ToString

        lConnectionLog = "OTDConnectionLog_" + System.DateTime.Today.Day.ToString() + System.DateTime.Today.Month.ToString() + System.DateTime.Today.Year.ToString

        lFile.ReadSettingsParameters()
        lFilePath = lFile.lFilepath
        DeleteBackUpLog()
        If lFile.lMembertype = "TM" Then
            lTradeMessageFile = "ITRTM_" + lFile.lMemberid + "_" + fnDate(System.DateTime.Today)
        ElseIf lFile.lMembertype = "CM" Then
            lTradeMessageFile = "ITRCM_" + lFile.lMemberid + "_" + fnDate(System.DateTime.Today)
        End If

        lFile.WriteInFile(lLogFile, "EXE STARTED AT " + System.DateTime.Now.ToString + vbNewLine)

        ThreadPool.QueueUserWorkItem(AddressOf RemoteConnect, DBNull.Value)




    End Sub

    Private Sub DeleteBackUpLog()
        If lFile.lBackupFilePath <> "" Then
            Dim lDirectoryInfo As New DirectoryInfo(lFile.lBackupFilePath)
            For Each lfileinfo As FileInfo In lDirectoryInfo.GetFiles()
                If (Now - lfileinfo.CreationTime).Days > 5 Then
                    lfileinfo.Delete()
                End If
            Next
        End If

    End Sub

    Private Function fnDate(ByVal dt As DateTime) As String

        Dim lDate As String
        If dt.Day < 10 Then
            lDate = "0" + CStr(dt.Day)
        Else
            lDate = CStr(dt.Day)
        End If
        Dim lMonth As String
        If dt.Month < 10 Then
            lMonth = "0" + CStr(dt.Month)
        Else
            lMonth = CStr(dt.Month)
        End If
        Return CStr(dt.Year) + lMonth + lDate
    End Function

    Private Function TradeFileName(ByVal pName As String) As String
        Dim lName As String = pName.Substring(pName.LastIndexOfAny(New Char() {"\"c, "/"c, ":"c}) + 1)
        If lName.Trim(" "c, "."c) = "" Then
            Return ""
        End If
        Return lName
    End Function

    Public Function ConnectViaHTTPProxy() As TcpClient
        Try
            Dim lWebRequest As HttpWebRequest = HttpWebRequest.Create(ProxySettings.decrypts(lFile.lRemotewebadd, 28))
            Dim ProxyAddress As String = ProxySettings.decrypts(lFile.ReadParameters("proxyserverAndPort"), 28)
            ProxyAddress = ProxyAddress.Substring(0, ProxyAddress.Length - 1)
            Dim lProxy As Object = New WebProxy(ProxyAddress)
            lWebRequest.Proxy = lProxy
            lWebRequest.Timeout = 360000
            lWebRequest.ReadWriteTimeout = 360000
            lWebRequest.Method = "CONNECT"

            lProxy.Credentials = New NetworkCredential(ProxySettings.decrypts(lFile.lProxyuname, 28), ProxySettings.decrypts(lFile.lProxypass, 28), ProxySettings.decrypts(lFile.lDomain, 28))

            Dim lwebResponse As Object = lWebRequest.GetResponse
            Dim lWebStream As Object = lwebResponse.GetResponseStream
            Dim lWebStreamType As Object = lWebStream.GetType
            Dim lConnectionProperty As Object = lWebStreamType.GetProperty("Connection", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
            Dim lConnection As Object = lConnectionProperty.GetValue(lWebStream, Nothing)

            Dim lType As Object = lConnection.GetType

            Dim lNetworkStreamProperty As Object = lType.GetProperty("NetworkStream", Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
            Dim lNetworkStream As Object = lNetworkStreamProperty.GetValue(lConnection, Nothing)
            Dim lNetworkStreamType As Object = lNetworkStream.GetType
            Dim lSocketProperty As Object = lNetworkStreamType.GetProperty("Socket", Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
            Dim lSocket As Socket = CType(lSocketProperty.GetValue(lNetworkStream, Nothing), Socket)
            lSocket.ReceiveTimeout = 0
            lSocket.SendTimeout = 0

            Dim lClient As New TcpClient
            lClient.Client = lSocket

            Return lClient
        Catch ex As WebException
            UpdateStatusMess(ex.Message, "Red")

            If ex.Status = WebExceptionStatus.ProtocolError Then
                Dim lWebReponse As WebResponse = ex.Response
                Using sr As New StreamReader(lWebReponse.GetResponseStream)
                    lFile.WriteInFile(lErrorFile, sr.ReadToEnd)
                End Using
            End If
            Dim lSocket As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            Dim lClient As New TcpClient

            lClient.Client = lSocket
            Return lClient

        End Try
    End Function

    Private Sub RemoteConnect()
        Try
            lFile.ReadSettingsParameters()
            TMR_SENDMSGTOSERVER.Enabled = True
            TMR_SENDMSGTOSERVER.Start()
            If lFile.lProxy = "Y" Then
                If Not lFile.lRemotewebadd = Nothing Then
                    lTCPClientRemote = ConnectViaHTTPProxy()
                    lTCPClientRemote.ReceiveTimeout = 0
                    lTCPClientRemote.SendTimeout = 0
                Else
                    StopAllActivity("49", "")
                    UpdateStatusMess("PLEASE ENTER PROXY AND RESTART OTD", "2")
                    Exit Sub
                End If

            Else
                lServerIp = lFile.lRemoteserverip
                lServerPort = lFile.lRemoteserverport
                lTCPClientRemote = New TcpClient()
                lTCPClientRemote.Connect(lServerIp, lServerPort)
            End If

            If lTCPClientRemote.Connected Then
                TMR_SENDMSGTOSERVER.Enabled = True
                TMR_SENDMSGTOSERVER.Start()
                count = 0
                lStopRemote = True
                lLoop = True
                lNetworkStreamRemote = lTCPClientRemote.GetStream()
                lRemoteReadStream = New StreamReader(lNetworkStreamRemote)
                lRemoteWriteStream = New StreamWriter(lNetworkStreamRemote)

                If Not ValidateIMLSettings() Then
                    lTCPClientRemote.Close()
                    Exit Sub
                End If

                Dim lRemotegetData As New Thread(AddressOf getData)
                lRemotegetData.Start()

                ProcessReceiveMessageFromRemote()
            Else
                UpdateStatusMess("Unable to Connect Remote Machine", "2")
                FileWrite(lERROR, "Unable to Connect Remote Machine")
            End If
        Catch ex As SocketException
            StopAllActivity("49", ex.ToString)
            While count <= 25
                count = count + 1
                If count <= 25 Then
                    RemoteConnect()
                Else
                    StopAllActivity("49", ex.ToString)
                    TMR_SENDMSGTOSERVER.Stop()
                    Exit Sub
                End If
            End While
        End Try

    End Sub
    Private Sub ProcessReceiveMessageFromRemote()
        Dim ClientMessage As String = ""
        While lStopRemote
            Try
                lStatus = True
                ClientMessage = lRemoteReadStream.ReadLine()

                If ClientMessage <> Nothing Then
                    SyncLock (gMessageList)
                        gMessageList.Add(ClientMessage)
                    End SyncLock
                Else

                    StopAllActivity("46", "Receiving Nothing from Server")
                    While count <= 25
                        count = count + 1
                        If count <= 25 Then
                            RemoteConnect()
                        Else
                            StopAllActivity("49", "Receiving Nothing from Server")
                            TMR_SENDMSGTOSERVER.Stop()
                            Exit Sub
                        End If
                    End While
                    Exit While

                End If
            Catch ex As Exception
                Try
                    While count <= 25
                        count = count + 1
                        If count <= 25 Then
                            RemoteConnect()
                        Else
                            StopAllActivity("49", ex.ToString)
                            TMR_SENDMSGTOSERVER.Stop()
                            Exit While
                        End If
                    End While
                Catch ex1 As Exception
                    UpdateStatusMess("Disconnected from Remote Machine" + vbCrLf + "Check the Connectivity And Restart OTD Exe", "2")
                    lStatus = False
                    lLoop = False

                    lStopRemote = False
                    FileWrite(lERROR, "45:-" + ex.ToString)
                End Try
            End Try

            If lStatus = False Then
                Exit While
            End If
        End While
    End Sub

    Private Sub StopAllActivity(ByVal pErrorStage As String, ByVal pExMessage As String, Optional ByVal pmsgShow As String = "1")
        Try

            SyncLock (gMessageList)
                gMessageList.Clear()
            End SyncLock

            FileWrite(lERROR, pErrorStage + pExMessage)
            lTCPClientRemote = New TcpClient
            If lTCPClientRemote.Connected Then
                lTCPClientRemote.Close()

            End If

            If pmsgShow = 1 Then
                UpdateStatusMess("Disconnected from Remote Machine" + vbCrLf + "Check the Connectivity And Restart OTD Exe", "2")
            Else
                UpdateStatusMess(pExMessage, "2")
            End If
        Catch ex As Exception

        Finally
            lStatus = False
            lLoop = False

            lStopRemote = False
        End Try

    End Sub

    Dim lLoop As Boolean = True
    Dim lStatus As Boolean = True
    Private Sub getData()

        Dim lRemoteData As String = ""

        lLastSrno = ""

        While lLoop

            Try

                Dim lNoOfRows As Integer = gMessageList.Count
                Dim rowCount As Integer = 0
                Dim lTradeData() As String
                Dim lStatusString() As String
                Dim lStatusMess As String
                While rowCount < lNoOfRows

                    SyncLock (gMessageList)
                        lRemoteData = gMessageList.Item(0).ToString
                    End SyncLock
                    If lRemoteData.StartsWith("1") Then
                        lLastSrno = ""
                        lTradeData = lRemoteData.Split(TradeSeparator)
                        lLastSrno = lTradeData(1)

                        FileWrite(lLOG, lTradeData(2), 4)

                        lRemoteWriteStream.WriteLine("1111" + "~" + "Success" + "~" + lLastSrno + "~" + "3.1" + "  ")
                        lRemoteWriteStream.Flush()
                    End If
                    If lRemoteData.StartsWith("2") Then
                        lLastSrno = ""
                        lTradeData = lRemoteData.Split(TradeSeparator)

                        lLastSrno = lTradeData(1)
                        FileWrite(lLOG, lTradeData(2), 4)

                        lRemoteWriteStream.WriteLine("1111" + "~" + "Success" + "~" + lLastSrno + "~" + "3.1" + "  ")
                        lRemoteWriteStream.Flush()

                        lFile.fileupdate()
                    End If

                    If lRemoteData.StartsWith("3") Then
                        lLastSrno = ""
                        lStatusString = lRemoteData.Split(TradeSeparator)


                        lLastSrno = lStatusString(1)
                        If lStatusString(1) > 0 Then
                            FileWrite(lLOG, lStatusString(2), 5)
                            lRemoteWriteStream.WriteLine("9001" + "~" + "Success" + "~" + lLastSrno + "~" + "3.1" + "  ")
                            lRemoteWriteStream.Flush()

                            MsgBox("Trade Downloaded SuccessFully")

                        Else
                            FileWrite(lERROR, lStatusString(2))
                            MsgBox(lStatusString(2) + txt_orderno.Text)
                        End If

                    End If

                    If lRemoteData.StartsWith("700") Then
                        lStatusMess = Trim(Mid(lRemoteData, 5, 250))
                        UpdateStatusMess(lStatusMess, "1")

                        FileWrite(lLOG, lRemoteData, 3)
                    End If

                    If lRemoteData.StartsWith("9999") Then

                        Dim lBroadcastMess As String

                        If lRemoteData.Substring(lRemoteData.Length - 3, 3) = "CLS" Then
                            lBroadcastMess = lRemoteData.Substring(0, lRemoteData.Length - 8)
                        Else
                            lBroadcastMess = lRemoteData.Substring(0, lRemoteData.Length - 5)
                        End If

                        Invoke(New BROADCASTMESSUPDATE(AddressOf lblBroadCastMessUpdate), New String() {lBroadcastMess.Substring(4)})
                        If lRemoteData.Substring(lRemoteData.Length - 3, 3) = "CLS" Then
                            StopAllActivity("999", lBroadcastMess, 2)
                        End If


                    End If

                    rowCount += 1
                    SyncLock (gMessageList)
                        gMessageList.RemoveAt(0)
                    End SyncLock
                End While

                System.Threading.Thread.Sleep(10)
            Catch ex As Exception

                Try
                    StopAllActivity("21", ex.ToString)
                Catch ex1 As Exception
                    StopAllActivity("42", ex.ToString)
                End Try
            End Try
        End While


    End Sub
    Public Sub lblBroadCastMessUpdate(ByVal lStatusMess As String)
        lbl_BroadCastMsg.Text = "BROADCAST STATUS : " + lStatusMess
    End Sub
    Private Sub FileWrite(ByVal pFileType As Integer, ByVal pMessage As String, Optional ByVal pFileKind As Integer = 0)

        Select Case pFileType
            Case lERROR
                If MesaageLogToolStripMenuItem.Checked Then
                    UPDATE_ERRORLOG(pMessage)
                End If
            Case lLOG
                UPDATE_MESSLOG(pMessage, pFileKind)
        End Select
    End Sub


    Private Function ValidateIMLSettings() As Boolean
        Try
            If lFile.lMemberid.Length > 8 Then
                lClientMessage.Append(lRequestCode.PadRight(10, " "))
                lClientMessage.Append(lFile.lMemberid.Trim.PadRight(20, " "))
                lClientMessage.Append(lFile.lLoginid.Trim.PadRight(15, " "))
                lClientMessage.Append(lFile.lBbsid.Trim.PadRight(10, " "))
                If lFile.lencryptpass = "Y" Then
                    lClientMessage.Append(decrypts(lFile.lPassword, lFile.lPassword.Length).Trim.PadRight(8, " "))
                Else
                    lClientMessage.Append(lFile.lPassword.Trim.PadRight(8, " "))
                End If
                lClientMessage.Append(lFile.lTimestamp.Trim.ToUpper.PadRight(8, " "))
                lClientMessage.Append(lFile.lAllowdownload.Trim.ToUpper.PadRight(1, " "))
                lClientMessage.Append(" ")
                lClientMessage.Append(lFile.lMembertype.Trim.ToUpper.PadRight(2, " "))
                lClientMessage.Append("3.1" + "  ")

                lRemoteWriteStream.WriteLine(lClientMessage.ToString)
                lRemoteWriteStream.Flush()
                lClientMessage.Remove(0, lClientMessage.Length)

                setMemberID(lFile.lMemberid.Trim.PadRight(20, " "))
                setLoginID(lFile.lLoginid.Trim.PadRight(15, " "))
                setBBSID(lFile.lBbsid.Trim.PadRight(10, " "))
                If lFile.lencryptpass = "Y" Then
                    setPASSWORD(decrypts(lFile.lPassword, lFile.lPassword.Length).Trim.PadRight(8, " "))
                Else
                    setPASSWORD(lFile.lPassword.Trim.PadRight(8, " "))
                End If
                setTIMESTAMP(lFile.lTimestamp.Trim.PadRight(8, " "))
                setALLOWDOWNLOAD(lFile.lAllowdownload.Trim.PadRight(1, " "))
                setMemberType(lFile.lMembertype.Trim.PadRight(2, " "))

            Else
                lClientMessage.Append(lRequestCode.PadRight(10, " "))
                lClientMessage.Append(lFile.lMemberid.Trim.PadRight(10, " "))
                lClientMessage.Append(lFile.lLoginid.Trim.PadRight(15, " "))
                lClientMessage.Append(lFile.lBbsid.Trim.PadRight(10, " "))


                If lFile.lencryptpass = "Y" Then
                    lClientMessage.Append(decrypts(lFile.lPassword, lFile.lPassword.Length).Trim.PadRight(8, " "))
                Else
                    lClientMessage.Append(lFile.lPassword.Trim.PadRight(8, " "))
                End If

                lClientMessage.Append(lFile.lTimestamp.Trim.ToUpper.PadRight(8, " "))
                lClientMessage.Append(lFile.lAllowdownload.Trim.ToUpper.PadRight(1, " "))
                lClientMessage.Append(" ")
                lClientMessage.Append(lFile.lMembertype.Trim.ToUpper.PadRight(2, " "))
                lClientMessage.Append("3.1" + "  ")

                lRemoteWriteStream.WriteLine(lClientMessage.ToString)
                lRemoteWriteStream.Flush()
                lClientMessage.Remove(0, lClientMessage.Length)

                setMemberID(lFile.lMemberid.Trim.PadRight(10, " "))
                setLoginID(lFile.lLoginid.Trim.PadRight(15, " "))
                setBBSID(lFile.lBbsid.Trim.PadRight(10, " "))
                If lFile.lencryptpass = "Y" Then
                    setPASSWORD(decrypts(lFile.lPassword, lFile.lPassword.Length).Trim.PadRight(8, " "))
                Else
                    setPASSWORD(lFile.lPassword.Trim.PadRight(8, " "))
                End If
                setTIMESTAMP(lFile.lTimestamp.Trim.PadRight(8, " "))
                setALLOWDOWNLOAD(lFile.lAllowdownload.Trim.PadRight(1, " "))
                setMemberType(lFile.lMembertype.Trim.PadRight(2, " "))
            End If

            FileWrite(lLOG, lClientMessage.ToString, 2)
            Dim lReturnmessage As String = lRemoteReadStream.ReadLine
            FileWrite(lLOG, lClientMessage.ToString, 3)
            If Not lReturnmessage.Contains("HealthCheckup") Then
                If lReturnmessage.Substring(0, 4) = "7000" Then
                    UpdateStatusMess(lReturnmessage.Substring(4, lReturnmessage.Length - 4), "1")
                Else
                    UpdateStatusMess(lReturnmessage.Substring(4, lReturnmessage.Length - 4), "2")
                    Return False
                End If
            End If
        Catch ex As Exception
            FileWrite(lERROR, ex.Message)
        End Try

        Return True
    End Function
    Private Sub ProcessSendMessageForRemote(ByVal pClientData As Object)
        If lStopRemote Then
            PushData(pClientData)
        End If
    End Sub
    Public Function decrypts(ByVal mystring, ByVal MyMax) As String

        Dim a As String
        Dim b As String
        Dim K As Integer
        On Error GoTo EndFun
        For K = 1 To Len(mystring)
            b = Mid(mystring, K, 1)
            a = Asc(b)
            a = a - 10
            decrypts = decrypts + Chr(a)
        Next


EndFun:
    End Function



    Private Sub PushData(ByVal pClientData As String)
        Dim lData As String = ""
        If InStr(pClientData, vbCrLf) > 0 Then
            lData = pClientData.Substring(0, InStr(pClientData, vbCrLf) - 1)
        Else
            lData = pClientData
        End If
        lData = lData + lNetWorkID.PadRight(5, " ") + "1.1" + "  "
        lRemoteWriteStream.WriteLine(lData)
        lRemoteWriteStream.Flush()
        lRemoteWriteStream.Close()
        FileWrite(lLOG, lData, 2)
    End Sub
    Delegate Sub BROADCASTMESSUPDATE(ByVal lstatusMessage As String)
    Delegate Sub ERRORLOG(ByVal lErrorMess As String)
    Delegate Sub FORMSIZE(ByVal lwidth As Integer, ByVal lheight As Integer)
    Delegate Sub MESSLOG(ByVal lMess As String, ByVal lFileType As Integer)
    Public Sub UPDATE_ERRORLOG(ByVal lErrorMessage As String)
        lFile.WriteInFile(lErrorFile, lErrorMessage)
    End Sub
    Public Sub UPDATE_MESSLOG(ByVal lMess As String, ByVal lFileType As Integer)
        CurrentDirPath = Directory.GetCurrentDirectory()
        Dim lsubString() As String = Nothing
        Dim lFileKind As String = lFile.lFileType
        If lFileType = 1 Then
            lFile.WriteInFile(lCTCLReceiveFile, lMess)
        ElseIf lFileType = 5 Then
            Dim ltradeFile As String = ""
            Dim lreplacementString() As String = lMess.Split(vbCrLf)
            Dim lRowParts() As String = Nothing
            Dim lstprowstring() As String = Nothing
            Dim lstpWithoutRowesepString() As String = Nothing
            lstprowstring = lreplacementString(0).Split(TradeRowSeparator.Trim)

            For i As Integer = 0 To lstprowstring.Length - 1
                lRowParts = lstprowstring(i).Split(TradeSegIndSeparator.Trim)
                If lFileKind = "1" Then
                    If lRowParts(1) = "3" Then
                        Dim lwithrowreplaceString As String = lRowParts(0)
                        lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)
                        lstpWithoutRowesepString = lwithrowreplaceString.Split(vbCrLf)
                        ltradeFile = TradeFileName(lstpWithoutRowesepString(0).Substring(lstpWithoutRowesepString(0).IndexOf("?>") + 2))
                        If ltradeFile = "" Then
                            ltradeFile = "Other"
                        End If
                        For k As Integer = 0 To lstpWithoutRowesepString.Length - 1

                            Dim lstrrawdataread As String = ""
                            Try
                                If lFile.lFilepath <> "" Then
                                    If System.IO.File.Exists(lFilePath + ltradeFile) Then
                                        lstrrawdataread = System.IO.File.ReadAllText(lFilePath + ltradeFile)
                                        If lstrrawdataread.Contains(lstpWithoutRowesepString(k).Substring(0, lstpWithoutRowesepString(k).IndexOf("?>")).Trim) Then
                                            Continue For
                                        Else
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, lstpWithoutRowesepString(k).Substring(0, lstpWithoutRowesepString(k).IndexOf("?>")).Trim + vbNewLine)
                                        End If
                                    Else
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, lstpWithoutRowesepString(k).Substring(0, lstpWithoutRowesepString(k).IndexOf("?>")).Trim + vbNewLine)
                                    End If
                                Else

                                    If System.IO.File.Exists(CurrentDirPath + "\" + ltradeFile) Then

                                        lstrrawdataread = System.IO.File.ReadAllText(CurrentDirPath + "\" + ltradeFile)
                                        If Not lstrrawdataread.Contains(lstpWithoutRowesepString(k).Substring(0, lstpWithoutRowesepString(k).IndexOf("?>")).Trim) Then
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile(ltradeFile, lstpWithoutRowesepString(k).Substring(0, lstpWithoutRowesepString(k).IndexOf("?>")).Trim + vbNewLine)

                                        End If
                                    Else
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(ltradeFile, lstpWithoutRowesepString(k).Substring(0, lstpWithoutRowesepString(k).IndexOf("?>")).Trim + vbNewLine)
                                    End If
                                End If
                            Catch ex As Exception
                                lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                lFile.WriteInTradeFile(ltradeFile, lstpWithoutRowesepString(k).Substring(0, lstpWithoutRowesepString(k).IndexOf("?>")).Trim + vbNewLine)
                            End Try
                        Next

                        lwithrowreplaceString = ""
                    End If
                ElseIf lFileKind = "2" Then
                    If lRowParts(1) = "3" Then
                        Dim lwithrowreplaceString As String = lRowParts(0)
                        lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)
                        lstpWithoutRowesepString = lwithrowreplaceString.Split(vbCrLf)

                        For j As Integer = 0 To lstpWithoutRowesepString.Length - 1

                            ltradeFile = TradeFileName(lstpWithoutRowesepString(j).Substring(lstpWithoutRowesepString(j).IndexOf("?>") + 2))
                            If ltradeFile = "" Then
                                ltradeFile = "Other"
                            End If
                            Try
                                If lFile.lFilepath <> "" Then
                                    Dim Filext As New FileInfo(lFilePath + ltradeFile)
                                    If System.IO.File.Exists(lFilePath + ltradeFile) Then
                                        If Filext.Length = 0 Then
                                            System.IO.File.Delete(lFilePath + ltradeFile)

                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + "---- Custom Download --- " + vbNewLine)
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, lstpWithoutRowesepString(j).Substring(0, lstpWithoutRowesepString(j).IndexOf("?>")).Trim)
                                        Else
                                            Continue For
                                        End If

                                    Else
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + "---- Custom Download --- " + vbNewLine)
                                        lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, lstpWithoutRowesepString(j).Substring(0, lstpWithoutRowesepString(j).IndexOf("?>")).Trim)
                                    End If
                                Else
                                    Dim Filext As New FileInfo(CurrentDirPath + "\" + ltradeFile)
                                    If System.IO.File.Exists(CurrentDirPath + "\" + ltradeFile) Then
                                        If Filext.Length = 0 Then
                                            System.IO.File.Delete(CurrentDirPath + "\" + ltradeFile)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + " --- Custom Download --- " + vbNewLine)
                                            lFile.WriteInTradeFile(ltradeFile, lstpWithoutRowesepString(j).Substring(0, lstpWithoutRowesepString(j).IndexOf("?>")).Trim)
                                        End If

                                    Else
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + "  --- Custom Download ---  " + vbNewLine)
                                        lFile.WriteInTradeFile(ltradeFile, lstpWithoutRowesepString(j).Substring(0, lstpWithoutRowesepString(j).IndexOf("?>")).Trim)
                                    End If
                                End If

                            Catch ex As Exception
                                lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + "  --- Custom Download ---  " + vbNewLine)
                                lFile.WriteInTradeFile(ltradeFile, lstpWithoutRowesepString(j).Substring(0, lstpWithoutRowesepString(j).IndexOf("?>")).Trim)
                            End Try
                        Next
                        lwithrowreplaceString = ""
                    End If
                End If
            Next

        ElseIf lFileType = 4 Then
            Dim ltradeFile As String = ""

            CurrentDirPath = Directory.GetCurrentDirectory()
            If lFile.lAllowdownload.ToUpper = "Y" Then
                lFilePath = lFile.lFilepath
                If lFileKind = "1" Then

                    Dim lreplacementString() As String = lMess.Split(vbCrLf)
                    Dim lRowParts() As String = Nothing
                    Dim lstprowstring() As String = Nothing
                    lstprowstring = lreplacementString(0).Split(TradeRowSeparator.Trim)
                    For i As Integer = 0 To lstprowstring.Length - 1
                        lRowParts = lstprowstring(i).Split(TradeSegIndSeparator.Trim)
                        If lRowParts(1) = "3" Then
                            Dim lwithrowreplaceString As String = lRowParts(0)
                            lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)
                            lsubString = lwithrowreplaceString.Split(vbCrLf)
                            ltradeFile = TradeFileName(lsubString(0).Substring(lsubString(0).IndexOf("?>") + 2))
                            If ltradeFile = "" Then
                                ltradeFile = "Other"
                            End If
                            If file3 = 0 Then
                                If lFile.lFilepath <> "" And System.IO.File.Exists(lFile.lFilepath + ltradeFile) Then


                                    System.IO.File.Copy(lFile.lFilepath + ltradeFile, lFile.lFilepath + ltradeFile & "_Backup_" & DateAndTime.Now.Hour.ToString & DateAndTime.Now.Minute.ToString & DateAndTime.Now.Second.ToString)
                                    System.IO.File.Delete(lFile.lFilepath + ltradeFile)
                                ElseIf System.IO.File.Exists(ltradeFile) Then

                                    System.IO.File.Copy(ltradeFile, ltradeFile & "_Backup_" & DateAndTime.Now.Hour.ToString & DateAndTime.Now.Minute.ToString & DateAndTime.Now.Second.ToString)
                                    System.IO.File.Delete(ltradeFile)

                                End If
                                file3 = 1
                            End If

                            For k As Integer = 0 To lsubString.Length - 1
                                Try
                                    If lFile.lFilepath <> "" Then

                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, lsubString(k).Substring(0, lsubString(k).IndexOf("?>")).Trim + vbNewLine)


                                    Else
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(ltradeFile, lsubString(k).Substring(0, lsubString(k).IndexOf("?>")).Trim + vbNewLine)

                                    End If
                                Catch ex As Exception

                                    lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                    lFile.WriteInTradeFile(ltradeFile, lsubString(k).Substring(0, lsubString(k).IndexOf("?>")).Trim + vbNewLine)


                                End Try

                            Next

                        End If

                    Next
                ElseIf lFileKind = "2" Then
                    Dim lreplacementString() As String = lMess.Split(vbCrLf)
                    Dim lRowParts() As String = Nothing
                    Dim lWithOutRawSepdata() As String = Nothing
                    Dim lrowString() As String = lreplacementString(0).Split(TradeRowSeparator.Trim)

                    For j As Integer = 0 To lrowString.Length - 1
                        lRowParts = lrowString(j).Split(TradeSegIndSeparator.Trim)
                        If lRowParts(1) = "1" Then
                            Dim lwithrowreplaceString As String = lRowParts(0)
                            lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)
                            lWithOutRawSepdata = lwithrowreplaceString.Split(vbCrLf)
                            For k As Integer = 0 To lWithOutRawSepdata.Length - 1
                                ltradeFile = TradeFileName(lWithOutRawSepdata(k).Substring(lWithOutRawSepdata(k).IndexOf("?>") + 2))
                                If ltradeFile = "" Then
                                    ltradeFile = "Other"
                                End If
                                Try
                                    If lFilePath <> "" Then
                                        If System.IO.File.Exists(lFilePath + ltradeFile) Then
                                            System.IO.File.Delete(lFilePath + ltradeFile)
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        Else
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        End If
                                    Else
                                        If System.IO.File.Exists(CurrentDirPath + "\" + ltradeFile) Then
                                            System.IO.File.Delete(CurrentDirPath + "\" + ltradeFile)
                                            lFile.WriteInTradeFile(ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        Else
                                            lFile.WriteInTradeFile(ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        End If
                                    End If
                                Catch ex As Exception
                                    lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                    lFile.WriteInTradeFile(ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                End Try
                            Next


                            lwithrowreplaceString = ""
                        ElseIf lRowParts(1) = "2" Then
                            Dim lwithrowreplaceString As String = lRowParts(0)
                            lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)
                            lWithOutRawSepdata = lwithrowreplaceString.Split(vbCrLf)
                            For k As Integer = 0 To lWithOutRawSepdata.Length - 1
                                ltradeFile = TradeFileName(lWithOutRawSepdata(k).Substring(lWithOutRawSepdata(k).IndexOf("?>") + 2))
                                If ltradeFile = "" Then
                                    ltradeFile = "Other"
                                End If
                                Try
                                    If lFilePath <> "" Then
                                        If System.IO.File.Exists(lFilePath + ltradeFile) Then
                                            System.IO.File.Delete(lFilePath + ltradeFile)
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        Else
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        End If
                                    Else
                                        If System.IO.File.Exists(CurrentDirPath + "\" + ltradeFile) Then
                                            System.IO.File.Delete(CurrentDirPath + "\" + ltradeFile)
                                            lFile.WriteInTradeFile(ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        Else
                                            lFile.WriteInTradeFile(ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        End If
                                    End If
                                Catch ex As Exception
                                    lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                    lFile.WriteInTradeFile(ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                End Try

                            Next


                            lwithrowreplaceString = ""
                        ElseIf lRowParts(1) = "3" Then
                            Dim lwithrowreplaceString As String = lRowParts(0)
                            lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)
                            lWithOutRawSepdata = lwithrowreplaceString.Split(vbCrLf)
                            For k As Integer = 0 To lWithOutRawSepdata.Length - 1
                                ltradeFile = TradeFileName(lWithOutRawSepdata(k).Substring(lWithOutRawSepdata(k).IndexOf("?>") + 2))
                                If ltradeFile = "" Then
                                    ltradeFile = "Other"
                                End If
                                Try
                                    If lFilePath <> "" Then
                                        If System.IO.File.Exists(lFilePath + ltradeFile) Then
                                            System.IO.File.Delete(lFilePath + ltradeFile)
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        Else
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        End If
                                    Else
                                        If System.IO.File.Exists(CurrentDirPath + "\" + ltradeFile) Then
                                            System.IO.File.Delete(CurrentDirPath + "\" + ltradeFile)
                                            lFile.WriteInTradeFile(ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        Else
                                            lFile.WriteInTradeFile(ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        End If
                                    End If
                                Catch ex As Exception
                                    lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                    lFile.WriteInTradeFile(ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                End Try

                            Next

                            lwithrowreplaceString = ""
                        ElseIf lRowParts(1) = "4" Then
                            Dim lwithrowreplaceString As String = lRowParts(0)
                            lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)
                            lWithOutRawSepdata = lwithrowreplaceString.Split(vbCrLf)
                            For k As Integer = 0 To lWithOutRawSepdata.Length - 1
                                ltradeFile = TradeFileName(lWithOutRawSepdata(k).Substring(lWithOutRawSepdata(k).IndexOf("?>") + 2))
                                If ltradeFile = "" Then
                                    ltradeFile = "Other"
                                End If
                                Try
                                    If lFilePath <> "" Then
                                        If System.IO.File.Exists(lFilePath + ltradeFile) Then
                                            System.IO.File.Delete(lFilePath + ltradeFile)
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        Else
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        End If
                                    Else
                                        If System.IO.File.Exists(CurrentDirPath + "\" + ltradeFile) Then
                                            System.IO.File.Delete(CurrentDirPath + "\" + ltradeFile)
                                            lFile.WriteInTradeFile(ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        Else
                                            lFile.WriteInTradeFile(ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        End If
                                    End If
                                Catch ex As Exception
                                    lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                    lFile.WriteInTradeFile(ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                End Try

                            Next

                            lwithrowreplaceString = ""
                        Else
                            Dim lwithrowreplaceString As String = lRowParts(0)
                            lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)
                            lWithOutRawSepdata = lwithrowreplaceString.Split(vbCrLf)
                            For k As Integer = 0 To lWithOutRawSepdata.Length - 1
                                ltradeFile = TradeFileName(lWithOutRawSepdata(k).Substring(lWithOutRawSepdata(k).IndexOf("?>") + 2))
                                If ltradeFile = "" Then
                                    ltradeFile = "Other"
                                End If
                                Try
                                    If lFilePath <> "" Then
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                    Else
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                    End If
                                Catch ex As Exception
                                    lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                    lFile.WriteInTradeFile(ltradeFile, lWithOutRawSepdata(k).Substring(0, lWithOutRawSepdata(k).IndexOf("?>")).Trim)
                                End Try

                            Next

                            lwithrowreplaceString = ""
                        End If
                    Next
                End If
            ElseIf lFileKind = "1" Then
                Dim lreplacementString() As String = lMess.Split(vbCrLf)
                Dim lRowParts() As String = Nothing
                Dim lstprowstring() As String = Nothing
                Dim llstpWithoutRowesepString() As String = Nothing

                lstprowstring = lreplacementString(0).Split(TradeRowSeparator.Trim)
                For i As Integer = 0 To lstprowstring.Length - 1
                    Try


                        lRowParts = lstprowstring(i).Split(TradeSegIndSeparator.Trim)
                        If lRowParts(1) = "1" Then
                            Dim lwithrowreplaceString As String = lRowParts(0)
                            lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)
                            llstpWithoutRowesepString = lwithrowreplaceString.Split(vbCrLf)
                            For j As Integer = 0 To llstpWithoutRowesepString.Length - 1
                                ltradeFile = TradeFileName(llstpWithoutRowesepString(j).Substring(llstpWithoutRowesepString(j).IndexOf("?>") + 2))
                                If ltradeFile = "" Then
                                    ltradeFile = "Other"
                                End If
                                Try
                                    If lFile.lFilepath <> "" Then
                                        If System.IO.File.Exists(lFilePath + ltradeFile) Then

                                            System.IO.File.Delete(lFilePath + ltradeFile)

                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)
                                        Else

                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                        End If
                                    Else
                                        If System.IO.File.Exists(CurrentDirPath + "\" + ltradeFile) Then
                                            System.IO.File.Delete(CurrentDirPath + "\" + ltradeFile)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                        Else
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                        End If
                                    End If
                                Catch ex As Exception
                                    lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                    lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)
                                End Try

                            Next
                            lwithrowreplaceString = ""
                        ElseIf lRowParts(1) = "2" Then
                            Dim lwithrowreplaceString As String = lRowParts(0)
                            lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)
                            llstpWithoutRowesepString = lwithrowreplaceString.Split(vbCrLf)
                            For j As Integer = 0 To llstpWithoutRowesepString.Length - 1
                                ltradeFile = TradeFileName(llstpWithoutRowesepString(j).Substring(llstpWithoutRowesepString(j).IndexOf("?>") + 2))
                                If ltradeFile = "" Then
                                    ltradeFile = "Other"
                                End If
                                Try
                                    If lFile.lFilepath <> "" Then
                                        If System.IO.File.Exists(lFilePath + ltradeFile) Then
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        Else
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)

                                        End If
                                    Else
                                        If System.IO.File.Exists(CurrentDirPath + "\" + ltradeFile) Then
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                        Else
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                        End If
                                    End If
                                Catch ex As Exception
                                    lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                    lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)
                                End Try

                            Next
                            lwithrowreplaceString = ""
                        ElseIf lRowParts(1) = "3" Then
                            Dim lwithrowreplaceString As String = lRowParts(0)
                            lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)

                            llstpWithoutRowesepString = lwithrowreplaceString.Split(vbCrLf)
                            ltradeFile = TradeFileName(llstpWithoutRowesepString(0).Substring(llstpWithoutRowesepString(0).IndexOf("?>") + 2))
                            If ltradeFile = "" Then
                                ltradeFile = "Other"
                            End If
                            For j As Integer = 0 To llstpWithoutRowesepString.Length - 1
                                Dim lstrrawdataread As String = ""

                                Try
                                    If lFile.lFilepath <> "" Then
                                        If System.IO.File.Exists(lFilePath + ltradeFile) Then
                                            lstrrawdataread = System.IO.File.ReadAllText(lFilePath + ltradeFile)
                                            If lstrrawdataread.Contains(llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim) Then
                                                Continue For
                                            Else
                                                lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                                lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                            End If
                                        Else
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                        End If
                                    Else
                                        If System.IO.File.Exists(CurrentDirPath + "\" + ltradeFile) Then
                                            lstrrawdataread = System.IO.File.ReadAllText(CurrentDirPath + "\" + ltradeFile)
                                            If Not lstrrawdataread.Contains(llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim) Then
                                                lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                                lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                            End If

                                        Else
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                        End If
                                    End If
                                Catch ex As Exception
                                    lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                    lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                End Try


                            Next
                            lwithrowreplaceString = ""
                        ElseIf lRowParts(1) = "4" Then
                            Dim lwithrowreplaceString As String = lRowParts(0)
                            lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)

                            llstpWithoutRowesepString = lwithrowreplaceString.Split(vbCrLf)
                            For j As Integer = 0 To llstpWithoutRowesepString.Length - 1
                                ltradeFile = "OTHERS"
                                Try
                                    If lFile.lFilepath <> "" Then
                                        If System.IO.File.Exists(lFilePath + ltradeFile) Then

                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                        Else
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                        End If
                                    Else
                                        If System.IO.File.Exists(CurrentDirPath + "\" + ltradeFile) Then
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                        Else
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                        End If
                                    End If
                                Catch ex As Exception

                                    lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                    lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                End Try


                            Next
                            lwithrowreplaceString = ""
                        Else
                            Dim lwithrowreplaceString As String = lRowParts(0)
                            lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)

                            llstpWithoutRowesepString = lwithrowreplaceString.Split(vbCrLf)
                            For j As Integer = 0 To llstpWithoutRowesepString.Length - 1
                                ltradeFile = TradeFileName(llstpWithoutRowesepString(j).Substring(llstpWithoutRowesepString(j).IndexOf("?>") + 2))
                                If ltradeFile = "" Then
                                    ltradeFile = "Other"
                                End If
                                Try
                                    If lFile.lFilepath <> "" Then
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                    Else
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                    End If
                                Catch ex As Exception
                                    lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                    lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(j).Substring(0, llstpWithoutRowesepString(j).IndexOf("?>")).Trim + vbNewLine)

                                End Try


                            Next
                            lwithrowreplaceString = ""
                        End If
                    Catch ex As Exception
                        lFile.WriteFile(ltradeFile, lRowParts(0).Replace(TradeDataSeparator.Trim, vbCrLf))

                    End Try


                Next
            ElseIf lFileKind = "2" Then
                Dim lreplacementString() As String = lMess.Split(vbCrLf)
                Dim lRowParts() As String = Nothing
                Dim llstpWithoutRowesepString() As String = Nothing
                Dim lrowString() As String = lreplacementString(0).Split(TradeRowSeparator.Trim)

                For j As Integer = 0 To lrowString.Length - 1
                    lRowParts = lrowString(j).Split(TradeSegIndSeparator.Trim)
                    If lRowParts(1) = "1" Then
                        Dim lwithrowreplaceString As String = lRowParts(0)
                        lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)
                        llstpWithoutRowesepString = lwithrowreplaceString.Split(vbCrLf)
                        For k As Integer = 0 To llstpWithoutRowesepString.Length - 1
                            ltradeFile = TradeFileName(llstpWithoutRowesepString(k).Substring(llstpWithoutRowesepString(k).IndexOf("?>") + 2))
                            If ltradeFile = "" Then
                                ltradeFile = "Other"
                            End If
                            Try
                                If lFile.lFilepath <> "" Then
                                    If System.IO.File.Exists(lFilePath + ltradeFile) Then
                                        System.IO.File.Delete(lFilePath + ltradeFile)
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                    Else
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                    End If
                                Else
                                    If System.IO.File.Exists(CurrentDirPath + "\" + ltradeFile) Then
                                        System.IO.File.Delete(CurrentDirPath + "\" + ltradeFile)
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                    Else
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                    End If
                                End If
                            Catch ex As Exception
                                lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                            End Try
                        Next

                        lwithrowreplaceString = ""
                    ElseIf lRowParts(1) = "2" Then
                        Dim lwithrowreplaceString As String = lRowParts(0)
                        lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)
                        llstpWithoutRowesepString = lwithrowreplaceString.Split(vbCrLf)
                        For k As Integer = 0 To llstpWithoutRowesepString.Length - 1
                            ltradeFile = TradeFileName(llstpWithoutRowesepString(k).Substring(llstpWithoutRowesepString(k).IndexOf("?>") + 2))
                            If ltradeFile = "" Then
                                ltradeFile = "Other"
                            End If
                            Try
                                If lFile.lFilepath <> "" Then
                                    If System.IO.File.Exists(lFilePath + ltradeFile) Then
                                        System.IO.File.Delete(lFilePath + ltradeFile)
                                        lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                    Else
                                        lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                    End If
                                Else
                                    If System.IO.File.Exists(CurrentDirPath + "\" + ltradeFile) Then
                                        System.IO.File.Delete(CurrentDirPath + "\" + ltradeFile)
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                    Else
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                    End If
                                End If
                            Catch ex As Exception
                                lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                            End Try

                        Next

                        lwithrowreplaceString = ""
                    ElseIf lRowParts(1) = "3" Then
                        Dim lwithrowreplaceString As String = lRowParts(0)
                        lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)
                        llstpWithoutRowesepString = lwithrowreplaceString.Split(vbCrLf)
                        For k As Integer = 0 To llstpWithoutRowesepString.Length - 1
                            ltradeFile = TradeFileName(llstpWithoutRowesepString(k).Substring(llstpWithoutRowesepString(k).IndexOf("?>") + 2))
                            If ltradeFile = "" Then
                                ltradeFile = "Other"
                            End If
                            Try
                                If lFile.lFilepath <> "" Or lFile.lBackupFilePath <> "" Then
                                    Dim FilextTrade As New FileInfo(lFile.lFilepath + ltradeFile)
                                    Dim FilextTradeBK As New FileInfo(lFile.lBackupFilePath + ltradeFile)
                                    If System.IO.File.Exists(lFile.lFilepath + ltradeFile) Then
                                        If FilextTrade.Length = 0 Then
                                            System.IO.File.Delete(lFile.lFilepath + ltradeFile)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile_Access(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                        Else
                                            Continue For
                                        End If
                                    Else
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        If lFile.lFilepath <> "" Then
                                            If Not System.IO.File.Exists(lFile.lBackupFilePath + ltradeFile) Then
                                                lFile.WriteInTradeFile(lFile.lBackupFilePath & ltradeFile, "")
                                                lFile.WriteInTradeFile_Access(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                            End If
                                        Else
                                            lFile.WriteInTradeFile_Access(ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                        End If
                                    End If
                                Else
                                    Dim Filext As New FileInfo(CurrentDirPath + "\" + ltradeFile)
                                    If System.IO.File.Exists(CurrentDirPath + "\" + ltradeFile) Then
                                        If Filext.Length = 0 Then
                                            System.IO.File.Delete(CurrentDirPath + "\" + ltradeFile)
                                            lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                            lFile.WriteInTradeFile_Access(ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                        End If
                                    Else
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile_Access(ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                    End If
                                End If
                            Catch ex As Exception
                                lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                lFile.WriteInTradeFile_Access(ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                            End Try
                        Next

                        lwithrowreplaceString = ""
                    ElseIf lRowParts(1) = "4" Then
                        Dim lwithrowreplaceString As String = lRowParts(0)
                        lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)
                        llstpWithoutRowesepString = lwithrowreplaceString.Split(vbCrLf)
                        For k As Integer = 0 To llstpWithoutRowesepString.Length - 1
                            ltradeFile = "OTHERS"
                            Try
                                If lFile.lFilepath <> "" Then
                                    If System.IO.File.Exists(lFilePath + ltradeFile) Then
                                        System.IO.File.Delete(lFilePath + ltradeFile)
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                    Else
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                    End If
                                Else
                                    If System.IO.File.Exists(CurrentDirPath + "\" + ltradeFile) Then
                                        System.IO.File.Delete(CurrentDirPath + "\" + ltradeFile)
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                    Else
                                        lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                        lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                    End If
                                End If
                            Catch ex As Exception
                                lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                            End Try

                        Next

                        lwithrowreplaceString = ""
                    Else
                        Dim lwithrowreplaceString As String = lRowParts(0)
                        lwithrowreplaceString = lwithrowreplaceString.Replace(TradeDataSeparator, vbCrLf)
                        llstpWithoutRowesepString = lwithrowreplaceString.Split(vbCrLf)
                        For k As Integer = 0 To llstpWithoutRowesepString.Length - 1
                            ltradeFile = TradeFileName(llstpWithoutRowesepString(k).Substring(llstpWithoutRowesepString(k).IndexOf("?>") + 2))
                            If ltradeFile = "" Then
                                ltradeFile = "Other"
                            End If
                            Try
                                If lFile.lFilepath <> "" Then
                                    lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                    lFile.WriteInTradeFile(lFile.lFilepath + ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                Else
                                    lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                    lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                                End If
                            Catch ex As Exception
                                lFile.WriteInFile(lLogFile, ltradeFile & "   -----     " & System.DateTime.Now.ToString + vbNewLine)
                                lFile.WriteInTradeFile(ltradeFile, llstpWithoutRowesepString(k).Substring(0, llstpWithoutRowesepString(k).IndexOf("?>")).Trim)
                            End Try

                        Next
                        lwithrowreplaceString = ""
                    End If
                Next
            End If
        End If

    End Sub

    Private Sub fn_CheckData(ByVal lTradeMessageFile_new As String, ByVal str As String, ByVal fileType As String)
        Dim stng() As String

        If fileType = "1" Then
            Dim StrBuilderData As System.Text.StringBuilder = New System.Text.StringBuilder()

            stng = str.Split(vbCr)
            For i As Integer = 0 To stng.Length - 1
                StrBuilderData.Append(stng(i).Substring(0, stng(i).IndexOf("?>")))

            Next
            lFile.WriteInFile(lTradeMessageFile_new, StrBuilderData.ToString)
        ElseIf fileType = "2" Then
            Dim StrBuilderDatas As System.Text.StringBuilder = New System.Text.StringBuilder()
            Dim stngs() As String

            stngs = str.Split(vbCr)
            For j As Integer = 0 To stngs.Length - 1
                lFile.WriteInFile(TradeFileName(stngs(j).Substring(stngs(j).IndexOf("?>") + 2)), stngs(j).Substring(0, stngs(j).IndexOf("?>")).Trim)

            Next

        End If
    End Sub

    Public Sub UpdateStatusMess(ByVal lStatusMess As String, ByVal lColorCode As String)
        Try

            Invoke(New STATUSUPDATE(AddressOf lblStatusMessUpdate), New String() {lStatusMess, lColorCode})
        Catch ex As Exception

        End Try
    End Sub

    Private lConnectionLog As String
    Private lIssueLog As String
    Public TradeSeparator As String = My.Settings.TradeSeparate
    Public TradeRowSeparator As String = My.Settings.TradeRowSeparate
    Public TradeSegIndSeparator As String = My.Settings.SegIndSeparate
    Public TradeDataSeparator As String = My.Settings.TradeDataSeparate
    Delegate Sub STATUSUPDATE(ByVal lStatusMess As String, ByVal lColorCode As String)

    Public Sub lblStatusMessUpdate(ByVal lStatusMess As String, ByVal lColorCode As String, Optional ByVal lblBroadCast As String = "U")
        If lblBroadCast = "U" Then
            lbl_RemoteStatus.Visible = True
            lbl_RemoteStatus.Text = "REMOTE SERVER STATUS : " + lStatusMess
            If lColorCode = "1" Then
                lbl_RemoteStatus.ForeColor = Color.Blue

                lFile.WriteInFile(lConnectionLog, "OTD EXE Connected With Server At   -----     " & System.DateTime.Now.ToString + vbNewLine)
            Else
                lbl_RemoteStatus.ForeColor = Color.Red
                lFile.WriteInFile(lConnectionLog, "OTD EXE Disconnected from Server At   -----     " & System.DateTime.Now.ToString + vbNewLine)

            End If
        Else
            lbl_BroadCastMsg.Text = "BROADCAST STATUS : " + lStatusMess
        End If
    End Sub

    Public Sub UpdateCTCLStatusMess(ByVal lStatusMess As String, ByVal lColorCode As String)
        Invoke(New STATUSUPDATE(AddressOf lblCTCLStatusMessUpdate), New String() {lStatusMess, lColorCode})
    End Sub

    Public Sub lblCTCLStatusMessUpdate(ByVal lStatusMess As String, ByVal lColorCode As String)
        lbl_CTCLStatus.Visible = True
        lbl_CTCLStatus.Text = "REMOTE SERVER MESSAGE : " + lStatusMess
        If lColorCode = "1" Then
            lbl_CTCLStatus.ForeColor = Color.Blue
        Else
            lbl_CTCLStatus.ForeColor = Color.Red
        End If
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        Try
            Me.Show()
            Me.WindowState = FormWindowState.Normal
            NotifyIcon1.Visible = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Form1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Try
            If WindowState = FormWindowState.Minimized Then
                Me.WindowState = FormWindowState.Minimized
                NotifyIcon1.Visible = True
                Me.Hide()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub

    Private Sub btnlogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ErroLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ErrorLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lLogoutMessage As String
        lLogoutMessage = "6001" + getLoginID.PadRight(15, " ") + getMemberID.PadRight(10, " ") + getPASSWORD.PadRight(8, " ") + getBBSID.PadRight(10, " ")
        ProcessSendMessageForRemote(lLogoutMessage)

    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Try
            Dim lLogoutMessage As String
            lLogoutMessage = "6001" + getLoginID.PadRight(15, " ") + getMemberID.PadRight(10, " ") + getPASSWORD.PadRight(8, " ") + getBBSID.PadRight(10, " ")
            ProcessSendMessageForRemote(lLogoutMessage)

            Process.GetCurrentProcess().Kill()
        Catch ex As Exception
            Process.GetCurrentProcess().Kill()
        End Try

    End Sub

    Private Sub BBSIML_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            lFile.WriteInFile(lLogFile, "EXE CLOSED AT " + System.DateTime.Now.ToString + vbNewLine)
            Dim lLogoutMessage As String
            lLogoutMessage = "6001" + getLoginID.PadRight(15, " ") + getMemberID.PadRight(10, " ") + getPASSWORD.PadRight(8, " ") + getBBSID.PadRight(10, " ")
            ProcessSendMessageForRemote(lLogoutMessage)
            Process.GetCurrentProcess().Kill()
        Catch ex As Exception
            Process.GetCurrentProcess().Kill()
        End Try
    End Sub

    Public Sub sendHealthCheck()
        Try
            If lTCPClientRemote.Connected Then
                lRemoteWriteStream.WriteLine("Healthcheckup")
                lRemoteWriteStream.Flush()
                lClientMessage.Remove(0, lClientMessage.Length)
            Else
                UpdateStatusMess("Unable to Connect Remote Machine", "2")
                FileWrite(lERROR, "Unable to Connect Remote Machine")
            End If
        Catch ex As Exception
            StopAllActivity("52", ex.ToString)
            FileWrite(lERROR, ex.ToString)
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TMR_SENDMSGTOSERVER.Tick
        sendHealthCheck()

    End Sub

    Private Sub SettingsiniToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsiniToolStripMenuItem.Click
        Me.Size = New System.Drawing.Size(445, 174)
        If System.IO.File.Exists("settings.ini") Then
            System.Diagnostics.Process.Start("settings.ini")
        Else
            MsgBox("There is no Settings.ini Present in Folder")
        End If

    End Sub

    Private Sub CustomDownloadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustomDownloadToolStripMenuItem.Click
        Me.Size = New System.Drawing.Size(445, 274)
    End Sub
    Dim count As Integer

    Public Sub CustomDownload(ByVal orderno As String)
        Try
            If lTCPClientRemote.Connected Then
                lRemoteWriteStream.WriteLine("9000~" + orderno + "~3.1" + "  ")
                lRemoteWriteStream.Flush()
            Else
                UpdateStatusMess("Unable to Connect Remote Machine", "2")
                FileWrite(lERROR, "Unable to Connect Remote Machine")
            End If
        Catch ex As Exception
            StopAllActivity("52", ex.ToString)
        End Try
    End Sub

    Private Sub btn_download_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_download.Click
        CustomDownload(txt_orderno.Text)
        txt_orderno.Text = ""
        Me.Size = New System.Drawing.Size(445, 174)
    End Sub


    Private Sub DeltaDownloadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeltaDownloadToolStripMenuItem.Click
        Me.Size = New System.Drawing.Size(445, 174)
        lFile.WriteInFile(lLogFile, "Delta Download At   -----     " & System.DateTime.Now.ToString + vbNewLine)
        lFile.deltafileupdate()
        System.Diagnostics.Process.Start(Application.ExecutablePath)
        Application.Exit()

    End Sub

    Private Sub ProxyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProxyToolStripMenuItem.Click
        ProxySettings.Show()

    End Sub

    Public Sub sendDeltaDownload()
        Try
            If lTCPClientRemote.Connected Then
                lRemoteWriteStream.WriteLine("DeltaDownload")
                lRemoteWriteStream.Flush()
                lClientMessage.Remove(0, lClientMessage.Length)
            Else
                UpdateStatusMess("Unable to Connect Remote Machine", "2")
                FileWrite(lERROR, "Unable to Connect Remote Machine")
            End If
        Catch ex As Exception
            StopAllActivity("52", ex.ToString)
            FileWrite(lERROR, ex.ToString)
        End Try
    End Sub

    Private Sub SingleTradeDownloadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub MesaageLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MesaageLogToolStripMenuItem.Click
        MesaageLogToolStripMenuItem.Checked = Not MesaageLogToolStripMenuItem.Checked
    End Sub

    Private counter As Integer

End Class
