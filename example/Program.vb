Imports BRALEFEN
Imports BRALEFEN.Criptografia

' Uso: Example.exe TEXTO CHAVE ARQUIVO
Module Program

    ''' <summary>
    ''' The program needs three arguments; with fewer, `args` indexing throws
    ''' `IndexOutOfRangeException` before anything is printed.
    ''' </summary>
    Sub Main(args As String())
        Dim texto As String = args(0), chave As String = args(1), arquivo As String = args(2)

        Dim tdes As New TripleDES()
        Dim cifrado As String = tdes.Criptografa(texto, chave)
        ' The same key is passed to `Descriptografa`, so each line prints the ciphertext followed
        ' by the recovered original text.
        Console.WriteLine("TripleDES:          " & cifrado & " -> " & tdes.Descriptografa(cifrado, chave))
        cifrado = CriptografiaString.Criptografa(texto, chave)
        ' The tests show that decrypting under a different second argument does not give the text
        ' back, so the same `chave` must be used in both calls.
        Console.WriteLine("RSA:                " & cifrado & " -> " & CriptografiaString.Descriptograda(cifrado, chave))

        Console.WriteLine("SHA-256:            " & New Hash.SHA().GeraString(texto, Hash.SHA.Tipo.Criptografia256))
        ' The tests show that file checksums come back as upper-case hex, while `GeraString`
        ' returns lower-case hex.
        Console.WriteLine("SHA-256 do arquivo: " & New Hash.SHA().Checksum(arquivo, Hash.SHA.Tipo.Criptografia256))
        Console.WriteLine("MD5:                " & New Hash.MD5().GeraString(texto))
        Console.WriteLine("MD5 do arquivo:     " & New Hash.MD5().Checksum(arquivo))
        Console.WriteLine("RIPEMD-160:         " & New Hash.RIPEMD160().GeraString(texto))
        Console.WriteLine("RIPEMD-160 arquivo: " & New Hash.RIPEMD160().Checksum(arquivo))
        ' `chave` is the HMAC secret, so this output repeats across runs for the same text and
        ' key.
        Console.WriteLine("HMAC-SHA256:        " & New Hash.HMACSHA().GeraString(texto, Hash.HMACSHA.Tipo.Criptografia256, chave))
    End Sub

End Module
