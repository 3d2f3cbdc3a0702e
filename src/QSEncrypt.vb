Option Explicit On 

Imports System.Security.Cryptography
Imports System.Text


''' <summary>
''' Each Encrypt and Decrypt call reassigns the key field from the first eight characters of the key
''' string passed in. IV is fixed for the instance, so the same key string and plain text always
''' produce the same cipher text.
''' </summary>
Public Class QSEncrypt
    ' Declare Variables
    Dim key As Byte() = {}
    ''' <summary>
    ''' This is eight bytes, matching the DES block size, and both the encryptor and the decryptor
    ''' use it.
    ''' </summary>
    Dim IV As Byte() = {18, 52, 86, 120, 144, 171, 205, 239}

    '* Decrypt Query String
    '* sEncryptionKey is the KEY, which Decrypts Query String
    '* stringToDecrypt is the Query String to be Decrypt
    Public Function Decrypt(ByVal stringToDecrypt As String, ByVal sEncryptionKey As String) As String
        ' A Nothing input returns an empty string instead of throwing.
        If stringToDecrypt Is Nothing Then Return String.Empty
        Dim inputByteArray(stringToDecrypt.Length) As Byte
        Try
            ' Left takes at most eight characters. A key string that is shorter, or that holds
            ' multi-byte UTF-8 characters, gives a byte count other than eight, and the DES
            ' provider then rejects the key.
            key = System.Text.Encoding.UTF8.GetBytes(Left(sEncryptionKey, 8))
            Dim des As New DESCryptoServiceProvider()
            ' Spaces are turned back into plus signs because a Base64 '+' in a query string is
            ' read as a space after URL decoding. For example, "ab c" is restored to "ab+c" before
            ' decoding.
            inputByteArray = Convert.FromBase64String(stringToDecrypt.Replace(" ", "+"))
            Dim ms As New System.IO.MemoryStream()
            ' The decryptor wraps the memory stream in write mode. Cipher bytes are written in,
            ' and the plain bytes build up in ms.
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(key, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' FlushFinalBlock processes the last block and strips the padding. A wrong key or
            ' damaged input usually surfaces here as a CryptographicException.
            cs.FlushFinalBlock()
            Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
            ' The decrypted text goes through direction 0, so percent escapes inside the plain
            ' text become their symbols.
            Return HTMLQueryStringCleaner(encoding.GetString(ms.ToArray()), 0)
        Catch e As Exception
            Throw
        End Try
    End Function

    ' Replacing the html code which are replaced by the charactors
    '* qstring is the cencrypted query string
    '* Direction = 0, Replace the Query String where Symbols replaced by HTML Code
    '* Direction = 1, Replace the Query String where HTML Code replaced by the symbols
    Public Function HTMLQueryStringCleaner(ByRef qstring As String, ByRef direction As Integer) As String
        ' Direction 0 turns percent escapes into symbols, direction 1 does the reverse, and any
        ' other value returns Nothing. The ByRef parameters are never assigned, so the caller's
        ' variables stay unchanged.
        Dim ReturnString As String = qstring
        If direction.Equals(0) Then
            ReturnString = ReturnString.Replace("%24", "$")
            ReturnString = ReturnString.Replace("%26", "&")
            ReturnString = ReturnString.Replace("%2B", "+")
            ReturnString = ReturnString.Replace("%2C", ",")
            ReturnString = ReturnString.Replace("%2F", "/")
            ReturnString = ReturnString.Replace("%3A", ":")
            ReturnString = ReturnString.Replace("%3B", ";")
            ReturnString = ReturnString.Replace("%3D", "=")
            ReturnString = ReturnString.Replace("%3F", "?")
            ReturnString = ReturnString.Replace("%40", "@")
            ReturnString = ReturnString.Replace("%20", " ")
            ReturnString = ReturnString.Replace("%22", """")
            ReturnString = ReturnString.Replace("%3C", "<")
            ReturnString = ReturnString.Replace("%3E", ">")
            ReturnString = ReturnString.Replace("%23", "#")
            ReturnString = ReturnString.Replace("%7B", "{")
            ReturnString = ReturnString.Replace("%7D", "}")
            ReturnString = ReturnString.Replace("%7C", "|")
            ReturnString = ReturnString.Replace("%5C", "\")
            ReturnString = ReturnString.Replace("%5E", "^")
            ReturnString = ReturnString.Replace("%7E", "~")
            ReturnString = ReturnString.Replace("%5B", "[")
            ReturnString = ReturnString.Replace("%5D", "]")
            ReturnString = ReturnString.Replace("%60", "`")

            ' These are lower-case hex variants. Escapes whose codes are only digits, such as %24
            ' or %40, have no lower-case form.
            ReturnString = ReturnString.Replace("%2b", "+")
            ReturnString = ReturnString.Replace("%2c", ",")
            ReturnString = ReturnString.Replace("%2f", "/")
            ReturnString = ReturnString.Replace("%3a", ":")
            ReturnString = ReturnString.Replace("%3b", ";")
            ReturnString = ReturnString.Replace("%3d", "=")
            ReturnString = ReturnString.Replace("%3f", "?")
            ReturnString = ReturnString.Replace("%3c", "<")
            ReturnString = ReturnString.Replace("%3e", ">")
            ReturnString = ReturnString.Replace("%7b", "{")
            ReturnString = ReturnString.Replace("%7d", "}")
            ReturnString = ReturnString.Replace("%7c", "|")
            ReturnString = ReturnString.Replace("%5c", "\")
            ReturnString = ReturnString.Replace("%5e", "^")
            ReturnString = ReturnString.Replace("%7e", "~")
            ReturnString = ReturnString.Replace("%5b", "[")
            ReturnString = ReturnString.Replace("%5d", "]")
            ' %25 is replaced last so that an encoded literal stays literal. For example, "%2524"
            ' becomes "%24" and not "$".
            ReturnString = ReturnString.Replace("%25", "%")
            Return ReturnString
        ElseIf direction.Equals(1) Then
            ' The percent sign is escaped first so that escapes added by later lines are not
            ' escaped again. For example, "a$" becomes "a%24" and not "a%2524".
            ReturnString = ReturnString.Replace("%", "%25")
            ReturnString = ReturnString.Replace("$", "%24")
            ReturnString = ReturnString.Replace("&", "%26")
            ReturnString = ReturnString.Replace("+", "%2B")
            ReturnString = ReturnString.Replace(",", "%2C")
            ReturnString = ReturnString.Replace("/", "%2F")
            ReturnString = ReturnString.Replace(":", "%3A")
            ReturnString = ReturnString.Replace(";", "%3B")
            ReturnString = ReturnString.Replace("=", "%3D")
            ReturnString = ReturnString.Replace("?", "%3F")
            ReturnString = ReturnString.Replace("@", "%40")
            ReturnString = ReturnString.Replace(" ", "%20")
            ReturnString = ReturnString.Replace("""", "%22")
            ReturnString = ReturnString.Replace("<", "%3C")
            ReturnString = ReturnString.Replace(">", "%3E")
            ReturnString = ReturnString.Replace("#", "%23")
            ReturnString = ReturnString.Replace("{", "%7B")
            ReturnString = ReturnString.Replace("}", "%7D")
            ReturnString = ReturnString.Replace("|", "%7C")
            ReturnString = ReturnString.Replace("\", "%5C")
            ReturnString = ReturnString.Replace("^", "%5E")
            ReturnString = ReturnString.Replace("~", "%7E")
            ReturnString = ReturnString.Replace("[", "%5B")
            ReturnString = ReturnString.Replace("]", "%5D")
            ReturnString = ReturnString.Replace("`", "%60")
            Return ReturnString
        Else
            Return Nothing
        End If
    End Function

    '* Encrypt the Query String
    '* sEncryptionKey is the Key used for the Encryption
    '* stringToEncrypt is the Query String to be ecrypted
    Public Function Encrypt(ByVal stringToEncrypt As String, ByVal SEncryptionKey As String) As String
        Try
            ' The key is derived the same way as in Decrypt, so both sides must pass the same
            ' leading eight characters.
            key = System.Text.Encoding.UTF8.GetBytes(Left(SEncryptionKey, 8))
            Dim des As New DESCryptoServiceProvider
            Dim inputByteArray() As Byte
            ' Unlike Decrypt, a Nothing input is not guarded here, and GetBytes throws an
            ' ArgumentNullException.
            inputByteArray = Encoding.UTF8.GetBytes(stringToEncrypt)
            Dim ms As New System.IO.MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateEncryptor(key, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            ' Base64 output can contain '+', '/' and '=', and nothing here escapes them. Decrypt's
            ' space-to-plus step is what recovers a '+' that a query string turned into a space.
            Return Convert.ToBase64String(ms.ToArray())
        Catch e As Exception
            Throw
        End Try
    End Function
End Class
