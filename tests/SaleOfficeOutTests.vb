''' <summary>
''' SaleOffice: the customer take-out, return, template and assembly jobs as the user runs
''' them: frmSO opened as frmSOLogin.Start_Specific_Program opens it, its ribbon button pressed, the
''' dialog the button opens (frmSOSheet, frmSOSheet_ProductCombine ...) filled and confirmed by a
''' "user" that works the open windows from a timer while ShowDialog waits, then the sheet header in
''' Account_Sheet_&lt;Bu&gt;, the book's ledger rows and the lots read back. Each test makes its own
''' company, unit, outside warehouse, book, customer facility and products.
''' </summary>
Public Class SaleOfficeOutTests

#Region " Site "

    Friend Class Site
        Inherits SaleSite
        Public CF_Name As String
        Public Program_ID As Long
    End Class

    Friend Shared Function NewSite() As Site
        DC.Ini(True)
        Dim S As New Site With {.T = Tag()}
        Dim T As String = S.T
        S.C = AddCompany("外库出", T)
        Dim Bu_ID As Integer = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled,IO", New Object() {"外库" & T, S.C, True, -1}, "Bu_ID"))
        Dim W_ID As Integer
        Dim AW_ID As Integer = AddOutsideWarehouse(S.C, "仓库" & T, "外库" & T, W_ID)
        AddUnitTables(Bu_ID)
        Dim Book_ID As Long = AddOutsideBook(S.C, Bu_ID, W_ID, T)

        S.CF_Name = "工厂" & T
        S.CF_ID = AddFacility(S.C, Bu_ID, AW_ID, T, 30)

        S.Program_ID = DC.Insert("Program", "Program_Name,Start_Date,Company_ID,Bu_ID", New Object() {"项目" & T, Today, S.C, Bu_ID}, "Program_ID")
        S.Product_ID = NewProduct(S, "雨刮", S.PS_ID)
        DC.Insert("Cu_Pm", "CF_PM_NO,CF_ID,Program_ID", New Object() {1, S.CF_ID, S.Program_ID}, "Cu_PM_ID")

        LoadGroup(S.C)
        ERP_RALDATEC.theRole = New Role With {.HR_ID = 1, .HR_Name = "外库测试"}
        S.B = ERP_RALDATEC.RALDATECGroup.GetBu(CLng(Bu_ID))
        ERP_RALDATEC.theBu = S.B
        S.AW = New t_Awarehouse(AW_ID)
        S.Wa = ERP_RALDATEC.RALDATEC.GetWarehouse(S.AW.f_Warehouse_ID)
        S.Book = New Ac_Book(Book_ID)
        Return S
    End Function

    Private Shared Function NewProduct(ByVal S As Site, ByVal Name As String, ByRef PS_ID As Integer) As Integer
        Dim Unit As Integer = CInt(DC.Insert("Item", "Item,Item_Name,Item_Unit", New Object() {"I" & S.T & Name, Name & S.T, "PCS"}, "Item_ID"))
        Dim P As Integer = CInt(DC.Insert("Product", "Program_ID,Product_Chinese_Name,Product_PartNo,Product_Version,Abb,Item_ID",
                                          New Object() {S.Program_ID, Name & S.T, "PN" & Name & S.T, "A", Name & S.T, Unit}, "Product_ID"))
        Dim IV As Integer = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version,IV_EffectiveDate", New Object() {Unit, "A", #1/1/2026#}, "IV_ID"))
        PS_ID = CInt(DC.Insert("PS_Version", "Product_ID,PS_Version,PS_Table,PS_EffectiveDate,Active,IV_ID", New Object() {P, "A", "PS_" & P & "_A", #1/1/2026#, True, IV}, "PS_ID"))
        DC.Update("Product", "Current_PS", New Object() {PS_ID}, "Product_ID", P)
        DC.Insert("PM_PD", "Program_ID,Product_ID,No,Plan_Include", New Object() {S.Program_ID, P, 1, True}, "PM_PD_ID")
        Return P
    End Function

    Friend Shared Function NewLot(ByVal S As Site, ByVal PS_ID As Integer, ByVal No As String, ByVal D As Date, ByVal Status As Integer, ByVal Qty As Decimal) As Long
        Dim LotID As Long = DC.Insert(S.B.Lot_Table, "LotNo,LotDate,LotStatus_ID,LotQty,Des_ID", New Object() {No & S.T, D, Status, Qty, S.CF_ID}, "LotID")
        Dim Pr As DataRow = DC.GetRow("Select PS_Version.Product_ID, Product.Item_ID, PS_Version.IV_ID From PS_Version Inner Join Product On Product.Product_ID=PS_Version.Product_ID Where PS_ID=" & PS_ID, Nothing)
        DC.Insert(S.Book.Inv_Table, "LotID,Product_ID,PS_ID,Item_ID,IV_ID,Status_ID,Inv_Qty", New Object() {LotID, Pr("Product_ID"), PS_ID, Pr("Item_ID"), Pr("IV_ID"), Status, Qty}, "Inv_ID")
        Return LotID
    End Function

#End Region

#Region " The user "

    Private Shared Sub Pick(ByVal F As frmSelectAnything, ByVal Col As String, ByVal V As Object)
        For Each R As DataGridViewRow In F.Dgv.Rows
            If CStr(R.Cells(Col).Value) = CStr(V) Then
                F.Dgv.CurrentCell = R.Cells(Col)
                F.AcceptButton.PerformClick()
                Exit Sub
            End If
        Next
        Throw New Exception("No row with " & Col & "=" & CStr(V))
    End Sub

    Private Shared Sub Tick(ByVal F As SaleOffice.frmSelectProgram, ByVal PS_ID As Integer)
        Dim P As DataGridView = Find(Of DataGridView)(F, "dgvProducts")
        ' The user clicks the facility's program, which lists its products.
        Dim Pm As DataGridView = Find(Of DataGridView)(F, "dgv")
        If P.RowCount = 0 AndAlso Pm.RowCount > 0 Then
            Pm.CurrentCell = Nothing
            Pm.CurrentCell = Pm.Rows(0).Cells("项目名称")
        End If
        Dim Found As Boolean = False
        If P.DataSource IsNot Nothing Then
            For Each R As DataRow In CType(P.DataSource, DataTable).Rows
                If CInt(R("PS_ID")) = PS_ID Then R("选择") = True : Found = True
            Next
        End If
        If Not Found Then Throw New Exception("Version " & PS_ID & " not listed; programs " & Find(Of DataGridView)(F, "dgv").RowCount & ", products " & P.RowCount)
        Find(Of Button)(F, "btnOK").PerformClick()
    End Sub

    Private Shared Sub Choose(ByVal F As frmSelectProduct, ByVal PS_ID As Integer)
        For Each R As DataGridViewRow In F.dgv.Rows
            If CInt(R.Cells("PS_ID").Value) = PS_ID Then
                F.dgv.CurrentCell = R.Cells("PS_ID")
                Find(Of Button)(F, "btnOK").PerformClick()
                Exit Sub
            End If
        Next
        Throw New Exception("No product version " & PS_ID)
    End Sub

    Private Shared Sub Type_Row(ByVal F As Form, ByVal Qty As Decimal, Optional ByVal Remark As String = Nothing)
        Dim fg = Grid(F)
        If fg.Rows.Count <= fg.Rows.Fixed Then Throw New Exception("The sheet has no row.")
        fg(fg.Rows.Fixed, "数量") = Qty
        If Remark IsNot Nothing Then fg(fg.Rows.Fixed, "备注") = Remark
    End Sub

    Private Shared Function Grid(ByVal F As Form) As C1.Win.C1FlexGrid.C1FlexGrid
        Return Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(F, "fg")
    End Function

    Private Shared Function Sheets(ByVal S As Site, ByVal Title As Integer) As DataTable
        Return DC.GetTable("Select * From " & S.B.Account_Sheet_Table & " Where Title=" & Title & " Order By SID", True)
    End Function

    Private Shared Function Ledger(ByVal S As Site, ByVal Title As Integer) As DataTable
        Return DC.GetTable("Select * From " & S.Book.Ac_Table & " Where Ac_Title_ID=" & Title & " Order By Ac_ID", True)
    End Function

    Private Shared Function By_Program(ByVal S As Site, ByVal Button As String, ByVal Qty As Decimal, ByVal AutoLot As Boolean?, Optional ByVal Remark As String = Nothing) As List(Of String)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using U As New Dialogs
                U.On(Of SaleOffice.frmSOSheet)(
                    Sub(F)
                        Find(Of Button)(F, "btnEntity").PerformClick()
                        Find(Of Button)(F, "btnAddRow_ByProgram").PerformClick()
                        If AutoLot.HasValue Then Find(Of CheckBox)(F, "cbAutoLot").Checked = AutoLot.Value
                        Type_Row(F, Qty, Remark)
                        Find(Of TextBox)(F, "txtRecord").Text = "X" & S.T
                        Find(Of Button)(F, "btnOK").PerformClick()
                        If F.DialogResult = DialogResult.None Then Find(Of Button)(F, "btnCancel").PerformClick()
                    End Sub).On(Of frmSelectAnything)(Sub(F) Pick(F, "CF_ID", S.CF_ID)) _
                          .On(Of SaleOffice.frmSelectProgram)(Sub(F) Tick(F, S.PS_ID))
                Press(Main, Button)
                Assert.Empty(U.Errors)
                Main.Close()
                Return U.Messages
            End Using
        End Using
    End Function

    ''' <summary>
    ''' 简单组装 as the user runs it: the facility and the assembled product picked, the quantity typed,
    ''' 计算构成物料, the lot number filled in and the sheet confirmed. Returns that lot number.
    ''' </summary>
    Private Shared Function Assemble(ByVal Main As SaleOffice.frmSO, ByVal S As Site, ByVal Qty As String) As String
        Dim LotNo As String = Nothing
        Using U As New Dialogs
            U.On(Of SaleOffice.frmSOSheet_ProductCombine)(
                Sub(F)
                    Find(Of Button)(F, "btnEntity").PerformClick()
                    Find(Of Button)(F, "btnSelectCombined").PerformClick()
                    Find(Of TextBox)(F, "txtQty").Text = Qty
                    Find(Of Button)(F, "btnCalItems").PerformClick()
                    Find(Of Button)(F, "btnFillLotno").PerformClick()
                    LotNo = Find(Of TextBox)(F, "txtLotNo").Text
                    Find(Of TextBox)(F, "txtRecord").Text = "ZZ" & S.T
                    Find(Of Button)(F, "btnOK").PerformClick()
                End Sub).On(Of frmSelectAnything)(Sub(F) Pick(F, "CF_ID", S.CF_ID)) _
                      .On(Of frmSelectProduct)(Sub(F) Choose(F, S.PS_ID))
            Press(Main, "rb_Assemble")
            Assert.Empty(U.Errors)
            Assert.Empty(U.Messages)
        End Using
        Return LotNo
    End Function

#End Region

    ''' <summary>
    ''' 配套出库 (802): on the main window the user presses 配套出库, chooses the customer
    ''' facility, fills the rows from the facility's pick-up template, types 25 and confirms with
    ''' 自动批次: one sheet, and 25 taken from the two good lots oldest first (10 + 15).
    ''' </summary>
    <Fact>
    Public Sub customer_take_out_takes_the_oldest_lots_first()
        Dim S As Site = NewSite()
        Dim L1 As Long = NewLot(S, S.PS_ID, "L1", #3/1/2026#, 101, 10D)
        Dim L2 As Long = NewLot(S, S.PS_ID, "L2", #3/3/2026#, 101, 20D)
        Dim ST_ID As Long = DC.Insert("Sheet_Template", "CF_ID,Template_Name,Bu_ID,Company_ID,Deleted", New Object() {S.CF_ID, "模板" & S.T, S.B.ID, S.C, False}, "ST_ID")
        DC.Insert("Sheet_Template_Item", "ST_ID,No,PS_ID", New Object() {ST_ID, 1, S.PS_ID}, "STI_ID")

        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using U As New Dialogs
                U.On(Of SaleOffice.frmSOSheet)(
                    Sub(F)
                        Find(Of DateTimePicker)(F, "dtpDate").Value = #3/10/2026#
                        Find(Of Button)(F, "btnEntity").PerformClick()
                        Find(Of Button)(F, "btnSelectTemplate").PerformClick()
                        Dim fg = Grid(F)
                        fg(fg.Rows.Fixed, "数量") = 25D
                        Find(Of Button)(F, "btnFillNo").PerformClick()
                        Find(Of Button)(F, "btnOK").PerformClick()
                    End Sub).On(Of frmSelectAnything)(Sub(F) Pick(F, "CF_ID", S.CF_ID)) _
                          .On(Of frmSelectAnything)(Sub(F) Pick(F, "ST_ID", ST_ID))
                Press(Main, "rb_Customer_Take_802")
                Assert.Empty(U.Errors)
                Assert.Empty(U.Messages)
            End Using
            Main.Close()
        End Using

        Dim H As DataTable = Sheets(S, 802)
        Assert.Equal(1, H.Rows.Count)
        Assert.Equal(S.CF_ID, CInt(H.Rows(0)("Entity")))
        Assert.Equal("20260310", CStr(H.Rows(0)("RNo")))
        Dim R As DataTable = Ledger(S, 802)
        Assert.Equal(2, R.Rows.Count)
        Assert.Equal(New Long() {L1, L2}, R.Rows.Cast(Of DataRow).Select(Function(x) CLng(x("LotID"))).ToArray)
        Assert.Equal(New Decimal() {10D, 15D}, R.Rows.Cast(Of DataRow).Select(Function(x) CDec(x("Ac_Quantity"))).ToArray)
        Assert.All(R.Rows.Cast(Of DataRow), Sub(x) Assert.Equal(-1, CInt(x("Ac_IO"))))
        Assert.All(R.Rows.Cast(Of DataRow), Sub(x) Assert.Equal(CLng(H.Rows(0)("SID")), CLng(x("SID"))))
    End Sub
    ''' <summary>
    ''' 备品出库 (811): the user picks the facility, 新增行 lists the facility's stock to choose the
    ''' version from, and the row takes from the spare-part lots (成品备货) only, not from the good lot.
    ''' </summary>
    <Fact>
    Public Sub spare_part_issue_takes_from_the_spare_part_lots()
        Dim S As Site = NewSite()
        NewLot(S, S.PS_ID, "G", #3/1/2026#, 101, 50D)
        Dim Bak As Long = NewLot(S, S.PS_ID, "K", #3/2/2026#, 106, 8D)

        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using U As New Dialogs
                U.On(Of SaleOffice.frmSOSheet)(
                    Sub(F)
                        Find(Of Button)(F, "btnEntity").PerformClick()
                        Find(Of Button)(F, "btnAddRow").PerformClick()
                        Assert.Equal(8D, CDec(Grid(F)(Grid(F).Rows.Fixed, "库存")))
                        Type_Row(F, 5D)
                        Find(Of TextBox)(F, "txtRecord").Text = "BP" & S.T
                        Find(Of Button)(F, "btnOK").PerformClick()
                    End Sub).On(Of frmSelectAnything)(Sub(F) Pick(F, "CF_ID", S.CF_ID)) _
                          .On(Of frmSelectProduct)(Sub(F) Choose(F, S.PS_ID))
                Press(Main, "rb_Backup_811")
                Assert.Empty(U.Errors)
                Assert.Empty(U.Messages)
            End Using
            Main.Close()
        End Using

        Assert.Equal(1, Sheets(S, 811).Rows.Count)
        Dim R As DataTable = Ledger(S, 811)
        Assert.Equal(1, R.Rows.Count)
        Assert.Equal(Bak, CLng(R.Rows(0)("LotID")))
        Assert.Equal(5D, CDec(R.Rows(0)("Ac_Quantity")))
        Assert.Equal(106, CInt(R.Rows(0)("Status_ID")))
    End Sub

    ''' <summary>
    ''' 卖售后市场 (810) and 补货 (805): 新增多行 lists the facility's program, the version is
    ''' ticked, 自动批次 is checked and the quantity typed; the sheet takes it from the good lot.
    ''' </summary>
    <Theory>
    <InlineData(810, "rb_AfterMarket_810")>
    <InlineData(805, "rb_Replinish")>
    Public Sub aftermarket_sale_and_replenishment_take_from_the_good_lot(ByVal Title As Integer, ByVal Button As String)
        Dim S As Site = NewSite()
        Dim L As Long = NewLot(S, S.PS_ID, "G", #3/1/2026#, 101, 50D)
        Assert.Empty(By_Program(S, Button, 12D, True))

        Dim H As DataTable = Sheets(S, Title)
        Assert.Equal(1, H.Rows.Count)
        Assert.Equal(S.CF_ID, CInt(H.Rows(0)("Entity")))
        Dim R As DataTable = Ledger(S, Title)
        Assert.Equal(1, R.Rows.Count)
        Assert.Equal(L, CLng(R.Rows(0)("LotID")))
        Assert.Equal(12D, CDec(R.Rows(0)("Ac_Quantity")))
        Assert.Equal(-1, CInt(R.Rows(0)("Ac_IO")))
    End Sub

    ''' <summary>
    ''' 客户零公里退件 (820), 三包退货 (817), 客户退回(合格) (821): the returned goods come in
    ''' on a new lot of the facility under the title's status; a lot that is not good carries its
    ''' remark.
    ''' </summary>
    <Theory>
    <InlineData(820, "rb_ZeroIn_820", 107)>
    <InlineData(817, "rb_Warrant_817", 108)>
    <InlineData(821, "rbCustomerReturnGoodStatus", 101)>
    Public Sub customer_returns_come_in_on_a_new_lot_of_the_facility(ByVal Title As Integer, ByVal Button As String, ByVal Status As Integer)
        Dim S As Site = NewSite()
        Assert.Empty(By_Program(S, Button, 3D, Nothing, "外壳开裂"))

        Assert.Equal(1, Sheets(S, Title).Rows.Count)
        Dim R As DataTable = Ledger(S, Title)
        Assert.Equal(1, R.Rows.Count)
        Assert.Equal(1, CInt(R.Rows(0)("Ac_IO")))
        Assert.Equal(3D, CDec(R.Rows(0)("Ac_Quantity")))
        Assert.Equal(Status, CInt(R.Rows(0)("Status_ID")))
        Assert.Equal("外壳开裂", CStr(R.Rows(0)("Ac_Remark")))
        Dim Lot As DataRow = DC.GetRow("Select * From " & S.B.Lot_Table & " Where LotID=" & CLng(R.Rows(0)("LotID")), Nothing)
        Assert.Equal(Status, CInt(Lot("LotStatus_ID")))
        Assert.Equal(S.CF_ID, CInt(Lot("Des_ID")))
    End Sub

    ''' <summary>
    ''' An out sheet is refused, and nothing written, when a row asks for more than the facility's good
    ''' stock, when its quantity has the wrong sign, or (自动批次 unchecked) when the lots picked do not
    ''' add up to the quantity.
    ''' </summary>
    <Theory>
    <InlineData(40, True, "第1行库存不够出库。")>
    <InlineData(-5, True, "当前出入库科目要求填写正数。")>
    <InlineData(12, False, "的批次出库数与数量不符。")>
    Public Sub Take_out_refused_beyond_stock_with_a_negative_quantity_or_without_lots(ByVal Qty As Integer, ByVal AutoLot As Boolean, ByVal Message As String)
        Dim S As Site = NewSite()
        NewLot(S, S.PS_ID, "L1", #3/1/2026#, 101, 10D)
        NewLot(S, S.PS_ID, "L2", #3/3/2026#, 101, 20D)
        Assert.EndsWith(Message, Assert.Single(By_Program(S, "rb_Customer_Take_802", CDec(Qty), AutoLot)))

        Assert.Equal(0, Sheets(S, 802).Rows.Count)
        Assert.Equal(0, Ledger(S, 802).Rows.Count)
    End Sub

    ''' <summary>
    ''' 新建出库模板: the user names a pick-up template of the facility and adds the version; the
    ''' template and its line are stored for the unit, and the main window lists it.
    ''' </summary>
    <Fact>
    Public Sub a_new_pick_up_template_is_stored_with_its_products()
        Dim S As Site = NewSite()
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using U As New Dialogs
                U.On(Of SaleOffice.frmSheetTemplate)(
                    Sub(F)
                        Find(Of ComboBox)(F, "cboCF").SelectedValue = S.CF_ID
                        Find(Of TextBox)(F, "txtTemplateName").Text = "模板" & S.T
                        Find(Of Button)(F, "btnAddPS").PerformClick()
                        Find(Of Button)(F, "btnOk").PerformClick()
                    End Sub).On(Of frmSelectProduct)(Sub(F) Choose(F, S.PS_ID))
                Press(Main, "rbNewSheetTemplate")
                Assert.Empty(U.Errors)
                Assert.Empty(U.Messages)
            End Using
            Dim H As DataTable = DC.GetTable("Select * From Sheet_Template Where Template_Name=" & DC.Str_Y("模板" & S.T), True)
            Assert.Equal(1, H.Rows.Count)
            Assert.Equal(S.CF_ID, CInt(H.Rows(0)("CF_ID")))
            Assert.Equal(S.B.ID, CLng(H.Rows(0)("Bu_ID")))
            Dim I As DataTable = DC.GetTable("Select * From Sheet_Template_Item Where ST_ID=" & CLng(H.Rows(0)("ST_ID")), True)
            Assert.Equal(1, I.Rows.Count)
            Assert.Equal(S.PS_ID, CInt(I.Rows(0)("PS_ID")))
            Assert.Equal(1, CInt(I.Rows(0)("No")))
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 简单组装设置: in the BOM window the user adds a composite product and a component, 2 a set;
    ''' the warehouse's BOM row is stored.
    ''' </summary>
    <Fact>
    Public Sub a_simple_assembly_BOM_is_stored_for_the_warehouse()
        Dim S As Site = NewSite()
        Dim C_PS As Integer
        NewProduct(S, "电机", C_PS)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Press(Main, "rb_AssembleSetup")
            Application.DoEvents()
            Dim BOM As SaleOffice.frmProductBOM = Application.OpenForms.OfType(Of SaleOffice.frmProductBOM).Single
            Using U As New Dialogs
                U.On(Of SaleOffice.frmProductBomEdit)(
                    Sub(F)
                        Find(Of Button)(F, "btnSelectBigProduct").PerformClick()
                        Find(Of Button)(F, "btnAddBom").PerformClick()
                        Dim Tb As DataTable = Find(Of DataGridView)(F, "dgvBOM").DataSource
                        Tb.Rows(0)("每套个数") = 2D
                        Tb.Rows(0)("备注") = "一套两只"
                        Find(Of Button)(F, "btnOK").PerformClick()
                    End Sub).On(Of frmSelectProduct)(Sub(F) Choose(F, S.PS_ID)) _
                          .On(Of frmSelectProduct)(Sub(F) Choose(F, C_PS))
                Member(Of ToolStripButton)(BOM, "tsbNewBigProduct").PerformClick()
                Assert.Empty(U.Errors)
                Assert.Empty(U.Messages)
            End Using
            BOM.Close()
            Main.Close()
        End Using
        Dim R As DataTable = DC.GetTable("Select * From AW_Product_Bom Where AW_ID=" & S.AW.IDValue, True)
        Assert.Equal(1, R.Rows.Count)
        Assert.Equal(S.PS_ID, CInt(R.Rows(0)("P_PS_ID")))
        Assert.Equal(C_PS, CInt(R.Rows(0)("C_PS_ID")))
        Assert.Equal(2D, CDec(R.Rows(0)("C_Qty")))
        Assert.Equal("一套两只", CStr(R.Rows(0)("Remark")))
    End Sub

    ''' <summary>
    ''' 配套出库->备品出库 and back: the user selects a set-out entry (802) in the good-stock journal
    ''' and presses the button; the entry is booked as a spare-part issue (811). 备品出库->配套出库 on the
    ''' same entry books it as 802 again; an entry of another title is left alone.
    ''' </summary>
    <Fact>
    Public Sub a_selected_set_out_entry_becomes_a_spare_part_issue_and_back()
        Dim S As Site = NewSite()
        Dim L As Long = NewLot(S, S.PS_ID, "L", #3/1/2026#, 101, 10D)
        Dim PS As New t_Ps_Version(S.PS_ID)
        Dim SID As Long = DC.Insert(S.B.Account_Sheet_Table, "IO,Date,Entity,Title,RNo,Ac_Book_ID,Bu_ID,Doer", New Object() {-1, #3/5/2026#, S.CF_ID, 802, "PT" & S.T, S.Book.ID, S.B.ID, 1}, "SID")
        Dim Ac_ID As Long = DC.Insert(S.Book.Ac_Table, "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Entity,LotID,Ac_RecordNo,Ac_Quantity,Item_ID,IV_ID,Product_ID,PS_ID,SID,Status_ID",
                  New Object() {#3/5/2026#, -1, 802, S.CF_ID, L, "PT" & S.T, 4D, PS.Product.f_Item_ID, PS.f_IV_ID, S.Product_ID, S.PS_ID, SID, 101}, "Ac_ID")
        Dim Title As Func(Of Integer) = Function() CInt(DC.GetRow("Select Ac_Title_ID From " & S.Book.Ac_Table & " Where Ac_ID=" & Ac_ID, Nothing)(0))

        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Dim fgAc As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgAc")
            Assert.Equal(fgAc.Rows.Fixed + 1, fgAc.Rows.Count)
            fgAc.Select(fgAc.Rows.Fixed, fgAc.Cols("单据号").Index)
            Press(Main, "rbTitleChange_SetOut_2_BackOut")
            Assert.Equal(811, Title())
            ' Pressed again, the entry is no set-out entry any more and stays 811.
            Press(Main, "rbTitleChange_SetOut_2_BackOut")
            Assert.Equal(811, Title())
            Press(Main, "rbTitleChange_BackOut_2_SetOut")
            Assert.Equal(802, Title())
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 简单组装: the warehouse's BOM says a set takes 2 of a part; the user picks the facility and
    ''' the assembled product, types 3 and 计算构成物料, fills the lot number and confirms. The parts
    ''' sheet takes 6 from the part's lots oldest first (4 + 2), the product sheet brings 3 in on a new
    ''' lot of the facility under the number filled in.
    ''' </summary>
    <Fact>
    Public Sub simple_assembly_takes_the_parts_out_and_brings_the_set_in()
        Dim S As Site = NewSite()
        Dim T() As Integer = {807, 808}
        Dim C_PS As Integer
        NewProduct(S, "电机", C_PS)
        DC.Insert("AW_Product_Bom", "AW_ID,P_PS_ID,C_PS_ID,C_Qty,Remark", New Object() {S.AW.IDValue, S.PS_ID, C_PS, 2D, ""}, "WPS_ID")
        Dim L1 As Long = NewLot(S, C_PS, "C1", #3/1/2026#, 101, 4D)
        Dim L2 As Long = NewLot(S, C_PS, "C2", #3/2/2026#, 101, 10D)
        Dim LotNo As String

        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            LotNo = Assemble(Main, S, "3")
            Main.Close()
        End Using

        Assert.Equal("ZZ" & S.T, CStr(Sheets(S, T(0)).Rows.Cast(Of DataRow).Single()("RNo")))
        Assert.Equal("ZZ" & S.T, CStr(Sheets(S, T(1)).Rows.Cast(Of DataRow).Single()("RNo")))
        Dim Out As DataTable = Ledger(S, T(0))
        Assert.Equal(New Long() {L1, L2}, Out.Rows.Cast(Of DataRow).Select(Function(x) CLng(x("LotID"))).ToArray)
        Assert.Equal(New Decimal() {4D, 2D}, Out.Rows.Cast(Of DataRow).Select(Function(x) CDec(x("Ac_Quantity"))).ToArray)
        Assert.All(Out.Rows.Cast(Of DataRow), Sub(x) Assert.Equal(-1, CInt(x("Ac_IO"))))
        Dim [In] As DataTable = Ledger(S, T(1))
        Assert.Equal(1, [In].Rows.Count)
        Assert.Equal(S.PS_ID, CInt([In].Rows(0)("PS_ID")))
        Assert.Equal(3D, CDec([In].Rows(0)("Ac_Quantity")))
        Assert.Equal(1, CInt([In].Rows(0)("Ac_IO")))
        Dim Lot As DataRow = DC.GetRow("Select * From " & S.B.Lot_Table & " Where LotID=" & CLng([In].Rows(0)("LotID")), Nothing)
        Assert.False(String.IsNullOrEmpty(LotNo))
        Assert.Equal(LotNo, CStr(Lot("LotNo")))
        Assert.Equal(S.CF_ID, CInt(Lot("Des_ID")))
    End Sub

    ''' <summary>
    ''' 便捷出库: on the fast take-out tab the user picks the facility and 配套出库, queries, and types
    ''' 25 into a day's 出库 cell of the product. The day's 802 sheet takes 25 from the facility's good
    ''' lots oldest first (10 + 15); the spare-part lot is not touched.
    ''' </summary>
    <Fact>
    Public Sub fast_take_out_books_the_day_from_the_good_lots()
        Dim S As Site = NewSite()
        Dim L1 As Long = NewLot(S, S.PS_ID, "L1", #3/1/2026#, 101, 10D)
        Dim L2 As Long = NewLot(S, S.PS_ID, "L2", #3/3/2026#, 101, 20D)
        Dim K As Long = NewLot(S, S.PS_ID, "K", #2/1/2026#, 106, 50D)
        Dim D As Date = #3/10/2026#
        ' The lots came in as opening stock, which the tab's opening balance reads from the ledger.
        Dim PS As New t_Ps_Version(S.PS_ID)
        For Each Lot As Object() In New Object()() {New Object() {L1, 10D, 101}, New Object() {L2, 20D, 101}, New Object() {K, 50D, 106}}
            DC.Insert(S.Book.Ac_Table, "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Entity,LotID,Ac_RecordNo,Ac_Quantity,Item_ID,IV_ID,Product_ID,PS_ID,Status_ID,Ac_Left",
                      New Object() {#3/3/2026#, 1, 800, S.CF_ID, Lot(0), "INI" & S.T, Lot(1), PS.Product.f_Item_ID, PS.f_IV_ID, S.Product_ID, S.PS_ID, Lot(2), Lot(1)}, "Ac_ID")
        Next

        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using U As New Dialogs
                Member(Of TabControl)(Main, "cdtSO").SelectedTab = Member(Of TabPage)(Main, "tpFastOut")
                Application.DoEvents()
                Find(Of ComboBox)(Main, "cboOutCF").SelectedValue = S.CF_ID
                Find(Of ComboBox)(Main, "cboOutTitle").SelectedValue = 802
                Find(Of DateTimePicker)(Main, "dtpOutSD").Value = D
                Find(Of DateTimePicker)(Main, "dtpOutED").Value = D.AddDays(1)
                Find(Of Button)(Main, "btnQueryOut").PerformClick()
                Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgFastOut")
                Dim R As Integer = Enumerable.Range(fg.Rows.Fixed, fg.Rows.Count - fg.Rows.Fixed).Single(Function(x) CInt(fg(x, "Product_ID")) = S.Product_ID)
                Assert.Equal(30, CInt(fg(R, "结存" & D.AddDays(-1).ToShortDateString)))
                Dim C As Integer = fg.Cols("出库" & D.ToShortDateString).Index
                Run(Main, "fgFastOut_StartEdit", fg, New C1.Win.C1FlexGrid.RowColEventArgs(R, C))
                fg(R, C) = 25
                Run(Main, "fgFastOut_AfterEdit", fg, New C1.Win.C1FlexGrid.RowColEventArgs(R, C))
                Assert.Empty(U.Errors)
                Assert.Empty(U.Messages)
                Assert.Equal(25, CInt(fg(R, "出库合计")))
            End Using
            Main.Close()
        End Using

        Dim H As DataTable = Sheets(S, 802)
        Assert.Equal(1, H.Rows.Count)
        Assert.Equal(D, CDate(H.Rows(0)("Date")))
        Assert.Equal(S.CF_ID, CInt(H.Rows(0)("Entity")))
        Dim Rows As DataTable = Ledger(S, 802)
        Assert.Equal(New Long() {L1, L2}, Rows.Rows.Cast(Of DataRow).Select(Function(x) CLng(x("LotID"))).ToArray)
        Assert.Equal(New Decimal() {10D, 15D}, Rows.Rows.Cast(Of DataRow).Select(Function(x) CDec(x("Ac_Quantity"))).ToArray)
        Assert.All(Rows.Rows.Cast(Of DataRow), Sub(x) Assert.Equal(101, CInt(x("Status_ID"))))
        Assert.All(Rows.Rows.Cast(Of DataRow), Sub(x) Assert.Equal(CLng(H.Rows(0)("SID")), CLng(x("SID"))))
    End Sub

    ''' <summary>
    ''' 帐本: the warehouse keeps two books; the main window opens on the last one, and choosing the
    ''' other in the 帐本 menu shows that book's name and its own entries in the good-stock journal.
    ''' </summary>
    <Fact>
    Public Sub choosing_another_book_shows_its_entries()
        Dim S As Site = NewSite()
        Dim Ac2 As String = "Ac_SO2_" & S.T
        DC.ExecuteNonQuery(Ac_Book.Ac_Pro_Create_Ac_Table().Replace("#TableName", Ac2))
        Dim Book2 As Long = DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,StartDate",
                                      New Object() {S.B.ID, S.C, "二号帐" & S.T, CInt(Ac_Book_Type.在外仓库帐), Ac2, S.Book.Inv_Table, True, #1/1/2026#}, "Ac_Book_ID")
        DC.Insert("Bu_W_Ac", "Ac_Book_ID,Warehouse_ID", New Object() {Book2, S.Wa.ID}, "")
        Dim L As Long = NewLot(S, S.PS_ID, "L", #3/1/2026#, 101, 10D)
        Dim PS As New t_Ps_Version(S.PS_ID)
        Dim SID As Long = DC.Insert(S.B.Account_Sheet_Table, "IO,Date,Entity,Title,RNo,Ac_Book_ID,Bu_ID,Doer", New Object() {1, #3/1/2026#, S.CF_ID, 800, "INI" & S.T, S.Book.ID, S.B.ID, 1}, "SID")
        DC.Insert(S.Book.Ac_Table, "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Entity,LotID,Ac_RecordNo,Ac_Quantity,Item_ID,IV_ID,Product_ID,PS_ID,SID,Status_ID",
                  New Object() {#3/1/2026#, 1, 800, S.CF_ID, L, "INI" & S.T, 10D, PS.Product.f_Item_ID, PS.f_IV_ID, S.Product_ID, S.PS_ID, SID, 101}, "Ac_ID")

        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Dim fgAc As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgAc")
            Assert.EndsWith("帐本 [二号帐" & S.T & "]", Main.Text)
            Assert.Equal(fgAc.Rows.Fixed, fgAc.Rows.Count)
            Dim Menu As C1.Win.C1Ribbon.RibbonComboBox = Member(Of C1.Win.C1Ribbon.RibbonComboBox)(Main, "cboAcBook")
            Dim First As C1.Win.C1Ribbon.RibbonButton = Menu.MenuItems.OfType(Of C1.Win.C1Ribbon.RibbonButton).First(Function(x) x.Text = "外库帐" & S.T)
            First.PerformClick()
            Assert.EndsWith("帐本 [外库帐" & S.T & "]", Main.Text)
            Assert.Equal(fgAc.Rows.Fixed + 1, fgAc.Rows.Count)
            Assert.Equal("INI" & S.T, CStr(fgAc(fgAc.Rows.Fixed, "单据号")))
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 分拆: the warehouse's BOM says a set takes 2 of a part; the user picks the facility, the set and
    ''' its lot, types 2, 计算分解物料 and confirms. The set sheet (840) takes 2 out of the set's lot,
    ''' the parts sheet (841) brings 4 in on a new lot of the facility.
    ''' </summary>
    <Fact>
    Public Sub Disassembly_takes_the_set_out_and_brings_its_parts_in()
        Dim S As Site = NewSite()
        Dim C_PS As Integer
        NewProduct(S, "电机", C_PS)
        DC.Insert("AW_Product_Bom", "AW_ID,P_PS_ID,C_PS_ID,C_Qty,Remark", New Object() {S.AW.IDValue, S.PS_ID, C_PS, 2D, ""}, "WPS_ID")
        Dim K As Long = NewLot(S, S.PS_ID, "Z", #3/1/2026#, 101, 3D)

        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using U As New Dialogs
                U.On(Of SaleOffice.frmSOSheet_ProductDesembly)(
                    Sub(F)
                        Find(Of Button)(F, "btnEntity").PerformClick()
                        Find(Of Button)(F, "btnSelectCombined").PerformClick()
                        Find(Of ComboBox)(F, "cboLot").SelectedValue = K
                        Find(Of TextBox)(F, "txtQty").Text = "2"
                        Find(Of Button)(F, "btnCalItems").PerformClick()
                        Find(Of TextBox)(F, "txtRecord").Text = "FC" & S.T
                        Find(Of Button)(F, "btnOK").PerformClick()
                    End Sub).On(Of frmSelectAnything)(Sub(F) Pick(F, "CF_ID", S.CF_ID)) _
                          .On(Of frmSelectProduct)(Sub(F) Choose(F, S.PS_ID))
                Press(Main, "rb_Deassemble")
                Assert.Empty(U.Errors)
                Assert.Empty(U.Messages)
            End Using
            Main.Close()
        End Using

        Dim Out As DataRow = Ledger(S, 840).Rows.Cast(Of DataRow).Single()
        Assert.Equal(K, CLng(Out("LotID")))
        Assert.Equal(2D, CDec(Out("Ac_Quantity")))
        Assert.Equal(-1, CInt(Out("Ac_IO")))
        Dim [In] As DataRow = Ledger(S, 841).Rows.Cast(Of DataRow).Single()
        Assert.Equal(C_PS, CInt([In]("PS_ID")))
        Assert.Equal(4D, CDec([In]("Ac_Quantity")))
        Assert.Equal(1, CInt([In]("Ac_IO")))
        Assert.Equal(S.CF_ID, CInt(DC.GetRow("Select Des_ID From " & S.B.Lot_Table & " Where LotID=" & CLng([In]("LotID")), Nothing)(0)))
    End Sub

    ''' <summary>
    ''' 修改单据 on an assembly: the journal's row of 3 sets made of 6 parts opens the assembly form with
    ''' the set and its quantity; 2 sets of 4 parts typed in are saved on both sheets.
    ''' </summary>
    <Fact>
    Public Sub Modifying_an_assembly_shows_its_set_and_saves_a_new_quantity()
        Dim S As Site = NewSite()
        Dim C_PS As Integer
        NewProduct(S, "电机", C_PS)
        DC.Insert("AW_Product_Bom", "AW_ID,P_PS_ID,C_PS_ID,C_Qty,Remark", New Object() {S.AW.IDValue, S.PS_ID, C_PS, 2D, ""}, "WPS_ID")
        Dim L As Long = NewLot(S, C_PS, "C", #3/1/2026#, 101, 10D)
        Dim Shown As String = Nothing, Qty As String = Nothing

        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Assemble(Main, S, "3")
            Dim fgAc As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgAc")
            fgAc.Select(fgAc.Rows.Fixed, fgAc.Cols("单据号").Index)
            Using U As New Dialogs
                U.On(Of SaleOffice.frmSOSheet_ProductCombine)(
                    Sub(F)
                        Shown = Find(Of TextBox)(F, "txtNewProduct").Text
                        Qty = Find(Of TextBox)(F, "txtQty").Text
                        Dim fg = Grid(F)
                        fg(fg.Rows.Fixed, "数量") = 4D
                        Run(F, "fg_AfterEdit", fg, New C1.Win.C1FlexGrid.RowColEventArgs(fg.Rows.Fixed, fg.Cols("数量").Index))
                        Find(Of TextBox)(F, "txtQty").Text = "2"
                        Find(Of Button)(F, "btnOK").PerformClick()
                    End Sub)
                Press(Main, "rb_Modify_Sheet")
                Assert.Empty(U.Errors)
                Assert.Empty(U.Messages)
            End Using
            Main.Close()
        End Using

        Assert.Equal(New t_Ps_Version(S.PS_ID).Show_Name, Shown)
        Assert.Equal(3D, CDec(Qty))
        Dim Out As DataRow = Ledger(S, 807).Rows.Cast(Of DataRow).Single()
        Assert.Equal(L, CLng(Out("LotID")))
        Assert.Equal(4D, CDec(Out("Ac_Quantity")))
        Assert.Equal(2D, CDec(Ledger(S, 808).Rows.Cast(Of DataRow).Single()("Ac_Quantity")))
    End Sub

    ''' <summary>
    ''' Spare stock (成品备货): 11 received as spare stock are listed under 备品库存 on the 库存 tab, and on
    ''' the fast take-out tab 3 typed into a day's 备品出库 (811) are taken from that lot.
    ''' </summary>
    <Fact>
    Public Sub Spare_stock_is_listed_as_such_and_the_fast_take_out_of_811_takes_it()
        Dim S As Site = NewSite()
        Dim K As Long = NewLot(S, S.PS_ID, "K", #3/3/2026#, LotStatus.成品备货, 11D)
        Dim PS As New t_Ps_Version(S.PS_ID)
        DC.Insert(S.Book.Ac_Table, "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Entity,LotID,Ac_RecordNo,Ac_Quantity,Item_ID,IV_ID,Product_ID,PS_ID,Status_ID,Ac_Left",
                  New Object() {#3/3/2026#, 1, 809, S.CF_ID, K, "IN" & S.T, 11D, PS.Product.f_Item_ID, PS.f_IV_ID, S.Product_ID, S.PS_ID, CInt(LotStatus.成品备货), 11D}, "Ac_ID")
        Dim D As Date = #3/10/2026#

        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using U As New Dialogs
                Dim Tabs As TabControl = Member(Of TabControl)(Main, "cdtSO")
                Tabs.SelectedTab = Member(Of TabPage)(Main, "tpInv")
                Application.DoEvents()
                Find(Of Button)(Main, "btnInv_Filter").PerformClick()
                Dim fgInv As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgInv")
                Assert.Equal(11D, CDec(fgInv(fgInv.Rows.Fixed, "备品库存")))

                Tabs.SelectedTab = Member(Of TabPage)(Main, "tpFastOut")
                Application.DoEvents()
                Find(Of ComboBox)(Main, "cboOutCF").SelectedValue = S.CF_ID
                Find(Of ComboBox)(Main, "cboOutTitle").SelectedValue = 811
                Find(Of DateTimePicker)(Main, "dtpOutSD").Value = D
                Find(Of DateTimePicker)(Main, "dtpOutED").Value = D.AddDays(1)
                Find(Of Button)(Main, "btnQueryOut").PerformClick()
                Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgFastOut")
                Dim R As Integer = Enumerable.Range(fg.Rows.Fixed, fg.Rows.Count - fg.Rows.Fixed).Single(Function(x) CInt(fg(x, "Product_ID")) = S.Product_ID)
                Dim C As Integer = fg.Cols("出库" & D.ToShortDateString).Index
                Run(Main, "fgFastOut_StartEdit", fg, New C1.Win.C1FlexGrid.RowColEventArgs(R, C))
                fg(R, C) = 3
                Run(Main, "fgFastOut_AfterEdit", fg, New C1.Win.C1FlexGrid.RowColEventArgs(R, C))
                Assert.Empty(U.Errors)
                Assert.Empty(U.Messages)
            End Using
            Main.Close()
        End Using

        Dim Out As DataRow = Ledger(S, 811).Rows.Cast(Of DataRow).Single()
        Assert.Equal(K, CLng(Out("LotID")))
        Assert.Equal(3D, CDec(Out("Ac_Quantity")))
        Assert.Equal(106, CInt(Out("Status_ID")))
    End Sub

    ''' <summary>
    ''' 简单组装设置, 修改 of a stored composite: the user removes its only part and confirms; the
    ''' dialog closes and the composite's BOM row is deleted.
    ''' </summary>
    <Fact>
    Public Sub the_last_part_removed_in_edit_is_deleted()
        Dim S As Site = NewSite()
        Dim C_PS As Integer
        NewProduct(S, "电机", C_PS)
        DC.Insert("AW_Product_Bom", "AW_ID,P_PS_ID,C_PS_ID,C_Qty,Remark", New Object() {S.AW.IDValue, S.PS_ID, C_PS, 2D, ""}, "WPS_ID")
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Press(Main, "rb_AssembleSetup")
            Application.DoEvents()
            Dim BOM As SaleOffice.frmProductBOM = Application.OpenForms.OfType(Of SaleOffice.frmProductBOM).Single
            Using U As New Dialogs
                U.On(Of SaleOffice.frmProductBomEdit)(
                    Sub(F)
                        Find(Of Button)(F, "btnDeleteBom").PerformClick()
                        Find(Of Button)(F, "btnOK").PerformClick()
                    End Sub)
                Member(Of ToolStripButton)(BOM, "tsbUpdateBigProduct").PerformClick()
                Assert.Empty(U.Errors)
                Assert.Empty(U.Messages)
            End Using
            BOM.Close()
            Main.Close()
        End Using
        Assert.Equal(0, DC.GetTable("Select * From AW_Product_Bom Where AW_ID=" & S.AW.IDValue, True).Rows.Count)
    End Sub

    ''' <summary>
    ''' 简单组装 and 分拆: 计算 pressed with a quantity before the product is chosen lists nothing and
    ''' leaves the sheet open to choose it.
    ''' </summary>
    <Theory>
    <InlineData("rb_Assemble")>
    <InlineData("rb_Deassemble")>
    Public Sub Calculating_the_parts_before_the_product_is_chosen_is_no_error(ByVal Button As String)
        Dim S As Site = NewSite()
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using U As New Dialogs
                U.On(Of Form)(
                    Sub(F)
                        Find(Of TextBox)(F, "txtQty").Text = "2"
                        Find(Of Button)(F, "btnCalItems").PerformClick()
                        Find(Of Button)(F, "btnCancel").PerformClick()
                    End Sub)
                Press(Main, Button)
                Assert.Empty(U.Errors)
                Assert.Empty(U.Messages)
            End Using
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 分拆 of a set whose only lot at the facility is a 三包 lot, which the lot list leaves out: the sheet
    ''' is refused for want of a lot, and nothing is written.
    ''' </summary>
    <Fact>
    Public Sub Disassembly_with_no_lot_to_take_the_set_from_is_refused()
        Dim S As Site = NewSite()
        Dim C_PS As Integer
        NewProduct(S, "电机", C_PS)
        DC.Insert("AW_Product_Bom", "AW_ID,P_PS_ID,C_PS_ID,C_Qty,Remark", New Object() {S.AW.IDValue, S.PS_ID, C_PS, 2D, ""}, "WPS_ID")
        NewLot(S, S.PS_ID, "Z", #3/1/2026#, 108, 3D)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using U As New Dialogs
                U.On(Of SaleOffice.frmSOSheet_ProductDesembly)(
                    Sub(F)
                        Find(Of Button)(F, "btnEntity").PerformClick()
                        Find(Of Button)(F, "btnSelectCombined").PerformClick()
                        Find(Of TextBox)(F, "txtQty").Text = "2"
                        Find(Of Button)(F, "btnCalItems").PerformClick()
                        Find(Of TextBox)(F, "txtRecord").Text = "FC" & S.T
                        Find(Of Button)(F, "btnOK").PerformClick()
                        If F.DialogResult = DialogResult.None Then Find(Of Button)(F, "btnCancel").PerformClick()
                    End Sub).On(Of frmSelectAnything)(Sub(F) Pick(F, "CF_ID", S.CF_ID)) _
                          .On(Of frmSelectProduct)(Sub(F) Choose(F, S.PS_ID))
                Press(Main, "rb_Deassemble")
                Assert.Empty(U.Errors)
                Assert.Equal("尚未选择出库的分解产品的批次。", Assert.Single(U.Messages))
            End Using
            Main.Close()
        End Using
        Assert.Equal(0, Ledger(S, 840).Rows.Count)
        Assert.Equal(0, Ledger(S, 841).Rows.Count)
    End Sub

End Class
