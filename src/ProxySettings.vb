Imports System.IO
Imports System.Security.Cryptography
''' <summary>
''' A settings form that reads the values typed into its text boxes, shifts each one through
''' encrypts, and rewrites the proxy block in the settings file. The rest of the class holds
''' character-code helpers: shift, binary, octal and hex conversions, and a DES pair.
''' </summary>
Public Class ProxySettings
    Private var_PUserName As String
    Private var_PPassword As String
    Private var_RemoteURL As String
    Private var_PServerIP As String
    Private var_PPORT As String
    Private var_Domain As String
    ''' <summary>
    ''' A relative path, so StreamReader and StreamWriter resolve it against the process's current
    ''' working directory, not against the executable's folder.
    ''' </summary>
    Public Const FILE_PARAMETERS As String = "Settings.ini"
    ''' <summary>
    ''' Cancel path: clears every input box and closes the form without touching the settings file.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        txtdomainname.Text = ""
        txt_PUserName.Text = ""
        txt_PPassword.Text = ""
        txt_PPort.Text = ""
        txt_PServerIP.Text = ""
        txt_RemoteURL.Text = ""
        Me.Close()
    End Sub
    ''' <summary>
    ''' Each field is shifted with encrypts over its full length; for example "ab" becomes "kl"
    ''' (97+10=107, 98+10=108). Server and port are joined as "server:port" before shifting, and the
    ''' extra 1 in the length covers the colon.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        var_Domain = encrypts(txtdomainname.Text, txtdomainname.Text.Length)
        var_PUserName = encrypts(txt_PUserName.Text, txt_PUserName.Text.Length)
        var_PPassword = encrypts(txt_PPassword.Text, txt_PPassword.Text.Length)
        var_RemoteURL = encrypts(txt_RemoteURL.Text, txt_RemoteURL.Text.Length)
        var_PServerIP = encrypts(txt_PServerIP.Text & ":" & txt_PPort.Text, txt_PServerIP.Text.Length + txt_PPort.Text.Length + 1)

        fileupdate()
    End Sub
    ''' <summary>
    ''' Loads the file into a two-column key/value table, then appends a fresh proxy block after the
    ''' existing content for each row whose key is exactly "Proxy" (case and spacing must match).
    ''' Any exception is reported in a message box instead of being raised.
    ''' </summary>
    Public Sub fileupdate1()
        Try
            Dim lineOfText As String
            Dim words As String()
            Dim objreader As New System.IO.StreamReader(FILE_PARAMETERS)
            Dim dt As New DataTable
            Dim dc As DataColumn

            dc = New DataColumn("first")
            dt.Columns.Add(dc)
            dc = New DataColumn("second")
            dt.Columns.Add(dc)

            Do While objreader.Peek() > -1
                lineOfText = objreader.ReadLine()
                ' The limit of 2 splits only at the first "=", so "a=b=c" gives key "a" and value
                ' "b=c". A line with no "=" gives a one-element array, which leaves the second
                ' column DBNull.
                words = lineOfText.Split(New Char() {"="c}, 2)
                dt.Rows.Add(words)
            Loop
            objreader.Dispose()
            objreader.Close()

            ' Append mode leaves the original lines in place, so earlier proxy lines stay and
            ' every matching "Proxy" row adds another full block.
            Dim files As FileStream = System.IO.File.Open(FILE_PARAMETERS, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
            Dim sWrite As New StreamWriter(files)


            For i As Integer = 0 To dt.Rows.Count - 1

                If dt.Rows(i).Item(0).ToString = "Proxy" Then
                    sWrite.WriteLine("Proxy=Y")
                    sWrite.WriteLine("Domain=" & var_Domain)
                    sWrite.WriteLine("ProxyUserName=" & var_PUserName)
                    sWrite.WriteLine("proxyPassword=" & var_PPassword)
                    sWrite.WriteLine("RemoteWEBAddress=" & var_RemoteURL)
                    sWrite.WriteLine("proxyserverAndPort=" & var_PServerIP & ":" & var_PPORT)

                End If


            Next
            sWrite.Flush()
            sWrite.Close()
            files.Close()
            MessageBox.Show("Proxy has been created successfully. Please restart the BRITERIA Exe.", "Information")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error")
        End Try


    End Sub


    ''' <summary>
    ''' Rewrites the whole settings file: it reads every line, makes sure a Proxy row exists, writes
    ''' the lines back with the five proxy keys replaced by the current field values, and then
    ''' restarts the application so the new values take effect.
    ''' </summary>
    Sub fileupdate()
        Dim lineOfText As String
        Dim words As String()
        Dim objreader As New System.IO.StreamReader(FILE_PARAMETERS)
        Dim dt As New DataTable
        Dim dc As DataColumn

        dc = New DataColumn("first")
        dt.Columns.Add(dc)
        dc = New DataColumn("second")
        dt.Columns.Add(dc)

        Do While objreader.Peek() > -1
            lineOfText = objreader.ReadLine()
            words = lineOfText.Split(New Char() {"="c}, 2)
            dt.Rows.Add(words)
        Loop
        ' The reader must release the file before the StreamWriter below reopens the same path for
        ' overwrite.
        objreader.Dispose()
        objreader.Close()
        ' DataTable.Select compares strings case-insensitively by default, so " proxy " also
        ' counts as present. A row added here has only its key set, and its value is DBNull.
        If dt.Select("TRIM([first]) = 'Proxy'").Length = 0 Then dt.Rows.Add("Proxy")

        Dim objStreamWriter As TextWriter
        objStreamWriter = New StreamWriter(FILE_PARAMETERS)
        For i As Integer = 0 To dt.Rows.Count - 1
            ' The new block is written at the position of the first Proxy line. The key text is
            ' kept as it appeared in the file, including any spacing, and its value is forced to
            ' Y.
            If dt.Rows(i).Item(0).ToString.Trim.ToUpper = "PROXY" Then
                objStreamWriter.WriteLine(dt.Rows(i).Item(0).ToString & "=" & "Y")
                objStreamWriter.WriteLine("Domain" & "=" & var_Domain)
                objStreamWriter.WriteLine("ProxyUserName" & "=" & var_PUserName)
                objStreamWriter.WriteLine("proxyPassword" & "=" & var_PPassword)
                objStreamWriter.WriteLine("RemoteWEBAddress" & "=" & var_RemoteURL)
                objStreamWriter.WriteLine("proxyserverAndPort" & "=" & var_PServerIP & ":" & var_PPORT)
            ElseIf Array.IndexOf({"DOMAIN", "PROXYUSERNAME", "PROXYPASSWORD", "REMOTEWEBADDRESS", "PROXYSERVERANDPORT"}, dt.Rows(i).Item(0).ToString.Trim.ToUpper) < 0 Then
                ' Lines that had no "=" are written back as a bare key, so no stray "=" is added.
                objStreamWriter.WriteLine(dt.Rows(i).Item(0).ToString & If(IsDBNull(dt.Rows(i).Item(1)), "", "=" & dt.Rows(i).Item(1).ToString))
            End If
        Next
        objStreamWriter.Close()
        MessageBox.Show("Proxy has been created successfully. Please restart the BRITERIA Exe.", "Information")
        ' Starts a new instance of the same executable before exiting this one, so the settings
        ' file is reread.
        System.Diagnostics.Process.Start(Application.ExecutablePath)
        Application.Exit()


    End Sub


    ''' <summary>
    ''' The first eight characters of this constant become the DES key in newEncrypt and newDecrypt,
    ''' so the constant must be at least eight characters long or Substring throws.
    ''' </summary>
    Private Const EncryptionKey As String = "abcdefgh"
    Dim key() As Byte = {}
    Dim IV As Byte() = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}


    ''' <summary>
    ''' Untyped class-level variables used as loop counters and accumulators by several functions.
    ''' Their values persist between calls and are shared by every function that uses them.
    ''' </summary>
    Dim x, tempascii, y, tempbit, binary_string, temp, a

    ''' <summary>
    ''' Adds 10 to the character code of each of the first MyMax characters. If an error occurs, for
    ''' example when MyMax exceeds the length and Asc gets an empty string, control jumps to the
    ''' label and returns what was built so far. Empty input returns Nothing.
    ''' </summary>
    Function encrypts(ByVal mystring, ByVal MyMax) As String
        On Error GoTo Err_Conv
        Dim myasc, mychr, mycount
        For mycount = 1 To MyMax
            mychr = Mid(mystring, mycount, 1)
            myasc = Asc(mychr)
            myasc += 10
            encrypts += Chr(myasc)
        Next mycount
Err_Conv:
    End Function
    ''' <summary>
    ''' Reverses encrypts by subtracting 10 from every character, so "kl" returns to "ab". It loops
    ''' over the whole string rather than MyMax, using the shared counter x.
    ''' </summary>
    Public Function decrypts(ByVal mystring, ByVal MyMax) As String
        On Error GoTo Err_Conv
        Dim myasc, mychr
        For x = 1 To Len(mystring)
            mychr = Mid(mystring, x, 1)
            myasc = Asc(mychr)
            myasc -= 10
            decrypts += Chr(myasc)
        Next x
Err_Conv:
    End Function
    Function stringtobinary(ByVal mystring, ByVal maxlength) As String

        For x = 1 To 7
            Dim myasc As Integer
            myasc = 1
            tempascii = Asc(Mid(mystring, x, 1))
            ' Tests masks 1, 2, 4 up to 128 and prepends each bit, so a character ends up
            ' most-significant-bit first; for example "A" (65) gives 01000001.
            For y = 1 To 8
                tempbit = tempascii And myasc
                If tempbit > 0 Then
                    binary_string = 1 & binary_string
                Else
                    binary_string = 0 & binary_string
                End If
                myasc = myasc * 2
            Next y
            temp = binary_string
            ' rev inverts the first eight characters of the accumulated string, and only the last
            ' assignment to temp is returned.
            temp = rev(temp)
        Next x
        stringtobinary = temp
    End Function
    ''' <summary>
    ''' Reads the input in 8-character groups, inverts each group with rev, and weighs the bits from
    ''' 128 down to 1. For example, "10111110" becomes 01000001, which is 65, or "A".
    ''' </summary>
    Function binarytostring(ByVal mystring) As String

        Dim tempstring, [mybase] As String
        Dim base As Integer = 128
        Dim counter As Integer
        For x = 1 To Len(mystring) Step 8
            tempstring = rev(Mid(mystring, x, 8))

            For y = 1 To 8


                ' The single digit string is converted to a number implicitly before it is
                ' multiplied.
                counter = counter + Mid(tempstring, y, 1) * base
                base = base / 2
            Next y

            base = 128
            [mybase] = [mybase] & Chr(counter)
            counter = 0
        Next x

        binarytostring = [mybase]

    End Function


    ''' <summary>
    ''' Emits three octal digits per character using masks 7, 56 and 448. Multiplying the masked
    ''' value by 7 and dividing by the mask scales it back to one digit. For "A" (65) the masked
    ''' values are 1, 0 and 64, which give the digits 1, 0 and 1, so the result is "101".
    ''' </summary>
    Function stringtooctal(ByVal mystring, ByVal maxlength) As String
        Dim octal_string As String
        Dim octalbase, myoctal As Integer
        For x = 1 To maxlength
            octalbase = 7
            myoctal = Asc(Mid(mystring, x, 1))
            For y = 1 To 3
                Dim temp_octal As Integer
                temp_octal = myoctal And octalbase
                If temp_octal > 0 Then
                    octal_string = 7 * temp_octal / octalbase & octal_string
                Else
                    octal_string = 0 & octal_string
                End If
                octalbase = octalbase * 8
            Next y
            stringtooctal = stringtooctal & octal_string
            octal_string = ""
        Next x
    End Function
    ''' <summary>
    ''' Reads 3-digit groups weighted 64, 8 and 1, so "101" gives 64+0+1=65, or "A".
    ''' </summary>
    Function octaltostring(ByVal mystring, ByVal maxlength) As String

        Dim tempstring, [mybase] As String
        Dim base As Integer = 64
        Dim counter As Integer
        For x = 1 To Len(mystring) Step 3
            tempstring = Mid(mystring, x, 3)
            For y = 1 To 3
                counter = counter + Mid(tempstring, y, 1) * base
                base = base / 8
            Next y
            base = 64
            [mybase] = [mybase] & Chr(counter)
            counter = 0
        Next x

        octaltostring = [mybase]

    End Function


    ''' <summary>
    ''' Emits two hex digits per character using masks 15 and 240, scaled back by multiplying by 15
    ''' and dividing by the mask. Values from 10 to 15 index temp from 0 to 5. For "Z" (90) the low
    ''' nibble 10 gives "A" and the high nibble gives 5, so the result is "5A".
    ''' </summary>
    Function stringtohex(ByVal mystring, ByVal maxlength) As String

        Dim hex_string As String
        Dim hexrem, hexbase, mychar, hexnum As Integer
        Dim temp(6) As String

        temp(0) = "A"
        temp(1) = "B"
        temp(2) = "C"
        temp(3) = "D"
        temp(4) = "E"
        temp(5) = "F"

        For x = 1 To maxlength

            hexbase = 15
            mychar = Asc(Mid(mystring, x, 1))

            For y = 1 To 2
                hexrem = mychar And hexbase

                hexnum = 15 * hexrem / hexbase

                If hexnum >= 10 Then
                    hex_string = temp(hexnum - 10) & hex_string
                Else
                    hex_string = hexnum & hex_string
                End If

                hexbase = hexbase * 16

            Next y
            stringtohex = stringtohex & hex_string
            hex_string = ""
        Next x

    End Function
    ''' <summary>
    ''' Reads 2-character groups weighted 16 and 1, so "5A" gives 80+10=90, or "Z".
    ''' </summary>
    Function hextostring(ByVal mystring, ByVal maxlength) As String

        Dim tempstring, [mybase] As String
        Dim base As Integer = 16
        Dim counter, hextemp As Integer
        Dim mychar As String
        For x = 1 To Len(mystring) Step 2
            tempstring = Mid(mystring, x, 2)
            For y = 1 To 2
                mychar = Mid(tempstring, y, 1)
                If mychar = "A" Then
                    hextemp = 10
                ElseIf mychar = "B" Then
                    hextemp = 11
                ElseIf mychar = "C" Then
                    hextemp = 12
                ElseIf mychar = "D" Then
                    hextemp = 13
                ElseIf mychar = "E" Then
                    hextemp = 14
                ElseIf mychar = "F" Then
                    hextemp = 15
                Else
                    ' Only uppercase A to F are matched above. Any other character goes through
                    ' Val, so a lowercase letter is read as 0.
                    hextemp = Val(Mid(tempstring, y, 1))
                End If
                counter = counter + hextemp * base
                base = base / 16
            Next y

            base = 16
            [mybase] = [mybase] & Chr(counter)
            counter = 0
        Next x

        hextostring = [mybase]

    End Function
    Function hexoctal(ByVal mystring, ByVal maxlength)

    End Function


    Function revbine(ByVal mystring, ByVal maxlength)

    End Function

    ''' <summary>
    ''' Inverts the first eight characters: a "1" becomes 0 and any other value becomes 1. It uses
    ''' the shared counter x.
    ''' </summary>
    Function rev(ByVal mybinary)
        Dim temp As String = ""
        For x = 1 To 8
            a = Mid(mybinary, x, 1)
            If a = 1 Then
                a = 0
            Else
                a = 1
            End If
            temp = temp & a
        Next x
        rev = temp

    End Function
    ''' <summary>
    ''' Decodes the Base64 input, decrypts it with DES using the shared key and IV, and returns the
    ''' UTF-8 text. Bad Base64 or bad padding is swallowed, and the function then returns Nothing.
    ''' </summary>
    Function newDecrypt(ByVal stringToDecrypt As String) As String
        Dim inputByteArray(stringToDecrypt.Length) As Byte

        Try
            key = System.Text.Encoding.UTF8.GetBytes(EncryptionKey.Substring(0, 8))
            Dim des As New DESCryptoServiceProvider()
            inputByteArray = Convert.FromBase64String(stringToDecrypt)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(key, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
            Return encoding.GetString(ms.ToArray())

        Catch e As Exception
        End Try
    End Function
    ''' <summary>
    ''' The inverse of newDecrypt: UTF-8 bytes are DES-encrypted with the same key and IV and
    ''' returned as Base64, so newDecrypt(newEncrypt(s)) returns s. On failure it returns Nothing.
    ''' </summary>
    Function newEncrypt(ByVal stringToEncrypt As String) As String
        Try
            key = System.Text.Encoding.UTF8.GetBytes(EncryptionKey.Substring(0, 8))
            Dim des As New DESCryptoServiceProvider()
            Dim inputByteArray() As Byte
            inputByteArray = System.Text.Encoding.UTF8.GetBytes(stringToEncrypt)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateEncryptor(key, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Return Convert.ToBase64String(ms.ToArray())
        Catch e As Exception

        End Try
    End Function


End Class
