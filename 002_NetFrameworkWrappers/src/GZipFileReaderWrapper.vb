Imports ICSharpCode.SharpZipLib.GZip

'Summary: Wrapper class to interface with ICSharpCode.SharpZipLib.GZip.GZipInputStream
<System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class GZipFileReaderWrapper

    ''' <summary>
    ''' Open chains these three: the file feeds the gzip decompressor, which feeds the text reader.
    ''' </summary>
    Dim fs As System.IO.FileStream
    Dim zs As GZipInputStream
    Dim sr As System.IO.StreamReader

    Sub New()
    End Sub

    Public Sub Open(ByVal fileName As String)
        fs = New System.IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
        zs = New ICSharpCode.SharpZipLib.GZip.GZipInputStream(fs)
        sr = New System.IO.StreamReader(zs)
    End Sub

    Public Function ReadLine() As String
        Return sr.ReadLine
    End Function

    Public Function ReadToEnd() As String
        Return sr.ReadToEnd
    End Function

    ''' <summary>
    ''' Reads up to len decompressed bytes straight from the gzip stream into bytes from index 0 and
    ''' returns the count, or 0 at end. Data already buffered by sr through ReadLine, ReadToEnd or
    ''' EOF is not seen here, so byte reads and text reads should not be mixed on one file.
    ''' </summary>
    Public Function Read(ByRef bytes() As Byte, ByVal len As Integer) As Integer
        Return zs.Read(bytes, 0, len)
    End Function

    ''' <summary>
    ''' Peek returns -1 once no decompressed text remains.
    ''' </summary>
    Public Function EOF() As Boolean
        Return sr.Peek = -1
    End Function

    Public Sub Close()
        On Error Resume Next
        If Not sr Is Nothing Then sr.Close()
        If Not zs Is Nothing Then zs.Close()
        If Not fs Is Nothing Then fs.Close()
    End Sub
End Class
