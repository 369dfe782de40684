' Builds SQL text for the drill-down tables of a per-customer sales report and runs it. Each
' GetDetail_ function returns a DataTable, and each ShowDetail_ sub binds that table to fgDetail
' and then formats columns. Every query opens its select list with Get_CF_CC, which supplies the
' 事业部 and 客户 columns for the given CF_ID. Several queries restrict dates to the half-open range
' from Get_SD() to Get_ED(). Where the optional SettleScope is honoured, 锐安 and 非锐安 add
' complementary filters and 全部 adds none; apart from the ShowDetail_ subs resetting
' fgDetail.DataSource, none of the members writes shared state.
Imports ERP
Imports DataControl
Imports C1.Win.C1FlexGrid
Partial Public Class SaleReport2018_Company
#Region "已开票但未结算的数量明细"
    Public Function GetDetail_InvoicedNormalNotQty(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        Dim SQL_SVCII As String = ""
        ' Distinct matters because a CII_ID that appears on several sv_cii rows would otherwise
        ' make the inner join on #temp_SVCII repeat that invoice line once per row.
        SQL_SVCII += "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID "
        SQL_SVCII += "where Sale_value.Ac_Title_ID in (2305,2349,2351,2399) And CF_ID = " & CF_ID
        Dim Sql_Temp As String = ""
        ' The temp table is dropped first because in SQL Server Select Into fails when #temp_SVCII
        ' already exists on the connection, as it can after an earlier call in the same session.
        Sql_Temp += "" & _
                 " if object_id('tempdb..#temp_SVCII') is not null " & _
                 " drop table #temp_SVCII ; " & _
                 " Select * Into #temp_SVCII From (" & SQL_SVCII & ") As X; "
        Dim SS As String = Sql_Temp & " Select " & Get_CF_CC(CF_ID) & ""
        SS += " CII.CII_ID, Cu_Invoice.CI_Date As 开票日期, CI_No As 发票号码, MoneyPlusTax As 含税金额,Ci_Remark As 备注 "
        SS += " From Cu_Invoice "
        SS += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SS += " Inner Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        SS += " Where "
        SS += " Cu_Invoice.Bu_ID=" & iBu.ID
        ' The lower bound is inclusive and the upper bound exclusive, so an invoice dated exactly
        ' Get_ED() falls outside this range.
        SS += " And Cu_Invoice.CI_Date>= " & DC.Date_Y(Get_SD()) & " And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        SS += " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        ' Invoices of CI_Type 4 are left out here; GetDetail_Warrant_Money lists exactly those, as
        ' 客户罚金发票.
        SS += " And Not Cu_Invoice.CI_Type=4 "
        ' 锐安 adds an Exists test on the ZenleVo_CP(CF_ID, PS_ID) query and 非锐安 adds Not Exists on
        ' the same query; the tests are complementary, so the two results together equal the 全部
        ' result.
        If SC = t_Sale_Report.SettleScope.锐安 Then
            SS += " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
        End If
        If SC = t_Sale_Report.SettleScope.非锐安 Then
            SS += " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
        End If
        SS += " Order By CII.CII_ID "
        Return DC.GetTable(SS, True)
    End Function
#End Region
#Region "其中：数量未开票汇总到发票"
    Public Sub ShowDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部)
        Dim tb As DataTable = GetDetail_NotInvoiced(CF_ID, PS_ID, t_Sale_Report.SettleScope.全部)
        fgDetail.DataSource = Nothing
        fgDetail.DataSource = tb
        C1_Common.CCommon.cfg_Hide_Columns_Empty(fgData, "生产基地,SV_ID")
        ' The format shows thousands separators and at most two decimals, e.g. 12345.678 as
        ' 12,345.68, 1234.5 as 1,234.5 and 0 as 0.
        C1_Common.CCommon.cfg_Format_Columns(fgData, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
        FormatDetailCommon(fgData)
    End Sub
    Public Function GetDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        ' The query text comes from SQL_Not_Invoiced_Qty_Detail, with Ye and Mo passed through
        ' unchanged.
        Return DC.GetTable(SQL_Not_Invoiced_Qty_Detail(Ye, Mo, CF_ID, PS_ID, t_Sale_Report.SettleScope.全部), True)
    End Function
#End Region

#Region "其中：应收类项，资金未回"
    Public Sub ShowDetail_NotPayLM(ByVal CF_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部)
        Dim tb As DataTable = GetDetail_NotPayLM(CF_ID, t_Sale_Report.SettleScope.全部)
        fgDetail.DataSource = tb
        C1_Common.CCommon.cfg_Format_Columns(fgData, "金额,未支付金额", "###,###,###,###,###,##0.##")
        FormatDetailCommon(fgData)
    End Sub
    Public Function GetDetail_NotPayLM(ByVal CF_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        ' SD is the cut-off: only invoices dated before it and only payments made before it are
        ' counted, so the result is what was still open at SD.
        Dim SD As DateTime = Get_SD()
        '已开票未付款的发票
        Dim SS As String
        ' Sums payments per invoice, so an invoice paid in several instalments contributes a
        ' single CPI_Money value to the outer join.
        SS = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        SS += " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        SS += " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        SS += " Where Cu_Invoice.CF_ID=" & CF_ID
        SS += " And Cu_Pay.Pay_Date<'" & SD & "' "
        ' The scope test is applied both here, to the payments summed, and again on the outer
        ' invoice list.
        If SC = t_Sale_Report.SettleScope.锐安 Then
            SS += " And Cu_Invoice.SubjectCompany_ID=6 "
        End If
        If SC = t_Sale_Report.SettleScope.非锐安 Then
            SS += " And Cu_Invoice.SubjectCompany_ID<>6 "
        End If
        SS += " Group By Cu_Pay_Invoice.CI_ID "
        Dim SR As String
        SR = "Select " & Get_CF_CC(CF_ID) & "Sc.Brief AS 结算公司,CI_Date As 发票日期, CI_No As 号码, "
        SR += " CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额 From Cu_Invoice "
        ' The inner join on Company drops any invoice whose SubjectCompany_ID has no Company row.
        SR += " Inner Join Company As SC On Cu_Invoice.SubjectCompany_ID=SC.Company_ID "
        ' The Left Join keeps invoices with no payment before SD; their CPI_Money is null, and
        ' Isnull turns it into 0, so the whole amount counts as unpaid.
        SR += " Left Join (" & SS & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        SR += " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & SD & "' "
        ' Example: 金额 10,000 with payments of 6,000 and 4,000 gives CPI_Money 10,000 and 未支付金额 0,
        ' so the row is dropped; with only the 6,000 payment, the row stays with 4,000. Overpaid
        ' invoices give a negative figure and are kept.
        SR += " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "
        If SC = t_Sale_Report.SettleScope.锐安 Then
            SR += " And Cu_Invoice.SubjectCompany_ID=6 "
        End If
        If SC = t_Sale_Report.SettleScope.非锐安 Then
            SR += " And Cu_Invoice.SubjectCompany_ID<>6 "
        End If
        Return DC.GetTable(SR, True)
    End Function
#End Region

#Region "其中：销售收入，已开票"
    Public Sub ShowDetail_Invoiced(ByVal CF_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部)
        Dim tb As DataTable = GetDetail_Invoiced(CF_ID, t_Sale_Report.SettleScope.全部)
        fgDetail.DataSource = Nothing
        fgDetail.DataSource = tb
        C1_Common.CCommon.cfg_Format_Columns(fgData, "金额", "###,###,###,###,###,##0.##")
        FormatDetailCommon(fgData)
    End Sub
    Public Function GetDetail_Invoiced(ByVal CF_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        Dim SS As String = ""
        SS += "Select " & Get_CF_CC(CF_ID) & ""
        SS += " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额 "
        SS += " From Cu_Invoice "
        SS += " Where "
        ' Filters on Bu_ID against iBu.ID, whereas the payment and unpaid queries filter on
        ' Company_ID against iBu.Company.ID.
        SS += " Cu_Invoice.Bu_ID=" & iBu.ID
        SS += " And Cu_Invoice.CI_Date> = " & DC.Date_Y(Get_SD()) & " And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        SS += " And Cu_Invoice.CF_ID = " & CF_ID
        SS += " And Cu_Invoice.CI_Type<>4 "
        If SC = t_Sale_Report.SettleScope.锐安 Then
            SS += " And Cu_Invoice.SubjectCompany_ID=6"
        End If
        If SC = t_Sale_Report.SettleScope.非锐安 Then
            SS += " And Cu_Invoice.SubjectCompany_ID<>6"
        End If
        Return DC.GetTable(SS, True)
    End Function
#End Region

#Region "其中：营业收入，现金回款"
    Public Sub ShowDetail_Cash(ByVal CF_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部)
        Dim tb As DataTable = GetDetail_Cash(CF_ID, t_Sale_Report.SettleScope.全部)
        fgDetail.DataSource = Nothing
        fgDetail.DataSource = tb
        C1_Common.CCommon.cfg_Format_Columns(fgData, "金额", "###,###,###,###,###,##0.##")
        FormatDetailCommon(fgData)
    End Sub
    ''' <summary>
    ''' Returns two row sets joined by Union All. The first holds payments recorded under this
    ''' company. The second holds payments recorded under another company that settle this company's
    ''' invoices through a Bu whose delegate Bu belongs to this company.
    ''' </summary>
    Public Function GetDetail_Cash(ByVal CF_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        'Cash
        Dim SS = "Select " & Get_CF_CC(CF_ID) & " Company.Brief As 结算公司, Pay_Date As 支付日期, Pay_Money As 金额 "
        SS += " From Cu_Pay "
        SS += DC.Join("Cu_Pay", "Company", "Company_ID")
        SS += " Where Cu_Pay.Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>=" & DC.Date_Y(Get_SD()) & " And Pay_Date<" & DC.Date_Y(Get_ED()) & " "
        ' A null Is_Acceptance counts as 0, so payments with no flag are listed here;
        ' GetDetail_Acceptance takes the rows where it is 1.
        SS += " And  isnull(Is_Acceptance,0)=0 "
        ' Distinct keeps one row per payment; a payment split over three invoices would otherwise
        ' join three times and be counted three times in 金额.
        Dim SUB_Bu As String = "Select Distinct Cu_Pay.CP_ID,Cu_Pay.Company_ID From CU_Pay "
        SUB_Bu += DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SUB_Bu += DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SUB_Bu += DC.Join("Cu_Pay", "Bu", "Bu_ID")
        ' Bu is reached through Cu_Pay.Bu_ID, and its Delegate_Bu_ID must point to a Bu owned by
        ' this company.
        SUB_Bu += " Inner Join Bu As Delegate On Bu.Delegate_Bu_ID=Delegate.Bu_ID "
        SUB_Bu += " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SUB_Bu += " And CU_Pay.Company_ID<>" & iBu.Company.ID
        SUB_Bu += " And Delegate.Company_ID=" & iBu.Company.ID
        SUB_Bu += " And CU_Pay.CF_ID=" & CF_ID
        Dim STR As String = "Select " & Get_CF_CC(CF_ID) & "Company.Brief As 结算公司, Pay_Date As 支付日期, Pay_Money As 金额 "
        STR += " From Cu_Pay "
        STR += " Inner Join (" & SUB_Bu & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        ' 结算公司 comes from P2.Company_ID, which is the Cu_Pay.Company_ID of the paying company, not
        ' this one.
        STR += DC.Join("P2", "Company", "Company_ID")
        ' The Company_ID <> test is the opposite of the first half's Company_ID = test, so no
        ' payment can appear in both halves of the union.
        STR += " Where Cu_Pay.Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>=" & DC.Date_Y(Get_SD()) & " And Pay_Date<" & DC.Date_Y(Get_ED()) & " "
        STR += " And  isnull(Is_Acceptance,0)=0 "
        Return DC.GetTable(SS & " Union All " & STR, True)
    End Function
#End Region

#Region "其中：营业收入，承兑"
    Public Sub ShowDetail_Acceptance(ByVal CF_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部)
        Dim tb As DataTable = GetDetail_Acceptance(CF_ID, t_Sale_Report.SettleScope.全部)
        fgDetail.DataSource = Nothing
        fgDetail.DataSource = tb
        C1_Common.CCommon.cfg_Format_Columns(fgData, "金额", "###,###,###,###,###,##0.##")
        FormatDetailCommon(fgData)
    End Sub
    ''' <summary>
    ''' Mirrors GetDetail_Cash with the Is_Acceptance test reversed and two extra columns; both
    ''' halves must list the same columns in the same order for Union All to succeed.
    ''' </summary>
    Public Function GetDetail_Acceptance(ByVal CF_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        '承兑
        'Acceptance
        Dim SS As String = "Select " & Get_CF_CC(CF_ID) & " Company.Brief As 结算公司,Pay_Date As 支付日期, Pay_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        SS += " From Cu_Pay "
        SS += DC.Join("Cu_Pay", "Company", "Company_ID")
        SS += " Where Cu_Pay.Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>=" & DC.Date_Y(Get_SD()) & " And Pay_Date<" & DC.Date_Y(Get_ED()) & " "
        SS += " And  isnull(Is_Acceptance,0)=1 "
        Dim SUB_Bu As String = "Select Distinct Cu_Pay.CP_ID,Cu_Pay.Company_ID From CU_Pay "
        SUB_Bu += DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SUB_Bu += DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SUB_Bu += DC.Join("Cu_Pay", "Bu", "Bu_ID")
        SUB_Bu += " Inner Join Bu As Delegate On Bu.Delegate_Bu_ID=Delegate.Bu_ID "
        SUB_Bu += " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SUB_Bu += " And CU_Pay.Company_ID<>" & iBu.Company.ID
        SUB_Bu += " And Delegate.Company_ID=" & iBu.Company.ID
        SUB_Bu += " And CU_Pay.CF_ID=" & CF_ID
        Dim STR As String = "Select " & Get_CF_CC(CF_ID) & " Company.Brief As 结算公司, Pay_Date As 支付日期, Pay_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        STR += " From Cu_Pay "
        STR += " Inner Join (" & SUB_Bu & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        STR += DC.Join("P2", "Company", "Company_ID")
        STR += " Where Cu_Pay.Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>=" & DC.Date_Y(Get_SD()) & " And Pay_Date<" & DC.Date_Y(Get_ED()) & " "
        STR += " And  isnull(Is_Acceptance,0)=1 "
        Return DC.GetTable(SS & " Union All " & STR, True)
    End Function
#End Region

#Region "其中：销售退货扣款、客户罚金"
    ''' <summary>
    ''' Combines two deductions, both shown as a negative 金额: CI_Type 4 invoices at their full taxed
    ''' amount, and lines of other invoices tied to Sale_Value rows with Ac_Title_ID 2351.
    ''' </summary>
    Function GetDetail_Warrant_Money(ByVal CF_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        Dim SS As String = "Select " & Get_CF_CC(CF_ID) & ""
        SS += " '客户罚金发票' As 类型, CI_Date As 发票日期, CI_No As 号码, -CI_MoneyPlusTax As 金额 "
        SS += " From Cu_Invoice "
        SS += " Where "
        SS += " Cu_Invoice.CI_Date> = " & DC.Date_Y(Get_SD()) & " And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        SS += " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SS += " And Cu_Invoice.CF_ID = " & CF_ID
        SS += " And Cu_Invoice.CI_Type=4 "
        If SC = t_Sale_Report.SettleScope.锐安 Then
            SS += " And Cu_Invoice.SubjectCompany_ID=6 "
        End If
        If SC = t_Sale_Report.SettleScope.非锐安 Then
            SS += " And Cu_Invoice.SubjectCompany_ID<>6 "
        End If
        Dim ST1 As String = SS
        SS = "Select " & Get_CF_CC(CF_ID) & ""
        ' The amount is rebuilt from sv_cii rather than taken from the invoice total, e.g. Money
        ' 1,000 at TaxRate 0.13 gives -1,130; an invoice with several such lines yields one row
        ' per line.
        SS += " '我方开票扣减' As 类型, CI_Date As 发票日期, CI_No As 号码, - SV_CII.Money*(1+SV_CII.TaxRate) As 金额 "
        SS += " From Cu_Invoice "
        SS += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SS += " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SS += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        SS += " Where "
        SS += " Cu_Invoice.CI_Date> = " & DC.Date_Y(Get_SD()) & " And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        SS += " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SS += " And Cu_Invoice.CI_Type<> 4 "
        SS += " And Sale_Value.Ac_Title_ID =" & 2351
        SS += " And Cu_Invoice.CF_ID=" & CF_ID
        If SC = t_Sale_Report.SettleScope.锐安 Then
            SS += " And Cu_Invoice.SubjectCompany_ID=6 "
        End If
        If SC = t_Sale_Report.SettleScope.非锐安 Then
            SS += " And Cu_Invoice.SubjectCompany_ID<>6 "
        End If
        Dim ST2 As String = SS
        ' ST1 was saved before SS was reused for the second query; otherwise the first query's
        ' text would have been lost.
        SS = ST1 & " Union All " & ST2
        Return DC.GetTable(SS, True)
    End Function
#End Region

#Region "应回未回"
    ''' <summary>
    ''' Same calculation as GetDetail_NotPayLM, but with Get_ED() as the cut-off and an extra 应付日期
    ''' column, so it lists invoices still open before Get_ED() rather than before Get_SD().
    ''' </summary>
    Public Function GetDetail_NotPay(ByVal CF_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        Dim ED As DateTime = Get_ED()
        '已开票未付款的发票
        Dim SS As String
        SS = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        SS += " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        SS += " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        SS += " Where Cu_Invoice.CF_ID=" & CF_ID
        SS += " And Cu_Pay.Pay_Date<'" & ED & "' "
        If SC = t_Sale_Report.SettleScope.锐安 Then
            SS += " And Cu_Invoice.SubjectCompany_ID=6"
        End If
        If SC = t_Sale_Report.SettleScope.非锐安 Then
            SS += " And Cu_Invoice.SubjectCompany_ID<>6"
        End If
        SS += " Group By Cu_Pay_Invoice.CI_ID "
        Dim SR As String
        SR = "Select " & Get_CF_CC(CF_ID) & "Sc.Brief As 结算公司,CI_Date As 发票日期, CI_No As 号码, "
        SR += " CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额, Expect_Pay_Date As 应付日期 From Cu_Invoice "
        SR += " Inner Join Company As SC On Cu_Invoice.SubjectCompany_ID=SC.Company_ID "
        SR += " Left Join (" & SS & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        SR += " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & ED & "' "
        SR += " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "
        If SC = t_Sale_Report.SettleScope.锐安 Then
            SR += " And Cu_Invoice.SubjectCompany_ID=6"
        End If
        If SC = t_Sale_Report.SettleScope.非锐安 Then
            SR += " And Cu_Invoice.SubjectCompany_ID<>6"
        End If
        Return DC.GetTable(SR, True)
    End Function
#End Region
#Region "其他 保留"
    Public Function GetDetail_LocalOut_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        Dim SD As DateTime = New DateTime(Ye, 1, 1)
        Dim AoBs As System.Collections.Generic.List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.销售部业务帐, Get_SD(), Get_ED())
        ' With no book of type 销售部业务帐, the function returns Nothing rather than an empty table, so
        ' callers must test for Nothing.
        If AoBs.Count = 0 Then Return Nothing
        Dim Ps As New ERP.t_Ps_Version(PS_ID)
        ' One unit price is looked up for the product version and applied to every month, so 金额 is
        ' 数量 times UPrice; e.g. 40 units at 12.5 give 500.
        Dim UPrice As Decimal = Get_PS_Price(SharePrice, ShareOldPrice, ShareFuturePrice, CF_ID, PS_ID, Ps.f_Product_ID)
        Dim SS As String = ""
        For i As Integer = 0 To AoBs.Count - 1 Step 1
            Dim Ac_Book As Ac_Book = AoBs(i)
            ' Quantity is multiplied by -Ac_IO, so a row with Ac_IO 1 and Ac_Quantity 50
            ' contributes -50, and one with Ac_IO -1 contributes +50.
            Dim ss1 = " Select Ac.Ac_Date, -Ac.Ac_IO * Ac.Ac_Quantity As Qty " & _
                     " From " & Ac_Book.Ac_Table & " As Ac " & DC.Join("Ac", "Ac_Title", "Ac_Title_ID") & _
                     " Where Ac.Ac_Title_ID In (" & 658 & "," & 657 & "," & 606 & "," & 616 & ") " & _
                     " And Ac.Ac_Date>=" & DC.Date_Y(SD) & _
                     " And Ac.Ac_Date<'" & Get_ED() & "'" & _
                     " And Ac.Ac_Entity=" & CF_ID & _
                     " And Ac.PS_ID=" & PS_ID
            ' The first book starts the text and each later one is appended with Union All, so the
            ' outer query sums all books together per month.
            If i = 0 Then
                SS = ss1
            Else
                SS += " Union All " & ss1
            End If
        Next
        ' Grouping on DatePart(Month) gives one row per month number that has movements, with
        ' quantities from every book added together.
        SS = "Select " & Get_CF_CC(CF_ID) & "'成品库' As 帐,DatePart(Month,Ac_Date) As 月份,Sum(Qty) As 数量,Sum(Qty) *" & UPrice & " As 金额 " & _
                " From (" & SS & ") As Ac " & _
                " Group by DatePart(Month,Ac_Date) "
        Return DC.GetTable(SS, True)
    End Function
    ''' <summary>
    ''' Reads a single ledger table found from iBu.ID and CF_ID and keeps the sign of Ac_IO, unlike
    ''' GetDetail_LocalOut_Accu, which negates it. Returns Nothing when no book is found.
    ''' </summary>
    Public Function GetDetail_SetIn_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        Dim SD As DateTime = New DateTime(Ye, 1, 1)
        Dim Ac_Book As Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If Ac_Book Is Nothing Then Return Nothing
        Dim Ps As New ERP.t_Ps_Version(PS_ID)
        Dim UPrice As Decimal = Get_PS_Price(SharePrice, ShareOldPrice, ShareFuturePrice, CF_ID, PS_ID, Ps.f_Product_ID)
        Dim SS As String = "Select " & Get_CF_CC(CF_ID) & "DatePart(Month,Ac_Date) As 月份,"
        SS += " Sum(Ac_Quantity*Ac.Ac_IO) As 数量,  "
        SS += " Sum(Ac.Ac_IO*Ac_Quantity*" & UPrice & ") As 金额 "
        SS += "  From [" & Ac_Book.Ac_Table & "] As Ac "
        SS += " Where Ac_Date>=" & DC.Date_Y(SD) & " And Ac_Date< " & DC.Date_Y(Get_ED()) & ""
        SS += " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        ' Only Ac_Title_ID 801 and 804 are counted here; GetDetail_OtherIn_Accu counts 800 and 809
        ' instead.
        SS += " And Ac_Title_ID In (801,804) "
        SS += " Group by DatePart(Month,Ac_Date)"
        Return DC.GetTable(SS, True)
    End Function
    Public Function GetDetail_OtherIn_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        Dim SD As DateTime = New DateTime(Ye, 1, 1)
        Dim AoBs As System.Collections.Generic.List(Of Ac_Book) = ERP.Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)
        ' A null list and an empty list both return Nothing, so the loop below always has at least
        ' one book and SSS is never left empty.
        If AoBs Is Nothing OrElse AoBs.Count = 0 Then Return Nothing
        Dim Ps As New ERP.t_Ps_Version(PS_ID)
        Dim UPrice As Decimal = Get_PS_Price(SharePrice, ShareOldPrice, ShareFuturePrice, CF_ID, PS_ID, Ps.f_Product_ID)
        Dim SS As String = ""
        Dim SSS As String = ""
        For i As Integer = 0 To AoBs.Count - 1 Step 1
            Dim Ac_Book As Ac_Book = AoBs(i)
            ' Each book becomes its own grouped query labelled with its name in 帐本, so months are
            ' summed per book rather than across books as in GetDetail_LocalOut_Accu.
            SS = "Select " & "'" & DC.Y(Ac_Book.Name) & "' As 帐本," & Get_CF_CC(CF_ID) & "DatePart(Month,Ac_Date) As 月份,"
            SS += " Sum(Ac_Quantity*Ac.Ac_IO) As 数量,  "
            SS += " Sum(Ac.Ac_IO*Ac_Quantity*" & UPrice & ") As 金额 "
            SS += "  From [" & Ac_Book.Ac_Table & "] As Ac "
            SS += " Where Ac_Date>=" & DC.Date_Y(SD) & " And Ac_Date< " & DC.Date_Y(Get_ED()) & ""
            SS += " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
            SS += " And Ac_Title_ID In (800,809) "
            If SC = t_Sale_Report.SettleScope.锐安 Then
                SS += " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ") "
            End If
            If SC = t_Sale_Report.SettleScope.非锐安 Then
                SS += " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ") "
            End If
            SS += " Group by DatePart(Month,Ac_Date)"
            If i = 0 Then
                SSS = SS
            Else
                ' Union All keeps every row. Rows from different books differ only by 帐本, so
                ' two books with the same name and the same monthly figures still give one row each.
                SSS += " Union All " & SS
            End If
        Next
        Return DC.GetTable(SSS, True)
    End Function
#End Region
#Region "工具"
    ''' <summary>
    ''' Returns a select-list fragment that ends in a comma and a space, so every caller places it
    ''' straight after Select, or after another column, and must follow it with at least one more
    ''' column.
    ''' </summary>
    Public Function Get_CF_CC(ByVal CF_ID As Integer) As String
        Dim CF As New t_Customer_Facility(CF_ID)
        Return " '" & DC.Y(iBu.CC.f_CC_Name) & "' As 事业部, '" & DC.Y(CF.f_CF_Chinese_Name) & "' As 客户, "
    End Function
#End Region
End Class
