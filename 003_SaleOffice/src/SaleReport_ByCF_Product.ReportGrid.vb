' Sets up the three-row header and cell merging of the report grid fgMR (plus merging for
' fgInvTM), and checks report cells against the sum of their detail records. SetupColumnHeader_Q
' turns the single caption row into three header rows. The Merge_Data variants then rebuild custom
' merges on the data rows through CCommon.MergeCol. CheckReportWithDetailSum walks the selected
' rows, or all data rows. For each checked column it fetches detail rows by CF_ID, adding
' Product_ID where the value is per product, sums one field and gives a mismatching cell the
' DetailNotMatch style. That loop shares the CheckDetailStop flag with
' CheckReportWithDetailSum_Stop, which ends it between rows.
Imports System.Data
Imports DataControl.DC
Imports System.Math
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports C1_Common


Partial Public Class SaleReport_ByCF_Product

    ''' <summary>
    ''' Expects the grid to have at least three rows used as headers and at most 42 columns. The
    ''' header lists below hold 41 entries read for columns 1 onward, so a wider grid makes MR1.Item
    ''' throw.
    ''' </summary>
    Public Sub SetupColumnHeader_Q()


        ' 多维标题

        fgMR.Cols("配套出库").Caption = "配套"
        ' Captions change only the displayed text; later lookups such as fgMR.Cols("本月结余") still
        ' find columns by name. Where a short caption equals the row-1 label set below in the same
        ' column (配套 under 配套, 结余 under 结余), those cells can merge vertically.
        fgMR.Cols("备品出库").Caption = "备品"
        fgMR.Cols("零售出库").Caption = "零售"
        fgMR.Cols("本月结余").Caption = "结余"
        fgMR.Cols("合格结余").Caption = "合格"
        fgMR.Cols("不合格结余").Caption = "不合格"
        fgMR.Cols("结算上月结余").Caption = "上月结余"
        fgMR.Cols("结算本月入库").Caption = "本月入库"
        fgMR.Cols("结算数量").Caption = "数量"
        fgMR.Cols("结算本月结余").Caption = "本月结余"
        fgMR.Cols("应收款上月结余").Caption = "上月结余"
        fgMR.Cols("三包罚款").Caption = "三包"
        fgMR.Cols("应收款本月结余").Caption = "本月结余"
        fgMR.Cols("累计入库").Caption = "入库"
        fgMR.Cols("累计出库").Caption = "出库"
        fgMR.Cols("累计结算数量").Caption = "数量"
        fgMR.Cols("累计结算金额汇总").Caption = "金额"
        fgMR.Cols("累计回款").Caption = "回款"
        fgMR.Cols("累计三包").Caption = "三包"

        ' Moves the caption row from position 0 to position 2, so it becomes the lowest header row
        ' and rows 0 and 1 are free for the group titles written next.
        fgMR.Rows(0).Move(2)

        Dim MR1 As New List(Of String)
        ' Row 0 group titles, one per column from column 1. Repeated neighbouring titles, such as
        ' the six 本月出库 entries, merge into one spanning header. Key columns repeat their own name
        ' in both lists so they merge down through the header rows.
        MR1.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", "上月结余", "入库", "入库", "入库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月结余", "本月结余", "本月结余", "本月结余", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", "累计", "累计", "累计", "累计", "累计", "累计"})
        Dim MR2 As New List(Of String)
        MR2.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", "上月结余", "公司出库", "配套入库", "不合格入库", "配套", "备品", "零售", "退货", "退货", "其它", "结余", "其中", "其中", "其中", "上月结余", "本月入库", "本月结算(开票)", "本月退件", "本月结余", "上月结余", "本月票额", "本月收回", "本月收回", "本月收回", "本月结余", "入库", "出库", "结算(开票)", "结算(开票)", "回款", "三包"})

        ' Column 0 is skipped, so list entry i-1 belongs to grid column i; e.g. column 11 gets
        ' 上月结余 in both rows 0 and 1.
        For i As Int32 = 1 To fgMR.Cols.Count - 1
            fgMR(0, i) = MR1.Item(i - 1)
            fgMR(1, i) = MR2.Item(i - 1)
        Next

        ' Merging has to be allowed on all three header rows and on every column for the repeated
        ' titles to join both across and down.
        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        fgMR.Rows(2).AllowMerging = True
        fgMR.Rows(0).TextAlign = TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = TextAlignEnum.CenterCenter
        fgMR.Rows(2).TextAlign = TextAlignEnum.CenterCenter

        For i As Int32 = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowMerging = True
        Next



        CCommon.cfg_Hide_Columns(fgMR, "CF_ID", False)
        CCommon.cfg_Set_Col_Merging(fgMR, "CF_ID,客户", True)
        CCommon.cfg_Set_Width(fgMR, "客户", 40)
        CCommon.cfg_AutoSize_Columns(fgMR, "PS_ID,版本", 0)

        ' Every column from 上月结余 rightwards, which are the figure columns of the header lists,
        ' gets the same width of 55.
        For i As Integer = fgMR.Cols("上月结余").Index To fgMR.Cols.Count - 1
            fgMR.Cols(i).Width = 55
        Next

        For i As Int32 = 1 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowSorting = False
        Next

    End Sub
    ''' <summary>
    ''' Rebuilds the custom merges on data rows for the full layout. Clearing MergedRanges first
    ''' keeps ranges from an earlier call from piling up. The columns passed with CF_ID as an extra
    ''' name are customer-level amount columns, several of which CheckReportWithDetailSum compares
    ''' against per-customer detail through CheckSum_CF.
    ''' </summary>
    Public Sub Merge_Data()
        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom

        CCommon.MergeCol(fgMR, 3, "CF_ID")
        CCommon.MergeCol(fgMR, 3, "项目")
        CCommon.MergeCol(fgMR, 3, "客户")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "库存金额汇总")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "结余金额汇总")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "应收款上月结余")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "本月票额")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "转账")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "承兑")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "三包罚款")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "应收款本月结余")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "期初未结算金额汇总")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "本月出库金额汇总")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计出库金额")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计结算金额汇总")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计回款")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计三包")

    End Sub

    ''' <summary>
    ''' Same as Merge_Data, but 库存金额汇总, 结余金额汇总 and 期初未结算金额汇总 are left unmerged.
    ''' </summary>
    Public Sub Merge_Data_Q()
        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        CCommon.MergeCol(fgMR, 3, "CF_ID")
        CCommon.MergeCol(fgMR, 3, "项目")
        CCommon.MergeCol(fgMR, 3, "客户")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "应收款上月结余")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "本月票额")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "转账")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "承兑")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "三包罚款")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "应收款本月结余")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "本月出库金额汇总")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计出库金额")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计结算金额汇总")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计回款")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计三包")
    End Sub

    ''' <summary>
    ''' Applies the same custom merging to the CF_ID, 项目 and 客户 columns of fgInvTM, passing 1
    ''' instead of 3 as the second argument.
    ''' </summary>
    Public Sub Merge_Data_InvTM()
        fgInvTM.MergedRanges.Clear()
        fgInvTM.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        CCommon.MergeCol(fgInvTM, 1, "CF_ID")
        CCommon.MergeCol(fgInvTM, 1, "项目")
        CCommon.MergeCol(fgInvTM, 1, "客户")
    End Sub

    ''' <summary>
    ''' A selection covering more than one cell limits the check to its rows, whichever way it was
    ''' dragged. A single-cell selection leaves both bounds at 0, and the whole data area is
    ''' checked. E.g. with 3 fixed rows and a selection from row 9 up to row 5, rows 5 to 9 are
    ''' checked; a multi-cell selection lying only in row 0 also falls back to all rows.
    ''' </summary>
    Public Sub CheckReportWithDetailSum()
        ' The shared stop flag is reset here so that a stop from an earlier run does not end this
        ' one at once.
        CheckDetailStop = False
        Dim intR1 As Integer
        Dim intR2 As Integer
        If fgMR.Selection.r1 <> fgMR.Selection.r2 Or fgMR.Selection.c1 <> fgMR.Selection.c2 Then
            intR1 = Math.Min(fgMR.Selection.r1, fgMR.Selection.r2)
            intR2 = Math.Max(fgMR.Selection.r1, fgMR.Selection.r2)
        End If
        If intR1 = 0 And intR2 = 0 Then
            intR1 = fgMR.Rows.Fixed
            intR2 = fgMR.Rows.Count - 1
        End If
        ' The bounds are clamped so header rows are never checked and the loop never runs past the
        ' last row.
        For Ri As Integer = Math.Max(intR1, fgMR.Rows.Fixed) To Math.Min(intR2, fgMR.Rows.Count - 1)
            If CheckDetailStop = True Then
                Exit For
            End If
            ' Shows a 1-based data row number; with 3 fixed rows, Ri = 3 shows 第1行.
            lbl.Text = "第" & CStr(Ri - fgMR.Rows.Fixed + 1) & "行"
            ' DoEvents lets the label repaint and lets a stop request reach
            ' CheckReportWithDetailSum_Stop. The flag is read only at the start of each row, so
            ' the current row always finishes first.
            Application.DoEvents()

            ' Per-product columns: each compares the grid value with the sum of one field of the
            ' detail rows for this CF_ID and Product_ID. 上月结余 and the three 结余 columns sum 剩余数量,
            ' 在途 sums 在途数量, and the rest sum 数量.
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

            ' The settlement, receivable and cumulative columns are checked only when the grid has
            ' the 库存金额(75%) column; without it only the quantities above are compared.
            If fgMR.Cols.Contains("库存金额(75%)") = True Then
                CheckSum_ByMySelf(Ri, "库存金额汇总", "库存金额(75%)")
                CheckSum(Ri, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
                CheckSum(Ri, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")
                CheckSum(Ri, "结算数量", "GetDetail_InvoicedQty", "开票数量")
                ' 金额 reuses the GetDetail_InvoicedQty query but sums 含税金额 instead of 开票数量.
                CheckSum(Ri, "金额", "GetDetail_InvoicedQty", "含税金额")
                CheckSum(Ri, "本月退件", "GetDetail_NotGoodIn", "数量")
                CheckSum(Ri, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")


                CheckSum_ByMySelf(Ri, "结余金额汇总", "结余金额")
                ' CheckSum_CF columns hold customer-level amounts. Their detail query takes only
                ' CF_ID and is run again for every product row of the same customer.
                CheckSum_CF(Ri, "应收款上月结余", "GetDetail_NotPayLM", "未支付金额")
                CheckSum_CF(Ri, "本月票额", "GetDetail_Invoiced", "金额")
                CheckSum_CF(Ri, "转账", "GetDetail_Cash", "金额")
                CheckSum_CF(Ri, "承兑", "GetDetail_Acceptance", "金额")
                CheckSum_CF(Ri, "三包罚款", "GetDetail_Warrant_Money", "金额")
                CheckSum_CF(Ri, "应收款本月结余", "GetDetail_NotPay", "未支付金额")
                CheckSum(Ri, "累计入库", "GetDetail_SetIn_Accu", "数量")
                CheckSum(Ri, "累计出库", "GetDetail_SetOut_Accu", "数量")
                CheckSum_ByMySelf(Ri, "本月出库金额汇总", "本月出库金额")
                CheckSum_CF(Ri, "累计出库金额", "GetDetail_SetOut_Value_Accu", "金额")
                CheckSum(Ri, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
                CheckSum_CF(Ri, "累计结算金额汇总", "GetDetail_Invoiced_Value_Accu", "含税金额")
                CheckSum_CF(Ri, "累计回款", "GetDetail_Pay_Accu", "金额")
                CheckSum_CF(Ri, "累计三包", "GetDetail_Punish_Accu", "金额")

            End If
            Application.DoEvents()
        Next
        ' Clearing the label marks the end of the run, whether the loop finished or was stopped.
        lbl.Text = ""
    End Sub
    ''' <summary>
    ''' Takes effect while the check loop is yielding in DoEvents; setting the flag ends the loop
    ''' before its next row.
    ''' </summary>
    Public Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
    End Sub

    ''' <summary>
    ''' Relies on a style named DetailNotMatch being present in fgMR.Styles.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer) 'Ri:物理行号，Ci：物理列号

        fgMR.SetCellStyle(Ri, Ci, fgMR.Styles("DetailNotMatch"))
    End Sub

#Region "检查明细汇总值--单元格要针对C1.Win.C1FlexGrid 3.1版，3.2版 合并行会遮住第一列"
    ''' <summary>
    ''' Compares one per-product cell with its detail sum. The CF_ID and Product_ID cells are
    ''' converted to Integer, so each checked row must hold numbers there.
    ''' </summary>
    Private Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String) '传入Grid单元格的行号

        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)
        Dim Product_ID As Integer = CType(fgMR(Ri, "Product_ID"), Integer)

        Dim Ci As Integer
        Dim Dt As DataTable
        Dim DataInitialError As Boolean = False

        Ci = fgMR.Cols(ColName).Index
        ' The detail rows come from Exe_Query_By_Func_Name, given the query name passed in and
        ' this row's keys.
        Dt = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, Product_ID)

        ' A cell that is empty or zero with no detail rows is left alone. A zero cell that does
        ' have detail rows still goes on to the comparison.
        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (Dt Is Nothing OrElse Dt.Rows.Count = 0) Then 'Grid中无数据，且明细页也无数据，则属于初始状态
            DataInitialError = True
        Else
            'Grid中有数据

            Dim GridValue As Decimal = CType(Isnull(fgMR(Ri, Ci), 0), Decimal) 'Grid汇总值
            ' Compute returns DBNull when there is nothing to sum, which Isnull maps to 0.
            Dim DetailValue As Decimal = CType(Isnull(Dt.Compute("Sum(" + DetailCol + ")", ""), 0), Decimal) '明细汇总值

            ' Differences under 1 count as a match: grid 100.4 against detail 100 passes, while
            ' grid 102 against detail 100 is marked.
            If Abs(GridValue - DetailValue) >= 1 Then
                DataInitialError = False  '数据有错误,不是初始状态,要进行标红处理
            Else
                DataInitialError = True
                ' A match returns without touching the cell, so any style the cell already has
                ' stays as it is.
                Exit Sub
            End If
        End If

        If DataInitialError = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
    ''' <summary>
    ''' Same check as CheckSum, but keyed only by CF_ID, for amounts recorded per customer rather
    ''' than per product.
    ''' </summary>
    Private Sub CheckSum_CF(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String) '传入Grid单元格的行号

        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)

        Dim Ci As Integer
        Dim Dt As DataTable
        Dim DataInitialError As Boolean = False

        Ci = fgMR.Cols(ColName).Index
        Dt = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (Dt Is Nothing OrElse Dt.Rows.Count = 0) Then 'Grid中无数据，且明细页也无数据，则属于初始状态
            DataInitialError = True
        Else
            'Grid中有数据

            Dim GridValue As Decimal = CType(Isnull(fgMR(Ri, Ci), 0), Decimal) 'Grid汇总值
            Dim DetailValue As Decimal = CType(Isnull(Dt.Compute("Sum(" + DetailCol + ")", ""), 0), Decimal) '明细汇总值

            If Abs(GridValue - DetailValue) >= 1 Then
                DataInitialError = False  '数据有错误,不是初始状态,要进行标红处理
            Else
                DataInitialError = True
                Exit Sub
            End If
        End If

        If DataInitialError = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
    ''' <summary>
    ''' Same comparison as CheckSum, with the column, query and summed field fixed: 上月结余 against
    ''' 剩余数量, with GetDetail_InvLm called directly instead of by name.
    ''' </summary>
    Private Sub CheckSum_InvLm(ByVal Ri As Integer) '传入Grid单元格的行号

        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)
        Dim Product_ID As Integer = CType(fgMR(Ri, "Product_ID"), Integer)

        Dim Ci As Integer
        Dim Dt As DataTable
        Dim DataInitialError As Boolean = False

        Ci = fgMR.Cols("上月结余").Index
        Dt = GetDetail_InvLm(CF_ID, Product_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (Dt Is Nothing OrElse Dt.Rows.Count = 0) Then 'Grid中无数据，且明细页也无数据，则属于初始状态
            DataInitialError = True
        Else
            'Grid中有数据

            Dim GridValue As Decimal = CType(Isnull(fgMR(Ri, Ci), 0), Decimal) 'Grid汇总值
            Dim DetailValue As Decimal = CType(Isnull(Dt.Compute("Sum(剩余数量)", ""), 0), Decimal) '明细汇总值

            If Abs(GridValue - DetailValue) >= 1 Then
                DataInitialError = False  '数据有错误,不是初始状态,要进行标红处理
            Else
                DataInitialError = True
                Exit Sub
            End If
        End If

        If DataInitialError = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

    ''' <summary>
    ''' Fixed-column form for 配套入库, summing 数量 from GetDetail_GoodIn.
    ''' </summary>
    Private Sub CheckSum_SetIn(ByVal Ri As Integer) '传入Grid单元格的行号

        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)
        Dim Product_ID As Integer = CType(fgMR(Ri, "Product_ID"), Integer)

        Dim Ci As Integer
        Dim Dt As DataTable
        Dim DataInitialError As Boolean = False

        Ci = fgMR.Cols("配套入库").Index
        Dt = GetDetail_GoodIn(CF_ID, Product_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (Dt Is Nothing OrElse Dt.Rows.Count = 0) Then 'Grid中无数据，且明细页也无数据，则属于初始状态
            DataInitialError = True
        Else
            'Grid中有数据

            Dim GridValue As Decimal = CType(Isnull(fgMR(Ri, Ci), 0), Decimal) 'Grid汇总值
            Dim DetailValue As Decimal = CType(Isnull(Dt.Compute("Sum(数量)", ""), 0), Decimal) '明细汇总值

            If Abs(GridValue - DetailValue) >= 1 Then
                DataInitialError = False  '数据有错误,不是初始状态,要进行标红处理
            Else
                DataInitialError = True
                Exit Sub
            End If
        End If

        If DataInitialError = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

    ''' <summary>
    ''' Fixed-column form for 不合格入库, summing 数量 from GetDetail_NotGoodIn.
    ''' </summary>
    Private Sub CheckSum_NGIn(ByVal Ri As Integer) '传入Grid单元格的行号

        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)
        Dim Product_ID As Integer = CType(fgMR(Ri, "Product_ID"), Integer)

        Dim Ci As Integer
        Dim Dt As DataTable
        Dim DataInitialError As Boolean = False

        Ci = fgMR.Cols("不合格入库").Index
        Dt = GetDetail_NotGoodIn(CF_ID, Product_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (Dt Is Nothing OrElse Dt.Rows.Count = 0) Then 'Grid中无数据，且明细页也无数据，则属于初始状态
            DataInitialError = True
        Else
            'Grid中有数据

            Dim GridValue As Decimal = CType(Isnull(fgMR(Ri, Ci), 0), Decimal) 'Grid汇总值
            Dim DetailValue As Decimal = CType(Isnull(Dt.Compute("Sum(数量)", ""), 0), Decimal) '明细汇总值

            If Abs(GridValue - DetailValue) >= 1 Then
                DataInitialError = False  '数据有错误,不是初始状态,要进行标红处理
            Else
                DataInitialError = True
                Exit Sub
            End If
        End If

        If DataInitialError = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

    ''' <summary>
    ''' Fixed-column form for 配套出库, summing 数量 from GetDetail_GoodOut.
    ''' </summary>
    Private Sub CheckSum_SetOut(ByVal Ri As Integer) '传入Grid单元格的行号

        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)
        Dim Product_ID As Integer = CType(fgMR(Ri, "Product_ID"), Integer)

        Dim Ci As Integer
        Dim Dt As DataTable
        Dim DataInitialError As Boolean = False

        Ci = fgMR.Cols("配套出库").Index
        Dt = GetDetail_GoodOut(CF_ID, Product_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (Dt Is Nothing OrElse Dt.Rows.Count = 0) Then 'Grid中无数据，且明细页也无数据，则属于初始状态
            DataInitialError = True
        Else
            'Grid中有数据

            Dim GridValue As Decimal = CType(Isnull(fgMR(Ri, Ci), 0), Decimal) 'Grid汇总值
            Dim DetailValue As Decimal = CType(Isnull(Dt.Compute("Sum(数量)", ""), 0), Decimal) '明细汇总值

            If Abs(GridValue - DetailValue) >= 1 Then
                DataInitialError = False  '数据有错误,不是初始状态,要进行标红处理
            Else
                DataInitialError = True
                Exit Sub
            End If
        End If

        If DataInitialError = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

#End Region

End Class
