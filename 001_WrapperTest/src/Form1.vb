' Windows Forms test runner: clicking Button1 runs each test method in turn, and ShowResults
' appends one coloured pass or fail line per test to RichTextBox1. The tests run synchronously on
' the UI thread, so ShowResults pumps messages after each line to keep the display current while
' later tests run.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Sub ShowResults(ByVal testName As String, ByVal result As Boolean)

        ' The colour is set before AppendText so that the appended line takes it: green when the
        ' test passed, red when it failed.
        RichTextBox1.SelectionColor = (IIf(result, Color.Green, Color.Red))
        RichTextBox1.AppendText(testName & " : " & IIf(result, "Passed", "Failed") & vbCrLf)
        ' Lets the form repaint between tests. Otherwise the results would only appear once the
        ' click handler returns.
        Application.DoEvents()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Each test method is evaluated before ShowResults runs, so an exception thrown by a test
        ' leaves the handler and the remaining tests do not run.
        Dim x As CompressTest

        ' Zip Tests

        x = New CompressTest
        ' The CompressTest and EncryptedFileTest methods each write their own file before reading
        ' it, so their order here does not change their results.
        ShowResults("CompressTest.Zip2" _
                    , x.Zip2())

        ShowResults("CompressTest.Zip1" _
                            , x.Zip1())

        ' GZip Tests

        ShowResults("CompressTest.Write1" _
                    , x.Write1())

        ShowResults("CompressTest.ReadLine1" _
                    , x.ReadLine1())

        ' Encrypted Tests

        Dim t3 As New EncryptedFileTest

        '   ReadLine Tests
        ShowResults("EncryptedFileTest.ReadLine1" _
                            , t3.ReadLine1())

        ShowResults("EncryptedFileTest.WriteWithPassword1" _
                    , t3.WriteWithPassword1())

        ShowResults("EncryptedFileTest.WriteWithPassword2" _
                            , t3.WriteWithPassword2())

        ' Web Client Tests

        Dim t4 As New WebClientTest

        ShowResults("WebClientTest.DownloadFileAsString1" _
                        , t4.DownloadFileAsString1())

        ShowResults("WebClientTest.DownloadFile1" _
                            , t4.DownloadFile1())

        ' Reg Ex Tests

        Dim t5 As New RegexTest

        ShowResults("RegexTest.IsMatchTest1" _
                , t5.IsMatchTest1())

        ShowResults("RegexText.IsMatchTest2" _
                        , t5.IsMatchTest2())

        ShowResults("RegexText.MatchesTest1" _
                    , t5.MatchesTest1())

        ShowResults("RegexText.IgnoreCase1" _
                        , t5.IgnoreCase1())
        ShowResults("RegexText.SetOrder1" _
                        , t5.SetOrder1())
        ShowResults("RegexText.SetOrder2" _
                        , t5.SetOrder2())
    End Sub
End Class
