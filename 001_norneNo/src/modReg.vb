Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic

Module modReg

    ''' <summary>
    ''' These are the predefined root key handles of the Windows registry, and the high bit makes
    ''' them negative as Integer.
    ''' </summary>
    Public Enum HKEY_KeyWords
        HKEY_CLASSES_ROOT = &H80000000
        HKEY_CURRENT_USER = &H80000001
        HKEY_LOCAL_MACHINE = &H80000002
        HKEY_USERS = &H80000003
        HKEY_PERFORMANCE_DATA = &H80000004
        HKEY_CURRENT_CONFIG = &H80000005
        HKEY_DYN_DATA = &H80000006
    End Enum

    ''' <summary>
    ''' Returns Default_Renamed unless the value exists and is a string type. The first query passes
    ''' no buffer, to learn the type and byte size, and the second reads into a buffer of that size.
    ''' </summary>
    Public Function GetSettingString(ByRef Hkey As HKEY_KeyWords, ByRef strPath As String, ByRef strValue As String, Optional ByRef Default_Renamed As String = "") As String

        ' Summary: Returns the actual location (specified by the
        '          strValue) of StrPath. If Strvalue is "" the Default value is returned
        ' In    : String: strPath - Path of Key
        '       : String: strValue - Variable under Path
        ' Out   : String Details of Variable specified under Selected Path
        ' -----------------------------------
        Dim lResult As Integer
        Dim lKeyID As Integer
        Dim sBuffer As String
        Dim lBufferSize As Integer
        Dim lDataType As Integer
        Dim iStrPtr As Short

        If Not IsNothing(Default_Renamed) Then
            GetSettingString = Default_Renamed
        Else
            GetSettingString = ""
        End If

        lResult = RegOpenKey(Hkey, strPath, lKeyID)

        lResult = RegQueryValueEx(lKeyID, strValue, 0, lDataType, 0, lBufferSize)

        If lResult = ERROR_SUCCESS Then
            If lDataType = REG_SZ Or lDataType = REG_EXPAND_SZ Or lDataType = REG_MULTI_SZ Then
                sBuffer = Space(lBufferSize)
                lResult = RegQueryValueEx(lKeyID, strValue, 0, 0, sBuffer, lBufferSize)
                ' The text ends at the first null, so REG_MULTI_SZ yields only its first string.
                iStrPtr = InStr(sBuffer, vbNullChar)
                If iStrPtr > 0 Then
                    GetSettingString = Left(sBuffer, iStrPtr - 1)
                Else
                    GetSettingString = sBuffer
                End If
            End If
        End If
        ' The key is closed on every path, including after a failed open or read.
        lResult = RegCloseKey(lKeyID)

    End Function


    ''' <summary>
    ''' Reads only REG_DWORD. The four-byte buffer size is set before the query, and a larger value
    ''' or any other type leaves the default in place.
    ''' </summary>
    Public Function GetSettingLong(ByVal Hkey As HKEY_KeyWords, ByVal strPath As String, ByVal strValue As String, Optional ByRef Default_Renamed As Integer = 0) As Integer

        ' Summary: Returns the actual location (specified by the
        '          strValue) of StrPath. If Strvalue is "" the Default value is returned
        ' In    : String: strPath - Path of Key
        '       : String: strValue - Variable under Path
        ' Out   : String Details of Variable specified under Selected Path
        ' -----------------------------------
        Dim lResult As Integer, lValueType As Integer
        Dim lBuffer As Integer, lKeyID As Integer
        Dim lDataBufferSize As Integer

        ' Retrieve the key's descriptor.
        ' -----------------------------------------------------
        If Not IsNothing(Default_Renamed) Then
            GetSettingLong = Default_Renamed
        Else
            GetSettingLong = 0
        End If

        lResult = RegOpenKey(Hkey, strPath, lKeyID)

        ' Determine the size and type of data to be read
        ' -----------------------------------------------------
        lDataBufferSize = 4
        lResult = RegQueryValueEx(lKeyID, strValue, 0, lValueType, lBuffer, lDataBufferSize)


        If lResult = ERROR_SUCCESS Then
            If lValueType = REG_DWORD Then
                GetSettingLong = lBuffer
            End If
        End If
        lResult = RegCloseKey(lKeyID)

    End Function

    ''' <summary>
    ''' Returns Default_Renamed only when it is a Byte array (VarType &amp;H2011, vbArray plus
    ''' vbByte), and any other default becomes 0. It queries once for size and type and again into a
    ''' buffer of that length.
    ''' </summary>
    Public Function GetSettingByte(ByVal Hkey As HKEY_KeyWords, ByVal strPath As String, ByVal strValueName As String, Optional ByRef Default_Renamed As Object = Nothing) As Object

        Dim lKeyID As Integer, lBufferSize As Integer
        Dim lDataType As Integer, lResult As Integer
        Dim sBuffer() As Byte


        If Not IsNothing(Default_Renamed) Then
            If (VB.VarType(Default_Renamed) = &H2011) Then
                ' It is a Byte Array: Return it.
                GetSettingByte = Default_Renamed
            Else
                ' - this branch is untested!
                GetSettingByte = 0
            End If
        Else
            ' Return Zero
            GetSettingByte = 0
        End If

        lResult = RegOpenKey(Hkey, strPath, lKeyID)
        lResult = RegQueryValueEx(lKeyID, strValueName, 0, lDataType, 0, lBufferSize)

        If lResult = ERROR_SUCCESS Then
            If lDataType = REG_BINARY And lBufferSize > 0 Then
                ReDim sBuffer(lBufferSize - 1)
                lResult = RegQueryValueEx(lKeyID, strValueName, 0, lDataType, sBuffer(0), lBufferSize)
                GetSettingByte = VB6.CopyArray(sBuffer)
            End If
        End If
        lResult = RegCloseKey(lKeyID)

    End Function

End Module
