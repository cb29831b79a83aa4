Imports System.IO
Imports System.Net
Imports System.Reflection

''' <summary>
''' Uploads each captured image to ftp://FTPServer:FTPPort/FTPPath/filename, reporting connection,
''' progress, success or error to the host, with UploadRetries more tries after a failed one.
''' </summary>
Public Class FTP
    Implements IPlugin

    Private fi As FileInfo
    Private fvi As FileVersionInfo
    Private _host As IHost
    ''' <summary>
    ''' The request in flight, kept in a field so that AbortUpload, called apart from the upload,
    ''' can abort it; each try in UploadFile replaces it.
    ''' </summary>
    Private req As FtpWebRequest
    ''' <summary>
    ''' Set by AbortUpload and cleared when each ProcessImage starts, so the retry loop can tell an
    ''' aborted transfer from a failed one.
    ''' </summary>
    Private aborted As Boolean

    Public Sub New()
        ' CodeBase is a URI; LocalPath turns it into a file path for the version and icon lookups.
        fi = New FileInfo(New Uri(Assembly.GetExecutingAssembly.CodeBase).LocalPath)
        fvi = FileVersionInfo.GetVersionInfo(fi.FullName)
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
        aborted = False
        ' Negative settings are clamped to zero, so there is always at least one try; the loop
        ' runs retries + 1 times, e.g. 2 gives three tries.
        Dim retries As Integer = Math.Max(0, CInt(_host.Option("UploadRetries")))
        For i As Integer = 0 To retries
            Try
                UploadFile(filename, data)
                ' A successful upload leaves the loop at once, so no further tries are made.
                Exit For
            Catch ex As Exception
                ' An abort ends the loop without an error report, since AbortUpload has already
                ' reported the abort.
                If aborted Then Exit For
                ' Every failed try that was not aborted is reported, so with retries the host may
                ' see several error reports for one image.
                _host.UploadReport(IHost.States.Error, "Error Uploading Image", ex.Message, -1, True)
            End Try
        Next
    End Sub

    Private Sub UploadFile(ByVal filename As String, ByVal data As MemoryStream)
        Dim path As String = CStr(_host.Option("FTPPath"))
        ' The trailing slash makes the file name its own path segment, e.g. "shots" and "a.png"
        ' give "shots/a.png".
        If Not path.EndsWith("/") Then path &= "/"
        Dim ub As New UriBuilder(Uri.UriSchemeFtp, CStr(_host.Option("FTPServer")), CInt(_host.Option("FTPPort")), path & filename)
        Dim link As String = ub.Uri.ToString
        ' With CopyURLToClipboard, the link reported to the host is the HTTP address instead:
        ' HTTPPath with trailing slashes trimmed, one slash, then the file name.
        If CBool(_host.Option("CopyURLToClipboard")) Then link = CStr(_host.Option("HTTPPath")).TrimEnd("/"c) & "/" & filename

        _host.UploadReport(IHost.States.Connecting, "Image Uploading", "Connecting to server...", 0, False)
        ' The request is stored before any data is sent, so an abort can reach it during the
        ' transfer.
        req = CType(WebRequest.Create(ub.Uri), FtpWebRequest)
        req.Credentials = New NetworkCredential(CStr(_host.Option("FTPUsername")), CStr(_host.Option("FTPPassword")))
        req.KeepAlive = False
        req.Method = WebRequestMethods.Ftp.UploadFile
        req.UsePassive = CBool(_host.Option("FTPPassive"))
        ' Timeout is kept in seconds, and FtpWebRequest takes milliseconds, e.g. 30 becomes 30000.
        req.Timeout = CInt(_host.Option("Timeout")) * 1000
        req.ContentLength = data.Length

        Dim buffer(8191) As Byte
        ' Rewinding lets a retry resend the image from the start, wherever an earlier try left the
        ' position.
        data.Position = 0
        Using s As Stream = req.GetRequestStream()
            Do
                Dim n As Integer = data.Read(buffer, 0, buffer.Length)
                If n = 0 Then Exit Do
                s.Write(buffer, 0, n)
                ' Progress is the share of bytes read so far, e.g. 8192 of 32768 gives 0.25. An
                ' empty stream exits before this line, so there is no division by zero.
                _host.UploadReport(IHost.States.Uploading, "Image Uploading", link, data.Position / data.Length, False)
            Loop
        End Using
        ' The upload is only complete once the server answers; errors raised here propagate to
        ' ProcessImage's retry loop.
        req.GetResponse().Close()
        _host.UploadReport(IHost.States.Success, "Image Uploaded", link, 1, True)
    End Sub

    Public Sub ShowOptions() Implements IPlugin.ShowOptions
        Using f As New fOptions(_host)
            f.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Aborts the transfer in progress; the upload ends without further tries.
    ''' </summary>
    Public Sub AbortUpload() Implements IPlugin.AbortUpload
        ' The flag is set before aborting, so the exception that unwinds UploadFile is recognised
        ' as an abort.
        aborted = True
        Try
            If req IsNot Nothing Then req.Abort()
        Catch ex As WebException
            ' Mono throws once all the data is written; the request is aborted all the same.
        End Try
        _host.UploadReport(IHost.States.Abort, "Image Upload Aborted", "", -1, True)
    End Sub

    Public ReadOnly Property AutoUpdateManifest() As System.Uri Implements IPlugin.AutoUpdateManifest
        Get
            Return New Uri("http://www.lanvirex.net/update/esn_ftp.xml")
        End Get
    End Property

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
