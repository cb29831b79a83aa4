Imports LANVIREX.Drawing

''' <summary>
''' The LANVIREX library: EventControl's counting and the area selector's overlay text.
''' </summary>
Public Class LibraryTests

    <Test()> _
    Public Sub EventControlAllowsEventsOnlyWhenEveryBlockIsAllowedAgain()
        ' A new EventControl starts with events blocked. Each Block needs its own Allow before
        ' events flow again, and an Allow with nothing left to undo throws but leaves events
        ' allowed.
        Dim ec As New LANVIREX.EventControl
        Assert.That(ec.EventsAllowed, [Is].False)
        ec.Allow()
        Assert.That(ec.EventsAllowed, [Is].True)
        ec.Block()
        ec.Block()
        ec.Allow()
        Assert.That(ec.EventsAllowed, [Is].False)
        ec.Allow()
        Assert.That(ec.EventsAllowed, [Is].True)
        Assert.Throws(Of Exception)(Sub() ec.Allow())
        Assert.That(ec.EventsAllowed, [Is].True)
    End Sub

    ''' <summary>Exposes the selection surface to the tests, as to AreaSelect.</summary>
    Private Class Selector
        Inherits ScreenAreaSelector
        Public ReadOnly Property Surface() As SelectionSurface
            Get
                ' Hands the base class's areaSelector to the tests so they can read what it shows
                ' and which screen it is on.
                Return areaSelector
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Negative, zero and 5 as the monitor option are all expected to show the text. The selector
    ''' must also cover the working area of the screen its surface is on.
    ''' </summary>
    <TestCase(-2, True), TestCase(-1, True), TestCase(0, True), TestCase(5, True)> _
    Public Sub OverlayTextShowsOnTheMonitorsTheOptionNames(ByVal monitor As Integer, ByVal shown As Boolean)
        Using s As New Selector With {.OverlayTextMonitor = monitor}
            s.Show()
            Assert.That(s.Surface.ShowsText, [Is].EqualTo(shown))
            Assert.That(s.Bounds, [Is].EqualTo(s.Surface.CurrentScreen.WorkingArea))
        End Using
    End Sub
End Class
