Imports System.Security.Cryptography
Imports Xunit

Public Class CriptografiaStringTests

    <Fact>
    Public Sub IdaEVoltaEmBase64ETextoPuro()
        ' The default call returns Base64, and decryption succeeds only with the same container
        ' name.
        Dim base64 As String = CriptografiaString.Criptografa("texto rsa", "BRALEFEN.Tests.cont1")
        Assert.Equal("texto rsa", CriptografiaString.Descriptograda(base64, "BRALEFEN.Tests.cont1"))
        Dim puro As String = CriptografiaString.Criptografa("texto rsa", "BRALEFEN.Tests.cont1", False)
        ' Passing False skips the Base64 encoding; the test pins the result at 128 characters even
        ' though the input has only 9.
        Assert.Equal(128, puro.Length)
        Assert.Equal("texto rsa", CriptografiaString.Descriptograda(puro, "BRALEFEN.Tests.cont1", False))
    End Sub

    <Fact>
    Public Sub OutroContainerNaoDevolveOTexto()
        Dim texto As String = CriptografiaString.Criptografa("texto rsa", "BRALEFEN.Tests.cont1")
        Dim resultado As String = Nothing
        Try
            ' A wrong container may throw `CryptographicException` or return other text; either
            ' way `resultado` must differ, and the Nothing it keeps after a throw also passes.
            resultado = CriptografiaString.Descriptograda(texto, "BRALEFEN.Tests.cont2")
        Catch ex As CryptographicException
        End Try
        Assert.NotEqual("texto rsa", resultado)
    End Sub

End Class
