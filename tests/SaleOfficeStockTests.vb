''' <summary>
''' SaleOffice's delivery and warehouse jobs: each test opens frmSO the way
''' frmSOLogin.Start_Specific_Program opens it (an outside warehouse and its Warehouse), presses the
''' ribbon button or tab button of the job, answers the dialogs the job opens as a user would (the
''' stock sheet, pickers, messages) and reads what the database or the grid holds afterwards. Each
''' test makes its own company, unit, outside warehouse, book, customer facility and product.
''' </summary>
Public Class SaleOfficeStockTests

#Region " Site "

    ''' <summary>
    ''' Carries the IDs NewSite creates so the helpers can write rows and query the book. It extends
    ''' SaleSite with the facility name, the customer, the item version, the item and the
    ''' outside-warehouse book's ID.
    ''' </summary>
    Private Class Site
        Inherits SaleSite
        ''' <summary>
        ''' Written as Entity_Name on the sheet headers and ledger rows that Entry makes. It is
        ''' compared with the facility column of the stock and delivery grids.
        ''' </summary>
        Public CF_Name As String
        Public Customer_ID As Integer
        ''' <summary>
        ''' The item version that the product's first PS version points to. Lots made by Entry and
        ''' by NewShipment carry it as their IV_ID.
        ''' </summary>
        Public IV_ID As Integer
        Public Item_ID As Integer
        ''' <summary>
        ''' The outside-warehouse book's ID. Load turns it into S.Book, and the picker test passes
        ''' it straight to frmSelectProduct.
        ''' </summary>
        Public Book_ID As Integer
    End Class

    ''' <summary>
    ''' Calls a static method of modSaleOffice by reflection. GetMethod picks the overload whose
    ''' single parameter type equals Arg's runtime type, which is why Create_Account_Table gets a
    ''' Short through CShort while the others get an Integer. If no overload matches, GetMethod
    ''' returns Nothing and the Invoke throws NullReferenceException. Arg cannot be Nothing, because
    ''' its GetType is read.
    ''' </summary>
    Private Shared Sub ModSub(ByVal Name As String, ByVal Arg As Object)
        Dim M As Type = GetType(SaleOffice.frmSO).Assembly.GetType("SaleOffice.modSaleOffice")
        M.GetMethod(Name, BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, New Type() {Arg.GetType}, Nothing).Invoke(Nothing, New Object() {Arg})
    End Sub

    ''' <summary>
    ''' Builds one isolated fixture for a test: company, unit with its own tables, outside
    ''' warehouse, book with ledger and stock tables, customer facility, item, product and PS
    ''' version. It then loads the globals the forms read. Every name carries the same Tag value T,
    ''' so sites made by different tests, or twice in one test, never share a row or a table.
    ''' </summary>
    Private Shared Function NewSite() As Site
        ' DC.Ini(True) runs before any other database call in the fixture.
        DC.Ini(True)
        Dim S As New Site
        Dim T As String = Tag()
        S.T = T
        S.C = AddCompany("驻外", T)
        ' The unit's ID names its own tables. The statements below address them as Lot_<Bu_ID> and
        ' Account_Sheet_<Bu_ID>.
        Dim Bu_ID As Integer = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled,IO", New Object() {"外库车间" & T, S.C, True, -1}, "Bu_ID"))
        ' The modSaleOffice calls create and update the unit's account and lot tables first. Only
        ' then can the Alter Table statements below add columns to them; with the order reversed,
        ' those statements would find no table.
        ModSub("Create_Account_Table", CShort(Bu_ID))
        ModSub("Create_Lot_Table", Bu_ID)
        ModSub("Update_Lot_Table", Bu_ID)
        ModSub("Update_Account_Sheet", Bu_ID)
        ' The lots' source lot, which 批次溯源 (Ac_Book.SO_Lot_Update_Source_LotID) fills.
        DC.ExecuteNonQuery("Alter Table Lot_" & Bu_ID & " Add Source_LotID bigint null")
        ' Adds the columns of the red-ink and delete paths. Deleted and DeletedByName are read
        ' back by the delete tests; DeletedBy and Delete_Time sit beside them.
        DC.ExecuteNonQuery("Alter Table Account_Sheet_" & Bu_ID & " Add Sub_Entity_ID int null, Sub_Entity_Name nvarchar(200) null, IsRed bit null, NeedToSpecifyProgram bit null, " &
                           "Deleted bit null, DeletedBy int null, DeletedByName nvarchar(200) null, Delete_Time datetime null")

        ' The warehouse is inserted with AW_ID 0 because its outside warehouse does not exist yet.
        ' The Awarehouse row then takes the warehouse's ID, and the update closes the link back.
        ' These three steps only work in this order.
        Dim W As Integer = CInt(DC.Insert("Warehouse", "company_ID,Warehouse_Name,AW_ID,Is_Wujin", New Object() {S.C, "外库" & T, 0, False}, "Warehouse_ID"))
        Dim AW_ID As Integer = CInt(DC.Insert("Awarehouse", "Warehouse_ID,Company_ID,AW_Name", New Object() {W, S.C, "外库" & T}, "AW_ID"))
        DC.Update("Warehouse", "AW_ID", New Object() {AW_ID}, "Warehouse_ID", W)

        ' Ledger and stock table names are unique per site through T. This lets every site keep
        ' its own book without touching another test's rows.
        Dim Ac As String = "Ac_SO_" & T, Inv As String = "Inv_SO_" & T
        ' The ledger table comes from the book's own create script, with its #TableName
        ' placeholder replaced. It therefore has the columns Entry and the forms write.
        DC.ExecuteNonQuery(Ac_Book.Ac_Pro_Create_Ac_Table().Replace("#TableName", Ac))
        ' Stock is kept here only by the triggers below, never by a direct insert. The insert
        ' trigger first adds each inserted lot and version's signed sum to an existing row, then
        ' inserts the pairs that have no row yet, then drops rows that reached zero. Example: an
        ' in of 50 and an out of 20 on one lot leave one row of 30; an out of the whole 50 removes
        ' the row.
        DC.ExecuteNonQuery("Create Table [" & Inv & "] ([Inv_ID] bigint IDENTITY(1,1) NOT NULL PRIMARY KEY, [Item_ID] int NULL, [IV_ID] int NULL, [LotID] bigint NULL, " &
                           "[Status_ID] smallint NULL, [AcLotNo] nvarchar(30) NULL, [Product_ID] int NULL, [PS_ID] int NULL, [Inv_Qty] decimal(24,4) NULL)")
        ' The stock table follows the ledger: one row per lot and version, Ac_IO × Ac_Quantity.
        DC.ExecuteNonQuery("Create Trigger [dbo].[TR_" & Ac & "_I] On [dbo].[" & Ac & "] For Insert As Begin Set NoCount On " &
                           "Update I Set Inv_Qty = I.Inv_Qty + X.Q From [" & Inv & "] As I Inner Join (Select LotID, PS_ID, Sum(Ac_IO * Ac_Quantity) As Q From inserted Group By LotID, PS_ID) As X On X.LotID = I.LotID And X.PS_ID = I.PS_ID; " &
                           "Insert Into [" & Inv & "] (Item_ID, IV_ID, LotID, Status_ID, Product_ID, PS_ID, Inv_Qty) Select Max(Item_ID), Max(IV_ID), LotID, Max(Status_ID), Max(Product_ID), PS_ID, Sum(Ac_IO * Ac_Quantity) From inserted " &
                           "Where Not Exists (Select 1 From [" & Inv & "] As J Where J.LotID = inserted.LotID And J.PS_ID = inserted.PS_ID) Group By LotID, PS_ID; " &
                           "Delete From [" & Inv & "] Where Inv_Qty = 0 End")
        ' The delete trigger mirrors the insert trigger by subtracting the deleted rows' signed
        ' sums. Example: stock 42 after an in of 50 and an out of 8 (Ac_IO -1). Deleting the out
        ' row gives X.Q = -8 and Inv_Qty = 42 - (-8) = 50, which the delete test asserts. A pair
        ' with no stock row gets one holding the negated sum.
        DC.ExecuteNonQuery("Create Trigger [dbo].[TR_" & Ac & "_D] On [dbo].[" & Ac & "] For Delete As Begin Set NoCount On " &
                           "Update I Set Inv_Qty = I.Inv_Qty - X.Q From [" & Inv & "] As I Inner Join (Select LotID, PS_ID, Sum(Ac_IO * Ac_Quantity) As Q From deleted Group By LotID, PS_ID) As X On X.LotID = I.LotID And X.PS_ID = I.PS_ID; " &
                           "Insert Into [" & Inv & "] (Item_ID, IV_ID, LotID, Status_ID, Product_ID, PS_ID, Inv_Qty) Select Max(Item_ID), Max(IV_ID), LotID, Max(Status_ID), Max(Product_ID), PS_ID, -Sum(Ac_IO * Ac_Quantity) From deleted " &
                           "Where Not Exists (Select 1 From [" & Inv & "] As J Where J.LotID = deleted.LotID And J.PS_ID = deleted.PS_ID) Group By LotID, PS_ID; " &
                           "Delete From [" & Inv & "] Where Inv_Qty = 0 End")
        ' The book is of type 在外仓库帐 and names the two tables just made. Bu_W_Ac then ties it to
        ' the warehouse, which is how a warehouse comes to keep one or more books.
        Dim Book_ID As Integer = CInt(DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,StartDate",
                                                New Object() {Bu_ID, S.C, "外库帐" & T, CInt(Ac_Book_Type.在外仓库帐), Ac, Inv, True, #1/1/2026#}, "Ac_Book_ID"))
        DC.ExecuteNonQuery("Insert Into Bu_W_Ac (Ac_Book_ID, Warehouse_ID) Values (" & Book_ID & ", " & W & ")")

        ' Customer, its facility (OutInvDays 30) and two links. CF_AW ties the facility to the
        ' outside warehouse, so the warehouse's facilities include it. Bu_Customer ties the
        ' customer to the unit.
        S.Customer_ID = CInt(DC.Insert("Customer", "Customer_Chinese_Name,Customer_English_Name,Company_ID", New Object() {"主机厂" & T, "OEM " & T, S.C}, "Customer_ID"))
        S.CF_Name = "一厂" & T
        S.CF_ID = CInt(DC.Insert("Customer_Facility", "Customer_ID,CF_Chinese_Name,CF_English_Name,CF_Address,OutInvDays", New Object() {S.Customer_ID, S.CF_Name, "Plant " & T, "路", 30}, "CF_ID"))
        DC.ExecuteNonQuery("Insert Into CF_AW (CF_ID, AW_ID) Values (" & S.CF_ID & ", " & AW_ID & ")")
        DC.ExecuteNonQuery("Insert Into Bu_Customer (Customer_ID, Bu_ID, BigCustomer) Values (" & S.Customer_ID & ", " & Bu_ID & ", 0)")

        ' Item type, item and item version A come first; the product and its PS version refer to
        ' them.
        Dim Ty As Integer = CInt(DC.Insert("Item_Type", "Item_Type_Name", New Object() {"成品" & T}, "Item_Type_ID"))
        S.Item_ID = CInt(DC.Insert("Item", "Item,Item_Name,Item_Spec2,Item_Type_ID,Item_Unit", New Object() {"IT" & T, "雨刮" & T, "规格", Ty, "个"}, "Item_ID"))
        S.IV_ID = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {S.Item_ID, "A"}, "IV_ID"))
        ' The program belongs to the company and the unit. PM_PD and Cu_Pm below put the product
        ' in it and the program at the facility; this is the chain the product picker of the sheet
        ' lists from.
        Dim Program_ID As Long = DC.Insert("Program", "Program_Name,Start_Date,Company_ID,Bu_ID", New Object() {"项目" & T, Today, S.C, Bu_ID}, "Program_ID")
        S.Product_ID = CInt(DC.Insert("Product", "Program_ID,Bu_ID,Item_ID,Product_Chinese_Name,Product_PartNo,Product_Version,Abb",
                                      New Object() {Program_ID, Bu_ID, S.Item_ID, "雨刮" & T, "PN" & T, "A", "YG" & T}, "Product_ID"))
        ' PS version A is active and effective from the book's start, and it carries the item
        ' version. Its PS_ID is the version every ledger row and stock row of the site uses.
        S.PS_ID = CInt(DC.Insert("PS_Version", "Product_ID,PS_Version,PS_Table,PS_EffectiveDate,Active,IV_ID", New Object() {S.Product_ID, "A", "PS_" & S.Product_ID & "_A", #1/1/2026#, True, S.IV_ID}, "PS_ID"))
        DC.Insert("PM_PD", "Program_ID,Product_ID,No,Plan_Include", New Object() {Program_ID, S.Product_ID, 1, True}, "PM_PD_ID")
        DC.Insert("Cu_Pm", "CF_PM_NO,CF_ID,Program_ID", New Object() {1, S.CF_ID, Program_ID}, "Cu_PM_ID")

        ' S.AW and S.Book_ID must be set before Load, which reads both.
        S.AW = New t_Awarehouse(AW_ID)
        S.Book_ID = Book_ID
        Load(S)
        Return S
    End Function

    ''' <summary>
    ''' Sets the globals the main form and the sheets read: the company's group, a role with HR_ID 1
    ''' and the name 驻外测试, the warehouse, the book and the unit. Tests call it again after adding
    ''' books, so S.Book and S.B are rebuilt from the database. A call also resets theRole, so a
    ''' role name changed before it is lost.
    ''' </summary>
    Private Shared Sub Load(ByVal S As Site)
        LoadGroup(S.C)
        ERP_RALDATEC.theRole = New Role With {.HR_ID = 1, .HR_Name = "驻外测试"}
        ' As frmSOLogin.Start_Specific_Program, after the sign-in set the unit.
        S.Wa = ERP_RALDATEC.RALDATEC.GetWarehouse(S.AW.f_Warehouse_ID)
        ' S.B is taken from the book, and theBu from S.B, so the book has to be loaded before
        ' both.
        S.Book = New Ac_Book(CLng(S.Book_ID))
        S.B = S.Book.Bu
        ERP_RALDATEC.theBu = S.B
    End Sub

#End Region

#Region " Driving the forms "


    ''' <summary>
    ''' Answers a picker form. It finds the first row of dgvItem whose Col cell, read as a string,
    ''' equals Value read as a string, so an Integer ID matches whatever type the cell holds. The
    ''' row becomes current through its first visible column, and DialogResult OK closes the dialog.
    ''' If no row matches, it throws naming the column, the value and the form's caption.
    ''' </summary>
    Private Shared Sub PickRow(ByVal F As Form, ByVal Col As String, ByVal Value As Object)
        Dim G As DataGridView = CType(Member(F, "dgvItem"), DataGridView)
        For Each R As DataGridViewRow In G.Rows
            If Equals(CStr(R.Cells(Col).Value), CStr(Value)) Then
                G.CurrentCell = R.Cells(G.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.Visible).Index)
                F.DialogResult = DialogResult.OK
                Exit Sub
            End If
        Next
        Throw New Exception("No row " & Col & "=" & CStr(Value) & " in " & F.Text)
    End Sub

    ''' <summary>
    ''' Fills a frmSOSheet as a user would: date, record number, then the facility through btnEntity
    ''' and the picker answered by CF_ID, then a line through btnAddRow_ByProgram with the site's
    ''' version ticked. The facility is chosen before rows are added because the product picker
    ''' shows that facility's stock. The quantity goes on the last grid row, and fg_AfterEdit is
    ''' called by hand because writing a cell in code runs no edit event.
    ''' </summary>
    Private Shared Sub FillSheet(ByVal F As SaleOffice.frmSOSheet, ByVal S As Site, ByVal D As Date, ByVal No As String, ByVal Qty As Decimal)
        Find(Of DateTimePicker)(F, "dtpDate").Value = D
        Find(Of TextBox)(F, "txtRecord").Text = No
        Using M As New Dialogs
            M.On(Of ERP.frmSelectAnything)(Sub(P) PickRow(P, "CF_ID", S.CF_ID))
            Find(Of Button)(F, "btnEntity").PerformClick()
        End Using
        Using M As New Dialogs
            M.On(Of SaleOffice.frmSelectProgram)(Sub(P) TickVersion(P, S.PS_ID))
            Find(Of Button)(F, "btnAddRow_ByProgram").PerformClick()
        End Using
        Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(F, "fg")
        ' The row just added by the picker is the grid's last row.
        Dim R As Integer = fg.Rows.Count - 1
        fg(R, "数量") = Qty
        Run(F, "fg_AfterEdit", fg, New C1.Win.C1FlexGrid.RowColEventArgs(R, fg.Cols("数量").Index))
    End Sub

    ''' <summary>
    ''' Ticks 选择 on the DataTable row behind dgvProducts rather than clicking the check cell, then
    ''' confirms with btnOK. If the version is not listed, Select returns an empty array and the (0)
    ''' throws, so the test stops at the picker.
    ''' </summary>
    Private Shared Sub TickVersion(ByVal P As SaleOffice.frmSelectProgram, ByVal PS_ID As Integer)
        Dim G As DataGridView = CType(Member(P, "dgvProducts"), DataGridView)
        Dim Dt As DataTable = CType(G.DataSource, DataTable)
        Dt.Select("PS_ID=" & PS_ID)(0)("选择") = True
        CType(Member(P, "btnOK"), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Clicks OK inside its own Dialogs scope and returns the message texts gathered while OK ran.
    ''' An empty list means the sheet took the input without a word; a refusal shows up as its
    ''' message text.
    ''' </summary>
    Private Shared Function PressOK(ByVal F As Form) As List(Of String)
        Using M As New Dialogs
            Find(Of Button)(F, "btnOK").PerformClick()
            Return M.Messages
        End Using
    End Function

    ''' <summary>
    ''' Writes the quantity on the first data row (Rows.Fixed is the number of header rows), for
    ''' sheets that hold one line. It then calls fg_AfterEdit as FillSheet does.
    ''' </summary>
    Private Shared Sub SetQty(ByVal F As Form, ByVal Qty As Decimal)
        Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(F, "fg")
        fg(fg.Rows.Fixed, "数量") = Qty
        Run(F, "fg_AfterEdit", fg, New C1.Win.C1FlexGrid.RowColEventArgs(fg.Rows.Fixed, fg.Cols("数量").Index))
    End Sub

    ''' <summary>
    ''' In a receipt sheet, btnEntity opens frmSelectDelivery. The handler makes shipment D's 目的地
    ''' cell current and presses OK. With SID 0 the loop runs over an empty array, so the picker's
    ''' own ticks stand. With a SID, every sheet row's 选择 becomes true for that SID and false for
    ''' all others. First throws when D is not listed.
    ''' </summary>
    Private Shared Sub PickShipment(ByVal F As SaleOffice.frmSOSheet, ByVal D As Long, Optional ByVal SID As Long = 0)
        Using M As New Dialogs
            M.On(Of SaleOffice.frmSelectDelivery)(Sub(P)
                                                      Dim G As DataGridView = CType(Member(P, "dgv"), DataGridView)
                                                      G.CurrentCell = G.Rows.Cast(Of DataGridViewRow).First(Function(r) CLng(r.Cells("Delivery_ID").Value) = D).Cells("目的地")
                                                      ' Only the sheet SID ticked, when given.
                                                      For Each R As DataRow In If(SID = 0, New DataRow() {}, CType(Grid(P, "cfgSheet").DataSource, DataTable).Select())
                                                          R("选择") = CLng(R("SID")) = SID
                                                      Next
                                                      CType(Member(P, "btnOK"), Button).PerformClick()
                                                  End Sub)
            Find(Of Button)(F, "btnEntity").PerformClick()
        End Using
    End Sub

    ''' <summary>
    ''' Presses rb_Arrive_801 and answers the sheet it opens. It picks shipment D, lets Edit read or
    ''' change the sheet, sets the record number from T and presses OK. A refused sheet stays open
    ''' with DialogResult None, so it is cancelled here and Press returns; its messages are still
    ''' handed back for the caller to assert. If no sheet opened, the result is Nothing.
    ''' </summary>
    Private Shared Function Receive(ByVal SO As SaleOffice.frmSO, ByVal S As Site, ByVal D As Long, ByVal Edit As Action(Of SaleOffice.frmSOSheet),
                                    Optional ByVal SID As Long = 0) As List(Of String)
        Dim Msgs As List(Of String) = Nothing
        Using M As New Dialogs
            M.On(Of SaleOffice.frmSOSheet)(Sub(F)
                                               PickShipment(F, D, SID)
                                               Edit(F)
                                               Find(Of TextBox)(F, "txtRecord").Text = "ARR" & S.T
                                               Msgs = PressOK(F)
                                               If F.DialogResult = DialogResult.None Then F.DialogResult = DialogResult.Cancel
                                           End Sub)
            Press(SO, "rb_Arrive_801")
        End Using
        Return Msgs
    End Function

    ''' <summary>
    ''' Puts the journal's cursor on A's row, then presses 修改单据 and answers the sheet it opens. Edit
    ''' changes the sheet; a refusal is cancelled as in Receive, and the messages are returned.
    ''' </summary>
    Private Shared Function Modify(ByVal SO As SaleOffice.frmSO, ByVal A As DataRow, ByVal Edit As Action(Of SaleOffice.frmSOSheet)) As List(Of String)
        AcRow(SO, A)
        Dim Msgs As List(Of String) = Nothing
        Using M As New Dialogs
            M.On(Of SaleOffice.frmSOSheet)(Sub(F)
                                               Edit(F)
                                               Msgs = PressOK(F)
                                               If F.DialogResult = DialogResult.None Then F.DialogResult = DialogResult.Cancel
                                           End Sub)
            Press(SO, "rb_Modify_Sheet")
        End Using
        Return Msgs
    End Function

    ''' <summary>
    ''' Shows the journal tab and moves its cursor to the ledger row by Ac_ID. The sheet buttons
    ''' then act on that row's sheet.
    ''' </summary>
    Private Shared Sub AcRow(ByVal SO As SaleOffice.frmSO, ByVal A As DataRow)
        Tab(SO, "tpAc")
        GoTo_Row(Grid(SO, "fgAc"), "Ac_ID", A("Ac_ID"))
    End Sub

    ''' <summary>
    ''' Selects A's row, sets the answer the Dialogs scope gives to the confirm question, presses
    ''' 删除单据 and returns every message shown. With Yes the delete tests expect exactly one message;
    ''' with No nothing may change.
    ''' </summary>
    Private Shared Function DeleteSheet(ByVal SO As SaleOffice.frmSO, ByVal A As DataRow, ByVal Reply As DialogResult) As List(Of String)
        AcRow(SO, A)
        Using M As New Dialogs
            M.Reply = Reply
            Press(SO, "rb_Delete_Sheet")
            Return M.Messages
        End Using
    End Function

    ''' <summary>
    ''' Queries the 发货在途 board for the site's facility over one fixed month and returns the board's
    ''' grid. Shipment and receipt days used with it must fall inside that month.
    ''' </summary>
    Private Shared Function OnWay(ByVal SO As SaleOffice.frmSO, ByVal S As Site) As C1.Win.C1FlexGrid.C1FlexGrid
        Tab(SO, "tpOnWay")
        Find(Of ComboBox)(SO, "cboOnWayDesCF").SelectedValue = S.CF_ID
        Find(Of DateTimePicker)(SO, "dtpOnWaySD").Value = #3/1/2026#
        Find(Of DateTimePicker)(SO, "dtpOnWayED").Value = #3/31/2026#
        Find(Of Button)(SO, "btnOnWayQuery").PerformClick()
        Return Grid(SO, "fgOnWay")
    End Function

    ''' <summary>
    ''' Returns the book's ledger rows matching a raw SQL Where, ordered by Ac_ID, which is
    ''' insertion order. Tests rely on this when they read Rows(0) as the first row booked. The
    ''' Where text goes into the SQL unchanged.
    ''' </summary>
    Private Shared Function Ledger(ByVal S As Site, Optional ByVal Where As String = "1=1") As DataTable
        Return DC.GetTable("Select * From " & S.Book.Ac_Table & " Where " & Where & " Order By Ac_ID", True)
    End Function

    ''' <summary>
    ''' Sums the stock table for the site's version over lots held for the site's facility (Des_ID =
    ''' CF_ID), whatever their status. The factory lot NewShipment makes has Des_ID 0 and is never
    ''' counted. With no stock rows, Isnull turns the empty sum into 0.
    ''' </summary>
    Private Shared Function Stock(ByVal S As Site) As Decimal
        Return CDec(DC.GetRow("Select Isnull(Sum(Inv_Qty),0) As Q From " & S.Book.Inv_Table & " As I Inner Join " & S.B.Lot_Table & " As L On L.LotID=I.LotID Where I.PS_ID=" & S.PS_ID & " And L.Des_ID=" & S.CF_ID)("Q"))
    End Function

#End Region

#Region " Jobs "

    ''' <summary>
    ''' 初始化库存: the sheet for title 800, the facility chosen, its product added with 60:
    ''' the sheet header, one ledger row in with a new lot of status 正常使用 held for the facility,
    ''' 60 in stock; the journal shows it.
    ''' </summary>
    <Fact>
    Public Sub opening_stock_is_booked_with_a_new_lot_for_the_facility()
        ' The site is built before the form opens, because the form reads the globals Load sets.
        Dim S As Site = NewSite()
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Dim Msgs As List(Of String) = Nothing
            Using M As New Dialogs
                M.On(Of SaleOffice.frmSOSheet)(Sub(F)
                                                   FillSheet(F, S, #3/2/2026#, "INI" & S.T, 60D)
                                                   Msgs = PressOK(F)
                                               End Sub)
                ' The ribbon button is pressed inside the Dialogs scope, so the sheet handler
                ' above is in force when the sheet opens.
                Press(SO, "rbTitle_Ini_800")
            End Using
            Assert.Empty(Msgs)
            ' The header is found by the record number FillSheet typed, which is unique through T.
            Dim Sh As DataRow = DC.GetRow("Select * From " & S.B.Account_Sheet_Table & " Where RNo=" & DC.Str_Y("INI" & S.T))
            Assert.Equal(800, CInt(Sh("Title")))
            Assert.Equal(S.CF_ID, CInt(Sh("Entity")))
            Dim L As DataTable = Ledger(S)
            Assert.Equal(1, L.Rows.Count)
            Assert.Equal(60D, CDec(L.Rows(0)("Ac_Quantity")))
            ' Ac_IO 1 marks an in row; the trigger counts it as +60.
            Assert.Equal(1, CInt(L.Rows(0)("Ac_IO")))
            Assert.Equal(CLng(Sh("SID")), CLng(L.Rows(0)("SID")))
            Dim Lot As DataRow = DC.GetRow("Select * From " & S.B.Lot_Table & " Where LotID=" & CLng(L.Rows(0)("LotID")))
            Assert.Equal(S.CF_ID, CInt(Lot("Des_ID")))
            ' 101 is the status the summary calls 正常使用, and Des_ID holds the lot for the facility.
            Assert.Equal(101, CInt(Lot("LotStatus_ID")))
            Assert.Equal(60D, Stock(S))
            Dim fgAc As C1.Win.C1FlexGrid.C1FlexGrid = CType(Member(SO, "fgAc"), C1.Win.C1FlexGrid.C1FlexGrid)
            ' After saving, the journal's first data row is the new entry.
            Assert.Equal(CLng(L.Rows(0)("Ac_ID")), CLng(fgAc(fgAc.Rows.Fixed, "Ac_ID")))
        End Using
    End Sub

    ''' <summary>
    ''' Makes the factory side of a shipment of Qty to the facility, dated ShipDay, and returns its
    ''' Delivery_ID. Each call creates its own finished-goods book with a new ledger table, an
    ''' Account_Sheet header with IO -1 and title 657, and one out row with Ac_IO -1. It then adds a
    ''' carrier, a transport, the Account_Delivery row aimed at the outside warehouse with ETA 3,
    ''' and one open Account_Delivery_Sheet. Two calls therefore give two books and two shipments.
    ''' </summary>
    Private Shared Function NewShipment(ByVal S As Site, ByVal ShipDay As Date, ByVal Qty As Decimal) As Long
        Dim T As String = Tag()
        Dim Ac As String = "Ac_Pro_" & T
        DC.ExecuteNonQuery(Ac_Book.Ac_Pro_Create_Ac_Table().Replace("#TableName", Ac))
        Dim Book_ID As Long = DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,StartDate",
                                        New Object() {S.B.ID, S.C, "成品帐" & T, CInt(Ac_Book_Type.成品帐), Ac, "Inv_Pro_" & T, True, #1/1/2026#}, "Ac_Book_ID")
        ' The header is inserted before the out row because the row carries its SID; the shipment
        ' rows below reference the same SID.
        Dim SID As Long = DC.Insert("Account_Sheet", "IO,Date,Entity,Entity_Name,Title,RNo,Ac_Book_ID,Bu_ID,Audit", New Object() {-1, ShipDay, S.CF_ID, S.CF_Name, 657, "OUT" & T, Book_ID, S.B.ID, False}, "SID")
        DC.Insert(Ac, "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Entity,Ac_Quantity,Item_ID,IV_ID,Product_ID,PS_ID,SID,Status_ID,Ac_RecordNo",
                  New Object() {ShipDay, -1, 657, S.CF_ID, Qty, S.Item_ID, S.IV_ID, S.Product_ID, S.PS_ID, SID, 101, "OUT" & T}, "Ac_ID")
        Dim LC As Long = DC.Insert("LC", "LC_Name", New Object() {"快运" & T}, "LC_ID")
        Dim DT_ID As Long = DC.Insert("DT", "Delivery", New Object() {"陆运" & T}, "DT_ID")
        ' ETA is 3 days. Shipped ten days ago, a shipment is due seven days ago, which the
        ' shipments test reads as 理论到达日期; the receipt sheet's date is likewise the ship day plus
        ' three. Done and Part_Done start false, so the shipment counts as open.
        Dim D As Long = DC.Insert("Account_Delivery", "Bu_ID,Company_ID,CF_ID,Delivery_Date,Shiping_Date,ETA,LC_ID,DT_ID,Done,Part_Done,TrackNo,AWarehouse,AW_ID,IsReturn,Ac_Book_ID,Ac_Title_ID,SID",
                                  New Object() {S.B.ID, S.C, S.CF_ID, ShipDay, ShipDay, 3, LC, DT_ID, False, False, "TN" & T, True, S.AW.f_AW_ID, False, Book_ID, 657, SID}, "Delivery_ID")
        ' The sheet's Done starts false, which keeps it offered to 按发货 until a receipt marks it.
        DC.Insert("Account_Delivery_Sheet", "Delivery_ID,CF_ID,Ac_Book_ID,Ac_Title_ID,SID,Done", New Object() {D, S.CF_ID, Book_ID, 657, SID, False}, "ADS_ID")
        ' The factory's out entry names the shipment and the factory lot it took.
        Dim Lot As Long = DC.Insert(S.B.Lot_Table, "LotNo,LotDate,LotStatus_ID,IV_ID,Des_ID", New Object() {"F" & T, ShipDay, 101, S.IV_ID, 0}, "LotID")
        ' The out row already exists when the shipment and lot are made, so it is updated
        ' afterwards to name both. Receipts and 批次溯源 trace back to it through Delivery_ID and
        ' LotID.
        DC.ExecuteNonQuery("Update " & Ac & " Set Delivery_ID=" & D & ", LotID=" & Lot & " Where SID=" & SID)
        Return D
    End Function

    ''' <summary>
    ''' Finds the shipment's sheet and its book's ledger table, then returns the LotID of that
    ''' sheet's out row. GetRow reads the first row each time; the shipments made here have one
    ''' sheet with one row.
    ''' </summary>
    Private Shared Function ShipLot(ByVal D As Long) As Long
        Dim ADS As DataRow = DC.GetRow("Select ADS.SID, Bu_Ac.Ac_Table From Account_Delivery_Sheet As ADS Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID Where ADS.Delivery_ID=" & D)
        Return CLng(DC.GetRow("Select LotID From [" & CStr(ADS("Ac_Table")) & "] Where SID=" & CLng(ADS("SID")))("LotID"))
    End Function

    ''' <summary>
    ''' Opens the sheet of the ribbon Button and books one line of Qty through FillSheet. If AutoLot
    ''' is set, 自动批次 is ticked before the line is added. A non-zero Status writes that status's
    ''' LotStatus name into 状态 and calls fg_AfterEdit; a Remark is written into 备注 with no event. OK
    ''' is pressed, a refused sheet is cancelled, and the messages are returned.
    ''' </summary>
    Private Shared Function Book(ByVal SO As SaleOffice.frmSO, ByVal S As Site, ByVal Button As String, ByVal D As Date, ByVal No As String, ByVal Qty As Decimal,
                                 Optional ByVal Status As Integer = 0, Optional ByVal Remark As String = "", Optional ByVal AutoLot As Boolean = False) As List(Of String)
        Dim Msgs As List(Of String) = Nothing
        Using M As New Dialogs
            M.On(Of SaleOffice.frmSOSheet)(Sub(F)
                                               If AutoLot Then Find(Of CheckBox)(F, "cbAutoLot").Checked = True
                                               FillSheet(F, S, D, No, Qty)
                                               Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(F, "fg")
                                               Dim R As Integer = fg.Rows.Count - 1
                                               If Status <> 0 Then
                                                   fg(R, "状态") = DC.GetRow("Select LotStatus From LotStatus Where LotStatus_ID=" & Status)("LotStatus")
                                                   Run(F, "fg_AfterEdit", fg, New C1.Win.C1FlexGrid.RowColEventArgs(R, fg.Cols("状态").Index))
                                               End If
                                               If Remark <> "" Then fg(R, "备注") = Remark
                                               Msgs = PressOK(F)
                                               If F.DialogResult = DialogResult.None Then F.DialogResult = DialogResult.Cancel
                                           End Sub)
            Press(SO, Button)
        End Using
        Return Msgs
    End Function

    ''' <summary>
    ''' 接收工厂到货(按发货): the sheet for title 801, 选择 lists the open shipments to the
    ''' warehouse's facilities, the shipment is taken with its sheet; the lines are what was shipped
    ''' and not yet received, the day is the ship day plus the ETA. OK books them against the
    ''' shipment and marks its sheet and the shipment received.
    ''' </summary>
    <Fact>
    Public Sub a_factory_shipment_is_received_with_what_it_carries_and_marked_received()
        ' The shipment of 40 is received through the real sheet path, so the sheet's own defaults
        ' are what is checked.
        Dim S As Site = NewSite()
        Dim D As Long = NewShipment(S, #3/2/2026#, 40D)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Dim Day As Date
            ' Edit only reads the date the sheet proposed, the ship day plus the ETA of 3 days;
            ' the test leaves the sheet as offered.
            Assert.Empty(Receive(SO, S, D, Sub(F) Day = Find(Of DateTimePicker)(F, "dtpDate").Value.Date))
            Assert.Equal(#3/5/2026#, Day)
            Dim L As DataTable = Ledger(S)
            Assert.Equal(1, L.Rows.Count)
            Assert.Equal(801, CInt(L.Rows(0)("Ac_Title_ID")))
            Assert.Equal(40D, CDec(L.Rows(0)("Ac_Quantity")))
            Assert.Equal(D, CLng(L.Rows(0)("Delivery_ID")))
            Assert.Equal(S.CF_ID, CInt(L.Rows(0)("Ac_Entity")))
            ' Stock counts the new receipt lot because it is held for the facility; the factory
            ' lot is not.
            Assert.Equal(40D, Stock(S))
            Dim ADS As DataRow = DC.GetRow("Select * From Account_Delivery_Sheet Where Delivery_ID=" & D)
            ' The receipt closes the shipment's sheet and records which sheet and book received
            ' it. Account_Delivery's own Done follows.
            Assert.True(CBool(ADS("Done")))
            Assert.Equal(CLng(L.Rows(0)("SID")), CLng(ADS("Arrive_SID")))
            Assert.Equal(S.Book.ID, CLng(ADS("Arrive_Ac_Book_ID")))
            Assert.True(CBool(DC.GetRow("Select Done From Account_Delivery Where Delivery_ID=" & D)("Done")))
        End Using
    End Sub

    ''' <summary>
    ''' 接收入库 on the 发货在途 board: with 30 of a shipment of 40 in, the cursor on the
    ''' shipment's column and 接收入库 pressed, the sheet for that shipment books the 10 still on the
    ''' way against it; the board's row and totals then show it all received, nothing on the way.
    ''' </summary>
    <Fact>
    Public Sub receiving_on_the_in_transit_board_books_the_rest_and_updates_the_board()
        Dim S As Site = NewSite()
        Dim D As Long = NewShipment(S, #3/2/2026#, 40D)
        ' Load runs again after NewShipment added its book, so S.Book and S.B come fresh from the
        ' database before Entry uses them.
        Load(S)
        ' 30 of the 40 are booked directly, which leaves 10 on the way for the board to offer.
        Entry(S, #3/5/2026#, 801, 1, 30D, 101, Delivery_ID:=D)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = OnWay(SO, S)
            ' The grid is bound row for row to its table, with no added subtotal rows; the row
            ' index found next addresses both.
            Assert.Equal(CType(fg.DataSource, DataTable).Rows.Count, fg.Rows.Count - fg.Rows.Fixed)
            ' Single fails when the version has no row or several rows on the board.
            Dim R As Integer = Enumerable.Range(fg.Rows.Fixed, fg.Rows.Count - fg.Rows.Fixed).Single(Function(i) Convert.ToString(fg(i, "PS_ID")) = CStr(S.PS_ID))
            fg.Row = R
            ' 发货0 is the first shipment's shipped column. The cursor on it tells 接收入库 which
            ' shipment to receive.
            fg.Col = fg.Cols("发货0").Index
            Dim Msgs As List(Of String) = Nothing
            Using M As New Dialogs
                M.On(Of SaleOffice.frmSOSheet)(Sub(F)
                                                   Find(Of TextBox)(F, "txtRecord").Text = "BRD" & S.T
                                                   Msgs = PressOK(F)
                                                   If F.DialogResult = DialogResult.None Then F.DialogResult = DialogResult.Cancel
                                               End Sub)
                Find(Of Button)(SO, "btnOnWayArrive").PerformClick()
                ' DoEvents processes pending window messages so the board's refresh has run before
                ' it is read.
                Application.DoEvents()
            End Using
            Assert.Empty(Msgs)
            Dim L As DataTable = Ledger(S, "Ac_RecordNo=" & DC.Str_Y("BRD" & S.T))
            Assert.Equal(1, L.Rows.Count)
            Assert.Equal(801, CInt(L.Rows(0)("Ac_Title_ID")))
            Assert.Equal(10D, CDec(L.Rows(0)("Ac_Quantity")))
            Assert.Equal(D, CLng(L.Rows(0)("Delivery_ID")))
            ' 30 booked directly plus the 10 just received.
            Assert.Equal(40D, Stock(S))
            Assert.Equal(40D, CDec(fg(R, "入库0")))
            ' Once all is in, the shipment's 在途0 cell is empty, while the total 在途 holds 0.
            Assert.True(IsDBNull(fg(R, "在途0")))
            Assert.Equal(40D, CDec(fg(R, "入库")))
            Assert.Equal(0D, CDec(fg(R, "在途")))
        End Using
    End Sub

    ''' <summary>
    ''' 其它入库 (809) under status 客户库存 with its remark, then 其它出库 (825) of 15 with
    ''' 自动批次: the out row takes the lot the in row made; 25 are left.
    ''' </summary>
    <Fact>
    Public Sub other_inbound_then_other_outbound_takes_from_its_lot()
        Dim S As Site = NewSite()
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            ' In of 40 under status 106 with its remark; a status other than 101 needs a remark to
            ' be accepted.
            Assert.Empty(Book(SO, S, "rb_OtherIn_809", #3/2/2026#, "IN" & S.T, 40D, 106, "退回库存"))
            Dim InRow As DataRow = Ledger(S).Rows(0)
            Assert.Equal(809, CInt(InRow("Ac_Title_ID")))
            Assert.Equal(106, CInt(InRow("Status_ID")))
            Assert.Equal(40D, Stock(S))

            ' With 自动批次 the out row takes a lot by itself; the only lot is the one the in row
            ' made. Stock is 40 - 15 = 25.
            Assert.Empty(Book(SO, S, "rb_OtherOut_825", #3/6/2026#, "OUT" & S.T, 15D, AutoLot:=True))
            Dim L As DataTable = Ledger(S, "Ac_Title_ID=825")
            Assert.Equal(1, L.Rows.Count)
            Assert.Equal(-1, CInt(L.Rows(0)("Ac_IO")))
            Assert.Equal(15D, CDec(L.Rows(0)("Ac_Quantity")))
            Assert.Equal(CLng(InRow("LotID")), CLng(L.Rows(0)("LotID")))
            Assert.Equal(25D, Stock(S))
        End Using
    End Sub

    ''' <summary>
    ''' 发回工厂 (830) of 10 from a lot of 三包退货: the out row, and a return shipment to the
    ''' factory for the facility, not yet received, whose ID the sheet carries; the NG journal is shown.
    ''' </summary>
    <Fact>
    Public Sub return_to_factory_books_the_out_row_and_a_return_shipment()
        Dim S As Site = NewSite()
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            ' In of 30 under status 108, which is the stock the return draws on.
            Assert.Empty(Book(SO, S, "rb_OtherIn_809", #3/2/2026#, "IN" & S.T, 30D, 108, "三包退回"))
            ' The return of 10 leaves 30 - 10 = 20.
            Assert.Empty(Book(SO, S, "rb_ReturnToFactory_830", #3/9/2026#, "RT" & S.T, 10D, AutoLot:=True))
            Dim L As DataTable = Ledger(S, "Ac_Title_ID=830")
            Assert.Equal(1, L.Rows.Count)
            Assert.Equal(10D, CDec(L.Rows(0)("Ac_Quantity")))
            Assert.Equal(20D, Stock(S))
            Dim Sh As DataRow = DC.GetRow("Select * From " & S.B.Account_Sheet_Table & " Where SID=" & CLng(L.Rows(0)("SID")))
            ' The return sheet's header names the shipment it created; that shipment is a return,
            ' to the facility, from the outside warehouse.
            Dim AD As DataRow = DC.GetRow("Select * From Account_Delivery Where Delivery_ID=" & CLng(Sh("Delivery_ID")))
            Assert.True(CBool(AD("IsReturn")))
            Assert.Equal(S.CF_ID, CInt(AD("CF_ID")))
            Assert.Equal(S.AW.f_AW_ID, CInt(AD("AW_ID")))
            Dim ADS As DataRow = DC.GetRow("Select * From Account_Delivery_Sheet Where Delivery_ID=" & CLng(AD("Delivery_ID")))
            ' The return shipment's sheet is open, not yet received at the factory.
            Assert.False(CBool(ADS("Done")))
            Assert.Equal(CLng(Sh("SID")), CLng(ADS("SID")))
            ' After the return, the main form shows the NG journal tab.
            Assert.Equal("tpNGAc", CType(Member(SO, "cdtSO"), TabControl).SelectedTab.Name)
        End Using
    End Sub

    ''' <summary>
    ''' Books one row straight into the database, bypassing the sheet. It writes a header in the
    ''' unit's sheet table (date also split into Y, M, D) and, unless LotID is given, a new lot for
    ''' the facility with LotQty Qty. With a LotID the existing lot is reused: only its LotNo is
    ''' read and its LotQty is left as it is. One ledger row follows, with Delivery_ID null when 0.
    ''' Its insert fires the stock trigger. Example: an out of 20 with IO -1 on a lot of 50 leaves
    ''' 30. Returns the stored row.
    ''' </summary>
    Private Shared Function Entry(ByVal S As Site, ByVal Day As Date, ByVal Title As Integer, ByVal IO As Integer, ByVal Qty As Decimal, ByVal Status As Integer,
                                  Optional ByVal LotID As Long = 0, Optional ByVal No As String = "", Optional ByVal Delivery_ID As Long = 0) As DataRow
        ' Without a number, the record number is made unique with a fresh Tag.
        If No = "" Then No = "R" & Tag()
        Dim SID As Long = DC.Insert(S.B.Account_Sheet_Table, "IO,Date,Entity,Entity_Name,Title,RNo,WID,Ac_Book_ID,Bu_ID,Doer,Audit,Deleted,IsRed,ASC_ID,Y,M,D",
                                    New Object() {IO, Day, S.CF_ID, S.CF_Name, Title, No, S.Wa.ID, S.Book.ID, S.B.ID, 1, False, False, False, 0, Day.Year, Day.Month, Day.Day}, "SID")
        Dim LotNo As String = "L" & Tag()
        If LotID = 0 Then
            LotID = DC.Insert(S.B.Lot_Table, "LotNo,LotDate,LotStatus_ID,IV_ID,Des_ID,LotQty,LotBu_ID,LotAc_Book_ID,LotSID",
                              New Object() {LotNo, Day, Status, S.IV_ID, S.CF_ID, Qty, S.B.ID, S.Book.ID, SID}, "LotID")
        Else
            LotNo = CStr(DC.GetRow("Select LotNo From " & S.B.Lot_Table & " Where LotID=" & LotID)("LotNo"))
        End If
        Dim Ac_ID As Long = DC.Insert(S.Book.Ac_Table, "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Entity,Ac_Entity_Name,LotID,Ac_RecordNo,Ac_Quantity,Item_ID,IV_ID,Product_ID,PS_ID,SID,Bu_ID,Status_ID,AcLotNo,Y,M,D,Delivery_ID",
                                      New Object() {Day, IO, Title, S.CF_ID, S.CF_Name, LotID, No, Qty, S.Item_ID, S.IV_ID, S.Product_ID, S.PS_ID, SID, S.B.ID, Status, LotNo, Day.Year, Day.Month, Day.Day, If(Delivery_ID = 0, CObj(DBNull.Value), Delivery_ID)}, "Ac_ID")
        Return DC.GetRow("Select * From " & S.Book.Ac_Table & " Where Ac_ID=" & Ac_ID)
    End Function

    ''' <summary>
    ''' Switches the main form's tab control to the page named, then processes pending messages so
    ''' the page's own loading has run before the next step.
    ''' </summary>
    Private Shared Sub Tab(ByVal SO As SaleOffice.frmSO, ByVal Page As String)
        Dim T As TabControl = CType(Member(SO, "cdtSO"), TabControl)
        T.SelectedTab = CType(Member(SO, Page), TabPage)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Returns the form's flex grid member of that name; CType throws if the member is of another
    ''' type.
    ''' </summary>
    Private Shared Function Grid(ByVal F As Object, ByVal Name As String) As C1.Win.C1FlexGrid.C1FlexGrid
        Return CType(Member(F, Name), C1.Win.C1FlexGrid.C1FlexGrid)
    End Function

    ''' <summary>
    ''' Ac_IDs of every data row in display order, so a test can assert both which rows are listed
    ''' and their sort. CLng throws on a row whose Ac_ID is DBNull.
    ''' </summary>
    Private Shared Function Ids(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid) As List(Of Long)
        Dim L As New List(Of Long)
        For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            L.Add(CLng(fg(r, "Ac_ID")))
        Next
        Return L
    End Function

    ''' <summary>
    ''' Moves the grid cursor to the first data row whose Col equals Value, compared as strings. A
    ''' bound row is read through its DataRowView, so a column of the data source can be matched
    ''' even if the grid shows it differently; unbound rows are read from the grid. Selecting the
    ''' row and running DoEvents lets the row-change handlers fill any detail grid. If nothing
    ''' matches, it throws listing the column's values in all rows, header included.
    ''' </summary>
    Private Shared Sub GoTo_Row(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid, ByVal Col As String, ByVal Value As Object)
        For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            Dim Drv As DataRowView = TryCast(fg.Rows(r).DataSource, DataRowView)
            If Convert.ToString(If(Drv IsNot Nothing, Drv(Col), fg(r, Col))) = CStr(Value) Then
                fg.Select(r, fg.Cols(Col).Index)
                Application.DoEvents()
                Exit Sub
            End If
        Next
        Throw New Exception("No row " & Col & "=" & CStr(Value) & " in " & String.Join("|", Enumerable.Range(0, fg.Rows.Count).Select(Function(r) Convert.ToString(fg(r, Col)))))
    End Sub

    ''' <summary>
    ''' 合格实物日记帐 查询: the facility's product by its part no. and 本年 lists this year's good
    ''' entries of it, the newest first; last year's entry and the NG entry are left out.
    ''' </summary>
    <Fact>
    Public Sub good_journal_lists_this_years_good_entries_of_the_product()
        Dim S As Site = NewSite()
        Dim Y As Integer = Today.Year
        ' A1 is the in of 50; A2 takes 20 from A1's lot.
        Dim A1 As DataRow = Entry(S, New Date(Y, 1, 5), 800, 1, 50D, 101)
        Dim A2 As DataRow = Entry(S, New Date(Y, 1, 9), 802, -1, 20D, 101, CLng(A1("LotID")))
        ' Last year's entry falls outside 本年, and the status-107 entry belongs to the NG journal,
        ' so neither may be listed.
        Entry(S, New Date(Y - 1, 12, 30), 800, 1, 7D, 101)
        Entry(S, New Date(Y, 1, 6), 820, 1, 3D, 107)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Find(Of ComboBox)(SO, "cboAccount_Date").SelectedItem = "本年"
            Find(Of ComboBox)(SO, "cboAc_Filter").Text = "PN" & S.T
            Find(Of Button)(SO, "btnAc_Filter").PerformClick()
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Grid(SO, "fgAc")
            ' Newest first: A2 is dated after A1.
            Assert.Equal(New Long() {CLng(A2("Ac_ID")), CLng(A1("Ac_ID"))}, Ids(fg).ToArray)
            ' The first row is the out of 20, shown under the 科目 name of title 802.
            Assert.Equal(20D, CDec(fg(fg.Rows.Fixed, "出库")))
            Assert.Equal("配套出库", CStr(fg(fg.Rows.Fixed, "科目")))
            ' The filter text typed is added to the filter box's list.
            Assert.Contains("PN" & S.T, Find(Of ComboBox)(SO, "cboAc_Filter").Items.Cast(Of Object).Select(Function(x) CStr(x)))
        End Using
    End Sub

    ''' <summary>
    ''' 不合格品日记帐 查询: the NG journal lists the entries of the other statuses only.
    ''' </summary>
    <Fact>
    Public Sub NG_journal_lists_only_entries_of_non_good_statuses()
        Dim S As Site = NewSite()
        Dim Y As Integer = Today.Year
        ' A status-101 entry of 50 that the NG journal must leave out.
        Entry(S, New Date(Y, 1, 5), 800, 1, 50D, 101)
        Dim N1 As DataRow = Entry(S, New Date(Y, 1, 6), 820, 1, 3D, 107)
        Dim N2 As DataRow = Entry(S, New Date(Y, 1, 7), 817, 1, 2D, 108)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Find(Of ComboBox)(SO, "cboAccount_Date_NG").SelectedItem = "本年"
            Find(Of ComboBox)(SO, "cboAcNG_Filter").Text = "PN" & S.T
            Find(Of Button)(SO, "btnAcNG_Filter").PerformClick()
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Grid(SO, "fgAcNG")
            ' Sorted by Ac_ID before comparing, because only the set of rows is asserted, not the
            ' order.
            Assert.Equal(New Long() {CLng(N1("Ac_ID")), CLng(N2("Ac_ID"))}, Ids(fg).OrderBy(Function(x) x).ToArray)
            ' 107 and 108 are shown by their status names, sorted for the same reason.
            Assert.Equal(New String() {"三包退货", "零公里退货"}, Enumerable.Range(fg.Rows.Fixed, fg.Rows.Count - fg.Rows.Fixed).Select(Function(r) CStr(fg(r, "状态"))).OrderBy(Function(x) x).ToArray)
        End Using
    End Sub

    ''' <summary>
    ''' 库存 查询: stock per facility and version by status (配套库存 the good lots, 零公里退货),
    ''' and entering the row lists its lots with their stock.
    ''' </summary>
    <Fact>
    Public Sub stock_on_hand_per_facility_and_its_lots()
        Dim S As Site = NewSite()
        Dim A1 As DataRow = Entry(S, #2/5/2026#, 800, 1, 50D, 101)
        Entry(S, #2/9/2026#, 802, -1, 20D, 101, CLng(A1("LotID")))
        Dim A3 As DataRow = Entry(S, #3/1/2026#, 801, 1, 12D, 101)
        Entry(S, #3/6/2026#, 820, 1, 3D, 107)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Tab(SO, "tpInv")
            Find(Of TextBox)(SO, "txtInv_Filter").Text = "PN" & S.T
            Find(Of Button)(SO, "btnInv_Filter").PerformClick()
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Grid(SO, "fgInv")
            Assert.Equal(1, fg.Rows.Count - fg.Rows.Fixed)
            Dim r As Integer = fg.Rows.Fixed
            Assert.Equal(S.CF_ID, CInt(fg(r, "CF_ID")))
            Assert.Equal(S.CF_Name, CStr(fg(r, "客户工厂")))
            ' Good stock per facility: 50 - 20 = 30 on A1's lot plus 12 on A3's lot = 42. The
            ' status-107 entry is in its own column as 3.
            Assert.Equal(42D, CDec(fg(r, "配套库存")))
            Assert.Equal(3D, CDec(fg(r, "零公里退货")))
            ' Entering the version's row fills dgvLot with its lots.
            GoTo_Row(fg, "PS_ID", S.PS_ID)
            Dim Lots As DataTable = CType(CType(Member(SO, "dgvLot"), DataGridView).DataSource, DataTable)
            ' The good lots in receipt order: A1's lot with 30 left, then A3's with 12.
            Assert.Equal(New Decimal() {30D, 12D}, Lots.Select("", "入库日期").Where(Function(x) CStr(x("状态")) = "正常使用").Select(Function(x) CDec(x("库存数量"))).ToArray)
        End Using
    End Sub

    ''' <summary>
    ''' 修改单据: on the good journal's row, 修改单据 opens the stored sheet; a new date, record
    ''' no. and remark go to the header and its rows, and the grid row shows them.
    ''' </summary>
    <Fact>
    Public Sub modifying_a_sheet_moves_its_header_and_rows_to_the_new_date_and_number()
        Dim S As Site = NewSite()
        Dim A1 As DataRow = Entry(S, Today, 809, 1, 50D, 101)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            ' Only the header fields are changed: date back one day, new record number, remark.
            Assert.Empty(Modify(SO, A1, Sub(F)
                                            Find(Of DateTimePicker)(F, "dtpDate").Value = Today.AddDays(-1)
                                            Find(Of TextBox)(F, "txtRecord").Text = "MOD" & S.T
                                            Find(Of TextBox)(F, "txtRemark").Text = "改"
                                        End Sub))
            ' The sheet header takes the new number and date.
            Dim Sh As DataRow = DC.GetRow("Select * From " & S.B.Account_Sheet_Table & " Where SID=" & CLng(A1("SID")))
            Assert.Equal("MOD" & S.T, CStr(Sh("RNo")))
            Assert.Equal(Today.AddDays(-1), CDate(Sh("Date")))
            ' The ledger row follows the header, and its quantity is untouched.
            Dim L As DataRow = Ledger(S).Rows(0)
            Assert.Equal("MOD" & S.T, CStr(L("Ac_RecordNo")))
            Assert.Equal(Today.AddDays(-1), CDate(L("Ac_Date")))
            Assert.Equal(50D, CDec(L("Ac_Quantity")))
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Grid(SO, "fgAc")
            ' The grid row is found again by Ac_ID and shows the new number.
            GoTo_Row(fg, "Ac_ID", A1("Ac_ID"))
            Assert.Equal("MOD" & S.T, CStr(fg(fg.Row, "单据号")))
        End Using
    End Sub

    ''' <summary>
    ''' 删除单据: confirmed, the sheet's rows leave the ledger (their stock with them), the
    ''' header is kept marked deleted with who deleted it, and the grid drops the row.
    ''' </summary>
    <Fact>
    Public Sub deleting_a_sheet_removes_its_rows_and_marks_it_deleted()
        Dim S As Site = NewSite()
        Dim A1 As DataRow = Entry(S, Today, 809, 1, 50D, 101)
        Dim A2 As DataRow = Entry(S, Today, 825, -1, 8D, 101, CLng(A1("LotID")))
        ' 50 in minus 8 out on the same lot.
        Assert.Equal(42D, Stock(S))
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            ' Deleting the out sheet, confirmed, leads to exactly one message.
            Assert.Single(DeleteSheet(SO, A2, DialogResult.Yes))
            Assert.Empty(Ledger(S, "SID=" & CLng(A2("SID"))).Rows)
            ' The delete trigger gives the 8 back: 42 + 8 = 50.
            Assert.Equal(50D, Stock(S))
            Dim Sh As DataRow = DC.GetRow("Select * From " & S.B.Account_Sheet_Table & " Where SID=" & CLng(A2("SID")))
            Assert.True(CBool(Sh("Deleted")))
            ' DeletedByName is the role name Load sets.
            Assert.Equal("驻外测试", CStr(Sh("DeletedByName")))
            Assert.DoesNotContain(CLng(A2("Ac_ID")), Ids(Grid(SO, "fgAc")))
        End Using
    End Sub

    ''' <summary>
    ''' 修改单据 on an out-sheet: the take-out of 20 lowered to 15 in the sheet opened from the journal row
    ''' is saved; the ledger row holds 15 and 5 go back to stock.
    ''' </summary>
    <Fact>
    Public Sub a_take_out_lowered_in_its_sheet_is_saved_and_gives_back_the_difference()
        Dim S As Site = NewSite()
        Dim A1 As DataRow = Entry(S, Today.AddDays(-1), 809, 1, 50D, 101)
        Dim A2 As DataRow = Entry(S, Today, 802, -1, 20D, 101, CLng(A1("LotID")))
        ' 50 in minus 20 out.
        Assert.Equal(30D, Stock(S))
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            ' Lowering the out to 15 gives 5 back: 30 + 5 = 35.
            Assert.Empty(Modify(SO, A2, Sub(F) SetQty(F, 15D)))
            Assert.Equal(15D, CDec(Ledger(S, "SID=" & CLng(A2("SID"))).Rows(0)("Ac_Quantity")))
            Assert.Equal(35D, Stock(S))
        End Using
    End Sub

    ''' <summary>
    ''' 删除单据 of a take-out whose sale was registered (对帐, t_sale_value.op_Sale_AW): the sale goes with
    ''' the deleted row, as the fast take-out drops the sales of the rows it takes back.
    ''' </summary>
    <Fact>
    Public Sub a_deleted_take_out_takes_its_sale_with_it()
        Dim S As Site = NewSite()
        Dim A1 As DataRow = Entry(S, Today, 809, 1, 50D, 101)
        Dim A2 As DataRow = Entry(S, Today, 802, -1, 8D, 101, CLng(A1("LotID")))
        ' op_Sale_AW registers a sale for the out row; it must return an object, and one
        ' Sale_Value row for the book and Ac_ID must then exist.
        Assert.NotNull(t_sale_value.op_Sale_AW(S.Book, CLng(A2("Ac_ID"))))
        Dim SaleOf As String = "Select Count(*) As N From Sale_Value Where Ac_Book_ID=" & S.Book.ID & " And Ac_ID=" & CLng(A2("Ac_ID"))
        Assert.Equal(1, CInt(DC.GetRow(SaleOf)("N")))
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            DeleteSheet(SO, A2, DialogResult.Yes)
        End Using
        Assert.Empty(Ledger(S, "SID=" & CLng(A2("SID"))).Rows)
        ' Deleting the out sheet removes its sale with it.
        Assert.Equal(0, CInt(DC.GetRow(SaleOf)("N")))
    End Sub

    ''' <summary>
    ''' 检索出库日期早于入库日期(跨月): a set-out dated the month before its lot's receipt is
    ''' listed; one after it is not.
    ''' </summary>
    <Fact>
    Public Sub out_entries_dated_a_month_before_their_lot_are_found()
        Dim S As Site = NewSite()
        Dim Y As Integer = Today.Year
        ' The lot is received in March of this year.
        Dim A1 As DataRow = Entry(S, New Date(Y, 3, 2), 800, 1, 50D, 101)
        ' This out is dated in February, the month before its lot's receipt, so the check must
        ' list it.
        Dim Early As DataRow = Entry(S, New Date(Y, 2, 20), 802, -1, 5D, 101, CLng(A1("LotID")))
        ' An out dated after the receipt, which the check must leave out.
        Entry(S, New Date(Y, 3, 9), 802, -1, 6D, 101, CLng(A1("LotID")))
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Find(Of ComboBox)(SO, "cboAccount_Date").SelectedItem = "本年"
            Find(Of ComboBox)(SO, "cboAc_Filter").Text = "PN" & S.T
            ' The check is pressed with the year and part-number filter set, without pressing the
            ' journal's own filter button.
            Press(SO, "rbAcQueryOutDateErr")
            Assert.Equal(New Long() {CLng(Early("Ac_ID"))}, Ids(Grid(SO, "fgAc")).ToArray)
        End Using
    End Sub

    ''' <summary>
    ''' 更正单据时间(限于改错): on a set-out row of a lot received after it, the lot's receipt
    ''' moves to the set-out's day: its sheet, ledger row and lot date.
    ''' </summary>
    <Fact>
    Public Sub a_lots_receipt_date_moves_back_to_its_earliest_out()
        Dim S As Site = NewSite()
        Dim A1 As DataRow = Entry(S, Today, 800, 1, 50D, 101)
        ' The out is three days before the lot's receipt.
        Dim Out1 As DataRow = Entry(S, Today.AddDays(-3), 802, -1, 5D, 101, CLng(A1("LotID")))
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            GoTo_Row(Grid(SO, "fgAc"), "Ac_ID", Out1("Ac_ID"))
            ' With the cursor on the out row, 更正单据时间 moves the lot's receipt.
            Press(SO, "rbModifyDate")
        End Using
        ' The in row, its sheet header and its lot all take the out row's day.
        Assert.Equal(Today.AddDays(-3), CDate(DC.GetRow("Select Ac_Date From " & S.Book.Ac_Table & " Where Ac_ID=" & CLng(A1("Ac_ID")))("Ac_Date")))
        Assert.Equal(Today.AddDays(-3), CDate(DC.GetRow("Select Date From " & S.B.Account_Sheet_Table & " Where SID=" & CLng(A1("SID")))("Date")))
        Assert.Equal(Today.AddDays(-3), CDate(DC.GetRow("Select LotDate From " & S.B.Lot_Table & " Where LotID=" & CLng(A1("LotID")))("LotDate")))
    End Sub

    ''' <summary>
    ''' 更正结存: the running balance of every row is written again per facility and status, in
    ''' date order: 50, 30, 42 for the good lots, 3 for the zero-km return.
    ''' </summary>
    <Fact>
    Public Sub running_balances_are_recalculated_in_date_order()
        Dim S As Site = NewSite()
        Dim A1 As DataRow = Entry(S, #2/5/2026#, 800, 1, 50D, 101)
        Dim A2 As DataRow = Entry(S, #2/9/2026#, 802, -1, 20D, 101, CLng(A1("LotID")))
        Dim A3 As DataRow = Entry(S, #3/1/2026#, 801, 1, 12D, 101)
        Dim N1 As DataRow = Entry(S, #3/6/2026#, 820, 1, 3D, 107)
        ' Every running balance is zeroed, so only the recalculation can produce the values
        ' asserted.
        DC.ExecuteNonQuery("Update " & S.Book.Ac_Table & " Set Ac_Left=0")
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Press(SO, "rbUpdateAcLeft")
        End Using
        Dim Left = Function(R As DataRow) CDec(DC.GetRow("Select Ac_Left From " & S.Book.Ac_Table & " Where Ac_ID=" & CLng(R("Ac_ID")))("Ac_Left"))
        ' Per facility and status, in date order: 50, 50 - 20 = 30, 30 + 12 = 42 for status 101,
        ' and 3 on its own for status 107.
        Assert.Equal(New Decimal() {50D, 30D, 42D, 3D}, New DataRow() {A1, A2, A3, N1}.Select(Left).ToArray)
    End Sub

    ''' <summary>
    ''' 工厂发货 查询: this year's shipments not fully delivered to the warehouse's facilities,
    ''' with the facility, the expected arrival (ship day + ETA) and carrier; entering the row lists
    ''' its receipts in the book.
    ''' </summary>
    <Fact>
    Public Sub factory_shipments_list_with_expected_arrival_and_their_receipts()
        Dim S As Site = NewSite()
        ' Shipped ten days ago, so with ETA 3 it is due seven days ago.
        Dim D As Long = NewShipment(S, Today.AddDays(-10), 40D)
        ' Load again after NewShipment added its book.
        Load(S)
        ' A receipt of 25 that names the shipment, with a known record number.
        Dim R1 As DataRow = Entry(S, Today.AddDays(-6), 801, 1, 25D, 101, Delivery_ID:=D, No:="ARR" & S.T)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Tab(SO, "tpDelivery")
            ' 不限 drops the date limit, so the shipment is listed wherever its date falls.
            Find(Of ComboBox)(SO, "cboDeliveryDate").SelectedItem = "不限"
            Find(Of ComboBox)(SO, "cboDeliveryDoneOption").SelectedIndex = 0
            Find(Of Button)(SO, "btnQueryDelivery").PerformClick()
            Dim G As DataGridView = CType(Member(SO, "dgvDelivery"), DataGridView)
            Dim Row As DataGridViewRow = G.Rows.Cast(Of DataGridViewRow).Single(Function(r) CLng(r.Cells("Delivery_ID").Value) = D)
            Assert.Equal(S.CF_Name, CStr(Row.Cells("发给客户").Value))
            ' Ship day plus ETA: ten days ago plus three is seven days ago.
            Assert.Equal(Today.AddDays(-7), CDate(Row.Cells("理论到达日期").Value))
            Assert.StartsWith("快运", CStr(Row.Cells("物流公司").Value))
            ' Making the row current fills cfgDeliveryReceive with that shipment's receipts.
            G.CurrentCell = Row.Cells("发给客户")
            Application.DoEvents()
            Dim Rec As DataTable = CType(Grid(SO, "cfgDeliveryReceive").DataSource, DataTable)
            Assert.Equal(1, Rec.Rows.Count)
            Assert.Equal("ARR" & S.T, CStr(Rec.Rows(0)("入库单号")))
            ' The one receipt, 25 of the 40 shipped.
            Assert.Equal(25D, CDec(Rec.Rows(0)("数量")))
        End Using
    End Sub

    ''' <summary>
    ''' 更改为已交付 / 更改为未完全交付: the selected shipment is marked fully delivered and leaves
    ''' the list of open ones; marked back, it is open again.
    ''' </summary>
    <Fact>
    Public Sub a_shipment_is_marked_delivered_and_back()
        Dim S As Site = NewSite()
        Dim D As Long = NewShipment(S, Today.AddDays(-10), 40D)
        Load(S)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Tab(SO, "tpDelivery")
            Find(Of ComboBox)(SO, "cboDeliveryDate").SelectedItem = "不限"
            ' The filter matches the tracking number NewShipment gives (TN & T).
            Find(Of ComboBox)(SO, "cboDeliveryFilter").Text = "TN"
            Dim G As DataGridView = CType(Member(SO, "dgvDelivery"), DataGridView)
            Dim Listed = Function() G.Rows.Cast(Of DataGridViewRow).Any(Function(r) CLng(r.Cells("Delivery_ID").Value) = D)
            ' Clears any other selection, then points both the current cell and the selection at
            ' the shipment. The buttons act on the shipment whether they read the current row or
            ' the selected rows.
            Dim Pick = Sub()
                           Dim Row As DataGridViewRow = G.Rows.Cast(Of DataGridViewRow).Single(Function(r) CLng(r.Cells("Delivery_ID").Value) = D)
                           G.ClearSelection()
                           G.CurrentCell = Row.Cells("发给客户")
                           Row.Selected = True
                       End Sub
            ' The list is queried with option index 2 so the still-open shipment is listed and can
            ' be picked.
            Find(Of ComboBox)(SO, "cboDeliveryDoneOption").SelectedIndex = 2
            Find(Of Button)(SO, "btnQueryDelivery").PerformClick()
            Pick()
            Find(Of Button)(SO, "btnSetArriveDone").PerformClick()
            ' The shipment is marked fully delivered.
            Assert.True(CBool(DC.GetRow("Select Done From Account_Delivery Where Delivery_ID=" & D)("Done")))
            Pick()
            Find(Of Button)(SO, "btnSetArriveDoneFalse").PerformClick()
            ' Marked back, Done is false again.
            Assert.False(CBool(DC.GetRow("Select Done From Account_Delivery Where Delivery_ID=" & D)("Done")))
            Find(Of ComboBox)(SO, "cboDeliveryDoneOption").SelectedIndex = 0
            Find(Of Button)(SO, "btnQueryDelivery").PerformClick()
            ' With option index 0 the open shipment is listed once more.
            Assert.True(Listed())
        End Using
    End Sub

    ''' <summary>
    ''' Shows the reconciliation tab, then the inner docking page named, and processes pending
    ''' messages so the page is ready.
    ''' </summary>
    Private Shared Sub CheckPage(ByVal SO As SaleOffice.frmSO, ByVal Inner As String)
        Tab(SO, "tpCheckSHB")
        Dim T As C1.Win.C1Command.C1DockingTab = CType(Member(SO, "cdCheckSHB"), C1.Win.C1Command.C1DockingTab)
        T.SelectedTab = CType(Member(SO, Inner), C1.Win.C1Command.C1DockingTabPage)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' 与工厂对账 › 发货汇总对比: the factory's shipped entries against the book's receipts of
    ''' the period; the shipment of 25 no receipt matches is painted red, the received 40 is not.
    ''' </summary>
    <Fact>
    Public Sub shipments_without_a_matching_receipt_are_marked()
        Dim S As Site = NewSite()
        Dim D1 As Long = NewShipment(S, #3/2/2026#, 40D)
        ' The second shipment of 25 gets no receipt.
        NewShipment(S, #3/4/2026#, 25D)
        Load(S)
        ' Only the first shipment of 40 is received, in full.
        Entry(S, #3/5/2026#, 801, 1, 40D, 101, Delivery_ID:=D1)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            CheckPage(SO, "tpCheckBySum")
            Find(Of DateTimePicker)(SO, "dtpCheckSumSHBStart").Value = #3/1/2026#
            Find(Of DateTimePicker)(SO, "dtpCheckSumSHBEnd").Value = #3/31/2026#
            Find(Of DateTimePicker)(SO, "dtpCheckSumSOStart").Value = #3/1/2026#
            Find(Of DateTimePicker)(SO, "dtpCheckSumSOEnd").Value = #3/31/2026#
            Find(Of ComboBox)(SO, "cboCheckSHBSum").Text = S.CF_Name
            Find(Of Button)(SO, "btnLoadAcx").PerformClick()
            Find(Of Button)(SO, "btnCheckAcx").PerformClick()
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Grid(SO, "fgCheckSumSHB")
            ' Colors are compared by ARGB, since Color equality also compares whether a color is
            ' named.
            Dim Red = Function(r As Integer) fg.Rows(r).Style IsNot Nothing AndAlso fg.Rows(r).Style.BackColor.ToArgb = Drawing.Color.Red.ToArgb
            Assert.Equal(2, fg.Rows.Count - fg.Rows.Fixed)
            For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                ' Of the two shipped rows, exactly the one of 25 is red.
                Assert.Equal(CDec(fg(r, "数量")) = 25D, Red(r))
            Next
            Dim fgSO As C1.Win.C1FlexGrid.C1FlexGrid = Grid(SO, "fgCheckSumSO")
            Assert.Equal(1, fgSO.Rows.Count - fgSO.Rows.Fixed)
            ' The one receipt row must not carry the style named Red.
            Assert.False(fgSO.Rows(fgSO.Rows.Fixed).Style IsNot Nothing AndAlso fgSO.Rows(fgSO.Rows.Fixed).Style.Name = "Red")
        End Using
    End Sub

    ''' <summary>
    ''' 凭空收货 and 收货日期早于发货日期: a receipt naming no existing shipment is listed by the
    ''' first, one naming no shipment at all is not; a receipt booked the month before its shipment by the second.
    ''' </summary>
    <Fact>
    Public Sub receipts_without_a_shipment_or_dated_before_it_are_listed()
        Dim S As Site = NewSite()
        Dim D As Long = NewShipment(S, #4/3/2026#, 40D)
        Load(S)
        ' The receipt names an ID 100000 above the new shipment, which no shipment here has: a
        ' receipt without a real shipment.
        Dim Ghost As DataRow = Entry(S, #3/5/2026#, 801, 1, 10D, 101, Delivery_ID:=D + 100000)
        ' Received in March against a shipment made in April, so its date is before the
        ' shipment's.
        Dim Early As DataRow = Entry(S, #3/20/2026#, 801, 1, 40D, 101, Delivery_ID:=D)
        ' An other-receipt with no Delivery_ID, which the first check must leave out.
        Entry(S, #3/2/2026#, 809, 1, 40D, 101)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            CheckPage(SO, "tpNullDelivery")
            Find(Of Button)(SO, "btnAcIn_Without_Real_Delivery").PerformClick()
            Dim G1 As DataTable = CType(CType(Member(SO, "dgvNullDelivery"), DataGridView).DataSource, DataTable)
            ' Only the receipt naming a missing shipment is listed.
            Assert.Equal(New Long() {CLng(Ghost("Ac_ID"))}, G1.Rows.Cast(Of DataRow).Select(Function(x) CLng(x("Ac_ID"))).ToArray)
            CheckPage(SO, "tpDeliveryWrongDate")
            Find(Of Button)(SO, "btnQueryDeliveryDoneDateErr").PerformClick()
            Dim G2 As DataTable = CType(CType(Member(SO, "dgvDeliveryDoneDateErr"), DataGridView).DataSource, DataTable)
            Assert.Equal(New Long() {CLng(Early("Ac_ID"))}, G2.Rows.Cast(Of DataRow).Select(Function(x) CLng(x("Ac_ID"))).ToArray)
            ' The wrong-date list also shows the shipment's ship date.
            Assert.Equal(#4/3/2026#, CDate(G2.Rows(0)("发货日期")))
        End Using
    End Sub

    ''' <summary>
    ''' 退回工厂记录 加载日记帐: the book's returns to the factory in the period with their return
    ''' shipment's receipt state, found by the text typed next to the button.
    ''' </summary>
    <Fact>
    Public Sub returns_to_the_factory_are_listed_by_the_filter_beside_the_button()
        Dim S As Site = NewSite()
        ' The return of 10 under status 108.
        Dim R As DataRow = Entry(S, #3/9/2026#, 830, -1, 10D, 108)
        ' The return shipment and its sheet are written by hand, as the return sheet would write
        ' them: IsReturn, to the facility, from the outside warehouse, linked to the return's SID,
        ' not yet received.
        Dim AD As Long = DC.Insert("Account_Delivery", "Ac_Book_ID,Ac_Title_ID,AWarehouse,AW_ID,CF_ID,Company_ID,Bu_ID,IsReturn,Delivery_Date,MixedCF,MixedCompany,SID",
                                   New Object() {S.Book.ID, 830, True, S.AW.f_AW_ID, S.CF_ID, S.C, S.B.ID, True, #3/9/2026#, False, False, CLng(R("SID"))}, "Delivery_ID")
        DC.Insert("Account_Delivery_Sheet", "Ac_Book_ID,SID,Delivery_ID,Done,Ac_Title_ID,CF_ID", New Object() {S.Book.ID, CLng(R("SID")), AD, False, 830, S.CF_ID}, "ADS_ID")
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            CheckPage(SO, "tpCheckReturnToFactory")
            Find(Of DateTimePicker)(SO, "dtpReStart").Value = #3/1/2026#
            Find(Of DateTimePicker)(SO, "dtpReEnd").Value = #3/31/2026#
            Dim G As DataGridView = CType(Member(SO, "dgvReturnToFactory"), DataGridView)
            Find(Of ComboBox)(SO, "cboReFilter").Text = "PN" & S.T
            Find(Of Button)(SO, "btnQueryReturnToFactory").PerformClick()
            Dim T As DataTable = CType(G.DataSource, DataTable)
            Assert.Equal(1, T.Rows.Count)
            Assert.Equal(10D, CDec(T.Rows(0)("数量")))
            ' 已接收 is false because the return's sheet is not Done.
            Assert.False(CBool(T.Rows(0)("已接收")))
            ' Text matching no part number empties the list.
            Find(Of ComboBox)(SO, "cboReFilter").Text = "无此" & S.T
            Find(Of Button)(SO, "btnQueryReturnToFactory").PerformClick()
            Assert.Empty(CType(G.DataSource, DataTable).Rows)
        End Using
    End Sub

    ''' <summary>退回工厂记录 in a warehouse keeping two books: two like returns of one day are both listed.</summary>
    <Fact>
    Public Sub like_returns_to_the_factory_are_each_listed_when_the_warehouse_keeps_two_books()
        Dim S As Site = NewSite()
        ' A second ledger table for a second book of the same warehouse.
        DC.ExecuteNonQuery(Ac_Book.Ac_Pro_Create_Ac_Table().Replace("#TableName", "Ac_SO2_" & S.T))
        ' The second book shares the site's stock table.
        Dim Book2 As Long = DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,StartDate",
                                      New Object() {S.B.ID, S.C, "二号帐" & S.T, CInt(Ac_Book_Type.在外仓库帐), "Ac_SO2_" & S.T, "Inv_SO_" & S.T, True, #1/1/2026#}, "Ac_Book_ID")
        DC.ExecuteNonQuery("Insert Into Bu_W_Ac (Ac_Book_ID, Warehouse_ID) Values (" & Book2 & ", " & S.Wa.ID & ")")
        ' Load again so the globals see the warehouse's second book.
        Load(S)
        For i As Integer = 1 To 2
            ' Two returns alike in day, quantity and status, each with its own sheet and return
            ' shipment.
            Dim R As DataRow = Entry(S, #3/9/2026#, 830, -1, 10D, 108)
            Dim AD As Long = DC.Insert("Account_Delivery", "Ac_Book_ID,Ac_Title_ID,AWarehouse,AW_ID,CF_ID,Company_ID,Bu_ID,IsReturn,Delivery_Date,MixedCF,MixedCompany,SID",
                                       New Object() {S.Book.ID, 830, True, S.AW.f_AW_ID, S.CF_ID, S.C, S.B.ID, True, #3/9/2026#, False, False, CLng(R("SID"))}, "Delivery_ID")
            DC.Insert("Account_Delivery_Sheet", "Ac_Book_ID,SID,Delivery_ID,Done,Ac_Title_ID,CF_ID", New Object() {S.Book.ID, CLng(R("SID")), AD, False, 830, S.CF_ID}, "ADS_ID")
        Next
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            CheckPage(SO, "tpCheckReturnToFactory")
            Find(Of DateTimePicker)(SO, "dtpReStart").Value = #3/1/2026#
            Find(Of DateTimePicker)(SO, "dtpReEnd").Value = #3/31/2026#
            Find(Of ComboBox)(SO, "cboReFilter").Text = "PN" & S.T
            Find(Of Button)(SO, "btnQueryReturnToFactory").PerformClick()
            ' Both are listed, not merged into one.
            Assert.Equal(2, CType(CType(Member(SO, "dgvReturnToFactory"), DataGridView).DataSource, DataTable).Rows.Count)
        End Using
    End Sub

    ''' <summary>
    ''' 用量趋势 产品每周用量查询: one line per product of its weekly customer take-outs.
    ''' </summary>
    <Fact>
    Public Sub weekly_take_outs_are_charted_per_product()
        Dim S As Site = NewSite()
        ' An in of 100 that the three outs draw on.
        Dim A1 As DataRow = Entry(S, #3/2/2026#, 800, 1, 100D, 101)
        ' Two outs in one week: 10 + 5 = 15.
        Entry(S, #3/3/2026#, 802, -1, 10D, 101, CLng(A1("LotID")))
        Entry(S, #3/4/2026#, 802, -1, 5D, 101, CLng(A1("LotID")))
        ' One out the following week: 7.
        Entry(S, #3/11/2026#, 802, -1, 7D, 101, CLng(A1("LotID")))
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Tab(SO, "tpChart")
            Find(Of Button)(SO, "btnWeekUseChart").PerformClick()
            Dim Ch As System.Windows.Forms.DataVisualization.Charting.Chart = CType(Member(SO, "ctUse"), System.Windows.Forms.DataVisualization.Charting.Chart)
            Assert.Equal(1, Ch.Series.Count)
            ' The series is named by the product's name and its abbreviation.
            Assert.Equal("雨刮" & S.T & " YG" & S.T, Ch.Series(0).Name)
            ' One point per week: 15, then 7.
            Assert.Equal(New Double() {15, 7}, Ch.Series(0).Points.Select(Function(p) p.YValue).ToArray)
        End Using
    End Sub

    ''' <summary>
    ''' 导出表格: the open journal is saved as an Excel workbook (the file named in the save
    ''' dialog) with its headers and rows.
    ''' </summary>
    <Fact>
    Public Sub the_open_journal_is_exported_to_an_Excel_file()
        Dim S As Site = NewSite()
        Entry(S, Today, 800, 1, 60D, 101, No:="EXP" & S.T)
        ' The file name is unique per site through T.
        Dim File As String = "/tmp/so2_export_" & S.T & ".xls"
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Tab(SO, "tpAc")
            Using M As New Dialogs
                ' Any form opened by the export is treated as the save dialog.
                M.On(Of Form)(Sub(F) SaveAs(F, File))
                Press(SO, "rbExportGridExcel")
            End Using
        End Using
        ' The file is written once the forms are closed.
        Assert.True(IO.File.Exists(File))
        Using St As New IO.FileStream(File, IO.FileMode.Open, IO.FileAccess.Read)
            Dim WB As New NPOI.HSSF.UserModel.HSSFWorkbook(St)
            ' The good journal is exported to a sheet of this name, headers in row 0 and data from
            ' row 1.
            Dim Sh As NPOI.SS.UserModel.ISheet = WB.GetSheet("合格日记账")
            Dim Head As NPOI.SS.UserModel.IRow = Sh.GetRow(0)
            ' An empty header cell becomes "", so IndexOf works on every column.
            Dim Cols As List(Of String) = Enumerable.Range(0, Head.LastCellNum).Select(Function(i) If(Head.GetCell(i), "").ToString).ToList
            Assert.Contains("单据号", Cols)
            ' The one journal row is in row 1 under 单据号.
            Assert.Equal("EXP" & S.T, Sh.GetRow(1).GetCell(Cols.IndexOf("单据号")).ToString)
        End Using
    End Sub

    ''' <summary>
    ''' Answers a save dialog whose type is not known here. It walks the whole control tree and
    ''' takes the first editable drop-down combo as the file-name box. It takes the first button
    ''' whose text, without the &amp; mnemonic, starts with Save or contains 保存 as the save button.
    ''' It types the path and clicks. If either is missing, it throws listing every control's type
    ''' and text.
    ''' </summary>
    Private Shared Sub SaveAs(ByVal F As Form, ByVal File As String)
        Dim All As New List(Of Control)
        ' Walk calls itself through the variable being declared; the lambda captures that
        ' variable, and it is assigned before the first call.
        Dim Walk As Action(Of Control) = Sub(c)
                                             All.Add(c)
                                             For Each x As Control In c.Controls
                                                 Walk(x)
                                             Next
                                         End Sub
        Walk(F)
        Dim Box As ComboBox = All.OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
        Dim Btn As Button = All.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "").StartsWith("Save") OrElse b.Text.Contains("保存"))
        If Box Is Nothing OrElse Btn Is Nothing Then Throw New Exception("Save dialog " & F.GetType.FullName & ": " & String.Join(", ", All.Select(Function(c) c.GetType.Name & ":" & c.Text)))
        Box.Text = File
        Btn.PerformClick()
    End Sub

    ''' <summary>
    ''' Processes pending messages so a form the last button showed is open, then returns it. Single
    ''' throws if no form or several forms of the type are open.
    ''' </summary>
    Private Shared Function Opened(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T).Single
    End Function

    ''' <summary>
    ''' 入库版本更正: for 王建国 the button opens the list of outside warehouses; the site's
    ''' warehouse and book list the receipts still on the product's old version, and 更正为最新版本
    ''' moves the lot's ledger and stock rows to the current version. For anyone else nothing opens.
    ''' </summary>
    <Fact>
    Public Sub receipts_on_an_old_version_are_moved_to_the_current_one()
        Dim S As Site = NewSite()
        Dim A1 As DataRow = Entry(S, #3/2/2026#, 800, 1, 50D, 101)
        ' An out of 5 on the lot, so the lot holds 45.
        Entry(S, #3/9/2026#, 802, -1, 5D, 101, CLng(A1("LotID")))
        Dim IV_B As Integer = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {S.Item_ID, "B"}, "IV_ID"))
        ' Version B has its own item version and becomes effective after the receipt; the
        ' product's current version is then set to B.
        Dim PS_B As Integer = CInt(DC.Insert("PS_Version", "Product_ID,PS_Version,PS_Table,PS_EffectiveDate,Active,IV_ID", New Object() {S.Product_ID, "B", "PS_" & S.Product_ID & "_B", #3/5/2026#, True, IV_B}, "PS_ID"))
        DC.Update("Product", "Product_Version", New Object() {"B"}, "Product_ID", S.Product_ID)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            ' Under the role name Load sets, the button opens no form.
            Press(SO, "rbUpdate_AcSOVerERR")
            Assert.Empty(Application.OpenForms.OfType(Of SaleOffice.frmSO_PS_ERR))
            ' The role name is set to the one name the button accepts.
            ERP_RALDATEC.theRole.HR_Name = "王建国"
            Press(SO, "rbUpdate_AcSOVerERR")
            Using F As SaleOffice.frmSO_PS_ERR = Opened(Of SaleOffice.frmSO_PS_ERR)()
                Dim AWs As DataGridView = CType(Member(F, "dgvAW"), DataGridView)
                ' Picking the site's outside warehouse lists its books in dgvAcBook.
                AWs.CurrentCell = AWs.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("AW_ID").Value) = S.AW.f_AW_ID).Cells("外库名称")
                Application.DoEvents()
                Dim Books As DataGridView = CType(Member(F, "dgvAcBook"), DataGridView)
                ' The site has one book, so row 0 is it.
                Books.CurrentCell = Books.Rows(0).Cells("Name")
                CType(Member(F, "btnQuery"), Button).PerformClick()
                Dim G As DataGridView = CType(Member(F, "dgv"), DataGridView)
                ' Only the receipt A1 is listed as on the old version, not the out row.
                Assert.Equal(New Long() {CLng(A1("Ac_ID"))}, G.Rows.Cast(Of DataGridViewRow).Select(Function(r) CLng(r.Cells("Ac_ID").Value)).ToArray)
                ' The listed row is selected for 更正为最新版本.
                G.Rows(0).Selected = True
                CType(Member(F, "btnUpdate"), Button).PerformClick()
            End Using
        End Using
        ' Both ledger rows of the lot, in and out, are moved to version B.
        Assert.Equal(New Integer() {PS_B, PS_B}, Ledger(S).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("PS_ID"))).ToArray)
        ' The stock row moves with them: 50 - 5 = 45 on version B.
        Assert.Equal(45D, CDec(DC.GetRow("Select Sum(Inv_Qty) As Q From " & S.Book.Inv_Table & " Where PS_ID=" & PS_B)("Q")))
        ' The lot takes version B's item version.
        Assert.Equal(IV_B, CInt(DC.GetRow("Select IV_ID From " & S.B.Lot_Table & " Where LotID=" & CLng(A1("LotID")))("IV_ID")))
    End Sub

    ''' <summary>
    ''' 入库产品错误: a lot booked under the wrong product is found by its version and lot no.,
    ''' the right product is picked (选择) and 更新出入库数据 moves the lot's rows to it.
    ''' </summary>
    <Fact>
    Public Sub a_lot_booked_under_the_wrong_product_is_moved_to_the_right_one()
        Dim S As Site = NewSite()
        Dim A1 As DataRow = Entry(S, #3/2/2026#, 800, 1, 50D, 101)
        ' A second item, product and version under the same program, so the product picker can
        ' offer it.
        Dim Item2 As Integer = CInt(DC.Insert("Item", "Item,Item_Name,Item_Spec2,Item_Type_ID,Item_Unit", New Object() {"IT2" & S.T, "刮片" & S.T, "规格", DBNull.Value, "个"}, "Item_ID"))
        Dim IV2 As Integer = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {Item2, "A"}, "IV_ID"))
        Dim Program_ID As Long = CLng(DC.GetRow("Select Program_ID From Product Where Product_ID=" & S.Product_ID)("Program_ID"))
        Dim P2 As Integer = CInt(DC.Insert("Product", "Program_ID,Bu_ID,Item_ID,Product_Chinese_Name,Product_PartNo,Product_Version,Abb",
                                           New Object() {Program_ID, S.B.ID, Item2, "刮片" & S.T, "PN2" & S.T, "A", "GP" & S.T}, "Product_ID"))
        Dim PS2 As Integer = CInt(DC.Insert("PS_Version", "Product_ID,PS_Version,PS_Table,PS_EffectiveDate,Active,IV_ID", New Object() {P2, "A", "PS_" & P2 & "_A", #1/1/2026#, True, IV2}, "PS_ID"))
        ' PM_PD puts the second product in the program as its second entry.
        DC.Insert("PM_PD", "Program_ID,Product_ID,No,Plan_Include", New Object() {Program_ID, P2, 2, True}, "PM_PD_ID")
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Press(SO, "rbUpdate_AcSO_PS_Err")
            Using F As SaleOffice.frmSO_Product_Err = Opened(Of SaleOffice.frmSO_Product_Err)()
                ' The lot is looked up by its current version and its lot number.
                Find(Of TextBox)(F, "txtPS_ID").Text = CStr(S.PS_ID)
                Find(Of TextBox)(F, "txtLotNo").Text = CStr(A1("AcLotNo"))
                Find(Of Button)(F, "btnQuery").PerformClick()
                ' Exactly the one booked row is found.
                Assert.Equal(1, CType(Member(F, "dgvQuery"), DataGridView).Rows.Count)
                Using M As New Dialogs
                    M.On(Of ERP.frmSelectProduct)(Sub(P)
                                                      Dim G As DataGridView = P.dgv
                                                      ' The picker's row of the right version is made
                                                      ' current and confirmed.
                                                      G.CurrentCell = G.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("PS_ID").Value) = PS2).Cells("产品通称")
                                                      P.DialogResult = DialogResult.OK
                                                  End Sub)
                    Find(Of Button)(F, "btnSelectNew").PerformClick()
                End Using
                ' The chosen product's abbreviation is shown before updating.
                Assert.Equal("GP" & S.T, Find(Of TextBox)(F, "txtNewItemInfo").Text)
                Find(Of Button)(F, "btnUpdate").PerformClick()
            End Using
        End Using
        Dim L As DataRow = Ledger(S).Rows(0)
        ' Version, product and item of the ledger row all change.
        Assert.Equal(PS2, CInt(L("PS_ID")))
        Assert.Equal(P2, CInt(L("Product_ID")))
        Assert.Equal(Item2, CInt(L("Item_ID")))
    End Sub

    ''' <summary>
    ''' The sheet refuses, with its message and nothing written: a sheet without a record no.; a
    ''' negative quantity on an in-title; an in-row of another status than 正常使用 without its
    ''' remark; an out-row above the stock. With all of it right, the sheet is written.
    ''' </summary>
    <Fact>
    Public Sub A_sheet_is_refused_until_its_number_signs_remarks_and_stock_are_right()
        Dim S As Site = NewSite()
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            ' Books one sheet and asserts that the sheet showed a message containing Msg and that
            ' the ledger is still empty. For the other-out it ticks 自动批次.
            Dim Refused = Sub(Button As String, Qty As Decimal, No As String, Status As Integer, Remark As String, Msg As String)
                              Dim Msgs As List(Of String) = Book(SO, S, Button, #3/2/2026#, No, Qty, Status, Remark, AutoLot:=Button = "rb_OtherOut_825")
                              Assert.Contains(Msgs, Function(x) x.Contains(Msg))
                              Assert.Empty(Ledger(S).Rows)
                          End Sub
            ' No record number.
            Refused("rb_OtherIn_809", 10D, "", 0, "", "尚未输入单据号")
            ' A negative quantity on an in-title.
            Refused("rb_OtherIn_809", -10D, "N1" & S.T, 0, "", "要求填写正数")
            ' A status other than 101 with no remark.
            Refused("rb_OtherIn_809", 10D, "N2" & S.T, 106, "", "请在备注中填写不合格说明")
            ' Nothing is in stock yet, because every sheet before was refused, so an out of 10 is
            ' above the stock.
            Refused("rb_OtherOut_825", 10D, "N3" & S.T, 0, "", "库存不够出库")
            ' With a number, a positive quantity and a remark for status 106, the sheet is
            ' written.
            Assert.Empty(Book(SO, S, "rb_OtherIn_809", #3/2/2026#, "N4" & S.T, 10D, 106, "来自客户"))
            Assert.Equal(1, Ledger(S).Rows.Count)
        End Using
    End Sub

    ''' <summary>
    ''' A shipment received in part offers only the rest: after 25 of 40 came in, the receipt sheet
    ''' for it holds 15; the shipment stays open until all of it is in.
    ''' </summary>
    <Fact>
    Public Sub A_partly_received_shipment_offers_only_what_is_still_on_the_way()
        Dim S As Site = NewSite()
        Dim D As Long = NewShipment(S, #3/2/2026#, 40D)
        Load(S)
        ' 25 of 40 booked directly, so 15 are still on the way.
        Entry(S, #3/5/2026#, 801, 1, 25D, 101, Delivery_ID:=D)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Dim Offered As Decimal = -1
            Using M As New Dialogs
                M.On(Of SaleOffice.frmSOSheet)(Sub(F)
                                                   PickShipment(F, D)
                                                   Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(F, "fg")
                                                   ' The line the sheet offers for the shipment.
                                                   Offered = CDec(fg(fg.Rows.Fixed, "数量"))
                                                   ' The sheet is cancelled so nothing more is booked.
                                                   F.DialogResult = DialogResult.Cancel
                                               End Sub)
                Press(SO, "rb_Arrive_801")
            End Using
            Assert.Equal(15D, Offered)
            ' Only the direct entry is in the ledger.
            Assert.Equal(1, Ledger(S).Rows.Count)
        End Using
    End Sub

    ''' <summary>
    ''' 接收工厂到货(手工填): only the unit that receives from 瑞安 may enter arrivals by hand; any
    ''' other unit's book gets the message and no sheet.
    ''' </summary>
    <Fact>
    Public Sub manual_arrival_is_refused_for_other_units()
        Dim S As Site = NewSite()
        ' A fresh database may number this unit as that one: then the next unit is another.
        If S.B.ID = CInt(en_Bu.Norbenix_Zenlevo) Then S = NewSite()
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Dim Opened As Boolean = False
            Dim Msgs As List(Of String)
            Using M As New Dialogs
                M.On(Of SaleOffice.frmSOSheet)(Sub(F)
                                                   Opened = True
                                                   ' Should a sheet open, it is cancelled; the flag
                                                   ' alone fails the test.
                                                   F.DialogResult = DialogResult.Cancel
                                               End Sub)
                Press(SO, "rb_Arrive_804")
                Msgs = M.Messages
            End Using
            Assert.False(Opened)
            ' Exactly one message, this text, and no sheet.
            Assert.Equal(New String() {"手工填写来料，仅限于瑞安来料。"}, Msgs.ToArray)
        End Using
    End Sub

    ''' <summary>Deleting a sheet answered No leaves its header and rows as they are.</summary>
    <Fact>
    Public Sub A_sheet_delete_answered_No_keeps_the_sheet()
        Dim S As Site = NewSite()
        Dim A1 As DataRow = Entry(S, Today, 809, 1, 50D, 101)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            ' Confirm answered No.
            DeleteSheet(SO, A1, DialogResult.No)
        End Using
        Assert.Equal(1, Ledger(S).Rows.Count)
        ' The header's Deleted is false or still null; Isnull turns null into False.
        Assert.False(CBool(DC.Isnull(DC.GetRow("Select Deleted From " & S.B.Account_Sheet_Table & " Where SID=" & CLng(A1("SID")))("Deleted"), False)))
    End Sub

    ''' <summary>
    ''' 批次溯源: a lot received from a shipment gets as its source the factory's lot of the
    ''' shipment's largest out entry of that version.
    ''' </summary>
    <Fact>
    Public Sub received_lots_are_traced_to_the_factory_lot_they_came_from()
        Dim S As Site = NewSite()
        Dim D As Long = NewShipment(S, #3/2/2026#, 40D)
        Load(S)
        ' The receipt of 40 names the shipment, whose out row carries the factory lot.
        Dim R As DataRow = Entry(S, #3/5/2026#, 801, 1, 40D, 101, Delivery_ID:=D)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            ' 批次溯源 fills Source_LotID of the receipt's lot.
            Press(SO, "rbUpdateLot_Source_LotID")
        End Using
        Dim Src As Object = DC.GetRow("Select Source_LotID From " & S.B.Lot_Table & " Where LotID=" & CLng(R("LotID")))("Source_LotID")
        ' The source is the factory lot NewShipment gave the shipment's out row.
        Assert.Equal(ShipLot(D), CLng(Src))
    End Sub

    ''' <summary>
    ''' 发货在途: per version, each shipment to the facility in the period with what was shipped,
    ''' received and is still on the way, and the totals.
    ''' </summary>
    <Fact>
    Public Sub the_in_transit_board_shows_shipped_received_and_on_the_way()
        Dim S As Site = NewSite()
        Dim D1 As Long = NewShipment(S, #3/2/2026#, 40D)
        ' A second shipment of 25 with no receipt.
        NewShipment(S, #3/4/2026#, 25D)
        Load(S)
        ' 30 of the first shipment's 40 received.
        Entry(S, #3/5/2026#, 801, 1, 30D, 101, Delivery_ID:=D1)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Dim T As DataTable = CType(OnWay(SO, S).DataSource, DataTable)
            Dim P As DataRow = T.Select("PS_ID=" & S.PS_ID)(0)
            ' First shipment: 40 shipped, 30 in, 10 on the way. Second: 25 shipped, none in
            ' (DBNull), 25 on the way. Totals: 40 + 25 = 65 shipped, 30 in, 10 + 25 = 35 on the
            ' way.
            Assert.Equal(New Object() {40, 30, 10, 25, DBNull.Value, 25, 65, 30, 35},
                         New String() {"发货0", "入库0", "在途0", "发货1", "入库1", "在途1", "发货", "入库", "在途"}.Select(Function(c) P(c)).ToArray)
        End Using
    End Sub

    ''' <summary>
    ''' 发货对比: the shipments of the period; entering one shows what it sent and what came in;
    ''' 检索不一致发货 paints the shipment received short red and leaves the one received in full.
    ''' </summary>
    <Fact>
    Public Sub shipments_received_short_are_painted_red()
        Dim S As Site = NewSite()
        Dim Full As Long = NewShipment(S, Today.AddDays(-9), 40D)
        Dim Part As Long = NewShipment(S, Today.AddDays(-8), 25D)
        Load(S)
        ' The shipment of 40 received in full.
        Entry(S, Today.AddDays(-5), 801, 1, 40D, 101, Delivery_ID:=Full)
        ' The shipment of 25 received short: 20.
        Entry(S, Today.AddDays(-5), 801, 1, 20D, 101, Delivery_ID:=Part)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            CheckPage(SO, "tpCheckByDelivery")
            ' 不限 lists the shipments whatever their date.
            Find(Of ComboBox)(SO, "cboCheckDeliveryDate").SelectedItem = "不限"
            Find(Of Button)(SO, "btnCheckDelivery").PerformClick()
            Dim G As DataGridView = CType(Member(SO, "dgvCheckDelivery"), DataGridView)
            Dim RowOf = Function(D As Long) G.Rows.Cast(Of DataGridViewRow).Single(Function(r) CLng(r.Cells("Delivery_ID").Value) = D)
            ' Entering the short shipment fills the out and in grids with what it sent and what
            ' came in.
            G.CurrentCell = RowOf(Part).Cells("发给客户")
            Application.DoEvents()
            Dim Out As DataTable = CType(CType(Member(SO, "dgvCD_Out"), DataGridView).DataSource, DataTable)
            Dim [In] As DataTable = CType(CType(Member(SO, "dgvCD_In"), DataGridView).DataSource, DataTable)
            Assert.Equal(25D, CDec(Out.Rows(0)("数量")))
            ' 25 sent, 20 received.
            Assert.Equal(20D, CDec([In].Rows(0)("数量")))
            ' The check paints rows whose in and out differ.
            Find(Of Button)(SO, "btnCheckOutDelivery").PerformClick()
            ' The short shipment is red and the full one is not.
            Assert.Equal(Drawing.Color.Red, RowOf(Part).DefaultCellStyle.BackColor)
            Assert.NotEqual(Drawing.Color.Red, RowOf(Full).DefaultCellStyle.BackColor)
        End Using
    End Sub

#End Region

    ''' <summary>
    ''' 新增多行's product picker (frmSelectProgram) shows as 不合格结存 the facility's stock the sale reports count as
    ''' 不合格 (statuses 102 and 107), beside 101 as 合格结存; 三包退货 (108) is in neither.
    ''' </summary>
    <Fact>
    Public Sub The_product_picker_shows_held_and_zero_km_returned_stock_as_not_good()
        Dim S As Site = NewSite()
        ' Status 101: 10, counted as 合格结存.
        Entry(S, Today, 809, 1, 10D, 101)
        ' Status 102: 3, counted as 不合格.
        Entry(S, Today, 809, 1, 3D, 102)
        ' Status 107: 4, counted as 不合格 too: 3 + 4 = 7.
        Entry(S, Today, 820, 1, 4D, 107)
        ' Status 108: 2, in neither column.
        Entry(S, Today, 817, 1, 2D, 108)
        Dim Good As Object = Nothing, NG As Object = Nothing
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Using M As New Dialogs
                M.On(Of SaleOffice.frmSOSheet)(Sub(F)
                                                   Using M2 As New Dialogs
                                                       ' The facility is chosen first, so the picker shows
                                                       ' its stock.
                                                       M2.On(Of ERP.frmSelectAnything)(Sub(P) PickRow(P, "CF_ID", S.CF_ID))
                                                       Find(Of Button)(F, "btnEntity").PerformClick()
                                                   End Using
                                                   Using M2 As New Dialogs
                                                       M2.On(Of SaleOffice.frmSelectProgram)(Sub(P)
                                                                                                 Dim Dt As DataTable = CType(CType(Member(P, "dgvProducts"), DataGridView).DataSource, DataTable)
                                                                                                 Dim R As DataRow = Dt.Select("PS_ID=" & S.PS_ID)(0)
                                                                                                 Good = R("合格结存")
                                                                                                 NG = R("不合格结存")
                                                                                                 ' The picker and then the sheet are cancelled, so
                                                                                                 ' nothing is booked.
                                                                                                 P.DialogResult = DialogResult.Cancel
                                                                                             End Sub)
                                                       Find(Of Button)(F, "btnAddRow_ByProgram").PerformClick()
                                                   End Using
                                                   F.DialogResult = DialogResult.Cancel
                                               End Sub)
                Press(SO, "rbTitle_Ini_800")
            End Using
        End Using
        ' 合格结存 10, 不合格结存 7.
        Assert.Equal(10D, CDec(Good))
        Assert.Equal(7D, CDec(NG))
    End Sub

    ''' <summary>
    ''' 对外出货's product picker offers the versions the book holds in stock, not the product's other versions.
    ''' </summary>
    <Fact>
    Public Sub The_picker_of_an_issue_to_others_offers_only_the_versions_in_stock()
        Dim S As Site = NewSite()
        ' Version B of the same product has no stock.
        DC.Insert("PS_Version", "Product_ID,PS_Version,PS_Table,PS_EffectiveDate,Active,IV_ID", New Object() {S.Product_ID, "B", "PS_" & S.Product_ID & "_B", Today, True, S.IV_ID}, "PS_ID")
        ' Stock of 10 only on version A.
        Entry(S, Today, 809, 1, 10D, 101)
        ' The picker gets the unit, the option for outside-warehouse stock without an entity, and
        ' the outside warehouse and book IDs.
        Dim f As New ERP.frmSelectProduct(S.B, ERP.en_Bu_Select_Product_Option.SOInvPSWithoutEntity, New Long() {S.AW.IDValue, S.Book_ID})
        ' ShowItemPic is turned off before Show.
        f.ShowItemPic = False
        f.Show()
        Try
            Assert.Equal(New Integer() {S.PS_ID}, f.dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("PS_ID").Value)).ToArray())
        Finally
            ' Close runs in Finally, so a failed assertion still closes the picker.
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' 修改单据 on an in-sheet: the 其它入库 of 20 raised to 25 in the sheet opened from the journal row is
    ''' saved on the row's own lot, which now holds 25; 25 are in stock.
    ''' </summary>
    <Fact>
    Public Sub an_other_receipt_raised_in_its_sheet_is_saved_on_its_lot()
        Dim S As Site = NewSite()
        ' An in of 20 on a lot made for it.
        Dim A1 As DataRow = Entry(S, Today, 809, 1, 20D, 101)
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Assert.Empty(Modify(SO, A1, Sub(F) SetQty(F, 25D)))
        End Using
        Dim L As DataRow = Ledger(S, "SID=" & CLng(A1("SID"))).Rows(0)
        Assert.Equal(25D, CDec(L("Ac_Quantity")))
        ' The row stays on its own lot, which takes the new quantity as LotQty.
        Assert.Equal(CLng(A1("LotID")), CLng(L("LotID")))
        Assert.Equal(25D, CDec(PRow("Select LotQty From " & S.B.Lot_Table & " Where LotID=@p0", CLng(A1("LotID")))("LotQty")))
        ' Stock follows: 25.
        Assert.Equal(25D, Stock(S))
    End Sub

    ''' <summary>
    ''' 凭空收货: a 其它入库 booked through its sheet names no shipment (Delivery_ID stays empty), so the list
    ''' of receipts without one leaves it out.
    ''' </summary>
    <Fact>
    Public Sub an_other_receipt_booked_through_its_sheet_names_no_shipment()
        Dim S As Site = NewSite()
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Assert.Empty(Book(SO, S, "rb_OtherIn_809", #3/2/2026#, "IN" & S.T, 40D))
        End Using
        ' A receipt booked through the 809 sheet stores no Delivery_ID.
        Assert.True(IsDBNull(Ledger(S).Rows(0)("Delivery_ID")))
    End Sub

    ''' <summary>
    ''' 接收工厂到货(按发货) of a shipment of two sheets (40 and 30 of one version), the first sheet received into
    ''' the warehouse's book 二号帐, the second into its other book: with the second the shipment is 完全交付, what
    ''' arrived in both books counted.
    ''' </summary>
    <Fact>
    Public Sub a_shipment_received_into_two_books_is_received_in_full()
        Dim S As Site = NewSite()
        Dim D As Long = NewShipment(S, #3/2/2026#, 40D)
        ' The SID of the first shipment's sheet of 40.
        Dim SID As Long = CLng(PRow("Select SID From Account_Delivery_Sheet Where Delivery_ID=@p0", D)("SID"))
        ' The second shipment's sheet of 30 is moved onto shipment D, so D carries two sheets of
        ' one version: 40 and 30.
        DC.Update("Account_Delivery_Sheet", "Delivery_ID", New Object() {D}, "Delivery_ID", NewShipment(S, #3/2/2026#, 30D))
        Dim Ac2 As String = "Ac_SO2_" & S.T
        DC.ExecuteNonQuery(Ac_Book.Ac_Pro_Create_Ac_Table().Replace("#TableName", Ac2))
        ' A second book of the same warehouse that shares the site's stock table.
        Dim Book2 As Long = DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,StartDate",
                                      New Object() {S.B.ID, S.C, "二号帐" & S.T, CInt(Ac_Book_Type.在外仓库帐), Ac2, S.Book.Inv_Table, True, #1/1/2026#}, "Ac_Book_ID")
        ' Linked to the warehouse; the main form opens on it.
        DC.Insert("Bu_W_Ac", "Ac_Book_ID,Warehouse_ID", New Object() {Book2, S.Wa.ID}, "")
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            ' The main window opens on the last book, 二号帐.
            Assert.Empty(Receive(SO, S, D, Sub(F) Return, SID))
            Assert.False(CBool(PRow("Select Done From Account_Delivery Where Delivery_ID=@p0", D)("Done")))
            ' The main form is switched to the site's first book through the ribbon's book menu.
            CType(Member(SO, "cboAcBook"), C1.Win.C1Ribbon.RibbonComboBox).MenuItems.OfType(Of C1.Win.C1Ribbon.RibbonButton).First(Function(x) x.Text = "外库帐" & S.T).PerformClick()
            ' The rest, the sheet of 30, is received into the first book.
            Assert.Empty(Receive(SO, S, D, Sub(F) Return))
        End Using
        ' Ledger reads the first book, so it holds only the 30.
        Assert.Equal(30D, CDec(Ledger(S).Rows(0)("Ac_Quantity")))
        ' What arrived in both books together covers the shipment, so it is 完全交付.
        Assert.True(CBool(PRow("Select Done From Account_Delivery Where Delivery_ID=@p0", D)("Done")))
    End Sub

    ''' <summary>
    ''' 接收工厂到货(按发货) of 25 of a shipment of 40: the shipment is marked received in part, not 完全交付;
    ''' 按发货 again on it lists its sheet with the 15 still on the way, and with these it is 完全交付.
    ''' </summary>
    <Fact>
    Public Sub a_shipment_received_in_part_lists_the_rest_and_is_then_received_in_full()
        Dim S As Site = NewSite()
        Dim D As Long = NewShipment(S, #3/2/2026#, 40D)
        Dim Rest As Decimal
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            ' 25 of the 40 are received.
            Assert.Empty(Receive(SO, S, D, Sub(F) SetQty(F, 25D)))
            Dim AD As DataRow = PRow("Select Done, Part_Done From Account_Delivery Where Delivery_ID=@p0", D)
            Assert.False(CBool(AD("Done")))
            ' Received in part: Part_Done is set and Done is not.
            Assert.True(CBool(AD("Part_Done")))
            ' The second receipt reads the quantity the sheet offers and books it unchanged.
            Assert.Empty(Receive(SO, S, D, Sub(F) Rest = CDec(Grid(F, "fg")(Grid(F, "fg").Rows.Fixed, "数量"))))
        End Using
        ' 40 - 25 = 15 still on the way.
        Assert.Equal(15D, Rest)
        ' Both receipts in order: 25, then 15.
        Assert.Equal(New Decimal() {25D, 15D}, Ledger(S).Rows.Cast(Of DataRow).Select(Function(r) CDec(r("Ac_Quantity"))).ToArray)
        Assert.True(CBool(PRow("Select Done From Account_Delivery Where Delivery_ID=@p0", D)("Done")))
    End Sub

    ''' <summary>
    ''' Deleting a 接收工厂到货(按发货) receipt gives its shipment back: it is no longer 完全交付, and 按发货 lists it
    ''' again with all it carries.
    ''' </summary>
    <Fact>
    Public Sub deleting_a_receipt_gives_its_shipment_back_to_be_received()
        Dim S As Site = NewSite()
        Dim D As Long = NewShipment(S, #3/2/2026#, 40D)
        Dim Again As Decimal
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            ' The whole 40 received as offered.
            Assert.Empty(Receive(SO, S, D, Sub(F) Return))
            ' Deleting the receipt, confirmed, leads to one message.
            Assert.Single(DeleteSheet(SO, Ledger(S).Rows(0), DialogResult.Yes))
            Dim AD As DataRow = PRow("Select Done, Part_Done From Account_Delivery Where Delivery_ID=@p0", D)
            Assert.False(CBool(AD("Done")))
            ' The shipment is neither done nor partly done again.
            Assert.False(CBool(AD("Part_Done")))
            Assert.Empty(Receive(SO, S, D, Sub(F) Again = CDec(Grid(F, "fg")(Grid(F, "fg").Rows.Fixed, "数量"))))
        End Using
        ' The full 40 is offered again.
        Assert.Equal(40D, Again)
    End Sub

    ''' <summary>
    ''' 接收工厂到货(按发货)'s shipment picker leaves out shipments of 发回工厂 (830) the way its first list does, also when
    ''' 含已完成 is ticked and the list is read again.
    ''' </summary>
    <Fact>
    Public Sub the_shipment_picker_leaves_out_returns_to_the_factory_when_read_again()
        Dim S As Site = NewSite()
        Dim D As Long = NewShipment(S, #3/2/2026#, 40D)
        Dim Ret As Long = NewShipment(S, #3/3/2026#, 10D)
        ' The second shipment is turned into a return by title 830 on its sheet and IsReturn with
        ' 830 on the shipment.
        DC.ExecuteNonQuery("Update Account_Delivery_Sheet Set Ac_Title_ID=830 Where Delivery_ID=" & Ret)
        DC.ExecuteNonQuery("Update Account_Delivery Set IsReturn=1, Ac_Title_ID=830 Where Delivery_ID=" & Ret)
        ' Load again after NewShipment added its books.
        Load(S)
        Dim Listed As Long() = Nothing
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Using M As New Dialogs
                M.On(Of SaleOffice.frmSOSheet)(Sub(F)
                                                   Using M2 As New Dialogs
                                                       M2.On(Of SaleOffice.frmSelectDelivery)(Sub(P)
                                                                                                  ' 含已完成 is ticked so the list is read again.
                                                                                                  Find(Of CheckBox)(P, "cbIncludeDone").Checked = True
                                                                                                  Dim G As DataGridView = CType(Member(P, "dgv"), DataGridView)
                                                                                                  Listed = G.Rows.Cast(Of DataGridViewRow).Select(Function(r) CLng(r.Cells("Delivery_ID").Value)).ToArray
                                                                                                  ' The picker and the sheet are cancelled once the
                                                                                                  ' listed IDs are read.
                                                                                                  P.DialogResult = DialogResult.Cancel
                                                                                              End Sub)
                                                       Find(Of Button)(F, "btnEntity").PerformClick()
                                                   End Using
                                                   F.DialogResult = DialogResult.Cancel
                                               End Sub)
                Press(SO, "rb_Arrive_801")
            End Using
        End Using
        Assert.Contains(D, Listed)
        ' The normal shipment is listed and the return is not.
        Assert.DoesNotContain(Ret, Listed)
    End Sub

    ''' <summary>
    ''' 入库产品错误 for several lots typed with a space after each comma: 更新出入库数据 moves every one of them to
    ''' the product picked.
    ''' </summary>
    <Fact>
    Public Sub lots_typed_with_spaces_after_the_commas_are_all_moved()
        Dim S As Site = NewSite()
        Dim A1 As DataRow = Entry(S, #3/2/2026#, 800, 1, 50D, 101)
        ' A second lot, so two lot numbers can be typed.
        Dim A2 As DataRow = Entry(S, #3/3/2026#, 809, 1, 20D, 101)
        Dim Item2 As Integer = CInt(DC.Insert("Item", "Item,Item_Name,Item_Spec2,Item_Type_ID,Item_Unit", New Object() {"IT2" & S.T, "刮片" & S.T, "规格", DBNull.Value, "个"}, "Item_ID"))
        Dim IV2 As Integer = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {Item2, "A"}, "IV_ID"))
        Dim Program_ID As Long = CLng(DC.GetRow("Select Program_ID From Product Where Product_ID=" & S.Product_ID)("Program_ID"))
        Dim P2 As Integer = CInt(DC.Insert("Product", "Program_ID,Bu_ID,Item_ID,Product_Chinese_Name,Product_PartNo,Product_Version,Abb",
                                           New Object() {Program_ID, S.B.ID, Item2, "刮片" & S.T, "PN2" & S.T, "A", "GP" & S.T}, "Product_ID"))
        Dim PS2 As Integer = CInt(DC.Insert("PS_Version", "Product_ID,PS_Version,PS_Table,PS_EffectiveDate,Active,IV_ID", New Object() {P2, "A", "PS_" & P2 & "_A", #1/1/2026#, True, IV2}, "PS_ID"))
        DC.Insert("PM_PD", "Program_ID,Product_ID,No,Plan_Include", New Object() {Program_ID, P2, 2, True}, "PM_PD_ID")
        Using SO As SaleOffice.frmSO = Open_Main(S.AW)
            Press(SO, "rbUpdate_AcSO_PS_Err")
            Using F As SaleOffice.frmSO_Product_Err = Opened(Of SaleOffice.frmSO_Product_Err)()
                Find(Of TextBox)(F, "txtPS_ID").Text = CStr(S.PS_ID)
                ' The two lot numbers with a space after the comma.
                Find(Of TextBox)(F, "txtLotNo").Text = CStr(A1("AcLotNo")) & ", " & CStr(A2("AcLotNo"))
                Using M As New Dialogs
                    M.On(Of ERP.frmSelectProduct)(Sub(P)
                                                      Dim G As DataGridView = P.dgv
                                                      G.CurrentCell = G.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("PS_ID").Value) = PS2).Cells("产品通称")
                                                      P.DialogResult = DialogResult.OK
                                                  End Sub)
                    Find(Of Button)(F, "btnSelectNew").PerformClick()
                End Using
                ' No query is run here; the update uses the typed lot numbers and the product
                ' picked.
                Find(Of Button)(F, "btnUpdate").PerformClick()
            End Using
        End Using
        ' Both lots' rows move to the second product's version.
        Assert.Equal(New Integer() {PS2, PS2}, Ledger(S).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("PS_ID"))).ToArray)
    End Sub
End Class
