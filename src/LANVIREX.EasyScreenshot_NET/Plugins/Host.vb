' Gives plugins their access to the application: notifications, the shared options and upload
' progress reports. ComplexNotify and UploadReport each show either a tray balloon or a
' Notification popup, chosen by the UseBalloons option at every call. ComplexNotify keeps no popup
' of its own and works on whatever form the caller passes back. UploadReport instead reuses the
' one popup held in n until a report closes it. In popup mode a ucUpload control carries the
' progress bar, and its Cancel click reaches AbortUpload, which forwards to CurrentPlugin.
Namespace Plugins
Public Class Host
    Implements IHost
    ''' <summary>
    ''' Cancel clicks from any progress control this class attaches are forwarded to whichever
    ''' plugin is held here; while it is Nothing a click does nothing.
    ''' </summary>
    Friend CurrentPlugin As IPlugin = Nothing

    ''' <summary>
    ''' Has the same signature as UploadReport, so a call can be replayed unchanged on the thread
    ''' that owns cms.
    ''' </summary>
    Private Delegate Sub UploadReportDelegate(ByVal state As IHost.States, ByVal title As String, ByVal body As String, ByVal progress As Double, ByVal close As Boolean)
    ''' <summary>
    ''' The popup that UploadReport reuses from one report to the next; ComplexNotify declares its
    ''' own local n and never touches this field.
    ''' </summary>
    Private n As Notification = Nothing

    Private Sub AbortUpload(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If CurrentPlugin IsNot Nothing Then
            CurrentPlugin.AbortUpload()
        End If
    End Sub
    Public Sub Notify(ByVal title As String, ByVal text As String, ByVal image As System.Drawing.Image, ByVal balloonimage As System.Windows.Forms.ToolTipIcon) Implements IHost.Notify
        Program.Notify(title, text, image, balloonimage)
    End Sub
    Public Function ComplexNotify(ByVal notification As System.Windows.Forms.Form, ByVal title As String, ByVal text As String, ByVal image As System.Drawing.Image, ByVal balloonimage As System.Windows.Forms.ToolTipIcon, ByVal progress As Double, ByVal close As Boolean) As System.Windows.Forms.Form Implements IHost.ComplexNotify
        ' Balloon mode returns Nothing, so a caller that passes the result back next time gets a
        ' new popup if the option has since switched to popups.
        If CBool(MyOptions("UseBalloons")) Then
            If progress >= 0 Then
                ' The percentage is floored: progress 0.256 gives 25.6, floored to 25, so the
                ' title ends in " (25%)". A negative progress adds nothing.
                title &= " (" & Math.Floor(progress * 100).ToString & "%)"
            End If
            ' NotifyIcon.ShowBalloonTip rejects empty text, so a single space is sent instead.
            If text Is Nothing OrElse text = "" Then text = " "
            niIcon.ShowBalloonTip(CInt(MyOptions("NotificationShowTime")), title, text, balloonimage)
            Return Nothing
        Else
            Dim n As Notification = notification
            ' The form from the previous call is updated in place. Only when there is none, or it
            ' has been disposed, is a new one built, with the options current at that moment.
            If n Is Nothing OrElse n.IsDisposed Then
                n = New Notification
                With n
                    .AutoClose = True
                    .ShowTime = -1
                    .TransitionTime = CInt(MyOptions("NotificationTransitionTime"))
                    ' With NotificationSystem on, Fade and Slide keep the Notification class's own
                    ' values.
                    If MyOptions.GetBoolean("NotificationSystem") = False Then
                        .Fade = CBool(MyOptions("NotificationFade"))
                        .Slide = CBool(MyOptions("NotificationSlide"))
                        .SlideWhenOtherNotificationCloses = .Slide
                    End If
                End With
            End If
            ' The title is bold, and the body, if any, follows in a new paragraph; both pass
            ' through RtfText first.
            If text Is Nothing OrElse text = "" Then
                n.Rtf = "{\rtf\ansi\deff{\b " & RtfText(title) & "}}"
            Else
                n.Rtf = "{\rtf\ansi\deff{\b " & RtfText(title) & "}\par " & RtfText(text) & "}"
            End If
            Dim scale As Integer = 1
            ' An image whose smaller side is under 33 pixels is enlarged by a whole factor toward
            ' 64: a 16x16 icon gives 64/16 = 4, and a 40x20 one gives floor(64/20) = 3. A side of
            ' 33 or more keeps the image as passed.
            If Math.Min(image.Width, image.Height) < 33 Then scale = Math.Floor(64 / Math.Min(image.Width, image.Height))
            If scale > 1 Then
                n.Image = Program.ScaleBitmap(image, scale)
            Else
                n.Image = image
            End If
            Dim ucu As ucUpload = n.ExtraControl
            ' A negative progress means no bar, so an existing control is detached and unhooked
            ' from AbortUpload. A progress of 0 or more adds a control only if the form has none,
            ' so repeated calls keep a single bar.
            If progress < 0 AndAlso ucu IsNot Nothing Then
                n.ExtraControl = Nothing
                RemoveHandler ucu.CancelClicked, AddressOf AbortUpload
                ucu = Nothing
            ElseIf progress >= 0 AndAlso ucu Is Nothing Then
                ucu = New ucUpload
                AddHandler ucu.CancelClicked, AddressOf AbortUpload
                n.ExtraControl = ucu
                ' The bar runs to 1e9, so progress 0.5 sets it to 500000000.
                ucu.Maximum = 1000000000
            End If
            If progress >= 0 Then ucu.Value = progress * 1000000000
            n.Show()
            ' With close set, the popup is still shown first and then hidden after
            ' NotificationShowTime, and the form is still returned.
            If close Then n.Hide(CInt(MyOptions("NotificationShowTime")))
            Return n
        End If
    End Function
    ''' <summary>
    ''' Plain text for the RTF of a notification: backslashes and braces are escaped, so a path or
    ''' an error text shows as it is.
    ''' </summary>
    Private Shared Function RtfText(ByVal text As String) As String
        ' Backslashes are doubled first; escaping the braces first would get their added
        ' backslashes doubled too. "a{b}" becomes "a\{b\}".
        Return Replace(Replace(Replace(text, "\", "\\"), "{", "\{"), "}", "\}")
    End Function
    Public Sub BeginOptionsUpdate() Implements IHost.BeginOptionsUpdate
        Program.MyOptions.BeginUpdate()
    End Sub

    Public Sub EndOptionsUpdate() Implements IHost.EndOptionsUpdate
        Program.MyOptions.EndUpdate()
    End Sub
    Public Property [Option](ByVal name As String) As Object Implements IHost.[Option]
        Get
            Return Program.MyOptions(name)
        End Get
        Set(ByVal value As Object)
            Program.MyOptions(name) = value
        End Set
    End Property


    ''' <summary>
    ''' As in ComplexNotify, progress is a fraction from 0 to 1. For example, 0.25 shows as 25% and
    ''' sets the bar to 250000000 of 1e9.
    ''' </summary>
    Public Sub UploadReport(ByVal state As IHost.States, ByVal title As String, ByVal body As String, ByVal progress As Double, ByVal close As Boolean) Implements IHost.UploadReport
        ' Plugins may report from a worker thread. The call is then run again through cms.Invoke
        ' on its owning thread with the same arguments, and this call returns.
        If cms.InvokeRequired Then
            cms.Invoke(New UploadReportDelegate(AddressOf UploadReport), state, title, body, progress, close)
            Return
        End If
        If CBool(MyOptions("UseBalloons")) Then
            Dim bi As ToolTipIcon = ToolTipIcon.Info
            ' Error and Abort pick the balloon icon, Connecting and Success keep Info, and only
            ' Uploading adds a percentage.
            Select Case state
                Case IHost.States.Error
                    bi = ToolTipIcon.Error
                Case IHost.States.Abort
                    bi = ToolTipIcon.Warning
                Case IHost.States.Uploading
                    ' Rounded here, unlike the floor in ComplexNotify: 0.256 shows as 26%.
                    title &= " (" & Math.Round(CDec(progress) * 100).ToString & "%)"
            End Select
            If body Is Nothing OrElse body = "" Then body = " "
            niIcon.ShowBalloonTip(CInt(MyOptions("NotificationShowTime")), title, body, bi)
        Else
            ' A new popup is built only when none is held; otherwise the text, image and bar of
            ' the current one change.
            If n Is Nothing OrElse n.IsDisposed Then
                n = New Notification
                With n
                    .AutoClose = True
                    .ShowTime = -1
                    .TransitionTime = CInt(MyOptions("NotificationTransitionTime"))
                    If MyOptions.GetBoolean("NotificationSystem") = False Then
                        .Fade = CBool(MyOptions("NotificationFade"))
                        .Slide = CBool(MyOptions("NotificationSlide"))
                        .SlideWhenOtherNotificationCloses = .Slide
                    End If
                End With
            End If
            If body Is Nothing OrElse body = "" Then
                n.Rtf = "{\rtf\ansi\deff{\b " & RtfText(title) & "}}"
            Else
                n.Rtf = "{\rtf\ansi\deff{\b " & RtfText(title) & "}\par " & RtfText(body) & "}"
            End If
            ' This is the control already on the popup, if any; the cases below hook, unhook or
            ' update it.
            Dim ucu As ucUpload = n.ExtraControl
            Select Case state
                ' Only Connecting and Error call Show. The other states change the popup already on
                ' screen.
                Case IHost.States.Connecting
                    With n
                        ' Connecting always attaches a new control starting at 0, so each upload
                        ' begins with an empty bar and a Cancel button wired to AbortUpload.
                        ucu = New ucUpload
                        .ExtraControl = ucu
                        AddHandler ucu.CancelClicked, AddressOf AbortUpload
                        With ucu
                            .Maximum = 1000000000
                            .Value = 0
                        End With
                        .Image = Program.ScaleBitmap(My.Resources.world, 4)
                        .Show()
                    End With
                Case IHost.States.Abort
                    ' Unhooking before detaching means the finished upload's Cancel button can no
                    ' longer reach AbortUpload.
                    If ucu IsNot Nothing Then RemoveHandler ucu.CancelClicked, AddressOf AbortUpload
                    With n
                        .Image = Program.ScaleBitmap(My.Resources.cross, 4)
                        .ExtraControl = Nothing
                    End With
                Case IHost.States.Error
                    If ucu IsNot Nothing Then RemoveHandler ucu.CancelClicked, AddressOf AbortUpload
                    With n
                        .Image = Program.ScaleBitmap(My.Resources.exclamation, 4)
                        .ExtraControl = Nothing
                        .Show()
                    End With
                Case IHost.States.Uploading
                    With n
                        ' Uploading keeps the popup's image and only moves the bar; the title and
                        ' body set above still change.
                        If ucu IsNot Nothing Then ucu.Value = CInt(progress * 1000000000)
                    End With
                Case IHost.States.Success
                    If ucu IsNot Nothing Then RemoveHandler ucu.CancelClicked, AddressOf AbortUpload
                    With n
                        .Image = Program.ScaleBitmap(My.Resources.tick, 4)
                        .ExtraControl = Nothing
                    End With
            End Select
            ' Hides the form after the configured time and forgets it. A later report other than
            ' Connecting then gets a popup with no progress control.
            If close Then
                n.Hide(CInt(MyOptions("NotificationShowTime")))
                n = Nothing
            End If
        End If
    End Sub
End Class
End Namespace
