Imports System.IO
Imports System.Net
Imports LANVIREX.EasyScreenshot_NET.Plugins

Public Class fOptions
    Private _host As IHost

    Sub New(ByVal h As IHost)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _host = h
        ' The icon comes from the file of the assembly holding this form, found through its
        ' CodeBase URI.
        Icon = Icon.ExtractAssociatedIcon(New FileInfo( _
            New Uri(System.Reflection. _
            Assembly.GetExecutingAssembly().CodeBase). _
            LocalPath).FullName)
        ec.Allow()
    End Sub

    ' Hide the base method so that it reverts the form to the values got from the plugin
    Shadows Function ShowDialog() As DialogResult
        ' Reverting first discards edits left from an earlier cancelled showing and starts with OK
        ' disabled.
        Revert()
        Return MyBase.ShowDialog()
    End Function

    ' Revert the form to the values got from the plugin
    Private Sub Revert()
        ' Each assignment below raises a Changed handler, and ItemChanged only enables OK when
        ' ec.EventsAllowed() is true.
        ec.Block()
        tbServer.Text = CType(_host.Option("FTPServer"), String)
        ' Assigning a NumericUpDown value outside its range (port 0 to 65535, retries 0 to 99,
        ' timeout 1 to 1000) throws ArgumentOutOfRangeException.
        nPort.Value = CType(_host.Option("FTPPort"), Decimal)

        tbUsername.Text = CType(_host.Option("FTPUsername"), String)
        tbPassword.Text = CType(_host.Option("FTPPassword"), String)
        tbServerPath.Text = CType(_host.Option("FTPPath"), String)

        cbFTPPassive.Checked = CType(_host.Option("FTPPassive"), Boolean)
        nudRetry.Value = CType(_host.Option("UploadRetries"), Decimal)
        nudTimeout.Value = CType(_host.Option("Timeout"), Decimal)

        bOK.Enabled = False
        bCancel.Text = "Close"
        ec.Allow()
    End Sub

    ' Applies the options that are changed to the plugin
    Private Sub Apply()
        ' Update the options
        _host.BeginOptionsUpdate()
        _host.Option("FTPServer") = tbServer.Text
        _host.Option("FTPPort") = nPort.Value

        _host.Option("FTPUsername") = tbUsername.Text
        _host.Option("FTPPassword") = tbPassword.Text
        _host.Option("FTPPath") = tbServerPath.Text

        _host.Option("FTPPassive") = cbFTPPassive.Checked
        _host.Option("UploadRetries") = nudRetry.Value
        _host.Option("Timeout") = nudTimeout.Value
        _host.EndOptionsUpdate()

        ' Nothing is pending after saving, so Cancel is relabelled Close.
        bOK.Enabled = False
        bCancel.Text = "Close"
    End Sub

    ' Whenever an item changes
    Private Sub ItemChanged()
        If ec.EventsAllowed() Then
            bOK.Enabled = True
            bCancel.Text = "Cancel"
        End If
    End Sub

    Private Sub Changed(ByVal sender As System.Object, _
                        ByVal e As System.EventArgs) _
                        Handles tbServer.TextChanged, _
                                nPort.ValueChanged, _
                                tbUsername.TextChanged, _
                                tbPassword.TextChanged, _
                                tbServerPath.TextChanged, _
                                cbFTPPassive.CheckedChanged, _
                                nudRetry.ValueChanged, _
                                nudTimeout.ValueChanged
        ItemChanged()
    End Sub

    Private Sub bTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bTest.Click
        If FTPTest() Then
            MsgBox("Success!", MsgBoxStyle.Information, "EasyScreenshot.NET")
        Else
            MsgBox("Failed.  Check entered setitngs and ensure you can connect and upload files to the desired directory with a FTP client.", MsgBoxStyle.Critical, "EasyScreenshot.NET")
        End If
    End Sub

    ' Makes sure the FTP options actually work.
    Private Function FTPTest() As Boolean
        ' Create a UriBuilder class for the server.
        Dim ub As New UriBuilder(Uri.UriSchemeFtp, tbServer.Text, CInt(nPort.Value), _
                                 tbServerPath.Text)
        ' Create the request to send to the server.
        Dim req As FtpWebRequest
        req = CType(WebRequest.Create(ub.Uri), FtpWebRequest)
        req.Credentials = New System.Net.NetworkCredential(tbUsername.Text, tbPassword.Text)
        ' The connection is closed after this single test request.
        req.KeepAlive = False
        req.Method = WebRequestMethods.Ftp.ListDirectoryDetails ' Let's list what's in the directory...
        req.UsePassive = cbFTPPassive.Checked
        Dim res As FtpWebResponse = Nothing
        Try
            res = CType(req.GetResponse(), FtpWebResponse)
        Catch e As WebException
            ' The reply code is matched in the exception message text; FTP reply 550 covers a
            ' missing directory, so one creation attempt is made.
            If e.Message.Contains("(550)") Then ' If it doesn't exist, create it, and try again.
                ' A FtpWebRequest cannot be sent twice, so a new request is built for the same
                ' URI.
                req = CType(WebRequest.Create(ub.Uri), FtpWebRequest)
                req.Credentials = New System.Net.NetworkCredential(tbUsername.Text, tbPassword.Text)
                req.KeepAlive = False
                req.Method = WebRequestMethods.Ftp.MakeDirectory ' Let's create the directory...
                req.UsePassive = cbFTPPassive.Checked
                Try
                    res = CType(req.GetResponse(), FtpWebResponse)
                Catch
                    Return False
                End Try
                ' This response carries no data, and its status stays as it is once it is closed.
                res.Close()
                If Not res Is Nothing AndAlso _
                        res.StatusCode = FtpStatusCode.PathnameCreated Then ' Good...
                    Return True
                End If
            End If
            Return False
        End Try
        ' So far so good... but don't forget, get is OK just to check...
        Try
            If Not res Is Nothing AndAlso _
                    (res.StatusCode = FtpStatusCode.OpeningData OrElse res.StatusCode = FtpStatusCode.DataAlreadyOpen) Then ' Good...
                Return True
            End If
            ' Something happened, don't know what, it didn't work.
            Return False
        Finally
            ' The listing and its connections are closed once its status is read.
            res.Close()
        End Try
    End Function

    Private Sub bOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOK.Click
        ' bOK has DialogResult OK, so the form closes after this handler returns and the options
        ' are applied first.
        Apply()
    End Sub
End Class
