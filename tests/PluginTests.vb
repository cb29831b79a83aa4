Imports System.IO

''' <summary>
''' The three plugins, loaded from plugins/ and bound to the program's host, against the FTP and SSH
''' servers that tests/run.sh starts on 127.0.0.1; their error paths through a recording host.
''' </summary>
Public Class PluginTests

    ''' <summary>
    ''' Compared with the first eight bytes of the encoded image, to check that the clipboard test
    ''' works on real PNG output.
    ''' </summary>
    Private Shared ReadOnly PngHeader() As Byte = {&H89, &H50, &H4E, &H47, &HD, &HA, &H1A, &HA}

    <SetUp()> _
    Public Sub Defaults()
        ' Each test points FTP at port 2121 and SFTP at port 2222 on 127.0.0.1. Retries are 0, so
        ' one failed try ends an upload, and clipboard copies are off. SFTPPath is a folder on
        ' this machine, which the tests read directly.
        Harness.SetOptions("ImageFormat", "PNG", "EditBeforeSave", False, "PromptForFilename", False, "UseBalloons", False, _
            "NotificationShowTime", 300, "FilenamePattern", "~DATETIME~-~N~", "CopyURLToClipboard", False, "CopyFilenameToClipboard", False, _
            "FTPServer", "127.0.0.1", "FTPPort", 2121, "FTPUsername", "esn", "FTPPassword", "esnpass", "FTPPath", "/", "UploadRetries", 0, "Timeout", 10, _
            "SFTPServer", "127.0.0.1", "SFTPPort", 2222, "SFTPUsername", "esn", "SFTPPassword", "esnpass", "KeyFile", "", _
            "SFTPPath", Path.Combine(Environment.GetEnvironmentVariable("ESN_HOME"), "upload"), "SFTPUploadRetries", 0)
    End Sub

    ''' <summary>Enables one loaded plugin for a capture of the desktop, and waits for the condition.</summary>
    Private Function CaptureWith(ByVal plugin As String, ByVal done As Func(Of RecordingPlugin.Shot, Boolean)) As RecordingPlugin.Shot
        ' The plugin is enabled only for this one capture. The Finally disables it again even when
        ' the wait's assertion fails, so it cannot act on a later test's captures.
        Dim p As IPlugin = Harness.Plugin(plugin)
        MyPlugins.Enabled(p) = True
        Try
            Dim shot = Harness.Capture(Program.Capture.Desktop)
            ' First waits, with a limit of 30, until the host has no current plugin. It then waits
            ' again, with the same limit, for the caller's condition on the recorded shot.
            Harness.WaitFor(Function() MyHost.CurrentPlugin Is Nothing, 30)
            Assert.That(Harness.WaitFor(Function() done(shot), 30), plugin & " did not finish with " & shot.Name)
            Return shot
        Finally
            MyPlugins.Enabled(p) = False
        End Try
    End Function

    ''' <summary>
    ''' A new instance of a loaded plugin, bound to a recording host that holds the named options of
    ''' the program.
    ''' </summary>
    Private Function Detached(ByVal plugin As String, ByRef host As RecordingHost, ByVal ParamArray copied() As String) As IPlugin
        ' A new instance of the loaded plugin's type is bound to the recording host, so the loaded
        ' plugin keeps its program host. The host gets the program's value for each name passed in
        ' copied.
        Dim p As IPlugin = Activator.CreateInstance(Harness.Plugin(plugin).GetType)
        host = New RecordingHost(p)
        For Each o As String In copied
            host.Options(o) = MyOptions(o)
        Next
        Return p
    End Function

    Private Function Data(ByVal size As Integer) As MemoryStream
        Dim b(size - 1) As Byte
        ' A fixed seed of 1 gives the same bytes on every run, so a failure repeats exactly. A
        ' size of 0 makes an empty array and an empty stream.
        Call New Random(1).NextBytes(b)
        Return New MemoryStream(b)
    End Function

#Region "Clipboard"

    ''' <summary>The clipboard's text as another program pastes it.</summary>
    Private Function Pasted() As String
        ' The program answers the paste on this thread, so it keeps handling messages meanwhile.
        Using p As Process = Process.Start(New ProcessStartInfo("xclip", "-selection clipboard -o") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' If xclip has not exited within the limit of 5, it is killed. Whatever it printed is
            ' then returned, so a failed paste shows up as wrong text instead of a hang.
            If Not Harness.WaitFor(Function() p.HasExited, 5) Then p.Kill()
            Return p.StandardOutput.ReadToEnd
        End Using
    End Function

    ''' <summary>
    ''' The plugin as the program runs it, on an STA thread of its own, while this thread handles
    ''' the program's messages.
    ''' </summary>
    <Test()> _
    Public Sub ClipboardPluginCopiesTheFileNameAndThePngData()
        Harness.SetOptions("CopyImageToClipboard", True, "CopyFilenameToClipboard", True, "Path", "/shots/")
        Dim ext As String = Nothing
        Dim image As New Bitmap(64, 48)
        ' Encodes the blank 64 by 48 bitmap the way the program does. ext receives the extension
        ' by reference and is not checked here.
        Dim png() As Byte = Program.Encode(image, "PNG", ext)
        ' The plugin gets the bitmap and the encoded bytes as a stream. It runs on an STA thread
        ' because the Windows Forms clipboard needs a single-threaded apartment.
        Dim t As New Threading.Thread(Sub() Harness.Plugin("Clipboard").ProcessImage("clip.png", image, New MemoryStream(png)))
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        ' Waiting on IsAlive instead of calling Join keeps this thread free to serve the clipboard
        ' while the plugin runs; Join would block it.
        Harness.WaitFor(Function() Not t.IsAlive)
        ' The pasted text is the Path option followed by the file name: /shots/ plus clip.png.
        Assert.That(Pasted, [Is].EqualTo("/shots/clip.png"))
        Dim data As MemoryStream = Clipboard.GetData("PNG")
        ' The PNG format on the clipboard must hold exactly the encoded bytes.
        Assert.That(data.ToArray, [Is].EqualTo(png))
        Assert.That(png.Take(8).ToArray, [Is].EqualTo(PngHeader))
    End Sub

    <Test()> _
    Public Sub ClipboardUrlChoiceWinsOverTheFileName()
        Harness.SetOptions("CopyImageToClipboard", False, "CopyFilenameToClipboard", True, "CopyURLToClipboard", True, _
            "Path", "/shots/", "HTTPPath", "http://img.example/")
        ' Seeding the clipboard with other text means a value left by an earlier test cannot
        ' satisfy the wait.
        Clipboard.SetText("before")
        ' With both the URL and the file name chosen, the clipboard ends up holding HTTPPath plus
        ' the capture's generated name, not the Path option.
        CaptureWith("Clipboard", Function(s) Pasted() = "http://img.example/" & s.Name)
    End Sub

    <Test()> _
    Public Sub ClipboardOptionsDialogLoadsAndStoresThroughTheHost()
        Harness.SetOptions("HTTPPath", "http://a.example/", "CopyURLToClipboard", True)
        Dim f As Form = Reflect.PluginForm(Harness.Plugin("Clipboard"), MyHost)
        ' Revert fills the dialog from the host's options. OK then stays disabled until an edit
        ' makes a control differ from them.
        Reflect.Invoke(f, "Revert")
        f.Show()
        Dim ok As Button = Reflect.Member(f, "bOK")
        Dim http As TextBox = Reflect.Member(f, "tbHTTP")
        Assert.That(http.Text, [Is].EqualTo("http://a.example/"))
        Assert.That(ok.Enabled, [Is].False)
        http.Text = "http://b.example/"
        Assert.That(ok.Enabled)
        ' OK writes the edited text back through the host into the program's options.
        ok.PerformClick()
        Assert.That(MyOptions("HTTPPath"), [Is].EqualTo("http://b.example/"))
        f.Dispose()
    End Sub

#End Region

#Region "FTP"

    <Test()> _
    Public Sub FtpPluginUploadsEachCaptureToTheServer()
        ' Two rounds check that a second capture uploads after the first. The wait compares sizes
        ' as well as presence, so a half-written file is never read.
        For i As Integer = 1 To 2
            Dim shot = CaptureWith("FTP", Function(s) File.Exists(Path.Combine(Harness.Work, "ftp", s.Name)) AndAlso _
                New FileInfo(Path.Combine(Harness.Work, "ftp", s.Name)).Length = s.Data.Length)
            Assert.That(File.ReadAllBytes(Path.Combine(Harness.Work, "ftp", shot.Name)), [Is].EqualTo(shot.Data))
        Next
    End Sub

    <Test()> _
    Public Sub FtpWrongPasswordIsReportedOnEveryTry()
        Dim host As RecordingHost = Nothing
        ' No option names are passed to Detached, so every option the plugin reads is set by hand
        ' below.
        Dim ftp As IPlugin = Detached("FTP", host)
        host.Options("FTPServer") = "127.0.0.1"
        host.Options("FTPPort") = 2121
        host.Options("FTPUsername") = "esn"
        host.Options("FTPPassword") = "wrong"
        ' Two retries mean three tries in all, each expected to report Error once.
        host.Options("UploadRetries") = 2
        ftp.ProcessImage("never.png", Nothing, Data(100))
        Assert.That(host.States.Where(Function(s) s = IHost.States.Error).Count, [Is].EqualTo(3))
        Assert.That(host.States, Has.No.Member(IHost.States.Success))
        ' No file of that name may reach the server's folder under the work directory.
        Assert.That(File.Exists(Path.Combine(Harness.Work, "ftp", "never.png")), [Is].False)
    End Sub

    ''' <summary>
    ''' Cancel pressed while the slow server (tests/run.sh, port 2122) still reads what was all
    ''' written: the upload ends with the abort report.
    ''' </summary>
    <Test()> _
    Public Sub FtpCancelOnceAllIsWrittenStopsTheUpload()
        Dim host As RecordingHost = Nothing
        Dim ftp As IPlugin = Detached("FTP", host, "FTPServer", "FTPUsername", "FTPPassword", "FTPPath", "Timeout")
        host.Options("FTPPort") = 2122
        host.Options("UploadRetries") = 2
        ' The upload runs on its own thread so that this one can watch the reports and cancel.
        Dim upload As New Threading.Thread(Sub() ftp.ProcessImage("cancelled.png", Nothing, Data(400000)))
        upload.Start()
        ' The check counts one Uploading report per 8192-byte block. 400000 / 8192 is about 48.8,
        ' so the ceiling of 49 reports means the last partial block has been written as well.
        Assert.That(Harness.WaitFor(Function() host.States.Count(Function(s) s = IHost.States.Uploading) = Math.Ceiling(400000 / 8192)), "not all was written")
        ' A pause of the limit 1, with a condition that never holds, so the abort comes after all
        ' writing ends while the server is still reading.
        Harness.WaitFor(Function() False, 1)
        ftp.AbortUpload()
        ' Join(20000) waits up to 20000 ms. It must return True, meaning the upload thread ended
        ' instead of hanging on the slow server.
        Assert.That(upload.Join(20000), "the upload goes on")
        ' Abort must appear with neither Success nor Error, even though two retries were allowed.
        Assert.That(host.States, Has.Member(IHost.States.Abort).And.No.Member(IHost.States.Success).And.No.Member(IHost.States.Error))
    End Sub

    ''' <summary>This machine's connections still open to the FTP server on port 2121.</summary>
    Private Function OpenToFtp() As Integer
        ' In /proc/net/tcp the first line is a header, hence Skip(1). Column 3 is the remote
        ' address as hex address:port and column 4 the state. The suffix :0849 is port 2121 in hex
        ' (8×256 + 4×16 + 9), and state 01 is an established connection.
        Return File.ReadAllLines("/proc/net/tcp").Skip(1).Select(Function(l) l.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)) _
            .Count(Function(c) c(2).EndsWith(":0849") AndAlso c(3) = "01")
    End Function

    <Test()> _
    Public Sub FtpTestButtonCreatesAMissingFolder()
        Dim host As RecordingHost = Nothing
        Dim ftp As IPlugin = Detached("FTP", host, "FTPServer", "FTPPort", "FTPUsername", "FTPPassword", "UploadRetries", "Timeout")
        host.Options("FTPPassive") = True
        host.Options("FTPPath") = "/made-by-test"
        Dim f As Form = Reflect.PluginForm(ftp, host)
        Reflect.Invoke(f, "Revert")
        ' Counted before the two Tests, so connections that were already open do not count against
        ' them.
        Dim open As Integer = OpenToFtp()
        ' The first Test finds /made-by-test absent and must create it. The second must pass on
        ' the folder that now exists.
        Assert.That(Reflect.Invoke(f, "FTPTest"), [Is].True, "missing folder")
        Assert.That(Directory.Exists(Path.Combine(Harness.Work, "ftp", "made-by-test")))
        Assert.That(Reflect.Invoke(f, "FTPTest"), [Is].True, "existing folder")
        ' Less than or equal, not equal, so connections that close in the meantime do not fail the
        ' check.
        Assert.That(OpenToFtp(), [Is].LessThanOrEqualTo(open), "the Test left its connections open")
        f.Dispose()
    End Sub

#End Region

#Region "SFTP/SCP"

    <TestCase(False), TestCase(True)> _
    Public Sub SftpAndScpUploadEachCapture(ByVal scp As Boolean)
        ' The same options run once over SFTP and once over SCP.
        Harness.SetOptions("UseSCP", scp)
        For i As Integer = 1 To 2
            ' The server writes into SFTPPath on this machine, so the file is read straight from
            ' that folder.
            Dim shot = CaptureWith("SFTPSCP", Function(s) File.Exists(Path.Combine(MyOptions("SFTPPath"), s.Name)) AndAlso _
                New FileInfo(Path.Combine(MyOptions("SFTPPath"), s.Name)).Length = s.Data.Length)
            Assert.That(File.ReadAllBytes(Path.Combine(MyOptions("SFTPPath"), shot.Name)), [Is].EqualTo(shot.Data))
        Next
    End Sub

    ''' <summary>The user's key, copied into the program folder and named relative to it.</summary>
    Private Function RelativeKey() As String
        ' The key is copied beside the running executable so that keys/id_ed25519 resolves against
        ' the program folder. Copying with overwrite lets repeated runs reuse the same place.
        Dim dir As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "keys")
        Directory.CreateDirectory(dir)
        File.Copy(Path.Combine(Harness.Work, "userkey"), Path.Combine(dir, "id_ed25519"), True)
        Return "keys/id_ed25519"
    End Function

    <TestCase(False), TestCase(True)> _
    Public Sub KeyFileRelativeToTheProgramLogsInAndTheLinkNamesTheFile(ByVal scp As Boolean)
        Dim host As RecordingHost = Nothing
        Dim sftp As IPlugin = Detached("SFTPSCP", host, "SFTPServer", "SFTPPort", "SFTPUsername", "SFTPPath", "SFTPUploadRetries")
        host.Options("UseSCP") = scp
        ' An empty password leaves the relative key file as the only way to log in.
        host.Options("SFTPPassword") = ""
        host.Options("KeyFile") = RelativeKey()
        sftp.ProcessImage("keyed.png", Nothing, Data(1000))
        Dim success = host.Reports.Where(Function(r) r.Key = IHost.States.Success).ToList
        Assert.That(success.Count, [Is].EqualTo(1), String.Join(", ", host.Reports.Select(Function(r) r.Key & ": " & r.Value)))
        Assert.That(success(0).Value, [Is].EqualTo(If(scp, "scp", "sftp") & "://127.0.0.1:2222" & CStr(MyOptions("SFTPPath")) & "/keyed.png"))
        Assert.That(File.Exists(Path.Combine(MyOptions("SFTPPath"), "keyed.png")))
    End Sub

    <Test()> _
    Public Sub SftpWrongPasswordIsReportedOnEveryTry()
        Dim host As RecordingHost = Nothing
        Dim sftp As IPlugin = Detached("SFTPSCP", host)
        host.Options("SFTPServer") = "127.0.0.1"
        host.Options("SFTPPort") = 2222
        host.Options("SFTPUsername") = "esn"
        host.Options("SFTPPassword") = "wrong"
        ' One retry means two tries, hence two Error reports.
        host.Options("SFTPUploadRetries") = 1
        sftp.ProcessImage("never.png", Nothing, Data(100))
        Assert.That(host.States.Where(Function(s) s = IHost.States.Error).Count, [Is].EqualTo(2))
        Assert.That(host.States, Has.No.Member(IHost.States.Success))
    End Sub

    <Test()> _
    Public Sub SftpCancelDuringUploadReportsTheAbort()
        Dim host As RecordingHost = Nothing
        Dim sftp As IPlugin = Detached("SFTPSCP", host, "SFTPServer", "SFTPPort", "SFTPUsername", "SFTPPassword", "SFTPPath")
        host.Options("UseSCP") = False
        host.Options("SFTPUploadRetries") = 2
        host.Options("KeyFile") = ""
        ' OnUpload runs on each report, so the first Uploading report of the 1000000-byte upload
        ' triggers the cancel.
        host.OnUpload = Sub(state) If state = IHost.States.Uploading Then sftp.AbortUpload()
        sftp.ProcessImage("cancelled.png", Nothing, Data(1000000))
        ' Exactly one Abort, with no Error and no Success, although two retries were allowed.
        Assert.That(host.States.Where(Function(s) s = IHost.States.Abort).Count, [Is].EqualTo(1))
        Assert.That(host.States, Has.No.Member(IHost.States.Success).And.No.Member(IHost.States.Error))
    End Sub

    ''' <summary>A Cancel once all is read, while the data is still on its way, ends the SCP upload.</summary>
    <Test()> _
    Public Sub ScpCancelOnceAllIsReadReportsTheAbort()
        Dim host As RecordingHost = Nothing
        Dim sftp As IPlugin = Detached("SFTPSCP", host, "SFTPServer", "SFTPPort", "SFTPUsername", "SFTPPassword", "SFTPPath", "SFTPUploadRetries")
        host.Options("UseSCP") = True
        host.Options("KeyFile") = ""
        ' Only an Uploading report whose Progress is 1 triggers the cancel, so it comes at the end
        ' of reading the 100000 bytes.
        host.OnUpload = Sub(state) If state = IHost.States.Uploading AndAlso host.Progress = 1 Then sftp.AbortUpload()
        sftp.ProcessImage("late-cancel.png", Nothing, Data(100000))
        Assert.That(host.States.Where(Function(s) s = IHost.States.Abort).Count, [Is].EqualTo(1))
        Assert.That(host.States, Has.No.Member(IHost.States.Success).And.No.Member(IHost.States.Error))
    End Sub

    ''' <summary>After an attempt that fails part way, the next one sends the whole image.</summary>
    <Test()> _
    Public Sub SftpRetrySendsTheWholeImage()
        Dim host As RecordingHost = Nothing
        Dim sftp As IPlugin = Detached("SFTPSCP", host, "SFTPServer", "SFTPPort", "SFTPUsername", "SFTPPassword", "SFTPPath")
        host.Options("UseSCP") = False
        host.Options("KeyFile") = ""
        host.Options("SFTPUploadRetries") = 1
        Dim reports As Integer = 0
        ' The third Uploading report throws and fails the first try part way. Interlocked keeps
        ' the count exact across threads, and the count equals 3 only once, so later reports pass.
        host.OnUpload = Sub(state) If state = IHost.States.Uploading AndAlso Threading.Interlocked.Increment(reports) = 3 Then Throw New IOException("connection dropped")
        Dim image As MemoryStream = Data(300000)
        sftp.ProcessImage("retried.png", Nothing, image)
        Assert.That(host.States, Has.Member(IHost.States.Error).And.Member(IHost.States.Success))
        ' The stored file must equal all 300000 bytes, which holds only if the retry sent the
        ' stream from its beginning, not from where the failed try stopped.
        Assert.That(File.ReadAllBytes(Path.Combine(MyOptions("SFTPPath"), "retried.png")), [Is].EqualTo(image.ToArray))
    End Sub

    <Test()> _
    Public Sub SftpTestButtonPassesForAnExistingFolderAndWithOnlyAKey()
        Dim host As RecordingHost = Nothing
        Dim sftp As IPlugin = Detached("SFTPSCP", host, "SFTPServer", "SFTPPort", "SFTPUsername", "SFTPPassword", "SFTPPath", "SFTPUploadRetries")
        host.Options("UseSCP") = False
        host.Options("KeyFile") = ""
        Dim f As Form = Reflect.PluginForm(sftp, host)
        ' Revert is called after each change to the host's options so that the Test sees the new
        ' values.
        Reflect.Invoke(f, "Revert")
        ' Password login over SFTP to the existing upload folder.
        Assert.That(Reflect.Invoke(f, "SFTPSCPTest"), [Is].True)
        host.Options("SFTPPassword") = ""
        host.Options("KeyFile") = RelativeKey()
        host.Options("UseSCP") = True
        Reflect.Invoke(f, "Revert")
        ' Key-only login over SCP, with the password empty.
        Assert.That(Reflect.Invoke(f, "SFTPSCPTest"), [Is].True)
        host.Options("KeyFile") = ""
        Reflect.Invoke(f, "Revert")
        ' With neither a key nor a password, the Test must fail.
        Assert.That(Reflect.Invoke(f, "SFTPSCPTest"), [Is].False)
        host.Options("KeyFile") = RelativeKey()
        ' Two levels below a folder that does not exist, which the Test under SCP must report as a
        ' failure.
        host.Options("SFTPPath") = Path.Combine(MyOptions("SFTPPath"), "nope", "deeper")
        Reflect.Invoke(f, "Revert")
        Assert.That(Reflect.Invoke(f, "SFTPSCPTest"), [Is].False, "SCP, a folder that can't be made")
        f.Dispose()
    End Sub

    <Test()> _
    Public Sub BrowsedKeyPathIsMadeRelativeToTheProgram()
        Dim host As RecordingHost = Nothing
        Dim f As Form = Reflect.PluginForm(Detached("SFTPSCP", host), host)
        ' A key in a sibling folder gets a .. prefix, and one inside the folder gets its bare
        ' name. A key whose only shared root is / stays absolute.
        Assert.That(Reflect.Invoke(f, "relativePath", New DirectoryInfo("/opt/esn/bin"), New FileInfo("/opt/esn/keys/id_ed25519")), _
            [Is].EqualTo(".." & Path.DirectorySeparatorChar & "keys" & Path.DirectorySeparatorChar & "id_ed25519"))
        Assert.That(Reflect.Invoke(f, "relativePath", New DirectoryInfo("/opt/esn"), New FileInfo("/opt/esn/id_ed25519")), [Is].EqualTo("id_ed25519"))
        Assert.That(Reflect.Invoke(f, "relativePath", New DirectoryInfo("/opt/esn"), New FileInfo("/home/user/.ssh/id_ed25519")), [Is].EqualTo("/home/user/.ssh/id_ed25519"))
        f.Dispose()
    End Sub

#End Region
End Class
