' Stand-in for Microsoft SQL Server: a loopback TDS 7.4 server that System.Data.SqlClient (Mono's managed
' client) connects to as to SQL Server. Each client session gets a PostgreSQL connection of its own; every
' batch and sp_executesql statement is translated (Translator) and run there, and the results go back as
' SQL Server's types. Started by the start script beside this file.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports Npgsql

''' <summary>
''' Listens on 127.0.0.1 and gives every client connection a session of its own.
''' Arguments: --port N (default 1433) and --pg "Npgsql connection string" (its database is the main database).
''' </summary>
Public Module Program
    ''' <summary>The Npgsql connection string of a session's own PostgreSQL connection.</summary>
    Public PgConnectionString As String
    ''' <summary>The main database (RALDATEC): PostgreSQL schema public; other databases are schemas of their own.</summary>
    Public MainDatabase As String

    Public Sub Main(args As String())
        Dim port = 1433
        Dim pg = "Host=127.0.0.1;Port=15432;Username=postgres;Database=RALDATEC"
        For i = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--pg" : pg = args(i + 1)
            End Select
        Next
        Dim csb As New NpgsqlConnectionStringBuilder(pg) With {.Pooling = False, .CommandTimeout = 0, .IncludeErrorDetail = True}
        PgConnectionString = csb.ToString()
        MainDatabase = csb.Database
        Prepare()
        Names.Ini()
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SqlServer stand-in listening on 127.0.0.1:" & port & ", database " & MainDatabase)
        Do
            Try
                Dim client = listener.AcceptTcpClient()
                Dim s As New Session(client)
                Dim t As New Thread(AddressOf s.Run) With {.IsBackground = True}
                t.Start()
            Catch ex As SocketException
                Log("accept: " & ex.Message)
            End Try
        Loop
    End Sub

    ''' <summary>Runs what the translated SQL needs in the database (Translator.Prelude; again is harmless).</summary>
    Private Sub Prepare()
        Try
            Using cn = OpenBackend()
                Using cmd As New NpgsqlCommand(Translator.Prelude, cn)
                    cmd.ExecuteNonQuery()
                End Using
                Dim Hierarchy As New List(Of String)
                Using cmd As New NpgsqlCommand("SELECT DISTINCT attname::text FROM pg_attribute WHERE atttypid = 'ltree'::regtype AND attnum > 0 AND NOT attisdropped", cn)
                    Using rdr = cmd.ExecuteReader()
                        While rdr.Read()
                            Hierarchy.Add(rdr.GetString(0))
                        End While
                    End Using
                End Using
                Translator.LearnHierarchyColumns(Hierarchy)
            End Using
        Catch ex As PostgresException
            Log("prelude failed: " & ex.MessageText & " (" & ex.SqlState & ")")
        End Try
    End Sub

    ''' <summary>Opens a new PostgreSQL connection for a session.</summary>
    Public Function OpenBackend() As NpgsqlConnection
        Dim cn As New NpgsqlConnection(PgConnectionString)
        cn.Open()
        Return cn
    End Function

    ''' <summary>Writes a line to the server's log (standard error).</summary>
    Public Sub Log(text As String)
        Console.Error.WriteLine(Date.Now.ToString("HH:mm:ss.fff") & " " & text)
    End Sub
End Module

''' <summary>
''' Gives result columns back the case the T-SQL wrote them in: PostgreSQL folds unquoted names to lower case.
''' The names a batch writes come first; then those of the CREATE/ALTER/INTO batches seen so far, kept in the
''' table standin.names so that they outlive a restart of the server.
''' </summary>
Public Module Names
    Private ReadOnly mKnown As New Dictionary(Of String, String)
    Private ReadOnly mLock As New Object
    Private mAdmin As NpgsqlConnection
    Private ReadOnly WordRx As New Regex("\[([^\]]+)\]|""([^""]+)""|N?'(?:[^']|'')*'|--[^\n]*|/\*.*?\*/|([\p{L}_#@][\p{L}\p{N}_#@$]*)", RegexOptions.Singleline Or RegexOptions.Compiled)
    Private ReadOnly DdlRx As New Regex("\b(CREATE|ALTER|INTO)\b", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

    ''' <summary>Makes the table of known names and reads it.</summary>
    Public Sub Ini()
        mAdmin = OpenBackend()
        Using cmd As New NpgsqlCommand("CREATE SCHEMA IF NOT EXISTS standin; CREATE TABLE IF NOT EXISTS standin.names (lower_name text PRIMARY KEY, name text NOT NULL)", mAdmin)
            cmd.ExecuteNonQuery()
        End Using
        Using cmd As New NpgsqlCommand("SELECT lower_name, name FROM standin.names", mAdmin)
            Using rdr = cmd.ExecuteReader()
                While rdr.Read()
                    mKnown(rdr.GetString(0)) = rdr.GetString(1)
                End While
            End Using
        End Using
    End Sub

    ''' <summary>The names a batch writes (bare, [bracketed] or "quoted"), lower case to the first spelling.</summary>
    Public Function Words(tsql As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For Each m As Match In WordRx.Matches(tsql)
            Dim w As String = Nothing
            If m.Groups(1).Success Then
                w = m.Groups(1).Value
            ElseIf m.Groups(2).Success Then
                w = m.Groups(2).Value
            ElseIf m.Groups(3).Success Then
                w = m.Groups(3).Value
            End If
            If w Is Nothing Then Continue For
            Dim k = w.ToLowerInvariant()
            If k <> w AndAlso Not d.ContainsKey(k) Then d(k) = w
        Next
        Return d
    End Function

    ''' <summary>Keeps the spellings of a batch that makes or changes tables (first spelling wins).</summary>
    Public Sub Learn(tsql As String, words As Dictionary(Of String, String))
        If Not DdlRx.IsMatch(tsql) Then Return
        SyncLock mLock
            Dim fresh As New List(Of KeyValuePair(Of String, String))
            For Each kv In words
                If Not mKnown.ContainsKey(kv.Key) Then
                    mKnown(kv.Key) = kv.Value
                    fresh.Add(kv)
                End If
            Next
            If fresh.Count = 0 Then Return
            Try
                If mAdmin.State <> Data.ConnectionState.Open Then mAdmin = OpenBackend()
                Using cmd As New NpgsqlCommand("INSERT INTO standin.names (lower_name, name) SELECT * FROM unnest(@k, @v) ON CONFLICT DO NOTHING", mAdmin)
                    cmd.Parameters.AddWithValue("k", fresh.Select(Function(x) x.Key).ToArray())
                    cmd.Parameters.AddWithValue("v", fresh.Select(Function(x) x.Value).ToArray())
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                Log("names not kept: " & ex.Message)
            End Try
        End SyncLock
    End Sub

    ''' <summary>The name of a result column as the T-SQL wrote it.</summary>
    Public Function Restore(name As String, words As Dictionary(Of String, String)) As String
        If name = "?column?" Then Return ""
        If name <> name.ToLowerInvariant() Then Return name
        Dim w As String = Nothing
        If words IsNot Nothing AndAlso words.TryGetValue(name, w) Then Return w
        SyncLock mLock
            If mKnown.TryGetValue(name, w) Then Return w
        End SyncLock
        Return name
    End Function
End Module
