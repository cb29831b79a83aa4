Imports System.IO

''' <summary>
''' The start, the tray menu, the options dialog and its Plugins and About tabs, the notifications,
''' and the rules of the options and the plugin list.
''' </summary>
Public Class ProgramTests

    Private Function MenuTexts(ByVal items As ToolStripItemCollection) As String()
        ' Item texts in menu order. The checks use Has.Member, so positions do not matter.
        Return items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray
    End Function

    <Test()> _
    Public Sub StartShowsTheTrayMenuAndBindsThePlugins()
        Assert.That(niIcon.Visible, [Is].True)
        Assert.That(niIcon.ContextMenuStrip, [Is].SameAs(cms))
        ' Only membership is checked, so other items may change with the options.
        Assert.That(MenuTexts(cms.Items), Has.Member("Options").And.Member("About").And.Member("Exit"))
        For Each name As String In New String() {"Clipboard", "FTP", "SFTPSCP"}
            Dim p As IPlugin = Harness.Plugin(name)
            Assert.That(p, [Is].Not.Null, name)
            Assert.That(p.Name, [Is].Not.Empty)
        Next
        ' Each plugin's defaults are loaded into the options.
        Assert.That(MyOptions("FTPPort"), [Is].Not.Null)
        Assert.That(MyOptions("SFTPUploadRetries"), [Is].Not.Null)
    End Sub

    <Test()> _
    Public Sub MenuFollowsTheOptions()
        ' With Submenus off, the capture items sit directly on the tray menu. ShowNowDesk off
        ' drops the desktop item, while the rectangle item stays.
        Harness.SetOptions("Submenus", False, "ShowNowDesk", False, "ShowFormat", True)
        UpdateMenus()
        Dim texts() As String = MenuTexts(cms.Items)
        Assert.That(texts, Has.Member("Draw Rectangle To Capture Now").And.No.Member("Capture Desktop Now"))
        Dim format As ToolStripMenuItem = cms.Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Image Format")
        ' Clicks the fifth entry of the Image Format submenu, which must select PNG; the test
        ' depends on that position.
        format.DropDownItems(4).PerformClick()
        Assert.That(MyOptions("ImageFormat"), [Is].EqualTo("PNG"))
        Harness.SetOptions("Submenus", True, "ShowNowDesk", True)
        UpdateMenus()
        ' With Submenus on, Capture Desktop Now moves under Capture Now and leaves the top level.
        Dim now As ToolStripMenuItem = cms.Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Capture Now")
        Assert.That(MenuTexts(now.DropDownItems), Has.Member("Capture Desktop Now"))
        Assert.That(MenuTexts(cms.Items), Has.No.Member("Capture Desktop Now"))
    End Sub

    <Test()> _
    Public Sub OptionsApplyStoresAndCancelDropsEdits()
        Dim f As fOptions = MyOptionsForm
        ' The tray's Options item shows the form held in MyOptionsForm.
        cms.Items.OfType(Of ToolStripItem).First(Function(i) i.Text = "Options").PerformClick()
        Assert.That(f.Visible)
        f.tbPattern.Text = "applied ~N~"
        f.cbSubmenus.Checked = False
        Assert.That(f.bApply.Enabled)
        f.bApply.PerformClick()
        ' Apply must reach the options file on disk under XDG_CONFIG_HOME, not just the options in
        ' memory.
        Dim stored As String = File.ReadAllText(Path.Combine(Environment.GetEnvironmentVariable("XDG_CONFIG_HOME"), "EasyScreenshot.NET", "options.txt"))
        Assert.That(stored, Does.Contain("FilenamePattern=applied ~N~").And.Contain("Submenus=False"))
        ' Apply rebuilds the menus, so Capture Now disappears with Submenus off.
        Assert.That(MenuTexts(cms.Items), Has.No.Member("Capture Now"))
        f.tbPattern.Text = "not applied"
        ' Cancel hides the form and drops the unapplied pattern. Showing the form again reloads
        ' the applied value.
        f.bCancel.PerformClick()
        Assert.That(f.Visible, [Is].False)
        f.Show()
        Assert.That(f.tbPattern.Text, [Is].EqualTo("applied ~N~"))
        f.cbSubmenus.Checked = True
        ' OK applies as well, storing Submenus back as True.
        f.bOK.PerformClick()
        Assert.That(MyOptions.GetBoolean("Submenus"))
    End Sub

    <Test()> _
    Public Sub PluginsTabEnablesAndOrdersPlugins()
        Dim f As fOptions = MyOptionsForm
        f.Show()
        Dim ftp As IPlugin = Harness.Plugin("FTP")
        ' FTP is ticked and moved to index 0. After Apply it must be enabled, first in MyPlugins,
        ' and its full type name must be first in PluginOrder.
        f.lbPlugins.CheckedItems.Add(ftp)
        f.lbPlugins.Items.Remove(ftp)
        f.lbPlugins.Items.Insert(0, ftp)
        Reflect.Invoke(f, "Apply")
        Assert.That(MyPlugins.Enabled(ftp))
        Assert.That(MyPlugins(0), [Is].SameAs(ftp))
        Assert.That(CType(MyOptions("PluginOrder"), Options.Option.MultiValue)(0), [Is].EqualTo(ftp.GetType.FullName))
        ' Unticking and applying again disables FTP, so later tests start with it off.
        f.lbPlugins.CheckedItems.Remove(ftp)
        Reflect.Invoke(f, "Apply")
        f.Hide()
        Assert.That(MyPlugins.Enabled(ftp), [Is].False)
    End Sub

    <Test()> _
    Public Sub AboutTabShowsTheProgramAndTheCount()
        Dim f As fOptions = MyOptionsForm
        cms.Items.OfType(Of ToolStripItem).First(Function(i) i.Text = "About").PerformClick()
        Assert.That(f.pAbout.Visible)
        ' The tab describes the running executable, which here is the test runner.
        Dim running As FileVersionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
        Assert.That(f.lName.Text, [Is].EqualTo(running.FileDescription))
        Assert.That(f.lAuthor.Text, [Is].EqualTo("by " & running.CompanyName))
        Assert.That(f.lDesc.Text, [Is].EqualTo(running.Comments))
        ' The program's own assembly is checked separately, since the labels describe the test
        ' runner.
        Dim program As FileVersionInfo = FileVersionInfo.GetVersionInfo(GetType(fOptions).Assembly.Location)
        Assert.That(program.FileDescription, [Is].EqualTo("EasyScreenshot.NET"))
        Assert.That(program.CompanyName, [Is].EqualTo("LANVIREX"))
        Assert.That(program.Comments, [Is].Not.Empty)
        ' A Count of 1 gives the singular form "screenshot".
        MyOptions("Count") = 1
        f.RefreshCount()
        Assert.That(f.lCount.Text, [Is].EqualTo("You have taken 1 screenshot."))
        f.Hide()
    End Sub

    <Test()> _
    Public Sub NotifyShowsABoxOrABalloon()
        Harness.SetOptions("UseBalloons", True)
        ' With balloons on, Notify opens no Notification form with this title.
        Notify("Balloon title", "text", Nothing, ToolTipIcon.Info)
        Assert.That(Application.OpenForms.OfType(Of Notification).Any(Function(n) n.Rtf.Contains("Balloon title")), [Is].False)
        ' A show time of 300 and a transition of 100 keep the box short, so its closing falls
        ' within the wait's limit of 5.
        Harness.SetOptions("UseBalloons", False, "NotificationShowTime", 300, "NotificationTransitionTime", 100)
        Notify("Box title", "text", Nothing, ToolTipIcon.Info)
        Assert.That(Application.OpenForms.OfType(Of Notification).Any(Function(n) n.Visible AndAlso n.Rtf.Contains("Box title")))
        Assert.That(Harness.WaitFor(Function() Not Application.OpenForms.OfType(Of Notification).Any(Function(n) n.Rtf.Contains("Box title")), 5), "the box stays")
    End Sub

    <Test()> _
    Public Sub UploadReportShowsProgressAndCancelReachesThePlugin()
        Harness.SetOptions("UseBalloons", False, "NotificationShowTime", 300)
        ' The recorder is made the current plugin so that the Cancel button's abort reaches it and
        ' can be counted.
        MyHost.CurrentPlugin = Harness.Recorder
        Dim aborts As Integer = Harness.Recorder.Aborts
        MyHost.UploadReport(IHost.States.Connecting, "Image Uploading", "Connecting", 0, False)
        MyHost.UploadReport(IHost.States.Uploading, "Image Uploading", "link", 0.25, False)
        Dim n As Notification = Application.OpenForms.OfType(Of Notification).Last(Function(x) x.ExtraControl IsNot Nothing)
        Dim ucu As ucUpload = n.ExtraControl
        ' Progress 0.25 appears as 250000000, the fraction times 1000000000.
        Assert.That(ucu.Value, [Is].EqualTo(250000000))
        ucu.Controls.OfType(Of Button).First.PerformClick()
        Assert.That(Harness.Recorder.Aborts, [Is].EqualTo(aborts + 1))
        ' The Abort report, with -1 and True, must take the progress control off the box.
        MyHost.UploadReport(IHost.States.Abort, "Image Upload Aborted", "", -1, True)
        Assert.That(n.ExtraControl, [Is].Null)
        ' Clearing the current plugin keeps later uploads from reporting to the recorder.
        MyHost.CurrentPlugin = Nothing
    End Sub

    <Test()> _
    Public Sub StoredOptionsWinOverDefaultsAndMultiValuesRoundTrip()
        Dim file As String = Path.GetTempFileName
        ' The stored file sets Count to 41 and a braced list, and the defaults below add Count=0
        ' and NewOption=x.
        IO.File.WriteAllText(file, "Count=41" & vbLf & "EnabledPlugins={A.B|C.D}" & vbLf)
        Dim o As New Options(file)
        o.LoadDefaults("Count=0" & vbLf & "NewOption=x")
        ' The stored value wins over the default and comes back as text. The default fills only
        ' names the file lacks, and an unknown name gives Nothing.
        Assert.That(o("Count"), [Is].EqualTo("41"))
        Assert.That(o("NewOption"), [Is].EqualTo("x"))
        Assert.That(o("Missing"), [Is].Null)
        ' FilenamePattern is in neither text yet has a value, so Options supplies this default
        ' itself.
        Assert.That(o("FilenamePattern"), [Is].EqualTo("~DATETIME~"))
        ' Braces with | separators are read as a MultiValue list.
        Dim mv As Options.Option.MultiValue = o("EnabledPlugins")
        Assert.That(mv.ToArray, [Is].EqualTo(New String() {"A.B", "C.D"}))
        ' The edits are bracketed by BeginUpdate and EndUpdate. A new Options on the same file
        ' then reads the list with A.B removed and E.F appended, and Count as 42.
        o.BeginUpdate()
        mv.Remove("A.B")
        mv.Add("E.F")
        o("Count") = 42
        o.EndUpdate()
        Dim again As New Options(file)
        Assert.That(CType(again("EnabledPlugins"), Options.Option.MultiValue).ToArray, [Is].EqualTo(New String() {"C.D", "E.F"}))
        Assert.That(again.GetInteger("Count"), [Is].EqualTo(42))
        IO.File.Delete(file)
    End Sub

    <Test()> _
    Public Sub PluginOrderSortsListedPluginsFirstAndEnabledIgnoresCase()
        Dim clip As IPlugin = Harness.Plugin("Clipboard"), sftp As IPlugin = Harness.Plugin("SFTPSCP"), ftp As IPlugin = Harness.Plugin("FTP")
        Dim order As Options.Option.MultiValue = MyOptions("PluginOrder")
        Dim saved() As String = order.ToArray
        ' PluginOrder is emptied and given SFTPSCP in upper case, then Clipboard, so the sort must
        ' match names regardless of case.
        order.Clear()
        order.Add(sftp.GetType.FullName.ToUpper)
        order.Add(clip.GetType.FullName)
        Dim l As New List(Of IPlugin) From {ftp, clip, sftp}
        l.Sort(New Plugins.PluginsList.UserSortComparer)
        ' Listed plugins come first, in list order. FTP is not listed and goes last.
        Assert.That(l, [Is].EqualTo(New IPlugin() {sftp, clip, ftp}))
        order.Clear()
        ' Restores the saved order so later tests see the program's own.
        order.AddRange(saved)
        ' Enabling by a lower-case type name enables the plugin itself.
        MyPlugins.Enabled(clip.GetType.FullName.ToLower) = True
        Assert.That(MyPlugins.Enabled(clip), [Is].True)
        ' Enabling it again through the object must not add a second entry that differs only in
        ' case.
        MyPlugins.Enabled(clip) = True
        Assert.That(CType(MyOptions("EnabledPlugins"), Options.Option.MultiValue).Where(Function(s) s.ToLower = clip.GetType.FullName.ToLower).Count, [Is].EqualTo(1))
        MyPlugins.Enabled(clip.GetType.FullName.ToLower) = False
        Assert.That(MyPlugins.Enabled(clip), [Is].False)
    End Sub

    <Test()> _
    Public Sub UninstallRenamesTheFileWhichTheNextLoadRemoves()
        Dim dir As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "plugins")
        Dim file As String = Path.Combine(dir, "Unused.dll")
        ' One byte cannot load as an assembly, so the plugin count stays the same throughout.
        IO.File.WriteAllBytes(file, New Byte() {0})
        Dim count As Integer = MyPlugins.Count
        ' Uninstall returns an empty result and renames the file with .deleteme appended instead
        ' of deleting it.
        Assert.That(MyPlugins.Uninstall(New FileInfo(file)), [Is].Empty)
        Assert.That(MyPlugins.Count, [Is].EqualTo(count))
        Assert.That(IO.File.Exists(file & ".deleteme"))
        Assert.That(IO.File.Exists(file), [Is].False)
        ' The next LoadNewPlugins removes the renamed file.
        MyPlugins.LoadNewPlugins()
        Assert.That(IO.File.Exists(file & ".deleteme"), [Is].False)
        Assert.That(MyPlugins.Count, [Is].EqualTo(count))
    End Sub
End Class
