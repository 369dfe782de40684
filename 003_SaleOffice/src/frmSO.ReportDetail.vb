' Backs the detail drill-down for the sales report grid fgMR. One part gives the identifying
' columns of chosen rows the "Frozen" cell style. The other part handles a cell being entered: the
' handler looks at the current SaleReport type and calls the matching handler for that layout. The
' by-CF handler checks the current row, reads its CF_ID and PS_ID, and uses the entered column's
' name to pick a SaleReport_ByCF detail method.
Imports C1.Win.C1FlexGrid
Imports ERP.t_Sale_Report

Partial Public Class frmSO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Range overload that calls the single-row overload once for each row from TopRow to
    ''' BottomRow, inclusive. For example, a range covering rows 3 to 5 gives three calls.
    ''' </summary>
    Public Sub LeaveCell_Mark_PS_ID(ByVal R As C1.Win.C1FlexGrid.CellRange)
        Dim i As Integer
        For i = R.TopRow To R.BottomRow
            LeaveCell_Mark_PS_ID(i)
        Next
    End Sub
    ''' <summary>
    ''' Only the PS_ID column is checked for existence. The four named columns styled after it must
    ''' therefore exist whenever PS_ID does. Row 0 and any negative row are skipped.
    ''' </summary>
    Public Sub LeaveCell_Mark_PS_ID(ByVal R As Integer)
        If fgMR.Cols.Contains("PS_ID") = True Then
            If R > 0 Then
                Dim Clo As Integer
                Clo = fgMR.Cols("PS_ID").Index
                fgMR.SetCellStyle(R, Clo, "Frozen")
                Clo = fgMR.Cols("名称").Index
                fgMR.SetCellStyle(R, Clo, "Frozen")
                Clo = fgMR.Cols("编码").Index
                fgMR.SetCellStyle(R, Clo, "Frozen")
                Clo = fgMR.Cols("客户图号").Index
                fgMR.SetCellStyle(R, Clo, "Frozen")
                Clo = fgMR.Cols("版本").Index
                fgMR.SetCellStyle(R, Clo, "Frozen")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Report types with no Case, or with an empty Case, leave the grid and the detail view
    ''' unchanged when a cell is entered.
    ''' </summary>
    Private Sub fgMR_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgMR.EnterCell
        Select Case SaleReport
            Case SaleReportType.SaleReportByCF
                fgMR_EnterCell_ByCF(sender, e)
            Case SaleReportType.SaleReportByCustomer
                fgMR_EnterCell_ByCustomer(sender, e)
            Case SaleReportType.SaleReportByCFManySHB
                fgMR_EnterCell_ManySHB_ByCF(sender, e)
            Case SaleReportType.SaleReportByCustomerManySHB
                fgMR_EnterCell_ManySHB_ByCustomer(sender, e)
            Case SaleReportType.SaleReportByCP
                fgMR_EnterCell_ByCF_Product(sender, e)
            Case SaleReportType.SaleReportByCFManySHBCP
                fgMR_EnterCell_ManySHB_ByCF_Product(sender, e)
            Case SaleReportType.SaleReportByCPManySHB
        End Select
    End Sub
    Private Sub fgMR_EnterCell_ByCF(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Ignores column 0 and rows 0 through 2, so only cells at row 3 or below and column 1 or
        ' right can open a detail.
        If fgMR.Col <= 0 Or fgMR.Row <= 2 Then Exit Sub
        If fgMR.DataSource Is Nothing Then Exit Sub
        ' Protects the Item lookups below from a current row at or past the end of the row
        ' collection.
        If fgMR.Rows.Count <= fgMR.Row Then Exit Sub
        If fgMR.Cols.Contains("CF_ID") = False Then Exit Sub
        ' Both IDs must be non-null and nonzero. For example, a row with CF_ID 5 and PS_ID 0 exits
        ' here, and dgvRDetail keeps whatever it showed before; it is not cleared as in Case Else.
        If IsDBNull(fgMR.Item(fgMR.Row, "CF_ID")) Then Exit Sub
        If fgMR.Item(fgMR.Row, "CF_ID") = 0 Then Exit Sub
        If IsDBNull(fgMR.Item(fgMR.Row, "PS_ID")) Then Exit Sub
        If fgMR.Item(fgMR.Row, "PS_ID") = 0 Then Exit Sub

        Dim CF_ID As Integer = fgMR.Item(fgMR.Row, "CF_ID")
        Dim PS_ID As Integer = fgMR.Item(fgMR.Row, "PS_ID")
        ' The column's Name, not its caption, selects the detail method, so renaming a column
        ' breaks its drill-down.
        Dim N As String = fgMR.Cols(fgMR.Col).Name
        Select Case N
            Case "上月结余"
                '上月结余明细
                SaleReport_ByCF.ShowDetail_InvLm(CF_ID, PS_ID)
            Case "公司出库"
                '公司出库的明细
                SaleReport_ByCF.ShowDetail_LocalOut(CF_ID, PS_ID)
            Case "配套入库"
                '配套入库的明细
                SaleReport_ByCF.ShowDetail_GoodIn(CF_ID, PS_ID)
            Case "不合格入库"
                '不合格入库的明细
                SaleReport_ByCF.ShowDetail_NotGoodIn(CF_ID, PS_ID)
            Case "配套出库"
                '本月出库的明细
                SaleReport_ByCF.ShowDetail_GoodOut(CF_ID, PS_ID)
            Case "备品出库"
                '本月出库的明细
                SaleReport_ByCF.ShowDetail_BackOut(CF_ID, PS_ID)
            Case "零售出库"
                '本月出库的明细
                SaleReport_ByCF.ShowDetail_RetailOut(CF_ID, PS_ID)
            Case "0公里"
                '本月出库的明细
                SaleReport_ByCF.ShowDetail_NGOut(CF_ID, PS_ID)
            Case "三包"
                '本月入库的明细
                SaleReport_ByCF.ShowDetail_WarrantIn(CF_ID, PS_ID)
            Case "其它"
                '本月出库的明细
                SaleReport_ByCF.ShowDetail_OtherOut(CF_ID, PS_ID)
            Case "本月结余"
                '本月库存的明细
                SaleReport_ByCF.ShowDetail_Inv(CF_ID, PS_ID)
            Case "合格结余"
                '本月库存的明细
                SaleReport_ByCF.ShowDetail_Inv_Good(CF_ID, PS_ID)
            Case "不合格结余"
                '本月库存的明细
                SaleReport_ByCF.ShowDetail_Inv_NotGood(CF_ID, PS_ID)
            Case "在途"
                SaleReport_ByCF.ShowDetail_OnWay(CF_ID, PS_ID)
            Case "结算上月结余"
                '结算上月结余的明细
                SaleReport_ByCF.ShowDetail_NotInvoicedLm(CF_ID, PS_ID)
            Case "结算本月入库"
                '结算数量的明细
                SaleReport_ByCF.ShowDetail_GoodOut_BackOut(CF_ID, PS_ID)
            Case "金额"
                '结算金额的明细
                SaleReport_ByCF.ShowDetail_InvoicedQty(CF_ID, PS_ID)
            ' Calls the same detail method as the "不合格入库" column, so both columns show identical
            ' rows.
            Case "本月退件"
                SaleReport_ByCF.ShowDetail_NotGoodIn(CF_ID, PS_ID)
            Case "结算本月结余"
                SaleReport_ByCF.ShowDetail_NotInvoiced(CF_ID, PS_ID)
            ' This call and several below pass only CF_ID, so they show detail for the whole CF_ID
            ' regardless of product. The guard above still requires a nonzero PS_ID before they
            ' run.
            Case "应收款上月结余"
                '应收款上月结余的数量明细
                SaleReport_ByCF.ShowDetail_NotPayLM(CF_ID)
            Case "本月票额"
                SaleReport_ByCF.ShowDetail_Invoiced(CF_ID)
            Case "转账"
                '回款_现金
                SaleReport_ByCF.ShowDetail_Cash(CF_ID)
            Case "承兑"
                '回款_已核销承兑
                SaleReport_ByCF.ShowDetail_Acceptance(CF_ID)
            Case "三包罚款"
                '回款_已核销三包罚款
                SaleReport_ByCF.ShowDetail_Warrant_Money(CF_ID)
            Case "应收款本月结余"
                SaleReport_ByCF.ShowDetail_NotPay(CF_ID)
            Case "期初未结算数量"
                SaleReport_ByCF.ShowDetail_NotInvoicedLY(CF_ID, PS_ID)
            Case "累计入库"
                SaleReport_ByCF.ShowDetail_SetIn_Accu(CF_ID, PS_ID)
            Case "累计出库"
                SaleReport_ByCF.ShowDetail_SetOut_Accu(CF_ID, PS_ID)
            Case "累计出库金额"
                SaleReport_ByCF.ShowDetail_SetOut_Value_Accu(CF_ID)
            Case "累计结算数量"
                SaleReport_ByCF.ShowDetail_Invoiced_Accu(CF_ID, PS_ID)
            Case "累计结算金额汇总"
                SaleReport_ByCF.ShowDetail_Invoiced_Value_Accu(CF_ID)
            Case "累计回款"
                '累计回款的明细
                SaleReport_ByCF.ShowDetail_Pay_Accu(CF_ID)
            Case "累计三包"
                '累计三包的明细
                SaleReport_ByCF.ShowDetail_Punish_Accu(CF_ID)
            ' Any other column clears the detail grid, so no stale detail from an earlier cell
            ' stays on screen.
            Case Else
                dgvRDetail.DataSource = Nothing
        End Select
    End Sub
End Class
