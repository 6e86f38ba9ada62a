' Encrypts and decrypts strings with RSA using the key pair in the Windows key container named by
' Chave, so both directions need the same name. Ciphertext is written as Base64 or as code page
' 28591 characters, one per byte, and Descriptograda must be given the same form to get the bytes
' back.
Imports System.Security.Cryptography

Public Class CriptografiaString

    Public Shared Function Descriptograda(Texto As String, Chave As String) As String
        Return Descriptograda(Texto, Chave, True)
    End Function
    Public Shared Function Descriptograda(Texto As String, Chave As String, Base64 As Boolean) As String
        Dim dados As Byte()
        If Base64 Then
            dados = System.Convert.FromBase64String(Texto)
        Else
            dados = System.Text.Encoding.GetEncoding(28591).GetBytes(Texto)
        End If
        Dim CspParameters As New CspParameters()
        ' A container that does not exist is created with a new key pair, so a mistyped name makes
        ' Decrypt fail.
        CspParameters.KeyContainerName = Chave
        Using rsa As New RSACryptoServiceProvider(CspParameters)
            Return System.Text.Encoding.UTF8.GetString(rsa.Decrypt(dados, False))
        End Using
    End Function

    Public Shared Function Criptografa(Texto As String, Chave As String) As String
        Return Criptografa(Texto, Chave, True)
    End Function
    Public Shared Function Criptografa(Texto As String, Chave As String, Base64 As Boolean) As String
        Dim dados As Byte()
        Dim CspParameters As New CspParameters()
        CspParameters.KeyContainerName = Chave
        Using rsa As New RSACryptoServiceProvider(CspParameters)
            ' False selects PKCS#1 v1.5 padding, which caps the UTF-8 input at the key size in
            ' bytes minus 11.
            dados = rsa.Encrypt(System.Text.Encoding.UTF8.GetBytes(Texto), False)
        End Using
        If Base64 Then
            Return System.Convert.ToBase64String(dados)
        Else
            Return System.Text.Encoding.GetEncoding(28591).GetString(dados)
        End If
    End Function

End Class
