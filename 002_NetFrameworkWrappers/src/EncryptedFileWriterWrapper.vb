'Summary: Wrapper class to interface with IO.StreamWriter
'         Creates an RC2 encryption stream, with an empty IV by default.
<System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class EncryptedFileWriterWrapper

    Dim fs As System.IO.FileStream
    Dim cs As System.Security.Cryptography.CryptoStream
    Dim sw As System.IO.StreamWriter

    Public Sub Open(ByVal fileName As String, ByVal password As String, ByVal append As Boolean, Optional ByVal IV As String = "")
        Dim IVByte As Byte()

        If IV = String.Empty Then
            IVByte = New Byte() {0, 0, 0, 0, 0, 0, 0, 0}
        Else
            Dim enc As New System.Text.ASCIIEncoding()
            IVByte = enc.GetBytes(IV)

        End If

        Dim r As New System.Security.Cryptography.RC2CryptoServiceProvider()
        r.IV = IVByte
        r.Key = CryptoApi.CryptDeriveKey(password, 128)

        ' A second padded ciphertext after the first can't be read back, so on append the file's
        ' text is decrypted here and written again ahead of the new text.
        Dim existing As String = ""
        If append AndAlso System.IO.File.Exists(fileName) AndAlso New System.IO.FileInfo(fileName).Length > 0 Then
            Dim reader As New EncryptedFileReaderWrapper()
            Try
                reader.Open(fileName, password, IV)
                existing = reader.ReadToEnd()
            Finally
                reader.Close()
            End Try
        End If

        fs = New System.IO.FileStream(fileName, IO.FileMode.Create, IO.FileAccess.Write)
        cs = New System.Security.Cryptography.CryptoStream(fs, r.CreateEncryptor(), System.Security.Cryptography.CryptoStreamMode.Write)
        sw = New System.IO.StreamWriter(cs)
        sw.NewLine = vbCrLf
        sw.Write(existing)
    End Sub

    Public Sub WriteLine(ByVal value As String)
        sw.WriteLine(value)
    End Sub

    Public Sub Write(ByVal value As String)
        sw.Write(value)
    End Sub

    Public Sub Close()
        On Error Resume Next
        If Not sw Is Nothing Then sw.Close()
        Dim closeError As System.Exception = Err.GetException()
        If Not cs Is Nothing Then cs.Close()
        If Not fs Is Nothing Then fs.Close()
        On Error GoTo 0
        If Not closeError Is Nothing Then Throw closeError
    End Sub
End Class
