Imports BRALEFEN.Criptografia
Imports Xunit

' Todos os testes que mudam Config ficam nesta classe, que o xunit executa em série.
Public Class TripleDESTests

    ''' <summary>
    ''' The IV is 8 bytes, the length the error message says the algorithm requires.
    ''' </summary>
    Private ReadOnly IV As Byte() = {1, 2, 3, 4, 5, 6, 7, 8}

    <Fact>
    Public Sub ConfigGlobalIdaEVolta()
        Dim cripto As New TripleDES()
        ' With no key or IV, the global `Config.Key` and `Config.IV` are used for both calls.
        Dim texto As String = cripto.Criptografa("texto")
        Assert.NotEqual("texto", texto)
        Assert.Equal("texto", cripto.Descriptografa(texto))
    End Sub

    <Fact>
    Public Sub ChaveEIVDoChamadorDaoResultadoConhecido()
        Dim cripto As New TripleDES()
        ' With the 16-character key and this IV, the output is a fixed Base64 value.
        Assert.Equal("29EuriNrVF0=", cripto.Criptografa("abc", "0123456789abcdef", IV))
        ' True returns the hex of the Base64 text's characters: '2' becomes 32, '9' becomes 39,
        ' and so on, giving 24 digits for 12 characters.
        Assert.Equal("3239457572694e725646303d", cripto.Criptografa("abc", "0123456789abcdef", IV, True))
        ' The last argument states the input form; False means Base64.
        Assert.Equal("abc", cripto.Descriptografa("29EuriNrVF0=", "0123456789abcdef", IV, False))
        Assert.Equal("abc", cripto.Descriptografa("3239457572694e725646303d", "0123456789abcdef", IV, True))
    End Sub

    <Fact>
    Public Sub HexaGlobalEDoChamadorIdaEVolta()
        Dim cripto As New TripleDES()
        ' This 11-character key is adjusted to 16, and the hex output is lower-case.
        Dim hexa As String = cripto.Criptografa("olá mundo", "minha chave", True)
        Assert.Matches("^[0-9a-f]+$", hexa)
        Assert.Equal("olá mundo", cripto.Descriptografa(hexa, "minha chave", True))
        ' `Config` is shared by all tests, so `Finally` restores `Hexa` even when an assertion
        ' fails.
        Config.Hexa = True
        Try
            ' With `Hexa` on globally, the call without a flag must produce the same hex as the
            ' explicit True.
            Assert.Equal(hexa, cripto.Criptografa("olá mundo", "minha chave"))
            Assert.Equal("olá mundo", cripto.Descriptografa(cripto.Criptografa("olá mundo")))
        Finally
            Config.Hexa = False
        End Try
    End Sub

    <Fact>
    Public Sub ChaveEIVDeTamanhoErradoSaoAjustados()
        Dim cripto As New TripleDES()
        ' A short key is repeated up to 16 characters: "abc" becomes "abcabcabcabcabca".
        Assert.Equal(cripto.Criptografa("abc", "abcabcabcabcabca", IV), cripto.Criptografa("abc", "abc", IV))
        ' A long key is cut to its first 16 characters.
        Assert.Equal(cripto.Criptografa("abc", "0123456789abcdef", IV), cripto.Criptografa("abc", "0123456789abcdefXYZ", IV))
        ' A short IV is repeated to 8 bytes: {1,2,3} becomes {1,2,3,1,2,3,1,2}.
        Assert.Equal(cripto.Criptografa("abc", "0123456789abcdef", {1, 2, 3, 1, 2, 3, 1, 2}), cripto.Criptografa("abc", "0123456789abcdef", New Byte() {1, 2, 3}))
        ' A long IV keeps only its first 8 bytes.
        Assert.Equal(cripto.Criptografa("abc", "0123456789abcdef", IV), cripto.Criptografa("abc", "0123456789abcdef", New Byte() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10}))
        ' Repetida, uma chave de 8 caracteres tem as duas metades iguais: o resultado é o do TripleDES com essa chave
        Assert.Equal("M6/ZrDcYsCQ=", cripto.Criptografa("abc", "senha123", IV))
        ' The adjusted 8-character key must also decrypt its own output.
        Assert.Equal("abc", cripto.Descriptografa("M6/ZrDcYsCQ=", "senha123", IV))
    End Sub

    <Fact>
    Public Sub ChaveEIVDeTamanhoErradoSaoRecusadosSemAjuste()
        Dim cripto As New TripleDES()
        ' Turning adjustment off affects every test, so `Finally` turns it back on.
        Config.AutoAdjustKeyLength = False
        Try
            Dim erro = Assert.Throws(Of CryptoException)(Function() cripto.Criptografa("abc", "abc", IV))
            ' The message names the given length and the required length.
            Assert.Equal("A chave informada tem 3 caracteres, mas o algoritmo exige 16 caracteres.", erro.Message)
            ' The wrong IV length is rejected on decryption too.
            erro = Assert.Throws(Of CryptoException)(Function() cripto.Descriptografa("29EuriNrVF0=", "0123456789abcdef", New Byte() {1, 2, 3}))
            Assert.Equal("O IV informado tem 3 bytes, mas o algoritmo exige 8 bytes.", erro.Message)
            ' With adjustment off, correct lengths still give the same known result.
            Assert.Equal("29EuriNrVF0=", cripto.Criptografa("abc", "0123456789abcdef", IV))
        Finally
            Config.AutoAdjustKeyLength = True
        End Try
    End Sub

    <Fact>
    Public Sub TextoVazioDaTextoVazio()
        Dim cripto As New TripleDES()
        ' Empty input gives empty output in both directions, with no error.
        Assert.Equal("", cripto.Criptografa(""))
        Assert.Equal("", cripto.Descriptografa(""))
    End Sub

End Class
