' Builds the SQL for per-customer (CF_ID) payments and warranty deductions, and lays out and
' formats the report's C1FlexGrid grids. Each query comes in two forms over the same filters: one
' for the period from Get_SD() to Get_ED(), and an _Accu one that starts on 1 January of year Ye.
' The grid routines set captions and a three-row header, merge cells, size columns, and add a
' grand-total row. MainSubTotal drives the totals: it rebuilds the subtotal, copies it into
' _drCF_Total through GetTotalDataRow, then adds or refreshes the currency-converted row below it.
Imports C1.Win.C1FlexGrid
Imports ERP
Imports DataControl
Imports C1_Common


Partial Public Class SaleReport2018_Company_ZenleVo


    ''' <summary>
    ''' Sums payments per CF_ID and splits them by Is_Acceptance: null or 0 counts as Cash, 1 as
    ''' Acceptance. The first part counts invoice-linked amounts (PI_Money) only for invoices whose
    ''' SubjectCompany_ID is 6.
    ''' </summary>
    Private Function SQL_Pay() As String
        Dim s As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        s += " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        s += " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        s += DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        s += DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        s += " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        ' The end date is exclusive (Pay_Date < Get_ED()), while the start date is inclusive.
        s += " And Pay_Date>='" & Get_SD() & "' And Pay_Date<" & DC.Date_Y(Get_ED()) & " "
        s += " And Cu_Invoice.SubjectCompany_ID=6 "
        s += " Group By CU_Pay.CF_ID "

        ' The second part takes payments with no associated invoice sum (null or 0), so the same
        ' money is not also counted through CU_Pay_Invoice.
        Dim sp As String = "Select CF_ID, Sum(Pay_Money) As Pay,  Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance " &
               " From Cu_Pay Where Company_ID=" & iBu.Company.ID & " And Isnull(Associated_Invoice_Sum,0)=0 " &
               " And Pay_Date>=" & DC.Date_Y(Get_SD()) & " And Pay_Date<" & DC.Date_Y(Get_ED()) & " Group By CF_ID "

        ' Union All keeps both parts, and the outer Group By merges them into one row per CF_ID.
        ' For example, 300 linked plus 200 unlinked for one customer gives Pay 500.
        Return "Select CF_ID, Sum(Pay) As Pay, Sum(Cash) As Cash, Sum(Acceptance) As Acceptance " &
               " From (" & s & " Union All " & sp & ") As UP Group By CF_ID "
    End Function

    ''' <summary>
    ''' Same union as SQL_Pay, but the range starts on 1 January of year Ye, giving a year-to-date
    ''' total up to the exclusive end Get_ED().
    ''' </summary>
    Private Function SQL_Pay_Accu() As String
        Dim iLastYear = New Date(Ye, 1, 1)

        Dim s As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        s += " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        s += " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        s += DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        s += DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        s += " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        s += " And Pay_Date>=" & DC.Date_Y(iLastYear) & " And Pay_Date<" & DC.Date_Y(Get_ED()) & " "
        s += " And Cu_Invoice.SubjectCompany_ID=6 "
        s += " Group By CU_Pay.CF_ID "

        Dim sp As String = "Select CF_ID, Sum(Pay_Money) As Pay,  Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance " &
               " From Cu_Pay Where Company_ID=" & iBu.Company.ID & " And Isnull(Associated_Invoice_Sum,0)=0 " &
               " And Pay_Date>=" & DC.Date_Y(iLastYear) & " And Pay_Date<" & DC.Date_Y(Get_ED()) & " Group By CF_ID "

        Return "Select CF_ID, Sum(Pay) As Pay, Sum(Cash) As Cash, Sum(Acceptance) As Acceptance " &
               " From (" & s & " Union All " & sp & ") As UP Group By CF_ID "

    End Function

    ''' <summary>
    ''' Warranty deductions on ordinary invoices. Only lines whose CF_ID and PS_ID pair appears in
    ''' ZenleVo_CP(), and whose sale value has account title 2351, are counted.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Kou() As String
        ' Each invoice line's sale-value amount has its tax added and is then negated, so a
        ' deduction comes out as a negative number. For example, Money 100 at TaxRate 0.13 gives
        ' -113.
        Dim s As String = "Select "
        s += " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        s += " From Cu_Invoice "
        s += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        s += " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        s += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        ' The inner join on both CF_ID and PS_ID drops every invoice line whose customer/product
        ' pair is not in ZenleVo_CP().
        s += " Inner Join (" & ZenleVo_CP() & ") R On R.CF_ID=Cu_Invoice.CF_ID And R.PS_ID=Cii.PS_ID "
        s += " Where "
        s += " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        s += " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        ' Type 4 invoices are left out here because SQL_Warrent_Punish counts them in whole.
        s += " And Cu_Invoice.CI_Type<> 4 "
        s += " And Sale_Value.Ac_Title_ID = " & 2351
        s += " Group By Cu_Invoice.CF_ID "
        Return s
    End Function

    ''' <summary>
    ''' Year-to-date form of SQL_Warrent_Punish_Kou, starting on 1 January of year Ye.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Kou_Accu() As String
        Dim iLastYear = New Date(Ye, 1, 1)

        Dim s As String = "Select "
        s += " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        s += " From Cu_Invoice "
        s += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        s += " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        s += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        s += " Inner Join (" & ZenleVo_CP() & ") R On R.CF_ID=Cu_Invoice.CF_ID And R.PS_ID=Cii.PS_ID "
        s += " Where "
        s += " Cu_Invoice.CI_Date> = " & DC.Date_Y(iLastYear) & " And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        s += " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        s += " And Cu_Invoice.CI_Type<> 4 "
        s += " And Sale_Value.Ac_Title_ID = " & 2351
        s += " Group By Cu_Invoice.CF_ID "
        Return s
    End Function

    ''' <summary>
    ''' Takes the whole tax-inclusive total of type 4 invoices per CF_ID, negated, without going
    ''' through invoice lines or sale values.
    ''' </summary>
    Private Function SQL_Warrent_Punish() As String
        Dim s As String = "Select "
        s += " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        s += " From Cu_Invoice "
        s += " Where "
        s += " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        s += " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        s += " And Cu_Invoice.CI_Type=4 "
        s += " Group By Cu_Invoice.CF_ID "
        Return s
    End Function

    ''' <summary>
    ''' Year-to-date form of SQL_Warrent_Punish, over the same type 4 invoices from 1 January of
    ''' year Ye.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Accu() As String
        Dim iLastYear = New Date(Ye, 1, 1)

        Dim s As String = "Select "
        s += " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        s += " From Cu_Invoice "
        s += " Where "
        s += " Cu_Invoice.CI_Date> = " & DC.Date_Y(iLastYear) & " And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        s += " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        s += " And Cu_Invoice.CI_Type=4 "
        s += " Group By Cu_Invoice.CF_ID "
        Return s
    End Function

    ''' <summary>
    ''' Passes the receivable and cumulative column names as one comma-separated list to
    ''' CCommon.cfg_Hide_Columns.
    ''' </summary>
    Public Sub Hide_Sum_Cols(ByVal f As C1.Win.C1FlexGrid.C1FlexGrid)
        CCommon.cfg_Hide_Columns(f, "应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计回款,累计三包", False)
    End Sub

    ''' <summary>
    ''' Delegates header setup to SR_Company.
    ''' </summary>
    Public Sub SetupColumnHeader(f As C1FlexGrid)
        SR_Company.SetupColumnHeader(f)
    End Sub

    Public Sub SetupColumnHeaderTotal(fgCF As C1FlexGrid)
        SR_Company.SetupColumnHeaderTotal(fgCF)

    End Sub

    ''' <summary>
    ''' Shortens column captions, then builds a three-row header for fgCF. The caption row is moved
    ''' down, and two group-level rows are written above it.
    ''' </summary>
    Public Sub SetupColumnHeader_Q()
        fgCF.Cols("配套出库").Caption = "配套"
        fgCF.Cols("备品出库").Caption = "备品"
        fgCF.Cols("零售出库").Caption = "零售"

        fgCF.Cols("本月结余").Caption = "结余"
        fgCF.Cols("合格结余").Caption = "合格"
        fgCF.Cols("不合格结余").Caption = "不合格"

        fgCF.Cols("结算上月结余").Caption = "上月结余"

        fgCF.Cols("结算上月结余金额").Caption = "金额"

        fgCF.Cols("结算本月入库").Caption = "本月入库"
        fgCF.Cols("结算数量").Caption = "数量"
        fgCF.Cols("结算本月结余").Caption = "本月结余"

        fgCF.Cols("应收款上月结余").Caption = "上月结余"
        fgCF.Cols("三包罚款").Caption = "三包"
        fgCF.Cols("应收款本月结余").Caption = "本月结余"

        fgCF.Cols("累计入库").Caption = "入库"
        fgCF.Cols("累计出库").Caption = "出库"
        fgCF.Cols("累计结算数量").Caption = "数量"
        fgCF.Cols("累计结算金额汇总").Caption = "金额"
        fgCF.Cols("累计回款").Caption = "回款"
        fgCF.Cols("累计三包").Caption = "三包"

        ' Moves the caption row to index 2, so the rows filled below become the upper header
        ' levels.
        fgCF.Rows(0).Move(2)

        '表头
        Dim strs1 As New List(Of String)
        strs1.AddRange({"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", _
                        "上月结余", "入库", "入库", "入库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", _
                        "本月结余", "本月结余", "本月结余", "本月结余", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", _
                        "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", "累计", "累计", "累计", "累计", "累计", "累计"})
        Dim strs2 As New List(Of String)
        strs2.AddRange({"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", _
                        "上月结余", "公司出库", "配套入库", "不合格入库", "配套", "备品", "零售", "退货", "退货", "其它", _
                        "结余", "其中", "其中", "其中", "上月结余", "本月入库", "本月结算(开票)", "本月退件", "本月结余", _
                        "上月结余", "本月票额", "本月收回", "本月收回", "本月收回", "本月结余", _
                        "入库", "出库", "结算(开票)", "结算(开票)", "回款", "三包"})

        For I = 1 To fgCF.Cols.Count - 1
            fgCF.Item(0, I) = strs1(I - 1)
            fgCF.Item(1, I) = strs2(I - 1)
        Next

        ' Header rows and all columns allow merging, so equal texts merge across a row and down a
        ' column. For example, "CF_ID" set in all three rows becomes a single tall cell.
        fgCF.Rows(0).AllowMerging = True
        fgCF.Rows(1).AllowMerging = True
        fgCF.Rows(2).AllowMerging = True

        fgCF.Rows(0).TextAlign = TextAlignEnum.CenterCenter
        fgCF.Rows(1).TextAlign = TextAlignEnum.CenterCenter
        fgCF.Rows(2).TextAlign = TextAlignEnum.CenterCenter


        '定义表头的链型合并关系
        For I = 0 To fgCF.Cols.Count - 1
            fgCF.Cols.Item(I).AllowMerging = True
        Next

        CCommon.cfg_Set_Col_Merging(fgCF, "CF_ID,客户", True)

        '设置列宽
        CCommon.cfg_Set_Width(fgCF, "客户", 40)
        CCommon.cfg_AutoSize_Columns(fgCF, "PS_ID,版本", 0)


        ' Every column from "上月结余" to the last gets a fixed width of 55.
        For I = fgCF.Cols("上月结余").Index To fgCF.Cols.Count - 1
            fgCF.Cols(I).Width = 55
        Next

        For I = 1 To fgCF.Cols.Count - 1
            fgCF.Cols(I).AllowSorting = False
        Next


    End Sub

    ''' <summary>
    ''' Replaces any earlier merges with custom ones. Identity columns are merged on their own.
    ''' Customer-level money columns are merged with CF_ID passed alongside each, so repeated values
    ''' show once per customer.
    ''' </summary>
    Public Sub Merge_Data(ByVal f As C1FlexGrid)
        f.MergedRanges.Clear()
        f.AllowMerging = AllowMergingEnum.Custom

        CCommon.MergeCol(f, 3, "Customer_ID")
        CCommon.MergeCol(f, 3, "Customer_ID", "客户集团")
        CCommon.MergeCol(f, 3, "CF_ID")
        CCommon.MergeCol(f, 3, "项目")
        CCommon.MergeCol(f, 3, "客户")

        CCommon.MergeCol(f, 3, "CF_ID", "库存金额汇总")
        CCommon.MergeCol(f, 3, "CF_ID", "结余金额汇总")

        CCommon.MergeCol(f, 3, "CF_ID", "应收款上月结余")
        CCommon.MergeCol(f, 3, "CF_ID", "本月票额")
        CCommon.MergeCol(f, 3, "CF_ID", "转账")
        CCommon.MergeCol(f, 3, "CF_ID", "承兑")
        CCommon.MergeCol(f, 3, "CF_ID", "回款小计")
        CCommon.MergeCol(f, 3, "CF_ID", "三包罚款")
        CCommon.MergeCol(f, 3, "CF_ID", "应收款本月结余")

        CCommon.MergeCol(f, 3, "CF_ID", "累计回款")
        CCommon.MergeCol(f, 3, "CF_ID", "累计三包")


    End Sub

    ''' <summary>
    ''' Same merging as Merge_Data but on fgCF, with a different set of money columns.
    ''' </summary>
    Public Sub Merge_Data_Q()
        fgCF.MergedRanges.Clear()
        fgCF.AllowMerging = AllowMergingEnum.Custom

        CCommon.MergeCol(fgCF, 3, "CF_ID")
        CCommon.MergeCol(fgCF, 3, "项目")
        CCommon.MergeCol(fgCF, 3, "客户")
        CCommon.MergeCol(fgCF, 3, "CF_ID", "应收款上月结余")
        CCommon.MergeCol(fgCF, 3, "CF_ID", "本月票额")
        CCommon.MergeCol(fgCF, 3, "CF_ID", "转账")
        CCommon.MergeCol(fgCF, 3, "CF_ID", "承兑")
        CCommon.MergeCol(fgCF, 3, "CF_ID", "三包罚款")
        CCommon.MergeCol(fgCF, 3, "CF_ID", "应收款本月结余")

        CCommon.MergeCol(fgCF, 3, "CF_ID", "本月出库金额汇总")
        CCommon.MergeCol(fgCF, 3, "CF_ID", "累计出库金额")
        CCommon.MergeCol(fgCF, 3, "CF_ID", "累计结算金额汇总")

        CCommon.MergeCol(fgCF, 3, "CF_ID", "累计回款")
        CCommon.MergeCol(fgCF, 3, "CF_ID", "累计三包")
    End Sub

    ''' <summary>
    ''' fgInvTM is merged with 1 instead of 3 as the second argument, and only on its identity
    ''' columns.
    ''' </summary>
    Public Sub Merge_Data_InvTM()
        With fgInvTM
            .MergedRanges.Clear()
            .AllowMerging = AllowMergingEnum.Custom

            CCommon.MergeCol(fgInvTM, 1, "CF_ID")
            CCommon.MergeCol(fgInvTM, 1, "项目")
            CCommon.MergeCol(fgInvTM, 1, "客户")

        End With
    End Sub


    ''' <summary>
    ''' Freezes every column left of "客户图号" (Frozen takes its index as the count). It also formats
    ''' quantities with thousands separators and up to two decimals, and styles the first cell of
    ''' each header group.
    ''' </summary>
    Public Sub Format_Data(ByVal f As C1FlexGrid)
        If f.Cols.Contains("客户图号") Then
            f.Cols.Frozen = f.Cols("客户图号").Index
        End If

        CCommon.cfg_Format_Columns(f, "累计入库,累计出库,累计结算数量", "###,###,###,###,###,##0.##")
        CCommon.cfg_Set_Width(f, "No", 40)
        CCommon.cfg_Set_Width(f, "Product_ID", 40)


        ' These heights assume the three header rows built in SetupColumnHeader_Q. The taller
        ' third row holds the captions.
        f.Rows(0).Height = 20
        f.Rows(1).Height = 20
        f.Rows(2).Height = 50

        CCommon.cfg_Mark_Row_No(f)


        f.SetCellStyle(0, "上月结余", f.Styles("Row_InvLM"))
        f.SetCellStyle(0, "公司出库", f.Styles("Row_InvIn"))
        f.SetCellStyle(0, "配套出库", f.Styles("Row_InvOut"))
        f.SetCellStyle(0, "结余客户退件", f.Styles("Row_InvTM"))
        f.SetCellStyle(0, "结算上月结余", f.Styles("Row_Invoice"))
        f.SetCellStyle(0, "应收款上月结余", f.Styles("Row_Pay"))
        f.SetCellStyle(0, "累计入库", f.Styles("Row_Cum"))


        CCommon.cfg_Hide_Columns(f, "配套入库", False)
        CCommon.cfg_Hide_Columns(f, "Customer_ID", False)

    End Sub

    ''' <summary>
    ''' Order matters: money styles and totals are applied before autosizing, so the total rows are
    ''' measured too.
    ''' </summary>
    Public Sub Format_Data_Main(ByVal f As C1FlexGrid)
        SetMoneyColStyle(f)
        MainSubTotal(f)

        CCommon.cfg_Hide_Columns(f, "Customer_ID", False)
        CCommon.cfg_AutoSize_Columns(f, "cf_ID", 0)

        CCommon.cfg_Set_Width(f, "客户", 240)

        ' Autosizes the money range with 5 pixels of padding and skips hidden columns. Any
        ' exception here is swallowed, so the width floor and freezing below still run.
        Try
            f.AutoSizeCols(f.Rows.Fixed, f.Cols("上月结余").Index, f.Rows.Count - 1, _
                                    f.Cols("累计三包").Index, 5, AutoSizeFlags.IgnoreHidden)
        Catch ex As Exception

        End Try

        ' Keeps each column in the range at least 44 wide, even when its content autosized
        ' narrower.
        For I = f.Cols("上月结余").Index To f.Cols("累计三包").Index
            If f.Cols(I).Width < 44 Then
                f.Cols(I).Width = 44
            End If
        Next


        f.Cols.Frozen = 4
    End Sub

    ''' <summary>
    ''' Same autosize and minimum-width steps as Format_Data_Main, but running to the last column
    ''' and with no totals.
    ''' </summary>
    Public Sub Format_Data_CF(ByVal f As C1FlexGrid)
        f.AutoSizeRow(0)
        f.AutoSizeRow(1)

        Try
            f.AutoSizeCols(f.Rows.Fixed, f.Cols("上月结余").Index, f.Rows.Count - 1, _
                                   f.Cols.Count - 1, 5, AutoSizeFlags.IgnoreHidden)
        Catch ex As Exception

        End Try

        For I = f.Cols("上月结余").Index To f.Cols.Count - 1
            If f.Cols(I).Width < 44 Then
                f.Cols(I).Width = 44
            End If
        Next

        CCommon.cfg_Hide_Columns(f, "Customer_ID,客户集团", False)

    End Sub

    Public Sub SetMoneyColStyle(ByVal f As C1FlexGrid)
        CCommon.cfg_Set_Cols_Style(f, SaleReport2018_AW.MoneyCols, "MoneyCol")
    End Sub

    Public Sub MainSubTotal(ByVal f As C1FlexGrid)
        ' Existing subtotal rows are cleared first, so repeated calls do not stack totals.
        ' The RMB row is a plain row below the grand total, so it is removed here as well.
        Dim iLast As Integer = f.Rows.Count - 1
        ' Removes the RMB row only when the row above it is a node and its "客户" cell reads "人民币".
        ' This leaves a data row with other text untouched.
        If iLast > f.Rows.Fixed AndAlso f.Rows(iLast - 1).IsNode AndAlso "人民币".Equals(f.Rows(iLast)("客户")) Then
            f.Rows.Remove(iLast)
        End If
        f.Subtotal(AggregateEnum.Clear)
        f.SubtotalPosition = SubtotalPositionEnum.BelowData
        ' Group -1 makes a single grand-total row below the data, with its caption in column 2.
        f.Subtotal(AggregateEnum.None, -1, -1, 2, "合计")

        ' Columns from index 5 onward are summed, so the identity columns left of them get no
        ' totals.
        For I = 5 To f.Cols.Count - 1
            f.Subtotal(AggregateEnum.Sum, -1, -1, I)
        Next

        ' Relabels the total row's "客户" cell so Add_Or_Update_MoneyExchange_Row can find it by
        ' that text.
        f.Rows(f.Rows.Count - 1)("客户") = "合计"

        GetTotalDataRow(f)

        '加入汇率转换行

        Add_Or_Update_MoneyExchange_Row(f)
    End Sub

    Private Sub GetTotalDataRow(ByVal f As C1FlexGrid)
        Dim R As Row = f.Rows(f.Rows.Count - 1)
        Dim dt As DataTable = f.DataSource
        Me._drCF_Total = dt.NewRow
        For I = 5 To f.Cols.Count - 1
            If IsNumeric(R(I)) Then
                Me._drCF_Total(I - 1) = R(I)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Does nothing when ShowCurrency.f_CID is 1. Otherwise the last row is either "合计" (a "人民币"
    ''' row is appended and filled from it) or "人民币" (refilled from the row above). Any other last
    ''' row leaves the grid unchanged.
    ''' </summary>
    Public Sub Add_Or_Update_MoneyExchange_Row(ByVal f As C1FlexGrid)
        If ShowCurrency.f_CID = 1 Then Exit Sub

        Dim RT As Row = f.Rows(f.Rows.Count - 1)

        Dim R As Row = Nothing
        If RT("客户") = "合计" Then
            Dim M As Row = f.Rows.Add
            M("客户") = "人民币"
            R = RT
            RT = M
        ElseIf RT("客户") = "人民币" Then
            R = f.Rows(f.Rows.Count - 2)
        End If

        '将R的行内容乘以汇率赋到T行
        If R IsNot Nothing And RT IsNot Nothing Then
            For I = 5 To f.Cols.Count - 1
                Dim h As String = f(2, I)
                ' Only columns whose third-row header contains "金额", "款" or "票" are converted. For
                ' example, a total of 1000 at f_RMB_Rate 7 writes 7000.
                If h.Contains("金额") Or h.Contains("款") Or h.Contains("票") Then
                    If IsNumeric(R(I)) Then
                        RT(I) = R(I) * ShowCurrency.f_RMB_Rate
                    End If
                End If
            Next
        End If
    End Sub


End Class
