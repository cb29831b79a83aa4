''' <summary>
''' Forwards each WM_HOTKEY message (&amp;H312) to Program.DoHotkey, then lets the menu handle it
''' normally.
''' </summary>
Public Class ContextMenuStripHotkey
    Inherits ContextMenuStrip

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = &H312 Then
            Program.DoHotkey(m)
        End If
        MyBase.WndProc(m)
    End Sub

End Class
