Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Namespace Hash

    Public Class MD5

#Region "Métodos"

        ''' <summary>
        '''     Gera o checksum para um determinado arquivo
        ''' </summary>
        ''' <param name="Arquivo">Nome do arquivo para geração do HASH</param>
        Public Function Checksum(Arquivo As String) As String

            ' Declara as variáveis
            Dim provedor As New MD5CryptoServiceProvider
            Dim byteChecksum() As Byte
            Dim byteAtual As Byte

            ' Validação: Garante que o arquivo exista
            Using fs As New FileStream(Arquivo, _
                                 FileMode.Open, _
                                 FileAccess.Read, _
                                 FileShare.Read, _
                                 8192)

                ' Cria o checksum para o arquivo
                provedor.ComputeHash(fs)

            ' Fecha o arquivo
            End Using

            ' Recebe o valor calculado em um array de bytes
            byteChecksum = provedor.Hash

            ' Exibe o hash em modo hexadecimal
            Dim sOutput As New StringBuilder()
            For Each byteAtual In byteChecksum
                sOutput.Append(String.Format("{0:X2}", byteAtual))
            Next

            ' Retorna o string aplicando o checksum para o arquivo
            Return sOutput.ToString

        End Function

        ''' <summary>
        '''     Gera o checksum para um determinado string
        ''' </summary>
        ''' <param name="Texto">String a ser gerada a Checksum</param>
        ''' <param name="Hexa">Exibe em hexadecimal?</param>
        Public Function GeraString(Texto As String, Optional Hexa As Boolean = True) As String

            ' Declara as variáveis
            Dim byteHash() As Byte
            Dim byteTexto() As Byte = System.Text.Encoding.UTF8.GetBytes(Texto)
            Dim provedor As New MD5CryptoServiceProvider

            ' Aplica o hash
            byteHash = provedor.ComputeHash(byteTexto)

            ' Eventual exibição hexadecimal
            If Not Hexa Then
                Return Convert.ToBase64String(byteHash)
            Else
                Dim builder As New System.Text.StringBuilder(byteHash.Length * 2 + CInt(byteHash.Length / 8))
                Dim i As Integer
                For i = 0 To byteHash.Length - 1
                    builder.Append(BitConverter.ToString(byteHash, i, 1))
                Next i
                Return builder.ToString.TrimEnd(" "c).ToLower
            End If

        End Function

#End Region

    End Class

    Public Class RIPEMD160

#Region "Métodos"

        ''' <summary>
        '''     Gera o checksum para um determinado arquivo
        ''' </summary>
        ''' <param name="Arquivo">Nome do arquivo para geração do HASH</param>
        Public Function Checksum(Arquivo As String) As String

            ' Declara as variáveis
            Dim provedor As New RIPEMD160Managed
            Dim byteChecksum() As Byte
            Dim byteAtual As Byte

            ' Validação: Garante que o arquivo exista
            Using fs As New FileStream(Arquivo, _
                                 FileMode.Open, _
                                 FileAccess.Read, _
                                 FileShare.Read, _
                                 8192)

                ' Cria o checksum para o arquivo
                provedor.ComputeHash(fs)

            ' Fecha o arquivo
            End Using

            ' Recebe o valor calculado em um array de bytes
            byteChecksum = provedor.Hash

            ' Exibe o hash em modo hexadecimal
            Dim sOutput As New StringBuilder()
            For Each byteAtual In byteChecksum
                sOutput.Append(String.Format("{0:X2}", byteAtual))
            Next

            ' Retorna o string aplicando o checksum para o arquivo
            Return sOutput.ToString

        End Function

        ''' <summary>
        '''     Gera o checksum para um determinado string
        ''' </summary>
        ''' <param name="Texto">String a ser gerada a Checksum</param>
        ''' <param name="Hexa">Exibe em hexadecimal?</param>
        Public Function GeraString(Texto As String, Optional Hexa As Boolean = True) As String

            ' Declara as variáveis
            Dim byteHash() As Byte
            Dim byteTexto() As Byte = System.Text.Encoding.UTF8.GetBytes(Texto)
            Dim provedor As New RIPEMD160Managed

            ' Aplica o hash
            byteHash = provedor.ComputeHash(byteTexto)

            ' Eventual exibição hexadecimal
            If Not Hexa Then
                Return Convert.ToBase64String(byteHash)
            Else
                Dim builder As New System.Text.StringBuilder(byteHash.Length * 2 + CInt(byteHash.Length / 8))
                Dim i As Integer
                For i = 0 To byteHash.Length - 1
                    builder.Append(BitConverter.ToString(byteHash, i, 1))
                Next i
                Return builder.ToString.TrimEnd(" "c).ToLower
            End If

        End Function

#End Region

    End Class

    Public Class HMACMD5

#Region "Métodos"

        ''' <summary>
        '''     Gera o checksum para um determinado arquivo
        ''' </summary>
        ''' <param name="Arquivo">Nome do arquivo para geração do HASH</param>
        Public Function Checksum(Arquivo As String) As String

            ' Declara as variáveis
            Dim byteChecksum() As Byte
            Dim byteAtual As Byte
            Dim hmac As New System.Security.Cryptography.HMACMD5

            ' Validação: Garante que o arquivo exista
            Using fs As New FileStream(Arquivo, _
                                 FileMode.Open, _
                                 FileAccess.Read, _
                                 FileShare.Read, _
                                 8192)

                ' Cria o checksum para o arquivo
                hmac.ComputeHash(fs)

            ' Fecha o arquivo
            End Using

            ' Recebe o valor calculado em um array de bytes
            byteChecksum = hmac.Hash

            ' Exibe o hash em modo hexadecimal
            Dim sOutput As New StringBuilder()
            For Each byteAtual In byteChecksum
                sOutput.Append(String.Format("{0:X2}", byteAtual))
            Next

            ' Retorna o string aplicando o checksum para o arquivo
            Return sOutput.ToString

        End Function

        ''' <summary>
        '''     Gera o checksum para um determinado string
        ''' </summary>
        ''' <param name="Texto">String a ser gerada a Checksum</param>
        ''' <param name="Chave">Chave do algoritmo</param>
        ''' <param name="Hexa">Exibe em hexadecimal?</param>
        Public Function GeraString(Texto As String, Chave As String, Optional Hexa As Boolean = True) As String

            ' Declara as variáveis
            Dim byteHash() As Byte
            Dim byteTexto() As Byte = System.Text.Encoding.UTF8.GetBytes(Texto)
            Dim hmac As New System.Security.Cryptography.HMACMD5(System.Text.Encoding.UTF8.GetBytes(Chave))

            ' Aplica o hash
            byteHash = hmac.ComputeHash(byteTexto)

            ' Eventual exibição hexadecimal
            If Not Hexa Then
                Return Convert.ToBase64String(byteHash)
            Else
                Dim builder As New System.Text.StringBuilder(byteHash.Length * 2 + CInt(byteHash.Length / 8))
                Dim i As Integer
                For i = 0 To byteHash.Length - 1
                    builder.Append(BitConverter.ToString(byteHash, i, 1))
                Next i
                Return builder.ToString.TrimEnd(" "c).ToLower
            End If

        End Function

#End Region

    End Class

    Public Class HMACRIPEMD160

#Region "Métodos"

        ''' <summary>
        '''     Gera o checksum para um determinado arquivo
        ''' </summary>
        ''' <param name="Arquivo">Nome do arquivo para geração do HASH</param>
        Public Function Checksum(Arquivo As String) As String

            ' Declara as variáveis
            Dim byteChecksum() As Byte
            Dim byteAtual As Byte
            Dim hmac As New System.Security.Cryptography.HMACRIPEMD160

            ' Validação: Garante que o arquivo exista
            Using fs As New FileStream(Arquivo, _
                                 FileMode.Open, _
                                 FileAccess.Read, _
                                 FileShare.Read, _
                                 8192)

                ' Cria o checksum para o arquivo
                hmac.ComputeHash(fs)

            ' Fecha o arquivo
            End Using

            ' Recebe o valor calculado em um array de bytes
            byteChecksum = hmac.Hash

            ' Exibe o hash em modo hexadecimal
            Dim sOutput As New StringBuilder()
            For Each byteAtual In byteChecksum
                sOutput.Append(String.Format("{0:X2}", byteAtual))
            Next

            ' Retorna o string aplicando o checksum para o arquivo
            Return sOutput.ToString

        End Function

        ''' <summary>
        '''     Gera o checksum para um determinado string
        ''' </summary>
        ''' <param name="Texto">String a ser gerada a Checksum</param>
        ''' <param name="Chave">Chave do algoritmo</param>
        ''' <param name="Hexa">Exibe em hexadecimal?</param>
        Public Function GeraString(Texto As String, Chave As String, Optional Hexa As Boolean = True) As String

            ' Declara as variáveis
            Dim byteHash() As Byte
            Dim byteTexto() As Byte = System.Text.Encoding.UTF8.GetBytes(Texto)
            Dim hmac As New System.Security.Cryptography.HMACRIPEMD160(System.Text.Encoding.UTF8.GetBytes(Chave))

            ' Aplica o hash
            byteHash = hmac.ComputeHash(byteTexto)

            ' Eventual exibição hexadecimal
            If Not Hexa Then
                Return Convert.ToBase64String(byteHash)
            Else
                Dim builder As New System.Text.StringBuilder(byteHash.Length * 2 + CInt(byteHash.Length / 8))
                Dim i As Integer
                For i = 0 To byteHash.Length - 1
                    builder.Append(BitConverter.ToString(byteHash, i, 1))
                Next i
                Return builder.ToString.TrimEnd(" "c).ToLower
            End If

        End Function

#End Region

    End Class

    Public Class HMACSHA
        Const BUFFER_SIZE As Integer = 8192 '<-- 8 kibibytes

#Region "Constantes e Enumerações"

        Public Enum Tipo As Integer
            Normal = 1
            Criptografia256 = 2
            Criptografia384 = 3
            Criptografia512 = 4
        End Enum

#End Region

#Region "Métodos"

        ''' <summary>
        '''     Retorna o checksum para um determinado arquivo
        ''' </summary>
        ''' <param name="Arquivo">Nome do arquivo para geração da checksum</param>
        ''' <returns></returns>
        Public Function Checksum(Arquivo As String, Nivel As Tipo) As String

            ' Verifica se é para utilizar um algoritmo normal
            If Nivel = Tipo.Normal Then

                ' Declara as variáveis
                Dim byteChecksum() As Byte
                Dim byteAtual As Byte
                Dim sOutput As StringBuilder
                Dim hmac As HMACSHA1

                hmac = New HMACSHA1

                ' Validação: Garante que o arquivo exista
                Using fs As New FileStream(Arquivo, FileMode.Open, FileAccess.Read, FileShare.Read, BUFFER_SIZE)

                    ' Cria o checksum para o arquivo
                    hmac.ComputeHash(fs)

                ' Fecha o arquivo
                End Using

                ' Recebe o valor calculado em um array de bytes
                byteChecksum = hmac.Hash

                ' Exibe o hash em modo hexadecimal
                sOutput = New StringBuilder()
                For Each byteAtual In byteChecksum
                    sOutput.Append(String.Format("{0:X2}", byteAtual))
                Next

                ' Retorna o string aplicando o checksum para o arquivo
                Return sOutput.ToString

            ElseIf Nivel = Tipo.Criptografia256 Then

                ' Declara as variáveis
                Dim byteChecksum() As Byte
                Dim byteAtual As Byte
                Dim sOutput As StringBuilder
                Dim hmac As HMACSHA256

                hmac = New HMACSHA256

                ' Validação: Garante que o arquivo exista
                Using fs As New FileStream(Arquivo, FileMode.Open, FileAccess.Read, FileShare.Read, BUFFER_SIZE)

                    ' Cria o checksum para o arquivo
                    hmac.ComputeHash(fs)

                ' Fecha o arquivo
                End Using

                ' Recebe o valor calculado em um array de bytes
                byteChecksum = hmac.Hash

                ' Exibe o hash em modo hexadecimal
                sOutput = New StringBuilder()
                For Each byteAtual In byteChecksum
                    sOutput.Append(String.Format("{0:X2}", byteAtual))
                Next

                ' Retorna o string aplicando o checksum para o arquivo
                Return sOutput.ToString

            ElseIf Nivel = Tipo.Criptografia384 Then

                ' Declara as variáveis
                Dim byteChecksum() As Byte
                Dim byteAtual As Byte
                Dim sOutput As StringBuilder
                Dim hmac As HMACSHA384

                hmac = New HMACSHA384

                ' Validação: Garante que o arquivo exista
                Using fs As New FileStream(Arquivo, FileMode.Open, FileAccess.Read, FileShare.Read, BUFFER_SIZE)

                    ' Cria o checksum para o arquivo
                    hmac.ComputeHash(fs)

                ' Fecha o arquivo
                End Using

                ' Recebe o valor calculado em um array de bytes
                byteChecksum = hmac.Hash

                ' Exibe o hash em modo hexadecimal
                sOutput = New StringBuilder()
                For Each byteAtual In byteChecksum
                    sOutput.Append(String.Format("{0:X2}", byteAtual))
                Next

                ' Retorna o string aplicando o checksum para o arquivo
                Return sOutput.ToString

            ElseIf Nivel = Tipo.Criptografia512 Then

                ' Declara as variáveis
                Dim byteChecksum() As Byte
                Dim byteAtual As Byte
                Dim sOutput As StringBuilder
                Dim hmac As HMACSHA512

                hmac = New HMACSHA512

                ' Validação: Garante que o arquivo exista
                Using fs As New FileStream(Arquivo, FileMode.Open, FileAccess.Read, FileShare.Read, BUFFER_SIZE)

                    ' Cria o checksum para o arquivo
                    hmac.ComputeHash(fs)

                ' Fecha o arquivo
                End Using

                ' Recebe o valor calculado em um array de bytes
                byteChecksum = hmac.Hash

                ' Exibe o hash em modo hexadecimal
                sOutput = New StringBuilder()
                For Each byteAtual In byteChecksum
                    sOutput.Append(String.Format("{0:X2}", byteAtual))
                Next

                ' Retorna o string aplicando o checksum para o arquivo
                Return sOutput.ToString

            End If

            Return Nothing

        End Function

        ''' <summary>
        '''     Retorna o checksum para um determinado string
        ''' </summary>
        ''' <param name="Texto">String com o texto a ser gerado o checksum</param>
        ''' <returns></returns>
        Public Function GeraString(Texto As String, Nivel As Tipo, Chave As String, Optional Hexa As Boolean = True) As String

            ' Declara as variáveis
            Dim byteTexto() As Byte
            Dim byteHash() As Byte

            'The HMACSHA1 algorithm accepts arbitrary-length keys, and the 
            'key can be shorter than, equal to, or longer than the hash bit 
            'length of the underlying hash function. However, in general, the 
            'recommended key size is the hash size of the underlying hash 
            'function. For example, if you are using HMACSHA1, which produces
            'a 20-byte hash code, then you should use a 20-byte key. 
            '
            'Keys longer than the recommended minimum are hashed by the HMAC
            'algorithm according the HMAC specification. Therefore, a key 
            'longer than the recommended size provides no greater 
            'cryptographic strength than the recommended size, unless the key
            'and the hash have the same length.

            ' Verifica se o hash é o nivel Normal
            If Nivel = Tipo.Normal Then

                byteTexto = System.Text.Encoding.UTF8.GetBytes(Texto)
                Dim hmac As New HMACSHA1(System.Text.Encoding.UTF8.GetBytes(Chave))
                byteHash = hmac.ComputeHash(byteTexto)

                ' Eventual exibição hexadecimal
                If Not Hexa Then
                    Return Convert.ToBase64String(byteHash)
                Else
                    Dim builder As New System.Text.StringBuilder(byteHash.Length * 2 + CInt(byteHash.Length / 8))
                    Dim i As Integer
                    For i = 0 To byteHash.Length - 1
                        builder.Append(BitConverter.ToString(byteHash, i, 1))
                    Next i
                    Return builder.ToString.TrimEnd(" "c).ToLower
                End If

            ElseIf Nivel = Tipo.Criptografia256 Then

                byteTexto = System.Text.Encoding.UTF8.GetBytes(Texto)
                Dim hmac As New HMACSHA256(System.Text.Encoding.UTF8.GetBytes(Chave))
                byteHash = hmac.ComputeHash(byteTexto)

                ' Eventual exibição hexadecimal
                If Not Hexa Then
                    Return Convert.ToBase64String(byteHash)
                Else
                    Dim builder As New System.Text.StringBuilder(byteHash.Length * 2 + CInt(byteHash.Length / 8))
                    Dim i As Integer
                    For i = 0 To byteHash.Length - 1
                        builder.Append(BitConverter.ToString(byteHash, i, 1))
                    Next i
                    Return builder.ToString.TrimEnd(" "c).ToLower
                End If

            ElseIf Nivel = Tipo.Criptografia384 Then

                byteTexto = System.Text.Encoding.UTF8.GetBytes(Texto)
                Dim hmac As New HMACSHA384(System.Text.Encoding.UTF8.GetBytes(Chave))
                byteHash = hmac.ComputeHash(byteTexto)

                ' Eventual exibição hexadecimal
                If Not Hexa Then
                    Return Convert.ToBase64String(byteHash)
                Else
                    Dim builder As New System.Text.StringBuilder(byteHash.Length * 2 + CInt(byteHash.Length / 8))
                    Dim i As Integer
                    For i = 0 To byteHash.Length - 1
                        builder.Append(BitConverter.ToString(byteHash, i, 1))
                    Next i
                    Return builder.ToString.TrimEnd(" "c).ToLower
                End If

            ElseIf Nivel = Tipo.Criptografia512 Then

                byteTexto = System.Text.Encoding.UTF8.GetBytes(Texto)
                Dim hmac As New HMACSHA512(System.Text.Encoding.UTF8.GetBytes(Chave))
                byteHash = hmac.ComputeHash(byteTexto)

                ' Eventual exibição hexadecimal
                If Not Hexa Then
                    Return Convert.ToBase64String(byteHash)
                Else
                    Dim builder As New System.Text.StringBuilder(byteHash.Length * 2 + CInt(byteHash.Length / 8))
                    Dim i As Integer
                    For i = 0 To byteHash.Length - 1
                        builder.Append(BitConverter.ToString(byteHash, i, 1))
                    Next i
                    Return builder.ToString.TrimEnd(" "c).ToLower
                End If

            End If

            Return Nothing

        End Function

#End Region

    End Class

End Namespace
