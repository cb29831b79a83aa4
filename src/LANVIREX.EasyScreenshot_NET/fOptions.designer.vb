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
        Dim GroupBox2 As System.Windows.Forms.GroupBox
        Dim lSeconds As System.Windows.Forms.Label
        Dim lTimeout As System.Windows.Forms.Label
        Dim lDigits As System.Windows.Forms.Label
        Dim lPad As System.Windows.Forms.Label
        Dim lFormat As System.Windows.Forms.Label
        Dim lSave As System.Windows.Forms.Label
        Dim lTemplate As System.Windows.Forms.Label
        Dim lTransitionTime As System.Windows.Forms.Label
        Dim lShowtime As System.Windows.Forms.Label
        Dim ColumnHeader1 As System.Windows.Forms.ColumnHeader
        Dim ColumnHeader2 As System.Windows.Forms.ColumnHeader
        Dim lColorPicker As System.Windows.Forms.Label
        Dim lDragHint As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fOptions))
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Capture Last Selected Area", ""}, -1)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Capture Desktop", ""}, -1)
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Capture Active Application", ""}, -1)
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Capture Active Window", ""}, -1)
        Dim ListViewItem5 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Capture Active Window Client Area", ""}, -1)
        Dim ListViewItem6 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Capture Clipboard", ""}, -1)
        Me.cbOverlaySelected = New System.Windows.Forms.ComboBox
        Me.rbOverlaySelected = New System.Windows.Forms.RadioButton
        Me.rbOverlayPrimary = New System.Windows.Forms.RadioButton
        Me.rbOverlayAll = New System.Windows.Forms.RadioButton
        Me.rbBalloon = New System.Windows.Forms.RadioButton
        Me.rbNotification = New System.Windows.Forms.RadioButton
        Me.cbHideTrayIcon = New System.Windows.Forms.CheckBox
        Me.nWindow = New System.Windows.Forms.NumericUpDown
        Me.nDigits = New System.Windows.Forms.NumericUpDown
        Me.tbPattern = New System.Windows.Forms.TextBox
        Me.rbPattern = New System.Windows.Forms.RadioButton
        Me.rbPromptName = New System.Windows.Forms.RadioButton
        Me.cbEdit = New System.Windows.Forms.CheckBox
        Me.cbFour = New System.Windows.Forms.CheckBox
        Me.cFormat = New System.Windows.Forms.ComboBox
        Me.bApply = New System.Windows.Forms.Button
        Me.bCancel = New System.Windows.Forms.Button
        Me.bOK = New System.Windows.Forms.Button
        Me.tsTabs = New System.Windows.Forms.ToolStrip
        Me.tsbMenuItems = New System.Windows.Forms.ToolStripButton
        Me.tsbHotkeys = New System.Windows.Forms.ToolStripButton
        Me.tsbNotifications = New System.Windows.Forms.ToolStripButton
        Me.tsbPrep = New System.Windows.Forms.ToolStripButton
        Me.tsbImage = New System.Windows.Forms.ToolStripButton
        Me.tsbPlugins = New System.Windows.Forms.ToolStripButton
        Me.tsbAbout = New System.Windows.Forms.ToolStripButton
        Me.pPrep = New System.Windows.Forms.Panel
        Me.cbPrintScreen = New System.Windows.Forms.CheckBox
        Me.tbColorPicker = New System.Windows.Forms.TextBox
        Me.cbPrintWindow = New System.Windows.Forms.CheckBox
        Me.cbFresh = New System.Windows.Forms.CheckBox
        Me.pImage = New System.Windows.Forms.Panel
        Me.pAbout = New System.Windows.Forms.Panel
        Me.lCount = New System.Windows.Forms.Label
        Me.bUpdate = New System.Windows.Forms.Button
        Me.lDesc = New System.Windows.Forms.Label
        Me.llURL = New System.Windows.Forms.LinkLabel
        Me.lAuthor = New System.Windows.Forms.Label
        Me.lVer = New System.Windows.Forms.Label
        Me.lName = New System.Windows.Forms.Label
        Me.pbIcon = New System.Windows.Forms.PictureBox
        Me.pMenuItems = New System.Windows.Forms.Panel
        Me.clbMenuItems = New System.Windows.Forms.CheckedListBox
        Me.cbSubmenus = New System.Windows.Forms.CheckBox
        Me.pNotifications = New System.Windows.Forms.Panel
        Me.nudShowTime = New System.Windows.Forms.NumericUpDown
        Me.gbNotifications = New System.Windows.Forms.GroupBox
        Me.nudTransitionTime = New System.Windows.Forms.NumericUpDown
        Me.cbSlide = New System.Windows.Forms.CheckBox
        Me.cbSystem = New System.Windows.Forms.CheckBox
        Me.cbFade = New System.Windows.Forms.CheckBox
        Me.pHotkeys = New System.Windows.Forms.Panel
        Me.lHotkey = New System.Windows.Forms.Label
        Me.cbAlt = New System.Windows.Forms.CheckBox
        Me.cbCtrl = New System.Windows.Forms.CheckBox
        Me.cbShift = New System.Windows.Forms.CheckBox
        Me.cbWin = New System.Windows.Forms.CheckBox
        Me.cbKey = New System.Windows.Forms.ComboBox
        Me.lvHotkeys = New System.Windows.Forms.ListView
        Me.pPlugins = New System.Windows.Forms.Panel
        Me.lbPlugins = New LANVIREX.EasyScreenshot_NET.clbPlugins
        Me.ec = New LANVIREX.EventControl
        lSeconds = New System.Windows.Forms.Label
        lTimeout = New System.Windows.Forms.Label
        lDigits = New System.Windows.Forms.Label
        lPad = New System.Windows.Forms.Label
        lFormat = New System.Windows.Forms.Label
        lSave = New System.Windows.Forms.Label
        lTemplate = New System.Windows.Forms.Label
        lTransitionTime = New System.Windows.Forms.Label
        lShowtime = New System.Windows.Forms.Label
        ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        GroupBox2 = New System.Windows.Forms.GroupBox
        lColorPicker = New System.Windows.Forms.Label
        lDragHint = New System.Windows.Forms.Label
        GroupBox2.SuspendLayout()
        CType(Me.nWindow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nDigits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsTabs.SuspendLayout()
        Me.pPrep.SuspendLayout()
        Me.pImage.SuspendLayout()
        Me.pAbout.SuspendLayout()
        CType(Me.pbIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pMenuItems.SuspendLayout()
        Me.pNotifications.SuspendLayout()
        CType(Me.nudShowTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbNotifications.SuspendLayout()
        CType(Me.nudTransitionTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pHotkeys.SuspendLayout()
        Me.pPlugins.SuspendLayout()
        Me.SuspendLayout()
        '
        'lSeconds
        '
        lSeconds.AutoSize = True
        lSeconds.Location = New System.Drawing.Point(169, 8)
        lSeconds.Name = "lSeconds"
        lSeconds.Size = New System.Drawing.Size(50, 13)
        lSeconds.TabIndex = 2
        lSeconds.Text = "seconds."
        '
        'lTimeout
        '
        lTimeout.AutoSize = True
        lTimeout.Location = New System.Drawing.Point(6, 8)
        lTimeout.Name = "lTimeout"
        lTimeout.Size = New System.Drawing.Size(106, 13)
        lTimeout.TabIndex = 0
        lTimeout.Text = "Timed capture delay:"
        '
        'lDigits
        '
        lDigits.AutoSize = True
        lDigits.Location = New System.Drawing.Point(185, 231)
        lDigits.Name = "lDigits"
        lDigits.Size = New System.Drawing.Size(31, 13)
        lDigits.TabIndex = 11
        lDigits.Text = "digits"
        '
        'lPad
        '
        lPad.AutoSize = True
        lPad.Location = New System.Drawing.Point(6, 231)
        lPad.Name = "lPad"
        lPad.Size = New System.Drawing.Size(119, 13)
        lPad.TabIndex = 9
        lPad.Text = "Pad ~N~ with zeroes to"
        '
        'lFormat
        '
        lFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        lFormat.AutoSize = True
        lFormat.Location = New System.Drawing.Point(334, 32)
        lFormat.Name = "lFormat"
        lFormat.Size = New System.Drawing.Size(36, 13)
        lFormat.TabIndex = 3
        lFormat.Text = "format"
        '
        'lSave
        '
        lSave.AutoSize = True
        lSave.Location = New System.Drawing.Point(6, 32)
        lSave.Name = "lSave"
        lSave.Size = New System.Drawing.Size(79, 13)
        lSave.TabIndex = 1
        lSave.Text = "Save images in"
        '
        'lTemplate
        '
        lTemplate.AutoSize = True
        lTemplate.Location = New System.Drawing.Point(6, 148)
        lTemplate.Name = "lTemplate"
        lTemplate.Size = New System.Drawing.Size(327, 78)
        lTemplate.TabIndex = 8
        lTemplate.Text = resources.GetString("lTemplate.Text")
        '
        'lTransitionTime
        '
        lTransitionTime.AutoSize = True
        lTransitionTime.Location = New System.Drawing.Point(6, 67)
        lTransitionTime.Name = "lTransitionTime"
        lTransitionTime.Size = New System.Drawing.Size(106, 13)
        lTransitionTime.TabIndex = 2
        lTransitionTime.Text = "Slide/Fade time (ms):"
        '
        'lShowtime
        '
        lShowtime.AutoSize = True
        lShowtime.Location = New System.Drawing.Point(6, 127)
        lShowtime.Name = "lShowtime"
        lShowtime.Size = New System.Drawing.Size(88, 13)
        lShowtime.TabIndex = 3
        lShowtime.Text = "Display time (ms):"
        '
        'ColumnHeader1
        '
        ColumnHeader1.Text = "Action"
        ColumnHeader1.Width = 175
        '
        'ColumnHeader2
        '
        ColumnHeader2.Text = "Hotkey"
        ColumnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        ColumnHeader2.Width = 175
        '
        'GroupBox2
        '
        GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        GroupBox2.Controls.Add(Me.cbOverlaySelected)
        GroupBox2.Controls.Add(Me.rbOverlaySelected)
        GroupBox2.Controls.Add(Me.rbOverlayPrimary)
        GroupBox2.Controls.Add(Me.rbOverlayAll)
        GroupBox2.Location = New System.Drawing.Point(6, 150)
        GroupBox2.Name = "gbOverlayText"
        GroupBox2.Size = New System.Drawing.Size(382, 92)
        GroupBox2.TabIndex = 7
        GroupBox2.TabStop = False
        GroupBox2.Text = "Show overlay &text on"
        '
        'cbOverlaySelected
        '
        Me.cbOverlaySelected.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbOverlaySelected.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOverlaySelected.Enabled = False
        Me.cbOverlaySelected.FormattingEnabled = True
        Me.cbOverlaySelected.Location = New System.Drawing.Point(24, 65)
        Me.cbOverlaySelected.Name = "cbOverlaySelected"
        Me.cbOverlaySelected.Size = New System.Drawing.Size(352, 21)
        Me.cbOverlaySelected.TabIndex = 3
        '
        'rbOverlaySelected
        '
        Me.rbOverlaySelected.AutoSize = True
        Me.rbOverlaySelected.Location = New System.Drawing.Point(6, 68)
        Me.rbOverlaySelected.Name = "rbOverlaySelected"
        Me.rbOverlaySelected.Size = New System.Drawing.Size(16, 15)
        Me.rbOverlaySelected.TabIndex = 2
        Me.rbOverlaySelected.UseVisualStyleBackColor = True
        '
        'rbOverlayPrimary
        '
        Me.rbOverlayPrimary.AutoSize = True
        Me.rbOverlayPrimary.Location = New System.Drawing.Point(6, 42)
        Me.rbOverlayPrimary.Name = "rbOverlayPrimary"
        Me.rbOverlayPrimary.Size = New System.Drawing.Size(98, 17)
        Me.rbOverlayPrimary.TabIndex = 1
        Me.rbOverlayPrimary.Text = "&Primary monitor"
        Me.rbOverlayPrimary.UseVisualStyleBackColor = True
        '
        'rbOverlayAll
        '
        Me.rbOverlayAll.AutoSize = True
        Me.rbOverlayAll.Checked = True
        Me.rbOverlayAll.Location = New System.Drawing.Point(6, 19)
        Me.rbOverlayAll.Name = "rbOverlayAll"
        Me.rbOverlayAll.Size = New System.Drawing.Size(80, 17)
        Me.rbOverlayAll.TabIndex = 0
        Me.rbOverlayAll.TabStop = True
        Me.rbOverlayAll.Text = "&All monitors"
        Me.rbOverlayAll.UseVisualStyleBackColor = True
        '
        'lColorPicker
        '
        lColorPicker.AutoSize = True
        lColorPicker.Location = New System.Drawing.Point(6, 251)
        lColorPicker.Name = "lColorPicker"
        lColorPicker.Size = New System.Drawing.Size(145, 13)
        lColorPicker.TabIndex = 8
        lColorPicker.Text = "Color Picker clipboard format:"
        '
        'lDragHint
        '
        lDragHint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        lDragHint.AutoSize = True
        lDragHint.Location = New System.Drawing.Point(6, 292)
        lDragHint.Name = "lDragHint"
        lDragHint.Size = New System.Drawing.Size(311, 13)
        lDragHint.TabIndex = 1
        lDragHint.Text = "Drag and drop to change the order in which plugins are invoked."
        '
        'rbBalloon
        '
        Me.rbBalloon.AutoSize = True
        Me.rbBalloon.Location = New System.Drawing.Point(15, 6)
        Me.rbBalloon.Name = "rbBalloon"
        Me.rbBalloon.Size = New System.Drawing.Size(132, 17)
        Me.rbBalloon.TabIndex = 0
        Me.rbBalloon.Text = "Notify with balloon tips"
        Me.rbBalloon.UseVisualStyleBackColor = True
        '
        'rbNotification
        '
        Me.rbNotification.AutoSize = True
        Me.rbNotification.Checked = True
        Me.rbNotification.Location = New System.Drawing.Point(15, 29)
        Me.rbNotification.Name = "rbNotification"
        Me.rbNotification.Size = New System.Drawing.Size(161, 17)
        Me.rbNotification.TabIndex = 1
        Me.rbNotification.TabStop = True
        Me.rbNotification.Text = "Notify with notification boxes"
        Me.rbNotification.UseVisualStyleBackColor = True
        '
        'cbHideTrayIcon
        '
        Me.cbHideTrayIcon.AutoSize = True
        Me.cbHideTrayIcon.Location = New System.Drawing.Point(6, 32)
        Me.cbHideTrayIcon.Name = "cbHideTrayIcon"
        Me.cbHideTrayIcon.Size = New System.Drawing.Size(130, 17)
        Me.cbHideTrayIcon.TabIndex = 3
        Me.cbHideTrayIcon.Text = "Hide &tray icon in shots"
        Me.cbHideTrayIcon.UseVisualStyleBackColor = True
        '
        'nWindow
        '
        Me.nWindow.Location = New System.Drawing.Point(118, 6)
        Me.nWindow.Name = "nWindow"
        Me.nWindow.Size = New System.Drawing.Size(45, 20)
        Me.nWindow.TabIndex = 1
        Me.nWindow.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'nDigits
        '
        Me.nDigits.Location = New System.Drawing.Point(131, 229)
        Me.nDigits.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nDigits.Name = "nDigits"
        Me.nDigits.Size = New System.Drawing.Size(48, 20)
        Me.nDigits.TabIndex = 10
        Me.nDigits.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'tbPattern
        '
        Me.tbPattern.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbPattern.Location = New System.Drawing.Point(25, 125)
        Me.tbPattern.Name = "tbPattern"
        Me.tbPattern.Size = New System.Drawing.Size(363, 20)
        Me.tbPattern.TabIndex = 7
        Me.tbPattern.Text = "~DATETIME~"
        '
        'rbPattern
        '
        Me.rbPattern.AutoSize = True
        Me.rbPattern.Checked = True
        Me.rbPattern.Location = New System.Drawing.Point(6, 102)
        Me.rbPattern.Name = "rbPattern"
        Me.rbPattern.Size = New System.Drawing.Size(147, 17)
        Me.rbPattern.TabIndex = 6
        Me.rbPattern.TabStop = True
        Me.rbPattern.Text = "&Use the following pattern:"
        Me.rbPattern.UseVisualStyleBackColor = True
        '
        'rbPromptName
        '
        Me.rbPromptName.AutoSize = True
        Me.rbPromptName.Location = New System.Drawing.Point(6, 79)
        Me.rbPromptName.Name = "rbPromptName"
        Me.rbPromptName.Size = New System.Drawing.Size(168, 17)
        Me.rbPromptName.TabIndex = 5
        Me.rbPromptName.Text = "&Prompt for filename every time"
        Me.rbPromptName.UseVisualStyleBackColor = True
        '
        'cbEdit
        '
        Me.cbEdit.AutoSize = True
        Me.cbEdit.Location = New System.Drawing.Point(6, 6)
        Me.cbEdit.Name = "cbEdit"
        Me.cbEdit.Size = New System.Drawing.Size(311, 17)
        Me.cbEdit.TabIndex = 0
        Me.cbEdit.Text = "Edit image with default .PNG editor before saving/uploading."
        Me.cbEdit.UseVisualStyleBackColor = True
        '
        'cbFour
        '
        Me.cbFour.AutoSize = True
        Me.cbFour.Location = New System.Drawing.Point(6, 56)
        Me.cbFour.Name = "cbFour"
        Me.cbFour.Size = New System.Drawing.Size(333, 17)
        Me.cbFour.TabIndex = 4
        Me.cbFour.Text = "Prefer &four-letter extensions instead of three-letter when available."
        Me.cbFour.UseVisualStyleBackColor = True
        '
        'cFormat
        '
        Me.cFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cFormat.FormattingEnabled = True
        Me.cFormat.Items.AddRange(New Object() {"the smallest (out of JPEG and PNG)", "Bitmap (BMP)", "Graphics Interchange Format (GIF)", "Joint Photographic Experts Group (JPEG)", "Portable Network Graphics (PNG)", "Tag Image File Format (TIFF)"})
        Me.cFormat.Location = New System.Drawing.Point(91, 29)
        Me.cFormat.Name = "cFormat"
        Me.cFormat.Size = New System.Drawing.Size(237, 21)
        Me.cFormat.TabIndex = 2
        '
        'bApply
        '
        Me.bApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bApply.Enabled = False
        Me.bApply.Image = CType(resources.GetObject("bApply.Image"), System.Drawing.Image)
        Me.bApply.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bApply.Location = New System.Drawing.Point(407, 311)
        Me.bApply.Name = "bApply"
        Me.bApply.Size = New System.Drawing.Size(75, 24)
        Me.bApply.TabIndex = 10
        Me.bApply.Text = "&Apply"
        Me.bApply.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bApply.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bApply.UseVisualStyleBackColor = True
        '
        'bCancel
        '
        Me.bCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bCancel.Image = CType(resources.GetObject("bCancel.Image"), System.Drawing.Image)
        Me.bCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bCancel.Location = New System.Drawing.Point(326, 311)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(75, 24)
        Me.bCancel.TabIndex = 9
        Me.bCancel.Text = "Close"
        Me.bCancel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bCancel.UseVisualStyleBackColor = True
        '
        'bOK
        '
        Me.bOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bOK.Enabled = False
        Me.bOK.Image = CType(resources.GetObject("bOK.Image"), System.Drawing.Image)
        Me.bOK.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bOK.Location = New System.Drawing.Point(245, 311)
        Me.bOK.Name = "bOK"
        Me.bOK.Size = New System.Drawing.Size(75, 24)
        Me.bOK.TabIndex = 8
        Me.bOK.Text = "OK"
        Me.bOK.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bOK.UseVisualStyleBackColor = True
        '
        'tsTabs
        '
        Me.tsTabs.AutoSize = False
        Me.tsTabs.BackColor = System.Drawing.SystemColors.Window
        Me.tsTabs.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsTabs.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsTabs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbMenuItems, Me.tsbHotkeys, Me.tsbNotifications, Me.tsbPrep, Me.tsbImage, Me.tsbPlugins, Me.tsbAbout})
        Me.tsTabs.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.tsTabs.Location = New System.Drawing.Point(0, 0)
        Me.tsTabs.Name = "tsTabs"
        Me.tsTabs.Padding = New System.Windows.Forms.Padding(0)
        Me.tsTabs.Size = New System.Drawing.Size(100, 347)
        Me.tsTabs.TabIndex = 0
        '
        'tsbMenuItems
        '
        Me.tsbMenuItems.BackColor = System.Drawing.SystemColors.Highlight
        Me.tsbMenuItems.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.tsbMenuItems.Image = CType(resources.GetObject("tsbMenuItems.Image"), System.Drawing.Image)
        Me.tsbMenuItems.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbMenuItems.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMenuItems.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.tsbMenuItems.Name = "tsbMenuItems"
        Me.tsbMenuItems.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.tsbMenuItems.Size = New System.Drawing.Size(97, 20)
        Me.tsbMenuItems.Text = "Menu Items"
        Me.tsbMenuItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsbHotkeys
        '
        Me.tsbHotkeys.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tsbHotkeys.Image = CType(resources.GetObject("tsbHotkeys.Image"), System.Drawing.Image)
        Me.tsbHotkeys.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbHotkeys.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbHotkeys.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.tsbHotkeys.Name = "tsbHotkeys"
        Me.tsbHotkeys.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.tsbHotkeys.Size = New System.Drawing.Size(97, 20)
        Me.tsbHotkeys.Text = "Hotkeys"
        Me.tsbHotkeys.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsbNotifications
        '
        Me.tsbNotifications.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tsbNotifications.Image = CType(resources.GetObject("tsbNotifications.Image"), System.Drawing.Image)
        Me.tsbNotifications.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbNotifications.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNotifications.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.tsbNotifications.Name = "tsbNotifications"
        Me.tsbNotifications.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.tsbNotifications.Size = New System.Drawing.Size(97, 20)
        Me.tsbNotifications.Text = "Notifications"
        Me.tsbNotifications.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsbPrep
        '
        Me.tsbPrep.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tsbPrep.Image = CType(resources.GetObject("tsbPrep.Image"), System.Drawing.Image)
        Me.tsbPrep.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbPrep.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPrep.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.tsbPrep.Name = "tsbPrep"
        Me.tsbPrep.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.tsbPrep.Size = New System.Drawing.Size(97, 20)
        Me.tsbPrep.Text = "Capturing"
        Me.tsbPrep.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsbImage
        '
        Me.tsbImage.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tsbImage.Image = CType(resources.GetObject("tsbImage.Image"), System.Drawing.Image)
        Me.tsbImage.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbImage.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.tsbImage.Name = "tsbImage"
        Me.tsbImage.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.tsbImage.Size = New System.Drawing.Size(97, 20)
        Me.tsbImage.Text = "Image"
        Me.tsbImage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsbPlugins
        '
        Me.tsbPlugins.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tsbPlugins.Image = CType(resources.GetObject("tsbPlugins.Image"), System.Drawing.Image)
        Me.tsbPlugins.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbPlugins.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPlugins.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.tsbPlugins.Name = "tsbPlugins"
        Me.tsbPlugins.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.tsbPlugins.Size = New System.Drawing.Size(97, 20)
        Me.tsbPlugins.Text = "Save/Upload"
        Me.tsbPlugins.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsbAbout
        '
        Me.tsbAbout.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tsbAbout.Image = CType(resources.GetObject("tsbAbout.Image"), System.Drawing.Image)
        Me.tsbAbout.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbAbout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAbout.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.tsbAbout.Name = "tsbAbout"
        Me.tsbAbout.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.tsbAbout.Size = New System.Drawing.Size(97, 20)
        Me.tsbAbout.Text = "About"
        Me.tsbAbout.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pPrep
        '
        Me.pPrep.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pPrep.Controls.Add(Me.cbPrintScreen)
        Me.pPrep.Controls.Add(Me.tbColorPicker)
        Me.pPrep.Controls.Add(lColorPicker)
        Me.pPrep.Controls.Add(GroupBox2)
        Me.pPrep.Controls.Add(Me.cbPrintWindow)
        Me.pPrep.Controls.Add(lSeconds)
        Me.pPrep.Controls.Add(Me.cbFresh)
        Me.pPrep.Controls.Add(Me.cbHideTrayIcon)
        Me.pPrep.Controls.Add(Me.nWindow)
        Me.pPrep.Controls.Add(lTimeout)
        Me.pPrep.Location = New System.Drawing.Point(100, 0)
        Me.pPrep.Margin = New System.Windows.Forms.Padding(0)
        Me.pPrep.Name = "pPrep"
        Me.pPrep.Padding = New System.Windows.Forms.Padding(3)
        Me.pPrep.Size = New System.Drawing.Size(394, 308)
        Me.pPrep.TabIndex = 4
        Me.pPrep.Visible = False
        '
        'cbPrintScreen
        '
        Me.cbPrintScreen.AutoSize = True
        Me.cbPrintScreen.Location = New System.Drawing.Point(6, 127)
        Me.cbPrintScreen.Name = "cbPrintScreen"
        Me.cbPrintScreen.Size = New System.Drawing.Size(293, 17)
        Me.cbPrintScreen.TabIndex = 6
        Me.cbPrintScreen.Text = "&Simulate PrintScreen (can capture transparent windows)."
        Me.cbPrintScreen.UseVisualStyleBackColor = True
        '
        'tbColorPicker
        '
        Me.tbColorPicker.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbColorPicker.Location = New System.Drawing.Point(157, 248)
        Me.tbColorPicker.Name = "tbColorPicker"
        Me.tbColorPicker.Size = New System.Drawing.Size(231, 20)
        Me.tbColorPicker.TabIndex = 9
        Me.tbColorPicker.Text = "#RRGGBB (r, g, b)"
        '
        'cbPrintWindow
        '
        Me.cbPrintWindow.AutoSize = True
        Me.cbPrintWindow.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.cbPrintWindow.Location = New System.Drawing.Point(6, 55)
        Me.cbPrintWindow.Name = "cbPrintWindow"
        Me.cbPrintWindow.Size = New System.Drawing.Size(356, 43)
        Me.cbPrintWindow.TabIndex = 4
        Me.cbPrintWindow.Text = "&When capturing windows, don't allow other windows to overlap." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "NOTE: Not all programs" & _
            " support the APIs this option uses and may not" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "render correctly.  Example: Windows XP de" & _
            "sktop will appear black."
        Me.cbPrintWindow.UseVisualStyleBackColor = True
        '
        'cbFresh
        '
        Me.cbFresh.AutoSize = True
        Me.cbFresh.Location = New System.Drawing.Point(6, 104)
        Me.cbFresh.Name = "cbFresh"
        Me.cbFresh.Size = New System.Drawing.Size(341, 17)
        Me.cbFresh.TabIndex = 5
        Me.cbFresh.Text = "When using &overlay, always grab a new screenshot after selection."
        Me.cbFresh.UseVisualStyleBackColor = True
        '
        'pImage
        '
        Me.pImage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pImage.Controls.Add(lTemplate)
        Me.pImage.Controls.Add(lDigits)
        Me.pImage.Controls.Add(lPad)
        Me.pImage.Controls.Add(Me.nDigits)
        Me.pImage.Controls.Add(Me.cbEdit)
        Me.pImage.Controls.Add(lSave)
        Me.pImage.Controls.Add(lFormat)
        Me.pImage.Controls.Add(Me.cFormat)
        Me.pImage.Controls.Add(Me.tbPattern)
        Me.pImage.Controls.Add(Me.cbFour)
        Me.pImage.Controls.Add(Me.rbPattern)
        Me.pImage.Controls.Add(Me.rbPromptName)
        Me.pImage.Location = New System.Drawing.Point(100, 0)
        Me.pImage.Margin = New System.Windows.Forms.Padding(0)
        Me.pImage.Name = "pImage"
        Me.pImage.Padding = New System.Windows.Forms.Padding(3)
        Me.pImage.Size = New System.Drawing.Size(394, 308)
        Me.pImage.TabIndex = 5
        Me.pImage.Visible = False
        '
        'pAbout
        '
        Me.pAbout.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pAbout.Controls.Add(Me.lCount)
        Me.pAbout.Controls.Add(Me.bUpdate)
        Me.pAbout.Controls.Add(Me.lDesc)
        Me.pAbout.Controls.Add(Me.llURL)
        Me.pAbout.Controls.Add(Me.lAuthor)
        Me.pAbout.Controls.Add(Me.lVer)
        Me.pAbout.Controls.Add(Me.lName)
        Me.pAbout.Controls.Add(Me.pbIcon)
        Me.pAbout.Location = New System.Drawing.Point(100, 0)
        Me.pAbout.Margin = New System.Windows.Forms.Padding(0)
        Me.pAbout.Name = "pAbout"
        Me.pAbout.Padding = New System.Windows.Forms.Padding(3)
        Me.pAbout.Size = New System.Drawing.Size(394, 308)
        Me.pAbout.TabIndex = 7
        Me.pAbout.Visible = False
        '
        'lCount
        '
        Me.lCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lCount.AutoSize = True
        Me.lCount.Location = New System.Drawing.Point(6, 284)
        Me.lCount.Name = "lCount"
        Me.lCount.Size = New System.Drawing.Size(155, 13)
        Me.lCount.TabIndex = 6
        Me.lCount.Text = "You have taken 0 screenshots."
        '
        'bUpdate
        '
        Me.bUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bUpdate.Image = My.Resources.Resources.world
        Me.bUpdate.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bUpdate.Location = New System.Drawing.Point(232, 278)
        Me.bUpdate.Name = "bUpdate"
        Me.bUpdate.Size = New System.Drawing.Size(150, 24)
        Me.bUpdate.TabIndex = 5
        Me.bUpdate.Text = "Check For &Updates"
        Me.bUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bUpdate.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bUpdate.UseVisualStyleBackColor = True
        '
        'lDesc
        '
        Me.lDesc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lDesc.Location = New System.Drawing.Point(6, 73)
        Me.lDesc.Name = "lDesc"
        Me.lDesc.Size = New System.Drawing.Size(382, 200)
        Me.lDesc.TabIndex = 4
        '
        'llURL
        '
        Me.llURL.AutoSize = True
        Me.llURL.Location = New System.Drawing.Point(76, 35)
        Me.llURL.Name = "llURL"
        Me.llURL.Size = New System.Drawing.Size(0, 13)
        Me.llURL.TabIndex = 3
        '
        'lAuthor
        '
        Me.lAuthor.AutoSize = True
        Me.lAuthor.Location = New System.Drawing.Point(76, 22)
        Me.lAuthor.Name = "lAuthor"
        Me.lAuthor.Size = New System.Drawing.Size(0, 13)
        Me.lAuthor.TabIndex = 2
        '
        'lVer
        '
        Me.lVer.AutoSize = True
        Me.lVer.Location = New System.Drawing.Point(76, 9)
        Me.lVer.Name = "lVer"
        Me.lVer.Size = New System.Drawing.Size(0, 13)
        Me.lVer.TabIndex = 1
        '
        'lName
        '
        Me.lName.AutoSize = True
        Me.lName.Location = New System.Drawing.Point(76, 9)
        Me.lName.Name = "lName"
        Me.lName.Size = New System.Drawing.Size(0, 13)
        Me.lName.TabIndex = 0
        '
        'pbIcon
        '
        Me.pbIcon.Image = CType(resources.GetObject("pbIcon.Image"), System.Drawing.Image)
        Me.pbIcon.Location = New System.Drawing.Point(6, 6)
        Me.pbIcon.Name = "pbIcon"
        Me.pbIcon.Size = New System.Drawing.Size(64, 64)
        Me.pbIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbIcon.TabIndex = 0
        Me.pbIcon.TabStop = False
        '
        'pMenuItems
        '
        Me.pMenuItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pMenuItems.Controls.Add(Me.clbMenuItems)
        Me.pMenuItems.Controls.Add(Me.cbSubmenus)
        Me.pMenuItems.Location = New System.Drawing.Point(100, 0)
        Me.pMenuItems.Margin = New System.Windows.Forms.Padding(0)
        Me.pMenuItems.Name = "pMenuItems"
        Me.pMenuItems.Padding = New System.Windows.Forms.Padding(3)
        Me.pMenuItems.Size = New System.Drawing.Size(394, 308)
        Me.pMenuItems.TabIndex = 1
        '
        'clbMenuItems
        '
        Me.clbMenuItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbMenuItems.BackColor = System.Drawing.SystemColors.Control
        Me.clbMenuItems.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.clbMenuItems.CheckOnClick = True
        Me.clbMenuItems.ForeColor = System.Drawing.SystemColors.ControlText
        Me.clbMenuItems.FormattingEnabled = True
        Me.clbMenuItems.IntegralHeight = False
        Me.clbMenuItems.Items.AddRange(New Object() {"Draw Rectangle To Capture Now", "Capture Last Selected Area Now", "Capture Desktop Now", "Click To Capture Monitor Now", "Click To Capture Application Now", "Click To Capture Window Now", "Click To Capture Window Client Area Now", "Capture Clipboard Now", "Draw Rectangle To Capture After Timer", "Capture Last Selected Area After Timer", "Capture Desktop After Timer", "Click To Capture Monitor After Timer", "Click To Capture Application After Timer", "Click To Capture Window After Timer", "Click To Capture Window Client Area After Timer", "Color Picker", "Image Format"})
        Me.clbMenuItems.Location = New System.Drawing.Point(6, 6)
        Me.clbMenuItems.Name = "clbMenuItems"
        Me.clbMenuItems.Size = New System.Drawing.Size(382, 273)
        Me.clbMenuItems.TabIndex = 0
        '
        'cbSubmenus
        '
        Me.cbSubmenus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbSubmenus.AutoSize = True
        Me.cbSubmenus.Location = New System.Drawing.Point(6, 285)
        Me.cbSubmenus.Name = "cbSubmenus"
        Me.cbSubmenus.Size = New System.Drawing.Size(174, 17)
        Me.cbSubmenus.TabIndex = 1
        Me.cbSubmenus.Text = "Categorize items into submenus"
        Me.cbSubmenus.UseVisualStyleBackColor = True
        '
        'pNotifications
        '
        Me.pNotifications.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pNotifications.Controls.Add(lShowtime)
        Me.pNotifications.Controls.Add(Me.rbNotification)
        Me.pNotifications.Controls.Add(Me.nudShowTime)
        Me.pNotifications.Controls.Add(Me.gbNotifications)
        Me.pNotifications.Controls.Add(Me.rbBalloon)
        Me.pNotifications.Location = New System.Drawing.Point(100, 0)
        Me.pNotifications.Name = "pNotifications"
        Me.pNotifications.Padding = New System.Windows.Forms.Padding(3)
        Me.pNotifications.Size = New System.Drawing.Size(394, 308)
        Me.pNotifications.TabIndex = 3
        Me.pNotifications.Visible = False
        '
        'nudShowTime
        '
        Me.nudShowTime.Increment = New Decimal(New Integer() {500, 0, 0, 0})
        Me.nudShowTime.Location = New System.Drawing.Point(100, 126)
        Me.nudShowTime.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudShowTime.Name = "nudShowTime"
        Me.nudShowTime.Size = New System.Drawing.Size(64, 20)
        Me.nudShowTime.TabIndex = 4
        Me.nudShowTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudShowTime.Value = New Decimal(New Integer() {5000, 0, 0, 0})
        '
        'gbNotifications
        '
        Me.gbNotifications.Controls.Add(lTransitionTime)
        Me.gbNotifications.Controls.Add(Me.nudTransitionTime)
        Me.gbNotifications.Controls.Add(Me.cbSlide)
        Me.gbNotifications.Controls.Add(Me.cbSystem)
        Me.gbNotifications.Controls.Add(Me.cbFade)
        Me.gbNotifications.Location = New System.Drawing.Point(6, 29)
        Me.gbNotifications.Name = "gbNotifications"
        Me.gbNotifications.Size = New System.Drawing.Size(203, 91)
        Me.gbNotifications.TabIndex = 2
        Me.gbNotifications.TabStop = False
        Me.gbNotifications.Text = "Notify with notification boxes"
        '
        'nudTransitionTime
        '
        Me.nudTransitionTime.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudTransitionTime.Location = New System.Drawing.Point(118, 65)
        Me.nudTransitionTime.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudTransitionTime.Name = "nudTransitionTime"
        Me.nudTransitionTime.Size = New System.Drawing.Size(64, 20)
        Me.nudTransitionTime.TabIndex = 3
        Me.nudTransitionTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudTransitionTime.Value = New Decimal(New Integer() {500, 0, 0, 0})
        '
        'cbSlide
        '
        Me.cbSlide.AutoSize = True
        Me.cbSlide.Checked = True
        Me.cbSlide.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbSlide.Enabled = False
        Me.cbSlide.Location = New System.Drawing.Point(105, 42)
        Me.cbSlide.Name = "cbSlide"
        Me.cbSlide.Size = New System.Drawing.Size(92, 17)
        Me.cbSlide.TabIndex = 1
        Me.cbSlide.Text = "Sliding effects"
        Me.cbSlide.UseVisualStyleBackColor = True
        '
        'cbSystem
        '
        Me.cbSystem.AutoSize = True
        Me.cbSystem.Checked = True
        Me.cbSystem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbSystem.Location = New System.Drawing.Point(6, 19)
        Me.cbSystem.Name = "cbSystem"
        Me.cbSystem.Size = New System.Drawing.Size(119, 17)
        Me.cbSystem.TabIndex = 0
        Me.cbSystem.Text = "Use system settings"
        Me.cbSystem.UseVisualStyleBackColor = True
        '
        'cbFade
        '
        Me.cbFade.AutoSize = True
        Me.cbFade.Checked = True
        Me.cbFade.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbFade.Enabled = False
        Me.cbFade.Location = New System.Drawing.Point(6, 42)
        Me.cbFade.Name = "cbFade"
        Me.cbFade.Size = New System.Drawing.Size(93, 17)
        Me.cbFade.TabIndex = 0
        Me.cbFade.Text = "Fading effects"
        Me.cbFade.UseVisualStyleBackColor = True
        '
        'pHotkeys
        '
        Me.pHotkeys.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pHotkeys.Controls.Add(Me.lHotkey)
        Me.pHotkeys.Controls.Add(Me.cbAlt)
        Me.pHotkeys.Controls.Add(Me.cbCtrl)
        Me.pHotkeys.Controls.Add(Me.cbShift)
        Me.pHotkeys.Controls.Add(Me.cbWin)
        Me.pHotkeys.Controls.Add(Me.cbKey)
        Me.pHotkeys.Controls.Add(Me.lvHotkeys)
        Me.pHotkeys.Location = New System.Drawing.Point(100, 0)
        Me.pHotkeys.Name = "pHotkeys"
        Me.pHotkeys.Padding = New System.Windows.Forms.Padding(3)
        Me.pHotkeys.Size = New System.Drawing.Size(394, 308)
        Me.pHotkeys.TabIndex = 2
        Me.pHotkeys.Visible = False
        '
        'lHotkey
        '
        Me.lHotkey.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lHotkey.AutoSize = True
        Me.lHotkey.Enabled = False
        Me.lHotkey.Location = New System.Drawing.Point(6, 284)
        Me.lHotkey.Name = "lHotkey"
        Me.lHotkey.Size = New System.Drawing.Size(44, 13)
        Me.lHotkey.TabIndex = 1
        Me.lHotkey.Text = "Hotkey:"
        '
        'cbAlt
        '
        Me.cbAlt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbAlt.AutoSize = True
        Me.cbAlt.Enabled = False
        Me.cbAlt.Location = New System.Drawing.Point(207, 283)
        Me.cbAlt.Name = "cbAlt"
        Me.cbAlt.Size = New System.Drawing.Size(38, 17)
        Me.cbAlt.TabIndex = 5
        Me.cbAlt.Text = "Alt"
        Me.cbAlt.UseVisualStyleBackColor = True
        '
        'cbCtrl
        '
        Me.cbCtrl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbCtrl.AutoSize = True
        Me.cbCtrl.Enabled = False
        Me.cbCtrl.Location = New System.Drawing.Point(109, 283)
        Me.cbCtrl.Name = "cbCtrl"
        Me.cbCtrl.Size = New System.Drawing.Size(41, 17)
        Me.cbCtrl.TabIndex = 3
        Me.cbCtrl.Text = "Ctrl"
        Me.cbCtrl.UseVisualStyleBackColor = True
        '
        'cbShift
        '
        Me.cbShift.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbShift.AutoSize = True
        Me.cbShift.Enabled = False
        Me.cbShift.Location = New System.Drawing.Point(56, 283)
        Me.cbShift.Name = "cbShift"
        Me.cbShift.Size = New System.Drawing.Size(47, 17)
        Me.cbShift.TabIndex = 2
        Me.cbShift.Text = "Shift"
        Me.cbShift.UseVisualStyleBackColor = True
        '
        'cbWin
        '
        Me.cbWin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbWin.AutoSize = True
        Me.cbWin.Enabled = False
        Me.cbWin.Location = New System.Drawing.Point(156, 283)
        Me.cbWin.Name = "cbWin"
        Me.cbWin.Size = New System.Drawing.Size(45, 17)
        Me.cbWin.TabIndex = 4
        Me.cbWin.Text = "Win"
        Me.cbWin.UseVisualStyleBackColor = True
        '
        'cbKey
        '
        Me.cbKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbKey.DisplayMember = "Name"
        Me.cbKey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbKey.Enabled = False
        Me.cbKey.FormattingEnabled = True
        Me.cbKey.Location = New System.Drawing.Point(251, 281)
        Me.cbKey.Name = "cbKey"
        Me.cbKey.Size = New System.Drawing.Size(137, 21)
        Me.cbKey.Sorted = True
        Me.cbKey.TabIndex = 6
        '
        'lvHotkeys
        '
        Me.lvHotkeys.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvHotkeys.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {ColumnHeader1, ColumnHeader2})
        Me.lvHotkeys.FullRowSelect = True
        Me.lvHotkeys.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvHotkeys.HideSelection = False
        Me.lvHotkeys.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4, ListViewItem5, ListViewItem6})
        Me.lvHotkeys.Location = New System.Drawing.Point(6, 6)
        Me.lvHotkeys.MultiSelect = False
        Me.lvHotkeys.Name = "lvHotkeys"
        Me.lvHotkeys.ShowGroups = False
        Me.lvHotkeys.Size = New System.Drawing.Size(382, 269)
        Me.lvHotkeys.TabIndex = 0
        Me.lvHotkeys.UseCompatibleStateImageBehavior = False
        Me.lvHotkeys.View = System.Windows.Forms.View.Details
        '
        'pPlugins
        '
        Me.pPlugins.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pPlugins.Controls.Add(lDragHint)
        Me.pPlugins.Controls.Add(Me.lbPlugins)
        Me.pPlugins.Location = New System.Drawing.Point(100, 0)
        Me.pPlugins.Name = "pPlugins"
        Me.pPlugins.Padding = New System.Windows.Forms.Padding(3)
        Me.pPlugins.Size = New System.Drawing.Size(394, 308)
        Me.pPlugins.TabIndex = 6
        Me.pPlugins.Visible = False
        '
        'lbPlugins
        '
        Me.lbPlugins.AllowDrop = True
        Me.lbPlugins.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbPlugins.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.lbPlugins.FormattingEnabled = True
        Me.lbPlugins.IntegralHeight = False
        Me.lbPlugins.Location = New System.Drawing.Point(6, 6)
        Me.lbPlugins.Name = "lbPlugins"
        Me.lbPlugins.ScrollAlwaysVisible = True
        Me.lbPlugins.Size = New System.Drawing.Size(382, 283)
        Me.lbPlugins.TabIndex = 0
        '
        'fOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(494, 347)
        Me.Controls.Add(Me.pHotkeys)
        Me.Controls.Add(Me.pMenuItems)
        Me.Controls.Add(Me.pNotifications)
        Me.Controls.Add(Me.pAbout)
        Me.Controls.Add(Me.pImage)
        Me.Controls.Add(Me.pPlugins)
        Me.Controls.Add(Me.pPrep)
        Me.Controls.Add(Me.tsTabs)
        Me.Controls.Add(Me.bOK)
        Me.Controls.Add(Me.bCancel)
        Me.Controls.Add(Me.bApply)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fOptions"
        Me.ShowInTaskbar = False
        Me.Text = "Options - EasyScreenshot.NET"
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        CType(Me.nWindow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nDigits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsTabs.ResumeLayout(False)
        Me.tsTabs.PerformLayout()
        Me.pPrep.ResumeLayout(False)
        Me.pPrep.PerformLayout()
        Me.pImage.ResumeLayout(False)
        Me.pImage.PerformLayout()
        Me.pAbout.ResumeLayout(False)
        Me.pAbout.PerformLayout()
        CType(Me.pbIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pMenuItems.ResumeLayout(False)
        Me.pMenuItems.PerformLayout()
        Me.pNotifications.ResumeLayout(False)
        Me.pNotifications.PerformLayout()
        CType(Me.nudShowTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbNotifications.ResumeLayout(False)
        Me.gbNotifications.PerformLayout()
        CType(Me.nudTransitionTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pHotkeys.ResumeLayout(False)
        Me.pHotkeys.PerformLayout()
        Me.pPlugins.ResumeLayout(False)
        Me.pPlugins.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bApply As System.Windows.Forms.Button
    Friend WithEvents bCancel As System.Windows.Forms.Button
    Friend WithEvents bOK As System.Windows.Forms.Button
    Friend WithEvents nWindow As System.Windows.Forms.NumericUpDown
    Friend WithEvents cbHideTrayIcon As System.Windows.Forms.CheckBox
    Friend WithEvents cFormat As System.Windows.Forms.ComboBox
    Friend WithEvents cbFour As System.Windows.Forms.CheckBox
    Friend WithEvents tbPattern As System.Windows.Forms.TextBox
    Friend WithEvents rbPattern As System.Windows.Forms.RadioButton
    Friend WithEvents rbPromptName As System.Windows.Forms.RadioButton
    Friend WithEvents nDigits As System.Windows.Forms.NumericUpDown
    Friend WithEvents ec As LANVIREX.EventControl
    Friend WithEvents cbEdit As System.Windows.Forms.CheckBox
    Friend WithEvents tsTabs As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbPrep As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbImage As System.Windows.Forms.ToolStripButton
    Friend WithEvents pPrep As System.Windows.Forms.Panel
    Friend WithEvents pImage As System.Windows.Forms.Panel
    Friend WithEvents tsbAbout As System.Windows.Forms.ToolStripButton
    Friend WithEvents pAbout As System.Windows.Forms.Panel
    Friend WithEvents pbIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lVer As System.Windows.Forms.Label
    Friend WithEvents lName As System.Windows.Forms.Label
    Friend WithEvents lAuthor As System.Windows.Forms.Label
    Friend WithEvents llURL As System.Windows.Forms.LinkLabel
    Friend WithEvents lDesc As System.Windows.Forms.Label
    Friend WithEvents tsbMenuItems As System.Windows.Forms.ToolStripButton
    Friend WithEvents pMenuItems As System.Windows.Forms.Panel
    Friend WithEvents cbSubmenus As System.Windows.Forms.CheckBox
    Friend WithEvents tsbNotifications As System.Windows.Forms.ToolStripButton
    Friend WithEvents pNotifications As System.Windows.Forms.Panel
    Friend WithEvents rbNotification As System.Windows.Forms.RadioButton
    Friend WithEvents rbBalloon As System.Windows.Forms.RadioButton
    Friend WithEvents cbFade As System.Windows.Forms.CheckBox
    Friend WithEvents nudShowTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudTransitionTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents cbSlide As System.Windows.Forms.CheckBox
    Friend WithEvents gbNotifications As System.Windows.Forms.GroupBox
    Friend WithEvents tsbHotkeys As System.Windows.Forms.ToolStripButton
    Friend WithEvents pHotkeys As System.Windows.Forms.Panel
    Friend WithEvents lHotkey As System.Windows.Forms.Label
    Friend WithEvents cbAlt As System.Windows.Forms.CheckBox
    Friend WithEvents cbCtrl As System.Windows.Forms.CheckBox
    Friend WithEvents cbShift As System.Windows.Forms.CheckBox
    Friend WithEvents cbWin As System.Windows.Forms.CheckBox
    Friend WithEvents cbKey As System.Windows.Forms.ComboBox
    Friend WithEvents lvHotkeys As System.Windows.Forms.ListView
    Friend WithEvents clbMenuItems As System.Windows.Forms.CheckedListBox
    Friend WithEvents cbPrintWindow As System.Windows.Forms.CheckBox
    Friend WithEvents cbFresh As System.Windows.Forms.CheckBox
    Friend WithEvents cbOverlaySelected As System.Windows.Forms.ComboBox
    Friend WithEvents rbOverlaySelected As System.Windows.Forms.RadioButton
    Friend WithEvents rbOverlayPrimary As System.Windows.Forms.RadioButton
    Friend WithEvents rbOverlayAll As System.Windows.Forms.RadioButton
    Friend WithEvents tbColorPicker As System.Windows.Forms.TextBox
    Friend WithEvents cbPrintScreen As System.Windows.Forms.CheckBox
    Friend WithEvents tsbPlugins As System.Windows.Forms.ToolStripButton
    Friend WithEvents pPlugins As System.Windows.Forms.Panel
    Friend WithEvents lbPlugins As LANVIREX.EasyScreenshot_NET.clbPlugins
    Friend WithEvents bUpdate As System.Windows.Forms.Button
    Friend WithEvents lCount As System.Windows.Forms.Label
    Friend WithEvents cbSystem As System.Windows.Forms.CheckBox
End Class
