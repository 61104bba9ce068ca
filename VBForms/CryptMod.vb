Imports System.Security.Cryptography
Imports System.Text

Namespace CryptMod

    ''' <summary>
    ''' Reads the customer ID numbers the POS keeps encrypted (customer.UserDefined1/2): Base64 of a
    ''' 16-byte IV followed by the AES-CBC cipher of the UTF-8 text, with the SHA-256 hash of the store's
    ''' crypto key (setting CryptoKey) as the AES key.
    ''' </summary>
    Public Class modCrypt

        Public Sub New()
        End Sub

        Public Function GetCryptoKey() As String
            Return My.Settings.CryptoKey
        End Function

        ''' <summary>
        ''' Returns the plain text, or "" when the cipher does not decrypt with this key.
        ''' </summary>
        Public Function DecryptString(Cipher As String, Key As String) As String
            Try
                Dim CipherBytes() As Byte = Convert.FromBase64String(Cipher)
                Using AESAlg As Aes = Aes.Create()
                    Using Hasher As SHA256 = SHA256.Create()
                        AESAlg.Key = Hasher.ComputeHash(Encoding.UTF8.GetBytes(Key))
                    End Using
                    Dim IV(15) As Byte
                    Array.Copy(CipherBytes, IV, 16)
                    AESAlg.IV = IV
                    Using Decryptor As ICryptoTransform = AESAlg.CreateDecryptor()
                        Dim PlainBytes() As Byte = Decryptor.TransformFinalBlock(CipherBytes, 16, CipherBytes.Length - 16)
                        Return Encoding.UTF8.GetString(PlainBytes)
                    End Using
                End Using
            Catch ex As Exception
                Return ""
            End Try
        End Function

    End Class

End Namespace
