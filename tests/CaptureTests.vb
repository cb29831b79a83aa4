Imports System.IO

''' <summary>
''' Every capture mode through the program's own code, and the output rules they rest on.
''' </summary>
Public Class CaptureTests

    ''' <summary>
    ''' Runs before every test. Options keep their values between tests, so each test starts from
    ''' this same set and changes only what it needs.
    ''' </summary>
    <SetUp()> _
    Public Sub Defaults()
        Harness.SetOptions("ImageFormat", "PNG", "TakeFreshImage", False, "EditBeforeSave", False, _
            "PromptForFilename", False, "FourLetterExtensions", False, "FilenamePattern", "~DATETIME~", "UsePrintWindow", False)
    End Sub

    <Test()> _
    Public Sub DesktopCaptureIsNamedCountedAndHandedToThePlugins()
        Harness.SetOptions("FilenamePattern", "shot~N~", "CountPadding", 5)
        ' The count is read before the capture; with 41 stored, the name must be shot00042.png and
        ' the stored count 42.
        Dim count As Integer = MyOptions.GetInteger("Count")
        Dim shot = Harness.Capture(Program.Capture.Desktop)
        Assert.That(shot.Name, [Is].EqualTo("shot" & (count + 1).ToString("00000") & ".png"))
        Assert.That(MyOptions.GetInteger("Count"), [Is].EqualTo(count + 1))
        Assert.That(shot.Image.Size, [Is].EqualTo(SystemInformation.VirtualScreen.Size))
        ' The first bytes of the PNG file signature.
        Assert.That(shot.Data.Take(4).ToArray, [Is].EqualTo(New Byte() {&H89, &H50, &H4E, &H47}))
    End Sub

    <Test()> _
    Public Sub DrawnRectangleIsCapturedAndRememberedAsTheLastArea()
        ' The button goes down at (100, 100) and up at (300, 250); the middle move only exercises
        ' dragging. That gives 300 - 100 by 250 - 100, which is 200 by 150.
        Dim shot = Harness.Capture(Program.Capture.Rect, "mousemove 100 100 mousedown 1 mousemove 200 150 mousemove 300 250 mouseup 1")
        Assert.That(shot.Image.Size, [Is].EqualTo(New Size(200, 150)))
        ' No gesture is given, so the size can only come from the remembered rectangle.
        shot = Harness.Capture(Program.Capture.LastArea)
        Assert.That(shot.Image.Size, [Is].EqualTo(New Size(200, 150)))
    End Sub

    <Test()> _
    Public Sub EscapeCancelsTheSelection()
        Dim before As Integer = Harness.Recorder.Shots.Count
        StartCapture(Program.Capture.Rect, False)
        ' Esc is sent only once the selector is showing, so the key reaches it.
        Harness.WaitFor(Function() Application.OpenForms.OfType(Of AreaSelect).Any(Function(f) f.Visible))
        Harness.Xdotool("key Escape")
        Assert.That(Harness.WaitFor(Function() Not Application.OpenForms.OfType(Of AreaSelect).Any), "the selector stays open")
        Assert.That(Harness.Recorder.Shots.Count, [Is].EqualTo(before))
    End Sub

    <Test()> _
    Public Sub ClickedMonitorIsCaptured()
        ' The expected size is the primary screen's, so this assumes (400, 300) lies on the
        ' primary screen.
        Dim shot = Harness.Capture(Program.Capture.Monitor, "mousemove 400 300 click 1")
        Assert.That(shot.Image.Size, [Is].EqualTo(Screen.PrimaryScreen.Bounds.Size))
    End Sub

    ''' <summary>
    ''' Mono's X11 clipboard gives back no image (its conversion of images is not written), so here
    ''' the capture takes the path of an empty clipboard: a notification and no screenshot.
    ''' </summary>
    <Test()> _
    Public Sub ClipboardWithoutImageNotifiesAndCapturesNothing()
        ' With balloons off, the message appears as a Notification form whose Rtf can be searched.
        Harness.SetOptions("UseBalloons", False)
        Clipboard.SetText("no image")
        Dim before As Integer = Harness.Recorder.Shots.Count
        StartCapture(Program.Capture.Clipboard, False)
        Assert.That(Harness.WaitFor(Function() Application.OpenForms.OfType(Of Notification).Any(Function(n) n.Rtf.Contains("holds no image"))))
        Assert.That(Harness.Recorder.Shots.Count, [Is].EqualTo(before))
    End Sub

    <Test()> _
    Public Sub TimedCaptureWaitsTheDelay()
        Harness.SetOptions("SingleWindowDelay", 2)
        Dim before As Integer = Harness.Recorder.Shots.Count
        StartCapture(Program.Capture.Desktop, True)
        ' A condition that is never true just pumps messages for one second. At that point the
        ' 2-second delay has not run out, so no shot may have arrived yet.
        Harness.WaitFor(Function() False, 1)
        Assert.That(Harness.Recorder.Shots.Count, [Is].EqualTo(before))
        Assert.That(Harness.WaitFor(Function() Harness.Recorder.Shots.Count > before, 5))
    End Sub

    <Test()> _
    Public Sub ColorPickerCopiesTheClickedColourInTheChosenFormat()
        Harness.SetOptions("ColorPickerFormat", "#RRGGBB (r, g, b)")
        ' Point (600, 480) lies inside this form, which spans 500 to 700 across and 400 to 550
        ' down. Its colour 18, 52, 255 is 12, 34, FF in hex, hence the expected text.
        Using f As New Form With {.BackColor = Color.FromArgb(18, 52, 255), .StartPosition = FormStartPosition.Manual, .Bounds = New Rectangle(500, 400, 200, 150)}
            f.Show()
            ' Gives the form time to paint before the picker takes its screen image.
            Harness.WaitFor(Function() False, 1)
            StartCapture(Program.Capture.ColorPicker, False)
            Harness.WaitFor(Function() Application.OpenForms.OfType(Of AreaSelect).Any(Function(s) s.Visible))
            Harness.WaitFor(Function() False, 1)
            Harness.Xdotool("mousemove 600 480 click 1")
            Assert.That(Harness.WaitFor(Function() Clipboard.GetText = "#1234FF (18, 52, 255)"), Clipboard.GetText)
            ' An empty format copies nothing, and the program goes on.
            Harness.SetOptions("ColorPickerFormat", "")
            StartCapture(Program.Capture.ColorPicker, False)
            Harness.WaitFor(Function() Application.OpenForms.OfType(Of AreaSelect).Any(Function(s) s.Visible))
            Harness.WaitFor(Function() False, 1)
            Harness.Xdotool("mousemove 600 480 click 1")
            Assert.That(Harness.WaitFor(Function() Not Application.OpenForms.OfType(Of AreaSelect).Any), "the picker stays open")
            ' The clipboard still holds the first result, so the empty format wrote nothing.
            Assert.That(Clipboard.GetText, [Is].EqualTo("#1234FF (18, 52, 255)"))
            ' A later capture that succeeds shows the program carried on after the empty format.
            Harness.Capture(Program.Capture.Desktop)
        End Using
    End Sub

    <Test()> _
    Public Sub EditBeforeSaveTakesBackTheEditedImage()
        Dim plain As Color = Harness.Capture(Program.Capture.Desktop).Image.GetPixel(0, 0)
        Harness.SetOptions("EditBeforeSave", True)
        Dim edited As Color = Harness.Capture(Program.Capture.Desktop).Image.GetPixel(0, 0)
        ' The test expects editing to invert each channel: a plain pixel of 10, 20, 30 must come
        ' back as 245, 235, 225.
        Assert.That(edited, [Is].EqualTo(Color.FromArgb(255 - plain.R, 255 - plain.G, 255 - plain.B)))
    End Sub

    <Test()> _
    Public Sub FourLetterExtensionsNameTheFileJpeg()
        Harness.SetOptions("ImageFormat", "JPEG", "FourLetterExtensions", True)
        Dim shot = Harness.Capture(Program.Capture.Desktop)
        Assert.That(shot.Name, Does.EndWith(".jpeg"))
        ' The JPEG start-of-image marker, so the content matches the .jpeg name.
        Assert.That(shot.Data.Take(2).ToArray, [Is].EqualTo(New Byte() {&HFF, &HD8}))
    End Sub

    <Test()> _
    Public Sub PatternFillsDateTimeAndPaddedCount()
        Harness.SetOptions("CountPadding", 4)
        ' Padding 4 turns 7 into 0007; 123456 is longer than the padding and stays whole.
        Assert.That(Program.FileName("a~N~b", 7), [Is].EqualTo("a0007b"))
        Assert.That(Program.FileName("~N~", 123456), [Is].EqualTo("123456"))
        ' The date and time are filled as year-month-day_hour-minute-second, each part
        ' zero-padded.
        Assert.That(Program.FileName("x ~DATETIME~", 1), Does.Match("^x \d{4}-\d\d-\d\d_\d\d-\d\d-\d\d$"))
    End Sub

    <Test()> _
    Public Sub SmallestFormatPicksTheSmallerOfJpegAndPng()
        Dim ext As String = Nothing
        Dim flat As New Bitmap(64, 64)
        ' An empty format asks for the smaller encoding. A blank image compresses smaller as PNG,
        ' while seeded random noise comes out smaller as JPEG.
        Program.Encode(flat, "", ext)
        Assert.That(ext, [Is].EqualTo("png"))
        Dim noisy As New Bitmap(64, 64)
        Dim rnd As New Random(1)
        For x As Integer = 0 To 63
            For y As Integer = 0 To 63
                noisy.SetPixel(x, y, Color.FromArgb(rnd.Next(256), rnd.Next(256), rnd.Next(256)))
            Next
        Next
        Program.Encode(noisy, "", ext)
        Assert.That(ext, [Is].EqualTo("jpg"))
        ' A named format is kept as given and reported back in ext.
        Dim data() As Byte = Program.Encode(flat, "tif", ext)
        Assert.That(ext, [Is].EqualTo("tif"))
        ' A BMP file starts with the letters BM.
        Assert.That(Program.Encode(flat, "bmp", ext).Take(2).ToArray, [Is].EqualTo(New Byte() {AscW("B"c), AscW("M"c)}))
    End Sub

    <Test()> _
    Public Sub ColorTextFillsHexAndDecimalTokens()
        ' Each channel becomes two upper-case hex digits: 255, 16, 1 gives FF, 10, 01.
        Assert.That(Program.ColorText("#RRGGBB (r, g, b)", Color.FromArgb(255, 16, 1)), [Is].EqualTo("#FF1001 (255, 16, 1)"))
        Assert.That(Program.ColorText("#RRGGBB (r, g, b)", Color.FromArgb(171, 188, 18)), [Is].EqualTo("#ABBC12 (171, 188, 18)"))
    End Sub

    ''' <summary>
    ''' A capture taken while the plugins still work on the one before waits for them, and the UI
    ''' does not wait.
    ''' </summary>
    <Test()> _
    Public Sub CapturesReachThePluginsOneAfterAnother()
        ' With six digits the names sort in capture order as plain strings, which the last
        ' assertion relies on.
        Harness.SetOptions("FilenamePattern", "~N~", "CountPadding", 6)
        Dim before As Integer = Harness.Recorder.Shots.Count
        ' Each image now holds the plugin for one second, as a slow upload would.
        Harness.Recorder.Delay = 1000
        Try
            StartCapture(Program.Capture.Desktop, False)
            StartCapture(Program.Capture.Desktop, False)
            ' Neither capture has been recorded yet, so StartCapture returned before the plugins
            ' finished.
            Assert.That(Harness.Recorder.Shots.Count, [Is].EqualTo(before))
            Assert.That(Harness.WaitFor(Function() Harness.Recorder.Shots.Count = before + 2), "a capture was lost")
        Finally
            ' Reset in Finally so that a failure here does not slow every later test.
            Harness.Recorder.Delay = 0
        End Try
        ' Zero overlaps means ProcessImage never ran for two images at once.
        Assert.That(Harness.Recorder.Overlaps, [Is].EqualTo(0))
        ' The earlier capture has the lower count, so the plugins received the captures in the
        ' order they were taken.
        Assert.That(Harness.Recorder.Shots(before).Name, [Is].LessThan(Harness.Recorder.Shots(before + 1).Name))
    End Sub
End Class
