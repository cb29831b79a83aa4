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
        Me.cbClipImage = New System.Windows.Forms.CheckBox
        Me.rbURLClip = New System.Windows.Forms.RadioButton
        Me.lHTTP = New System.Windows.Forms.Label
        Me.rbFileClip = New System.Windows.Forms.RadioButton
        Me.tbHTTP = New System.Windows.Forms.TextBox
        Me.bOK = New System.Windows.Forms.Button
        Me.bCancel = New System.Windows.Forms.Button
        Me.ec = New LANVIREX.EventControl
        Me.rbClipNone = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'cbClipImage
        '
        Me.cbClipImage.AutoSize = True
        Me.cbClipImage.Checked = True
        Me.cbClipImage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbClipImage.Location = New System.Drawing.Point(12, 107)
        Me.cbClipImage.Name = "cbClipImage"
        Me.cbClipImage.Size = New System.Drawing.Size(142, 17)
        Me.cbClipImage.TabIndex = 8
        Me.cbClipImage.Text = "Copy &image to clipboard."
        Me.cbClipImage.UseVisualStyleBackColor = True
        '
        'rbURLClip
        '
        Me.rbURLClip.AutoSize = True
        Me.rbURLClip.Checked = True
        Me.rbURLClip.Location = New System.Drawing.Point(12, 58)
        Me.rbURLClip.Name = "rbURLClip"
        Me.rbURLClip.Size = New System.Drawing.Size(197, 17)
        Me.rbURLClip.TabIndex = 5
        Me.rbURLClip.TabStop = True
        Me.rbURLClip.Text = "Copy image &HTTP path to clipboard."
        Me.rbURLClip.UseVisualStyleBackColor = True
        '
        'lHTTP
        '
        Me.lHTTP.AutoSize = True
        Me.lHTTP.Location = New System.Drawing.Point(29, 84)
        Me.lHTTP.Name = "lHTTP"
        Me.lHTTP.Size = New System.Drawing.Size(91, 13)
        Me.lHTTP.TabIndex = 6
        Me.lHTTP.Text = "Base HTTP Path:"
        '
        'rbFileClip
        '
        Me.rbFileClip.AutoSize = True
        Me.rbFileClip.Location = New System.Drawing.Point(12, 35)
        Me.rbFileClip.Name = "rbFileClip"
        Me.rbFileClip.Size = New System.Drawing.Size(181, 17)
        Me.rbFileClip.TabIndex = 1
        Me.rbFileClip.Text = "Copy image &file path to clipboard."
        Me.rbFileClip.UseVisualStyleBackColor = True
        '
        'tbHTTP
        '
        Me.tbHTTP.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbHTTP.Location = New System.Drawing.Point(126, 81)
        Me.tbHTTP.Name = "tbHTTP"
        Me.tbHTTP.Size = New System.Drawing.Size(231, 20)
        Me.tbHTTP.TabIndex = 7
        Me.tbHTTP.Text = "http://www.example.com/sshots/"
        '
        'bOK
        '
        Me.bOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bOK.Enabled = False
        Me.bOK.Image = Global.LANVIREX.EasyScreenshot_NET.Plugins.Clipboard.My.Resources.Resources.tick
        Me.bOK.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bOK.Location = New System.Drawing.Point(201, 107)
        Me.bOK.Name = "bOK"
        Me.bOK.Size = New System.Drawing.Size(75, 24)
        Me.bOK.TabIndex = 9
        Me.bOK.Text = "OK"
        Me.bOK.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bOK.UseVisualStyleBackColor = True
        '
        'bCancel
        '
        Me.bCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bCancel.Image = Global.LANVIREX.EasyScreenshot_NET.Plugins.Clipboard.My.Resources.Resources.cross
        Me.bCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bCancel.Location = New System.Drawing.Point(282, 107)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(75, 24)
        Me.bCancel.TabIndex = 10
        Me.bCancel.Text = "Close"
        Me.bCancel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bCancel.UseVisualStyleBackColor = True
        '
        'rbClipNone
        '
        Me.rbClipNone.AutoSize = True
        Me.rbClipNone.Location = New System.Drawing.Point(12, 12)
        Me.rbClipNone.Name = "rbClipNone"
        Me.rbClipNone.Size = New System.Drawing.Size(202, 17)
        Me.rbClipNone.TabIndex = 0
        Me.rbClipNone.Text = "&Do not copy any text to the clipboard."
        Me.rbClipNone.UseVisualStyleBackColor = True
        '
        'fOptions
        '
        Me.AcceptButton = Me.bOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bCancel
        Me.ClientSize = New System.Drawing.Size(369, 143)
        Me.Controls.Add(Me.rbClipNone)
        Me.Controls.Add(Me.bOK)
        Me.Controls.Add(Me.bCancel)
        Me.Controls.Add(Me.cbClipImage)
        Me.Controls.Add(Me.rbURLClip)
        Me.Controls.Add(Me.lHTTP)
        Me.Controls.Add(Me.rbFileClip)
        Me.Controls.Add(Me.tbHTTP)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Copy to Clipboard - EasyScreenshot.NET"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbClipImage As System.Windows.Forms.CheckBox
    Friend WithEvents rbURLClip As System.Windows.Forms.RadioButton
    Friend WithEvents lHTTP As System.Windows.Forms.Label
    Friend WithEvents rbFileClip As System.Windows.Forms.RadioButton
    Friend WithEvents tbHTTP As System.Windows.Forms.TextBox
    Friend WithEvents bOK As System.Windows.Forms.Button
    Friend WithEvents bCancel As System.Windows.Forms.Button
    Friend WithEvents ec As LANVIREX.EventControl
    Friend WithEvents rbClipNone As System.Windows.Forms.RadioButton
End Class
