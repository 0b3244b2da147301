' Shared enums and interop structures for the program's controls and drawing. modMisc uses
' RGB_Renamed, TRIVERTEX and GRADIENT_RECT for its colour and gradient routines, and passes
' StartWindowState to ShellExecute as the show command.
Option Strict Off
Option Explicit On
Imports Microsoft

Module modTypeEnum

#Region "Types"

    ' Enums
    Public Enum ButtonState
        bNormal = 0
        bHovered = 1
        bPressed = 2
        bDisabled = 3
        bUnselected = 4
    End Enum

    Public Enum TabSelected
        tbNormal = 0
        tbTabed = 1
    End Enum

    Public Enum SlideState
        Slide_Normal = 0
        Slide_TabSelected = 1
        Slide_Hover = 2
        Slide_Clicked = 3
        Slide_Disabled = 4
        Slide_Unselected = 5
    End Enum

    Public Enum DRAWSTATE_OPTION
        DST_COMPLEX = 0
        DST_TEXT = 1
        DST_PREFIXTEXT = 2
        DST_ICON = 3
        DST_BITMAP = 4

        ''' <summary>
        ''' The DSS values are state flags meant to be combined with Or with one DST content type.
        ''' That is why DSS_NORMAL and DST_COMPLEX can share the value 0.
        ''' </summary>
        DSS_NORMAL = 0
        DSS_UNION = &H10                'Prepare graphic so it can be dithered or alpha-blended.
        DSS_DISABLED = &H20
        DSS_MONO = &H80
        DSS_RIGHT = &H8000
    End Enum

    ' Structure
    Structure ColorSet
        Dim csFrontColor As Integer
        Dim csBackColor As Integer
        ''' <summary>
        ''' VBFixedArray(10) gives bounds 0 to 10, which is eleven elements. A structure's array
        ''' starts as Nothing, so Initialize must run before csColor1 is indexed.
        ''' </summary>
        <VBFixedArray(10)> Public csColor1() As Integer
        Public Sub Initialize()
            ReDim csColor1(10)
        End Sub
    End Structure

    Public Structure TRIVERTEX
        Dim X As Integer
        Dim Y As Integer
        ''' <summary>
        ''' The channels are 16-bit with the byte value in the high half, which is why GetRGBColors
        ''' appends "00" to each hex pair.
        ''' </summary>
        Dim Red As Short
        Dim Green As Short
        Dim Blue As Short
        Dim Alpha As Short
    End Structure

    Public Structure GRADIENT_RECT
        Dim UpperLeft As Integer
        Dim LowerRight As Integer
    End Structure

    Public Structure POINTAPI
        Dim X As Integer
        Dim Y As Integer
    End Structure


    Public Enum eControlIDs
        id_Button = 0
        id_ColorPicker = 1
        id_DropDown = 2
        id_Harmonizer = 4
        id_Label = 5
        id_Listbox = 6
        id_Monthview = 7
        id_Progressbar = 8
        id_PUMenu = 9
        id_Scrollbar = 10
        id_Slider = 11
        id_Tab = 12
        id_Textbox = 13
        id_Toolbar = 14
        id_XButton = 15
    End Enum

#End Region

    Public Enum eViewType
        ComboView
        DateView
    End Enum

    Public Structure RGB_Renamed
        Dim R As Short
        Dim G As Short
        Dim B As Short
    End Structure

    Public Enum StartWindowState
        START_HIDDEN = 0
        START_NORMAL = 1
        START_MINIMIZED = 2
        START_MAXIMIZED = 3
    End Enum

End Module
