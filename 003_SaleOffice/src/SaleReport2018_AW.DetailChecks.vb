' Checks the sales report grid against detail queries: for each report row it recomputes chosen
' figures from detail data and highlights cells whose stored value differs from the detail sum by
' one or more. Three query functions build year-to-date SQL, running from the first day of year Ye
' up to the exclusive end date from Get_ED. They cover invoiced quantity and tax-inclusive value
' per month, payments per month, and penalty deductions. CheckReportWithDetailSum walks the fgPro
' rows and calls CheckSum for each column, passing the name of a detail function; CheckSum_CF and
' the fixed CheckSum_* variants apply the same comparison to rows of fgCF. The shared
' CheckDetailStop flag, together with DoEvents, lets CheckReportWithDetailSum_Stop end a running
' check between rows.
Imports C1.Win.C1Ribbon
Imports ERP.Bu
Imports DataControl
Imports DataControl.DC
Imports C1.Win.C1FlexGrid
Imports ERP.SharedClass
Imports SaleOffice.MySharedFunctions
Imports SaleOffice.SharedClass

Partial Public Class SaleReport2018_AW

    ' Public Property Ye() As Integer  ' repeat; declared in SaleReport2018_AW.vb
        ' Get
            ' Return _Ye
        ' End Get
        ' Set(ByVal value As Integer)
            ' _Ye = value
        ' End Set
    ' End Property

    Public Function GetDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As System.Data.DataTable
        ' The range starts on the first day of report year Ye and runs up to, but not including,
        ' the date returned by Get_ED.
        Dim Sta_d As Date
        Sta_d = New Date(Ye, 1, 1)
        Dim iSql As String
        ' Whatever Get_CF_CC returns is spliced directly before the month column, so it must be
        ' empty or end with a comma for the SELECT to stay valid.
        iSql = "Select " & Get_CF_CC(CF_ID) & ""
        iSql = iSql & " DatePart(Month,CI_Date) As 月份, Sum(CII.Qty) As 开票数量  "
        iSql = iSql & " From Cu_Invoice "
        iSql = iSql & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        iSql = iSql & " Where "
        ' Filtered by business unit here, while the payment and penalty queries below filter by
        ' the unit's company.
        iSql = iSql & " Cu_Invoice.Bu_ID=" & iBu.ID
        iSql = iSql & " And Cu_Invoice.CI_Date> = " & DC.Date_Y(Sta_d) & " And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        iSql = iSql & " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        ' Type 4 invoices are the ones GetDetail_Punish_Accu lists as customer penalty invoices,
        ' so they are kept out of the invoiced totals.
        iSql = iSql & " And Not Cu_Invoice.CI_Type=4 "
        ' One row per month that has matching invoices; months without any are simply absent and
        ' add nothing when callers sum the table.
        iSql = iSql & " Group by DatePart(Month,CI_Date)"
        Return DC.GetTable(iSql, True)
    End Function


    ''' <summary>
    ''' Same filters and monthly grouping as GetDetail_Invoiced_Accu, but sums the tax-inclusive
    ''' amount instead of the quantity.
    ''' </summary>
    Public Function GetDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As System.Data.DataTable
        Dim Sta_d As Date
        Sta_d = New Date(Ye, 1, 1)
        Dim iSql As String
        iSql = "Select " & Get_CF_CC(CF_ID) & ""
        iSql = iSql & " DatePart(Month,CI_Date) As 月份, Sum(MoneyPlusTax) As 含税金额 "
        iSql = iSql & " From Cu_Invoice "
        iSql = iSql & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        iSql = iSql & " Where "
        iSql = iSql & " Cu_Invoice.Bu_ID=" & iBu.ID
        iSql = iSql & " And Cu_Invoice.CI_Date> = " & DC.Date_Y(Sta_d) & " And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        iSql = iSql & " And Cu_Invoice.CF_ID=" & CF_ID
        iSql = iSql & " And CII.PS_ID=" & PS_ID
        iSql = iSql & " And Not Cu_Invoice.CI_Type=4 "
        iSql = iSql & " Group by DatePart(Month,CI_Date)"
        Return DC.GetTable(iSql, True)
    End Function


    Public Function GetDetail_Pay_Accu(ByVal CF_ID As Integer) As DataTable
        Dim Sta_d As Date
        Sta_d = New Date(Ye, 1, 1)
        Dim iSql As String
        ' The inner query splits each month's paid amount into cash (Is_Acceptance null or 0) and
        ' acceptance (Is_Acceptance 1); any other flag value counts only in 金额.
        iSql = "Select DatePart(Month,Pay_Date) As 月份, Sum(CU_Pay_Invoice.PI_Money) As 金额, "
        iSql = iSql & " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        iSql = iSql & " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        iSql = iSql & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        iSql = iSql & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        ' Payments are reached through the invoices they settle and filtered by that invoice's
        ' company rather than the business unit. Payments from every unit of the company for this
        ' customer are therefore included, one PI_Money per linked invoice.
        iSql = iSql & " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        iSql = iSql & " And CU_Pay.CF_ID = " & CF_ID & " And Pay_Date>=" & DC.Date_Y(Sta_d) & " And Pay_Date<'" & Get_ED() & "' "
        iSql = iSql & "  Group by DatePart(Month,Pay_Date)"
        Dim ReturnTbl As DataTable
        ' The outer query keeps only the monthly total and drops the cash/acceptance split.
        ' Because the inner query already gives one row per month, this second grouping re-sums a
        ' single row; it also adds the Get_CF_CC prefix and orders by month.
        ReturnTbl = DC.GetTable("Select " & Get_CF_CC(CF_ID) & "月份, Sum(金额) As 金额 From (" & iSql & ") As Ux Group By 月份 Order By 月份 ", True)
        Return ReturnTbl
    End Function


    Public Function GetDetail_Punish_Accu(ByVal CF_ID As Integer) As DataTable
        Dim Sta_d As Date
        Sta_d = New Date(Ye, 1, 1)
        Dim iSql As String
        iSql = "Select " & Get_CF_CC(CF_ID) & ""
        ' Customer penalty invoices (type 4) are listed one row each, with the invoice total
        ' negated so that penalties reduce any sum of 金额.
        iSql = iSql & " '客户罚金发票' As 类型, CI_Date As 发票日期, CI_No As 号码, -CI_MoneyPlusTax As 金额 "
        iSql = iSql & " From Cu_Invoice "
        iSql = iSql & " Where "
        iSql = iSql & " Cu_Invoice.CI_Date> = " & DC.Date_Y(Sta_d) & " And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        iSql = iSql & " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        iSql = iSql & " And Cu_Invoice.CF_ID = " & CF_ID
        iSql = iSql & " And Cu_Invoice.CI_Type=4 "

        Dim SqlT As String
        SqlT = iSql

        iSql = "Select " & Get_CF_CC(CF_ID) & ""
        ' Deductions on normal invoices: each invoice line linked to a sale value with the fixed
        ' account title ID yields one row whose amount is the negated tax-inclusive money. For
        ' Money 100 and TaxRate 0.13, the row shows -113.
        iSql = iSql & " '我方开票扣减' As 类型, CI_Date As 发票日期, CI_No As 号码, - SV_CII.Money*(1+SV_CII.TaxRate) As 金额 "
        iSql = iSql & " From Cu_Invoice "
        iSql = iSql & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        iSql = iSql & " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        iSql = iSql & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        iSql = iSql & " Where "
        iSql = iSql & " Cu_Invoice.CI_Date> = " & DC.Date_Y(Sta_d) & " And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        iSql = iSql & " And Cu_Invoice.CF_ID =" & CF_ID
        iSql = iSql & " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        iSql = iSql & " And Cu_Invoice.CI_Type<> 4 "
        iSql = iSql & " And Sale_Value.Ac_Title_ID = " & 2351
        iSql = iSql & " And Cu_Invoice.CF_ID=" & CF_ID
        Dim SqlT1 As String
        SqlT1 = iSql

        ' Union All stacks both lists without removing duplicates. Both halves must keep the same
        ' columns, which they do by sharing the Get_CF_CC prefix and the same four columns.
        iSql = SqlT & " Union All " & SqlT1

        Return DC.GetTable(iSql, True)
    End Function

    '检查报表和详细数据相加是否相同
    Public Sub CheckReportWithDetailSum()
        ' Cleared at the start so that a stop request left over from an earlier run does not end
        ' this one immediately.
        CheckDetailStop = False
        Dim iFrom As Integer
        Dim iTo As Integer
        ' A multi-cell selection limits the check to its rows, in either direction; selecting rows
        ' 7 up to 3 checks rows 3 through 7. A single selected cell leaves both bounds at 0, which
        ' the next test turns into the whole grid.
        If (fgPro.Selection.r1 <> fgPro.Selection.r2) Or (fgPro.Selection.c1 <> fgPro.Selection.c2) Then
            iFrom = Math.Min(fgPro.Selection.r1, fgPro.Selection.r2)
            iTo = Math.Max(fgPro.Selection.r1, fgPro.Selection.r2)
        End If
        If iFrom = 0 And iTo = 0 Then
            iFrom = fgPro.Rows.Fixed
            iTo = fgPro.Rows.Count - 1
        End If

        Dim I As Integer
        ' Bounds are clamped so that fixed header rows and rows past the end are never checked.
        For I = Math.Max(iFrom, fgPro.Rows.Fixed) To Math.Min(iTo, fgPro.Rows.Count - 1)
            If CheckDetailStop Then
                Exit For
            End If
            ' The progress label counts data rows from 1: with one fixed row, grid row 1 shows
            ' 第1行.
            lbl.Text = "第" & I - fgPro.Rows.Fixed + 1 & "行"
            ' DoEvents repaints the label and processes pending clicks, which is how
            ' CheckReportWithDetailSum_Stop gets to set CheckDetailStop while this loop runs.
            System.Windows.Forms.Application.DoEvents()

            ' Rows with no product, or with customer 0, have no detail to compare against and are
            ' skipped.
            If Not IsDBNull(fgPro.Item(I, "PS_ID")) AndAlso Not fgPro.Item(I, "PS_ID") = 0 AndAlso Not fgPro.Item(I, "CF_ID") = 0 Then
                ' Each call names a report column, the detail function that Exe_Query_By_Func_Name
                ' runs by name, and the detail column to sum.
                CheckSum(I, "上月结余", "GetDetail_InvLm", "剩余数量")
                CheckSum(I, "公司出库", "GetDetail_LocalOut", "数量")                      '公司出库=自销出库+系统内关联出库
                CheckSum(I, "配套入库", "GetDetail_GoodIn", "数量")
                CheckSum(I, "配套出库", "GetDetail_GoodOut", "数量")
                CheckSum(I, "备品出库", "GetDetail_BackOut", "数量")
                CheckSum(I, "零售出库", "GetDetail_RetailOut", "数量")
                CheckSum(I, "三包罚款", "GetDetail_WarrantIn", "数量")
                CheckSum(I, "其它出库", "GetDetail_OtherOut", "数量")
                '2. 实时库存
                CheckSum(I, "本月结余", "GetDetail_Inv_M", "剩余数量")
                CheckSum(I, "合格结余", "GetDetail_Inv_Good", "剩余数量")
                CheckSum(I, "不合格结余", "GetDetail_Inv_NotGood", "剩余数量")
                CheckSum(I, "在途", "GetDetail_Inv_Onway", "在途数量")

                '3. 结算
                CheckSum(I, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
                CheckSum(I, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")
                CheckSum(I, "结算数量", "GetDetail_InvoicedNormalQty", "开票数量")
                ' Uses the same detail function as the previous line but sums a different column,
                ' so that query runs twice per row.
                CheckSum(I, "结算金额", "GetDetail_InvoicedNormalQty", "含税金额")
                CheckSum(I, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")
                '6. 累计结算
                CheckSum(I, "累计入库", "GetDetail_SetIn_Accu", "数量")
                CheckSum(I, "累计出库", "GetDetail_SetOut_Accu", "数量")
                CheckSum(I, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
                System.Windows.Forms.Application.DoEvents()
            End If
        Next I
        lbl.Text = ""
    End Sub

    Public Sub CheckReportWithDetailSum_Stop()
        ' Only sets the flag; the running loop notices it at the start of its next row, after the
        ' current row's checks finish.
        CheckDetailStop = True
        lbl.Text = ""
    End Sub

    ''' <summary>
    ''' Expects fgPro to define a style named DetailNotMatch; CheckSum_CF copies that same style
    ''' into fgCF.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
        fgPro.SetCellStyle(Ri, Ci, fgPro.Styles("DetailNotMatch"))
    End Sub


    ''' <summary>
    ''' Compares one report cell with the sum of a detail column, with the detail selected by the
    ''' CF_ID and PS_ID held in grid row Ri.
    ''' </summary>
    Private Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)

        Dim CF_ID As Integer
        Dim PS_ID As Integer
        Dim Ci As Integer
        Dim Tb As DataTable
        Dim IsHideCh As Boolean

        IsHideCh = False


        CF_ID = fgPro.Item(Ri, "CF_ID")
        PS_ID = fgPro.Item(Ri, "PS_ID")
        Ci = fgPro.Cols(ColName).Index
        Tb = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, PS_ID)
        ' There is nothing to compare when the cell is empty or zero and the detail has no rows,
        ' so the cell is left as it is.
        If (IsDBNull(fgPro.Item(Ri, Ci)) OrElse fgPro.Item(Ri, Ci) = 0) And (Tb Is Nothing OrElse Tb.Rows.Count = 0) Then
            IsHideCh = True
            Return
        End If

        Dim Value1 As Decimal
        Dim Value2 As Decimal
        Value1 = IsNull(fgPro.Item(Ri, Ci), 0)
        ' DataTable.Compute returns DBNull when there are no rows or every value is null, so 0 is
        ' passed as the fallback.
        Value2 = IsNull(Tb.Compute("Sum(" & DetailCol & ")", ""), 0)
        ' Differences below 1 are tolerated: 10.4 against 10 passes, while 10 against 11 is
        ' marked. Matching cells keep whatever style they already have.
        If (System.Math.Abs(Value1 - Value2) >= 1) Then
            IsHideCh = False
        Else
            IsHideCh = True
            Return
        End If
        If Not IsHideCh Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub


    ''' <summary>
    ''' Customer-level variant of CheckSum for fgCF, where the detail function is called with CF_ID
    ''' only.
    ''' </summary>
    Private Sub CheckSum_CF(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)

        Dim CF_ID As Integer
        Dim Ci As Integer
        Dim Tb As DataTable
        Dim IsHideCh As Boolean

        IsHideCh = False

        CF_ID = fgCF.Item(Ri, "CF_ID")
        Ci = fgCF.Cols(ColName).Index
        Tb = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)

        If (IsDBNull(fgCF.Item(Ri, Ci)) OrElse fgCF.Item(Ri, Ci) = 0) And (Tb Is Nothing OrElse Tb.Rows.Count = 0) Then
            IsHideCh = True
            Return
        End If

        Dim Value1 As Decimal
        Dim Value2 As Decimal
        Value1 = IsNull(fgCF.Item(Ri, Ci), 0)
        Value2 = IsNull(Tb.Compute("Sum(" & DetailCol & ")", ""), 0)
        If (System.Math.Abs(Value1 - Value2) >= 1) Then
            IsHideCh = False
        Else
            IsHideCh = True
            Return
        End If
        If Not IsHideCh Then
            ' Styles belong to each grid, so the DetailNotMatch style is copied from fgPro the
            ' first time an fgCF cell needs it and reused afterwards.
            If Not fgCF.Styles.Contains("DetailNotMatch") Then
                fgCF.Styles.Add("DetailNotMatch", fgPro.Styles("DetailNotMatch"))
            End If
            fgCF.SetCellStyle(Ri, Ci, fgCF.Styles("DetailNotMatch"))
        End If
    End Sub


    ''' <summary>
    ''' Fixed variant for fgCF rows: compares 上月结余 with the 剩余数量 sum from GetDetail_InvLm, using the
    ''' same empty-data and tolerance rules as CheckSum.
    ''' </summary>
    Private Sub CheckSum_InvLm(ByVal Ri As Integer)
        Dim CF_ID As Integer
        Dim PS_ID As Integer
        Dim Ci As Integer
        Dim Tb As DataTable
        Dim IsHideCh As Boolean

        IsHideCh = False

        CF_ID = fgCF.Item(Ri, "CF_ID")
        PS_ID = fgCF.Item(Ri, "PS_ID")
        Ci = fgCF.Cols("上月结余").Index
        Tb = GetDetail_InvLm(CF_ID, PS_ID)
        If (IsDBNull(fgCF.Item(Ri, Ci)) OrElse fgCF.Item(Ri, Ci) = 0) And (Tb Is Nothing OrElse Tb.Rows.Count = 0) Then
            IsHideCh = True
            Return
        End If

        Dim Value1 As Decimal
        Dim Value2 As Decimal
        Value1 = IsNull(fgCF.Item(Ri, Ci), 0)
        Value2 = IsNull(Tb.Compute("Sum(剩余数量)", ""), 0)
        If System.Math.Abs(Value1 - Value2) >= 1 Then
            IsHideCh = False
        Else
            IsHideCh = True
            Return
        End If
        If Not IsHideCh Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub


    ''' <summary>
    ''' Compares 配套入库 on an fgCF row with the summed 数量 returned by GetDetail_GoodIn.
    ''' </summary>
    Private Sub CheckSum_SetIn(ByVal Ri As Integer)
        Dim CF_ID As Integer
        Dim PS_ID As Integer
        Dim Ci As Integer
        Dim Tb As DataTable
        Dim IsHideCh As Boolean

        IsHideCh = False

        CF_ID = fgCF.Item(Ri, "CF_ID")
        PS_ID = fgCF.Item(Ri, "PS_ID")
        Ci = fgCF.Cols("配套入库").Index
        Tb = GetDetail_GoodIn(CF_ID, PS_ID)
        If (IsDBNull(fgCF.Item(Ri, Ci)) OrElse fgCF.Item(Ri, Ci) = 0) And (Tb Is Nothing OrElse Tb.Rows.Count = 0) Then
            IsHideCh = True
            Return
        End If

        Dim Value1 As Decimal
        Dim Value2 As Decimal
        Value1 = IsNull(fgCF.Item(Ri, Ci), 0)
        Value2 = IsNull(Tb.Compute("Sum(数量)", ""), 0)
        If System.Math.Abs(Value1 - Value2) >= 1 Then
            IsHideCh = False
        Else
            IsHideCh = True
            Return
        End If
        If Not IsHideCh Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub


    ''' <summary>
    ''' Compares 不合格入库 on an fgCF row with the summed 数量 returned by GetDetail_NotGoodIn.
    ''' </summary>
    Private Sub CheckSum_NGIn(ByVal Ri As Integer)
        Dim CF_ID As Integer
        Dim PS_ID As Integer
        Dim Ci As Integer
        Dim Tb As DataTable
        Dim IsHideCh As Boolean

        IsHideCh = False

        CF_ID = fgCF.Item(Ri, "CF_ID")
        PS_ID = fgCF.Item(Ri, "PS_ID")
        Ci = fgCF.Cols("不合格入库").Index
        Tb = GetDetail_NotGoodIn(CF_ID, PS_ID)
        If (IsDBNull(fgCF.Item(Ri, Ci)) OrElse fgCF.Item(Ri, Ci) = 0) And (Tb Is Nothing OrElse Tb.Rows.Count = 0) Then
            IsHideCh = True
            Return
        End If

        Dim Value1 As Decimal
        Dim Value2 As Decimal
        Value1 = IsNull(fgCF.Item(Ri, Ci), 0)
        Value2 = IsNull(Tb.Compute("Sum(数量)", ""), 0)
        If System.Math.Abs(Value1 - Value2) >= 1 Then
            IsHideCh = False
        Else
            IsHideCh = True
            Return
        End If
        If Not IsHideCh Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub


    ''' <summary>
    ''' Compares 配套出库 on an fgCF row with the summed 数量 returned by GetDetail_GoodOut.
    ''' </summary>
    Private Sub CheckSum_SetOut(ByVal Ri As Integer)
        Dim CF_ID As Integer
        Dim PS_ID As Integer
        Dim Ci As Integer
        Dim Tb As DataTable
        Dim IsHideCh As Boolean

        IsHideCh = False

        CF_ID = fgCF.Item(Ri, "CF_ID")
        PS_ID = fgCF.Item(Ri, "PS_ID")
        Ci = fgCF.Cols("配套出库").Index

        Tb = GetDetail_GoodOut(CF_ID, PS_ID)

        If (IsDBNull(fgCF.Item(Ri, Ci)) OrElse fgCF.Item(Ri, Ci) = 0) And (Tb Is Nothing OrElse Tb.Rows.Count = 0) Then
            IsHideCh = True
            Return
        End If

        Dim Value1 As Decimal
        Dim Value2 As Decimal
        Value1 = IsNull(fgCF.Item(Ri, Ci), 0)
        Value2 = IsNull(Tb.Compute("Sum(数量)", ""), 0)
        If System.Math.Abs(Value1 - Value2) >= 1 Then
            IsHideCh = False
        Else
            IsHideCh = True
            Return
        End If
        If Not IsHideCh Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub


    ''' <summary>
    ''' Compares 备品出库 on an fgCF row with the summed 数量 returned by GetDetail_BackOut.
    ''' </summary>
    Private Sub CheckSum_BackOut(ByVal Ri As Integer)
        Dim CF_ID As Integer
        Dim PS_ID As Integer
        Dim Ci As Integer
        Dim Tb As DataTable
        Dim IsHideCh As Boolean

        IsHideCh = False

        CF_ID = fgCF.Item(Ri, "CF_ID")
        PS_ID = fgCF.Item(Ri, "PS_ID")
        Ci = fgCF.Cols("备品出库").Index
        Tb = GetDetail_BackOut(CF_ID, PS_ID)
        If (IsDBNull(fgCF.Item(Ri, Ci)) OrElse fgCF.Item(Ri, Ci) = 0) And (Tb Is Nothing OrElse Tb.Rows.Count = 0) Then
            IsHideCh = True
            Return
        End If

        Dim Value1 As Decimal
        Dim Value2 As Decimal
        Value1 = IsNull(fgCF.Item(Ri, Ci), 0)
        Value2 = IsNull(Tb.Compute("Sum(数量)", ""), 0)
        If System.Math.Abs(Value1 - Value2) >= 1 Then
            IsHideCh = False
        Else
            IsHideCh = True
            Return
        End If
        If Not IsHideCh Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub


    ''' <summary>
    ''' Compares 零售出库 on an fgCF row with the summed 数量 returned by GetDetail_RetailOut.
    ''' </summary>
    Private Sub CheckSum_RetailOut(ByVal Ri As Integer)
        Dim CF_ID As Integer
        Dim PS_ID As Integer
        Dim Ci As Integer
        Dim Tb As DataTable
        Dim IsHideCh As Boolean

        IsHideCh = False

        CF_ID = fgCF.Item(Ri, "CF_ID")
        PS_ID = fgCF.Item(Ri, "PS_ID")
        Ci = fgCF.Cols("零售出库").Index
        Tb = GetDetail_RetailOut(CF_ID, PS_ID)
        If (IsDBNull(fgCF.Item(Ri, Ci)) OrElse fgCF.Item(Ri, Ci) = 0) And (Tb Is Nothing OrElse Tb.Rows.Count = 0) Then
            IsHideCh = True
            Return
        End If

        Dim Value1 As Decimal
        Dim Value2 As Decimal
        Value1 = IsNull(fgCF.Item(Ri, Ci), 0)
        Value2 = IsNull(Tb.Compute("Sum(数量)", ""), 0)
        If System.Math.Abs(Value1 - Value2) >= 1 Then
            IsHideCh = False
        Else
            IsHideCh = True
            Return
        End If
        If Not IsHideCh Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub

End Class
