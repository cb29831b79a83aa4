<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Dim lTimes As System.Windows.Forms.Label
		Dim lServer As System.Windows.Forms.Label
		Dim lUsername As System.Windows.Forms.Label
		Dim lPassword As System.Windows.Forms.Label
		Dim lPort As System.Windows.Forms.Label
		Dim lPassKey As System.Windows.Forms.Label
		Dim lRetry As System.Windows.Forms.Label
		Me.bTest = New System.Windows.Forms.Button
		Me.nPort = New System.Windows.Forms.NumericUpDown
		Me.tbPassword = New System.Windows.Forms.TextBox
		Me.tbUsername = New System.Windows.Forms.TextBox
		Me.lPath = New System.Windows.Forms.Label
		Me.tbServerPath = New System.Windows.Forms.TextBox
		Me.tbServer = New System.Windows.Forms.TextBox
		Me.bOK = New System.Windows.Forms.Button
		Me.bCancel = New System.Windows.Forms.Button
		Me.ec = New LANVIREX.EventControl
		Me.rbSFTP = New System.Windows.Forms.RadioButton
		Me.rbSCP = New System.Windows.Forms.RadioButton
		Me.bBrowse = New System.Windows.Forms.Button
		Me.tbPasskey = New System.Windows.Forms.TextBox
		Me.ofdPasskey = New System.Windows.Forms.OpenFileDialog
		Me.nudRetry = New System.Windows.Forms.NumericUpDown
		lTimes = New System.Windows.Forms.Label
		lServer = New System.Windows.Forms.Label
		lUsername = New System.Windows.Forms.Label
		lPassword = New System.Windows.Forms.Label
		lPort = New System.Windows.Forms.Label
		lPassKey = New System.Windows.Forms.Label
		lRetry = New System.Windows.Forms.Label
		CType(Me.nPort, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.nudRetry, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'lTimes
		'
		lTimes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		lTimes.AutoSize = True
		lTimes.Location = New System.Drawing.Point(296, 141)
		lTimes.Name = "lTimes"
		lTimes.Size = New System.Drawing.Size(34, 13)
		lTimes.TabIndex = 15
		lTimes.Text = "times."
		'
		'lServer
		'
		lServer.AutoSize = True
		lServer.Location = New System.Drawing.Point(12, 34)
		lServer.Name = "lServer"
		lServer.Size = New System.Drawing.Size(41, 13)
		lServer.TabIndex = 0
		lServer.Text = "Server:"
		'
		'lUsername
		'
		lUsername.AutoSize = True
		lUsername.Location = New System.Drawing.Point(12, 60)
		lUsername.Name = "lUsername"
		lUsername.Size = New System.Drawing.Size(58, 13)
		lUsername.TabIndex = 4
		lUsername.Text = "Username:"
		'
		'lPassword
		'
		lPassword.AutoSize = True
		lPassword.Location = New System.Drawing.Point(181, 60)
		lPassword.Name = "lPassword"
		lPassword.Size = New System.Drawing.Size(56, 13)
		lPassword.TabIndex = 6
		lPassword.Text = "Password:"
		'
		'lPort
		'
		lPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		lPort.AutoSize = True
		lPort.Location = New System.Drawing.Point(238, 34)
		lPort.Name = "lPort"
		lPort.Size = New System.Drawing.Size(29, 13)
		lPort.TabIndex = 2
		lPort.Text = "Port:"
		'
		'lPassKey
		'
		lPassKey.AutoSize = True
		lPassKey.Location = New System.Drawing.Point(12, 89)
		lPassKey.Name = "lPassKey"
		lPassKey.Size = New System.Drawing.Size(50, 13)
		lPassKey.TabIndex = 23
		lPassKey.Text = "Passkey:"
		'
		'bTest
		'
		Me.bTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.bTest.Image = Global.LANVIREX.EasyScreenshot_NET.Plugins.SFTPSCP.My.Resources.Resources.world
		Me.bTest.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.bTest.Location = New System.Drawing.Point(12, 165)
		Me.bTest.Name = "bTest"
		Me.bTest.Size = New System.Drawing.Size(150, 24)
		Me.bTest.TabIndex = 17
		Me.bTest.Text = "&Test Connection"
		Me.bTest.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.bTest.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
		Me.bTest.UseVisualStyleBackColor = True
		'
		'nPort
		'
		Me.nPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.nPort.Location = New System.Drawing.Point(270, 32)
		Me.nPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
		Me.nPort.Name = "nPort"
		Me.nPort.Size = New System.Drawing.Size(60, 20)
		Me.nPort.TabIndex = 3
		Me.nPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.nPort.Value = New Decimal(New Integer() {21, 0, 0, 0})
		'
		'tbPassword
		'
		Me.tbPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.tbPassword.Location = New System.Drawing.Point(243, 57)
		Me.tbPassword.Name = "tbPassword"
		Me.tbPassword.Size = New System.Drawing.Size(87, 20)
		Me.tbPassword.TabIndex = 7
		Me.tbPassword.UseSystemPasswordChar = True
		'
		'tbUsername
		'
		Me.tbUsername.Location = New System.Drawing.Point(76, 57)
		Me.tbUsername.Name = "tbUsername"
		Me.tbUsername.Size = New System.Drawing.Size(99, 20)
		Me.tbUsername.TabIndex = 5
		Me.tbUsername.Text = "root"
		'
		'lPath
		'
		Me.lPath.AutoSize = True
		Me.lPath.Location = New System.Drawing.Point(12, 116)
		Me.lPath.Name = "lPath"
		Me.lPath.Size = New System.Drawing.Size(72, 13)
		Me.lPath.TabIndex = 8
		Me.lPath.Text = "Remote Path:"
		'
		'tbServerPath
		'
		Me.tbServerPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.tbServerPath.Location = New System.Drawing.Point(90, 113)
		Me.tbServerPath.Name = "tbServerPath"
		Me.tbServerPath.Size = New System.Drawing.Size(240, 20)
		Me.tbServerPath.TabIndex = 9
		Me.tbServerPath.Text = "/public_html/sshots/"
		'
		'tbServer
		'
		Me.tbServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.tbServer.Location = New System.Drawing.Point(59, 31)
		Me.tbServer.Name = "tbServer"
		Me.tbServer.Size = New System.Drawing.Size(173, 20)
		Me.tbServer.TabIndex = 1
		Me.tbServer.Text = "127.0.0.1"
		'
		'bOK
		'
		Me.bOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.bOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.bOK.Enabled = False
		Me.bOK.Image = Global.LANVIREX.EasyScreenshot_NET.Plugins.SFTPSCP.My.Resources.Resources.tick
		Me.bOK.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.bOK.Location = New System.Drawing.Point(174, 165)
		Me.bOK.Name = "bOK"
		Me.bOK.Size = New System.Drawing.Size(75, 24)
		Me.bOK.TabIndex = 18
		Me.bOK.Text = "OK"
		Me.bOK.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.bOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
		Me.bOK.UseVisualStyleBackColor = True
		'
		'bCancel
		'
		Me.bCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.bCancel.Image = Global.LANVIREX.EasyScreenshot_NET.Plugins.SFTPSCP.My.Resources.Resources.cross
		Me.bCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.bCancel.Location = New System.Drawing.Point(255, 165)
		Me.bCancel.Name = "bCancel"
		Me.bCancel.Size = New System.Drawing.Size(75, 24)
		Me.bCancel.TabIndex = 19
		Me.bCancel.Text = "Close"
		Me.bCancel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.bCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
		Me.bCancel.UseVisualStyleBackColor = True
		'
		'rbSFTP
		'
		Me.rbSFTP.AutoSize = True
		Me.rbSFTP.Checked = True
		Me.rbSFTP.Location = New System.Drawing.Point(10, 8)
		Me.rbSFTP.Name = "rbSFTP"
		Me.rbSFTP.Size = New System.Drawing.Size(52, 17)
		Me.rbSFTP.TabIndex = 21
		Me.rbSFTP.TabStop = True
		Me.rbSFTP.Text = "&SFTP"
		Me.rbSFTP.UseVisualStyleBackColor = True
		'
		'rbSCP
		'
		Me.rbSCP.AutoSize = True
		Me.rbSCP.Location = New System.Drawing.Point(68, 8)
		Me.rbSCP.Name = "rbSCP"
		Me.rbSCP.Size = New System.Drawing.Size(46, 17)
		Me.rbSCP.TabIndex = 22
		Me.rbSCP.Text = "S&CP"
		Me.rbSCP.UseVisualStyleBackColor = True
		'
		'bBrowse
		'
		Me.bBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.bBrowse.Image = Global.LANVIREX.EasyScreenshot_NET.Plugins.SFTPSCP.My.Resources.Resources.folder_key
		Me.bBrowse.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.bBrowse.Location = New System.Drawing.Point(255, 83)
		Me.bBrowse.Name = "bBrowse"
		Me.bBrowse.Size = New System.Drawing.Size(75, 24)
		Me.bBrowse.TabIndex = 25
		Me.bBrowse.Text = "&Browse"
		Me.bBrowse.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.bBrowse.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
		Me.bBrowse.UseVisualStyleBackColor = True
		'
		'tbPasskey
		'
		Me.tbPasskey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.tbPasskey.Location = New System.Drawing.Point(68, 86)
		Me.tbPasskey.Name = "tbPasskey"
		Me.tbPasskey.Size = New System.Drawing.Size(181, 20)
		Me.tbPasskey.TabIndex = 24
		'
		'ofdPasskey
		'
		Me.ofdPasskey.AddExtension = False
		Me.ofdPasskey.Filter = "All Files (*.*)|*.*"
		Me.ofdPasskey.SupportMultiDottedExtensions = True
		Me.ofdPasskey.Title = "Locate SFTP/SCP Passkey"
		'
		'nudRetry
		'
		Me.nudRetry.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.nudRetry.Location = New System.Drawing.Point(250, 139)
		Me.nudRetry.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
		Me.nudRetry.Name = "nudRetry"
		Me.nudRetry.Size = New System.Drawing.Size(40, 20)
		Me.nudRetry.TabIndex = 14
		Me.nudRetry.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.nudRetry.Value = New Decimal(New Integer() {4, 0, 0, 0})
		'
		'lRetry
		'
		lRetry.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		lRetry.AutoSize = True
		lRetry.Location = New System.Drawing.Point(185, 141)
		lRetry.Name = "lRetry"
		lRetry.Size = New System.Drawing.Size(59, 13)
		lRetry.TabIndex = 13
		lRetry.Text = "Retry up to"
		'
		'fOptions
		'
		Me.AcceptButton = Me.bOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.bCancel
		Me.ClientSize = New System.Drawing.Size(342, 201)
		Me.Controls.Add(lPassKey)
		Me.Controls.Add(Me.bBrowse)
		Me.Controls.Add(Me.tbPasskey)
		Me.Controls.Add(Me.rbSCP)
		Me.Controls.Add(Me.rbSFTP)
		Me.Controls.Add(Me.bOK)
		Me.Controls.Add(Me.bCancel)
		Me.Controls.Add(lTimes)
		Me.Controls.Add(lRetry)
		Me.Controls.Add(Me.bTest)
		Me.Controls.Add(Me.nudRetry)
		Me.Controls.Add(Me.nPort)
		Me.Controls.Add(Me.tbPassword)
		Me.Controls.Add(lServer)
		Me.Controls.Add(Me.tbUsername)
		Me.Controls.Add(Me.lPath)
		Me.Controls.Add(Me.tbServerPath)
		Me.Controls.Add(lUsername)
		Me.Controls.Add(Me.tbServer)
		Me.Controls.Add(lPassword)
		Me.Controls.Add(lPort)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "fOptions"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Upload Via SFTP/SCP - EasyScreenshot.NET"
		CType(Me.nPort, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.nudRetry, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents bTest As System.Windows.Forms.Button
    Friend WithEvents nPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents tbPassword As System.Windows.Forms.TextBox
    Friend WithEvents tbUsername As System.Windows.Forms.TextBox
    Friend WithEvents lPath As System.Windows.Forms.Label
    Friend WithEvents tbServerPath As System.Windows.Forms.TextBox
    Friend WithEvents tbServer As System.Windows.Forms.TextBox
    Friend WithEvents bOK As System.Windows.Forms.Button
    Friend WithEvents bCancel As System.Windows.Forms.Button
    Friend WithEvents ec As LANVIREX.EventControl
    Friend WithEvents rbSFTP As System.Windows.Forms.RadioButton
    Friend WithEvents rbSCP As System.Windows.Forms.RadioButton
    Friend WithEvents bBrowse As System.Windows.Forms.Button
    Friend WithEvents tbPasskey As System.Windows.Forms.TextBox
    Friend WithEvents ofdPasskey As System.Windows.Forms.OpenFileDialog
    Friend WithEvents nudRetry As System.Windows.Forms.NumericUpDown
End Class
