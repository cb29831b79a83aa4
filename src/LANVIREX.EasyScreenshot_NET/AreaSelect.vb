Partial Public Class AreaSelect

    ' used for follow-along selection
    Private mouseDownPoint As Point

#Region "Control Hookups"

    Private Sub AreaSelect_Cancel(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Cancel
        Program.EndScreenshotOrRepeat()
    End Sub

    Private Sub AreaSelect_Accept(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Accept

        ' SelectedArea is relative to the current screen's working area, so it is offset into
        ' desktop coordinates. For example, a working area left of 1920 and a selection left of
        ' 100 give 2020.
        Dim area As Rectangle = New Rectangle( _
            areaSelector.SelectedArea.Left + areaSelector.CurrentScreen.WorkingArea.Left, _
            areaSelector.SelectedArea.Top + areaSelector.CurrentScreen.WorkingArea.Top, _
            areaSelector.SelectedArea.Width, _
            areaSelector.SelectedArea.Height)

        ' need current screen before we hide
        Dim currentscreen As Screen = areaSelector.CurrentScreen

        ' we don't want the form to be in the screenshot
        Me.Hide()

        ' allow screen to update
        System.Threading.Thread.Sleep(250)
        ' The pause and DoEvents let the windows underneath repaint after Hide, so the form does
        ' not show in the capture.
        Application.DoEvents()

        Program.DoAction(currentscreen, area)

    End Sub

#End Region

End Class
