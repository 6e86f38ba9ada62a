Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

#Region "[BRALEFEN.Hash.SHA]"
'/**
' * @internal        Gera hashes baseados em SHA (SHA-1, SHA-256, SHA-384 e SHA-512)
' * @category        Hash
' * @package         [BRALEFEN.Hash.SHA]
' */
#End Region
Namespace Hash

    Public Class SHA

        '/**
        ' * @internal        Cria um Enum para SHA
        ' * @enum            Tipo
        ' * @package         [BRALEFEN.Hash.SHA]
        ' */
        Public Enum Tipo
            ''' <summary>
            ''' Normal selects SHA-1. The other members name the SHA-2 digest size in bits.
            ''' </summary>
            Normal = 1
            Criptografia256 = 2
            Criptografia384 = 3
            Criptografia512 = 4
        End Enum


        '/**
        ' * @internal        Gera o checksum de um arquivo baseado em SHA
        ' * @package         [BRALEFEN.Hash.SHA]
        ' * @function        Checksum(ByVal Arquivo As String, ByVal Nivel As Tipo) As String
        ' * @param           Arquivo
        ' * @param           Nivel
        ' */
        Function Checksum(ByVal Arquivo As String, ByVal Nivel As Tipo) As String

            ' A value other than the four members matches no branch, and the function returns
            ' Nothing.
            If Nivel = Tipo.Normal Then

                Dim sha As New SHA1CryptoServiceProvider()
                ' FileShare.Read lets other readers open the file meanwhile. A missing file throws
                ' FileNotFoundException before any hashing.
                Using fs As FileStream = New FileStream(Arquivo, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
                    sha.ComputeHash(fs)
                End Using

                ' Hash holds the result of the last ComputeHash, so it must be read after that
                ' call.
                Dim hash As Byte() = sha.Hash
                Dim s As New StringBuilder()
                Dim b As Byte

                For Each b In hash
                    ' X2 gives two uppercase digits per byte. SHA-1 yields 40 characters, SHA-256
                    ' 64, SHA-384 96 and SHA-512 128.
                    s.Append(String.Format("{0:X2}", b))
                Next

                Return s.ToString()

            ElseIf Nivel = Tipo.Criptografia256 Then

                Dim sha As New SHA256Managed()
                Using fs As FileStream = New FileStream(Arquivo, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
                    sha.ComputeHash(fs)
                End Using

                Dim hash As Byte() = sha.Hash
                Dim s As New StringBuilder()
                Dim b As Byte

                For Each b In hash
                    s.Append(String.Format("{0:X2}", b))
                Next

                Return s.ToString()

            ElseIf Nivel = Tipo.Criptografia384 Then

                Dim sha As New SHA384Managed()
                Using fs As FileStream = New FileStream(Arquivo, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
                    sha.ComputeHash(fs)
                End Using

                Dim hash As Byte() = sha.Hash
                Dim s As New StringBuilder()
                Dim b As Byte

                For Each b In hash
                    s.Append(String.Format("{0:X2}", b))
                Next

                Return s.ToString()

            ElseIf Nivel = Tipo.Criptografia512 Then

                Dim sha As New SHA512Managed()
                Using fs As FileStream = New FileStream(Arquivo, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
                    sha.ComputeHash(fs)
                End Using

                Dim hash As Byte() = sha.Hash
                Dim s As New StringBuilder()
                Dim b As Byte

                For Each b In hash
                    s.Append(String.Format("{0:X2}", b))
                Next

                Return s.ToString()

            End If

        End Function


        '/**
        ' * @internal        Gera o hash de um texto de acordo com o Tipo definido
        ' * @package         [BRALEFEN.Hash.SHA]
        ' * @function        GeraString(ByVal Texto As String, ByVal Nivel As Tipo, Optional ByVal Hexa As Boolean = True) As String
        ' * @param           Texto                           Texto do qual sera gerado o hash
        ' * @param           Nivel                           Tipo de SHA que sera usado
        ' * @param           Hexa                            True para hexadecimal, False para Base64
        ' */
        Function GeraString(ByVal Texto As String, ByVal Nivel As Tipo, Optional ByVal Hexa As Boolean = True) As String
            ' A value other than the four members matches no branch, and the function returns
            ' Nothing.
            If Nivel = Tipo.Normal Then

                ' The text is hashed as UTF-8, so accented characters count. A Nothing text throws
                ' ArgumentNullException.
                Dim Plainbytes() As Byte = Encoding.UTF8.GetBytes(Texto)
                Dim sha As SHA1Managed = New SHA1Managed
                Dim bvetor() As Byte = sha.ComputeHash(Plainbytes)
                If Hexa = False Then
                    ' Base64 of SHA-1's 20 bytes is 28 characters ending in one '='. SHA-256 gives
                    ' 44, SHA-384 64 and SHA-512 88.
                    Return Convert.ToBase64String(bvetor)
                End If

                ' crio uma string com um tamanho para conter os bytes hexadecimais
                Dim tamanhoNecessario As Integer = ((bvetor.Length * 2) + CInt(bvetor.Length / 8))
                ' The capacity is only a hint. For SHA-1, 20 bytes give 40 + CInt(2.5) = 42,
                ' because CInt rounds half to even. The hex text needs only 40.
                Dim sb As StringBuilder = New StringBuilder(tamanhoNecessario)

                ' percorro bvetor do início ao fim; cada byte vira dois dígitos hexadecimais,
                ' desta forma obtemos '0b' e não 'b' para o valor 11.
                For x As Integer = 0 To bvetor.Length - 1
                    sb.Append(BitConverter.ToString(bvetor, x, 1))
                Next

                ' BitConverter gives uppercase digits, so ToLower is the only reason this output
                ' differs in case from Checksum. Compare the two results case-insensitively.
                Return sb.ToString().TrimEnd(" "c).ToLower

            ElseIf Nivel = Tipo.Criptografia256 Then

                Dim Plainbytes() As Byte = Encoding.UTF8.GetBytes(Texto)
                Dim sha As SHA256Managed = New SHA256Managed
                Dim bvetor() As Byte = sha.ComputeHash(Plainbytes)
                If Hexa = False Then
                    Return Convert.ToBase64String(bvetor)
                End If

                ' crio uma string com um tamanho para conter os bytes hexadecimais
                Dim tamanhoNecessario As Integer = ((bvetor.Length * 2) + CInt(bvetor.Length / 8))
                Dim sb As StringBuilder = New StringBuilder(tamanhoNecessario)

                ' percorro bvetor do início ao fim; cada byte vira dois dígitos hexadecimais,
                ' desta forma obtemos '0b' e não 'b' para o valor 11.
                For x As Integer = 0 To bvetor.Length - 1
                    sb.Append(BitConverter.ToString(bvetor, x, 1))
                Next

                Return sb.ToString().TrimEnd(" "c).ToLower

            ElseIf Nivel = Tipo.Criptografia384 Then

                Dim Plainbytes() As Byte = Encoding.UTF8.GetBytes(Texto)
                Dim sha As SHA384Managed = New SHA384Managed
                Dim bvetor() As Byte = sha.ComputeHash(Plainbytes)
                If Hexa = False Then
                    Return Convert.ToBase64String(bvetor)
                End If

                ' crio uma string com um tamanho para conter os bytes hexadecimais
                Dim tamanhoNecessario As Integer = ((bvetor.Length * 2) + CInt(bvetor.Length / 8))
                Dim sb As StringBuilder = New StringBuilder(tamanhoNecessario)

                ' percorro bvetor do início ao fim; cada byte vira dois dígitos hexadecimais,
                ' desta forma obtemos '0b' e não 'b' para o valor 11.
                For x As Integer = 0 To bvetor.Length - 1
                    sb.Append(BitConverter.ToString(bvetor, x, 1))
                Next

                Return sb.ToString().TrimEnd(" "c).ToLower

            ElseIf Nivel = Tipo.Criptografia512 Then

                Dim Plainbytes() As Byte = Encoding.UTF8.GetBytes(Texto)
                Dim sha As SHA512Managed = New SHA512Managed
                Dim bvetor() As Byte = sha.ComputeHash(Plainbytes)
                If Hexa = False Then
                    Return Convert.ToBase64String(bvetor)
                End If

                ' crio uma string com um tamanho para conter os bytes hexadecimais
                Dim tamanhoNecessario As Integer = ((bvetor.Length * 2) + CInt(bvetor.Length / 8))
                Dim sb As StringBuilder = New StringBuilder(tamanhoNecessario)

                ' percorro bvetor do início ao fim; cada byte vira dois dígitos hexadecimais,
                ' desta forma obtemos '0b' e não 'b' para o valor 11.
                For x As Integer = 0 To bvetor.Length - 1
                    sb.Append(BitConverter.ToString(bvetor, x, 1))
                Next

                Return sb.ToString().TrimEnd(" "c).ToLower

            End If

        End Function

    End Class

End Namespace
