Imports System.Configuration
Imports System.IO
Imports Mono.Data.Sqlite

''' <summary>
''' Test helper for the stand-in web server (stubs/server; bash stubs/server/start.sh starts it):
''' seeds and reads rows of its SQLite database (tables in stubs/server/schema.sql, SQL IDs in
''' stubs/server/sqlmap.sql), sets a data centre's life-check state and puts module zips in place.
''' Values always go in as parameters (@name, given as name/value pairs).
''' <code>
''' StubServer.Insert("pc_kanri", "pc_kobetsu_licence_id", "L1", "kokyaku_cd", "K1")
''' Dim rows As DataTable = StubServer.Query("SELECT * FROM kakin WHERE pc_kobetsu_licence_id = @id", "id", "L1")
''' StubServer.SetLifeCheck("primary", "sorry")
''' StubServer.PutModule("module", "A.dll", zipBytes, "%APPDATA%\x\", "1.0.0.0")
''' </code>
''' </summary>
Public NotInheritable Class StubServer

    ''' <summary>
    ''' The data folder of the server that answers at the port of appSetting StubServerPort (it writes
    ''' it to %TEMP%/stubserver-&lt;port&gt;.dir at its start, so a test run in another checkout
    ''' reaches the same one), else out/server.
    ''' </summary>
    Public Shared ReadOnly Property DataDir As String
        Get
            Dim pointer As String = Path.Combine(Path.GetTempPath(), "stubserver-" & ConfigurationManager.AppSettings("StubServerPort") & ".dir")
            If File.Exists(pointer) AndAlso Directory.Exists(File.ReadAllText(pointer).Trim()) Then Return File.ReadAllText(pointer).Trim()
            Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(StubServer).Assembly.Location), "..", "server"))
        End Get
    End Property

    Private Shared Function Open() As SqliteConnection
        Dim connection As New SqliteConnection("Data Source=" & Path.Combine(DataDir, "stub.db") & ";Version=3;Default Timeout=30;Pooling=False")
        connection.Open()
        Return connection
    End Function

    Private Shared Function Command(ByVal connection As SqliteConnection, ByVal sql As String, ByVal pairs As Object()) As SqliteCommand
        Dim cmd As New SqliteCommand(sql, connection)
        For i As Integer = 0 To pairs.Length - 2 Step 2
            cmd.Parameters.Add(New SqliteParameter("@" & CStr(pairs(i)), If(pairs(i + 1), DBNull.Value)))
        Next
        Return cmd
    End Function

    ''' <summary>Runs a statement; returns the count of rows it changed.</summary>
    Public Shared Function Execute(ByVal sql As String, ByVal ParamArray pairs As Object()) As Integer
        Using connection As SqliteConnection = Open(), cmd As SqliteCommand = Command(connection, sql, pairs)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>Runs a query and returns its rows.</summary>
    Public Shared Function Query(ByVal sql As String, ByVal ParamArray pairs As Object()) As DataTable
        Using connection As SqliteConnection = Open(), cmd As SqliteCommand = Command(connection, sql, pairs)
            Dim table As New DataTable()
            table.Load(cmd.ExecuteReader())
            Return table
        End Using
    End Function

    ''' <summary>Inserts (or replaces, by the table's key) one row given as column/value pairs.</summary>
    Public Shared Sub Insert(ByVal table As String, ByVal ParamArray pairs As Object())
        Dim columns As New List(Of String)
        For i As Integer = 0 To pairs.Length - 2 Step 2
            columns.Add(CStr(pairs(i)))
        Next
        Execute("INSERT OR REPLACE INTO " & table & " (" & String.Join(", ", columns) & ") VALUES (@" & String.Join(", @", columns) & ")", pairs)
    End Sub

    ''' <summary>What the centre's LifeCheck.ashx answers: centre "primary" or "secondary", state "open", "sorry" or "closed".</summary>
    Public Shared Sub SetLifeCheck(ByVal centre As String, ByVal state As String)
        Insert("life_check", "centre", centre, "state", state)
    End Sub

    ''' <summary>
    ''' Puts a module in place: its zip as modules/&lt;fileId&gt;.zip (DownloadModule) and its row in
    ''' table "module" (FindRecentModuleList) or "pgm_module" (FindRecentPgmModuleList).
    ''' </summary>
    Public Shared Sub PutModule(ByVal table As String, ByVal fileId As String, ByVal zip As Byte(), ByVal localPath As String,
                                ByVal fileVersion As String)
        Directory.CreateDirectory(Path.Combine(DataDir, "modules"))
        File.WriteAllBytes(Path.Combine(DataDir, "modules", fileId & ".zip"), zip)
        Insert(table, "file_id", fileId, "get_file_name", fileId, "file_version", fileVersion, "file_size", zip.Length,
               "local_path", localPath, "last_update_daytime", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
    End Sub

End Class
