Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Threading.Tasks

' The program reads Settings.ini from the working folder, which is the process's own: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module TestSupport
    ' Server sides of ended sessions stay open: a connection that closes makes the client reconnect.
    Private ReadOnly Kept As New List(Of TcpClient)

    ' Makes a new working folder with a Settings.ini of the given lines over the plain ones, and enters it.
    Function NewWorkFolder(ByVal pPort As Integer, ParamArray pSettings() As String) As String
        Dim lFolder As String = Path.Combine(Path.GetTempPath(), "welrara-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(lFolder)
        Directory.SetCurrentDirectory(lFolder)
        Dim lLines As New List(Of String) From {"REMOTESERVERIP=127.0.0.1", "REMOTESERVERPORT=" & pPort, "MEMBERID=M1001", "BBSID=BBS01",
            "LOGINID=USER01", "PASSWORD=PASS01", "ALLOWDOWNLOAD=Y", "TIMESTAMP=00000000", "MEMBERTYPE=TM", "FILETYPE=1",
            "EncryptPassword=N", "FilePath=", "BackupFilePath=", "Proxy=N"}
        For Each lSetting As String In pSettings
            lLines(lLines.FindIndex(Function(l) l.Split("="c)(0) = lSetting.Split("="c)(0))) = lSetting
        Next
        System.IO.File.WriteAllLines("Settings.ini", lLines)
        Return lFolder
    End Function

    Function Setting(ByVal pKey As String) As String
        Return System.IO.File.ReadAllLines("Settings.ini").First(Function(l) l.StartsWith(pKey & "=")).Substring(pKey.Length + 1)
    End Function

    ' Lets the window's thread handle what the client's threads hand it, until pDone or 10 seconds.
    Sub Pump(ByVal pDone As Func(Of Boolean))
        Dim lWatch As Stopwatch = Stopwatch.StartNew()
        While Not pDone()
            If lWatch.Elapsed.TotalSeconds > 10 Then Throw New TimeoutException()
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    ' Closes the next message box shown on any thread; the task's result tells whether one came.
    Function CloseNextMessageBox() As Task(Of Boolean)
        Return Task.Run(Function()
                            Dim lWatch As Stopwatch = Stopwatch.StartNew()
                            While lWatch.Elapsed.TotalSeconds < 10
                                Try
                                    Dim lBox As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                    If lBox IsNot Nothing Then
                                        lBox.Invoke(Sub() lBox.Close())
                                        Return True
                                    End If
                                Catch ex As InvalidOperationException
                                    ' The open forms changed while they were read: read them again.
                                End Try
                                Thread.Sleep(20)
                            End While
                            Return False
                        End Function)
    End Function

    Function Find(ByVal pForm As Form, ByVal pName As String) As Control
        Return pForm.Controls.Find(pName, True)(0)
    End Function

    Function MenuItem(ByVal pForm As Form, ByVal pName As String) As ToolStripMenuItem
        Return pForm.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripMenuItem)()).First(Function(i) i.Name = pName)
    End Function

    ' Opens the main window as the program does: its Load reads Settings.ini and connects.
    Function OpenMainWindow() As BBSIML
        Dim lWindow As New BBSIML
        lWindow.Show()
        Return lWindow
    End Function

    ' Ends a logged-in session with a closing broadcast, as the server does, then drops the window
    ' without closing it: closing sends the logout and kills the process.
    Sub EndSession(ByVal pWindow As BBSIML, ByVal pServer As ServerSide)
        pServer.Send("9999SESSION CLOSED3.1  CLS")
        Pump(Function() Find(pWindow, "lbl_RemoteStatus").Text.StartsWith("REMOTE SERVER STATUS : Disconnected"))
        pWindow.Dispose()
    End Sub

    ' The server's side of the client's connections, played by the test.
    Class ServerSide
        Private ReadOnly Listener As New TcpListener(IPAddress.Loopback, 0)
        Private Reader As StreamReader
        Private Writer As StreamWriter
        Public ReadOnly Port As Integer

        Sub New()
            Listener.Start()
            Port = CType(Listener.LocalEndpoint, IPEndPoint).Port
        End Sub

        ' Takes the next connection and returns its first line, the login.
        Function Accept() As String
            Dim lAccept As Task(Of TcpClient) = Listener.AcceptTcpClientAsync()
            Pump(Function() lAccept.IsCompleted)
            Kept.Add(lAccept.Result)
            Reader = New StreamReader(lAccept.Result.GetStream())
            Writer = New StreamWriter(lAccept.Result.GetStream())
            Return ReadLine()
        End Function

        ' The next line from the client; Nothing once the client has closed the connection.
        Function ReadLine() As String
            Dim lRead As Task(Of String) = Reader.ReadLineAsync()
            Pump(Function() lRead.IsCompleted)
            Return lRead.Result
        End Function

        Sub Send(ByVal pLine As String)
            Writer.WriteLine(pLine)
            Writer.Flush()
        End Sub
    End Class
End Module
