' Tests for the encrypted file wrapper classes: text written through EncryptedFileWriterWrapper
' with a password is read back through EncryptedFileReaderWrapper and compared. All the methods
' share one output file and the password field. Each one writes the file afresh before opening the
' reader, so no test depends on another. WriteWithPassword2 reads with a different password and
' passes only when decryption fails in the expected way.
Imports NetFrameworkWrappers
Imports System.IO
Imports System.Security.Cryptography

Public Class EncryptedFileTest

    Private fileName As String = Application.UserAppDataPath & "\encfile.bin"

    Private Sub CheckDir()
        If Not Directory.Exists(Application.UserAppDataPath) Then
            Directory.CreateDirectory(Application.UserAppDataPath)
        End If
    End Sub

    ''' <summary>
    ''' Used by every writer and by the readers that are meant to succeed, while WriteWithPassword2
    ''' reads with a different value instead.
    ''' </summary>
    Dim password = "Password"

    ' Test writing a short line using a password.
    Public Function WriteWithPassword1() As Boolean

        CheckDir()

        ' The expected text ends in vbCrLf, so a pass needs the decrypted output to be the written
        ' line followed by exactly that line break.
        Dim data As String = "This is a test" & vbCrLf
        Dim writer As New EncryptedFileWriterWrapper
        writer.Open(fileName, password, False, "")
        writer.WriteLine("This is a test")
        writer.Close()

        Dim reader As New EncryptedFileReaderWrapper
        reader.Open(fileName, password, "")
        Dim results As String = reader.ReadToEnd()

        reader.Close()

        WriteWithPassword1 = (results = data)

    End Function

    ' Error trapping test
    Public Function WriteWithPassword2() As Boolean

        CheckDir()

        Dim data As String = "This is a test" & vbCrLf
        Dim writer As New EncryptedFileWriterWrapper
        writer.Open(fileName, password, False, "")
        writer.WriteLine("This is a test")
        writer.Close()

        Dim reader As New EncryptedFileReaderWrapper
        ' The reader gets a password that differs from the writer's, so decryption is expected to
        ' fail. Only ReadToEnd sits inside the Try, so an exception from Open goes straight to the
        ' caller.
        reader.Open(fileName, "p", "")
        Dim results As Boolean
        ' Passes only when decryption throws a CryptographicException whose message begins with
        ' "Bad Data" (the Windows CryptoAPI's wording) or "Bad PKCS7 padding" (Mono's); text read
        ' back leaves results False. Any other exception reaches the caller.
        Try
            reader.ReadToEnd()
        Catch ex As CryptographicException
            If ex.Message.StartsWith("Bad Data") OrElse ex.Message.StartsWith("Bad PKCS7 padding") Then
                results = True
            End If
        End Try

        reader.Close()

        WriteWithPassword2 = results

    End Function

    Public Function ReadLine1() As Boolean
        Dim results As Boolean = True

        CheckDir()

        Dim linesWritten As Integer = 500
        Dim data As String = "This is a test"
        Dim writer As New EncryptedFileWriterWrapper
        writer.Open(fileName, password, False, "")
        For i As Integer = 1 To linesWritten
            writer.WriteLine(data)
        Next
        writer.Close()

        Dim reader As New EncryptedFileReaderWrapper
        reader.Open(fileName, password, "")
        Dim linesRead As Integer = 0
        Dim line As String
        ' Reads until EOF and stops at the first line that differs from the written text.
        While Not reader.EOF()
            line = reader.ReadLine()
            If line <> data Then
                results = False
                Exit While
            End If
            linesRead += 1
        End While
        reader.Close()

        ' Catches a short or long read: with 500 lines written, any other count fails even when
        ' every line that was read matched.
        If linesRead <> linesWritten Then
            results = False
        End If
        ReadLine1 = results
    End Function

End Class
