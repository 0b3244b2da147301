Option Strict Off
Option Explicit On
Imports Microsoft

Module modToolTip

    ' System Window style to define a tooltip window
    Public Const TOOLTIPS_CLASS As String = "tooltips_class32"
    Private Const WM_USER As Integer = &H400
    ''' <summary>
    ''' Field order matches the Win32 RECT, and Right and Bottom lie just outside the area.
    ''' </summary>
    Public Structure RECT
        Dim Left_Renamed As Integer
        Dim Top As Integer
        Dim Right_Renamed As Integer
        Dim Bottom As Integer
    End Structure

    ' Window Style Contstants as defined in the MS
    ' SDK header file deep inside Microsoft Visual Studio
    ' and as sited in the MSDN (Microsoft Development Network)
    ' power user guide.  Tooltip specific window style
    Public Const TTS_ALWAYSTIP As Integer = &H1
    Public Const TTS_NOPREFIX As Integer = &H2

    ''' <summary>
    ''' This is sent to the tooltip control, so field order must match the Win32 TOOLINFO, and
    ''' cbSize must hold the structure size before sending.
    ''' </summary>
    Public Structure TOOLINFO
        Dim cbSize As Integer
        Dim uFlags As TT_Flags
        Dim hwnd As Integer
        Dim uId As Integer
        Dim RECT_Renamed As RECT
        Dim hinst As Integer
        Dim lpszText As String
        Dim lParam As Integer
    End Structure


    Public Structure TTHITTESTINFO
        Dim hwnd As Integer
        Dim pt As POINTAPI
        Dim ti As modToolTip.TOOLINFO
    End Structure

    ''' <summary>
    ''' The 80-character szText array is stored inline, and SizeConst must stay 80 for the layout to
    ''' match NMTTDISPINFO.
    ''' </summary>
    Public Structure NMTTDISPINFO
        Dim hdr As modToolTip.NMHDR
        Dim lpszText As Integer
        <VBFixedString(80), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=80)> Public szText() As Char
        Dim hinst As Integer
        Dim uFlags As Integer
        Dim lParam As Integer
    End Structure

    ''' <summary>
    ''' This is a separate type from modHelpers.NMHDR with the same layout, and the two are not
    ''' interchangeable.
    ''' </summary>
    Public Structure NMHDR
        Dim hwndFrom As Integer
        Dim idFrom As Integer
        Dim code As Integer
    End Structure

    ''' <summary>
    ''' Each message is WM_USER plus its offset. The text-bearing messages here use the ANSI
    ''' numbers, matching SendMessageA.
    ''' </summary>
    Public Enum TT_Msgs
        ' TT_Msgs
        'Message Constants as Listed in the header file "Commctrl.h"
        TTM_ACTIVATE = (WM_USER + 1)
        TTM_SETDELAYTIME = (WM_USER + 3)
        TTM_RELAYEVENT = (WM_USER + 7)
        TTM_GETTOOLCOUNT = (WM_USER + 13)
        TTM_WINDOWFROMPOINT = (WM_USER + 16)
        TTM_ADDTOOL = (WM_USER + 4)
        TTM_DELTOOL = (WM_USER + 5)
        TTM_NEWTOOLRECT = (WM_USER + 6)
        TTM_GETTOOLINFO = (WM_USER + 8)
        TTM_SETTOOLINFO = (WM_USER + 9)
        TTM_HITTEST = (WM_USER + 10)
        TTM_GETTEXT = (WM_USER + 11)
        TTM_UPDATETIPTEXT = (WM_USER + 12)
        TTM_ENUMTOOLS = (WM_USER + 14)
        TTM_GETCURRENTTOOL = (WM_USER + 15)
        TTM_TRACKACTIVATE = (WM_USER + 17)
        'wParam = TRUE/FALSE start end  lParam = LPTOOLINFO
        TTM_TRACKPOSITION = (WM_USER + 18)
        '    // lParam = dwPos
        TTM_SETTIPBKCOLOR = (WM_USER + 19)
        TTM_SETTIPTEXTCOLOR = (WM_USER + 20)
        TTM_GETDELAYTIME = (WM_USER + 21)
        TTM_GETTIPBKCOLOR = (WM_USER + 22)
        TTM_GETTIPTEXTCOLOR = (WM_USER + 23)
        TTM_SETMAXTIPWIDTH = (WM_USER + 24)
        TTM_GETMAXTIPWIDTH = (WM_USER + 25)
        TTM_SETMARGIN = (WM_USER + 26)
        TTM_GETMARGIN = (WM_USER + 27)
        TTM_POP = (WM_USER + 28)
        TTM_UPDATE = (WM_USER + 29)
        ' tell tooltip to redraw
    End Enum

    ''' <summary>
    ''' TTDT_AUTOMATIC sets all three delays from one value.
    ''' </summary>
    Public Enum TT_DelayTime
        TTDT_AUTOMATIC = 0
        TTDT_RESHOW = 1
        TTDT_AUTOPOP = 2
        TTDT_INITIAL = 3
    End Enum

    ' All Flags as defined in the MSDN (Microsoft Developer Network)
    ' power user guide.
    Public Enum TT_Flags
        ''' <summary>
        ''' Flags are combined with Or in TOOLINFO.uFlags. TTF_DI_SETITEM is returned in
        ''' NMTTDISPINFO so the tooltip keeps the supplied text.
        ''' </summary>
        TTF_IDISHWND = &H1
        ' Uses the uId field of the TOOLINFO structure as the handle
        ' to the tool. Otherwise, uId applies to the tool's client-rectangle.
        TTF_CENTERTIP = &H2
        ' Centers the tooltip window below the tool.
        TTF_RTLREADING = &H4
        ' Shows the tooltip with a layout that is
        ' the mirror image of the normal layout if
        ' the parent window has WS_EX_LAYOUTRTL style
        TTF_SUBCLASS = &H10
        ' Subclasses the tool's window to causes the tooltip
        ' to process tooltip messages.
        TTF_TRACK = &H20
        ' TrackPosition() messages must be called to reposition
        ' the tooltip. Use in conjunction with TTF_ABSOLUTE
        TTF_ABSOLUTE = &H80
        ' Positions the tooltip window to the tooltip's estimated text
        ' display rectangle so that the text will be
        ' drawn at the position specified by TrackPopup
        TTF_TRANSPARENT = &H100
        TTF_DI_SETITEM = &H8000
    End Enum

    ''' <summary>
    ''' Notification codes count downward from TTN_FIRST, so TTN_LAST is the smaller number.
    ''' TTN_NEEDTEXT here is the ANSI code.
    ''' </summary>
    Public Enum TT_Notifications
        TTN_FIRST = (-520)
        TTN_LAST = (-549)
        TTN_NEEDTEXT = (TTN_FIRST - 0)
        TTN_SHOW = (TTN_FIRST - 1)
        TTN_POP = (TTN_FIRST - 2)
    End Enum

End Module
