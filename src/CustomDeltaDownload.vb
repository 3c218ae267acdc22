''' <summary>
''' On a btn_download click, stores the txt_orderno text in shared strorderno and passes it to
''' BBSIML's CustomDownload.
''' </summary>
Public Class CustomDeltaDownload
    Public Shared strorderno As String = ""
    ''' <summary>
    ''' Created once per instance and reused on every click.
    ''' </summary>
    Dim frmbbsiml As New BBSIML
    Private Sub btn_download_Click(sender As System.Object, e As System.EventArgs) Handles btn_download.Click
        strorderno = txt_orderno.Text
        frmbbsiml.CustomDownload(strorderno)
    End Sub
End Class
