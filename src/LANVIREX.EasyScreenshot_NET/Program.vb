Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading

''' <summary>
''' The program's start: the options, the plugins, the tray icon and its menu, the hotkeys, and the
''' captures behind them, whose images go to each enabled plugin.
''' </summary>
Public Module Program

    ''' <summary>
    ''' The hotkeys; each value is the row of the options' Hotkeys list: Capture Last Selected Area,
    ''' Desktop, Active Application, Active Window, Active Window Client Area, Clipboard.
    ''' </summary>
    Public Enum Hotkey
        RectNow
        DeskNow
        AppNow
        WinNow
        ClientNow
        Window
    End Enum

    ''' <summary>
    ''' What a capture takes. The first eight follow the order of the Menu Items list.
    ''' </summary>
    Public Enum Capture
        Rect
        LastArea
        Desktop
        Monitor
        Application
        Window
        Client
        Clipboard
        ColorPicker
        ActiveApplication
        ActiveWindow
        ActiveClient
    End Enum

    Public MyOptions As Options
    Public MyHost As Plugins.Host
    Public MyPlugins As Plugins.PluginsList
    Public WithEvents MyUpdate As Updater
    Public WithEvents MyPluginUpdate As Plugins.PluginUpdater
    Public MyOptionsForm As fOptions
    Public niIcon As NotifyIcon
    Public cms As ContextMenuStripHotkey
    Public hotkeys(Hotkey.Window) As GlobalHotkey

    ''' <summary>The options behind the 17 entries of the Menu Items list, in its order.</summary>
    Private ReadOnly menuOptions() As String = {"ShowNowRect", "ShowNowPrevRect", "ShowNowDesk", "ShowNowMonitor", _
        "ShowNowApp", "ShowNowWin", "ShowNowClient", "ShowNowClip", "ShowTimerRect", "ShowTimerPrevRect", _
        "ShowTimerDesk", "ShowTimerMonitor", "ShowTimerApp", "ShowTimerWin", "ShowTimerClient", _
        "ShowColorPicker", "ShowFormat"}
    Private ReadOnly hotkeyCaptures() As Capture = {Capture.LastArea, Capture.Desktop, Capture.ActiveApplication, _
        Capture.ActiveWindow, Capture.ActiveClient, Capture.Clipboard}
    Private ReadOnly formats() As String = {"", "BMP", "GIF", "JPEG", "PNG", "TIFF"}

    Private WithEvents tDelay As New System.Windows.Forms.Timer
    Private mode As Capture
    Private capturing As Boolean
    Private selector As AreaSelect
    Private screenImage As Bitmap
    Private lastArea As Rectangle
    Private outputThread As Thread

    Public Sub Main()
        Application.EnableVisualStyles()
        Start()
        Application.Run()
    End Sub

    ''' <summary>
    ''' Builds what Main runs: the options, the host and the plugins bound to it, the updaters, the
    ''' options form, the tray icon with its menu, and the hotkeys.
    ''' </summary>
    Public Sub Start()
        MyOptions = New Options
        MyHost = New Plugins.Host
        cms = New ContextMenuStripHotkey
        cms.CreateControl()
        niIcon = New NotifyIcon
        niIcon.ContextMenuStrip = cms
        MyPlugins = New Plugins.PluginsList
        MyUpdate = New Updater
        With MyUpdate
            .BalloonIcon = niIcon
            .ProductName = Application.ProductName
            .CurrentVersion = My.Application.Info.Version
            .UpdateURL = New Uri("http://www.lanvirex.net/update/esn.xml")
            .LocalDirectory = Path.GetTempPath
            .CheckingMessage = "Checking for updates..."
            .CheckCompleteMessage = "No update is available."
            .CheckFailedMessage = "Update check failed"
            .UpdateMessage = "Downloading update..."
            .UpdateCompleteMessage = "Update downloaded; it runs when no screenshot is in progress."
            .UpdateFailedMessage = "Update download failed"
        End With
        MyPluginUpdate = New Plugins.PluginUpdater
        For Each u As Object In New Object() {MyUpdate, MyPluginUpdate}
            u.UseBalloons = MyOptions.GetBoolean("UseBalloons")
            u.NotificationFade = MyOptions.GetBoolean("NotificationFade")
            u.NotificationSlide = MyOptions.GetBoolean("NotificationSlide")
            u.NotificationSystemTransition = MyOptions.GetBoolean("NotificationSystem")
            u.NotificationShowTime = MyOptions.GetInteger("NotificationShowTime")
            u.NotificationTransitionTime = MyOptions.GetInteger("NotificationTransitionTime")
        Next
        MyOptionsForm = New fOptions
        niIcon.Icon = MyOptionsForm.Icon
        niIcon.Text = Application.ProductName
        UpdateMenus()
        UpdateHotkeys()
        niIcon.Visible = True
    End Sub

#Region "Menu and hotkeys"

    ''' <summary>
    ''' Builds the tray menu: each checked entry of the Menu Items list (with Submenus, the Now and
    ''' After Timer entries in a submenu each), then Options, About and Exit.
    ''' </summary>
    Public Sub UpdateMenus()
        cms.Items.Clear()
        Dim nowMenu As New ToolStripMenuItem("Capture Now")
        Dim timerMenu As New ToolStripMenuItem("Capture After Timer")
        Dim submenus As Boolean = MyOptions.GetBoolean("Submenus")
        For i As Integer = 0 To menuOptions.Length - 1
            If Not MyOptions.GetBoolean(menuOptions(i)) Then Continue For
            Dim item As New ToolStripMenuItem(CStr(MyOptionsForm.clbMenuItems.Items(i)))
            item.Tag = i
            If i = 16 Then
                For f As Integer = 0 To formats.Length - 1
                    Dim fi As New ToolStripMenuItem(CStr(MyOptionsForm.cFormat.Items(f)), Nothing, AddressOf FormatItem_Click)
                    fi.Tag = formats(f)
                    fi.Checked = (CStr(MyOptions("ImageFormat")).ToUpper = formats(f)) OrElse _
                        (f = 3 AndAlso CStr(MyOptions("ImageFormat")).ToUpper = "JPG") OrElse _
                        (f = 5 AndAlso CStr(MyOptions("ImageFormat")).ToUpper = "TIF")
                    item.DropDownItems.Add(fi)
                Next
            Else
                AddHandler item.Click, AddressOf CaptureItem_Click
            End If
            If submenus AndAlso i < 8 Then
                nowMenu.DropDownItems.Add(item)
            ElseIf submenus AndAlso i < 15 Then
                timerMenu.DropDownItems.Add(item)
            Else
                cms.Items.Add(item)
            End If
        Next
        If timerMenu.DropDownItems.Count > 0 Then cms.Items.Insert(0, timerMenu)
        If nowMenu.DropDownItems.Count > 0 Then cms.Items.Insert(0, nowMenu)
        cms.Items.Add(New ToolStripSeparator)
        cms.Items.Add("Options", Nothing, AddressOf Options_Click)
        cms.Items.Add("About", Nothing, AddressOf About_Click)
        cms.Items.Add("Exit", Nothing, AddressOf Exit_Click)
    End Sub

    Private Sub CaptureItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim i As Integer = CInt(CType(sender, ToolStripItem).Tag)
        Select Case i
            Case Is < 8
                StartCapture(CType(i, Capture), False)
            Case Is < 15
                StartCapture(CType(i - 8, Capture), True)
            Case 15
                StartCapture(Capture.ColorPicker, False)
        End Select
    End Sub

    Private Sub FormatItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        MyOptions("ImageFormat") = CType(sender, ToolStripItem).Tag
        UpdateMenus()
    End Sub

    Private Sub Options_Click(ByVal sender As Object, ByVal e As EventArgs)
        MyOptionsForm.Show()
        MyOptionsForm.Activate()
    End Sub

    Private Sub About_Click(ByVal sender As Object, ByVal e As EventArgs)
        Options_Click(sender, e)
        MyOptionsForm.SelectAboutTab()
    End Sub

    Private Sub Exit_Click(ByVal sender As Object, ByVal e As EventArgs)
        For Each h As GlobalHotkey In hotkeys
            If h IsNot Nothing Then h.Active = False
        Next
        niIcon.Visible = False
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Registers the hotkeys stored as "&lt;name&gt;HotkeyMod" and "&lt;name&gt;Hotkey" on the menu's window;
    ''' key None registers none.
    ''' </summary>
    Public Sub UpdateHotkeys()
        For h As Hotkey = Hotkey.RectNow To Hotkey.Window
            If hotkeys(h) IsNot Nothing Then hotkeys(h).Active = False
            hotkeys(h) = Nothing
            Dim key As Keys = MyOptions.GetInteger(h.ToString & "Hotkey")
            If key = Keys.None Then Continue For
            hotkeys(h) = New GlobalHotkey(cms.Handle, h, MyOptions.GetInteger(h.ToString & "HotkeyMod"), key)
            hotkeys(h).Active = True
        Next
    End Sub

    ''' <summary>
    ''' Runs the capture of the hotkey in the WM_HOTKEY message's wParam.
    ''' </summary>
    Public Sub DoHotkey(ByVal m As Message)
        Dim id As Integer = m.WParam.ToInt32
        If id >= 0 AndAlso id < hotkeyCaptures.Length Then StartCapture(hotkeyCaptures(id), False)
    End Sub

#End Region

#Region "Capturing"

    ''' <summary>
    ''' Starts a capture, after SingleWindowDelay seconds when delayed.
    ''' </summary>
    Public Sub StartCapture(ByVal what As Capture, ByVal delayed As Boolean)
        If capturing Then Exit Sub
        capturing = True
        mode = what
        If delayed Then
            tDelay.Interval = Math.Max(1, 1000 * MyOptions.GetInteger("SingleWindowDelay"))
            tDelay.Start()
        Else
            BeginCapture()
        End If
    End Sub

    Private Sub tDelay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tDelay.Tick
        tDelay.Stop()
        BeginCapture()
    End Sub

    ''' <summary>
    ''' Takes the screen's image, then captures at once or lets the user choose on an overlay.
    ''' </summary>
    Private Sub BeginCapture()
        If MyOptions.GetBoolean("HideTrayIcon") Then
            niIcon.Visible = False
            Application.DoEvents()
        End If
        Select Case mode
            Case Capture.Clipboard
                Dim img As Image = Nothing
                Try
                    img = Clipboard.GetImage
                Catch ex As Exception
                    ' Mono's X11 clipboard fails on another program's image; that counts as none.
                End Try
                If img Is Nothing Then
                    Notify("Capture Clipboard", "The clipboard holds no image.", Nothing, ToolTipIcon.Warning)
                Else
                    Output(img)
                End If
                EndScreenshotOrRepeat()
                Exit Sub
        End Select
        screenImage = GrabScreen()
        Select Case mode
            Case Capture.LastArea
                DoAction(Nothing, lastArea)
            Case Capture.Desktop
                DoAction(Nothing, SystemInformation.VirtualScreen)
            Case Capture.ActiveApplication, Capture.ActiveWindow, Capture.ActiveClient
                DoAction(Nothing, Rectangle.Empty)
            Case Else
                selector = New AreaSelect
                selector.OverlayTextMonitor = MyOptions.GetInteger("OverlayTextMonitor")
                Select Case mode
                    Case Capture.Monitor
                        selector.OverlayText = "Click the monitor to capture. Press Esc to cancel."
                    Case Capture.Application
                        selector.OverlayText = "Click the application to capture. Press Esc to cancel."
                    Case Capture.Window
                        selector.OverlayText = "Click the window to capture. Press Esc to cancel."
                    Case Capture.Client
                        selector.OverlayText = "Click the window whose client area to capture. Press Esc to cancel."
                    Case Capture.ColorPicker
                        selector.OverlayText = "Click the colour to copy. Press Esc to cancel."
                End Select
                selector.Show()
                selector.Activate()
        End Select
    End Sub

    ''' <summary>
    ''' The whole desktop: by a simulated PrintScreen when UsePrintScreen is set and the clipboard
    ''' then holds an image, else copied from the screen.
    ''' </summary>
    Private Function GrabScreen() As Bitmap
        If MyOptions.GetBoolean("UsePrintScreen") Then
            Clipboard.Clear()
            WinAPI.keybd_event(Keys.PrintScreen, 0, 0, IntPtr.Zero)
            WinAPI.keybd_event(Keys.PrintScreen, 0, WinAPI.KEYEVENTF_KEYUP, IntPtr.Zero)
            Application.DoEvents()
            Dim img As Image = Clipboard.GetImage
            If img IsNot Nothing Then Return New Bitmap(img)
        End If
        Return Grab(SystemInformation.VirtualScreen)
    End Function

    Private Function Grab(ByVal area As Rectangle) As Bitmap
        Dim b As New Bitmap(area.Width, area.Height)
        Using g As Graphics = Graphics.FromImage(b)
            g.CopyFromScreen(area.Location, Point.Empty, area.Size)
        End Using
        Return b
    End Function

    ''' <summary>
    ''' Ends the capture at the given place in desktop coordinates: the area drawn, the monitor, the
    ''' window under the point or the active one, or the colour under the point. The area is cut
    ''' from the image taken when the capture began, or taken anew with TakeFreshImage.
    ''' </summary>
    Public Sub DoAction(ByVal screen As Screen, ByVal area As Rectangle)
        Dim hwnd As IntPtr = IntPtr.Zero
        Dim vs As Rectangle = SystemInformation.VirtualScreen
        Select Case mode
            Case Capture.Rect
                lastArea = area
            Case Capture.Monitor
                area = screen.Bounds
            Case Capture.Application, Capture.Window, Capture.Client
                hwnd = WinAPI.WindowFromPoint(New WinAPI.POINT With {.X = area.X, .Y = area.Y})
            Case Capture.ActiveApplication, Capture.ActiveWindow, Capture.ActiveClient
                hwnd = WinAPI.GetForegroundWindow
            Case Capture.ColorPicker
                If vs.Contains(area.Location) Then
                    Dim c As Color = screenImage.GetPixel(area.X - vs.X, area.Y - vs.Y)
                    Dim text As String = ColorText(CStr(MyOptions("ColorPickerFormat")), c)
                    If text <> "" Then Clipboard.SetText(text)
                End If
                EndScreenshotOrRepeat()
                Exit Sub
        End Select

        Dim img As Bitmap = Nothing
        If hwnd <> IntPtr.Zero Then
            Dim r As New WinAPI.RECT
            If mode = Capture.Application OrElse mode = Capture.ActiveApplication Then
                hwnd = WinAPI.GetAncestor(hwnd, WinAPI.GA_ROOTOWNER)
            Else
                hwnd = WinAPI.GetAncestor(hwnd, WinAPI.GA_ROOT)
            End If
            If mode = Capture.Client OrElse mode = Capture.ActiveClient Then
                Dim p As New WinAPI.POINT
                WinAPI.GetClientRect(hwnd, r)
                WinAPI.ClientToScreen(hwnd, p)
                area = New Rectangle(p.X, p.Y, r.Right - r.Left, r.Bottom - r.Top)
            Else
                WinAPI.GetWindowRect(hwnd, r)
                area = Rectangle.FromLTRB(r.Left, r.Top, r.Right, r.Bottom)
                If MyOptions.GetBoolean("UsePrintWindow") AndAlso area.Width > 0 AndAlso area.Height > 0 Then
                    img = New Bitmap(area.Width, area.Height)
                    Using g As Graphics = Graphics.FromImage(img)
                        Dim hdc As IntPtr = g.GetHdc
                        Dim ok As Boolean = WinAPI.PrintWindow(hwnd, hdc, 0)
                        g.ReleaseHdc(hdc)
                        If Not ok Then
                            img.Dispose()
                            img = Nothing
                        End If
                    End Using
                End If
            End If
        End If

        area.Intersect(vs)
        If img Is Nothing AndAlso area.Width > 0 AndAlso area.Height > 0 Then
            If MyOptions.GetBoolean("TakeFreshImage") Then
                img = Grab(area)
            Else
                img = screenImage.Clone(New Rectangle(area.X - vs.X, area.Y - vs.Y, area.Width, area.Height), screenImage.PixelFormat)
            End If
        End If
        If img IsNot Nothing Then Output(img)
        EndScreenshotOrRepeat()
    End Sub

    ''' <summary>
    ''' The Color Picker text: RR, GG and BB become the hex values, r, g and b the decimal ones.
    ''' </summary>
    Public Function ColorText(ByVal format As String, ByVal c As Color) As String
        Dim values As New Dictionary(Of String, String) From {{"RR", c.R.ToString("X2")}, {"GG", c.G.ToString("X2")}, _
            {"BB", c.B.ToString("X2")}, {"r", c.R.ToString}, {"g", c.G.ToString}, {"b", c.B.ToString}}
        ' One pass from left to right, so a value already written is never read as a token again.
        Return Text.RegularExpressions.Regex.Replace(format, "RR|GG|BB|[rgb]", Function(m) values(m.Value))
    End Function

    ''' <summary>
    ''' Closes the overlay and brings the tray icon back.
    ''' </summary>
    Public Sub EndScreenshotOrRepeat()
        If selector IsNot Nothing Then selector.Close()
        selector = Nothing
        If screenImage IsNot Nothing Then screenImage.Dispose()
        screenImage = Nothing
        niIcon.Visible = True
        capturing = False
    End Sub

#End Region

#Region "Output"

    ''' <summary>
    ''' Edits, encodes and names the image, counts it, and hands it to each enabled plugin in the
    ''' user's order on an STA thread of its own, once the captures before it are through.
    ''' </summary>
    Private Sub Output(ByVal img As Image)
        If MyOptions.GetBoolean("EditBeforeSave") Then img = Edit(img)
        Dim ext As String = Nothing
        Dim data() As Byte = Encode(img, CStr(MyOptions("ImageFormat")), ext)
        If MyOptions.GetBoolean("FourLetterExtensions") Then ext = ext.Replace("jpg", "jpeg").Replace("tif", "tiff")
        Dim count As Integer = MyOptions.GetInteger("Count") + 1
        Dim name As String = FileName(CStr(MyOptions("FilenamePattern")), count)
        If MyOptions.GetBoolean("PromptForFilename") Then
            name = InputBox("File name:", Application.ProductName, name)
            If name = "" Then Exit Sub
        End If
        name &= "." & ext
        MyOptions("Count") = count
        MyOptionsForm.RefreshCount()
        MyUpdate.IAmBusy()
        Dim previous As Thread = outputThread
        outputThread = New Thread(Sub()
                                      If previous IsNot Nothing Then previous.Join()
                                      previous = Nothing
                                      RunPlugins(name, img, data)
                                  End Sub)
        outputThread.SetApartmentState(ApartmentState.STA)
        outputThread.Start()
    End Sub

    Private Sub RunPlugins(ByVal name As String, ByVal img As Image, ByVal data() As Byte)
        For Each p As IPlugin In MyPlugins.ToArray
            If Not MyPlugins.Enabled(p) Then Continue For
            MyHost.CurrentPlugin = p
            Try
                p.ProcessImage(name, img, New MemoryStream(data))
            Catch ex As Exception
                Notify(p.Name, ex.Message, Nothing, ToolTipIcon.Error)
            End Try
        Next
        MyHost.CurrentPlugin = Nothing
        MyUpdate.IAmNotBusy()
    End Sub

    ''' <summary>
    ''' The pattern with ~DATETIME~ and ~N~ (the count padded with zeroes to CountPadding digits)
    ''' filled in.
    ''' </summary>
    Public Function FileName(ByVal pattern As String, ByVal count As Integer) As String
        Return pattern.Replace("~DATETIME~", Now.ToString("yyyy-MM-dd_HH-mm-ss")) _
            .Replace("~N~", count.ToString.PadLeft(MyOptions.GetInteger("CountPadding"), "0"c))
    End Function

    ''' <summary>
    ''' The image in the given format and its extension; "" takes the smaller of JPEG and PNG.
    ''' </summary>
    Public Function Encode(ByVal img As Image, ByVal format As String, ByRef ext As String) As Byte()
        Select Case format.ToUpper
            Case "BMP"
                ext = "bmp"
                Return Save(img, ImageFormat.Bmp)
            Case "GIF"
                ext = "gif"
                Return Save(img, ImageFormat.Gif)
            Case "JPG", "JPEG"
                ext = "jpg"
                Return Save(img, ImageFormat.Jpeg)
            Case "PNG"
                ext = "png"
                Return Save(img, ImageFormat.Png)
            Case "TIF", "TIFF"
                ext = "tif"
                Return Save(img, ImageFormat.Tiff)
        End Select
        Dim jpeg() As Byte = Save(img, ImageFormat.Jpeg)
        Dim png() As Byte = Save(img, ImageFormat.Png)
        ext = If(jpeg.Length < png.Length, "jpg", "png")
        Return If(jpeg.Length < png.Length, jpeg, png)
    End Function

    Private Function Save(ByVal img As Image, ByVal format As ImageFormat) As Byte()
        Using ms As New MemoryStream
            img.Save(ms, format)
            Return ms.ToArray
        End Using
    End Function

    ''' <summary>
    ''' Opens a PNG copy in the system's default editor and takes it back once the editor ends.
    ''' </summary>
    Private Function Edit(ByVal img As Image) As Image
        Dim file As String = Path.Combine(Path.GetTempPath, "EasyScreenshot.NET edit.png")
        img.Save(file, ImageFormat.Png)
        Dim p As Process = Open(file)
        If p IsNot Nothing Then p.WaitForExit()
        Using fs As New FileStream(file, FileMode.Open, FileAccess.Read)
            Return New Bitmap(Image.FromStream(fs))
        End Using
    End Function

    ''' <summary>
    ''' Opens a document or link with the system's default program.
    ''' </summary>
    Public Function Open(ByVal target As String) As Process
        Try
            Return Process.Start(target)
        Catch ex As ComponentModel.Win32Exception
            ' Mono cannot open a document by itself; Linux opens it through xdg-open.
            Return Process.Start("xdg-open", """" & target & """")
        End Try
    End Function

#End Region

#Region "Notifications and updates"

    Private Delegate Sub NotifyDelegate(ByVal title As String, ByVal text As String, ByVal image As Image, ByVal balloonimage As ToolTipIcon)

    ''' <summary>
    ''' A balloon on the tray icon or a notification box, per UseBalloons.
    ''' </summary>
    Public Sub Notify(ByVal title As String, ByVal text As String, ByVal image As Image, ByVal balloonimage As ToolTipIcon)
        If cms.InvokeRequired Then
            cms.Invoke(New NotifyDelegate(AddressOf Notify), title, text, image, balloonimage)
            Exit Sub
        End If
        If image Is Nothing Then
            Select Case balloonimage
                Case ToolTipIcon.Error
                    image = My.Resources.cross
                Case ToolTipIcon.Warning
                    image = My.Resources.exclamation
                Case Else
                    image = My.Resources.world
            End Select
        End If
        MyHost.ComplexNotify(Nothing, title, text, image, balloonimage, -1, True)
    End Sub

    ''' <summary>
    ''' Enlarges an image by a whole factor, each pixel becoming a square.
    ''' </summary>
    Public Function ScaleBitmap(ByVal image As Image, ByVal factor As Integer) As Bitmap
        Dim b As New Bitmap(image.Width * factor, image.Height * factor)
        Using g As Graphics = Graphics.FromImage(b)
            g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
            g.DrawImage(image, 0, 0, b.Width, b.Height)
        End Using
        Return b
    End Function

    ''' <summary>
    ''' Checks the program, then the plugins; the options form's update button follows at the end.
    ''' </summary>
    Public Sub CheckForUpdates()
        MyUpdate.Update(True)
    End Sub

    Private Sub MyUpdate_StatusChanged(ByVal sender As Object, ByVal e As Updater.StatusChangedEventArgs) Handles MyUpdate.StatusChanged
        If e.State = Updater.ReportStates.Complete Then MyPluginUpdate.Update()
    End Sub

    Private Sub MyPluginUpdate_Complete(ByVal sender As Object, ByVal e As EventArgs) Handles MyPluginUpdate.Complete
        MyOptionsForm.DisableUpdateButton()
    End Sub

#End Region

End Module
