''' <summary>
''' The upload progress shown in a Notification, with a Cancel button.
''' </summary>
Public Class ucUpload
    Inherits UserControl

    Public Event CancelClicked(ByVal sender As Object, ByVal e As EventArgs)

    Private WithEvents pbProgress As New ProgressBar
    Private WithEvents bCancel As New Button

    Public Sub New()
        ' The Fill-docked bar is added before the Right-docked button so the button takes the
        ' right edge first and the bar fills the width that is left.
        Height = 29
        bCancel.Text = "Cancel"
        bCancel.Dock = DockStyle.Right
        pbProgress.Dock = DockStyle.Fill
        Controls.Add(pbProgress)
        Controls.Add(bCancel)
    End Sub

    Public Property Maximum() As Integer
        Get
            Return pbProgress.Maximum
        End Get
        Set(ByVal value As Integer)
            pbProgress.Maximum = value
        End Set
    End Property

    Public Property Value() As Integer
        Get
            Return pbProgress.Value
        End Get
        Set(ByVal value As Integer)
            ' ProgressBar.Value rejects values outside Minimum..Maximum, so the value is clamped
            ' first: with Maximum 100, 150 becomes 100 and -5 becomes 0, since Minimum is never
            ' changed from 0.
            pbProgress.Value = Math.Max(pbProgress.Minimum, Math.Min(pbProgress.Maximum, value))
        End Set
    End Property

    Private Sub bCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bCancel.Click
        ' The control, not the button, is passed on as the sender.
        RaiseEvent CancelClicked(Me, e)
    End Sub
End Class
