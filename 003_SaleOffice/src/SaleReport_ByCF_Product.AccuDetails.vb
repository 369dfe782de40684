' Builds the drill-down detail tables shown in the dgvRDetail grid and sets up the multi-row
' header of the fgMR report grid. Each GetDetail_ function assembles a SQL string by
' concatenation, starts its select list with the business-unit and customer columns from
' Get_CF_CC, and passes the text to GetTable. Each ShowDetail_ sub calls its matching getter,
' rebinds dgvRDetail to the result and applies number formats to the named columns. Most detail
' queries use the Get_SD..Get_ED window, while the _Accu methods start at January 1 of Ye and
' group by month, giving a monthly year-to-date breakdown. SetupColumnHeader expects fgMR to
' already hold the named columns.
Imports DataControl
Imports DataControl.DC
Imports DataControl.AA
Imports C1_Common.CCommon
Partial Public Class SaleReport_ByCF_Product
    ''' <summary>
    ''' Returns customer penalty invoices (CI_Type 4) in the Get_SD..Get_ED window, together with
    ''' our own invoice lines whose linked Sale_Value rows carry title 2351. Both halves project the
    ''' same columns in the same order so Union All can stack them, and Union All keeps duplicate
    ''' rows.
    ''' </summary>
    Public Function GetDetail_Warrant_Money(ByVal CF_ID As Integer) As System.Data.DataTable
        Dim Sql As String
        ' CI_MoneyPlusTax is negated so that penalties read as deductions; an invoice of 1,000
        ' shows as -1,000.
        Sql = "Select " & Get_CF_CC(CF_ID) & "" _
            & " '客户罚金发票' As 类型, CI_Date As 发票日期, CI_No As 号码, -CI_MoneyPlusTax As 金额 " _
            & " From Cu_Invoice " _
            & " Where " _
            & " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' " _
            & " And Cu_Invoice.Company_ID=" & iBu.Company.ID _
            & " And Cu_Invoice.CF_ID = " & CF_ID _
            & " And Cu_Invoice.CI_Type=4 "
        Dim T1 As String
        Dim T2 As String
        T1 = Sql
        Dim CF_List As String
        ' Subquery text listing the CF_IDs tied to AW.f_AW_ID through cf_aw. The inner join drops
        ' cf_aw rows that have no matching customer_facility. A row must pass both this list and
        ' the CF_ID equality further down.
        CF_List = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id" _
            & " where cf_aw.aw_id=" & AW.f_AW_ID

        ' The amount is net money grossed up by the line's tax rate and then negated: Money 100 at
        ' TaxRate 0.13 gives -113.
        Sql = "Select " & Get_CF_CC(CF_ID) & "" _
            & " '我方开票扣减' As 类型, CI_Date As 发票日期, CI_No As 号码, - SV_CII.Money*(1+SV_CII.TaxRate) As 金额 " _
            & " From Cu_Invoice " _
            & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID " _
            & " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID " _
            & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID " _
            & " Where " _
            & " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' " _
            & " And Cu_Invoice.Company_ID=" & iBu.Company.ID _
            & " And Cu_Invoice.CF_ID In (" & CF_List & ") " _
            & " And Cu_Invoice.CI_Type<> 4 " _
            & " And Sale_Value.Ac_Title_ID =" & 2351 _
            & " And Cu_Invoice.CF_ID=" & CF_ID
        T2 = Sql
        ' T1 and T2 must keep matching column counts and compatible types, or the union fails on
        ' the server.
        Sql = T1 & " Union All " & T2
        Return GetTable(Sql, True)
    End Function
    Public Sub ShowDetail_NotPay(ByVal CF_ID As Integer)
        Dim dt As DataTable
        dt = GetDetail_NotPay(CF_ID)
        ' Detaches the previous detail table before the new one is bound. The same pattern is used
        ' in every ShowDetail_ sub.
        Me.dgvRDetail.DataSource = Nothing
        Me.dgvRDetail.DataSource = dt
        DV_Format_Columns(Me.dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Lists this customer's invoices dated before Get_ED that still carry a balance. There is no
    ''' lower date bound, so old open invoices also appear.
    ''' </summary>
    Public Function GetDetail_NotPay(ByVal CF_ID As Integer) As System.Data.DataTable
        Dim ED As Date
        ED = Get_ED()
        Dim Sql As String
        Dim T1 As String
        ' T1 sums payments per invoice, counting only payments dated before ED. A payment made on
        ' or after ED leaves the invoice showing as unpaid at that cutoff.
        Sql = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        Sql = Sql & " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        Sql = Sql & " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        Sql = Sql & " Where Cu_Invoice.CF_ID=" & CF_ID
        Sql = Sql & " And Cu_Pay.Pay_Date<'" & ED & "' "
        Sql = Sql & " Group By Cu_Pay_Invoice.CI_ID "
        T1 = Sql

        Sql = "Select " & Get_CF_CC(CF_ID) _
            & "CI_Date As 发票日期, CI_No As 号码, " _
            & " CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额, Expect_Pay_Date As 应付日期 From Cu_Invoice "
        ' The left join keeps invoices with no payments at all. Their null CPI_Money becomes 0
        ' through Isnull, so the full amount is shown as unpaid.
        Sql = Sql & " Left Join (" & T1 & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        Sql = Sql & " Where Cu_Invoice.Company_ID=" & iBu.Company.ID _
            & " And CF_ID = " & CF_ID _
            & " And CI_Date<'" & ED & "' "
        ' Drops fully settled invoices but keeps negative balances. For example, 5,000 invoiced
        ' with 2,000 and 3,000 paid is excluded, while 5,000 with only 2,000 paid shows 3,000.
        Sql = Sql & " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "

        Return GetTable(Sql, True)
    End Function
    Public Sub ShowDetail_SetIn_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable
        dt = GetDetail_SetIn_Accu(CF_ID, Product_ID)
        Me.dgvRDetail.DataSource = Nothing
        Me.dgvRDetail.DataSource = dt
        DV_Format_Columns(Me.dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Gives the monthly year-to-date quantity of the product received at the customer. The
    ''' quantity is Ac_Quantity times the signed Ac_IO, restricted to the listed title IDs. A month
    ''' with no ledger rows produces no row.
    ''' </summary>
    Public Function GetDetail_SetIn_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As System.Data.DataTable
        Dim SD As Date
        ' The range starts at January 1 of Ye rather than Get_SD, which is what makes the totals
        ' cumulative up to Get_ED.
        SD = New Date(Ye, 1, 1)

        Dim Sql As String
        Sql = "Select " & Get_CF_CC(CF_ID) & "DatePart(Month,Ac_Date) As 月份,"
        Sql = Sql & " Sum(Ac_Quantity*Ac_IO) As 数量 "
        ' The ledger table name is taken from iBook.Ac_Table and wrapped in brackets inside the
        ' query text.
        Sql = Sql & "  From [" & iBook.Ac_Table & "] "
        Sql = Sql & " Where Ac_Date>='" & SD & "' And Ac_Date< '" & Get_ED() & "'"
        Sql = Sql & " And Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        Sql = Sql & " And Ac_Title_ID In (800,801,804,807,808,809,840,841,843) "
        ' Rows are grouped by month number alone, which assumes the window stays within one
        ' calendar year.
        Sql = Sql & " Group by DatePart(Month,Ac_Date)"

        Dim dt As DataTable
        dt = GetTable(Sql, True)

        Return dt
    End Function

    Public Sub ShowDetail_SetOut_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable
        dt = GetDetail_SetOut_Accu(CF_ID, Product_ID)
        Me.dgvRDetail.DataSource = Nothing
        Me.dgvRDetail.DataSource = dt
        DV_Format_Columns(Me.dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Returns a select-list fragment of two quoted literal columns ending in a comma and a space,
    ''' so callers append the next column directly after it. A new t_Customer_Facility is
    ''' constructed on every call, so getters that call this twice load it twice.
    ''' </summary>
    Public Function Get_CF_CC(ByVal CF_ID As Integer) As String
        Dim CF As New ERP.t_Customer_Facility(CF_ID)
        Return " '" & DC.Y(iBu.CC.f_CC_Name) & "' As 事业部, '" & DC.Y(CF.f_CF_Chinese_Name) & "' As 客户, "
    End Function
    ''' <summary>
    ''' Gives the monthly year-to-date outgoing quantity of the product for titles 802, 805, 811 and
    ''' 821.
    ''' </summary>
    Public Function GetDetail_SetOut_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As System.Data.DataTable
        Dim SD As Date
        SD = New Date(Ye, 1, 1)

        Dim Sql As String
        Sql = "Select " & Get_CF_CC(CF_ID) & " DatePart(Month,Ac_Date) As 月份, "
        ' Ac_IO is negated so that outflows come out positive: 10 units with Ac_IO -1 count as 10.
        Sql = Sql & " Sum(-Ac.Ac_IO*Ac_Quantity) As 数量 "
        Sql = Sql & "  From [" & iBook.Ac_Table & "] As Ac "
        Sql = Sql & " Where Ac_Date>='" & SD & "' And Ac_Date< '" & Get_ED() & "'"
        Sql = Sql & " And Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        Sql = Sql & " And Ac_Title_ID In (802,805,811,821) "
        Sql = Sql & " Group by DatePart(Month,Ac_Date) "

        Dim dt As DataTable
        dt = GetTable(Sql, True)

        Return dt
    End Function

    Public Sub ShowDetail_SetOut_Value_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable
        dt = GetDetail_SetOut_Value_Accu(CF_ID)
        Me.dgvRDetail.DataSource = Nothing
        Me.dgvRDetail.DataSource = dt
        DV_Format_Columns(Me.dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub

    ''' <summary>
    ''' Values the year-to-date outgoing quantities for all of the customer's products, using a
    ''' per-product price table Px.
    ''' </summary>
    Public Function GetDetail_SetOut_Value_Accu(ByVal CF_ID As Integer) As System.Data.DataTable
        Dim SD As Date
        SD = New Date(Ye, 1, 1)

        Dim Sql2 As String
        Dim Sql1 As String

        ' Sql1 takes current prices from cu_pr and Sql2 takes historical prices in effect on
        ' Get_SD (EffectiveDate <= SD < ExpireDate). Each side fills a missing price with the
        ' other one, so PricePlusTax 0 with BackUpPlusTax 12 yields 12 for both.
        Sql1 = "Select CU_PR.CF_ID, Cu_PR.Product_ID,(Case When PricePlusTax>0 Then PricePlusTax Else BackUpPlusTax End) As 批量含税价,(Case When BackUpPlusTax>0 Then  BackUpPlusTax Else PricePlusTax End) As 备品含税价 From cu_pr  " _
            & " Where cu_pr.cf_id =" & CF_ID & " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0)  "
        Sql2 = "Select CF_ID, Product_ID,(Case When PricePlusTax>0 Then PricePlusTax Else BackUpPlusTax End) As 批量含税价,(Case When BackUpPlusTax>0 Then  BackUpPlusTax Else PricePlusTax End) As 备品含税价 From cu_pr_his  " _
            & " Where cf_id = " & CF_ID & " And '" & Get_SD() & "' >= EffectiveDate And '" & Get_SD() & "' < ExpireDate " _
            & " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "
        Dim Sql2x As String
        ' Keeps the lowest price per product across the current and historical rows. If the
        ' current price is 10 and the historical price is 9, then 9 is used.
        Sql2x = "Select CF_ID,Product_ID,Min(批量含税价) As 批量含税价, Min(备品含税价) As 备品含税价 From (" & Sql1 & " union all " & Sql2 & ") As PrUnion Group By CF_ID, Product_ID"

        Dim Sql As String
        Sql = " Select " & Get_CF_CC(CF_ID) & "DatePart(Month,Ac_Date) As 月份, "
        ' Titles 802, 805 and 821 are valued at the batch price with Ac_IO negated: 5 units, Ac_IO
        ' -1 and price 20 give 100. Title 811 uses the spare-part price on the raw quantity,
        ' without Ac_IO.
        Sql = Sql & " Sum(Case When (Ac.Ac_Title_ID = 802 Or Ac.Ac_Title_ID = 805 Or Ac.Ac_Title_ID = 821) Then -Ac.Ac_IO*Ac_Quantity*Px.批量含税价 "
        Sql = Sql & " When Ac_Title_ID=811 Then Ac_Quantity*Px.备品含税价 Else 0 End) As 金额 "
        Sql = Sql & " From [" & iBook.Ac_Table & "] As Ac "
        ' The inner join drops ledger rows for products that have no non-zero price in either
        ' source.
        Sql = Sql & " Inner Join (" & Sql2x & ") As Px On Ac.Product_ID=Px.Product_ID "
        Sql = Sql & " Where Ac_Date>='" & SD & "' And Ac_Date< '" & Get_ED() & "'"
        Sql = Sql & " And Ac.Ac_Entity = " & CF_ID & vbCrLf
        Sql = Sql & " And Ac.Ac_Title_ID In (802,805,811,821) "
        Sql = Sql & " Group by DatePart(Month,Ac_Date)"

        Dim dt As DataTable
        dt = GetTable(Sql, True)
        Return dt
    End Function

    Public Sub ShowDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable
        dt = GetDetail_Invoiced_Accu(CF_ID, Product_ID)
        Me.dgvRDetail.DataSource = Nothing
        Me.dgvRDetail.DataSource = dt
        DV_Format_Columns(Me.dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        DV_Format_Columns(Me.dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
    End Sub

    ''' <summary>
    ''' Gives the monthly year-to-date invoiced quantity for one product. It filters on Bu_ID
    ''' (iBu.ID), whereas the penalty and unpaid queries filter on Company_ID, and it excludes
    ''' penalty invoices (type 4).
    ''' </summary>
    Public Function GetDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As System.Data.DataTable
        Dim SD As Date
        SD = New Date(Ye, 1, 1)

        Dim sql As String
        Sql = "Select " & Get_CF_CC(CF_ID) & ""
        Sql = Sql & " DatePart(Month,CI_Date) As 月份, Sum(CII.Qty) As 开票数量  "
        Sql = Sql & " From Cu_Invoice "
        Sql = Sql & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        Sql = Sql & " Where "
        Sql = Sql & " Cu_Invoice.Bu_ID=" & iBu.ID
        Sql = Sql & " And Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        Sql = Sql & " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.Product_ID=" & Product_ID
        Sql = Sql & " And Not Cu_Invoice.CI_Type=4 "
        Sql = Sql & " Group by DatePart(Month,CI_Date)"


        Dim dt As DataTable
        dt = GetTable(Sql, True)

        Return dt
    End Function

    Public Sub ShowDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable
        dt = GetDetail_Invoiced_Value_Accu(CF_ID)
        Me.dgvRDetail.DataSource = Nothing
        Me.dgvRDetail.DataSource = dt
        DV_Format_Columns(Me.dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
    End Sub
    ''' <summary>
    ''' Same window and filters as GetDetail_Invoiced_Accu, but it sums MoneyPlusTax across all
    ''' products of the customer.
    ''' </summary>
    Public Function GetDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer) As System.Data.DataTable
        Dim SD As Date
        SD = New Date(Ye, 1, 1)
        Dim sql As String
        Sql = "Select " & Get_CF_CC(CF_ID) & ""
        Sql = Sql & " DatePart(Month,CI_Date) As 月份, Sum(MoneyPlusTax) As 含税金额 "
        Sql = Sql & " From Cu_Invoice "
        Sql = Sql & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        Sql = Sql & " Where "
        Sql = Sql & " Cu_Invoice.Bu_ID=" & iBu.ID
        Sql = Sql & " And Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        Sql = Sql & " And Cu_Invoice.CF_ID=" & CF_ID
        Sql = Sql & " And Not Cu_Invoice.CI_Type=4 "
        Sql = Sql & " Group by DatePart(Month,CI_Date)"


        Dim dt As DataTable
        dt = GetTable(Sql, True)

        Return dt
    End Function
    Public Sub ShowDetail_Pay_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable
        dt = GetDetail_Pay_Accu(CF_ID)
        Me.dgvRDetail.DataSource = Nothing
        Me.dgvRDetail.DataSource = dt
        DV_Format_Columns(Me.dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Gives monthly year-to-date payments, filtered by the paying customer on CU_Pay and by the
    ''' company of the linked invoice.
    ''' </summary>
    Public Function GetDetail_Pay_Accu(ByVal CF_ID As Integer) As System.Data.DataTable
        Dim sd As Date
        sd = New Date(Ye, 1, 1)
        Dim Sql As String
        Sql = "Select DatePart(Month,Pay_Date) As 月份, Sum(CU_Pay_Invoice.PI_Money) As 金额, "
        ' The inner query also splits each month into Cash and Acceptance, treating a null
        ' Is_Acceptance as cash. The outer query below keeps only the month and the re-summed
        ' total.
        Sql = Sql & " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        Sql = Sql & " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        Sql = Sql & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        Sql = Sql & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        Sql = Sql & " Where CU_Invoice.Company_ID=" & Me.iBu.Company.ID
        Sql = Sql & " And CU_Pay.CF_ID = " & CF_ID & " And Pay_Date>='" & sd & "' And Pay_Date<'" & Get_ED() & "' "
        Sql = Sql & "  Group by DatePart(Month,Pay_Date)"

        Dim SqlX As String
        ' Wraps the monthly totals to prepend the Get_CF_CC columns and sort the rows by month.
        SqlX = "Select " & Get_CF_CC(CF_ID) & "月份, Sum(金额) As 金额 From (" & Sql & ") As Ux Group By 月份 Order By 月份 "
        Return GetTable(SqlX, True)
    End Function
    Public Sub ShowDetail_Punish_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable
        dt = GetDetail_Punish_Accu(CF_ID)
        Me.dgvRDetail.DataSource = Nothing
        Me.dgvRDetail.DataSource = dt
        DV_Format_Columns(Me.dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub
    ''' <summary>
    ''' Same two-part union as GetDetail_Warrant_Money, but it runs year-to-date from January 1 of
    ''' Ye and has no facility-list restriction from AW.
    ''' </summary>
    Public Function GetDetail_Punish_Accu(ByVal CF_ID As Integer) As System.Data.DataTable
        Dim sd As Date
        sd = New Date(Ye, 1, 1)
        Dim Sql As String

        Sql = "Select " & Get_CF_CC(CF_ID) & ""
        Sql = Sql & " '客户罚金发票' As 类型, CI_Date As 发票日期, CI_No As 号码, -CI_MoneyPlusTax As 金额 "
        Sql = Sql & " From Cu_Invoice "
        Sql = Sql & " Where "
        Sql = Sql & " Cu_Invoice.CI_Date> = '" & sd & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        Sql = Sql & " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        Sql = Sql & " And Cu_Invoice.CF_ID = " & CF_ID
        Sql = Sql & " And Cu_Invoice.CI_Type=4 "
        Dim T1 As String
        Dim T2 As String
        T1 = Sql

        Sql = "Select " & Get_CF_CC(CF_ID) & ""
        Sql = Sql & " '我方开票扣减' As 类型, CI_Date As 发票日期, CI_No As 号码, - SV_CII.Money*(1+SV_CII.TaxRate) As 金额 "
        Sql = Sql & " From Cu_Invoice "
        Sql = Sql & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        Sql = Sql & " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        Sql = Sql & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        Sql = Sql & " Where "
        Sql = Sql & " Cu_Invoice.CI_Date> = '" & sd & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        Sql = Sql & " And Cu_Invoice.CF_ID =" & CF_ID
        Sql = Sql & " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        Sql = Sql & " And Cu_Invoice.CI_Type<> 4 "
        Sql = Sql & " And Sale_Value.Ac_Title_ID = " & 2351
        Sql = Sql & " And Cu_Invoice.CF_ID=" & CF_ID
        T2 = Sql

        Sql = T1 & " Union All " & T2
        Return GetTable(Sql, True)
    End Function

    ''' <summary>
    ''' Renames column captions, then builds a three-row header: a group row, a sub-group row and
    ''' the caption row. Adjacent equal texts merge across columns.
    ''' </summary>
    Public Sub SetupColumnHeader()
        Me.fgMR.Cols("配套出库").Caption = "配套"
        Me.fgMR.Cols("备品出库").Caption = "备品"
        Me.fgMR.Cols("零售出库").Caption = "零售"
        Me.fgMR.Cols("本月结余").Caption = "结余"
        Me.fgMR.Cols("合格结余").Caption = "合格"
        Me.fgMR.Cols("不合格结余").Caption = "不合格"

        Me.fgMR.Cols("结算上月结余").Caption = "上月结余"
        Me.fgMR.Cols("结算本月入库").Caption = "本月入库"
        Me.fgMR.Cols("结算数量").Caption = "数量"
        Me.fgMR.Cols("结算本月结余").Caption = "本月结余"

        Me.fgMR.Cols("结余金额").Caption = "客户处结余金额"
        Me.fgMR.Cols("结余金额汇总").Caption = "客户处结余金额汇总"

        Me.fgMR.Cols("应收款上月结余").Caption = "上月结余"
        Me.fgMR.Cols("三包罚款").Caption = "三包"
        Me.fgMR.Cols("应收款本月结余").Caption = "本月结余"

        Me.fgMR.Cols("期初未结算数量").Caption = "数量"
        Me.fgMR.Cols("期初未结算金额").Caption = "金额"
        Me.fgMR.Cols("期初未结算金额汇总").Caption = "金额汇总"


        Me.fgMR.Cols("累计入库").Caption = "入库"
        Me.fgMR.Cols("累计出库").Caption = "数量"

        Me.fgMR.Cols("本月出库金额").Caption = "本月销售金额"
        Me.fgMR.Cols("本月出库金额汇总").Caption = "本月金额汇总"
        Me.fgMR.Cols("累计出库金额").Caption = "累计金额"

        Me.fgMR.Cols("累计结算数量").Caption = "数量"
        Me.fgMR.Cols("累计结算金额汇总").Caption = "金额"
        Me.fgMR.Cols("累计回款").Caption = "回款"
        Me.fgMR.Cols("累计三包").Caption = "三包"

        ' Moves the caption row to index 2, so rows 0 and 1 are free for the group and sub-group
        ' texts written below.
        Me.fgMR.Rows(0).Move(2)
        Dim t1 As New List(Of String)
        t1.AddRange(New String() _
            {"CF_ID", "客户", "项目", "No", "Product_ID", "名称", "编码", "客户图号" _
             , "上月结余", "入库", "入库", "入库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库" _
             , "本月销售金额" _
             , "本月结余", "本月结余", "本月结余", "本月结余", "库存金额(75%)", "库存金额汇总" _
             , "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况" _
             , "客户处结余金额", "客户处结余金额汇总" _
             , "应收款", "应收款", "应收款", "应收款", "应收款", "应收款" _
             , "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计"})
        Dim t2 As New List(Of String)
        t2.AddRange(New String() _
            {"CF_ID", "客户", "项目", "No", "Product_ID", "名称", "编码", "客户图号", "上月结余", "公司出库", "配套入库", "不合格入库", "配套", "备品", "零售", "退货", "退货", "其它" _
             , "本月销售金额" _
             , "结余", "其中", "其中", "其中", "库存金额(75%)", "库存金额汇总" _
             , "上月结余", "本月入库" _
             , "本月结算(开票)", "本月结算(开票)", "本月结算(开票)", "本月退件" _
             , "本月结余" _
             , "客户处结余金额", "客户处结余金额汇总" _
             , "上月结余", "本月票额", "本月收回", "本月收回", "本月收回", "本月结余" _
             , "期初未结算", "期初未结算", "期初未结算" _
             , "入库", "出库", "出库", "出库" _
             , "结算(开票)", "结算(开票)", "回款", "三包"})

        ' Column 0 is skipped, and column l takes entry l-1 from each list. Both lists need at
        ' least Cols.Count-1 entries, or the indexer throws ArgumentOutOfRangeException.
        For l = 1 To Me.fgMR.Cols.Count - 1
            Me.fgMR(0, l) = t1(l - 1)
            Me.fgMR(1, l) = t2(l - 1)
        Next
        ' Merging happens only where both the row and the column allow it, so all three header
        ' rows and every column are enabled.
        Me.fgMR.Rows(0).AllowMerging = True
        Me.fgMR.Rows(1).AllowMerging = True
        Me.fgMR.Rows(2).AllowMerging = True
        Me.fgMR.Rows(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        Me.fgMR.Rows(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        Me.fgMR.Rows(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        For i = 0 To Me.fgMR.Cols.Count - 1
            Me.fgMR.Cols(i).AllowMerging = True
        Next
        cfg_Hide_Columns(Me.fgMR, "CF_ID", False)
        cfg_Set_Col_Merging(Me.fgMR, "CF_ID,客户", True)
        cfg_Set_Width(Me.fgMR, "客户", 40)
        cfg_AutoSize_Columns(Me.fgMR, "Product_ID", 0)
        ' Every column from 上月结余 to the end gets the same width of 55.
        For i2 = Me.fgMR.Cols("上月结余").Index To Me.fgMR.Cols.Count - 1
            Me.fgMR.Cols(i2).Width = 55
        Next

        ' Sorting is turned off for every column except column 0.
        For i = 1 To Me.fgMR.Cols.Count - 1
            Me.fgMR.Cols(i).AllowSorting = False
        Next
    End Sub

End Class
