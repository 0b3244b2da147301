' Checks login credentials against SQL Server so the check can run on a worker thread. The
' constructor stores server, database, user and password, and ThreadProc uses them to connect and
' look up the user's numeric id. The outcome is left in Conectat and IdUser. Thread_Finalizat is
' raised once at the end, whether the check succeeded or failed, so handlers should read those
' properties then. RaiseEvent calls handlers on the thread running ThreadProc.
Option Strict Off
Option Explicit On 

Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System


Public Class clsLoginThread

    Private mServer As String
    Private mBazadeDate As String
    Private mUtilizator As String
    Private mParola As String

    Private mConectat As Boolean
    Private bRenunta As Boolean
    Private mIdUser As Long

    Public Event Thread_Finalizat()

    Public ReadOnly Property Server() As String
        Get
            Server = mServer
        End Get
    End Property
    Public ReadOnly Property BazadeDate() As String
        Get
            BazadeDate = mBazadeDate
        End Get
    End Property
    Public ReadOnly Property Utilizator() As String
        Get
            Utilizator = mUtilizator
        End Get
    End Property
    Public ReadOnly Property Parola() As String
        Get
            Parola = mParola
        End Get
    End Property
    Public ReadOnly Property Conectat() As Boolean
        Get
            Conectat = mConectat
        End Get
    End Property
    ''' <summary>
    ''' Setting Renunta to True stops ThreadProc before its next connection attempt; it does not
    ''' interrupt an attempt already in progress.
    ''' </summary>
    Public Property Renunta() As Boolean
        Get
            Renunta = bRenunta
        End Get
        Set(ByVal value As Boolean)
            bRenunta = value
        End Set
    End Property
    Public ReadOnly Property IdUser() As Long
        Get
            IdUser = mIdUser
        End Get
    End Property
    Public Sub New(ByVal Server As String, ByVal BazadeDate As String, ByVal Utilizator As String, ByVal Parola As String)

        mServer = Server
        mBazadeDate = BazadeDate
        mUtilizator = Utilizator
        mParola = Parola

    End Sub
    Public Sub ThreadProc()

        Dim sqlConnect As SqlConnection = Nothing


        Dim sqlComm As SqlCommand
        Dim myDR As SqlDataReader
        Try
            ' Resetting to -1 first keeps an id from an earlier run from showing through if no row
            ' is found.
            mIdUser = -1
            ' A connection that opens but finds no matching user leaves Conectat False, so the
            ' loop reconnects and retries until Renunta is set or an exception occurs.
            While Not (bRenunta Or mConectat)
                Dim csb As New SqlConnectionStringBuilder()
                csb.UserID = mUtilizator
                csb.Password = mParola
                csb.DataSource = mServer
                csb.ApplicationName = ""
                csb.WorkstationID = ""
                csb.InitialCatalog = mBazadeDate
                sqlConnect = New SqlConnection(csb.ConnectionString)
                sqlConnect.Open()


                ' adm_User is checked first, and admUser is queried only when adm_User does not
                ' exist. UsId is aliased as IdUser, so either branch yields one column at index 0.
                ' If neither table exists, there is no result set and Read returns nothing.
                sqlComm = New SqlCommand(" IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'adm_User') )  " _
                 & "begin   " _
                 & vbTab & "Select IdUser from adm_User (nolock) where NumeUtilizator = @Utilizator  " _
                 & "end  " _
                 & " else  " _
                 & "if EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'admUser') )  " _
                 & "begin   " _
                 & vbTab & "Select UsId as IdUser from admUser (nolock) where usCod = @Utilizator  " _
                 & "end  ")
                ' The user name is bound as @Utilizator, which both branches of the batch use.
                sqlComm.Parameters.AddWithValue("@Utilizator", mUtilizator)
                sqlComm.Connection = sqlConnect
                myDR = sqlComm.ExecuteReader
                If Not myDR Is Nothing Then
                    While myDR.Read
                        ' If several rows match, the last one read wins. Option Strict Off lets
                        ' the column value convert to Long implicitly.
                        mIdUser = myDR.Item(0)
                    End While
                Else
                    MsgBox("Nu exista utilizator definit in baza de date !", MsgBoxStyle.Critical, "net.ERP.Login")
                End If
                sqlComm.Connection = Nothing
                sqlComm.Dispose()
                sqlComm = Nothing

                myDR.Close()
                myDR = Nothing

                sqlConnect.Close()
                sqlConnect.Dispose()
                sqlConnect = Nothing

                ' An id of 0 or below counts as not connected.
                mConectat = (mIdUser > 0)
            End While
        Catch ex As Exception
            ' Any exception ends the loop with Conectat False. The message box is shown from the
            ' worker thread before the event is raised.
            mConectat = False
            ' Closing the connection also closes a reader left open by the failure.
            If Not sqlConnect Is Nothing Then sqlConnect.Close()
            MsgBox(ex.Message, MsgBoxStyle.Critical, "net.ERP.Login")
        Finally
            RaiseEvent Thread_Finalizat()
        End Try
    End Sub

End Class
