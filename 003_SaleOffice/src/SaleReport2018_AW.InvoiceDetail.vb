' Builds the SQL behind the drill-down tables of a sales report and shows the results in the
' detail grid. Each GetDetail_ function assembles one query by concatenating text. The query is
' filtered by customer facility (CF_ID), often by product spec (PS_ID), by the current iBu or
' iBook, and by a date window from Get_SD and Get_ED. It runs through DataControl.DC.GetTable.
' Each ShowDetail_ sub binds such a table to fgDetail, applies number formats and calls
' FormatDetailCommon. Get_CF_CC supplies the leading constant columns that nearly every select
' starts with.
Imports C1.Win.C1FlexGrid
Imports C1_Common
Imports DataControl
Partial Public Class SaleReport2018_AW
#Region "发票-未开票数量-月度"
    ''' <summary>
    ''' Returns SQL text without running it. For each CF_ID/PS_ID pair with sales on title 2350
    ''' before ED, the result is sold quantity and value minus the quantity and value invoiced on
    ''' invoices also dated before ED.
    ''' </summary>
    Public Function SQL_Not_Invoiced_Refund_Qty(ByVal Y As Integer, ByVal M As Integer) As String
        Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)
        '销售发生金额
        Dim SV As String = "Select "
        ' Ac_IO carries the sign of each row. When S_ValuePlusTax is null, the value falls back to
        ' quantity times the price list price. For example, S_Qty 10, Ac_IO -1 and Pr 5 give -50.
        SV &= "CF_ID, PS_ID, Sum(S_Qty*Ac_IO) As SV_Qty, Sum(Isnull(S_ValuePlusTax*Ac_IO, Ac_IO*S_Qty*X.Pr)) As SV_Value "
        SV &= " From Sale_Value "
        ' Pr is the highest PricePlusTax per facility and product, or the highest BackupPlusTax
        ' when every PricePlusTax is null. The left join keeps unpriced sales, whose null value
        ' Sum then ignores.
        SV &= " Left Join (Select CF_ID As CF, Product_ID As P, isnull(max(PricePlusTax),max(BackupPlusTax)) As Pr From Cu_Pr where Not Product_ID=0 Group by CF_id, Product_ID) As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        SV &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SV &= " And Sale_Value.Ac_Title_ID=" & 2350
        ' ED is an exclusive upper bound. The Date is turned into text by VB string conversion, so
        ' its format follows the current culture.
        SV &= " And S_Date <'" & ED & "' "
        SV &= " And CF_ID>0 And PS_ID>0 "
        SV &= " Group By CF_ID,PS_ID "

        Dim S As String = " Select "
        ' Invoiced value grosses up net money by the line tax rate: Money 100 with TaxRate 0.13
        ' gives 113. A null TaxRate makes the product null, and Sum skips it.
        S &= " Sale_Value.CF_ID, Sale_Value.PS_ID, Sum(SV_Cii.Qty) As Invoiced_Qty, Sum(SV_Cii.Money*(1+CII.TaxRate)) As Invoiced_Value "
        S &= " From Sale_Value "
        S &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        S &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        S &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        S &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        S &= " And Sale_Value.Ac_Title_ID=" & 2350
        S &= " And Sale_Value.S_Date <'" & ED & "' "
        S &= " And Sale_Value.CF_ID>0 And Sale_Value.PS_ID>0 "
        ' Invoices dated on or after ED are excluded even when the sale is earlier, so those sales
        ' still count as not invoiced.
        S &= " And CU_Invoice.CI_Date <'" & ED & "' "
        S &= " Group By Sale_Value.CF_ID, Sale_Value.PS_ID "

        Dim Sql As String = ""
        ' SV drives the result, so only pairs with sales appear. Pairs never invoiced get a null
        ' Invoiced side, turned into 0 here. For example, SV_Qty 100 and Invoiced_Qty 60 give 40.
        Sql &= "Select SV.Cf_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty, Isnull(SV_Value,0)-isnull(Invoiced_Value,0) As Value "
        Sql &= " From (" & SV & ") As SV "
        Sql &= " Left Join (" & S & ") As Invoiced "
        Sql &= " On SV.CF_ID=Invoiced.CF_ID And Sv.PS_ID = Invoiced.PS_ID "

        Return Sql
    End Function

    ''' <summary>
    ''' Lists invoice lines of this Bu in the window for one facility and spec, leaving out CI_Type
    ''' 4. It also leaves out any line linked to a sale on titles 2305, 2349, 2351 or 2399 for that
    ''' facility. GetDetail_InvoicedNormalNotQty returns exactly those linked lines.
    ''' </summary>
    Public Function GetDetail_InvoicedNormalQty(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SV_CII_Sql As String = "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID " _
                                & "where Sale_value.Ac_Title_ID in (2305,2349,2351,2399) And CF_ID = " & CF_ID
        Dim Sql As String = ""
        ' The temp table is dropped first when it exists, so a second call on the same connection
        ' does not fail on Select Into.
        Sql &= "" & " if object_id('tempdb..#temp_SVCII') is not null " _
                & " drop table #temp_SVCII ; " _
                & " Select * Into #temp_SVCII From (" & SV_CII_Sql & ") As X; " _
                & " Select " & Get_CF_CC(CF_ID) & ""
        Sql &= " Cu_Invoice.CI_Date As 开票日期, CI_No As 发票号码, " _
        & " CII.Qty As 开票数量,isnull(CII.TaxRate,0) As 税率, (1+ isnull(CII.TaxRate,0))*CII.Price As 含税单价, MoneyPlusTax As 含税金额 "
        Sql &= " From Cu_Invoice "
        Sql &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        ' The left join, together with "X.CII_ID is null" below, works as an anti-join: only lines
        ' with no entry in the linked set survive.
        Sql &= " Left Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        Sql &= " Where "
        Sql &= " Cu_Invoice.Bu_ID=" & iBu.ID
        ' The window is half-open, from Get_SD() inclusive to Get_ED() exclusive.
        Sql &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        Sql &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        Sql &= " And Not Cu_Invoice.CI_Type=4 "
        Sql &= " And X.CII_ID is null "
        Return DataControl.DC.GetTable(Sql, True)
    End Function
    ''' <summary>
    ''' Mirrors GetDetail_InvoicedNormalQty but uses an inner join on the temp table, so it keeps
    ''' only the lines linked to the listed sale titles. It adds CII_ID and the remark, and sorts by
    ''' line id.
    ''' </summary>
    Public Function GetDetail_InvoicedNormalNotQty(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SV_CII_Sql As String = "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID " _
            & "where Sale_value.Ac_Title_ID in (2305,2349,2351,2399) And CF_ID = " & CF_ID
        Dim Sql As String = ""
        Sql &= "" & " if object_id('tempdb..#temp_SVCII') is not null " _
                & " drop table #temp_SVCII ; " _
                & " Select * Into #temp_SVCII From (" & SV_CII_Sql & ") As X; " _
                & " Select " & Get_CF_CC(CF_ID) & ""

        Sql &= " CII.CII_ID, Cu_Invoice.CI_Date As 开票日期, CI_No As 发票号码, MoneyPlusTax As 含税金额,Ci_Remark As 备注 "
        Sql &= " From Cu_Invoice "
        Sql &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        Sql &= " Inner Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        Sql &= " Where "
        Sql &= " Cu_Invoice.Bu_ID=" & iBu.ID
        Sql &= " And Cu_Invoice.CI_Date>= '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        Sql &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        Sql &= " And Not Cu_Invoice.CI_Type=4 "
        Sql &= " Order By CII.CII_ID "
        Return DataControl.DC.GetTable(Sql, True)
    End Function
    ''' <summary>
    ''' Fetches the not-invoiced breakdown for one pair and rebinds the detail grid, clearing the
    ''' old source first.
    ''' </summary>
    Public Sub ShowDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim DT As DataTable = GetDetail_NotInvoiced(CF_ID, PS_ID)
        fgDetail.DataSource = Nothing
        fgDetail.DataSource = DT
        CCommon.cfg_Hide_Columns_Empty(fgData, "生产基地,SV_ID")
        CCommon.cfg_Format_Columns(fgData, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
        FormatDetailCommon()
    End Sub

    Public Function GetDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        ' Uses the report's current Ye and Mo as the period.
        Return DataControl.DC.GetTable(SQL_Not_Invoiced_Qty_Detail(Ye, Mo, CF_ID, PS_ID), True)
    End Function
#End Region
#Region "蓝冲 - 未支付金额明细"
    ''' <summary>
    ''' Shows invoices still unpaid at the start of the period for one facility.
    ''' </summary>
    Public Sub ShowDetail_NotPayLM(ByVal CF_ID As Integer)
        Dim DT As DataTable = GetDetail_NotPayLM(CF_ID)
        fgDetail.DataSource = DT
        CCommon.cfg_Format_Columns(fgData, "金额,未支付金额", "###,###,###,###,###,##0.##")
        FormatDetailCommon()
    End Sub
    ''' <summary>
    ''' Outstanding amount is invoice total minus payments dated before SD, with both invoice and
    ''' payment cutoffs at SD. For example, an invoice of 1000 with 300 paid before SD shows 700.
    ''' </summary>
    Public Function GetDetail_NotPayLM(ByVal CF_ID As Integer) As DataTable
        '发票已经支付金额
        Dim SD As Date = Get_SD()
        Dim Cu_Pay As String = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        Cu_Pay &= " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        Cu_Pay &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        Cu_Pay &= " Where Cu_Invoice.CF_ID=" & CF_ID
        Cu_Pay &= " And Cu_Pay.Pay_Date<'" & SD & "' "
        Cu_Pay &= " Group By Cu_Pay_Invoice.CI_ID "

        Dim S As String = "Select " & Get_CF_CC(CF_ID) & "CI_Date As 发票日期, CI_No As 号码,  CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额 From Cu_Invoice "
        S &= " Left Join (" & Cu_Pay & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        S &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & SD & "' "
        ' Fully settled invoices are dropped. Over-paid invoices (negative remainder) are kept,
        ' because only exactly zero is filtered.
        S &= " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "
        Return DataControl.DC.GetTable(S, True)
    End Function
#End Region

#Region "发票"
    Public Sub ShowDetail_Invoiced(ByVal CF_ID As Integer)
        Dim DT As DataTable = GetDetail_Invoiced(CF_ID)
        fgDetail.DataSource = Nothing
        fgDetail.DataSource = DT
        CCommon.cfg_Format_Columns(fgData, "金额", "###,###,###,###,###,##0.##")
        FormatDetailCommon()
    End Sub
    ''' <summary>
    ''' Lists the invoice headers of this Bu for one facility in the current window, with CI_Type 4
    ''' excluded as in the line-level queries.
    ''' </summary>
    Public Function GetDetail_Invoiced(ByVal CF_ID As Integer) As DataTable
        Dim Sql As String = ""
        Sql &= "Select " & Get_CF_CC(CF_ID) & ""
        Sql &= " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额 "
        Sql &= " From Cu_Invoice "
        Sql &= " Where "
        Sql &= " Cu_Invoice.Bu_ID=" & iBu.ID
        Sql &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        Sql &= " And Cu_Invoice.CF_ID = " & CF_ID
        Sql &= " And Cu_Invoice.CI_Type<>4 "
        Return DataControl.DC.GetTable(Sql, True)
    End Function
#End Region

#Region "现金金额 + 关联权责金额"
    Public Sub ShowDetail_Cash(ByVal CF_ID As Integer)
        Dim DT As DataTable = GetDetail_Cash(CF_ID)
        fgDetail.DataSource = Nothing
        fgDetail.DataSource = DT
        CCommon.cfg_Format_Columns(fgData, "金额", "###,###,###,###,###,##0.##")
        FormatDetailCommon()
    End Sub
    ''' <summary>
    ''' Unions two payment sets for the window, both counting only non-acceptance payments (null
    ''' Is_Acceptance counts as 0). The first set is this company's own payments, where the related
    ''' amount equals the whole payment. The second is other companies' payments, where the related
    ''' amount is only what was allocated to this Bu's invoices.
    ''' </summary>
    Public Function GetDetail_Cash(ByVal CF_ID As Integer) As DataTable
        Dim S As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额, Pay_Money As 关联金额  "
        S &= " From Cu_Pay "
        S &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        S &= " And  isnull(Is_Acceptance,0)=0 "

        ' Sums allocations per payment. It keeps payments from other companies whose Bu delegates
        ' to a Bu of this company or of its Share_Company, and that were allocated to this Bu's
        ' invoices.
        Dim SQL As String = "Select Cu_Pay.CP_ID,Sum(PI_Money) As PayForBu From CU_Pay "
        SQL &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL &= DC.Join("Cu_Pay", "Bu", "Bu_ID")
        ' Bu is joined to itself under the alias Delegate to reach the delegate Bu's company.
        SQL &= " Inner Join Bu As Delegate On Bu.Delegate_Bu_ID=Delegate.Bu_ID "
        SQL &= " Where Cu_Invoice.Bu_ID=" & iBu.ID & " And CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        SQL &= " And  (Delegate.Company_ID=" & iBu.Company.ID & " Or Delegate.Company_ID=" & iBu.Company.Share_Company & ") "
        SQL &= " And CU_Pay.CF_ID=" & CF_ID
        SQL &= " Group by Cu_Pay.CP_ID"

        Dim S2 As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额, PayForBu As 关联金额 "
        S2 &= " From Cu_Pay "
        S2 &= " Inner Join (" & SQL & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        S2 &= " Where Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        S2 &= " And  isnull(Is_Acceptance,0)=0 "

        ' Union All needs both selects to have the same column list. Both start with the Get_CF_CC
        ' columns followed by date, amount and related amount.
        Return DataControl.DC.GetTable(S & " Union All " & S2, True)
    End Function
#End Region

#Region "承兑金额 + 额外关联权责金额"
    Public Sub ShowDetail_Acceptance(ByVal CF_ID As Integer)
        Dim DT As DataTable = GetDetail_Acceptance(CF_ID)
        fgDetail.DataSource = Nothing
        fgDetail.DataSource = DT
        CCommon.cfg_Format_Columns(fgData, "金额", "###,###,###,###,###,##0.##")
        FormatDetailCommon()
    End Sub
    ''' <summary>
    ''' Same two-part structure as GetDetail_Cash, but restricted to acceptance payments
    ''' (Is_Acceptance = 1). It adds the acceptance number and due date to both parts so the union
    ''' columns still line up.
    ''' </summary>
    Public Function GetDetail_Acceptance(ByVal CF_ID As Integer) As DataTable
        Dim S As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额, Pay_Money As 关联金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        S &= " From Cu_Pay "
        S &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        S &= " And  isnull(Is_Acceptance,0)=1 "

        Dim SQL As String = "Select Cu_Pay.CP_ID,Sum(PI_Money) As PayForBu From CU_Pay "
        SQL &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL &= DC.Join("Cu_Pay", "Bu", "Bu_ID")
        SQL &= " Inner Join Bu As Delegate On Bu.Delegate_Bu_ID=Delegate.Bu_ID "
        SQL &= " Where Cu_Invoice.Bu_ID=" & iBu.ID & " And CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        SQL &= " And (Delegate.Company_ID=" & iBu.Company.ID & " Or Delegate.Company_ID=" & iBu.Company.Share_Company & ") "
        SQL &= " And CU_Pay.CF_ID=" & CF_ID
        SQL &= " Group by Cu_Pay.CP_ID"

        Dim S2 As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额, PayForBu As 关联金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        S2 &= " From Cu_Pay "
        S2 &= " Inner Join (" & SQL & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        S2 &= " Where Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        S2 &= " And  isnull(Is_Acceptance,0)=1 "

        Return DataControl.DC.GetTable(S & " Union All " & S2, True)
    End Function
#End Region

#Region "域值罚款"
    ''' <summary>
    ''' Unions two negative-amount sets for the window. The first is the facility's CI_Type 4
    ''' invoices under this company. The second is this company's other invoice lines linked to
    ''' sales on title 2351, grossed up by tax.
    ''' </summary>
    Public Function GetDetail_Warrant_Money(ByVal CF_ID As Integer) As DataTable
        Dim S As String = "Select " & Get_CF_CC(CF_ID) & ""
        S &= " '客户罚金发票' As 类型, CI_Date As 发票日期, CI_No As 号码, -CI_MoneyPlusTax As 金额 "
        S &= " From Cu_Invoice "
        S &= " Where "
        S &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        S &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        S &= " And Cu_Invoice.CF_ID = " & CF_ID
        S &= " And Cu_Invoice.CI_Type=4 "
        Dim S1 = S

        Dim CF_Sql As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID
        S = "Select " & Get_CF_CC(CF_ID) & ""
        ' Amount is negated after tax: Money 200 with TaxRate 0.13 gives -226.
        S &= " '我方开票扣减' As 类型, CI_Date As 发票日期, CI_No As 号码, - SV_CII.Money*(1+SV_CII.TaxRate) As 金额 "
        S &= " From Cu_Invoice "
        S &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        S &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        S &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        S &= " Where "
        S &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        S &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        ' The IN list holds the facilities tied to AW.f_AW_ID. Combined with the equality on CF_ID
        ' below, this second set is empty unless CF_ID belongs to that AW.
        S &= " And Cu_Invoice.CF_ID In (" & CF_Sql & ") "
        S &= " And Cu_Invoice.CI_Type<> 4 "
        S &= " And Sale_Value.Ac_Title_ID =" & 2351
        S &= " And Cu_Invoice.CF_ID=" & CF_ID
        Dim S2 = S

        S = S1 & " Union All " & S2
        Return DataControl.DC.GetTable(S, True)
    End Function
#End Region

#Region "未支付金额"
    ''' <summary>
    ''' Like GetDetail_NotPay LM, but the cutoff for invoices and payments is ED, the end of the
    ''' period. It also returns invoice id, settlement company and expected pay date.
    ''' </summary>
    Public Function GetDetail_NotPay(ByVal CF_ID As Integer) As DataTable
        Dim ED As Date = Get_ED()
        Dim Cu_Pay As String = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        Cu_Pay &= " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        Cu_Pay &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        Cu_Pay &= " Where Cu_Invoice.CF_ID=" & CF_ID
        Cu_Pay &= " And Cu_Pay.Pay_Date<'" & ED & "' "
        Cu_Pay &= " Group By Cu_Pay_Invoice.CI_ID "

        Dim S As String = "Select " & Get_CF_CC(CF_ID)
        S &= "Cu_Invoice.CI_ID AS 发票ID,C.Brief As 结算公司,CI_Date As 发票日期, CI_No As 号码,  CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额, Expect_Pay_Date As 应付日期 From Cu_Invoice "
        ' The inner join on SubjectCompany_ID drops invoices whose settlement company has no
        ' Company row.
        S &= " Inner Join Company As C On SubjectCompany_ID=C.Company_ID "
        S &= " Left Join (" & Cu_Pay & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        S &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & ED & "' "
        ' As in the start-of-period version, only invoices whose remainder is exactly zero are
        ' removed.
        S &= " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "
        Return DataControl.DC.GetTable(S, True)
    End Function
#End Region

#Region "销售收入累计 - 月度 - 本月"
    ''' <summary>
    ''' Year-to-date monthly rows from Jan 1 of Ye up to ED, read from the book's ledger table for
    ''' titles 801 and 804. Quantity is signed by Ac_IO. Amount is quantity times a single price
    ''' from Get_PS_Price, not a per-row price.
    ''' </summary>
    Public Function GetDetail_SetIn_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SD As Date = New Date(Ye, 1, 1)
        Dim PS As New ERP.t_Ps_Version(PS_ID)
        Dim Price As Decimal = Get_PS_Price(SharePrice, ShareOldPrice, CF_ID, PS_ID, PS.f_Product_ID)

        Dim S As String = "Select " & Get_CF_CC(CF_ID) & "DatePart(Month,Ac_Date) As 月份,"
        S &= " Sum(Ac_Quantity*Ac.Ac_IO) As 数量,  "
        ' The Decimal price is embedded as text, so every month uses the same unit price.
        S &= " Sum(Ac.Ac_IO*Ac_Quantity*" & Price & ") As 金额 "
        S &= "  From [" & iBook.Ac_Table & "] As Ac "
        S &= " Where Ac_Date>=" & DC.Date_Y(SD) & " And Ac_Date< '" & Get_ED() & "'"
        S &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        S &= " And Ac_Title_ID In (801,804) "
        ' Grouping is by month number only, so rows from the same month of different years would
        ' merge.
        S &= " Group by DatePart(Month,Ac_Date)"
        Return DataControl.DC.GetTable(S, True)
    End Function
    ''' <summary>
    ''' Returns two quoted literal columns, the business unit cost-centre name and the facility's
    ''' Chinese name, each passed through DC.Y. The trailing comma lets callers append the next
    ''' column directly after the call.
    ''' </summary>
    Public Function Get_CF_CC(ByVal CF_ID As Integer) As String
        Dim CF As New ERP.t_Customer_Facility(CF_ID)
        Return " '" & DC.Y(iBu.CC.f_CC_Name) & "' As 事业部, '" & DC.Y(CF.f_CF_Chinese_Name) & "' As 客户, "
    End Function
#End Region

#Region "销售成本累计 - 月度 - 本月"
    ''' <summary>
    ''' Same year-to-date monthly layout as GetDetail_SetIn_Accu, over titles 802, 805, 811 and 821.
    ''' </summary>
    Public Function GetDetail_SetOut_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SD As Date = New Date(Ye, 1, 1)

        Dim S As String
        Dim PS As New ERP.t_Ps_Version(PS_ID)
        Dim Price As Decimal = Get_PS_Price(SharePrice, ShareOldPrice, CF_ID, PS_ID, PS.f_Product_ID)

        S = "Select " & Get_CF_CC(CF_ID) & " DatePart(Month,Ac_Date) As 月份, "
        ' The sign is flipped so outgoing rows read positive: Ac_IO -1 with quantity 50 gives 50.
        S &= " Sum(-Ac.Ac_IO*Ac_Quantity) As 数量, "
        S &= " Sum(-Ac.Ac_IO*Ac_Quantity*" & Price & ") As 金额 "
        S &= "  From [" & iBook.Ac_Table & "] As Ac "
        S &= " Where Ac_Date>=" & DC.Date_Y(SD) & " And Ac_Date< '" & Get_ED() & "'"
        S &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        S &= " And Ac_Title_ID In (802,805,811,821) "
        S &= " Group by DatePart(Month,Ac_Date) "
        Return DataControl.DC.GetTable(S, True)
    End Function
#End Region

#Region "成本金额累计 - 月度 - 本月"
    ''' <summary>
    ''' Year-to-date monthly cost amounts on the same titles as GetDetail_SetOut_Accu, valued at the
    ''' single Get_PS_Price price.
    ''' </summary>
    Public Function GetDetail_SetOut_Value_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SD As Date = New Date(Ye, 1, 1)

        ' Bulk price prefers PricePlusTax when positive, otherwise BackUpPlusTax. The spare price
        ' does the reverse. Rows where both are zero or null are skipped.
        Dim Pr As String = "Select CU_PR.CF_ID, Cu_PR.PS_ID,(Case When PricePlusTax>0 Then PricePlusTax Else BackUpPlusTax End) As 批量含税价,(Case When BackUpPlusTax>0 Then  BackUpPlusTax Else PricePlusTax End) As 备品含税价 From cu_pr   " _
               & "Where cu_pr.cf_id =" & CF_ID & " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) " _
               & " "

        ' A history price applies when Get_SD() falls in [EffectiveDate, ExpireDate).
        Dim Pr_His As String = "Select CF_ID, PS_ID,(Case When PricePlusTax>0 Then PricePlusTax Else BackUpPlusTax End) As 批量含税价,(Case When BackUpPlusTax>0 Then  BackUpPlusTax Else PricePlusTax End) As 备品含税价 From cu_pr_his  " _
             & " Where cf_id = " & CF_ID & " And '" & Get_SD() & "' >= EffectiveDate And '" & Get_SD() & "' < ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        ' Merges current and historical prices and keeps the lowest of each per facility and spec.
        Dim Px As String = "Select CF_ID,PS_ID,Min(批量含税价) As 批量含税价, Min(备品含税价) As 备品含税价 From (" & Pr & " union all " & Pr_His & ") As PrUnion Group By CF_ID, PS_ID "

        Dim PS As New ERP.t_Ps_Version(PS_ID)
        Dim Price As Decimal = Get_PS_Price(SharePrice, ShareOldPrice, CF_ID, PS_ID, PS.f_Product_ID)

        Dim S As String = " Select " & Get_CF_CC(CF_ID) & "DatePart(Month,Ac_Date) As 月份, "
        S &= " Sum(-Ac.Ac_IO*Ac_Quantity*" & Price & ") As 金额 "
        S &= " From [" & iBook.Ac_Table & "] As Ac "
        ' Px is already limited to this CF_ID and grouped by PS_ID, so the join adds at most one
        ' row per ledger row. The join acts only as a filter: specs with no nonzero price drop
        ' out, while the amount still uses Price.
        S &= " Inner Join (" & Px & ") As Px On Ac.PS_ID=Px.PS_ID "
        S &= " Where Ac_Date>=" & DC.Date_Y(SD) & " And Ac_Date< '" & Get_ED() & "'"
        S &= " And Ac.Ac_Entity = " & CF_ID & vbCrLf
        S &= " And Ac.PS_ID=" & PS_ID
        S &= " And Ac.Ac_Title_ID In (802,805,811,821) "
        S &= " Group by DatePart(Month,Ac_Date)"

        Return DataControl.DC.GetTable(S, True)
    End Function
#End Region

    ' Public Property fgDetail() As C1FlexGrid  ' repeat; declared in SaleReport2018_AW.vb
End Class
