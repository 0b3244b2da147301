''' <summary>
''' Declares the Win32 functions that the rest of the program calls for drawing, window control, key
''' and cursor state, shell launching and registry reads. Every handle and device context is passed
''' as a 32-bit integer. The entries aliased to names ending in "A" bind the ANSI variants, so their
''' String arguments marshal as ANSI.
''' </summary>
Module modDeclares


    ''' <summary>
    ''' dwNumVertex and dwNumMesh tell the function how many vertex and mesh entries to read, and
    ''' dwMode picks rectangle or triangle filling.
    ''' </summary>
    Public Declare Function GradientFill Lib "msimg32" (ByVal hdc As Int32, ByRef pVertex As modTypeEnum.TRIVERTEX, ByVal dwNumVertex As Int32, ByRef pMesh As Object, ByVal dwNumMesh As Int32, ByVal dwMode As Int32) As Int16
    Public Declare Function GetSysColor Lib "user32" (ByVal nIndex As Int32) As Int32
    Public Declare Function GetCursorPos Lib "user32" (ByRef lpPoint As modTypeEnum.POINTAPI) As Int32
    Public Declare Function DrawState Lib "user32" Alias "DrawStateA" (ByVal hdc As Int32, ByVal hBrush As Int32, ByVal lpDrawStateProc As Int32, ByVal lParam As Int32, ByVal wParam As Int32, ByVal n1 As Int32, ByVal n2 As Int32, ByVal n3 As Int32, ByVal n4 As Int32, ByVal un As modTypeEnum.DRAWSTATE_OPTION) As Int32

    Public Declare Function GetWindowRect Lib "user32" (ByVal hwnd As Int32, ByRef lpRect As clsToolTip.RECT) As Int32
    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Int32, ByVal hWndInsertAfter As Int32, ByVal X As Int32, ByVal Y As Int32, ByVal cX As Int32, ByVal cY As Int32, ByVal wFlags As Int32) As Int32
    Public Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Int32, ByVal nIndex As Int32) As Int32
    ''' <summary>
    ''' Returns the previous value, which a caller can keep to undo the change later.
    ''' </summary>
    Public Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As Int32, ByVal nIndex As Int32, ByVal dwNewLong As Int32) As Int32
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As Int32, ByVal hWndNewParent As Int32) As Int32
    ''' <summary>
    ''' A negative result, meaning the high bit is set, shows the key is down at the moment of the
    ''' call.
    ''' </summary>
    Public Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Int32) As Int16

    Public Declare Function GetClassLong Lib "user32" Alias "GetClassLongA" (ByVal hwnd As Int32, ByVal nIndex As Int32) As Int32
    ''' <summary>
    ''' Changes a class value, so it affects every window of that class and not just hwnd.
    ''' </summary>
    Public Declare Function SetClassLong Lib "user32" Alias "SetClassLongA" (ByVal hwnd As Int32, ByVal nIndex As Int32, ByVal dwNewLong As Int32) As Int32

    Public Declare Function RedrawWindow Lib "user32" (ByVal hwnd As Int32, ByRef lprcUpdate As clsToolTip.RECT, ByVal hrgnUpdate As Int32, ByVal fuRedraw As Int32) As Int32

    ''' <summary>
    ''' Works only after the window has the layered extended style, for example set through
    ''' SetWindowLong. bAlpha runs from 0 (invisible) to 255 (opaque).
    ''' </summary>
    Public Declare Function SetLayeredWindowAttributes Lib "user32" (ByVal hwnd As Int32, ByVal crKey As Int32, ByVal bAlpha As Byte, ByVal dwFlags As Int32) As Int32

    ''' <summary>
    ''' A return value above 32 means success, and 32 or less is an error code.
    ''' </summary>
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" ( _
           ByVal hwnd As Int32, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, _
           ByVal nShowCmd As Int32) As Int32

    ''' <summary>
    ''' lpbuffer must already hold nSize characters. The return is the length written, or the size
    ''' needed when the buffer is too short.
    ''' </summary>
    Public Declare Function GetSystemDirectory Lib "KERNEL32" Alias "GetSystemDirectoryA" (ByVal lpbuffer As String, ByVal nSize As Int32) As Int32
    Public Declare Function ExtractIconEx Lib "shell32.dll" Alias "ExtractIconExA" (ByVal lpszFile As String, ByVal nIconIndex As Int32, ByRef phiconLarge As Int32, ByRef phiconSmall As Int32, ByVal nIcons As Int32) As Int32
    Public Declare Function DrawIconEx Lib "user32" (ByVal hdc As Int32, ByVal xLeft As Int32, ByVal yTop As Int32, ByVal hIcon As Int32, ByVal cxWidth As Int32, ByVal cyWidth As Int32, ByVal istepIfAniCur As Int32, ByVal hbrFlickerFreeDraw As Int32, ByVal diFlags As Int32) As Int32

    ''' <summary>
    ''' Each key opened here should be released with RegCloseKey.
    ''' </summary>
    Public Declare Function RegOpenKey Lib "advapi32.dll" Alias "RegOpenKeyA" (ByVal Hkey As Int32, ByVal lpSubKey As String, ByRef phkResult As Int32) As Int32
    Public Declare Function RegCloseKey Lib "advapi32.dll" (ByVal Hkey As Int32) As Int32
    ''' <summary>
    ''' Returns zero on success. lpcbData carries the buffer size in and the data size out.
    ''' </summary>
    Public Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal Hkey As Int32, ByVal lpValueName As String, ByVal lpReserved As Int32, ByRef lpType As Int32, ByRef lpData As Object, ByRef lpcbData As Int32) As Int32

    Public Declare Function GetWindowsDirectory Lib "KERNEL32" Alias "GetWindowsDirectoryA" (ByVal lpbuffer As String, ByVal nSize As Int32) As Int32
    ''' <summary>
    ''' The brush is a GDI object that must be freed with DeleteObject once it is no longer
    ''' selected.
    ''' </summary>
    Public Declare Function CreateSolidBrush Lib "gdi32" (ByVal crColor As Int32) As Int32
    Public Declare Function FillRect Lib "user32" (ByVal hdc As Int32, ByRef lpRect As clsToolTip.RECT, ByVal hBrush As Int32) As Int32
    Public Declare Function FrameRect Lib "user32" (ByVal hdc As Int32, ByRef lpRect As clsToolTip.RECT, ByVal hBrush As Int32) As Int32
    ''' <summary>
    ''' Draws with XOR, so drawing the same rectangle twice erases it.
    ''' </summary>
    Public Declare Function DrawFocusRect Lib "user32" (ByVal hdc As Int32, ByRef lpRect As clsToolTip.RECT) As Int32
    Public Declare Function DeleteObject Lib "gdi32" (ByVal hObject As Int32) As Int32
    ''' <summary>
    ''' Returns the previously selected object, which should be selected back before the new one is
    ''' deleted.
    ''' </summary>
    Public Declare Function SelectObject Lib "gdi32" (ByVal hdc As Int32, ByVal hObject As Int32) As Int32

End Module
