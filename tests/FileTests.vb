' The settings rules of File.vb, on Settings.ini in the working folder.
Public Class FileTests
    ''' <summary>
    ''' Each test gets its own File, which reads Settings.ini from the current folder that
    ''' WriteSettings replaces.
    ''' </summary>
    Private ReadOnly Settings As New WELRARA.File

    Private Sub WriteSettings(ParamArray pLines() As String)
        NewWorkFolder(0)
        System.IO.File.WriteAllLines("Settings.ini", pLines)
    End Sub

    <Fact>
    Public Sub ReadParametersMatchesTheFirstKeyLooselyAndKeepsLaterEqualSigns()
        WriteSettings("no key here", " server = a=b ", "SERVER=second")
        ' Traced: "no key here" is skipped, and " server = a=b " matches "Server" despite its case
        ' and spaces. Its value is trimmed and keeps the second "=", and the later SERVER line is
        ' never reached.
        Assert.Equal("a=b", Settings.ReadParameters("Server"))
        Assert.Equal("", Settings.ReadParameters("Missing"))
        System.IO.File.Delete("Settings.ini")
        ' Without a Settings.ini the result is empty, not an error.
        Assert.Equal("", Settings.ReadParameters("Server"))
    End Sub

    <Fact>
    Public Sub ReadSettingsParametersTakesTheLastOfARepeatedKeyAndReadsAKeyWithoutValueAsEmpty()
        WriteSettings(" memberid = M1", "MEMBERID=M2 ", "filepath=/trades/", "PASSWORD", "LOGINID=read")
        Settings.lPassword = "before"
        ' The whole file is read in order, so the later MEMBERID wins and the bare PASSWORD line
        ' resets lPassword to empty.
        Settings.ReadSettingsParameters()
        Assert.Equal("M2", Settings.lMemberid)
        Assert.Equal("/trades/", Settings.lFilepath)
        Assert.Equal("", Settings.lPassword)
        Assert.Equal("read", Settings.lLoginid)
    End Sub

    <Fact>
    Public Sub FileUpdateTurnsAllowDownloadYIntoNAndDeltaFileUpdateTurnsItBack()
        WriteSettings("ALLOWDOWNLOAD= y", "", "; note", "PASSWORD= a=b ", "allowdownload=Y")
        ' Only the first ALLOWDOWNLOAD line is rewritten, as ALLOWDOWNLOAD=N; it matches despite
        ' the space before y. The blank, comment and later lines stay as they were.
        Settings.fileupdate()
        Assert.Equal({"ALLOWDOWNLOAD=N", "", "; note", "PASSWORD= a=b ", "allowdownload=Y"}, System.IO.File.ReadAllLines("Settings.ini"))
        ' deltafileupdate writes Y into that same first line.
        Settings.deltafileupdate()
        Assert.Equal({"ALLOWDOWNLOAD=Y", "", "; note", "PASSWORD= a=b ", "allowdownload=Y"}, System.IO.File.ReadAllLines("Settings.ini"))
    End Sub
End Class
