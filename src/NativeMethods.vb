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

    <DllImport("shell32.dll", CharSet:=CharSet.Auto)>
    Friend Shared Function ExtractIcon(hInst As IntPtr, lpszExeFileName As String, nIconIndex As Integer) As IntPtr
    End Function
    <DllImport("shell32.dll", CharSet:=CharSet.Auto)>
    Friend Shared Function ExtractIconEx(lpszFile As String, nIconIndex As Integer, ByRef phiconLarge As IntPtr, ByRef phiconSmall As IntPtr, nIcons As UInteger) As UInteger
    End Function
    <DllImport("shell32.dll", CharSet:=CharSet.Auto)>
    Friend Shared Function ExtractAssociatedIcon(hInst As IntPtr, lpIconPath As String, ByRef lpiIcon As UShort) As IntPtr
    End Function
    <DllImport("user32.dll")>
    Friend Shared Function DestroyIcon(hIcon As IntPtr) As Boolean
    End Function
    <DllImport("user32.dll")>
    Friend Shared Function MonitorFromWindow(hwnd As IntPtr, dwFlags As UInteger) As IntPtr
    End Function
    <DllImport("shcore.dll")>
    Friend Shared Function GetDpiForMonitor(hmonitor As IntPtr, dpiType As Integer, ByRef dpiX As UInteger, ByRef dpiY As UInteger) As Integer
    End Function
    <DllImport("user32.dll")>
    Friend Shared Function RegisterHotKey(hWnd As IntPtr, id As Integer, fsModifiers As UInteger, vk As UInteger) As Boolean
    End Function
    <DllImport("user32.dll")>
    Friend Shared Function UnregisterHotKey(hWnd As IntPtr, id As Integer) As Boolean
    End Function
    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function FindWindow(lpClassName As String, lpWindowName As String) As IntPtr
    End Function
    <DllImport("user32.dll")>
    Private Shared Function GetWindowThreadProcessId(hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    End Function
    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function PostMessage(hWnd As IntPtr, Msg As Integer, wParam As IntPtr, lParam As IntPtr) As Boolean
    End Function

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
