' Defines the value-type enums that the control classes switch on, plus small helpers. The helpers
' run a SQL batch through glExecuteSqlTransaction and read this machine's MAC address and IPv4
' address. Both address lookups show a message box on failure and return an empty string.
Option Strict Off
Option Explicit On 
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Net

Public Class clsUtil

#Region "Enuminare"
    Enum PropertyType
        Numeric = 1
        mBoolean = 2
        Text = 3
        Data = 4
        Check = 5
    End Enum
    ''' <summary>
    ''' clsControls.Salvare writes one insert for each of Numeric, Combo, Text, Check and Data. It
    ''' has no branch for Lista, so such a control adds nothing to the batch.
    ''' </summary>
    Enum TipValoare
        Numeric = 1
        Combo = 2
        Text = 3
        Data = 4
        Check = 5
        Lista = 6
    End Enum
#End Region

    Public Function ExecuteSqlTransaction(ByVal strConectare As String, ByVal strEXEC As String) As Long
        ExecuteSqlTransaction = glExecuteSqlTransaction(strConectare, strEXEC)
    End Function
    Function GET_MAC_ADRESS() As String
        Dim mac_adress As String = ""
        Try
            Dim thisNetwork As NetworkInterface = Nothing
            Dim allNetworks As NetworkInterface() = NetworkInterface.GetAllNetworkInterfaces()
            Dim MAC As String = ""
            For Each thisNetwork In allNetworks

                MAC = thisNetwork.GetPhysicalAddress().ToString

                ' The first interface that is Up and has a non-empty physical address is used. Its
                ' address is returned as hex digits without separators, and "" is returned if none
                ' matches.
                If MAC <> "" And thisNetwork.OperationalStatus = OperationalStatus.Up Then
                    mac_adress = MAC
                    Exit For

                End If
            Next
            thisNetwork = Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return mac_adress
    End Function
    Function GET_IP_ADRESS() As String
        Dim iPAddress As String = ""
        Try

            Dim Host As IPHostEntry
            Dim hostname As String
            hostname = Dns.GetHostName
            Host = Dns.GetHostEntry(hostname)

            Dim ip As IPAddress
            For Each ip In Host.AddressList
                ' The loop never exits early, so the last IPv4 address in the host's list wins.
                ' IPv6 addresses are skipped.
                If ip.AddressFamily = AddressFamily.InterNetwork Then
                    iPAddress = ip.ToString
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return iPAddress
    End Function

End Class
