' Checks each loaded plugin for an update, one after another, and raises Complete when the chain
' ends. Update queues the plugins, and DoSingle takes them off one at a time. A Custom plugin runs
' its own check and download on bwPlugin, and any other plugin is handed to the shared Updater
' with its manifest URL. Each path moves to the next plugin only from its completion handler,
' RunWorkerCompleted or a Complete status, so just one plugin is in progress at a time. Updated
' files collect in _pluginsupdated, and _pluginsupdateabort stops the chain.
Namespace Plugins
Partial Public Class PluginUpdater
    ''' <summary>
    ''' Holds the plugins still to handle in the current run, in MyPlugins order as of the call to
    ''' Update.
    ''' </summary>
    Private _pluginstoupdate As New Queue(Of IPlugin)
    Private _pluginsupdateabort As Boolean
    ''' <summary>
    ''' Files of plugins updated in this run. The Updater path adds the downloaded file, and the
    ''' Custom path adds the plugin's own path from the worker thread.
    ''' </summary>
    Private _pluginsupdated As New Queue(Of IO.FileInfo)
    Private WithEvents MyPluginUpdate As New Updater
    Private WithEvents bwPlugin As New ComponentModel.BackgroundWorker

    Public Event Complete(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        With MyPluginUpdate
            .BalloonIcon = niIcon
            ' This is the same suffix that PluginsList.LoadNewPlugins deletes on loading and that
            ' Uninstall uses, so a replaced plugin file is cleared on the next load.
            .ExistingLocalFileRenameSuffix = ".deleteme"
            .RunAfterDownload = False
        End With
    End Sub

    Public Sub Update()
        ' Resetting the flag and both queues lets a new run start after an aborted one.
        _pluginsupdated.Clear()
        _pluginsupdateabort = False
        _pluginstoupdate.Clear()
        For Each p As IPlugin In MyPlugins
            _pluginstoupdate.Enqueue(p)
        Next
        DoSingle()
    End Sub

    ''' <summary>
    ''' Ends the run and raises Complete.
    ''' </summary>
    Private Sub Done()
        ' Clearing the queue means any later DoSingle goes straight back to Done.
        _pluginstoupdate.Clear()
        RaiseEvent Complete(Me, EventArgs.Empty)
    End Sub

    Public Sub Abort()
        ' Each path is stopped only if it is running, and CancelAsync only requests cancellation
        ' of the worker.
        If MyPluginUpdate.IsUpdating Then MyPluginUpdate.Abort()
        If bwPlugin.IsBusy Then bwPlugin.CancelAsync()
    End Sub

    Public Sub IAmBusy()
        MyPluginUpdate.IAmBusy()
    End Sub
    Public Sub IAmNotBusy()
        MyPluginUpdate.IAmNotBusy()
    End Sub

    ''' <summary>
    ''' Handles the next plugin, or calls Done when the queue is empty. Plugins uninstalled since
    ''' Update and those marked None are skipped by recursion, one level per skipped plugin.
    ''' </summary>
    Private Sub DoSingle()
        If _pluginstoupdate.Count = 0 Then
            Done()
            Return
        End If
        Dim p As IPlugin = _pluginstoupdate.Dequeue
        If Not MyPlugins.Contains(p) Then DoSingle() : Return
        If p.UpdateType = IPlugin.UpdateTypes.None Then DoSingle() : Return
        Dim fi As New IO.FileInfo(New System.Uri(p.GetType.Assembly.CodeBase).LocalPath)
        If p.UpdateType = IPlugin.UpdateTypes.Custom Then
            With bwPlugin
                ' The worker's flags are set before each start, and DoWork receives p as
                ' e.Argument.
                .WorkerReportsProgress = True
                .WorkerSupportsCancellation = True
                .RunWorkerAsync(p)
            End With
        Else
            With MyPluginUpdate
                .CheckCompleteMessage = p.Name & " update check complete"
                .CheckFailedMessage = p.Name & " update check failed"
                .CheckingMessage = "Checking for " & p.Name & " plugin update..."
                ' Version, folder and manifest URL are reset for each plugin because one Updater
                ' serves them all; the messages carry the plugin's name.
                .CurrentVersion = p.Version
                .LocalDirectory = fi.DirectoryName
                .ProductName = p.Name
                .UpdateCompleteMessage = p.Name & " update complete!"
                .UpdateFailedMessage = p.Name & " update download failed"
                .UpdateMessage = "Downloading " & p.Name & " update..."
                .UpdateURL = p.AutoUpdateManifest
                .Update(True)
            End With
        End If
    End Sub

#Region "Updater Class Simulated Options"
    ''' <summary>
    ''' The properties in this region keep no state of their own. They read and write the shared
    ''' Updater, so a value set here applies to every plugin on the Updater path.
    ''' </summary>
    Public Property NotificationFade() As Boolean
        Get
            Return MyPluginUpdate.NotificationFade
        End Get
        Set(ByVal value As Boolean)
            MyPluginUpdate.NotificationFade = value
        End Set
    End Property

    Public Property NotificationShowTime() As Integer
        Get
            Return MyPluginUpdate.NotificationShowTime
        End Get
        Set(ByVal value As Integer)
            MyPluginUpdate.NotificationShowTime = value
        End Set
    End Property

    Public Property NotificationSlide() As Boolean
        Get
            Return MyPluginUpdate.NotificationSlide
        End Get
        Set(ByVal value As Boolean)
            MyPluginUpdate.NotificationSlide = value
        End Set
    End Property

    Public Property NotificationSystemTransition() As Boolean
        Get
            Return MyPluginUpdate.NotificationSystemTransition
        End Get
        Set(ByVal value As Boolean)
            MyPluginUpdate.NotificationSystemTransition = value
        End Set
    End Property

    Public Property NotificationTransitionTime() As Integer
        Get
            Return MyPluginUpdate.NotificationTransitionTime
        End Get
        Set(ByVal value As Integer)
            MyPluginUpdate.NotificationTransitionTime = value
        End Set
    End Property

    Public Property UseBalloons() As Boolean
        Get
            Return MyPluginUpdate.UseBalloons
        End Get
        Set(ByVal value As Boolean)
            MyPluginUpdate.UseBalloons = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Runs off the UI thread. Its result is the only way back: 0 moves on to the next plugin, and
    ''' -1 stops the run. No-update and failed checks both count as 0.
    ''' </summary>
    Private Sub bwPlugin_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwPlugin.DoWork
        Dim p As IPlugin = DirectCast(e.Argument, IPlugin)
        Dim lp As String = New System.Uri(p.GetType.Assembly.CodeBase).LocalPath
        Dim fi As New IO.FileInfo(lp)
        ' The plugin's own check runs on the worker thread. Any result not listed below, such as
        ' an available update, goes on to the download.
        Dim res As IPlugin.UpdateCheckResult = p.CustomAutoUpdateCheck
        Select Case res
            Case IPlugin.UpdateCheckResult.NotAvailable, IPlugin.UpdateCheckResult.Error
                e.Result = 0
                Return
            Case IPlugin.UpdateCheckResult.UserAbort
                e.Result = -1
                Return
        End Select
        Try
            ' The current file is moved aside so that the download can write a new file at lp. If
            ' the move fails, for example while the file is locked, the download runs anyway.
            fi.MoveTo(lp & ".deleteme")
        Catch
        End Try
        Dim dres As IPlugin.UpdateResult = p.CustomAutoUpdateDownload
        Select Case dres
            Case IPlugin.UpdateResult.Success
                Try
                    ' File.Move does not overwrite, so this restores the old file only when no new
                    ' one was written at lp. Otherwise the .deleteme copy stays, and
                    ' LoadNewPlugins deletes it on the next load.
                    IO.File.Move(lp & ".deleteme", lp)
                Catch
                End Try
                ' fi was moved along with the old file, so the plugin's own path is recorded.
                _pluginsupdated.Enqueue(New IO.FileInfo(lp))
                e.Result = 0
            Case IPlugin.UpdateResult.Failure, IPlugin.UpdateResult.UserAbort
                Try
                    ' A failed or cancelled download puts the old file back under its own name, as
                    ' long as lp is free.
                    IO.File.Move(lp & ".deleteme", lp)
                Catch
                End Try
                e.Result = -1
        End Select
        Return
    End Sub

    ''' <summary>
    ''' RunWorkerCompleted runs on the starting thread's synchronization context once the worker is
    ''' free, so the next DoSingle starts there rather than on the worker. A check or download that
    ''' threw stops the run.
    ''' </summary>
    Private Sub bwPlugin_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwPlugin.RunWorkerCompleted
        ' OrElse matters here, because reading e.Result after DoWork threw would raise an
        ' exception. A result that DoWork left unset is Nothing, which CInt turns into 0, so the
        ' run goes on.
        If e.Error IsNot Nothing OrElse CInt(e.Result) = -1 Then
            _pluginsupdateabort = True : Done()
        Else
            DoSingle()
        End If
    End Sub

    Private Sub MyPluginUpdate_StatusChanged(ByVal sender As Object, ByVal e As Updater.StatusChangedEventArgs) Handles MyPluginUpdate.StatusChanged
        Select Case e.State()
            Case Updater.ReportStates.UpdateComplete
                ' DownloadedFile is read from the Updater that raised the event.
                _pluginsupdated.Enqueue(New IO.FileInfo(DirectCast(sender, Updater).DownloadedFile))
            Case Updater.ReportStates.CheckAborted, Updater.ReportStates.UpdateAborted
                ' This only sets the flag. A Complete status seen while the flag is set does not
                ' call DoSingle.
                _pluginsupdateabort = True
            Case Updater.ReportStates.Complete
                ' Unless the run was aborted, the next plugin starts only after the Updater
                ' reports it has finished with the current one.
                If Not _pluginsupdateabort Then DoSingle()
        End Select
    End Sub
End Class
End Namespace
