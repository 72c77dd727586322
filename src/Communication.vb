' Passes message strings through four public functions, each of which returns its argument
' unchanged, so a pairing such as Compression followed by DeCompression gives back the original
' text.
Imports BSEEncryption

Public Class Communication
    Dim lFile As New File
    Dim lEncryption As New SymmCrypto(SymmCrypto.SymmProvEnum.Rijndael)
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
