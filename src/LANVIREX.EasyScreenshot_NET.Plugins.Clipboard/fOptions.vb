' Modal options dialog for the clipboard plugin's four host options. Revert loads the controls
' from the host each time the dialog opens, between ec.Block() and ec.Allow(). After that, any
' control change enables OK and relabels the close button as Cancel. Apply writes all values in
' one BeginOptionsUpdate/EndOptionsUpdate batch.
Imports LANVIREX.EasyScreenshot_NET
Imports System.Reflection
Imports System.IO

Public Class fOptions
    Private _host As IHost

    Public Sub New(ByVal h As IHost)
        InitializeComponent()
        _host = h
        Me.Icon = Icon.ExtractAssociatedIcon(New FileInfo(New Uri(Assembly.GetExecutingAssembly.CodeBase).LocalPath).FullName)

        ec.Allow()
    End Sub

    ''' <summary>
    ''' Hides the base ShowDialog so that every opening reloads host values, dropping edits that
    ''' were never applied.
    ''' </summary>
    Public Overloads Function ShowDialog() As DialogResult
        Revert()
        Return MyBase.ShowDialog()
    End Function

    Private Sub Revert()
        ec.Block()
        ' None is checked only when neither copy option is on; e.g. both False checks None.
        rbClipNone.Checked = Not (_host.Option("CopyFilenameToClipboard") OrElse _host.Option("CopyURLToClipboard"))
        rbFileClip.Checked = _host.Option("CopyFilenameToClipboard")
        rbURLClip.Checked = _host.Option("CopyURLToClipboard")
        tbHTTP.Text = _host.Option("HTTPPath")
        cbClipImage.Checked = _host.Option("CopyImageToClipboard")
        bOK.Enabled = False
        bCancel.Text = "Close"
        ec.Allow()
    End Sub

    Private Sub Apply()
        _host.BeginOptionsUpdate()
        ' rbClipNone is not stored; choosing it saves both options as False.
        _host.Option("CopyFilenameToClipboard") = rbFileClip.Checked
        _host.Option("CopyURLToClipboard") = rbURLClip.Checked
        _host.Option("HTTPPath") = tbHTTP.Text
        _host.Option("CopyImageToClipboard") = cbClipImage.Checked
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

    Private Sub Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbClipImage.CheckedChanged, rbClipNone.CheckedChanged, rbFileClip.CheckedChanged, tbHTTP.TextChanged, rbURLClip.CheckedChanged
        ItemChanged()
    End Sub

    ''' <summary>
    ''' Runs alongside Changed, including when Revert changes rbURLClip.Checked, so the HTTP field
    ''' is editable only in URL mode.
    ''' </summary>
    Private Sub rbURLClip_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbURLClip.CheckedChanged
        lHTTP.Enabled = rbURLClip.Checked
        tbHTTP.Enabled = rbURLClip.Checked
    End Sub

    Private Sub bOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOK.Click
        Apply()
    End Sub
End Class
