''' <summary>
''' Sales jobs through the library's own classes, on a company, unit, facility and sales each
''' test makes in the stand-in database: reconcile sales, the list of sales open for invoicing,
''' customer payments against invoices (t_Cu_pay), and the normal/non-normal sale titles.
''' </summary>
Public Class SalesTests

    ''' <summary>
    ''' Makes a company and an enabled unit under it. It then rebuilds the group and sets the
    ''' current role. The unit is returned as that rebuilt group gives it, not as the inserted row.
    ''' </summary>
    Private Shared Function NewBu(ByVal Name As String) As Bu
        Dim C As Integer = AddCompany("", Name)
        Dim Bu_ID As Integer = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled", New Object() {"车间" & Name, C, True}, "Bu_ID"))
        LoadGroup(C)
        ' Every test that uses NewBu runs under the same role, HR_ID 1.
        ERP_RALDATEC.theRole = New Role With {.HR_ID = 1, .HR_Name = "销售测试"}
        Return ERP_RALDATEC.RALDATECGroup.GetBu(CLng(Bu_ID))
    End Function

    ''' <summary>
    ''' Unlike AddFacility, this leaves the customer without a company and the facility without a
    ''' warehouse. It hands the new Customer_ID back through the ByRef argument.
    ''' </summary>
    Private Shared Function NewFacility(ByVal Name As String, ByRef Customer_ID As Integer) As Integer
        Customer_ID = CInt(DC.Insert("Customer", "Customer_Chinese_Name,Customer_English_Name", New Object() {"客户" & Name, "Cu " & Name}, "Customer_ID"))
        ' The facility ID is not taken from an insert but computed as the table's current maximum
        ' plus 1000. Isnull turns the NULL of an empty table into 0, so the first ID is 1000.
        Dim CF_ID As Integer = CInt(DC.Isnull(DC.GetRow("Select Max(CF_ID) As M From Customer_Facility")("M"), 0)) + 1000
        ' The name goes into the SQL text through DC.Str_Y, while the two IDs are written in as
        ' plain numbers.
        DC.ExecuteNonQuery("Insert Into Customer_Facility (CF_ID, Customer_ID, CF_Chinese_Name) Values (" & CF_ID & ", " & Customer_ID & ", " & DC.Str_Y("工厂" & Name) & ")")
        Return CF_ID
    End Function

    ''' <summary>
    ''' Every sale made here has the title 主营业务收入 and today's date. Insert runs before returning, so
    ''' callers such as Check_Sale_Value and InvoiceOf can read IDValue.
    ''' </summary>
    Private Shared Function NewSale(ByVal B As Bu, ByVal Customer_ID As Integer, ByVal CF_ID As Integer, ByVal Qty As Integer, ByVal Price As Decimal, ByVal Remark As String) As t_sale_value
        ' SaleOf sets the value to Price × Qty and the value with tax to that × 1.13. For example,
        ' 10 at 5 gives 50 and 56.5.
        Dim SV As t_sale_value = SaleOf(B, Customer_ID, CF_ID, Ac_Title_SV.主营业务收入, Today, Qty, Price)
        SV.f_SV_Remark = Remark
        SV.Insert()
        Return SV
    End Function

    ''' <summary>
    ''' The invoice bills Qty at the sale's price plus 13%. For example, 4 at 2 gives 8, tax 1.04,
    ''' total 9.04. The insert's result must not be Nothing.
    ''' </summary>
    Private Shared Function NewInvoice(ByVal B As Bu, ByVal SV As t_sale_value, ByVal Qty As Decimal) As t_Cu_Invoice
        Dim CI As t_Cu_Invoice = InvoiceOf(B, SV, Qty, Today)
        Assert.NotNull(CI.op_Customer_Invoice_Insert())
        Return CI
    End Function

    <Fact>
    Public Sub unreconciled_sales_are_listed_by_filter_and_move_to_the_checked_list()
        DC.Ini(True)
        ' Tag gives eight hex characters. The next line shifts each digit 0–9 to a letter g–p (so
        ' "3f" becomes "jf"), leaving W with no digits at all.
        Dim T As String = Tag()
        ' Names and remarks without digits, so that a number in the filter can only match an ID.
        Dim W As String = New String(T.Select(Function(ch) If(Char.IsDigit(ch), ChrW(AscW("g"c) + AscW(ch) - AscW("0"c)), ch)).ToArray())
        Dim B As Bu = NewBu("对账" & W)
        Dim Cu As Integer
        Dim CF As Integer = NewFacility("对账" & W, Cu)
        ' Both sales share the unit, customer and facility. They differ only in quantity and in
        ' the remark's first character.
        Dim A As t_sale_value = NewSale(B, Cu, CF, 10, 5D, "甲" & W)
        Dim Other As t_sale_value = NewSale(B, Cu, CF, 3, 5D, "乙" & W)

        ' Every word of the filter must match; a number also matches the SV_ID.
        Dim L As DataTable = t_sale_value._Sale_Get_Authorized_To_Be_Checked(B.ID, DateOption.不限, "甲" & W, Cu, CF)
        Assert.Equal(1, L.Rows.Count)
        Assert.Equal(CLng(A.IDValue), CLng(L.Rows(0)("SV_ID")))
        ' An empty filter lists both sales while neither is checked.
        Assert.Equal(2, t_sale_value._Sale_Get_Authorized_To_Be_Checked(B.ID, DateOption.不限, "", Cu, CF).Rows.Count)
        Assert.Equal(1, t_sale_value._Sale_Get_Authorized_To_Be_Checked(B.ID, DateOption.不限, CStr(Other.IDValue), Cu, CF).Rows.Count)

        ' Checking moves A out of the to-be-checked list (2 rows become 1) and makes it the only
        ' row of the checked list.
        t_sale_value.Check_Sale_Value(New List(Of Long) From {A.IDValue})
        Assert.True(New t_sale_value(A.IDValue).f_Checked)
        Assert.Equal(1, t_sale_value._Sale_Get_Authorized_To_Be_Checked(B.ID, DateOption.不限, "", Cu, CF).Rows.Count)
        Dim Checked As DataTable = t_sale_value._Sale_Get_Authorized_Checked(B.ID, DateOption.不限, "", Cu, CF)
        Assert.Equal(1, Checked.Rows.Count)
        Assert.Equal(CLng(A.IDValue), CLng(Checked.Rows(0)("SV_ID")))
    End Sub

    <Fact>
    Public Sub a_partly_invoiced_sale_stays_open_for_invoicing()
        DC.Ini(True)
        Dim T As String = Tag()
        Dim B As Bu = NewBu("待开" & T)
        Dim Cu As Integer
        Dim CF As Integer = NewFacility("待开" & T, Cu)
        Dim SV As t_sale_value = NewSale(B, Cu, CF, 10, 2D, "")
        t_sale_value.Check_Sale_Value(New List(Of Long) From {SV.IDValue})
        ' Only 4 of the 10 units are invoiced, leaving 6 not yet invoiced.
        NewInvoice(B, SV, 4D)

        Dim L As DataTable = t_sale_value._Sale_Get_Not_Complete_Invoiced(B.ID, CF)
        Dim R() As DataRow = L.Select("SV_ID=" & SV.IDValue)
        Assert.Equal(1, R.Length)
    End Sub

    <Fact>
    Public Sub Payments_linked_to_an_invoice_set_what_it_has_been_paid()
        DC.Ini(True)
        Dim T As String = Tag()
        Dim B As Bu = NewBu("付款" & T)
        Dim Cu As Integer
        Dim CF As Integer = NewFacility("付款" & T, Cu)
        ' The invoice is for all 10 units at 10, so its total with tax is 113.
        Dim CI As t_Cu_Invoice = NewInvoice(B, NewSale(B, Cu, CF, 10, 10D, ""), 10D)
        ' The payment row is written straight into Cu_Pay for 200, more than the invoice total.
        Dim CP_ID As Long = DC.Insert("Cu_Pay", "Bu_ID,Customer_ID,CF_ID,Pay_Date,Pay_Money,Currency", New Object() {B.ID, Cu, CF, Today, 200D, 1}, "CP_ID")
        Dim Pay As New t_Cu_pay(CP_ID)

        Dim PI As New t_Cu_Pay_Invoice
        PI.Fill_All(CP_ID, CI.IDValue, 50D, "首付")
        ' The EditState of each link tells op_Associate_Pay_And_Invoice whether to insert, update
        ' or delete it.
        PI.EditState = VbEditState.Insert
        Assert.NotNull(t_Cu_pay.op_Associate_Pay_And_Invoice(Pay, New List(Of t_Cu_Pay_Invoice) From {PI}))
        Dim I1 As New t_Cu_Invoice(CI.IDValue)
        Assert.Equal(50D, I1.f_Payed_Money)
        ' With 50 of 113 paid, the pay status read back is 1.
        Assert.Equal(1, CInt(I1.GetValue(t_Cu_Invoice.c_Pay_Status)))

        Dim Rest As New t_Cu_Pay_Invoice(PI.IDValue)
        ' The same link is raised to the full 113, after which the status becomes 2.
        Rest.f_PI_Money = CI.f_CI_MoneyPlusTax
        Rest.EditState = VbEditState.Update
        t_Cu_pay.op_Associate_Pay_And_Invoice(Pay, New List(Of t_Cu_Pay_Invoice) From {Rest})
        Assert.Equal(2, CInt(New t_Cu_Invoice(CI.IDValue).GetValue(t_Cu_Invoice.c_Pay_Status)))
        Assert.Equal(1, New t_Cu_Invoice(CI.IDValue).Query_Who_Pay_Me().Rows.Count)

        Dim Gone As New t_Cu_Pay_Invoice(PI.IDValue)
        ' Deleting the only link returns the status to 0.
        Gone.EditState = VbEditState.Delete
        t_Cu_pay.op_Associate_Pay_And_Invoice(Pay, New List(Of t_Cu_Pay_Invoice) From {Gone})
        Assert.Equal(0, CInt(New t_Cu_Invoice(CI.IDValue).GetValue(t_Cu_Invoice.c_Pay_Status)))
    End Sub

    <Fact>
    Public Sub allowances_tooling_other_receipts_and_opening_balances_are_not_normal_sales()
        Dim SV As New t_sale_value
        ' Each of these four titles must fail IsNormalTitle and also appear in the SQL clause that
        ' excludes titles.
        For Each Title As Integer In New Integer() {2305, 2349, 2351, 2399}
            SV.f_Ac_Title_ID = Title
            Assert.False(SV.IsNormalTitle())
            Assert.Contains(CStr(Title), t_sale_value.SQL_No_NotNormal_Title())
        Next
        SV.f_Ac_Title_ID = Ac_Title_SV.主营业务收入
        Assert.True(SV.IsNormalTitle())
        ' With an alias, the clause is prefixed by it, as "X.Ac_Title_ID".
        Assert.StartsWith(" Not X.Ac_Title_ID In (", t_sale_value.SQL_No_NotNormal_Title("X"))
    End Sub

    <Fact>
    Public Sub Letters_typed_in_a_sales_quantity_box_are_reported_and_not_taken()
        Dim SV As New t_sale_value
        SV.f_S_Qty = 5
        SV.Add_ControlPair(t_sale_value.en_Sale_Value.e_S_Qty, New TextBox With {.Text = "十个"})
        ' "十个" cannot become a quantity, so filling from the control throws and the earlier 5 is
        ' kept.
        Assert.ThrowsAny(Of Exception)(Sub() SV.Fill_Object_By_Control())
        Assert.Equal(5, SV.f_S_Qty)
    End Sub

    <Fact>
    Public Sub Sale_sums_take_a_return_off_the_total_with_tax_as_off_the_others()
        DC.Ini(True)
        Dim T As String = Tag()
        Dim B As Bu = NewBu("退货" & T)
        Dim Cu As Integer
        Dim CF As Integer = NewFacility("退货" & T, Cu)
        Dim A As t_sale_value = NewSale(B, Cu, CF, 10, 5D, "")
        Dim Back As t_sale_value = NewSale(B, Cu, CF, 2, 5D, "")
        ' Setting Ac_IO to −1 directly in the table turns Back into a return.
        DC.ExecuteNonQuery("Update Sale_Value Set Ac_IO=-1 Where SV_ID=" & Back.IDValue)
        Dim C As New Customer(Cu)

        ' 10 sold and 2 returned at 5 (13% tax): 8 units, 40, and 45.2 with tax.
        Dim R As DataRow = t_sale_value._Sale_Get_Authorized_To_Be_Checked_Sum(B.ID, DateOption.不限, "", C, CF).Rows(0)
        ' These are the sale minus the return: 10 − 2, 50 − 10, and 56.5 − 11.3. The sum with tax
        ' is rounded because × 1.13 can carry more decimals.
        Assert.Equal(8D, CDec(R("数量合计")))
        Assert.Equal(40D, CDec(R("金额合计")))
        Assert.Equal(45.2D, Math.Round(CDec(R("含税金额合计")), 2))
        ' Once both sales are checked, the checked sums show the same subtraction.
        t_sale_value.Check_Sale_Value(New List(Of Long) From {A.IDValue, Back.IDValue})
        R = t_sale_value._Sale_Get_Authorized_Checked_Sum(B.ID, DateOption.不限, "", C, CF).Rows(0)
        Assert.Equal(40D, CDec(R("金额合计")))
        Assert.Equal(45.2D, Math.Round(CDec(R("含税金额合计")), 2))
    End Sub
End Class
