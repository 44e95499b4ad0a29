''' <summary>
''' Builds zip archives with SharpZipLib from a folder tree or from one file, and extracts the first
''' entry of an archive to one file. ZipFolder walks the tree through ZipCurrent, which passes each
''' file to AddFileToArchive; that method and ZipFile both copy data through WriteFileData.
''' UnzipFile writes to the given path, or to the entry's name resolved under the current directory
''' by ResolveEntryPath. Streams are closed in Finally blocks, each close in its own Try, so one
''' failure does not skip the rest.
''' </summary>
<System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class FileZipWrapper

    Public Sub ZipFolder(ByVal source As String, ByVal dest As String)
        Dim currentAppDirectory As String = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase
        Dim zippedFileStream As ICSharpCode.SharpZipLib.Zip.ZipOutputStream

        Dim _AppDirectory As String = System.IO.Path.GetDirectoryName(source)
        ' ApplicationBase points at the source's parent directory while zipping and is put back in
        ' Finally, even if zipping throws.
        System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase = _AppDirectory

        Try
            zippedFileStream = New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(System.IO.File.Create(dest))
            ZipCurrent(zippedFileStream, source)
        Finally
            Try
                System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase = currentAppDirectory
            Catch
            End Try
            Try
                zippedFileStream.Close()
            Catch
            End Try
        End Try


    End Sub

    Protected Sub ZipCurrent(ByVal output As ICSharpCode.SharpZipLib.Zip.ZipOutputStream, ByVal folder As String)
        Dim oCurrentDirectory As New System.IO.DirectoryInfo(folder)
        ' Files go in before subfolders are recursed into. Entries carry only the file name, so
        ' same-named files in different folders become entries with the same name.
        For Each oFileInfo As System.IO.FileInfo In oCurrentDirectory.GetFiles()
            AddFileToArchive(output, oFileInfo)
        Next
        For Each oDirInfo As System.IO.DirectoryInfo In oCurrentDirectory.GetDirectories()
            ZipCurrent(output, oDirInfo.FullName)
        Next
    End Sub

    Protected Sub AddFileToArchive(ByVal output As ICSharpCode.SharpZipLib.Zip.ZipOutputStream, ByVal fi As System.IO.FileInfo)
        Dim ze As ICSharpCode.SharpZipLib.Zip.ZipEntry = New ICSharpCode.SharpZipLib.Zip.ZipEntry(fi.Name)
        ze.ExternalFileAttributes = CType(fi.Attributes, Integer)
        ze.Size = fi.Length
        Dim fileStream As System.IO.FileStream = System.IO.File.OpenRead(fi.FullName)
        Try
            WriteFileData(output, fileStream, ze)
        Finally
            Try
                fileStream.Close()
            Catch
            End Try
        End Try
    End Sub

    Protected Sub WriteFileData(ByVal output As ICSharpCode.SharpZipLib.Zip.ZipOutputStream, ByVal input As System.IO.FileStream, ByVal entry As ICSharpCode.SharpZipLib.Zip.ZipEntry)
        ' PutNextEntry must come first so the writes belong to this entry. The loop copies
        ' 8192-byte chunks until Read returns 0, and the input is left for the caller to close.
        output.PutNextEntry(entry)
        Dim buffer(8191) As Byte
        Dim len As Integer
        Do
            len = input.Read(buffer, 0, buffer.Length)
            If len > 0 Then output.Write(buffer, 0, len)
        Loop While len <> 0
    End Sub

    Public Sub ZipFile(ByVal source As String, ByVal dest As String)

        Dim entry As ICSharpCode.SharpZipLib.Zip.ZipEntry = New ICSharpCode.SharpZipLib.Zip.ZipEntry(System.IO.Path.GetFileName(source))
        Dim fi As System.IO.FileInfo = New System.IO.FileInfo(source)
        entry.ExternalFileAttributes = CType(fi.Attributes, Integer)
        entry.Size = fi.Length
        ' The source is opened before the Try, so if creating dest fails, Finally still closes it;
        ' Close on the unset zip stream fails inside its own Catch.
        Dim fileStream As System.IO.FileStream = System.IO.File.OpenRead(source)

        Dim zippedFileStream As ICSharpCode.SharpZipLib.Zip.ZipOutputStream
        Try
            zippedFileStream = New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(System.IO.File.Create(dest))
            WriteFileData(zippedFileStream, fileStream, entry)
        Finally
            Try
                zippedFileStream.Close()
            Catch
            End Try
            Try
                fileStream.Close()
            Catch
            End Try
        End Try
    End Sub

    Public Sub UnzipFile(ByVal source As String, Optional ByVal dest As String = "")
        Dim zis As ICSharpCode.SharpZipLib.Zip.ZipInputStream
        Dim fileStream As System.IO.FileStream
        Try
            zis = New ICSharpCode.SharpZipLib.Zip.ZipInputStream(System.IO.File.OpenRead(source))
            ' Only the first entry is extracted.
            Dim entry As ICSharpCode.SharpZipLib.Zip.ZipEntry = zis.GetNextEntry
            Dim len As Integer
            Dim file As String
            If dest = "" Then
                file = ResolveEntryPath(entry.Name)
            Else
                file = dest
            End If
            fileStream = System.IO.File.Create(file)
            Dim buffer(8191) As Byte
            Do
                len = zis.Read(buffer, 0, buffer.Length)
                If len > 0 Then fileStream.Write(buffer, 0, len)
            Loop While len <> 0
        Finally
            Try
                zis.Close()
            Catch
            End Try
            Try
                fileStream.Close()
            Catch
            End Try
        End Try

    End Sub

    Private Function ResolveEntryPath(ByVal entryName As String) As String
        Dim baseDir As String = System.IO.Path.GetFullPath(".")
        ' A trailing separator keeps a sibling such as C:\workold from passing as inside C:\work\.
        If Not baseDir.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
            baseDir = baseDir & System.IO.Path.DirectorySeparatorChar
        End If
        Dim fullPath As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(baseDir, entryName))
        ' GetFullPath has already collapsed .. segments. With base C:\work\, sub\a.txt gives
        ' C:\work\sub\a.txt and passes, while ..\a.txt gives C:\a.txt and throws. A rooted name
        ' replaces the base in Combine and fails the prefix test, and a name resolving to the base
        ' itself fails the length test.
        If fullPath.Length <= baseDir.Length OrElse String.Compare(fullPath, 0, baseDir, 0, baseDir.Length, True) <> 0 Then
            Throw New System.IO.IOException("Zip entry name is outside the destination folder: " & entryName)
        End If
        Return fullPath
    End Function


End Class
