' Stand-in for the company's database server: the SQLite file out/server/stub.db (schema.sql), used
' through Mono.Data.Sqlite. The SQL text of each SQL ID that the clients send is the stand-in's own
' (sqlmap.sql); values are bound as parameters from the names that the SQL text uses (@Name).
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Friend Module Database

    ''' <summary>One entry of sqlmap.sql.</summary>
    Friend Class SqlEntry
        Friend Sql As String = String.Empty
        ''' <summary>A licence lookup or licence check: the stand-in issues no licence, so it answers no row.</summary>
        Friend Licence As Boolean
        ''' <summary>Columns that the callers read as Date (SQLite holds them as text).</summary>
        Friend DateColumns As New List(Of String)
    End Class

    Friend DataDir As String
    Private _map As Dictionary(Of String, SqlEntry)

    Friend Sub Configure(ByVal folder As String)
        DataDir = folder
        Directory.CreateDirectory(ModulesDir)
    End Sub

    Friend ReadOnly Property ModulesDir As String
        Get
            Return Path.Combine(DataDir, "modules")
        End Get
    End Property

    Friend Function Open() As SqliteConnection
        Dim connection As New SqliteConnection("Data Source=" & Path.Combine(DataDir, "stub.db") & ";Version=3;Default Timeout=30;Pooling=False")
        connection.Open()
        Return connection
    End Function

    Friend Sub CreateIfMissing(ByVal schema As String)
        If File.Exists(Path.Combine(DataDir, "stub.db")) Then Return
        Using connection As SqliteConnection = Open(), command As New SqliteCommand(schema, connection)
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>The SQL map, read once from sqlmap.sql beside the dll: "-- @ID [licence] [date:col,...]" then the SQL.</summary>
    Friend Function Entry(ByVal sqlId As String) As SqlEntry
        If _map Is Nothing Then
            Dim map As New Dictionary(Of String, SqlEntry)
            Dim current As SqlEntry = Nothing
            For Each line As String In File.ReadAllLines(Path.Combine(System.Web.HttpRuntime.BinDirectory, "sqlmap.sql"))
                If line.StartsWith("-- @") Then
                    Dim words As String() = line.Substring(4).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    current = New SqlEntry()
                    map(words(0)) = current
                    For Each word As String In words.Skip(1)
                        If word = "licence" Then current.Licence = True
                        If word.StartsWith("date:") Then current.DateColumns.AddRange(word.Substring(5).Split(","c))
                    Next
                ElseIf current IsNot Nothing AndAlso Not line.StartsWith("--") Then
                    current.Sql &= line & vbLf
                End If
            Next
            _map = map
        End If
        If Not _map.ContainsKey(sqlId) Then Throw New ArgumentException("unknown SqlID: " & sqlId)
        Return _map(sqlId)
    End Function

    ''' <summary>A command for the SQL text, each @Name bound from values(Name), names compared without case.</summary>
    Private Function Command(ByVal connection As SqliteConnection, ByVal transaction As SqliteTransaction, ByVal sql As String,
                             ByVal values As Func(Of String, Object)) As SqliteCommand
        Dim cmd As New SqliteCommand(sql, connection, transaction)
        For Each name As String In Regex.Matches(sql, "@(\w+)").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).Distinct()
            Dim value As Object = values(name)
            cmd.Parameters.Add(New SqliteParameter("@" & name, If(value, DBNull.Value)))
        Next
        Return cmd
    End Function

    ''' <summary>Runs a query; column types as SQLite reports them (integers Int64, text String), the entry's date columns as Date.</summary>
    Friend Function Query(ByVal connection As SqliteConnection, ByVal transaction As SqliteTransaction, ByVal entry As SqlEntry,
                          ByVal values As Func(Of String, Object)) As DataTable
        Dim sql As String = If(entry.Licence, "SELECT * FROM (" & entry.Sql & ") LIMIT 0", entry.Sql)
        Dim table As New DataTable()
        Using cmd As SqliteCommand = Command(connection, transaction, sql, values), reader As SqliteDataReader = cmd.ExecuteReader()
            For i As Integer = 0 To reader.FieldCount - 1
                Dim type As Type = GetType(String)
                If entry.DateColumns.Contains(reader.GetName(i)) Then
                    type = GetType(Date)
                Else
                    Try
                        Dim reported As Type = reader.GetFieldType(i)
                        If reported IsNot GetType(Object) AndAlso reported IsNot GetType(DBNull) Then type = reported
                    Catch ex As Exception
                    End Try
                End If
                table.Columns.Add(reader.GetName(i), type)
            Next
            While reader.Read()
                Dim row As DataRow = table.NewRow()
                For i As Integer = 0 To reader.FieldCount - 1
                    If Not reader.IsDBNull(i) Then
                        Dim value As Object = reader.GetValue(i)
                        row(i) = If(table.Columns(i).DataType Is GetType(Date), Date.Parse(value.ToString()), Convert.ChangeType(value, table.Columns(i).DataType))
                    End If
                Next
                table.Rows.Add(row)
            End While
        End Using
        Return table
    End Function

    ''' <summary>Runs a statement and returns the number of rows it changed.</summary>
    Friend Function Execute(ByVal connection As SqliteConnection, ByVal transaction As SqliteTransaction, ByVal entry As SqlEntry,
                            ByVal values As Func(Of String, Object)) As Integer
        Using cmd As SqliteCommand = Command(connection, transaction, entry.Sql, values)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>Values by name from the first row of a NamedParams table.</summary>
    Friend Function FromRow(ByVal table As DataTable) As Func(Of String, Object)
        Return Function(name)
                   If table Is Nothing OrElse Not table.Columns.Contains(name) OrElse table.Rows.Count = 0 Then
                       Throw New ArgumentException("no value for parameter @" & name)
                   End If
                   Return table.Rows(0)(name)
               End Function
    End Function

    ''' <summary>Values by name from name/value pairs.</summary>
    Friend Function FromPairs(ByVal ParamArray pairs As Object()) As Func(Of String, Object)
        Return Function(name)
                   For i As Integer = 0 To pairs.Length - 2 Step 2
                       If String.Equals(CStr(pairs(i)), name, StringComparison.OrdinalIgnoreCase) Then Return pairs(i + 1)
                   Next
                   Throw New ArgumentException("no value for parameter @" & name)
               End Function
    End Function

End Module
