''' <summary>
''' Provides compression, decompression, encryption and decryption steps for message strings; each
''' returns its input unchanged, so chaining them in any order preserves the text.
''' </summary>
Public Class Communication

    Private lFile As New File


    ''' <summary>
    ''' Returns pMessage as is, so DeCompression(Compression(x)) yields x.
    ''' </summary>
    Public Function Compression(ByVal pMessage As String) As String
        Return pMessage
    End Function


    Public Function DeCompression(ByVal pMessage As String) As String
        Return pMessage
    End Function

    Public Function Encryption(ByVal pMessage As String) As String
        Return pMessage
    End Function

    Public Function Decryption(ByVal pMessage As String) As String
        Return pMessage
    End Function
End Class
