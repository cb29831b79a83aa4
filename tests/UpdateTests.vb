Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Update checks of the program and the plugins, against a small HTTP server on 127.0.0.1 that
''' stands as the machine's proxy, so the addresses the code names are answered here.
''' </summary>
Public Class UpdateTests

    ''' <summary>Answers GET requests from Files by path, 404 otherwise.</summary>
    Private Class Server
        Public Files As New Dictionary(Of String, Byte())
        ''' <summary>
        ''' Keyed by the absolute URL path, such as "/update/esn.xml"; tests fill it before they
        ''' start a request, and ClearFiles empties it before each test.
        ''' </summary>
        Private listener As New TcpListener(IPAddress.Loopback, 0)

        Public Sub New()
            listener.Start()
            Dim t As New Thread(AddressOf Serve)
            ' A background thread ends with the test process instead of keeping it alive, since
            ' Serve loops forever.
            t.IsBackground = True
            t.Start()
        End Sub

        Public ReadOnly Property Address() As String
            Get
                Return "http://127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port & "/"
            End Get
        End Property

        ''' <summary>
        ''' Handles one connection at a time: it reads the request line, skips the headers up to the
        ''' blank line, answers from Files and closes the connection.
        ''' </summary>
        Private Sub Serve()
            Do
                Using client As TcpClient = listener.AcceptTcpClient, s As NetworkStream = client.GetStream
                    Dim reader As New StreamReader(s)
                    ' The second token of the request line is the target. A request sent through a
                    ' proxy carries a full URL here; a direct request carries only a path.
                    Dim target As String = reader.ReadLine.Split(" "c)(1)
                    While reader.ReadLine <> ""
                    End While
                    Dim body() As Byte = Nothing
                    Files.TryGetValue(New Uri(New Uri(Address), target).AbsolutePath, body)
                    ' Content-Length (0 for a 404) and "Connection: close" tell the client where
                    ' the body ends, because each connection carries just one response.
                    Dim head() As Byte = Text.Encoding.ASCII.GetBytes(If(body Is Nothing, "HTTP/1.1 404 Not Found", "HTTP/1.1 200 OK") & _
                        vbCrLf & "Content-Length: " & If(body Is Nothing, 0, body.Length) & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                    s.Write(head, 0, head.Length)
                    If body IsNot Nothing Then s.Write(body, 0, body.Length)
                End Using
            Loop
        End Sub
    End Class

    ''' <summary>
    ''' Shared, so one server and one port serve every test in the class.
    ''' </summary>
    Private Shared web As Server

    <OneTimeSetUp()> _
    Public Sub StartServer()
        web = New Server
        ' With bypass on local set, requests to named hosts go to the server, while a loopback
        ' address such as the one in ServerDownFailsTheCheck is not sent to the proxy.
        WebRequest.DefaultWebProxy = New WebProxy(web.Address, True)
    End Sub

    ''' <summary>Updaters made here report on this thread, as the program's do on its UI thread.</summary>
    <SetUp()> _
    Public Sub ClearFiles()
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        ' An empty Files means a manifest left by an earlier test can't answer this one.
        web.Files.Clear()
    End Sub

    Private Shared Sub Manifest(ByVal name As String, ByVal version As String, ByVal file As String)
        ' The url element may be a bare file name, which the tests serve beside the manifest under
        ' "/update/", or a full URL on another host.
        web.Files("/update/" & name) = Text.Encoding.UTF8.GetBytes("<update><version>" & version & "</version><url>" & file & "</url></update>")
    End Sub

    ''' <summary>Runs an update of the given manifest and returns the states it reported.</summary>
    Private Shared Function Run(ByVal u As Updater, ByVal url As String, Optional ByVal abort As Boolean = False) As List(Of Updater.ReportStates)
        Dim states As New List(Of Updater.ReportStates)
        ' The handler is attached before Update, so the first state is not missed.
        AddHandler u.StatusChanged, Sub(sender, e) states.Add(e.State)
        u.UpdateURL = New Uri(url)
        u.CurrentVersion = New Version(1, 0, 0, 0)
        If u.LocalDirectory Is Nothing Then u.LocalDirectory = Path.GetTempPath
        u.Update(False)
        ' Abort follows Update(False) at once, so it lands while the check is still running.
        If abort Then u.Abort()
        ' Every case here, including failure and abort, is expected to end by reporting Complete.
        Assert.That(Harness.WaitFor(Function() states.Contains(Updater.ReportStates.Complete)), "the update never completed")
        Return states
    End Function

    <Test()> _
    Public Sub NewerProgramIsDownloadedAndTheButtonStaysOffUntilRestart()
        Manifest("esn.xml", "9.0.0.0", "esn-setup.txt")
        web.Files("/update/esn-setup.txt") = Text.Encoding.UTF8.GetBytes("setup")
        Dim done As Boolean = False
        AddHandler MyPluginUpdate.Complete, Sub(s, e) done = True
        Dim f As fOptions = MyOptionsForm
        f.Show()
        ' Clicking the button checks the program first; the wait below relies on the plugin check
        ' following it.
        f.bUpdate.PerformClick()
        Assert.That(Harness.WaitFor(Function() done, 30), "the plugins were not checked after the program")
        Assert.That(MyUpdate.RestartForUpdate)
        Assert.That(File.ReadAllText(MyUpdate.DownloadedFile), [Is].EqualTo("setup"))
        Assert.That(f.bUpdate.Enabled, [Is].False)
        f.Hide()
    End Sub

    <Test()> _
    Public Sub NewerPluginReplacesItsFileAndTheOldOneGoesOnTheNextLoad()
        Dim ftp As IPlugin = Harness.Plugin("FTP")
        Dim dll As String = New Uri(ftp.GetType.Assembly.CodeBase).LocalPath
        ' This manifest points at another host, but the proxy serves the file by its path from
        ' Files.
        Manifest("esn_ftp.xml", "9.0.0.0", "http://downloads.example/LANVIREXEasyScreenshotNETPlugins.FTP.dll")
        web.Files("/LANVIREXEasyScreenshotNETPlugins.FTP.dll") = File.ReadAllBytes(dll)
        Dim done As Boolean = False
        AddHandler MyPluginUpdate.Complete, Sub(s, e) done = True
        MyPluginUpdate.Update()
        Assert.That(Harness.WaitFor(Function() done, 30), "the plugin update never completed")
        ' The old assembly is kept beside the new one under a ".deleteme" name, and LoadNewPlugins
        ' removes that copy.
        Assert.That(File.Exists(dll & ".deleteme"))
        Assert.That(File.ReadAllBytes(dll), [Is].EqualTo(web.Files("/LANVIREXEasyScreenshotNETPlugins.FTP.dll")))
        MyPlugins.LoadNewPlugins()
        Assert.That(File.Exists(dll & ".deleteme"), [Is].False)
    End Sub

    ''' <summary>
    ''' Two plugins that check and download themselves: the second starts once the first has ended,
    ''' and an Abort during its check throws nothing.
    ''' </summary>
    <Test()> _
    Public Sub CustomPluginUpdatesRunOneAfterAnother()
        ' The one-second delay keeps the second plugin's check running long enough for the Abort
        ' below to land during it.
        Dim second As New RecordingPlugin With {.Custom = True, .Delay = 1000}
        MyPlugins.Add(second)
        Harness.Recorder.Custom = True
        Try
            Dim done As Boolean = False
            AddHandler MyPluginUpdate.Complete, Sub(s, e) done = True
            MyPluginUpdate.Update()
            Assert.That(Harness.WaitFor(Function() second.Checks = 1, 30), "the second plugin was not checked")
            MyPluginUpdate.Abort()
            Assert.That(Harness.WaitFor(Function() done, 30), "the plugin updates never completed")
            ' The first plugin was checked exactly once, so the chain did not repeat or restart
            ' it.
            Assert.That(Harness.Recorder.Checks, [Is].EqualTo(1))
        Finally
            ' Restores the shared plugin list and recorder so later tests see them unchanged.
            Harness.Recorder.Custom = False
            MyPlugins.Remove(second)
        End Try
    End Sub

    <TestCase("1.0.0.0"), TestCase("0.9")> _
    Public Sub SameOrOlderVersionIsNoUpdate(ByVal version As String)
        Manifest("esn.xml", version, "esn-setup.txt")
        Dim u As New Updater
        Dim states = Run(u, "http://www.lanvirex.net/update/esn.xml")
        ' Only check states appear, so no download was attempted.
        Assert.That(states, [Is].EqualTo(New Updater.ReportStates() {Updater.ReportStates.Checking, Updater.ReportStates.CheckComplete, Updater.ReportStates.Complete}))
        Assert.That(u.DownloadedFile, [Is].Null)
    End Sub

    <Test()> _
    Public Sub ServerDownFailsTheCheck()
        ' Nothing listens on port 1, so the manifest request fails to connect.
        Dim states = Run(New Updater, "http://127.0.0.1:1/update/esn.xml")
        Assert.That(states, Has.Member(Updater.ReportStates.CheckFailed))
    End Sub

    <Test()> _
    Public Sub ExistingFileIsRenamedWithTheSuffix()
        ' A fresh random directory keeps the existing file and its renamed copy apart from other
        ' tests.
        Dim dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, Path.GetRandomFileName)).FullName
        File.WriteAllText(Path.Combine(dir, "tool.bin"), "old")
        Manifest("tool.xml", "2.0", "tool.bin")
        web.Files("/update/tool.bin") = Text.Encoding.UTF8.GetBytes("new")
        Dim u As New Updater With {.LocalDirectory = dir, .ExistingLocalFileRenameSuffix = ".bak", .RunAfterDownload = False}
        Dim states = Run(u, "http://www.lanvirex.net/update/tool.xml")
        Assert.That(states, Has.Member(Updater.ReportStates.UpdateComplete))
        Assert.That(File.ReadAllText(Path.Combine(dir, "tool.bin")), [Is].EqualTo("new"))
        Assert.That(File.ReadAllText(Path.Combine(dir, "tool.bin.bak")), [Is].EqualTo("old"))
    End Sub

    <Test()> _
    Public Sub AbortStopsTheUpdate()
        Manifest("esn.xml", "9.0.0.0", "esn-setup.txt")
        web.Files("/update/esn-setup.txt") = Text.Encoding.UTF8.GetBytes("setup")
        Dim u As New Updater
        Dim states = Run(u, "http://www.lanvirex.net/update/esn.xml", True)
        ' An Abort during the check is reported as CheckAborted, and no update completes.
        Assert.That(states, Has.Member(Updater.ReportStates.CheckAborted))
        Assert.That(states, Has.No.Member(Updater.ReportStates.UpdateComplete))
    End Sub
End Class
