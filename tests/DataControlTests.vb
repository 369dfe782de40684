''' <summary>
''' DataControl: the lookups the reports rely on, and reads/writes through DC and Op against the
''' SQL Server stand-in (connection string RALDATEC in Tests.dll.config). Each database test makes
''' its own table and drops it.
''' </summary>
Public Class DataControlTests

#Region "Lookups and null rules (no database)"

    ''' <summary>
    ''' Sales: CF_ID is Integer and PS_ID is Long, so lookups must match keys by value across types.
    ''' Key (1,11) has a null Qty. Key (2,10) occurs twice (7 and 3), which separates a first-match
    ''' lookup from a sum.
    ''' </summary>
    Private Shared Function Sales() As DataTable
        Dim dt As New DataTable()
        dt.Columns.Add("CF_ID", GetType(Integer))
        dt.Columns.Add("PS_ID", GetType(Long))
        dt.Columns.Add("Qty", GetType(Decimal))
        dt.Rows.Add(1, 10L, 5D)
        dt.Rows.Add(1, 11L, DBNull.Value)
        dt.Rows.Add(2, 10L, 7D)
        dt.Rows.Add(2, 10L, 3D)
        Return dt
    End Function

    <Fact>
    Public Sub Find_In_Table_matches_keys_by_value_and_gives_DBNull_on_a_miss()
        Dim dt = Sales()
        ' Long and Decimal keys find Integer and Long cells.
        Assert.Equal(5D, DC.Find_In_Table(dt, "CF_ID,PS_ID", New Object() {1L, 10D}, "Qty"))
        ' This overload takes the key values inline. For the duplicated key (2,10) it gives the
        ' first row's 7, not the second row's 3.
        Assert.Equal(7D, DC.Find_In_Table(dt, "CF_ID,PS_ID", 2, 10, "Qty"))
        ' A key with no row gives DBNull.Value, not Nothing, so callers must test it with
        ' IsDBNull.
        Assert.Equal(DBNull.Value, DC.Find_In_Table(dt, "CF_ID,PS_ID", New Object() {3, 10}, "Qty"))
        ' The reports pass {CF_ID, PS_ID} of two Integers, which VB types Integer().
        Assert.Equal(7D, DC.Find_In_Table(dt, "CF_ID,PS_ID", New Integer() {2, 10}, "Qty"))
        ' Find_In_Table_First_Row gives Nothing when no row matches, not an empty row.
        Assert.Null(DC.Find_In_Table_First_Row(dt, "CF_ID", 9))
        ' The Qty form turns the null Qty of key (1,11) into 0, so its result can be added without
        ' a null check.
        Assert.Equal(0D, DC.Find_In_Table_Qty(dt, "CF_ID,PS_ID", New Object() {1, 11}, "Qty"))
    End Sub

    <Fact>
    Public Sub Find_In_Table_sees_rows_added_after_the_first_lookup()
        Dim dt = Sales()
        ' The first lookup misses. The row is then added and edited in place, and each later
        ' lookup must see the change rather than a result kept from the earlier call.
        Assert.Equal(DBNull.Value, DC.Find_In_Table(dt, "CF_ID", 4, "Qty"))
        dt.Rows.Add(4, 12L, 9D)
        Assert.Equal(9D, DC.Find_In_Table(dt, "CF_ID", 4, "Qty"))
        ' An edit to a cell of an existing row must also show in the next lookup.
        dt.Rows(dt.Rows.Count - 1)("Qty") = 8D
        Assert.Equal(8D, DC.Find_In_Table(dt, "CF_ID", 4, "Qty"))
    End Sub

    <Fact>
    Public Sub Find_In_Table_Compute_sums_matching_rows_and_gives_DBNull_when_none()
        Dim dt = Sales()
        ' Sums both rows of key (2,10): 7 + 3 = 10, where Find_In_Table gave only the first row's
        ' 7.
        Assert.Equal(10D, DC.Find_In_Table_Compute(dt, "CF_ID,PS_ID", New Object() {2, 10}, "Sum(Qty)"))
        ' With no matching row the aggregate is DBNull.Value, not 0.
        Assert.Equal(DBNull.Value, DC.Find_In_Table_Compute(dt, "CF_ID", 5, "Sum(Qty)"))
        ' Range form: CF_ID = 2 and PS_ID between 10 and 10.
        Assert.Equal(10D, DC.Find_In_Table_Compute(dt, "CF_ID", 2, "PS_ID", 10, 10, "Sum(Qty)"))
    End Sub

    <Fact>
    Public Sub Null_totals_stay_null_while_null_operands_are_skipped()
        ' Both operands null gives DBNull: a total stays null only when there is nothing to add.
        Assert.Equal(DBNull.Value, DC.PlusNullable(DBNull.Value, Nothing))
        ' One null operand is skipped: DBNull plus 5 gives 5.
        Assert.Equal(5D, DC.PlusNullable(DBNull.Value, 5))
        Assert.Equal(DBNull.Value, DC.FormatDot2(DBNull.Value))
        ' FormatDot2 rounds to two decimals (1.235 becomes 1.24) and passes DBNull through
        ' unchanged.
        Assert.Equal(1.24D, DC.FormatDot2(1.235D))
        ' Unlike PlusNullable, a null factor makes the product null.
        Assert.Equal(DBNull.Value, DC.MutitudeNullable(DBNull.Value, 2D))
        Dim dt = Sales()
        ' A column list with a repeated name, an empty entry and an unknown column must run
        ' without throwing.
        DC.CleanZero(dt, "Qty,Qty,,NoSuchColumn")
        dt.Rows(0)("Qty") = 0D
        ' The second pass turns the 0 just written into row 0 into DBNull.
        DC.CleanZero(dt, "Qty")
        Assert.Equal(DBNull.Value, dt.Rows(0)("Qty"))
    End Sub

    <Fact>
    Public Sub Sql_fragments_stay_valid_for_empty_input()
        ' An empty list gives "(-1)" instead of "()", so a SQL In clause built from it stays
        ' valid.
        Assert.Equal("(-1)", DC.SQL_Get_List_For_In(New List(Of Long)))
        Assert.Equal("(1,2)", DC.SQL_Get_List_For_In(New List(Of Long) From {1, 2}))
        ' Blank search text gives " 1=1 ", a filter that keeps every row whatever the field list
        ' (including its empty entry).
        Assert.Equal(" 1=1 ", DC.SQL_MakeUp_Multi_Filter("Name,,Abb", "Item_ID", "  "))
        Dim f = DC.SQL_MakeUp_Multi_Filter("Name", "Item_ID", "ab 12")
        ' Each word of the search text becomes one bracketed group, and the groups are joined with
        ' And. Inside a group every field is matched with Like. A word that is a number is also
        ' compared with the ID column, so "12" adds Item_ID=12 and "ab" does not.
        Assert.Equal(" ((Name Like '%ab%') And (Name Like '%12%' Or Item_ID=12)) ", f)
        ' Join builds an inner join from a column of the first table to a column of the second.
        Assert.Equal(" Inner Join HR On Account_Sheet.Warehouse=HR.HR_ID ", DC.Join("Account_Sheet", "HR", "Warehouse", "HR_ID"))
        ' Y doubles a single quote so the text can sit inside a SQL literal.
        Assert.Equal("O''Neil", DC.Y("O'Neil"))
    End Sub

    <Fact>
    Public Sub LinkUpString_leaves_out_the_ID_column_of_a_column_list()
        Dim cols As New List(Of String) From {"fv_id", "fi_id", "small"}
        ' The ID column is dropped without regard to case ("FV_ID" removes "fv_id"); the other
        ' names keep their order.
        Assert.Equal("fi_id,small", DC.LinkUpString(cols, "FV_ID"))
        ' The number list overload simply joins the values with commas.
        Assert.Equal("1,2", DC.LinkUpString(New List(Of Long) From {1, 2}))
    End Sub

    ''' <summary>
    ''' t_Shape: a BaseTable that has only a name and columns, for building SQL with no database
    ''' behind it.
    ''' </summary>
    Private Class t_Shape
        Inherits BaseTable
        Private ReadOnly mTable As String
        Private ReadOnly mIDCol As String
        Private ReadOnly mCols As List(Of String)
        Public Sub New(Table As String, Cols As String)
            mTable = Table
            ' Cols is lower-cased, but IDCol keeps the case given for the first listed column.
            mCols = Cols.ToLower().Split(","c).ToList()
            mIDCol = Cols.Split(","c)(0)
        End Sub
        Public Overrides ReadOnly Property Table As String
            Get
                Return mTable
            End Get
        End Property
        Public Overrides ReadOnly Property IDCol As String
            Get
                Return mIDCol
            End Get
        End Property
        Public Overrides ReadOnly Property Cols As List(Of String)
            Get
                Return mCols
            End Get
        End Property
    End Class

    <Fact>
    Public Sub Query_joins_on_ID_columns_and_qualifies_shared_field_names()
        ' The expected SQL shows how each name is resolved. A field in the main table takes the
        ' main table's prefix even when a joined table has it too (SID, Delivery_ID). Otherwise it
        ' takes the prefix of the joined table that holds it (Bu_Name, RNo).
        Dim q As New Query(New t_Shape("Account_Delivery_Sheet", "ADS_ID,SID,Delivery_ID,CF_ID,Done"))
        ' Bu joins through Account_Sheet, which comes after it in the list.
        q.JoinTable = New BaseTable() {New t_Shape("Bu", "Bu_ID,Bu_Name"), New t_Shape("Account_Sheet", "SID,Bu_ID,Delivery_ID,RNo")}
        ' An empty alias gives a bare qualified field with no "As".
        q.AppendSelectField("SID", "")
        ' A non-empty alias is written in brackets after "As".
        q.AppendSelectField("Bu_Name", "发货车间")
        ' An expression that is no column of any table is written as given, unqualified.
        q.AppendSelectField("Convert(bit,1)", "选择")
        ' The value 7 is written into the Where text, not passed as a parameter.
        q.AppendWhere("Delivery_ID", 7L, "=")
        ' A field that already carries a table prefix inside an expression is left as it is.
        q.AppendWhere("isnull(Account_Delivery_Sheet.Done,0)", 0, "=")
        ' s_WhereOther is appended word for word after the generated conditions.
        q.s_WhereOther = " And Account_Delivery_Sheet.CF_ID In (1) "
        q.s_OrderBy = "RNo Desc"
        ' Account_Sheet is joined before Bu although listed after it: it joins the main table on
        ' SID, and Bu is reached only through Account_Sheet.Bu_ID.
        Assert.Equal("Select Account_Delivery_Sheet.SID,Bu.Bu_Name As [发货车间],Convert(bit,1) As [选择]" &
                     " From Account_Delivery_Sheet Inner Join Account_Sheet On Account_Delivery_Sheet.SID=Account_Sheet.SID " &
                     " Inner Join Bu On Account_Sheet.Bu_ID=Bu.Bu_ID " &
                     " Where Account_Delivery_Sheet.Delivery_ID = 7 And isnull(Account_Delivery_Sheet.Done,0) = 0 " &
                     " And Account_Delivery_Sheet.CF_ID In (1) " &
                     " Order By Account_Sheet.RNo Desc", q.ToSQL)
    End Sub

#End Region

#Region "Database (SQL Server stand-in)"

    ''' <summary>
    ''' NewTable: calls DC.Ini(True) before the first database call, then creates a table named from
    ''' 12 hex digits of a new GUID. Each test gets its own table and drops it in Finally. ID is an
    ''' identity column, so the Insert calls can return the new key.
    ''' </summary>
    Private Shared Function NewTable() As String
        DC.Ini(True)
        Dim name As String = "T_DC_" & Guid.NewGuid().ToString("N").Substring(0, 12)
        DC.ExecuteNonQuery("Create Table " & name & " (ID bigint Identity(1,1) Primary Key, Name nvarchar(50), Qty decimal(18,4), D datetime)")
        Return name
    End Function

    <Fact>
    Public Sub Op_inserts_and_updates_in_one_transaction_and_commits()
        Dim T As String = NewTable()
        Try
            ' The Op owns one transaction. All its reads and writes run inside it until Commit or
            ' RollBack.
            Dim mop As New Op(1, "test insert", True, True, "")
            ' Insert returns the new identity value of the ID column. The name with an apostrophe
            ' and the Date are read back below, so they must pass through unchanged.
            Dim id As Long = mop.Insert(T, "Name,Qty,D", New Object() {"O'Neil", 2.5D, New Date(2019, 5, 20)}, "ID")
            Assert.True(id > 0)
            ' The transaction sees its own write.
            Assert.Equal("O'Neil", mop.GetRow("Select Name From " & T & " Where ID=" & id)("Name"))
            ' The update runs in the same transaction as the insert, by key column and value.
            mop.Update(T, "Qty", 4D, "ID", id)
            ' Only after Commit can DC.GetTable, which reads outside the Op, see the row.
            mop.Commit()

            Dim dt As DataTable = DC.GetTable("Select ID, Name, Qty, D From " & T, True)
            Assert.Equal(1, dt.Rows.Count)
            ' Qty holds 4, so the Update replaced the 2.5 written by the Insert.
            Assert.Equal(4D, CDec(dt.Rows(0)("Qty")))
            Assert.Equal(New Date(2019, 5, 20), CDate(dt.Rows(0)("D")))
        Finally
            DC.ExecuteNonQuery("Drop Table " & T)
        End Try
    End Sub

    <Fact>
    Public Sub A_failed_Op_is_rolled_back_and_reported_as_Nothing()
        Dim T As String = NewTable()
        Try
            ' mop is declared outside the inner Try so that the Catch can hand it to AfterFail.
            Dim mop As Op = Nothing
            Try
                mop = New Op(2, "test failure", True, True, "")
                ' This insert succeeds inside the transaction. The next statement names a column
                ' the table lacks and throws, so Commit is never reached.
                mop.Insert(T, "Name", New Object() {"kept?"}, "ID")
                mop.ExecuteNonQuery("Insert Into " & T & " (NoSuchColumn) Values (1)")
                mop.Commit()
            Catch ex As Exception
                ' The Null check below shows that AfterFail rolls back and sets the caller's
                ' variable to Nothing.
                Op.AfterFail(mop)
            End Try
            Assert.Null(mop)
            ' The row from the first insert is gone, rolled back with the failed statement.
            Assert.Equal(0, DC.GetTable("Select ID From " & T, True).Rows.Count)
            ' A later Op works on the same shared connection.
            Dim ok As New Op(3, "test after failure", True, True, "")
            ok.Insert(T, "Name", New Object() {"after"}, "ID")
            ok.Commit()
            Assert.Equal(1, DC.GetTable("Select ID From " & T, True).Rows.Count)
        Finally
            DC.ExecuteNonQuery("Drop Table " & T)
        End Try
    End Sub

    <Fact>
    Public Sub DC_Insert_and_Update_take_values_as_parameters_and_raw_Exp()
        Dim T As String = NewTable()
        Try
            ' The column list has a tab and spaces around its names, which Insert must trim. Plain
            ' values go in as parameters (hence the quote in "a'b"), while an Exp is written into
            ' the SQL as raw text, so D gets the server's Getdate().
            Dim id As Long = DC.Insert(T, "Name,	Qty, D", New Object() {"a'b", 1D, New Exp("Getdate()")}, "ID")
            ' Update pairs the column list with the values in order and finds the row by key
            ' column and value.
            DC.Update(T, "Name,Qty", New Object() {"x", 3D}, "ID", id)
            Dim r As DataRow = DC.GetRow("Select Name, Qty, D From " & T & " Where ID=" & id)
            Assert.Equal("x", r("Name"))
            Assert.Equal(3D, CDec(r("Qty")))
            Assert.False(IsDBNull(r("D")))
            ' This overload takes a Where clause as text, and a Nothing value is written as NULL.
            DC.Update(T, "Name", New Object() {Nothing}, "Where ID=" & id)
            Assert.Equal(DBNull.Value, DC.GetRow("Select Name From " & T & " Where ID=" & id)("Name"))
        Finally
            DC.ExecuteNonQuery("Drop Table " & T)
        End Try
    End Sub

    ''' <summary>
    ''' t_DC_Test: a typed record over a table made at run time. Each property setter stores the
    ''' value and marks its column dirty, so Update_DirtyCols writes only the columns that were
    ''' assigned.
    ''' </summary>
    Private Class t_DC_Test
        Inherits BaseTable
        Public Const c_ID As String = "ID"
        Public Const c_Name As String = "Name"
        Public Const c_Qty As String = "Qty"
        ''' <summary>
        ''' The column names are lower-case, yet GetValue("QTY") in the test still finds qty, so
        ''' column lookups ignore case.
        ''' </summary>
        Private Shared ReadOnly mCols As New List(Of String)(New String() {"id", "name", "qty", "d"})
        Private mTable As String

        Public Overrides ReadOnly Property Table As String
            Get
                Return mTable
            End Get
        End Property
        Public Overrides ReadOnly Property IDCol As String
            Get
                Return c_ID
            End Get
        End Property
        Public Overrides ReadOnly Property Cols As List(Of String)
            Get
                Return mCols
            End Get
        End Property
        Public Property f_Name As String
            Get
                Return GetValue(c_Name)
            End Get
            Set(value As String)
                ' SetValue alone does not mark the column dirty. Without NewDirtyCol,
                ' Update_DirtyCols would leave this column unwritten.
                SetValue(c_Name, value) : NewDirtyCol(c_Name)
            End Set
        End Property
        Public Property f_Qty As Decimal
            Get
                ' GetValue gives Nothing for a null field, which VB converts to 0 for a Decimal.
                Return GetValue(c_Qty)
            End Get
            Set(value As Decimal)
                SetValue(c_Qty, value) : NewDirtyCol(c_Qty)
            End Set
        End Property

        ''' <summary>
        ''' Three constructors: an empty record, a record loaded by ID through the base constructor,
        ''' and a record bound to an Op.
        ''' </summary>
        Public Sub New(UserDefineTableName As String)
            MyBase.New()
            mTable = UserDefineTableName
        End Sub
        Public Sub New(UserDefineTableName As String, ID As Long)
            MyBase.New(UserDefineTableName, ID)
            mTable = UserDefineTableName
        End Sub
        Public Sub New(mop As Op, UserDefineTableName As String)
            MyBase.New()
            ' The Op is set before any read, so IDExistAndFill and the writes of this record run
            ' inside that transaction.
            MyBase.Op = mop
            mTable = UserDefineTableName
        End Sub
    End Class

    <Fact>
    Public Sub BaseTable_inserts_loads_writes_only_dirty_columns_and_deletes()
        Dim T As String = NewTable()
        Try
            Dim a As New t_DC_Test(T)
            a.f_Name = "first"
            ' Insert writes the assigned columns and fills IDValue from the identity column.
            a.Insert()
            Assert.True(a.IDValue > 0)

            Dim b As New t_DC_Test(T, a.IDValue)
            ' The loading constructor reads the row by ID, so the name written through record a is
            ' seen by b.
            Assert.Equal("first", b.f_Name)
            ' A null field reads as Nothing, so the typed getter gives 0.
            Assert.Null(b.GetValue("QTY"))
            Assert.Equal(0D, b.f_Qty)

            ' Someone else changes Name; b writes only the column it assigned.
            DC.Update(T, "Name", New Object() {"changed"}, "ID", a.IDValue)
            ' Only Qty is marked dirty. Update_DirtyCols therefore leaves Name alone, and the
            ' "changed" written by DC.Update survives.
            b.f_Qty = 2.5D
            b.Update_DirtyCols()
            Dim r As DataRow = DC.GetRow("Select Name, Qty From " & T & " Where ID=" & a.IDValue)
            Assert.Equal("changed", r("Name"))
            Assert.Equal(2.5D, CDec(r("Qty")))

            ' An unknown ID changes nothing.
            Assert.False(b.IDExistAndFill(a.IDValue + 1000))
            ' A failed fill leaves the values loaded before it in place.
            Assert.Equal(2.5D, b.f_Qty)

            b.Delete()
            ' After Delete, a fresh record cannot find the row by its old ID.
            Assert.False(New t_DC_Test(T).IDExistAndFill(a.IDValue))
        Finally
            DC.ExecuteNonQuery("Drop Table " & T)
        End Try
    End Sub

    <Fact>
    Public Sub BaseTable_writes_through_an_Op_are_undone_by_its_rollback()
        Dim T As String = NewTable()
        Try
            Dim mop As New Op(4, "test record", True, True, "")
            Dim a As New t_DC_Test(mop, T)
            a.f_Name = "undone"
            ' Insert(mop) writes inside the Op's open transaction.
            a.Insert(mop)
            ' Reads through the Op see the uncommitted row.
            Dim b As New t_DC_Test(mop, T)
            ' Record b reads through the same Op, so it sees the row that is not yet committed.
            Assert.True(b.IDExistAndFill(a.IDValue))
            mop.RollBack()
            ' A second RollBack after the first must not throw.
            mop.RollBack()
            ' After the rollback, a read outside the Op finds no row.
            Assert.Equal(0, DC.GetTable("Select ID From " & T, True).Rows.Count)
        Finally
            DC.ExecuteNonQuery("Drop Table " & T)
        End Try
    End Sub

#End Region

End Class
