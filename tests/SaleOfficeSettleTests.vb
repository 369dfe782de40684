Imports C1.Win.C1FlexGrid

''' <summary>
''' SaleOffice customer settlement, invoices and payments through frmSO as the user runs
''' them: the 客户结算 tab's buttons and ribbon buttons on the facility current in the factory list, on
''' an outside warehouse each test makes in the stand-in database (a company with one unit and an SO
''' book kept in the warehouse, a customer facility served from it, one product version, and a person
''' allowed the settlement functions). A dialog the button opens is answered the way a user answers it,
''' by a timer that runs inside the dialog's own message loop.
''' </summary>
Public Class SaleOfficeSettleTests

    Private Class Site
        Inherits SaleSite
        Public Cu As Integer
        Public HR_ID As Integer
        Public CC_ID As Integer
    End Class

    Private Shared Function NewSite() As Site
        DC.Ini(True)
        Dim S As New Site
        S.T = Tag()
        Dim T As String = S.T
        Dim C As Integer = AddCompany("结算", T)
        Dim Bu_ID As Integer = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled,IO", New Object() {"外库" & T, C, True, -1}, "Bu_ID"))
        ' The group as Load_V2 loads it, of this company alone (the shared database holds every test's companies).
        Dim G As New Group
        Dim Co As New Company(DC.GetRow("Select * From Company Where Company_ID=" & C))
        Co.Group = G
        G.Companys.Add(Co)
        ERP_RALDATEC.RALDATECGroup = G
        ERP_RALDATEC.RALDATEC = Co
        S.B = ERP_RALDATEC.RALDATECGroup.GetBu(CLng(Bu_ID))
        ERP_RALDATEC.theBu = S.B

        S.CC_ID = CInt(DC.Insert("CC", "CC_Name,Company_ID,CC_Enabled", New Object() {"事业部" & T, C, 1}, "CC_ID"))
        S.HR_ID = CInt(DC.Insert("HR", "HR_Name", New Object() {"结算员" & T}, "HR_ID"))
        ERP_RALDATEC.theRole = New Role With {.HR_ID = S.HR_ID, .HR_Name = "结算员" & T}
        For Each F As t_FM_Fun.en_Fun In New t_FM_Fun.en_Fun() {t_FM_Fun.en_Fun.查看销售价格, t_FM_Fun.en_Fun.FUN_Prod_Check, t_FM_Fun.en_Fun.SO_Invoice_View, t_FM_Fun.en_Fun.SO_Invoice_Query_Auto}
            DC.Insert("FM_Permit", "HR_ID,Fun_ID,FA_Scope_ID,Enabled,Permit", New Object() {S.HR_ID, CInt(F), 1, True, True}, "FP_ID")
        Next

        Dim W As Integer
        Dim AW_ID As Integer = AddOutsideWarehouse(C, "外库" & T, "外库" & T, W)
        AddUnitTables(Bu_ID)
        Dim Book_ID As Long = AddOutsideBook(C, Bu_ID, W, T)
        S.Book = New Ac_Book(Book_ID)
        S.Wa = ERP_RALDATEC.RALDATEC.GetWarehouse(W)
        S.AW = New t_Awarehouse(AW_ID)

        S.CF_ID = AddFacility(C, Bu_ID, AW_ID, T, 10, S.Cu)

        Dim Program_ID As Long = DC.Insert("Program", "Program_Name,Start_Date,Company_ID,Bu_ID", New Object() {"项目" & T, Today, C, Bu_ID}, "Program_ID")
        S.Product_ID = CInt(DC.Insert("Product", "Program_ID,Product_Chinese_Name,Product_PartNo,Product_Version,Abb",
                                      New Object() {Program_ID, "雨刮" & T, "PN" & T, "A", "YG" & T}, "Product_ID"))
        S.PS_ID = CInt(DC.Insert("PS_Version", "Product_ID,PS_Version,PS_Table,PS_EffectiveDate,Active", New Object() {S.Product_ID, "A", "PS_" & S.Product_ID & "_A", #1/1/2025#, True}, "PS_ID"))
        Return S
    End Function

    Private Shared Function Open(ByVal S As Site) As SaleOffice.frmSO
        Dim F As SaleOffice.frmSO = Nothing
        Assert.Empty(Answering(DialogResult.Yes, Sub() F = Open_Main(S.AW)))
        Return F
    End Function

    Private Shared Sub Page(ByVal F As Form, ByVal Name As String)
        Member(Of TabControl)(F, "cdtSO").SelectedTab = Member(Of TabPage)(F, "tpCheckCustomer")
        Member(Of TabControl)(F, "tcCustomer").SelectedTab = Member(Of TabPage)(F, Name)
        Application.DoEvents()
    End Sub

    Private Shared Function Click(ByVal F As Object, ByVal Name As String, Optional ByVal Fill As Action(Of Form) = Nothing,
                                  Optional ByVal Answer As DialogResult = DialogResult.Yes) As List(Of String)
        Return Answering(Answer, Sub() Press(F, Name), Fill)
    End Function

    Private Shared Sub Type_In(ByVal fg As C1FlexGrid, ByVal Row As Integer, ByVal Col As String, ByVal Text As String)
        Dim Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        fg.Select(Row, fg.Cols(Col).Index)
        Dim Opened As Boolean = CBool(GetType(C1FlexGrid).GetMethod("BeginEdit", Flags).Invoke(fg, New Object() {Row, fg.Cols(Col).Index, Nothing}))
        If Not Opened Then Return
        CType(GetType(C1FlexGrid).GetField("_textEditor", Flags).GetValue(fg), TextBox).Text = Text
        GetType(C1FlexGrid).GetMethod("EndEditing", Flags).Invoke(fg, New Object() {True})
        Application.DoEvents()
    End Sub

    Private Shared Function Row_Of(ByVal fg As C1FlexGrid, ByVal Col As String, ByVal ID As Long) As Integer
        For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            If Not IsDBNull(fg(r, Col)) AndAlso fg(r, Col) IsNot Nothing AndAlso CLng(fg(r, Col)) = ID Then Return r
        Next
        Return -1
    End Function

    Private Shared Sub Pick(ByVal fg As C1FlexGrid, ByVal r As Integer)
        fg.Select(r, fg.Cols.Fixed)
        Application.DoEvents()
    End Sub

    Private Shared Function Query_Sales(ByVal F As Form) As C1FlexGrid
        Page(F, "tpSale")
        Member(Of ComboBox)(F, "cboQuery_Sale_Date").SelectedItem = "不限"
        Assert.Empty(Click(F, "btnQuery_Sale"))
        Return Member(Of C1FlexGrid)(F, "cfgSale")
    End Function

    Private Shared Function Query_Invoices(ByVal F As Form) As C1FlexGrid
        Page(F, "tpInvoice")
        Member(Of ComboBox)(F, "cboInvoiceDate").SelectedItem = "不限"
        Assert.Empty(Click(F, "btnInvoice_Customer"))
        Return Member(Of C1FlexGrid)(F, "cfgInvoice")
    End Function

    Private Shared Function NewSale(ByVal S As Site, ByVal Qty As Integer, ByVal Price As Decimal, ByVal D As Date, Optional ByVal Title As Integer = Ac_Title_SV.主营业务收入) As t_sale_value
        Dim SV As t_sale_value = SaleOf(S.B, S.Cu, S.CF_ID, Title, D, Qty, Price)
        SV.f_Product_ID = S.Product_ID
        SV.f_PS_ID = S.PS_ID
        SV.f_Ac_Book_ID = S.Book.ID
        SV.f_Currency = 1
        SV.Insert()
        Return SV
    End Function

    Private Shared Function NewInvoice(ByVal S As Site, ByVal SV As t_sale_value, ByVal Qty As Decimal, ByVal D As Date, ByVal PayBy As Date) As t_Cu_Invoice
        Dim CI As t_Cu_Invoice = InvoiceOf(S.B, SV, Qty, D)
        CI.f_Expect_Pay_Date = PayBy
        CI.f_Editor = S.HR_ID
        CI.f_SubjectCompany_ID = S.B.Company.ID
        CI.f_SubjectCC_ID = S.CC_ID
        CI.ListOf_CII(0).f_Currency = 1
        Assert.NotNull(CI.op_Customer_Invoice_Insert())
        Return CI
    End Function

    ''' <summary>
    ''' 销售合同(定价) › 查询: the facility's contract prices of the unit's products are listed.
    ''' </summary>
    <Fact>
    Public Sub contract_prices_of_the_current_facility_are_listed()
        Dim S As Site = NewSite()
        DC.Insert("Cu_Pr", "CF_ID,Product_ID,PS_ID,Price,SamplePrice,BackupPlusTax,TaxRate,EffectiveDate,ExpireDate",
                  New Object() {S.CF_ID, S.Product_ID, S.PS_ID, 12.5D, 20D, 15D, 0.13D, #1/1/2025#, #1/1/2030#}, "CPR_ID")
        Using F As SaleOffice.frmSO = Open(S)
            Page(F, "tpSalePrice")
            Click(F, "btnQueryPrice")
            Dim fg As C1FlexGrid = Member(Of C1FlexGrid)(F, "cfgCP")
            Assert.Equal(2, fg.Rows.Count)
            Assert.Equal(12.5D, CDec(fg(1, "批量价格")))
            Assert.Equal("PN" & S.T, CStr(fg(1, "客户零件号")))
        End Using
    End Sub

    ''' <summary>
    ''' 销售款发生项 › 查询 and 合并查询: the facility's sales are listed with their signed quantity,
    ''' price and reconciled flag; another facility's sale is not.
    ''' </summary>
    <Fact>
    Public Sub the_facility_sales_are_listed_alone_and_over_the_warehouse_units()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today)
        Dim Other As Integer = CInt(DC.Insert("Customer_Facility", "Customer_ID,CF_Chinese_Name", New Object() {S.Cu, "二厂" & S.T}, "CF_ID"))
        Dim SV2 As t_sale_value = NewSale(S, 3, 8D, Today)
        DC.Update("Sale_Value", "CF_ID", New Object() {Other}, "SV_ID", SV2.IDValue)
        Using F As SaleOffice.frmSO = Open(S)
            Dim fg As C1FlexGrid = Query_Sales(F)
            Assert.Equal(2, fg.Rows.Count)
            Assert.Equal(CLng(SV.IDValue), CLng(fg(1, "SV_ID")))
            Assert.Equal(10D, CDec(fg(1, "数量")))
            Assert.Equal(8D, CDec(fg(1, "单价")))
            Assert.False(CBool(fg(1, "对账")))

            Click(F, "btnQuery_Sale_Union")
            Assert.Equal(2, fg.Rows.Count)
            Assert.Equal(CLng(SV.IDValue), CLng(fg(1, "SV_ID")))
        End Using
    End Sub

    ''' <summary>
    ''' 输入价格和金额: the selected sale line gets the price typed into the dialog, with its amounts
    ''' recomputed, and the list shows it.
    ''' </summary>
    <Fact>
    Public Sub the_price_typed_for_a_sale_line_is_saved_with_its_amounts()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today)
        Using F As SaleOffice.frmSO = Open(S)
            Dim fg As C1FlexGrid = Query_Sales(F)
            Pick(fg, 1)
            Dim Said As List(Of String) = Click(F, "rbInputPrice",
                                                    Sub(D)
                                                        Member(Of TextBox)(D, "txtPrice").Text = "9.5"
                                                        Member(Of Button)(D, "btnOK").PerformClick()
                                                    End Sub)
            Assert.Empty(Said)
            Dim Back As New t_sale_value(SV.IDValue)
            Assert.Equal(9.5D, Back.f_S_Price)
            Assert.Equal(95D, Back.f_S_Value)
            Assert.Equal(107.35D, Back.f_S_ValuePlusTax)
            Assert.Equal(9.5D, CDec(fg(Row_Of(fg, "SV_ID", SV.IDValue), "单价")))
        End Using
    End Sub

    ''' <summary>
    ''' 按合同结算: every listed sale takes the price of its facility's contract (tax included there,
    ''' so 11.3 at 13% is 10 without tax).
    ''' </summary>
    <Fact>
    Public Sub listed_sales_are_priced_from_the_facility_contract()
        Dim S As Site = NewSite()
        DC.Insert("Cu_Pr", "CF_ID,Product_ID,PS_ID,Price,TaxRate,ContractPriceIncludeTax,EffectiveDate,ExpireDate",
                  New Object() {S.CF_ID, S.Product_ID, S.PS_ID, 11.3D, 0.13D, 1, #1/1/2025#, #1/1/2030#}, "CPR_ID")
        Dim SV As t_sale_value = NewSale(S, 4, 0D, Today)
        Using F As SaleOffice.frmSO = Open(S)
            Query_Sales(F)
            Assert.Contains("更新 1 条", Assert.Single(Click(F, "rbInputPriceByContract", Answer:=DialogResult.OK)))
            Dim Back As New t_sale_value(SV.IDValue)
            Assert.Equal(10D, Math.Round(Back.f_S_Price, 4))
            Assert.Equal(40D, Math.Round(Back.f_S_Value, 4))
        End Using
    End Sub

    ''' <summary>
    ''' 销售明细账目可编辑: with editing on, a typed invoice name and a typed price are saved at once,
    ''' the price with its amounts.
    ''' </summary>
    <Fact>
    Public Sub inline_edits_of_invoice_name_and_price_are_saved()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today)
        Using F As SaleOffice.frmSO = Open(S)
            Dim fg As C1FlexGrid = Query_Sales(F)
            Click(F, "rbcfgSaleValue_Editable")
            Assert.True(fg.AllowEditing)
            Type_In(fg, 1, "开票品名", "雨刮器总成")
            Type_In(fg, 1, "单价", "7")
            Dim Back As New t_sale_value(SV.IDValue)
            Assert.Equal("雨刮器总成", Back.f_Invoice_Item_Name)
            Assert.Equal(7D, Back.f_S_Price)
            Assert.Equal(70D, Back.f_S_Value)
            Assert.Equal(70D, CDec(fg(1, "金额")))
        End Using
    End Sub

    ''' <summary>
    ''' 模具费: a tooling charge entered in the dialog is a new sale line of title 2305 for the
    ''' facility, listed on the open sale page.
    ''' </summary>
    <Fact>
    Public Sub a_tooling_charge_is_a_new_sale_line_of_the_facility()
        Dim S As Site = NewSite()
        Using F As SaleOffice.frmSO = Open(S)
            Dim fg As C1FlexGrid = Query_Sales(F)
            Dim Said As List(Of String) = Click(F, "rbSaleTooling",
                                                    Sub(D)
                                                        Member(Of TextBox)(D, "txtQty").Text = "1"
                                                        Member(Of TextBox)(D, "txtPrice").Text = "500"
                                                        Member(Of Button)(D, "btnOK").PerformClick()
                                                    End Sub)
            Assert.Empty(Said)
            Dim Rows As DataTable = DC.GetTable("Select * From Sale_Value Where CF_ID=" & S.CF_ID, True)
            Assert.Equal(1, Rows.Rows.Count)
            Assert.Equal(2305, CInt(Rows.Rows(0)("Ac_Title_ID")))
            Assert.Equal(500D, CDec(Rows.Rows(0)("S_Value")))
            Assert.Equal(S.B.ID, CInt(Rows.Rows(0)("Bu_ID")))
            Assert.Equal(2, fg.Rows.Count)
        End Using
    End Sub

    ''' <summary>
    ''' 复制销售发生项 / 其它款项修改 / 其它款项删除 on a quality fee line: the copy is a second line,
    ''' the modify saves the new amount, the delete (confirmed) removes the line.
    ''' </summary>
    <Fact>
    Public Sub an_other_charge_is_copied_modified_and_deleted()
        Dim S As Site = NewSite()
        Dim Fee As t_sale_value = NewSale(S, 1, 300D, Today, 2351)
        Using F As SaleOffice.frmSO = Open(S)
            Dim fg As C1FlexGrid = Query_Sales(F)
            Pick(fg, 1)
            Dim OK As Action(Of Form) = Sub(D) Member(Of Button)(D, "btnOK").PerformClick()
            Assert.Empty(Click(F, "rbSaleOtherCopy", OK))
            Assert.Equal(2, CInt(DC.GetRow("Select Count(*) As N From Sale_Value Where CF_ID=" & S.CF_ID & " And Ac_Title_ID=2351")("N")))

            Pick(fg, Row_Of(fg, "SV_ID", Fee.IDValue))
            Assert.Empty(Click(F, "rbSaleOtherModify",
                                   Sub(D)
                                       Member(Of TextBox)(D, "txtPrice").Text = "350"
                                       Member(Of Button)(D, "btnOK").PerformClick()
                                   End Sub))
            Assert.Equal(350D, New t_sale_value(Fee.IDValue).f_S_Value)

            Pick(fg, Row_Of(fg, "SV_ID", Fee.IDValue))
            Assert.Single(Click(F, "rbSaleOtherDelete"))
            Assert.Null(DC.GetRow("Select SV_ID From Sale_Value Where SV_ID=" & Fee.IDValue))
            Assert.Equal(-1, Row_Of(fg, "SV_ID", Fee.IDValue))
        End Using
    End Sub

    ''' <summary>
    ''' 与客户对帐: the selected open line is reconciled (与客户对帐核实) and moves to the checked
    ''' list; 恢复为未核对 puts it back.
    ''' </summary>
    <Fact>
    Public Sub a_sale_line_is_reconciled_and_restored_from_the_lists()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today)
        Using F As SaleOffice.frmSO = Open(S)
            Page(F, "tpCheck")
            Member(Of ComboBox)(F, "cboCheckDate").SelectedItem = "不限"
            Click(F, "btnQueryToSale")
            Dim NotChecked As C1FlexGrid = Member(Of C1FlexGrid)(F, "cfgNotCheck")
            Dim Checked As C1FlexGrid = Member(Of C1FlexGrid)(F, "cfgChecked")
            Pick(NotChecked, Row_Of(NotChecked, "SV_ID", SV.IDValue))
            Click(F, "btnRegisterSV")
            Assert.True(New t_sale_value(SV.IDValue).f_Checked)
            Assert.Equal(-1, Row_Of(NotChecked, "SV_ID", SV.IDValue))
            Dim r As Integer = Row_Of(Checked, "SV_ID", SV.IDValue)
            Assert.True(r > 0)

            Pick(Checked, r)
            Click(F, "btnRegisterNotSV")
            Assert.False(New t_sale_value(SV.IDValue).f_Checked)
            Assert.True(Row_Of(NotChecked, "SV_ID", SV.IDValue) > 0)
        End Using
    End Sub

    ''' <summary>
    ''' 发票 › 查询: the facility's invoice is listed; entering its row shows its line, the sale it
    ''' invoices and no payment.
    ''' </summary>
    <Fact>
    Public Sub an_invoice_is_listed_with_its_lines_and_linked_sales()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today)
        Dim CI As t_Cu_Invoice = NewInvoice(S, SV, 4D, Today, Today.AddDays(30))
        Using F As SaleOffice.frmSO = Open(S)
            Dim fg As C1FlexGrid = Query_Invoices(F)
            Dim r As Integer = Row_Of(fg, "CI_ID", CI.IDValue)
            Assert.True(r > 0)
            Assert.Equal(2, fg.Rows.Count)
            Pick(fg, r)
            Dim Lines As DataGridView = Member(Of DataGridView)(F, "dgvCII")
            Assert.Equal(1, CType(Lines.DataSource, DataTable).Rows.Count)
            Dim Links As C1FlexGrid = Member(Of C1FlexGrid)(F, "cfgSV_CII")
            Assert.Equal(2, Links.Rows.Count)
            Assert.Equal(0, CType(Member(Of C1FlexGrid)(F, "cfgInvoicePay").DataSource, DataTable).Rows.Count)
        End Using
    End Sub

    Private Shared Sub Pick_Invoice(ByVal F As Form, ByVal CI As t_Cu_Invoice)
        Dim fg As C1FlexGrid = Query_Invoices(F)
        Dim r As Integer = Row_Of(fg, "CI_ID", CI.IDValue)
        Assert.True(r > 0)
        Pick(fg, r)
    End Sub

    ''' <summary>
    ''' 新的发票: in the invoice dialog the reconciled sale is registered (登记) and the invoice saved;
    ''' the invoice, its line and link are stored, the sale is fully invoiced and the list shows it.
    ''' </summary>
    <Fact>
    Public Sub a_new_invoice_of_a_registered_sale_is_saved()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-2))
        t_sale_value.Check_Sale_Value(New List(Of Long) From {SV.IDValue})
        Dim No As String = "N" & S.T
        Using F As SaleOffice.frmSO = Open(S)
            Page(F, "tpInvoice")
            Dim Said As List(Of String) = Click(F, "btnNewInvoice",
                                                Sub(D)
                                                    Dim fg As C1FlexGrid = Member(Of C1FlexGrid)(D, "cfgSV")
                                                    Pick(fg, Row_Of(fg, "SV_ID", SV.IDValue))
                                                    Member(Of ToolStripMenuItem)(D, "登记ToolStripMenuItem").PerformClick()
                                                    Member(Of TextBox)(D, "txtNo").Text = No
                                                    Member(Of Button)(D, "btnSave").PerformClick()
                                                End Sub)
            Assert.Empty(Said)
            Dim CI As DataRow = DC.GetRow("Select * From Cu_Invoice Where CF_ID=" & S.CF_ID)
            Assert.Equal(No, CStr(CI("CI_No")))
            Assert.Equal(80D, CDec(CI("CI_Money")))
            Assert.Equal(S.B.ID, CInt(CI("Bu_ID")))
            Dim Back As New t_sale_value(SV.IDValue)
            Assert.Equal(10D, CDec(Back.f_S_Real_Invoiced_Qty))
            Assert.Equal(CByte(2), Back.f_S_Invoice)
            Assert.True(Row_Of(Member(Of C1FlexGrid)(F, "cfgInvoice"), "CI_ID", CLng(CI("CI_ID"))) > 0)
        End Using
    End Sub

    ''' <summary>
    ''' 新的发票, the amount typed with tax (含税金额) of a registered line: 12,345,678.91 is split into
    ''' 金额 and 税额 to the cent, and a line whose 数量 is 0 is split too, without failing.
    ''' </summary>
    <Fact>
    Public Sub an_amount_typed_with_tax_is_split_to_the_cent()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-2))
        t_sale_value.Check_Sale_Value(New List(Of Long) From {SV.IDValue})
        Dim Split As New List(Of Decimal)
        Using F As SaleOffice.frmSO = Open(S)
            Page(F, "tpInvoice")
            Click(F, "btnNewInvoice",
                  Sub(D)
                      Dim fg As C1FlexGrid = Member(Of C1FlexGrid)(D, "cfgSV")
                      Pick(fg, Row_Of(fg, "SV_ID", SV.IDValue))
                      Member(Of ToolStripMenuItem)(D, "登记ToolStripMenuItem").PerformClick()
                      Dim R As DataGridViewRow = Member(Of DataGridView)(D, "dgvSII").Rows(0)
                      R.Cells("含税金额").Value = 12345678.91D
                      Split.Add(CDec(R.Cells("金额").Value) + CDec(R.Cells("税额").Value))
                      R.Cells("数量").Value = 0D
                      R.Cells("含税金额").Value = 113D
                      Split.Add(CDec(R.Cells("金额").Value) + CDec(R.Cells("税额").Value))
                      Member(Of Button)(D, "btnCancel").PerformClick()
                  End Sub)
        End Using
        Assert.Equal(New Decimal() {12345678.91D, 113D}, Split.Select(Function(V) Math.Round(V, 2)).ToArray())
    End Sub

    ''' <summary>
    ''' 修改发票: the number and remark changed in the dialog opened on the listed invoice are saved.
    ''' </summary>
    <Fact>
    Public Sub a_changed_invoice_number_is_saved()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-2))
        Dim CI As t_Cu_Invoice = NewInvoice(S, SV, 4D, Today, Today.AddDays(30))
        Using F As SaleOffice.frmSO = Open(S)
            Pick_Invoice(F, CI)
            Dim Said As List(Of String) = Click(F, "rbUpdateInvoice",
                                                Sub(D)
                                                    Member(Of TextBox)(D, "txtNo").Text = "改" & S.T
                                                    Member(Of TextBox)(D, "txtRemark").Text = "重开"
                                                    Member(Of Button)(D, "btnSave").PerformClick()
                                                End Sub)
            Assert.Empty(Said)
            Dim Back As New t_Cu_Invoice(CI.IDValue)
            Assert.Equal("改" & S.T, Back.f_CI_No)
            Assert.Equal("重开", Back.f_CI_Remark)
            Assert.Equal(4D, New t_sale_value(SV.IDValue).f_S_Real_Invoiced_Qty)
        End Using
    End Sub

    ''' <summary>
    ''' 修改发票 with a sale registered as a new line: a sale with no product (its line has no
    ''' Abstract) is added to the listed invoice and saved with it.
    ''' </summary>
    <Fact>
    Public Sub a_sale_without_a_product_registered_on_a_listed_invoice_is_saved()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-2))
        Dim CI As t_Cu_Invoice = NewInvoice(S, SV, 4D, Today, Today.AddDays(30))
        Dim Bare As t_sale_value = SaleOf(S.B, S.Cu, S.CF_ID, Ac_Title_SV.主营业务收入, Today.AddDays(-2), 5, 6D)
        Bare.f_Program_ID = CInt(DC.GetRow("Select Program_ID From Product Where Product_ID=" & S.Product_ID)("Program_ID"))
        Bare.f_Product_ID = 0
        Bare.f_PS_ID = 0
        Bare.f_Item_ID = 0
        Bare.f_IV_ID = 0
        Bare.f_Ac_Book_ID = S.Book.ID
        Bare.f_Currency = 1
        Bare.Insert()
        t_sale_value.Check_Sale_Value(New List(Of Long) From {Bare.IDValue})
        Using F As SaleOffice.frmSO = Open(S)
            Pick_Invoice(F, CI)
            Dim Said As List(Of String) = Click(F, "rbUpdateInvoice",
                                                Sub(D)
                                                    Dim fg As C1FlexGrid = Member(Of C1FlexGrid)(D, "cfgSV")
                                                    Pick(fg, Row_Of(fg, "SV_ID", Bare.IDValue))
                                                    Member(Of ToolStripMenuItem)(D, "tsmiRegisterNewRow").PerformClick()
                                                    Member(Of Button)(D, "btnSave").PerformClick()
                                                End Sub)
            Assert.Empty(Said)
        End Using
        Assert.Equal(2, CInt(DC.GetRow("Select Count(*) As N From CII Where CI_ID=" & CI.IDValue)("N")))
        Assert.Equal(5D, CDec(New t_sale_value(Bare.IDValue).f_S_Real_Invoiced_Qty))
    End Sub

    ''' <summary>
    ''' 删除发票, confirmed: the invoice with its lines and links is gone and its sale is no longer
    ''' invoiced.
    ''' </summary>
    <Fact>
    Public Sub a_deleted_invoice_clears_the_invoiced_quantity_of_its_sale()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-2))
        Dim CI As t_Cu_Invoice = NewInvoice(S, SV, 10D, Today, Today.AddDays(30))
        Assert.Equal(CByte(2), New t_sale_value(SV.IDValue).f_S_Invoice)
        Using F As SaleOffice.frmSO = Open(S)
            Pick_Invoice(F, CI)
            Assert.Single(Click(F, "rbDeleteInvoice"))
            Assert.Null(DC.GetRow("Select CI_ID From Cu_Invoice Where CI_ID=" & CI.IDValue))
            Assert.Null(DC.GetRow("Select SV_CII_ID From SV_CII Where SV_ID=" & SV.IDValue))
            Dim Back As New t_sale_value(SV.IDValue)
            Assert.Equal(0D, CDec(Back.f_S_Real_Invoiced_Qty))
            Assert.Equal(CByte(0), Back.f_S_Invoice)
            Assert.Equal(-1, Row_Of(Member(Of C1FlexGrid)(F, "cfgInvoice"), "CI_ID", CI.IDValue))
        End Using
    End Sub

    ''' <summary>
    ''' 查询过期仍未支付的发票: the unpaid invoice whose payment date has passed is listed, the one
    ''' not yet due is not.
    ''' </summary>
    <Fact>
    Public Sub overdue_unpaid_invoices_are_listed()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-60))
        Dim Late As t_Cu_Invoice = NewInvoice(S, SV, 4D, Today.AddDays(-50), Today.AddDays(-20))
        Dim NotDue As t_Cu_Invoice = NewInvoice(S, SV, 4D, Today.AddDays(-50), Today.AddDays(20))
        Using F As SaleOffice.frmSO = Open(S)
            Page(F, "tpInvoice")
            Assert.Empty(Click(F, "rbInvoiceQueryDue"))
            Dim fg As C1FlexGrid = Member(Of C1FlexGrid)(F, "cfgInvoice")
            Assert.Equal(2, fg.Rows.Count)
            Assert.Equal(CLng(Late.IDValue), CLng(fg(1, "CI_ID")))
            Assert.Equal(20, CInt(fg(1, "逾期天数")))
        End Using
    End Sub

    ''' <summary>
    ''' 查询发票-发票日期早于销售: an invoice dated before the sale it invoices is listed, one dated
    ''' after is not.
    ''' </summary>
    <Fact>
    Public Sub invoices_dated_before_their_sales_are_listed()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-5))
        Dim Early As t_Cu_Invoice = NewInvoice(S, SV, 4D, Today.AddDays(-9), Today.AddDays(20))
        Dim Right As t_Cu_Invoice = NewInvoice(S, SV, 4D, Today, Today.AddDays(20))
        Using F As SaleOffice.frmSO = Open(S)
            Page(F, "tpInvoice")
            Assert.Empty(Click(F, "rbQueryInvoiceDateErr"))
            Dim fg As C1FlexGrid = Member(Of C1FlexGrid)(F, "cfgInvoice")
            Assert.True(Row_Of(fg, "CI_ID", Early.IDValue) > 0)
            Assert.Equal(-1, Row_Of(fg, "CI_ID", Right.IDValue))
        End Using
    End Sub

    ''' <summary>
    ''' 刷新销售的已开票数量: a selected sale whose stored invoiced quantity went wrong gets it back
    ''' from its invoice links.
    ''' </summary>
    <Fact>
    Public Sub refresh_restores_the_invoiced_quantity_of_the_selected_sale()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-2))
        NewInvoice(S, SV, 4D, Today, Today.AddDays(30))
        DC.Update("Sale_Value", "S_Real_Invoiced_Qty,S_Invoice", New Object() {0, 0}, "SV_ID", SV.IDValue)
        Using F As SaleOffice.frmSO = Open(S)
            Pick(Query_Sales(F), 1)
            Assert.Empty(Click(F, "rbRefreshInvoicedQty"))
            Dim Back As New t_sale_value(SV.IDValue)
            Assert.Equal(4D, CDec(Back.f_S_Real_Invoiced_Qty))
            Assert.Equal(CByte(1), Back.f_S_Invoice)
        End Using
    End Sub

    ''' <summary>
    ''' 查询单笔销售的开票明细: the invoices of the selected sale are shown, one row each with the
    ''' quantity it invoices.
    ''' </summary>
    <Fact>
    Public Sub the_invoices_of_one_sale_are_shown()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-2))
        Dim A As t_Cu_Invoice = NewInvoice(S, SV, 4D, Today, Today.AddDays(30))
        Dim B As t_Cu_Invoice = NewInvoice(S, SV, 5D, Today, Today.AddDays(30))
        Using F As SaleOffice.frmSO = Open(S)
            Pick(Query_Sales(F), 1)
            Assert.Empty(Click(F, "rbSV_Invoice"))
            Dim Shown As ERP.frmShowFlex = Application.OpenForms.OfType(Of ERP.frmShowFlex).Last
            Try
                Assert.Equal(3, Shown.Flex.Rows.Count)
                Assert.Equal(5D, CDec(Shown.Flex(Row_Of(Shown.Flex, "CI_ID", B.IDValue), "开票数量")))
                Assert.Equal(A.f_CI_No, CStr(Shown.Flex(Row_Of(Shown.Flex, "CI_ID", A.IDValue), "发票号")))
            Finally
                Shown.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' 调整过量开票销售: 12 invoiced on a sale of 10 while a sale of the same price is open; the new
    ''' invoice dialog warns of the over-invoiced sale and offers only the adjust button, which on the
    ''' over-invoiced row opens the adjustment; 调整 there moves the 2 over onto the open sale.
    ''' </summary>
    <Fact>
    Public Sub over_invoiced_quantity_moves_to_an_open_sale_of_the_same_price()
        Dim S As Site = NewSite()
        Dim Over As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-3))
        Dim Open_SV As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-2))
        t_sale_value.Check_Sale_Value(New List(Of Long) From {Over.IDValue, Open_SV.IDValue})
        NewInvoice(S, Over, 12D, Today, Today.AddDays(30))
        Dim Offered As Boolean, Editable As Boolean = True
        Using F As SaleOffice.frmSO = Open(S)
            Page(F, "tpInvoice")
            Dim Said As List(Of String) = Click(F, "btnNewInvoice",
                                                Sub(D)
                                                    If TypeOf D Is SaleOffice.frmSaleValue_Invoice_Adjust Then
                                                        Dim fa As C1FlexGrid = Member(Of C1FlexGrid)(D, "cfgSale")
                                                        Pick(fa, Row_Of(fa, "SV_ID", Over.IDValue))
                                                        Member(Of C1.Win.C1Ribbon.RibbonButton)(D, "rbAdjustSV_CII").PerformClick()
                                                        D.DialogResult = DialogResult.OK
                                                        Return
                                                    End If
                                                    Dim fg As C1FlexGrid = Member(Of C1FlexGrid)(D, "cfgSV")
                                                    Offered = Member(Of Button)(D, "btnAdjustOverInvoice").Visible
                                                    Editable = fg.AllowEditing
                                                    Pick(fg, Row_Of(fg, "SV_ID", Over.IDValue))
                                                    Member(Of Button)(D, "btnAdjustOverInvoice").PerformClick()
                                                    D.DialogResult = DialogResult.Cancel
                                                End Sub)
            Assert.Equal({"存在过量开票未调整的销售项，请先处理。"}, Said.ToArray)
        End Using
        Assert.True(Offered)
        Assert.False(Editable)
        Assert.Equal(10D, CDec(DC.GetRow("Select Sum(Qty) As Q From SV_CII Where SV_ID=" & Over.IDValue)("Q")))
        Assert.Equal(2D, CDec(DC.GetRow("Select Sum(Qty) As Q From SV_CII Where SV_ID=" & Open_SV.IDValue)("Q")))
        Assert.Equal(CByte(2), New t_sale_value(Over.IDValue).f_S_Invoice)
    End Sub

    ''' <summary>
    ''' A reconciled sale line keeps its price: 输入价格和金额 and 其它款项修改/删除 are refused with a
    ''' message, an inline price edit is cancelled; only its remark can still be typed in.
    ''' </summary>
    <Fact>
    Public Sub Reconciled_lines_refuse_price_changes_and_deletion_but_take_a_remark()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today)
        Dim Fee As t_sale_value = NewSale(S, 1, 300D, Today, 2305)
        t_sale_value.Check_Sale_Value(New List(Of Long) From {SV.IDValue, Fee.IDValue})
        Using F As SaleOffice.frmSO = Open(S)
            Dim fg As C1FlexGrid = Query_Sales(F)
            Pick(fg, Row_Of(fg, "SV_ID", SV.IDValue))
            Assert.Contains("已核对", Assert.Single(Click(F, "rbInputPrice")))
            Pick(fg, Row_Of(fg, "SV_ID", Fee.IDValue))
            Assert.Contains("不可修改", Assert.Single(Click(F, "rbSaleOtherModify")))
            Assert.Contains("不可删除", Assert.Single(Click(F, "rbSaleOtherDelete")))

            Click(F, "rbcfgSaleValue_Editable")
            Dim r As Integer = Row_Of(fg, "SV_ID", SV.IDValue)
            Type_In(fg, r, "单价", "1")
            Type_In(fg, r, "备注", "已对账备注")
        End Using
        Dim Back As New t_sale_value(SV.IDValue)
        Assert.Equal(8D, Back.f_S_Price)
        Assert.Equal("已对账备注", Back.f_SV_Remark)
        Assert.Equal(300D, New t_sale_value(Fee.IDValue).f_S_Value)
    End Sub

    ''' <summary>
    ''' An invoiced line stays: its other-charge deletion is refused, and so is putting it back to
    ''' not reconciled.
    ''' </summary>
    <Fact>
    Public Sub Invoiced_lines_can_be_neither_deleted_nor_put_back_to_not_reconciled()
        Dim S As Site = NewSite()
        Dim Fee As t_sale_value = NewSale(S, 1, 300D, Today.AddDays(-1), 2349)
        NewInvoice(S, Fee, 1D, Today, Today.AddDays(30))
        Using F As SaleOffice.frmSO = Open(S)
            Dim fg As C1FlexGrid = Query_Sales(F)
            Pick(fg, 1)
            Assert.Contains("已开票", Assert.Single(Click(F, "rbSaleOtherDelete")))
            Assert.NotNull(DC.GetRow("Select SV_ID From Sale_Value Where SV_ID=" & Fee.IDValue))

            t_sale_value.Check_Sale_Value(New List(Of Long) From {Fee.IDValue})
            Page(F, "tpCheck")
            Member(Of ComboBox)(F, "cboCheckDate").SelectedItem = "不限"
            Click(F, "btnQueryToSale")
            Dim Checked As C1FlexGrid = Member(Of C1FlexGrid)(F, "cfgChecked")
            Pick(Checked, Row_Of(Checked, "SV_ID", Fee.IDValue))
            Click(F, "btnRegisterNotSV")
            Assert.True(New t_sale_value(Fee.IDValue).f_Checked)
        End Using
    End Sub

    ''' <summary>
    ''' The invoice dialog saves nothing when the invoice is dated before a sale it registers, or when it
    ''' mixes a sale with a fee line (质量罚金).
    ''' </summary>
    <Fact>
    Public Sub An_invoice_before_its_sale_or_mixing_sales_with_fees_is_not_saved()
        Dim S As Site = NewSite()
        Dim Later As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(3))
        Dim Sale As t_sale_value = NewSale(S, 5, 8D, Today.AddDays(-3))
        Dim Fee As t_sale_value = NewSale(S, 1, 300D, Today.AddDays(-3), 2351)
        t_sale_value.Check_Sale_Value(New List(Of Long) From {Later.IDValue, Sale.IDValue, Fee.IDValue})
        Dim Register As Func(Of Long(), Action(Of Form)) =
            Function(IDs) Sub(D)
                              Dim fg As C1FlexGrid = Member(Of C1FlexGrid)(D, "cfgSV")
                              For Each ID As Long In IDs
                                  Pick(fg, Row_Of(fg, "SV_ID", ID))
                                  Member(Of ToolStripMenuItem)(D, "tsmiRegisterNewRow").PerformClick()
                              Next
                              Member(Of TextBox)(D, "txtNo").Text = "X" & S.T
                              Member(Of Button)(D, "btnSave").PerformClick()
                          End Sub
        Using F As SaleOffice.frmSO = Open(S)
            Page(F, "tpInvoice")
            Dim Said As List(Of String) = Click(F, "btnNewInvoice", Register(New Long() {Later.IDValue}))
            Assert.Contains(Said, Function(T) T.Contains("发票日期"))
            Said = Click(F, "btnNewInvoice", Register(New Long() {Sale.IDValue, Fee.IDValue}))
            Assert.Contains(Said, Function(T) T.Contains("不可混淆"))
        End Using
        Assert.Null(DC.GetRow("Select CI_ID From Cu_Invoice Where CF_ID=" & S.CF_ID))
        Assert.Equal(0D, CDec(New t_sale_value(Sale.IDValue).f_S_Real_Invoiced_Qty))
    End Sub

    ''' <summary>
    ''' 删除发票 is refused to a person who neither entered the invoice nor works on its program, and to
    ''' anyone while a payment is linked to it; answering No keeps it too.
    ''' </summary>
    <Fact>
    Public Sub Invoice_deletion_is_refused_to_others_while_paid_and_when_not_confirmed()
        Dim S As Site = NewSite()
        Dim SV As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-2))
        Dim Other As t_Cu_Invoice = NewInvoice(S, SV, 2D, Today, Today.AddDays(30))
        DC.Update("Cu_Invoice", "Editor", New Object() {S.HR_ID + 100000}, "CI_ID", Other.IDValue)
        Dim Paid As t_Cu_Invoice = NewInvoice(S, SV, 3D, Today, Today.AddDays(30))
        Dim CP_ID As Long = DC.Insert("Cu_Pay", "Bu_ID,Customer_ID,CF_ID,Pay_Date,Pay_Money,Currency", New Object() {S.B.ID, S.Cu, S.CF_ID, Today, 10D, 1}, "CP_ID")
        DC.Insert("Cu_Pay_Invoice", "CP_ID,CI_ID,PI_Money", New Object() {CP_ID, Paid.IDValue, 10D}, "PI_ID")
        Dim Kept As t_Cu_Invoice = NewInvoice(S, SV, 1D, Today, Today.AddDays(30))
        Using F As SaleOffice.frmSO = Open(S)
            Pick_Invoice(F, Other)
            Assert.Contains("不能操作", Assert.Single(Click(F, "rbDeleteInvoice")))
            Pick_Invoice(F, Paid)
            Assert.Contains("付款", Assert.Single(Click(F, "rbDeleteInvoice")))
            Pick_Invoice(F, Kept)
            Assert.Single(Click(F, "rbDeleteInvoice", Answer:=DialogResult.No))
        End Using
        Assert.Equal(3, CInt(DC.GetRow("Select Count(*) As N From Cu_Invoice Where CF_ID=" & S.CF_ID)("N")))
        Assert.Equal(6D, CDec(New t_sale_value(SV.IDValue).f_S_Real_Invoiced_Qty))
    End Sub

    ''' <summary>
    ''' 按合同结算 of a spare-part sale (title 2306): it takes the contract's spare price (22.6 with tax, 20
    ''' without), not the mass price.
    ''' </summary>
    <Fact>
    Public Sub a_spare_part_sale_is_priced_at_the_contracts_spare_price()
        Dim S As Site = NewSite()
        DC.Insert("Cu_Pr", "CF_ID,Product_ID,PS_ID,Price,BackupPlusTax,TaxRate,ContractPriceIncludeTax,EffectiveDate,ExpireDate",
                  New Object() {S.CF_ID, S.Product_ID, S.PS_ID, 11.3D, 22.6D, 0.13D, 1, #1/1/2025#, #1/1/2030#}, "CPR_ID")
        Dim SV As t_sale_value = NewSale(S, 4, 0D, Today, 2306)
        Using F As SaleOffice.frmSO = Open(S)
            Query_Sales(F)
            Assert.Contains("更新 1 条", Assert.Single(Click(F, "rbInputPriceByContract", Answer:=DialogResult.OK)))
        End Using
        Assert.Equal(20D, Math.Round(New t_sale_value(SV.IDValue).f_S_Price, 4))
    End Sub

    ''' <summary>
    ''' 新的发票, 输入开票数量 on a registered line of 10: 12.5 typed takes the product's next sale in
    ''' part, so the line invoices 12.5, not a rounded 12.
    ''' </summary>
    <Fact>
    Public Sub a_typed_invoice_quantity_keeps_its_fraction()
        Dim S As Site = NewSite()
        Dim First As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-3))
        Dim Second As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-2))
        t_sale_value.Check_Sale_Value(New List(Of Long) From {First.IDValue, Second.IDValue})
        Dim Qty As Decimal
        Using F As SaleOffice.frmSO = Open(S)
            Page(F, "tpInvoice")
            Click(F, "btnNewInvoice",
                  Sub(D)
                      If Not TypeOf D Is SaleOffice.frmCustomer_Invoice Then
                          D.Controls.OfType(Of TextBox).First.Text = "12.5"
                          D.DialogResult = DialogResult.OK
                          Return
                      End If
                      Dim fg As C1FlexGrid = Member(Of C1FlexGrid)(D, "cfgSV")
                      Pick(fg, Row_Of(fg, "SV_ID", First.IDValue))
                      Member(Of ToolStripMenuItem)(D, "登记ToolStripMenuItem").PerformClick()
                      Dim Lines As DataGridView = Member(Of DataGridView)(D, "dgvSII")
                      Lines.CurrentCell = Lines.Rows(0).Cells("货物")
                      Member(Of ToolStripMenuItem)(D, "tsmCII_Input_Qty_To_Select_PV").PerformClick()
                      Qty = CDec(Lines.Rows(0).Cells("数量").Value)
                      D.DialogResult = DialogResult.Cancel
                  End Sub)
        End Using
        Assert.Equal(12.5D, Qty)
    End Sub

    ''' <summary>
    ''' 新的发票, 输入开票数量 below a registered line of 10: 4 typed takes the excess off the line's sale, which
    ''' keeps 4 at its price; the product's next sale is not added, and no sale goes below zero.
    ''' </summary>
    <Fact>
    Public Sub a_smaller_typed_invoice_quantity_is_taken_off_the_lines_sale()
        Dim S As Site = NewSite()
        Dim First As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-3))
        Dim Second As t_sale_value = NewSale(S, 10, 8D, Today.AddDays(-2))
        t_sale_value.Check_Sale_Value(New List(Of Long) From {First.IDValue, Second.IDValue})
        Dim Parts As DataTable = Nothing
        Using F As SaleOffice.frmSO = Open(S)
            Page(F, "tpInvoice")
            Click(F, "btnNewInvoice",
                  Sub(D)
                      If Not TypeOf D Is SaleOffice.frmCustomer_Invoice Then
                          D.Controls.OfType(Of TextBox).First.Text = "4"
                          D.DialogResult = DialogResult.OK
                          Return
                      End If
                      Dim fg As C1FlexGrid = Member(Of C1FlexGrid)(D, "cfgSV")
                      Pick(fg, Row_Of(fg, "SV_ID", First.IDValue))
                      Member(Of ToolStripMenuItem)(D, "登记ToolStripMenuItem").PerformClick()
                      Dim Lines As DataGridView = Member(Of DataGridView)(D, "dgvSII")
                      Lines.CurrentCell = Lines.Rows(0).Cells("货物")
                      Member(Of ToolStripMenuItem)(D, "tsmCII_Input_Qty_To_Select_PV").PerformClick()
                      Parts = CType(Member(Of Hashtable)(D, "hts")(Lines.Rows(0).DataBoundItem.Row), DataTable)
                      D.DialogResult = DialogResult.Cancel
                  End Sub)
        End Using
        Dim Part As DataRow = Assert.Single(Parts.Rows.Cast(Of DataRow))
        Assert.Equal(First.IDValue, CLng(Part("SV_ID")))
        Assert.Equal(4D, CDec(Part("数量")))
        Assert.Equal(32D, CDec(Part("金额")))
    End Sub

    ''' <summary>
    ''' 调整过量开票销售 at a price of four decimals (1234.5678): the new invoice dialog still finds the over-invoiced
    ''' sale beside an open one of the same price and warns of it.
    ''' </summary>
    <Fact>
    Public Sub an_over_invoiced_sale_at_a_four_decimal_price_is_warned_of()
        Dim S As Site = NewSite()
        Dim Over As t_sale_value = NewSale(S, 10, 1234.5678D, Today.AddDays(-3))
        Dim Open_SV As t_sale_value = NewSale(S, 10, 1234.5678D, Today.AddDays(-2))
        t_sale_value.Check_Sale_Value(New List(Of Long) From {Over.IDValue, Open_SV.IDValue})
        NewInvoice(S, Over, 12D, Today, Today.AddDays(30))
        Using F As SaleOffice.frmSO = Open(S)
            Page(F, "tpInvoice")
            Dim Said As List(Of String) = Click(F, "btnNewInvoice", Sub(D) D.DialogResult = DialogResult.Cancel)
            Assert.Equal({"存在过量开票未调整的销售项，请先处理。"}, Said.ToArray)
        End Using
    End Sub
End Class
