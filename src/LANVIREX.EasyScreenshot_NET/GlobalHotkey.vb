''' <summary>
''' A system-wide hotkey registered on a window, which gets WM_HOTKEY with wParam = Id.
''' </summary>
Public Class GlobalHotkey
    <Flags()> _
    Public Enum [MOD]
        ALT = 1
        CONTROL = 2
        SHIFT = 4
        WIN = 8
    End Enum

    Public ReadOnly Window As IntPtr
    Public ReadOnly Id As Integer
    Public ReadOnly Modifiers As [MOD]
    Public ReadOnly Key As Keys
    Private _active As Boolean

    Public Sub New(ByVal window As IntPtr, ByVal id As Integer, ByVal modifiers As [MOD], ByVal key As Keys)
        Me.Window = window
        Me.Id = id
        Me.Modifiers = modifiers
        Me.Key = key
    End Sub

    ''' <summary>
    ''' Registers or unregisters the key; it stays off when another program holds it.
    ''' </summary>
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            If value = _active Then Exit Property
            If value Then
                _active = WinAPI.RegisterHotKey(Window, Id, Modifiers, Key)
            Else
                WinAPI.UnregisterHotKey(Window, Id)
                _active = False
            End If
        End Set
    End Property
End Class
