' Uploads each captured image to a server over SFTP or SCP, as a plugin that the host binds,
' configures through its options and hands images to. ProcessImage passes the file name and stream
' to a background worker and blocks until it finishes. The worker calls UploadFile up to
' SFTPUploadRetries + 1 times. Each attempt builds a new client in the shared ssh field, hooks its
' transfer events, connects, writes the stream and detaches the handlers. AbortUpload only flags
' cancellation, which the connect check and the start and progress handlers then act on; Bind must
' run first, since every option and report goes through the host.
Option Explicit On
Option Infer On

Imports System.IO
Imports System.Reflection
Imports System.ComponentModel
Imports System.Threading

Imports System.Drawing

Imports Tamir.SharpSsh

Public Class SFTPSCP
    Implements IPlugin

    Private fi As FileInfo

    Private fvi As FileVersionInfo

    Private _host As IHost

    ''' <summary>
    ''' Client for the attempt in progress; UploadFile sets it and every path out of an attempt
    ''' resets it to Nothing, so the handlers and the catch block act on the current connection.
    ''' </summary>
    Private ssh As SshTransferProtocolBase = Nothing
    ''' <summary>
    ''' Set before Put so the transfer handlers can report it as the image's address.
    ''' </summary>
    Private link As Uri

    ''' <summary>
    ''' Kept so that UploadFile and the transfer handlers, which are not passed the event args, can
    ''' set Cancel; Cancel also marks that Abort was already reported.
    ''' </summary>
    Private args As DoWorkEventArgs

    Sub New()
        ' The plugin's own assembly file, found from its code base URI, supplies the icon and,
        ' through its version resource, the name, version and description.
        fi = New FileInfo(New Uri(Assembly.GetExecutingAssembly.CodeBase).LocalPath)
        fvi = FileVersionInfo.GetVersionInfo(fi.FullName)

        bwUpload.WorkerReportsProgress = False
        ' Progress goes to the host through UploadReport, not ReportProgress; cancellation is
        ' needed for AbortUpload.
        bwUpload.WorkerSupportsCancellation = True
    End Sub

    Public Sub Bind(ByVal h As IHost) Implements IPlugin.Bind
        _host = h
    End Sub

    Public ReadOnly Property Icon() As System.Drawing.Image Implements IPlugin.Icon
        Get
            Using ico As System.Drawing.Icon = System.Drawing.Icon.ExtractAssociatedIcon(fi.FullName)
                Return ico.ToBitmap
            End Using
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IPlugin.Name
        Get
            Return fvi.FileDescription
        End Get
    End Property

    Public ReadOnly Property Version() As System.Version Implements IPlugin.Version
        Get
            Return New Version(fvi.FileMajorPart, fvi.FileMinorPart, fvi.FileBuildPart, fvi.FilePrivatePart)
        End Get
    End Property

    Public ReadOnly Property Description() As String Implements IPlugin.Description
        Get
            Return fvi.Comments
        End Get
    End Property

    Public ReadOnly Property HasOptions() As Boolean Implements IPlugin.HasOptions
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property DefaultOptions() As String Implements IPlugin.DefaultOptions
        Get
            Return My.Resources.defaults
        End Get
    End Property

    Public Sub ProcessImage(ByVal filename As String, ByVal image As System.Drawing.Image, ByVal data As System.IO.MemoryStream) Implements IPlugin.ProcessImage
        ' DoWork unpacks the array by index: 0 is the file name, 1 the stream.
        bwUpload.RunWorkerAsync(New Object() {filename, data})

        ' Polls every 100 ms, so ProcessImage returns only after a success, a cancel or the last
        ' failed attempt.
        While bwUpload.IsBusy
            Thread.Sleep(100)
        End While
    End Sub

    Private WithEvents bwUpload As New BackgroundWorker

    Private Sub bwUpload_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwUpload.DoWork
        args = e

        ' The option counts extra tries: 2 runs i = 0, 1, 2, three attempts; a negative value
        ' becomes 0, one attempt.
        Dim retries = CInt(_host.Option("SFTPUploadRetries"))

        If retries < 0 Then retries = 0

        For i = 0 To retries
            Try
                UploadFile(CStr(e.Argument(0)), DirectCast(e.Argument(1), MemoryStream))
                ' UploadFile also returns normally after a cancel at the connect check, so a
                ' cancel ends the retries too.
                Exit For
            Catch ex As Exception
                ' Each failed attempt is reported. Its connection is then closed and its handlers
                ' detached, so the old client sends no more reports into the next attempt.
                _host.UploadReport(IHost.States.Error, "Error Uploading Image", ex.Message, -1, True)
                If Not ssh Is Nothing Then
                    ssh.Close()
                    RemoveHandler ssh.OnTransferStart, AddressOf ssh_OnTransferStart
                    RemoveHandler ssh.OnTransferProgress, AddressOf ssh_OnTransferProgress
                    RemoveHandler ssh.OnTransferEnd, AddressOf ssh_OnTransferEnd
                End If
                ssh = Nothing
            End Try
        Next
    End Sub

    Private Sub UploadFile(ByVal filename As String, ByVal ms As IO.MemoryStream)
        Dim remoteFile As String
        Dim keyfile As String
        Dim password As String

        Dim urlMethod As String

        ' UseSCP chooses both the client type and the scheme used for the fallback link.
        If CBool(_host.Option("UseSCP")) Then
            ssh = New Scp(CStr(_host.Option("SFTPServer")), CStr(_host.Option("SFTPUsername")))
            urlMethod = "scp"
        Else
            ssh = New Sftp(CStr(_host.Option("SFTPServer")), CStr(_host.Option("SFTPUsername")))
            urlMethod = "sftp"
        End If

        AddHandler ssh.OnTransferStart, AddressOf ssh_OnTransferStart
        AddHandler ssh.OnTransferProgress, AddressOf ssh_OnTransferProgress
        AddHandler ssh.OnTransferEnd, AddressOf ssh_OnTransferEnd

        _host.UploadReport(IHost.States.Connecting, "Image Uploading", "Connecting to server...", 0, False)

        password = CStr(_host.Option("SFTPPassword"))
        ' An empty password option leaves the client's password as it is.
        If password <> "" Then
            ssh.Password = password
        End If

        keyfile = CStr(_host.Option("KeyFile"))
        If keyfile <> "" Then
            ' A relative KeyFile resolves against the host executable's folder; a rooted one stays
            ' unchanged, since Path.Combine then returns the second path.
            ssh.AddIdentityFile(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Windows.Forms.Application.ExecutablePath), keyfile))
        End If

        ssh.Connect(CInt(_host.Option("SFTPPort")))

        ' Abort is reported only if no handler has already set args.Cancel, so it is sent once.
        If bwUpload.CancellationPending Then
            If args.Cancel = False Then _host.UploadReport(IHost.States.Abort, "Image Upload Aborted", "", -1, True)
            args.Cancel = True
            ssh.Close()
            RemoveHandler ssh.OnTransferStart, AddressOf ssh_OnTransferStart
            RemoveHandler ssh.OnTransferProgress, AddressOf ssh_OnTransferProgress
            RemoveHandler ssh.OnTransferEnd, AddressOf ssh_OnTransferEnd
            ssh = Nothing
            Exit Sub
        End If

        remoteFile = CStr(_host.Option("SFTPPath")) 'folder
        ' SFTPPath "uploads" or "uploads/" with filename "a.png" both give "uploads/a.png".
        If Not remoteFile.EndsWith("/") Then remoteFile = remoteFile & "/"
        remoteFile = remoteFile & filename         'file

        If CBool(_host.Option("CopyURLToClipboard")) Then
            link = New Uri(CStr(_host.Option("HTTPPath")).TrimEnd("/"c) & "/" & filename)
        Else
            link = New UriBuilder(urlMethod, ssh.Host, ssh.Port, remoteFile).Uri
        End If

        ' Each attempt sends the whole image, from the stream's start.
        ms.Position = 0
        ' Put raises the start, progress and end events handled below.
        ssh.Put(ms, remoteFile)
        ssh.Close()

        RemoveHandler ssh.OnTransferStart, AddressOf ssh_OnTransferStart
        RemoveHandler ssh.OnTransferProgress, AddressOf ssh_OnTransferProgress
        RemoveHandler ssh.OnTransferEnd, AddressOf ssh_OnTransferEnd
        ssh = Nothing
    End Sub

    Private Sub ssh_OnTransferStart(ByVal src As String, ByVal dst As String, ByVal transferredBytes As Integer, ByVal totalBytes As Integer, ByVal message As String)
        ' A pending cancel stops the client and reports Abort only the first time, when
        ' args.Cancel is still False.
        If bwUpload.CancellationPending Then
            If args.Cancel = False Then
                ssh.Cancel()
                _host.UploadReport(IHost.States.Abort, "Image Upload Aborted", "", -1, True)
            End If
            args.Cancel = True
            Exit Sub
        End If
        ' The Integer `/` in VB yields a Double, so 512 of 2048 bytes reports 0.25; a zero total
        ' gives NaN or infinity rather than an error.
        _host.UploadReport(IHost.States.Uploading, "Image Uploading", link.ToString, transferredBytes / totalBytes, False)
    End Sub

    Private Sub ssh_OnTransferProgress(ByVal src As String, ByVal dst As String, ByVal transferredBytes As Integer, ByVal totalBytes As Integer, ByVal message As String)
        ' Same cancel handling as at transfer start, checked on every progress event.
        If bwUpload.CancellationPending Then
            If args.Cancel = False Then
                ssh.Cancel()
                _host.UploadReport(IHost.States.Abort, "Image Upload Aborted", "", -1, True)
            End If
            args.Cancel = True
            Exit Sub
        End If
        _host.UploadReport(IHost.States.Uploading, "Image Uploading", link.ToString, transferredBytes / totalBytes, False)
    End Sub

    Private Sub ssh_OnTransferEnd(ByVal src As String, ByVal dst As String, ByVal transferredBytes As Integer, ByVal totalBytes As Integer, ByVal message As String)
        ' With a cancel pending no success is reported, so an aborted upload never shows as done.
        If bwUpload.CancellationPending Then Exit Sub
        _host.UploadReport(IHost.States.Success, "Image Uploaded", link.ToString, 1, True)
    End Sub

    Public Sub ShowOptions() Implements IPlugin.ShowOptions
        ' The dialog is shown modally and disposed when it closes.
        Using o As fOptions = New fOptions(_host)
            o.ShowDialog()
        End Using
    End Sub

    Public Sub AbortUpload() Implements IPlugin.AbortUpload
        ' Only requests cancellation; the worker acts on it at the connect check or in the start
        ' and progress handlers.
        bwUpload.CancelAsync()
    End Sub

    Public ReadOnly Property AutoUpdateManifest() As System.Uri Implements IPlugin.AutoUpdateManifest
        Get
            Return New Uri("http://www.lanvirex.net/update/esn_sftpscp.xml")
        End Get
    End Property

    ''' <summary>
    ''' UpdateType selects manifest updates, so the custom check reports none available and the
    ''' custom download reports failure.
    ''' </summary>
    Public Function CustomAutoUpdateCheck() As IPlugin.UpdateCheckResult Implements IPlugin.CustomAutoUpdateCheck
        Return IPlugin.UpdateCheckResult.NotAvailable
    End Function

    Public Function CustomAutoUpdateDownload() As IPlugin.UpdateResult Implements IPlugin.CustomAutoUpdateDownload
        Return IPlugin.UpdateResult.Failure
    End Function

    Public ReadOnly Property UpdateType() As IPlugin.UpdateTypes Implements IPlugin.UpdateType
        Get
            Return IPlugin.UpdateTypes.Manifest
        End Get
    End Property
End Class
