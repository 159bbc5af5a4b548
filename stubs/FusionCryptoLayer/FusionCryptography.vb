Imports System.Security.Cryptography
Imports System.Text

' Stand-in for the maker's FusionCryptoLayer assembly (not in this repository, served by no
' registry). Written from its callers: Triple DES (8-byte blocks, PKCS7 padding) with a fixed key of
' this replacement's own. Licence and session files hold the cipher text as Base64; request codes
' are the cipher text as hex digits, so a 96-character request becomes 208 characters. Text that is
' not such a code or file throws on decryption.
Public Class FusionCryptography
    Private Shared ReadOnly _key As Byte() = Encoding.ASCII.GetBytes("rEngine-StandIn-Key-2026")
    Private Shared ReadOnly _iv As Byte() = Encoding.ASCII.GetBytes("fusionIV")

    Private Shared Function Transform(ByVal prmData As Byte(), ByVal prmbEncrypt As Boolean) As Byte()
        Using lobjCipher As TripleDES = TripleDES.Create()
            Dim lobjTransform As ICryptoTransform
            If prmbEncrypt Then
                lobjTransform = lobjCipher.CreateEncryptor(_key, _iv)
            Else
                lobjTransform = lobjCipher.CreateDecryptor(_key, _iv)
            End If
            Return lobjTransform.TransformFinalBlock(prmData, 0, prmData.Length)
        End Using
    End Function

    Public Sub EncryptLicense(ByVal prmsText As String, ByVal prmsFilePath As String)
        IO.File.WriteAllText(prmsFilePath, Convert.ToBase64String(Transform(Encoding.UTF8.GetBytes(prmsText), True)))
    End Sub

    Public Function DecryptLicense(ByVal prmsFilePath As String) As String
        Return Encoding.UTF8.GetString(Transform(Convert.FromBase64String(IO.File.ReadAllText(prmsFilePath)), False))
    End Function

    Public Function FusionEncryptRequestCode(ByVal prmsText As String) As String
        Return BitConverter.ToString(Transform(Encoding.UTF8.GetBytes(prmsText), True)).Replace("-", "")
    End Function

    Public Function FusionDecryptRequestCode(ByVal prmsCode As String) As String
        Dim lbytCode(prmsCode.Length \ 2 - 1) As Byte
        For liIndex As Integer = 0 To lbytCode.Length - 1
            lbytCode(liIndex) = Convert.ToByte(prmsCode.Substring(liIndex * 2, 2), 16)
        Next
        Return Encoding.UTF8.GetString(Transform(lbytCode, False))
    End Function
End Class
