' Part of the SQL Server stand-in: runs T-SQL batches on one in-memory SQLite database. It rewrites
' the T-SQL forms that the parts' statements use into SQLite's, splits a batch into statements,
' and carries out Declare, Set and Select of @variables, IF [NOT] EXISTS ... BEGIN ... END ELSE,
' SET NOCOUNT, and EXEC of the procedures that the scripts create.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Enum ColumnKind
    Text
    Int
    BigInt
    Bit
    Float
    DateTime
    [Decimal]
End Enum

Public Class Column
    Public Name As String
    Public Kind As ColumnKind
    Public Precision As Integer = 18
    Public Scale As Integer
End Class

''' <summary>One statement's outcome: a result set, a row count (-1 when none is sent) or an error.</summary>
Public Class Result
    Public Columns As List(Of Column)
    Public Rows As New List(Of Object())
    Public RowCount As Long = -1
    Public ErrorMessage As String
End Class

Public Class Batch

    Public Shared TransactionCounter As Long
    Private ReadOnly mDatabase As SqliteConnection
    Private ReadOnly mProcedures As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Private Shared ReadOnly Starters As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "INSERT", "UPDATE", "DELETE", "DECLARE", "SET", "IF", "BEGIN", "END", "ELSE", "EXEC", "EXECUTE", "CREATE"}

    Public Sub New()
        mDatabase = New SqliteConnection("Data Source=:memory:;Version=3")
        mDatabase.Open()
    End Sub

    Public Sub RunScript(ByVal script As String)
        For Each part As String In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            For Each result As Result In Execute(part, Nothing)
                If result.ErrorMessage IsNot Nothing Then Throw New InvalidOperationException(result.ErrorMessage)
            Next
        Next
    End Sub

    Public Sub Transaction(ByVal verb As String)
        ' All sessions share this one SQLite connection, so a BEGIN from one client takes in the
        ' statements of every other client until its COMMIT or ROLLBACK, unlike SQL Server, where
        ' each connection's transaction is its own.
        SyncLock mDatabase
            Using command As New SqliteCommand(verb, mDatabase)
                command.ExecuteNonQuery()
            End Using
        End SyncLock
    End Sub

    Private Class State
        Public Variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public NoCount As Boolean
        Public Results As New List(Of Result)
    End Class

    Public Function Execute(ByVal sql As String, ByVal parameters As Dictionary(Of String, Object)) As List(Of Result)
        Dim state As New State()
        If parameters IsNot Nothing Then
            For Each pair As KeyValuePair(Of String, Object) In parameters
                state.Variables(pair.Key) = pair.Value
            Next
        End If
        SyncLock mDatabase
            Try
                Dim text As String = sql.Trim()
                If Regex.IsMatch(text, "^CREATE\s+PROC", RegexOptions.IgnoreCase) Then
                    CreateProcedure(text)
                Else
                    Run(Split(text), state)
                End If
            Catch ex As Exception
                state.Results.Add(New Result() With {.ErrorMessage = ex.Message})
            End Try
        End SyncLock
        Return state.Results
    End Function

    ' ---- splitting a batch into statements -------------------------------------------------------

    ''' <summary>Splits on ";" and before each statement keyword at the outer level.</summary>
    Private Shared Function Split(ByVal sql As String) As List(Of String)
        Dim statements As New List(Of String)
        Dim current As New StringBuilder()
        Dim depth As Integer = 0
        Dim caseDepth As Integer = 0
        Dim first As String = ""
        Dim previous As String = ""
        Dim sawSelect As Boolean = False
        Dim sawValues As Boolean = False
        Dim i As Integer = 0
        While i < sql.Length
            Dim c As Char = sql(i)
            If c = "'"c Then
                Dim j As Integer = i + 1
                While j < sql.Length
                    If sql(j) = "'"c Then
                        If j + 1 < sql.Length AndAlso sql(j + 1) = "'"c Then j += 1 Else Exit While
                    End If
                    j += 1
                End While
                current.Append(sql, i, Math.Min(j, sql.Length - 1) - i + 1)
                i = j + 1
                Continue While
            End If
            If c = "-"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c Then
                While i < sql.Length AndAlso sql(i) <> vbLf : i += 1 : End While
                Continue While
            End If
            If c = "("c Then depth += 1
            If c = ")"c Then depth -= 1
            If c = ";"c AndAlso depth = 0 Then
                Flush(statements, current, first, sawSelect, sawValues)
                i += 1
                Continue While
            End If
            If Char.IsLetter(c) AndAlso (i = 0 OrElse Not (Char.IsLetterOrDigit(sql(i - 1)) OrElse sql(i - 1) = "_"c OrElse sql(i - 1) = "@"c OrElse sql(i - 1) = "."c)) Then
                Dim j As Integer = i
                While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c) : j += 1 : End While
                Dim word As String = sql.Substring(i, j - i).ToUpperInvariant()
                If word = "CASE" Then caseDepth += 1
                Dim starts As Boolean = depth = 0 AndAlso Starters.Contains(word)
                If word = "END" AndAlso caseDepth > 0 Then caseDepth -= 1 : starts = False
                If word = "SELECT" AndAlso (first = "INSERT" AndAlso Not sawSelect AndAlso Not sawValues OrElse previous = "UNION" OrElse previous = "ALL" OrElse previous = "EXCEPT" OrElse previous = "INTERSECT") Then starts = False
                If word = "SET" AndAlso first = "UPDATE" Then starts = False
                If starts AndAlso current.ToString().Trim() <> "" Then Flush(statements, current, first, sawSelect, sawValues)
                If current.ToString().Trim() = "" Then first = word
                If word = "VALUES" Then sawValues = True
                If word = "SELECT" Then sawSelect = True
                previous = word
                current.Append(sql, i, j - i)
                i = j
                Continue While
            End If
            current.Append(c)
            i += 1
        End While
        Flush(statements, current, first, sawSelect, sawValues)
        Return statements
    End Function

    Private Shared Sub Flush(ByVal statements As List(Of String), ByVal current As StringBuilder, ByRef first As String, ByRef sawSelect As Boolean, ByRef sawValues As Boolean)
        Dim text As String = current.ToString().Trim()
        If text <> "" Then statements.Add(text)
        current.Clear()
        first = ""
        sawSelect = False
        sawValues = False
    End Sub

    ' ---- carrying out statements --------------------------------------------------------------------

    Private Sub Run(ByVal statements As List(Of String), ByVal state As State)
        Dim i As Integer = 0
        While i < statements.Count
            RunUnit(statements, i, state, True)
        End While
    End Sub

    ''' <summary>Carries out (or, when run is False, skips) one statement, IF or BEGIN ... END block.</summary>
    Private Sub RunUnit(ByVal statements As List(Of String), ByRef i As Integer, ByVal state As State, ByVal run As Boolean)
        Dim statement As String = statements(i)
        Dim word As String = Regex.Match(statement, "^\w+").Value.ToUpperInvariant()
        i += 1
        Select Case word
            Case "BEGIN"
                While i < statements.Count AndAlso Not statements(i).Equals("END", StringComparison.OrdinalIgnoreCase)
                    RunUnit(statements, i, state, run)
                End While
                i += 1
            Case "IF"
                Dim condition As Boolean = run AndAlso Evaluate("CASE WHEN " & statement.Substring(2) & " THEN 1 ELSE 0 END", state) = 1
                RunUnit(statements, i, state, run AndAlso condition)
                If i < statements.Count AndAlso statements(i).Equals("ELSE", StringComparison.OrdinalIgnoreCase) Then
                    i += 1
                    RunUnit(statements, i, state, run AndAlso Not condition)
                End If
            Case Else
                If run Then Simple(statement, word, state)
        End Select
    End Sub

    Private Sub Simple(ByVal statement As String, ByVal word As String, ByVal state As State)
        Dim m As Match
        Select Case word
            Case "DECLARE"
                For Each m In Regex.Matches(statement, "(@\w+)\s+(?:AS\s+)?\w+(?:\s*\([^)]*\))?(?:\s*=\s*([^,]+))?", RegexOptions.IgnoreCase)
                    state.Variables(m.Groups(1).Value) = If(m.Groups(2).Success, Evaluate(m.Groups(2).Value, state), DBNull.Value)
                Next
                Return
            Case "SET"
                m = Regex.Match(statement, "^SET\s+NOCOUNT\s+(ON|OFF)", RegexOptions.IgnoreCase)
                If m.Success Then state.NoCount = m.Groups(1).Value.ToUpperInvariant() = "ON" : Return
                m = Regex.Match(statement, "^SET\s+(@\w+)\s*=\s*(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                If m.Success Then state.Variables(m.Groups(1).Value) = Evaluate(m.Groups(2).Value, state)
                Return
            Case "EXEC", "EXECUTE"
                CallProcedure(statement, state)
                Return
            Case "SELECT"
                m = Regex.Match(statement, "^SELECT\s+(@\w+\s*=.*?)(\s+FROM\s.*)?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                If m.Success Then
                    AssignFromSelect(m.Groups(1).Value, m.Groups(2).Value, state)
                    Return
                End If
        End Select
        Dim result As Result = Query(statement, state)
        If result.Columns IsNot Nothing Then
            state.Results.Add(result)
        ElseIf Not state.NoCount AndAlso (word = "INSERT" OrElse word = "UPDATE" OrElse word = "DELETE") Then
            state.Results.Add(result)
        End If
    End Sub

    Private Sub AssignFromSelect(ByVal assignments As String, ByVal rest As String, ByVal state As State)
        Dim names As New List(Of String)
        Dim expressions As New List(Of String)
        For Each part As String In SplitTopLevel(assignments, ","c)
            Dim m As Match = Regex.Match(part, "^\s*(@\w+)\s*=\s*(.*)$", RegexOptions.Singleline)
            names.Add(m.Groups(1).Value)
            expressions.Add(m.Groups(2).Value)
        Next
        Dim result As Result = Query("SELECT " & String.Join(", ", expressions) & " " & rest, state)
        If result.Rows.Count = 0 Then Return
        Dim last() As Object = result.Rows(result.Rows.Count - 1)
        For k As Integer = 0 To names.Count - 1
            state.Variables(names(k)) = last(k)
        Next
    End Sub

    Private Function Evaluate(ByVal expression As String, ByVal state As State) As Object
        Dim result As Result = Query("SELECT " & expression, state)
        If result.Rows.Count = 0 Then Return DBNull.Value
        Return result.Rows(0)(0)
    End Function

    ' ---- procedures ---------------------------------------------------------------------------------

    Private Sub CreateProcedure(ByVal text As String)
        Dim m As Match = Regex.Match(text, "^CREATE\s+PROC(?:EDURE)?\s+(?:\[?dbo\]?\.)?\[?(\w+)\]?", RegexOptions.IgnoreCase)
        mProcedures(m.Groups(1).Value) = text.Substring(m.Length)
    End Sub

    Private Sub CallProcedure(ByVal statement As String, ByVal state As State)
        Dim m As Match = Regex.Match(statement, "^EXEC(?:UTE)?\s+(?:\[?dbo\]?\.)?\[?(\w+)\]?\s*(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim definition As String = Nothing
        If Not mProcedures.TryGetValue(m.Groups(1).Value, definition) Then Throw New InvalidOperationException("Could not find stored procedure '" & m.Groups(1).Value & "'.")
        Dim header As Match = Regex.Match(definition, "^\s*\(?(.*?)\)?\s+AS\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim declared As New List(Of String())
        For Each part As String In SplitTopLevel(header.Groups(1).Value, ","c)
            Dim p As Match = Regex.Match(part, "(@\w+)\s+(\w+)", RegexOptions.IgnoreCase)
            If p.Success Then declared.Add(New String() {p.Groups(1).Value, p.Groups(2).Value.ToLowerInvariant()})
        Next
        Dim inner As New State()
        ' Arguments are matched to the declared parameters by position only, @name = value
        ' arguments are not taken, declared defaults are ignored, and a parameter left without an
        ' argument gets NULL; SQL Server also matches arguments by name, uses defaults, and stops
        ' with an error when a parameter without a default gets no argument.
        Dim arguments As List(Of String) = If(m.Groups(2).Value.Trim() = "", New List(Of String), SplitTopLevel(m.Groups(2).Value, ","c))
        For k As Integer = 0 To declared.Count - 1
            Dim value As Object = DBNull.Value
            If k < arguments.Count Then value = Evaluate(arguments(k), state)
            inner.Variables(declared(k)(0)) = Convert(value, declared(k)(1))
        Next
        Run(Split(header.Groups(2).Value), inner)
        state.Results.AddRange(inner.Results)
    End Sub

    ''' <summary>Converts an argument to a procedure parameter's declared type.</summary>
    Private Shared Function Convert(ByVal value As Object, ByVal type As String) As Object
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return DBNull.Value
        Select Case type
            Case "int", "bigint", "smallint", "tinyint", "bit"
                Return System.Convert.ToInt64(value, CultureInfo.InvariantCulture)
            Case "decimal", "numeric", "money", "float", "real"
                ' Decimal, numeric and money parameters become Double here and lose the exact
                ' scale that SQL Server keeps for them.
                Return System.Convert.ToDouble(value, CultureInfo.InvariantCulture)
            Case "datetime", "date", "smalldatetime", "datetime2"
                Return ToDate(value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            Case Else
                ' String arguments keep their full length here; SQL Server cuts a value to the
                ' declared length of a char or varchar parameter.
                Return System.Convert.ToString(value, CultureInfo.InvariantCulture)
        End Select
    End Function

    Public Shared Function ToDate(ByVal value As Object) As Date
        If TypeOf value Is Date Then Return CDate(value)
        Dim formats() As String = {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd", "MM/dd/yyyy"}
        Return Date.ParseExact(System.Convert.ToString(value, CultureInfo.InvariantCulture), formats, CultureInfo.InvariantCulture, DateTimeStyles.None)
    End Function

    Private Shared Function SplitTopLevel(ByVal text As String, ByVal separator As Char) As List(Of String)
        Dim parts As New List(Of String)
        Dim depth As Integer = 0
        Dim quoted As Boolean = False
        Dim start As Integer = 0
        For i As Integer = 0 To text.Length - 1
            Dim c As Char = text(i)
            If c = "'"c Then quoted = Not quoted
            If quoted Then Continue For
            If c = "("c Then depth += 1
            If c = ")"c Then depth -= 1
            If c = separator AndAlso depth = 0 Then parts.Add(text.Substring(start, i - start).Trim()) : start = i + 1
        Next
        parts.Add(text.Substring(start).Trim())
        Return parts
    End Function

    ' ---- running one statement on SQLite ------------------------------------------------------------

    Private Function Query(ByVal statement As String, ByVal state As State) As Result
        Dim result As New Result()
        Using command As New SqliteCommand(Translate(statement), mDatabase)
            For Each m As Match In Regex.Matches(command.CommandText, "@\w+")
                If Not command.Parameters.Contains(m.Value) Then
                    Dim value As Object = Nothing
                    If Not state.Variables.TryGetValue(m.Value, value) Then Throw New InvalidOperationException("Must declare the scalar variable """ & m.Value & """.")
                    If TypeOf value Is Date Then value = CDate(value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                    If TypeOf value Is Decimal Then value = CDbl(value)
                    command.Parameters.AddWithValue(m.Value, value)
                End If
            Next
            Using reader As SqliteDataReader = command.ExecuteReader()
                If reader.FieldCount > 0 Then
                    result.Columns = New List(Of Column)
                    While reader.Read()
                        Dim row(reader.FieldCount - 1) As Object
                        For k As Integer = 0 To reader.FieldCount - 1
                            Try
                                row(k) = reader.GetValue(k)
                            Catch ex As FormatException
                                row(k) = reader.GetString(k)
                            End Try
                        Next
                        result.Rows.Add(row)
                    End While
                    For k As Integer = 0 To reader.FieldCount - 1
                        result.Columns.Add(Describe(reader.GetName(k), reader.GetDataTypeName(k), result.Rows, k))
                    Next
                End If
                result.RowCount = reader.RecordsAffected
            End Using
        End Using
        Return result
    End Function

    ''' <summary>A column's type from its declared type, else from its values.</summary>
    Private Shared Function Describe(ByVal name As String, ByVal declared As String, ByVal rows As List(Of Object()), ByVal k As Integer) As Column
        Dim column As New Column() With {.Name = name}
        Dim type As String = If(declared, "").ToLowerInvariant()
        Dim sample As Object = Nothing
        For Each row As Object() In rows
            If Not (row(k) Is Nothing OrElse TypeOf row(k) Is DBNull) Then sample = row(k) : Exit For
        Next
        ' An expression column with no declared type takes its type from its first non-null value,
        ' and a column holding only nulls comes out as Text; SQL Server types such a column from
        ' the expression itself.
        If type = "" AndAlso sample IsNot Nothing Then
            Select Case True
                Case TypeOf sample Is Long, TypeOf sample Is Integer
                    type = If(rows.TrueForAll(Function(r) r(k) Is Nothing OrElse TypeOf r(k) Is DBNull OrElse Math.Abs(System.Convert.ToInt64(r(k))) <= Integer.MaxValue), "int", "bigint")
                Case TypeOf sample Is Double : type = "float"
                Case TypeOf sample Is Decimal : type = "decimal(38,6)"
                Case TypeOf sample Is Boolean : type = "bit"
                Case TypeOf sample Is Date : type = "datetime"
            End Select
        End If
        Dim m As Match = Regex.Match(type, "^(decimal|numeric|money)\s*(?:\(\s*(\d+)\s*(?:,\s*(\d+))?\s*\))?")
        If m.Success Then
            column.Kind = ColumnKind.Decimal
            If m.Groups(1).Value = "money" Then column.Scale = 4
            If m.Groups(2).Success Then column.Precision = CInt(m.Groups(2).Value)
            If m.Groups(3).Success Then column.Scale = CInt(m.Groups(3).Value)
        ElseIf Regex.IsMatch(type, "^(bigint|integer)") Then
            column.Kind = ColumnKind.BigInt
        ElseIf Regex.IsMatch(type, "^(int|smallint|tinyint)") Then
            column.Kind = ColumnKind.Int
        ElseIf type.StartsWith("bit") Then
            column.Kind = ColumnKind.Bit
        ElseIf Regex.IsMatch(type, "^(float|real|double)") Then
            column.Kind = ColumnKind.Float
        ElseIf Regex.IsMatch(type, "^(datetime|date|smalldatetime)") Then
            column.Kind = ColumnKind.DateTime
        Else
            column.Kind = ColumnKind.Text
        End If
        Return column
    End Function

    ''' <summary>Rewrites the T-SQL forms of one statement into SQLite's, outside its string literals.</summary>
    Public Shared Function Translate(ByVal statement As String) As String
        ' OBJECT_ID gives the lower-cased name as a string, matching the object_id that the
        ' rewritten sys.objects shows, and it gives that name whether or not the object exists;
        ' SQL Server returns an int id and NULL for an unknown object.
        statement = Regex.Replace(statement, "OBJECT_ID\s*\(\s*N?'([^']*)'\s*\)", Function(x) "'" & x.Groups(1).Value.ToLowerInvariant() & "'", RegexOptions.IgnoreCase)
        Dim pieces() As String = Regex.Split(statement, "('(?:[^']|'')*')")
        Dim output As New StringBuilder()
        For k As Integer = 0 To pieces.Length - 1
            Dim piece As String = pieces(k)
            If k Mod 2 = 0 Then
                If k > 0 Then piece = Regex.Replace(piece, "^\s*\+", " ||")
                If k < pieces.Length - 1 Then
                    piece = Regex.Replace(piece, "\+\s*N?$", "|| ")
                    piece = Regex.Replace(piece, "(?<![\w@])N$", "")
                End If
                piece = Regex.Replace(piece, "(?:\bwith\s*)?\(\s*nolock\s*\)", "", RegexOptions.IgnoreCase)
                piece = Regex.Replace(piece, "\[([^\]]*)\]", """$1""")
                piece = Regex.Replace(piece, "\bdbo\.", "", RegexOptions.IgnoreCase)
                piece = Regex.Replace(piece, "\bisnull\s*\(", "ifnull(", RegexOptions.IgnoreCase)
                ' SQLite's datetime text has whole seconds only, while SQL Server's getdate() also
                ' carries milliseconds.
                piece = Regex.Replace(piece, "\bgetdate\s*\(\s*\)", "datetime('now','localtime')", RegexOptions.IgnoreCase)
                ' Both map to SQLite's last inserted rowid on the one shared connection, so an
                ' insert by another session can change it; SQL Server keeps both values per
                ' session, and SCOPE_IDENTITY leaves out inserts made in other scopes such as
                ' triggers.
                piece = Regex.Replace(piece, "\bSCOPE_IDENTITY\s*\(\s*\)|@@IDENTITY", "last_insert_rowid()", RegexOptions.IgnoreCase)
                piece = Regex.Replace(piece, "\bsys\.objects\b", "(SELECT lower(name) AS object_id, name, type FROM sqlite_master)", RegexOptions.IgnoreCase)
                piece = Regex.Replace(piece, "(?<![\w.])(\d+)(order|group|and|or|union|from|where|having)\b", "$1 $2", RegexOptions.IgnoreCase)
                piece = Regex.Replace(piece, "\bint\s+identity\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+not\s+null)?(\s+primary\s+key)?", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
            End If
            output.Append(piece)
        Next
        Return output.ToString()
    End Function

End Class
