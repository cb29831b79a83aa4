''' <summary>
''' Nestable event gate: Block raises a counter, Allow lowers it, and events count as allowed only
''' at zero; since the counter starts at 1, one Allow opens it.
''' </summary>
<System.ComponentModel.ToolboxItem(true)> _
Public Class EventControl
    Inherits System.ComponentModel.Component
    Private counter As Integer = 1
    Public Sub Block()
        counter += 1
    End Sub
    Public Sub Allow()
        counter -= 1
        If counter < 0 Then
            ' Clamped before throwing, so the gate stays open after the error.
            counter = 0
            Throw New Exception("Called EventControl.Allow() more times than EventControl.Block()!")
        End If
    End Sub
    Public Function EventsAllowed() As Boolean
        Return (counter = 0)
    End Function
End Class
