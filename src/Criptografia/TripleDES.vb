Imports System.Text
Imports System.IO
Imports System.Security.Cryptography

Namespace Criptografia

    Public Class TripleDES

#Region "Métodos: TripleDES"

        ''' <summary>
        '''     Criptografa um string utilizando as configurações globais
        ''' </summary>
        ''' <param name="Valor"></param>
        ''' <returns></returns>
        Public Function Criptografa(Valor As String) As String
            Return Criptografa(New TripleDESCryptoServiceProvider, Valor, Config.Key, IVHandler(Config.IV, 8), Config.Hexa)
        End Function

        ''' <summary>
        '''     Criptografa um string utilizando a key e iv global
        ''' </summary>
        ''' <param name="Valor"></param>
        ''' <returns></returns>
        Public Function Criptografa(Valor As String, Hexa As Boolean) As String
            Return Criptografa(New TripleDESCryptoServiceProvider, Valor, Config.Key, IVHandler(Config.IV, 8), Hexa)
        End Function

        ''' <summary>
        '''     Criptografa um string
        ''' </summary>
        ''' <param name="Valor"></param>
        ''' <param name="Chave"></param>
        ''' <returns></returns>
        Public Function Criptografa(Valor As String, Chave As String) As String
            Return Criptografa(New TripleDESCryptoServiceProvider, Valor, Chave, IVHandler(Config.IV, 8), Config.Hexa)
        End Function

        ''' <summary>
        '''     Criptografa um string
        ''' </summary>
        ''' <param name="Valor"></param>
        ''' <param name="Chave"></param>
        ''' <returns></returns>
        Public Function Criptografa(Valor As String, Chave As String, Hexa As Boolean) As String
            Return Criptografa(New TripleDESCryptoServiceProvider, Valor, Chave, IVHandler(Config.IV, 8), Hexa)
        End Function


        ''' <summary>
        '''     Criptografa um string informando IV próprio
        ''' </summary>
        ''' <param name="Valor"></param>
        ''' <param name="Chave"></param>
        ''' <returns></returns>
        Public Function Criptografa(Valor As String, Chave As String, arrIV As Byte()) As String
            Return Criptografa(New TripleDESCryptoServiceProvider, Valor, Chave, IVHandler(arrIV, 8), Config.Hexa)
        End Function

        ''' <summary>
        '''     Criptografa um string informando IV próprio
        ''' </summary>
        ''' <param name="Valor"></param>
        Public Function Criptografa(Valor As String, Chave As String, arrIV As Byte(), Hexa As Boolean) As String
            Return Criptografa(New TripleDESCryptoServiceProvider, Valor, Chave, IVHandler(arrIV, 8), Hexa)
        End Function


        ''' <summary>
        '''     Descriptografa um string
        ''' </summary>
        ''' <param name="Valor"></param>
        ''' <returns></returns>
        Public Function Descriptografa(Valor As String) As String
            Return Descriptografa(New TripleDESCryptoServiceProvider, Valor, Config.Key, IVHandler(Config.IV, 8), Config.Hexa)
        End Function

        ''' <summary>
        '''     Descriptografa um string
        ''' </summary>
        ''' <param name="Valor"></param>
        ''' <returns></returns>
        Public Function Descriptografa(Valor As String, Hexa As Boolean) As String
            Return Descriptografa(New TripleDESCryptoServiceProvider, Valor, Config.Key, IVHandler(Config.IV, 8), Hexa)
        End Function

        ''' <summary>
        '''     Descriptografa um string
        ''' </summary>
        ''' <param name="Valor"></param>
        ''' <param name="Chave"></param>
        ''' <returns></returns>
        Public Function Descriptografa(Valor As String, Chave As String) As String
            Return Descriptografa(New TripleDESCryptoServiceProvider, Valor, Chave, IVHandler(Config.IV, 8), Config.Hexa)
        End Function

        ''' <summary>
        '''     Descriptografa um string
        ''' </summary>
        ''' <param name="Valor"></param>
        ''' <param name="Chave"></param>
        ''' <returns></returns>
        Public Function Descriptografa(Valor As String, Chave As String, Hexa As Boolean) As String
            Return Descriptografa(New TripleDESCryptoServiceProvider, Valor, Chave, IVHandler(Config.IV, 8), Hexa)
        End Function


        ''' <summary>
        '''     Descriptografa um string informando IV próprio
        ''' </summary>
        ''' <param name="Valor"></param>
        ''' <param name="Chave"></param>
        ''' <returns></returns>
        Public Function Descriptografa(Valor As String, Chave As String, arrIV As Byte()) As String
            Return Descriptografa(New TripleDESCryptoServiceProvider, Valor, Chave, IVHandler(arrIV, 8), Config.Hexa)
        End Function

        ''' <summary>
        '''     Descriptografa um string informando IV próprio
        ''' </summary>
        ''' <param name="Valor"></param>
        ''' <param name="Chave"></param>
        ''' <returns></returns>
        Public Function Descriptografa(Valor As String, Chave As String, arrIV As Byte(), Hexa As Boolean) As String
            Return Descriptografa(New TripleDESCryptoServiceProvider, Valor, Chave, IVHandler(arrIV, 8), Hexa)
        End Function

#End Region

#Region "Métodos: Internos"

        ''' <summary>
        '''     Criptografa um string
        ''' </summary>
        ''' <param name="objCrypto"></param>
        ''' <param name="value"></param>
        ''' <param name="encKey"></param>
        ''' <param name="arrIV"></param>
        ''' <returns></returns>
        Private Function Criptografa(objCrypto As SymmetricAlgorithm, value As String, encKey As String, arrIV As Byte(), blnHexa As Boolean) As String

            ' Declara as variaveis
            Dim objCryptoStream As CryptoStream
            Dim objMemoryStream As MemoryStream
            Dim encByteKey As Byte()
            Dim strCriptoHexa As New StringBuilder()
            Dim strCrypto As String = String.Empty
            Dim intIndex As Integer
            Dim intLen As Integer

            ' Define o caminho da Memória
            objMemoryStream = New MemoryStream()

            ' Garante que não está recebendo um valor vazio
            If value.Length > 0 Then

                ' Pega a Key no formato Byte
                encByteKey = KeyHandler(encKey, (objCrypto.LegalKeySizes(0).MinSize \ 8))

                ' Com as duas metades da chave iguais (1, 2, 4 ou 8 caracteres repetidos), o TripleDES equivale ao DES com a primeira metade, e o provedor a recusaria como chave fraca
                If System.Security.Cryptography.TripleDES.IsWeakKey(encByteKey) Then objCrypto = New DESCryptoServiceProvider : ReDim Preserve encByteKey(7)

                objCryptoStream = New CryptoStream(objMemoryStream, objCrypto.CreateEncryptor(encByteKey, arrIV), CryptoStreamMode.Write)

                With New StreamWriter(objCryptoStream)
                    .Write(value)
                    .Flush()
                    objCryptoStream.FlushFinalBlock()
                    objMemoryStream.Flush()
                    strCrypto = Convert.ToBase64String(objMemoryStream.GetBuffer(), 0, Convert.ToInt32(objMemoryStream.Length))

                    If blnHexa Then
                        Dim arrCryptoHexa() As Byte = Config.Encoding.GetBytes(strCrypto)

                        intLen = arrCryptoHexa.Length - 1
                        For intIndex = 0 To intLen
                            strCriptoHexa.Append(arrCryptoHexa(intIndex).ToString("x"))
                        Next

                        strCrypto = strCriptoHexa.ToString
                    End If

                    .Close()
                End With

                ' Fecha os objetos e libera recursos
                objCryptoStream.Close()
                objMemoryStream.Close()
                objCrypto.Clear()

            End If

            ' Retorna a string criptografada
            Return strCrypto

        End Function

        ''' <summary>
        '''     Descriptografa um string
        ''' </summary>
        Private Function Descriptografa(objCrypto As SymmetricAlgorithm, value As String, encKey As String, arrIV As Byte(), blnHexa As Boolean) As String

            ' Declara as variaveis
            Dim objCryptoStream As CryptoStream
            Dim objMemoryStream As MemoryStream
            Dim objStreamReader As StreamReader
            Dim encByteKey As Byte()
            Dim arrCryptoHexa As Byte()
            Dim strCriptoHexa As New StringBuilder()
            Dim strCrypto As String = String.Empty
            Dim intIndex As Integer
            Dim intLen As Integer

            If value.Length > 0 Then

                ' Verifica se o texto está no formato Hexadecimal
                If blnHexa Then

                    'Descriptografa na forma Hexa
                    intLen = Convert.ToInt32(((value.Length / 2) - 1))
                    ReDim arrCryptoHexa(intLen)
                    For intIndex = 0 To intLen
                        arrCryptoHexa(intIndex) = Byte.Parse(value.Substring(intIndex * 2, 2), Globalization.NumberStyles.HexNumber)
                    Next

                    value = Config.Encoding.GetString(arrCryptoHexa)
                End If

                ' Pega a Key no formato Byte
                encByteKey = KeyHandler(encKey, (objCrypto.LegalKeySizes(0).MinSize \ 8))

                ' Com as duas metades da chave iguais (1, 2, 4 ou 8 caracteres repetidos), o TripleDES equivale ao DES com a primeira metade, e o provedor a recusaria como chave fraca
                If System.Security.Cryptography.TripleDES.IsWeakKey(encByteKey) Then objCrypto = New DESCryptoServiceProvider : ReDim Preserve encByteKey(7)

                objMemoryStream = New MemoryStream(Convert.FromBase64String(value))
                objCryptoStream = New CryptoStream(objMemoryStream, objCrypto.CreateDecryptor(encByteKey, arrIV), CryptoStreamMode.Read)
                objStreamReader = New StreamReader(objCryptoStream)
                strCrypto = objStreamReader.ReadToEnd()

                ' Fecha os objetos e libera recursos
                objStreamReader.Close()
                objCryptoStream.Close()
                objMemoryStream.Close()
                objCrypto.Clear()

            End If

            ' Retorna a string descriptografada
            Return strCrypto

        End Function

        ''' <summary>
        '''     Pega e ajusta o tamanho correto do IV
        ''' </summary>
        ''' <param name="arrIV"></param>
        ''' <param name="intSize"></param>
        ''' <returns></returns>
        Private Function IVHandler(arrIV As Byte(), intSize As Integer) As Byte()

            Dim arrTempIV(intSize - 1) As Byte
            Dim intIndexIV As Integer
            Dim intIndex As Integer

            ' Caso não tenha um iv definido pelo usuário
            If arrIV Is Nothing Then arrIV = Config.IV

            ' Verifica se o tamanho do iv está compatível para o algoritmo especifico
            If Not Config.AutoAdjustKeyLength And arrIV.Length <> intSize Then
                Throw New CryptoException(GetType(RC2), My.Resources.ErrorIVLength.Replace("#1", arrIV.Length.ToString).Replace("#2", intSize.ToString))
            End If

            ' Verifica se o tamanho do iv é o mesmo para o algoritmo
            If intSize = arrIV.Length Then Return arrIV

            ' Ajuste para iv com tamanho maior que a fixada no algoritmo
            If intSize < arrIV.Length Then

                For intIndex = 0 To intSize - 1
                    arrTempIV(intIndex) = arrIV(intIndex)
                Next

                ' Ajuste para iv com tamanho menor que a fixada no algoritmo    
            ElseIf intSize > arrIV.Length Then

                For intIndex = 0 To intSize - 1
                    arrTempIV(intIndex) = arrIV(intIndexIV)
                    intIndexIV += 1
                    If intIndexIV > arrIV.Length - 1 Then intIndexIV = 0
                Next

            End If

            ' Retorna o valor válido para o algoritmo
            Return arrTempIV

        End Function

        ''' <summary>
        '''     Pega e ajusta o tamanho correto da chave
        ''' </summary>
        ''' <param name="encKey"></param>
        ''' <param name="intSize"></param>
        ''' <returns></returns>
        Private Function KeyHandler(encKey As String, intSize As Integer) As Byte()

            Dim strKey As String
            Dim intIndexKey As Integer
            Dim intIndex As Integer

            ' Verifica se o tamanho da key está compatível para o algoritmo especifico
            If Not Config.AutoAdjustKeyLength And encKey.Length <> intSize Then
                Throw New CryptoException(GetType(RC2), My.Resources.ErrorKeyLength.Replace("#1", encKey.Length.ToString).Replace("#2", intSize.ToString))
            End If

            ' Inicia uma variável temporária
            strKey = encKey

            ' Ajuste para chaves com tamanho menor que a fixada no algoritmo
            If encKey.Length < intSize Then
                For intIndex = encKey.Length + 1 To intSize
                    strKey &= encKey.Substring(intIndexKey, 1)
                    intIndexKey += 1
                    If intIndexKey > encKey.Length - 1 Then intIndexKey = 0
                Next
            ElseIf encKey.Length > intSize Then
                strKey = encKey.Substring(0, intSize)
            End If

            ' Retorna o valor válido para o algoritmo
            Return Config.Encoding.GetBytes(strKey)

        End Function

#End Region

    End Class

End Namespace
