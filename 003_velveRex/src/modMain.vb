' Shared helpers for a Windows Forms program that talks to SQL Server: a number formatter, a
' search for a control by name, and three ways of running SQL. ExecuteSQLScript works inside a
' connection and transaction the caller already owns. glExecuteSqlTransaction opens and closes its
' own connection and transaction. FILL_DataReader hands back an open reader, and closing that
' reader also closes its connection. The module keeps no state between calls.
Imports System
Imports Microsoft.Win32
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms

Module modMain

    Public Function FormatN(ByVal Nr) As String
        Dim mS As String = Mid$(CStr(2.5), 2, 1)
        If Not IsNumeric(Nr) Then
            FormatN = CStr(Nr)
        Else
            FormatN = Replace(CStr(CDbl(Nr)), mS, ".")
        End If
    End Function

    Public Function GET_Control_from_Controls(ByVal ctrName As String, ByVal mControls As Object) As Object
        Dim ctr As Control
        Try
            ' The keyed lookup only searches the given collection, so when it gives Nothing the
            ' loop below searches depth-first through nested containers and returns the first
            ' match.
            GET_Control_from_Controls = mControls(ctrName)
            If GET_Control_from_Controls Is Nothing Then
                For Each ctr In mControls
                    If ctr.Name = ctrName Then
                        GET_Control_from_Controls = ctr
                        Exit Function
                    Else
                        If Not (ctr.Controls Is Nothing) Then
                            If ctr.Controls.Count >= 1 Then
                                GET_Control_from_Controls = GET_Control_from_Controls(ctrName, ctr.Controls)
                                If Not (GET_Control_from_Controls Is Nothing) Then
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any error is shown to the user and reported as not found.
            GET_Control_from_Controls = Nothing
            MsgBox(ex.Message)
        End Try
    End Function

#Region "Execute SQL transaction"

    Public Function ExecuteSQLScript(ByRef conn As SqlClient.SqlConnection, ByRef xTransaction As SqlClient.SqlTransaction, ByVal txtSQL As String) As Boolean
        Dim com As New SqlClient.SqlCommand

        ' The result stays True unless some batch throws.
        ExecuteSQLScript = True
        With com
            Try
                .CommandType = CommandType.Text
                .Connection = conn
                .Transaction = xTransaction

                ' Every line that holds only an uppercase "GO" is a batch break. Each piece then
                ' runs as its own command.
                Dim stringSplitted As String() = System.Text.RegularExpressions.Regex.Split(txtSQL, "^\s*GO\s*$", System.Text.RegularExpressions.RegexOptions.Multiline)
                For i As Int32 = 0 To UBound(stringSplitted)
                    .CommandText = stringSplitted(i)
                    ' If a batch fails, the ones before it have already run in the caller's
                    ' transaction; the caller decides whether to commit or roll back on False.
                    .ExecuteNonQuery()
                Next
                com = Nothing
                ExecuteSQLScript = True
            Catch e As Exception
                ExecuteSQLScript = False
            End Try
        End With
    End Function

    Function glExecuteSqlTransaction(ByVal connectionString As String, ByVal strCommandText As String) As Long

        Using connection As New SqlConnection(connectionString)
            connection.Open()

            Dim command As SqlCommand = connection.CreateCommand()
            Dim transaction As SqlTransaction
            Dim Rs As SqlDataReader

            transaction = connection.BeginTransaction("SampleTransaction")

            command.Connection = connection
            command.Transaction = transaction

            Try
                command.CommandText = strCommandText
                ' A timeout of 0 removes the time limit for long commands.
                command.CommandTimeout = 0
                Rs = command.ExecuteReader
                ' Every row overwrites the result, so rows 5 then 7 return 7; with no rows the
                ' result keeps its default of 0.
                While Rs.Read
                    glExecuteSqlTransaction = Rs(0)
                End While
                ' The reader must be closed before the transaction on the same connection can
                ' commit.
                Rs.Close()
                transaction.Commit()
            Catch e As Exception
                glExecuteSqlTransaction = 0
                MsgBox(e.Message, MsgBoxStyle.Critical)
                ' A failed rollback gets its own message so it doesn't hide the first error.
                Try
                    transaction.Rollback()
                Catch ex As Exception
                    MsgBox("Rollback Exception Type: " & ex.GetType.ToString() _
                        & vbCrLf & "  Message: " & ex.Message)
                End Try
                Exit Function
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Only a SqlException returns Nothing. The caller closes the reader, which closes the
    ''' connection opened here too.
    ''' </summary>
    Public Function FILL_DataReader(ByVal sSQLConexiune As String, ByVal strString As String) As SqlDataReader
            Dim cn As SqlConnection = Nothing
            Dim cmd As New SqlCommand(strString)
            Dim dr As SqlDataReader
            Try
                cn = New SqlConnection(sSQLConexiune)
                cn.Open()
                cmd.Connection = cn
                dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                Return dr
            Catch eSql As SqlException
            ' On failure no reader owns the connection, so it is closed here.
            cn.Close()
            Return Nothing
        End Try
    End Function

#End Region


End Module
