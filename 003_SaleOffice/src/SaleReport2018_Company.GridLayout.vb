' Builds SQL text for per-customer (CF_ID) collections and Warrent_Punish amounts, and lays out
' the report's C1FlexGrid grids: captions, two rows of group headings, widths, hidden columns,
' merged cells, money styles, and a grand-total row with an optional RMB row. Every query is
' limited to iBu's company and Bu ID. Each date range ends before Get_ED() and starts at either
' Get_SD() or 1 January of Ye. On the main grid, MainSubTotal removes any old RMB row and rebuilds
' the total. It then stores that total in _drCF_Total and calls Add_Or_Update_MoneyExchange_Row,
' which reads column captions from grid row 2.
Imports C1.Win.C1FlexGrid
Imports DataControl.DC
Imports C1_Common.CCommon
Imports ERP

Partial Public Class SaleReport2018_Company

#Region "变量"

    ' Public WithEvents fgTotal As C1FlexGrid  ' repeat; declared in SaleReport2018_Company.vb (property)

#End Region
#Region "SQL 和 数据处理"


    ''' <summary>
    ''' 收款情况
    ''' </summary>
    Private Function SQL_Pay_Accu(Optional SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.All) As String

        ' The year-to-date range starts on 1 January of Ye and runs up to, but not including,
        ' Get_ED().
        Dim pd0 As New Date(Ye, 1, 1)

        ' Covers payments that are split across invoices through CU_Pay_Invoice. Each PI_Money is
        ' counted once per invoice link. A NULL or 0 Is_Acceptance counts as Cash, and 1 counts as
        ' Acceptance.
        Dim q_Kou As String = ""
        q_Kou = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        q_Kou &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        q_Kou &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        q_Kou &= DataControl.DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        q_Kou &= DataControl.DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        q_Kou &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        q_Kou &= " And Pay_Date>=" & Date_Y(pd0)
        q_Kou &= " And Pay_Date<" & Date_Y(Get_ED()) & " "
        ' The settle-scope filter on SubjectCompany_ID is added only to this invoice-linked half.
        ' Payments with no invoice link are included whatever SC is.
        If SC = t_Sale_Report.SettleScope.Suzhou Then q_Kou &= " And Cu_Invoice.SubjectCompany_ID=6 "
        If SC = t_Sale_Report.SettleScope.Yancheng Then q_Kou &= " And Cu_Invoice.SubjectCompany_ID<>6 "
        q_Kou &= " AND Cu_Invoice.Bu_ID= " & iBu.ID
        q_Kou &= " Group By CU_Pay.CF_ID "

        ' Covers payments with a NULL or zero Associated_Invoice_Sum. These have no invoice rows
        ' to join, so the whole Pay_Money is used and filtered on Cu_Pay's own company and Bu.
        Dim q_NoKou As String = ""
        q_NoKou = "Select CF_ID, Sum(Pay_Money) As Pay, "
        q_NoKou &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, "
        q_NoKou &= "Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance "
        q_NoKou &= " From Cu_Pay Where Company_ID=" & iBu.Company.ID
        q_NoKou &= " And Isnull(Associated_Invoice_Sum,0)=0 "
        q_NoKou &= " And Pay_Date>=" & Date_Y(pd0)
        q_NoKou &= " And Pay_Date<" & Date_Y(Get_ED())
        q_NoKou &= " AND Cu_Pay.Bu_ID= " & iBu.ID & " "
        q_NoKou &= " Group By CF_ID "

        ' UNION ALL keeps rows that appear in both halves, and the outer GROUP BY adds them
        ' together. For example, a customer with 300 linked and 200 unlinked payments gets a
        ' single row with Pay 500.
        Return "Select" & _
            " CF_ID, Sum(Pay) As Pay, Sum(Cash) As Cash, Sum(Acceptance) As Acceptance " & _
            " From" & _
            " (" & q_Kou & " Union All " & q_NoKou & ") As UP Group By CF_ID "

    End Function


    ''' <summary>
    ''' Sums the tax-inclusive value of invoice lines whose Sale_Value has Ac_Title_ID 2351, for
    ''' invoices dated from Get_SD() to before Get_ED(). The result is negated so it lowers totals
    ''' when added. For example, Money 100 with TaxRate 0.13 gives -113.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Kou() As String
        Dim q_Po As String = ""
        q_Po = "Select "
        q_Po &= " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        q_Po &= " From Cu_Invoice "
        q_Po &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        q_Po &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        q_Po &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        q_Po &= " Where "
        q_Po &= " Cu_Invoice.CI_Date> = " & Date_Y(Get_SD()) & " And Cu_Invoice.CI_Date< " & Date_Y(Get_ED()) & " "
        q_Po &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        q_Po &= " And Cu_Invoice.CI_Type<> 4 " 'CI_Type : 0 : 开票结算 1 ：冲红退回 2 ：开票结算 3 ：冲红退回 4：冲红减项（冲红不退回） 
        q_Po &= " And Sale_Value.Ac_Title_ID = " & 2351
        q_Po &= " AND Cu_Invoice.Bu_ID= " & iBu.ID
        q_Po &= " Group By Cu_Invoice.CF_ID "

        Return q_Po

    End Function

    ''' <summary>
    ''' Same query as SQL_Warrent_Punish_Kou, except the range starts on 1 January of Ye, giving a
    ''' year-to-date figure.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Kou_Accu() As String
        Dim pd As New Date(Ye, 1, 1)

        Dim q_Po As String = ""
        q_Po = "Select "
        q_Po &= " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        q_Po &= " From Cu_Invoice "
        q_Po &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        q_Po &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        q_Po &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        q_Po &= " Where "
        q_Po &= " Cu_Invoice.CI_Date> = " & Date_Y(pd) & " And Cu_Invoice.CI_Date< " & Date_Y(Get_ED()) & " "
        q_Po &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        q_Po &= " And Cu_Invoice.CI_Type<> 4 " 'CI_Type : 0 : 开票结算 1 ：冲红退回 2 ：开票结算 3 ：冲红退回 4：冲红减项（冲红不退回） 
        q_Po &= " And Sale_Value.Ac_Title_ID = " & 2351
        q_Po &= " AND Cu_Invoice.Bu_ID= " & iBu.ID
        q_Po &= " Group By Cu_Invoice.CF_ID "

        Return q_Po
    End Function


    ''' <summary>
    ''' Takes whole invoices of CI_Type 4 instead of individual lines. It negates their
    ''' CI_MoneyPlusTax totals per customer within the Get_SD()..Get_ED() period.
    ''' </summary>
    Private Function SQL_Warrent_Punish() As String
        Dim q_Po As String = ""
        q_Po = "Select "
        q_Po &= " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        q_Po &= " From Cu_Invoice "
        q_Po &= " Where "
        q_Po &= " Cu_Invoice.CI_Date> = " & Date_Y(Get_SD()) & " And Cu_Invoice.CI_Date< " & Date_Y(Get_ED()) & " "
        q_Po &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        q_Po &= " And Cu_Invoice.CI_Type=4 "
        q_Po &= " AND Cu_Invoice.Bu_ID= " & iBu.ID
        q_Po &= " Group By Cu_Invoice.CF_ID "
        Return q_Po
    End Function
    ''' <summary>
    ''' Year-to-date version of SQL_Warrent_Punish, starting on 1 January of Ye.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Accu() As String
        Dim pd As New Date(Ye, 1, 1)

        Dim q_Po As String = ""
        q_Po = "Select "
        q_Po &= " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        q_Po &= " From Cu_Invoice "
        q_Po &= " Where "
        q_Po &= " Cu_Invoice.CI_Date> = " & Date_Y(pd) & " And Cu_Invoice.CI_Date< " & Date_Y(Get_ED()) & " "
        q_Po &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        q_Po &= " And Cu_Invoice.CI_Type=4 "
        q_Po &= " AND Cu_Invoice.Bu_ID= " & iBu.ID & "Group By Cu_Invoice.CF_ID "
        Return q_Po
    End Function

#End Region
#Region "FormDatas"
    ''' <summary>
    ''' Passes the receivable and collection column names to cfg_Hide_Columns with False.
    ''' </summary>
    Public Sub Hide_Sum_Cols(f As C1FlexGrid)
        cfg_Hide_Columns(f, "应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计回款,累计三包", False)
    End Sub

    ''' <summary>
    ''' Applies the layout shared with SaleReport2018_AW first, then handles the Customer_ID and
    ''' Currency columns.
    ''' </summary>
    Public Sub SetupColumnHeader(f As C1FlexGrid)
        SaleReport2018_AW.SetupColumnHeader(f)
        cfg_Hide_Columns(f, "Customer_ID,Currency", False)

    End Sub
    ''' <summary>
    ''' 设置栏头
    ''' </summary>
    ''' <param name="f"></param>
    Public Sub SetupColumnHeader_Single_Product(f As C1FlexGrid)
        ' The column-visibility call runs before the shared header setup. Rows 0–2 are then sized
        ' 20/40/50 so the bottom header row has room for wrapped captions.
        cfg_Hide_Columns(f, "上月结余金额,本月入库金额,客户提取金额,销售调整金额,库存金额,含税单价,不含税单价,结算金额,结算价差金额,其它发票金额,结算金额小计,结余金额,累计入库金额,累计出库金额,累计结算金额", False)
        SaleReport2018_AW.SetupColumnHeader(f)

        f.Rows(0).Height = 20
        f.Rows(1).Height = 40
        f.Rows(2).Height = 50
    End Sub
    ''' <summary>
    ''' 设置栏头 结余与金额的东方不亮西方亮关系
    ''' </summary>
    ''' <param name="fgCF"></param>
    Public Sub SetupColumnHeaderTotal(fgCF As C1FlexGrid)
        SaleReport2018_AW.SetupColumnHeaderTotal(fgCF)
    End Sub
    ''' <summary>
    ''' 设置合计栏头
    ''' </summary>
    Public Sub SetupColumnHeaderUnionTotal()
        ' The guard checks fgTotal, while every call below works on fgCFTotals.
        If fgTotal Is Nothing Then Return
        SetupColumnHeaderTotal(fgCFTotals)


        ' Every column from 上月结余 to the last one gets the same width of 75, before the listed
        ' columns are auto-sized.
        Dim i As Integer = fgCFTotals.Cols("上月结余").Index
        For j = i To fgCFTotals.Cols.Count - 1
            fgCFTotals.Cols(j).Width = 75
        Next

        SetMoneyColStyle(fgCFTotals)

        fgCFTotals.Rows(0).Height = 20
        fgCFTotals.Rows(1).Height = 20
        fgCFTotals.Rows(2).Height = 50

        cfg_AutoSize_Columns(fgCFTotals, "年,月,其它入库,配套出库,备品出库,零售出库,组装分拆,其它出库,本月结余,合格结余,不合格结余,在途,结算数量,结算上月结余,销售调整数量,销售调整金额,结算本月入库,结算数量,结算本月结余,承兑,转账", 0)

        cfg_Hide_Columns(fgCFTotals, "配套入库", False)

    End Sub
    ''' <summary>
    ''' 收发存汇总
    ''' </summary>
    Public Sub SetupColumnHeader_Q()
        ' Only captions change here; column keys stay the same, so later lookups by key (merging,
        ' styles, Cols("…")) still work.
        fgCF.Cols("配套出库").Caption = "配套"
        fgCF.Cols("备品出库").Caption = "备品"
        fgCF.Cols("零售出库").Caption = "零售"
        fgCF.Cols("本月结余").Caption = "结余"
        fgCF.Cols("合格结余").Caption = "合格"
        fgCF.Cols("不合格结余").Caption = "不合格"
        fgCF.Cols("结算上月结余").Caption = "上月结余"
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
        ' Moves the caption row down to row 2. This frees rows 0 and 1 for the group heading and
        ' subheading written below.
        fgCF.Rows(0).Move(2)
        Dim Row0 As New List(Of [String])()
        ' Entry k of each list belongs to grid column k+1, because the loop skips fixed column 0.
        ' The grid must have no more columns than the 41 entries, or the lookup runs past the end
        ' of the list.
        Row0.AddRange(New [String]() {"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", "上月结余", "入库", "入库", "入库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月结余", "本月结余", "本月结余", "本月结余", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", "累计", "累计", "累计", "累计", "累计", "累计"})
        Dim Row1 As New List(Of [String])()
        Row1.AddRange(New [String]() {"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", "上月结余", "公司出库", "配套入库", "不合格入库", "配套", "备品", "零售", "退货", "退货", "其它", "结余", "其中", "其中", "其中", "上月结余", "本月入库", "本月结算(开票)", "本月退件", "本月结余", "上月结余", "本月票额", "本月收回", "本月收回", "本月收回", "本月结余", "入库", "出库", "结算(开票)", "结算(开票)", "回款", "三包"})

        For i As Integer = 1 To fgCF.Cols.Count - 1
            fgCF(0, i) = Row0(i - 1)
            fgCF(1, i) = Row1(i - 1)
        Next


        ' Lets neighbouring header cells with the same text join into one. For example, the three
        ' "入库" cells in row 0 show as a single heading over 公司出库, 配套入库 and 不合格入库.
        For r = 0 To 2
            fgCF.Rows(r).AllowMerging = True
        Next
        fgCF.Rows(0).TextAlign = TextAlignEnum.CenterCenter
        fgCF.Rows(1).TextAlign = TextAlignEnum.CenterCenter
        fgCF.Rows(2).TextAlign = TextAlignEnum.CenterCenter



        For i = 0 To fgCF.Cols.Count - 1
            fgCF.Cols(i).AllowMerging = True
        Next

        cfg_Set_Col_Merging(fgCF, "CF_ID,客户", True)

        cfg_Set_Width(fgCF, "客户", 40)
        cfg_AutoSize_Columns(fgCF, "PS_ID,版本", 0)

        ' Quantity and money columns start at 上月结余, and each one gets a narrow width of 55.
        Dim iCol As Integer = fgCF.Cols("上月结余").Index
        For j = iCol To fgCF.Cols.Count - 1
            fgCF.Cols(j).Width = 55
        Next


        ' Sorting is turned off on every column after column 0.
        For i = 1 To fgCF.Cols.Count - 1
            fgCF.Cols(i).AllowSorting = False
        Next


    End Sub

#Region "Merge"
    ''' <summary>
    ''' Clears ranges left from an earlier layout, then switches to Custom merging so only the
    ''' ranges from MergeCol apply. Money columns are passed together with CF_ID, while Customer_ID,
    ''' CF_ID, 项目 and 客户 are also merged alone.
    ''' </summary>
    Public Sub Merge_Data(f As C1FlexGrid)
        f.MergedRanges.Clear()
        f.AllowMerging = AllowMergingEnum.Custom
        MergeCol(f, 3, "Customer_ID")
        MergeCol(f, 3, "Customer_ID", "客户集团")
        MergeCol(f, 3, "CF_ID")
        MergeCol(f, 3, "项目")
        MergeCol(f, 3, "客户")
        MergeCol(f, 3, "CF_ID", "库存金额汇总")
        MergeCol(f, 3, "CF_ID", "结余金额汇总")

        MergeCol(f, 3, "CF_ID", "应收款上月结余")
        MergeCol(f, 3, "CF_ID", "本月票额")
        MergeCol(f, 3, "CF_ID", "转账")
        MergeCol(f, 3, "CF_ID", "承兑")
        MergeCol(f, 3, "CF_ID", "回款小计")
        MergeCol(f, 3, "CF_ID", "三包罚款")
        MergeCol(f, 3, "CF_ID", "应收款本月结余")

        MergeCol(f, 3, "CF_ID", "累计回款")
        MergeCol(f, 3, "CF_ID", "累计三包")

    End Sub
    ''' <summary>
    ''' 合并单元格内容
    ''' </summary>
    Public Sub Merge_Data_Q()
        ' Same pattern as Merge_Data, applied to fgCF with the columns present in the summary
        ' layout.
        fgCF.MergedRanges.Clear()
        fgCF.AllowMerging = AllowMergingEnum.Custom

        MergeCol(fgCF, 3, "CF_ID")
        MergeCol(fgCF, 3, "项目")
        MergeCol(fgCF, 3, "客户")

        MergeCol(fgCF, 3, "CF_ID", "应收款上月结余")
        MergeCol(fgCF, 3, "CF_ID", "本月票额")
        MergeCol(fgCF, 3, "CF_ID", "转账")
        MergeCol(fgCF, 3, "CF_ID", "承兑")
        MergeCol(fgCF, 3, "CF_ID", "三包罚款")
        MergeCol(fgCF, 3, "CF_ID", "应收款本月结余")

        MergeCol(fgCF, 3, "CF_ID", "本月出库金额汇总")

        MergeCol(fgCF, 3, "CF_ID", "累计出库金额")
        MergeCol(fgCF, 3, "CF_ID", "累计结算金额汇总")
        MergeCol(fgCF, 3, "CF_ID", "累计回款")
        MergeCol(fgCF, 3, "CF_ID", "累计三包")

    End Sub
    ''' <summary>
    ''' 处理客户退件表按客户公司合并单元格
    ''' </summary>
    Public Sub Merge_Data_InvTM()
        ' Here MergeCol gets 1 instead of the 3 used for the other grids.
        fgInvTM.MergedRanges.Clear()
        fgInvTM.AllowMerging = AllowMergingEnum.Custom
        MergeCol(fgInvTM, 1, "CF_ID")
        MergeCol(fgInvTM, 1, "项目")
        MergeCol(fgInvTM, 1, "客户")
    End Sub
#End Region

#Region "Format"
    Public Sub Format_Data(f As C1FlexGrid)
        ' Freezes the columns up to 客户图号, but only when the grid has that column.
        If f.Cols.Contains("客户图号") Then f.Cols.Frozen = f.Cols("客户图号").Index

        ' The pattern adds thousands separators and up to two decimals. For example, 1234567.5
        ' shows as "1,234,567.5".
        cfg_Format_Columns(f, "累计入库,累计出库,累计结算数量", "###,###,###,###,###,##0.##")
        cfg_Set_Width(f, "No", 40)
        cfg_Set_Width(f, "Product_ID", 40)

        f.Rows(0).Height = 20
        f.Rows(1).Height = 20
        f.Rows(2).Height = 50

        cfg_Mark_Row_No(f)

        ' Each style marks the first header cell of a column group in row 0, such as 上月结余, 公司出库 or
        ' 应收款上月结余.
        f.SetCellStyle(0, "上月结余", f.Styles("Row_InvLM"))
        f.SetCellStyle(0, "公司出库", f.Styles("Row_InvIn"))
        f.SetCellStyle(0, "配套出库", f.Styles("Row_InvOut"))
        f.SetCellStyle(0, "结余客户退件", f.Styles("Row_InvTM"))
        f.SetCellStyle(0, "结算上月结余", f.Styles("Row_Invoice"))

        f.SetCellStyle(0, "应收款上月结余", f.Styles("Row_Pay"))
        f.SetCellStyle(0, "累计入库", f.Styles("Row_Cum"))

        cfg_Hide_Columns(f, "配套入库", False)
    End Sub
    ''' <summary>
    ''' 处理栏头,合并,隐藏栏位
    ''' </summary>
    Public Sub Format_Data_Main(f As C1FlexGrid)
        ' Totals are rebuilt before auto-sizing, so the width fit also takes the total row's
        ' values into account.
        SetMoneyColStyle(f)
        MainSubTotal(f)

        cfg_AutoSize_Columns(f, "cf_ID", 0)
        cfg_Set_Width(f, "客户", 240)
        ' Any exception from auto-sizing between 上月结余 and 累计三包 is swallowed, and the widths stay
        ' as they were.
        Try
            f.AutoSizeCols(f.Rows.Fixed, f.Cols("上月结余").Index, f.Rows.Count - 1, f.Cols("累计三包").Index, 5, AutoSizeFlags.IgnoreHidden)
        Catch ex As Exception

        End Try

        ' Sets a 44-pixel minimum so that auto-sizing cannot shrink near-empty columns too far.
        Dim i As Integer = f.Cols("上月结余").Index
        For j = i To f.Cols("累计三包").Index
            If f.Cols(j).Width < 44 Then f.Cols(j).Width = 44
        Next

        ' Keeps the first four columns in view during horizontal scrolling.
        f.Cols.Frozen = 4

    End Sub

    Public Sub Format_Data_CF(f As C1FlexGrid)

        ' Fits the heights of the two heading rows to their text.
        f.AutoSizeRow(0)
        f.AutoSizeRow(1)

        Try
            ' Same swallowed-exception auto-size and 44-pixel minimum as Format_Data_Main, but
            ' running to the last column instead of to 累计三包.
            f.AutoSizeCols(f.Rows.Fixed, f.Cols("上月结余").Index, f.Rows.Count - 1, f.Cols.Count - 1, 5, AutoSizeFlags.IgnoreHidden)
        Catch ex As Exception

        End Try
        Dim i As Integer = f.Cols("上月结余").Index
        For j = i To f.Cols.Count - 1
            If f.Cols(j).Width < 44 Then f.Cols(j).Width = 44
        Next

        cfg_Hide_Columns(f, "Customer_ID,客户集团", False)

    End Sub

    Public Sub Format_CF_Total()
        SetupColumnHeaderUnionTotal()
    End Sub
#End Region
#Region "手工小计 合计"
    ''' <summary>
    ''' 设置合适的列的样式为财务样式
    ''' </summary>
    ''' <param name="f"></param>
    Public Sub SetMoneyColStyle(f As C1FlexGrid)
        ' The column list comes from SaleReport2018_AW.MoneyCols and is shared with that class.
        ' Each listed column gets the grid style named "MoneyCol".
        cfg_Set_Cols_Style(f, SaleReport2018_AW.MoneyCols, "MoneyCol")
    End Sub


    ''' <summary>
    ''' 手工小计事件
    ''' </summary>
    ''' <param name="f"></param>
    Public Sub MainSubTotal(f As C1FlexGrid)
        ' Existing subtotal rows are cleared first; otherwise each call would stack another total
        ' row. The RMB row is a plain row below the grand total, so it is removed here as well.
        Dim iLast As Integer = f.Rows.Count - 1
        ' The RMB row is removed only when it is the last row, sits directly under a subtotal
        ' node, and has "人民币" in 客户.
        If iLast > f.Rows.Fixed AndAlso f.Rows(iLast - 1).IsNode AndAlso "人民币".Equals(f.Rows(iLast)("客户")) Then
            f.Rows.Remove(iLast)
        End If
        f.Subtotal(AggregateEnum.Clear)
        f.SubtotalPosition = SubtotalPositionEnum.BelowData
        ' Adds a single grand-total node below the data, with "合计" as its caption, then sums every
        ' column from index 5 onward. Lower-indexed columns are left out of the sums.
        f.Subtotal(AggregateEnum.None, -1, -1, 2, "合计")
        For i = 5 To f.Cols.Count - 1
            f.Subtotal(AggregateEnum.Sum, -1, -1, i)
        Next
        ' Writes the label into 客户 directly, so Add_Or_Update_MoneyExchange_Row can find the total
        ' row by this text.
        f.Rows(f.Rows.Count - 1).Item("客户") = "合计"
        GetTotalDataRow(f)

        Add_Or_Update_MoneyExchange_Row(f)
    End Sub
    ''' <summary>
    ''' Copies the numeric cells of the total row into a new detached row of the bound DataTable,
    ''' which is kept in _drCF_Total. Grid column cn maps to data column cn-1 because fixed column 0
    ''' is not bound. For example, grid column 5 maps to data column 4.
    ''' </summary>
    Private Sub GetTotalDataRow(f As C1FlexGrid)
        Dim rTotal As Row = f.Rows(f.Rows.Count - 1)
        Dim dt As DataTable = f.DataSource

        ' NewRow only creates the row; it is not added to dt, so the grid's data is left
        ' unchanged.
        _drCF_Total = dt.NewRow
        For cn = 5 To f.Cols.Count - 1
            If IsNumeric(rTotal(cn)) Then
                _drCF_Total(cn - 1) = rTotal(cn)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 添加或更新汇率折算行
    ''' </summary>
    Public Sub Add_Or_Update_MoneyExchange_Row(f As C1FlexGrid)
        ' When f_CID is 1 the figures are already in RMB, so no conversion row is needed.
        If ShowCurrency.f_CID = 1 Then Return '显示人民币的情形下不需要处理

        Dim rSub As Row
        Dim rSubAdd As Row
        Dim rSubTotal As Row
        rSub = f.Rows(f.Rows.Count - 1)
        rSubAdd = Nothing
        rSubTotal = Nothing

        ' If the last row is the total, a new 人民币 row is added under it. If the last row is
        ' already 人民币, that row is updated in place, so repeated calls do not add a second one.
        ' With any other last row, nothing changes.
        If rSub.Item("客户") = "合计" Then
            rSubAdd = f.Rows.Add()
            rSubAdd.Item("客户") = "人民币"
            rSubTotal = rSub
            rSub = rSubAdd
        ElseIf rSub.Item("客户") = "人民币" Then
            rSubTotal = f.Rows(f.Rows.Count - 2)
        End If

        If rSubTotal IsNot Nothing And rSub IsNot Nothing Then
            For i = 5 To f.Cols.Count - 1
                ' Row 2 holds the column captions after the header rows have been rearranged. Only
                ' columns whose caption contains 金额, 款 or 票 are converted. For example, a total of
                ' 1000 at f_RMB_Rate 6.5 gives 6500.
                Dim ColName As String = f(2, i)
                If (ColName.Contains("金额") Or ColName.Contains("款") Or ColName.Contains("票")) Then
                    If IsNumeric(rSubTotal(i)) Then rSub(i) = rSubTotal(i) * ShowCurrency.f_RMB_Rate
                End If
            Next
        End If

    End Sub

#End Region



#End Region
End Class
