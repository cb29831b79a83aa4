Imports System.Threading

''' <summary>
''' Checks an update manifest and downloads the newer file it names, on a thread of its own. The
''' manifest is XML: &lt;update&gt;&lt;version&gt;1.2.0.0&lt;/version&gt;&lt;url&gt;file address&lt;/url&gt;&lt;/update&gt;,
''' the address absolute or relative to the manifest's. WebClient takes the machine's proxy.
''' Each step raises StatusChanged and shows its message.
''' </summary>
Public Class Updater
    ''' <summary>
    ''' Work reports Checking first, then either a check outcome or Updating followed by an update
    ''' outcome, and always Complete last from its Finally block, including after any early Return.
    ''' </summary>
    Public Enum ReportStates
        Checking
        CheckComplete
        CheckFailed
        CheckAborted
        Updating
        UpdateComplete
        UpdateFailed
        UpdateAborted
        Complete
    End Enum

    ''' <summary>
    ''' Carries only the state; the message has already been shown by ShowStatus before the event is
    ''' raised.
    ''' </summary>
    Public Class StatusChangedEventArgs
        Inherits EventArgs
        Private _state As ReportStates
        Public Sub New(ByVal state As ReportStates)
            _state = state
        End Sub
        Public ReadOnly Property State() As ReportStates
            Get
                Return _state
            End Get
        End Property
    End Class

    Public Event StatusChanged(ByVal sender As Object, ByVal e As StatusChangedEventArgs)

    ''' <summary>
    ''' Both the manifest's address and the base its url element is resolved against.
    ''' </summary>
    Public UpdateURL As Uri
    ''' <summary>
    ''' A download starts only when the manifest's version is strictly greater, so a manifest naming
    ''' exactly this version ends in CheckComplete.
    ''' </summary>
    Public CurrentVersion As Version
    Public ProductName As String
    ''' <summary>The folder the file is downloaded into.</summary>
    Public LocalDirectory As String
    ''' <summary>An existing file of the downloaded name is renamed with this suffix.</summary>
    Public ExistingLocalFileRenameSuffix As String = ".old"
    ''' <summary>Start the downloaded file once the program is not busy.</summary>
    Public RunAfterDownload As Boolean = True
    ''' <summary>
    ''' Used only while UseBalloons is set; when it is Nothing, balloon messages are skipped but
    ''' StatusChanged is still raised.
    ''' </summary>
    Public BalloonIcon As NotifyIcon
    Public CheckingMessage, CheckCompleteMessage, CheckFailedMessage As String
    Public UpdateMessage, UpdateCompleteMessage, UpdateFailedMessage As String
    Public UseBalloons As Boolean = True
    Public NotificationFade, NotificationSlide, NotificationSystemTransition As Boolean
    Public NotificationShowTime As Integer = 5000
    Public NotificationTransitionTime As Integer = 500

    ''' <summary>
    ''' _updating keeps Update from starting a second Work; _notify decides whether ShowStatus shows
    ''' messages; _runPending is set from RunAfterDownload after a download and cleared by the
    ''' RunDownloaded call that starts the file.
    ''' </summary>
    Private _updating, _abort, _notify, _restart, _runPending As Boolean
    Private _downloaded As String
    ''' <summary>
    ''' Counts unmatched IAmBusy calls: with two outputs running it is 2, the first IAmNotBusy
    ''' leaves 1 and starts nothing, the second reaches 0 and posts RunDownloaded.
    ''' </summary>
    Private busy As Integer = 0
    Private context As SynchronizationContext

    ''' <summary>
    ''' StatusChanged is raised on the thread that makes the updater.
    ''' </summary>
    Public Sub New()
        ' With no current context, the base SynchronizationContext posts to the thread pool, so
        ' StatusChanged then arrives on pool threads.
        context = If(SynchronizationContext.Current, New SynchronizationContext)
    End Sub

    Public ReadOnly Property IsUpdating() As Boolean
        Get
            Return _updating
        End Get
    End Property

    Public ReadOnly Property DownloadedFile() As String
        Get
            Return _downloaded
        End Get
    End Property

    ''' <summary>True once an update was downloaded: it takes effect after a restart.</summary>
    Public ReadOnly Property RestartForUpdate() As Boolean
        Get
            Return _restart
        End Get
    End Property

    ''' <summary>
    ''' Starts a check, and a download when the manifest names a newer version. With notify the
    ''' messages are shown.
    ''' </summary>
    Public Sub Update(ByVal notify As Boolean)
        ' A call while a check runs is ignored, and the running check keeps its own notify
        ' setting.
        If _updating Then Exit Sub
        _updating = True
        _abort = False
        _notify = notify
        Dim t As New Thread(AddressOf Work)
        t.IsBackground = True
        t.Start()
    End Sub

    Public Sub Abort()
        _abort = True
    End Sub

    Public Sub IAmBusy()
        Interlocked.Increment(busy)
    End Sub

    Public Sub IAmNotBusy()
        ' Posting rather than calling directly keeps RunDownloaded on the updater's context even
        ' when an output thread ends the busy period.
        If Interlocked.Decrement(busy) = 0 Then context.Post(AddressOf RunDownloaded, Nothing)
    End Sub

    Private Sub Work()
        Try
            Report(ReportStates.Checking, CheckingMessage)
            Dim wc As New Net.WebClient
            Dim version As Version, file As Uri
            Try
                Dim manifest As New Xml.XmlDocument
                manifest.LoadXml(wc.DownloadString(UpdateURL))
                ' A missing node or malformed version throws here and lands in the Catch below as
                ' CheckFailed.
                version = New Version(manifest.SelectSingleNode("/update/version").InnerText.Trim)
                ' A relative address replaces the manifest's last path segment, so a bare file
                ' name resolves to the manifest's folder.
                file = New Uri(UpdateURL, manifest.SelectSingleNode("/update/url").InnerText.Trim)
            Catch
                Report(ReportStates.CheckFailed, CheckFailedMessage)
                Return
            End Try
            ' Abort is only read between steps, so an abort during a download takes effect once
            ' that download returns.
            If _abort Then
                Report(ReportStates.CheckAborted, Nothing)
                Return
            End If
            If version <= CurrentVersion Then
                Report(ReportStates.CheckComplete, CheckCompleteMessage)
                Return
            End If

            Report(ReportStates.Updating, UpdateMessage)
            Dim local As String = IO.Path.Combine(LocalDirectory, IO.Path.GetFileName(file.LocalPath))
            Try
                ' The partial name keeps an unfinished download from ever taking the final name.
                wc.DownloadFile(file, local & ".download")
            Catch
                IO.File.Delete(local & ".download")
                Report(ReportStates.UpdateFailed, UpdateFailedMessage)
                Return
            End Try
            If _abort Then
                IO.File.Delete(local & ".download")
                Report(ReportStates.UpdateAborted, Nothing)
                Return
            End If
            ' The older backup is deleted first because File.Move fails when its destination
            ' exists.
            If IO.File.Exists(local) Then
                IO.File.Delete(local & ExistingLocalFileRenameSuffix)
                IO.File.Move(local, local & ExistingLocalFileRenameSuffix)
            End If
            IO.File.Move(local & ".download", local)
            _downloaded = local
            _restart = True
            _runPending = RunAfterDownload
            Report(ReportStates.UpdateComplete, UpdateCompleteMessage)
            ' If outputs are running, RunDownloaded returns at once and the file waits for the
            ' IAmNotBusy that brings busy back to 0.
            context.Post(AddressOf RunDownloaded, Nothing)
        Finally
            ' Cleared before Complete is reported, so a handler seeing Complete can start a new
            ' Update.
            _updating = False
            Report(ReportStates.Complete, Nothing)
        End Try
    End Sub

    Private Sub RunDownloaded(ByVal state As Object)
        If Not _runPending OrElse busy > 0 Then Exit Sub
        _runPending = False
        Try
            ' A failure to start the file is dropped, and since _runPending is already cleared it
            ' is not tried again.
            Process.Start(_downloaded)
        Catch
        End Try
    End Sub

    Private Sub Report(ByVal state As ReportStates, ByVal message As String)
        ' Post carries one state object, so the state and message travel together in an array.
        context.Post(AddressOf ShowStatus, New Object() {state, message})
    End Sub

    Private Sub ShowStatus(ByVal report As Object)
        Dim state As ReportStates = report(0)
        Dim message As String = report(1)
        ' Aborts and Complete carry no message and are never shown; the event below is raised
        ' either way.
        If _notify AndAlso message <> "" Then
            Dim icon As ToolTipIcon = ToolTipIcon.Info
            If state = ReportStates.CheckFailed OrElse state = ReportStates.UpdateFailed Then icon = ToolTipIcon.Error
            If UseBalloons AndAlso BalloonIcon IsNot Nothing Then
                BalloonIcon.ShowBalloonTip(NotificationShowTime, ProductName, message, icon)
            ElseIf Not UseBalloons Then
                Dim n As New Notification
                With n
                    .ShowTime = NotificationShowTime
                    .TransitionTime = NotificationTransitionTime
                    ' With the system transition chosen, Fade and Slide keep the Notification's
                    ' own defaults.
                    If Not NotificationSystemTransition Then
                        .Fade = NotificationFade
                        .Slide = NotificationSlide
                        .SlideWhenOtherNotificationCloses = .Slide
                    End If
                    .Rtf = "{\rtf\ansi\deff{\b " & ProductName & "}\par " & message & "}"
                    ' Errors get the exclamation image and everything else the world image, each
                    ' enlarged four times.
                    .Image = Program.ScaleBitmap(If(icon = ToolTipIcon.Error, My.Resources.exclamation, My.Resources.world), 4)
                    .Show()
                End With
            End If
        End If
        RaiseEvent StatusChanged(Me, New StatusChangedEventArgs(state))
    End Sub
End Class
