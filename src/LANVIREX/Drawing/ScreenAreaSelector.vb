Namespace Drawing
''' <summary>
''' A borderless form over the working area of the screen under the cursor, showing that screen as
''' it was when the form moved there. Dragging draws the selection and releasing the button raises
''' Accept (a click without a drag accepts an empty area at the click); Esc raises Cancel.
''' </summary>
Public Class ScreenAreaSelector
    Inherits Form

    Public Event Cancel(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Accept(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' The screen whose instruction text is shown: -2 all screens, -1 the primary screen, n the
    ''' screen at index n of Screen.AllScreens.
    ''' </summary>
    Public OverlayTextMonitor As Integer = -2
    Public OverlayText As String = "Drag to select the area to capture. Press Esc to cancel."

    ''' <summary>
    ''' Fills the form and holds the screen image, the selection points and the drag state that the
    ''' form's timer and events read.
    ''' </summary>
    Protected WithEvents areaSelector As New SelectionSurface
    ''' <summary>
    ''' Polls the cursor ten times a second so the form can follow it to another screen.
    ''' </summary>
    Private WithEvents tFollow As New Timer With {.Interval = 100}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.Manual
        ShowInTaskbar = False
        TopMost = True
        ' Lets Esc reach OnKeyDown on the form even though the docked surface has the focus.
        KeyPreview = True
        areaSelector.Dock = DockStyle.Fill
        Controls.Add(areaSelector)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' Placed on the cursor's screen before the timer starts, so the first image and bounds
        ' come from the screen the user is on.
        MoveTo(Screen.FromPoint(Cursor.Position))
        tFollow.Start()
    End Sub

    ''' <summary>
    ''' Covers the given screen and takes its image before the form is seen there.
    ''' </summary>
    Private Sub MoveTo(ByVal s As Screen)
        ' The image of the new screen is taken when CurrentScreen is set, before Bounds moves the
        ' form there, so the form is not in it; while visible it is also made fully transparent
        ' until the move is done.
        Dim wasVisible As Boolean = Visible
        If wasVisible Then Opacity = 0
        areaSelector.CurrentScreen = s
        areaSelector.Text = OverlayText
        ' Text is set before ShowsText, whose setter repaints.
        areaSelector.ShowsText = ShowsOverlayText(s)
        Bounds = s.WorkingArea
        If wasVisible Then Opacity = 1
        ' Brings the form forward on its new screen so it keeps receiving keys such as Esc.
        Activate()
    End Sub

    Private Function ShowsOverlayText(ByVal s As Screen) As Boolean
        ' Screens are matched by Bounds. With two screens, 1 shows the text only on AllScreens(1);
        ' an index past the end, such as 5, falls to Case Else and shows it everywhere, as -2
        ' does.
        Select Case OverlayTextMonitor
            Case -1
                Return s.Primary
            Case 0 To Screen.AllScreens.Length - 1
                Return Screen.AllScreens(OverlayTextMonitor).Bounds = s.Bounds
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' The form follows the cursor to another screen while no selection is being drawn.
    ''' </summary>
    Private Sub tFollow_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tFollow.Tick
        ' MoveTo resets the selection points, so moving during a drag would lose the drag.
        If areaSelector.IsSelecting Then Exit Sub
        Dim s As Screen = Screen.FromPoint(Cursor.Position)
        If s.Bounds <> areaSelector.CurrentScreen.Bounds Then MoveTo(s)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.Escape Then
            ' The timer stops before the event is raised, so no later tick moves the form or
            ' retakes its image once the selection has ended.
            tFollow.Stop()
            RaiseEvent Cancel(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub areaSelector_Selected(ByVal sender As Object, ByVal e As EventArgs) Handles areaSelector.Selected
        tFollow.Stop()
        RaiseEvent Accept(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then tFollow.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Paints the screen's image, the selection and the instruction text.
    ''' </summary>
    Public Class SelectionSurface
        Inherits Control

        Public Event Selected(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>
        ''' startPoint and endPoint are in surface coordinates; because the form covers the working
        ''' area, they are also offsets within CurrentScreen.WorkingArea.
        ''' </summary>
        Private _screen As Screen
        Private shot As Bitmap
        Private startPoint, endPoint As Point
        Private _selecting As Boolean
        Private _showsText As Boolean

        Public Sub New()
            ' Each mouse move repaints the whole image, so double buffering keeps the redraw from
            ' flickering.
            DoubleBuffered = True
            Cursor = Cursors.Cross
        End Sub

        Public Property CurrentScreen() As Screen
            Get
                Return _screen
            End Get
            Set(ByVal value As Screen)
                ' Each assignment disposes the previous bitmap and copies the working area into a
                ' new one of the same size, placed at (0, 0).
                _screen = value
                Dim wa As Rectangle = value.WorkingArea
                If shot IsNot Nothing Then shot.Dispose()
                shot = New Bitmap(wa.Width, wa.Height)
                Using g As Graphics = Graphics.FromImage(shot)
                    g.CopyFromScreen(wa.Location, Point.Empty, wa.Size)
                End Using
                ' An empty selection is left after a screen change, so SelectedArea never mixes
                ' coordinates from two screens.
                startPoint = Point.Empty
                endPoint = Point.Empty
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The selection, relative to CurrentScreen.WorkingArea, whichever way it was dragged.
        ''' </summary>
        Public ReadOnly Property SelectedArea() As Rectangle
            Get
                ' Start (300, 250) and end (100, 100) give X 100, Y 100, Width 200, Height 150. A
                ' click without movement gives a zero-sized rectangle at the click.
                Return Rectangle.FromLTRB(Math.Min(startPoint.X, endPoint.X), Math.Min(startPoint.Y, endPoint.Y), _
                                          Math.Max(startPoint.X, endPoint.X), Math.Max(startPoint.Y, endPoint.Y))
            End Get
        End Property

        Public ReadOnly Property IsSelecting() As Boolean
            Get
                Return _selecting
            End Get
        End Property

        Public Property ShowsText() As Boolean
            Get
                Return _showsText
            End Get
            Set(ByVal value As Boolean)
                _showsText = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            ' Only the left button starts a selection; other buttons leave any drag in progress as
            ' it is.
            If e.Button <> MouseButtons.Left Then Exit Sub
            _selecting = True
            startPoint = e.Location
            endPoint = e.Location
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If Not _selecting Then Exit Sub
            endPoint = e.Location
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If Not _selecting Then Exit Sub
            ' The flag is cleared before Selected is raised, so handlers see IsSelecting as False
            ' and the red rectangle is not painted again.
            _selecting = False
            endPoint = e.Location
            RaiseEvent Selected(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            ' The bitmap has the size of the working area and the surface fills it, so drawing
            ' unscaled at (0, 0) lines the image up with the real screen.
            If shot IsNot Nothing Then e.Graphics.DrawImageUnscaled(shot, 0, 0)
            If _showsText Then
                ' A black box at alpha 192 behind the text, extending 5 pixels on each side of the
                ' text drawn at (15, 15).
                Using b As New SolidBrush(Color.FromArgb(192, Color.Black))
                    Dim size As SizeF = e.Graphics.MeasureString(Text, Font)
                    e.Graphics.FillRectangle(b, 10, 10, size.Width + 10, size.Height + 10)
                End Using
                e.Graphics.DrawString(Text, Font, Brushes.White, 15, 15)
            End If
            If _selecting Then
                Dim r As Rectangle = SelectedArea
                e.Graphics.DrawRectangle(Pens.Red, r.X, r.Y, r.Width, r.Height)
            End If
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Frees the last screen image, which only this control holds.
            If disposing AndAlso shot IsNot Nothing Then shot.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Class
End Namespace
