Namespace Criptografia

    ''' <summary>
    '''     Configurações globais utilizadas pela criptografia quando o chamador não informa as suas
    ''' </summary>
    Public Class Config

        ''' <summary>
        '''     Chave global; o TripleDES utiliza 16 caracteres dela
        ''' </summary>
        Public Shared Property Key As String = "Br@lefen#Chave16"

        ''' <summary>
        '''     IV global de 8 bytes
        ''' </summary>
        Public Shared Property IV As Byte() = {18, 52, 86, 120, 144, 171, 205, 239}

        ''' <summary>
        '''     Retorna o texto criptografado em hexadecimal em vez de Base64
        ''' </summary>
        Public Shared Property Hexa As Boolean = False

        ''' <summary>
        '''     Converte a chave e o texto hexadecimal em bytes, um byte por caractere
        ''' </summary>
        Public Shared Property Encoding As System.Text.Encoding = System.Text.Encoding.ASCII

        ''' <summary>
        '''     Ajusta a chave e o IV de tamanho errado; False os recusa com CryptoException
        ''' </summary>
        Public Shared Property AutoAdjustKeyLength As Boolean = True

    End Class

End Namespace
