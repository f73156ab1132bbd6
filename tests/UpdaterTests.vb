Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports ICSharpCode.SharpZipLib.Zip
Imports PrivavioLibrary
Imports PrivavioUpdate
Imports Xunit

''' <summary>The updater (005): check, download/unpack/hand over, links, Cancel.</summary>
Public Class UpdaterTests

    Private Shared ReadOnly NL As String = Environment.NewLine
    ''' <summary>
    ''' Files the form unpacks and the program it hands over to are placed in and looked for in this
    ''' folder, the one holding the frmUpdate assembly.
    ''' </summary>
    Private Shared ReadOnly AppDir As String = IO.Path.GetDirectoryName(GetType(frmUpdate).Assembly.Location)

    ''' <summary>
    ''' Reads a private instance field by name through reflection; a misspelled name makes GetField
    ''' return Nothing, so the call fails with a null reference instead of a clear message.
    ''' </summary>
    Private Shared Function Member(ByVal f As frmUpdate, ByVal name As String) As Object
        Return GetType(frmUpdate).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    Private Shared Sub SetMember(ByVal f As frmUpdate, ByVal name As String, ByVal value As Object)
        GetType(frmUpdate).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, value)
    End Sub

    ''' <summary>
    ''' The type is passed apart from the target so a protected method declared on a framework base
    ''' class, such as RichTextBox.OnLinkClicked, can be reached; any exception thrown inside
    ''' arrives wrapped in a TargetInvocationException.
    ''' </summary>
    Private Shared Sub CallPrivate(ByVal f As Object, ByVal type As Type, ByVal name As String, ParamArray args() As Object)
        type.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, args)
    End Sub

    ''' <summary>Serves body at /file and 404 elsewhere, on 127.0.0.1 only, for at most the given number of requests.</summary>
    Private Shared Function Serve(ByVal body As Byte(), ByVal requests As Integer, ByRef url As String) As HttpListener
        ' Binding to port 0 makes the system pick a free port; the probe is stopped again so the
        ' HttpListener can take that same port.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        url = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        Dim listener As New HttpListener
        listener.Prefixes.Add(url)
        listener.Start()
        ' The loop answers exactly the given number of requests and then ends; GetContext blocks
        ' in between, and it throws once the test stops the listener, which the Catch absorbs.
        Task.Run(Sub()
                     Try
                         For i As Integer = 1 To requests
                             Dim ctx As HttpListenerContext = listener.GetContext()
                             If ctx.Request.Url.AbsolutePath = "/file" Then
                                 ' The length goes out before the body so the client learns the
                                 ' size up front; the downloader test expects its first event to
                                 ' report 100000.
                                 ctx.Response.ContentLength64 = body.Length
                                 ctx.Response.OutputStream.Write(body, 0, body.Length)
                             Else
                                 ' A missing path gets an empty 404 answer, which the downloader
                                 ' must turn into a failure whose message contains "404".
                                 ctx.Response.StatusCode = 404
                             End If
                             ctx.Response.Close()
                         Next
                     Catch ex As Exception
                         ' the test stopped the listener
                     End Try
                 End Sub)
        Return listener
    End Function

    ''' <summary>
    ''' These are shared static fields on PrivavioNet, so each test clears them first, or one test's
    ''' error text or flags would leak into the next.
    ''' </summary>
    Private Shared Sub ResetNet()
        PrivavioNet.NoUpd = False
        PrivavioNet.iError = False
        PrivavioNet.strError = Nothing
        PrivavioNet.strVer = Nothing
    End Sub

    <Fact>
    Public Sub WindowPressesUpdateItselfAndCheckEndsInTheErrorBranch()
        ResetNet()
        Using f As New frmUpdate
            f.Show()
            Assert.True(f.tmr2.Enabled)
            ' PumpUntil keeps the message loop running so tmr2's ticks can fire; the check is over
            ' once the timer has switched itself off.
            PumpUntil(Function() Not f.tmr2.Enabled)
            Dim lang As PrivavioINI = PrivavioLang.lang
            ' The expected text is a newline, the loading message, a blank line and then the error
            ' message, which is what the check leaves behind when it ends in its error branch.
            Assert.Equal(NL & lang.GetValue("frmUpdate", "loadFromServ") & NL & NL & lang.GetValue("frmUpdate", "errPreUpd"), f.txtInf.Text)
            Assert.True(f.buttonUpdate.Enabled)
            Assert.Equal("", f.lblUpdate.Text)
            Assert.False(CBool(Member(f, "iNeedUpod")))
        End Using
        Using f As New frmUpdate
            ' Load runs before the window is shown, where a button can't yet be clicked.
            CallPrivate(f, GetType(frmUpdate), "frmUpdate_Load", f, EventArgs.Empty)
            ' The Load handler on its own is enough to start tmr2.
            Assert.True(f.tmr2.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CheckShowsTheStoredErrorThenTheNoUpdateText()
        ResetNet()
        Using f As New frmUpdate
            Try
                PrivavioNet.strError = "server refused"
                CallPrivate(f, GetType(frmUpdate), "CheckUpd")
                ' With a stored error, CheckUpd writes two newlines and then the error into the
                ' box and clears the label.
                Assert.Equal(NL & NL & "server refused", f.txtInf.Text)
                Assert.Equal("", f.lblUpdate.Text)
                PrivavioNet.strError = Nothing
                PrivavioNet.NoUpd = True
                ' The label is given a value so the test can show that the no-update branch leaves
                ' it unchanged.
                f.lblUpdate.Text = "checking"
                CallPrivate(f, GetType(frmUpdate), "CheckUpd")
                Dim lang As PrivavioINI = PrivavioLang.lang
                ' The second call appends to the text instead of replacing it, so the earlier
                ' error is still at the front.
                Assert.Equal(NL & NL & "server refused" & NL & NL & lang.GetValue("frmUpdate", "wildNotUpd") & NL & NL & lang.GetValue("frmUpdate", "probIsUpd"), f.txtInf.Text)
                Assert.Equal("checking", f.lblUpdate.Text)
                Assert.True(f.buttonUpdate.Enabled)
            Finally
                ' Runs even when an assert fails, because the statics are shared with the other
                ' tests.
                ResetNet()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DownloaderRaisesSizeProgressAndCompleteOrFailedOnTheCallersThread()
        ' VB arrays are declared by upper bound, so this holds 100000 bytes; the fixed seed 5
        ' makes their content repeatable.
        Dim body(99999) As Byte
        Call New Random(5).NextBytes(body)
        Dim url As String = Nothing
        ' Two requests are allowed: one for /file and one for /missing.
        Dim listener As HttpListener = Serve(body, 2, url)
        Dim dest As String = Path.GetTempFileName()
        Try
            ' Creating a Control installs the Windows Forms synchronization context on the test
            ' thread; every event below must then arrive tagged with that thread's id.
            Using ui As New Control
                Dim uiThread As Integer = Thread.CurrentThread.ManagedThreadId
                Dim events As New List(Of String)
                Dim failure As Exception = Nothing
                Dim note As Action(Of String) = Sub(e) events.Add(e & " @" & Thread.CurrentThread.ManagedThreadId)
                Dim loader As New WebFileDownloader
                AddHandler loader.FileDownloadSizeObtained, Sub(n) note("size " & n)
                AddHandler loader.AmountDownloadedChanged, Sub(n) note("got " & n)
                AddHandler loader.FileDownloadComplete, Sub() note("complete")
                AddHandler loader.FileDownloadFailed, Sub(ex)
                                                          failure = ex
                                                          note("failed")
                                                      End Sub

                loader.DownloadFileWithProgress(url & "file", dest)
                Dim at As String = " @" & uiThread
                ' DoEvents inside PumpUntil processes the messages posted to this thread, so
                ' handlers queued there can run while the test waits.
                PumpUntil(Function() events.Exists(Function(e) e.StartsWith("complete")) OrElse failure IsNot Nothing)
                Assert.Null(failure)
                Assert.Equal("size 100000" & at, events.First())
                Assert.Equal({"got 100000" & at, "complete" & at}, events.Skip(events.Count - 2))
                ' Size, at least two progress reports and complete make more than three events, so
                ' progress must be reported more than once for the 100000 bytes.
                Assert.True(events.Count > 3)
                Assert.Equal(body, File.ReadAllBytes(dest))

                ' The same downloader and destination are reused; failure is known to be Nothing
                ' here, so the wait only ends on this second download's failure.
                loader.DownloadFileWithProgress(url & "missing", dest)
                PumpUntil(Function() failure IsNot Nothing)
                Assert.Contains("404", failure.Message)
                Assert.Equal("failed" & at, events.Last())
                ' Checks the events of both downloads, the failure included.
                Assert.All(events, Sub(e) Assert.EndsWith(at, e))
            End Using
        Finally
            listener.Stop()
            File.Delete(dest)
        End Try
        Assert.Equal("100 bytes", WebFileDownloader.FormatFileSize(100))
        ' 1536 / 1024 gives 1.5; the comma is swapped because the decimal separator depends on the
        ' current culture.
        Assert.Equal("1.5 KB", WebFileDownloader.FormatFileSize(1536).Replace(",", "."))
        ' 3145728 bytes is exactly 3 MB, which is shown with no decimals.
        Assert.Equal("3 MB", WebFileDownloader.FormatFileSize(3 * 1024 * 1024))
    End Sub

    <Fact>
    Public Sub FormDownloadsTheZipFromTheLocalServerAndUnpacksIt()
        ' The "N" format gives the Guid as 32 hex digits with no dashes, making the folder name
        ' unique for each run.
        Dim src As String = Path.Combine(Path.GetTempPath(), "u2src" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(src)
        File.WriteAllText(Path.Combine(src, "u2_definitions.txt"), "new definitions")
        Dim zip As New MemoryStream
        Dim maker As New FastZip
        maker.CreateZip(zip, src, False, "", "")
        ' ToArray copies the whole stream whatever its current position, so no rewind is needed.
        Dim body As Byte() = zip.ToArray()
        Dim url As String = Nothing
        Dim listener As HttpListener = Serve(body, 1, url)
        Dim unpacked As String = Path.Combine(AppDir, "u2_definitions.txt")
        Try
            Using f As New frmUpdate
                ' The "zip" update type sends completion down the unpacking branch.
                SetMember(f, "updType", "zip")
                ' The form's own downloader is fetched so the download drives the form's handlers;
                ' the test adds one more handler only to know when to stop pumping.
                Dim loader As WebFileDownloader = GetType(frmUpdate).GetProperty("Downloader", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                Dim finished As Boolean = False
                AddHandler loader.FileDownloadComplete, Sub() finished = True
                loader.DownloadFileWithProgress(url & "file", AppDir & "\definitions.zip")
                PumpUntil(Function() finished)
                Assert.True(CBool(Member(f, "updateSuccess")))
                ' The maximum and the value both equal the body length, so the bar is full, and
                ' its text reads the formatted size over itself.
                Assert.Equal(body.Length, f.ProgBar.Maximum)
                Assert.Equal(body.Length, f.ProgBar.Value)
                Dim size As String = WebFileDownloader.FormatFileSize(body.Length)
                Assert.Equal(size & "/" & size, f.ProgBar.Text)
                Assert.Equal("new definitions", File.ReadAllText(unpacked))
                ' After a successful unpack the archive is deleted and the timer is stopped.
                Assert.False(File.Exists(Path.Combine(AppDir, "definitions.zip")))
                Assert.False(f.tmr.Enabled)
            End Using
        Finally
            listener.Stop()
            ' The unpacked file lands in the application folder, so it is removed there to keep it
            ' out of other tests.
            File.Delete(unpacked)
            Directory.Delete(src, True)
        End Try
    End Sub

    <Fact>
    Public Sub ABrokenZipEndsInTheUnpackErrorBranch()
        Dim zipPath As String = Path.Combine(AppDir, "definitions.zip")
        ' Plain text is put where the form expects the archive, so the unpacking fails.
        File.WriteAllText(zipPath, "not a zip")
        Try
            Using f As New frmUpdate
                SetMember(f, "updType", "zip")
                ' The button is disabled first so that finding it enabled afterwards shows the
                ' error branch ran.
                f.buttonUpdate.Enabled = False
                CallPrivate(f, GetType(frmUpdate), "RealComplete")
                Assert.False(CBool(Member(f, "updateSuccess")))
                Assert.True(f.buttonUpdate.Enabled)
                Dim lang As PrivavioINI = PrivavioLang.lang
                Assert.Equal(NL & NL & lang.GetValue("frmUpdate", "login5") & NL & NL & lang.GetValue("frmUpdate", "epz"), f.txtInf.Text)
            End Using
        Finally
            File.Delete(zipPath)
        End Try
    End Sub

    ''' <summary>Writes an executable shell script that sleeps, then leaves "&lt;script&gt;.ran" behind.</summary>
    Private Shared Sub WriteProgram(ByVal file As String)
        ' The script sleeps one second before writing "ran" to a file named after its own path
        ' plus ".ran", so finding that file as soon as RealComplete returns shows the call waited
        ' for the program to exit.
        System.IO.File.WriteAllText(file, "#!/bin/sh" & vbLf & "sleep 1" & vbLf & "echo ran > ""$0.ran""" & vbLf)
        ' The script needs the execute bit before it can be started, and WaitForExit makes sure
        ' chmod is done before the test goes on.
        Process.Start("chmod", "+x """ & file & """").WaitForExit()
    End Sub

    <Fact>
    Public Sub HandOverRunsTheUpdateProgramAndWaitsForIt()
        ResetNet()
        Dim program As String = Path.Combine(AppDir, "Update.exe")
        WriteProgram(program)
        Try
            Using f As New frmUpdate
                ' An empty update type takes the hand-over branch, which is expected to start the
                ' Update.exe just written to the application folder.
                SetMember(f, "updType", "")
                CallPrivate(f, GetType(frmUpdate), "RealComplete")
                ' The trailing line feed comes from echo.
                Assert.Equal("ran" & vbLf, File.ReadAllText(program & ".ran"))
                Assert.True(f.Visible)
                Assert.True(CBool(Member(f, "updateSuccess")))
                Assert.False(f.buttonUpdate.Enabled)
            End Using
            Dim missing As New UpdateRunner.UpdateProgram With {.StrFilename = "\no-such-update.exe"}
            ' RunAndWait reports False when the program file can't be started.
            Assert.False(UpdateRunner.RunAndWait(missing))
            Using f As New frmUpdate
                SetMember(f, "updType", "-no-such")
                f.buttonUpdate.Enabled = False
                CallPrivate(f, GetType(frmUpdate), "RealComplete")
                Assert.True(f.Visible)
                ' When the hand-over fails, the window stays open and the button is enabled again
                ' so the user can retry.
                Assert.True(f.buttonUpdate.Enabled)
            End Using
        Finally
            File.Delete(program)
            File.Delete(program & ".ran")
        End Try
    End Sub

    <Fact>
    Public Sub LinkClickGoesThroughExecuteLinkToShellExecute()
        ' The returned string is used as the path of the log file; its contents are saved so they
        ' can be compared after the click.
        Dim log As String = Licensing.LicenseManager.DecryptString(22958)
        Dim before As String = If(File.Exists(log), File.ReadAllText(log), "")
        Using f As New frmUpdate
            Dim clicked As String = Nothing
            AddHandler f.txtInf.LinkClicked, Sub(s, e) clicked = e.LinkText
            ' OnLinkClicked is protected on RichTextBox, so it is called through reflection to
            ' raise LinkClicked the way a real click would.
            CallPrivate(f.txtInf, GetType(RichTextBox), "OnLinkClicked", New LinkClickedEventArgs("http://127.0.0.1/"))
            Assert.Equal("http://127.0.0.1/", clicked)
        End Using
        ' ExecuteLink logs any failure to call ShellExecute; nothing logged means the stand-in answered.
        Assert.Equal(before, If(File.Exists(log), File.ReadAllText(log), ""))
        ' The cursor must be back to the default once the link has been handled.
        Assert.Equal(Cursors.Default, Cursor.Current)
    End Sub

    <Fact>
    Public Sub Cancel_ClosesTheWindow()
        Using f As New frmUpdate
            f.Show()
            f.buttonCancel.PerformClick()
            Assert.True(f.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub Cancel_AfterASuccessfulUpdateStartsThePackageInstaller()
        ' Under the test runner Application.StartupPath is the runner's folder, which holds no installer:
        ' the start is tried, its failure is logged by the handler, and the window still closes.
        Dim log As String = Licensing.LicenseManager.DecryptString(22958)
        ' Only the log's length beforehand is kept, so that just the text appended during this
        ' test is examined; a missing log counts as length 0.
        Dim before As Integer = If(File.Exists(log), File.ReadAllText(log).Length, 0)
        Using f As New frmUpdate
            f.Show()
            ' Setting the flag directly sends Cancel down the installer branch without running a
            ' real update.
            SetMember(f, "updateSuccess", True)
            f.buttonCancel.PerformClick()
            Assert.True(f.IsDisposed)
        End Using
        Dim logged As String = File.ReadAllText(log).Substring(before)
        Assert.Contains("Win32Exception", logged)
        ' The pattern needs a stack line naming Process.Start, followed on the next line by a
        ' frame in buttonCancel_Click, which ties the logged exception to the start call in the
        ' Cancel handler.
        Assert.Matches("Process\.Start[^\n]*\n\s*at PrivavioUpdate\.frmUpdate\.buttonCancel_Click", logged)
    End Sub

End Class
