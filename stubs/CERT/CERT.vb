' Stand-in for CERT.dll, the managed wrapper of the iKey 1000 USB token and of a DES library, with
' only the members that Common.Encryption calls. No token can be attached here: Ikey1000 behaves
' as a reader with no token inserted (no session, no login, no serial, no key, every RSA call
' fails with 0). OpenSSL does the DES / triple-DES work itself (ECB, PKCS#7 padding).
Imports System.Security.Cryptography

Namespace CERT
    Public Class Ikey1000
        Public Shared Function OpenSession() As UInteger
            Return 0UI
        End Function

        Public Shared Function loginIkey(ByVal hSession As UInteger, ByVal pass As String) As Boolean
            Return False
        End Function

        ''' <summary>Fills the serial numbers and labels of the tokens found; returns their count.</summary>
        Public Shared Function getSerNum(ByVal hSession As UInteger, ByVal arrSerNum As Byte()(), ByVal arrLabel As Byte()()) As Integer
            Return 0
        End Function

        Public Shared Function label2privateKey(ByVal hSession As UInteger, ByVal label As Byte()) As UInteger
            Return 0UI
        End Function

        Public Shared Function label2publicKey(ByVal hSession As UInteger, ByVal label As Byte()) As UInteger
            Return 0UI
        End Function

        Public Shared Function rsa_decrypt(ByVal hSession As UInteger, ByVal data As Byte(), ByVal len As Integer, ByVal out As Byte(), ByVal hKey As UInteger) As Integer
            Return 0
        End Function

        Public Shared Function rsa_sign(ByVal hSession As UInteger, ByVal data As Byte(), ByVal len As Integer, ByVal out As Byte(), ByVal hKey As UInteger) As Integer
            Return 0
        End Function

        Public Shared Function rsa_verify(ByVal hSession As UInteger, ByVal data As Byte(), ByVal len As Integer, ByVal sig As Byte(), ByVal sigLen As Integer, ByVal hKey As UInteger) As Integer
            Return 0
        End Function
    End Class

    Public Class OpenSSL
        ''' <summary>Encrypts len bytes of data into out with "DES" (8-byte key) or "DES3" (16 or 24
        ''' bytes); returns the length written, or 0 on failure.</summary>
        Public Shared Function des_encrypt(ByVal data As Byte(), ByVal out As Byte(), ByVal len As Integer, ByVal key As Byte(), ByVal provider As String) As Integer
            Return Run(data, out, len, key, provider, True)
        End Function

        Public Shared Function des_decrypt(ByVal data As Byte(), ByVal out As Byte(), ByVal len As Integer, ByVal key As Byte(), ByVal provider As String) As Integer
            Return Run(data, out, len, key, provider, False)
        End Function

        Private Shared Function Run(ByVal data As Byte(), ByVal out As Byte(), ByVal len As Integer, ByVal key As Byte(), ByVal provider As String, ByVal encrypt As Boolean) As Integer
            Try
                Dim alg As SymmetricAlgorithm
                If provider = "DES3" Then
                    alg = TripleDES.Create()
                    Dim k(If(key.Length >= 24, 23, 15)) As Byte
                    Array.Copy(key, k, k.Length)
                    alg.Key = k
                Else
                    alg = DES.Create()
                    Dim k(7) As Byte
                    Array.Copy(key, k, 8)
                    alg.Key = k
                End If
                alg.Mode = CipherMode.ECB
                alg.Padding = PaddingMode.PKCS7
                Using alg
                    Dim t As ICryptoTransform = If(encrypt, alg.CreateEncryptor(), alg.CreateDecryptor())
                    Dim r As Byte() = t.TransformFinalBlock(data, 0, len)
                    If r.Length > out.Length Then Return 0
                    Array.Copy(r, out, r.Length)
                    Return r.Length
                End Using
            Catch ex As CryptographicException
                Return 0
            End Try
        End Function
    End Class
End Namespace
