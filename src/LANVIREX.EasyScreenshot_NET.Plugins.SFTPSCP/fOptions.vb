Imports System.Windows.Forms
Imports Tamir.SharpSsh.jsch

Public Class fOptions
    Private _host As IHost

    Public Sub New(ByVal h As IHost)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _host = h
        ' CodeBase is a URI, so it is converted to a local path before the icon is read from the
        ' assembly file.
        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon((New IO.FileInfo(New System.Uri(Reflection.Assembly.GetExecutingAssembly.CodeBase).LocalPath).FullName))

        ec.Allow()
    End Sub

    ''' <summary>
    ''' Shadows, not Overrides: Revert only runs when ShowDialog is called through an fOptions
    ''' reference. A call through a Form reference skips it and shows whatever the controls last
    ''' held.
    ''' </summary>
    Public Shadows Function ShowDialog() As Windows.Forms.DialogResult
        Revert()
        Return MyBase.ShowDialog
    End Function

    Private Sub Revert()
        ' Every assignment below raises Changed. ItemChanged acts only while ec.EventsAllowed is
        ' true, so reloading leaves the dialog looking unmodified.
        ec.Block()
        rbSFTP.Checked = Not CBool(_host.Option("UseSCP"))
        rbSCP.Checked = CBool(_host.Option("UseSCP"))
        tbServer.Text = CStr(_host.Option("SFTPServer"))
        ' The Value setter throws if the stored number is outside the control's range: 0 to 65535
        ' for the port, 0 to 99 for retries.
        nPort.Value = CDec(_host.Option("SFTPPort"))
        tbUsername.Text = CStr(_host.Option("SFTPUsername"))
        tbPassword.Text = CStr(_host.Option("SFTPPassword"))
        tbPasskey.Text = CStr(_host.Option("KeyFile"))
        tbServerPath.Text = CStr(_host.Option("SFTPPath"))
        nudRetry.Value = CDec(_host.Option("SFTPUploadRetries"))

        ' After a reload or a save there is nothing pending, so OK is disabled and the cancel
        ' button reads Close.
        bOK.Enabled = False
        bCancel.Text = "Close"

        ec.Allow()
    End Sub

    Private Sub Apply()
        _host.BeginOptionsUpdate()
        _host.Option("UseSCP") = rbSCP.Checked
        _host.Option("SFTPServer") = tbServer.Text
        ' Stored as Decimal; Revert reads it back with CDec.
        _host.Option("SFTPPort") = nPort.Value
        _host.Option("SFTPUsername") = tbUsername.Text
        _host.Option("SFTPPassword") = tbPassword.Text
        _host.Option("KeyFile") = tbPasskey.Text
        _host.Option("SFTPPath") = tbServerPath.Text
        _host.Option("SFTPUploadRetries") = nudRetry.Value
        _host.EndOptionsUpdate()

        bOK.Enabled = False
        bCancel.Text = "Close"
    End Sub

    Private Sub ItemChanged()
        If ec.EventsAllowed Then
            bOK.Enabled = True
            bCancel.Text = "Cancel"
        End If
    End Sub

    Private Sub Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nPort.ValueChanged, nudRetry.ValueChanged, rbSCP.CheckedChanged, rbSFTP.CheckedChanged, tbPasskey.TextChanged, tbPassword.TextChanged, tbServer.TextChanged, tbServerPath.TextChanged, tbUsername.TextChanged
        ItemChanged()
    End Sub

    Private Sub bTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bTest.Click
        If SFTPSCPTest() Then
            MsgBox("Success!", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "EasyScreenshot.NET")
        Else
            MsgBox("Failed.  Check entered setitngs and ensure you can connect and upload files to the desired directory with a SFTP/SCP client.", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "EasyScreenshot.NET")
        End If
    End Sub

    Private Function SFTPSCPTest() As Boolean
        Try
            Dim file As String
            Dim password As String

            '/* Initialize SFTP */
            Dim ssh As Tamir.SharpSsh.SshTransferProtocolBase

            If rbSCP.Checked Then
                ssh = New Tamir.SharpSsh.Scp(tbServer.Text, tbUsername.Text)
            Else
                ssh = New Tamir.SharpSsh.Sftp(tbServer.Text, tbUsername.Text)
            End If

            '/* Get and use password if necessary */
            password = tbPassword.Text
            If password <> "" Then
                ssh.Password = password

            End If

            '/* Get and use passkey/authkey if necessary */
            file = tbPasskey.Text
            If file <> "" Then
                ssh.AddIdentityFile(IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), file))
            End If

            ssh.Connect(nPort.Value)

            '/* Create folder on server (if necessary), ignore errors */
            Try
                ssh.Mkdir(tbServerPath.Text)
            Catch err As SftpException
                ' Only an SftpException with id 4 is swallowed. Any other id, or any other
                ' exception type, falls through to the outer Catch and the test reports failure.
                If err.id <> 4 Then
                    Throw err
                End If
            Finally
                '/* Close connection to server */
                ssh.Close()
            End Try

            Return True

        Catch
            Return False

        End Try
    End Function

    Private Sub bBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bBrowse.Click
        Try
            Dim abspath As New IO.FileInfo(tbPasskey.Text)
            ofdPasskey.FileName = abspath.FullName
        Catch
            ofdPasskey.FileName = ""
        End Try

        If ofdPasskey.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        ' The key path is stored relative to the executable's folder when both are on the same
        ' root, otherwise as an absolute path.
        tbPasskey.Text = relativePath(New IO.FileInfo(Application.ExecutablePath).Directory, New IO.FileInfo(ofdPasskey.FileName))
    End Sub

#Region "Relative Pathing"
    ''' <summary>
    ''' Example: base C:\app\bin, target C:\app\keys\id.key gives "..\keys\id.key". If the only
    ''' common ancestor is the root, the volume prefix is dropped: C:\keys\id.key from C:\app\bin
    ''' gives "\keys\id.key".
    ''' </summary>
    Private Function relativePath(ByVal pathRelativeTo As IO.DirectoryInfo, ByVal abspath As IO.FileSystemInfo) As String
        'Targets the ROOT path... not the FQDN
        Dim pathAbsRoot As IO.DirectoryInfo = pathRelativeTo.Root
        Dim ditgtAbsLeaf As IO.DirectoryInfo
        If TypeOf abspath Is IO.FileInfo Then
            ditgtAbsLeaf = DirectCast(abspath, IO.FileInfo).Directory
        ElseIf TypeOf abspath Is IO.DirectoryInfo Then
            ditgtAbsLeaf = DirectCast(abspath, IO.DirectoryInfo)
        Else
            Throw New ArgumentException("abspath must be a FileInfo or DirectoryInfo!")
        End If
        ' Roots are compared case-insensitively; on a mismatch the absolute path is returned
        ' unchanged.
        Dim tgtAbsRoot As IO.DirectoryInfo = ditgtAbsLeaf.Root

        'If absolute (target) is on different root from relative (base) we can't relativize it
        If pathAbsRoot.Name.ToUpper <> tgtAbsRoot.Name.ToUpper Then
            'Originally relative path to a path on another volume
            'isn't supported, in which case we must return the
            'absolute path unmodified.
            'We have one additional OPTION here: walk BOTH up to
            'the root and then back down, which will most likely
            'work, but seems gross to me.
            'e.g. bring "C:\Documents and Settings\All Users" into
            'terms relative to "c:\work\proj\build\output" as
            '"..\..\..\..\..\Documents and Settings\All Users"
            Return abspath.FullName
        End If

        'Target both (base, target, diff) to their parent, keeping track of
        'their difference
        Dim dibase As IO.DirectoryInfo = pathRelativeTo
        Dim ditgt As IO.DirectoryInfo = ditgtAbsLeaf
        Dim i_up As Integer = 0
        Dim dinames As New ArrayList

        ' Each pass moves the longer path up one level, or both when the lengths match but the
        ' names differ. Since both share a root, the loop ends at their common ancestor.
        While dibase.FullName.ToUpper <> ditgt.FullName.ToUpper
            If dibase.FullName.Length < ditgt.FullName.Length Then
                ' Names are collected leaf-first, so they are appended in reverse below.
                dinames.Add(ditgt.Name)
                ditgt = ditgt.Parent
            ElseIf dibase.FullName.Length > ditgt.FullName.Length Then
                ' Each step of the base toward the ancestor becomes one "..".
                i_up += 1
                dibase = dibase.Parent
            ElseIf dibase.FullName.ToUpper <> ditgt.FullName.ToUpper Then
                'The lenghts are the same yet the names don't match
                'The only possibility is...
                i_up += 1
                dibase = dibase.Parent
                dinames.Add(ditgt.Name)
                ditgt = ditgt.Parent
            End If
        End While

        'When we get here dibase and ditgt point to the same
        'spot, so now we append dibase's relative [from target] path
        'And we actually have to check that _we_ didn't run off the
        'end because there wasn't any common ancestor [ever]
        If dibase.FullName.ToUpper = pathAbsRoot.FullName.ToUpper Then
            'Walked to root and no common parent... only possible
            'on Windows, I think...
            'may also need to validate there _are_ no common elements
            'in the path
            'e.g. rel "c:\dir\file.txt" from "d:\whatever\the\user\typed\file.txt"
            'Where the volume separator is the root slash itself, the absolute path stays whole.
            If IO.Path.VolumeSeparatorChar = IO.Path.DirectorySeparatorChar Then Return abspath.FullName
            'Again: remove the VolumeSeparatorChar and
            'stuff the rest in dirNames
            Dim parts As String() = abspath.FullName.Split(IO.Path.VolumeSeparatorChar)
            'We'll loose the volume separator but porbably not the root slash
            'so [xx =,1].Join gives us just what we want
            Return String.Join(IO.Path.VolumeSeparatorChar, parts, 1, parts.Length - 1)
        Else
            'Build the string from the straightforward iteration
            'and the fifo appending
            Dim relpath As String = ""
            Dim i As Integer = 0
            While i < i_up
                relpath &= ".." & IO.Path.DirectorySeparatorChar
                i += 1
            End While
            For i = dinames.Count - 1 To 0 Step -1
                'Walk backwards...
                relpath &= dinames(i) & IO.Path.DirectorySeparatorChar
            Next
            ' A directory target ends with a separator instead of a name.
            If TypeOf abspath Is IO.FileInfo Then
                'Lastly, add filename (FQDN only)
                relpath &= abspath.Name
            End If
            Return relpath
        End If
    End Function
#End Region

    Private Sub bOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOK.Click
        Apply()
    End Sub

End Class
