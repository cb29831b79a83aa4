Imports System.Runtime.InteropServices

''' <summary>
''' The user32 calls the program makes for hotkeys and window captures.
''' </summary>
Public Class WinAPI
    ''' <summary>
    ''' GA_ROOT and GA_ROOTOWNER are gaFlags values for GetAncestor. GA_ROOT climbs the parent chain
    ''' to the top-level window, and GA_ROOTOWNER also follows owner windows.
    ''' </summary>
    Public Const GA_ROOT As Integer = 2
    Public Const GA_ROOTOWNER As Integer = 3
    ''' <summary>
    ''' Passed as dwFlags to keybd_event to send a key release instead of a press.
    ''' </summary>
    Public Const KEYEVENTF_KEYUP As Integer = 2

    ''' <summary>
    ''' Sequential layout keeps the four Integers in declared order, so GetWindowRect and
    ''' GetClientRect can fill the structure ByRef.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure RECT
        Public Left, Top, Right, Bottom As Integer
    End Structure

    ''' <summary>
    ''' WindowFromPoint takes this structure by value, so X and Y must stay in this order.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure POINT
        Public X, Y As Integer
    End Structure

    ''' <summary>
    ''' A negative result means the high bit is set, which tells that the key is down at the moment
    ''' of the call.
    ''' </summary>
    Public Declare Function GetAsyncKeyState Lib "user32.dll" (ByVal vKey As Integer) As Short
    Public Declare Function RegisterHotKey Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal id As Integer, ByVal fsModifiers As Integer, ByVal vk As Integer) As Boolean
    Public Declare Function UnregisterHotKey Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal id As Integer) As Boolean
    Public Declare Function WindowFromPoint Lib "user32.dll" (ByVal pt As POINT) As IntPtr
    Public Declare Function GetAncestor Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal gaFlags As Integer) As IntPtr
    Public Declare Function GetForegroundWindow Lib "user32.dll" () As IntPtr
    Public Declare Function GetWindowRect Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
    Public Declare Function GetClientRect Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
    Public Declare Function ClientToScreen Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef lpPoint As POINT) As Boolean
    ''' <summary>
    ''' The window draws itself into the device context hdcBlt, and nFlags selects what is drawn.
    ''' </summary>
    Public Declare Function PrintWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hdcBlt As IntPtr, ByVal nFlags As Integer) As Boolean
    Public Declare Sub keybd_event Lib "user32.dll" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As IntPtr)
End Class
