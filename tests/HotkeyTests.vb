''' <summary>
''' The global hotkeys and the window captures, through the user32 stand-in on the X display.
''' </summary>
Public Class HotkeyTests

    ''' <summary>
    ''' Shown fresh before each test and closed after it; the tests click at 400,300, which lies
    ''' inside its bounds of 300 to 620 across and 200 to 440 down.
    ''' </summary>
    Private window As Form

    <SetUp()> _
    Public Sub ShowWindow()
        ' Before each test the output is PNG, and editing, filename prompts, fresh images and
        ' PrintWindow are all off. A test that needs PrintWindow turns it on itself.
        Harness.SetOptions("ImageFormat", "PNG", "EditBeforeSave", False, "UsePrintWindow", False, "TakeFreshImage", False, "PromptForFilename", False)
        window = New Form With {.StartPosition = FormStartPosition.Manual, .Bounds = New Rectangle(300, 200, 320, 240), .BackColor = Color.Green}
        window.Show()
        ' The condition never holds, so WaitFor runs to its limit of 1 and acts as a pause that
        ' lets the new window be drawn before any capture.
        Harness.WaitFor(Function() False, 1)
    End Sub

    <TearDown()> _
    Public Sub CloseWindow()
        window.Close()
        ' The loop steps through the integer values of the enum, so it clears every hotkey from
        ' RectNow through Window. UpdateHotkeys then applies the cleared keys, so a hotkey that
        ' one test registers does not carry into the next.
        For h As Hotkey = Hotkey.RectNow To Hotkey.Window
            Harness.SetOptions(h.ToString & "HotkeyMod", 0, h.ToString & "Hotkey", 0)
        Next
        UpdateHotkeys()
    End Sub

    <Test()> _
    Public Sub HotkeySetInTheOptionsTakesItsCapture()
        Harness.SetOptions("DeskNowHotkeyMod", GlobalHotkey.MOD.CONTROL Or GlobalHotkey.MOD.SHIFT, "DeskNowHotkey", Keys.D)
        UpdateHotkeys()
        ' DeskNow, given Ctrl+Shift+D, is active. RectNow has no entry because the teardown left
        ' its key at 0.
        Assert.That(hotkeys(Hotkey.DeskNow).Active)
        Assert.That(hotkeys(Hotkey.RectNow), [Is].Null)
        ' Counting the shots before the key press lets the wait see a new shot even when earlier
        ' tests left shots in the recorder.
        Dim before As Integer = Harness.Recorder.Shots.Count
        Harness.Xdotool("key ctrl+shift+d")
        Assert.That(Harness.WaitFor(Function() Harness.Recorder.Shots.Count > before), "the hotkey took no capture")
        ' A desktop capture spans the whole virtual screen, every monitor included.
        Assert.That(Harness.Recorder.Shots.Last.Image.Size, [Is].EqualTo(SystemInformation.VirtualScreen.Size))
    End Sub

    <TestCase(Program.Capture.Application), TestCase(Program.Capture.Window), TestCase(Program.Capture.Client)> _
    Public Sub ClickedWindowIsCaptured(ByVal what As Program.Capture)
        ' The click at 400,300 lands on the green window for each of the three capture kinds. All
        ' three are expected to give the window's client size, with its green back colour at pixel
        ' 10,10.
        Dim shot = Harness.Capture(what, "mousemove 400 300 click 1")
        Assert.That(shot.Image.Size, [Is].EqualTo(window.ClientSize))
        Assert.That(shot.Image.GetPixel(10, 10).ToArgb, [Is].EqualTo(Color.Green.ToArgb))
    End Sub

    <Test()> _
    Public Sub ActiveWindowHotkeyCapturesTheFocusedWindow()
        Harness.SetOptions("WinNowHotkeyMod", GlobalHotkey.MOD.ALT, "WinNowHotkey", Keys.W)
        UpdateHotkeys()
        ' The click gives the window the focus, and the WinNow hotkey then captures that focused
        ' window.
        Harness.Xdotool("mousemove 400 300 click 1")
        Dim before As Integer = Harness.Recorder.Shots.Count
        Harness.Xdotool("key alt+w")
        Assert.That(Harness.WaitFor(Function() Harness.Recorder.Shots.Count > before), "the hotkey took no capture")
        Assert.That(Harness.Recorder.Shots.Last.Image.Size, [Is].EqualTo(window.ClientSize))
    End Sub

    <Test()> _
    Public Sub PrintWindowFailingFallsBackToTheScreen()
        ' With PrintWindow on, the Window capture is still expected to show the window's green at
        ' 10,10.
        Harness.SetOptions("UsePrintWindow", True)
        Dim shot = Harness.Capture(Program.Capture.Window, "mousemove 400 300 click 1")
        Assert.That(shot.Image.GetPixel(10, 10).ToArgb, [Is].EqualTo(Color.Green.ToArgb))
    End Sub

    <Test()> _
    Public Sub TypedCombinationSetsTheHotkeyAndApplyStoresIt()
        Dim f As fOptions = MyOptionsForm
        f.Show()
        ' The tab handler is private, so reflection calls it with the Hotkeys button as the
        ' clicked item.
        Reflect.Invoke(f, "tsTabs_ItemClicked", f.tsTabs, New ToolStripItemClickedEventArgs(f.tsbHotkeys))
        Assert.That(Harness.WaitFor(Function() f.pHotkeys.Visible), "the Hotkeys tab stays hidden")
        ' Rows are indexed by the Hotkey value, so the ClientNow row sits at that enum member's
        ' number.
        f.lvHotkeys.Items(Hotkey.ClientNow).Selected = True
        Assert.That(Harness.WaitFor(Function() f.cbKey.Enabled), "the row's key box stays off")
        Assert.That(f.bApply.Enabled, [Is].False)
        ' The key event, S combined with Ctrl and Alt, goes straight to the handler. The row text
        ' lists the modifiers before the key, the Ctrl and Alt boxes tick, and Shift and Win stay
        ' off.
        Reflect.Invoke(f, "cbKey_KeyDown", f.cbKey, New KeyEventArgs(Keys.S Or Keys.Control Or Keys.Alt))
        Assert.That(f.bOK.Enabled AndAlso f.bApply.Enabled, "the typed hotkey can't be applied")
        Dim cell As ListViewItem.ListViewSubItem = f.lvHotkeys.Items(Hotkey.ClientNow).SubItems(1)
        Assert.That(cell.Text, [Is].EqualTo("Ctrl + Alt + S"))
        Assert.That(f.cbCtrl.Checked AndAlso f.cbAlt.Checked AndAlso Not f.cbShift.Checked AndAlso Not f.cbWin.Checked)
        ' Ticking Shift afterwards rewrites the row at once and places Shift first.
        f.cbShift.Checked = True
        Assert.That(cell.Text, [Is].EqualTo("Shift + Ctrl + Alt + S"))
        Reflect.Invoke(f, "Apply")
        ' Apply stores the modifiers as GlobalHotkey.MOD flags OR-ed together and the key without
        ' its modifier bits, then registers the hotkey.
        Assert.That(MyOptions.GetInteger("ClientNowHotkeyMod"), [Is].EqualTo(CInt(GlobalHotkey.MOD.CONTROL Or GlobalHotkey.MOD.ALT Or GlobalHotkey.MOD.SHIFT)))
        Assert.That(MyOptions.GetInteger("ClientNowHotkey"), [Is].EqualTo(CInt(Keys.S)))
        Assert.That(hotkeys(Hotkey.ClientNow).Active)
        f.Hide()
        ' Reopening the form must load the stored combination back into the row.
        f.Show()
        Assert.That(f.lvHotkeys.Items(Hotkey.ClientNow).SubItems(1).Text, [Is].EqualTo("Shift + Ctrl + Alt + S"))
        f.Hide()
    End Sub
End Class
