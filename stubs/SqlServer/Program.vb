' Stand-in for SQL Server, which is not to be had here: a small server that speaks as much TDS 7.4
' as Mono's System.Data.SqlClient needs (pre-login without encryption, any login, SQL batches,
' sp_executesql calls, transactions, result sets, row counts and errors) on 127.0.0.1, and runs
' the statements on SQLite through Batch.vb.
' Usage: SqlServerStandIn <port, 0 for any free one> [script.sql ...]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Module Program

    Public Function Main(ByVal args() As String) As Integer
        Dim engine As New Batch()
        For i As Integer = 1 To args.Length - 1
            engine.RunScript(File.ReadAllText(args(i)))
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port)
        Console.Out.Flush()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New Session(client, engine)
            Dim worker As New Threading.Thread(AddressOf session.Run) With {.IsBackground = True}
            worker.Start()
        Loop
    End Function

End Module

''' <summary>One client connection: reads TDS messages and answers them.</summary>
Public Class Session

    Private Const PacketSize As Integer = 4096
    Private ReadOnly mClient As TcpClient
    Private ReadOnly mStream As NetworkStream
    Private ReadOnly mEngine As Batch
    Private mTransaction As Long

    Public Sub New(ByVal client As TcpClient, ByVal engine As Batch)
        mClient = client
        mStream = client.GetStream()
        mEngine = engine
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Integer
                Dim message() As Byte = ReadMessage(type)
                If message Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : Send(&H4, PreLoginAnswer())
                    ' Any login is accepted without checking the user name or password, unlike SQL
                    ' Server.
                    Case &H10 : Send(&H4, LoginAnswer())
                    Case &H1 : Send(&H4, Answer(mEngine.Execute(SqlText(message), Nothing), False))
                    Case &H3 : Send(&H4, RpcAnswer(message))
                    Case &HE : Send(&H4, TransactionAnswer(message))
                    ' An attention is only acknowledged with a DONE that has the attention bit
                    ' set; nothing is cancelled, because each batch has already been answered in
                    ' full before the next message is read.
                    Case &H6 : Send(&H4, DoneToken(&HFD, &H20, 0))
                End Select
            Loop
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
        Finally
            mClient.Close()
        End Try
    End Sub

    Private Function ReadMessage(ByRef type As Integer) As Byte()
        Dim body As New MemoryStream()
        Do
            Dim header(7) As Byte
            If Not ReadFully(header, 8) Then Return Nothing
            type = header(0)
            Dim length As Integer = header(2) * 256 + header(3) - 8
            Dim payload(length - 1) As Byte
            If Not ReadFully(payload, length) Then Return Nothing
            body.Write(payload, 0, length)
            If (header(1) And 1) = 1 Then Return body.ToArray()
        Loop
    End Function

    Private Function ReadFully(ByVal buffer() As Byte, ByVal count As Integer) As Boolean
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = mStream.Read(buffer, done, count - done)
            If n <= 0 Then Return False
            done += n
        End While
        Return True
    End Function

    Private Sub Send(ByVal type As Byte, ByVal data() As Byte)
        Dim offset As Integer = 0
        Dim id As Byte = 1
        Do
            Dim size As Integer = Math.Min(PacketSize - 8, data.Length - offset)
            Dim last As Boolean = offset + size >= data.Length
            Dim packet(size + 7) As Byte
            packet(0) = type
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((size + 8) >> 8)
            packet(3) = CByte((size + 8) And &HFF)
            packet(6) = id
            Array.Copy(data, offset, packet, 8, size)
            mStream.Write(packet, 0, packet.Length)
            id = CByte((id + 1) Mod 256)
            offset += size
            If last Then Exit Do
        Loop
    End Sub

    Private Shared Function PreLoginAnswer() As Byte()
        ' VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS, then the terminator.
        Dim options()() As Byte = {New Byte() {15, 0, 7, 208, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim w As New TdsWriter()
        Dim offset As Integer = options.Length * 5 + 1
        For i As Integer = 0 To options.Length - 1
            w.Byte1(i)
            w.UInt16BE(offset)
            w.UInt16BE(options(i).Length)
            offset += options(i).Length
        Next
        w.Byte1(&HFF)
        For Each item As Byte() In options
            w.Bytes(item)
        Next
        Return w.ToArray()
    End Function

    Private Shared Function LoginAnswer() As Byte()
        Dim w As New TdsWriter()
        ' The answer always names master, and the database that the login asks for is neither read
        ' nor switched to; SQL Server moves to the requested database or fails the login.
        EnvChange(w, 1, "master", "")
        w.Byte1(&HE3) : w.UInt16(1 + 1 + 5 + 1)
        w.Byte1(7) : w.Byte1(5) : w.Bytes(New Byte() {&H9, &H4, &HD0, &H0, &H34}) : w.Byte1(0)
        Dim name As String = "SqlServerStandIn"
        w.Byte1(&HAD) : w.UInt16(1 + 4 + 1 + name.Length * 2 + 4)
        w.Byte1(1) : w.Bytes(New Byte() {&H74, 0, 0, 4}) : w.BVarChar(name) : w.Bytes(New Byte() {15, 0, 7, 208})
        EnvChange(w, 4, PacketSize.ToString(), PacketSize.ToString())
        w.Bytes(DoneToken(&HFD, 0, 0))
        Return w.ToArray()
    End Function

    Private Shared Sub EnvChange(ByVal w As TdsWriter, ByVal type As Integer, ByVal newValue As String, ByVal oldValue As String)
        w.Byte1(&HE3) : w.UInt16(1 + 1 + newValue.Length * 2 + 1 + oldValue.Length * 2)
        w.Byte1(type) : w.BVarChar(newValue) : w.BVarChar(oldValue)
    End Sub

    Private Shared Function DoneToken(ByVal token As Integer, ByVal status As Integer, ByVal count As Long) As Byte()
        Dim w As New TdsWriter()
        w.Byte1(token) : w.UInt16(status) : w.UInt16(0) : w.Int8(count)
        Return w.ToArray()
    End Function

    Private Shared Function SkipHeaders(ByVal message() As Byte) As Integer
        Return BitConverter.ToInt32(message, 0)
    End Function

    Private Shared Function SqlText(ByVal message() As Byte) As String
        Dim start As Integer = SkipHeaders(message)
        Return Encoding.Unicode.GetString(message, start, message.Length - start)
    End Function

    Private Function TransactionAnswer(ByVal message() As Byte) As Byte()
        Dim request As Integer = BitConverter.ToUInt16(message, SkipHeaders(message))
        Dim w As New TdsWriter()
        Dim descriptor As Long = mTransaction
        Select Case request
            Case 5
                mEngine.Transaction("BEGIN")
                mTransaction = Threading.Interlocked.Increment(Batch.TransactionCounter)
                w.Byte1(&HE3) : w.UInt16(1 + 1 + 8 + 1) : w.Byte1(8) : w.Byte1(8) : w.Int8(mTransaction) : w.Byte1(0)
            Case 7, 8
                mEngine.Transaction(If(request = 7, "COMMIT", "ROLLBACK"))
                mTransaction = 0
                w.Byte1(&HE3) : w.UInt16(1 + 1 + 1 + 8) : w.Byte1(If(request = 7, 9, 10)) : w.Byte1(0) : w.Byte1(8) : w.Int8(descriptor)
        End Select
        w.Bytes(DoneToken(&HFD, 0, 0))
        Return w.ToArray()
    End Function

    Private Function RpcAnswer(ByVal message() As Byte) As Byte()
        Dim r As New TdsReader(message, SkipHeaders(message))
        ' The procedure name or id is skipped, so every RPC runs as sp_executesql: the first
        ' parameter is the statement, the second, with the parameter definitions, is dropped, and
        ' the rest become variables. SQL Server runs the procedure that the request names.
        Dim nameLength As Integer = r.UInt16()
        If nameLength = &HFFFF Then r.UInt16() Else r.Skip(nameLength * 2)
        r.UInt16()
        Dim statement As String = Nothing
        Dim parameters As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim index As Integer = 0
        While Not r.AtEnd
            Dim name As String = r.BVarChar()
            r.Byte1()
            Dim value As Object = r.TypedValue()
            If index = 0 Then
                statement = CStr(value)
            ElseIf index > 1 Then
                parameters(name) = value
            End If
            index += 1
        End While
        Return Answer(mEngine.Execute(statement, parameters), True)
    End Function

    ''' <summary>Writes the tokens for the results of a batch or an sp_executesql call.</summary>
    Private Shared Function Answer(ByVal results As List(Of Result), ByVal inProc As Boolean) As Byte()
        Dim w As New TdsWriter()
        Dim statementDone As Integer = If(inProc, &HFF, &HFD)
        For Each result As Result In results
            Dim more As Integer = If(inProc OrElse result IsNot results(results.Count - 1), 1, 0)
            If result.ErrorMessage IsNot Nothing Then
                Dim text As String = result.ErrorMessage
                w.Byte1(&HAA) : w.UInt16(4 + 1 + 1 + 2 + text.Length * 2 + 1 + 1 + 4)
                w.Int4(50000) : w.Byte1(1) : w.Byte1(16) : w.UInt16(text.Length) : w.Chars(text) : w.Byte1(0) : w.Byte1(0) : w.Int4(1)
                w.Bytes(DoneToken(statementDone, 2 Or more, 0))
            ElseIf result.Columns IsNot Nothing Then
                WriteResultSet(w, result)
                w.Bytes(DoneToken(statementDone, &H10 Or more, result.Rows.Count))
            ElseIf result.RowCount >= 0 Then
                w.Bytes(DoneToken(statementDone, &H10 Or more, result.RowCount))
            Else
                w.Bytes(DoneToken(statementDone, more, 0))
            End If
        Next
        If inProc Then
            w.Byte1(&H79) : w.Int4(0)
            w.Bytes(DoneToken(&HFE, If(results.Exists(Function(x) x.ErrorMessage IsNot Nothing), 2, 0), 0))
        ElseIf results.Count = 0 Then
            w.Bytes(DoneToken(&HFD, 0, 0))
        End If
        Return w.ToArray()
    End Function

    Private Shared Sub WriteResultSet(ByVal w As TdsWriter, ByVal result As Result)
        w.Byte1(&H81) : w.UInt16(result.Columns.Count)
        For Each column As Column In result.Columns
            w.Int4(0) : w.UInt16(1)
            Select Case column.Kind
                Case ColumnKind.Int : w.Byte1(&H26) : w.Byte1(4)
                Case ColumnKind.BigInt : w.Byte1(&H26) : w.Byte1(8)
                Case ColumnKind.Bit : w.Byte1(&H68) : w.Byte1(1)
                Case ColumnKind.Float : w.Byte1(&H6D) : w.Byte1(8)
                Case ColumnKind.DateTime : w.Byte1(&H6F) : w.Byte1(8)
                Case ColumnKind.Decimal : w.Byte1(&H6A) : w.Byte1(17) : w.Byte1(column.Precision) : w.Byte1(column.Scale)
                Case Else : w.Byte1(&HE7) : w.UInt16(8000) : w.Bytes(New Byte() {&H9, &H4, &HD0, &H0, &H34})
            End Select
            w.BVarChar(column.Name)
        Next
        For Each row As Object() In result.Rows
            w.Byte1(&HD1)
            For i As Integer = 0 To result.Columns.Count - 1
                WriteValue(w, result.Columns(i), row(i))
            Next
        Next
    End Sub

    Private Shared Sub WriteValue(ByVal w As TdsWriter, ByVal column As Column, ByVal value As Object)
        Dim isNull As Boolean = value Is Nothing OrElse TypeOf value Is DBNull
        If column.Kind = ColumnKind.Text Then
            If isNull Then
                w.UInt16(&HFFFF)
            Else
                Dim text As String = Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
                ' Longer text is cut because every text column is described as nvarchar of 4000
                ' characters; SQL Server sends the whole value of an nvarchar(max) column.
                If text.Length > 4000 Then text = text.Substring(0, 4000)
                w.UInt16(text.Length * 2) : w.Chars(text)
            End If
            Return
        End If
        If isNull Then w.Byte1(0) : Return
        Select Case column.Kind
            Case ColumnKind.Int : w.Byte1(4) : w.Int4(Convert.ToInt32(value))
            Case ColumnKind.BigInt : w.Byte1(8) : w.Int8(Convert.ToInt64(value))
            Case ColumnKind.Bit : w.Byte1(1) : w.Byte1(If(Convert.ToBoolean(value), 1, 0))
            Case ColumnKind.Float : w.Byte1(8) : w.Bytes(BitConverter.GetBytes(Convert.ToDouble(value)))
            Case ColumnKind.DateTime
                Dim moment As Date = Batch.ToDate(value)
                Dim days As Integer = CInt((moment.Date - New Date(1900, 1, 1)).TotalDays)
                w.Byte1(8) : w.Int4(days) : w.Int4(CInt(Math.Round(moment.TimeOfDay.TotalMilliseconds * 0.3)))
            Case ColumnKind.Decimal
                Dim number As Decimal = Math.Round(Convert.ToDecimal(value), column.Scale)
                Dim scaled As Decimal = Decimal.Truncate(Math.Abs(number) * CDec(Math.Pow(10, column.Scale)))
                Dim bits() As Integer = Decimal.GetBits(scaled)
                w.Byte1(17) : w.Byte1(If(number < 0, 0, 1))
                w.Int4(bits(0)) : w.Int4(bits(1)) : w.Int4(bits(2)) : w.Int4(0)
        End Select
    End Sub

End Class

Public Class TdsWriter
    Private ReadOnly mBuffer As New MemoryStream()
    Public Sub Byte1(ByVal value As Integer)
        mBuffer.WriteByte(CByte(value And &HFF))
    End Sub
    Public Sub Bytes(ByVal value() As Byte)
        mBuffer.Write(value, 0, value.Length)
    End Sub
    Public Sub UInt16(ByVal value As Integer)
        Byte1(value) : Byte1(value >> 8)
    End Sub
    Public Sub UInt16BE(ByVal value As Integer)
        Byte1(value >> 8) : Byte1(value)
    End Sub
    Public Sub Int4(ByVal value As Integer)
        Bytes(BitConverter.GetBytes(value))
    End Sub
    Public Sub Int8(ByVal value As Long)
        Bytes(BitConverter.GetBytes(value))
    End Sub
    Public Sub Chars(ByVal value As String)
        Bytes(Encoding.Unicode.GetBytes(value))
    End Sub
    Public Sub BVarChar(ByVal value As String)
        Byte1(value.Length) : Chars(value)
    End Sub
    Public Function ToArray() As Byte()
        Return mBuffer.ToArray()
    End Function
End Class

Public Class TdsReader
    Private ReadOnly mData() As Byte
    Private mPosition As Integer
    Public Sub New(ByVal data() As Byte, ByVal position As Integer)
        mData = data
        mPosition = position
    End Sub
    Public ReadOnly Property AtEnd As Boolean
        Get
            Return mPosition >= mData.Length
        End Get
    End Property
    Public Sub Skip(ByVal count As Integer)
        mPosition += count
    End Sub
    Public Function Byte1() As Integer
        mPosition += 1
        Return mData(mPosition - 1)
    End Function
    Public Function UInt16() As Integer
        mPosition += 2
        Return BitConverter.ToUInt16(mData, mPosition - 2)
    End Function
    Private Function Take(ByVal count As Integer) As Byte()
        Dim part(count - 1) As Byte
        Array.Copy(mData, mPosition, part, 0, count)
        mPosition += count
        Return part
    End Function
    Public Function BVarChar() As String
        Return Encoding.Unicode.GetString(Take(Byte1() * 2))
    End Function

    ''' <summary>Reads a parameter's TYPE_INFO and value: the integers and strings that the parts send.</summary>
    Public Function TypedValue() As Object
        Dim type As Integer = Byte1()
        Select Case type
            Case &H26
                Byte1()
                Dim length As Integer = Byte1()
                If length = 0 Then Return DBNull.Value
                Dim raw() As Byte = Take(length)
                Select Case length
                    Case 1 : Return CLng(raw(0))
                    Case 2 : Return CLng(BitConverter.ToInt16(raw, 0))
                    Case 4 : Return CLng(BitConverter.ToInt32(raw, 0))
                    Case Else : Return BitConverter.ToInt64(raw, 0)
                End Select
            Case &HE7
                UInt16()
                Skip(5)
                Dim length As Integer = UInt16()
                If length = &HFFFF Then Return DBNull.Value
                Return Encoding.Unicode.GetString(Take(length))
            ' Only INTN and NVARCHAR parameters are read here; any other type throws, and that
            ' ends the session, whereas SQL Server accepts parameters of every type.
            Case Else
                Throw New NotSupportedException("TDS type 0x" & type.ToString("X2"))
        End Select
    End Function
End Class
