Imports System.IO
Imports Xunit

' Valores conhecidos: os vetores publicados para "abc" e, nos HMAC, a chave "Jefe" (RFC 2202 e 4231);
' "ação" é hasheado em UTF-8.
Public Class HashTests
    Implements IDisposable

    ''' <summary>
    ''' These constants are lower-case hex, the default form of `GeraString`; the `Checksum`
    ''' assertions compare against their `ToUpper` forms.
    ''' </summary>
    Private Const SHA1Abc As String = "a9993e364706816aba3e25717850c26c9cd0d89d"
    Private Const SHA256Abc As String = "ba7816bf8f01cfea414140de5dae2223b00361a396177a9cb410ff61f20015ad"
    Private Const SHA384Abc As String = "cb00753f45a35e8bb5a03d699ac65007272c32ab0eded1631a8b605a43ff5bed8086072ba1e7cc2358baeca134c825a7"
    Private Const SHA512Abc As String = "ddaf35a193617abacc417349ae20413112e6fa4e89a97ea20a9eeee64b55d39a2192992a274fc1a836ba3c23a3feebbd454d4423643ce80e2a9ac94fa54ca49f"
    Private Const MD5Abc As String = "900150983cd24fb0d6963f7d28e17f72"
    Private Const RIPEMD160Abc As String = "8eb208f7e05d987a9b044a8e98c6b087f15a0bfc"
    ''' <summary>
    ''' This is the message paired with the key "Jefe" in the published HMAC vectors.
    ''' </summary>
    Private Const Jefe As String = "what do ya want for nothing?"

    ''' <summary>
    ''' xunit builds a new instance for each test, so every test gets its own temp file, created
    ''' here and deleted in `Dispose`.
    ''' </summary>
    Private ReadOnly Arquivo As String = Path.GetTempFileName()

    Public Sub New()
        ' `File.WriteAllText` writes UTF-8 without a BOM, so the file holds exactly the three
        ' bytes of "abc" and its checksums must match the string hashes of "abc".
        File.WriteAllText(Arquivo, "abc")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(Arquivo)
    End Sub

    <Fact>
    Public Sub HashSHA()
        Dim sha As New Hash.SHA()
        ' `Tipo.Normal` selects SHA-1, as the 40-digit expected value shows.
        Assert.Equal(SHA1Abc, sha.GeraString("abc", Hash.SHA.Tipo.Normal))
        Assert.Equal(SHA256Abc, sha.GeraString("abc", Hash.SHA.Tipo.Criptografia256))
        Assert.Equal(SHA384Abc, sha.GeraString("abc", Hash.SHA.Tipo.Criptografia384))
        Assert.Equal(SHA512Abc, sha.GeraString("abc", Hash.SHA.Tipo.Criptografia512))
        ' The extra False returns the same 20-byte SHA-1 digest as Base64 instead of hex.
        Assert.Equal("qZk+NkcGgWq6PiVxeFDCbJzQ2J0=", sha.GeraString("abc", Hash.SHA.Tipo.Normal, False))
        ' This non-ASCII input pins UTF-8 as the encoding used to turn the text into bytes before
        ' hashing.
        Assert.Equal("0664077f33cc3ebbaa4bbdacac0eb70e740983080f01dce29929e73b7785a7ad", sha.GeraString("ação", Hash.SHA.Tipo.Criptografia256))
        ' `Checksum` returns upper-case hex, hence `ToUpper` on the expected value.
        Assert.Equal(SHA1Abc.ToUpper, sha.Checksum(Arquivo, Hash.SHA.Tipo.Normal))
        Assert.Equal(SHA256Abc.ToUpper, sha.Checksum(Arquivo, Hash.SHA.Tipo.Criptografia256))
        Assert.Equal(SHA384Abc.ToUpper, sha.Checksum(Arquivo, Hash.SHA.Tipo.Criptografia384))
        Assert.Equal(SHA512Abc.ToUpper, sha.Checksum(Arquivo, Hash.SHA.Tipo.Criptografia512))
    End Sub

    <Fact>
    Public Sub SHA()
        ' `BRALEFEN.SHA.SHA1String` follows its `Tipo` argument, so `Criptografia256` must yield
        ' the SHA-256 digest, not SHA-1.
        Dim sha As New BRALEFEN.SHA()
        Assert.Equal(SHA1Abc, sha.SHA1String("abc", BRALEFEN.SHA.Tipo.Normal))
        Assert.Equal("644592cf078fc24b8a439a9d59d286518b4aadcb", sha.SHA1String("ação", BRALEFEN.SHA.Tipo.Normal))
        Assert.Equal(SHA256Abc, sha.SHA1String("abc", BRALEFEN.SHA.Tipo.Criptografia256))
        Assert.Equal(SHA384Abc, sha.SHA1String("abc", BRALEFEN.SHA.Tipo.Criptografia384))
        Assert.Equal(SHA512Abc, sha.SHA1String("abc", BRALEFEN.SHA.Tipo.Criptografia512))
        Assert.Equal(SHA1Abc.ToUpper, sha.SHA1Checksum(Arquivo, BRALEFEN.SHA.Tipo.Normal))
        Assert.Equal(SHA256Abc.ToUpper, sha.SHA1Checksum(Arquivo, BRALEFEN.SHA.Tipo.Criptografia256))
        Assert.Equal(SHA384Abc.ToUpper, sha.SHA1Checksum(Arquivo, BRALEFEN.SHA.Tipo.Criptografia384))
        Assert.Equal(SHA512Abc.ToUpper, sha.SHA1Checksum(Arquivo, BRALEFEN.SHA.Tipo.Criptografia512))
    End Sub

    <Fact>
    Public Sub MD5()
        Assert.Equal(MD5Abc, New Hash.MD5().GeraString("abc"))
        ' False gives the Base64 form of the same 16-byte MD5 digest.
        Assert.Equal("kAFQmDzST7DWlj99KOF/cg==", New Hash.MD5().GeraString("abc", False))
        Assert.Equal(MD5Abc.ToUpper, New Hash.MD5().Checksum(Arquivo))
        ' The `BRALEFEN.MD5` class must agree with `Hash.MD5` for both the ASCII and the UTF-8
        ' inputs.
        Assert.Equal(MD5Abc, New BRALEFEN.MD5().MD5String("abc"))
        Assert.Equal("ce762a2c8073e0b6ad5d9bc99283af67", New Hash.MD5().GeraString("ação"))
        Assert.Equal("ce762a2c8073e0b6ad5d9bc99283af67", New BRALEFEN.MD5().MD5String("ação"))
        Assert.Equal(MD5Abc.ToUpper, New BRALEFEN.MD5().MD5Checksum(Arquivo))
        ' `GenerateHash` is called on the type and returns Base64 that differs from the MD5 Base64
        ' of "abc" asserted above, so its output is pinned separately.
        Assert.Equal("zhRzz4DGs/2o49/ABq3DFQ==", BRALEFEN.MD5.GenerateHash("abc"))
    End Sub

    <Fact>
    Public Sub RIPEMD160()
        Assert.Equal(RIPEMD160Abc, New Hash.RIPEMD160().GeraString("abc"))
        ' This non-ASCII input checks that RIPEMD-160 also hashes the UTF-8 bytes.
        Assert.Equal("640eb42c214732326f44bd2016c5ecc80f0cc7e1", New Hash.RIPEMD160().GeraString("ação"))
        Assert.Equal(RIPEMD160Abc.ToUpper, New Hash.RIPEMD160().Checksum(Arquivo))
    End Sub

    <Fact>
    Public Sub HMAC()
        Dim sha As New Hash.HMACSHA()
        ' `HMACMD5` and `HMACRIPEMD160` take the message first and the key second.
        Assert.Equal("750c783e6ab0b503eaa86e310a5db738", New Hash.HMACMD5().GeraString(Jefe, "Jefe"))
        Assert.Equal("dda6c0213a485a9e24f4742064a7f033b43c4069", New Hash.HMACRIPEMD160().GeraString(Jefe, "Jefe"))
        ' `HMACSHA` takes the message, then `Tipo`, then the key; `Tipo.Normal` gives the 40-digit
        ' HMAC-SHA1.
        Assert.Equal("effcdf6ae5eb2fa2d27416d5f184df9c259a7c79", sha.GeraString(Jefe, Hash.HMACSHA.Tipo.Normal, "Jefe"))
        Assert.Equal("5bdcc146bf60754e6a042426089575c75a003f089d2739839dec58b964ec3843", sha.GeraString(Jefe, Hash.HMACSHA.Tipo.Criptografia256, "Jefe"))
        Assert.Equal("af45d2e376484031617f78d2b58a6b1b9c7ef464f5a01b47e42ec3736322445e8e2240ca5e69e2c78b3239ecfab21649", sha.GeraString(Jefe, Hash.HMACSHA.Tipo.Criptografia384, "Jefe"))
        Assert.Equal("164b7a7bfcf819e2e395fbe73b56e0a387bd64222e831fd610270cd7ea2505549758bf75c05a994a6d034f65f8f0e6fdcaeab1a34d4a6b4b636e070a38bce737", sha.GeraString(Jefe, Hash.HMACSHA.Tipo.Criptografia512, "Jefe"))
        ' False returns the HMAC as Base64.
        Assert.Equal("DCPcGaDzQfWWWTePRiG7Sw==", New Hash.HMACMD5().GeraString("abc", "Jefe", False))
        ' Non-ASCII characters in both the message and the key check their encoding together.
        Assert.Equal("23a36645cd1ef069023064b5cbcddabe", New Hash.HMACMD5().GeraString("ação", "chave ç"))
        Assert.Equal("af7e5449407f17228f834d00bdbce86d70931770", sha.GeraString("ação", Hash.HMACSHA.Tipo.Normal, "chave ç"))
    End Sub

    ' Checksum dos HMAC usa uma chave aleatória a cada chamada: só o tamanho e os dígitos são fixos.
    <Fact>
    Public Sub ChecksumHMACLeOArquivo()
        Dim sha As New Hash.HMACSHA()
        ' Each byte is two hex digits, so 16-, 20-, 32-, 48- and 64-byte results give 32, 40, 64,
        ' 96 and 128 upper-case digits.
        Assert.Matches("^[0-9A-F]{32}$", New Hash.HMACMD5().Checksum(Arquivo))
        Assert.Matches("^[0-9A-F]{40}$", New Hash.HMACRIPEMD160().Checksum(Arquivo))
        Assert.Matches("^[0-9A-F]{40}$", sha.Checksum(Arquivo, Hash.HMACSHA.Tipo.Normal))
        Assert.Matches("^[0-9A-F]{64}$", sha.Checksum(Arquivo, Hash.HMACSHA.Tipo.Criptografia256))
        Assert.Matches("^[0-9A-F]{96}$", sha.Checksum(Arquivo, Hash.HMACSHA.Tipo.Criptografia384))
        Assert.Matches("^[0-9A-F]{128}$", sha.Checksum(Arquivo, Hash.HMACSHA.Tipo.Criptografia512))
        ' A missing file raises `FileNotFoundException` instead of returning a value.
        Assert.Throws(Of FileNotFoundException)(Function() New Hash.HMACMD5().Checksum(Arquivo & ".nao"))
    End Sub

End Class
