Imports System.Security.Cryptography
Imports System.Text
Imports Xunit
Imports EvteLor

''' <summary>
''' UM's formats: MD5 as lower-case hex, RSA with the key pair kept in the settings, AES-128-CBC
''' with the key's MD5 as key and the IV in front of the data.
''' </summary>
Public Class UMTests

    <Fact>
    Public Sub MD5_IsLowerHexOfUtf8()
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", UM.MD5("abc"))
    End Sub

    <Fact>
    Public Sub RSA_RoundTripsWithTheStoredKeys()
        UM.InitRSAKeysBC()
        Dim secret = "签名 0123456789abcdef"
        Dim encrypted = UM.RSAEncrypt(secret)
        Assert.NotEqual(secret, encrypted)
        Assert.Equal(secret, UM.RSADecrypt(encrypted))
    End Sub

    <Fact>
    Public Sub AESDecrypt_ReadsWhatAesWrote()
        Dim plain = Encoding.UTF8.GetBytes("<html>第一页</html>")
        Dim data As Byte()
        Using aes As Aes = Aes.Create(), md As MD5 = MD5.Create()
            aes.Key = md.ComputeHash(Encoding.UTF8.GetBytes("book-key"))
            aes.GenerateIV()
            Using enc = aes.CreateEncryptor()
                data = aes.IV.Concat(enc.TransformFinalBlock(plain, 0, plain.Length)).ToArray()
            End Using
        End Using
        Assert.Equal(plain, UM.AESDecrypt(data, "book-key"))
    End Sub

End Class
