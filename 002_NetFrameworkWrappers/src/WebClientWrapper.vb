'Summary: Wrapper class to interface with System.Net.WebClient
<System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class WebClientWrapper

    ''' <summary>
    ''' One client serves every call, so the user-agent header set in New goes with each request.
    ''' </summary>
    Dim w As New System.Net.WebClient

    Sub New()
        w.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)")
    End Sub

    Public Function DownloadFileAsString(ByVal url As String) As String
        Dim sr As New System.IO.StreamReader(w.OpenRead(url))
        Try
            DownloadFileAsString = sr.ReadToEnd
        Finally
            ' Closing the reader also closes the response stream from OpenRead, even when reading
            ' throws.
            sr.Close()
        End Try
    End Function

    Public Function DownloadFile(ByVal url As String, ByVal fileName As String)
        w.DownloadFile(url, fileName)
    End Function
End Class
