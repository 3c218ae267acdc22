' Stand-in for the remote trade download server that WELRARA logs in to; the real server can't be
' had here. It listens on 127.0.0.1 at the port given as its first argument and serves the members
' and trades of a data file (trades.txt beside it, or the file given as its second argument):
'   MEMBER|<member id>|<password>
'   TRADE|<member id>|<srno>|<order no>|<segment>|<trade file name>|<trade text>
' Trades appended to that file are sent to their member while connected. Operator lines on standard
' input go to every connected client: status <text>, broadcast <text>, close <text> (a broadcast
' that ends the session). Each line a client sends is written to the console.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module TradeServer
    ' The client's separators: My.Settings TradeSeparate, TradeRowSeparate, SegIndSeparate and
    ' TradeDataSeparate; "?>" stands between a trade's text and its trade file name.
    Private Const TradeSeparate As String = "{"
    Private Const TradeRowSeparate As String = "}"
    Private Const SegIndSeparate As String = "^"
    Private Const TradeDataSeparate As String = "#@#"
    Private Const Version As String = "3.1  "

    Private DataFile As String
    Private ReadOnly Sessions As New List(Of Session)
    ' The last srno that each member acknowledged while the stand-in ran, for delta logins.
    Private ReadOnly Acked As New Dictionary(Of String, Integer)

    Private Class Session
        Public Member As String
        Public LastSent As Integer
        Public Writer As StreamWriter
        Public Sub Send(ByVal pLine As String)
            SyncLock Me
                Writer.WriteLine(pLine)
                Writer.Flush()
            End SyncLock
        End Sub
    End Class

    Sub Main(ByVal args() As String)
        DataFile = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "trades.txt"))
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("Trade server stand-in on 127.0.0.1:" & args(0) & ", data " & DataFile)
        StartThread(AddressOf ReadOperator)
        StartThread(AddressOf SendAppended)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            StartThread(Sub() Serve(client))
        Loop
    End Sub

    Private Sub StartThread(ByVal pWork As ThreadStart)
        Dim t As New Thread(pWork)
        t.IsBackground = True
        t.Start()
    End Sub

    ' The data file's lines of one kind, split into their fields.
    Private Function Records(ByVal pKind As String) As List(Of String())
        Return System.IO.File.ReadAllLines(DataFile).Select(Function(l) l.Split(New Char() {"|"c}, 7)).Where(Function(f) f(0) = pKind).ToList()
    End Function

    ' A member's trades in srno order: fields 2 srno, 3 order no, 4 segment, 5 trade file name, 6 text.
    Private Function TradesOf(ByVal pMember As String) As List(Of String())
        Return Records("TRADE").Where(Function(f) f.Length = 7 AndAlso f(1) = pMember).OrderBy(Function(f) CInt(f(2))).ToList()
    End Function

    ' "<code>{<srno>{<rows>": a row holds the lines of one segment and trade file joined by "#@#",
    ' then "^" and the segment; a line is the trade text, "?>" and the trade file name.
    Private Function Message(ByVal pCode As String, ByVal pSrno As Integer, ByVal pTrades As IEnumerable(Of String())) As String
        Dim lRows = pTrades.GroupBy(Function(f) f(4) & SegIndSeparate & f(5)).Select(Function(g) String.Join(TradeDataSeparate, g.Select(Function(f) f(6) & "?>" & f(5))) & SegIndSeparate & g.First()(4))
        Return pCode & TradeSeparate & pSrno & TradeSeparate & String.Join(TradeRowSeparate, lRows)
    End Function

    ' Sends the member's trades after srno pAfter, one message a srno; the last of a full download as 2.
    Private Sub SendTrades(ByVal pSession As Session, ByVal pAfter As Integer, ByVal pFull As Boolean)
        Dim lBatches = TradesOf(pSession.Member).Where(Function(f) CInt(f(2)) > pAfter).GroupBy(Function(f) CInt(f(2))).ToList()
        For i As Integer = 0 To lBatches.Count - 1
            pSession.Send(Message(If(pFull AndAlso i = lBatches.Count - 1, "2", "1"), lBatches(i).Key, lBatches(i)))
            pSession.LastSent = lBatches(i).Key
        Next
    End Sub

    Private Function Connected() As List(Of Session)
        SyncLock Sessions
            Return Sessions.ToList()
        End SyncLock
    End Function

    Private Sub Serve(ByVal pClient As TcpClient)
        Dim lSession As New Session
        Try
            Dim lReader As New StreamReader(pClient.GetStream())
            lSession.Writer = New StreamWriter(pClient.GetStream())
            Dim lLogin As String = lReader.ReadLine()
            Console.WriteLine("< " & lLogin)
            ' "1900" (10), member id (10, or 20 past 8 characters), login id (15), BBS id (10),
            ' password (8), timestamp (8), download flag (1), " ", member type (2), "3.1  ".
            Dim w As Integer = If(lLogin.Length >= 80, 20, 10)
            lSession.Member = lLogin.Substring(10, w).Trim()
            Dim lPassword As String = lLogin.Substring(35 + w, 8).Trim()
            Dim lFull As Boolean = lLogin.Substring(51 + w, 1) = "Y"
            If Not Records("MEMBER").Any(Function(f) f.Length = 3 AndAlso f(1) = lSession.Member AndAlso f(2) = lPassword) Then
                lSession.Send("8001INVALID MEMBER ID OR PASSWORD")
                Return
            End If
            lSession.Send("7000LOGGED IN AS MEMBER " & lSession.Member)
            SyncLock Acked
                If Not lFull Then Acked.TryGetValue(lSession.Member, lSession.LastSent)
            End SyncLock
            SendTrades(lSession, lSession.LastSent, lFull)
            SyncLock Sessions
                Sessions.Add(lSession)
            End SyncLock
            Do
                Dim lLine As String = lReader.ReadLine()
                If lLine Is Nothing Then Exit Do
                Console.WriteLine(lSession.Member & " < " & lLine)
                Dim f() As String = lLine.Split("~"c)
                If f(0) = "1111" AndAlso f.Length > 2 Then
                    SyncLock Acked
                        Dim lLast As Integer = 0
                        Acked.TryGetValue(lSession.Member, lLast)
                        Acked(lSession.Member) = Math.Max(lLast, CInt(f(2)))
                    End SyncLock
                ElseIf f(0) = "9000" AndAlso f.Length > 1 Then
                    Dim lOrder = TradesOf(lSession.Member).Where(Function(t) t(3) = f(1)).ToList()
                    If lOrder.Count = 0 Then
                        lSession.Send("3" & TradeSeparate & "0" & TradeSeparate & "NO TRADES FOUND FOR ORDER NO " & f(1))
                    Else
                        lSession.Send(Message("3", lOrder.Max(Function(t) CInt(t(2))), lOrder))
                    End If
                ElseIf lLine.StartsWith("6001") Then
                    Exit Do
                End If
            Loop
        Catch ex As Exception
            Console.WriteLine("! " & ex.Message)
        Finally
            SyncLock Sessions
                Sessions.Remove(lSession)
            End SyncLock
            pClient.Close()
        End Try
    End Sub

    Private Sub SendAppended()
        Do
            Thread.Sleep(1000)
            For Each s As Session In Connected()
                Try
                    SendTrades(s, s.LastSent, False)
                Catch ex As Exception
                End Try
            Next
        Loop
    End Sub

    Private Sub ReadOperator()
        Do
            Dim lLine As String = Console.ReadLine()
            If lLine Is Nothing Then Return
            Dim lWords() As String = lLine.Split(New Char() {" "c}, 2)
            Dim lText As String = If(lWords.Length > 1, lWords(1), "")
            Dim lMessage As String
            Select Case lWords(0).ToLower()
                Case "status" : lMessage = "7001" & lText.PadRight(250)
                Case "broadcast" : lMessage = "9999" & lText & Version
                Case "close" : lMessage = "9999" & lText & Version & "CLS"
                Case Else
                    Console.WriteLine("status <text> | broadcast <text> | close <text>")
                    Continue Do
            End Select
            For Each s As Session In Connected()
                Try
                    s.Send(lMessage)
                Catch ex As Exception
                End Try
            Next
        Loop
    End Sub
End Module
