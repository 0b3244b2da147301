''' <summary>
''' Declares a four-field Int32 RECT structure, two private Int32 fields and enumerations for
''' tooltip delay and margin kinds, with no methods here. ttDelayInitial and ttDelayMask both equal
''' 3, so they compare equal.
''' </summary>
<System.Runtime.InteropServices.ProgIdAttribute("clsToolTip_NET.clsToolTip")> _
Public Class clsToolTip
    ' Api objects and Type
    Public Structure RECT
        Dim Left_Renamed As Int32
        Dim Top As Int32
        Dim Right_Renamed As Int32
        Dim Bottom As Int32
    End Structure

    ' Variable
    Private m_hwndTT As Int32
    Private m_cMaxTip As Int32

    ' Public Enumeration
    Public Enum ttDelayTimeConstants
        ttDelayDefault = 0
        ttDelayInitial = 3
        ttDelayShow = 2
        ttDelayReshow = 1
        ttDelayMask = 3
    End Enum
    Public Enum ttMarginConstants
        ttMarginLeft
        ttMarginTop
        ttMarginRight
        ttMarginBottom
    End Enum
End Class
