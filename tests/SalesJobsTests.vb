''' <summary>
''' The library's sales jobs that SalesTests does not take: a new customer with its logo,
''' sales made from ledger entries of outside warehouses, shipments, transfers and consignment and their
''' undoing and deletion, the settlement list, old sales marked invoiced, sales open for
''' payment, the yearly summaries, sales whose ledger row has gone, the sales need plan
''' tables and goods on the way and linking a payment to sale lines in frmCU_SVP, each on a
''' company, unit, customer facility, product and books the test makes in the stand-in database.
''' </summary>
Public Class SalesJobsTests

    Private Class Site
        Public T As String
        Public B As Bu
        Public Company_ID As Integer
        Public Cu As Integer
        Public CF As Integer
        Public Program_ID As Integer
        Public Product_ID As Integer
        Public PS_ID As Integer
        Public Item_ID As Integer
        Public IV_ID As Integer
        Public Books As New Dictionary(Of Ac_Book_Type, Ac_Book)
    End Class

    Private Shared Function NewSite(ByVal ParamArray Types() As Ac_Book_Type) As Site
        DC.Ini(True)
        Dim S As New Site With {.T = Tag()}
        Dim T As String = S.T
        S.Company_ID = AddCompany("销售", T)
        Dim Bu_ID As Integer = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled", New Object() {"车间" & T, S.Company_ID, True}, "Bu_ID"))
        Dim Book_IDs As New Dictionary(Of Ac_Book_Type, Long)
        For Each Ty As Ac_Book_Type In Types
            Dim Ac As String = "Ac_SJ_" & T & "_" & CInt(Ty)
            DC.ExecuteNonQuery(Ac_Book.Ac_Pro_Create_Ac_Table().Replace("#TableName", Ac))
            Book_IDs(Ty) = DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,StartDate",
                                     New Object() {Bu_ID, S.Company_ID, "帐" & CInt(Ty) & T, CInt(Ty), Ac, "Inv_SJ_" & T, True, #1/1/2025#}, "Ac_Book_ID")
        Next
        LoadGroup(S.Company_ID)
        ERP_RALDATEC.theRole = New Role With {.HR_ID = 1, .HR_Name = "销售测试"}
        S.B = ERP_RALDATEC.RALDATECGroup.GetBu(CLng(Bu_ID))
        For Each Ty As Ac_Book_Type In Types
            S.Books(Ty) = S.B.Get_Ac_Books_byType(Ty).Find(Function(X) X.ID = Book_IDs(Ty))
        Next

        S.Cu = CInt(DC.Insert("Customer", "Customer_Chinese_Name,Customer_English_Name,Company_ID", New Object() {"客户" & T, "Cu " & T, S.Company_ID}, "Customer_ID"))
        S.CF = CInt(DC.Insert("Customer_Facility", "Customer_ID,CF_Chinese_Name,CF_Currency", New Object() {S.Cu, "工厂" & T, 1}, "CF_ID"))
        S.Program_ID = CInt(DC.Insert("Program", "Program_Name,Pm_Code,Start_Date,Company_ID,Bu_ID,Customer_ID", New Object() {"项目" & T, "PM" & T, Today, S.Company_ID, Bu_ID, S.Cu}, "Program_ID"))
        S.Item_ID = CInt(DC.Insert("Item", "Item,Item_Name,Company_ID", New Object() {"I" & T, "雨刮" & T, S.Company_ID}, "Item_ID"))
        S.IV_ID = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {S.Item_ID, "A"}, "IV_ID"))
        S.Product_ID = CInt(DC.Insert("Product", "Program_ID,Bu_ID,Item_ID,Product_Chinese_Name,Product_Name,Product_PartNo,Product_Version,Abb",
                                      New Object() {S.Program_ID, Bu_ID, S.Item_ID, "雨刮" & T, "雨刮" & T, "PN" & T, "A", "YG" & T}, "Product_ID"))
        S.PS_ID = CInt(DC.Insert("PS_Version", "Product_ID,PS_Version,PS_Table,PS_EffectiveDate,Active", New Object() {S.Product_ID, "A", "PS_" & S.Product_ID & "_A", #1/1/2025#, True}, "PS_ID"))
        DC.Insert("PM_PD", "Program_ID,Product_ID,No,Plan_Include", New Object() {S.Program_ID, S.Product_ID, 1, True}, "PM_PD_ID")
        DC.Insert("Cu_Pm", "CF_PM_NO,CF_ID,Program_ID", New Object() {1, S.CF, S.Program_ID}, "Cu_PM_ID")
        Return S
    End Function

    Private Shared Function Entry(ByVal S As Site, ByVal Bo As Ac_Book, ByVal D As Date, ByVal Title As Integer, ByVal IO As Integer, ByVal Qty As Decimal, Optional ByVal SID As Long = 0) As Long
        Return DC.Insert(Bo.Ac_Table, "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity,LotID,Ac_Entity,Ac_Entity_Name,Product_ID,PS_ID,Item_ID,IV_ID,SID,Status_ID,Bu_ID",
                         New Object() {D, IO, Title, Qty, 1, S.CF, "工厂" & S.T, S.Product_ID, S.PS_ID, S.Item_ID, S.IV_ID, SID, 101, S.B.ID}, "Ac_ID")
    End Function

    Private Shared Function LinkOf(ByVal Bo As Ac_Book, ByVal Ac_ID As Long) As Long
        Return CLng(DC.Isnull(DC.GetRow("Select SV_ID From " & Bo.Ac_Table & " Where Ac_ID=" & Ac_ID)("SV_ID"), 0))
    End Function

    Private Shared Function Rows(ByVal Bo As Ac_Book, ByVal ParamArray Ac_IDs() As Long) As ArrayList
        Dim DT As New DataTable
        DT.Columns.Add("Ac_Book_ID", GetType(Long))
        DT.Columns.Add("Ac_ID", GetType(Long))
        Dim L As New ArrayList
        For Each A As Long In Ac_IDs
            L.Add(DT.Rows.Add(Bo.ID, A))
        Next
        Return L
    End Function

    ''' <summary>
    ''' An 802 entry (customer takes goods) of an outside-warehouse book becomes a 2303 sale of the
    ''' facility's program, linked both ways; undoing it deletes the sale and frees the entry; a sale
    ''' already invoiced is not undone.
    ''' </summary>
    <Fact>
    Public Sub an_outside_warehouse_take_out_becomes_a_sale_and_is_undone()
        Dim S As Site = NewSite(Ac_Book_Type.在外仓库帐)
        Dim Bo As Ac_Book = S.Books(Ac_Book_Type.在外仓库帐)
        Dim A As Long = Entry(S, Bo, #3/5/2026#, 802, -1, -40D, 77)

        Dim Msgs As List(Of String) = Nothing
        Dim mop As Op = Nothing
        Msgs = Answering(DialogResult.OK, Sub() mop = t_sale_value.op_Sale_AW(Bo, A))
        Assert.Empty(Msgs)
        Dim SV As New t_sale_value(CLng(mop.OP_Result))
        Assert.Equal(SV.IDValue, LinkOf(Bo, A))
        Assert.Equal(2303L, SV.f_Ac_Title_ID)
        Assert.Equal(1, SV.f_Ac_IO)
        Assert.Equal(40, SV.f_S_Qty)
        Assert.Equal(S.Program_ID, SV.f_Program_ID)
        Assert.Equal(S.Cu, SV.f_Customer_ID)
        Assert.Equal(Bo.ID, SV.f_Ac_Book_ID)

        Msgs = Answering(DialogResult.OK, Sub() mop = t_sale_value.op_Sale_AW_Delete(Bo, A, SV.IDValue))
        Assert.Empty(Msgs)
        Assert.NotNull(mop)
        Assert.Equal(0L, LinkOf(Bo, A))
        Assert.Equal(0, CInt(DC.GetRow("Select Count(*) As N From Sale_Value Where SV_ID=" & SV.IDValue)("N")))

        ' Made again, then invoiced: the undo is refused and nothing changes.
        t_sale_value.op_Sale_AW(Bo, A)
        Dim Again As Long = LinkOf(Bo, A)
        DC.ExecuteNonQuery("Update Sale_Value Set S_Invoice=1 Where SV_ID=" & Again)
        Msgs = Answering(DialogResult.OK, Sub() mop = t_sale_value.op_Sale_AW_Delete(Bo, A, Again))
        Assert.Null(mop)
        Assert.Single(Msgs)
        Assert.Equal(Again, LinkOf(Bo, A))
    End Sub

    Private Shared Function NewSale(ByVal S As Site, ByVal Qty As Integer, ByVal Price As Decimal, Optional ByVal D As Date = #3/5/2026#) As t_sale_value
        Dim SV As t_sale_value = SaleOf(S.B, S.Cu, S.CF, 2302, D, Qty, Price)
        SV.f_Program_ID = S.Program_ID
        SV.f_Product_ID = S.Product_ID
        SV.f_PS_ID = S.PS_ID
        SV.f_Item_ID = S.Item_ID
        SV.f_IV_ID = S.IV_ID
        SV.f_Currency = 1
        SV.f_Payed = 0
        SV.Insert()
        Return SV
    End Function

    Private Shared Sub Invoice(ByVal S As Site, ByVal SV As t_sale_value, ByVal Qty As Decimal)
        Dim CI As New t_Cu_Invoice
        CI.f_Bu_ID = S.B.ID
        CI.f_Company_ID = S.Company_ID
        CI.f_Customer_ID = S.Cu
        CI.f_CF_ID = S.CF
        CI.f_CI_No = "INV" & Tag()
        CI.f_CI_Date = Today
        CI.f_CI_Money = Qty * SV.f_S_Price
        CI.ListOf_CII = New List(Of t_CII)
        Dim Line As New t_CII With {.f_Qty = Qty, .f_Price = SV.f_S_Price, .f_Money = CI.f_CI_Money, .f_TaxRate = 0.13D}
        Line.ListOf_SV_CII = New List(Of t_SV_CII) From {New t_SV_CII With {.f_SV_ID = SV.IDValue, .f_Qty = Qty, .f_Price = SV.f_S_Price, .f_TaxRate = 0.13D, .f_Money = CI.f_CI_Money}}
        CI.ListOf_CII.Add(Line)
        Assert.NotNull(CI.op_Customer_Invoice_Insert())
    End Sub

    Private Shared Function Count(ByVal SQL As String) As Integer
        Return CInt(DC.GetRow("Select Count(*) As N " & SQL)("N"))
    End Function

    ''' <summary>
    ''' A new customer of the current company is stored with its names and logo (a JPEG read back as
    ''' an image), and joins the company's customers.
    ''' </summary>
    <Fact>
    Public Sub a_new_customer_is_stored_with_its_logo()
        Dim S As Site = NewSite()
        Dim Logo As New Drawing.Bitmap(16, 8)
        Dim C As Customer = Nothing
        Dim Msgs As List(Of String) = Answering(DialogResult.OK, Sub() C = ERP_RALDATEC.RALDATEC.Customer_New("Wiper " & S.T, "雨刮厂" & S.T, "www.x.cn", "新客户", Logo))
        Assert.Empty(Msgs)
        Assert.NotNull(C)
        Dim R As DataRow = DC.GetRow("Select * From Customer Where Customer_ID=" & C.ID)
        Assert.Equal("雨刮厂" & S.T, R("Customer_Chinese_Name"))
        Assert.Equal("Wiper " & S.T, R("Customer_English_Name"))
        Assert.Equal(S.Company_ID, CInt(R("Company_ID")))
        Dim Img As Drawing.Image = AA.ImageFromBytes(R("Customer_Logo"))
        Assert.Equal(16, Img.Width)
        Dim Cs As CustomerSet = ERP_RALDATEC.RALDATEC.Customers
        Assert.Contains(C, Enumerable.Range(1, Cs.Count).Select(Function(i) Cs(i)))
    End Sub

    ''' <summary>
    ''' The entries of a shipment sheet (657) become 2302 sales priced from the facility's contract
    ''' (price 10 without tax, rate 0.13), each linked to its entry; running the sheet again adds none.
    ''' </summary>
    <Fact>
    Public Sub a_shipment_becomes_sales_priced_from_the_contract()
        Dim S As Site = NewSite(Ac_Book_Type.成品帐)
        Dim Bo As Ac_Book = S.Books(Ac_Book_Type.成品帐)
        DC.Insert("Cu_Pr", "CF_ID,Product_ID,PS_ID,Price,TaxRate,ContractPriceIncludeTax,Currency,EffectiveDate,ExpireDate",
                  New Object() {S.CF, S.Product_ID, S.PS_ID, 10D, 0.13D, 0, 1, #1/1/2026#, #1/1/2027#}, "CPR_ID")
        Dim SID As Long = DC.Insert("Account_Sheet", "IO,Date,Entity,Entity_Name,Title,Ac_Book_ID,Bu_ID,NeedToSpecifyProgram,Delivery_ID",
                                    New Object() {-1, #3/5/2026#, S.CF, "工厂" & S.T, 657, Bo.ID, S.B.ID, False, 0}, "SID")
        Dim A1 As Long = Entry(S, Bo, #3/5/2026#, 657, -1, -30D, SID)
        Dim A2 As Long = Entry(S, Bo, #3/5/2026#, 657, -1, -20D, SID)
        Dim Sheet As New t_Account_Sheet(DC.GetRow("Select * From Account_Sheet Where SID=" & SID))

        Dim mop As Op = Nothing
        Assert.Empty(Answering(DialogResult.OK, Sub() mop = t_sale_value.op_Sale_EXW(Sheet)))
        Assert.NotNull(mop)
        Dim SV1 As New t_sale_value(LinkOf(Bo, A1))
        Dim SV2 As New t_sale_value(LinkOf(Bo, A2))
        Assert.Equal(30, SV1.f_S_Qty)
        Assert.Equal(20, SV2.f_S_Qty)
        Assert.Equal(2302L, SV1.f_Ac_Title_ID)
        Assert.Equal(10D, SV1.f_S_Price)
        Assert.Equal(300D, SV1.f_S_Value)
        Assert.Equal(339D, SV1.f_S_ValuePlusTax)
        Assert.Equal(S.Program_ID, SV1.f_Program_ID)
        Assert.Equal(SID, SV2.f_SID)

        t_sale_value.op_Sale_EXW(Sheet)
        Assert.Equal(2, Count("From Sale_Value Where Bu_ID=" & S.B.ID))
    End Sub

    ''' <summary>
    ''' The contract that prices a sale (Update_Price_Value_By_Contract): the one of the sale's version
    ''' before a product-wide one, only while in force on the sale date; a price with tax included is
    ''' turned into the price without tax; with no contract the sale keeps its price.
    ''' </summary>
    <Fact>
    Public Sub The_contract_of_the_version_in_force_on_the_sale_date_prices_the_sale()
        Dim S As Site = NewSite()
        Dim SV As New t_sale_value With {.f_CF_ID = S.CF, .f_Product_ID = S.Product_ID, .f_PS_ID = S.PS_ID, .f_S_Date = #3/5/2026#, .f_S_Qty = 4, .f_S_Price = 7D}
        SV.Update_Price_Value_By_Contract()
        Assert.Equal(7D, SV.f_S_Price)

        DC.Insert("Cu_Pr", "CF_ID,Product_ID,PS_ID,Price,TaxRate,ContractPriceIncludeTax,EffectiveDate,ExpireDate",
                  New Object() {S.CF, S.Product_ID, 0, 20D, 0.13D, 0, #1/1/2026#, #1/1/2027#}, "CPR_ID")
        DC.Insert("Cu_Pr", "CF_ID,Product_ID,PS_ID,Price,TaxRate,ContractPriceIncludeTax,EffectiveDate,ExpireDate",
                  New Object() {S.CF, S.Product_ID, S.PS_ID, 30D, 0.13D, 0, #1/1/2025#, #1/1/2026#}, "CPR_ID")
        SV.Update_Price_Value_By_Contract()
        Assert.Equal(20D, SV.f_S_Price)
        Assert.Equal(80D, SV.f_S_Value)

        DC.Insert("Cu_Pr", "CF_ID,Product_ID,PS_ID,Price,TaxRate,ContractPriceIncludeTax,EffectiveDate,ExpireDate",
                  New Object() {S.CF, S.Product_ID, S.PS_ID, 11.3D, 0.13D, 1, #2/1/2026#, #1/1/2027#}, "CPR_ID")
        SV.Update_Price_Value_By_Contract()
        Assert.Equal(10D, Math.Round(SV.f_S_Price, 6))
        Assert.Equal(45.2D, Math.Round(SV.f_S_ValuePlusTax, 6))
    End Sub

    ''' <summary>
    ''' Goods issued to another unit (657) become 2301 sales, a revaluation increase (670) a negative
    ''' 2349 line, other entries none; a consignment draw (671) becomes a 2304 sale.
    ''' </summary>
    <Fact>
    Public Sub transfers_and_consignment_draws_become_sales()
        Dim S As Site = NewSite(Ac_Book_Type.成品帐, Ac_Book_Type.成品寄存客户帐)
        Dim Bo As Ac_Book = S.Books(Ac_Book_Type.成品帐)
        Dim Out As Long = Entry(S, Bo, #3/5/2026#, 657, -1, -12D, 1)
        Dim Rev As Long = Entry(S, Bo, #3/6/2026#, 670, 1, 3D, 2)
        Dim Other As Long = Entry(S, Bo, #3/7/2026#, 601, 1, 5D, 3)
        Dim mop As Op = Nothing
        Assert.Empty(Answering(DialogResult.OK, Sub() mop = t_sale_value.op_Sale_Bu(S.B, Rows(Bo, Out, Rev, Other))))
        Assert.NotNull(mop)
        Dim SO As New t_sale_value(LinkOf(Bo, Out))
        Assert.Equal(CLng(Ac_Title.Title_No.收货), SO.f_Ac_Title_ID)
        Assert.Equal(1, SO.f_Ac_IO)
        Assert.Equal(12, SO.f_S_Qty)
        Assert.Equal(S.Cu, SO.f_Customer_ID)
        Dim SR As New t_sale_value(LinkOf(Bo, Rev))
        Assert.Equal(2349L, SR.f_Ac_Title_ID)
        Assert.Equal(-1, SR.f_Ac_IO)
        Assert.Equal(0L, LinkOf(Bo, Other))

        Dim Dep As Ac_Book = S.Books(Ac_Book_Type.成品寄存客户帐)
        Dim Draw As Long = Entry(S, Dep, #3/8/2026#, 671, -1, -9D, 4)
        Assert.Empty(Answering(DialogResult.OK, Sub() mop = t_sale_value.op_Sale_Deposit(S.B, Rows(Dep, Draw))))
        Dim SD As New t_sale_value(LinkOf(Dep, Draw))
        Assert.Equal(2304L, SD.f_Ac_Title_ID)
        Assert.Equal(9, SD.f_S_Qty)
    End Sub

    ''' <summary>
    ''' Deleting sales (after the user confirms) frees their ledger entries; a reconciled sale stops the
    ''' whole request.
    ''' </summary>
    <Fact>
    Public Sub deleting_sales_frees_their_entries_and_spares_reconciled_ones()
        Dim S As Site = NewSite(Ac_Book_Type.在外仓库帐)
        Dim Bo As Ac_Book = S.Books(Ac_Book_Type.在外仓库帐)
        Dim A1 As Long = Entry(S, Bo, #3/5/2026#, 802, -1, -4D, 1)
        Dim A2 As Long = Entry(S, Bo, #3/6/2026#, 802, -1, -6D, 2)
        t_sale_value.op_Sale_AW(S.B, Rows(Bo, A1, A2))
        Dim S1 As Long = LinkOf(Bo, A1), S2 As Long = LinkOf(Bo, A2)
        Assert.True(S1 > 0 AndAlso S2 > 0)

        t_sale_value.Check_Sale_Value(New List(Of Long) From {S2})
        Dim mop As Op = Nothing
        Dim Msgs As List(Of String) = Answering(DialogResult.Yes, Sub() mop = t_sale_value.op_Sale_Delete(New ArrayList From {S1, S2}))
        Assert.Null(mop)
        Assert.Equal(2, Msgs.Count)
        Assert.Equal(S1, LinkOf(Bo, A1))

        Answering(DialogResult.Yes, Sub() mop = t_sale_value.op_Sale_Delete(New ArrayList From {S1}))
        Assert.NotNull(mop)
        Assert.Equal(0L, LinkOf(Bo, A1))
        Assert.Equal(0, Count("From Sale_Value Where SV_ID=" & S1))
        Assert.Equal(S2, LinkOf(Bo, A2))
    End Sub

    ''' <summary>
    ''' Deleting an invoiced sale moves its invoice links to the open sales of the same facility, version
    ''' and price, oldest first, and leaves their invoice status right.
    ''' </summary>
    <Fact>
    Public Sub an_invoiced_sale_hands_its_invoice_to_open_sales_before_it_goes()
        Dim S As Site = NewSite()
        Dim Gone As t_sale_value = NewSale(S, 10, 5D, #3/1/2026#)
        Dim Old As t_sale_value = NewSale(S, 4, 5D, #3/2/2026#)
        Dim Young As t_sale_value = NewSale(S, 8, 5D, #3/3/2026#)
        NewSale(S, 20, 6D, #3/1/2026#)
        Invoice(S, Gone, 10D)
        Dim G As New t_sale_value(Gone.IDValue)
        Assert.Equal(CByte(2), G.f_S_Invoice)

        Assert.Empty(Answering(DialogResult.OK, Sub() G.Force_Delete_OF_Ac_Sale()))
        Assert.Equal(0, Count("From Sale_Value Where SV_ID=" & Gone.IDValue))
        Assert.Equal(4D, CDec(DC.GetRow("Select Sum(Qty) As Q From SV_CII Where SV_ID=" & Old.IDValue)("Q")))
        Assert.Equal(6D, CDec(DC.GetRow("Select Sum(Qty) As Q From SV_CII Where SV_ID=" & Young.IDValue)("Q")))
        Assert.Equal(CByte(2), New t_sale_value(Old.IDValue).f_S_Invoice)
        Assert.Equal(CByte(1), New t_sale_value(Young.IDValue).f_S_Invoice)
    End Sub

    ''' <summary>
    ''' The settlement list of the unit holds the sale lines of the facility's products with their
    ''' program, part number, version and whether they are fully invoiced, narrowed by the filter words.
    ''' </summary>
    <Fact>
    Public Sub the_settlement_list_shows_sales_with_their_invoiced_flag()
        Dim S As Site = NewSite()
        DC.ExecuteNonQuery("CREATE TABLE [dbo].[" & S.B.Account_Sheet_Table & "] ([SID] [bigint] IDENTITY(1,1) NOT NULL, [Date] [datetime] NULL, [Title] [int] NULL, [Bu_ID] [int] NULL)")
        Dim SID As Long = DC.Insert(S.B.Account_Sheet_Table, "Date,Title,Bu_ID", New Object() {#3/5/2026#, 802, S.B.ID}, "SID")
        Dim A As t_sale_value = NewSale(S, 10, 5D)
        Dim B2 As t_sale_value = NewSale(S, 3, 5D)
        For Each X As t_sale_value In {A, B2}
            DC.ExecuteNonQuery("Update Sale_Value Set SID=" & SID & " Where SV_ID=" & X.IDValue)
        Next
        Invoice(S, A, 10D)

        Dim L As DataTable = New t_sale_value().Get_Customer_Settle(S.B, "YG" & S.T, DateOption.不限)
        Assert.Equal(2, L.Rows.Count)
        Dim RA As DataRow = L.Select("SV_ID=" & A.IDValue)(0)
        Assert.True(CBool(RA("开票")))
        Assert.False(CBool(L.Select("SV_ID=" & B2.IDValue)(0)("开票")))
        Assert.Equal("PM" & S.T, RA("项目代码"))
        Assert.Equal(0, New t_sale_value().Get_Customer_Settle(S.B, "YG" & S.T & " 没有", DateOption.不限).Rows.Count)

        ' A date range keeps the sales of those dates only.
        Dim Now1 As t_sale_value = NewSale(S, 2, 5D, Today)
        DC.ExecuteNonQuery("Update Sale_Value Set SID=" & SID & " Where SV_ID=" & Now1.IDValue)
        Dim M As DataTable = New t_sale_value().Get_Customer_Settle(S.B, "YG" & S.T, DateOption.本月)
        Assert.Equal(1, M.Rows.Count)
        Assert.Equal(CLng(Now1.IDValue), CLng(M.Rows(0)("SV_ID")))
    End Sub

    ''' <summary>
    ''' Old sales marked invoiced go from 0 to 2 and marking them not invoiced takes 2 back to 0;
    ''' partly invoiced ones are left alone both ways.
    ''' </summary>
    <Fact>
    Public Sub old_sales_are_marked_invoiced_and_back()
        Dim S As Site = NewSite()
        Dim Fresh As t_sale_value = NewSale(S, 10, 5D)
        Dim Part As t_sale_value = NewSale(S, 10, 5D)
        Invoice(S, Part, 4D)
        Dim L As New List(Of Long) From {Fresh.IDValue, Part.IDValue}

        Assert.NotNull(t_sale_value.op_Sale_Invoiced_Ini_Yes(L))
        Assert.Equal(CByte(2), New t_sale_value(Fresh.IDValue).f_S_Invoice)
        Assert.Equal(CByte(1), New t_sale_value(Part.IDValue).f_S_Invoice)

        Assert.NotNull(t_sale_value.op_Sale_Invoiced_Ini_NO(L))
        Assert.Equal(CByte(0), New t_sale_value(Fresh.IDValue).f_S_Invoice)
        Assert.Equal(CByte(1), New t_sale_value(Part.IDValue).f_S_Invoice)
    End Sub

    ''' <summary>
    ''' The sales of a facility open for payment in a currency show what is left to pay after the
    ''' payments linked to them; fully paid ones and other currencies are not listed.
    ''' </summary>
    <Fact>
    Public Sub sales_open_for_payment_show_what_is_left_to_pay()
        Dim S As Site = NewSite()
        Dim A As t_sale_value = NewSale(S, 10, 5D)
        Dim Paid As t_sale_value = NewSale(S, 2, 5D)
        Dim Euro As t_sale_value = NewSale(S, 2, 5D)
        DC.ExecuteNonQuery("Update Sale_Value Set Payed=2 Where SV_ID=" & Paid.IDValue)
        DC.ExecuteNonQuery("Update Sale_Value Set Currency=2 Where SV_ID=" & Euro.IDValue)
        Dim CP_ID As Long = DC.Insert("Cu_Pay", "Bu_ID,Customer_ID,CF_ID,Pay_Date,Pay_Money,Currency", New Object() {S.B.ID, S.Cu, S.CF, Today, 20D, 1}, "CP_ID")
        Dim SVP_ID As Long = DC.Insert("SV_Pay", "SV_ID,CP_ID,Money", New Object() {A.IDValue, CP_ID, 20D}, "SVP_ID")

        Dim L As DataTable = t_sale_value._Sale_Get_Not_Complete_Payed(S.B.ID, S.CF, 1)
        Assert.Equal(1, L.Rows.Count)
        Assert.Equal(30D, CDec(L.Rows(0)("未付金额")))
        ' For that payment itself, its own 20 still counts as open and the line shows as paid by it.
        Dim E As DataTable = t_sale_value._Sale_Get_Not_Complete_Payed_Edit(S.B.ID, CP_ID)
        Dim R As DataRow = E.Select("SV_ID=" & A.IDValue)(0)
        Assert.Equal(50D, CDec(R("未付金额")))
        Assert.True(CBool(R("支付")))
    End Sub

    ''' <summary>
    ''' The yearly summaries count the sales of programs the user manages: per facility and month, per
    ''' facility and product, and per program and month (amounts signed); someone else sees none.
    ''' </summary>
    <Fact>
    Public Sub yearly_summaries_cover_the_users_programs()
        Dim S As Site = NewSite()
        Dim HR As Integer = CInt(DC.Insert("HR", "HR_Name", New Object() {"经理" & S.T}, "HR_ID"))
        ERP_RALDATEC.theRole = New Role With {.HR_ID = HR, .HR_Name = "经理" & S.T}
        DC.ExecuteNonQuery("Update Program Set Manager=" & HR & " Where Program_ID=" & S.Program_ID)
        NewSale(S, 10, 5D, #1/10/2026#)
        NewSale(S, 4, 5D, #3/10/2026#)
        Dim Back As t_sale_value = NewSale(S, 2, 5D, #3/12/2026#)
        DC.ExecuteNonQuery("Update Sale_Value Set Ac_IO=-1 Where SV_ID=" & Back.IDValue)
        NewSale(S, 7, 5D, #3/10/2025#)

        Dim M As DataTable = t_sale_value._Sale_Sum_Get_Authorized_All_CF_Year_Month(S.B.ID, 2026)
        Assert.Equal(1, M.Rows.Count)
        Assert.Equal(10D, CDec(M.Rows(0)("1月销量")))
        Assert.Equal(6D, CDec(M.Rows(0)("3月销量")))
        Assert.Equal(16D, CDec(M.Rows(0)("2026年销量")))

        Dim P As DataTable = t_sale_value._Sale_Sum_Get_Authorized_All_CF_Product_Year(S.B.ID, 2026)
        Assert.Equal(80D, CDec(P.Rows(0)("金额")))
        Assert.Equal(5D, CDec(P.Rows(0)("均价")))

        Dim G As DataTable = t_sale_value._Sale_Sum_Get_Authorized_All_Program_Year(S.B.ID, 2026)
        Assert.Equal(50D, CDec(G.Rows(0)("1月金额")))
        Assert.Equal(10D, CDec(G.Rows(0)("3月金额")))
        Assert.Equal(60D, CDec(G.Rows(0)("2026年金额合计")))

        ERP_RALDATEC.theRole = New Role With {.HR_ID = HR + 100000, .HR_Name = "别人"}
        Assert.Equal(0, t_sale_value._Sale_Sum_Get_Authorized_All_CF_Year_Month(S.B.ID, 2026).Rows.Count)
    End Sub

    ''' <summary>
    ''' A sale whose ledger entry has been deleted from its book is listed; one whose entry is there
    ''' is not.
    ''' </summary>
    <Fact>
    Public Sub sales_whose_ledger_entry_is_gone_are_found()
        Dim S As Site = NewSite(Ac_Book_Type.在外仓库帐)
        Dim Bo As Ac_Book = S.Books(Ac_Book_Type.在外仓库帐)
        Dim Kept As Long = Entry(S, Bo, #3/5/2026#, 802, -1, -4D, 1)
        Dim Lost As Long = Entry(S, Bo, #3/6/2026#, 802, -1, -6D, 2)
        t_sale_value.op_Sale_AW(S.B, Rows(Bo, Kept, Lost))
        Dim SV_Lost As Long = LinkOf(Bo, Lost)
        DC.ExecuteNonQuery("Delete From " & Bo.Ac_Table & " Where Ac_ID=" & Lost)

        Dim L As DataTable = t_sale_value.Get_Company_Sale_WithoutAc_Err()
        Assert.Equal(1, L.Rows.Count)
        Assert.Equal(SV_Lost, CLng(L.Rows(0)("SV_ID")))
    End Sub

    ''' <summary>
    ''' A monthly plan header and its plan rows are stored and read back by header, a new row starting
    ''' not deleted and stamped; an edit of one column is saved.
    ''' </summary>
    <Fact>
    Public Sub plan_rows_are_kept_under_their_monthly_header()
        Dim S As Site = NewSite()
        Dim M As New t_Sale_Need_Plan_Month
        M.f_Company_ID = S.Company_ID
        M.f_Bu_ID = S.B.ID
        M.f_Plan_Year = 2026
        M.f_Plan_Month = 4
        M.f_Released = False
        M.Insert()
        Dim P As New t_Sale_Need_Plan
        P.Fill_All(M.IDValue, S.Product_ID, S.PS_ID, 100, 20, 30, 40, 110, 60, p_SP_Remark:="四月")
        P.Insert()

        Dim L As List(Of t_Sale_Need_Plan) = New t_Sale_Need_Plan().ListMe("SPM_ID", M.IDValue)
        Assert.Equal(1, L.Count)
        Assert.Equal(60L, L(0).f_PlanQty)
        Assert.False(L(0).f_Deleted)
        Assert.True(L(0).f_InsertTime > #1/1/2000#)
        Assert.Equal(S.B.ID, L(0).objSPM_ID.f_Bu_ID)

        L(0).f_PlanQty = 75
        L(0).Update(t_Sale_Need_Plan.en_Sale_Need_Plan.e_PlanQty)
        Assert.Equal(75L, New t_Sale_Need_Plan(L(0).IDValue).f_PlanQty)
    End Sub

    ''' <summary>
    ''' Goods on the way to a facility at the end of a day: 100 shipped on an open delivery less 40
    ''' received by then is 60; a receipt and a new shipment after the day do not change that figure.
    ''' </summary>
    <Fact>
    Public Sub goods_on_the_way_at_a_date_are_rolled_back_from_today()
        Dim S As Site = NewSite(Ac_Book_Type.成品帐, Ac_Book_Type.在外仓库帐)
        Dim Fg As Ac_Book = S.Books(Ac_Book_Type.成品帐)
        Dim SO As Ac_Book = S.Books(Ac_Book_Type.在外仓库帐)
        Dim Ship = Function(D As Date, Q As Decimal) As Long
                       Dim Dv As Long = DC.Insert("Account_Delivery", "Delivery_Date,Company_ID,Bu_ID,Done,CF_ID", New Object() {D, S.Company_ID, S.B.ID, False, S.CF}, "Delivery_ID")
                       Dim SID As Long = DC.Insert("Account_Sheet", "IO,Date,Entity,Title,Ac_Book_ID,Bu_ID,Delivery_ID", New Object() {-1, D, S.CF, 657, Fg.ID, S.B.ID, Dv}, "SID")
                       DC.Insert("Account_Delivery_Sheet", "Delivery_ID,CF_ID,Ac_Book_ID,Ac_Title_ID,SID", New Object() {Dv, S.CF, Fg.ID, 657, SID}, "ADS_ID")
                       Entry(S, Fg, D, 657, -1, Q, SID)
                       Return Dv
                   End Function
        Dim Receive = Sub(D As Date, Q As Decimal, Dv As Long)
                          Dim A As Long = Entry(S, SO, D, 801, 1, Q)
                          DC.ExecuteNonQuery("Update " & SO.Ac_Table & " Set Delivery_ID=" & Dv & " Where Ac_ID=" & A)
                      End Sub
        Dim D1 As Long = Ship(#3/1/2026#, 100D)
        Receive(#3/5/2026#, 40D, D1)
        Receive(#3/15/2026#, 30D, D1)
        Ship(#3/20/2026#, 50D)

        Dim L As DataTable = DC.GetTable(t_Sale_Need_Plan_Month.SQL_OnWay_V2(S.B, 2026, 3, 10), True)
        Dim R() As DataRow = L.Select("CF_ID=" & S.CF & " And PS_ID=" & S.PS_ID)
        Assert.Equal(1, R.Length)
        Assert.Equal(60D, CDec(R(0)("Qty")))
    End Sub

    ''' <summary>
    ''' frmCU_SVP opened for a payment lists the facility's unpaid sales in its currency and the
    ''' payment's links; ticking a sale links its unpaid amount (a line without product too), unticking a
    ''' linked one drops its link, an amount can be lowered, and saving (confirmed when the links do not add up
    ''' to the payment) stores the links and each sale's payment state.
    ''' </summary>
    <Fact>
    Public Sub a_payment_is_linked_to_the_sales_the_user_ticks()
        Dim S As Site = NewSite()
        DC.Insert("Bu_Customer", "Bu_ID,Customer_ID", New Object() {S.B.ID, S.Cu}, "")
        Dim A As t_sale_value = NewSale(S, 10, 5D)
        Dim B2 As t_sale_value = NewSale(S, 6, 5D)
        ' An opening balance line has no product.
        Dim Ini As t_sale_value = NewSale(S, 1, 40D)
        DC.ExecuteNonQuery("Update Sale_Value Set Ac_Title_ID=2300, Product_ID=Null, PS_ID=Null, Item_ID=Null, IV_ID=Null Where SV_ID=" & Ini.IDValue)
        Dim CP_ID As Long = DC.Insert("Cu_Pay", "Bu_ID,Customer_ID,CF_ID,Pay_Date,Pay_Money,Currency", New Object() {S.B.ID, S.Cu, S.CF, Today, 30D, 1}, "CP_ID")
        Dim SVP_ID As Long = DC.Insert("SV_Pay", "SV_ID,CP_ID,Money", New Object() {A.IDValue, CP_ID, 20D}, "SVP_ID")
        Dim C As t_sale_value = NewSale(S, 2, 5D)
        DC.Insert("SV_Pay", "SV_ID,CP_ID,Money", New Object() {C.IDValue, CP_ID, 10D}, "SVP_ID")

        Using F As New frmCU_SVP(CP_ID)
            F.Show()
            Application.DoEvents()
            Dim SVGrid As DataGridView = CType(F.Controls.Find("dgvSV", True)(0), DataGridView)
            Dim LinkGrid As DataGridView = CType(F.Controls.Find("dgvSVP", True)(0), DataGridView)
            Dim Links As DataTable = CType(LinkGrid.DataSource, DataTable)
            Assert.Equal(4, SVGrid.Rows.Count)
            Assert.Equal(2, Links.Rows.Count)
            Dim RowOf = Function(SV_ID As Long) SVGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) CLng(r.Cells("SV_ID").Value) = SV_ID)

            ' Tick the second sale: its unpaid 30 is linked.
            Dim RB As DataGridViewRow = RowOf(B2.IDValue)
            SVGrid.CurrentCell = RB.Cells("支付")
            RB.Cells("支付").Value = True
            Application.DoEvents()
            Assert.Equal(3, Links.Rows.Count)
            Assert.Equal(30D, CDec(Links.Select("SV_ID=" & B2.IDValue)(0)("金额")))

            ' Untick the first: its stored link goes.
            Dim RA As DataGridViewRow = RowOf(A.IDValue)
            SVGrid.CurrentCell = RA.Cells("支付")
            RA.Cells("支付").Value = False
            Application.DoEvents()
            Assert.Equal(2, Links.Rows.Count)
            Assert.Equal(SVP_ID, CLng(F.Deleted.Cast(Of Object).Single()))

            ' The opening balance line is linked under its title's name; unticked again, it goes.
            Dim RI As DataGridViewRow = RowOf(Ini.IDValue)
            SVGrid.CurrentCell = RI.Cells("支付")
            RI.Cells("支付").Value = True
            Application.DoEvents()
            Assert.Equal("销售初始化", Links.Select("SV_ID=" & Ini.IDValue)(0)("货物"))
            RI.Cells("支付").Value = False
            Application.DoEvents()
            Assert.Equal(2, Links.Rows.Count)

            ' The other stored link is lowered to 5; the links (35) then differ from the payment (30) and
            ' the user is asked whether to save anyway.
            Dim RC As DataGridViewRow = LinkGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) CLng(r.Cells("SV_ID").Value) = C.IDValue)
            RC.Cells("金额").Value = 5D
            Application.DoEvents()
            Dim Msgs As List(Of String) = Answering(DialogResult.Yes, Sub() CType(F.Controls.Find("btnSave", True)(0), Button).PerformClick())
            Assert.Single(Msgs)
            Assert.Equal(DialogResult.OK, F.DialogResult)
        End Using
        Dim Stored As DataTable = DC.GetTable("Select * From SV_Pay Where CP_ID=" & CP_ID, True)
        Assert.Equal(2, Stored.Rows.Count)
        Assert.Equal(30D, CDec(Stored.Select("SV_ID=" & B2.IDValue)(0)("Money")))
        Assert.Equal(5D, CDec(Stored.Select("SV_ID=" & C.IDValue)(0)("Money")))
        ' Paid in full, partly, and (its link gone) not at all.
        Assert.Equal(CByte(2), New t_sale_value(B2.IDValue).f_Payed)
        Assert.Equal(CByte(1), New t_sale_value(C.IDValue).f_Payed)
        Assert.Equal(CByte(0), New t_sale_value(A.IDValue).f_Payed)
    End Sub

    ''' <summary>
    ''' E4b: of a consignment book's entries only a draw (671) becomes a sale; goods put into it do not.
    ''' </summary>
    <Fact>
    Public Sub E4b_goods_put_into_consignment_do_not_become_a_sale()
        Dim S As Site = NewSite(Ac_Book_Type.成品寄存客户帐)
        Dim Dep As Ac_Book = S.Books(Ac_Book_Type.成品寄存客户帐)
        Dim Put As Long = Entry(S, Dep, #3/7/2026#, 670, 1, 9D, 3)
        Dim Draw As Long = Entry(S, Dep, #3/8/2026#, 671, -1, -4D, 4)
        Dim mop As Op = Nothing
        Assert.Empty(Answering(DialogResult.OK, Sub() mop = t_sale_value.op_Sale_Deposit(S.B, Rows(Dep, Put, Draw))))
        Assert.Equal(0L, LinkOf(Dep, Put))
        Assert.Equal(4, New t_sale_value(LinkOf(Dep, Draw)).f_S_Qty)
        Assert.Equal(1, Count("From Sale_Value Where Bu_ID=" & S.B.ID))
    End Sub

    ''' <summary>
    ''' E12b: the monthly quantities per facility and product count the sales of the user's programs only.
    ''' </summary>
    <Fact>
    Public Sub E12b_monthly_quantities_per_product_cover_the_users_programs_only()
        Dim S As Site = NewSite()
        Dim HR As Integer = CInt(DC.Insert("HR", "HR_Name", New Object() {"经理" & S.T}, "HR_ID"))
        ERP_RALDATEC.theRole = New Role With {.HR_ID = HR, .HR_Name = "经理" & S.T}
        DC.ExecuteNonQuery("Update Program Set Manager=" & HR & " Where Program_ID=" & S.Program_ID)
        NewSale(S, 10, 5D, #1/10/2026#)
        NewSale(S, 4, 5D, #3/10/2026#)

        Dim Q As DataTable = t_sale_value._Sale_Sum_Get_Authorized_All_CF_Product_Year_Month_Q(S.B.ID, 2026)
        Assert.Equal(1, Q.Rows.Count)
        Assert.Equal(10D, CDec(Q.Rows(0)("1月")))
        Assert.Equal(14D, CDec(Q.Rows(0)("2026年合计")))

        ERP_RALDATEC.theRole = New Role With {.HR_ID = HR + 100000, .HR_Name = "别人"}
        Assert.Equal(0, t_sale_value._Sale_Sum_Get_Authorized_All_CF_Product_Year_Month_Q(S.B.ID, 2026).Rows.Count)
    End Sub

    ''' <summary>
    ''' F3b: a unit with no outside-warehouse book still gets its goods on the way at a date: 100 shipped
    ''' before the day on an open delivery, while one shipped after it does not count.
    ''' </summary>
    <Fact>
    Public Sub F3b_goods_on_the_way_of_a_unit_without_an_outside_warehouse_book()
        Dim S As Site = NewSite(Ac_Book_Type.成品帐)
        Dim Fg As Ac_Book = S.Books(Ac_Book_Type.成品帐)
        For Each Sh As Object() In New Object()() {New Object() {#3/1/2026#, 100D}, New Object() {#3/20/2026#, 50D}}
            Dim Dv As Long = DC.Insert("Account_Delivery", "Delivery_Date,Company_ID,Bu_ID,Done,CF_ID", New Object() {Sh(0), S.Company_ID, S.B.ID, False, S.CF}, "Delivery_ID")
            Dim SID As Long = DC.Insert("Account_Sheet", "IO,Date,Entity,Title,Ac_Book_ID,Bu_ID,Delivery_ID", New Object() {-1, Sh(0), S.CF, 657, Fg.ID, S.B.ID, Dv}, "SID")
            DC.Insert("Account_Delivery_Sheet", "Delivery_ID,CF_ID,Ac_Book_ID,Ac_Title_ID,SID", New Object() {Dv, S.CF, Fg.ID, 657, SID}, "ADS_ID")
            Entry(S, Fg, CDate(Sh(0)), 657, -1, CDec(Sh(1)), SID)
        Next

        Dim L As DataTable = DC.GetTable(t_Sale_Need_Plan_Month.SQL_OnWay_V2(S.B, 2026, 3, 10), True)
        Dim R() As DataRow = L.Select("CF_ID=" & S.CF & " And PS_ID=" & S.PS_ID)
        Assert.Equal(1, R.Length)
        Assert.Equal(100D, CDec(R(0)("Qty")))
    End Sub
End Class
