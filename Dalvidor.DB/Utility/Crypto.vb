Imports System.Security.Cryptography

Namespace Utility
''' <summary>
''' Every method builds the same Rijndael cipher with a 256-bit key and a 256-bit block, which is
''' not AES (AES fixes the block at 128 bits), so only matching Rijndael code reads its output;
''' default CBC mode and PKCS7 padding apply.
''' </summary>
Public Class Crypto
    ''' <summary>
    ''' The ASCII bytes of this string become the Key and must number exactly 32 to match KeySize
    ''' 256, or setting Key throws; iv must likewise give 32 bytes for BlockSize 256.
    ''' </summary>
    Private Const chiave As String = "PLACEHOLDER_KEY_32_CHARACTERS___"
    '+ 32 caratteri minimo
    Private Const iv As String = "PLACEHOLDER_IV_32_CHARACTERS____"
    '+ 32 caratteri minimo

    Public Shared Function encode(ByVal s As Byte(), Optional ByVal length As Integer = 0) As Byte()
        If s Is Nothing OrElse s.Length = 0 Then Return New Byte() {}
        ' Zero means the whole array; otherwise only the first length bytes are encrypted, and
        ' padding rounds the output up to a multiple of 32, e.g. 10 bytes give 32 and 32 bytes
        ' give 64.
        If length = 0 Then
            length = s.Length
        End If

        Dim m = New RijndaelManaged With {.KeySize = 256, .BlockSize = 256, .Key = Text.Encoding.ASCII.GetBytes(chiave), .IV = Text.Encoding.ASCII.GetBytes(iv)}

        Dim cryptedData As Byte() = m.CreateEncryptor().TransformFinalBlock(s, 0, length)

        Return cryptedData
    End Function

    ''' <summary>
    ''' Raw-byte counterpart of encode(String), with no Base64; decode(Byte()) reverses it.
    ''' </summary>
    Public Shared Function encodeB(ByVal s As String) As Byte()
        If s Is Nothing OrElse s = "" Then Return New Byte() {}

        Dim m = New RijndaelManaged With {.KeySize = 256, .BlockSize = 256, .Key = Text.Encoding.ASCII.GetBytes(chiave), .IV = Text.Encoding.ASCII.GetBytes(iv)}

        Dim s1 As Byte() = Text.Encoding.UTF8.GetBytes(s)
        Dim cryptedData As Byte() = m.CreateEncryptor().TransformFinalBlock(s1, 0, s1.Length)

        Return cryptedData
    End Function

    Public Shared Function encode(ByVal s As String) As String
        ' Starting from s means any failure returns the input unchanged; e.g. 20 ASCII characters
        ' become 32 bytes and 44 Base64 characters.
        Dim cryptedString As String = s

        Try
            If s Is Nothing OrElse s = "" Then Return ""

            Dim m = New RijndaelManaged With {.KeySize = 256, .BlockSize = 256, .Key = Text.Encoding.ASCII.GetBytes(chiave), .IV = Text.Encoding.ASCII.GetBytes(iv)}

            Dim s1 As Byte() = Text.Encoding.UTF8.GetBytes(s)
            Dim cryptedData As Byte() = m.CreateEncryptor().TransformFinalBlock(s1, 0, s1.Length)

            cryptedString = Convert.ToBase64String(cryptedData)
        Catch ex As Exception
        End Try

        Return cryptedString
    End Function

    Public Shared Function decode(ByVal s As String) As String
        Dim decodedString As String
        Try
            If s Is Nothing OrElse s = "" Then Return String.Empty
            Dim m = New RijndaelManaged With {.KeySize = 256, .BlockSize = 256, .Key = Text.Encoding.ASCII.GetBytes(chiave), .IV = Text.Encoding.ASCII.GetBytes(iv)}
            Dim s1 As Byte() = Convert.FromBase64String(s)
            Dim decodedData As Byte() = m.CreateDecryptor().TransformFinalBlock(s1, 0, s1.Length)
            decodedString = Text.Encoding.UTF8.GetString(decodedData)
        Catch ex As Exception
            ' Bad Base64 and padding errors both end as an empty string.
            decodedString = String.Empty
        End Try

        Return decodedString
    End Function

    ''' <summary>
    ''' Falls back to the input itself, so text that was never encrypted, or fails to decode, passes
    ''' through unchanged.
    ''' </summary>
    Public Shared Function decodeNE(ByVal s As String) As String
        Dim dec = decode(s)
        If String.IsNullOrEmpty(dec) Then dec = s
        Return dec
    End Function

    ''' <summary>
    ''' Unlike the string overload, errors here are not caught and reach the caller.
    ''' </summary>
    Public Shared Function decode(ByVal s As Byte()) As String
        If s Is Nothing OrElse s.Length = 0 Then Return ""
        Dim m = New RijndaelManaged With {.KeySize = 256, .BlockSize = 256, .Key = Text.Encoding.ASCII.GetBytes(chiave), .IV = Text.Encoding.ASCII.GetBytes(iv)}
        Dim decodedData As Byte() = m.CreateDecryptor().TransformFinalBlock(s, 0, s.Length)
        Return Text.Encoding.UTF8.GetString(decodedData)
    End Function
End Class
End Namespace
