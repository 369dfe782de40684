' Links the fgMR summary grid to a detail view. When a cell is entered, the row's CF_ID and a
' second key are read, and the column's Name picks which ShowDetail call runs. The two handlers
' share the same guard sequence and the same column table. The first passes PS_ID to
' SaleReport_ByCF_ManySHB, and the second passes Product_ID to SaleReport_ByCF_ManySHB_Product. A
' column with no match sets dgvRDetail.DataSource to Nothing, so no earlier detail stays on
' screen.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid

Partial Public Class frmSO
    Inherits System.Windows.Forms.Form

#Region "单品库存上报查询联动"
    ''' <summary>
    ''' Handler for the per-PS_ID layout of fgMR, with the sender and event arguments unused. Every
    ''' guard below exits silently, so the detail pane keeps whatever it showed last, unlike the
    ''' Case Else branch, which clears it.
    ''' </summary>
    Private Sub fgMR_EnterCell_ManySHB_ByCF(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Column 0 and rows 0 to 2 are skipped because they never carry a data record; only cells
        ' from row 3 and column 1 onward trigger a lookup.
        If (fgMR.Col <= 0 Or fgMR.Row <= 2) Then Exit Sub
        If fgMR.DataSource Is Nothing Then Exit Sub
        ' Guards against a cursor row that points past the current row count, which can happen
        ' after the data source shrinks.
        If fgMR.Rows.Count <= fgMR.Row Then Exit Sub
        If fgMR.Cols.Contains("CF_ID") = False Then Exit Sub
        ' The DBNull test comes first so that the comparison with 0 on the next line only ever
        ' sees a real value.
        If IsDBNull(fgMR.Item(fgMR.Row, "CF_ID")) Then Exit Sub
        If fgMR.Item(fgMR.Row, "CF_ID") = 0 Then Exit Sub
        ' PS_ID must be present and nonzero even for the receivables columns that later pass only
        ' CF_ID. A row with CF_ID 12 and PS_ID 0 therefore shows nothing, even on 转账.
        If IsDBNull(fgMR.Item(fgMR.Row, "PS_ID")) Then Exit Sub
        If fgMR.Item(fgMR.Row, "PS_ID") = 0 Then Exit Sub
        Dim iCF_ID As Integer = fgMR.Item(fgMR.Row, "CF_ID")
        Dim iPS_ID As Integer = fgMR.Item(fgMR.Row, "PS_ID")
        ' Dispatch uses the column Name, not its caption. Renaming a grid column drops it into
        ' Case Else, which blanks the detail pane instead of raising an error.
        Dim strCol1 As String = fgMR.Cols.Item(fgMR.Col).Name
        Select Case strCol1
            Case "上月结余"
                SaleReport_ByCF_ManySHB.ShowDetail_InvLm(iCF_ID, iPS_ID)
            Case "配套入库"
                SaleReport_ByCF_ManySHB.ShowDetail_GoodIn(iCF_ID, iPS_ID)
            Case "不合格入库"
                SaleReport_ByCF_ManySHB.ShowDetail_NotGoodIn(iCF_ID, iPS_ID)
            Case "配套出库"
                SaleReport_ByCF_ManySHB.ShowDetail_GoodOut(iCF_ID, iPS_ID)
            Case "备品出库"
                SaleReport_ByCF_ManySHB.ShowDetail_BackOut(iCF_ID, iPS_ID)
            Case "零售出库"
                SaleReport_ByCF_ManySHB.ShowDetail_RetailOut(iCF_ID, iPS_ID)
            Case "0公里"
                SaleReport_ByCF_ManySHB.ShowDetail_NGOut(iCF_ID, iPS_ID)
            Case "三包"
                SaleReport_ByCF_ManySHB.ShowDetail_WarrantIn(iCF_ID, iPS_ID)
            Case "其它"
                SaleReport_ByCF_ManySHB.ShowDetail_OtherOut(iCF_ID, iPS_ID)
            Case "本月结余"
                SaleReport_ByCF_ManySHB.ShowDetail_Inv(iCF_ID, iPS_ID)
            Case "合格结余"
                SaleReport_ByCF_ManySHB.ShowDetail_Inv_Good(iCF_ID, iPS_ID)
            Case "不合格结余"
                SaleReport_ByCF_ManySHB.ShowDetail_Inv_NotGood(iCF_ID, iPS_ID)
            Case "在途"
                SaleReport_ByCF_ManySHB.ShowDetail_OnWay(iCF_ID, iPS_ID)
            ' The settlement columns below pass both keys. For example, CF_ID 12 and PS_ID 7 on
            ' 结算上月结余 calls ShowDetail_NotInvoicedLm(12, 7).
            Case "结算上月结余"
                SaleReport_ByCF_ManySHB.ShowDetail_NotInvoicedLm(iCF_ID, iPS_ID)
            Case "结算本月入库"
                SaleReport_ByCF_ManySHB.ShowDetail_GoodOut_BackOut(iCF_ID, iPS_ID)
            ' Two columns share one call, so the quantity and amount cells of a row open the same
            ' detail.
            Case "结算数量", "金额"
                SaleReport_ByCF_ManySHB.ShowDetail_InvoicedQty(iCF_ID, iPS_ID)
            ' 本月退件 reuses the same call as 不合格入库, so both columns show identical detail for a
            ' given row.
            Case "本月退件"
                SaleReport_ByCF_ManySHB.ShowDetail_NotGoodIn(iCF_ID, iPS_ID)
            Case "结算本月结余"
                SaleReport_ByCF_ManySHB.ShowDetail_NotInvoiced(iCF_ID, iPS_ID)
            ' From here to 应收款本月结余, the calls take CF_ID alone. Every PS_ID row of the same CF_ID
            ' therefore shows the same receivables detail.
            Case "应收款上月结余"
                SaleReport_ByCF_ManySHB.ShowDetail_NotPayLM(iCF_ID)
            Case "本月票额"
                SaleReport_ByCF_ManySHB.ShowDetail_Invoiced(iCF_ID)
            Case "转账"
                SaleReport_ByCF_ManySHB.ShowDetail_Cash(iCF_ID)
            Case "承兑"
                SaleReport_ByCF_ManySHB.ShowDetail_Acceptance(iCF_ID)
            Case "三包罚款"
                SaleReport_ByCF_ManySHB.ShowDetail_Warrant_Money(iCF_ID)
            Case "应收款本月结余"
                SaleReport_ByCF_ManySHB.ShowDetail_NotPay(iCF_ID)
            Case "期初未结算数量"
                SaleReport_ByCF_ManySHB.ShowDetail_NotInvoicedLY(iCF_ID, iPS_ID)
            Case "累计入库"
                SaleReport_ByCF_ManySHB.ShowDetail_SetIn_Accu(iCF_ID, iPS_ID)
            Case "累计出库"
                SaleReport_ByCF_ManySHB.ShowDetail_SetOut_Accu(iCF_ID, iPS_ID)
            ' Accumulated columns mix both forms: quantity columns pass both keys, while amount,
            ' payment and penalty columns pass only CF_ID.
            Case "累计出库金额"
                SaleReport_ByCF_ManySHB.ShowDetail_SetOut_Value_Accu(iCF_ID)
            Case "累计结算数量"
                SaleReport_ByCF_ManySHB.ShowDetail_Invoiced_Accu(iCF_ID, iPS_ID)
            Case "累计结算金额汇总"
                SaleReport_ByCF_ManySHB.ShowDetail_Invoiced_Value_Accu(iCF_ID)
            Case "累计回款"
                SaleReport_ByCF_ManySHB.ShowDetail_Pay_Accu(iCF_ID)
            Case "累计三包"
                SaleReport_ByCF_ManySHB.ShowDetail_Punish_Accu(iCF_ID)
            ' Any unmapped column, including plain identifier columns, clears the detail grid
            ' rather than leaving an unrelated result visible.
            Case Else
                dgvRDetail.DataSource = Nothing
        End Select
    End Sub
    ''' <summary>
    ''' Same flow as the handler above, but it keys on Product_ID and calls
    ''' SaleReport_ByCF_ManySHB_Product. Changes to the column table usually need to be made in both
    ''' handlers to keep them in step.
    ''' </summary>
    Private Sub fgMR_EnterCell_ManySHB_ByCF_Product(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (fgMR.Col <= 0 Or fgMR.Row <= 2) Then Exit Sub
        If fgMR.DataSource Is Nothing Then Exit Sub
        If fgMR.Rows.Count <= fgMR.Row Then Exit Sub
        ' Only CF_ID is checked with Contains; the Product_ID column is read directly below.
        If fgMR.Cols.Contains("CF_ID") = False Then Exit Sub
        If IsDBNull(fgMR.Item(fgMR.Row, "CF_ID")) Then Exit Sub
        If fgMR.Item(fgMR.Row, "CF_ID") = 0 Then Exit Sub
        ' Product_ID plays the role PS_ID has above. A null or zero value stops the handler before
        ' any column lookup, including for the CF_ID-only columns.
        If IsDBNull(fgMR.Item(fgMR.Row, "Product_ID")) Then Exit Sub
        If fgMR.Item(fgMR.Row, "Product_ID") = 0 Then Exit Sub
        Dim iCF_ID As Integer = fgMR.Item(fgMR.Row, "CF_ID")
        Dim iProduct_ID As Integer = fgMR.Item(fgMR.Row, "Product_ID")
        Dim strCol1 As String = fgMR.Cols.Item(fgMR.Col).Name
        Select Case strCol1
            Case "上月结余"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_InvLm(iCF_ID, iProduct_ID)
            Case "配套入库"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_GoodIn(iCF_ID, iProduct_ID)
            Case "不合格入库"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_NotGoodIn(iCF_ID, iProduct_ID)
            Case "配套出库"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_GoodOut(iCF_ID, iProduct_ID)
            Case "备品出库"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_BackOut(iCF_ID, iProduct_ID)
            Case "零售出库"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_RetailOut(iCF_ID, iProduct_ID)
            Case "0公里"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_NGOut(iCF_ID, iProduct_ID)
            Case "三包"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_WarrantIn(iCF_ID, iProduct_ID)
            Case "其它"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_OtherOut(iCF_ID, iProduct_ID)
            Case "本月结余"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_Inv(iCF_ID, iProduct_ID)
            Case "合格结余"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_Inv_Good(iCF_ID, iProduct_ID)
            Case "不合格结余"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_Inv_NotGood(iCF_ID, iProduct_ID)
            Case "在途"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_OnWay(iCF_ID, iProduct_ID)
            Case "结算上月结余"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_NotInvoicedLm(iCF_ID, iProduct_ID)
            Case "结算本月入库"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_GoodOut_BackOut(iCF_ID, iProduct_ID)
            ' As in the first handler, quantity and amount share a call; with CF_ID 12 and
            ' Product_ID 30 this calls ShowDetail_InvoicedQty(12, 30).
            Case "结算数量", "金额"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_InvoicedQty(iCF_ID, iProduct_ID)
            Case "本月退件"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_NotGoodIn(iCF_ID, iProduct_ID)
            Case "结算本月结余"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_NotInvoiced(iCF_ID, iProduct_ID)
            ' These receivables calls ignore Product_ID, so all product rows under one CF_ID give
            ' the same result.
            Case "应收款上月结余"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_NotPayLM(iCF_ID)
            Case "本月票额"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_Invoiced(iCF_ID)
            Case "转账"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_Cash(iCF_ID)
            Case "承兑"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_Acceptance(iCF_ID)
            Case "三包罚款"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_Warrant_Money(iCF_ID)
            Case "应收款本月结余"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_NotPay(iCF_ID)
            Case "期初未结算数量"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_NotInvoicedLY(iCF_ID, iProduct_ID)
            Case "累计入库"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_SetIn_Accu(iCF_ID, iProduct_ID)
            Case "累计出库"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_SetOut_Accu(iCF_ID, iProduct_ID)
            Case "累计出库金额"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_SetOut_Value_Accu(iCF_ID)
            Case "累计结算数量"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_Invoiced_Accu(iCF_ID, iProduct_ID)
            Case "累计结算金额汇总"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_Invoiced_Value_Accu(iCF_ID)
            Case "累计回款"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_Pay_Accu(iCF_ID)
            Case "累计三包"
                SaleReport_ByCF_ManySHB_Product.ShowDetail_Punish_Accu(iCF_ID)
            ' The unmatched-column fallback is identical to the first handler's: it clears
            ' dgvRDetail.
            Case Else
                dgvRDetail.DataSource = Nothing
        End Select
    End Sub

#End Region

End Class
