' Builds per-customer detail queries for the detail grid and audits the main report grid fgMR
' against them. Each GetDetail_ function concatenates a SQL string filtered by CF_ID, sometimes
' Product_ID, the business unit and a date window ending before Get_ED(), then returns the
' DataTable from DC.GetTable. Each ShowDetail_ sub binds that result to dgvRDetail.
' CheckReportWithDetailSum walks the rows of fgMR and, for each report column, calls CheckSum,
' CheckSum_CF or CheckSum_ByMySelf, which find a GetDetail_ method by name through reflection, sum
' one of its columns and mark the cell with the "DetailNotMatch" style when the totals differ by 1
' or more. CheckDetailStop is shared: CheckReportWithDetailSum_Stop sets it, and the loop reads it
' at the start of each row.
Imports System.Reflection
Imports ERP
Imports DataControl

Partial Public Class SaleReport_Union_CF_Product

    ''' <summary>
    ''' Returns the customer's invoices dated before the end date that are still open, meaning the
    ''' tax-inclusive amount minus payments made before that date is not zero.
    ''' </summary>
    Private Function GetDetail_NotPay(ByVal CF_ID As Integer) As DataTable
        Dim m_ED As Date = Get_ED()

        ' Subquery that sums allocated PI_Money per invoice, counting only payments whose Pay_Date
        ' is strictly before the end date; the company filter here uses Bu.Company.ID while the
        ' outer query uses iBu.Company.ID.
        Dim PaySql As String = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice " & _
                        " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID " & _
                        " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        PaySql += " Where Cu_Invoice.CF_ID=" & CF_ID & _
               " And Cu_Pay.Pay_Date<'" & m_ED & "' " & _
               " And Cu_Invoice.SubjectCompany_ID=" & Bu.Company.ID & ""


        PaySql += " Group By Cu_Pay_Invoice.CI_ID "


        Dim IvSql As String = "Select Company_Bu.Brief As 生产, CompanyI.Brief As 开票公司, " & _
            "CI_Date As 发票日期, CI_No As 号码,  CI_MoneyPlusTax  As 金额, " & _
           "CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额, Expect_Pay_Date As 应付日期 From Cu_Invoice "
        IvSql &= " Inner Join Company As CompanyI On Cu_Invoice.SubjectCompany_ID=CompanyI.Company_ID " & _
        " Inner Join Company As Company_Bu On Cu_Invoice.Company_ID=Company_Bu.Company_ID " & _
        " Left Join (" & PaySql & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        IvSql &= " Where Cu_Invoice.SubjectCompany_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & m_ED & "' "
        ' Only an exact zero remainder is dropped, so a fully paid invoice (1000 − 1000)
        ' disappears while an overpaid one with a negative remainder stays.
        IvSql &= " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "

        Return DC.GetTable(IvSql, True)
    End Function


    Private Sub ShowDetail_SetIn_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim tb As DataTable = GetDetail_SetIn_Accu(CF_ID, Product_ID)
        dgvRDetail.DataSource = tb
    End Sub

    ''' <summary>
    ''' Monthly inbound quantity from January 1 of Ye up to the end date, read from the table of the
    ''' account book that Ac_Book.Get_Aw_AcBook_By_CF_ID returns. If there is no book it returns
    ''' Nothing, and the checks treat that like no detail.
    ''' </summary>
    Private Function GetDetail_SetIn_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        ' The window is Jan 1 of Ye inclusive to Get_ED() exclusive; every accumulated query uses
        ' this same window.
        Dim m_SD As Date = New Date(Ye, 1, 1)

        Dim Sql As String
        Dim AcBook As Ac_Book = Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AcBook Is Nothing Then
            Return Nothing
        End If

        Sql = "Select "
        Sql += "'" & DC.Y(iBu.Company.Brief) & "' As 公司, "
        Sql += " DatePart(Month,Ac_Date) As 月份,"
        ' The quantity is multiplied by Ac_IO, so postings with a negative Ac_IO reduce the
        ' month's total instead of adding to it.
        Sql += " Sum(Ac_Quantity*Ac_IO) As 数量 "
        ' The table name comes from the account book and is wrapped in brackets.
        Sql += "  From [" & AcBook.Ac_Table & "] "
        Sql += " Where Ac_Date>='" & m_SD & "' And Ac_Date< '" & Get_ED() & "'"
        Sql += " And Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbNewLine
        ' Only postings with these account titles count as inbound.
        Sql += " And Ac_Title_ID In (800,801,804,808,809) "
        Sql += " Group by DatePart(Month,Ac_Date)"

        Return DC.GetTable(Sql, True)
    End Function

    Private Sub ShowDetail_SetOut_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim tb As DataTable = GetDetail_SetOut_Accu(CF_ID, Product_ID)
        dgvRDetail.DataSource = tb
    End Sub

    ''' <summary>
    ''' Outbound counterpart of GetDetail_SetIn_Accu that uses a different title set and negates
    ''' Ac_IO*Ac_Quantity. Example: a posting with Ac_IO −1 and quantity 50 adds +50.
    ''' </summary>
    Private Function GetDetail_SetOut_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim m_SD As Date = New Date(Ye, 1, 1)

        Dim Sql As String
        Dim AcBook As Ac_Book = Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AcBook Is Nothing Then
            Return Nothing
        End If

        Sql = "Select "
        Sql += "'" & DC.Y(iBu.Company.Brief) & "' As 公司, "
        Sql += " DatePart(Month,Ac_Date) As 月份, "
        Sql += " Sum(-Ac.Ac_IO*Ac_Quantity) As 数量 "
        Sql += "  From [" & AcBook.Ac_Table & "] As Ac "
        Sql += " Where Ac_Date>='" & m_SD & "' And Ac_Date< '" & Get_ED() & "'"
        Sql += " And Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbNewLine
        Sql += " And Ac_Title_ID In (802,805,811,821) "
        Sql += " Group by DatePart(Month,Ac_Date)"

        Return DC.GetTable(Sql, True)
    End Function

    Private Sub ShowDetail_SetOut_Value_Accu(ByVal CF_ID As Integer)

        Dim tb As DataTable = GetDetail_SetOut_Value_Accu(CF_ID)
        dgvRDetail.DataSource = tb
    End Sub

    ''' <summary>
    ''' Monthly outbound value across all of the customer's products. Each posting is priced with
    ''' the price row valid on m_SD (January 1 of Ye), not the price valid on the posting date.
    ''' </summary>
    Private Function GetDetail_SetOut_Value_Accu(ByVal CF_ID As Integer) As DataTable
        Dim m_SD As Date = New Date(Ye, 1, 1)

        Dim AcBook As Ac_Book = Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AcBook Is Nothing Then
            Return Nothing
        End If

        ''存在缺陷 只能获得最新的点数！！！！！！！！

        Dim PxSql1 As String = "Select CU_PR.CF_ID, Cu_PR.Product_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价  From cu_pr " & _
       "  Where cu_pr.cf_id =" & CF_ID & " And " & _
       "'" & m_SD & "' >= cu_pr.EffectiveDate And '" & m_SD & "' < ExpireDate  And Not isnull(PricePlusTax,0)=0 "

        ' Same price lookup against cu_pr_his. Rows with a null or zero PricePlusTax are filtered
        ' out in both tables.
        Dim PxSql2 As String = "Select CF_ID, Product_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价  From cu_pr_his " & _
      "  Where cf_id = " & CF_ID & " And " & _
      "'" & m_SD & "' >= EffectiveDate And '" & m_SD & "' < ExpireDate  And Not isnull(PricePlusTax,0)=0 "

        ' Union All keeps duplicates, so every matching price row from either table joins
        ' separately to each posting of that product.
        Dim PxSql As String = PxSql1 & " Union all " & PxSql2

        '非厂家结算备品是否有价格???
        '  0 公里单价???
        Dim Sql As String
        Sql = " Select "
        Sql += "'" & DC.Y(iBu.Company.Brief) & "' As 公司, "
        Sql += "DatePart(Month,Ac_Date) As 月份, "
        ' Titles 802, 805 and 821 are valued at the batch price with the sign negated, and 811 at
        ' the backup price using the raw quantity. Example: 802 with Ac_IO −1, qty 10, price 50
        ' gives 500; 811 with qty 3 and backup price 20 gives 60. The Where clause keeps only
        ' these four titles, so Else 0 is not reached.
        Sql += " Sum(Case When (Ac.Ac_Title_ID = 802 Or Ac.Ac_Title_ID = 805 Or Ac.Ac_Title_ID = 821) Then -Ac.Ac_IO*Ac_Quantity*Px.批量含税价 " & _
                " When Ac_Title_ID=811 Then Ac_Quantity*Px.备品含税价 Else 0 End) As 金额 "

        Sql += "  From [" & AcBook.Ac_Table & "] As Ac "

        ' The inner join drops postings whose product has no qualifying price row on m_SD.
        Sql += " Inner Join (" & PxSql & ") As Px On Ac.Product_ID=Px.Product_ID "

        Sql += " Where Ac_Date>='" & m_SD & "' And Ac_Date< '" & Get_ED() & "'"

        ' There is no Product_ID filter, which matches its one-argument signature and its use
        ' through CheckSum_CF.
        Sql += " And Ac.Ac_Entity = " & CF_ID & vbNewLine
        Sql += " And Ac.Ac_Title_ID In (802,805,811,821) "

        Sql += " Group by DatePart(Month,Ac_Date)"

        Return DC.GetTable(Sql, True)
    End Function

    Private Sub ShowDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        dgvRDetail.DataSource = GetDetail_Invoiced_Accu(CF_ID, Product_ID)
    End Sub

    ''' <summary>
    ''' Invoiced quantity and tax-inclusive amount per month for one product, grouped by producing
    ''' company and invoicing company. CI_Type 4 invoices are excluded here and are the only ones
    ''' GetDetail_Punish_Accu selects.
    ''' </summary>
    Private Function GetDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim m_SD As Date = New Date(Ye, 1, 1)

        Dim Sql As String
        Sql = "Select "
        Sql += " Company_Bu.Brief As 生产,CompanyI.Brief As 开票公司, DatePart(Month,CI_Date) As 月份, Sum(CII.Qty) As 开票数量, Sum(MoneyPlusTax) As 含税金额 "
        Sql += " From Cu_Invoice "
        Sql += " Inner Join Company As CompanyI On Cu_Invoice.SubjectCompany_ID=CompanyI.Company_ID "
        Sql += " Inner Join Company As Company_Bu On Cu_Invoice.Company_ID=Company_Bu.Company_ID "
        ' The join to Cii reaches line items, so Qty and MoneyPlusTax are summed per line, and the
        ' product filter applies per line.
        Sql += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        Sql += " Where "
        Sql += " Cu_Invoice.CI_Date> = '" & m_SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        Sql += " And Cu_Invoice.Bu_ID=" & iBu.ID
        Sql += " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.Product_ID=" & Product_ID
        Sql += " And Not Cu_Invoice.CI_Type=4 "
        Sql += " Group by DatePart(Month,CI_Date),Company_Bu.Brief,CompanyI.Brief "
        Return DC.GetTable(Sql, True)
    End Function

    Private Sub ShowDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer)
        dgvRDetail.DataSource = GetDetail_Invoiced_Value_Accu(CF_ID)
    End Sub

    ''' <summary>
    ''' Same as GetDetail_Invoiced_Accu but summed over all products and without the company
    ''' grouping.
    ''' </summary>
    Private Function GetDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer) As DataTable
        Dim m_SD As Date = New Date(Ye, 1, 1)

        Dim Sql As String
        Sql = "Select "

        Sql += "'" & DC.Y(iBu.Company.Brief) & "' As 公司, "
        Sql += " DatePart(Month,CI_Date) As 月份, Sum(MoneyPlusTax) As 含税金额 "
        Sql += " From Cu_Invoice "
        Sql += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        Sql += " Where "
        Sql += " Cu_Invoice.CI_Date> = '" & m_SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        Sql += " And Cu_Invoice.Bu_ID=" & iBu.ID
        Sql += " And Cu_Invoice.CF_ID=" & CF_ID
        Sql += " And Not Cu_Invoice.CI_Type=4 "
        Sql += " Group by DatePart(Month,CI_Date)"

        Return DC.GetTable(Sql, True)
    End Function

    Private Sub ShowDetail_Pay_Accu(ByVal CF_ID As Integer)
        Dim tb As DataTable = GetDetail_Pay_Accu(CF_ID)
        dgvRDetail.DataSource = tb
        ' Formats 金额 only after binding, because the grid columns exist only once DataSource is
        ' set.
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' The inner query sums payment allocations per month and splits them into cash and acceptance
    ''' by Is_Acceptance, where a null counts as cash. The outer query re-aggregates only 金额 by
    ''' month and orders the result by month.
    ''' </summary>
    Private Function GetDetail_Pay_Accu(ByVal CF_ID As Integer) As DataTable
        Dim m_SD As Date = New Date(Ye, 1, 1)

        Dim Sql As String
        Sql = "Select DatePart(Month,Pay_Date) As 月份, Sum(CU_Pay_Invoice.PI_Money) As 金额, " & _
            " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, " & _
            " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        Sql += DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        Sql += DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        ' Filters on the invoice's Company_ID, not on SubjectCompany_ID.
        Sql += " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        Sql += " And CU_Pay.CF_ID = " & CF_ID & " And Pay_Date>='" & m_SD & "' And Pay_Date<'" & Get_ED() & "' "
        Sql += "  Group by DatePart(Month,Pay_Date)"

        ' The text from Get_CF_CC(CF_ID) sits directly before 月份 in the select list, so it has to
        ' be empty or end with a separator.
        Return DC.GetTable("Select " & Get_CF_CC(CF_ID) & "月份, Sum(金额) As 金额 From (" & Sql & ") As Ux " & _
                           "Group By 月份 Order By 月份 ", True)

    End Function

    Private Sub ShowDetail_Punish_Accu(ByVal CF_ID As Integer)
        dgvRDetail.DataSource = GetDetail_Punish_Accu(CF_ID)
    End Sub

    ''' <summary>
    ''' Monthly sum of CI_Type 4 invoice amounts for the customer. Unlike the other invoice queries,
    ''' it has no business-unit filter.
    ''' </summary>
    Private Function GetDetail_Punish_Accu(ByVal CF_ID As Integer) As DataTable
        Dim m_SD As Date = New Date(Ye, 1, 1)

        Dim Sql As String
        Sql = "Select "

        Sql += "'" & DC.Y(iBu.Company.Brief) & "' As 公司, "
        Sql += " DatePart(Month,CI_Date) As 月份, Sum(CI_MoneyPlusTax) As 金额 "
        Sql += " From Cu_Invoice "
        Sql += " Where "
        Sql += " Cu_Invoice.CI_Date> = '" & m_SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        Sql += " And Cu_Invoice.CF_ID = " & CF_ID
        Sql += " And Cu_Invoice.CI_Type=4 "
        Sql += "  Group by DatePart(Month,CI_Date)"

        Return DC.GetTable(Sql, True)
    End Function

    Public Sub CheckReportWithDetailSum()
        CheckDetailStop = False

        Dim MinR As Integer, MaxR As Integer
        ' A selection spanning more than one cell limits the rows checked (rows 5 to 3 give MinR
        ' 3, MaxR 5). A single-cell selection leaves both at 0.
        If fgMR.Selection.r1 <> fgMR.Selection.r2 Or fgMR.Selection.c1 <> fgMR.Selection.c2 Then
            MinR = Math.Min(fgMR.Selection.r1, fgMR.Selection.r2)
            MaxR = Math.Max(fgMR.Selection.r1, fgMR.Selection.r2)
        End If

        ' Both at zero means the whole grid is checked.
        If MinR = 0 And MaxR = 0 Then
            MinR = fgMR.Rows.Fixed
            MaxR = fgMR.Rows.Count - 1
        End If

        ' Clamps the range to data rows so fixed header rows are never read as data.
        For Ri As Integer = Math.Max(MinR, fgMR.Rows.Fixed) To Math.Min(MaxR, fgMR.Rows.Count - 1)
            If CheckDetailStop Then Exit For
            ' Shows a 1-based data-row counter. With one fixed row, Ri 1 displays "第1行".
            tssQueryStatus.Text = "第" & Ri - fgMR.Rows.Fixed + 1 & "行"
            ' Pumping messages here lets a click that calls CheckReportWithDetailSum_Stop run
            ' between rows.
            Application.DoEvents()

            ' Each call pairs a report column with a detail method name and the detail column
            ' whose sum should match it.
            CheckSum(Ri, "上月结余", "GetDetail_InvLm", "剩余数量")

            CheckSum(Ri, "配套入库", "GetDetail_GoodIn", "数量")

            CheckSum(Ri, "不合格入库", "GetDetail_NotGoodIn", "数量")


            CheckSum(Ri, "配套出库", "GetDetail_GoodOut", "数量")


            CheckSum(Ri, "备品出库", "GetDetail_BackOut", "数量")

            CheckSum(Ri, "零售出库", "GetDetail_RetailOut", "数量")

            CheckSum(Ri, "0公里", "GetDetail_NGOut", "数量")

            CheckSum(Ri, "三包", "GetDetail_WarrantIn", "数量")
            CheckSum(Ri, "其它", "GetDetail_OtherOut", "数量")

            CheckSum(Ri, "本月结余", "GetDetail_Inv_M", "剩余数量")

            CheckSum(Ri, "合格结余", "GetDetail_Inv_Good", "剩余数量")
            CheckSum(Ri, "不合格结余", "GetDetail_Inv_NotGood", "剩余数量")

            CheckSum(Ri, "在途", "GetDetail_Inv_Onway", "在途数量")

            ' Customer-level totals are checked against fgMR's own data rather than a query.
            CheckSum_ByMySelf(Ri, "库存金额汇总", "库存金额(75%)")


            CheckSum(Ri, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")

            CheckSum(Ri, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")

            CheckSum(Ri, "结算数量", "GetDetail_InvoicedQty", "开票数量")

            ' One detail method is checked against two report columns, summing a different detail
            ' column each time.
            CheckSum(Ri, "金额", "GetDetail_InvoicedQty", "含税金额")

            CheckSum(Ri, "本月退件", "GetDetail_NotGoodIn", "数量")

            CheckSum(Ri, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")
            CheckSum_ByMySelf(Ri, "结余金额汇总", "结余金额")

            '----cf---------
            CheckSum_CF(Ri, "应收款上月结余", "GetDetail_NotPayLM", "未支付金额")
            CheckSum_CF(Ri, "本月票额", "GetDetail_Invoiced", "金额")
            CheckSum_CF(Ri, "转账", "GetDetail_Cash", "金额")
            CheckSum_CF(Ri, "承兑", "GetDetail_Acceptance", "金额")
            CheckSum_CF(Ri, "三包罚款", "GetDetail_Warrant_Money", "金额")
            CheckSum_CF(Ri, "应收款本月结余", "GetDetail_NotPay", "未支付金额")
            '累计入库
            CheckSum(Ri, "累计入库", "GetDetail_SetIn_Accu", "数量")
            CheckSum(Ri, "累计出库", "GetDetail_SetOut_Accu", "数量")

            CheckSum_ByMySelf(Ri, "本月出库金额汇总", "本月出库金额")
            CheckSum_CF(Ri, "累计出库金额", "GetDetail_SetOut_Value_Accu", "金额")


            CheckSum(Ri, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
            CheckSum_CF(Ri, "累计结算金额汇总", "GetDetail_Invoiced_Value_Accu", "含税金额")

            CheckSum_CF(Ri, "累计回款", "GetDetail_Pay_Accu", "金额")
            CheckSum_CF(Ri, "累计三包", "GetDetail_Punish_Accu", "金额")
            Application.DoEvents()
        Next

        tssQueryStatus.Text = ""
    End Sub

    Public Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
    End Sub

    ''' <summary>
    ''' Marks a mismatched cell; the "DetailNotMatch" style must already exist in fgMR.Styles.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
        fgMR.SetCellStyle(Ri, Ci, fgMR.Styles("DetailNotMatch"))
    End Sub

    ''' <summary>
    ''' Passes when the report cell is empty or zero and there are no detail rows. Otherwise it
    ''' marks the cell when the summed detail differs by 1 or more. Example: report 100 against
    ''' detail 99.4 passes, while 98.9 is marked. A nonzero report with a Nothing table is also
    ''' marked.
    ''' </summary>
    Private Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim Ok As Boolean = False

        Dim CSi As Integer = CInt(fgMR.Item(Ri, "CF_ID"))
        Dim Pi As Integer = CInt(fgMR.Item(Ri, "Product_ID"))
        Dim Ci As Integer = fgMR.Cols(ColName).Index
        Dim DetailTb As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CSi, Pi)
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (DetailTb Is Nothing OrElse DetailTb.Rows.Count = 0) Then
            Ok = True
            Exit Sub
        Else
            Dim ReportValue As Decimal = DC.Isnull(fgMR.Item(Ri, Ci), 0)
            If ReportValue <> 0 Then
                If DetailTb Is Nothing Then
                    Ok = False
                End If
            End If
            If DetailTb IsNot Nothing Then
                ' Compute over zero rows yields DBNull, which Isnull turns into 0.
                Dim DetailValue As Decimal = DC.Isnull(DetailTb.Compute("Sum(" & DetailCol & ")", ""), 0)
                If Math.Abs(ReportValue - DetailValue) >= 1 Then
                    Ok = False
                Else
                    Ok = True
                    Exit Sub
                End If
            End If
        End If

        If Not Ok Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

    ''' <summary>
    ''' Same rule as CheckSum but keyed only by CF_ID. A Nothing detail table counts as 0, so a
    ''' nonzero report value is compared against zero.
    ''' </summary>
    Private Sub CheckSum_CF(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim Ok As Boolean = False
        Dim CSi As Integer = CInt(fgMR.Item(Ri, "CF_ID"))
        Dim Ci As Integer = fgMR.Cols(ColName).Index
        Dim DetailTb As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CSi)
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (DetailTb Is Nothing OrElse DetailTb.Rows.Count = 0) Then
            Ok = True
            Exit Sub
        Else
            Dim ReportValue As Decimal = DC.Isnull(fgMR.Item(Ri, Ci), 0)
            Dim DetailValue As Decimal = 0
            If DetailTb IsNot Nothing Then
                DetailValue = DC.Isnull(DetailTb.Compute("Sum(" & DetailCol & ")", ""), 0)
            End If
            If Math.Abs(ReportValue - DetailValue) >= 1 Then
                Ok = False
            Else
                Ok = True
                Exit Sub
            End If
        End If

        If Not Ok Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub

    ''' <summary>
    ''' Compares a customer total column with the sum of another column over every fgMR DataSource
    ''' row having the same CF_ID. Example: product rows of 300 and 200 mean the total column should
    ''' hold 500.
    ''' </summary>
    Private Sub CheckSum_ByMySelf(ByVal Ri As Integer, ByVal ColName As String, ByVal DetailCol As String)
        Dim Ok As Boolean = False
        Dim CSi As Integer = CInt(fgMR.Item(Ri, "CF_ID"))
        Dim Ci As Integer = fgMR.Cols(ColName).Index
        Dim DetailTb As DataTable = DirectCast(fgMR.DataSource, DataTable)
        Dim ReportValue As Decimal = DC.Isnull(fgMR.Item(Ri, Ci), 0)
        ' Brackets let column names containing parentheses, such as "库存金额(75%)", work inside
        ' Compute.
        Dim DetailValue As Decimal = DC.Isnull(DetailTb.Compute("Sum([" & DetailCol & "])", "CF_ID=" & CSi), 0)

        If Math.Abs(ReportValue - DetailValue) >= 1 Then
            Ok = False
        Else
            Ok = True
            Exit Sub
        End If

        If Not Ok Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub

    ''' <summary>
    ''' Finds the method by name case-insensitively, including private instance methods. An unknown
    ''' name makes GetMethod return Nothing and the Invoke call throw, while a name shared by
    ''' overloads raises an ambiguous-match error. A result that is not a DataTable comes back as
    ''' Nothing.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, _
                                           ByVal Product_ID As Integer) As DataTable
        Dim Obj = Me.GetType().GetMethod(FuncName, BindingFlags.IgnoreCase Or _
                                                              BindingFlags.Instance Or BindingFlags.Public Or _
                                                              BindingFlags.NonPublic).Invoke(Me, {CF_ID, Product_ID})
        If TypeOf Obj Is DataTable Then
            Exe_Query_By_Func_Name = DirectCast(Obj, DataTable)
        Else
            Exe_Query_By_Func_Name = Nothing
        End If

    End Function

    ''' <summary>
    ''' One-argument overload for customer-level detail methods; its lookup rules match the
    ''' two-argument form.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer) As DataTable
        Dim Obj = Me.GetType().GetMethod(FuncName, BindingFlags.IgnoreCase Or _
                                                              BindingFlags.Instance Or BindingFlags.Public Or _
                                                              BindingFlags.NonPublic).Invoke(Me, {CF_ID})
        If TypeOf Obj Is DataTable Then
            Exe_Query_By_Func_Name = DirectCast(Obj, DataTable)
        Else
            Exe_Query_By_Func_Name = Nothing
        End If

    End Function

End Class
