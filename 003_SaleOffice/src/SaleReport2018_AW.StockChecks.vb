' Reconciles the summary quantities and amounts in one row of the fgCF grid against the detail
' records behind them, and highlights any cell that disagrees. Most checks read the row's CF_ID
' and PS_ID keys, find one named summary column, load the matching detail table through a
' GetDetail_ method, and total one detail column with DataTable.Compute. A cell passes when both
' sides are empty (the cell is null or 0 and the detail is missing or has no rows), or when the
' two totals differ by less than 1. Otherwise SetDetailSumNotMatchStyle receives the row and
' column index to mark. Two checks instead total the grid's own DataSource rows that share the
' CF_ID, and no method keeps a field of its own between calls.
Imports DataControl
Partial Public Class SaleReport2018_AW

#Region "odk"
    ''' <summary>
    ''' Compares the "0公里" cell of row Ri with the summed 数量 of the detail returned by
    ''' GetDetail_NGOut, and marks the cell when the two differ by 1 or more.
    ''' </summary>
    Private Sub CheckSum_ZeroBack(ByVal Ri As Integer)
        ' These keys select this row's detail. Both are read by column name, so the grid must
        ' carry CF_ID and PS_ID columns, and each cell is converted to Integer.
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim pColIndex As Integer
        Dim objTable As DataTable
        Dim IsSumCheck As Boolean = False
        '返厂
        pColIndex = fgCF.Cols("0公里").Index
        objTable = GetDetail_NGOut(CF_ID, PS_ID) '0公里出库
        '如果汇总值不是Empty&0 且 明细也出现Null的情况
        If (IsDBNull(fgCF(Ri, pColIndex)) OrElse fgCF(Ri, pColIndex) = 0) And (objTable Is Nothing OrElse objTable.Rows.Count = 0) Then
            IsSumCheck = True
            Return
        End If
        Dim GridSumValue, DetailSumValue As Decimal
        GridSumValue = DC.Isnull(fgCF(Ri, pColIndex), 0)
        ' With an empty filter, Compute aggregates every row of the detail table; its result is
        ' wrapped in DC.Isnull with 0, the same way as the grid value.
        DetailSumValue = DC.Isnull(objTable.Compute("Sum(数量)", ""), 0)
        ' The tolerance is one unit in absolute terms. A grid value of 10.4 against a detail total
        ' of 10 gives 0.4 and passes. A grid value of 12 against 10.5 gives 1.5 and is flagged,
        ' and a difference of exactly 1 is also flagged.
        If Math.Abs(GridSumValue - DetailSumValue) >= 1 Then
            IsSumCheck = False
        Else
            IsSumCheck = True
            Return
        End If
        ' This point is reached only after a failed tolerance test, because the matching branch
        ' returns, so every mismatch gets the style.
        If IsSumCheck = False Then
            SetDetailSumNotMatchStyle(Ri, pColIndex)
        End If
    End Sub
    ''' <summary>
    ''' Same reconciliation for the "三包" column against the warranty detail from
    ''' GetDetail_WarrantIn, summing its 数量 column.
    ''' </summary>
    Private Sub CheckSum_WarrantIn(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim pColIndex As Integer
        Dim objTable As DataTable
        Dim IsSumCheck As Boolean = False
        '三包
        pColIndex = fgCF.Cols("三包").Index
        objTable = GetDetail_WarrantIn(CF_ID, PS_ID) '三包入库
        '如果汇总值不是Empty&0 且 明细也出现Null的情况
        If (IsDBNull(fgCF(Ri, pColIndex)) OrElse fgCF(Ri, pColIndex) = 0) And (objTable Is Nothing OrElse objTable.Rows.Count = 0) Then
            IsSumCheck = True
            Return
        End If
        Dim GridSumValue, DetailSumValue As Decimal
        GridSumValue = DC.Isnull(fgCF(Ri, pColIndex), 0)
        DetailSumValue = DC.Isnull(objTable.Compute("Sum(数量)", ""), 0)
        ' For example, a cell of 5 against detail rows of 2 and 2 gives a difference of 1 and is
        ' marked.
        If Math.Abs(GridSumValue - DetailSumValue) >= 1 Then
            IsSumCheck = False
        Else
            IsSumCheck = True
            Return
        End If
        If IsSumCheck = False Then
            SetDetailSumNotMatchStyle(Ri, pColIndex)
        End If
    End Sub
    ''' <summary>
    ''' Same reconciliation for "其它出库" against GetDetail_OtherOut, again summing 数量.
    ''' </summary>
    Private Sub CheckSum_OtherOut(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim pColIndex As Integer
        Dim objTable As DataTable
        Dim IsSumCheck As Boolean = False
        '其它出库
        pColIndex = fgCF.Cols("其它出库").Index
        objTable = GetDetail_OtherOut(CF_ID, PS_ID)
        '如果汇总值不是Empty&0 且 明细也出现Null的情况
        If (IsDBNull(fgCF(Ri, pColIndex)) OrElse fgCF(Ri, pColIndex) = 0) And (objTable Is Nothing OrElse objTable.Rows.Count = 0) Then
            IsSumCheck = True
            Return
        End If
        Dim GridSumValue, DetailSumValue As Decimal
        GridSumValue = DC.Isnull(fgCF(Ri, pColIndex), 0)
        DetailSumValue = DC.Isnull(objTable.Compute("Sum(数量)", ""), 0)
        If Math.Abs(GridSumValue - DetailSumValue) >= 1 Then
            IsSumCheck = False
        Else
            IsSumCheck = True
            Return
        End If
        If IsSumCheck = False Then
            SetDetailSumNotMatchStyle(Ri, pColIndex)
        End If
    End Sub
    ''' <summary>
    ''' Balance check: "本月结余" is compared with the detail's 剩余数量 rather than 数量. The table from
    ''' GetDetail_Inv_M must expose that column, or Compute raises an error.
    ''' </summary>
    Private Sub CheckSum_Inv_M(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim pColIndex As Integer
        Dim objTable As DataTable
        Dim IsSumCheck As Boolean = False
        '本月结余
        pColIndex = fgCF.Cols("本月结余").Index
        objTable = GetDetail_Inv_M(CF_ID, PS_ID)
        '如果汇总值不是Empty&0 且 明细也出现Null的情况
        If (IsDBNull(fgCF(Ri, pColIndex)) OrElse fgCF(Ri, pColIndex) = 0) And (objTable Is Nothing OrElse objTable.Rows.Count = 0) Then
            IsSumCheck = True
            Return
        End If
        Dim GridSumValue, DetailSumValue As Decimal
        GridSumValue = DC.Isnull(fgCF(Ri, pColIndex), 0)
        ' Remaining quantities are summed over all detail rows. Rows of 4 and 6 give 10, so a cell
        ' of 10.9 passes and a cell of 11 is marked.
        DetailSumValue = DC.Isnull(objTable.Compute("Sum(剩余数量)", ""), 0)
        If Math.Abs(GridSumValue - DetailSumValue) >= 1 Then
            IsSumCheck = False
        Else
            IsSumCheck = True
            Return
        End If
        If IsSumCheck = False Then
            SetDetailSumNotMatchStyle(Ri, pColIndex)
        End If
    End Sub
    ''' <summary>
    ''' "合格结余" is checked against 剩余数量 from GetDetail_Inv_Good. The three balance checks share this
    ''' detail column and differ only in which grid column and detail query they use.
    ''' </summary>
    Private Sub CheckSum_Inv_Good(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim pColIndex As Integer
        Dim objTable As DataTable
        Dim IsSumCheck As Boolean = False
        '合格结余
        pColIndex = fgCF.Cols("合格结余").Index
        objTable = GetDetail_Inv_Good(CF_ID, PS_ID)
        '如果汇总值不是Empty&0 且 明细也出现Null的情况
        If (IsDBNull(fgCF(Ri, pColIndex)) OrElse fgCF(Ri, pColIndex) = 0) And (objTable Is Nothing OrElse objTable.Rows.Count = 0) Then
            IsSumCheck = True
            Return
        End If
        Dim GridSumValue, DetailSumValue As Decimal
        GridSumValue = DC.Isnull(fgCF(Ri, pColIndex), 0)
        DetailSumValue = DC.Isnull(objTable.Compute("Sum(剩余数量)", ""), 0)
        If Math.Abs(GridSumValue - DetailSumValue) >= 1 Then
            IsSumCheck = False
        Else
            IsSumCheck = True
            Return
        End If
        If IsSumCheck = False Then
            SetDetailSumNotMatchStyle(Ri, pColIndex)
        End If
    End Sub
    ''' <summary>
    ''' "不合格结余" is checked against 剩余数量 from GetDetail_Inv_NotGood, with the same empty-data exit
    ''' and tolerance of 1.
    ''' </summary>
    Private Sub CheckSum_Inv_NotGood(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim pColIndex As Integer
        Dim objTable As DataTable
        Dim IsSumCheck As Boolean = False
        '不合格结余
        pColIndex = fgCF.Cols("不合格结余").Index
        objTable = GetDetail_Inv_NotGood(CF_ID, PS_ID)
        '如果汇总值不是Empty&0 且 明细也出现Null的情况
        If (IsDBNull(fgCF(Ri, pColIndex)) OrElse fgCF(Ri, pColIndex) = 0) And (objTable Is Nothing OrElse objTable.Rows.Count = 0) Then
            IsSumCheck = True
            Return
        End If
        Dim GridSumValue, DetailSumValue As Decimal
        GridSumValue = DC.Isnull(fgCF(Ri, pColIndex), 0)
        DetailSumValue = DC.Isnull(objTable.Compute("Sum(剩余数量)", ""), 0)
        If Math.Abs(GridSumValue - DetailSumValue) >= 1 Then
            IsSumCheck = False
        Else
            IsSumCheck = True
            Return
        End If
        If IsSumCheck = False Then
            SetDetailSumNotMatchStyle(Ri, pColIndex)
        End If
    End Sub
    ''' <summary>
    ''' "在途" is checked against the 在途数量 column of GetDetail_Inv_Onway. This is the only check that
    ''' sums that detail column.
    ''' </summary>
    Private Sub CheckSum_Inv_Onway(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim pColIndex As Integer
        Dim objTable As DataTable
        Dim IsSumCheck As Boolean = False
        '在途
        pColIndex = fgCF.Cols("在途").Index
        objTable = GetDetail_Inv_Onway(CF_ID, PS_ID)
        '如果汇总值不是Empty&0 且 明细也出现Null的情况
        If (IsDBNull(fgCF(Ri, pColIndex)) OrElse fgCF(Ri, pColIndex) = 0) And (objTable Is Nothing OrElse objTable.Rows.Count = 0) Then
            IsSumCheck = True
            Return
        End If
        Dim GridSumValue, DetailSumValue As Decimal
        GridSumValue = DC.Isnull(fgCF(Ri, pColIndex), 0)
        DetailSumValue = DC.Isnull(objTable.Compute("Sum(在途数量)", ""), 0)
        If Math.Abs(GridSumValue - DetailSumValue) >= 1 Then
            IsSumCheck = False
        Else
            IsSumCheck = True
            Return
        End If
        If IsSumCheck = False Then
            SetDetailSumNotMatchStyle(Ri, pColIndex)
        End If
    End Sub
    ''' <summary>
    ''' A generic check over the grid's own data sums DetailCol across every DataSource row whose
    ''' CF_ID equals this row's, and compares the total with the ColName cell. It has no empty-data
    ''' exit, so every call reaches the subtraction.
    ''' </summary>
    Private Sub CheckSum_ByMySelf(ByVal Ri As Integer, ByVal ColName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim pColIndex As Integer
        Dim objTable As DataTable
        Dim IsSumCheck As Boolean = False
        pColIndex = fgCF.Cols(ColName).Index
        ' The DataSource is assigned to a DataTable variable, so the grid must be bound to a
        ' DataTable that holds both CF_ID and DetailCol.
        objTable = fgCF.DataSource

        Dim GridSumValue, DetailSumValue As Decimal
        GridSumValue = DC.Isnull(fgCF(Ri, pColIndex), 0)
        ' Square brackets let DetailCol contain spaces or symbols inside the expression. The
        ' filter is built from the integer CF_ID, so CF_ID 5 gives "CF_ID=5". Matching rows of 3
        ' and 4 sum to 7, so a grid value of 7.5 passes and 8 is marked.
        DetailSumValue = DC.Isnull(objTable.Compute("Sum([" + DetailCol + "])", "CF_ID=" & CF_ID), 0)
        If Math.Abs(GridSumValue - DetailSumValue) >= 1 Then
            IsSumCheck = False
        Else
            IsSumCheck = True
            Return
        End If
        If IsSumCheck = False Then
            SetDetailSumNotMatchStyle(Ri, pColIndex)
        End If
    End Sub
    ''' <summary>
    ''' A fixed form of the generic check compares "库存金额汇总" with the total 库存金额 of all DataSource
    ''' rows sharing this CF_ID. The filter uses CF_ID alone.
    ''' </summary>
    Private Sub CheckSum_Inv_Value_Sum(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim pColIndex As Integer
        Dim objTable As DataTable
        Dim IsSumCheck As Boolean = False
        pColIndex = fgCF.Cols("库存金额汇总").Index
        objTable = fgCF.DataSource

        Dim GridSumValue, DetailSumValue As Decimal
        GridSumValue = DC.Isnull(fgCF(Ri, pColIndex), 0)
        DetailSumValue = DC.Isnull(objTable.Compute("Sum([库存金额])", "CF_ID=" & CF_ID), 0)
        If Math.Abs(GridSumValue - DetailSumValue) >= 1 Then
            IsSumCheck = False
        Else
            IsSumCheck = True
            Return
        End If
        If IsSumCheck = False Then
            SetDetailSumNotMatchStyle(Ri, pColIndex)
        End If
    End Sub
    ''' <summary>
    ''' Settlement carry-over check: "结算上月结余" is compared with the 未开票数 total from
    ''' GetDetail_NotInvoicedLM.
    ''' </summary>
    Private Sub CheckSum_Not_Invo_Lm(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim pColIndex As Integer
        Dim objTable As DataTable
        Dim IsSumCheck As Boolean = False
        pColIndex = fgCF.Cols("结算上月结余").Index
        objTable = GetDetail_NotInvoicedLM(CF_ID, PS_ID)
        '如果汇总值不是Empty&0 且 明细也出现Null的情况
        If (IsDBNull(fgCF(Ri, pColIndex)) OrElse fgCF(Ri, pColIndex) = 0) And (objTable Is Nothing OrElse objTable.Rows.Count = 0) Then
            IsSumCheck = True
            Return
        End If
        Dim GridSumValue, DetailSumValue As Decimal
        GridSumValue = DC.Isnull(fgCF(Ri, pColIndex), 0)
        DetailSumValue = DC.Isnull(objTable.Compute("Sum(未开票数)", ""), 0)
        If Math.Abs(GridSumValue - DetailSumValue) >= 1 Then
            IsSumCheck = False
        Else
            IsSumCheck = True
            Return
        End If
        If IsSumCheck = False Then
            SetDetailSumNotMatchStyle(Ri, pColIndex)
        End If
    End Sub
    ''' <summary>
    ''' "结算本月入库" is compared with the 数量 total of the detail from GetDetail_GoodOut_BackOut.
    ''' </summary>
    Private Sub CheckSum_Invo_In(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim pColIndex As Integer
        Dim objTable As DataTable
        Dim IsSumCheck As Boolean = False
        pColIndex = fgCF.Cols("结算本月入库").Index
        objTable = GetDetail_GoodOut_BackOut(CF_ID, PS_ID)
        '如果汇总值不是Empty&0 且 明细也出现Null的情况
        If (IsDBNull(fgCF(Ri, pColIndex)) OrElse fgCF(Ri, pColIndex) = 0) And (objTable Is Nothing OrElse objTable.Rows.Count = 0) Then
            IsSumCheck = True
            Return
        End If
        Dim GridSumValue, DetailSumValue As Decimal
        GridSumValue = DC.Isnull(fgCF(Ri, pColIndex), 0)
        DetailSumValue = DC.Isnull(objTable.Compute("Sum(数量)", ""), 0)
        If Math.Abs(GridSumValue - DetailSumValue) >= 1 Then
            IsSumCheck = False
        Else
            IsSumCheck = True
            Return
        End If
        If IsSumCheck = False Then
            SetDetailSumNotMatchStyle(Ri, pColIndex)
        End If
    End Sub
    ''' <summary>
    ''' "结算数量" is compared with the 开票数量 total of the invoiced detail.
    ''' </summary>
    Private Sub CheckSum_Invo_Qty(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim pColIndex As Integer
        Dim objTable As DataTable
        Dim IsSumCheck As Boolean = False
        pColIndex = fgCF.Cols("结算数量").Index
        objTable = GetDetail_InvoicedNormalQty(CF_ID, PS_ID)
        '如果汇总值不是Empty&0 且 明细也出现Null的情况
        If (IsDBNull(fgCF(Ri, pColIndex)) OrElse fgCF(Ri, pColIndex) = 0) And (objTable Is Nothing OrElse objTable.Rows.Count = 0) Then
            IsSumCheck = True
            Return
        End If
        Dim GridSumValue, DetailSumValue As Decimal
        GridSumValue = DC.Isnull(fgCF(Ri, pColIndex), 0)
        DetailSumValue = DC.Isnull(objTable.Compute("Sum(开票数量)", ""), 0)
        If Math.Abs(GridSumValue - DetailSumValue) >= 1 Then
            IsSumCheck = False
        Else
            IsSumCheck = True
            Return
        End If
        If IsSumCheck = False Then
            SetDetailSumNotMatchStyle(Ri, pColIndex)
        End If
    End Sub
    ''' <summary>
    ''' Uses the same detail query as CheckSum_Invo_Qty but sums 含税金额 into the "金额" comparison. The
    ''' tolerance of 1 therefore applies to a money amount: 100.60 against 100.00 passes, while
    ''' 101.00 against 100.00 is marked.
    ''' </summary>
    Private Sub CheckSum_Invo_Value(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim pColIndex As Integer
        Dim objTable As DataTable
        Dim IsSumCheck As Boolean = False
        pColIndex = fgCF.Cols("金额").Index
        objTable = GetDetail_InvoicedNormalQty(CF_ID, PS_ID)
        '如果汇总值不是Empty&0 且 明细也出现Null的情况
        If (IsDBNull(fgCF(Ri, pColIndex)) OrElse fgCF(Ri, pColIndex) = 0) And (objTable Is Nothing OrElse objTable.Rows.Count = 0) Then
            IsSumCheck = True
            Return
        End If
        Dim GridSumValue, DetailSumValue As Decimal
        GridSumValue = DC.Isnull(fgCF(Ri, pColIndex), 0)
        DetailSumValue = DC.Isnull(objTable.Compute("Sum(含税金额)", ""), 0)
        If Math.Abs(GridSumValue - DetailSumValue) >= 1 Then
            IsSumCheck = False
        Else
            IsSumCheck = True
            Return
        End If
        If IsSumCheck = False Then
            SetDetailSumNotMatchStyle(Ri, pColIndex)
        End If
    End Sub
    ''' <summary>
    ''' "本月退件" is compared with the 数量 total from GetDetail_NotGoodIn, with the same empty-data exit
    ''' as the other detail-query checks.
    ''' </summary>
    Private Sub CheckSum_Return(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim pColIndex As Integer
        Dim objTable As DataTable
        Dim IsSumCheck As Boolean = False
        pColIndex = fgCF.Cols("本月退件").Index
        objTable = GetDetail_NotGoodIn(CF_ID, PS_ID)
        '如果汇总值不是Empty&0 且 明细也出现Null的情况
        If (IsDBNull(fgCF(Ri, pColIndex)) OrElse fgCF(Ri, pColIndex) = 0) And (objTable Is Nothing OrElse objTable.Rows.Count = 0) Then
            IsSumCheck = True
            Return
        End If
        Dim GridSumValue, DetailSumValue As Decimal
        GridSumValue = DC.Isnull(fgCF(Ri, pColIndex), 0)
        DetailSumValue = DC.Isnull(objTable.Compute("Sum(数量)", ""), 0)
        ' A return quantity of 3 against detail rows summing to 1.5 differs by 1.5, so the cell is
        ' marked.
        If Math.Abs(GridSumValue - DetailSumValue) >= 1 Then
            IsSumCheck = False
        Else
            IsSumCheck = True
            Return
        End If
        If IsSumCheck = False Then
            SetDetailSumNotMatchStyle(Ri, pColIndex)
        End If
    End Sub
#End Region

End Class
