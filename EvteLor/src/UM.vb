Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Drawing.Imaging

''' <summary>
''' 通用工具：摘要、加解密、本机编码、目录删除、灰度图。
''' Formats (a server stand-in must use the same):
''' - MD5: 32 lower-case hex digits of the UTF-8 bytes (callers add .ToUpper where they need it).
''' - RSA: a 2048-bit key pair kept in My.Settings.PublicKey / PrivateKey as the XML strings of
'''   RSACryptoServiceProvider.ToXmlString; PKCS#1 v1.5 padding; text is UTF-8, ciphertext Base64.
''' - AES: key = MD5 of the UTF-8 bytes of the key string (AES-128), CBC, PKCS7 padding; the first
'''   16 bytes of the data are the IV, the ciphertext follows.
''' </summary>
Public Module UM

    Public Function MD5(text As String) As String
        Using md As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            Return ToHex(md.ComputeHash(Encoding.UTF8.GetBytes(text)))
        End Using
    End Function

    Private Function ToHex(bytes As Byte()) As String
        Dim sb As New StringBuilder()
        For Each b In bytes
            sb.Append(b.ToString("x2"))
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Makes a new key pair and keeps both halves in the settings.
    ''' </summary>
    Public Sub InitRSAKeysBC()
        Using rsa As New RSACryptoServiceProvider(2048)
            My.Settings.PublicKey = rsa.ToXmlString(False)
            My.Settings.PrivateKey = rsa.ToXmlString(True)
        End Using
        My.Settings.Save()
    End Sub

    Public Function RSAEncrypt(text As String) As String
        Using rsa As New RSACryptoServiceProvider()
            rsa.FromXmlString(My.Settings.PublicKey)
            Return Convert.ToBase64String(rsa.Encrypt(Encoding.UTF8.GetBytes(text), False))
        End Using
    End Function

    ''' <summary>
    ''' Returns "" when the text cannot be decrypted with this machine's key (Book.Key and the
    ''' page signature check treat "" as no key / no match).
    ''' </summary>
    Public Function RSADecrypt(text As String) As String
        Try
            Using rsa As New RSACryptoServiceProvider()
                rsa.FromXmlString(My.Settings.PrivateKey)
                Return Encoding.UTF8.GetString(rsa.Decrypt(Convert.FromBase64String(text), False))
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function AESDecrypt(bytes As Byte(), key As String) As Byte()
        Using aes As Aes = Aes.Create()
            Using md As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
                aes.Key = md.ComputeHash(Encoding.UTF8.GetBytes(key))
            End Using
            aes.Mode = CipherMode.CBC
            aes.Padding = PaddingMode.PKCS7
            aes.IV = bytes.Take(16).ToArray()
            Using dec = aes.CreateDecryptor()
                Return dec.TransformFinalBlock(bytes, 16, bytes.Length - 16)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' A stable code for this machine: MD5 of /etc/machine-id where it exists, else of the machine
    ''' name.
    ''' </summary>
    Public Function GetDiskSerialNumber() As String
        Dim id As String = Environment.MachineName
        If File.Exists("/etc/machine-id") Then
            id = File.ReadAllText("/etc/machine-id").Trim()
        End If
        Return MD5(id).ToUpper()
    End Function

    Public Sub DeleteDirectory(path As String)
        If Directory.Exists(path) Then
            Directory.Delete(path, True)
        End If
    End Sub

    ''' <summary>
    ''' Returns a gray copy of the image; the image itself is left as it is.
    ''' </summary>
    Public Function ChangeToGrayImage(img As Image) As Image
        Dim gray As New Bitmap(img.Width, img.Height)
        Dim matrix As New ColorMatrix(New Single()() {
            New Single() {0.3F, 0.3F, 0.3F, 0, 0},
            New Single() {0.59F, 0.59F, 0.59F, 0, 0},
            New Single() {0.11F, 0.11F, 0.11F, 0, 0},
            New Single() {0, 0, 0, 1, 0},
            New Single() {0, 0, 0, 0, 1}})
        Using attributes As New ImageAttributes(), g As Graphics = Graphics.FromImage(gray)
            attributes.SetColorMatrix(matrix)
            g.DrawImage(img, New Rectangle(0, 0, img.Width, img.Height), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, attributes)
        End Using
        Return gray
    End Function

End Module
