' Builds SQL detail queries for one customer facility (CF_ID) in a sales report and shows the
' results in the dgvRDetail grid. Each ShowDetail_X sub calls its matching GetDetail_X function,
' binds the returned table, and formats the amount or quantity columns. Every query starts with
' the two constant columns from Get_CF_CC, so each row carries the business-unit name and the
' customer name. Period queries filter on the half-open range from Get_SD() up to but excluding
' Get_ED(). The "_Accu" queries run from January 1 of year Ye up to Get_ED(), and most of them
' group by month.
Imports System.Drawing
Imports C1.Win.C1Chart
Imports C1.Win.C1FlexGrid
Imports DataControl
Imports ERP
Imports ERP.EnumClass
Partial Public Class SaleReport_ByCF
#Region "Declaration"
#End Region
    ''' <summary>
    ''' Returns the invoices of the current business unit (Bu_ID = iBu.ID) for this CF_ID dated
    ''' within the period. CI_Type 4 is excluded because the penalty queries below select those
    ''' invoices separately and show them negated.
    ''' </summary>
    Function GetDetail_Invoiced(ByVal CF_ID As Integer) As DataTable
        ' Get_CF_CC's result ends in ", ", so the column list can follow it directly.
        Dim ssql As String = "Select " + Get_CF_CC(CF_ID) + ""
        ssql &= " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额 "
        ssql &= " From Cu_Invoice "
        ssql &= " Where "
        ssql &= " Cu_Invoice.Bu_ID=" & iBu.ID
        ' The lower bound is inclusive and the upper bound exclusive, so when one period's end
        ' equals the next period's start, no invoice is counted in both.
        ssql &= " And Cu_Invoice.CI_Date> = '" + Get_SD() + "' And Cu_Invoice.CI_Date< '" + Get_ED() + "' "
        ssql &= " And Cu_Invoice.CF_ID = " & CF_ID
        ssql &= " And Cu_Invoice.CI_Type<>4 "
        Return DC.GetTable(ssql, True)
    End Function

    ''' <summary>
    ''' The DataSource is cleared before the new table is assigned, so the grid rebinds from nothing
    ''' rather than from the previous detail's columns.
    ''' </summary>
    Sub ShowDetail_Cash(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Cash(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        ' The "0.##" tail shows at most two decimals and drops trailing zeros, e.g. 1234.5 shows
        ' as "1,234.5" and 1234 as "1,234".
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Returns non-acceptance payments (Is_Acceptance null or 0) as two disjoint sets joined by
    ''' Union All. The first set holds payments booked under the current company. The second holds
    ''' payments booked under other companies that were applied to invoices of the current company
    ''' and whose business unit delegates to a unit of the current company.
    ''' </summary>
    Function GetDetail_Cash(ByVal CF_ID As Integer) As DataTable
        Dim ssql As String = "Select " + Get_CF_CC(CF_ID) + "Pay_Date As 支付日期, Pay_Money As 金额 "
        ssql &= " From Cu_Pay "
        ssql &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        ssql &= " And  isnull(Is_Acceptance,0)=0 "
        ' Selecting distinct CP_IDs makes a payment split across several invoices join only once
        ' below. Without it, a payment of 1000 applied to three invoices would appear three times
        ' and total 3000.
        Dim sUxSql As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        sUxSql &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        sUxSql &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        sUxSql &= DC.Join("Cu_Pay", "Bu", "Bu_ID")
        ' Bu is joined a second time under the alias Delegate, which is the unit named by
        ' Bu.Delegate_Bu_ID.
        sUxSql &= " Inner Join Bu As Delegate On Bu.Delegate_Bu_ID=Delegate.Bu_ID "
        sUxSql &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        sUxSql &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        sUxSql &= " And Delegate.Company_ID=" & iBu.Company.ID
        sUxSql &= " And CU_Pay.CF_ID=" & CF_ID
        Dim sUxSql2 As String = "Select " + Get_CF_CC(CF_ID) + "Pay_Date As 支付日期, Pay_Money As 金额 "
        sUxSql2 &= " From Cu_Pay "
        sUxSql2 &= " Inner Join (" & sUxSql & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        ' P2 exposes only CP_ID, so the unqualified Company_ID, CF_ID and Pay_Date here all refer
        ' to Cu_Pay.
        sUxSql2 &= " Where Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        sUxSql2 &= " And  isnull(Is_Acceptance,0)=0 "

        Return DC.GetTable(ssql & " Union All " & sUxSql2, True)
    End Function
    Sub ShowDetail_Acceptance(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Acceptance(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Same two-branch structure as GetDetail_Cash, but only for acceptance payments (Is_Acceptance
    ''' = 1), with two extra columns. Union All matches columns by position, so both select lists
    ''' must keep the same order and count.
    ''' </summary>
    Function GetDetail_Acceptance(ByVal CF_ID As Integer) As DataTable
        Dim ssql As String = "Select " + Get_CF_CC(CF_ID) + "Pay_Date As 支付日期, Pay_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        ssql &= " From Cu_Pay "
        ssql &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        ssql &= " And  isnull(Is_Acceptance,0)=1 "
        Dim sUxSql As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        sUxSql &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        sUxSql &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        sUxSql &= DC.Join("Cu_Pay", "Bu", "Bu_ID")
        sUxSql &= " Inner Join Bu As Delegate On Bu.Delegate_Bu_ID=Delegate.Bu_ID "
        sUxSql &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        sUxSql &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        sUxSql &= " And Delegate.Company_ID=" & iBu.Company.ID
        sUxSql &= " And CU_Pay.CF_ID=" & CF_ID
        Dim sUxSql2 As String = "Select " + Get_CF_CC(CF_ID) + "Pay_Date As 支付日期, Pay_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        sUxSql2 &= " From Cu_Pay "
        sUxSql2 &= " Inner Join (" & sUxSql & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        sUxSql2 &= " Where Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        sUxSql2 &= " And  isnull(Is_Acceptance,0)=1 "

        Return DC.GetTable(ssql & " Union All " & sUxSql2, True)
    End Function
    Sub ShowDetail_Warrant_Money(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Warrant_Money(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        ' "0.00" always prints two decimals, unlike the "0.##" format used for cash.
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub
    ''' <summary>
    ''' Unions two negative-amount sources. The first is the company's CI_Type 4 invoices for this
    ''' CF in the period, with their totals negated. The second is invoice lines, traced through
    ''' CII, SV_Cii and Sale_Value, whose Sale_Value title is Ac_Ti_U.SetOut_PR_Minus, valued as
    ''' -Money*(1+TaxRate). For example, Money 100 at TaxRate 0.13 gives -113. The literal 类型 column
    ''' labels which branch each row came from.
    ''' </summary>
    Function GetDetail_Warrant_Money(ByVal CF_ID As Integer) As DataTable
        Dim ssql As String = "Select " + Get_CF_CC(CF_ID) + ""
        ssql &= " '客户罚金发票' As 类型, CI_Date As 发票日期, CI_No As 号码, -CI_MoneyPlusTax As 金额 "
        ssql &= " From Cu_Invoice "
        ssql &= " Where "
        ssql &= " Cu_Invoice.CI_Date> = '" + Get_SD() + "' And Cu_Invoice.CI_Date< '" + Get_ED() + "' "
        ssql &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        ssql &= " And Cu_Invoice.CF_ID = " & CF_ID
        ssql &= " And Cu_Invoice.CI_Type=4 "

        Dim sFirstSql As String = ssql

        ' This subquery lists the CF_IDs linked through cf_aw to AW.f_AW_ID. The second branch
        ' requires CF_ID to be both in this list and equal to the argument, so it returns rows
        ' only when this facility belongs to that list.
        Dim sAwSql As String = "select cf_aw.CF_ID " & _
                  " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        ssql = "Select " + Get_CF_CC(CF_ID) + ""
        ssql &= " '我方开票扣减' As 类型, CI_Date As 发票日期, CI_No As 号码, - SV_CII.Money*(1+SV_CII.TaxRate) As 金额 "
        ssql &= " From Cu_Invoice "
        ssql &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        ssql &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        ssql &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        ssql &= " Where "
        ssql &= " Cu_Invoice.CI_Date> = '" + Get_SD() + "' And Cu_Invoice.CI_Date< '" + Get_ED() + "' "
        ssql &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        ssql &= " And Cu_Invoice.CF_ID In (" & sAwSql & ") "
        ssql &= " And Cu_Invoice.CI_Type<> 4 "
        ssql &= " And Sale_Value.Ac_Title_ID =" & Ac_Ti_U.SetOut_PR_Minus
        ssql &= " And Cu_Invoice.CF_ID=" & CF_ID
        Dim sSecondSql As String = ssql

        ' Both branches select the two Get_CF_CC columns plus 类型, 发票日期, 号码 and 金额 in the same
        ' order, which Union All requires.
        ssql = sFirstSql & " Union All " & sSecondSql

        Return DC.GetTable(ssql, True)
    End Function
    Sub ShowDetail_NotPay(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_NotPay(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Lists invoices still open as of EndDate. sPaySql totals PI_Money per invoice over payments
    ''' dated before EndDate. The left join keeps invoices that have no payments, and Isnull treats
    ''' their paid total as 0. There is no start-date bound, so the result is a balance at the end
    ''' date. For example, an invoice of 1000 with 400 paid shows 未支付金额 600, while one fully paid is
    ''' left out.
    ''' </summary>
    Function GetDetail_NotPay(ByVal CF_ID As Integer) As DataTable
        Dim EndDate As DateTime = Get_ED()
        Dim sPaySql As String = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        sPaySql &= " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        sPaySql &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        sPaySql &= " Where Cu_Invoice.CF_ID=" & CF_ID
        ' Only payments before the end date count, so a payment made after the report period still
        ' leaves its invoice listed as open.
        sPaySql &= " And Cu_Pay.Pay_Date<'" & EndDate & "' "
        sPaySql &= " Group By Cu_Pay_Invoice.CI_ID "
        Dim ssql As String = "Select " + Get_CF_CC(CF_ID) + "CI_Date As 发票日期, CI_No As 号码,  CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额, Expect_Pay_Date As 应付日期 From Cu_Invoice "
        ssql &= " Left Join (" & sPaySql & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        ssql &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & EndDate & "' "
        ssql &= " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "
        Return DC.GetTable(ssql, True)
    End Function
    Sub ShowDetail_SetIn_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = GetDetail_SetIn_Accu(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' For this CF and product (PS_ID), sums Ac_Quantity*Ac_IO per month over ledger rows in the
    ''' listed title IDs. Ac_IO acts as a sign multiplier on each quantity.
    ''' </summary>
    Function GetDetail_SetIn_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim StartDate As DateTime = New Date(Ye, 1, 1)
        Dim ssql As String = "Select " + Get_CF_CC(CF_ID) + "DatePart(Month,Ac_Date) As 月份,"
        ssql &= " Sum(Ac_Quantity*Ac_IO) As 数量 "
        ' The ledger table name comes from iBook.Ac_Table and is bracketed so it is used as an
        ' identifier.
        ssql &= "  From [" + iBook.Ac_Table + "] "
        ssql &= " Where Ac_Date>='" & StartDate & "' And Ac_Date< '" & Get_ED() & "'"
        ssql &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        ssql &= " And Ac_Title_ID In (800,801,804,807,808,809,840,841,843) "
        ' DatePart(Month) keeps only the month number, so rows are keyed 1 to 12 within year Ye.
        ssql &= " Group by DatePart(Month,Ac_Date)"
        Return DC.GetTable(ssql, True)
    End Function
    Sub ShowDetail_SetOut_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = GetDetail_SetOut_Accu(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Produces two quoted constant columns: the CC name of iBu and the Chinese name of a
    ''' t_Customer_Facility loaded for CF_ID. Each value passes through DC.Y first. Every call
    ''' builds a new t_Customer_Facility, and callers must append at least one further column after
    ''' the trailing comma.
    ''' </summary>
    Function Get_CF_CC(ByVal CF_ID As Integer) As String
        Dim sxCF As New t_Customer_Facility(CF_ID)
        Return " '" & DC.Y(iBu.CC.f_CC_Name) & "' As 事业部, '" & DC.Y(sxCF.f_CF_Chinese_Name) & "' As 客户, "
    End Function
    ''' <summary>
    ''' Same shape as GetDetail_SetIn_Accu, but over a different title set and with the sign
    ''' flipped. A row with Ac_IO -1 and quantity 50 therefore adds +50.
    ''' </summary>
    Function GetDetail_SetOut_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim StartDate As DateTime = New Date(Ye, 1, 1)
        Dim ssql As String = "Select " + Get_CF_CC(CF_ID) + " DatePart(Month,Ac_Date) As 月份, "
        ssql &= " Sum(-Ac.Ac_IO*Ac_Quantity) As 数量 "
        ssql &= "  From [" + iBook.Ac_Table + "] As Ac "
        ssql &= " Where Ac_Date>='" & StartDate & "' And Ac_Date< '" & Get_ED() & "'"
        ssql &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        ssql &= " And Ac_Title_ID In (802,805,811,821) "
        ssql &= " Group by DatePart(Month,Ac_Date) "
        Return DC.GetTable(ssql, True)
    End Function
    Sub ShowDetail_SetOut_Value_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_SetOut_Value_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub
    ''' <summary>
    ''' Values this year's outgoing movements per month at product prices. Each price row falls back
    ''' to the other price when its own is not positive, e.g. PricePlusTax 0 and BackUpPlusTax 5
    ''' give 5 for both. Prices come from cu_pr (current) and cu_pr_his (rows effective at
    ''' Get_SD()). Rows where both prices are zero or null are skipped.
    ''' </summary>
    Function GetDetail_SetOut_Value_Accu(ByVal CF_ID As Integer) As DataTable
        Dim StartDate As DateTime = New Date(Ye, 1, 1)
        Dim sPxLastSql As String = "Select CU_PR.CF_ID, Cu_PR.PS_ID,(Case When PricePlusTax>0 Then PricePlusTax Else BackUpPlusTax End) As 批量含税价,(Case When BackUpPlusTax>0 Then  BackUpPlusTax Else PricePlusTax End) As 备品含税价 From cu_pr  " & _
           " Where cu_pr.cf_id =" & CF_ID & " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0)  "
        Dim sPxHisSql As String = "Select CF_ID, PS_ID,(Case When PricePlusTax>0 Then PricePlusTax Else BackUpPlusTax End) As 批量含税价,(Case When BackUpPlusTax>0 Then  BackUpPlusTax Else PricePlusTax End) As 备品含税价 From cu_pr_his  " & _
               " Where cf_id = " & CF_ID & " And '" & Get_SD() & "' >= EffectiveDate And '" & Get_SD() & "' < ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "
        ' When a product has both a current and a historical price row, Min keeps the lower value
        ' of each price separately.
        Dim sPxSql As String = "Select CF_ID,PS_ID,Min(批量含税价) As 批量含税价, Min(备品含税价) As 备品含税价 From (" _
                        & sPxLastSql & " union all " _
                        & sPxHisSql & ") As PrUnion Group By CF_ID, PS_ID"
        Dim ssql As String = " Select " + Get_CF_CC(CF_ID) + "DatePart(Month,Ac_Date) As 月份, "
        ' Titles 802, 805 and 821 are valued at the batch price with Ac_IO's sign flipped, e.g.
        ' Ac_IO -1, quantity 10, price 2.5 gives 25. Title 811 uses the backup price and ignores
        ' Ac_IO.
        ssql &= " Sum(Case When (Ac.Ac_Title_ID = 802 Or Ac.Ac_Title_ID = 805 Or Ac.Ac_Title_ID = 821) Then -Ac.Ac_IO*Ac_Quantity*Px.批量含税价 "
        ssql &= " When Ac_Title_ID=811 Then Ac_Quantity*Px.备品含税价 Else 0 End) As 金额 "
        ssql &= " From [" + iBook.Ac_Table + "] As Ac "
        ' Px is already limited to this CF_ID, so joining on PS_ID alone is enough. Products
        ' without a usable price drop out of the sum.
        ssql &= " Inner Join (" & sPxSql & ") As Px On Ac.PS_ID=Px.PS_ID "
        ssql &= " Where Ac_Date>='" & StartDate & "' And Ac_Date< '" & Get_ED() & "'"
        ssql &= " And Ac.Ac_Entity = " & CF_ID & vbCrLf
        ssql &= " And Ac.Ac_Title_ID In (802,805,811,821) "
        ssql &= " Group by DatePart(Month,Ac_Date)"
        Return DC.GetTable(ssql, True)
    End Function
    Sub ShowDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced_Accu(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
    End Sub
    ''' <summary>
    ''' Monthly invoiced quantity of one product on invoices of the current business unit, from
    ''' January 1 of Ye to the end date, excluding CI_Type 4.
    ''' </summary>
    Function GetDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim StartDate As DateTime = New Date(Ye, 1, 1)
        Dim ssql As String = "Select " + Get_CF_CC(CF_ID) + ""
        ssql &= " DatePart(Month,CI_Date) As 月份, Sum(CII.Qty) As 开票数量  "
        ssql &= " From Cu_Invoice "
        ssql &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        ssql &= " Where "
        ssql &= " Cu_Invoice.Bu_ID=" & iBu.ID
        ssql &= " And Cu_Invoice.CI_Date> = '" & StartDate & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        ssql &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        ssql &= " And Not Cu_Invoice.CI_Type=4 "
        ssql &= " Group by DatePart(Month,CI_Date)"
        Return DC.GetTable(ssql, True)
    End Function
    Sub ShowDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced_Value_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
    End Sub
    ''' <summary>
    ''' Same range and filters as GetDetail_Invoiced_Accu, but sums the line MoneyPlusTax across all
    ''' products instead of quantity.
    ''' </summary>
    Function GetDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer) As DataTable
        Dim StartDate As DateTime = New Date(Ye, 1, 1)
        Dim ssql As String = "Select " + Get_CF_CC(CF_ID) + ""
        ssql &= " DatePart(Month,CI_Date) As 月份, Sum(MoneyPlusTax) As 含税金额 "
        ssql &= " From Cu_Invoice "
        ssql &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        ssql &= " Where "
        ssql &= " Cu_Invoice.Bu_ID=" & iBu.ID
        ssql &= " And Cu_Invoice.CI_Date> = '" & StartDate & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        ssql &= " And Cu_Invoice.CF_ID=" & CF_ID
        ssql &= " And Not Cu_Invoice.CI_Type=4 "
        ssql &= " Group by DatePart(Month,CI_Date)"
        Return DC.GetTable(ssql, True)
    End Function
    Sub ShowDetail_Pay_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Pay_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Monthly sums of PI_Money, the amount applied to invoices rather than Pay_Money. Payments are
    ''' included when they belong to this CF and are applied to invoices of the current company,
    ''' whichever company booked them.
    ''' </summary>
    Function GetDetail_Pay_Accu(ByVal CF_ID As Integer) As DataTable
        Dim StartDate As DateTime = New Date(Ye, 1, 1)

        Dim ssql As String = "Select DatePart(Month,Pay_Date) As 月份, Sum(CU_Pay_Invoice.PI_Money) As 金额, "
        ' Cash and Acceptance split the same PI_Money by Is_Acceptance, so in each month they add
        ' up to 金额.
        ssql &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        ssql &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance " & _
                " From CU_Pay "
        ssql &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        ssql &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")

        ssql &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        ssql &= " And CU_Pay.CF_ID = " & CF_ID & " And Pay_Date>='" & StartDate & "' And Pay_Date<'" & Get_ED() & "' "
        ssql &= "  Group by DatePart(Month,Pay_Date)"

        ' The outer query adds the Get_CF_CC columns, keeps only 月份 and 金额, and orders by month.
        ' It is the only Accu query here with an Order By.
        Return DC.GetTable("Select " + Get_CF_CC(CF_ID) + "月份, Sum(金额) As 金额 From (" & ssql & ") As Ux Group By 月份 Order By 月份 ", True)
    End Function
    Sub ShowDetail_Punish_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Punish_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub
    ''' <summary>
    ''' Same two-branch union as GetDetail_Warrant_Money, but starting January 1 of Ye, and the
    ''' second branch is not limited to the cf_aw list. Rows are individual invoices and invoice
    ''' lines, not monthly totals.
    ''' </summary>
    Function GetDetail_Punish_Accu(ByVal CF_ID As Integer) As DataTable
        Dim StartDate As DateTime = New Date(Ye, 1, 1)
        Dim ssql As String = "Select " + Get_CF_CC(CF_ID) + ""
        ssql &= " '客户罚金发票' As 类型, CI_Date As 发票日期, CI_No As 号码, -CI_MoneyPlusTax As 金额 "
        ssql &= " From Cu_Invoice "
        ssql &= " Where "
        ssql &= " Cu_Invoice.CI_Date> = '" & StartDate & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        ssql &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        ssql &= " And Cu_Invoice.CF_ID = " & CF_ID
        ssql &= " And Cu_Invoice.CI_Type=4 "

        Dim sFirstSql As String = ssql

        ssql = "Select " + Get_CF_CC(CF_ID) + ""
        ssql &= " '我方开票扣减' As 类型, CI_Date As 发票日期, CI_No As 号码, - SV_CII.Money*(1+SV_CII.TaxRate) As 金额 "
        ssql &= " From Cu_Invoice "
        ssql &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        ssql &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        ssql &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        ssql &= " Where "
        ssql &= " Cu_Invoice.CI_Date> = '" & StartDate & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        ssql &= " And Cu_Invoice.CF_ID =" & CF_ID
        ssql &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        ssql &= " And Cu_Invoice.CI_Type<> 4 "
        ssql &= " And Sale_Value.Ac_Title_ID = " & Ac_Ti_U.SetOut_PR_Minus
        ssql &= " And Cu_Invoice.CF_ID=" & CF_ID

        Dim sSecondSql As String = ssql

        ssql = sFirstSql & " Union All " & sSecondSql

        Return DC.GetTable(ssql, True)
    End Function

End Class
