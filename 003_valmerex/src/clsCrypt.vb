Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts the passwords kept in tblDefineSite (pw, windows_password) and decrypts them for use.
''' The cipher text is written as hex, so it stores as plain text.
''' </summary>
Public Class clsCrypt

    ''' <summary>
    ''' Together with SALT, this phrase is the only input to the key and IV built in CreateCipher,
    ''' so changing either leaves every stored password unreadable.
    ''' </summary>
    Private Const PASS_PHRASE As String = "valmerex site map passwords"
    Private Shared ReadOnly SALT As Byte() = Encoding.ASCII.GetBytes("valmerex")
    Private m_strText As String

    Public Sub New(ByVal text As String)
        m_strText = text
    End Sub

    Public Function Encrypt() As String
        ' Nothing or an empty string gives an empty result, so a cleared password stays empty in
        ' the table.
        If m_strText Is Nothing OrElse m_strText = "" Then Return ""
        Using aes As Aes = CreateCipher(), enc As ICryptoTransform = aes.CreateEncryptor()
            Dim plain As Byte() = Encoding.UTF8.GetBytes(m_strText)
            ' Each cipher byte becomes two hex digits: a 5-byte password pads to one 16-byte block
            ' and gives 32 characters.
            Return BitConverter.ToString(enc.TransformFinalBlock(plain, 0, plain.Length)).Replace("-", "")
        End Using
    End Function

    Public Function Decrypt() As String
        If m_strText Is Nothing OrElse m_strText = "" Then Return ""
        ' Two hex digits make one byte, so 32 characters give 16 bytes; text that isn't hex makes
        ' Convert.ToByte throw.
        Dim cipher(m_strText.Length \ 2 - 1) As Byte
        For i As Integer = 0 To cipher.Length - 1
            cipher(i) = Convert.ToByte(m_strText.Substring(i * 2, 2), 16)
        Next
        Using aes As Aes = CreateCipher(), dec As ICryptoTransform = aes.CreateDecryptor()
            Return Encoding.UTF8.GetString(dec.TransformFinalBlock(cipher, 0, cipher.Length))
        End Using
    End Function

    Private Shared Function CreateCipher() As Aes
        Dim key As New Rfc2898DeriveBytes(PASS_PHRASE, SALT, 1000)
        Dim aes As Aes = Aes.Create()
        ' The key and IV are the first 32 and the next 16 bytes of one derivation, so these two
        ' calls must keep this order.
        aes.Key = key.GetBytes(32)
        aes.IV = key.GetBytes(16)
        Return aes
    End Function

End Class
