Imports System.Reflection
Imports System.Runtime.Serialization

''' <summary>
''' Base of the t_* table classes: one record of one table, held as a field store keyed by column
''' name (case-insensitive), with the columns assigned since the last save (dirty columns), and the
''' load, insert, update and delete of that record. Reads and writes go through Op when one is set,
''' otherwise through a given transaction, Default_ConnectionString or the main connection.
''' </summary>
<Serializable()>
Public MustInherit Class BaseTable
    Implements ISerializable

#Region "Field store"

    Private ReadOnly mValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly mDirty As New List(Of String)
    <NonSerialized()> Private mOp As Op
    ''' <summary>The Op given to the running call (Insert(mop), Update(mop, ...)), for that call only.</summary>
    <NonSerialized()> Private mCallOp As Op
    Private mBoundDataRow As DataRow
    Private mSerializableProperty As List(Of String)

    ''' <summary>Current value of field Col; Nothing when the field is null or was never set.</summary>
    Public Function GetValue(Col As String) As Object
        Dim v As Object = Nothing
        If Col Is Nothing OrElse Not mValues.TryGetValue(Col, v) Then Return Nothing
        If IsDBNull(v) Then Return Nothing
        Return v
    End Function

    ''' <summary>Stores Value in field Col (does not mark it dirty).</summary>
    Public Sub SetValue(Col As String, Value As Object)
        If IsDBNull(Value) Then Value = Nothing
        Dim Key As String = Col
        ' Keep the real column name where the table's column list knows it.
        If Not mValues.ContainsKey(Col) Then
            Dim c = FindCol(Col)
            If c IsNot Nothing Then Key = c
        End If
        mValues(Key) = Value
    End Sub

    ''' <summary>Records Col as assigned since the last save.</summary>
    Public Sub NewDirtyCol(Col As String)
        For Each d In mDirty
            If String.Equals(d, Col, StringComparison.OrdinalIgnoreCase) Then Return
        Next
        mDirty.Add(Col)
    End Sub

    ''' <summary>SetValue and NewDirtyCol; Col may be any real column of the table.</summary>
    Public Sub SetValue_Dirty(Col As String, Value As Object)
        SetValue(Col, Value)
        NewDirtyCol(Col)
    End Sub

    ''' <summary>
    ''' Assigns through the f_Col property (so the value is converted to the property's type and
    ''' marked dirty as the property does); a column without such a property is set directly.
    ''' </summary>
    Public Sub SetPropertyValue(Col As String, Value As Object)
        Dim P As PropertyInfo = Me.GetType().GetProperty("f_" & Col, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        If P Is Nothing OrElse Not P.CanWrite Then
            SetValue_Dirty(Col, Value)
            Return
        End If
        Dim v As Object = Value
        If IsDBNull(v) Then v = Nothing
        If v IsNot Nothing AndAlso Not P.PropertyType.IsInstanceOfType(v) Then
            v = Microsoft.VisualBasic.CompilerServices.Conversions.ChangeType(v, P.PropertyType)
        End If
        P.SetValue(Me, v, Nothing)
    End Sub

    ''' <summary>The column of Cols named Col (any case), or Nothing.</summary>
    Private Function FindCol(Col As String) As String
        Dim L = SafeCols()
        For Each c In L
            If String.Equals(c, Col, StringComparison.OrdinalIgnoreCase) Then Return c
        Next
        Return Nothing
    End Function

    Private Function SafeCols() As List(Of String)
        Dim L = Cols
        If L Is Nothing Then Return New List(Of String)
        Return L
    End Function

    ''' <summary>Value of the ID column as Long (0 for a new, unsaved record).</summary>
    Public Property IDValue As Long
        Get
            Dim v = GetValue(IDCol)
            If v Is Nothing Then Return 0
            Return CLng(v)
        End Get
        Set(value As Long)
            SetValue(IDCol, value)
        End Set
    End Property

    ''' <summary>The unit of work this record reads and writes through; Nothing means none.</summary>
    Public Property Op As Op
        Get
            Return mOp
        End Get
        Set(value As Op)
            mOp = value
        End Set
    End Property

    ''' <summary>The DataRow this record was filled from.</summary>
    Public Property BoundDataRow As DataRow
        Get
            Return mBoundDataRow
        End Get
        Set(value As DataRow)
            mBoundDataRow = value
        End Set
    End Property

    ''' <summary>Names of non-field properties carried through binary serialisation.</summary>
    Public Property SerializableProperty As List(Of String)
        Get
            Return mSerializableProperty
        End Get
        Set(value As List(Of String))
            mSerializableProperty = value
        End Set
    End Property

    ''' <summary>Field values in Cols order without the ID column (pairs with LinkUpString(Cols, IDCol)).</summary>
    Public Function ValueToArrayExceptIDCol() As Object()
        Dim L As New List(Of Object)
        For Each c In SafeCols()
            If String.Equals(c, IDCol, StringComparison.OrdinalIgnoreCase) Then Continue For
            L.Add(GetValue(c))
        Next
        Return L.ToArray()
    End Function

    ''' <summary>
    ''' Fills the field store from the columns of dr that are in Cols, keeps dr as BoundDataRow,
    ''' runs Other_Ini(dr) and clears the dirty columns. Nothing fills nothing.
    ''' </summary>
    Public Sub FillObject_ByDataRow(dr As DataRow)
        If dr Is Nothing Then Return
        Dim L = SafeCols()
        For Each dc As DataColumn In dr.Table.Columns
            Dim c As String = Nothing
            For Each x In L
                If String.Equals(x, dc.ColumnName, StringComparison.OrdinalIgnoreCase) Then
                    c = x
                    Exit For
                End If
            Next
            If c Is Nothing Then Continue For
            SetValue(c, dr(dc))
        Next
        mBoundDataRow = dr
        Other_Ini(dr)
        mDirty.Clear()
    End Sub

#End Region

#Region "Overridable description of the table"

    ''' <summary>Table name.</summary>
    Public Overridable ReadOnly Property Table As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>The ID (identity) column.</summary>
    Public Overridable ReadOnly Property IDCol As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>Lower-case column names, ID column first.</summary>
    Public Overridable ReadOnly Property Cols As List(Of String)
        Get
            Return New List(Of String)
        End Get
    End Property

    ''' <summary>Connection string of the table's database; empty means the main database.</summary>
    Public Overridable Property Default_ConnectionString As String
        Get
            Return ""
        End Get
        Set(value As String)
        End Set
    End Property

    ''' <summary>Name of the table's database; empty means the main database.</summary>
    Public Overridable Property Default_DataBase As String
        Get
            Return ""
        End Get
        Set(value As String)
        End Set
    End Property

    ''' <summary>All fields (comma list).</summary>
    Public Overridable ReadOnly Property s_F As String
        Get
            Return String.Join(",", SafeCols())
        End Get
    End Property
    ''' <summary>All fields, display names.</summary>
    Public Overridable ReadOnly Property s_F_C As String
        Get
            Return s_F
        End Get
    End Property
    ''' <summary>Summable fields.</summary>
    Public Overridable ReadOnly Property s_FSum As String
        Get
            Return ""
        End Get
    End Property
    ''' <summary>Summable fields, display names.</summary>
    Public Overridable ReadOnly Property s_FSum_C As String
        Get
            Return ""
        End Get
    End Property
    ''' <summary>Fields shown with 2 decimals.</summary>
    Public Overridable ReadOnly Property s_FDot2 As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property s_FDot2_C As String
        Get
            Return ""
        End Get
    End Property
    ''' <summary>Fields shown with 4 decimals.</summary>
    Public Overridable ReadOnly Property s_FDot4 As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property s_FDot4_C As String
        Get
            Return ""
        End Get
    End Property
    ''' <summary>Fields shown with 10 decimals.</summary>
    Public Overridable ReadOnly Property s_FDot10 As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property s_FDot10_C As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>Hook: display aliases of the fields. Runs at construction.</summary>
    Public Overridable Sub IniFieldAlias()
    End Sub

    ''' <summary>Hook: defaults of a new record. Runs at construction, before any row is loaded.</summary>
    Public Overridable Sub Other_Ini()
    End Sub

    ''' <summary>Hook: runs after a row has been loaded into the record.</summary>
    Public Overridable Sub Other_Ini(dr As DataRow)
    End Sub

#End Region

#Region "Constructors"

    ''' <summary>An empty record (a new one). Touches no database.</summary>
    Public Sub New()
        Ini()
    End Sub

    ''' <summary>Loads the record with this ID.</summary>
    Public Sub New(ID As Long)
        Ini()
        LoadBy(Nothing, Table, IDWhere(ID))
    End Sub

    ''' <summary>Fills the record from a row, without a query.</summary>
    Public Sub New(Dr As DataRow)
        Ini()
        FillObject_ByDataRow(Dr)
    End Sub

    Public Sub New(mop As Op, Dr As DataRow)
        Ini()
        Me.mOp = mop
        FillObject_ByDataRow(Dr)
    End Sub

    ''' <summary>Loads the record with this ID from another table of the same layout.</summary>
    Public Sub New(UserDefineTableName As String, ID As Long)
        Ini()
        LoadBy(Nothing, UserDefineTableName, IDWhere(ID))
    End Sub

    Public Sub New(UserDefineTableName As String, Dr As DataRow)
        Ini()
        FillObject_ByDataRow(Dr)
    End Sub

    ''' <summary>Loads the record with this ID inside the caller's transaction.</summary>
    Public Sub New(T As SqlTransaction, ID As Long)
        Ini()
        LoadBy(T, Table, IDWhere(ID))
    End Sub

    ''' <summary>Loads the record with this ID through mop, and keeps mop.</summary>
    Public Sub New(mop As Op, ID As Long)
        Ini()
        Me.mOp = mop
        LoadBy(Nothing, Table, IDWhere(ID))
    End Sub

    Public Sub New(mop As Op, UserDefineTableName As String, ID As Long)
        Ini()
        Me.mOp = mop
        LoadBy(Nothing, UserDefineTableName, IDWhere(ID))
    End Sub

    ''' <summary>Loads the first record whose comma-listed fields equal the values, by position.</summary>
    Public Sub New(WhereField As String, WhereFieldValue() As Object)
        Ini()
        LoadBy(Nothing, Table, FieldsWhere(WhereField, WhereFieldValue))
    End Sub

    Public Sub New(mop As Op, WhereField As String, WhereFieldValue() As Object)
        Ini()
        Me.mOp = mop
        LoadBy(Nothing, Table, FieldsWhere(WhereField, WhereFieldValue))
    End Sub

    ''' <summary>Deserialisation: an empty record; the subclass restores its properties.</summary>
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        Ini()
    End Sub

    Private Sub Ini()
        IniFieldAlias()
        Other_Ini()
    End Sub

    ''' <summary>Writes every f_ field, BoundDataRow (as a one-row table) and the SerializableProperty names.</summary>
    Public Overridable Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
        Dim L = SafeCols()
        For Each P As PropertyInfo In Me.GetType().GetProperties()
            Dim n As String = P.Name
            If n.ToLower() = "bounddatarow" Then
                If mBoundDataRow IsNot Nothing Then
                    Dim t As DataTable = mBoundDataRow.Table.Clone()
                    t.ImportRow(mBoundDataRow)
                    info.AddValue(n, t)
                End If
                Continue For
            End If
            If P.GetIndexParameters().Length > 0 OrElse Not P.CanRead Then Continue For
            Dim keep As Boolean = n.ToLower().StartsWith("f_") AndAlso L.Contains(n.ToLower().Substring(2))
            If Not keep AndAlso mSerializableProperty IsNot Nothing Then
                keep = mSerializableProperty.Any(Function(s) String.Equals(s, n, StringComparison.OrdinalIgnoreCase))
            End If
            If keep Then info.AddValue(n, P.GetValue(Me, Nothing), P.PropertyType)
        Next
    End Sub

#End Region

#Region "Where the SQL runs"

    ''' <summary>The table name as written in SQL: qualified with Default_DataBase when an Op runs it.</summary>
    ''' <summary>The Op SQL runs through: the one given to this call, else the record's Op while it is open.</summary>
    Private ReadOnly Property CurrentOp As Op
        Get
            If mCallOp IsNot Nothing Then Return mCallOp
            If mOp IsNot Nothing AndAlso mOp.IsActive Then Return mOp
            Return Nothing
        End Get
    End Property

    Private Function SqlTable(TableName As String) As String
        If CurrentOp IsNot Nothing AndAlso Default_DataBase <> "" Then Return DC.TableIn(TableName, Default_DataBase)
        Return TableName
    End Function

    ''' <summary>Runs Sql through the Op, else T, else Default_ConnectionString, else the main database.</summary>
    Private Function Run(Sql As String, P As List(Of SqlParameter), Optional T As SqlTransaction = Nothing) As DataTable
        Dim o As Op = CurrentOp
        If o IsNot Nothing Then Return o.RunTable(Sql, P)
        If T IsNot Nothing Then Return DC.RunTable(Sql, T.Connection, T, P)
        Dim cs As String = Default_ConnectionString
        If cs IsNot Nothing AndAlso cs <> "" Then
            Using cn As New SqlConnection(cs)
                cn.Open()
                Return DC.RunTable(Sql, cn, Nothing, P)
            End Using
        End If
        Return DC.RunTableMain(Sql, Nothing, P)
    End Function

    Private Class WhereSql
        Public Text As String
        Public P As New List(Of SqlParameter)
    End Class

    Private Function IDWhere(ID As Object) As WhereSql
        Dim w As New WhereSql()
        w.Text = DC.KeyWhere(IDCol, ID, w.P)
        Return w
    End Function

    Private Function FieldsWhere(Fields As String, Values() As Object) As WhereSql
        Dim w As New WhereSql()
        Dim F = DC.SplitList(Fields)
        If Values Is Nothing OrElse F.Count <> Values.Length Then
            Throw New ArgumentException(Table & ": " & F.Count & " where fields but " & If(Values Is Nothing, 0, Values.Length) & " values.")
        End If
        Dim parts As New List(Of String)
        For i = 0 To F.Count - 1
            If Values(i) Is Nothing OrElse IsDBNull(Values(i)) Then
                parts.Add(DC.QuoteName(F(i)) & " Is Null")
            Else
                parts.Add(DC.QuoteName(F(i)) & "=" & DC.ValueSql(Values(i), w.P))
            End If
        Next
        w.Text = If(parts.Count = 0, "", "Where " & String.Join(" And ", parts))
        Return w
    End Function

    ''' <summary>Loads the first row of TableName matching W; False (and nothing changed) when none.</summary>
    Private Function LoadBy(T As SqlTransaction, TableName As String, W As WhereSql) As Boolean
        Dim dt = Run("Select Top 1 * From " & SqlTable(TableName) & " " & W.Text, W.P, T)
        If dt.Rows.Count = 0 Then Return False
        FillObject_ByDataRow(dt.Rows(0))
        Return True
    End Function

    Private Function IDOf(ID As Object) As Object
        If TypeOf ID Is String Then Return CLng(ID)
        Return ID
    End Function

#End Region

#Region "Reads"

    ''' <summary>Loads the record with this ID; False and nothing changed when there is none.</summary>
    Public Function IDExistAndFill(ID As Object) As Boolean
        Return LoadBy(Nothing, Table, IDWhere(IDOf(ID)))
    End Function

    ''' <summary>Loads the record with this ID (the result is not needed).</summary>
    Public Sub DC_Create(ID As Long)
        IDExistAndFill(ID)
    End Sub

    ''' <summary>Loads this record again from the database by its IDValue.</summary>
    Public Sub RefreshMe()
        IDExistAndFill(IDValue)
    End Sub

    ''' <summary>True when a record with this ID exists (the record is not filled).</summary>
    Public Function IDExist(ID As Object) As Boolean
        Dim w = IDWhere(IDOf(ID))
        Return Run("Select Top 1 1 As E From " & SqlTable(Table) & " " & w.Text, w.P).Rows.Count > 0
    End Function

    ''' <summary>True when a record matches the condition (the text of a where clause).</summary>
    Public Function Exist(Where As String) As Boolean
        Return Run("Select Top 1 1 As E From " & SqlTable(Table) & DC.WhereClause(Where), Nothing).Rows.Count > 0
    End Function

    ''' <summary>True when a record has Col = Value.</summary>
    Public Function Exist(Col As String, Value As Object) As Boolean
        Dim w = FieldsWhere(Col, New Object() {Value})
        Return Run("Select Top 1 1 As E From " & SqlTable(Table) & " " & w.Text, w.P).Rows.Count > 0
    End Function

    ''' <summary>Loads the first record matching the condition (where-clause text); True when found.</summary>
    Public Function ExistAndFill(Where As String) As Boolean
        Dim dt = Run("Select Top 1 * From " & SqlTable(Table) & DC.WhereClause(Where), Nothing)
        If dt.Rows.Count = 0 Then Return False
        FillObject_ByDataRow(dt.Rows(0))
        Return True
    End Function

    Public Function ExistAndFill(mop As Op, Where As String) As Boolean
        mCallOp = mop
        Try
            Return ExistAndFill(Where)
        Finally
            mCallOp = Nothing
        End Try
    End Function

    ''' <summary>Loads the first record with Col1 = V1 And Col2 = V2; True when found.</summary>
    Public Function ExistAndFill(Col1 As String, V1 As Object, Col2 As String, V2 As Object) As Boolean
        Return LoadBy(Nothing, Table, FieldsWhere(Col1 & "," & Col2, New Object() {V1, V2}))
    End Function

    Public Function ExistAndFill(Col1 As String, V1 As Object, Col2 As String, V2 As Object, Col3 As String, V3 As Object) As Boolean
        Return LoadBy(Nothing, Table, FieldsWhere(Col1 & "," & Col2 & "," & Col3, New Object() {V1, V2, V3}))
    End Function

    ''' <summary>Select Fields From Table Where the comma-listed fields equal the values (ANDed).</summary>
    Public Function SmartQuery(Fields As String, WhereField As String, WhereFieldValue As Object) As DataTable
        Return SmartQuery(Fields, WhereField, DC.ValueArray(WhereFieldValue))
    End Function

    Public Function SmartQuery(Fields As String, WhereField As String, WhereFieldValue() As Object) As DataTable
        Dim w = FieldsWhere(WhereField, WhereFieldValue)
        Return Run("Select " & Fields & " From " & SqlTable(Table) & " " & w.Text, w.P)
    End Function

    ''' <summary>Select Fields From Table Where IDCol In (IDList).</summary>
    Public Function SmartQuery(Fields As String, IDList As List(Of Long)) As DataTable
        Return Run("Select " & Fields & " From " & SqlTable(Table) & " Where " & DC.QuoteName(IDCol) & " In " & DC.SQL_Get_List_For_In(IDList), Nothing)
    End Function

    ''' <summary>Select of all fields (s_F) From Table, with the condition when one is given.</summary>
    Public Function Get_Simple_SQL(Where As String) As String
        Return "Select " & s_F & " From " & Table & DC.WhereClause(Where)
    End Function

#End Region

#Region "Writes"

    ''' <summary>The stored fields except the ID column, with values (null fields are left to the database).</summary>
    Private Function InsertFields(ByRef Values() As Object) As List(Of String)
        Dim F As New List(Of String)
        Dim V As New List(Of Object)
        For Each kv In mValues
            If String.Equals(kv.Key, IDCol, StringComparison.OrdinalIgnoreCase) Then Continue For
            If kv.Value Is Nothing Then Continue For
            F.Add(kv.Key)
            V.Add(kv.Value)
        Next
        Values = V.ToArray()
        Return F
    End Function

    ''' <summary>Inserts the record into Table (or TableName) and sets IDValue to the new identity.</summary>
    Public Sub Insert()
        DoInsert(Table, Nothing)
    End Sub

    Public Sub Insert(mop As Op)
        mCallOp = mop
        Try
            DoInsert(Table, Nothing)
        Finally
            mCallOp = Nothing
        End Try
    End Sub

    Public Sub Insert(mop As Op, TableName As String)
        mCallOp = mop
        Try
            DoInsert(TableName, Nothing)
        Finally
            mCallOp = Nothing
        End Try
    End Sub

    Private Sub DoInsert(TableName As String, T As SqlTransaction)
        Dim V() As Object = Nothing
        Dim F = InsertFields(V)
        Dim P As New List(Of SqlParameter)
        Dim Sql As String
        If F.Count = 0 Then
            Sql = "Insert Into " & SqlTable(TableName) & " Default Values; Select SCOPE_IDENTITY() As ID"
        Else
            Sql = DC.BuildInsert(SqlTable(TableName), F, V, P)
        End If
        Dim id As Long = DC.IdentityOf(Run(Sql, P, T))
        If id <> 0 Then IDValue = id
        mDirty.Clear()
    End Sub

    ''' <summary>Updates every stored field except the ID column.</summary>
    Public Sub Update()
        DoUpdate("", Nothing)
    End Sub

    ''' <summary>Updates the listed fields (comma list; empty = all).</summary>
    Public Sub Update(Fields As String)
        DoUpdate(Fields, Nothing)
    End Sub

    Public Sub Update(mop As Op)
        mCallOp = mop
        Try
            DoUpdate("", Nothing)
        Finally
            mCallOp = Nothing
        End Try
    End Sub

    Public Sub Update(T As SqlTransaction, Fields As String)
        DoUpdate(Fields, T)
    End Sub

    Public Sub Update(mop As Op, Fields As String)
        mCallOp = mop
        Try
            DoUpdate(Fields, Nothing)
        Finally
            mCallOp = Nothing
        End Try
    End Sub

    ''' <summary>Writes only the dirty columns, then clears them; nothing dirty writes nothing.</summary>
    Public Sub Update_DirtyCols()
        If mDirty.Count = 0 Then Return
        DoUpdate(String.Join(",", mDirty), Nothing)
    End Sub

    Public Sub Update_DirtyCols(mop As Op)
        mCallOp = mop
        Try
            Update_DirtyCols()
        Finally
            mCallOp = Nothing
        End Try
    End Sub

    Private Sub DoUpdate(Fields As String, T As SqlTransaction)
        Dim F As List(Of String)
        If Fields Is Nothing OrElse Fields.Trim() = "" Then
            F = mValues.Keys.ToList()
        Else
            F = DC.SplitList(Fields)
        End If
        F = F.Where(Function(x) Not String.Equals(x, IDCol, StringComparison.OrdinalIgnoreCase)).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
        If F.Count = 0 Then Return
        Dim V(F.Count - 1) As Object
        For i = 0 To F.Count - 1
            V(i) = GetValue(F(i))
        Next
        Dim P As New List(Of SqlParameter)
        Dim Sql As String = DC.BuildUpdate(SqlTable(Table), F, V, "", P)
        Sql &= DC.KeyWhere(IDCol, IDValue, P)
        Run(Sql, P, T)
        mDirty.RemoveAll(Function(d) F.Contains(d, StringComparer.OrdinalIgnoreCase))
    End Sub

    ''' <summary>Deletes this record (IDCol = IDValue).</summary>
    Public Sub Delete()
        Dim P As New List(Of SqlParameter)
        Run("Delete From " & SqlTable(Table) & " " & DC.KeyWhere(IDCol, IDValue, P), P)
    End Sub

    Public Sub Delete(mop As Op)
        mCallOp = mop
        Try
            Delete()
        Finally
            mCallOp = Nothing
        End Try
    End Sub

#End Region

#Region "Properties by name"

    ''' <summary>Reads a public property of this object by name.</summary>
    Public Function Get_Property(Name As String) As Object
        Return CallByName(Me, Name, CallType.Get)
    End Function

    ''' <summary>Writes a public property of this object by name.</summary>
    Public Sub Set_Property(Name As String, Value As Object)
        CallByName(Me, Name, CallType.Let, Value)
    End Sub

#End Region

#Region "Alias (display names)"

    ''' <summary>
    ''' Sql with this table's selected fields named by their display aliases (DC.TSL); fields whose
    ''' alias is the field name itself stay as they are.
    ''' </summary>
    Public Function Translate_SQL_Alias(Sql As String) As String
        Dim m = Text.RegularExpressions.Regex.Match(Sql, "^\s*select\s+(.*?)\s+from\s", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
        If Not m.Success Then Return Sql
        Dim items As New List(Of String)
        For Each f In m.Groups(1).Value.Split(","c)
            Dim t As String = f.Trim()
            Dim bare As String = t.Substring(t.LastIndexOf("."c) + 1).Trim("["c, "]"c)
            Dim a As String = If(FindCol(bare) IsNot Nothing, DC.TSL(Table, bare), bare)
            If a <> bare AndAlso Not t.ToLower().Contains(" as ") Then t &= " As [" & a & "]"
            items.Add(t)
        Next
        Dim g = m.Groups(1)
        Return Sql.Substring(0, g.Index) & String.Join(",", items) & Sql.Substring(g.Index + g.Length)
    End Function

    ''' <summary>The field name of a grid column (a field name or its display alias); the input when none fits.</summary>
    Public Function TryGetFieldName(ColName As String) As String
        Dim c = FindCol(ColName)
        If c IsNot Nothing Then Return c
        For Each x In SafeCols()
            If String.Equals(DC.TSL(Table, x), ColName, StringComparison.OrdinalIgnoreCase) Then Return x
        Next
        Return ColName
    End Function

    ''' <summary>Sql with this table's bare field names qualified with the table name.</summary>
    Public Function Translate_Field_With_Table(Sql As String) As String
        Dim r As String = Sql
        For Each c In SafeCols()
            ' A bare name: not after a dot, @, "As ", a table keyword or another name character, not followed by a dot or "(".
            r = Text.RegularExpressions.Regex.Replace(r, "(?<![\w\.\[@#])(?<!\b(?:as|from|join|update|into)\s+)(\[?)" & Text.RegularExpressions.Regex.Escape(c) & "(\]?)(?![\w\.\(])",
                                                       Function(mm) Table & "." & mm.Value, Text.RegularExpressions.RegexOptions.IgnoreCase)
        Next
        Return r
    End Function

#End Region

#Region "Lists of records"

    ''' <summary>True when List holds a record of the same type with the same IDValue as Item.</summary>
    Public Shared Function ListContainsOf(List As IEnumerable, Item As BaseTable) As Boolean
        If List Is Nothing OrElse Item Is Nothing Then Return False
        For Each o In List
            Dim b = TryCast(o, BaseTable)
            If b IsNot Nothing AndAlso b.GetType() Is Item.GetType() AndAlso b.IDValue = Item.IDValue Then Return True
        Next
        Return False
    End Function

    ''' <summary>The first record of List whose IDValue is ID, or Nothing.</summary>
    Public Shared Function Find_Object_In_ObjectList(List As Object, ID As Long) As Object
        If List Is Nothing Then Return Nothing
        For Each o In DirectCast(List, IEnumerable)
            Dim b = TryCast(o, BaseTable)
            If b IsNot Nothing AndAlso b.IDValue = ID Then Return b
        Next
        Return Nothing
    End Function

#End Region

End Class
