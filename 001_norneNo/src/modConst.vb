' Holds Win32 constants for the program's API calls: mouse-button virtual keys, window messages,
' extended window styles, z-order and redraw flags, and registry value types; the drop-down's
' focus timer reads the mouse-button codes.
Option Strict Off
Option Explicit On

Module modConst
    ''' <summary>
    ''' The drop-down form's focus timer passes these to GetAsyncKeyState and hides the form when
    ''' the left button is down outside its bounds.
    ''' </summary>
    Public Const VK_LBUTTON As Integer = &H1
    Public Const VK_RBUTTON As Integer = &H2
    'https://msdn.microsoft.com/en-us/library/windows/desktop/ms646360(v=vs.85).aspx
    Public Const WM_MOUSELEAVE As Short = &H2A3
    Public Const WM_MOUSEWHEEL As Short = &H20A
    'GetWindowLong constants
    Public Const GWL_EXSTYLE As Short = (-20)
    'SetWindowLong constants
    Public Const WS_EX_TOOLWINDOW As Integer = 128

    'SetWindowPos constants
    Public Const HWND_TOPMOST As Short = -1
    Public Const HWND_NOTOPMOST As Short = -2
    Public Const SWP_NOMOVE As Integer = &H2
    Public Const SWP_NOSIZE As Integer = &H1
    ''' <summary>
    ''' Or-ing the two flags gives &amp;H3, so SetWindowPos keeps position and size and changes only
    ''' the z-order.
    ''' </summary>
    Public Const TOPMOST_FLAGS As Integer = SWP_NOMOVE Or SWP_NOSIZE

    'SetLayeredWindowAttributes constants
    Public Const ERROR_SUCCESS As Short = 0
    Public Const WS_EX_LAYERED As Integer = &H80000
    Public Const LWA_ALPHA As Integer = &H2


    'RedrawWindow constants
    Public Const RDW_ALLCHILDREN As Integer = &H80
    Public Const RDW_ERASE As Integer = &H4
    Public Const RDW_FRAME As Integer = &H400
    Public Const RDW_INVALIDATE As Integer = &H1

    Public Const CS_DROPSHADOW As Integer = &H20000
    Public Const GCL_STYLE As Short = (-26)

    'For VerQueryvalue
    Public Const WIN_WINDOWSROOT_TAG As String = ("%SystemRoot%" & Chr(92))
    Public Const WIN_ICO_ME As String = "%1"
    'Registry Related
    Public Const REG_SZ As Short = 1
    Public Const REG_BINARY As Short = 3
    Public Const REG_DWORD As Short = 4
    Public Const REG_EXPAND_SZ As Short = 2
    Public Const REG_MULTI_SZ As Short = 7

End Module
