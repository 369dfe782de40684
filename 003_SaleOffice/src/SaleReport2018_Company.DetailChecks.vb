' Builds year-to-date detail queries per customer (CF_ID) and product (PS_ID) for the report grid,
' and checks the grid's summary cells against them. Each GetDetail_*_Accu function builds one SQL
' string covering the first day of year Ye up to, but not including, Get_ED(), and returns
' DC.GetTable's result, mostly grouped by month. CheckReportWithDetailSum walks the chosen data
' rows of fgPro and calls CheckSum once per summary column. CheckSum finds a detail function by
' name through Exe_Query_By_Func_Name, sums one column of the returned table, and styles the cell
' when the two values differ by 1 or more. The CheckDetailStop flag, set by
' CheckReportWithDetailSum_Stop, can end that loop between rows, because Application.DoEvents lets
' UI events run while it works.
Imports C1.Win.C1FlexGrid
Imports ERP
Imports DataControl
Imports C1_Common.CCommon


Partial Public Class SaleReport2018_Company

    ' Public WithEvents fgReport As C1FlexGrid  ' repeat; declared in SaleReport2018_Company.vb (property)

    Public Function GetDetail_SetOut_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        ' Every query here starts on the first day of year Ye; the upper bound from Get_ED() is
        ' exclusive.
        Dim StartDate As New Date(Ye, 1, 1)
        ' AwDate caps only the finished-goods book subqueries below, so their movements on or
        ' after it are excluded; the external-book queries do not use it.
        Dim AwDate As Date = Get_AW_CF_Date(CF_ID)
        Dim PsVersion As New t_Ps_Version(PS_ID)
        ' One unit price is applied to every row, so each 金额 is simply quantity times Price; e.g.
        ' a month with 数量 12 at Price 3.5 gives 金额 42.
        Dim Price As Decimal = Get_PS_Price(SharePrice, ShareOldPrice, ShareFuturePrice, CF_ID, PS_ID, PsVersion.f_Product_ID)
        Dim SQL As String = " "
        ' Each book returned here adds one subquery; the books are chosen by type and by the
        ' Get_SD()/Get_ED() range, not by the Ye window used in the Where clauses.
        Dim Books As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品库, Get_SD(), Get_ED())
        If Books.Count = 0 Then
            ' With no books, a Top 0 query keeps the same columns, so any Union All branches
            ' appended below still line up and the caller gets an empty table.
            SQL = "Select Top 0 " & Get_CF_CC(CF_ID) & "'外库初始化' As 帐, 0 As 月份, 0 As 数量, 0 As 金额 "
        Else
            Dim SubSQL As String = ""
            For Bi As Integer = 0 To Books.Count - 1
                Dim Book As Ac_Book = Books(Bi)
                SubSQL = "Select Ac_Date , "
                ' The sign is flipped per row: Ac_IO = -1 with Ac_Quantity 5 contributes +5, and
                ' Ac_IO = 1 with Ac_Quantity 5 contributes -5.
                SubSQL &= " -Ac_IO*Ac_Quantity As Ac_Quantity  "
                SubSQL &= "  From [" & Book.Ac_Table & "] As Ac "
                SubSQL &= " Where Ac_Date>=" & DC.Date_Y(StartDate) & " And Ac_Date< " & DC.Date_Y(Get_ED()) & " And Ac_Date< " & DC.Date_Y(AwDate) & " "
                SubSQL &= " And Ac.Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
                ' Only these four title IDs are counted from the finished-goods books.
                SubSQL &= " And Ac.Ac_Title_ID In (" & 658 & "," & 657 & "," & 606 & "," & 616 & ") "
                ' The first book starts the SQL and later books are appended with Union All, so
                ' rows from all books are kept, duplicates included.
                If Bi = 0 Then
                    SQL = SubSQL
                Else
                    SQL = SQL & " Union All " & SubSQL
                End If
            Next
            ' The unioned movement rows are wrapped once and summed per month of Ac_Date under the
            ' label '成品库出库'.
            SQL = "Select " & Get_CF_CC(CF_ID) & "'成品库出库' As 帐,DatePart(Month,Ac_Date) As 月份, Sum(Ac_Quantity) As 数量,   Sum(Ac_Quantity*" & Price & ") As 金额  From (" & SQL & ") As P  Group By DatePart(Month,Ac_Date) "
        End If
        ' External-book rows are added only for customers where Is_AW_CF is true, and they are
        ' appended to whatever the finished-goods part produced.
        If Is_AW_CF(CF_ID) Then
            Dim AwBooks As List(Of Ac_Book) = Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)
            If AwBooks IsNot Nothing Then
                ' Each external book adds two monthly groups: movements under the listed outgoing
                ' titles as '外库出库', and title 800 as '外库初始化'.
                For Bi As Integer = 0 To AwBooks.Count - 1
                    Dim AwBook As Ac_Book = AwBooks(Bi)
                    Dim AwSQL As String = "Select " & Get_CF_CC(CF_ID) & "'外库出库' As 帐, DatePart(Month,Ac_Date) As 月份, "
                    AwSQL &= " Sum(-Ac.Ac_IO*Ac_Quantity) As 数量, "
                    AwSQL &= " Sum(-Ac.Ac_IO*Ac_Quantity*" & Price & ") As 金额 "
                    AwSQL &= "  From [" & AwBook.Ac_Table & "] As Ac "
                    AwSQL &= " Where Ac_Date>=" & DC.Date_Y(StartDate) & " And Ac_Date< " & DC.Date_Y(Get_ED())
                    AwSQL &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
                    AwSQL &= " And Ac_Title_ID In (802,805,811,821,820) "
                    AwSQL &= " Group by DatePart(Month,Ac_Date) "
                    SQL = SQL & " Union All " & AwSQL
                    AwSQL = "Select " & Get_CF_CC(CF_ID) & "'外库初始化' As 帐, DatePart(Month,Ac_Date) As 月份, "
                    AwSQL &= " Sum(-Ac.Ac_IO*Ac_Quantity) As 数量, "
                    AwSQL &= " Sum(-Ac.Ac_IO*Ac_Quantity*" & Price & ") As 金额 "
                    AwSQL &= "  From [" & AwBook.Ac_Table & "] As Ac "
                    AwSQL &= " Where Ac_Date>=" & DC.Date_Y(StartDate) & " And Ac_Date< " & DC.Date_Y(Get_ED())
                    AwSQL &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
                    AwSQL &= " And Ac_Title_ID In (800) "
                    AwSQL &= " Group by DatePart(Month,Ac_Date) "
                    SQL = SQL & " Union All " & AwSQL
                    ' The on-way adjustment row is added only on the first external book, so it is
                    ' not repeated for customers with several books. dicOnwayAdjustMonth must also
                    ' hold CF_ID, or the lookup throws. A missing PS_ID in the customer's table
                    ' gives Qty 0. The quantity is negated, e.g. Qty 10 at Price 2 gives 数量 -10
                    ' and 金额 -20.
                    If Bi = 0 AndAlso dicOnWayAdjust.ContainsKey(CF_ID) Then
                        Dim AdjustMonth As Integer = dicOnwayAdjustMonth(CF_ID)
                        Dim AdjustQty As Decimal = -DC.Isnull(DC.Find_In_Table(dicOnWayAdjust(CF_ID), "PS_ID", PS_ID, "Qty"), 0)
                        Dim AdjustSQL As String = "Select " & Get_CF_CC(CF_ID) & "'初始化上月在途' As 帐, " & AdjustMonth & " As 月份," & AdjustQty & " As 数量," & AdjustQty * Price & " As 金额 "
                        SQL = SQL & " Union All " & AdjustSQL
                    End If
                Next
            End If
        End If
        ' CheckSum sums 数量 across every branch of this union, so all labels count toward the 累计出库
        ' check.
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Only the single external book from Get_Aw_AcBook_By_CF_ID is read, and Nothing is returned
    ''' when there is none; CheckSum treats Nothing like an empty table. The titles are those of the
    ''' '外库出库' branch above without 820, and the result has no quantity column.
    ''' </summary>
    Public Function GetDetail_SetOut_Value_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        Dim StartDate As New Date(Ye, 1, 1)
        Dim AwBook As Ac_Book = Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AwBook Is Nothing Then Return Nothing
        Dim PsVersion As New t_Ps_Version(PS_ID)
        Dim Price As Decimal = Get_PS_Price(SharePrice, ShareOldPrice, ShareFuturePrice, CF_ID, PS_ID, PsVersion.f_Product_ID)
        Dim SQL As String = " Select " & Get_CF_CC(CF_ID) & "DatePart(Month,Ac_Date) As 月份, "
        SQL &= " Sum(-Ac.Ac_IO*Ac_Quantity*" & Price & ") As 金额 "
        SQL &= " From [" & AwBook.Ac_Table & "] As Ac "
        SQL &= " Where Ac_Date>=" & DC.Date_Y(StartDate) & " And Ac_Date< " & DC.Date_Y(Get_ED())
        SQL &= " And Ac.Ac_Entity = " & CF_ID & vbCrLf
        SQL &= " And Ac.PS_ID=" & PS_ID
        SQL &= " And Ac.Ac_Title_ID In (802,805,811,821) "
        SQL &= " Group by DatePart(Month,Ac_Date)"
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Monthly invoiced quantity from invoice lines, limited to business unit iBu.ID. CI_Type 4
    ''' invoices are excluded here; GetDetail_Punish_Accu selects them separately.
    ''' </summary>
    Public Function GetDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        Dim StartDate As New Date(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID)
        SQL &= " DatePart(Month,CI_Date) As 月份, Sum(CII.Qty) As 开票数量  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = " & DC.Date_Y(StartDate) & " And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        SQL &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        SQL &= " Group by DatePart(Month,CI_Date)"
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Uses the same filters as GetDetail_Invoiced_Accu but sums MoneyPlusTax; keep the two Where
    ''' clauses in step so quantity and amount cover the same invoices.
    ''' </summary>
    Public Function GetDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        Dim StartDate As New Date(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID)
        SQL &= " DatePart(Month,CI_Date) As 月份, Sum(MoneyPlusTax) As 含税金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = " & DC.Date_Y(StartDate) & " And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        SQL &= " And Cu_Invoice.CF_ID=" & CF_ID
        SQL &= " And CII.PS_ID=" & PS_ID
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        SQL &= " Group by DatePart(Month,CI_Date)"
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Takes no PS_ID, so it can only be reached through the two-argument Exe_Query_By_Func_Name
    ''' overload. Payments are filtered by company (iBu.Company.ID), not by business unit.
    ''' </summary>
    Public Function GetDetail_Pay_Accu(ByVal CF_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        Dim StartDate As New Date(Ye, 1, 1)
        Dim SQL As String = "Select DatePart(Month,Pay_Date) As 月份, Sum(CU_Pay_Invoice.PI_Money) As 金额, "
        ' Cash and Acceptance split each month by Is_Acceptance, with null counted as 0, i.e. as
        ' cash.
        SQL &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        SQL &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        SQL &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And CU_Pay.CF_ID = " & CF_ID & " And Pay_Date>=" & DC.Date_Y(StartDate) & " And Pay_Date<" & DC.Date_Y(Get_ED()) & " "
        SQL &= "  Group by DatePart(Month,Pay_Date)"
        ' The outer query keeps only 月份 and the total 金额, re-summed per month and ordered by
        ' month, so the Cash/Acceptance split does not reach the caller.
        Return DC.GetTable("Select " & Get_CF_CC(CF_ID) & "月份, Sum(金额) As 金额 From (" & SQL & ") As Ux Group By 月份 Order By 月份 ", True)
    End Function

    ''' <summary>
    ''' Returns one row per invoice, not per month, from two branches. The first takes CI_Type 4
    ''' invoices with their amount negated. The second takes lines of other invoices linked to
    ''' Sale_Value title 2351, at -(Money × (1 + TaxRate)); e.g. Money 100 with TaxRate 0.13 gives
    ''' -113. SC adds the same SubjectCompany_ID filter to both branches; 全部 adds none.
    ''' </summary>
    Public Function GetDetail_Punish_Accu(ByVal CF_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        Dim StartDate As New Date(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID)
        SQL &= " '客户罚金发票' As 类型, CI_Date As 发票日期, CI_No As 号码, -CI_MoneyPlusTax As 金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = " & DC.Date_Y(StartDate) & " And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        SQL &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And Cu_Invoice.CF_ID = " & CF_ID
        SQL &= " And Cu_Invoice.CI_Type=4 "
        If SC = t_Sale_Report.SettleScope.本公司 Then
            SQL &= " And Cu_Invoice.SubjectCompany_ID=6 "
        End If
        If SC = t_Sale_Report.SettleScope.其它公司 Then
            SQL &= " And Cu_Invoice.SubjectCompany_ID<>6 "
        End If
        Dim PunishSQL As String = SQL
        SQL = "Select " & Get_CF_CC(CF_ID)
        SQL &= " '我方开票扣减' As 类型, CI_Date As 发票日期, CI_No As 号码, - SV_CII.Money*(1+SV_CII.TaxRate) As 金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SQL &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = " & DC.Date_Y(StartDate) & " And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        SQL &= " And Cu_Invoice.CF_ID =" & CF_ID
        SQL &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And Cu_Invoice.CI_Type<> 4 "
        SQL &= " And Sale_Value.Ac_Title_ID = " & 2351
        SQL &= " And Cu_Invoice.CF_ID=" & CF_ID
        If SC = t_Sale_Report.SettleScope.本公司 Then
            SQL &= " And Cu_Invoice.SubjectCompany_ID=6 "
        End If
        If SC = t_Sale_Report.SettleScope.其它公司 Then
            SQL &= " And Cu_Invoice.SubjectCompany_ID<>6 "
        End If
        Dim DeductSQL As String = SQL
        ' Both branches select the same five columns, as Union All requires.
        SQL = PunishSQL & " Union All " & DeductSQL
        Return DC.GetTable(SQL, True)
    End Function

    Public Sub CheckReportWithDetailSum()
        '汇总表按明细核算
        CheckDetailStop = False
        Dim Rn1, Rn2 As Integer
        Rn1 = 0
        Rn2 = 0
        ' A multi-cell selection limits the check to its row span in either drag direction, e.g.
        ' r1 = 7, r2 = 3 checks rows 3 to 7. A single-cell selection leaves both at 0, which falls
        ' through to all rows.
        If fgPro.Selection.r1 <> fgPro.Selection.r2 Or fgPro.Selection.c1 <> fgPro.Selection.c2 Then
            Rn1 = Math.Min(fgPro.Selection.r1, fgPro.Selection.r2)
            Rn2 = Math.Max(fgPro.Selection.r1, fgPro.Selection.r2)
        End If
        If Rn1 = 0 And Rn2 = 0 Then
            Rn1 = fgPro.Rows.Fixed
            Rn2 = fgPro.Rows.Count - 1
        End If
        Dim StartRi, EndRi As Integer
        ' Clamping keeps the loop off the fixed header rows and inside the grid.
        StartRi = Math.Max(Rn1, fgPro.Rows.Fixed) : EndRi = Math.Min(Rn2, fgPro.Rows.Count - 1)
        For Ri As Integer = StartRi To EndRi
            If CheckDetailStop = True Then Exit For
            ' Rows with a null or zero PS_ID, or a zero CF_ID, are not checked.
            If Not IsDBNull(fgPro(Ri, "PS_ID")) AndAlso fgPro(Ri, "PS_ID") <> 0 AndAlso fgPro(Ri, "CF_ID") <> 0 Then
                ' The label shows a 1-based data-row number, counted after the fixed rows.
                lbl.Text = "第" & Ri - fgPro.Rows.Fixed + 1 & "行"
                ' DoEvents lets queued UI input run, including a call to
                ' CheckReportWithDetailSum_Stop, which the loop sees before the next row.
                Application.DoEvents()
                ' Each call names a grid column, a detail function and the column to sum in that
                ' function's table. Every function named must be a public instance method taking
                ' (CF_ID, PS_ID, SettleScope) so Exe_Query_By_Func_Name can call it.
                Me.CheckSum(Ri, "上月结余", "GetDetail_InvLm", "剩余数量")
                Me.CheckSum(Ri, "公司出库", "GetDetail_LocalOut", "数量")
                Me.CheckSum(Ri, "配套入库", "GetDetail_GoodIn", "数量")
                Me.CheckSum(Ri, "配套出库", "GetDetail_GoodOut", "数量")
                Me.CheckSum(Ri, "备品出库", "GetDetail_BackOut", "数量")
                Me.CheckSum(Ri, "零售出库", "GetDetail_RetailOut", "数量")
                Me.CheckSum(Ri, "三包罚款", "GetDetail_WarrantIn", "数量")
                Me.CheckSum(Ri, "其它出库", "GetDetail_OtherOut", "数量")
                Me.CheckSum(Ri, "本月结余", "GetDetail_Inv_M", "剩余数量")
                Me.CheckSum(Ri, "合格结余", "GetDetail_Inv_Good", "剩余数量")
                Me.CheckSum(Ri, "不合格结余", "GetDetail_Inv_NotGood", "剩余数量")
                Me.CheckSum(Ri, "在途", "GetDetail_Inv_Onway", "在途数量")
                Me.CheckSum(Ri, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
                Me.CheckSum(Ri, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")
                Me.CheckSum(Ri, "结算数量", "GetDetail_InvoicedNormalQty", "开票数量")
                ' Uses the same detail function as the line above but sums 含税金额 instead of 开票数量.
                Me.CheckSum(Ri, "结算金额", "GetDetail_InvoicedNormalQty", "含税金额")
                Me.CheckSum(Ri, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")
                Me.CheckSum(Ri, "累计入库", "GetDetail_LocalOut_Accu", "数量")
                Me.CheckSum(Ri, "累计出库", "GetDetail_SetOut_Accu", "数量")
                Me.CheckSum(Ri, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
                Application.DoEvents()
            End If
        Next
        lbl.Text = ""
    End Sub

    Public Sub CheckReportWithDetailSum_Stop()
        ' The loop reads this flag only at the top of each row, so the row in progress finishes
        ' all its checks.
        CheckDetailStop = True
        lbl.Text = ""
    End Sub

    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
        ' A style named "DetailNotMatch" must already exist in fgPro.Styles.
        fgPro.SetCellStyle(Ri, Ci, fgPro.Styles("DetailNotMatch"))
    End Sub

    ''' <summary>
    ''' Compares one grid cell with the summed detail column using a tolerance of 1. E.g. 100.4
    ''' against 99.6 differs by 0.8 and counts as a match, while 101 against 99.9 differs by 1.1 and
    ''' is marked. A matching cell's style is left as it is.
    ''' </summary>
    Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部)
        Dim CF_ID As Integer = fgPro(Ri, "CF_ID")
        Dim PS_ID As Integer = fgPro(Ri, "PS_ID")
        Dim Money1 As Decimal
        Dim TotalDetailMoney As Decimal
        Dim dt As DataTable
        Dim Matched As Boolean = False
        Dim Ci As Integer = fgPro.Cols(ColName).Index
        '计算明细合计
        dt = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, PS_ID, SC)
        ' A zero or null cell together with a missing or empty detail table counts as a match and
        ' skips the sum.
        If (IsDBNull(fgPro(Ri, Ci)) OrElse fgPro(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            Matched = True
            Exit Sub
        End If
        Money1 = DC.Isnull(fgPro(Ri, Ci), 0)
        TotalDetailMoney = 0
        If Not dt Is Nothing Then
            ' DetailCol must be a column of the returned table, or Compute throws; a null sum,
            ' such as over all-null values, becomes 0.
            TotalDetailMoney = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
        End If
        If Math.Abs(Money1 - TotalDetailMoney) >= 1 Then
            Matched = False
        Else
            Matched = True
            Exit Sub
        End If
        If Not Matched Then SetDetailSumNotMatchStyle(Ri, Ci)
    End Sub


    ''' <summary>
    ''' Same comparison as CheckSum, for detail functions taking only CF_ID and SettleScope, such as
    ''' GetDetail_Pay_Accu and GetDetail_Punish_Accu.
    ''' </summary>
    Sub CheckSum_CF(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部)
        Dim CF_ID As Integer = fgPro(Ri, "CF_ID")
        Dim Money1 As Decimal
        Dim TotalDetailMoney As Decimal
        Dim dt As DataTable
        Dim Matched As Boolean = False
        Dim Ci As Integer = fgPro.Cols(ColName).Index
        '计算明细合计
        dt = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, SC)
        If (IsDBNull(fgPro(Ri, Ci)) OrElse fgPro(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            Matched = True
            Exit Sub
        End If
        Money1 = DC.Isnull(fgPro(Ri, Ci), 0)
        TotalDetailMoney = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
        If Math.Abs(Money1 - TotalDetailMoney) >= 1 Then
            Matched = False
        Else
            Matched = True
            Exit Sub
        End If
        If Not Matched Then SetDetailSumNotMatchStyle(Ri, Ci)
    End Sub

    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        ' The name is matched case-insensitively among public instance methods, so it must resolve
        ' to exactly one method whose parameters are (Integer, Integer, SettleScope). Reflection
        ' does not fill optional parameters, so SC is always passed explicitly.
        Dim resultO As Object = Me.GetType.GetMethod(FuncName, System.Reflection.BindingFlags.Instance _
                        Or System.Reflection.BindingFlags.Public _
                        Or System.Reflection.BindingFlags.IgnoreCase).Invoke(Me, New Object() {CF_ID, PS_ID, SC})
        ' Any result that is not a DataTable, including Nothing, comes back as Nothing.
        If TypeOf resultO Is DataTable Then
            Return resultO
        Else
            Return Nothing
        End If
    End Function

    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.全部) As DataTable
        ' Two-argument overload for customer-level functions: the target must take (Integer,
        ' SettleScope).
        Dim resultO As Object = Me.GetType.GetMethod(FuncName, System.Reflection.BindingFlags.Instance _
                        Or System.Reflection.BindingFlags.Public _
                        Or System.Reflection.BindingFlags.IgnoreCase).Invoke(Me, New Object() {CF_ID, SC})
        If TypeOf resultO Is DataTable Then
            Return resultO
        Else
            Return Nothing
        End If
    End Function

    Public Sub ShowPart_fgCFTotal(ByVal CF_ID As Long)
        ' Binds fgPro to a new table holding only dtMR rows for this CF_ID, then runs the column
        ' setup, merging and formatting steps on it.
        Dim dt As DataTable = DC.SelectTable(dtMR, "CF_ID=" & CF_ID, "")
        If fgPro IsNot Nothing Then
            fgPro.DataSource = dt
            SetupColumnHeader(fgPro)
            Merge_Data(fgPro)
            Format_Data(fgPro)
            Format_Data_CF(fgPro)
            Hide_Sum_Cols(fgPro)
            ' Listed quantity and amount columns get thousands separators and up to two decimals;
            ' the unit-price columns on the next line allow up to ten.
            cfg_Format_Columns(fgPro, "上月结余,上月结余金额,公司出库,配套入库,客户退件给公司,外库退件给公司,本月入库小计,本月入库金额,其它入库,配套出库,备品出库,提取客户退件,客户提取小计,客户提取金额,零售出库,组装分拆,其它出库,结余客户退件,本月结余,合格结余,不合格结余,在途,库存金额,结算上月结余,结算上月结余金额,结算本月入库,结算数量,结算金额,结算价差金额,销售调整数量,销售调整金额,其它发票金额,结算金额小计,结算本月结余,结余金额,应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计入库,累计入库金额,累计出库,累计出库金额,累计结算数量,累计结算金额,累计回款,累计三包", "###,###,###,###,###,##0.##")
            cfg_Format_Columns(fgPro, "含税单价,不含税单价", "###,###,###,###,###,##0.##########")
            CFSubTotal(fgPro)
            ' SR_Shown is raised only when fgPro exists, after subtotals are built.
            RaiseEvent SR_Shown()
        End If
    End Sub

    Public Sub MarkObsoletePrice()
        If fgReport.Cols.Contains("含税单价") Then
            ' The price table is loaded once and looked up per row, rather than queried per row.
            Dim dt As DataTable = DC.GetTable(SQL_Get_Price(), True)
            Dim CI_Price As Integer = fgReport.Cols("含税单价").Index
            For Ri As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1
                Dim PS_ID As Integer = fgReport(Ri, "PS_ID")
                Dim CF_ID As Integer = fgReport(Ri, "CF_ID")
                ' A row is flagged when its grid price is positive but the looked-up price is at
                ' most 0.001; the ObsoletePrice style is set on fgCF at the same row and column
                ' index.
                If DC.Isnull(fgReport(Ri, CI_Price), 0) > 0 AndAlso Convert.ToDouble(Get_PS_Price(dt, CF_ID, PS_ID)) <= 0.001 Then fgCF.SetCellStyle(Ri, CI_Price, "ObsoletePrice")
            Next
        End If
    End Sub


End Class
