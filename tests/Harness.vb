Imports System.IO
Imports System.Threading

<Assembly: Apartment(ApartmentState.STA)>

''' <summary>
''' Starts the program once, as Main does before its message loop, with a recording plugin enabled;
''' tests pump the program's messages while they wait.
''' </summary>
<SetUpFixture()> _
Public Class Harness
    Public Shared Recorder As RecordingPlugin
    ''' <summary>Folder of the FTP and SSH servers that tests/run.sh starts, and the SSH user's key.</summary>
    Public Shared ReadOnly Work As String = Environment.GetEnvironmentVariable("ESN_WORK")

    <OneTimeSetUp()> _
    Public Sub StartProgram()
        Program.Start()
        Recorder = New RecordingPlugin
        MyPlugins.Add(Recorder)
        MyPlugins.Enabled(Recorder) = True
    End Sub

    Public Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 15) As Boolean
        Dim until As DateTime = Now.AddSeconds(seconds)
        While Not condition() AndAlso Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return condition()
    End Function

    ''' <summary>Runs xdotool while the program keeps handling its messages.</summary>
    Public Shared Sub Xdotool(ByVal args As String)
        Using p As Process = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False})
            WaitFor(Function() p.HasExited)
        End Using
        WaitFor(Function() False, 1)
    End Sub

    ''' <summary>Sets the options for one test; the rest keep their values.</summary>
    Public Shared Sub SetOptions(ByVal ParamArray pairs() As Object)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            MyOptions(CStr(pairs(i))) = pairs(i + 1)
        Next
    End Sub

    Public Shared Function Plugin(ByVal name As String) As IPlugin
        Return MyPlugins.Find(Function(p) p.GetType.Name = name)
    End Function

    ''' <summary>Takes a capture of the given kind and waits for the recording plugin to get it.</summary>
    Public Shared Function Capture(ByVal what As Program.Capture, Optional ByVal gesture As String = Nothing) As RecordingPlugin.Shot
        Dim before As Integer = Recorder.Shots.Count
        StartCapture(what, False)
        If gesture IsNot Nothing Then
            WaitFor(Function() Application.OpenForms.OfType(Of AreaSelect).Any(Function(f) f.Visible))
            WaitFor(Function() False, 1)
            Xdotool(gesture)
        End If
        Assert.That(WaitFor(Function() Recorder.Shots.Count > before), "no capture reached the plugins")
        Return Recorder.Shots(Recorder.Shots.Count - 1)
    End Function
End Class

''' <summary>
''' A plugin that records what the program hands it.
''' </summary>
Public Class RecordingPlugin
    Implements IPlugin

    Public Class Shot
        Public Name As String
        Public Image As Bitmap
        Public Data() As Byte
    End Class

    Public Shots As New List(Of Shot)
    Public Aborts As Integer
    ''' <summary>Milliseconds each image takes, as a slow upload would.</summary>
    Public Delay As Integer
    ''' <summary>Images that came while another was still being processed.</summary>
    Public Overlaps As Integer
    Private running As Integer
    ''' <summary>Checks and downloads its own updates, each check taking Delay.</summary>
    Public Custom As Boolean
    Public Checks As Integer

    Public Sub ProcessImage(ByVal filename As String, ByVal image As Image, ByVal data As MemoryStream) Implements IPlugin.ProcessImage
        If Interlocked.Increment(running) > 1 Then Interlocked.Increment(Overlaps)
        Thread.Sleep(Delay)
        SyncLock Shots
            Shots.Add(New Shot With {.Name = filename, .Image = New Bitmap(image), .Data = data.ToArray})
        End SyncLock
        Interlocked.Decrement(running)
    End Sub

    Public Sub AbortUpload() Implements IPlugin.AbortUpload
        Aborts += 1
    End Sub

    Public Sub Bind(ByVal h As IHost) Implements IPlugin.Bind
    End Sub
    Public Sub ShowOptions() Implements IPlugin.ShowOptions
    End Sub
    Public ReadOnly Property Icon() As Image Implements IPlugin.Icon
        Get
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements IPlugin.Name
        Get
            Return "Recorder"
        End Get
    End Property
    Public ReadOnly Property Version() As Version Implements IPlugin.Version
        Get
            Return New Version(1, 0)
        End Get
    End Property
    Public ReadOnly Property Description() As String Implements IPlugin.Description
        Get
            Return "Records the captures."
        End Get
    End Property
    Public ReadOnly Property HasOptions() As Boolean Implements IPlugin.HasOptions
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property DefaultOptions() As String Implements IPlugin.DefaultOptions
        Get
            Return ""
        End Get
    End Property
    Public ReadOnly Property UpdateType() As IPlugin.UpdateTypes Implements IPlugin.UpdateType
        Get
            Return If(Custom, IPlugin.UpdateTypes.Custom, IPlugin.UpdateTypes.None)
        End Get
    End Property
    Public ReadOnly Property AutoUpdateManifest() As Uri Implements IPlugin.AutoUpdateManifest
        Get
            Return Nothing
        End Get
    End Property
    Public Function CustomAutoUpdateCheck() As IPlugin.UpdateCheckResult Implements IPlugin.CustomAutoUpdateCheck
        Interlocked.Increment(Checks)
        Thread.Sleep(Delay)
        Return IPlugin.UpdateCheckResult.Available
    End Function
    Public Function CustomAutoUpdateDownload() As IPlugin.UpdateResult Implements IPlugin.CustomAutoUpdateDownload
        Return IPlugin.UpdateResult.Success
    End Function
End Class

''' <summary>
''' A host that holds a plugin's options and records its upload reports, for the plugins' error
''' paths.
''' </summary>
Public Class RecordingHost
    Implements IHost

    Public Options As New Dictionary(Of String, Object)
    Public Reports As New List(Of KeyValuePair(Of IHost.States, String))
    ''' <summary>Called on every upload report, as a user's Cancel click would be.</summary>
    Public OnUpload As Action(Of IHost.States)
    ''' <summary>The progress of the last report.</summary>
    Public Progress As Double

    Public Sub New(ByVal plugin As IPlugin)
        For Each line As String In plugin.DefaultOptions.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Options(line.Split("="c)(0)) = line.Substring(line.IndexOf("="c) + 1)
        Next
        Options("CopyURLToClipboard") = False
        plugin.Bind(Me)
    End Sub

    Public Function States() As IHost.States()
        SyncLock Reports
            Return Reports.Select(Function(r) r.Key).ToArray
        End SyncLock
    End Function

    Public Sub UploadReport(ByVal state As IHost.States, ByVal title As String, ByVal body As String, ByVal progress As Double, ByVal close As Boolean) Implements IHost.UploadReport
        SyncLock Reports
            Reports.Add(New KeyValuePair(Of IHost.States, String)(state, body))
        End SyncLock
        Me.Progress = progress
        If OnUpload IsNot Nothing Then OnUpload(state)
    End Sub

    Public Property [Option](ByVal name As String) As Object Implements IHost.Option
        Get
            Return Options(name)
        End Get
        Set(ByVal value As Object)
            Options(name) = value
        End Set
    End Property

    Public Sub Notify(ByVal title As String, ByVal text As String, ByVal image As Image, ByVal balloonimage As ToolTipIcon) Implements IHost.Notify
    End Sub
    Public Function ComplexNotify(ByVal notification As Form, ByVal title As String, ByVal text As String, ByVal image As Image, ByVal balloonimage As ToolTipIcon, ByVal progress As Double, ByVal close As Boolean) As Form Implements IHost.ComplexNotify
        Return Nothing
    End Function
    Public Sub BeginOptionsUpdate() Implements IHost.BeginOptionsUpdate
    End Sub
    Public Sub EndOptionsUpdate() Implements IHost.EndOptionsUpdate
    End Sub
End Class

''' <summary>
''' Reads and writes the private members of the program's and plugins' forms.
''' </summary>
Public Module Reflect
    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public

    Public Function Member(ByVal o As Object, ByVal name As String) As Object
        Dim p As Reflection.PropertyInfo = o.GetType.GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(o, Nothing)
        Return o.GetType.GetField(name, Flags).GetValue(o)
    End Function

    Public Function Invoke(ByVal o As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return o.GetType.GetMethod(name, Flags).Invoke(o, args)
    End Function

    ''' <summary>A plugin's options form, made as its ShowOptions makes it.</summary>
    Public Function PluginForm(ByVal plugin As IPlugin, ByVal host As IHost) As Form
        Return Activator.CreateInstance(plugin.GetType.Assembly.GetType(plugin.GetType.Namespace & ".fOptions"), host)
    End Function
End Module
