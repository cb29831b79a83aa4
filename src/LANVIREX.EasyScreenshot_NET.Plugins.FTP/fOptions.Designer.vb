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
        Dim lRetry As System.Windows.Forms.Label
        Dim lServer As System.Windows.Forms.Label
        Dim lUsername As System.Windows.Forms.Label
        Dim lPassword As System.Windows.Forms.Label
        Dim lPort As System.Windows.Forms.Label
        Dim lTimeout As System.Windows.Forms.Label
        Dim lSections As System.Windows.Forms.Label
        Me.cbFTPPassive = New System.Windows.Forms.CheckBox
        Me.bTest = New System.Windows.Forms.Button
        Me.nudRetry = New System.Windows.Forms.NumericUpDown
        Me.nPort = New System.Windows.Forms.NumericUpDown
        Me.tbPassword = New System.Windows.Forms.TextBox
        Me.tbUsername = New System.Windows.Forms.TextBox
        Me.lPath = New System.Windows.Forms.Label
        Me.tbServerPath = New System.Windows.Forms.TextBox
        Me.tbServer = New System.Windows.Forms.TextBox
        Me.bOK = New System.Windows.Forms.Button
        Me.bCancel = New System.Windows.Forms.Button
        Me.ec = New LANVIREX.EventControl
        Me.nudTimeout = New System.Windows.Forms.NumericUpDown
        lTimes = New System.Windows.Forms.Label
        lRetry = New System.Windows.Forms.Label
        lServer = New System.Windows.Forms.Label
        lUsername = New System.Windows.Forms.Label
        lPassword = New System.Windows.Forms.Label
        lPort = New System.Windows.Forms.Label
        lTimeout = New System.Windows.Forms.Label
        lSections = New System.Windows.Forms.Label
        CType(Me.nudRetry, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nPort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lTimes
        '
        lTimes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        lTimes.AutoSize = True
        lTimes.Location = New System.Drawing.Point(395, 92)
        lTimes.Name = "lTimes"
        lTimes.Size = New System.Drawing.Size(34, 13)
        lTimes.TabIndex = 16
        lTimes.Text = "times."
        '
        'lRetry
        '
        lRetry.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        lRetry.AutoSize = True
        lRetry.Location = New System.Drawing.Point(284, 92)
        lRetry.Name = "lRetry"
        lRetry.Size = New System.Drawing.Size(59, 13)
        lRetry.TabIndex = 14
        lRetry.Text = "Retry up to"
        '
        'lServer
        '
        lServer.AutoSize = True
        lServer.Location = New System.Drawing.Point(12, 15)
        lServer.Name = "lServer"
        lServer.Size = New System.Drawing.Size(41, 13)
        lServer.TabIndex = 0
        lServer.Text = "Server:"
        '
        'lUsername
        '
        lUsername.AutoSize = True
        lUsername.Location = New System.Drawing.Point(12, 41)
        lUsername.Name = "lUsername"
        lUsername.Size = New System.Drawing.Size(58, 13)
        lUsername.TabIndex = 4
        lUsername.Text = "Username:"
        '
        'lPassword
        '
        lPassword.AutoSize = True
        lPassword.Location = New System.Drawing.Point(213, 41)
        lPassword.Name = "lPassword"
        lPassword.Size = New System.Drawing.Size(56, 13)
        lPassword.TabIndex = 6
        lPassword.Text = "Password:"
        '
        'lPort
        '
        lPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        lPort.AutoSize = True
        lPort.Location = New System.Drawing.Point(337, 15)
        lPort.Name = "lPort"
        lPort.Size = New System.Drawing.Size(29, 13)
        lPort.TabIndex = 2
        lPort.Text = "Port:"
        '
        'lTimeout
        '
        lTimeout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        lTimeout.AutoSize = True
        lTimeout.Location = New System.Drawing.Point(111, 92)
        lTimeout.Name = "lTimeout"
        lTimeout.Size = New System.Drawing.Size(48, 13)
        lTimeout.TabIndex = 11
        lTimeout.Text = "Timeout:"
        '
        'lSections
        '
        lSections.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        lSections.AutoSize = True
        lSections.Location = New System.Drawing.Point(231, 92)
        lSections.Name = "lSections"
        lSections.Size = New System.Drawing.Size(47, 13)
        lSections.TabIndex = 13
        lSections.Text = "seconds"
        '
        'cbFTPPassive
        '
        Me.cbFTPPassive.AutoSize = True
        Me.cbFTPPassive.Location = New System.Drawing.Point(12, 91)
        Me.cbFTPPassive.Name = "cbFTPPassive"
        Me.cbFTPPassive.Size = New System.Drawing.Size(93, 17)
        Me.cbFTPPassive.TabIndex = 10
        Me.cbFTPPassive.Text = "&Passive Mode"
        Me.cbFTPPassive.UseVisualStyleBackColor = True
        '
        'bTest
        '
        Me.bTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bTest.Image = Global.LANVIREX.EasyScreenshot_NET.Plugins.FTP.My.Resources.Resources.world
        Me.bTest.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bTest.Location = New System.Drawing.Point(12, 116)
        Me.bTest.Name = "bTest"
        Me.bTest.Size = New System.Drawing.Size(150, 24)
        Me.bTest.TabIndex = 17
        Me.bTest.Text = "&Test Connection"
        Me.bTest.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bTest.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bTest.UseVisualStyleBackColor = True
        '
        'nudRetry
        '
        Me.nudRetry.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudRetry.Location = New System.Drawing.Point(349, 90)
        Me.nudRetry.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nudRetry.Name = "nudRetry"
        Me.nudRetry.Size = New System.Drawing.Size(40, 20)
        Me.nudRetry.TabIndex = 15
        Me.nudRetry.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudRetry.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'nPort
        '
        Me.nPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nPort.Location = New System.Drawing.Point(369, 13)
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
        Me.tbPassword.Location = New System.Drawing.Point(275, 38)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.Size = New System.Drawing.Size(154, 20)
        Me.tbPassword.TabIndex = 7
        Me.tbPassword.UseSystemPasswordChar = True
        '
        'tbUsername
        '
        Me.tbUsername.Location = New System.Drawing.Point(76, 38)
        Me.tbUsername.Name = "tbUsername"
        Me.tbUsername.Size = New System.Drawing.Size(131, 20)
        Me.tbUsername.TabIndex = 5
        Me.tbUsername.Text = "root"
        '
        'lPath
        '
        Me.lPath.AutoSize = True
        Me.lPath.Location = New System.Drawing.Point(12, 67)
        Me.lPath.Name = "lPath"
        Me.lPath.Size = New System.Drawing.Size(72, 13)
        Me.lPath.TabIndex = 8
        Me.lPath.Text = "Remote Path:"
        '
        'tbServerPath
        '
        Me.tbServerPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbServerPath.Location = New System.Drawing.Point(90, 64)
        Me.tbServerPath.Name = "tbServerPath"
        Me.tbServerPath.Size = New System.Drawing.Size(339, 20)
        Me.tbServerPath.TabIndex = 9
        Me.tbServerPath.Text = "/public_html/sshots/"
        '
        'tbServer
        '
        Me.tbServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbServer.Location = New System.Drawing.Point(59, 12)
        Me.tbServer.Name = "tbServer"
        Me.tbServer.Size = New System.Drawing.Size(272, 20)
        Me.tbServer.TabIndex = 1
        Me.tbServer.Text = "127.0.0.1"
        '
        'bOK
        '
        Me.bOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bOK.Enabled = False
        Me.bOK.Image = Global.LANVIREX.EasyScreenshot_NET.Plugins.FTP.My.Resources.Resources.tick
        Me.bOK.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bOK.Location = New System.Drawing.Point(273, 116)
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
        Me.bCancel.Image = Global.LANVIREX.EasyScreenshot_NET.Plugins.FTP.My.Resources.Resources.cross
        Me.bCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bCancel.Location = New System.Drawing.Point(354, 116)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(75, 24)
        Me.bCancel.TabIndex = 19
        Me.bCancel.Text = "Close"
        Me.bCancel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bCancel.UseVisualStyleBackColor = True
        '
        'ec
        '
        '
        'nudTimeout
        '
        Me.nudTimeout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudTimeout.Location = New System.Drawing.Point(165, 90)
        Me.nudTimeout.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudTimeout.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudTimeout.Name = "nudTimeout"
        Me.nudTimeout.Size = New System.Drawing.Size(60, 20)
        Me.nudTimeout.TabIndex = 12
        Me.nudTimeout.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudTimeout.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'fOptions
        '
        Me.AcceptButton = Me.bOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bCancel
        Me.ClientSize = New System.Drawing.Size(441, 152)
        Me.Controls.Add(Me.bOK)
        Me.Controls.Add(Me.bCancel)
        Me.Controls.Add(lTimes)
        Me.Controls.Add(lRetry)
        Me.Controls.Add(Me.cbFTPPassive)
        Me.Controls.Add(Me.bTest)
        Me.Controls.Add(Me.nudRetry)
        Me.Controls.Add(Me.nudTimeout)
        Me.Controls.Add(Me.nPort)
        Me.Controls.Add(Me.tbPassword)
        Me.Controls.Add(lServer)
        Me.Controls.Add(Me.tbUsername)
        Me.Controls.Add(Me.lPath)
        Me.Controls.Add(Me.tbServerPath)
        Me.Controls.Add(lUsername)
        Me.Controls.Add(Me.tbServer)
        Me.Controls.Add(lPassword)
        Me.Controls.Add(lSections)
        Me.Controls.Add(lTimeout)
        Me.Controls.Add(lPort)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Upload Via FTP - EasyScreenshot.NET"
        CType(Me.nudRetry, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nPort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbFTPPassive As System.Windows.Forms.CheckBox
    Friend WithEvents bTest As System.Windows.Forms.Button
    Friend WithEvents nudRetry As System.Windows.Forms.NumericUpDown
    Friend WithEvents nPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents tbPassword As System.Windows.Forms.TextBox
    Friend WithEvents tbUsername As System.Windows.Forms.TextBox
    Friend WithEvents lPath As System.Windows.Forms.Label
    Friend WithEvents tbServerPath As System.Windows.Forms.TextBox
    Friend WithEvents tbServer As System.Windows.Forms.TextBox
    Friend WithEvents bOK As System.Windows.Forms.Button
    Friend WithEvents bCancel As System.Windows.Forms.Button
    Friend WithEvents ec As LANVIREX.EventControl
    Friend WithEvents nudTimeout As System.Windows.Forms.NumericUpDown
End Class
