' Builds SQL that sums invoice amounts per CF_ID, negated, for the selected period and for
' year-to-date, and lays out, merges, totals and formats the C1FlexGrid report grids.
' SetupColumnHeader_Q shortens the captions and builds a three-row grouped header on fgCF; the
' Merge_Data variants and the Format_Data variants then work on the filled grids. MainSubTotal
' clears old subtotals, adds a grand total row, copies it into _drCF_Total and then adds or
' refreshes a converted-currency row below it. Set_Fg_Handle and Remove_Fg_Handle attach and
' detach the EnterCell handlers that keep fgPro in step with the row chosen in fgCF.
Imports C1.Win.C1FlexGrid
Imports C1_Common
Imports DataControl.DC

Partial Public Class SaleReport2018_Company_Shanghai


#Region "定义变量"
#End Region


#Region "定义工作表 "
    ' Private Property fgCF As C1FlexGrid  ' repeat; declared in SaleReport2018_Company_Shanghai.vb (WithEvents)
    ' Private Property fgPro As C1FlexGrid
#End Region

#Region "查找两个日期之间的已结算金额"

    ''' <summary>
    ''' Sums the tax-inclusive line amounts, Money*(1+TaxRate), reached through Cii and SV_Cii, and
    ''' negates the sum so each CF_ID gets a negative value. The period runs from Get_SD() inclusive
    ''' to the Date_Y(Get_ED()) value exclusive.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Kou() As String
        Dim SQL As String
        SQL = "Select "
        SQL += " Cu_Invoice.CF_ID, " _
                & "-Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "

        SQL += " From Cu_Invoice "
        SQL += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SQL += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "

        SQL += " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< " & Date_Y(Get_ED()) & " "
        SQL &= " And Cu_Invoice.Company_ID=" & Me.iBu.Company.ID

        ' Type-4 invoices are left out here and are the only type counted by SQL_Warrent_Punish,
        ' so for one period the two queries never count the same invoice.
        SQL &= " And Cu_Invoice.CI_Type<> 4 "
        SQL &= " And Sale_Value.Ac_Title_ID = " & 2351

        SQL &= " And Cu_Invoice.SubjectCompany_ID<>6 "


        SQL += " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function

    Private Function SQL_Warrent_Punish_Kou_Accu() As String

        Dim SQL As String
        ' The year-to-date variants start on January 1 of year Ye and end at the same exclusive
        ' bound as the period queries.
        Dim ds As New Date(Ye, 1, 1)

        SQL = "Select "
        SQL += " Cu_Invoice.CF_ID, " _
                & "-Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "

        SQL += " From Cu_Invoice "
        SQL += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SQL += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "

        SQL += " Where "
        SQL &= " Cu_Invoice.CI_Date> = " & Date_Y(ds) & " And Cu_Invoice.CI_Date< " & Date_Y(Get_ED()) & " "
        SQL &= " And Cu_Invoice.Company_ID=" & Me.iBu.Company.ID

        SQL &= " And Cu_Invoice.CI_Type<> 4 "
        SQL &= " And Sale_Value.Ac_Title_ID = " & 2351

        SQL &= " And Cu_Invoice.SubjectCompany_ID<>6 "


        SQL += " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Sums the invoice-level CI_MoneyPlusTax with no line joins, only for CI_Type 4, and negates
    ''' it per CF_ID.
    ''' </summary>
    Private Function SQL_Warrent_Punish() As String

        Dim SQL As String
        SQL = "Select "
        SQL += " Cu_Invoice.CF_ID, " _
                & "-Sum(CI_MoneyPlusTax) As InvoicedValue  "

        SQL += " From Cu_Invoice "
        SQL += " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< " & Date_Y(Get_ED()) & " "
        SQL &= " And Cu_Invoice.Company_ID=" & Me.iBu.Company.ID

        SQL &= " And Cu_Invoice.CI_Type=4 "
        SQL &= " And Cu_Invoice.SubjectCompany_ID<>6 "

        SQL += " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function


    ''' <summary>
    ''' Same filters as SQL_Warrent_Punish, but the period starts on January 1 of year Ye.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Accu() As String

        Dim SQL As String
        Dim ds As New Date(Ye, 1, 1)

        SQL = "Select "
        SQL += " Cu_Invoice.CF_ID, " _
                & "-Sum(CI_MoneyPlusTax) As InvoicedValue  "

        SQL += " From Cu_Invoice "
        SQL += " Where "
        SQL &= " Cu_Invoice.CI_Date> = " & Date_Y(ds) & " And Cu_Invoice.CI_Date< " & Date_Y(Get_ED()) & " "
        SQL &= " And Cu_Invoice.Company_ID=" & Me.iBu.Company.ID

        SQL &= " And Cu_Invoice.CI_Type=4 "
        SQL &= " And Cu_Invoice.SubjectCompany_ID<>6 "

        SQL += " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' The names go in as one comma-separated string, and they are the same receivable and
    ''' cumulative columns that Merge_Data merges by CF_ID.
    ''' </summary>
    Public Sub Hide_Sum_Cols(f As C1FlexGrid)
        cfg_Hide_Columns(f, "应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计回款,累计三包", False)
    End Sub

#End Region


    Public Sub SetupColumnHeader(ByVal f As C1FlexGrid)
        SR_Company.SetupColumnHeader(f)
    End Sub

    Public Sub SetupColumnHeaderTotal(fgCF As C1FlexGrid)
        SR_Company.SetupColumnHeaderTotal(fgCF)
    End Sub

    ''' <summary>
    ''' Must run after fgCF has its columns, because it looks them up by name. An unknown name makes
    ''' Cols(...) fail before any header text is written.
    ''' </summary>
    Public Sub SetupColumnHeader_Q()
        '***fgCF****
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

        ' Moves the caption row from position 0 to position 2. Rows 0 and 1 are then free for the
        ' group and subgroup labels written below.
        fgCF.Rows(0).Move(2)

        Dim RowStr1 As New List(Of String)
        ' Each list holds 42 labels, and label j-1 goes to grid column j. The grid therefore needs
        ' at most 43 columns, or the loop indexes past the end of the list.
        RowStr1.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", _
                                       "版本", "上月结余", "入库", "入库", "入库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", _
                                       "本月出库", "本月结余", "本月结余", "本月结余", "本月结余", _
                                       "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", _
                                       "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", _
                                       "累计", "累计", "累计", "累计", "累计", "累计"})

        Dim RowStr2 As New List(Of String)
        RowStr2.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", _
                                       "版本", "上月结余", "公司出库", "配套入库", "不合格入库", "配套", "备品", "零售", "退货", "退货", _
                                       "其它", "结余", "其中", "其中", "其中", _
                                       "上月结余", "本月入库", "本月结算(开票)", "本月结算(开票)", "本月退件", "本月结余", _
                                       "上月结余", "本月票额", "本月收回", "本月收回", "本月收回", "本月结余", _
                                       "入库", "出库", "结算(开票)", "结算(开票)", "回款", "三包"})


        ' Column 0 is skipped because it is the row-header column. Grid column 1 gets entry 0
        ' (CF_ID) in both label rows.
        For j = 1 To fgCF.Cols.Count - 1
            fgCF(0, j) = RowStr1(j - 1)
            fgCF(1, j) = RowStr2(j - 1)
        Next

        '****设置合并 

        fgCF.Rows(0).AllowMerging = True
        ' These row flags and the column flags below let equal neighbouring labels, such as the
        ' six 应收款 entries, join into one header cell when the grid's merge mode allows it.
        fgCF.Rows(1).AllowMerging = True
        fgCF.Rows(2).AllowMerging = True

        fgCF.Rows(0).TextAlign = TextAlignEnum.CenterCenter
        fgCF.Rows(1).TextAlign = TextAlignEnum.CenterCenter
        fgCF.Rows(2).TextAlign = TextAlignEnum.CenterCenter


        For i As Integer = 0 To fgCF.Cols.Count - 1
            fgCF.Cols(i).AllowMerging = True

        Next


        cfg_Set_Col_Merging(fgCF, "CF_ID,客户", True)
        cfg_Set_Width(fgCF, "客户", 40)
        cfg_AutoSize_Columns(fgCF, "PS_ID,版本", 0)

        ' Every column from 上月结余 to the last one gets a fixed width of 55, which replaces any
        ' earlier auto-sizing.
        Dim c1 As Integer = fgCF.Cols.Item("上月结余").Index
        For k As Integer = c1 To fgCF.Cols.Count - 1
            fgCF.Cols(k).Width = 55
        Next

        ' Sorting is turned off on every data column so that row order, and with it the grouped
        ' and merged layout, stays as loaded.
        For j As Integer = 1 To fgCF.Cols.Count - 1
            fgCF.Cols(j).AllowSorting = False
        Next

    End Sub

    ''' <summary>
    ''' Old merged ranges are cleared first, so calling this again after a reload does not keep
    ''' stale merges.
    ''' </summary>
    Public Sub Merge_Data(f As C1FlexGrid)
        f.MergedRanges.Clear()
        f.AllowMerging = AllowMergingEnum.Custom '合并
        'Customer_ID Or CF_ID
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
    ''' Works only on fgCF and merges a different set of money columns than Merge_Data, including
    ''' the 本月出库 and cumulative amounts.
    ''' </summary>
    Public Sub Merge_Data_Q()
        fgCF.MergedRanges.Clear()
        fgCF.AllowMerging = AllowMergingEnum.Custom '合并
        'Customer_ID Or CF_ID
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
    ''' fgInvTM gets its merges from 1 rather than the 3 used for the other grids.
    ''' </summary>
    Public Sub Merge_Data_InvTM()
        fgInvTM.MergedRanges.Clear()
        fgInvTM.AllowMerging = AllowMergingEnum.Custom '合并
        'Customer_ID Or CF_ID
        MergeCol(fgInvTM, 1, "CF_ID")
        MergeCol(fgInvTM, 1, "项目")
        MergeCol(fgInvTM, 1, "客户")


    End Sub


    '单元格内数字分位，不同类型格式化
    Public Sub Format_Data(f As C1FlexGrid)

        '调整列宽和数字格式化
        If f.Cols.Contains("客户图号") Then
            ' Frozen takes a column count, so the columns before 客户图号 stay fixed and 客户图号 itself
            ' scrolls.
            f.Cols.Frozen = f.Cols.Item("客户图号").Index
        End If
        cfg_Format_Columns(f, "累计入库,累计出库,累计结算数量", "###,###,###,###,###,##0.##")


        cfg_Set_Width(f, "No", 40)
        cfg_Set_Width(f, "Product_ID", 40)

        ' The third fixed row is taller because it holds the column captions.
        f.Rows(0).Height = 20
        f.Rows(1).Height = 20
        f.Rows(2).Height = 50

        cfg_Mark_Row_No(f)
        ' Only the row-0 cell at the first column of each group gets a style, so each group
        ' heading gets its own look.
        f.SetCellStyle(0, "上月结余", f.Styles("Row_InvLM"))
        f.SetCellStyle(0, "公司出库", f.Styles("Row_InvIn"))
        f.SetCellStyle(0, "配套出库", f.Styles("Row_InvOut"))
        f.SetCellStyle(0, "结余客户退件", f.Styles("Row_InvTM"))
        f.SetCellStyle(0, "结算上月结余", f.Styles("Row_Invoice"))
        f.SetCellStyle(0, "应收款上月结余", f.Styles("Row_Pay"))
        f.SetCellStyle(0, "累计入库", f.Styles("Row_Cum"))

        cfg_Hide_Columns(f, "配套入库", False)
        cfg_Hide_Columns(f, "Customer_ID", False)

    End Sub
    ''' <summary>
    ''' The money style and the subtotals come first, so the total rows already exist when the
    ''' columns are auto-sized.
    ''' </summary>
    Public Sub Format_Data_Main(ByVal f As C1FlexGrid)

        SetMoneyColStyle(f)
        MainSubTotal(f)

        cfg_Hide_Columns(f, "Customer_ID", False)

        cfg_AutoSize_Columns(f, "cf_ID", 0)
        cfg_Set_Width(f, "客户", 240)

        ' Auto-sizes from 上月结余 through 累计三包 over all data rows and skips hidden columns. Any error
        ' is swallowed so that formatting goes on.
        Try
            f.AutoSizeCols(f.Rows.Fixed,
                           f.Cols.Item("上月结余").Index,
                           f.Rows.Count - 1,
                           f.Cols.Item("累计三包").Index, 5, AutoSizeFlags.IgnoreHidden)
        Catch ex As Exception

        End Try


        Dim cnt1 As Integer = f.Cols.Item("上月结余").Index
        For k As Integer = cnt1 To f.Cols.Item("累计三包").Index
            ' Sets a minimum width of 44 and never shrinks wider columns.
            If f.Cols(k).Width < 44 Then f.Cols(k).Width = 44
        Next

        f.Cols.Frozen = 4

    End Sub
    ''' <summary>
    ''' Same sizing as Format_Data_Main, but it runs to the last column instead of stopping at 累计三包.
    ''' </summary>
    Public Sub Format_Data_CF(f As C1FlexGrid)
        Dim c1 As Integer
        f.AutoSizeRow(0)
        f.AutoSizeRow(1)
        Try
            With f
                .AutoSizeCols(.Rows.Fixed, .Cols.Item("上月结余").Index, .Rows.Count - 1, .Cols.Count - 1, 5, AutoSizeFlags.IgnoreHidden)
            End With
        Catch ex As Exception

        End Try

        c1 = f.Cols.Item("上月结余").Index
        For k As Integer = c1 To f.Cols.Count - 1
            If f.Cols(k).Width < 44 Then f.Cols(k).Width = 44
        Next

        cfg_Hide_Columns(f, "Customer_ID,客户集团", False)

    End Sub
    Public Sub SetMoneyColStyle(ByVal f As C1FlexGrid)
        cfg_Set_Cols_Style(f, SaleReport2018_AW.MoneyCols, "MoneyCol")
    End Sub
    Public Sub MainSubTotal(ByVal f As C1FlexGrid)
        ' Old subtotals are cleared first so repeated calls do not stack extra total rows. With
        ' BelowData, the grand total is the last row, which GetTotalDataRow and the conversion row
        ' rely on.
        ' The RMB row is a plain row below the grand total, so it is removed here as well.
        Dim iLast As Integer = f.Rows.Count - 1
        ' The 人民币 row is a plain row, not a subtotal node, so Subtotal(Clear) would leave it in
        ' place. It is removed only when it is last and the row above it is a node.
        If iLast > f.Rows.Fixed AndAlso f.Rows(iLast - 1).IsNode AndAlso "人民币".Equals(f.Rows(iLast)("客户")) Then
            f.Rows.Remove(iLast)
        End If
        f.Subtotal(AggregateEnum.Clear)
        f.SubtotalPosition = SubtotalPositionEnum.BelowData
        '合计 
        f.Subtotal(AggregateEnum.None, -1, -1, 2, "合计")
        For j As Integer = 5 To f.Cols.Count - 1
            f.Subtotal(AggregateEnum.[Sum], -1, -1, j)

        Next
        ' The 客户 cell is set to 合计 so that Add_Or_Update_MoneyExchange_Row can recognise the total
        ' row by its text.
        f.Rows(f.Rows.Count - 1).Item("客户") = "合计"

        GetTotalDataRow(f)
        '转换人民币
        Add_Or_Update_MoneyExchange_Row(f)
    End Sub
    ''' <summary>
    ''' Needs f.DataSource to be a DataTable. It copies the numeric cells of the last row into a new
    ''' DataRow that is never added to the table.
    ''' </summary>
    Private Sub GetTotalDataRow(f As C1FlexGrid)
        Dim cr1 As C1.Win.C1FlexGrid.Row = f.Rows(f.Rows.Count - 1)
        Dim dt1 As DataTable = f.DataSource
        _drCF_Total = dt1.NewRow
        For j As Integer = 5 To f.Cols.Count - 1
            If IsNumeric(cr1(j)) Then
                ' Moves one column left because grid column 0 is the row header. For example, grid
                ' column 5 fills field 4.
                _drCF_Total(j - 1) = cr1(j)
            End If
        Next

    End Sub


    Public Sub Add_Or_Update_MoneyExchange_Row(f As C1FlexGrid)
        ' When the shown currency's f_CID is 1, no conversion row is added.
        If Me.ShowCurrency.f_CID = 1 Then Exit Sub
        Dim cr As C1.Win.C1FlexGrid.Row = f.Rows(f.Rows.Count - 1)
        Dim cr_Rmb As C1.Win.C1FlexGrid.Row = Nothing
        '如果当前是合计
        If cr("客户") = "合计" Then '得到total行
            Dim cr_another As C1.Win.C1FlexGrid.Row = f.Rows.Add
            cr_another("客户") = "人民币"
            cr_Rmb = cr
            cr = cr_another
        ElseIf cr("客户") = "人民币" Then
            cr_Rmb = f.Rows(f.Rows.Count - 2)

        End If

        ' If the last row is neither label, cr_Rmb stays Nothing and nothing is converted.
        If cr_Rmb Is Nothing Or cr Is Nothing Then Exit Sub
        For j As Integer = 5 To f.Cols.Count - 1
            '加入两行.当币种变化时,修改汇率
            Dim CN As String = f(2, j)
            If CN.Contains("金额") Or CN.Contains("款") Or CN.Contains("票") Then
                If IsNumeric(cr_Rmb(j)) Then
                    cr(j) = cr_Rmb(j) * Me.ShowCurrency.f_RMB_Rate
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Any earlier subtotals are cleared first. The tree and the 合计 label sit in the 客户图号 column
    ''' when it exists.
    ''' </summary>
    Public Sub CFSubTotal(ByVal f As C1FlexGrid)
        f.Subtotal(AggregateEnum.Clear)

        If f.Cols.Contains("客户图号") Then
            Dim c As Integer = f.Cols.Item("客户图号").Index
            f.Tree.Column = c

            With f
                .SubtotalPosition = SubtotalPositionEnum.BelowData '合计位置在下方

                .Subtotal(AggregateEnum.None, -1, -1, c, "合计")
            End With
        End If

        If f.Cols.Contains("上月结余") Then
            Dim ci As Integer = f.Cols.Item("上月结余").Index
            For i As Integer = ci To f.Cols.Count - 1
                ' Every column from 上月结余 onward is summed except the two unit-price columns,
                ' because adding prices gives no meaningful total.
                If f.Cols(i).Name <> "不含税单价" And f.Cols(i).Name <> "含税单价" Then f.Subtotal(AggregateEnum.Sum, -1, -1, i)
            Next
        End If

    End Sub


    ''' <summary>
    ''' A new delegate for the same method on the same instance counts as equal, so these remove
    ''' what Set_Fg_Handle added. Calling Set_Fg_Handle twice attaches each handler twice.
    ''' </summary>
    Public Sub Remove_Fg_Handle()
        RemoveHandler fgCF.EnterCell, New EventHandler(AddressOf fgMR_EnterCell)
        RemoveHandler fgPro.EnterCell, New EventHandler(AddressOf fgMR_EnterCell_ByCF)
    End Sub
    Public Sub Set_Fg_Handle()
        AddHandler fgCF.EnterCell, New EventHandler(AddressOf fgMR_EnterCell)
        AddHandler fgPro.EnterCell, New EventHandler(AddressOf fgMR_EnterCell_ByCF)
    End Sub

    Private Sub fgMR_EnterCell(sender As Object, e As EventArgs)
        If TypeOf sender Is C1FlexGrid Then
            ' A CF_ID that is not positive, such as on a header or total row, skips all syncing.
            Dim rowCF_ID As Long = Get_Current_Row_ID(fgCF, "CF_ID")
            If rowCF_ID > 0 Then
                ' _CF_ID caches the project last shown, so moving between rows of the same project
                ' does not call ShowPart_fgCF again.
                If _CF_ID <> rowCF_ID Then
                    ShowPart_fgCF(rowCF_ID)
                    _CF_ID = rowCF_ID
                End If
                Try
                    ' fgPro moves to the column with the same name as fgCF's current column. Any
                    ' lookup error is swallowed.
                    If fgCF.Col > 0 Then
                        Dim colName As String = fgCF.Cols(fgCF.Col).Name
                        If fgPro.Cols.Contains(colName) Then
                            fgPro.Col = fgPro.Cols(colName).Index
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub


End Class
