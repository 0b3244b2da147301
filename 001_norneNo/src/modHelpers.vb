Option Strict Off
Option Explicit On
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic


Module modHelpers

    ''' <summary>
    ''' These are private constants, independent of those in other modules.
    ''' </summary>
    Private Const GWL_STYLE As Short = -16
    Private Const ES_NUMBER As Integer = &H2000
    ''' <summary>
    ''' This is public here, while the WM_USER in modToolTip is private to that module.
    ''' </summary>
    Public Const WM_USER As Integer = &H400

    ' These helper functions not only verify that
    ' the type structure is properly passed to a
    ' message so that it can be translated into
    ' structure or an unmanaged C++ pointer. That
    ' is important but not as important as is
    ' verification that all of the properties of
    ' the structures are properly associated with
    ' the actual values associated with the message.
    ' For this reason values that are accessed via
    ' the structure properties are wrapped by copying
    ' memory operations. No shortcuts
    ' (like direct assingment) are available
    ' using the message and if they were its
    ' association with an unmanaged pointer
    ' would likely get you into much hot water.

    ' In InitTooltip error or not we're going
    ' to destroy the window, though it probably
    ' would make more sense to me to only
    ' destroy the window if the process
    ' were successful.
    Public Declare Function DestroyWindow Lib "user32" (ByVal hwnd As Integer) As Integer

    Public Declare Sub MoveMemory Lib "KERNEL32" Alias "RtlMoveMemory" (ByRef pDest As Short, ByRef pSource As Integer, ByVal dwLength As Integer)
    Private Declare Function GetCursorPos Lib "user32" (ByRef lpPoint As POINTAPI) As Integer

    Public Declare Sub InitCommonControls Lib "comctl32.dll" ()
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Object) As Integer
    Public Declare Function CreateWindowEx Lib "user32" Alias "CreateWindowExA" (ByVal dwExStyle As Integer, ByVal lpClassName As String, ByVal lpWindowName As String, ByVal dwStyle As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hwndParent As Integer, ByVal hMenu As Integer, ByVal hInstance As Integer, ByRef lpParam As Object) As Integer

#Region "Types"

    Public Enum lorsadexViewType
        ViewCombo
        ViewDate
    End Enum
    ''' <summary>
    ''' This is separate from modToolTip.NMHDR, and the two are not interchangeable.
    ''' </summary>
    Public Structure NMHDR
        Dim hwndFrom As Integer
        Dim idFrom As Integer
        Dim code As Integer
    End Structure

#End Region

#Region "Helper Functions"

    Public Function LOWORDTP(ByRef dwValue As Integer) As Short
        MoveMemory(LOWORDTP, dwValue, 2)
    End Function

    ''' <summary>
    ''' On a tie it returns param2.
    ''' </summary>
    Public Function Max(ByRef param1 As Integer, ByRef param2 As Integer) As Integer
        If param1 > param2 Then
            Max = param1
        Else
            Max = param2
        End If
    End Function

    ''' <summary>
    ''' Cuts the string at the first null, and a string without one comes back unchanged.
    ''' </summary>
    Public Function GetStrFromBufferA(ByRef szA As String) As String

        If InStr(szA, vbNullChar) Then
            GetStrFromBufferA = Left(szA, InStr(szA, vbNullChar) - 1)
        Else
            GetStrFromBufferA = szA
        End If
    End Function

    Public Sub Order_ListView(ByRef lstResult As Windows.Forms.ListView, ByRef ColumnHeader As Windows.Forms.ColumnHeader)
    End Sub

    ''' <summary>
    ''' ES_NUMBER restricts the edit control to digit entry. Reading Handle creates the control's
    ''' window if it does not exist yet, and Refresh repaints the box after the style change.
    ''' </summary>
    Public Sub SetNumber(ByRef NumberText As Windows.Forms.TextBox, ByRef Flag As Boolean)
        Dim Style As Integer
        Style = GetWindowLong(NumberText.Handle.ToInt32, GWL_STYLE)
        If Flag Then
            Style = Style Or ES_NUMBER
        Else
            Style = Style And Not ES_NUMBER
        End If
        Style = SetWindowLong(NumberText.Handle.ToInt32, GWL_STYLE, Style)
        NumberText.Refresh()
    End Sub

#End Region

End Module
