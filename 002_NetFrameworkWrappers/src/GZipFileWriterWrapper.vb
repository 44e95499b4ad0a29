Imports ICSharpCode.SharpZipLib.GZip

'Summary: Wrapper class to interface with ICSharpCode.SharpZipLib.GZip.GZipOutputStream
<System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class GZipFileWriterWrapper

    Dim fs As System.IO.FileStream
    Dim zs As GZipOutputStream
    Dim sw As System.IO.StreamWriter

    Public Sub Open(ByVal fileName As String)
        ' FileMode.Create replaces any existing file, and lines end in CR LF whatever the platform
        ' default.
        fs = New System.IO.FileStream(fileName, IO.FileMode.Create, IO.FileAccess.Write)
        zs = New ICSharpCode.SharpZipLib.GZip.GZipOutputStream(fs)
        sw = New System.IO.StreamWriter(zs)
        sw.NewLine = vbCrLf
    End Sub

    Public Sub WriteLine(ByVal value As String)
        sw.WriteLine(value)
    End Sub

    Public Sub Write(ByVal value As String)
        sw.Write(value)
    End Sub

    Public Sub WriteBytes(ByRef bytes() As Byte)
        ' Flushing first pushes text still held in the writer's buffer, so it lands before these
        ' bytes in the compressed output.
        sw.Flush()
        zs.Write(bytes, 0, bytes.Length)
    End Sub

    Public Sub Close()
        On Error Resume Next
        If Not sw Is Nothing Then sw.Close()
        ' Only a failure from sw.Close, which flushes the remaining text, is kept. zs and fs are
        ' still closed, then GoTo 0 restores normal error handling so the saved exception is
        ' rethrown; failures from the later two closes are dropped.
        Dim closeError As System.Exception = Err.GetException()
        If Not zs Is Nothing Then zs.Close()
        If Not fs Is Nothing Then fs.Close()
        On Error GoTo 0
        If Not closeError Is Nothing Then Throw closeError
    End Sub
End Class
