' Stand-in for Microsoft SQL Server: one client session of the loopback TDS server (pre-login, login, SQL
' batches, RPC sp_executesql, transaction requests, attention, reset), run on a PostgreSQL connection of its own.
Imports System.Collections.Concurrent
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports Npgsql

''' <summary>
''' Serves one client connection: a reader thread takes the messages off the socket (an attention cancels the
''' running command at once), the session's thread answers them in order.
''' </summary>
Public Class Session
    Private Shared sNextSpid As Integer = 50
    Private Shared ReadOnly UseRx As New Regex("^\s*USE\s+(?:\[([^\]]+)\]|""([^""]+)""|([\w$#@]+))\s*;?", RegexOptions.IgnoreCase)

    Private ReadOnly mClient As TcpClient
    Private ReadOnly mChannel As TdsChannel
    Private ReadOnly mQueue As New BlockingCollection(Of TdsMessage)
    Private ReadOnly mCurrentLock As New Object
    Private mCurrent As NpgsqlCommand
    Private mBackend As NpgsqlConnection
    Private mLoginDatabase As String
    Private mDatabase As String = "master"
    ''' <summary>Descriptor of the open transaction; 0 when none is open.</summary>
    Private mTransaction As Long
    Private mTxCount As Integer
    Private mLoggedIn As Boolean
    Private mClosing As Boolean

    Public Sub New(client As TcpClient)
        mClient = client
        mClient.NoDelay = True
        mChannel = New TdsChannel(client.GetStream(), Interlocked.Increment(sNextSpid))
    End Sub

    ''' <summary>Answers the client's messages until it goes away.</summary>
    Public Sub Run()
        Dim reader As New Thread(AddressOf ReadLoop) With {.IsBackground = True}
        reader.Start()
        Try
            For Each msg In mQueue.GetConsumingEnumerable()
                Handle(msg)
                If mClosing Then Exit For
            Next
        Catch ex As Exception
            If Not TypeOf ex Is IOException Then Log("session " & mChannel.Spid & ": " & ex.ToString())
        Finally
            Close()
        End Try
    End Sub

    Private Sub ReadLoop()
        Try
            Do
                Dim msg = mChannel.ReadMessage()
                If msg Is Nothing Then Exit Do
                If msg.Type = PT_ATTENTION Then CancelCurrent()
                mQueue.Add(msg)
            Loop
        Catch ex As Exception
        End Try
        ' A closed socket (the client's command timeout drops it) ends the running command too.
        CancelCurrent()
        mQueue.CompleteAdding()
    End Sub

    Private Sub CancelCurrent()
        SyncLock mCurrentLock
            If mCurrent IsNot Nothing Then
                Try
                    mCurrent.Cancel()
                Catch ex As Exception
                    Log("cancel: " & ex.Message)
                End Try
            End If
        End SyncLock
    End Sub

    Private Sub SetCurrent(cmd As NpgsqlCommand)
        SyncLock mCurrentLock
            mCurrent = cmd
        End SyncLock
    End Sub

    Private Sub Close()
        mClosing = True
        Try
            ' Closing the PostgreSQL connection rolls an open transaction back.
            If mBackend IsNot Nothing Then mBackend.Dispose()
        Catch ex As Exception
        End Try
        Try
            mClient.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Handle(msg As TdsMessage)
        Select Case msg.Type
            Case PT_PRELOGIN
                PreLogin()
            Case PT_LOGIN7
                Login(msg)
            Case PT_ATTENTION
                Dim w As New TokenWriter
                w.Done(TK_DONE, DONE_ATTN, 0, 0)
                mChannel.Send(w.ToArray())
            Case PT_SQLBATCH, PT_RPC, PT_TRANSACTION
                If Not mLoggedIn Then
                    mClosing = True
                    Return
                End If
                If (msg.Status And (ST_RESET Or ST_RESET_SKIPTRAN)) <> 0 Then ResetSession((msg.Status And ST_RESET_SKIPTRAN) = 0)
                Dim w As New TokenWriter
                Select Case msg.Type
                    Case PT_SQLBATCH : SqlBatch(msg, w)
                    Case PT_RPC : Rpc(msg, w)
                    Case PT_TRANSACTION : TransactionRequest(msg, w)
                End Select
                mChannel.Send(w.ToArray())
            Case Else
                Dim w As New TokenWriter
                w.Error(4002, 1, 20, "The stand-in does not take TDS packets of type " & msg.Type & ".")
                w.Done(TK_DONE, DONE_ERROR Or DONE_SRVERROR, 0, 0)
                mChannel.Send(w.ToArray())
                mClosing = True
        End Select
    End Sub

    ''' <summary>PRELOGIN reply: version 16.0.1000, encryption not supported, no instance, no MARS.</summary>
    Private Sub PreLogin()
        Dim options As New List(Of KeyValuePair(Of Byte, Byte()))
        options.Add(New KeyValuePair(Of Byte, Byte())(0, New Byte() {16, 0, &H3, &HE8, 0, 0}))
        ' Encryption is always answered as not supported, whatever the client asks. A client that
        ' insists on encryption cannot connect, whereas SQL Server can negotiate TLS.
        options.Add(New KeyValuePair(Of Byte, Byte())(1, New Byte() {2}))
        options.Add(New KeyValuePair(Of Byte, Byte())(2, New Byte() {0}))
        options.Add(New KeyValuePair(Of Byte, Byte())(4, New Byte() {0}))
        Dim w As New TokenWriter
        Dim offset = options.Count * 5 + 1
        For Each o In options
            w.WriteByte(o.Key)
            w.WriteByte(offset >> 8) : w.WriteByte(offset)
            w.WriteByte(o.Value.Length >> 8) : w.WriteByte(o.Value.Length)
            offset += o.Value.Length
        Next
        w.WriteByte(&HFF)
        For Each o In options
            w.WriteBytes(o.Value)
        Next
        mChannel.Send(w.ToArray())
    End Sub

    ''' <summary>LOGIN7: any user and password; the database asked for must exist (the main one by default).</summary>
    Private Sub Login(msg As TdsMessage)
        Dim d = msg.Data
        Dim field = Function(off As Integer) As String
                        Dim ib = BitConverter.ToUInt16(d, off)
                        Dim cch = BitConverter.ToUInt16(d, off + 2)
                        If cch = 0 OrElse ib + cch * 2 > d.Length Then Return ""
                        Return Encoding.Unicode.GetString(d, ib, cch * 2)
                    End Function
        Dim packetSize = BitConverter.ToInt32(d, 8)
        Dim user = field(40)
        Dim db = field(68)
        If db = "" Then db = MainDatabase
        Dim w As New TokenWriter
        Try
            ' Every session opens its PostgreSQL connection with the one configured connection
            ' string. The login's user name has no effect on what the session may do, unlike a SQL
            ' Server login.
            mBackend = OpenBackend()
        Catch ex As Exception
            Log("login: PostgreSQL not reached: " & ex.Message)
            w.Error(18456, 1, 14, "Login failed for user '" & user & "'. The database behind the stand-in is not reachable.")
            w.Done(TK_DONE, DONE_ERROR, 0, 0)
            mChannel.Send(w.ToArray())
            mClosing = True
            Return
        End Try
        If Not SetDatabase(db) Then
            w.Error(4060, 1, 11, "Cannot open database """ & db & """ requested by the login. The login failed.")
            w.Done(TK_DONE, DONE_ERROR, 0, 0)
            mChannel.Send(w.ToArray())
            mClosing = True
            Return
        End If
        mLoginDatabase = mDatabase
        If packetSize <= 0 Then packetSize = 4096
        packetSize = Math.Max(512, Math.Min(32767, packetSize))
        w.EnvChange(1, mDatabase, "master")
        w.EnvChangeBytes(7, Collation, New Byte() {})
        Dim prog = "SqlServer stand-in"
        w.WriteByte(TK_LOGINACK)
        w.WriteUShort(1 + 4 + 1 + prog.Length * 2 + 4)
        w.WriteByte(1)
        w.WriteBytes(New Byte() {&H74, 0, 0, 4})
        w.WriteBVarchar(prog)
        w.WriteBytes(New Byte() {16, 0, &H3, &HE8})
        w.EnvChange(4, packetSize.ToString(), "4096")
        w.Done(TK_DONE, DONE_FINAL, 0, 0)
        mChannel.Send(w.ToArray())
        mChannel.PacketSize = packetSize
        mLoggedIn = True
    End Sub

    ''' <summary>
    ''' Makes a database the session's current one: the main database (and master/tempdb) is the schema public,
    ''' another one the schema of its lower-case name, searched before public. False when there is no such schema.
    ''' </summary>
    Private Function SetDatabase(name As String) As Boolean
        Dim path As String
        If String.Equals(name, MainDatabase, StringComparison.OrdinalIgnoreCase) Then
            name = MainDatabase
            path = "public"
        ElseIf String.Equals(name, "master", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(name, "tempdb", StringComparison.OrdinalIgnoreCase) Then
            path = "public"
        Else
            Dim schema = name.ToLowerInvariant()
            Using cmd As New NpgsqlCommand("SELECT count(*) FROM pg_namespace WHERE nspname = @n", mBackend)
                cmd.Parameters.AddWithValue("n", schema)
                If CLng(cmd.ExecuteScalar()) = 0 Then Return False
            End Using
            path = QuoteName(schema) & ", public"
        End If
        Exec("SET search_path TO " & path)
        mDatabase = name
        Return True
    End Function

    Private Shared Function QuoteName(name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function

    ''' <summary>The primary key columns of table T (a name as PostgreSQL takes it), in key order, as this session sees it.</summary>
    Private Function KeyOf(t As String) As String()
        Dim keys As New List(Of String)
        Try
            Using cmd As New NpgsqlCommand("SELECT quote_ident(a.attname) FROM pg_index i JOIN pg_attribute a ON a.attrelid = i.indrelid AND a.attnum = ANY (i.indkey) " &
                                           "WHERE i.indrelid = to_regclass(@t) AND i.indisprimary ORDER BY array_position(i.indkey::int2[], a.attnum)", mBackend)
                cmd.Parameters.AddWithValue("t", t)
                Using rdr = cmd.ExecuteReader()
                    While rdr.Read()
                        keys.Add(rdr.GetString(0))
                    End While
                End Using
            End Using
        Catch ex As PostgresException
            ' An aborted transaction: the batch fails there itself.
        End Try
        Return keys.ToArray()
    End Function

    Private Sub Exec(sql As String)
        Using cmd As New NpgsqlCommand(sql, mBackend)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>RESETCONNECTION: a pooled connection is handed to a new user; roll back, drop temp tables, login database.</summary>
    Private Sub ResetSession(rollback As Boolean)
        Try
            If mTransaction <> 0 AndAlso rollback Then
                Exec("ROLLBACK")
                mTransaction = 0
            End If
            ' DISCARD ALL runs only when no transaction is open, since PostgreSQL refuses it
            ' inside one. A reset that keeps the transaction therefore also keeps temp tables and
            ' session settings, which SQL Server's reset drops.
            If mTransaction = 0 Then Exec("DISCARD ALL")
            SetDatabase(mLoginDatabase)
        Catch ex As Exception
            Log("reset: " & ex.Message)
        End Try
    End Sub

    Private Sub SqlBatch(msg As TdsMessage, w As TokenWriter)
        Dim r As New PayloadReader(msg.Data)
        r.ReadAllHeaders()
        Dim text = Encoding.Unicode.GetString(msg.Data, r.Pos, msg.Data.Length - r.Pos)
        RunBatch(w, text, Nothing, False)
    End Sub

    ''' <summary>
    ''' Runs one T-SQL batch on PostgreSQL and writes its result sets, row counts and errors.
    ''' Inside a transaction a failed batch is rolled back alone (to a savepoint), so that the transaction goes on
    ''' as it does in SQL Server.
    ''' </summary>
    Private Sub RunBatch(w As TokenWriter, tsql As String, params As List(Of NpgsqlParameter), inProc As Boolean)
        Dim doneToken = If(inProc, TK_DONEINPROC, TK_DONE)
        Do
            Dim m = UseRx.Match(tsql)
            If Not m.Success Then Exit Do
            Dim name = If(m.Groups(1).Success, m.Groups(1).Value, If(m.Groups(2).Success, m.Groups(2).Value, m.Groups(3).Value))
            Dim old = mDatabase
            Dim found As Boolean
            Try
                found = SetDatabase(name)
            Catch ex As Exception
                found = False
            End Try
            If Not found Then
                w.Error(911, 1, 16, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
                w.Done(doneToken, DONE_ERROR, 0, 0)
                Return
            End If
            w.EnvChange(1, mDatabase, old)
            tsql = tsql.Substring(m.Length)
        Loop
        If tsql.Trim().Length = 0 Then
            w.Done(doneToken, DONE_FINAL, 0, 0)
            Return
        End If
        Dim words = Names.Words(tsql)
        Names.Learn(tsql, words)
        Dim pgsql As String
        Dim written As New HashSet(Of String)
        Try
            pgsql = Translator.Translate(tsql, written, AddressOf KeyOf)
            ' A result column the batch's SELECT names keeps the case written there.
            For Each n In written
                words(n.ToLowerInvariant()) = n
            Next
        Catch ex As Exception
            Log("translation failed: " & ex.Message & vbLf & "  in: " & tsql)
            w.Error(102, 1, 15, "Incorrect syntax: " & ex.Message)
            w.Done(doneToken, DONE_ERROR, 0, 0)
            Return
        End Try
        If String.IsNullOrWhiteSpace(pgsql) Then
            ' Nothing to run here (SET NOCOUNT, a comment): done as SQL Server is.
            w.Done(doneToken, DONE_FINAL, 0, 0)
            Return
        End If
        Dim savepoint = (mTransaction <> 0)
        Dim total As Long = -1
        Dim failed = False
        Try
            ' A failed batch inside a transaction is rolled back whole to this savepoint.
            ' Statements of the batch that succeeded before the failing one are undone too. SQL
            ' Server undoes only the failing statement for most errors.
            If savepoint Then Exec("SAVEPOINT standin_batch")
            ' SCOPE_IDENTITY() is the batch's own: none until the batch inserts a row.
            If tsql.IndexOf("scope_identity", StringComparison.OrdinalIgnoreCase) >= 0 Then Exec("SELECT set_config('tsql.scope_identity', '', false)")
            Using cmd As New NpgsqlCommand(pgsql, mBackend)
                cmd.CommandTimeout = 0
                If params IsNot Nothing Then cmd.Parameters.AddRange(params.ToArray())
                SetCurrent(cmd)
                Using rdr = cmd.ExecuteReader()
                    Do
                        If rdr.FieldCount > 0 Then
                            Dim rs = ResultSet.Read(rdr, words)
                            ' Written apart first, so that a value that fails leaves no half result set behind.
                            Dim part As New TokenWriter
                            rs.Write(part)
                            w.WriteBytes(part.ToArray())
                            w.Done(doneToken, DONE_COUNT Or DONE_MORE, CMD_SELECT, rs.Rows.Count)
                        End If
                    Loop While rdr.NextResult()
                    total = rdr.RecordsAffected
                End Using
            End Using
            If savepoint Then Exec("RELEASE SAVEPOINT standin_batch")
        Catch ex As PostgresException
            failed = True
            WritePgError(w, ex, pgsql)
            If savepoint Then
                Try
                    Exec("ROLLBACK TO SAVEPOINT standin_batch")
                    Exec("RELEASE SAVEPOINT standin_batch")
                Catch ex2 As Exception
                    Log("savepoint: " & ex2.Message)
                End Try
            End If
        Catch ex As Exception
            failed = True
            Log("batch failed: " & ex.ToString() & vbLf & "  in: " & pgsql)
            If mBackend.State <> Data.ConnectionState.Open Then
                w.Error(10054, 1, 20, "The stand-in lost its PostgreSQL connection: " & ex.Message)
                w.Done(doneToken, DONE_ERROR Or DONE_SRVERROR, 0, 0)
                mClosing = True
                Return
            End If
            w.Error(50000, 1, 16, ex.Message)
        Finally
            SetCurrent(Nothing)
        End Try
        Dim status As Integer = DONE_FINAL
        If total >= 0 Then status = status Or DONE_COUNT
        If failed Then status = status Or DONE_ERROR
        ' Only result sets get a DONE of their own. The other statements are reported together in
        ' this one final DONE, taking the reader's single RecordsAffected figure and always
        ' labelled as an INSERT count. SQL Server sends one DONE per statement, carrying that
        ' statement's own command.
        w.Done(doneToken, status, If(total >= 0, CMD_INSERT, 0), Math.Max(total, 0))
    End Sub

    ''' <summary>A PostgreSQL error as the SQL Server error of the same kind (number, class 16).</summary>
    Private Shared Sub WritePgError(w As TokenWriter, ex As PostgresException, pgsql As String)
        Dim number = 50000
        Select Case ex.SqlState
            Case "23505" : number = 2627
            Case "23503", "23514" : number = 547
            Case "23502" : number = 515
            Case "42P01" : number = 208
            Case "42703" : number = 207
            Case "42601" : number = 102
            Case "42883" : number = 4121
            Case "42P07" : number = 2714
            Case "22012" : number = 8134
            Case "22003" : number = 8115
            Case "22P02", "22007", "22008" : number = 245
            Case "40P01" : number = 1205
            Case "57014" : number = 3621
        End Select
        Dim text = ex.MessageText
        If Not String.IsNullOrEmpty(ex.Detail) Then text &= " (" & ex.Detail & ")"
        Dim line = 1
        ' The line number counts lines of the translated PostgreSQL text up to the error position,
        ' so it can differ from the line in the T-SQL the client sent; with an empty text it stays
        ' 1. Every error goes out with class 16 and state 1, and states not listed above go out as
        ' 50000.
        If ex.Position > 0 AndAlso ex.Position <= pgsql.Length Then line = pgsql.Substring(0, ex.Position - 1).Split(ChrW(10)).Length
        If ex.SqlState <> "57014" Then Log("error " & ex.SqlState & ": " & text & vbLf & "  in: " & pgsql)
        w.Error(number, 1, 16, text, line)
    End Sub

    ''' <summary>RPC: sp_executesql with its statement, its parameter list and the parameters.</summary>
    Private Sub Rpc(msg As TdsMessage, w As TokenWriter)
        Dim r As New PayloadReader(msg.Data)
        r.ReadAllHeaders()
        Do While Not r.AtEnd
            Dim nameLen = r.ReadUShort()
            Dim procId = 0
            Dim procName = ""
            If nameLen = &HFFFF Then procId = r.ReadUShort() Else procName = r.ReadUnicode(nameLen)
            r.ReadUShort()
            Dim prms As New List(Of RpcParam)
            Dim failed As String = Nothing
            Do While Not r.AtEnd
                Dim b = r.ReadByte()
                If b = &H80 OrElse b = &HFF OrElse b = &HFE Then Exit Do
                r.Pos -= 1
                Try
                    prms.Add(RpcParam.Read(r))
                Catch ex As Exception
                    failed = ex.Message
                    r.Pos = msg.Data.Length
                End Try
            Loop
            If failed IsNot Nothing Then
                w.Error(8016, 1, 16, "The stand-in could not read a parameter: " & failed)
                w.Done(TK_DONEPROC, DONE_ERROR, 0, 0)
            ElseIf procId = 10 OrElse procName.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                Dim stmt = If(prms.Count > 0, TryCast(prms(0).Value, String), Nothing)
                If stmt Is Nothing Then
                    w.Error(8144, 1, 16, "sp_executesql needs a statement.")
                    w.Done(TK_DONEPROC, DONE_ERROR, 0, 0)
                Else
                    Dim list As New List(Of NpgsqlParameter)
                    ' Only sp_executesql is served. Its second parameter, the declaration list, is
                    ' skipped, and the parameters after it are handed to PostgreSQL in the order
                    ' they were sent.
                    For i = 2 To prms.Count - 1
                        list.Add(prms(i).ToNpgsql())
                    Next
                    RunBatch(w, stmt, list, True)
                    ' The return status is always 0 and no RETURNVALUE tokens are written. Output
                    ' parameters therefore never come back to the client, as they would from SQL
                    ' Server.
                    w.WriteByte(TK_RETURNSTATUS)
                    w.WriteInt(0)
                    w.Done(TK_DONEPROC, DONE_FINAL, 0, 0)
                End If
            Else
                w.Error(2812, 1, 16, "Could not find stored procedure '" & If(procName <> "", procName, "#" & procId) & "'.")
                w.Done(TK_DONEPROC, DONE_ERROR, 0, 0)
            End If
            If mClosing Then Exit Do
        Loop
    End Sub

    ''' <summary>Transaction manager request: begin, commit, rollback (to a savepoint), save.</summary>
    Private Sub TransactionRequest(msg As TdsMessage, w As TokenWriter)
        Dim r As New PayloadReader(msg.Data)
        Dim descriptor = r.ReadAllHeaders()
        Dim request = r.ReadUShort()
        Try
            Select Case request
                Case 5
                    Dim iso = r.ReadByte()
                    r.ReadBVarchar()
                    BeginTransaction(w, iso)
                Case 7
                    r.ReadBVarchar()
                    Dim flags = If(r.AtEnd, 0, r.ReadByte())
                    If mTransaction <> 0 Then Exec("COMMIT")
                    w.EnvChangeBytes(9, New Byte() {}, BitConverter.GetBytes(If(mTransaction <> 0, mTransaction, descriptor)))
                    mTransaction = 0
                    If (flags And 1) <> 0 Then
                        Dim iso = r.ReadByte()
                        BeginTransaction(w, iso)
                    End If
                Case 8
                    Dim name = r.ReadBVarchar()
                    Dim flags = If(r.AtEnd, 0, r.ReadByte())
                    If name <> "" AndAlso mTransaction <> 0 Then
                        Exec("ROLLBACK TO SAVEPOINT " & QuoteName(name))
                    Else
                        If mTransaction <> 0 Then Exec("ROLLBACK")
                        w.EnvChangeBytes(10, New Byte() {}, BitConverter.GetBytes(If(mTransaction <> 0, mTransaction, descriptor)))
                        mTransaction = 0
                        If (flags And 1) <> 0 Then
                            Dim iso = r.ReadByte()
                            BeginTransaction(w, iso)
                        End If
                    End If
                Case 9
                    Dim name = r.ReadBVarchar()
                    Exec("SAVEPOINT " & QuoteName(name))
                Case Else
                    w.Error(8509, 1, 16, "The stand-in does not take distributed transactions.")
                    w.Done(TK_DONE, DONE_ERROR, 0, 0)
                    Return
            End Select
            w.Done(TK_DONE, DONE_FINAL, 0, 0)
        Catch ex As PostgresException
            WritePgError(w, ex, "")
            w.Done(TK_DONE, DONE_ERROR, 0, 0)
        End Try
    End Sub

    Private Sub BeginTransaction(w As TokenWriter, isolation As Integer)
        If mTransaction <> 0 Then
            Throw New PostgresException("A transaction is already open on this connection.", "ERROR", "ERROR", "25001")
        End If
        Dim level As String
        Select Case isolation
            ' Snapshot (5) maps to REPEATABLE READ. Read uncommitted (1) falls to READ COMMITTED,
            ' so dirty reads never happen here as they can in SQL Server.
            Case 3, 5 : level = "REPEATABLE READ"
            Case 4 : level = "SERIALIZABLE"
            Case Else : level = "READ COMMITTED"
        End Select
        Exec("BEGIN ISOLATION LEVEL " & level)
        mTxCount += 1
        mTransaction = (CLng(mChannel.Spid) << 32) Or mTxCount
        w.EnvChangeBytes(8, BitConverter.GetBytes(mTransaction), New Byte() {})
    End Sub
End Class
