' Proxy Settings' Create Proxy: it rewrites Settings.ini, then restarts the program.
Public Class ProxySettingsTests
    <Fact>
    Public Sub CreateProxyWritesTheShiftedProxyLinesAfterTheProxyLineAndKeepsTheOtherLines()
        NewWorkFolder(0, "PASSWORD=PA=SS")
        ' Seventeen lines go in: the fourteen plain ones, then three more, one of them an old
        ' Domain line.
        System.IO.File.AppendAllLines("Settings.ini", {"Domain=old", "", "INTERVALFORSENDDATA=5"})
        Dim lDialog As New ProxySettings
        lDialog.Show()
        Find(lDialog, "txtdomainname").Text = "CORP"
        Find(lDialog, "txt_PUserName").Text = "trader"
        Find(lDialog, "txt_PPassword").Text = "secret"
        Find(lDialog, "txt_RemoteURL").Text = "http://127.0.0.1:9100/"
        Find(lDialog, "txt_PServerIP").Text = "proxy.trading.example.internal"
        Find(lDialog, "txt_PPort").Text = "3128"
        Dim lBox = CloseNextMessageBox()
        ' Button1 is Create Proxy, and it ends by showing a message box.
        CType(Find(lDialog, "Button1"), Button).PerformClick()
        Assert.True(lBox.Result)

        Dim lLines() As String = System.IO.File.ReadAllLines("Settings.ini")
        ' The count is fourteen plain lines, five proxy lines in place of Domain=old, then the
        ' blank and INTERVALFORSENDDATA lines, which makes 21.
        Assert.Equal(21, lLines.Length)
        ' Lines before Proxy keep their position and their text, the second "=" included.
        Assert.Equal("PASSWORD=PA=SS", lLines(5))
        ' Proxy=Y replaces Proxy=N, and the proxy lines follow it.
        Assert.Equal("Proxy=Y", lLines(13))
        Assert.Equal({"Domain", "ProxyUserName", "proxyPassword", "RemoteWEBAddress", "proxyserverAndPort", "", "INTERVALFORSENDDATA"}, lLines.Skip(14).Select(Function(l) l.Split("="c)(0)))
        ' The domain is stored shifted, not as it was typed.
        Assert.Equal("MY\Z", Setting("Domain"))
        Dim lSettings As New WELRARA.File
        lSettings.ReadSettingsParameters()
        ' decrypts with 28 turns each stored value back into what was typed.
        Assert.Equal("trader", lDialog.decrypts(lSettings.lProxyuname, 28))
        Assert.Equal("secret", lDialog.decrypts(lSettings.lProxypass, 28))
        Assert.Equal("http://127.0.0.1:9100/", lDialog.decrypts(lSettings.lRemotewebadd, 28))
        ' ConnectViaHTTPProxy drops the last character of what decrypts gives.
        Dim lProxy As String = lDialog.decrypts(lSettings.ReadParameters("proxyserverAndPort"), 28)
        Assert.Equal("proxy.trading.example.internal:3128", lProxy.Substring(0, lProxy.Length - 1))
    End Sub
End Class
