'Summary: Wrapper class to interface with IO.StreamReader
'         Creates an RC2 decryption stream, with an empty IV by default.
<System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class EncryptedFileReaderWrapper

    ''' <summary>
    ''' Open builds one chain from these: the file stream feeds an RC2-decrypting CryptoStream,
    ''' which feeds the text reader. Every read goes through sr, so a read before Open fails on a
    ''' Nothing reference.
    ''' </summary>
    Dim fs As System.IO.FileStream
    Dim cs As System.Security.Cryptography.CryptoStream
    Dim sr As System.IO.StreamReader

    Sub New()
    End Sub

    Public Sub Open(ByVal fileName As String, ByVal password As String, Optional ByVal IV As String = "")
        Dim IVByte As Byte()

        ' An empty IV gives eight zero bytes, the RC2 block size. Otherwise each ASCII character
        ' becomes one byte, so the IV string needs eight characters for the RC2 IV setter to
        ' accept it.
        If IV = String.Empty Then
            IVByte = New Byte() {0, 0, 0, 0, 0, 0, 0, 0}
        Else
            Dim enc As New System.Text.ASCIIEncoding()
            IVByte = enc.GetBytes(IV)
        End If

        Dim r As New System.Security.Cryptography.RC2CryptoServiceProvider()
        r.IV = IVByte
        r.Key = CryptoApi.CryptDeriveKey(password, 128)

        fs = New System.IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
        cs = New System.Security.Cryptography.CryptoStream(fs, r.CreateDecryptor(), System.Security.Cryptography.CryptoStreamMode.Read)
        sr = New System.IO.StreamReader(cs)
    End Sub

    Public Function ReadLine() As String
        Return sr.ReadLine
    End Function

    Public Function ReadToEnd() As String
        Return sr.ReadToEnd
    End Function

    Public Function EOF() As Boolean
        Return sr.Peek = -1
    End Function

    Public Sub Close()
        ' Closes outermost first, and Resume Next lets the later closes still run if an earlier
        ' one fails.
        On Error Resume Next
        If Not sr Is Nothing Then sr.Close()
        If Not cs Is Nothing Then cs.Close()
        If Not fs Is Nothing Then fs.Close()
    End Sub
End Class
