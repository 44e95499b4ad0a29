Imports System.IO
Imports NetFrameworkWrappers

''' <summary>
''' Checks the program's job and the wrapper branches that Form1's tests leave out. Runs from
''' the folder that holds WrapperTest.exe and prints one result line per test, then the counts.
''' </summary>
Module WrapperTestTests

    Dim passed As Integer = 0
    Dim failed As Integer = 0

    Function Main() As Integer
        ShowResults("Form1.Test", AddressOf Form1Test)
        ShowResults("GZipWrappers.Bytes", AddressOf GZipBytes)
        ShowResults("FileZipWrapper.UnzipFile", AddressOf UnzipFile)
        ShowResults("EncryptedWrappers.IVAndAppend", AddressOf EncryptedWithIVAndAppend)
        Console.WriteLine(passed & " passed, " & failed & " failed")
        Return IIf(failed = 0, 0, 1)
    End Function

    ' A test that throws counts as failed, so the rest still run.
    Sub ShowResults(ByVal testName As String, ByVal test As Func(Of Boolean))
        Dim result As Boolean = False
        Try
            result = test()
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try
        Console.WriteLine(testName & " : " & IIf(result, "Passed", "Failed"))
        If result Then passed += 1 Else failed += 1
    End Sub

    ' Clicks Test on Form1 as a user would; every one of the 15 lines must say Passed.
    Function Form1Test() As Boolean
        Dim f As New WrapperTest.Form1
        f.Show()
        CType(f.Controls("Button1"), Button).PerformClick()
        Dim lines As String() = f.Controls("RichTextBox1").Text.Split(New Char() {vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        f.Close()
        Console.Write(String.Join(vbLf, lines) & vbLf)
        Return lines.Length = 15 AndAlso Array.TrueForAll(lines, Function(line) line.EndsWith("Passed"))
    End Function

    Function GZipBytes() As Boolean
        Dim data As Byte() = New Byte() {0, 1, 13, 10, 128, 254, 255}
        Dim writer As New GZipFileWriterWrapper
        writer.Open("bytes.gzip")
        writer.WriteBytes(data)
        writer.Close()

        Dim reader As New GZipFileReaderWrapper
        reader.Open("bytes.gzip")
        Dim results(data.Length) As Byte
        Dim len As Integer = reader.Read(results, results.Length)
        reader.Close()

        ' One byte more is asked for than was written, so extra bytes fail too.
        Return len = data.Length AndAlso data.SequenceEqual(results.Take(len))
    End Function

    ' With no destination the entry lands under its own name in the working folder, and an entry
    ' that climbs out of it is refused before anything is written.
    Function UnzipFile() As Boolean
        Dim zipper As New FileZipWrapper
        File.WriteAllText("unzipme.txt", "Unzipped under its own name")
        zipper.ZipFile("unzipme.txt", "unzipme.zip")
        File.Delete("unzipme.txt")
        zipper.UnzipFile("unzipme.zip")
        If File.ReadAllText("unzipme.txt") <> "Unzipped under its own name" Then
            Return False
        End If

        File.Delete("../climb.txt")
        Dim output As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(File.Create("climb.zip"))
        output.PutNextEntry(New ICSharpCode.SharpZipLib.Zip.ZipEntry("../climb.txt"))
        output.Write(New Byte() {65}, 0, 1)
        output.Close()
        Try
            zipper.UnzipFile("climb.zip")
        Catch ex As IOException
            Return Not File.Exists("../climb.txt")
        End Try
        Return False
    End Function

    ' Reads back under the same IV; under the default IV the first line no longer matches. A line
    ' appended later reads back after the first two.
    Function EncryptedWithIVAndAppend() As Boolean
        Dim writer As New EncryptedFileWriterWrapper
        writer.Open("iv.bin", "Password", False, "12345678")
        writer.WriteLine("First line")
        writer.Write("Second line")
        writer.Close()

        Dim reader As New EncryptedFileReaderWrapper
        reader.Open("iv.bin", "Password", "12345678")
        Dim results As Boolean = reader.ReadLine() = "First line" AndAlso reader.ReadToEnd() = "Second line"
        reader.Close()

        reader = New EncryptedFileReaderWrapper
        reader.Open("iv.bin", "Password")
        results = results AndAlso reader.ReadLine() <> "First line"
        reader.Close()

        writer = New EncryptedFileWriterWrapper
        writer.Open("iv.bin", "Password", True, "12345678")
        writer.WriteLine("Third line")
        writer.Close()
        reader = New EncryptedFileReaderWrapper
        reader.Open("iv.bin", "Password", "12345678")
        results = results AndAlso reader.ReadToEnd() = "First line" & vbCrLf & "Second lineThird line" & vbCrLf
        reader.Close()
        Return results
    End Function

End Module
