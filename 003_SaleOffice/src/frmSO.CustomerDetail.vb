' Turns movement in the summary grid fgMR into a detail view: a handler reads the current row's
' two ID cells, then dispatches on the current column's Name to a matching ShowDetail method. One
' handler serves rows keyed by CF_ID and Product_ID and calls SaleReport_ByCF_Product. The other
' serves rows keyed by Customer_ID and PS_ID and calls SaleReport_ByCu. Each handler's guard exits
' when its own ID columns are absent, so which one acts depends on the columns the bound data
' carries.
Imports DataControl.clsDataConnection
Imports DataControl.clsCommon
Imports C1.Win.C1FlexGrid
Imports C1.C1Excel
Partial Public Class frmSO
    Inherits System.Windows.Forms.Form

#Region "Đại lý (ERP)"

    ''' <summary>
    ''' Has the sender/EventArgs shape of an event handler and reads only fgMR's current Row and
    ''' Col, so it can be attached to any of that grid's cell-change events.
    ''' </summary>
    Private Sub fgMR_EnterCell_ByCF_Product(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Exits with no change in several cases: the cursor is in column 0 or rows 0 to 2, no data
        ' is bound, Row is past the last row, or the row lacks a nonzero CF_ID or Product_ID. In
        ' these cases the previous detail stays on screen, unlike the Case Else branch. IsDBNull
        ' is tested before each = 0 comparison, so OrElse stops before a null cell is compared.
        If fgMR.Col <= 0 Or fgMR.Row <= 2 _
            OrElse fgMR.DataSource Is Nothing OrElse fgMR.Rows.Count <= fgMR.Row _
            OrElse Not fgMR.Cols.Contains("CF_ID") OrElse IsDBNull(fgMR.Item(fgMR.Row, "CF_ID")) OrElse fgMR.Item(fgMR.Row, "CF_ID") = 0 _
            OrElse IsDBNull(fgMR.Item(fgMR.Row, "Product_ID")) OrElse fgMR.Item(fgMR.Row, "Product_ID") = 0 Then Exit Sub

        ' Example: entering row 3 in column "三包" with CF_ID 12 and Product_ID 5 passes the guard
        ' and calls ShowDetail_WarrantIn(12, 5).
        Dim CF_ID As Integer = fgMR.Item(fgMR.Row, "CF_ID")
        Dim Product_ID As Integer = fgMR.Item(fgMR.Row, "Product_ID")
        ' Matching uses the column's Name, not its caption, so renaming a grid column sends it to
        ' Case Else.
        Select Case fgMR.Cols.Item(fgMR.Col).Name
            Case "上月结余"
                SaleReport_ByCF_Product.ShowDetail_InvLm(CF_ID, Product_ID)
            Case "公司出库"
                SaleReport_ByCF_Product.ShowDetail_LocalOut(CF_ID, Product_ID)
            Case "配套入库"
                SaleReport_ByCF_Product.ShowDetail_GoodIn(CF_ID, Product_ID)
            Case "不合格入库"
                SaleReport_ByCF_Product.ShowDetail_NotGoodIn(CF_ID, Product_ID)
            Case "配套出库"
                SaleReport_ByCF_Product.ShowDetail_GoodOut(CF_ID, Product_ID)
            Case "备品出库"
                SaleReport_ByCF_Product.ShowDetail_BackOut(CF_ID, Product_ID)
            Case "零售出库"
                SaleReport_ByCF_Product.ShowDetail_RetailOut(CF_ID, Product_ID)
            Case "0公里"
                SaleReport_ByCF_Product.ShowDetail_NGOut(CF_ID, Product_ID)
            Case "三包"
                SaleReport_ByCF_Product.ShowDetail_WarrantIn(CF_ID, Product_ID)
            Case "其它"
                SaleReport_ByCF_Product.ShowDetail_OtherOut(CF_ID, Product_ID)
            Case "本月结余"
                SaleReport_ByCF_Product.ShowDetail_Inv(CF_ID, Product_ID)
            Case "合格结余"
                SaleReport_ByCF_Product.ShowDetail_Inv_Good(CF_ID, Product_ID)
            Case "不合格结余"
                SaleReport_ByCF_Product.ShowDetail_Inv_NotGood(CF_ID, Product_ID)
            Case "在途"
                SaleReport_ByCF_Product.ShowDetail_OnWay(CF_ID, Product_ID)
            Case "结算上月结余"
                SaleReport_ByCF_Product.ShowDetail_NotInvoicedLm(CF_ID, Product_ID)
            Case "结算本月入库"
                SaleReport_ByCF_Product.ShowDetail_GoodOut_BackOut(CF_ID, Product_ID)
            Case "金额"
                SaleReport_ByCF_Product.ShowDetail_InvoicedQty(CF_ID, Product_ID)
            Case "本月退件"
                ' "本月退件" makes the same ShowDetail_NotGoodIn call as "不合格入库", so both columns show
                ' identical detail.
                SaleReport_ByCF_Product.ShowDetail_NotGoodIn(CF_ID, Product_ID)
            Case "结算本月结余"
                SaleReport_ByCF_Product.ShowDetail_NotInvoiced(CF_ID, Product_ID)
            Case "应收款上月结余"
                ' From here most detail methods take only CF_ID, so the row's product is ignored.
                ' The same detail appears for every product row of that CF_ID. The cumulative "累计"
                ' columns mix both call forms.
                SaleReport_ByCF_Product.ShowDetail_NotPayLM(CF_ID)
            Case "本月票额"
                SaleReport_ByCF_Product.ShowDetail_Invoiced(CF_ID)
            Case "转账"
                SaleReport_ByCF_Product.ShowDetail_Cash(CF_ID)
            Case "承兑"
                SaleReport_ByCF_Product.ShowDetail_Acceptance(CF_ID)
            Case "三包罚款"
                SaleReport_ByCF_Product.ShowDetail_Warrant_Money(CF_ID)
            Case "应收款本月结余"
                SaleReport_ByCF_Product.ShowDetail_NotPay(CF_ID)
            Case "期初未结算数量"
                SaleReport_ByCF_Product.ShowDetail_NotInvoicedLY(CF_ID, Product_ID)
            Case "累计入库"
                SaleReport_ByCF_Product.ShowDetail_SetIn_Accu(CF_ID, Product_ID)
            Case "累计出库"
                SaleReport_ByCF_Product.ShowDetail_SetOut_Accu(CF_ID, Product_ID)
            Case "累计出库金额"
                SaleReport_ByCF_Product.ShowDetail_SetOut_Value_Accu(CF_ID)
            Case "累计结算数量"
                SaleReport_ByCF_Product.ShowDetail_Invoiced_Accu(CF_ID, Product_ID)
            Case "累计结算金额汇总"
                SaleReport_ByCF_Product.ShowDetail_Invoiced_Value_Accu(CF_ID)
            Case "累计回款"
                SaleReport_ByCF_Product.ShowDetail_Pay_Accu(CF_ID)
            Case "累计三包"
                SaleReport_ByCF_Product.ShowDetail_Punish_Accu(CF_ID)
            ' Any column without a matching case clears dgvRDetail, including columns added to the
            ' grid later, instead of leaving stale detail.
            Case Else
                dgvRDetail.DataSource = Nothing
        End Select
        
    End Sub
#End Region

#Region "Khách hàng (ERP)"
    ''' <summary>
    ''' Mirrors the handler above for customer-keyed rows, calling SaleReport_ByCu. It has no "公司出库"
    ''' or "期初未结算数量" case, so those columns fall to Case Else here.
    ''' </summary>
    Private Sub fgMR_EnterCell_ByCustomer(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same guard as the CF_ID handler, but it checks Customer_ID and PS_ID instead.
        If fgMR.Col <= 0 Or fgMR.Row <= 2 _
            OrElse fgMR.DataSource Is Nothing OrElse fgMR.Rows.Count <= fgMR.Row _
            OrElse Not fgMR.Cols.Contains("Customer_ID") OrElse IsDBNull(fgMR.Item(fgMR.Row, "Customer_ID")) OrElse fgMR.Item(fgMR.Row, "Customer_ID") = 0 _
            OrElse IsDBNull(fgMR.Item(fgMR.Row, "PS_ID")) OrElse fgMR.Item(fgMR.Row, "PS_ID") = 0 Then Exit Sub

        ' Customer_ID is stored in a variable named CF_ID and PS_ID in Product_ID, so the case
        ' bodies match the handler above. The values actually passed are the customer ID and the
        ' PS_ID.
        Dim CF_ID As Integer = fgMR.Item(fgMR.Row, "Customer_ID")
        Dim Product_ID As Integer = fgMR.Item(fgMR.Row, "PS_ID")
        Select Case fgMR.Cols.Item(fgMR.Col).Name
            Case "上月结余"
                SaleReport_ByCu.ShowDetail_InvLm(CF_ID, Product_ID)
            Case "配套入库"
                SaleReport_ByCu.ShowDetail_GoodIn(CF_ID, Product_ID)
            Case "不合格入库"
                SaleReport_ByCu.ShowDetail_NotGoodIn(CF_ID, Product_ID)
            Case "配套出库"
                SaleReport_ByCu.ShowDetail_GoodOut(CF_ID, Product_ID)
            Case "备品出库"
                SaleReport_ByCu.ShowDetail_BackOut(CF_ID, Product_ID)
            Case "零售出库"
                SaleReport_ByCu.ShowDetail_RetailOut(CF_ID, Product_ID)
            Case "0公里"
                SaleReport_ByCu.ShowDetail_NGOut(CF_ID, Product_ID)
            Case "三包"
                SaleReport_ByCu.ShowDetail_WarrantIn(CF_ID, Product_ID)
            Case "其它"
                SaleReport_ByCu.ShowDetail_OtherOut(CF_ID, Product_ID)
            Case "本月结余"
                SaleReport_ByCu.ShowDetail_Inv(CF_ID, Product_ID)
            Case "合格结余"
                SaleReport_ByCu.ShowDetail_Inv_Good(CF_ID, Product_ID)
            Case "不合格结余"
                SaleReport_ByCu.ShowDetail_Inv_NotGood(CF_ID, Product_ID)
            Case "在途"
                SaleReport_ByCu.ShowDetail_OnWay(CF_ID, Product_ID)
            Case "结算上月结余"
                SaleReport_ByCu.ShowDetail_NotInvoicedLm(CF_ID, Product_ID)
            Case "结算本月入库"
                SaleReport_ByCu.ShowDetail_GoodOut_BackOut(CF_ID, Product_ID)
            ' Both "结算数量" and "金额" open the InvoicedQty detail, while the CF_ID handler matches
            ' only "金额".
            Case "结算数量", "金额"
                SaleReport_ByCu.ShowDetail_InvoicedQty(CF_ID, Product_ID)
            Case "本月退件"
                SaleReport_ByCu.ShowDetail_NotGoodIn(CF_ID, Product_ID)
            Case "结算本月结余"
                SaleReport_ByCu.ShowDetail_NotInvoiced(CF_ID, Product_ID)
            Case "应收款上月结余"
                ' As in the handler above, these columns pass only the customer ID, so every PS_ID
                ' row of one customer shows the same detail.
                SaleReport_ByCu.ShowDetail_NotPayLM(CF_ID)
            Case "本月票额"
                SaleReport_ByCu.ShowDetail_Invoiced(CF_ID)
            Case "转账"
                SaleReport_ByCu.ShowDetail_Cash(CF_ID)
            Case "承兑"
                SaleReport_ByCu.ShowDetail_Acceptance(CF_ID)
            Case "三包罚款"
                SaleReport_ByCu.ShowDetail_Warrant_Money(CF_ID)
            Case "应收款本月结余"
                SaleReport_ByCu.ShowDetail_NotPay(CF_ID)
            Case "累计入库"
                SaleReport_ByCu.ShowDetail_SetIn_Accu(CF_ID, Product_ID)
            Case "累计出库"
                SaleReport_ByCu.ShowDetail_SetOut_Accu(CF_ID, Product_ID)
            Case "累计出库金额"
                SaleReport_ByCu.ShowDetail_SetOut_Value_Accu(CF_ID)
            Case "累计结算数量"
                SaleReport_ByCu.ShowDetail_Invoiced_Accu(CF_ID, Product_ID)
            Case "累计结算金额汇总"
                SaleReport_ByCu.ShowDetail_Invoiced_Value_Accu(CF_ID)
            Case "累计回款"
                SaleReport_ByCu.ShowDetail_Pay_Accu(CF_ID)
            Case "累计三包"
                SaleReport_ByCu.ShowDetail_Punish_Accu(CF_ID)
            Case Else
                dgvRDetail.DataSource = Nothing
        End Select

    End Sub

#End Region

End Class
