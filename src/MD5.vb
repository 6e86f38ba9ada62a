' Computes MD5 digests in three forms: uppercase hex of a file's bytes, lowercase hex of a
' string's UTF-8 bytes, and Base64 of a string's UTF-16 bytes. Because the encodings differ,
' MD5String and GenerateHash give unrelated results for the same text.
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.UnicodeEncoding

Public Class MD5

#Region "Udemy"
    Public Function MD5Checksum(Arquivo As String) As String
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim md5hash As Byte()
        Using fs As System.IO.FileStream = New System.IO.FileStream(
      Arquivo,
    IO.FileMode.Open,
    IO.FileAccess.Read,
    IO.FileShare.Read,
      8192)
            ' ComputeHash reads the stream to its end and keeps the digest in the Hash property,
            ' which is read below once the file is closed.
            md5.ComputeHash(fs)
        End Using
        md5hash = md5.Hash

        Dim t As New System.Text.StringBuilder
        For Each b As Byte In md5hash
            t.Append(String.Format("{0:X2}", b))
        Next
        Return t.ToString()
    End Function
#End Region

#Region "TecTips"
    ''' <summary>
    ''' Hashes the UTF-8 bytes; output is 32 lowercase hex characters.
    ''' </summary>
    Public Function MD5String(Texto As String) As String
        Dim data As Byte() = Encoding.UTF8.GetBytes(Texto)
        Dim hash As Byte() = New MD5CryptoServiceProvider().ComputeHash(data)
        ' Capacity hint only: 16*2 + 16/8 gives 34 for MD5's 16 bytes, and the builder grows if
        ' needed.
        Dim StringLength As Integer = (hash.Length * 2) + (hash.Length / 8)
        Dim strBldr As StringBuilder = New StringBuilder(StringLength)
        For i As Integer = 0 To hash.Length - 1
            ' With a count of 1, BitConverter.ToString yields one uppercase pair such as 'A7' with
            ' no hyphen.
            strBldr.Append(BitConverter.ToString(hash, i, 1))
        Next
        Return strBldr.ToString().TrimEnd(" ").ToLower()
    End Function
#End Region

#Region "MSDN"
    Public Shared Function GenerateHash(ByVal SourceText As String) As String
        'Create a UnicodeEncoder to convert between byte array and string
        Dim ByteConverter As New UnicodeEncoding()
        'Convert and Hash text to ByteArray
        Dim DataToHash As Byte() = ByteConverter.GetBytes(SourceText)
        'Create instance of md5
        Dim md5 As New MD5CryptoServiceProvider()
        Dim Result As Byte() = md5.ComputeHash(DataToHash)

        Return System.Convert.ToBase64String(Result)
    End Function
#End Region
End Class
