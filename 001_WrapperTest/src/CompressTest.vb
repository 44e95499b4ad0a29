' Round-trip tests for the zip and gzip wrapper classes, each returning True on a pass. The gzip
' tests write text through GZipFileWriterWrapper to one shared file and read it back through
' GZipFileReaderWrapper, comparing it with what was written. Zip1 compresses a file, expands it
' again and compares the two texts, while Zip2 only checks the size of a folder archive. Each gzip
' test rewrites its file before reading it, so the methods can run in any order.
Imports System.IO
Imports NetFrameworkWrappers

Public Class CompressTest

    ''' <summary>
    ''' All three paths sit in the per-user application data folder, which CheckDir creates when it
    ''' is missing.
    ''' </summary>
    Private gzipFileName As String = Application.UserAppDataPath & "\file.gzip"
    Private zipFileName As String = Application.UserAppDataPath & "\file.zip"
    Private unzipFileName As String = Application.UserAppDataPath & "\unzip.txt"

    Private Sub CheckDir()
        If Not Directory.Exists(Application.UserAppDataPath) Then
            Directory.CreateDirectory(Application.UserAppDataPath)
        End If
    End Sub

    Public Function Write1() As Boolean

        ' Makes sure the folder exists before the writer opens a file inside it.
        CheckDir()

        ' The expected text ends in vbCrLf, so the test passes only if the line written by
        ' WriteLine reads back with that line break and nothing more.
        Dim data As String = "This is a test" & vbCrLf
        Dim writer As New GZipFileWriterWrapper
        writer.Open(gzipFileName)
        writer.WriteLine("This is a test")
        writer.Close()

        Dim reader As New GZipFileReaderWrapper
        reader.Open(gzipFileName)
        Dim results As String = reader.ReadToEnd()

        reader.Close()

        Write1 = (results = data)

    End Function

    Public Function ReadLine1() As Boolean
        Dim results As Boolean = True

        CheckDir()

        Dim linesWritten As Integer = 500
        Dim data As String = "This is a test"
        Dim writer As New GZipFileWriterWrapper
        writer.Open(gzipFileName)
        ' Writes 500 identical lines, and the read loop must see exactly 500 of them, each
        ' unchanged.
        For i As Integer = 1 To linesWritten
            writer.WriteLine(data)
        Next
        writer.Close()

        Dim reader As New GZipFileReaderWrapper
        reader.Open(gzipFileName)
        Dim linesRead As Integer = 0
        Dim line As String
        While Not reader.EOF()
            line = reader.ReadLine()
            If line <> data Then
                results = False
                Exit While
            End If
            linesRead += 1
        End While
        reader.Close()

        If linesRead <> linesWritten Then
            results = False
        End If
        ReadLine1 = results
    End Function

    Public Function Zip1() As Boolean

        Dim zipper As New FileZipWrapper

        ' The relative source path resolves against the current working directory, not against the
        ' app-data folder.
        zipper.ZipFile("..\tozip.txt", zipFileName)
        zipper.UnzipFile(zipFileName, unzipFileName)

        Dim originalFile As New StreamReader("..\tozip.txt")
        Dim unzippedFile As New StreamReader(unzipFileName)

        ' Both files are read in full before either reader is closed, and a pass needs the
        ' unzipped text to equal the source exactly.
        Zip1 = (originalFile.ReadToEnd() = unzippedFile.ReadToEnd())

        originalFile.Close()
        unzippedFile.Close()

    End Function

    Public Function Zip2() As Boolean

        Dim zipper As New FileZipWrapper

        zipper.ZipFolder(Path.GetFullPath("..\ZipTest\ToZip"), Path.GetFullPath("..\ZipTest\ToZip.zip"))

        Dim originalFile As New FileInfo(Path.GetFullPath("..\ZipTest\ToZip.zip"))

        ' Only the archive's byte length is checked, against a fixed expected count, and its
        ' contents are not compared.
        Zip2 = (originalFile.Length() = 55864)

    End Function

End Class
