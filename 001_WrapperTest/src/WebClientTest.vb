Imports System.IO
Imports NetFrameworkWrappers

Public Class WebClientTest

    ''' <summary>
    ''' ExecutablePath ends with the exe name, so the first ".." drops it. For example,
    ''' C:\app\bin\Test.exe\..\..\TestPage1.htm becomes C:\app\TestPage1.htm.
    ''' </summary>
    Private referenceFile As String = Path.GetFullPath(Application.ExecutablePath & "\..\..\TestPage1.htm")
    ''' <summary>
    ''' Each test passes this local path to the wrapper as its source, so the constructor's copy
    ''' must exist here before either test runs.
    ''' </summary>
    Private downloadFileName As String = "c:\inetpub\wwwroot\testpage1.htm"

    Public Sub New()

        ' File.Copy with overwrite replaces any older copy left by an earlier run.
        File.Copy(referenceFile, downloadFileName, True)

    End Sub

    ''' <summary>
    ''' Returns True only when the wrapper's text equals the reference file's full text exactly,
    ''' character for character.
    ''' </summary>
    Public Function DownloadFileAsString1() As Boolean

        Dim referenceFileSourceStream As New StreamReader(referenceFile)
        Dim idealSource As String = referenceFileSourceStream.ReadToEnd()
        referenceFileSourceStream.Close()

        Dim d As New WebClientWrapper
        Dim result As String = d.DownloadFileAsString(downloadFileName)

        DownloadFileAsString1 = (result = idealSource)

    End Function

    Public Function DownloadFile1() As Boolean

        Dim referenceFileSourceStream As New StreamReader(referenceFile)
        Dim idealSource As String = referenceFileSourceStream.ReadToEnd()
        referenceFileSourceStream.Close()

        Dim d As New WebClientWrapper

        ' The saved copy lands under the per-user application data folder, with the same file name
        ' as the source.
        Dim fileSaveName As String = Application.UserAppDataPath & "\testpage1.htm"

        d.DownloadFile(downloadFileName, fileSaveName)
        ' The baseline for comparison is read from referenceFile, the same text the constructor
        ' copied to the source path.
        Dim downloadSourceStream As New StreamReader(referenceFile)
        Dim idealDestination As String = downloadSourceStream.ReadToEnd()
        downloadSourceStream.Close()

        Dim retrievedStream As New StreamReader(fileSaveName)
        Dim retrievedDestination As String = retrievedStream.ReadToEnd()
        retrievedStream.Close()

        ' True only when the file written by the wrapper holds exactly that baseline text.
        DownloadFile1 = (idealDestination = retrievedDestination)

    End Function

End Class
