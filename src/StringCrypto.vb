' Encrypts and decrypts strings with Triple DES through one shared provider whose key and IV are
' set once in the shared constructor, so every call in the process uses the same settings.
' EncryptString writes text through a CryptoStream into memory and returns it as Base64.
' DecryptString takes Base64, decrypts it through a CryptoStream, and rebuilds the text one byte
' per character. Licencia_Class relies on DecryptString for the licence record and its
' configuration values.
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Public Class StringCrypto

    ''' <summary>
    ''' Each call creates its own encryptor or decryptor from this shared provider.
    ''' </summary>
    Private Shared clientDESCryptoServiceProvider As TripleDESCryptoServiceProvider

    ''' <summary>
    ''' The 16-byte key selects two-key Triple DES, and the 8-byte IV matches its 64-bit block. The
    ''' provider's default CBC mode and PKCS7 padding stay in effect.
    ''' </summary>
    Shared Sub New()
        clientDESCryptoServiceProvider = New TripleDESCryptoServiceProvider()
        ' Placeholder key and IV; replace with the deployment's own values.
        clientDESCryptoServiceProvider.Key = New Byte() {&H1, &H2, &H3, &H4, &H5, &H6, _
        &H7, &H8, &H9, &HA, &HB, &HC, &HD, &HE, &HF, &H10}
        clientDESCryptoServiceProvider.IV = New Byte() {&H11, &H12, &H13, &H14, &H15, &H16, &H17, &H18}
    End Sub

    ' The EncryptString function encrypts the string and
    ' returns the string as a base64 encoded byte array.
    Public Shared Function EncryptString(ByVal AString As String) As String
        ' Empty input comes back unchanged, matching DecryptString's own empty check, so an empty
        ' value round-trips as empty.
        If AString = String.Empty Then Return AString
        Dim Value() As Byte
        Dim EncryptionStream As ICryptoTransform = clientDESCryptoServiceProvider.CreateEncryptor()
        Dim DESStream As MemoryStream
        Dim s As CryptoStream
        Dim w As StreamWriter
        Try
            DESStream = New MemoryStream()
            Try
                s = New CryptoStream(DESStream, EncryptionStream, CryptoStreamMode.Write)
                Try
                    w = New StreamWriter(CType(s, Stream))
                    w.Write(AString)
                    ' Flush moves the writer's buffered text into the CryptoStream;
                    ' FlushFinalBlock then pads and emits the last block before the ciphertext is
                    ' read back from memory.
                    w.Flush()
                    s.FlushFinalBlock()
                    DESStream.Position = 0
                    ReDim Value(CType(DESStream.Length, Integer))
                    DESStream.Read(Value, 0, CType(DESStream.Length, Integer))
                    EncryptString = Convert.ToBase64String(Value)
                Finally
                    w.Close()
                End Try
            Finally
                s.Close()
            End Try
        Finally
            DESStream.Close()
        End Try
    End Function

    ' The DecryptString function decrypts a base64 encoded string
    ' produced by EncryptString.
    Public Shared Function DecryptString(ByVal AString As String) As String
        ' Empty input is returned as is; any other input must be valid Base64, or FromBase64String
        ' throws.
        If AString = String.Empty Then Return AString
        Dim DString As String
        Dim value As Byte() = Convert.FromBase64String(AString)
        Dim DESStream As MemoryStream
        Dim s As CryptoStream
        Try
            DESStream = New MemoryStream()
            Try
                Dim DecrytionStream As ICryptoTransform = clientDESCryptoServiceProvider.CreateDecryptor()
                s = New CryptoStream(DESStream, DecrytionStream, CryptoStreamMode.Write)
                s.Write(value, 0, value.Length - 1)
                s.FlushFinalBlock()
                DESStream.Position = 0
                Dim BufferLength As Integer = CType(DESStream.Length, Integer)
                ' The byte array is reused, resized to exactly the decrypted length before the
                ' plaintext is copied into it.
                ReDim value(BufferLength - 1)
                DESStream.Read(value, 0, BufferLength)
                Dim I As Integer
                ' Each byte becomes one character through Chr. DString starts as Nothing, which
                ' string concatenation treats as empty.
                For I = 0 To BufferLength - 1
                    DString = DString & Chr(value(I))
                Next I
            Finally
                s.Close()
            End Try
        Finally
            DESStream.Close()
        End Try
        Return DString
    End Function
End Class
