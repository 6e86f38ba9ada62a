' Hashes files and strings with SHA-1, SHA-256, SHA-384 or SHA-512, chosen by the Tipo value
' passed in. SHA1Checksum streams a file through the chosen algorithm and returns uppercase hex,
' while SHA1String hashes a string's UTF-8 bytes and returns lowercase hex. Each call creates its
' own algorithm object, so no hash state is shared between calls.
Imports System.Security.Cryptography
Imports System.Text

Public Class SHA
    ''' <summary>
    ''' Values start at 1, so an unset Tipo (0) matches no branch in either method; Normal selects
    ''' SHA-1.
    ''' </summary>
    Public Enum Tipo
        Normal = 1
        Criptografia256 = 2
        Criptografia384 = 3
        Criptografia512 = 4
    End Enum

#Region "Udemy"

    ''' <summary>
    ''' Gives 40, 64, 96 or 128 uppercase hex characters for Normal, 256, 384 and 512; any other
    ''' Nivel falls through every branch and returns Nothing.
    ''' </summary>
    Public Function SHA1Checksum(Arquivo As String, Nivel As Tipo) As String
        If Nivel = Tipo.Normal Then
            Dim sha1 As New System.Security.Cryptography.SHA1CryptoServiceProvider
            ' Opened read-only with FileShare.Read: other readers may share the file, but opening
            ' fails while another handle has it open for writing.
            Using fs As System.IO.FileStream = New System.IO.FileStream(
          Arquivo,
        IO.FileMode.Open,
        IO.FileAccess.Read,
        IO.FileShare.Read,
          8192)
                sha1.ComputeHash(fs)
            End Using
            Dim hash As Byte() = sha1.Hash

            Dim t As New System.Text.StringBuilder
            For Each b As Byte In hash
                ' {0:X2} pads each byte to two digits, so 10 becomes 0A and the output length
                ' stays fixed.
                t.Append(String.Format("{0:X2}", b))
            Next
            Return t.ToString()
        ElseIf Nivel = Tipo.Criptografia256 Then
            Dim sha256 As New System.Security.Cryptography.SHA256Managed
            Using fs As System.IO.FileStream = New System.IO.FileStream(
          Arquivo,
        IO.FileMode.Open,
        IO.FileAccess.Read,
        IO.FileShare.Read,
          8192)
                sha256.ComputeHash(fs)
            End Using
            Dim hash As Byte() = sha256.Hash
            Dim t As New System.Text.StringBuilder
            For Each b As Byte In hash
                t.Append(String.Format("{0:X2}", b))
            Next
            Return t.ToString()
        ElseIf Nivel = Tipo.Criptografia384 Then
            Dim sha384 As New System.Security.Cryptography.SHA384Managed
            Using fs As System.IO.FileStream = New System.IO.FileStream(
          Arquivo,
        IO.FileMode.Open,
        IO.FileAccess.Read,
        IO.FileShare.Read,
          8192)
                sha384.ComputeHash(fs)
            End Using
            Dim hash As Byte() = sha384.Hash
            Dim t As New System.Text.StringBuilder
            For Each b As Byte In hash
                t.Append(String.Format("{0:X2}", b))
            Next
            Return t.ToString()
        ElseIf Nivel = Tipo.Criptografia512 Then
            Dim sha512 As New System.Security.Cryptography.SHA512Managed
            Using fs As System.IO.FileStream = New System.IO.FileStream(
          Arquivo,
        IO.FileMode.Open,
        IO.FileAccess.Read,
        IO.FileShare.Read,
          8192)
                sha512.ComputeHash(fs)
            End Using
            Dim hash As Byte() = sha512.Hash
            Dim t As New System.Text.StringBuilder
            For Each b As Byte In hash
                t.Append(String.Format("{0:X2}", b))
            Next
            Return t.ToString()
        Else

        End If
    End Function

#End Region

#Region "TecTips"
    ''' <summary>
    ''' Returns lowercase hex of the hash of the UTF-8 bytes. A Nivel outside Tipo returns Nothing.
    ''' </summary>
    Public Function SHA1String(Texto As String, Nivel As Tipo) As String
        ' Hashing the UTF-8 bytes means this matches SHA1Checksum on a file holding those same
        ' bytes, differing only in letter case.
        If Nivel = Tipo.Normal Then
            Dim data As Byte() = Encoding.UTF8.GetBytes(Texto)
            Dim sha As SHA1Managed = New SHA1Managed()
            Dim hash As Byte() = sha.ComputeHash(data)

            ' Capacity hint: 20*2 + 20/8 = 42.5 for SHA-1's 20 bytes, which the conversion to
            ' Integer rounds to even, giving 42; the builder grows if needed.
            Dim StringLength As Integer = (hash.Length * 2) + (hash.Length / 8)
            Dim strBldr As StringBuilder = New StringBuilder(StringLength)
            For i As Integer = 0 To hash.Length - 1
                ' Each call adds one uppercase pair with no hyphen, so the digits join without
                ' separators.
                strBldr.Append(BitConverter.ToString(hash, i, 1))
            Next
            ' ToLower is why this output differs in case from SHA1Checksum, so compare the two
            ' case-insensitively.
            Return strBldr.ToString().TrimEnd(" ").ToLower()
        ElseIf Nivel = Tipo.Criptografia256 Then
            Dim data As Byte() = Encoding.UTF8.GetBytes(Texto)
            Dim sha As SHA256Managed = New SHA256Managed()
            Dim hash As Byte() = sha.ComputeHash(data)

            ' Same sizing: 32*2 + 32/8 = 68 for SHA-256.
            Dim StringLength As Integer = (hash.Length * 2) + (hash.Length / 8)
            Dim strBldr As StringBuilder = New StringBuilder(StringLength)
            For i As Integer = 0 To hash.Length - 1
                strBldr.Append(BitConverter.ToString(hash, i, 1))
            Next
            Return strBldr.ToString().TrimEnd(" ").ToLower()
        ElseIf Nivel = Tipo.Criptografia384 Then
            Dim data As Byte() = Encoding.UTF8.GetBytes(Texto)
            Dim sha As SHA384Managed = New SHA384Managed()
            Dim hash As Byte() = sha.ComputeHash(data)

            ' 48*2 + 48/8 = 102 for SHA-384.
            Dim StringLength As Integer = (hash.Length * 2) + (hash.Length / 8)
            Dim strBldr As StringBuilder = New StringBuilder(StringLength)
            For i As Integer = 0 To hash.Length - 1
                strBldr.Append(BitConverter.ToString(hash, i, 1))
            Next
            Return strBldr.ToString().TrimEnd(" ").ToLower()
        ElseIf Nivel = Tipo.Criptografia512 Then
            Dim data As Byte() = Encoding.UTF8.GetBytes(Texto)
            Dim sha As SHA512Managed = New SHA512Managed()
            Dim hash As Byte() = sha.ComputeHash(data)

            Dim StringLength As Integer = (hash.Length * 2) + (hash.Length / 8)
            ' 64*2 + 64/8 = 136 for SHA-512.
            Dim strBldr As StringBuilder = New StringBuilder(StringLength)
            For i As Integer = 0 To hash.Length - 1
                strBldr.Append(BitConverter.ToString(hash, i, 1))
            Next
            Return strBldr.ToString().TrimEnd(" ").ToLower()
        Else

        End If
    End Function
#End Region
End Class
