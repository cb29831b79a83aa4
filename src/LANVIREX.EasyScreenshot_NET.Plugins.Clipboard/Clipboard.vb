' Puts each finished screenshot on the clipboard for the host. ProcessImage builds one DataObject
' that can hold three things: the upload URL or local path as text, the image, and the raw stream
' when its first bytes match pngheader. It then sets that object on the UI thread captured at
' construction. Name, Description, Version and Icon come from this assembly's own file. Bind must
' run before ProcessImage or ShowOptions, because both use the stored host.
Imports System.IO
Imports System.Windows.Forms
Imports LANVIREX.EasyScreenshot_NET
Imports LANVIREX.EasyScreenshot_NET.Plugins
Imports System.Reflection

Public Class Clipboard
    Implements IPlugin

    Private fi As FileInfo
    ''' <summary>
    ''' Version data of the plugin's own file, backing Name, Description and Version.
    ''' </summary>
    Private fvi As FileVersionInfo
    ''' <summary>
    ''' The program's UI thread, which makes the plugins. The images come on a thread of their own,
    ''' and Mono's clipboard is safe only on the thread that runs the message loop.
    ''' </summary>
    Private ui As Threading.SynchronizationContext = Threading.SynchronizationContext.Current

    Public Sub New()
        ' CodeBase is a URI, so Uri.LocalPath turns it into a file path, which is reused by every
        ' Icon read.
        fi = New FileInfo(New Uri(Assembly.GetExecutingAssembly.CodeBase).LocalPath)
        fvi = FileVersionInfo.GetVersionInfo(fi.FullName)
    End Sub

    Private _host As IHost
    Public Sub Bind(ByVal h As IHost) Implements IPlugin.Bind
        _host = h
    End Sub

    ReadOnly Property Icon() As System.Drawing.Image Implements IPlugin.Icon
        Get
            ' Using disposes the extracted icon, but ToBitmap makes a separate bitmap, so the
            ' returned image stays valid; each read makes a new one.
            Using ico As System.Drawing.Icon = System.Drawing.Icon.ExtractAssociatedIcon(fi.FullName)
                Return ico.ToBitmap
            End Using
        End Get
    End Property

    ReadOnly Property Name() As String Implements IPlugin.Name
        Get
            Return fvi.FileDescription
        End Get
    End Property

    ReadOnly Property Version() As System.Version Implements IPlugin.Version
        Get
            ' Built from the four file-version parts, e.g. parts 1, 2, 3, 4 give 1.2.3.4.
            Return New Version(fvi.FileMajorPart, fvi.FileMinorPart, fvi.FileBuildPart, fvi.FilePrivatePart)
        End Get
    End Property

    ReadOnly Property Description() As String Implements IPlugin.Description
        Get
            Return fvi.Comments
        End Get
    End Property

    ReadOnly Property HasOptions() As Boolean Implements IPlugin.HasOptions
        Get
            Return True
        End Get
    End Property

    ReadOnly Property DefaultOptions() As String Implements IPlugin.DefaultOptions
        Get
            Return My.Resources.defaults
        End Get
    End Property

    Private pngheader() As Byte = {&H89, &H50, &H4E, &H47, &HD, &HA, &H1A, &HA}
    Public Sub ProcessImage(ByVal filename As String, ByVal image As System.Drawing.Image, ByVal data As System.IO.MemoryStream) Implements IPlugin.ProcessImage
        Dim dob As New DataObject

        ' URL wins over filename: with both options on, only HTTPPath & filename is set. The text
        ' is plain concatenation, so "base/" and "shot.png" give "base/shot.png". A filename is
        ' copied only when Path is set.
        If _host.Option("CopyURLToClipboard") Then
            dob.SetText(_host.Option("HTTPPath") & filename)
        ElseIf _host.Option("CopyFilenameToClipboard") Then
            If Not _host.Option("Path") Is Nothing Then
                dob.SetText(_host.Option("Path") & filename)
            End If
        End If

        If _host.Option("CopyImageToClipboard") Then
            dob.SetImage(image)
            If data.Length >= 8 Then
                Dim header(0 To 7) As Byte
                ' Reads the next 8 bytes from the current position, then seeks back, so the stream
                ' given to SetData starts where the caller left it.
                data.Read(header, 0, 8)
                data.Seek(-8, SeekOrigin.Current)

                Dim isPng As Boolean = True
                For i As Byte = 0 To 7
                    If pngheader(i) <> header(i) Then
                        isPng = False
                        Exit For
                    End If
                Next
                ' Only a full 8-byte match adds the raw stream under the "PNG" format beside the
                ' bitmap; other encodings get only the bitmap.
                If isPng Then
                    dob.SetData("PNG", False, data)
                End If
            End If
        End If

        Try
            ' Send blocks until the clipboard call returns on the UI context, so dob and data are
            ' not used after this method ends. True asks that the data remain after the process
            ' exits.
            ui.Send(Sub(state) System.Windows.Forms.Clipboard.SetDataObject(dob, True), Nothing)
        Catch
        End Try
    End Sub

    Public Sub ShowOptions() Implements IPlugin.ShowOptions
        Using f As New fOptions(_host)
            f.ShowDialog()
        End Using
    End Sub

    Public Sub AbortUpload() Implements IPlugin.AbortUpload
    End Sub

    ReadOnly Property AutoUpdateManifest() As System.Uri Implements IPlugin.AutoUpdateManifest
        Get
            Return New Uri("http://www.lanvirex.net/update/esn_clipboard.xml")
        End Get
    End Property

    Public Function CustomAutoUpdateCheck() As IPlugin.UpdateCheckResult Implements IPlugin.CustomAutoUpdateCheck
        Return IPlugin.UpdateCheckResult.NotAvailable
    End Function

    Public Function CustomAutoUpdateDownload() As IPlugin.UpdateResult Implements IPlugin.CustomAutoUpdateDownload
        Return IPlugin.UpdateResult.Success
    End Function

    ReadOnly Property UpdateType() As IPlugin.UpdateTypes Implements IPlugin.UpdateType
        Get
            Return IPlugin.UpdateTypes.Manifest
        End Get
    End Property

End Class
