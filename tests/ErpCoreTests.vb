''' <summary>
''' The ERP library's core jobs of organisation, accounting and warehouses: load the company group,
''' sign in and register the user, open an account book and query its ledger, stock and lots of a
''' product at a customer in an outside warehouse. Each test makes its
''' own company, unit, people and ledger tables in the stand-in database and loads the group the way the
''' programs do (RALDATECGroup.Load_V2).
''' </summary>
Public Class ErpCoreTests

    ''' <summary>
    ''' NewCompany: adds a company and one enabled unit (Bu) named "车间" plus the company name. It
    ''' returns the company's ID and passes the unit's ID back through Bu_ID.
    ''' </summary>
    Private Shared Function NewCompany(ByVal Name As String, ByRef Bu_ID As Integer) As Integer
        Dim C As Integer = AddCompany("", Name)
        Bu_ID = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled", New Object() {"车间" & Name, C, True}, "Bu_ID"))
        Return C
    End Function

    <Fact>
    Public Sub the_group_loads_its_companies_with_their_units_and_warehouses()
        Dim T As String = Tag()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("集团测试" & T, Bu_ID)
        ' A second unit of the same company, inserted after the first, for checking order and
        ' lookup by ID.
        Dim Bu2 As Integer = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled", New Object() {"二车间" & T, C, True}, "Bu_ID"))
        ' A warehouse of the company with AW_ID 0.
        Dim W As Integer = CInt(DC.Insert("Warehouse", "company_ID,Warehouse_Name,AW_ID", New Object() {C, "仓库" & T, 0}, "Warehouse_ID"))

        Dim Co As Company = LoadGroup(C)
        Assert.NotNull(Co)
        Assert.Equal("集团测试" & T, Co.ChineseName)
        Assert.Equal("B集团测试" & T, Co.Brief)
        ' Get_Company_By_Brief returns the very instance that LoadGroup gave, not a new copy.
        Assert.Same(Co, ERP_RALDATEC.RALDATECGroup.Get_Company_By_Brief("B集团测试" & T))

        ' The units of the company only, in table order, found by ID and by name through the group.
        Assert.Equal(2, Co.Bus.Count)
        ' Bus is indexed from 1 and keeps the order of insertion: the first unit, then the second.
        Assert.Equal(New Integer() {Bu_ID, Bu2}, New Integer() {Co.Bus(1).ID, Co.Bus(2).ID})
        Assert.Same(Co.Bus(2), ERP_RALDATEC.RALDATECGroup.GetBu(CLng(Bu2)))
        ' GetBu by Long ID and by name both reach through the group and return the same Bu objects
        ' that the company holds.
        Assert.Same(Co.Bus(1), ERP_RALDATEC.RALDATECGroup.GetBu("车间集团测试" & T))
        ' Each unit refers back to the company that holds it.
        Assert.Same(Co, Co.Bus(1).Company)

        Assert.Equal(1, Co.WareHouses.Count)
        Assert.Equal(W, Co.WareHouses(1).ID)
        Assert.Same(Co.WareHouses(1), Co.WareHouses.ItemByID(W))
        ' ItemByID gives Nothing for an ID the company does not have.
        Assert.Null(Co.WareHouses.ItemByID(W + 1))
    End Sub

    ''' <summary>
    ''' NewAccount: makes a department of company C, a role in it, a person and a Login row tying
    ''' them together with the encrypted password and the rights shown. All IDs come back through
    ''' the ByRef parameters.
    ''' </summary>
    Private Shared Sub NewAccount(ByVal C As Integer, ByVal PW As String, ByRef Dep As Integer, ByRef Role_ID As Integer, ByRef HR_ID As Integer, ByRef Login_ID As Integer)
        Dim T As String = Tag()
        Dep = CInt(DC.Insert("Department", "Department_Name,Company_ID", New Object() {"部门" & T, C}, "Department_ID"))
        Role_ID = CInt(DC.Insert("Role", "Role,Description,Department_ID,IsMaster", New Object() {"角色" & T, "", Dep, False}, "Role_ID"))
        HR_ID = CInt(DC.Insert("HR", "HR_Name", New Object() {"员工" & T}, "HR_ID"))
        Dim F As String = "HR_ID,Role_ID,Department_ID,Password,Date_Limit,DL_Unit,RecordInsert,RecordUpdate,RecordDelete,FileReadScope,FileModifyScope,FileDeleteScope"
        ' V must line up value for value with the column names in F. The password is stored
        ' encrypted with Simple3Des.
        Dim V As New List(Of Object) From {HR_ID, Role_ID, Dep, New Simple3Des().EncryptData(PW), 30, "d", True, True, False, 1, 1, 0}
        ' Where the stand-in's Login also has Role and Description columns, Role's Select * over
        ' Login and Role reads Login's: they then carry the role's own values.
        If DC.GetTable("Select * From Login Where 1=0", True).Columns.Contains("Role") Then
            ' Names and values are appended together, so F and V stay the same length.
            F &= ",Role,Description"
            V.AddRange(New Object() {"角色" & T, ""})
        End If
        Login_ID = CInt(DC.Insert("Login", F, V.ToArray, "Login_ID"))
    End Sub

    <Fact>
    Public Sub sign_in_through_Company_Login_registers_the_user_and_the_PC()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("登录测试" & Tag(), Bu_ID)
        Dim Dep, Role_ID, HR_ID, Login_ID As Integer
        NewAccount(C, "pw-" & Tag(), Dep, Role_ID, HR_ID, Login_ID)
        ' The stored password is read back and decrypted, and that plain text is what the sign-in
        ' below uses.
        Dim PW As String = New Simple3Des().DecryptData(CStr(DC.GetRow("Select Password From Login Where Login_ID=" & Login_ID)("Password")))
        ' The newest master password (SPW) is one the person does not use.
        Dim SPW_ID As Integer = CInt(DC.Isnull(DC.GetRow("Select Max(ID) As M From SPW")("M"), 0)) + 1
        ' Str_Y quotes the encrypted text as a SQL literal.
        DC.ExecuteNonQuery("Insert Into SPW (ID, SPW) Values (" & SPW_ID & ", " & DC.Str_Y(New Simple3Des().EncryptData("spw-" & Tag())) & ")")
        LoadGroup(C)
        ' theRole is cleared so that the checks below show Company.Login set it.
        ERP_RALDATEC.theRole = Nothing

        Assert.True(Company.Login(Dep, Role_ID, HR_ID, PW))

        ' The role of the person signed in.
        Dim R As Role = ERP_RALDATEC.theRole
        Assert.NotNull(R)
        Assert.Equal(CLng(HR_ID), CLng(R.HR_ID))
        Assert.Equal(CLng(Role_ID), CLng(R.ID))
        Assert.Equal(CLng(Login_ID), CLng(R.Login_ID))
        Assert.Equal(CLng(Dep), CLng(R.Department_ID))

        ' The sign-in is logged for the company, the user is marked active from this PC and the
        ' account is bound to this PC's address.
        Dim Log As DataTable = DC.GetTable("Select * From LoginLog Where HR_ID=" & HR_ID, True)
        Assert.Equal(1, Log.Rows.Count)
        ' IO is 1 for this sign-in. The later check shows a sign-out logged with 0.
        Assert.Equal(1, CInt(Log.Rows(0)("IO")))
        Assert.Equal(C, CInt(Log.Rows(0)("Company_ID")))
        Assert.Equal(Login_ID, CInt(Log.Rows(0)("Login_ID")))
        Dim Active As DataTable = DC.GetTable("Select * From LoginActive Where Login_ID=" & Login_ID, True)
        Assert.Equal(1, Active.Rows.Count)
        Assert.True(CBool(Active.Rows(0)("Active")))
        Assert.Equal(R.IP, CStr(Active.Rows(0)("IP")))
        Assert.Equal(R.IP, CStr(DC.GetRow("Select BindIP From Login Where Login_ID=" & Login_ID)("BindIP")))
        ' At least one, not exactly one: other rows for the same IP may already be active.
        Assert.True(CInt(DC.GetRow("Select Count(*) As N From LoginPC Where IP=" & DC.Str_Y(R.IP) & " And Active=1")("N")) >= 1)

        ' Signing in again (here with the master password) first logs the previous sign-in out.
        Dim Master As String = New Simple3Des().DecryptData(CStr(DC.GetRow("Select SPW From SPW Where ID=" & SPW_ID)("SPW")))
        ' The decrypted master password from the newest SPW row also signs the same account in.
        Assert.True(Company.Login(Dep, Role_ID, HR_ID, Master))
        Log = DC.GetTable("Select IO From LoginLog Where HR_ID=" & HR_ID & " Order By LID", True)
        ' Ordered by LID: 1 for the first sign-in, 0 for its sign-out, 1 for the new sign-in.
        Assert.Equal(New Integer() {1, 0, 1}, Log.Rows.Cast(Of DataRow).Select(Function(x) CInt(x("IO"))).ToArray)
    End Sub

    ''' <summary>
    ''' NewOutsideBook: creates the ledger table from the Ac_Pro_Create_Ac_Table script with
    ''' #TableName replaced, then a stock table. It creates the unit's lot table Lot_&lt;Bu_ID&gt;
    ''' only if it is missing, adds a Bu_Ac row of type 在外仓库帐 over these tables and returns the
    ''' book's ID.
    ''' </summary>
    Private Shared Function NewOutsideBook(ByVal C As Integer, ByVal Bu_ID As Integer, ByVal T As String) As Integer
        Dim Ac As String = "Ac_SO_" & T, Inv As String = "Inv_SO_" & T
        DC.ExecuteNonQuery(Ac_Book.Ac_Pro_Create_Ac_Table().Replace("#TableName", Ac))
        DC.ExecuteNonQuery("Create Table [" & Inv & "] ([Inv_ID] bigint IDENTITY(1,1) NOT NULL PRIMARY KEY, [LotID] bigint NULL, [Product_ID] int NULL, [PS_ID] int NULL, " &
                           "[Item_ID] int NULL, [IV_ID] int NULL, [Status_ID] int NULL, [Inv_Qty] decimal(19,4) NULL)")
        ' Lot_<Bu_ID> belongs to the unit, not the book, so it is created only when absent.
        If Not DC.Check_Table_Exist("Lot_" & Bu_ID) Then
            DC.ExecuteNonQuery("Create Table [Lot_" & Bu_ID & "] ([LotID] bigint IDENTITY(1,1) NOT NULL PRIMARY KEY, [LotNo] nvarchar(200) NULL, [LotDate] datetime NULL, " &
                               "[LotStatus_ID] int NULL, [IV_ID] int NULL, [Des_ID] bigint NULL, [Source_ID] bigint NULL, [LotDescription] nvarchar(200) NULL, [LotQty] decimal(19,4) NULL)")
        End If
        Return CInt(DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,StartDate",
                              New Object() {Bu_ID, C, "外库帐" & T, CInt(Ac_Book_Type.在外仓库帐), Ac, Inv, True, #1/1/2026#}, "Ac_Book_ID"))
    End Function

    <Fact>
    Public Sub outside_warehouse_book_opens_and_gives_a_customers_good_stock_and_lots()
        Dim T As String = Tag()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("外库测试" & T, Bu_ID)
        Dim Book_ID As Integer = NewOutsideBook(C, Bu_ID, T)
        Dim Co As Company = LoadGroup(C)

        ' The book by its ID, with the unit the group holds.
        Dim B As New Ac_Book(CLng(Book_ID))
        Assert.Equal("外库帐" & T, B.Name)
        Assert.Equal(Ac_Book_Type.在外仓库帐, B.Ac_Type)
        Assert.Equal("Ac_SO_" & T, B.Ac_Table)
        Assert.Equal("Inv_SO_" & T, B.Inv_Table)
        Assert.True(B.Active)
        Assert.Same(Co.GetBu(CLng(Bu_ID)), B.Bu)
        ' The unit lists exactly this book under 在外仓库帐 and none under 零部件帐.
        Assert.Equal(New Long() {Book_ID}, B.Bu.Get_Ac_Books_byType(Ac_Book_Type.在外仓库帐).Select(Function(x) x.ID).ToArray)
        Assert.Empty(B.Bu.Get_Ac_Books_byType(Ac_Book_Type.零部件帐))

        ' Lots at customer facility CF: two good ones (the older one listed first), one of another
        ' status; one good lot at another facility; stock of two versions.
        Dim CF As Integer = New Random().Next(100000, 900000)
        Dim PS As Integer = CF + 7
        Dim NewLot = Function(No As String, D As Date, St As Integer, Des As Integer) CLng(DC.Insert("Lot_" & Bu_ID, "LotNo,LotDate,LotStatus_ID,Des_ID",
                                                                                                     New Object() {No, D, St, Des}, "LotID"))
        Dim LA As Long = NewLot("A" & T, #1/5/2026#, 101, CF)
        Dim LB As Long = NewLot("B" & T, #1/3/2026#, 101, CF)
        Dim LX As Long = NewLot("X" & T, #1/1/2026#, 102, CF)
        Dim LO As Long = NewLot("O" & T, #1/1/2026#, 101, CF + 1)
        ' Stock rows: LA 10, LB 5 and LX 7 of PS; LO 100 of PS; LA 3 of PS+1.
        For Each R As Object() In New Object()() {New Object() {LA, PS, 10D}, New Object() {LB, PS, 5D}, New Object() {LX, PS, 7D},
                                                   New Object() {LO, PS, 100D}, New Object() {LA, PS + 1, 3D}}
            DC.Insert("Inv_SO_" & T, "LotID,PS_ID,Inv_Qty", R, "Inv_ID")
        Next

        ' The good stock of the version at the facility.
        Assert.Equal(15D, B.Get_SO_Inv_Good(CF, PS))
        ' The same lot LA is counted per version: 3 of PS+1.
        Assert.Equal(3D, B.Get_SO_Inv_Good(CF, PS + 1))
        Assert.Equal(100D, B.Get_SO_Inv_Good(CF + 1, PS))
        ' A facility with no lots gives 0, not DBNull.
        Assert.Equal(0D, B.Get_SO_Inv_Good(CF + 2, PS))

        ' The good lots to pick from, oldest first, nothing picked yet; the picked lots as text.
        Dim dt As DataTable = B.dtGet_SO_Inv_Good(CF, PS)
        ' LB comes before LA because its lot date is older, and LX is not listed.
        Assert.Equal(New Long() {LB, LA}, dt.Rows.Cast(Of DataRow).Select(Function(x) CLng(x("LotID"))).ToArray)
        Assert.Equal(New Decimal() {5D, 10D}, dt.Rows.Cast(Of DataRow).Select(Function(x) CDec(x("库存数量"))).ToArray)
        Assert.Equal("B" & T, CStr(dt.Rows(0)("批次号")))
        ' 批次出库数, the quantity picked from a lot, starts at 0 on every row.
        Assert.Equal(0D, CDec(dt.Rows(1)("批次出库数")))
        ' With nothing picked the text is empty.
        Assert.Equal("", B.dtGet_SO_Inv_String(dt))
        dt.Rows(1)("批次出库数") = 4
        ' Putting 4 on LA's row gives its lot number, a space and the quantity.
        Assert.Equal("A" & T & " 4", B.dtGet_SO_Inv_String(dt))
    End Sub

    <Fact>
    Public Sub outside_warehouse_book_gives_a_customers_good_stock_as_of_a_past_date()
        Dim T As String = Tag()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("外库日期" & T, Bu_ID)
        Dim Book_ID As Integer = NewOutsideBook(C, Bu_ID, T)
        LoadGroup(C)
        Dim B As New Ac_Book(CLng(Book_ID))
        Dim CF As Integer = New Random().Next(100000, 900000)
        Dim PS As Integer = CF + 7
        ' One good lot at CF.
        Dim Good As Long = CLng(DC.Insert("Lot_" & Bu_ID, "LotNo,LotDate,LotStatus_ID,Des_ID", New Object() {"G" & T, #1/5/2026#, 101, CF}, "LotID"))
        ' 10 received on 5 January, 4 issued on 10 February; 6 in stock now.
        For Each R As Object() In New Object()() {New Object() {#1/5/2026#, 1, 10D}, New Object() {#2/10/2026#, -1, 4D}}
            ' A receipt (Ac_IO 1) of 10 and, later, an issue (Ac_IO -1) of 4, both for lot Good
            ' and version PS.
            DC.Insert("Ac_SO_" & T, "Ac_Date,Ac_IO,LotID,PS_ID,Ac_Quantity", New Object() {R(0), R(1), Good, PS, R(2)}, "Ac_ID")
        Next
        ' The current stock row: 10 − 4 = 6.
        DC.Insert("Inv_SO_" & T, "LotID,PS_ID,Inv_Qty", New Object() {Good, PS, 6D}, "Inv_ID")

        ' Before the receipt's date the good stock is 0.
        Assert.Equal(0D, B.Get_SO_Inv_Good_ByDate(CF, PS, #1/4/2026#))
        ' After the receipt and before the issue it is 10.
        Assert.Equal(10D, B.Get_SO_Inv_Good_ByDate(CF, PS, #1/31/2026#))
        ' On the issue's own date the issue already counts (10 − 4 = 6), so the date bound is
        ' inclusive.
        Assert.Equal(6D, B.Get_SO_Inv_Good_ByDate(CF, PS, #2/10/2026#))
    End Sub
    <Fact>
    Public Sub parts_book_shows_its_recent_good_entries_and_finds_them_by_text_and_date()
        Dim T As String = Tag()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("零件帐测试" & T, Bu_ID)
        Dim Ac As String = "Ac_Part_" & T
        ' The parts ledger table comes from Ac_Part_Wujin_Create_Table with #TableName replaced.
        DC.ExecuteNonQuery(Ac_Book.Ac_Part_Wujin_Create_Table().Replace("#TableName", Ac))
        Dim Book_ID As Integer = CInt(DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,wujin,StartDate",
                                                New Object() {Bu_ID, C, "零件帐" & T, CInt(Ac_Book_Type.零部件帐), Ac, "Inv_Part_" & T, True, False, #1/1/2026#}, "Ac_Book_ID"))

        Dim Ty As Integer = CInt(DC.Insert("Item_Type", "Item_Type_Name", New Object() {"类型" & T}, "Item_Type_ID"))
        ' NewItem adds an item of type Ty and its version "A", and returns {Item_ID, IV_ID}.
        Dim NewItem = Function(Code As String)
                          Dim I As Integer = CInt(DC.Insert("Item", "Item,Item_Name,Item_Spec2,Item_Type_ID", New Object() {Code, "名称" & Code, "规格", Ty}, "Item_ID"))
                          Dim V As Integer = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {I, "A"}, "IV_ID"))
                          Return New Integer() {I, V}
                      End Function
        Dim IA() As Integer = NewItem("PA" & T), IB() As Integer = NewItem("PB" & T)
        Dim HR_ID As Integer = CInt(DC.Insert("HR", "HR_Name", New Object() {"仓管" & T}, "HR_ID"))
        ' The sheet header names warehouse keeper HR_ID. The entries point to it through SID,
        ' which is how 仓管员 is filled.
        Dim SID As Long = DC.Insert("Account_Sheet", "IO,Date,Title,Warehouse,Ac_Book_ID,Bu_ID", New Object() {1, #3/2/2026#, 801, HR_ID, Book_ID, Bu_ID}, "SID")
        Dim Lot As Long = DC.Insert("Lot", "LotNo,LotDate,LotStatus_ID,IV_ID", New Object() {"L" & T, #3/2/2026#, 101, IA(1)}, "LotID")
        ' Row adds one ledger entry of lot Lot on sheet SID with the given date, direction, title,
        ' item, quantity, status and record number.
        Dim Row = Function(D As Date, IO As Integer, Title As Integer, It() As Integer, Q As Decimal, St As Integer, No As String)
                      Return DC.Insert(Ac, "Ac_Date,Ac_IO,Ac_Title_ID,Item_ID,IV_ID,LotID,Ac_Quantity,Ac_RecordNo,SID,Status_ID,Ac_Entity_Name",
                                       New Object() {D, IO, Title, It(0), It(1), Lot, Q, No, SID, St, "供应商" & T}, "Ac_ID")
                  End Function
        ' R1 receives 10 of PA and R2 issues 4 of PA. R3 receives 6 of PB under status 102. R4
        ' receives 2 of PB: it is dated earliest but inserted last.
        Dim R1 As Long = Row(#3/2/2026#, 1, 801, IA, 10D, 101, "R1" & T)
        Dim R2 As Long = Row(#3/5/2026#, -1, 657, IA, 4D, 101, "R2" & T)
        Row(#3/6/2026#, 1, 801, IB, 6D, 102, "R3" & T)
        Dim R4 As Long = Row(#2/10/2026#, 1, 801, IB, 2D, 101, "R4" & T)

        LoadGroup(C)
        Dim B As New Ac_Book(CLng(Book_ID))
        Assert.Equal(Ac_Book_Type.零部件帐, B.Ac_Type)
        Assert.False(B.Wujin)

        ' The newest good entries first; the entry of another status is left out.
        Dim Recent As DataTable = B.DB_Get_Recent_50_With_SA()
        ' The order R4, R2, R1 follows Ac_ID from newest to oldest, not Ac_Date: R4 is dated first
        ' but entered last. R3 is left out by its status.
        Assert.Equal(New Long() {R4, R2, R1}, Recent.Rows.Cast(Of DataRow).Select(Function(x) CLng(x("Ac_ID"))).ToArray)
        Assert.Equal("PA" & T, CStr(Recent.Rows(1)("物料编码")))
        Assert.Equal(4D, CDec(Recent.Rows(1)("出库")))
        ' An issue shows its quantity under 出库 and DBNull under 入库.
        Assert.True(IsDBNull(Recent.Rows(1)("入库")))
        Assert.Equal("仓管" & T, CStr(Recent.Rows(2)("仓管员")))

        ' By text (item code, record number) and by a date range, in date order.
        Dim ByItem As DataTable = B.Get_Ac_Good_For_Warehouse("PA" & T, DateOption.不限)
        ' The item code PA finds R1 and R2, in date order.
        Assert.Equal(New Long() {R1, R2}, ByItem.Rows.Cast(Of DataRow).Select(Function(x) CLng(x("Ac_ID"))).ToArray)
        Dim ByNo As DataTable = B.Get_Ac_Good_For_Warehouse("R4" & T, DateOption.不限)
        ' The record number finds R4 alone.
        Assert.Equal(New Long() {R4}, ByNo.Rows.Cast(Of DataRow).Select(Function(x) CLng(x("Ac_ID"))).ToArray)
        ' Every code and record number holds T, so the date range alone selects. R1 and R4 fall
        ' before it, and R3 is left out by its status, which leaves only R2.
        Dim March As DataTable = B.Get_Ac_Good_For_Warehouse(T, DateOption.自定义, #3/3/2026#, #3/31/2026#)
        Assert.Equal(New Long() {R2}, March.Rows.Cast(Of DataRow).Select(Function(x) CLng(x("Ac_ID"))).ToArray)
    End Sub
    <Fact>
    Public Sub part_stock_report_edits_are_saved_with_their_log_and_only_to_a_report_of_that_book_type()
        Dim T As String = Tag()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("月报测试" & T, Bu_ID)
        Dim Co As Company = LoadGroup(C)
        Dim B As Bu = Co.GetBu(CLng(Bu_ID))
        Dim NewItem = Function(Code As String) CInt(DC.Insert("Item", "Item,Item_Name", New Object() {Code & T, "名称" & Code}, "Item_ID"))
        Dim IA As Integer = NewItem("MA"), IB As Integer = NewItem("MB"), IC As Integer = NewItem("MC")
        ' A report header of book type 零部件帐 with two lines: A (5 brought in, 5 carried) and B (1
        ' and 1). IV_ID reuses the item ID.
        Dim MR As Long = DC.Insert("WMRi", "Bu_ID,Ac_Type,Year,Month,Title,Deleted", New Object() {Bu_ID, CInt(Ac_Book_Type.零部件帐), 2026, 3, "旧" & T, False}, "MR_ID")
        Dim LA As Long = DC.Insert("WMRi_Item", "MR_ID,Item_ID,IV_ID,Inv_lm,Inv_Qty", New Object() {MR, IA, IA, 5D, 5D}, "MRI_ID")
        Dim LB As Long = DC.Insert("WMRi_Item", "MR_ID,Item_ID,IV_ID,Inv_lm,Inv_Qty", New Object() {MR, IB, IB, 1D, 1D}, "MRI_ID")

        ' The lines as the editor shows them, each column with the field it stands for.
        Dim Fields As New List(Of String)
        ' Fields is filled in column order, so Fields(i) is the stored field of column i of dt.
        Dim dt As DataTable = B.WMRi_Get_Month_Report_Part_For_Edit(MR, Fields)
        Assert.Equal(dt.Columns.Count, Fields.Count)
        Assert.Equal(New Long() {LA, LB}, dt.Rows.Cast(Of DataRow).Select(Function(x) CLng(x("RowID"))).ToArray)
        ' Column 结转数量 stands for the field Inv_Qty.
        Assert.Equal("Inv_Qty", Fields(dt.Columns("结转数量").Ordinal))
        Assert.Equal(5D, CDec(dt.Rows(0)("上月数量")))
        ' A line not yet changed has an empty State.
        Assert.Equal("", CStr(dt.Rows(0)("State")))

        ' The editor's three kinds of change: a cell of line A, line B deleted, a line of item C added.
        Dim Edits As New Edits
        ' Msg builds one edit-log entry for a WMRi_Item line, keyed by MRI_ID under report MR_ID.
        Dim Msg = Function(DML As String, RowID As Long, Content As Long, Field As String, FieldAlias As String)
                      Return New t_EditMsg With {.f_ObID = 1, .f_DT = "WMRi_Item", .f_DML = DML, .f_IDCol = "MRI_ID", .f_IDVal = RowID, .f_SubIDCol = "MR_ID",
                                                 .f_SubIDVal = MR, .f_ContentID = Content, .f_Field = Field, .f_FieldAlias = FieldAlias, .f_OLDValue = "5", .f_OPer = 1,
                                                 .f_OPIP = "127.0.0.1", .f_OPPC = "PC"}
                  End Function
        ' Two cells of line A change, but only the Inv_Qty change is logged, and only that one is
        ' expected in the table afterwards.
        dt.Rows(0)("结转数量") = 8D
        dt.Rows(0)("备注") = "不存"
        dt.Rows(0)("State") = "Update"
        Edits.Add(Msg("Update", LA, IA, "Inv_Qty", "结转数量"))
        ' Deleted carries the removed line's ID apart from dt, whose row is removed below.
        Dim Deleted As New ArrayList From {LB}
        Edits.Add(Msg("Delete", LB, IB, "", ""))
        dt.Rows.RemoveAt(1)
        Dim N As DataRow = dt.NewRow
        ' RowID 0 marks a line not yet stored. The rest fills the editor's columns for item C.
        N("RowID") = 0 : N("ID") = IC : N("IV_ID") = IC : N("上月数量") = 0 : N("本月采购数量") = 3D : N("结转数量") = 3D : N("备注") = "" : N("State") = "Insert"
        dt.Rows.Add(N)
        Edits.Add(Msg("Insert", 0, IC, "", ""))

        ' A report of another book type is refused and nothing is written.
        Assert.ThrowsAny(Of ApplicationException)(Sub() B.Update_MR(MR_Type.仓库库存月报_零件_仅数量, MR, "新" & T, dt, Deleted, Edits, Ac_Book_Type.成品帐))
        ' The refused save left both original lines in place.
        Assert.Equal(2, CInt(DC.GetRow("Select Count(*) As N From WMRi_Item Where MR_ID=" & MR)("N")))

        ' With the matching book type the same edits are saved.
        B.Update_MR(MR_Type.仓库库存月报_零件_仅数量, MR, "新" & T, dt, Deleted, Edits, Ac_Book_Type.零部件帐)
        Assert.Equal("新" & T, CStr(DC.GetRow("Select Title From WMRi Where MR_ID=" & MR)("Title")))
        Dim Lines As DataTable = DC.GetTable("Select * From WMRi_Item Where MR_ID=" & MR & " Order By MRI_ID", True)
        Assert.Equal(2, Lines.Rows.Count)
        ' Only the logged field of line A is written, not its other cells.
        Assert.Equal(LA, CLng(Lines.Rows(0)("MRI_ID")))
        Assert.Equal(8D, CDec(Lines.Rows(0)("Inv_Qty")))
        Assert.Equal(5D, CDec(Lines.Rows(0)("Inv_lm")))
        Assert.True(IsDBNull(Lines.Rows(0)("Remark")))
        Assert.Equal(IC, CInt(Lines.Rows(1)("Item_ID")))
        Assert.Equal(3D, CDec(Lines.Rows(1)("PurIn_Qty")))
        Assert.Equal(3D, CDec(Lines.Rows(1)("Inv_Qty")))
        ' After saving, the new line's RowID in dt holds its new MRI_ID and its State is cleared.
        Assert.Equal(CLng(Lines.Rows(1)("MRI_ID")), CLng(dt.Rows(1)("RowID")))
        Assert.Equal("", CStr(dt.Rows(1)("State")))
        ' One log row is stored for each of the three edits.
        Assert.Equal(3, CInt(DC.GetRow("Select Count(*) As N From EditMsg Where DT='WMRi_Item' And SubIDVal=" & MR)("N")))
    End Sub

    <Fact>
    Public Sub part_stock_figures_are_recalculated_month_by_month_from_the_parts_ledger()
        Dim T As String = Tag()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("重算测试" & T, Bu_ID)
        Dim Ac As String = "Ac_PartMR_" & T
        DC.ExecuteNonQuery(Ac_Book.Ac_Part_Wujin_Create_Table().Replace("#TableName", Ac))
        DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,wujin,StartDate",
                  New Object() {Bu_ID, C, "零件帐" & T, CInt(Ac_Book_Type.零部件帐), Ac, "Inv_PartMR_" & T, True, False, #1/1/2026#}, "Ac_Book_ID")
        ' A random number serves as both Item_ID and IV_ID. No Item row is needed for this report.
        Dim Item As Integer = New Random().Next(100000, 900000)
        Dim Row = Sub(D As Date, IO As Integer, Title As Integer, Q As Decimal, St As Integer)
                      DC.Insert(Ac, "Ac_Date,Ac_IO,Ac_Title_ID,Item_ID,IV_ID,Ac_Quantity,Status_ID", New Object() {D, IO, Title, Item, Item, Q, St}, "Ac_ID")
                  End Sub
        Row(#1/1/2026#, 1, 800, 20D, 101)     ' stock taken when the book opened
        Row(#2/3/2026#, 1, 801, 10D, 101)     ' arrival
        Row(#2/9/2026#, -1, 657, 4D, 101)     ' issue
        Row(#2/12/2026#, 1, 801, 3D, 102)     ' arrival held under another status
        Row(#3/1/2026#, 1, 809, 5D, 101)      ' other receipt
        Row(#3/2/2026#, 1, 801, 9D, 101)      ' another item's arrival
        ' The 9 arrival is moved to another item after it is inserted, so it must drop out of this
        ' item's figures.
        DC.ExecuteNonQuery("Update [" & Ac & "] Set Item_ID=" & (Item + 1) & " Where Ac_Quantity=9")
        Dim B As Bu = LoadGroup(C).GetBu(CLng(Bu_ID))

        ' One row for each month from 2026-2 to 2026-3.
        Dim dt As DataTable = B.WMRi_Part_Generate_Item(Item, 2026, 2, 2026, 3)
        ' F reads the cell of row R whose column name DC.TSL gives for a WMRi_Item field.
        Dim F = Function(R As Integer, Field As String) CDec(dt.Rows(R)(DC.TSL("WMRi_Item", Field)))
        Assert.Equal(2, dt.Rows.Count)
        ' Month 2: 20 brought in (the opening entry, which the year totals do not count), 10
        ' arrived, 4 issued, 26 carried; the status-102 arrival of 3 is counted as not good. Month
        ' 3: 26 brought in, 5 other receipt, 31 carried; year totals 10 + 5 = 15 in and 4 out; the
        ' 3 not good is carried.
        Assert.Equal(New Integer() {2, 3}, New Integer() {CInt(dt.Rows(0)("月")), CInt(dt.Rows(1)("月"))})
        ' February: 20 brought in, 10 arrived, 4 issued, 26 carried; 3 held under another status.
        Assert.Equal(New Decimal() {20D, 10D, 10D, 0D, 4D, 26D, 10D, 4D, 0D, 3D},
                     New String() {"Inv_lm", "In_Qty", "PurIn_Qty", "OtherIn_Qty", "Out_Qty", "Inv_Qty", "Y_IN", "Y_Out", "InvNG_LM", "InvNG_Qty"}.Select(Function(x) F(0, x)).ToArray)
        ' March carries February's stock on; the year's totals go on adding up.
        Assert.Equal(New Decimal() {26D, 5D, 0D, 5D, 0D, 31D, 15D, 4D, 3D, 3D},
                     New String() {"Inv_lm", "In_Qty", "PurIn_Qty", "OtherIn_Qty", "Out_Qty", "Inv_Qty", "Y_IN", "Y_Out", "InvNG_LM", "InvNG_Qty"}.Select(Function(x) F(1, x)).ToArray)
    End Sub
    <Fact>
    Public Sub Outside_warehouse_monthly_report_sums_each_versions_stock_and_movements_of_the_month()
        Dim T As String = Tag()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("外库月报" & T, Bu_ID)
        Dim Book_ID As Integer = NewOutsideBook(C, Bu_ID, T)
        Dim W As Integer = CInt(DC.Insert("Warehouse", "company_ID,Warehouse_Name", New Object() {C, "外库" & T}, "Warehouse_ID"))
        Dim AW As Integer = CInt(DC.Insert("Awarehouse", "Warehouse_ID,Company_ID,AW_Name", New Object() {W, C, "外库" & T}, "AW_ID"))
        ' Ties the book to warehouse W, the one that outside warehouse AW belongs to.
        DC.ExecuteNonQuery("Insert Into Bu_W_Ac (Ac_Book_ID, Warehouse_ID) Values (" & Book_ID & ", " & W & ")")
        Dim PS As Integer = New Random().Next(100000, 900000)
        ' Row uses P as PS_ID and derives the other keys from it: Product_ID P+1, Item_ID P+2,
        ' IV_ID P+3.
        Dim Row = Sub(D As Date, IO As Integer, Title As Integer, P As Integer, Q As Decimal, St As Integer)
                      DC.Insert("Ac_SO_" & T, "Ac_Date,Ac_IO,Ac_Title_ID,Product_ID,PS_ID,Item_ID,IV_ID,Ac_Quantity,Status_ID",
                                New Object() {D, IO, Title, P + 1, P, P + 2, P + 3, Q, St}, "Ac_ID")
                  End Sub
        Row(#1/1/2026#, 1, 800, PS, 50D, 101)     ' stock taken when the book opened
        Row(#1/20/2026#, 1, 821, PS, 5D, 102)     ' a return held as not good
        Row(#2/2/2026#, 1, 801, PS, 20D, 101)     ' received from the factory
        Row(#2/3/2026#, 1, 809, PS, 4D, 106)      ' other receipt, into the spare stock
        Row(#2/5/2026#, -1, 802, PS, 30D, 101)    ' taken by the customer
        Row(#2/6/2026#, -1, 811, PS, 2D, 106)     ' spare parts, taken from the spare stock
        Row(#2/7/2026#, 1, 817, PS, 1D, 102)      ' a warranty return, held as not good
        Row(#3/2/2026#, 1, 805, PS, 100D, 101)    ' next month
        Row(#4/2/2026#, 1, 805, PS + 10, 9D, 101) ' a version with nothing before April
        Dim B As Bu = LoadGroup(C).GetBu(CLng(Bu_ID))

        ' The report covers the month of the given date.
        Dim dt As DataTable = B.Generate_SO_WR(AW, New Ac_Book(CLng(Book_ID)), B, #2/15/2026#)
        ' One row only: version PS+10 has nothing before its entry in month 4, and month 3's
        ' receipt falls after the month.
        Assert.Equal(1, dt.Rows.Count)
        Dim R As DataRow = dt.Rows(0)
        Assert.Equal(New Integer() {PS + 1, PS, PS + 2, PS + 3}, New String() {"Product_ID", "PS_ID", "Item_ID", "IV_ID"}.Select(Function(x) CInt(R(x))).ToArray)
        Dim Names() As String = {"上月库存", "上月不合格库存", "本月合格入库", "本月不合格入库", "其它入库", "配套出库", "备品出库", "卖售后",
                                 "退工程变更", "退零公里退货", "退三包索赔", "其它出库", "本月合格结余", "本月不合格结余"}
        ' 50 good and 5 not good brought in; 20 good and 1 not good received; 4 other receipts; 30
        ' taken by the customer, 2 spare parts out. The warranty return of 1 counts both as
        ' not-good receipt and under 退三包索赔. Good balance 50 + 20 + 4 − 30 − 2 = 42, not-good
        ' balance 5 + 1 = 6.
        Assert.Equal(New Decimal() {50D, 5D, 20D, 1D, 4D, 30D, 2D, 0D, 0D, 0D, 1D, 0D, 42D, 6D}, Names.Select(Function(x) CDec(R(x))).ToArray)
        ' The saved report takes the version's keys from the row (frmGenerateSOMR.btnSave_Click).
        Dim Item As New t_WMR_SO_Item
        ' The saved report item must take PS_ID from the report row.
        Item.FillObject_ByDataRow(R)
        Assert.Equal(PS, CInt(Item.f_PS_ID))
    End Sub
    <Fact>
    Public Sub Part_stock_by_place_and_lot_splits_what_is_left_in_new_packages_from_the_rest()
        Dim T As String = Tag()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("库位测试" & T, Bu_ID)
        Dim Inv As String = "ASP2_Inv_" & T, Box As String = "Box_Basic_" & T
        ' The unit's place stock table and its box table. The two definition rows below name them
        ' for the unit.
        DC.ExecuteNonQuery("Create Table [" & Inv & "] ([ASI_ID] bigint IDENTITY(1,1) NOT NULL PRIMARY KEY, [IST_ID] int NULL, [Sub_IST_ID] int NULL, [Item_ID] int NULL, [IV_ID] int NULL, [LotID] bigint NULL, [Qty] decimal(19,4) NULL)")
        DC.ExecuteNonQuery("Create Table [" & Box & "] ([SMLI_ID] bigint NOT NULL PRIMARY KEY, [LotID] bigint NULL, [Item_ID] int NULL, [IV_ID] int NULL, [Left_Qty] decimal(19,4) NULL, [Ist_ID] int NULL, [Sub_Ist_ID] int NULL)")
        DC.Insert("Account_Storage_Part2_Definition", "Bu_ID,Table_Storage_Inv", New Object() {Bu_ID, Inv}, "Bu_ID")
        DC.Insert("Bu_Part_Box_Definition", "Bu_ID,Bu_Part_Box_Basic", New Object() {Bu_ID, Box}, "Bu_ID")
        Dim It As Integer = CInt(DC.Insert("Item", "Item,Item_Name,Item_Spec2", New Object() {"S" & T, "零件" & T, "M6"}, "Item_ID"))
        Dim IV As Integer = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {It, "B"}, "IV_ID"))
        Dim S As Integer = CInt(DC.Insert("Item_Storage", "Ist_Name,Bu_ID", New Object() {"A区", Bu_ID}, "Ist_ID"))
        Dim SS As Integer = CInt(DC.Insert("Item_Storage_Sub", "Ist_ID,Ist_Name,Bu_ID", New Object() {S, "01", Bu_ID}, "Sub_Ist_ID"))
        ' L1 is the newer lot, L2 the older, and only L1 has a print record.
        Dim L1 As Long = DC.Insert("Lot", "LotNo,LotDate,LotStatus_ID,IV_ID", New Object() {"L1" & T, #1/5/2026#, 101, IV}, "LotID")
        Dim L2 As Long = DC.Insert("Lot", "LotNo,LotDate,LotStatus_ID,IV_ID", New Object() {"L2" & T, #1/3/2026#, 101, IV}, "LotID")
        DC.Insert("LotPrint", "LotID,Printer_Name,PrintTime", New Object() {L1, "P", Now}, "LP_ID")
        ' Place stock: L1 holds 10 and L2 holds 6, both at sub-place SS.
        For Each R As Object() In New Object()() {New Object() {L1, 10D}, New Object() {L2, 6D}}
            DC.Insert(Inv, "IST_ID,Sub_IST_ID,Item_ID,IV_ID,LotID,Qty", New Object() {S, SS, It, IV, R(0), R(1)}, "ASI_ID")
        Next
        ' Boxes of lot 1 hold 7 of its 10; lot 2's box holds more than the place has; an empty box counts nothing.
        Dim No As Long = CLng(New Random().Next(1, 100000000)) * 10
        ' Boxes of L1 hold 4 + 3 = 7 (the empty one adds nothing), and L2's box holds 8.
        For Each R As Object() In New Object()() {New Object() {L1, 4D}, New Object() {L1, 3D}, New Object() {L2, 8D}, New Object() {L1, 0D}}
            No += 1
            DC.ExecuteNonQuery("Insert Into [" & Box & "] (SMLI_ID, LotID, Item_ID, IV_ID, Left_Qty, Ist_ID, Sub_Ist_ID) Values (" & No & ", " & R(0) & ", " & It & ", " & IV & ", " & R(1) & ", " & S & ", " & SS & ")")
        Next
        Dim B As Bu = LoadGroup(C).GetBu(CLng(Bu_ID))

        Dim dt As DataTable = B.Get_Part_Inv_IV_ID(IV)
        ' L2 comes first because its lot date is older.
        Assert.Equal(New Long() {L2, L1}, dt.Rows.Cast(Of DataRow).Select(Function(x) CLng(x("LotID"))).ToArray)
        ' By lot the box total is not capped: L2 shows 8 in new packages against 6 in stock,
        ' leaving 6 − 8 = −2.
        Assert.Equal(New Decimal() {6D, 8D, -2D}, New String() {"库存", "新包装库存", "旧包装库存"}.Select(Function(x) CDec(dt.Rows(0)(x))).ToArray)
        ' L1: 10 in stock, 7 in boxes, 10 − 7 = 3 in old packages.
        Assert.Equal(New Decimal() {10D, 7D, 3D}, New String() {"库存", "新包装库存", "旧包装库存"}.Select(Function(x) CDec(dt.Rows(1)(x))).ToArray)
        ' 单元 joins the place name and the sub-place name with a dot.
        Assert.Equal("A区.01", CStr(dt.Rows(0)("单元")))
        Assert.False(CBool(dt.Rows(0)("已打印")))
        ' 已打印 is true only for the lot that has a LotPrint row.
        Assert.True(CBool(dt.Rows(1)("已打印")))

        ' By place, the boxes count at most the stock there.
        Dim ON_ As DataRow = B.Get_Part_Inv_Old_New().Select("IV_ID=" & IV).Single
        ' By place the totals are summed first: 16 in stock, 15 in boxes (within 16), 16 − 15 = 1
        ' in old packages.
        Assert.Equal(New Decimal() {16D, 15D, 1D}, New String() {"库存", "新包装库存", "旧包装库存"}.Select(Function(x) CDec(ON_(x))).ToArray)

        ' The parts a plan's bill of materials uses.
        Dim PIV As Integer = IV + 1000000
        Dim Abv As Integer = CInt(DC.Insert("Abomv", "Active,IV_ID", New Object() {True, PIV}, "Abv_ID"))
        ' The active bill version of PIV uses the part, 2 to one.
        DC.Insert("Abom", "IV_ID,Item_ID,Abv_ID,Qty", New Object() {IV, It, Abv, 2D}, "AB_ID")
        Dim MW As New t_MPI_WC
        MW.f_IV_ID = PIV
        Dim ByPlan As DataTable = B.Get_Part_Inv_MPIWC(MW)
        Assert.Equal(1, ByPlan.Rows.Count)
        ' The plan's part gets the same place figures as above.
        Assert.Equal(New Decimal() {16D, 15D, 1D}, New String() {"库存", "新包装库存", "旧包装库存"}.Select(Function(x) CDec(ByPlan.Rows(0)(x))).ToArray)
        MW.f_IV_ID = PIV + 1
        ' A version with no bill gives no rows.
        Assert.Equal(0, B.Get_Part_Inv_MPIWC(MW).Rows.Count)
    End Sub

    <Fact>
    Public Sub Part_stock_of_the_company_gives_each_versions_daily_use_from_its_latest_month_report_and_days_of_cover()
        Dim T As String = Tag()
        Dim Inv As String = "Inv_PartDU_" & T
        Dim B As Bu = PartsBook(T, "Ac_PartDU_" & T, Inv)
        Dim IV As Integer
        Dim It As Integer = PartInGoodAndBadLot("DU" & T, T, Inv, IV)
        ' Two month reports, numbered months 1 and 3, with Ave_Use 1 and 3. The latest month gives
        ' the daily use.
        For Each Use As Decimal In New Decimal() {1D, 3D}
            Dim WR As Long = DC.Insert("WMR", "Bu_ID,Year,Month", New Object() {B.ID, 2026, CInt(Use)}, "WR_ID")
            DC.Insert("WMR_Item", "WR_ID,Item_ID,IV_ID,Ave_Use", New Object() {WR, It, IV, Use}, "WRI_ID")
        Next

        Dim R0 As DataRow = B.Company.db_Get_Part_Inventory("DU" & T).Rows.Cast(Of DataRow).Single
        ' Stock 30 counts only the good lot. Daily use 3 comes from month 3, and days of cover are
        ' 30 / 3 = 10.
        Assert.Equal(New Single() {30, 3, 10}, New String() {"库存", "日均用量", "库存可用天数"}.Select(Function(x) CSng(R0(x))).ToArray)
        Assert.Equal(IV, CInt(R0("IV_ID")))
    End Sub

    <Fact>
    Public Sub The_stock_count_window_lists_the_warehouses_counts_of_the_last_three_months()
        Dim T As String = Tag()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("盘存测试" & T, Bu_ID)
        Dim W As Integer = CInt(DC.Insert("Warehouse", "company_ID,Warehouse_Name", New Object() {C, "仓库" & T}, "Warehouse_ID"))
        Dim Count = Sub(Name As String, Ty As Ac_Book_Type, At As Date)
                        DC.Insert("CheckInventory", "CI_Name,Ac_Type,Bu_ID,Warehouse_ID,Insert_Time", New Object() {Name & T, CInt(Ty), Bu_ID, W, At}, "CI_ID")
                    End Sub
        ' Three counts: a parts count made now, a parts count six months back and a finished-goods
        ' count made now.
        Count("本月", Ac_Book_Type.零部件帐, Now)
        Count("半年前", Ac_Book_Type.零部件帐, Now.AddMonths(-6))
        Count("成品", Ac_Book_Type.成品帐, Now)
        Dim Co As Company = LoadGroup(C)

        ' The window for warehouse W and type 零部件帐 lists only the recent parts count. The old one
        ' and the other type are left out.
        Using F As New frmCheckInventory(Co.WareHouses.ItemByID(W), Co.GetBu(CLng(Bu_ID)), Ac_Book_Type.零部件帐)
            F.Show()
            ' Member reads the window's grid field, which has no public access.
            Dim dt As DataTable = Member(F, "fgCIQuery").DataSource
            Assert.Equal(New String() {"本月" & T}, dt.Rows.Cast(Of DataRow).Select(Function(x) CStr(x("盘存名称"))).ToArray)
        End Using
    End Sub
    <Fact>
    Public Sub Parts_ledger_triggers_keep_a_four_decimal_price_when_a_lot_row_is_made_again()
        Dim T As String = Tag()
        Dim Ac As String = "Ac_PartTr_" & T, Inv As String = "Inv_PartTr_" & T
        ' The ledger table, its stock table and three triggers are made from scripts whose
        ' #TableName and #InvName are replaced. The stock rows below are kept only by these
        ' triggers.
        DC.ExecuteNonQuery(Ac_Book.Ac_Part_Wujin_Create_Table().Replace("#TableName", Ac))
        DC.ExecuteNonQuery(Ac_Book.Ac_Part_Wujin_Create_Inv_Table().Replace("#InvName", Inv))
        For Each Tr As String In New String() {Ac_Book.Ac_Part_Wujin_Create_Trigger_Insert, Ac_Book.Ac_Part_Wujin_Create_Trigger_Update, Ac_Book.Ac_Part_Wujin_Create_Trigger_Delete}
            DC.ExecuteNonQuery(Tr.Replace("#TableName", Ac).Replace("#InvName", Inv))
        Next
        Dim It As Integer = New Random().Next(100000, 900000)
        Dim L1 As Long = DC.Insert("Lot", "LotNo,LotStatus_ID,IV_ID", New Object() {"P1" & T, 101, It}, "LotID")
        Dim L2 As Long = DC.Insert("Lot", "LotNo,LotStatus_ID,IV_ID", New Object() {"P2" & T, 101, It}, "LotID")
        ' Row adds a receipt (title 801) or an issue (title 657) of the given lot, always priced
        ' at 1.2345.
        Dim Row = Function(IO As Integer, Lot As Long, Q As Decimal)
                      Return DC.Insert(Ac, "Ac_Date,Ac_IO,Ac_Title_ID,Item_ID,IV_ID,LotID,Ac_Quantity,Ac_Price,Status_ID",
                                       New Object() {#3/2/2026#, IO, If(IO = 1, 801, 657), It, It, Lot, Q, 1.2345D, 101}, "Ac_ID")
                  End Function
        Dim Price = Function(Lot As Long) CDec(DC.GetRow("Select Inv_Price From [" & Inv & "] Where LotID=" & Lot)("Inv_Price"))

        ' An issue that empties lot 1, then deleted: the lot's stock row is made again.
        Row(1, L1, 10D)
        ' The issue takes all 10 of lot 1, and the trigger removes the lot's stock row.
        Dim Issue As Long = Row(-1, L1, 10D)
        Assert.Equal(0, CInt(DC.GetRow("Select Count(*) As N From [" & Inv & "] Where LotID=" & L1)("N")))
        ' Deleting the issue makes the trigger create the lot's row again, with the price kept to
        ' four decimals.
        DC.ExecuteNonQuery("Delete From [" & Ac & "] Where Ac_ID=" & Issue)
        Assert.Equal(1.2345D, Price(L1))

        ' A receipt moved to lot 2, which has no stock row yet.
        Dim R2 As Long = Row(1, L1, 5D)
        ' Moving the receipt to L2 takes 5 off L1 and creates L2's stock row with the entry's
        ' price.
        DC.ExecuteNonQuery("Update [" & Ac & "] Set LotID=" & L2 & " Where Ac_ID=" & R2)
        Assert.Equal(1.2345D, Price(L2))
        Assert.Equal(5D, CDec(DC.GetRow("Select Inv_Qty From [" & Inv & "] Where LotID=" & L2)("Inv_Qty")))

        ' One statement lowers both receipts (10 in lot 1, 5 in lot 2) to 4: both lots follow.
        DC.ExecuteNonQuery("Update [" & Ac & "] Set Ac_Quantity=4 Where Ac_IO=1")
        ' L1 goes from 10 to 4 and L2 from 5 to 4, so the trigger handles every row of a multi-row
        ' update.
        Assert.Equal(New Decimal() {4D, 4D}, New Long() {L1, L2}.Select(Function(L) CDec(DC.GetRow("Select Inv_Qty From [" & Inv & "] Where LotID=" & L)("Inv_Qty"))).ToArray)
    End Sub

    <Fact>
    Public Sub Parts_ledger_balances_are_recalculated_from_a_first_movement_that_is_an_issue()
        Dim T As String = Tag()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("结存测试" & T, Bu_ID)
        Dim Ac As String = "Ac_PartLeft_" & T
        DC.ExecuteNonQuery(Ac_Book.Ac_Part_Wujin_Create_Table().Replace("#TableName", Ac))
        Dim Book_ID As Integer = CInt(DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,wujin,StartDate",
                                                New Object() {Bu_ID, C, "零件帐" & T, CInt(Ac_Book_Type.零部件帐), Ac, "Inv_PartLeft_" & T, True, False, #1/1/2026#}, "Ac_Book_ID"))
        Dim It As Integer = New Random().Next(100000, 900000)
        Dim Lot As Long = DC.Insert("Lot", "LotNo,LotStatus_ID,IV_ID", New Object() {"B" & T, 101, It}, "LotID")
        Dim Row = Function(D As Date, IO As Integer, Q As Decimal)
                      Return DC.Insert(Ac, "Ac_Date,Ac_IO,Ac_Title_ID,Item_ID,IV_ID,LotID,Ac_Quantity,Status_ID",
                                       New Object() {D, IO, If(IO = 1, 801, 657), It, It, Lot, Q, 101}, "Ac_ID")
                  End Function
        ' The lot's first movement is an issue of 4, followed by a receipt of 10.
        Row(#3/2/2026#, -1, 4D)
        Row(#3/3/2026#, 1, 10D)
        LoadGroup(C)
        Dim B As New Ac_Book(CLng(Book_ID))
        Dim Left = Function() DC.GetTable("Select Ac_Left From [" & Ac & "] Order By Ac_ID", True).Rows.Cast(Of DataRow).Select(Function(x) CDec(x("Ac_Left"))).ToArray

        ' Ac_Left is a running balance per entry in Ac_ID order, starting from 0: −4, then −4 + 10
        ' = 6. It may go below zero.
        B.Re_Calculate_Left()
        Assert.Equal(New Decimal() {-4D, 6D}, Left())

        ' Balances are cleared, and the recalculation for one item must fill them in again the
        ' same way.
        DC.ExecuteNonQuery("Update [" & Ac & "] Set Ac_Left=Null")
        B.Re_Calculate_Left_Item(It)
        Assert.Equal(New Decimal() {-4D, 6D}, Left())
    End Sub

    ''' <summary>
    ''' A part (version A) with 30 in a good lot and 7 in a rejected lot, both rows of stock table Inv under
    ''' status 101; returns the item, and its version in IV.
    ''' </summary>
    Private Shared Function PartInGoodAndBadLot(Code As String, T As String, Inv As String, ByRef IV As Integer) As Integer
        Dim It As Integer = CInt(DC.Insert("Item", "Item,Item_Name", New Object() {Code, "零件" & T}, "Item_ID"))
        IV = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {It, "A"}, "IV_ID"))
        Dim Good As Long = DC.Insert("Lot", "LotNo,LotStatus_ID,IV_ID", New Object() {"G" & T, 101, IV}, "LotID")
        Dim Bad As Long = DC.Insert("Lot", "LotNo,LotStatus_ID,IV_ID", New Object() {"B" & T, 102, IV}, "LotID")
        ' Both stock rows have status 101. Good and bad differ only by the lot's LotStatus_ID.
        For Each R As Object() In New Object()() {New Object() {Good, 30D}, New Object() {Bad, 7D}}
            DC.Insert(Inv, "Item_ID,IV_ID,LotID,Status_ID,Inv_Qty", New Object() {It, IV, R(0), 101, R(1)}, "Inv_ID")
        Next
        Return It
    End Function

    <Fact>
    Public Sub Good_stock_of_a_part_is_found_in_the_units_parts_book()
        Dim T As String = Tag()
        Dim Inv As String = "Inv_PartGI_" & T
        Dim B As Bu = PartsBook(T, "Ac_PartGI_" & T, Inv)
        ' The literal 0 goes to the ByRef IV through a temporary, so the version is not kept.
        Dim It As Integer = PartInGoodAndBadLot("GI" & T, T, Inv, 0)
        ' The active book of type 零部件帐 of the unit made by PartsBook.
        Dim Book As Ac_Book = B.Ac_Books.Get_Active_Book(Ac_Book_Type.零部件帐)

        Dim dt As DataTable = Ac_Book.Get_Inv(B, Book, It)
        Assert.Equal(1, dt.Rows.Count)
        ' Only the good lot's 30 is listed. The rejected lot's 7 is left out.
        Assert.Equal(30D, CDec(dt.Rows(0)("数量")))
        Assert.Equal("GI" & T, CStr(dt.Rows(0)("物料编码")))
    End Sub
    <Fact>
    Public Sub A_lots_first_receipt_is_its_earliest_dated_one_even_when_entered_later()
        Dim T As String = Tag()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("首次入库" & T, Bu_ID)
        Dim Ac As String = "Ac_PartFI_" & T
        DC.ExecuteNonQuery(Ac_Book.Ac_Part_Wujin_Create_Table().Replace("#TableName", Ac))
        DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,wujin,StartDate",
                  New Object() {Bu_ID, C, "零件帐" & T, CInt(Ac_Book_Type.零部件帐), Ac, "Inv_PartFI_" & T, True, False, #1/1/2026#}, "Ac_Book_ID")
        Dim It As Integer = New Random().Next(100000, 900000)
        Dim Lot As Long = DC.Insert("Lot", "LotNo,LotStatus_ID,IV_ID", New Object() {"F" & T, 101, It}, "LotID")
        ' The arrival of 5 March is entered first; an other receipt back-dated to 1 March after it.
        For Each R As Object() In New Object()() {New Object() {#3/5/2026#, 801, "到货" & T}, New Object() {#3/1/2026#, 809, "其它" & T}}
            ' Both receipts are 10 into the same lot. The later-dated arrival is entered first,
            ' and the other receipt, dated earlier, second.
            DC.Insert(Ac, "Ac_Date,Ac_IO,Ac_Title_ID,Item_ID,IV_ID,LotID,Ac_Quantity,Status_ID,Ac_Entity,Ac_Entity_Name",
                      New Object() {R(0), 1, R(1), It, It, Lot, 10D, 101, 1, R(2)}, "Ac_ID")
        Next
        Dim B As Bu = LoadGroup(C).GetBu(CLng(Bu_ID))

        ' Get_Lot_First_In returns SQL that fills #LotSourceT. The Select is appended to the same
        ' command so the temp table it fills is still there.
        Dim dt As DataTable = DC.GetTable(Ac_Book.Get_Lot_First_In(B, Ac_Book_Type.零部件帐, #1/1/2026#, #12/31/2026#, "#LotSourceT") &
                                          " Select * From #LotSourceT Where LotID=" & Lot, True)
        ' One row per lot: the earlier-dated other receipt (809) wins although it was entered
        ' second.
        Assert.Equal(New Integer() {809}, dt.Rows.Cast(Of DataRow).Select(Function(x) CInt(x("Ac_Title_ID"))).ToArray)
        Assert.Equal("其它" & T, CStr(dt.Rows(0)("Ac_Entity_Name")))
    End Sub
    <Fact>
    Public Sub Part_stock_summary_of_a_month_after_the_book_closed_carries_its_stock_with_no_movements()
        Dim T As String = Tag()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("期间汇总" & T, Bu_ID)
        Dim Ac As String = "Ac_PartSum_" & T
        DC.ExecuteNonQuery(Ac_Book.Ac_Part_Wujin_Create_Table().Replace("#TableName", Ac))
        ' The book's EndDate lies before the month asked for below.
        Dim Book_ID As Integer = CInt(DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,wujin,StartDate,EndDate",
                                                New Object() {Bu_ID, C, "零件帐" & T, CInt(Ac_Book_Type.零部件帐), Ac, "Inv_PartSum_" & T, True, False, #1/1/2025#, #12/31/2025#}, "Ac_Book_ID"))
        Dim It As Integer = CInt(DC.Insert("Item", "Item,Item_Name", New Object() {"SU" & T, "零件" & T}, "Item_ID"))
        Dim Lot As Long = DC.Insert("Lot", "LotNo,LotStatus_ID,IV_ID", New Object() {"S" & T, 101, It}, "LotID")
        ' One receipt of 10 while the book was open.
        DC.Insert(Ac, "Ac_Date,Ac_IO,Ac_Title_ID,Item_ID,IV_ID,LotID,Ac_Quantity,Status_ID", New Object() {#6/2/2025#, 1, 801, It, It, Lot, 10D, 101}, "Ac_ID")
        LoadGroup(C)
        Dim B As New Ac_Book(CLng(Book_ID))

        Dim R As DataRow = B.Get_Ac_Before_Date_Sum_Part(#1/1/2026#, #1/31/2026#, "SU" & T).Rows.Cast(Of DataRow).Single
        ' For a month after the book closed, the 10 is both opening and closing stock, with no
        ' movements.
        Assert.Equal(New Decimal() {10D, 0D, 0D, 10D}, New String() {"开始库存", "入库", "出库", "截止库存"}.Select(Function(x) CDec(R(x))).ToArray)
    End Sub

    ''' <summary>
    ''' A new count from a production line's count window is that line's (no warehouse); saving a line
    ''' on its page before an item is picked is refused with a word and stores nothing.
    ''' </summary>
    <Fact>
    Public Sub A_new_count_of_a_production_line_is_the_lines_and_its_page_refuses_a_save_before_an_item_is_picked()
        Dim T As String = Tag()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("线边盘存" & T, Bu_ID)
        ' A production line of the unit, not a warehouse.
        Dim WC As Integer = CInt(DC.Insert("P_WC", "WC_Name,Bu_ID,Company_ID", New Object() {"生产线" & T, Bu_ID, C}, "WC_ID"))
        Dim Co As Company = LoadGroup(C)
        ' Sets the signed-in role to a new counting person.
        ERP_RALDATEC.theRole = New Role With {.HR_ID = NewHR("盘点员" & T), .HR_Name = "盘点员" & T}
        Dim Said As List(Of String)

        Using F As New frmCheckInventory(Co.GetWc(WC), Co.GetBu(CLng(Bu_ID)), Ac_Book_Type.零部件帐)
            F.Show()
            ' Others answers any other dialog: it types the count's name into its first TextBox
            ' and closes it with OK.
            Using D As New Dialogs With {.Others = Sub(Box)
                                                       Box.Controls.OfType(Of TextBox).First.Text = "一号线" & T
                                                       Box.DialogResult = DialogResult.OK
                                                   End Sub}
                ' When the count page opens, a package count and quantity are set with no item
                ' picked, Save is pressed, and the page is cancelled.
                D.On(Of frmCheckInvPage2017)(Sub(P)
                                                 Member(Of C1.Win.C1Input.C1NumericEdit)(P, "cnePackageN").Value = 1D
                                                 Member(Of C1.Win.C1Input.C1NumericEdit)(P, "cneQty").Value = 5D
                                                 Press(P, "btnSaveRec")
                                                 P.DialogResult = DialogResult.Cancel
                                             End Sub)
                ' rbCI_New starts the new count, which opens the dialogs handled above.
                Press(F, "rbCI_New")
                ' Messages holds the text of each message shown while D was active.
                Said = D.Messages
            End Using
            Dim dt As DataTable = Member(F, "fgCIQuery").DataSource
            Assert.Equal(New String() {"一号线" & T}, dt.Rows.Cast(Of DataRow).Select(Function(x) CStr(x("盘存名称"))).ToArray)
        End Using

        Dim CI As DataRow = PRow("Select CI_ID, WC_ID, Warehouse_ID From CheckInventory Where CI_Name=@p0", "一号线" & T)
        Assert.Equal(WC, CInt(CI("WC_ID")))
        ' The count belongs to the line, with no warehouse.
        Assert.True(IsDBNull(CI("Warehouse_ID")))
        Assert.Equal(New String() {"请先扫描或选择物料"}, Said.ToArray)
        ' The refused save stored no line for the count.
        Assert.Null(PRow("Select CII_ID From CheckInventoryItem Where CI_ID=@p0", CLng(CI("CI_ID"))))
    End Sub
End Class
