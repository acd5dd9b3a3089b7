''' <summary>
''' The Win32 calls that the forms use, and the small converters for the settings file.
''' </summary>
Friend Class NativeMethods
    Private Const WM_CLOSE As Integer = &H10
    ' The window class of a Win32 popup menu.
    Private Const MenuWindowClass As String = "#32768"

    Friend Monitors As IntPtr()

    ''' <summary> A DPI awareness context is a handle. </summary>
    Friend Structure DpiContext
        Public Handle As IntPtr
    End Structure

    Friend Declare Auto Function ExtractIcon Lib "shell32.dll" (hInst As IntPtr, lpszExeFileName As String, nIconIndex As Integer) As IntPtr
    Friend Declare Auto Function ExtractIconEx Lib "shell32.dll" (lpszFile As String, nIconIndex As Integer, ByRef phiconLarge As IntPtr, ByRef phiconSmall As IntPtr, nIcons As UInteger) As UInteger
    Friend Declare Auto Function ExtractAssociatedIcon Lib "shell32.dll" (hInst As IntPtr, lpIconPath As String, ByRef lpiIcon As UShort) As IntPtr
    Friend Declare Function DestroyIcon Lib "user32.dll" (hIcon As IntPtr) As Boolean
    Friend Declare Function MonitorFromWindow Lib "user32.dll" (hwnd As IntPtr, dwFlags As UInteger) As IntPtr
    Friend Declare Function GetDpiForMonitor Lib "shcore.dll" (hmonitor As IntPtr, dpiType As Integer, ByRef dpiX As UInteger, ByRef dpiY As UInteger) As Integer
    Friend Declare Function RegisterHotKey Lib "user32.dll" (hWnd As IntPtr, id As Integer, fsModifiers As UInteger, vk As UInteger) As Boolean
    Friend Declare Function UnregisterHotKey Lib "user32.dll" (hWnd As IntPtr, id As Integer) As Boolean
    Private Declare Auto Function FindWindow Lib "user32.dll" (lpClassName As String, lpWindowName As String) As IntPtr
    Private Declare Function GetWindowThreadProcessId Lib "user32.dll" (hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    Private Declare Auto Function PostMessage Lib "user32.dll" (hWnd As IntPtr, Msg As Integer, wParam As IntPtr, lParam As IntPtr) As Boolean

    ''' <summary> Finds an open popup menu window and closes it. </summary>
    Friend Shared Sub CloseMenuWindow(ByRef hwnd As IntPtr)
        hwnd = FindWindow(MenuWindowClass, Nothing)
        If hwnd <> IntPtr.Zero Then PostMessage(hwnd, WM_CLOSE, IntPtr.Zero, IntPtr.Zero)
    End Sub

    ''' <summary> Finds an open popup menu window and the id of the process that owns it. </summary>
    Friend Shared Sub GetMenuProcessId(ByRef hwnd As IntPtr, ByRef pid As Integer)
        hwnd = FindWindow(MenuWindowClass, Nothing)
        GetWindowThreadProcessId(hwnd, pid)
    End Sub

    Friend Function BoolToString(value As Boolean) As String
        Return value.ToString()
    End Function

    ''' <summary> Any text but BoolToString(True) reads as False. </summary>
    Friend Function StringToBool(text As String) As Boolean
        Return text = Boolean.TrueString
    End Function
End Class
