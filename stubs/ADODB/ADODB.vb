' Stand-in for ADODB (COM), which is not to be had here. Connection hands on to
' System.Data.SqlClient; the Recordset holds the rows of the result and offers them to a
' data-bound consumer as a list source. Only the members that the parts call are here.
Imports System.Data
Imports System.Data.SqlClient

Namespace ADODB

    Public Class Connection

        Private mConnection As SqlConnection

        Public Sub Open(Optional ByVal ConnectionString As String = "")
            Dim builder As New System.Data.Common.DbConnectionStringBuilder()
            builder.ConnectionString = ConnectionString
            builder.Remove("Provider")
            mConnection = New SqlConnection(builder.ConnectionString)
            mConnection.Open()
        End Sub

        Public Function Execute(ByVal CommandText As String) As Recordset
            Dim rst As New Recordset()
            Using command As New SqlCommand(CommandText, mConnection)
                Using reader As SqlDataReader = command.ExecuteReader()
                    rst.Rows.Load(reader)
                End Using
            End Using
            Return rst
        End Function

        Public Sub Close()
            If mConnection IsNot Nothing Then mConnection.Close()
            mConnection = Nothing
        End Sub

    End Class

    Public Class Recordset
        Implements System.ComponentModel.IListSource

        Friend ReadOnly Rows As New DataTable()

        Public ReadOnly Property ContainsListCollection As Boolean Implements System.ComponentModel.IListSource.ContainsListCollection
            Get
                Return False
            End Get
        End Property

        Public Function GetList() As System.Collections.IList Implements System.ComponentModel.IListSource.GetList
            Return CType(Rows, System.ComponentModel.IListSource).GetList()
        End Function

    End Class

End Namespace
