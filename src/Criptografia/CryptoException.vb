Imports System.Security.Cryptography

Namespace Criptografia

    ''' <summary>
    '''     Erro de configuração da criptografia, como chave ou IV de tamanho errado
    ''' </summary>
    Public Class CryptoException
        Inherits CryptographicException

        ''' <param name="Algoritmo">Algoritmo que recusou o valor; vai para Source</param>
        ''' <param name="Mensagem"></param>
        Public Sub New(Algoritmo As Type, Mensagem As String)
            MyBase.New(Mensagem)
            Source = Algoritmo.Name
        End Sub

    End Class

End Namespace
