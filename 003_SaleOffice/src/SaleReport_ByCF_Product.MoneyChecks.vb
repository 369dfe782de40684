' Checks, one summary row at a time, that figures shown in fgMR agree with the records they
' summarise, and marks any cell that does not. Each CheckSum_ method takes a row index, reads that
' row's CF_ID (plus Product_ID for the per-product checks), finds one target column by name, and
' gets comparison rows either from a GetDetail_ method or from fgMR.DataSource filtered to the
' same CF_ID. It totals one column of those rows with DataTable.Compute and compares the total
' with the cell. A difference of 1 or more sends the row and column to SetDetailSumNotMatchStyle;
' res is local, so that call is the only outcome.
Partial Public Class SaleReport_ByCF_Product

#Region "CheckSum 平衡检测"

#Region "结算关系"
#Region "结算检测"

    ''' <summary>
    ''' Compares the row's "金额" cell with the "含税金额" total of the rows GetDetail_InvoicedQty returns
    ''' for this row's CF_ID and Product_ID.
    ''' </summary>
    Private Sub CheckSum_Invo_Value(ByVal Ri As Integer)
        ' Both keys narrow the detail query, so this check is per product. A DBNull in either cell
        ' cannot be converted to Integer and raises an exception.
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim Product_ID As Integer = fgMR.Item(Ri, "Product_ID")

        Dim Ci As Integer


        Dim DTDetail As DataTable

        Dim res As Boolean = False

        ' The column is found by its name, and Ci is also the cell that gets the mismatch style.
        Ci = fgMR.Cols("金额").Index

        ' The detail is fetched before the empty test below, so the query runs for every row
        ' checked, even when the cell is empty.
        DTDetail = GetDetail_InvoicedQty(CF_ID, Product_ID)

        ' Both sides of And are evaluated. The exit happens only when the cell is DBNull or zero
        ' and the detail is absent or has no rows. A zero cell with detail rows still reaches the
        ' comparison, so cell 0 against a detail total of 5 gets marked.
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (DTDetail Is Nothing OrElse DTDetail.Rows.Count = 0) Then
            res = True
            Exit Sub
        End If

        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        ' Sum(含税金额) totals that column across every row of the detail table.
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail.Compute("Sum(含税金额)", ""), 0)

        ' The tolerance is strictly below 1. Cell 100.50 against a detail total of 101.20 differs
        ' by 0.70 and passes. Cell 100 against 101.00 differs by exactly 1 and is marked.
        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If


        ' Because a match leaves through Exit Sub above, this call is reached only for a
        ' difference of 1 or more.
        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

#End Region
#End Region

#Region "退件关系"
#Region "退件检测"

    ''' <summary>
    ''' Same pattern as the invoiced-value check, applied to quantities: the "本月退件" cell against the
    ''' "数量" total from GetDetail_NotGoodIn for this CF_ID and Product_ID.
    ''' </summary>
    Private Sub CheckSum_Return(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim Product_ID As Integer = fgMR.Item(Ri, "Product_ID")

        Dim Ci As Integer


        Dim DTDetail As DataTable

        Dim res As Boolean = False

        Ci = fgMR.Cols("本月退件").Index
        DTDetail = GetDetail_NotGoodIn(CF_ID, Product_ID)

        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (DTDetail Is Nothing OrElse DTDetail.Rows.Count = 0) Then
            res = True
            Exit Sub
        End If

        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        ' When both values are whole-number counts, a difference under 1 can only be 0, so the
        ' check amounts to exact equality.
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail.Compute("Sum(数量)", ""), 0)

        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If


        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

#End Region
#End Region

#Region "未开票关系"
#Region "未开票"
    ''' <summary>
    ''' Checks the "结算本月结余" cell against the "未开票数" total of the GetDetail_NotInvoiced rows for the
    ''' same CF_ID and Product_ID.
    ''' </summary>
    Private Sub CheckSum_Not_Invo_M(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim Product_ID As Integer = fgMR.Item(Ri, "Product_ID")

        Dim Ci As Integer


        Dim DTDetail As DataTable

        Dim res As Boolean = False

        Ci = fgMR.Cols("结算本月结余").Index

        DTDetail = GetDetail_NotInvoiced(CF_ID, Product_ID)

        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (DTDetail Is Nothing OrElse DTDetail.Rows.Count = 0) Then
            res = True
            Exit Sub
        End If

        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail.Compute("Sum(未开票数)", ""), 0)

        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If


        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
#Region "未开票关系累计"
    ''' <summary>
    ''' Runs no detail query. It totals "结余金额" over fgMR's own bound rows that share this row's
    ''' CF_ID and compares that with the row's "结余金额汇总" cell. There is no empty-data exit, so the
    ''' comparison always runs.
    ''' </summary>
    Private Sub CheckSum_Not_Invo_Value_Sum(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim Product_ID As Integer = fgMR.Item(Ri, "Product_ID")

        Dim Ci As Integer


        Dim DTDetail As DataTable

        Dim res As Boolean = False

        Ci = fgMR.Cols("结余金额汇总").Index

        ' fgMR.DataSource must hold a DataTable for this assignment, and the total is taken from
        ' that table's rows.
        DTDetail = fgMR.DataSource

        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        ' The filter is built by joining text to the integer: CF_ID 12 gives "CF_ID=12". Three
        ' such rows holding 10, 20 and 30 give 60, and the 结余金额汇总 cell must be within 1 of that.
        ' The row being checked is one of the rows summed.
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail.Compute("Sum(结余金额)", "CF_ID=" & CF_ID), 0)

        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If


        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
#End Region

#End Region


    ''' <summary>
    ''' Keyed by CF_ID only, so Product_ID is not read. Every row with the same CF_ID is compared
    ''' against the same "未支付金额" total from GetDetail_NotPayLM.
    ''' </summary>
    Private Sub CheckSum_PayLeft_LM(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim Ci As Integer


        Dim DTDetail As DataTable

        Dim res As Boolean = False

        Ci = fgMR.Cols("应收款上月结余").Index
        DTDetail = GetDetail_NotPayLM(CF_ID)

        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (DTDetail Is Nothing OrElse DTDetail.Rows.Count = 0) Then
            res = True
            Exit Sub
        End If

        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail.Compute("Sum(未支付金额)", ""), 0)

        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If


        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

#End Region

#Region "出库关系"

#Region "本月票额"
    ''' <summary>
    ''' Keyed by CF_ID only: "本月票额" is compared with the "金额" total from GetDetail_Invoiced.
    ''' </summary>
    Private Sub CheckSum_Inv_Value(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim Ci As Integer


        Dim DTDetail As DataTable

        Dim res As Boolean = False

        Ci = fgMR.Cols("本月票额").Index
        DTDetail = GetDetail_Invoiced(CF_ID)

        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (DTDetail Is Nothing OrElse DTDetail.Rows.Count = 0) Then
            res = True
            Exit Sub
        End If

        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail.Compute("Sum(金额)", ""), 0)

        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If


        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
#End Region

#Region "转账"
    ''' <summary>
    ''' The 转账, 承兑 and 三包罚款 checks differ only in target column and detail source. Each sums that
    ''' source's "金额" column for the CF_ID, here from GetDetail_Cash.
    ''' </summary>
    Private Sub CheckSum_Pay_Cash(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim Ci As Integer


        Dim DTDetail As DataTable

        Dim res As Boolean = False

        Ci = fgMR.Cols("转账").Index
        DTDetail = GetDetail_Cash(CF_ID)

        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (DTDetail Is Nothing OrElse DTDetail.Rows.Count = 0) Then
            res = True
            Exit Sub
        End If

        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail.Compute("Sum(金额)", ""), 0)

        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If


        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
#End Region

#Region "承兑"
    ''' <summary>
    ''' The detail comes from GetDetail_Acceptance. The guard, tolerance and marking are the same as
    ''' in the 转账 check.
    ''' </summary>
    Private Sub CheckSum_Pay_Acceptance(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim Ci As Integer


        Dim DTDetail As DataTable

        Dim res As Boolean = False

        Ci = fgMR.Cols("承兑").Index
        DTDetail = GetDetail_Acceptance(CF_ID)

        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (DTDetail Is Nothing OrElse DTDetail.Rows.Count = 0) Then
            res = True
            Exit Sub
        End If

        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail.Compute("Sum(金额)", ""), 0)

        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If


        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
#End Region

#Region "三包罚款"
    ''' <summary>
    ''' The detail comes from GetDetail_Warrant_Money. Like the other CF_ID-only checks, each row
    ''' sharing a CF_ID gets the same detail total.
    ''' </summary>
    Private Sub CheckSum_Pay_Punish(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim Ci As Integer


        Dim DTDetail As DataTable

        Dim res As Boolean = False

        Ci = fgMR.Cols("三包罚款").Index
        DTDetail = GetDetail_Warrant_Money(CF_ID)

        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (DTDetail Is Nothing OrElse DTDetail.Rows.Count = 0) Then
            res = True
            Exit Sub
        End If

        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail.Compute("Sum(金额)", ""), 0)

        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If


        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
#End Region

#Region "未支付金额"
    ''' <summary>
    ''' The current-month counterpart of CheckSum_PayLeft_LM. "应收款本月结余" is checked against "未支付金额"
    ''' from GetDetail_NotPay instead of GetDetail_NotPayLM.
    ''' </summary>
    Private Sub CheckSum_PayLeft_M(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim Ci As Integer


        Dim DTDetail As DataTable

        Dim res As Boolean = False

        Ci = fgMR.Cols("应收款本月结余").Index
        DTDetail = GetDetail_NotPay(CF_ID)

        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (DTDetail Is Nothing OrElse DTDetail.Rows.Count = 0) Then
            res = True
            Exit Sub
        End If

        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail.Compute("Sum(未支付金额)", ""), 0)

        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If


        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
#End Region

#End Region

#Region "移仓单关系"

#Region "累计入库"
    ''' <summary>
    ''' A per-product quantity check: "累计入库" against the "数量" total of GetDetail_SetIn_Accu for this
    ''' CF_ID and Product_ID.
    ''' </summary>
    Private Sub CheckSum_Accu_SetIn(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim Product_ID As Integer = fgMR.Item(Ri, "Product_ID")

        Dim Ci As Integer


        Dim DTDetail As DataTable

        Dim res As Boolean = False

        Ci = fgMR.Cols("累计入库").Index


        DTDetail = GetDetail_SetIn_Accu(CF_ID, Product_ID)

        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (DTDetail Is Nothing OrElse DTDetail.Rows.Count = 0) Then
            res = True
            Exit Sub
        End If

        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail.Compute("Sum(数量)", ""), 0)

        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If


        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
#End Region

#Region "累计出库"
    ''' <summary>
    ''' The mirror of the 累计入库 check, using "累计出库" and GetDetail_SetOut_Accu.
    ''' </summary>
    Private Sub CheckSum_Accu_SetOut(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim Product_ID As Integer = fgMR.Item(Ri, "Product_ID")

        Dim Ci As Integer


        Dim DTDetail As DataTable

        Dim res As Boolean = False

        Ci = fgMR.Cols("累计出库").Index


        DTDetail = GetDetail_SetOut_Accu(CF_ID, Product_ID)

        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (DTDetail Is Nothing OrElse DTDetail.Rows.Count = 0) Then
            res = True
            Exit Sub
        End If

        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail.Compute("Sum(数量)", ""), 0)

        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If


        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
#End Region

#End Region

#Region "累计的价格"
#Region "本月出库金额汇总"
    ''' <summary>
    ''' Like CheckSum_Not_Invo_Value_Sum, it totals a column of fgMR's own data ("本月出库金额") over rows
    ''' with this CF_ID and compares it with the row's "本月出库金额汇总" cell. There is no early exit.
    ''' </summary>
    Private Sub CheckSum_Inv_Out_Value_Sum(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim Ci As Integer


        Dim res As Boolean = False

        Ci = fgMR.Cols("本月出库金额汇总").Index
        Dim DTDetail1 As DataTable = fgMR.DataSource
        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        ' Every row with the same CF_ID is summed, including the one being checked.
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail1.Compute("Sum(本月出库金额)", "CF_ID=" & CF_ID), 0)

        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If
        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub
#End Region

#Region "累计出库金额"
    ''' <summary>
    ''' Keyed by CF_ID: "累计出库金额" is compared with the "金额" total from GetDetail_SetOut_Value_Accu.
    ''' This method has no empty-data exit, so the comparison runs every time; cell 0 against a
    ''' detail total of 0.4 passes.
    ''' </summary>
    Private Sub CheckSum_Accu_Inv_Out_Value_Sum(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim Ci As Integer


        Dim DTDetail As DataTable

        Dim res As Boolean = False

        Ci = fgMR.Cols("累计出库金额").Index
        DTDetail = GetDetail_SetOut_Value_Accu(CF_ID)

        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail.Compute("Sum(金额)", ""), 0)

        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If


        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
#End Region

#End Region

#Region "累计结算关系"

#Region "累计结算数量"
    ''' <summary>
    ''' A per-product check: "累计结算数量" against the "开票数量" total from GetDetail_Invoiced_Accu. Like
    ''' the accumulated checks that follow, it has no empty-data exit.
    ''' </summary>
    Private Sub CheckSum_Accu_Invo_Qty(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim Product_ID As Integer = fgMR.Item(Ri, "Product_ID")

        Dim Ci As Integer


        Dim DTDetail As DataTable

        Dim res As Boolean = False

        Ci = fgMR.Cols("累计结算数量").Index
        DTDetail = GetDetail_Invoiced_Accu(CF_ID, Product_ID)

        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail.Compute("Sum(开票数量)", ""), 0)

        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If


        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
#End Region

#Region "累计结算金额"
    ''' <summary>
    ''' CheckSum_Invo_Value sums the same "含税金额" column per product. Here the key is CF_ID alone,
    ''' and the target is "累计结算金额汇总" from GetDetail_Invoiced_Value_Accu.
    ''' </summary>
    Private Sub CheckSum_Accu_Invo_Value(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim Ci As Integer


        Dim DTDetail As DataTable

        Dim res As Boolean = False

        Ci = fgMR.Cols("累计结算金额汇总").Index
        DTDetail = GetDetail_Invoiced_Value_Accu(CF_ID)

        Dim ColSum1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, Ci), 0)
        Dim ColSum2 As Decimal = DataControl.DC.Isnull(DTDetail.Compute("Sum(含税金额)", ""), 0)

        If Math.Abs((ColSum1 - ColSum2)) >= 1 Then
            res = False
        Else
            res = True
            Exit Sub
        End If


        If res = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
#End Region

#End Region

#End Region

End Class
