' Loads and rewrites the key=value settings file named by FILE_PARAMETERS, and offers small
' helpers that append text to, or overwrite, any named file. ReadSettingsParameters copies the
' recognized keys into the public fields in one pass, while ReadParameters looks up a single key
' on demand. fileupdate and deltafileupdate first read every line into a two-column DataTable and
' close the reader, then rewrite the whole file with the ALLOWDOWNLOAD value switched. The methods
' with a Try block discard every exception, so callers see unchanged fields or an empty string
' rather than an error; fileupdate and deltafileupdate let exceptions propagate.
Imports System.IO
Public Class File
    ''' <summary>
    ''' The path is relative, so it is resolved against the process's current directory when each
    ''' reader or writer is opened.
    ''' </summary>
    Public Const FILE_PARAMETERS As String = "Settings.ini"
    ''' <summary>
    ''' These fields are filled only by ReadSettingsParameters and stay Nothing when their key is
    ''' absent or the read fails.
    ''' </summary>
    Public lRemoteserverip As String
    Public lRemoteserverport As String
    Public lMemberid As String
    Public lBbsid As String
    Public lLoginid As String
    Public lPassword As String
    Public lAllowdownload As String
    Public lTimestamp As String
    Public lReconnect As String
    Public lIntervalforsenddata As String
    Public lMembertype As String
    ''' <summary>
    ''' These six fields come from the bare numeric keys 1, 2, 3, 4, 5 and 0 in
    ''' ReadSettingsParameters, not from named keys.
    ''' </summary>
    Public lEq As String
    Public lEqd As String
    Public lBfx As String
    Public lSlb As String
    Public ldb As String
    Public lOthers As String
    Public lDomain As String
    Public lProxy As String
    Public lProxyuname As String
    Public lProxypass As String
    Public lRemotewebadd As String
    Public lProxyserverandport As String
    Public lencryptpass As String
    Public lFilepath As String
    Public lFileType As String
    ''' <summary>
    ''' Declared without a type, so it is an Object; ReadSettingsParameters stores a trimmed string
    ''' in it.
    ''' </summary>
    Public lBackupFilePath
    ''' <summary>
    ''' FileMode.Append creates a missing file and adds pMessage with no line break, so consecutive
    ''' calls run together; FileShare.ReadWrite lets other handles stay open on the same file.
    ''' </summary>
    Public Sub WriteInTradeFile(ByVal pFName As String, ByVal pMessage As String)
        Try
            Dim fs As System.IO.FileStream = System.IO.File.Open(pFName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
            Dim st As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
            st.Write(pMessage)
            st.Flush()
            st.Close()
            fs.Close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' FileMode.Create truncates an existing file, so afterwards it holds only pMessage.
    ''' </summary>
    Public Sub WriteInTradeFile_Access(ByVal pFName As String, ByVal pMessage As String)
        Try
            Dim fs As System.IO.FileStream = System.IO.File.Open(pFName, FileMode.Create, FileAccess.Write, FileShare.ReadWrite)
            Dim st As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
            st.Write(pMessage)
            st.Flush()
            st.Close()
            fs.Close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Appends pMessage followed by a line terminator, one line per call.
    ''' </summary>
    Public Sub WriteFile(ByVal pFName As String, ByVal pMessage As String)
        Try
            Dim fs As System.IO.FileStream = System.IO.File.Open(pFName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
            Dim st As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
            st.WriteLine(pMessage)
            st.Flush()
            st.Close()
            fs.Close()
        Catch ex As Exception
        End Try
    End Sub
    Public Sub WriteInFile(ByVal pFName As String, ByVal pMessage As String)
        Try
            Dim fs As System.IO.FileStream = System.IO.File.Open(pFName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
            Dim st As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
            st.WriteLine(pMessage)
            st.Flush()
            st.Close()
            fs.Close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only opens and closes the file; a missing or locked file raises an exception that the Catch
    ''' discards.
    ''' </summary>
    Public Sub ReadFile(ByVal pFName As String)
        Try
            Dim fs As System.IO.FileStream = System.IO.File.Open(pFName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(fs)
            sr.Close()
            fs.Close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Matches keys case-insensitively after trimming, and returns the trimmed value; for the line
    ''' " Reconnect = Y " and the request "reconnect", the result is "Y".
    ''' </summary>
    Function ReadParameters(ByVal lReqOption As String) As String
        Dim sr As StreamReader = Nothing
        Dim lLine As String
        Dim lArr() As String
        ' Assigned before the Try so that a missing file or a missing key yields an empty string
        ' rather than Nothing.
        ReadParameters = ""
        Try
            sr = New StreamReader(FILE_PARAMETERS)
            lLine = sr.ReadLine()
            Do Until lLine Is Nothing
                ' The limit of 2 keeps any later "=" inside the value, so "A=b=c" gives the value
                ' "b=c"; a line with no "=" gives one element and is skipped.
                lArr = Split(lLine, "=", 2)
                If lArr.Length = 2 Then
                    Select Case UCase(Trim(lArr(0)))
                        Case UCase(Trim(lReqOption))
                            ReadParameters = Trim(lArr(1))
                            ' Stops at the first matching line, so later duplicates of the key are
                            ' ignored.
                            Exit Do
                    End Select
                End If
                lLine = sr.ReadLine()
            Loop
            sr.Dispose()
            sr.Close()
            Return (ReadParameters)
        Catch ex As Exception
        End Try
    End Function

    Sub WriteParameters(ByVal lReqOption As String)
        Dim sr As StreamReader = Nothing
        Dim lLine As String = ""
        Dim sb As New System.Text.StringBuilder

        Try
            sr = New StreamReader(FILE_PARAMETERS)

        Catch ex As Exception

        End Try
    End Sub
    Sub fileupdate()
        Dim fStream As New StreamReader(FILE_PARAMETERS)
        Dim lineOfText As String
        Dim words() As String

        Dim dataTableInstance As New System.Data.DataTable()
        Dim column As System.Data.DataColumn = New System.Data.DataColumn("first")
        dataTableInstance.Columns.Add(column)
        column = New System.Data.DataColumn("second")
        dataTableInstance.Columns.Add(column)
        ' Peek returns -1 at end of stream, so every line is read, blank ones included.
        Do While fStream.Peek() > -1
            lineOfText = fStream.ReadLine
            ' A line without "=" splits into one element, and Rows.Add leaves the second column as
            ' DBNull.
            words = lineOfText.Split(New Char() {"="c}, 2)
            dataTableInstance.Rows.Add(words)

        Loop
        ' The read handle must be released before the StreamWriter below opens the same path for
        ' writing.
        fStream.Dispose()
        fStream.Close()
        ' Opening a StreamWriter on the path truncates the file, so the loop must write back every
        ' row it read.
        Dim writer As TextWriter = New StreamWriter(FILE_PARAMETERS)
        For i As Integer = 0 To dataTableInstance.Rows.Count - 1
            ' The value is compared trimmed and upper-cased, so "y " matches, but the key must
            ' equal "ALLOWDOWNLOAD" exactly, so " allowdownload=Y" is left unchanged; ToString on
            ' a DBNull value gives an empty string.
            If dataTableInstance.Rows(i).Item(1).ToString().Trim().ToUpper() = "Y" And dataTableInstance.Rows(i).Item(0).ToString() = "ALLOWDOWNLOAD" Then
                writer.WriteLine(dataTableInstance.Rows(i).Item(0).ToString() + "=" + "N")
            Else
                ' Every other line, a line without "=" too, is written back as it was read, keeping
                ' its original spacing and order.
                writer.WriteLine(dataTableInstance.Rows(i).Item(0).ToString() + If(IsDBNull(dataTableInstance.Rows(i).Item(1)), "", "=" + dataTableInstance.Rows(i).Item(1).ToString()))
            End If
        Next
        ' Close flushes the buffered text; without it the rewritten file could be left empty or
        ' incomplete.
        writer.Close()

    End Sub
    ''' <summary>
    ''' Mirrors fileupdate but switches ALLOWDOWNLOAD from N back to Y, with the same exact,
    ''' case-sensitive key match.
    ''' </summary>
    Sub deltafileupdate()
        Dim fStream As New StreamReader(FILE_PARAMETERS)
        Dim lineOfText As String
        Dim words() As String
        Dim dataTableInstance As New System.Data.DataTable()
        Dim column As System.Data.DataColumn = New System.Data.DataColumn("first")
        dataTableInstance.Columns.Add(column)
        column = New System.Data.DataColumn("second")
        dataTableInstance.Columns.Add(column)
        Do While fStream.Peek() > -1
            lineOfText = fStream.ReadLine
            words = lineOfText.Split(New Char() {"="c}, 2)
            dataTableInstance.Rows.Add(words)

        Loop
        fStream.Dispose()
        fStream.Close()

        Dim writer As TextWriter = New StreamWriter(FILE_PARAMETERS)

        For i As Integer = 0 To dataTableInstance.Rows.Count - 1
            ' "n" or " N " also match, because only the value is trimmed and upper-cased before
            ' the comparison.
            If dataTableInstance.Rows(i).Item(1).ToString().Trim().ToUpper() = "N" And dataTableInstance.Rows(i).Item(0).ToString() = "ALLOWDOWNLOAD" Then
                writer.WriteLine(dataTableInstance.Rows(i).Item(0).ToString() + "=" + "Y")
            Else
                ' DBNull marks a line that had no "=", so no separator is added back for it.
                writer.WriteLine(dataTableInstance.Rows(i).Item(0).ToString() + If(IsDBNull(dataTableInstance.Rows(i).Item(1)), "", "=" + dataTableInstance.Rows(i).Item(1).ToString()))
            End If
        Next

        writer.Close()
    End Sub
    ''' <summary>
    ''' Unlike ReadParameters, the loop never exits early, so when a key repeats the last occurrence
    ''' wins; fields are not cleared first, so keys missing from the file keep any earlier values.
    ''' </summary>
    Sub ReadSettingsParameters()
        Dim sr As StreamReader = Nothing
        Dim lLine As String
        Dim lArr() As String
        Try
            sr = New StreamReader(FILE_PARAMETERS)
            lLine = sr.ReadLine()
            Do Until lLine Is Nothing
                lArr = Split(lLine, "=", 2)
                ' A key without "=" reads as an empty value.
                ReDim Preserve lArr(1)
                ' Keys are trimmed and upper-cased, so " reconnect = Y " sets lReconnect to "Y";
                ' unrecognized keys fall through without effect.
                Select Case UCase(Trim(lArr(0)))
                    Case "REMOTESERVERIP"
                        lRemoteserverip = Trim(lArr(1))
                    Case "REMOTESERVERPORT"
                        lRemoteserverport = Trim(lArr(1))
                    Case "MEMBERID"
                        lMemberid = Trim(lArr(1))
                    Case "BBSID"
                        lBbsid = Trim(lArr(1))
                    Case "LOGINID"
                        lLoginid = Trim(lArr(1))
                    Case "PASSWORD"
                        lPassword = Trim(lArr(1))
                    Case "ALLOWDOWNLOAD"
                        lAllowdownload = Trim(lArr(1))
                    Case "TIMESTAMP"
                        lTimestamp = Trim(lArr(1))
                    Case "RECONNECT"
                        lReconnect = Trim(lArr(1))
                    Case "INTERVALFORSENDDATA"
                        lIntervalforsenddata = Trim(lArr(1))
                    Case "MEMBERTYPE"
                        lMembertype = Trim(lArr(1))
                    ' Numeric keys are matched as text, so "01" does not match "1".
                    Case "1"
                        lEq = Trim(lArr(1))
                    Case "2"
                        lEqd = Trim(lArr(1))
                    Case "3"
                        lBfx = Trim(lArr(1))
                    Case "4"
                        lSlb = Trim(lArr(1))
                    Case "5"
                        ldb = Trim(lArr(1))
                    Case "0"
                        lOthers = Trim(lArr(1))
                    Case "FILETYPE"
                        lFileType = Trim(lArr(1))
                    Case "ENCRYPTPASSWORD"
                        lencryptpass = Trim(lArr(1))
                    Case "PROXY"
                        lProxy = Trim(lArr(1))
                    Case "DOMAIN"
                        lDomain = Trim(lArr(1))
                    Case "PROXYUSERNAME"
                        lProxyuname = Trim(lArr(1))
                    Case "PROXYPASSWORD"
                        lProxypass = Trim(lArr(1))
                    Case "REMOTEWEBADDRESS"
                        lRemotewebadd = Trim(lArr(1))
                    Case "PROXYSERVERANDPORT"
                        lProxyserverandport = Trim(lArr(1))
                    Case "FILEPATH"
                        lFilepath = Trim(lArr(1))
                    Case "BACKUPFILEPATH"
                        lBackupFilePath = Trim(lArr(1))
                End Select
                lLine = sr.ReadLine()
            Loop
            ' If an exception is raised mid-file, the fields already set keep their new values and
            ' the rest keep their old ones.
            sr.Dispose()
            sr.Close()
        Catch ex As Exception
        End Try
    End Sub

End Class
