' Builds the two-level column headings and cell merging for the report grid fgMR, sets merging on
' fgInvTM, and checks report cells against sums of their detail records. SetupColumnHeader or
' SetupColumnHeader_Q lays out three header rows for the full or reduced layout, and Merge_Data or
' Merge_Data_Q merges the data rows below them to match. CheckReportWithDetailSum walks the report
' rows and re-queries each checked cell's detail rows by query name. It paints any cell whose
' value differs from that detail sum by 1 or more. CheckReportWithDetailSum_Stop sets the shared
' CheckDetailStop flag, which the walk polls once per row.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports C1.Win.C1FlexGrid
Imports C1_Common.CCommon
Imports DataControl
Imports CellNotesVB.cls_CellNotes

Partial Public Class SaleReport_ByCF

    ''' <summary>
    ''' Captions are set while the caption row is still row 0, then Move(2) pushes that row down to
    ''' row 2. Those short labels become the bottom heading line, and rows 0 and 1 are refilled with
    ''' group headings. Needs at least three rows in the grid.
    ''' </summary>
    Sub SetupColumnHeader()
        fgMR.Cols("配套出库").Caption = "配套"
        fgMR.Cols("备品出库").Caption = "备品"
        fgMR.Cols("零售出库").Caption = "零售"
        fgMR.Cols("本月结余").Caption = "结余"
        fgMR.Cols("合格结余").Caption = "合格"
        fgMR.Cols("不合格结余").Caption = "不合格"
        fgMR.Cols("结算上月结余").Caption = "上月结余"
        fgMR.Cols("结算本月入库").Caption = "本月入库"
        fgMR.Cols("结算数量").Caption = "数量"
        fgMR.Cols("结算本月结余").Caption = "本月结余"
        fgMR.Cols("结余金额").Caption = "客户处结余金额"
        fgMR.Cols("结余金额汇总").Caption = "客户处结余金额汇总"
        fgMR.Cols("应收款上月结余").Caption = "上月结余"
        fgMR.Cols("三包罚款").Caption = "三包"
        fgMR.Cols("应收款本月结余").Caption = "本月结余"
        fgMR.Cols("期初未结算数量").Caption = "数量"
        fgMR.Cols("期初未结算金额").Caption = "金额"
        fgMR.Cols("期初未结算金额汇总").Caption = "金额汇总"
        fgMR.Cols("累计入库").Caption = "入库"
        fgMR.Cols("累计出库").Caption = "数量"
        fgMR.Cols("本月出库金额").Caption = "本月销售金额"
        fgMR.Cols("本月出库金额汇总").Caption = "本月金额汇总"
        fgMR.Cols("累计出库金额").Caption = "累计金额"
        fgMR.Cols("累计结算数量").Caption = "数量"
        fgMR.Cols("累计结算金额汇总").Caption = "金额"
        fgMR.Cols("累计回款").Caption = "回款"
        fgMR.Cols("累计三包").Caption = "三包"

        ' After the move, the old rows 1 and 2 sit at 0 and 1 and are overwritten by the loop
        ' below, so any text they held is lost.
        fgMR.Rows(0).Move(2)
        Dim str0 As New List(Of String)
        ' Entry k belongs to grid column k+1, because column 0 is skipped. Each list holds 53
        ' entries, so the grid must have at least 54 columns or str0(i - 1) throws. Repeated texts
        ' such as the six 本月出库 entries merge into one spanning cell.
        str0.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本",
                                    "上月结余", "入库", "入库", "入库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月销售金额", "本月结余", "本月结余", "本月结余", "本月结余", "库存金额(75%)", "库存金额汇总", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户处结余金额", "客户处结余金额汇总", "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计"})
        Dim str1 As New List(Of String)
        ' Second heading line. Where an entry equals the row 0 text, for example 上月结余, the cell
        ' merges vertically with row 0 instead of showing a subgroup.
        str1.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本",
                                    "上月结余", "公司出库", "配套入库", "不合格入库", "配套", "备品", "零售", "退货", "退货", "其它", "本月销售金额", "结余", "其中", "其中", "其中", "库存金额(75%)", "库存金额汇总", "上月结余", "本月入库", "本月结算(开票)", "本月结算(开票)", "本月结算(开票)", "本月退件", "本月结余", "客户处结余金额", "客户处结余金额汇总", "上月结余", "本月票额", "本月收回", "本月收回", "本月收回", "本月结余", "期初未结算", "期初未结算", "期初未结算", "入库", "出库", "出库", "出库", "结算(开票)", "结算(开票)", "回款", "三包"})
        For i As Integer = 1 To fgMR.Cols.Count - 1
            fgMR(0, i) = str0(i - 1)
            fgMR(1, i) = str1(i - 1)
        Next
        ' Merging must be allowed on both the rows and the columns, so equal neighbouring header
        ' texts join horizontally (group spans) and vertically (single-level headings).
        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        fgMR.Rows(2).AllowMerging = True

        fgMR.Rows(0).TextAlign = TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = TextAlignEnum.CenterCenter
        fgMR.Rows(2).TextAlign = TextAlignEnum.CenterCenter

        For i As Integer = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowMerging = True
        Next
        ' CF_ID is the key column that MergeCol and the CheckSum methods read per row.
        cfg_Hide_Columns(fgMR, "CF_ID", False)
        cfg_Set_Col_Merging(fgMR, "CF_ID,客户", True)
        cfg_Set_Width(fgMR, "客户", 40)
        cfg_AutoSize_Columns(fgMR, "PS_ID,版本", 0)

        ' Every column from 上月结余 to the last is set to 55 wide. This relies on the identifier
        ' columns coming before 上月结余.
        For i As Integer = fgMR.Cols("上月结余").Index To fgMR.Cols.Count - 1
            fgMR.Cols(i).Width = 55
        Next
        For i As Integer = 1 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowSorting = False
        Next

    End Sub
    ''' <summary>
    ''' Reduced layout of SetupColumnHeader. It has no amount columns such as 库存金额(75%), 客户处结余金额 or
    ''' 期初未结算, and 累计出库 is captioned 出库 instead of 数量.
    ''' </summary>
    Sub SetupColumnHeader_Q()
        fgMR.Cols("配套出库").Caption = "配套"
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


        fgMR.Rows(0).Move(2)
        Dim str0 As New List(Of String)
        ' Each list here holds 41 entries, so the grid needs at least 42 columns.
        str0.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本",
                                    "上月结余", "入库", "入库", "入库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月结余", "本月结余", "本月结余", "本月结余", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", "累计", "累计", "累计", "累计", "累计", "累计"})
        Dim str1 As New List(Of String)
        str1.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本",
                                    "上月结余", "公司出库", "配套入库", "不合格入库", "配套", "备品", "零售", "退货", "退货", "其它", "结余", "其中", "其中", "其中", "上月结余", "本月入库", "本月结算(开票)", "本月退件", "本月结余", "上月结余", "本月票额", "本月收回", "本月收回", "本月收回", "本月结余", "入库", "出库", "结算(开票)", "结算(开票)", "回款", "三包"})
        For i As Integer = 1 To fgMR.Cols.Count - 1
            fgMR(0, i) = str0(i - 1)
            fgMR(1, i) = str1(i - 1)
        Next
        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        fgMR.Rows(2).AllowMerging = True

        fgMR.Rows(0).TextAlign = TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = TextAlignEnum.CenterCenter
        fgMR.Rows(2).TextAlign = TextAlignEnum.CenterCenter

        For i As Integer = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowMerging = True
        Next
        cfg_Hide_Columns(fgMR, "CF_ID", False)
        cfg_Set_Col_Merging(fgMR, "CF_ID,客户", True)
        cfg_Set_Width(fgMR, "客户", 40)
        cfg_AutoSize_Columns(fgMR, "PS_ID,版本", 0)

        For i As Integer = fgMR.Cols("上月结余").Index To fgMR.Cols.Count - 1
            fgMR.Cols(i).Width = 55
        Next
        For i As Integer = 1 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowSorting = False
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the custom merges for the full layout. Clearing MergedRanges first stops ranges
    ''' from an earlier load from stacking with the new ones.
    ''' </summary>
    Sub Merge_Data()

        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = AllowMergingEnum.Custom

        ' The row argument 3 is the first row after the three header rows built by
        ' SetupColumnHeader.
        MergeCol(fgMR, 3, "CF_ID")
        MergeCol(fgMR, 3, "项目")
        MergeCol(fgMR, 3, "客户")
        ' Customer-level amount columns are passed with CF_ID. The receivable and cumulative ones
        ' are exactly the columns CheckSum_CF checks per customer rather than per product.
        MergeCol(fgMR, 3, "CF_ID", "库存金额汇总")
        MergeCol(fgMR, 3, "CF_ID", "结余金额汇总")
        MergeCol(fgMR, 3, "CF_ID", "应收款上月结余")
        MergeCol(fgMR, 3, "CF_ID", "本月票额")
        MergeCol(fgMR, 3, "CF_ID", "转账")
        MergeCol(fgMR, 3, "CF_ID", "承兑")
        MergeCol(fgMR, 3, "CF_ID", "三包罚款")
        MergeCol(fgMR, 3, "CF_ID", "应收款本月结余")
        MergeCol(fgMR, 3, "CF_ID", "期初未结算金额汇总")
        MergeCol(fgMR, 3, "CF_ID", "本月出库金额汇总")
        MergeCol(fgMR, 3, "CF_ID", "累计出库金额")
        MergeCol(fgMR, 3, "CF_ID", "累计结算金额汇总")
        MergeCol(fgMR, 3, "CF_ID", "累计回款")
        MergeCol(fgMR, 3, "CF_ID", "累计三包")

    End Sub
    ''' <summary>
    ''' Same as Merge_Data, minus 库存金额汇总, 结余金额汇总 and 期初未结算金额汇总, which have no heading in the
    ''' SetupColumnHeader_Q layout.
    ''' </summary>
    Sub Merge_Data_Q()

        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = AllowMergingEnum.Custom

        MergeCol(fgMR, 3, "CF_ID")
        MergeCol(fgMR, 3, "项目")
        MergeCol(fgMR, 3, "客户")
        MergeCol(fgMR, 3, "CF_ID", "应收款上月结余")
        MergeCol(fgMR, 3, "CF_ID", "本月票额")
        MergeCol(fgMR, 3, "CF_ID", "转账")
        MergeCol(fgMR, 3, "CF_ID", "承兑")
        MergeCol(fgMR, 3, "CF_ID", "三包罚款")
        MergeCol(fgMR, 3, "CF_ID", "应收款本月结余")
        MergeCol(fgMR, 3, "CF_ID", "本月出库金额汇总")
        MergeCol(fgMR, 3, "CF_ID", "累计出库金额")
        MergeCol(fgMR, 3, "CF_ID", "累计结算金额汇总")
        MergeCol(fgMR, 3, "CF_ID", "累计回款")
        MergeCol(fgMR, 3, "CF_ID", "累计三包")

    End Sub

    ''' <summary>
    ''' fgInvTM gets merging from row 1, which matches a single header row on that grid.
    ''' </summary>
    Sub Merge_Data_InvTM()

        fgInvTM.MergedRanges.Clear()
        fgInvTM.AllowMerging = AllowMergingEnum.Custom
        MergeCol(fgInvTM, 1, "CF_ID")
        MergeCol(fgInvTM, 1, "项目")
        MergeCol(fgInvTM, 1, "客户")


    End Sub

    ''' <summary>
    ''' The stop flag is cleared first, so a stop request from an earlier run does not end this one
    ''' at once.
    ''' </summary>
    Sub CheckReportWithDetailSum()
        CheckDetailStop = False
        Dim RowStart As Integer = 0, RowEnd As Integer = 0
        ' A range is taken only when the selection covers more than one cell. Rows are ordered
        ' with Min/Max because the selection can be dragged upward.
        If fgMR.Selection.r1 <> fgMR.Selection.r2 Or fgMR.Selection.c1 <> fgMR.Selection.c2 Then
            RowStart = Min(fgMR.Selection.r1, fgMR.Selection.r2)
            RowEnd = Max(fgMR.Selection.r1, fgMR.Selection.r2)
        End If
        ' A single-cell selection leaves both values at 0, so the whole data area is checked.
        If RowStart = 0 And RowEnd = 0 Then
            RowStart = fgMR.Rows.Fixed
            RowEnd = fgMR.Rows.Count - 1
        End If
        ' The range is clamped to the data rows, so a selection reaching into the header rows
        ' still starts at Rows.Fixed.
        For i As Integer = Max(RowStart, fgMR.Rows.Fixed) To Min(RowEnd, fgMR.Rows.Count - 1)
            If CheckDetailStop Then Exit For
            ' Shows a 1-based data row number. For example, with three fixed rows, grid row 3
            ' displays 第1行.
            lbl.Text = "第" & i - fgMR.Rows.Fixed + 1 & "行"
            ' DoEvents lets the label repaint and lets a stop request run
            ' CheckReportWithDetailSum_Stop, which sets CheckDetailStop before the next row.
            Application.DoEvents()
            '上月结余
            CheckSum(i, "上月结余", "GetDetail_InvLm", "剩余数量")
            '入库
            CheckSum(i, "配套入库", "GetDetail_GoodIn", "数量")
            CheckSum(i, "不合格入库", "GetDetail_NotGoodIn", "数量")
            '出库
            CheckSum(i, "配套出库", "GetDetail_GoodOut", "数量")
            CheckSum(i, "备品出库", "GetDetail_BackOut", "数量")
            CheckSum(i, "零售出库", "GetDetail_RetailOut", "数量")
            CheckSum(i, "0公里", "GetDetail_NGOut", "数量")
            CheckSum(i, "三包", "GetDetail_WarrantIn", "数量")
            CheckSum(i, "其它", "GetDetail_OtherOut", "数量")
            '库存
            CheckSum(i, "本月结余", "GetDetail_Inv_M", "剩余数量")
            CheckSum(i, "合格结余", "GetDetail_Inv_Good", "剩余数量")
            CheckSum(i, "不合格结余", "GetDetail_Inv_NotGood", "剩余数量")
            CheckSum(i, "在途", "GetDetail_Inv_Onway", "在途数量")
            ' The settlement, receivable and cumulative checks run only when a 库存金额(75%) column
            ' exists. Only SetupColumnHeader gives that column a heading.
            If fgMR.Cols.Contains("库存金额(75%)") Then
                CheckSum_ByMySelf(i, "库存金额汇总", "库存金额(75%)")

                '客户结算(开票)
                CheckSum(i, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
                CheckSum(i, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")
                CheckSum(i, "结算数量", "GetDetail_InvoicedQty", "开票数量")
                CheckSum(i, "金额", "GetDetail_InvoicedQty", "含税金额")
                CheckSum(i, "本月退件", "GetDetail_NotGoodIn", "数量")
                CheckSum(i, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")
                CheckSum_ByMySelf(i, "结余金额汇总", "结余金额")

                '应收款
                CheckSum_CF(i, "应收款上月结余", "GetDetail_NotPayLM", "未支付金额")
                CheckSum_CF(i, "本月票额", "GetDetail_Invoiced", "金额")
                CheckSum_CF(i, "转账", "GetDetail_Cash", "金额")
                CheckSum_CF(i, "承兑", "GetDetail_Acceptance", "金额")
                CheckSum_CF(i, "三包罚款", "GetDetail_Warrant_Money", "金额")
                CheckSum_CF(i, "应收款本月结余", "GetDetail_NotPay", "未支付金额")
                '累计
                CheckSum(i, "累计入库", "GetDetail_SetIn_Accu", "数量")
                CheckSum(i, "累计出库", "GetDetail_SetOut_Accu", "数量")
                CheckSum_ByMySelf(i, "本月出库金额汇总", "本月出库金额")
                CheckSum_CF(i, "累计出库金额", "GetDetail_SetOut_Value_Accu", "金额")
                CheckSum(i, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
                CheckSum_CF(i, "累计结算金额汇总", "GetDetail_Invoiced_Value_Accu", "含税金额")
                CheckSum_CF(i, "累计回款", "GetDetail_Pay_Accu", "金额")
                CheckSum_CF(i, "累计三包", "GetDetail_Punish_Accu", "金额")
            End If
            Application.DoEvents()
        Next
        lbl.Text = ""
    End Sub
    Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
    End Sub

    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
        fgMR.SetCellStyle(Ri, Ci, fgMR.Styles("DetailNotMatch"))
    End Sub

    ''' <summary>
    ''' Compares one cell with the sum of DetailCol over the rows returned by the named query for
    ''' this row's CF_ID and PS_ID. It marks the cell only on a mismatch.
    ''' </summary>
    Private Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = fgMR(Ri, "CF_ID")
        Dim PS_ID As Integer = fgMR(Ri, "PS_ID")
        Dim ColIndex As Integer

        Dim DetailResultNG As Boolean = False
        ColIndex = fgMR.Cols(ColName).Index
        Dim DetailDT As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, PS_ID)

        ' An empty or zero cell with no detail rows counts as a match, so nothing is styled.
        If (IsDBNull(fgMR(Ri, ColIndex)) OrElse fgMR(Ri, ColIndex) = 0) And (DetailDT Is Nothing OrElse DetailDT.Rows.Count = 0) Then
            DetailResultNG = True
            Return
        End If

        Dim dTotal1 As Decimal = DC.Isnull(fgMR(Ri, ColIndex), 0)
        ' Compute returns DBNull when no value can be summed. Isnull turns that into 0, so a
        ' nonzero cell with empty details is flagged.
        Dim dTotal2 As Decimal = DC.Isnull(DetailDT.Compute("Sum(" & DetailCol & ")", ""), 0)

        ' Differences below 1 are tolerated. For example, cell 100.4 against detail 99.8 differs
        ' by 0.6 and passes, while 100 against 98.5 differs by 1.5 and is styled.
        If Abs(dTotal1 - dTotal2) >= 1 Then
            DetailResultNG = False
        Else
            DetailResultNG = True
            Return
        End If

        If DetailResultNG = False Then SetDetailSumNotMatchStyle(Ri, ColIndex)
    End Sub
    ''' <summary>
    ''' Same comparison as CheckSum, but the detail query takes only CF_ID. It is used for
    ''' customer-wide amounts, which Merge_Data merges per customer.
    ''' </summary>
    Private Sub CheckSum_CF(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = fgMR(Ri, "CF_ID")
        Dim ColIndex As Integer

        Dim DetailResultNG As Boolean = False
        ColIndex = fgMR.Cols(ColName).Index
        Dim DetailDT As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)

        If (IsDBNull(fgMR(Ri, ColIndex)) OrElse fgMR(Ri, ColIndex) = 0) And (DetailDT Is Nothing OrElse DetailDT.Rows.Count = 0) Then
            DetailResultNG = True
            Return
        End If

        Dim dTotal1 As Decimal = DC.Isnull(fgMR(Ri, ColIndex), 0)
        Dim dTotal2 As Decimal = DC.Isnull(DetailDT.Compute("Sum(" & DetailCol & ")", ""), 0)

        If Abs(dTotal1 - dTotal2) >= 1 Then
            DetailResultNG = False
        Else
            DetailResultNG = True
            Return
        End If

        If DetailResultNG = False Then SetDetailSumNotMatchStyle(Ri, ColIndex)
    End Sub

End Class
