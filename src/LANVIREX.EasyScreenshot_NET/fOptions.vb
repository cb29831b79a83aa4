' Lets the user view and edit the program's stored options and writes them back to
' Program.MyOptions. Show always calls Revert, which loads every control from the options between
' ec.Block and ec.Allow. Afterwards, edits flow through Changed into ItemChanged, which enables OK
' and Apply only while ec.EventsAllowed is true. Hotkey edits are kept in each hotkey row's second
' subitem Tag as a two-element array {modifiers, key} until Apply copies them out. Apply commits
' all values inside BeginUpdate/EndUpdate, then re-sorts plugins and refreshes hotkeys, menus and
' the two updaters' notification settings. A user close only hides the form, so one instance is
' reused.
Imports System.Reflection

Public Class fOptions
    ''' <summary>
    ''' Lets RefreshCount re-invoke itself on the form's thread when called from another thread.
    ''' </summary>
    Private Delegate Sub RefreshCountDelegate()

    Public Sub New()
        InitializeComponent()
        ' Each tab button's Tag holds its panel; tsTabs_ItemClicked reads this Tag to decide which
        ' panel stays visible.
        tsbMenuItems.Tag = pMenuItems
        tsbHotkeys.Tag = pHotkeys
        tsbNotifications.Tag = pNotifications
        tsbPrep.Tag = pPrep
        tsbImage.Tag = pImage
        tsbPlugins.Tag = pPlugins
        tsbAbout.Tag = pAbout

        ' scale icon
        pbIcon.Image = Program.ScaleBitmap(pbIcon.Image, 4)

        ' populate list of keys
        cbKey.BeginUpdate()
        ' Only literal fields of Keys are enum members, so the combo holds FieldInfo objects. Code
        ' selects one with GetField(name) and reads its value with GetValue(Nothing).
        For Each fi As FieldInfo In GetType(Keys).GetFields()
            If fi.IsLiteral Then
                cbKey.Items.Add(fi)
            End If
        Next
        ' Starts on None so no key shows until a hotkey row is selected.
        cbKey.SelectedItem = GetType(Keys).GetField("None")
        cbKey.EndUpdate()

        ' populate list of screens
        cbOverlaySelected.BeginUpdate()
        cbOverlaySelected.Items.Clear()
        For Each s As Screen In Screen.AllScreens
            Dim name As String = s.DeviceName
            ' A device name can contain a NUL followed by leftover characters, so it is cut at the
            ' first NUL.
            Dim pos As Integer = name.IndexOf(ChrW(0))
            If pos > -1 Then name = name.Substring(0, pos)
            ' Items are added in Screen.AllScreens order, and OverlayTextMonitor stores an index
            ' into this list. A screen left of the primary might read "NAME - -1920, 0 -
            ' 1920x1080".
            cbOverlaySelected.Items.Add(name & " - " & _
                                        s.Bounds.Left.ToString & ", " & _
                                        s.Bounds.Top.ToString & " - " & _
                                        s.Bounds.Width.ToString & "x" & _
                                        s.Bounds.Height.ToString)
        Next
        cbOverlaySelected.EndUpdate()

        ' set up software details
        Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
        lName.Font = New Font(lName.Font, FontStyle.Bold)
        lName.Text = fvi.FileDescription
        ' Placed after the bold font and text are set, so the version label sits 10 pixels past
        ' the name label's right edge.
        lVer.Left = lName.Right + 10
        lVer.Text = New Version(fvi.FileMajorPart, fvi.FileMinorPart, fvi.FileBuildPart, fvi.FilePrivatePart).ToString
        lAuthor.Text = "by " & fvi.CompanyName
        llURL.Text = (New Uri("http://www.software-author.example/")).ToString
        lDesc.Text = fvi.Comments
        ' The update button stays disabled once an update is waiting for a restart;
        ' DisableUpdateButton re-checks this later.
        bUpdate.Enabled = (Not Program.MyUpdate.RestartForUpdate)

        RefreshCount()

        ec.Allow()
    End Sub

    ''' <summary>
    ''' Revert runs first, so edits left unsaved when the form was last hidden are discarded. This
    ''' shadows rather than overrides, so a call through a Form reference goes straight to the base
    ''' Show and skips Revert.
    ''' </summary>
    Public Overloads Sub Show()
        Revert()
        MyBase.Show()
    End Sub

    Public Sub RefreshCount()
        If Me.InvokeRequired Then
            ' Invoke is synchronous, so the caller's thread waits until the label is updated.
            Me.Invoke(New RefreshCountDelegate(AddressOf RefreshCount))
        Else
            Dim num As Integer = Program.MyOptions.GetInteger("Count")
            ' A count of 1 gives "You have taken 1 screenshot."; 0 or 2 add the plural "s".
            lCount.Text = "You have taken " & num.ToString & " screenshot" & IIf(num = 1, "", "s") & "."
        End If
    End Sub

    Private Sub llURL_LinkClicked(ByVal sender As Object, _
                                  ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llURL.LinkClicked
        Program.Open(CType(sender, LinkLabel).Text)
    End Sub

    Public Sub RefreshPlugins()
        lbPlugins.BeginUpdate()
        lbPlugins.Items.Clear()
        lbPlugins.CheckedItems.Clear()
        ' Items keep Program.MyPlugins order, and Apply saves that order as PluginOrder. The check
        ' marks come from each plugin's Enabled state.
        lbPlugins.Items.AddRange(Program.MyPlugins.ToArray)
        For i As Integer = 0 To Program.MyPlugins.Count - 1
            If (Program.MyPlugins.Enabled(Program.MyPlugins.Item(i))) Then
                lbPlugins.CheckedItems.Add(Program.MyPlugins.Item(i))
            End If
        Next
        lbPlugins.EndUpdate()
        lbPlugins.Invalidate()
    End Sub

    Private Sub Revert()
        ec.Block()

        ' Indices 0 to 16 must match the designer's order of clbMenuItems entries; Apply writes
        ' back using the same indices.
        clbMenuItems.SetItemChecked(0, CBool(Program.MyOptions.Item("ShowNowRect")))
        clbMenuItems.SetItemChecked(1, CBool(Program.MyOptions.Item("ShowNowPrevRect")))
        clbMenuItems.SetItemChecked(2, CBool(Program.MyOptions.Item("ShowNowDesk")))
        clbMenuItems.SetItemChecked(3, CBool(Program.MyOptions.Item("ShowNowMonitor")))
        clbMenuItems.SetItemChecked(4, CBool(Program.MyOptions.Item("ShowNowApp")))
        clbMenuItems.SetItemChecked(5, CBool(Program.MyOptions.Item("ShowNowWin")))
        clbMenuItems.SetItemChecked(6, CBool(Program.MyOptions.Item("ShowNowClient")))
        clbMenuItems.SetItemChecked(7, CBool(Program.MyOptions.Item("ShowNowClip")))
        clbMenuItems.SetItemChecked(8, CBool(Program.MyOptions.Item("ShowTimerRect")))
        clbMenuItems.SetItemChecked(9, CBool(Program.MyOptions.Item("ShowTimerPrevRect")))
        clbMenuItems.SetItemChecked(10, CBool(Program.MyOptions.Item("ShowTimerDesk")))
        clbMenuItems.SetItemChecked(11, CBool(Program.MyOptions.Item("ShowTimerMonitor")))
        clbMenuItems.SetItemChecked(12, CBool(Program.MyOptions.Item("ShowTimerApp")))
        clbMenuItems.SetItemChecked(13, CBool(Program.MyOptions.Item("ShowTimerWin")))
        clbMenuItems.SetItemChecked(14, CBool(Program.MyOptions.Item("ShowTimerClient")))
        clbMenuItems.SetItemChecked(15, CBool(Program.MyOptions.Item("ShowColorPicker")))
        clbMenuItems.SetItemChecked(16, CBool(Program.MyOptions.Item("ShowFormat")))
        cbSubmenus.Checked = CBool(Program.MyOptions.Item("Submenus"))

        ' Assumes the Hotkey values from RectNow to Window are consecutive and equal to the row
        ' indices of lvHotkeys. Each row's Tag gets a fresh {Mods, Key} array that the hotkey
        ' editor changes in place.
        For Hotkey As Program.Hotkey = Program.Hotkey.RectNow To Program.Hotkey.Window
            Dim Mods As GlobalHotkey.MOD = Program.MyOptions.Item(Hotkey.ToString & "HotkeyMod")
            Dim Key As Keys = Program.MyOptions.Item(Hotkey.ToString & "Hotkey")
            lvHotkeys.Items.Item(Hotkey).SubItems(1).Tag = New Integer() {Mods, Key}
            DisplayHotkey(lvHotkeys.Items.Item(Hotkey).SubItems(1))
        Next

        rbBalloon.Checked = CBool(Program.MyOptions.Item("UseBalloons"))
        ' Both radio buttons are set from the same option, so exactly one ends up checked.
        rbNotification.Checked = Not Program.MyOptions.GetBoolean("UseBalloons")
        cbSystem.Checked = CBool(Program.MyOptions.Item("NotificationSystem"))
        cbFade.Checked = CBool(Program.MyOptions.Item("NotificationFade"))
        cbSlide.Checked = CBool(Program.MyOptions.Item("NotificationSlide"))
        nudTransitionTime.Value = CDec(Program.MyOptions.Item("NotificationTransitionTime"))
        nudShowTime.Value = CDec(Program.MyOptions.Item("NotificationShowTime"))

        nWindow.Value = CDec(Program.MyOptions.Item("SingleWindowDelay"))
        cbHideTrayIcon.Checked = CBool(Program.MyOptions.Item("HideTrayIcon"))
        cbFresh.Checked = CBool(Program.MyOptions.Item("TakeFreshImage"))
        cbPrintScreen.Checked = CBool(Program.MyOptions.Item("UsePrintScreen"))

        Dim overlay As Integer = Program.MyOptions.GetInteger("OverlayTextMonitor")

        ' Stored encoding: -1 means the primary screen, 0 to n-1 means a screen index, and
        ' anything else means all screens. With two screens, a stored 2 (for example, after a
        ' monitor is unplugged) shows as "all", and Apply will then save -2.
        rbOverlayAll.Checked = ((overlay < -1) OrElse _
                                (overlay >= Screen.AllScreens.Length))
        rbOverlayPrimary.Checked = (overlay = -1)

        rbOverlaySelected.Checked = ((overlay > -1) AndAlso _
                                     (overlay < Screen.AllScreens.Length))
        If rbOverlaySelected.Checked Then
            cbOverlaySelected.SelectedIndex = overlay
        Else
            ' When no specific screen is chosen, the combo shows the primary screen, so switching
            ' to Selected starts there.
            cbOverlaySelected.SelectedIndex = Array.IndexOf(Screen.AllScreens, Screen.PrimaryScreen)
        End If

        tbColorPicker.Text = CStr(Program.MyOptions.Item("ColorPickerFormat"))

        cbEdit.Checked = CBool(Program.MyOptions.Item("EditBeforeSave"))
        ' Aliases map to one index. Any unknown or empty value falls to index 0, which Apply
        ' writes back as "". A stored "JPG" therefore becomes "JPEG" after the next Apply.
        Select Case Program.MyOptions.Item("ImageFormat").ToUpper()
            Case "BMP"
                cFormat.SelectedIndex = 1
            Case "GIF"
                cFormat.SelectedIndex = 2
            Case "JPG", "JPEG"
                cFormat.SelectedIndex = 3
            Case "PNG"
                cFormat.SelectedIndex = 4
            Case "TIFF", "TIF"
                cFormat.SelectedIndex = 5
            Case Else
                cFormat.SelectedIndex = 0
        End Select
        cbFour.Checked = CBool(Program.MyOptions.Item("FourLetterExtensions"))
        If CBool(Program.MyOptions.Item("PromptForFilename")) Then
            rbPromptName.Checked = True
        Else
            rbPattern.Checked = True
        End If
        tbPattern.Text = CStr(Program.MyOptions.Item("FilenamePattern"))
        nDigits.Value = CDec(Program.MyOptions.Item("CountPadding"))
        cbPrintWindow.Checked = CBool(Program.MyOptions.Item("UsePrintWindow"))

        ' Called directly because CheckedChanged does not fire when the radio already had the
        ' loaded state, which would leave tbPattern's enabled state stale.
        FilePatternEnable(Nothing, Nothing)

        RefreshPlugins()

        ' Changed events raised while loading are ignored by ItemChanged, so the form opens in its
        ' unchanged state: OK and Apply off, Cancel labelled Close.
        bOK.Enabled = False
        bApply.Enabled = False
        bCancel.Text = "Close"

        ec.Allow()
    End Sub

    Private Sub DisplayHotkey(ByVal lvsi As ListViewItem.ListViewSubItem)
        ' Tag holds {modifiers, key}, as set by Revert and the hotkey editor.
        Dim Mods As GlobalHotkey.MOD = lvsi.Tag(0)
        Dim Key As Keys = lvsi.Tag(1)

        ' A key of None (0) shows an empty cell even when modifiers are set.
        If Key <= 0 Then
            lvsi.Text = ""
        Else
            Dim text As String = Key.ToString
            If (Mods And GlobalHotkey.MOD.ALT) Then
                ' Each modifier is prepended, so later checks end up further left. The final order
                ' is Shift, Ctrl, Win, Alt: CONTROL Or ALT with F5 gives "Alt + F5", then "Ctrl +
                ' Alt + F5".
                text = "Alt + " & text
            End If
            If (Mods And GlobalHotkey.MOD.WIN) Then
                text = "Win + " & text
            End If
            If (Mods And GlobalHotkey.MOD.CONTROL) Then
                text = "Ctrl + " & text
            End If
            If (Mods And GlobalHotkey.MOD.SHIFT) Then
                text = "Shift + " & text
            End If
            lvsi.Text = text
        End If
    End Sub

    Private Sub Apply()
        ' Every option write below is bracketed by BeginUpdate and the EndUpdate further down.
        Program.MyOptions.BeginUpdate()

        Program.MyOptions.Item("ShowNowRect") = clbMenuItems.GetItemChecked(0)
        Program.MyOptions.Item("ShowNowPrevRect") = clbMenuItems.GetItemChecked(1)
        Program.MyOptions.Item("ShowNowDesk") = clbMenuItems.GetItemChecked(2)
        Program.MyOptions.Item("ShowNowMonitor") = clbMenuItems.GetItemChecked(3)
        Program.MyOptions.Item("ShowNowApp") = clbMenuItems.GetItemChecked(4)
        Program.MyOptions.Item("ShowNowWin") = clbMenuItems.GetItemChecked(5)
        Program.MyOptions.Item("ShowNowClient") = clbMenuItems.GetItemChecked(6)
        Program.MyOptions.Item("ShowNowClip") = clbMenuItems.GetItemChecked(7)
        Program.MyOptions.Item("ShowTimerRect") = clbMenuItems.GetItemChecked(8)
        Program.MyOptions.Item("ShowTimerPrevRect") = clbMenuItems.GetItemChecked(9)
        Program.MyOptions.Item("ShowTimerDesk") = clbMenuItems.GetItemChecked(10)
        Program.MyOptions.Item("ShowTimerMonitor") = clbMenuItems.GetItemChecked(11)
        Program.MyOptions.Item("ShowTimerApp") = clbMenuItems.GetItemChecked(12)
        Program.MyOptions.Item("ShowTimerWin") = clbMenuItems.GetItemChecked(13)
        Program.MyOptions.Item("ShowTimerClient") = clbMenuItems.GetItemChecked(14)
        Program.MyOptions.Item("ShowColorPicker") = clbMenuItems.GetItemChecked(15)
        Program.MyOptions.Item("ShowFormat") = clbMenuItems.GetItemChecked(16)

        ' Copies each row's Tag back using the same row-to-Hotkey mapping that Revert used.
        For Hotkey As Program.Hotkey = Program.Hotkey.RectNow To Program.Hotkey.Window
            Program.MyOptions.Item(Hotkey.ToString & "HotkeyMod") = _
                lvHotkeys.Items.Item(Hotkey).SubItems(1).Tag(0)
            Program.MyOptions.Item(Hotkey.ToString & "Hotkey") = _
                lvHotkeys.Items.Item(Hotkey).SubItems(1).Tag(1)
        Next

        Program.MyOptions.Item("Submenus") = cbSubmenus.Checked

        Program.MyOptions.Item("UseBalloons") = rbBalloon.Checked
        Program.MyOptions.Item("NotificationSystem") = cbSystem.Checked
        Program.MyOptions.Item("NotificationFade") = cbFade.Checked
        Program.MyOptions.Item("NotificationSlide") = cbSlide.Checked
        Program.MyOptions.Item("NotificationTransitionTime") = nudTransitionTime.Value
        Program.MyOptions.Item("NotificationShowTime") = nudShowTime.Value

        Program.MyOptions.Item("SingleWindowDelay") = nWindow.Value
        Program.MyOptions.Item("HideTrayIcon") = cbHideTrayIcon.Checked
        Program.MyOptions.Item("TakeFreshImage") = cbFresh.Checked
        Program.MyOptions.Item("UsePrintScreen") = cbPrintScreen.Checked

        ' Inverse of Revert's encoding: -2 for all screens, -1 for the primary, otherwise the
        ' combo index, which matches Screen.AllScreens order.
        If rbOverlayAll.Checked Then
            Program.MyOptions.Item("OverlayTextMonitor") = -2
        ElseIf rbOverlayPrimary.Checked Then
            Program.MyOptions.Item("OverlayTextMonitor") = -1
        Else
            Program.MyOptions.Item("OverlayTextMonitor") = cbOverlaySelected.SelectedIndex
        End If

        Program.MyOptions.Item("ColorPickerFormat") = tbColorPicker.Text

        Program.MyOptions.Item("EditBeforeSave") = cbEdit.Checked
        ' Index 0 is saved as an empty string, which Revert maps back to index 0.
        Select Case cFormat.SelectedIndex
            Case 1
                Program.MyOptions.Item("ImageFormat") = "BMP"
            Case 2
                Program.MyOptions.Item("ImageFormat") = "GIF"
            Case 3
                Program.MyOptions.Item("ImageFormat") = "JPEG"
            Case 4
                Program.MyOptions.Item("ImageFormat") = "PNG"
            Case 5
                Program.MyOptions.Item("ImageFormat") = "TIFF"
            Case Else
                Program.MyOptions.Item("ImageFormat") = ""
        End Select
        Program.MyOptions.Item("FourLetterExtensions") = cbFour.Checked
        Program.MyOptions.Item("PromptForFilename") = rbPromptName.Checked
        Program.MyOptions.Item("FilenamePattern") = tbPattern.Text
        Program.MyOptions.Item("CountPadding") = nDigits.Value
        Program.MyOptions.Item("UsePrintWindow") = cbPrintWindow.Checked

        ' The MultiValue lists are cleared and refilled in place. Plugins are identified by full
        ' type name: checked items give EnabledPlugins, and all items in list order give
        ' PluginOrder.
        Dim pl As Options.Option.MultiValue = Program.MyOptions.Item("EnabledPlugins")
        pl.Clear()
        For Each plugin As Plugins.IPlugin In lbPlugins.CheckedItems
            pl.Add(plugin.GetType.FullName)
        Next

        pl = Program.MyOptions.Item("PluginOrder")
        pl.Clear()
        For Each plugin As Plugins.IPlugin In lbPlugins.Items
            pl.Add(plugin.GetType.FullName)
        Next

        Program.MyOptions.EndUpdate()

        ' Plugins are re-sorted only after EndUpdate, once the new PluginOrder has been written.
        Program.MyPlugins.Sort(New Plugins.PluginsList.UserSortComparer)

        bOK.Enabled = False
        bApply.Enabled = False
        bCancel.Text = "Close"

        ' Hotkeys and menus are refreshed only after the options have been committed.
        Program.UpdateHotkeys()
        Program.UpdateMenus()

        ' The same notification settings go to both updater objects so their notifications match
        ' the rest of the program.
        Program.MyUpdate.NotificationFade = cbFade.Checked
        Program.MyUpdate.NotificationShowTime = nudShowTime.Value
        Program.MyUpdate.NotificationSlide = cbSlide.Checked
        Program.MyUpdate.NotificationSystemTransition = cbSystem.Checked
        Program.MyUpdate.NotificationTransitionTime = nudTransitionTime.Value
        Program.MyUpdate.UseBalloons = rbBalloon.Checked

        Program.MyPluginUpdate.NotificationFade = cbFade.Checked
        Program.MyPluginUpdate.NotificationShowTime = nudShowTime.Value
        Program.MyPluginUpdate.NotificationSlide = cbSlide.Checked
        Program.MyPluginUpdate.NotificationSystemTransition = cbSystem.Checked
        Program.MyPluginUpdate.NotificationTransitionTime = nudTransitionTime.Value
        Program.MyPluginUpdate.UseBalloons = rbBalloon.Checked
    End Sub

    Private Sub tsTabs_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsTabs.ItemClicked
        Dim ts As ToolStrip = CType(sender, ToolStrip)
        ' Highlights only the clicked button and resets the others to normal window colours.
        For Each tsi As ToolStripItem In ts.Items
            If e.ClickedItem Is tsi Then
                tsi.BackColor = SystemColors.Highlight
                tsi.ForeColor = SystemColors.HighlightText
            Else
                tsi.BackColor = SystemColors.Window
                tsi.ForeColor = SystemColors.WindowText
            End If
        Next
        Dim shown As Panel = CType(e.ClickedItem.Tag, Panel)
        ' Every Panel placed directly on the form is treated as a tab page; any other top-level
        ' Panel would be hidden too.
        For Each p As Control In Me.Controls
            If TypeOf p Is Panel Then
                p.Visible = (p Is shown)
            End If
        Next
    End Sub

    Public Sub SelectAboutTab()
        ' Reuses the tab handler by faking a click on the About button.
        tsTabs_ItemClicked(tsTabs, New ToolStripItemClickedEventArgs(tsbAbout))
    End Sub

    Private Sub ItemChanged()
        ' Events raised during Revert or while hotkey controls are updated between Block and Allow
        ' fall through here without marking the form changed.
        If ec.EventsAllowed() Then
            bOK.Enabled = True
            bApply.Enabled = True
            bCancel.Text = "Cancel"
        End If
    End Sub

    ''' <summary>
    ''' Every editable control is routed here, so a control added to the form needs its event listed
    ''' for OK and Apply to react to it.
    ''' </summary>
    Private Sub Changed(ByVal sender As Object, ByVal e As EventArgs) _
        Handles rbBalloon.CheckedChanged, rbNotification.CheckedChanged, _
            cbHideTrayIcon.CheckedChanged, rbPattern.CheckedChanged, _
            rbPromptName.CheckedChanged, nWindow.ValueChanged, _
            cbFresh.CheckedChanged, clbMenuItems.ItemCheck, cbFour.CheckedChanged, _
            cFormat.SelectedIndexChanged, lbPlugins.ItemChanged, _
            tbPattern.TextChanged, cbSubmenus.CheckedChanged, cbFade.CheckedChanged, _
            nudShowTime.ValueChanged, nudTransitionTime.ValueChanged, _
            cbSlide.CheckedChanged, cbSystem.CheckedChanged, _
            cbOverlaySelected.SelectedIndexChanged, _
            rbOverlaySelected.CheckedChanged, rbOverlayPrimary.CheckedChanged, _
            rbOverlayAll.CheckedChanged, tbColorPicker.TextChanged, _
            cbPrintWindow.CheckedChanged, cbPrintScreen.CheckedChanged, _
            cbEdit.CheckedChanged, nDigits.ValueChanged, _
            cbAlt.CheckedChanged, cbCtrl.CheckedChanged, _
            cbShift.CheckedChanged, cbWin.CheckedChanged, _
            cbKey.SelectionChangeCommitted
        ItemChanged()
    End Sub

    Private Sub FilePatternEnable(ByVal sender As Object, ByVal e As EventArgs) _
        Handles rbPattern.CheckedChanged, rbPromptName.CheckedChanged
        ' The pattern text box is editable only when the pattern option is chosen, not when
        ' prompting for a name.
        tbPattern.Enabled = rbPattern.Checked
    End Sub

    Private Sub bOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOK.Click
        ' Apply runs before hiding, so the options are stored even though the form object stays
        ' alive.
        Apply()
        Me.Hide()
    End Sub

    Private Sub bCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCancel.Click
        Me.Hide()
    End Sub

    Private Sub bApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bApply.Click
        Apply()
    End Sub

    ''' <summary>
    ''' The base handler runs first. Only a close started by the user is cancelled and turned into
    ''' Hide; other close reasons, such as system shutdown, proceed.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    Private Sub lvHotkeys_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvHotkeys.SelectedIndexChanged
        ' Setting the check boxes and key combo below would otherwise raise their handlers, which
        ' would write back into the row's Tag and mark the form changed.
        ec.Block()

        Dim lv As ListView = CType(sender, ListView)
        ' With no selection, or a row without a Tag, the editor is cleared and disabled, so the
        ' editing handlers are only reached with a selected row.
        If (lv.SelectedIndices.Count < 1) OrElse (lv.SelectedItems(0).SubItems(1).Tag Is Nothing) Then
            lHotkey.Enabled = False
            cbShift.Enabled = False
            cbShift.Checked = False
            cbCtrl.Enabled = False
            cbCtrl.Checked = False
            cbWin.Enabled = False
            cbWin.Checked = False
            cbAlt.Enabled = False
            cbAlt.Checked = False
            cbKey.Enabled = False
            cbKey.SelectedItem = GetType(Keys).GetField("None")
        Else
            Dim Hotkey As Program.Hotkey = lv.SelectedIndices(0)
            Dim Key As Keys = lv.SelectedItems(0).SubItems(1).Tag(1)
            Dim Mods As GlobalHotkey.MOD = lv.SelectedItems(0).SubItems(1).Tag(0)
            lHotkey.Enabled = True
            cbShift.Enabled = True
            ' Each check box reflects one bit of the stored modifier mask.
            cbShift.Checked = (Mods And GlobalHotkey.MOD.SHIFT)
            cbCtrl.Enabled = True
            cbCtrl.Checked = (Mods And GlobalHotkey.MOD.CONTROL)
            cbWin.Enabled = True
            cbWin.Checked = (Mods And GlobalHotkey.MOD.WIN)
            cbAlt.Enabled = True
            cbAlt.Checked = (Mods And GlobalHotkey.MOD.ALT)
            cbKey.Enabled = True
            ' Re-selects the combo entry by the enum name of the stored key.
            cbKey.SelectedItem = GetType(Keys).GetField(Key.ToString)
        End If

        ec.Allow()
    End Sub

    Private Sub cbKey_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbKey.SelectionChangeCommitted
        If Not ec.EventsAllowed Then Exit Sub
        Dim cb As ComboBox = CType(sender, ComboBox)
        ' Relies on a selected row, which lvHotkeys_SelectedIndexChanged ensures by enabling the
        ' combo only when one exists.
        Dim lvsi As ListViewItem.ListViewSubItem = lvHotkeys.SelectedItems(0).SubItems(1)
        ' Stores the enum value behind the chosen FieldInfo as the key half of the Tag.
        lvsi.Tag(1) = CType(cb.SelectedItem, FieldInfo).GetValue(Nothing)
        DisplayHotkey(lvsi)
    End Sub

    Private Sub Mod_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAlt.CheckedChanged, cbCtrl.CheckedChanged, cbShift.CheckedChanged, cbWin.CheckedChanged
        If Not ec.EventsAllowed Then Exit Sub
        Dim lvsi As ListViewItem.ListViewSubItem = lvHotkeys.SelectedItems(0).SubItems(1)
        ' Rebuilds the whole mask from the four boxes, so ticking Shift and Ctrl gives SHIFT Or
        ' CONTROL regardless of which box changed.
        lvsi.Tag(0) = (IIf(cbShift.Checked, GlobalHotkey.MOD.SHIFT, 0) Or _
                       IIf(cbCtrl.Checked, GlobalHotkey.MOD.CONTROL, 0) Or _
                       IIf(cbWin.Checked, GlobalHotkey.MOD.WIN, 0) Or _
                       IIf(cbAlt.Checked, GlobalHotkey.MOD.ALT, 0))
        DisplayHotkey(lvsi)
    End Sub

    Private Sub cbKey_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbKey.KeyDown
        Dim cb As ComboBox = CType(sender, ComboBox)
        Dim Key As Keys = e.KeyCode
        Dim lvsi As ListViewItem.ListViewSubItem = lvHotkeys.SelectedItems(0).SubItems(1)

        ' KeyEventArgs has no Win flag, so the Win keys are polled directly. Only the high bit
        ' (a negative result) tells that the key is down now.
        Dim winDown As Boolean = ((WinAPI.GetAsyncKeyState(Keys.LWin) < 0) OrElse _
                                 (WinAPI.GetAsyncKeyState(Keys.RWin) < 0))

        Select Case Key
            ' A modifier key pressed on its own (Keys.Menu is Alt) becomes None, so holding Ctrl
            ' only ticks the box. Pressing Ctrl+Shift+S gives "Shift + Ctrl + S".
            Case Keys.ShiftKey, Keys.ControlKey, Keys.LWin, Keys.RWin, Keys.Menu
                Key = Keys.None
        End Select

        ' The boxes and combo are set while blocked so Mod_CheckedChanged and the selection
        ' handlers don't run. The Tag is then written once below and ItemChanged is called
        ' explicitly.
        ec.Block()
        cbShift.Checked = e.Shift
        cbCtrl.Checked = e.Control
        cbWin.Checked = winDown
        cbAlt.Checked = e.Alt
        cbKey.SelectedItem = GetType(Keys).GetField(Key.ToString)
        ec.Allow()

        lvsi.Tag(0) = (IIf(cbShift.Checked, GlobalHotkey.MOD.SHIFT, 0) Or _
                       IIf(cbCtrl.Checked, GlobalHotkey.MOD.CONTROL, 0) Or _
                       IIf(cbWin.Checked, GlobalHotkey.MOD.WIN, 0) Or _
                       IIf(cbAlt.Checked, GlobalHotkey.MOD.ALT, 0))
        lvsi.Tag(1) = Key

        DisplayHotkey(lvsi)
        ItemChanged()
        ' Suppressing the key press stops the combo from also handling the key itself, for example
        ' by jumping to an item.
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    Private Sub cbKey_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbKey.GotFocus
        ' All global hotkeys are switched off while the key combo has focus, so pressing an
        ' existing hotkey is captured here instead of triggering it.
        For Each h As GlobalHotkey In Program.hotkeys
            If h IsNot Nothing Then
                h.Active = False
            End If
        Next
    End Sub

    Private Sub cbKey_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbKey.LostFocus
        ' Switches every existing global hotkey back on when capture ends.
        For Each h As GlobalHotkey In Program.hotkeys
            If h IsNot Nothing Then
                h.Active = True
            End If
        Next
    End Sub

    Private Sub rbNotification_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles rbNotification.CheckedChanged
        ' The notification detail settings are editable only when the notification style is chosen
        ' over balloons.
        gbNotifications.Enabled = CType(sender, RadioButton).Checked
    End Sub

    Private Sub rbOverlaySelected_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles rbOverlaySelected.CheckedChanged
        ' The screen list is editable only when a specific screen is chosen.
        cbOverlaySelected.Enabled = CType(sender, RadioButton).Checked
    End Sub

    Private Sub bUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bUpdate.Click
        ' Disabled at once so a second check can't start while one is running; DisableUpdateButton
        ' re-enables it unless a restart is pending.
        bUpdate.Enabled = False
        Program.CheckForUpdates()
    End Sub

    Private Sub cbSystem_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSystem.CheckedChanged
        ' Fade and slide only apply when the system transition is off.
        cbFade.Enabled = Not cbSystem.Checked
        cbSlide.Enabled = Not cbSystem.Checked
    End Sub

    Public Sub DisableUpdateButton()
        ' Keeps the update button disabled while an installed update is waiting for a restart.
        bUpdate.Enabled = Not Program.MyUpdate.RestartForUpdate
    End Sub
End Class
