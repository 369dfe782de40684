' Fills the report's drill-down grid dgvRDetail with detail rows for one CF_ID and, where given,
' one PS_ID. Each ShowDetail routine calls its matching GetDetail function, binds the returned
' DataTable and sometimes applies number formats through AA.DV_Format_Columns. The GetDetail
' functions build SQL text by concatenation and run it through DC.GetTable. They share the form's
' period state (Ye, Mo, Get_SD, Get_ED), the business unit iBu, and, for stock and sales queries,
' the account book found by Ac_Book.Get_Aw_AcBook_By_CF_ID. Period filters include the start date
' and exclude the end date, and the year-to-date queries start on January 1 of Ye and group by
' month.
Imports System.Data.SqlClient
Imports DataControl
Imports C1.Win.C1Chart
Imports C1.Win.C1FlexGrid
Imports ERP

Partial Public Class SaleReport_Union_CF


    ''' <summary>
    ''' Lists lots delivered to this CF_ID (L.Des_ID) whose net quantity for PS_ID in the account
    ''' book, counting only status 107 or 102 entries dated before the period end, is not zero.
    ''' Returns Nothing when the CF_ID has no account book, which leaves the grid without rows.
    ''' </summary>
    Private Function GetDetail_Inv_NotGood(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim AcBook As Ac_Book = Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AcBook Is Nothing Then
            Return Nothing
        End If

        ' Net quantity per lot is Sum(Ac_IO*Ac_Quantity), so a lot with +50 in and -50 out nets to
        ' 0 and the Having clause drops it. The inner join to LotStatus also drops lots whose
        ' status has no row there.
        Dim SQL As String = "select L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, LotStatus.LotStatus As 状态,L.LotDescription As 描述 " & _
            " from  " & _
            " (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty From [" & AcBook.Ac_Table & "] " & _
                " Where (Status_ID=" & 107 & " Or Status_ID=" & 102 & ")  And Ac_Date< '" & Get_ED() & "' And PS_ID= " & PS_ID & " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
            " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
            " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
            " Where L.Des_ID=" & CF_ID

        Return DC.GetTable(SQL, True)

    End Function


    ''' <summary>
    ''' Shows the not-invoiced sale lines as of the month returned by the GetLM helpers, with the
    ''' three quantity columns formatted.
    ''' </summary>
    Private Sub ShowDetail_NotInvoicedLm(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim Dt As DataTable = GetDetail_NotInvoicedLm(CF_ID, PS_ID)
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' The local Ye and Mo shadow the form's fields, so Me.Ye and Me.Mo are needed to build the
    ''' first day of the report month that DC.GetLM_Ye and DC.GetLM_Mo work from.
    ''' </summary>
    Private Function GetDetail_NotInvoicedLm(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim Ye As Integer = DC.GetLM_Ye(New Date(Me.Ye, Me.Mo, 1))
        Dim Mo As Integer = DC.GetLM_Mo(New Date(Me.Ye, Me.Mo, 1))
        ' The book is checked here because SQL_Not_Invoiced_Qty_Detail fetches it again and reads
        ' AcBook.ID without a check, so calling it with no book would fail.
        Dim AcBook As Ac_Book = Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AcBook Is Nothing Then
            Return Nothing
        End If
        Dim SQL As String = SQL_Not_Invoiced_Qty_Detail(Ye, Mo, CF_ID, PS_ID)
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Returns SQL listing sale lines of this book, CF_ID and PS_ID dated before the end of month
    ''' Y/M that still have an uninvoiced quantity at that date. Example: Ac_IO 1, S_Qty 100 and 60
    ''' invoiced gives 原数量 100, 已开票数 60, 未开票数 40. With no invoice, 已开票数 is null and 未开票数 is 100.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty_Detail(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)
        Dim AcBook As Ac_Book = Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)

        ' The subquery sums invoiced quantity per sale line, counting only invoices dated before
        ' ED. Its inner joins leave out sale lines with no invoice item at all.
        Dim SqlInvoiced As String = " Select "
        SqlInvoiced &= " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        SqlInvoiced &= " From Sale_Value "
        SqlInvoiced &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SqlInvoiced &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SqlInvoiced &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SqlInvoiced &= " Where Sale_Value.Ac_Book_ID=" & AcBook.ID
        SqlInvoiced &= " And Sale_Value.S_Date <'" & ED & "' "
        SqlInvoiced &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID
        SqlInvoiced &= " And CU_Invoice.CI_Date <'" & ED & "' "

        SqlInvoiced &= " Group By Sale_Value.SV_ID "

        Dim SQL As String = "Select "
        SQL &= "Company.Brief As 公司,"
        SQL &= " S_Date As 日期, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        SQL &= " From Sale_Value "
        SQL &= " Inner Join Company On Sale_Value.Company_ID=Company.Company_ID "
        SQL &= " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "

        ' A left join is required so that sale lines never invoiced still appear, with a null
        ' Invoiced_Qty.
        SQL &= " Left Join (" & SqlInvoiced & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "

        SQL &= " Where Sale_Value.Ac_Book_ID=" & AcBook.ID
        SQL &= " And S_Date <'" & ED & "' "
        SQL &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID
        ' The remaining-quantity expression is repeated because a select alias cannot be used in
        ' WHERE. Fully invoiced lines net to zero and are dropped.
        SQL &= " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "
        Return SQL
    End Function
#Region "--发票--"

    ''' <summary>
    ''' Unit price keeps up to ten decimals so tax-inclusive prices are not rounded in the grid,
    ''' while quantity and amount keep two.
    ''' </summary>
    Private Sub ShowDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        dgvRDetail.DataSource = GetDetail_InvoicedQty(CF_ID, PS_ID)
        AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")

        AA.DV_Format_Columns(dgvRDetail, "含税单价", "###,###,###,###,###,##0.##########")
        AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Lists invoice items of the current period for this business unit, CF_ID and PS_ID. Company
    ''' is joined twice: CA by Company_ID and CB by SubjectCompany_ID. Tax-inclusive price is
    ''' (1+TaxRate)*Price, so price 10 at rate 0.13 shows 11.3, and a null rate counts as 0.
    ''' </summary>
    Private Function GetDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable

        Dim SQL As String = "Select "
        SQL &= " CA.Brief As 生产, CB.Brief As 开票,"
        SQL &= " Cu_Invoice.CI_Date As 开票日期, CI_No As 发票号码,  CII.Qty As 开票数量, isnull(CII.TaxRate,0) AS 税率, (1+ isnull(CII.TaxRate,0))*CII.Price As 含税单价, MoneyPlusTax As 含税金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Company As CA On Cu_Invoice.Company_ID=CA.Company_ID "
        SQL &= " Inner Join Company As CB On Cu_Invoice.SubjectCompany_ID=CB.Company_ID "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "

        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        ' CI_Type 4 invoices are left out here and in the other invoice totals.
        ' GetDetail_Warrant_Money and GetDetail_Punish_Accu select only that type.
        SQL &= " And Not Cu_Invoice.CI_Type=4 "

        Return DC.GetTable(SQL, True)
    End Function


    ''' <summary>
    ''' Same columns as ShowDetail_NotInvoicedLm, but the cut-off is the form's own Ye and Mo.
    ''' </summary>
    Private Sub ShowDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        dgvRDetail.DataSource = GetDetail_NotInvoiced(CF_ID, PS_ID)
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
    End Sub

    Private Function GetDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable

        Dim AcBook As Ac_Book = Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AcBook Is Nothing Then
            Return Nothing
        End If
        ' Ye and Mo here are the form's fields, because this function declares no locals of those
        ' names.
        Return DC.GetTable(SQL_Not_Invoiced_Qty_Detail(Ye, Mo, CF_ID, PS_ID), True)

    End Function


    ''' <summary>
    ''' Shows invoices that were still unpaid before the report period began.
    ''' </summary>
    Private Sub ShowDetail_NotPayLM(ByVal CF_ID As Integer)

        Dim Dt As DataTable = GetDetail_NotPayLM(CF_ID)
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Opening balance of unpaid invoices: only invoices dated before SD and payments dated before
    ''' SD are counted. Example: a 1000 invoice with payments of 300 and 200 before SD shows 未支付金额
    ''' 500. A payment made on SD itself is not subtracted.
    ''' </summary>
    Private Function GetDetail_NotPayLM(ByVal CF_ID As Integer) As DataTable
        Dim SD As Date = Get_SD()

        ' Sums, per invoice, the amounts allocated to it from payments, using the Cu_Pay_Invoice
        ' link rows.
        Dim SQLPay As String = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        SQLPay &= " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        SQLPay &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        SQLPay &= " Where Cu_Invoice.CF_ID=" & CF_ID
        SQLPay &= " And Cu_Pay.Pay_Date<'" & SD & "' "
        SQLPay &= " And Cu_Invoice.SubjectCompany_ID=" & Bu.Company.ID
        SQLPay &= " Group By Cu_Pay_Invoice.CI_ID "

        Dim SQLD As String = "Select  Company_Bu.Brief As 生产, CompanyI.Brief As 开票公司, "
        SQLD &= " CI_Date As 发票日期, CI_No As 号码,  CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额 From Cu_Invoice "
        SQLD &= " Inner Join Company As CompanyI On Cu_Invoice.SubjectCompany_ID=CompanyI.Company_ID "
        SQLD &= " Inner Join Company As Company_Bu On Cu_Invoice.Company_ID=Company_Bu.Company_ID "
        ' A left join keeps invoices with no payment. Isnull then treats their paid total as 0, so
        ' the full amount stays unpaid.
        SQLD &= " Left Join (" & SQLPay & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "

        SQLD &= " Where Cu_Invoice.SubjectCompany_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & SD & "' "
        ' Fully paid invoices are hidden. Any nonzero remainder, including a negative one, is
        ' kept.
        SQLD &= " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "

        Return DC.GetTable(SQLD, True)

    End Function

    ''' <summary>
    ''' Binds the invoice list without any column formatting.
    ''' </summary>
    Private Sub ShowDetail_Invoiced(ByVal CF_ID As Integer)

        Dim Dt As DataTable = GetDetail_Invoiced(CF_ID)
        dgvRDetail.DataSource = Dt

    End Sub
    ''' <summary>
    ''' Lists invoice headers of the current period for this business unit and CF_ID, one row per
    ''' invoice with its tax-inclusive total, excluding CI_Type 4.
    ''' </summary>
    Private Function GetDetail_Invoiced(ByVal CF_ID As Integer) As DataTable

        Dim SQL As String = "Select "

        SQL &= " Company_Bu.Brief As 生产,CompanyI.Brief As 开票公司, CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Company As CompanyI On Cu_Invoice.SubjectCompany_ID=CompanyI.Company_ID "
        SQL &= " Inner Join Company As Company_Bu On Cu_Invoice.Company_ID=Company_Bu.Company_ID "
        SQL &= " Where "

        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CF_ID = " & CF_ID
        SQL &= " And Cu_Invoice.CI_Type<>4 "

        Return DC.GetTable(SQL, True)

    End Function


#End Region

#Region "--资金--"

    ''' <summary>
    ''' Shows cash receipts of the period.
    ''' </summary>
    Private Sub ShowDetail_Cash(ByVal CF_ID As Integer)
        Dim Dt As DataTable = GetDetail_Cash(CF_ID)
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Payments count as cash when Is_Acceptance is 0 or null. They are filtered by the paying
    ''' record's Company_ID, not through invoices.
    ''' </summary>
    Private Function GetDetail_Cash(ByVal CF_ID As Integer) As DataTable
        Dim SQL As String = "Select Pay_Date As 支付日期, Pay_Money As 金额"
        SQL &= " From Cu_Pay "
        SQL &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL &= " And  isnull(Is_Acceptance,0)=0 "
        Return DC.GetTable(SQL, True)
    End Function

    Private Sub ShowDetail_Acceptance(ByVal CF_ID As Integer)

        Dim Dt As DataTable = GetDetail_Acceptance(CF_ID)
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Lists only payments with Is_Acceptance = 1, adding the acceptance number and due date. A
    ''' payment with any other flag value shows in neither this list nor the cash list.
    ''' </summary>
    Private Function GetDetail_Acceptance(ByVal CF_ID As Integer) As DataTable
        Dim SQL As String = "Select Pay_Date As 支付日期, Pay_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        SQL &= " From Cu_Pay "
        SQL &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL &= " And  isnull(Is_Acceptance,0)=1 "

        Return DC.GetTable(SQL, True)

    End Function

    Private Sub ShowDetail_Warrant_Money(ByVal CF_ID As Integer)

        Dim Dt As DataTable = GetDetail_Warrant_Money(CF_ID)
        dgvRDetail.DataSource = Dt

    End Sub

    ''' <summary>
    ''' Lists CI_Type 4 invoices dated in the period for this CF_ID. Unlike the other invoice
    ''' queries, it does not filter by business unit or company.
    ''' </summary>
    Private Function GetDetail_Warrant_Money(ByVal CF_ID As Integer) As DataTable

        Dim SQL As String = "Select "

        SQL &= " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Where "

        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CF_ID = " & CF_ID
        SQL &= " And Cu_Invoice.CI_Type=4 "

        Return DC.GetTable(SQL, True)

    End Function

    ''' <summary>
    ''' Shows invoices still unpaid at the end of the report period.
    ''' </summary>
    Private Sub ShowDetail_NotPay(ByVal CF_ID As Integer)

        Dim Dt As DataTable = GetDetail_NotPay(CF_ID)
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Same method as GetDetail_NotPayLM, but the cut-off is the period end ED for both invoice
    ''' dates and payment dates. It also shows Expect_Pay_Date.
    ''' </summary>
    Private Function GetDetail_NotPay(ByVal CF_ID As Integer) As DataTable
        Dim ED As Date = Get_ED()
        '应收
        Dim SQLPay As String = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        SQLPay &= " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        SQLPay &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "

        SQLPay &= " Where Cu_Invoice.CF_ID=" & CF_ID
        SQLPay &= " And Cu_Pay.Pay_Date<'" & ED & "' "
        SQLPay &= " And Cu_Invoice.SubjectCompany_ID=" & Bu.Company.ID
        SQLPay &= " Group By Cu_Pay_Invoice.CI_ID "

        Dim SQLD As String = "Select Company_Bu.Brief As 生产, CompanyI.Brief As 开票公司, CI_Date As 发票日期, CI_No As 号码,  CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额, Expect_Pay_Date As 应付日期 From Cu_Invoice "
        SQLD &= " Inner Join Company As CompanyI On Cu_Invoice.SubjectCompany_ID=CompanyI.Company_ID "
        SQLD &= " Inner Join Company As Company_Bu On Cu_Invoice.Company_ID=Company_Bu.Company_ID "
        SQLD &= " Left Join (" & SQLPay & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        SQLD &= " Where Cu_Invoice.SubjectCompany_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & ED & "' "

        SQLD &= " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "

        Return DC.GetTable(SQLD, True)
    End Function

#End Region

#Region "--统计--"

    ''' <summary>
    ''' Binds the year-to-date monthly inflow quantities.
    ''' </summary>
    Private Sub ShowDetail_SetIn_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim Dt As DataTable = GetDetail_SetIn_Accu(CF_ID, PS_ID)
        dgvRDetail.DataSource = Dt
    End Sub


    ''' <summary>
    ''' Sums signed quantity Ac_Quantity*Ac_IO per month from January 1 of Ye to the period end, for
    ''' entries whose Ac_Entity is CF_ID and whose title is in the listed set. Months with no
    ''' entries produce no row. Returns Nothing without an account book.
    ''' </summary>
    Private Function GetDetail_SetIn_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SD As Date = New Date(Ye, 1, 1)
        Dim AcBook As Ac_Book = Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AcBook Is Nothing Then
            Return Nothing
        End If
        Dim SQL As String = "Select "

        ' The company column is a literal made from iBu.Company.Brief after passing it through
        ' DC.Y, so every row carries the same name.
        SQL &= "'" & DC.Y(iBu.Company.Brief) & "' As 公司, "

        SQL &= " DatePart(Month,Ac_Date) As 月份,"
        SQL &= " Sum(Ac_Quantity*Ac_IO) As 数量 "

        SQL &= "  From [" & AcBook.Ac_Table & "] "
        SQL &= " Where Ac_Date>='" & SD & "' And Ac_Date< '" & Get_ED() & "'"
        SQL &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        SQL &= " And Ac_Title_ID In (800,801,804,808,809) "

        SQL &= " Group by DatePart(Month,Ac_Date)"

        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Binds the year-to-date monthly outflow quantities.
    ''' </summary>
    Private Sub ShowDetail_SetOut_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim Dt As DataTable = GetDetail_SetOut_Accu(CF_ID, PS_ID)
        dgvRDetail.DataSource = Dt

    End Sub


    ''' <summary>
    ''' Same shape as GetDetail_SetIn_Accu, with a different title set and a negated sign so
    ''' outflows read positive. For example, an entry with Ac_IO -1 and quantity 20 adds 20.
    ''' </summary>
    Private Function GetDetail_SetOut_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SD As Date = New Date(Ye, 1, 1)
        Dim AcBook As Ac_Book = Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AcBook Is Nothing Then
            Return Nothing
        End If

        Dim SQL As String = "Select "

        SQL &= "'" & DC.Y(iBu.Company.Brief) & "' As 公司, "

        SQL &= " DatePart(Month,Ac_Date) As 月份, "
        SQL &= " Sum(-Ac.Ac_IO*Ac_Quantity) As 数量 "

        SQL &= "  From [" & AcBook.Ac_Table & "] As Ac "
        SQL &= " Where Ac_Date>='" & SD & "' And Ac_Date< '" & Get_ED() & "'"
        SQL &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        SQL &= " And Ac_Title_ID In (802,805,811,821) "

        SQL &= " Group by DatePart(Month,Ac_Date)"

        Return DC.GetTable(SQL, True)
    End Function

    Private Sub ShowDetail_SetOut_Value_Accu(ByVal CF_ID As Integer)
        Dim Dt As DataTable = GetDetail_SetOut_Value_Accu(CF_ID)
        dgvRDetail.DataSource = Dt

    End Sub

    ''' <summary>
    ''' Values the year-to-date outflows by month, using prices effective on January 1 of Ye. Those
    ''' prices come from both cu_pr and cu_pr_his, and one price serves every month. Products with
    ''' no nonzero price on that date are dropped by the inner join.
    ''' </summary>
    Private Function GetDetail_SetOut_Value_Accu(ByVal CF_ID As Integer) As DataTable

        Dim SD As Date = New Date(Ye, 1, 1)
        Dim AcBook As Ac_Book = Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AcBook Is Nothing Then
            Return Nothing
        End If

        Dim SQLPU As String = "Select CU_PR.CF_ID, Cu_PR.PS_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价  From cu_pr  " & _
            " Where cu_pr.cf_id =" & CF_ID & " And '" & SD & "' >= cu_pr.EffectiveDate And '" & SD & "' < ExpireDate  And Not isnull(PricePlusTax,0)=0 "
        Dim SQLHis As String = "Select CF_ID, PS_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价  From cu_pr_his  " & _
            " Where cf_id = " & CF_ID & " And '" & SD & "' >= EffectiveDate And '" & SD & "' < ExpireDate  And Not isnull(PricePlusTax,0)=0 "
        ' Union all keeps duplicates, so the current and history tables are merged without
        ' de-duplication.
        Dim SQLPx As String = SQLPU & " Union all " & SQLHis

        Dim SQL As String = " Select "
        SQL &= "'" & DC.Y(iBu.Company.Brief) & "' As 公司, "
        SQL &= "DatePart(Month,Ac_Date) As 月份, "

        ' Titles 802, 805 and 821 use the negated signed quantity times the batch price: Ac_IO -1,
        ' quantity 10 and price 5 give 50. Title 811 uses the unsigned quantity times the
        ' spare-part price.
        SQL &= " Sum(Case When (Ac.Ac_Title_ID = 802 Or Ac.Ac_Title_ID = 805 Or Ac.Ac_Title_ID = 821) Then -Ac.Ac_IO*Ac_Quantity*Px.批量含税价 "
        SQL &= " When Ac_Title_ID=811 Then Ac_Quantity*Px.备品含税价 Else 0 End) As 金额 "
        SQL &= "  From [" & AcBook.Ac_Table & "] As Ac "
        SQL &= " Inner Join (" & SQLPx & ") As Px On Ac.PS_ID=Px.PS_ID "
        SQL &= " Where Ac_Date>='" & SD & "' And Ac_Date< '" & Get_ED() & "'"
        SQL &= " And Ac.Ac_Entity = " & CF_ID & vbCrLf
        SQL &= " And Ac.Ac_Title_ID In (802,805,811,821) "

        SQL &= " Group by DatePart(Month,Ac_Date)"

        Return DC.GetTable(SQL, True)
    End Function

#Region "--开票--"

    ''' <summary>
    ''' Binds the year-to-date invoiced quantities and amounts.
    ''' </summary>
    Private Sub ShowDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        dgvRDetail.DataSource = GetDetail_Invoiced_Accu(CF_ID, PS_ID)
    End Sub
    ''' <summary>
    ''' Groups year-to-date invoice items for this business unit, CF_ID and PS_ID by month and by
    ''' producing/invoicing company pair. A month can therefore yield several rows when more than
    ''' one company pair invoiced.
    ''' </summary>
    Private Function GetDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SD As Date = New Date(Ye, 1, 1)

        Dim SQL As String = "Select "

        SQL &= " Company_Bu.Brief As 生产,CompanyI.Brief As 开票公司, DatePart(Month,CI_Date) As 月份, Sum(CII.Qty) As 开票数量, Sum(MoneyPlusTax) As 含税金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Company As CompanyI On Cu_Invoice.SubjectCompany_ID=CompanyI.Company_ID "
        SQL &= " Inner Join Company As Company_Bu On Cu_Invoice.Company_ID=Company_Bu.Company_ID "

        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Where "

        SQL &= " Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        SQL &= " And Not Cu_Invoice.CI_Type=4 "

        SQL &= " Group by DatePart(Month,CI_Date),Company_Bu.Brief,CompanyI.Brief "

        Return DC.GetTable(SQL, True)
    End Function



    ''' <summary>
    ''' Binds the year-to-date invoiced amounts across all products.
    ''' </summary>
    Private Sub ShowDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer)
        dgvRDetail.DataSource = GetDetail_Invoiced_Value_Accu(CF_ID)

    End Sub
    ''' <summary>
    ''' Like GetDetail_Invoiced_Accu but without the PS_ID filter or company grouping. It gives one
    ''' total of item MoneyPlusTax per month.
    ''' </summary>
    Private Function GetDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer) As DataTable
        Dim SD As Date = New Date(Ye, 1, 1)

        Dim SQL As String = "Select "

        SQL &= "'" & DC.Y(iBu.Company.Brief) & "' As 公司, "
        SQL &= " DatePart(Month,CI_Date) As 月份, Sum(MoneyPlusTax) As 含税金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Where "

        SQL &= " Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CF_ID=" & CF_ID
        SQL &= " And Not Cu_Invoice.CI_Type=4 "


        SQL &= " Group by DatePart(Month,CI_Date)"

        Return DC.GetTable(SQL, True)
    End Function
#End Region
#End Region

#Region "--资金--"

    ''' <summary>
    ''' Shows year-to-date receipts per month.
    ''' </summary>
    Private Sub ShowDetail_Pay_Accu(ByVal CF_ID As Integer)

        Dim Dt As DataTable = GetDetail_Pay_Accu(CF_ID)
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")

    End Sub

    ''' <summary>
    ''' The inner query sums payment amounts allocated to invoices per month, filtered by the
    ''' invoice's Company_ID. The outer query regroups by month and keeps only 金额, so the Cash and
    ''' Acceptance split is computed and then dropped.
    ''' </summary>
    Private Function GetDetail_Pay_Accu(ByVal CF_ID As Integer) As DataTable
        Dim SD As Date = New Date(Ye, 1, 1)

        Dim SQL As String = "Select DatePart(Month,Pay_Date) As 月份, Sum(CU_Pay_Invoice.PI_Money) As 金额, "
        SQL &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        SQL &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "

        SQL &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")

        SQL &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And CU_Pay.CF_ID = " & CF_ID & " And Pay_Date>='" & SD & "' And Pay_Date<'" & Get_ED() & "' "
        SQL &= "  Group by DatePart(Month,Pay_Date)"

        ' The text from Get_CF_CC is placed directly before 月份 in the select list, so it has to be
        ' empty or end with a comma for the SQL to parse.
        Return DC.GetTable("Select " & Get_CF_CC(CF_ID) & "月份, Sum(金额) As 金额 From (" & SQL & ") As Ux Group By 月份 Order By 月份 ", True)
    End Function

#End Region

#Region "--扣款--"

    ''' <summary>
    ''' Binds the year-to-date CI_Type 4 totals.
    ''' </summary>
    Private Sub ShowDetail_Punish_Accu(ByVal CF_ID As Integer)
        dgvRDetail.DataSource = GetDetail_Punish_Accu(CF_ID)
    End Sub
    ''' <summary>
    ''' Sums CI_MoneyPlusTax of CI_Type 4 invoices per month from January 1 of Ye to the period end
    ''' for this CF_ID, with no business unit filter, like GetDetail_Warrant_Money.
    ''' </summary>
    Private Function GetDetail_Punish_Accu(ByVal CF_ID As Integer) As DataTable
        Dim SD As Date = New Date(Ye, 1, 1)
        Dim SQL As String = "Select "
        SQL &= "'" & DC.Y(iBu.Company.Brief) & "' As 公司, "
        SQL &= " DatePart(Month,CI_Date) As 月份, Sum(CI_MoneyPlusTax) As 金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Where "

        SQL &= " Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CF_ID = " & CF_ID
        SQL &= " And Cu_Invoice.CI_Type=4 "


        SQL &= "  Group by DatePart(Month,CI_Date)"

        Return DC.GetTable(SQL, True)
    End Function
#End Region

End Class
