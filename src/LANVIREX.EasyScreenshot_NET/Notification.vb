''' <summary>
''' A notification box at the bottom right of the primary screen's working area, stacked above the
''' others that are open: an image, a title and text as RTF, and an optional extra control below.
''' It fades and/or slides in and out over TransitionTime ms.
''' </summary>
Public Class Notification
    Inherits Form

    Private Shared open As New List(Of Notification)

    ''' <summary>Close the form once it is hidden.</summary>
    Public AutoClose As Boolean = True
    ''' <summary>Milliseconds the box stays up after Show; -1 stays up until Hide.</summary>
    Public ShowTime As Integer = 5000
    Public TransitionTime As Integer = 500
    Public Fade As Boolean = False
    Public Slide As Boolean = False
    ''' <summary>Slide down into the place of a box below that closes, rather than jump.</summary>
    Public SlideWhenOtherNotificationCloses As Boolean = False

    Private pbImage As New PictureBox
    Private rtbText As New RichTextBox
    Private _extra As Control
    Private WithEvents tHide As New Timer
    Private WithEvents tAnimate As New Timer With {.Interval = 15}
    Private animStart As DateTime
    Private animFromTop, animToTop As Integer
    Private animFromOpacity, animToOpacity As Double
    Private animDuration As Integer
    Private hiding As Boolean

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedSingle
        ControlBox = False
        StartPosition = FormStartPosition.Manual
        ShowInTaskbar = False
        TopMost = True
        BackColor = SystemColors.Window
        ClientSize = New Size(300, 80)
        pbImage.SetBounds(8, 8, 64, 64)
        pbImage.SizeMode = PictureBoxSizeMode.CenterImage
        rtbText.SetBounds(80, 8, 212, 64)
        rtbText.BorderStyle = BorderStyle.None
        rtbText.ReadOnly = True
        rtbText.BackColor = BackColor
        Controls.Add(pbImage)
        Controls.Add(rtbText)
    End Sub

    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Property Rtf() As String
        Get
            Return rtbText.Rtf
        End Get
        Set(ByVal value As String)
            rtbText.Rtf = value
        End Set
    End Property

    Public Property Image() As Image
        Get
            Return pbImage.Image
        End Get
        Set(ByVal value As Image)
            pbImage.Image = value
        End Set
    End Property

    ''' <summary>
    ''' A control shown below the text, such as a ucUpload; Nothing removes it.
    ''' </summary>
    Public Property ExtraControl() As Control
        Get
            Return _extra
        End Get
        Set(ByVal value As Control)
            If _extra IsNot Nothing Then Controls.Remove(_extra)
            _extra = value
            If value IsNot Nothing Then
                value.SetBounds(8, 80, 284, value.Height)
                Controls.Add(value)
                ClientSize = New Size(300, 88 + value.Height)
            Else
                ClientSize = New Size(300, 80)
            End If
            If Visible Then Relayout(False)
        End Set
    End Property

    ''' <summary>
    ''' Shows the box, or brings it back if it is being hidden; it hides after ShowTime unless that
    ''' is -1.
    ''' </summary>
    Public Overloads Sub Show()
        tHide.Stop()
        hiding = False
        If Not open.Contains(Me) Then
            open.Add(Me)
            Dim target As Integer = StackTop(open.IndexOf(Me))
            Left = Screen.PrimaryScreen.WorkingArea.Right - Width
            If Fade Then Opacity = 0
            Top = If(Slide, Screen.PrimaryScreen.WorkingArea.Bottom, target)
            MyBase.Show()
            Animate(target, 1)
        ElseIf Not Visible Then
            MyBase.Show()
        Else
            Animate(StackTop(open.IndexOf(Me)), 1)
        End If
        If ShowTime >= 0 Then Hide(ShowTime)
    End Sub

    ''' <summary>
    ''' Hides the box after ms milliseconds and, with AutoClose, closes it.
    ''' </summary>
    Public Overloads Sub Hide(ByVal ms As Integer)
        tHide.Stop()
        tHide.Interval = Math.Max(1, ms)
        tHide.Start()
    End Sub

    Private Sub tHide_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tHide.Tick
        tHide.Stop()
        hiding = True
        Animate(If(Slide, Screen.PrimaryScreen.WorkingArea.Bottom, Top), If(Fade, 0, 1))
    End Sub

    ''' <summary>
    ''' The top of the box at the given place in the stack, counted from the bottom.
    ''' </summary>
    Private Function StackTop(ByVal index As Integer) As Integer
        Dim top As Integer = Screen.PrimaryScreen.WorkingArea.Bottom
        For i As Integer = 0 To index
            top -= open(i).Height
        Next
        Return top
    End Function

    Private Sub Animate(ByVal toTop As Integer, ByVal toOpacity As Double)
        animFromTop = Top
        animToTop = toTop
        animFromOpacity = Opacity
        animToOpacity = toOpacity
        animStart = DateTime.Now
        animDuration = If(Fade OrElse Slide, TransitionTime, 0)
        tAnimate.Start()
        tAnimate_Tick(Nothing, Nothing)
    End Sub

    Private Sub tAnimate_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tAnimate.Tick
        Dim f As Double = 1
        If animDuration > 0 Then f = Math.Min(1, (DateTime.Now - animStart).TotalMilliseconds / animDuration)
        Top = CInt(animFromTop + (animToTop - animFromTop) * f)
        Opacity = animFromOpacity + (animToOpacity - animFromOpacity) * f
        If f < 1 Then Exit Sub
        tAnimate.Stop()
        If hiding Then
            hiding = False
            open.Remove(Me)
            MyBase.Hide()
            Opacity = 1
            Relayout(True)
            If AutoClose Then Close()
        End If
    End Sub

    ''' <summary>
    ''' Moves the open boxes to their places in the stack.
    ''' </summary>
    Private Shared Sub Relayout(ByVal closed As Boolean)
        For i As Integer = 0 To open.Count - 1
            Dim n As Notification = open(i)
            If n.hiding Then Continue For
            If closed AndAlso n.SlideWhenOtherNotificationCloses Then
                n.Animate(n.StackTop(i), n.Opacity)
            Else
                n.Top = n.StackTop(i)
            End If
        Next
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            open.Remove(Me)
            tHide.Dispose()
            tAnimate.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
