Imports System.Configuration
Imports System.Globalization
Imports System.Runtime.CompilerServices

''' <summary>
''' Data access for the whole suite: the main connection, queries, SQL fragments and DataTable
''' helpers. DC.Ini must run before any database access.
''' </summary>
Public Module DC

#Region "Connection"

    ''' <summary>Name of the connection string in the program's configuration.</summary>
    Private Const ConnectionStringName As String = "RALDATEC"

    Private mConnectionString As String = ""
    Private mConnection As SqlConnection
    ''' <summary>Server clock minus local clock, measured by Ini_Time.</summary>
    Private mTimeOffset As TimeSpan = TimeSpan.Zero

    ''' <summary>Seconds a batch may run before it is abandoned (reports run long batches).</summary>
    Private Const CommandTimeoutSeconds As Integer = 600

    ''' <summary>
    ''' Reads the connection string named RALDATEC from the program's configuration and creates the
    ''' shared Connection. Every program calls it first, with True.
    ''' </summary>
    Public Sub Ini(Flag As Boolean)
        Dim cs As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(ConnectionStringName)
        If cs Is Nothing OrElse String.IsNullOrEmpty(cs.ConnectionString) Then
            Throw New ConfigurationErrorsException("Connection string """ & ConnectionStringName & """ is missing from the program's configuration.")
        End If
        ' Called again with the same setting, the shared connection (and any transaction on it) stays.
        If mConnection IsNot Nothing AndAlso mConnectionString = cs.ConnectionString Then Return
        mConnectionString = cs.ConnectionString
        If mConnection IsNot Nothing Then mConnection.Close()
        mConnection = New SqlConnection(mConnectionString)
    End Sub

    ''' <summary>Main connection string; runs Ini when nothing has run it yet.</summary>
    Private ReadOnly Property MainConnectionString As String
        Get
            If mConnectionString = "" Then Ini(True)
            Return mConnectionString
        End Get
    End Property

    ''' <summary>
    ''' The one shared connection to the main database. Callers open it, begin transactions on it and
    ''' close it; an Op keeps its transaction on it.
    ''' </summary>
    Public ReadOnly Property Connection As SqlConnection
        Get
            If mConnection Is Nothing Then Ini(True)
            Return mConnection
        End Get
    End Property

    ''' <summary>Closes the shared connection if it is open (ends any transaction left on it).</summary>
    Public Sub CloseConnection()
        If mConnection IsNot Nothing AndAlso mConnection.State <> ConnectionState.Closed Then
            mConnection.Close()
        End If
    End Sub

    ''' <summary>The main connection string with its database switched to DbName.</summary>
    Public Function Get_Connection_DB_String(DbName As String) As String
        Dim b As New SqlConnectionStringBuilder(MainConnectionString)
        If DbName IsNot Nothing AndAlso DbName <> "" Then b.InitialCatalog = DbName
        Return b.ConnectionString
    End Function

    ''' <summary>A new, closed connection to the main database.</summary>
    Friend Function NewConnection() As SqlConnection
        Return New SqlConnection(MainConnectionString)
    End Function

    ''' <summary>A command on Cn, enlisted in T when T is given.</summary>
    Friend Function NewCommand(Sql As String, Cn As SqlConnection, T As SqlTransaction) As SqlCommand
        Dim cmd As New SqlCommand(Sql, Cn)
        cmd.CommandTimeout = CommandTimeoutSeconds
        If T IsNot Nothing Then cmd.Transaction = T
        Return cmd
    End Function

#End Region

#Region "Running SQL"

    ''' <summary>
    ''' Reads every result set of cmd; empty result sets (no columns) are skipped.
    ''' </summary>
    Friend Function ReadAllTables(cmd As SqlCommand) As List(Of DataTable)
        Dim L As New List(Of DataTable)
        Using rd As SqlDataReader = cmd.ExecuteReader()
            Do
                If rd.FieldCount > 0 Then
                    Dim dt As New DataTable()
                    ' Same column names twice (Select *, A.X, B.X) get a suffix instead of failing.
                    For i = 0 To rd.FieldCount - 1
                        Dim n As String = rd.GetName(i)
                        If n = "" Then n = "Column" & (i + 1)
                        Dim u As String = n
                        Dim k As Integer = 1
                        While dt.Columns.Contains(u)
                            u = n & k
                            k += 1
                        End While
                        dt.Columns.Add(u, rd.GetFieldType(i))
                    Next
                    Dim vals(rd.FieldCount - 1) As Object
                    dt.BeginLoadData()
                    While rd.Read()
                        rd.GetValues(vals)
                        dt.LoadDataRow(vals, True)
                    End While
                    dt.EndLoadData()
                    L.Add(dt)
                End If
            Loop While rd.NextResult()
        End Using
        Return L
    End Function

    ''' <summary>Runs Sql and returns its last result set (an empty table when there is none).</summary>
    Friend Function RunTable(Sql As String, Cn As SqlConnection, T As SqlTransaction, Optional Params As List(Of SqlParameter) = Nothing) As DataTable
        Using cmd As SqlCommand = NewCommand(Sql, Cn, T)
            If Params IsNot Nothing Then cmd.Parameters.AddRange(Params.ToArray())
            Dim L = ReadAllTables(cmd)
            If L.Count = 0 Then Return New DataTable()
            Return L(L.Count - 1)
        End Using
    End Function

    Friend Function RunNonQuery(Sql As String, Cn As SqlConnection, T As SqlTransaction, Optional Params As List(Of SqlParameter) = Nothing) As Integer
        Using cmd As SqlCommand = NewCommand(Sql, Cn, T)
            If Params IsNot Nothing Then cmd.Parameters.AddRange(Params.ToArray())
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' Runs Sql on a connection of its own (open and closed here) or, when T is given, inside T.
    ''' </summary>
    Friend Function RunTableMain(Sql As String, T As SqlTransaction, Optional Params As List(Of SqlParameter) = Nothing) As DataTable
        If T IsNot Nothing Then Return RunTable(Sql, T.Connection, T, Params)
        Using cn As SqlConnection = NewConnection()
            cn.Open()
            Return RunTable(Sql, cn, Nothing, Params)
        End Using
    End Function

    Friend Function RunNonQueryMain(Sql As String, T As SqlTransaction, Optional Params As List(Of SqlParameter) = Nothing) As Integer
        If T IsNot Nothing Then Return RunNonQuery(Sql, T.Connection, T, Params)
        Using cn As SqlConnection = NewConnection()
            cn.Open()
            Return RunNonQuery(Sql, cn, Nothing, Params)
        End Using
    End Function

    ''' <summary>
    ''' Runs Sql (often a batch that builds #temp tables and ends with a Select) on a connection of
    ''' its own and returns the last result set; never Nothing. Flag is accepted as the callers pass
    ''' it and changes nothing.
    ''' </summary>
    Public Function GetTable(Sql As String, Optional Flag As Boolean = True) As DataTable
        Return RunTableMain(Sql, Nothing)
    End Function

    ''' <summary>GetTable inside the caller's transaction.</summary>
    Public Function GetTable(T As SqlTransaction, Sql As String) As DataTable
        Return RunTableMain(Sql, T)
    End Function

    ''' <summary>GetTable on a connection the caller opened (and closes) itself.</summary>
    Public Function GetTable(Cn As SqlConnection, Sql As String) As DataTable
        Dim WasClosed As Boolean = (Cn.State = ConnectionState.Closed)
        If WasClosed Then Cn.Open()
        Try
            Return RunTable(Sql, Cn, Nothing)
        Finally
            If WasClosed Then Cn.Close()
        End Try
    End Function

    ''' <summary>GetTable inside transaction T.</summary>
    Public Function T_GetTable(T As SqlTransaction, Sql As String) As DataTable
        Return RunTableMain(Sql, T)
    End Function

    ''' <summary>Every result set of the batch, one table each.</summary>
    Public Function GetDataSet(Sql As String, Flag As Boolean) As DataSet
        Dim ds As New DataSet()
        Using cn As SqlConnection = NewConnection()
            cn.Open()
            Using cmd = NewCommand(Sql, cn, Nothing)
                Dim i As Integer = 0
                For Each dt In ReadAllTables(cmd)
                    dt.TableName = If(i = 0, "Table", "Table" & i)
                    ds.Tables.Add(dt)
                    i += 1
                Next
            End Using
        End Using
        Return ds
    End Function

    ''' <summary>First row of Sql (inside T when given), or Nothing when the result is empty.</summary>
    Public Function GetRow(Sql As String, Optional T As SqlTransaction = Nothing) As DataRow
        Dim dt = RunTableMain(Sql, T)
        If dt.Rows.Count = 0 Then Return Nothing
        Return dt.Rows(0)
    End Function

    Public Function GetRow(T As SqlTransaction, Sql As String) As DataRow
        Return GetRow(Sql, T)
    End Function

    ''' <summary>First row of Sql run inside T, or Nothing.</summary>
    Public Function T_GetRow(T As SqlTransaction, Sql As String) As DataRow
        Return GetRow(Sql, T)
    End Function

    ''' <summary>
    ''' Runs a batch that returns no rows, on its own connection or inside T. Errors are passed to
    ''' the caller (so that a caller's Try can roll back); True on success.
    ''' </summary>
    Public Function ExecuteNonQuery(Sql As String) As Boolean
        RunNonQueryMain(Sql, Nothing)
        Return True
    End Function

    Public Function ExecuteNonQuery(T As SqlTransaction, Sql As String) As Boolean
        RunNonQueryMain(Sql, T)
        Return True
    End Function

    ''' <summary>Runs Sql inside the caller's transaction T.</summary>
    Public Sub T_ExecuteNonQuery(T As SqlTransaction, Sql As String)
        RunNonQueryMain(Sql, T)
    End Sub

    ''' <summary>True when a table (or a #temp table) of that name exists.</summary>
    Public Function Check_Table_Exist(Name As String) As Boolean
        Return Check_Table_Exist(Nothing, Name)
    End Function

    Public Function Check_Table_Exist(T As SqlTransaction, Name As String) As Boolean
        Dim n As String = Name
        If n.StartsWith("#") Then n = "tempdb.." & n
        Dim P As New List(Of SqlParameter) From {New SqlParameter("@Name", n)}
        Dim dt = RunTableMain("Select Case When OBJECT_ID(@Name) Is Null Then 0 Else 1 End As E", T, P)
        Return dt.Rows.Count > 0 AndAlso CInt(dt.Rows(0)(0)) = 1
    End Function

#End Region

#Region "Insert / Update"

    ''' <summary>Splits a comma list (tabs, spaces and empty entries are dropped).</summary>
    Friend Function SplitList(S As String) As List(Of String)
        Dim L As New List(Of String)
        If S Is Nothing Then Return L
        For Each p In S.Split(","c)
            Dim t As String = p.Replace(vbTab, "").Replace(vbCr, "").Replace(vbLf, "").Trim()
            If t <> "" Then L.Add(t)
        Next
        Return L
    End Function

    ''' <summary>Values argument as an array: an Object() as it is, a scalar as one value.</summary>
    Friend Function ValueArray(Values As Object) As Object()
        If TypeOf Values Is Object() Then Return DirectCast(Values, Object())
        If TypeOf Values Is Array AndAlso Not TypeOf Values Is Byte() Then
            Dim a As Array = DirectCast(Values, Array)
            Dim r(a.Length - 1) As Object
            For i = 0 To a.Length - 1
                r(i) = a.GetValue(i)
            Next
            Return r
        End If
        Return New Object() {Values}
    End Function

    ''' <summary>A field name as written in SQL: bracketed unless the caller already did.</summary>
    Friend Function QuoteName(F As String) As String
        If F.StartsWith("[") Then Return F
        Return "[" & F & "]"
    End Function

    ''' <summary>The table, qualified with DbName when one is given.</summary>
    Friend Function TableIn(Table As String, DbName As String) As String
        If DbName Is Nothing OrElse DbName = "" Then Return Table
        Return "[" & DbName & "].dbo." & Table
    End Function

    ''' <summary>
    ''' The SQL text for value i: an Exp stays raw SQL, anything else becomes a parameter
    ''' (Nothing and DBNull are NULL).
    ''' </summary>
    Friend Function ValueSql(V As Object, P As List(Of SqlParameter)) As String
        If TypeOf V Is Exp Then Return DirectCast(V, Exp).Sql
        Dim name As String = "@p" & P.Count
        Dim prm As New SqlParameter(name, If(V Is Nothing, DBNull.Value, V))
        If V IsNot Nothing AndAlso V.GetType().IsEnum Then prm.Value = Convert.ToInt64(V)
        If TypeOf V Is Date Then
            prm.SqlDbType = SqlDbType.DateTime
            ' Dates outside SQL Server's datetime range (Date.MinValue of unset fields) are NULL.
            If CDate(V) < #1/1/1753# Then prm.Value = DBNull.Value
        End If
        If TypeOf V Is String Then
            prm.SqlDbType = SqlDbType.NVarChar
            prm.Size = Math.Max(1, CStr(V).Length)
        End If
        P.Add(prm)
        Return name
    End Function

    ''' <summary>Insert statement text returning the new identity as its last result.</summary>
    Friend Function BuildInsert(Table As String, Fields As List(Of String), Values() As Object, P As List(Of SqlParameter)) As String
        If Fields.Count <> Values.Length Then
            Throw New ArgumentException("Insert " & Table & ": " & Fields.Count & " fields but " & Values.Length & " values.")
        End If
        Dim f As New List(Of String)
        Dim v As New List(Of String)
        For i = 0 To Fields.Count - 1
            f.Add(QuoteName(Fields(i)))
            v.Add(ValueSql(Values(i), P))
        Next
        Return "Insert Into " & Table & " (" & String.Join(",", f) & ") Values (" & String.Join(",", v) & "); Select SCOPE_IDENTITY() As ID"
    End Function

    ''' <summary>Update statement text; Where is a full clause ("Where ...").</summary>
    Friend Function BuildUpdate(Table As String, Fields As List(Of String), Values() As Object, Where As String, P As List(Of SqlParameter)) As String
        ' {Nothing} or an empty array for several fields sets them all to NULL.
        If Values.Length <> Fields.Count Then
            If Values.Length <= 1 AndAlso (Values.Length = 0 OrElse Values(0) Is Nothing) Then
                Values = New Object(Fields.Count - 1) {}
            Else
                Throw New ArgumentException("Update " & Table & ": " & Fields.Count & " fields but " & Values.Length & " values.")
            End If
        End If
        Dim s As New List(Of String)
        For i = 0 To Fields.Count - 1
            s.Add(QuoteName(Fields(i)) & "=" & ValueSql(Values(i), P))
        Next
        Return "Update " & Table & " Set " & String.Join(",", s) & " " & Where
    End Function

    ''' <summary>"Where KeyCol=@k" with the key as a parameter.</summary>
    Friend Function KeyWhere(KeyCol As String, KeyValue As Object, P As List(Of SqlParameter)) As String
        Return "Where " & QuoteName(KeyCol) & "=" & ValueSql(KeyValue, P)
    End Function

    ''' <summary>A where clause as the callers write it, with the word Where added when missing.</summary>
    Friend Function WhereClause(Where As String) As String
        Dim w As String = If(Where, "").Trim()
        If w = "" Then Return ""
        If w.StartsWith("where ", StringComparison.OrdinalIgnoreCase) Then Return " " & w
        Return " Where " & w
    End Function

    ''' <summary>Identity returned by an insert batch as Long (0 when the table has none).</summary>
    Friend Function IdentityOf(dt As DataTable) As Long
        If dt.Rows.Count = 0 OrElse dt.Columns.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return 0
        Return CLng(dt.Rows(0)(0))
    End Function

    ''' <summary>
    ''' Inserts the paired Fields/Values into Table and returns the identity of the new row. Values are
    ''' parameters; an Exp is raw SQL. IDCol names the identity column.
    ''' </summary>
    Public Function Insert(Table As String, Fields As String, Values() As Object, IDCol As String) As Long
        Return Insert(CType(Nothing, SqlTransaction), Table, Fields, Values, IDCol)
    End Function

    Public Function Insert(Table As String, Fields() As String, Values() As Object, IDCol As String) As Long
        Return Insert(Table, String.Join(",", Fields), Values, IDCol)
    End Function

    Public Function Insert(T As SqlTransaction, Table As String, Fields As String, Values() As Object, IDCol As String) As Long
        Dim P As New List(Of SqlParameter)
        Dim Sql As String = BuildInsert(Table, SplitList(Fields), Values, P)
        Return IdentityOf(RunTableMain(Sql, T, P))
    End Function

    ''' <summary>
    ''' Values written one by one after the field list; the last argument, a String, is the ID column.
    ''' </summary>
    Public Function Insert(Table As String, Fields As String, ParamArray ValuesThenIDCol() As Object) As Long
        If ValuesThenIDCol Is Nothing OrElse ValuesThenIDCol.Length < 2 Then
            Throw New ArgumentException("Insert " & Table & ": values and an ID column are required.")
        End If
        Dim n As Integer = ValuesThenIDCol.Length - 1
        Dim V(n - 1) As Object
        Array.Copy(ValuesThenIDCol, V, n)
        Return Insert(Table, Fields, V, CStr(ValuesThenIDCol(n)))
    End Function

    ''' <summary>
    ''' Updates the paired Fields/Values of Table. WhereClause is a full clause beginning with Where.
    ''' </summary>
    Public Sub Update(Table As String, Fields As String, Values() As Object, WhereClause As String)
        Update(CType(Nothing, SqlTransaction), Table, Fields, Values, WhereClause)
    End Sub

    Public Sub Update(Table As String, Fields As String, Values() As Object, KeyCol As String, KeyValue As Object)
        Update(CType(Nothing, SqlTransaction), Table, Fields, Values, KeyCol, KeyValue)
    End Sub

    Public Sub Update(T As SqlTransaction, Table As String, Fields As String, Values() As Object, WhereClause As String)
        Dim P As New List(Of SqlParameter)
        Dim Sql As String = BuildUpdate(Table, SplitList(Fields), Values, DC.WhereClause(WhereClause), P)
        RunNonQueryMain(Sql, T, P)
    End Sub

    Public Sub Update(T As SqlTransaction, Table As String, Fields As String, Values() As Object, KeyCol As String, KeyValue As Object)
        Dim P As New List(Of SqlParameter)
        Dim Sql As String = BuildUpdate(Table, SplitList(Fields), Values, "", P)
        Sql &= KeyWhere(KeyCol, KeyValue, P)
        RunNonQueryMain(Sql, T, P)
    End Sub

#End Region

#Region "Values"

    ''' <summary>Value, or DefaultValue when Value is Nothing or DBNull.</summary>
    Public Function Isnull(Value As Object, DefaultValue As Object) As Object
        If Value Is Nothing OrElse IsDBNull(Value) Then Return DefaultValue
        Return Value
    End Function

    ''' <summary>CStr(V), or "" for Nothing/DBNull.</summary>
    Public Function NotNull(V As Object) As String
        If V Is Nothing OrElse IsDBNull(V) Then Return ""
        Return CStr(V)
    End Function

    Private Function IsNullValue(V As Object) As Boolean
        Return V Is Nothing OrElse IsDBNull(V)
    End Function

    ''' <summary>Sum that skips null operands; DBNull when every operand is null.</summary>
    Public Function PlusNullable(ParamArray Values() As Object) As Object
        Dim Has As Boolean = False
        Dim S As Decimal = 0
        For Each v In Values
            If Not IsNullValue(v) Then
                S += CDec(v)
                Has = True
            End If
        Next
        If Not Has Then Return DBNull.Value
        Return S
    End Function

    ''' <summary>A - B with nulls skipped; DBNull when both are null.</summary>
    Public Function MinusNullable(A As Object, B As Object) As Object
        If IsNullValue(A) AndAlso IsNullValue(B) Then Return DBNull.Value
        Return CDec(Isnull(A, 0D)) - CDec(Isnull(B, 0D))
    End Function

    ''' <summary>V * Factor; DBNull when V is null.</summary>
    Public Function MutitudeNullable(V As Object, Factor As Decimal) As Object
        If IsNullValue(V) Then Return DBNull.Value
        Return CDec(V) * Factor
    End Function

    Private Function RoundNullable(V As Object, Digits As Integer) As Object
        If IsNullValue(V) Then Return DBNull.Value
        If TypeOf V Is String AndAlso CStr(V).Trim() = "" Then Return DBNull.Value
        Return Math.Round(CDec(V), Digits, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>Rounded to a whole number; DBNull stays DBNull.</summary>
    Public Function FormatDot0(V As Object) As Object
        Return RoundNullable(V, 0)
    End Function

    ''' <summary>Rounded to 2 decimals; DBNull stays DBNull.</summary>
    Public Function FormatDot2(V As Object) As Object
        Return RoundNullable(V, 2)
    End Function

    ''' <summary>Rounded to 4 decimals; DBNull stays DBNull.</summary>
    Public Function FormatDot4(V As Object) As Object
        Return RoundNullable(V, 4)
    End Function

    ''' <summary>Rounded to 10 decimals (prices); null is 0.</summary>
    Public Function FormatDot10(V As Object) As Decimal
        If IsNullValue(V) Then Return 0D
        Return Math.Round(CDec(V), 10, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>True when Value equals any of the candidates.</summary>
    Public Function Equals_Any(Value As Object, ParamArray Candidates() As Object) As Boolean
        For Each c In Candidates
            If IsNullValue(Value) OrElse IsNullValue(c) Then
                If IsNullValue(Value) AndAlso IsNullValue(c) Then Return True
                Continue For
            End If
            Try
                If Value = c Then Return True
            Catch ex As InvalidCastException
            End Try
        Next
        Return False
    End Function

#End Region

#Region "SQL fragments"

    ''' <summary>S made safe for use inside a single-quoted SQL string (quotes doubled).</summary>
    Public Function Y(S As Object) As String
        If IsNullValue(S) Then Return ""
        Return CStr(S).Replace("'", "''")
    End Function

    ''' <summary>S as a quoted SQL string literal.</summary>
    Public Function Str_Y(S As String) As String
        Return "'" & Y(S) & "'"
    End Function

    ''' <summary>A quoted SQL date-time literal, '2019-05-20 00:00:00'.</summary>
    Public Function Date_Y(D As Date) As String
        Return "'" & Date_To_SQL_String(D) & "'"
    End Function

    ''' <summary>Unquoted date-time text, yyyy-MM-dd HH:mm:ss.</summary>
    Public Function Date_To_SQL_String(D As Date) As String
        Return D.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Unquoted date text, yyyy-MM-dd.</summary>
    Public Function Date_To_Short_String(D As Date) As String
        Return D.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A literal of V for SQL text: numbers as they are, anything else quoted.</summary>
    Private Function SqlLiteral(V As Object) As String
        If IsNullValue(V) Then Return "Null"
        If TypeOf V Is Date Then Return Date_Y(CDate(V))
        If TypeOf V Is Boolean Then Return If(CBool(V), "1", "0")
        If V.GetType().IsEnum Then Return Convert.ToInt64(V).ToString(CultureInfo.InvariantCulture)
        If IsNumericType(V) Then Return Convert.ToDecimal(V).ToString(CultureInfo.InvariantCulture)
        Return "'" & Y(V) & "'"
    End Function

    ''' <summary>"(1,2,3)" for an In clause; an empty list gives "(-1)", which matches no ID.</summary>
    Public Function SQL_Get_List_For_In(IDs As List(Of Long)) As String
        If IDs Is Nothing OrElse IDs.Count = 0 Then Return "(-1)"
        Return "(" & String.Join(",", IDs.Select(Function(x) x.ToString(CultureInfo.InvariantCulture))) & ")"
    End Function

    ''' <summary>"(v1,v2,...)" of a column's non-null values, for an In clause.</summary>
    Public Function SQL_Get_List(dt As DataTable, Col As String) As String
        Dim rows(dt.Rows.Count - 1) As DataRow
        dt.Rows.CopyTo(rows, 0)
        Return SQL_Get_List(rows, Col)
    End Function

    Public Function SQL_Get_List(Rows() As DataRow, Col As String) As String
        Dim L As New List(Of String)
        Dim seen As New HashSet(Of String)
        For Each r In Rows
            If r.RowState = DataRowState.Deleted Then Continue For
            Dim v = r(Col)
            If IsNullValue(v) Then Continue For
            Dim s As String = SqlLiteral(v)
            If seen.Add(s) Then L.Add(s)
        Next
        If L.Count = 0 Then Return "(Null)"
        Return "(" & String.Join(",", L) & ")"
    End Function

    ''' <summary>" Inner Join T2 On T1.Col=T2.Col ".</summary>
    Public Function Join(T1 As String, T2 As String, Col As String) As String
        Return Join(T1, T2, Col, Col)
    End Function

    ''' <summary>" Inner Join T2 On T1.Col1=T2.Col2 ".</summary>
    Public Function Join(T1 As String, T2 As String, Col1 As String, Col2 As String) As String
        Return " Inner Join " & T2 & " On " & T1 & "." & Col1 & "=" & T2 & "." & Col2 & " "
    End Function

    ''' <summary>Join written as one comma string "T1,T2,Col".</summary>
    Public Function Join(Spec As String) As String
        Dim p = SplitList(Spec)
        If p.Count = 4 Then Return Join(p(0), p(1), p(2), p(3))
        If p.Count <> 3 Then Throw New ArgumentException("Join needs ""Table1,Table2,Column"": " & Spec)
        Return Join(p(0), p(1), p(2))
    End Function

    ''' <summary>" Left Join T2 On T1.Col=T2.Col ".</summary>
    Public Function LeftJoin(T1 As String, T2 As String, Col As String) As String
        Return LeftJoin(T1, T2, Col, Col)
    End Function

    ''' <summary>" Left Join T2 On T1.Col1=T2.Col2 ".</summary>
    Public Function LeftJoin(T1 As String, T2 As String, Col1 As String, Col2 As String) As String
        Return " Left Join " & T2 & " On " & T1 & "." & Col1 & "=" & T2 & "." & Col2 & " "
    End Function

    ''' <summary>Drops the session temp table Name (with its #) when it exists.</summary>
    Public Function GetTempTable(Name As String) As String
        Return " if object_id('tempdb.." & Name & "') is not null drop table " & Name & "; "
    End Function

    ''' <summary>Name of the first table after From in Sql.</summary>
    Public Function Get_MainTable_From_SQL(Sql As String) As String
        Dim m = Text.RegularExpressions.Regex.Match(Sql, "\bfrom\s+(\[[^\]]+\]|[\w\.#]+)", Text.RegularExpressions.RegexOptions.IgnoreCase)
        If Not m.Success Then Return ""
        Return m.Groups(1).Value.Trim("["c, "]"c)
    End Function

    ''' <summary>Names of the tables after Join in Sql, in order.</summary>
    Public Function Get_JoinTable_From_SQL(Sql As String) As List(Of String)
        Dim L As New List(Of String)
        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(Sql, "\bjoin\s+(\[[^\]]+\]|[\w\.#]+)", Text.RegularExpressions.RegexOptions.IgnoreCase)
            L.Add(m.Groups(1).Value.Trim("["c, "]"c))
        Next
        Return L
    End Function

    ''' <summary>
    ''' Search predicate from free text: the words of Filter (split on spaces) are ANDed; each word
    ''' matches any text column (Like), any ID column (= when the word is a whole number) or any
    ''' date column (the day, when the word is a date). An empty filter gives "1=1".
    ''' </summary>
    Public Function SQL_MakeUp_Multi_Filter(TextCols As String, IDCols As String, Filter As String) As String
        Return MakeFilter(SplitList(TextCols), SplitList(IDCols), New List(Of String), Words(Filter), False)
    End Function

    Public Function SQL_MakeUp_Multi_Filter(TextCols As String, IDCols As String, DateCols As String, Filter As String) As String
        Return MakeFilter(SplitList(TextCols), SplitList(IDCols), SplitList(DateCols), Words(Filter), False)
    End Function

    ''' <summary>Text columns as a comma list, words given one by one.</summary>
    Public Function SQL_MakeUp_Multi_Filter(TextCols As String, Words() As String) As String
        Return MakeFilter(SplitList(TextCols), New List(Of String), New List(Of String), CleanWords(Words), False)
    End Function

    ''' <summary>As SQL_MakeUp_Multi_Filter, but each word must equal a text column exactly.</summary>
    Public Function SQL_MakeUp_Multi_Filter_Precise(TextCols As String, IDCols As String, Filter As String) As String
        Return MakeFilter(SplitList(TextCols), SplitList(IDCols), New List(Of String), Words(Filter), True)
    End Function

    Public Function SQL_MakeUp_Multi_Filter_Precise(Cols() As String, Words() As String) As String
        Return MakeFilter(SplitList(String.Join(",", Cols)), New List(Of String), New List(Of String), CleanWords(Words), True)
    End Function

    Private Function Words(Filter As String) As List(Of String)
        Dim f As String = If(Filter, "").Replace("　", " ").Replace(vbTab, " ")
        Return CleanWords(f.Split(" "c))
    End Function

    Private Function CleanWords(W() As String) As List(Of String)
        Dim L As New List(Of String)
        If W Is Nothing Then Return L
        For Each s In W
            If s IsNot Nothing AndAlso s.Trim() <> "" Then L.Add(s.Trim())
        Next
        Return L
    End Function

    Private Function MakeFilter(TextCols As List(Of String), IDCols As List(Of String), DateCols As List(Of String), W As List(Of String), Precise As Boolean) As String
        If W.Count = 0 Then Return " 1=1 "
        Dim groups As New List(Of String)
        For Each word In W
            Dim ors As New List(Of String)
            Dim esc As String = Y(word)
            For Each c In TextCols
                If Precise Then
                    ors.Add(c & "='" & esc & "'")
                Else
                    ors.Add(c & " Like '%" & esc.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%'")
                End If
            Next
            Dim n As Long
            If Long.TryParse(word, NumberStyles.Integer, CultureInfo.InvariantCulture, n) Then
                For Each c In IDCols
                    ors.Add(c & "=" & n.ToString(CultureInfo.InvariantCulture))
                Next
            End If
            Dim d As Date
            If DateCols.Count > 0 AndAlso Date.TryParse(word, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
                For Each c In DateCols
                    ors.Add("(" & c & ">=" & Date_Y(d.Date) & " And " & c & "<" & Date_Y(d.Date.AddDays(1)) & ")")
                Next
            End If
            If ors.Count = 0 Then ors.Add("1=0")
            groups.Add("(" & String.Join(" Or ", ors) & ")")
        Next
        Return " (" & String.Join(" And ", groups) & ") "
    End Function

#End Region

#Region "Dates"

    ''' <summary>Measures the server clock against the local clock once; Get_Db_Now_ByLocal uses it.</summary>
    Public Sub Ini_Time()
        Dim t0 As Date = Now
        Dim server As Date = Get_Db_Now()
        Dim t1 As Date = Now
        ' The server read the clock about halfway through the round trip.
        mTimeOffset = server - t0.AddTicks((t1 - t0).Ticks \ 2)
    End Sub

    ''' <summary>The database server's clock.</summary>
    Public Function Get_Db_Now() As Date
        Return CDate(RunTableMain("Select GETDATE() As N", Nothing).Rows(0)(0))
    End Function

    ''' <summary>The server's date (time part zero).</summary>
    Public Function Get_Db_Today() As Date
        Return Get_Db_Now().Date
    End Function

    ''' <summary>
    ''' The server's date (time part zero). A function, not a property: a property would reserve the
    ''' name get_Db_Today, which Get_Db_Today needs; callers write it without parentheses.
    ''' </summary>
    Public Function Db_Today() As Date
        Return Get_Db_Today()
    End Function

    ''' <summary>
    ''' The server's clock without a round trip: local time plus the offset Ini_Time measured (none
    ''' measured yet means local time).
    ''' </summary>
    Public Function Get_Db_Now_ByLocal() As Date
        Return Now.Add(mTimeOffset)
    End Function

    ''' <summary>Year of the month before D.</summary>
    Public Function GetLM_Ye(D As Date) As Integer
        Return D.AddMonths(-1).Year
    End Function

    Public Function GetLM_Ye(Y As Integer, M As Integer) As Integer
        Return If(M <= 1, Y - 1, Y)
    End Function

    ''' <summary>Month number of the month before D.</summary>
    Public Function GetLM_Mo(D As Date) As Integer
        Return D.AddMonths(-1).Month
    End Function

    Public Function GetLM_Mo(Y As Integer, M As Integer) As Integer
        Return If(M <= 1, 12, M - 1)
    End Function

    ''' <summary>Year of the month after Y/M.</summary>
    Public Function GetNM_Ye(Y As Integer, M As Integer) As Integer
        Return If(M >= 12, Y + 1, Y)
    End Function

    ''' <summary>Month after M.</summary>
    Public Function GetNM_Mo(Y As Integer, M As Integer) As Integer
        Return If(M >= 12, 1, M + 1)
    End Function

    ''' <summary>First day (00:00) of D's month.</summary>
    Public Function GetMonth_FirstDay(D As Date) As Date
        Return New Date(D.Year, D.Month, 1)
    End Function

    ''' <summary>Last day of D's month (date only).</summary>
    Public Function GetMonth_LastDay(D As Date) As Date
        Return New Date(D.Year, D.Month, 1).AddMonths(1).AddDays(-1)
    End Function

    ''' <summary>True when [S1,E1] and [S2,E2] overlap.</summary>
    Public Function Date_Crossing(S1 As Date, E1 As Date, S2 As Date, E2 As Date) As Boolean
        Return S1 <= E2 AndAlso S2 <= E1
    End Function

    ''' <summary>One-character Chinese weekday name.</summary>
    Public Function Get_WeekDay_Chinese_BriefName(D As Date) As String
        Return "日一二三四五六".Substring(CInt(D.DayOfWeek), 1)
    End Function

    ''' <summary>Limits the picker to today plus or minus Span.</summary>
    Public Sub Confine_Date_Control(dtp As DateTimePicker, Span As TimeSpan)
        Dim today As Date = Get_Db_Now_ByLocal().Date
        dtp.MinDate = today.Subtract(Span)
        dtp.MaxDate = today.Add(Span).AddDays(1).AddSeconds(-1)
    End Sub

#End Region

#Region "Text"

    ''' <summary>Full-width characters (Ａ，　１) to their half-width forms.</summary>
    Public Function Convert_Full_Half_Char(S As String) As String
        If S Is Nothing Then Return ""
        Dim c() As Char = S.ToCharArray()
        For i = 0 To c.Length - 1
            Dim n As Integer = AscW(c(i))
            If n = &H3000 Then
                c(i) = " "c
            ElseIf n >= &HFF01 AndAlso n <= &HFF5E Then
                c(i) = ChrW(n - &HFEE0)
            End If
        Next
        Return New String(c)
    End Function

    ''' <summary>Joins the items with commas.</summary>
    Public Function LinkUpString(Items() As String) As String
        If Items Is Nothing Then Return ""
        Return String.Join(",", Items)
    End Function

    Public Function LinkUpString(Items As List(Of Long)) As String
        If Items Is Nothing Then Return ""
        Return String.Join(",", Items.Select(Function(x) x.ToString(CultureInfo.InvariantCulture)))
    End Function

    ''' <summary>Joins the items with commas, leaving out ExceptItem (an insert's ID column).</summary>
    Public Function LinkUpString(Items As List(Of String), ExceptItem As String) As String
        If Items Is Nothing Then Return ""
        Return String.Join(",", Items.Where(Function(x) Not String.Equals(x, ExceptItem, StringComparison.OrdinalIgnoreCase)))
    End Function

    ''' <summary>Joins property PropertyName of every item with commas.</summary>
    Public Function LinkUpString(Of T)(Items As List(Of T), PropertyName As String) As String
        If Items Is Nothing Then Return ""
        Dim L As New List(Of String)
        For Each it In Items
            L.Add(NotNull(CallByName(it, PropertyName, CallType.Get)))
        Next
        Return String.Join(",", L)
    End Function

    ''' <summary>Joins column Col of dt with Separator.</summary>
    Public Function LinkUpString(dt As DataTable, Col As String, Separator As String) As String
        Dim L As New List(Of String)
        For Each r As DataRow In dt.Rows
            If r.RowState = DataRowState.Deleted Then Continue For
            L.Add(NotNull(r(Col)))
        Next
        Return String.Join(Separator, L)
    End Function

    ''' <summary>BinaryFormatter image of Obj, GZip-compressed.</summary>
    Public Function GetBinaryFormatData_And_Compress(Obj As Object) As Byte()
        Using ms As New IO.MemoryStream()
            Using gz As New IO.Compression.GZipStream(ms, IO.Compression.CompressionMode.Compress, True)
                Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                bf.Serialize(gz, Obj)
            End Using
            Return ms.ToArray()
        End Using
    End Function

#End Region

#Region "Late-bound calls"

    ''' <summary>Calls function (or property getter) Name on Target with Args, resolved at run time.</summary>
    Public Function Exe_Func(Target As Object, Name As String, ParamArray Args() As Object) As Object
        Return Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(Target, Nothing, Name, If(Args, New Object() {}), Nothing, Nothing, Nothing)
    End Function

    ''' <summary>Calls Sub Name on Target with Args, resolved at run time.</summary>
    Public Sub Exe_Sub(Target As Object, Name As String, ParamArray Args() As Object)
        Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateCall(Target, Nothing, Name, If(Args, New Object() {}), Nothing, Nothing, Nothing, True)
    End Sub

#End Region

#Region "Alias (display names of fields)"

    ''' <summary>
    ''' Display alias of Field in Table. No alias dictionary is kept anywhere (every IniFieldAlias is
    ''' empty), so the field name is its own display name; TSL_R inverts this exactly.
    ''' </summary>
    Public Function TSL(Table As String, Field As String) As String
        Return Field
    End Function

    ''' <summary>TSL of each field of a comma list, joined with commas.</summary>
    Public Function TSL_Many(Table As String, Fields As String) As String
        Return String.Join(",", SplitList(Fields).Select(Function(f) TSL(Table, f)))
    End Function

    ''' <summary>Field name of "Table.Alias" (the inverse of TSL).</summary>
    Public Function TSL_R(TableDotAlias As String) As String
        Dim s As String = If(TableDotAlias, "")
        Dim i As Integer = s.IndexOf("."c)
        If i < 0 Then Return s
        Return s.Substring(i + 1)
    End Function

    ''' <summary>
    ''' Runs Select Fields From Table JoinClause Where ... Order By ... and names each result column
    ''' by its TSL alias (columns written "x As alias" keep theirs).
    ''' </summary>
    Public Function Query_Alias(Table As String, Fields As String, JoinClause As String, Where As String, Optional OrderBy As String = "") As DataTable
        Dim Sql As String = "Select " & If(Fields Is Nothing OrElse Fields.Trim() = "", "*", Fields) & " From " & Table & " " & If(JoinClause, "")
        Sql &= DC.WhereClause(Where)
        If OrderBy IsNot Nothing AndAlso OrderBy.Trim() <> "" Then Sql &= " Order By " & OrderBy
        Dim dt = GetTable(Sql, True)
        For Each c As DataColumn In dt.Columns
            Dim a As String = TSL(Table, c.ColumnName)
            If a <> c.ColumnName AndAlso Not dt.Columns.Contains(a) Then c.ColumnName = a
        Next
        Return dt
    End Function

#End Region

#Region "DataTable lookups (Find_In_Table family)"

    Private Function IsNumericType(V As Object) As Boolean
        Select Case Type.GetTypeCode(V.GetType())
            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                 TypeCode.Int64, TypeCode.UInt64, TypeCode.Decimal, TypeCode.Double, TypeCode.Single
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' A comparable key text for one value: numbers by value (5 = 5L = 5.00D), dates by ticks,
    ''' strings case-insensitively (as DataTable.Select compares), a numeric string against a
    ''' numeric column by value.
    ''' </summary>
    Private Function KeyText(V As Object, ColType As Type) As String
        If IsNullValue(V) Then Return ChrW(0)
        If V.GetType().IsEnum Then V = Convert.ToInt64(V)
        If TypeOf V Is Date Then Return "D" & CDate(V).Ticks
        If TypeOf V Is Boolean Then Return If(CBool(V), "N1", "N0")
        If IsNumericType(V) Then
            Try
                Return "N" & Convert.ToDecimal(V).ToString("G29", CultureInfo.InvariantCulture)
            Catch ex As OverflowException
                Return "N" & Convert.ToDouble(V).ToString("R", CultureInfo.InvariantCulture)
            End Try
        End If
        Dim s As String = V.ToString()
        If ColType IsNot Nothing AndAlso ColType IsNot GetType(String) Then
            Dim d As Decimal
            If Decimal.TryParse(s.Trim(), NumberStyles.Any, CultureInfo.InvariantCulture, d) Then Return "N" & d.ToString("G29", CultureInfo.InvariantCulture)
            If ColType Is GetType(Boolean) Then
                Dim b As Boolean
                If Boolean.TryParse(s.Trim(), b) Then Return If(b, "N1", "N0")
            End If
            If ColType Is GetType(Date) Then
                Dim dd As Date
                If Date.TryParse(s, dd) Then Return "D" & dd.Ticks
            End If
        End If
        Return "S" & s.ToUpperInvariant()
    End Function

    ''' <summary>The rows of one table grouped by one list of key columns, kept until the table changes.</summary>
    Private Class RowIndex
        Public Cols As DataColumn()
        Public Map As New Dictionary(Of String, List(Of DataRow))(StringComparer.Ordinal)
    End Class

    Private Class TableIndexes
        Public ByCols As New Dictionary(Of String, RowIndex)(StringComparer.OrdinalIgnoreCase)
    End Class

    Private ReadOnly mIndexes As New ConditionalWeakTable(Of DataTable, TableIndexes)

    Private Sub Table_Changed(sender As Object, e As EventArgs)
        Dim ti As TableIndexes = Nothing
        If mIndexes.TryGetValue(DirectCast(sender, DataTable), ti) Then ti.ByCols.Clear()
    End Sub

    Private Function JoinKey(Parts As IEnumerable(Of String)) As String
        Return String.Join(ChrW(1), Parts)
    End Function

    Private Function GetIndex(dt As DataTable, KeyCols As String) As RowIndex
        Dim ti As TableIndexes = Nothing
        SyncLock mIndexes
            If Not mIndexes.TryGetValue(dt, ti) Then
                ti = New TableIndexes()
                mIndexes.Add(dt, ti)
                ' Any change to the table drops its indexes; the next lookup builds them again.
                AddHandler dt.RowChanged, AddressOf Table_Changed
                AddHandler dt.RowDeleted, AddressOf Table_Changed
                AddHandler dt.ColumnChanged, AddressOf Table_Changed
                AddHandler dt.TableCleared, AddressOf Table_Changed
                AddHandler dt.Columns.CollectionChanged, Sub(s, e) Table_Changed(dt, e)
            End If
        End SyncLock
        Dim ix As RowIndex = Nothing
        If ti.ByCols.TryGetValue(KeyCols, ix) Then Return ix
        ix = New RowIndex()
        Dim names = SplitList(KeyCols)
        ix.Cols = names.Select(Function(n)
                                   If Not dt.Columns.Contains(n) Then Throw New ArgumentException("Column " & n & " is not in table " & dt.TableName & ".")
                                   Return dt.Columns(n)
                               End Function).ToArray()
        For Each r As DataRow In dt.Rows
            If r.RowState = DataRowState.Deleted OrElse r.RowState = DataRowState.Detached Then Continue For
            Dim k = JoinKey(ix.Cols.Select(Function(c) KeyText(r(c), c.DataType)))
            Dim L As List(Of DataRow) = Nothing
            If Not ix.Map.TryGetValue(k, L) Then
                L = New List(Of DataRow)
                ix.Map.Add(k, L)
            End If
            L.Add(r)
        Next
        ti.ByCols(KeyCols) = ix
        Return ix
    End Function

    ''' <summary>Key values as an array: an array (an Object() or one typed as {CF_ID, PS_ID} of Integers) as its items, a scalar as one value.</summary>
    Private Function KeyArray(KeyValues As Object) As Object()
        If TypeOf KeyValues Is Object() Then Return DirectCast(KeyValues, Object())
        If TypeOf KeyValues Is Array Then Return DirectCast(KeyValues, Array).Cast(Of Object)().ToArray()
        Return New Object() {KeyValues}
    End Function

    ''' <summary>Rows of dt whose key columns equal the values (an empty list when none).</summary>
    Private Function FindRows(dt As DataTable, KeyCols As String, Values() As Object) As List(Of DataRow)
        If dt Is Nothing Then Return New List(Of DataRow)
        Dim ix = GetIndex(dt, KeyCols)
        If Values.Length <> ix.Cols.Length Then
            Throw New ArgumentException("Find_In_Table: " & ix.Cols.Length & " key columns (" & KeyCols & ") but " & Values.Length & " values.")
        End If
        Dim parts(Values.Length - 1) As String
        For i = 0 To Values.Length - 1
            parts(i) = KeyText(Values(i), ix.Cols(i).DataType)
        Next
        Dim L As List(Of DataRow) = Nothing
        If ix.Map.TryGetValue(JoinKey(parts), L) Then Return L
        Return New List(Of DataRow)
    End Function

    ''' <summary>
    ''' ReturnCol of the first row whose KeyCols (a comma list) equal KeyValues (an Object() or one
    ''' value); DBNull.Value when no row matches.
    ''' </summary>
    Public Function Find_In_Table(dt As DataTable, KeyCols As String, KeyValues As Object, ReturnCol As String) As Object
        Dim L = FindRows(dt, KeyCols, KeyArray(KeyValues))
        If L.Count = 0 Then Return DBNull.Value
        Return L(0)(ReturnCol)
    End Function

    Public Function Find_In_Table(dt As DataTable, KeyCols As String, V1 As Object, V2 As Object, ReturnCol As String) As Object
        Return Find_In_Table(dt, KeyCols, New Object() {V1, V2}, ReturnCol)
    End Function

    Public Function Find_In_Table(dt As DataTable, KeyCols As String, V1 As Object, V2 As Object, V3 As Object, ReturnCol As String) As Object
        Return Find_In_Table(dt, KeyCols, New Object() {V1, V2, V3}, ReturnCol)
    End Function

    ''' <summary>Find_In_Table as a number: 0 when no row matches or the cell is null.</summary>
    Public Function Find_In_Table_Qty(dt As DataTable, KeyCols As String, KeyValues As Object, ReturnCol As String) As Decimal
        Return CDec(Isnull(Find_In_Table(dt, KeyCols, KeyValues, ReturnCol), 0D))
    End Function

    ''' <summary>The first matching row, or Nothing.</summary>
    Public Function Find_In_Table_First_Row(dt As DataTable, KeyCols As String, KeyValues As Object) As DataRow
        Dim L = FindRows(dt, KeyCols, KeyArray(KeyValues))
        If L.Count = 0 Then Return Nothing
        Return L(0)
    End Function

    Public Function Find_In_Table_First_Row(dt As DataTable, KeyCols As String, V1 As Object, V2 As Object) As DataRow
        Return Find_In_Table_First_Row(dt, KeyCols, New Object() {V1, V2})
    End Function

    Public Function Find_In_Table_First_Row(dt As DataTable, KeyCols As String, V1 As Object, V2 As Object, V3 As Object) As DataRow
        Return Find_In_Table_First_Row(dt, KeyCols, New Object() {V1, V2, V3})
    End Function

    ''' <summary>True when a row matches.</summary>
    Public Function Find_In_Table_Exist(dt As DataTable, KeyCols As String, KeyValues As Object) As Boolean
        Return FindRows(dt, KeyCols, KeyArray(KeyValues)).Count > 0
    End Function

    Public Function Find_In_Table_Exist(dt As DataTable, KeyCols As String, V1 As Object, V2 As Object, V3 As Object) As Boolean
        Return FindRows(dt, KeyCols, New Object() {V1, V2, V3}).Count > 0
    End Function

    Public Function Find_In_Table_Exist(dt As DataTable, KeyCols As String, V1 As Object, V2 As Object, V3 As Object, V4 As Object) As Boolean
        Return FindRows(dt, KeyCols, New Object() {V1, V2, V3, V4}).Count > 0
    End Function

    ''' <summary>
    ''' Aggregate Expr ("Sum(Qty)") over the rows whose KeyCols equal KeyValues; DBNull when none match
    ''' (Count gives 0).
    ''' </summary>
    Public Function Find_In_Table_Compute(dt As DataTable, KeyCols As String, KeyValues As Object, Expr As String) As Object
        Return Aggregate(FindRows(dt, KeyCols, KeyArray(KeyValues)), Expr, dt)
    End Function

    ''' <summary>
    ''' As above, over the matching rows whose RangeCol lies between FromV and ToV (both included),
    ''' e.g. year Y and months 1 to M for a year-to-date sum.
    ''' </summary>
    Public Function Find_In_Table_Compute(dt As DataTable, KeyCols As String, KeyValues As Object, RangeCol As String, FromV As Object, ToV As Object, Expr As String) As Object
        Dim L = FindRows(dt, KeyCols, KeyArray(KeyValues))
        Dim R As New List(Of DataRow)
        For Each row In L
            Dim v = row(RangeCol)
            If IsNullValue(v) Then Continue For
            If v >= FromV AndAlso v <= ToV Then R.Add(row)
        Next
        Return Aggregate(R, Expr, dt)
    End Function

    Private Function Aggregate(Rows As List(Of DataRow), Expr As String, dt As DataTable) As Object
        Dim m = Text.RegularExpressions.Regex.Match(Expr.Trim(), "^(\w+)\s*\(\s*\[?([^\]\)]+?)\]?\s*\)$")
        If Not m.Success Then
            ' Another expression: let the DataTable compute it over exactly these rows.
            If Rows.Count = 0 Then Return DBNull.Value
            Dim t As DataTable = dt.Clone()
            For Each r In Rows
                t.ImportRow(r)
            Next
            Return t.Compute(Expr, "")
        End If
        Dim Fn As String = m.Groups(1).Value.ToLowerInvariant()
        Dim Col As String = m.Groups(2).Value.Trim()
        If Fn = "count" Then Return Rows.Where(Function(r) Not IsNullValue(r(Col))).Count()
        Dim vals = Rows.Select(Function(r) r(Col)).Where(Function(v) Not IsNullValue(v)).ToList()
        If vals.Count = 0 Then Return DBNull.Value
        Select Case Fn
            Case "sum"
                Return vals.Aggregate(0D, Function(a, v) a + CDec(v))
            Case "avg"
                Return vals.Aggregate(0D, Function(a, v) a + CDec(v)) / vals.Count
            Case "max"
                Dim best = vals(0)
                For Each v In vals
                    If v > best Then best = v
                Next
                Return best
            Case "min"
                Dim best = vals(0)
                For Each v In vals
                    If v < best Then best = v
                Next
                Return best
        End Select
        Dim t2 As DataTable = dt.Clone()
        For Each r In Rows
            t2.ImportRow(r)
        Next
        Return t2.Compute(Expr, "")
    End Function

    ''' <summary>Index of the last row matching all the column=value pairs, or -1.</summary>
    Public Function GetLastIndexOfRow(dt As DataTable, Col1 As String, V1 As Object) As Integer
        Return LastIndex(dt, New String() {Col1}, New Object() {V1})
    End Function

    Public Function GetLastIndexOfRow(dt As DataTable, Col1 As String, V1 As Object, Col2 As String, V2 As Object) As Integer
        Return LastIndex(dt, New String() {Col1, Col2}, New Object() {V1, V2})
    End Function

    Public Function GetLastIndexOfRow(dt As DataTable, Col1 As String, V1 As Object, Col2 As String, V2 As Object, Col3 As String, V3 As Object) As Integer
        Return LastIndex(dt, New String() {Col1, Col2, Col3}, New Object() {V1, V2, V3})
    End Function

    Private Function LastIndex(dt As DataTable, Cols() As String, Values() As Object) As Integer
        Dim keys(Cols.Length - 1) As String
        For i = 0 To Cols.Length - 1
            keys(i) = KeyText(Values(i), dt.Columns(Cols(i)).DataType)
        Next
        For r = dt.Rows.Count - 1 To 0 Step -1
            Dim row = dt.Rows(r)
            If row.RowState = DataRowState.Deleted Then Continue For
            Dim ok As Boolean = True
            For i = 0 To Cols.Length - 1
                If KeyText(row(Cols(i)), dt.Columns(Cols(i)).DataType) <> keys(i) Then
                    ok = False
                    Exit For
                End If
            Next
            If ok Then Return r
        Next
        Return -1
    End Function

#End Region

#Region "DataTable helpers"

    ''' <summary>Adds column ColName of type TypeName ("System.Int32"...) unless dt has it.</summary>
    Public Sub Build_DataTable_Add_Column(dt As DataTable, ColName As String, TypeName As String, Optional DefaultValue As Object = Nothing)
        If dt.Columns.Contains(ColName) Then Return
        Dim c = dt.Columns.Add(ColName, Type.GetType(TypeName, True, True))
        If DefaultValue IsNot Nothing Then c.DefaultValue = DefaultValue
    End Sub

    ''' <summary>Values of Col in row order as Long, nulls skipped.</summary>
    Public Function Column_To_ListOfLong(dt As DataTable, Col As String) As List(Of Long)
        Dim L As New List(Of Long)
        Column_To_ListOfLong_Append(L, dt, Col)
        Return L
    End Function

    ''' <summary>Appends the values of Col (row order, nulls skipped) to L.</summary>
    Public Sub Column_To_ListOfLong_Append(L As List(Of Long), dt As DataTable, Col As String)
        For Each r As DataRow In dt.Rows
            If r.RowState = DataRowState.Deleted Then Continue For
            If Not IsNullValue(r(Col)) Then L.Add(CLng(r(Col)))
        Next
    End Sub

    ''' <summary>Distinct non-null values of Col as Long, first-seen order.</summary>
    Public Function Get_Distinct_Long_IDs(dt As DataTable, Col As String) As List(Of Long)
        Return Column_To_ListOfLong(dt, Col).Distinct().ToList()
    End Function

    ''' <summary>Distinct non-null values of Col, first-seen order.</summary>
    Public Function Get_Distinct_IDs(dt As DataTable, Col As String) As List(Of Object)
        Dim L As New List(Of Object)
        Dim seen As New HashSet(Of String)
        For Each r As DataRow In dt.Rows
            If r.RowState = DataRowState.Deleted Then Continue For
            Dim v = r(Col)
            If IsNullValue(v) Then Continue For
            If seen.Add(KeyText(v, dt.Columns(Col).DataType)) Then L.Add(v)
        Next
        Return L
    End Function

    ''' <summary>Distinct values of Col, first-seen order.</summary>
    Public Function SelectDistinctData(dt As DataTable, Col As String) As List(Of Object)
        Return Get_Distinct_IDs(dt, Col)
    End Function

    ''' <summary>Distinct values of Col in the order given by Sort ("Ac_Date Asc").</summary>
    Public Function Find_In_Table_All_Distinct_Object(dt As DataTable, Col As String, Sort As String) As List(Of Object)
        Return Get_Distinct_IDs(SelectTable(dt, "", Sort), Col)
    End Function

    ''' <summary>Copies every column value of Source into Target by column name.</summary>
    Public Sub CopyRow(Source As DataRow, Target As DataRow)
        For Each c As DataColumn In Source.Table.Columns
            If Target.Table.Columns.Contains(c.ColumnName) Then Target(c.ColumnName) = Source(c)
        Next
    End Sub

    ''' <summary>Copies the columns both rows have, leaving out read-only and expression columns.</summary>
    Public Sub CopyRowMost(Source As DataRow, Target As DataRow)
        For Each c As DataColumn In Source.Table.Columns
            If Not Target.Table.Columns.Contains(c.ColumnName) Then Continue For
            Dim tc = Target.Table.Columns(c.ColumnName)
            If tc.ReadOnly OrElse tc.Expression <> "" Then Continue For
            Try
                Target(tc) = Source(c)
            Catch ex As ArgumentException
                ' A value the target column cannot hold is left as it was.
            End Try
        Next
    End Sub

    ''' <summary>Copies only the listed columns.</summary>
    Public Sub CopyRow_Part(Source As DataRow, Target As DataRow, Cols As String)
        For Each c In SplitList(Cols)
            Target(c) = Source(c)
        Next
    End Sub

    ''' <summary>Adds a copy of Source (by column name) to dt and returns it.</summary>
    Public Function AppendRow(dt As DataTable, Source As DataRow) As DataRow
        Dim r = dt.NewRow()
        CopyRow(Source, r)
        dt.Rows.Add(r)
        Return r
    End Function

    ''' <summary>Inserts a copy of Source at Index (appends when Index is -1 or past the end).</summary>
    Public Sub InsertRow(dt As DataTable, Source As DataRow, Optional Index As Integer = -1)
        Dim r = dt.NewRow()
        CopyRow(Source, r)
        If Index < 0 OrElse Index >= dt.Rows.Count Then
            dt.Rows.Add(r)
        Else
            dt.Rows.InsertAt(r, Index)
        End If
    End Sub

    ''' <summary>Appends copies of all Source rows to Target.</summary>
    Public Sub AppendTable(Target As DataTable, Source As DataTable)
        For Each r As DataRow In Source.Rows
            If r.RowState = DataRowState.Deleted Then Continue For
            AppendRow(Target, r)
        Next
    End Sub

    ''' <summary>Sets dr(Col) = Value when the column exists; enums are stored as numbers.</summary>
    Public Sub SetDataRow(dr As DataRow, Col As String, Value As Object)
        If Not dr.Table.Columns.Contains(Col) Then Return
        If Value IsNot Nothing AndAlso Value.GetType().IsEnum Then Value = Convert.ToInt64(Value)
        dr(Col) = If(Value, DBNull.Value)
    End Sub

    ''' <summary>For each column: Target(col) = A(col) + B(col), nulls skipped.</summary>
    Public Sub Row_Plus(Target As DataRow, A As DataRow, B As DataRow, Cols As String)
        For Each c In SplitList(Cols)
            Target(c) = PlusNullable(A(c), B(c))
        Next
    End Sub

    ''' <summary>For each column: Target(col) = Sum(col) of the Source rows matching Filter.</summary>
    Public Sub GroupSum(Target As DataRow, Source As DataTable, Filter As String, Cols As Object)
        Dim L As List(Of String)
        If TypeOf Cols Is String Then
            L = SplitList(CStr(Cols))
        Else
            L = ValueArray(Cols).Select(Function(x) CStr(x)).ToList()
        End If
        For Each c In L
            Target(c) = Source.Compute("Sum([" & c & "])", Filter)
        Next
    End Sub

    ''' <summary>Numeric zeros of the listed columns become DBNull (blank report cells).</summary>
    Public Sub CleanZero(dt As DataTable, Cols As String)
        Dim done As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each c In SplitList(Cols)
            If Not done.Add(c) OrElse Not dt.Columns.Contains(c) Then Continue For
            For Each r As DataRow In dt.Rows
                If r.RowState = DataRowState.Deleted Then Continue For
                Dim v = r(c)
                If Not IsNullValue(v) AndAlso IsNumericType(v) AndAlso Convert.ToDecimal(v) = 0D Then r(c) = DBNull.Value
            Next
        Next
    End Sub

    ''' <summary>Deletes the rows whose listed columns are all null or 0.</summary>
    Public Sub RemoveEmptyRows(dt As DataTable, Cols As String)
        Dim L = SplitList(Cols)
        For i = dt.Rows.Count - 1 To 0 Step -1
            Dim r = dt.Rows(i)
            If r.RowState = DataRowState.Deleted Then Continue For
            Dim empty As Boolean = True
            For Each c In L
                Dim v = r(c)
                If IsNullValue(v) Then Continue For
                If IsNumericType(v) AndAlso Convert.ToDecimal(v) = 0D Then Continue For
                If TypeOf v Is String AndAlso CStr(v).Trim() = "" Then Continue For
                empty = False
                Exit For
            Next
            If empty Then dt.Rows.RemoveAt(i)
        Next
    End Sub

    ''' <summary>A new table with dt's schema and the rows matching Filter in dt's order.</summary>
    Public Function SelectTable_OriginalOrder(dt As DataTable, Filter As String) As DataTable
        Dim t = dt.Clone()
        Dim hit As New HashSet(Of DataRow)(dt.Select(If(Filter, "")))
        For Each r As DataRow In dt.Rows
            If hit.Contains(r) Then t.ImportRow(r)
        Next
        Return t
    End Function

    ''' <summary>A new table with dt's schema and the rows of dt.Select(Filter, Sort).</summary>
    Public Function SelectTable(dt As DataTable, Filter As String, Sort As String) As DataTable
        Dim t = dt.Clone()
        For Each r In dt.Select(If(Filter, ""), If(Sort, ""))
            t.ImportRow(r)
        Next
        Return t
    End Function

#End Region

End Module
