' Stand-in for the outside BSEEncryption library, which no registry serves: only what BBSIML
' calls, the provider enum and the constructor that sets up the provider it names.

Public Class SymmCrypto
    Public Enum SymmProvEnum
        Rijndael
    End Enum

    Private lCryptoService As SymmetricAlgorithm

    Public Sub New(ByVal pProvider As SymmProvEnum)
        Select Case pProvider
            Case SymmProvEnum.Rijndael
                lCryptoService = New RijndaelManaged
        End Select
    End Sub
End Class
