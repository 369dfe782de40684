' Reconciles figures in the report grid fgMR against detail data, one grid row and one column per
' call. Each CheckSum routine reads the row's CF_ID, and some also read PS_ID. It locates its
' target column by header text and obtains a DataTable, either from a GetDetail_ helper or from
' the grid's own DataSource. It then totals one column of that table with DataTable.Compute. When
' the grid value and the total differ by 1 or more, the cell goes to SetDetailSumNotMatchStyle;
' otherwise the routine returns without touching it. The routines never call one another and share
' only the grid and those helpers, so they can run in any order for any row.
Imports System

Imports C1.C1Excel
Imports C1.Win.C1FlexGrid
Imports C1.C1Excel.XLSheet
Imports C1.Win.C1Command
Imports System.Data.sqlclient
Imports DBConn
Imports DataControl


Partial Public Class SaleReport_ByCF


#Region "[Sub 部分]"

    ''''Sum check"
    Private Sub CheckSum_Inv_Value_Sum(ByVal Ri As Integer)
        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)
        Dim PS_ID As Integer = CType(fgMR(Ri, "PS_ID"), Integer)

        Dim Ci As Integer, thistable As DataTable

        Dim boolSubTotal As Boolean = False

        ' The target cell is found by header text, so the grid must contain a column titled
        ' exactly 库存金额汇总.
        Ci = fgMR.Cols("库存金额汇总").Index
        ' Unlike most checks here, the detail comes from the grid's own bound table rather than a
        ' GetDetail_ helper, so the total rolls up rows already shown in the report.
        thistable = fgMR.DataSource

        Dim DgColSum As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        ' The filter is built from the row's CF_ID, e.g. CF_ID 12 gives "CF_ID=12", so 库存金额(75%)
        ' is added over every table row carrying that CF_ID.
        Dim DtColSum As Decimal = DC.Isnull(thistable.Compute("Sum([库存金额(75%)])", "CF_ID=" & CF_ID), 0)

        ' A gap under 1 counts as a match, so small decimal differences pass: a cell of 100.40
        ' against a total of 100.00 (gap 0.40) passes, while 100 against 101.20 (gap 1.20) is
        ' flagged. Every check in this file uses this tolerance.
        If Math.Abs(DgColSum - DtColSum) >= 1 Then
            '数值不匹配
            boolSubTotal = False
        Else
            '数值匹配
            boolSubTotal = True
            ' On a match the routine leaves at once, so nothing here removes a highlight set by an
            ' earlier call.
            Exit Sub
        End If

        ' Both row and column indexes are passed so that the exact disagreeing cell is marked, not
        ' the whole row.
        If boolSubTotal = False Then
            ' 设置背景颜色
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

    ''' <summary>
    ''' Compares the 结算上月结余 cell with the 未开票数 total of the table GetDetail_NotInvoicedLM returns
    ''' for this row's CF_ID and PS_ID.
    ''' </summary>
    Private Sub CheckSum_Not_Invo_Lm(ByVal Ri As Integer)

        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)
        Dim PS_ID As Integer = CType(fgMR(Ri, "PS_ID"), Integer)

        Dim Ci As Integer, thistable As DataTable

        Dim boolSubTotal As Boolean = False
        Ci = fgMR.Cols("结算上月结余").Index

        thistable = GetDetail_NotInvoicedLM(CF_ID, PS_ID)

        ' There is nothing to reconcile when the cell is empty or zero and no detail rows exist.
        ' OrElse keeps Rows from being read on a Nothing table and keeps DBNull out of the
        ' comparison with 0. A zero cell with detail rows present still goes on to the comparison.
        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (thistable Is Nothing OrElse thistable.Rows.Count = 0) Then
            boolSubTotal = True
            Exit Sub
        End If

        Dim DgColSum As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        ' The empty filter totals every row of the returned table, so which rows count is decided
        ' entirely by GetDetail_NotInvoicedLM.
        Dim DtColSum As Decimal = DC.Isnull(thistable.Compute("Sum(未开票数)", ""), 0)

        If Math.Abs(DgColSum - DtColSum) >= 1 Then
            '数值不匹配
            boolSubTotal = False
        Else
            '数值匹配
            boolSubTotal = True
            Exit Sub
        End If

        If boolSubTotal = False Then
            ' 设置背景颜色
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

    ''' <summary>
    ''' Checks 结算本月入库 against the 数量 total from GetDetail_GoodOut_BackOut for the row's CF_ID and
    ''' PS_ID.
    ''' </summary>
    Private Sub CheckSum_Invo_In(ByVal Ri As Integer)
        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)
        Dim PS_ID As Integer = CType(fgMR(Ri, "PS_ID"), Integer)

        Dim Ci As Integer, thistable As DataTable
        Dim boolSubTotal As Boolean = False
        Ci = fgMR.Cols("结算本月入库").Index

        thistable = GetDetail_GoodOut_BackOut(CF_ID, PS_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (thistable Is Nothing OrElse thistable.Rows.Count = 0) Then
            boolSubTotal = True
            Exit Sub
        End If

        Dim DgColSum As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        ' CheckSum_Return also totals a column named 数量, but over the table from
        ' GetDetail_NotGoodIn.
        Dim DtColSum As Decimal = DC.Isnull(thistable.Compute("Sum(数量)", ""), 0)

        If Math.Abs(DgColSum - DtColSum) >= 1 Then
            '数值不匹配
            boolSubTotal = False
        Else
            '数值匹配
            boolSubTotal = True
            Exit Sub
        End If

        If boolSubTotal = False Then
            ' 设置背景颜色
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
    ''' <summary>
    ''' Checks 结算数量 against the 开票数量 total of GetDetail_InvoicedQty. CheckSum_Invo_Value calls the
    ''' same helper separately and totals 含税金额, so the helper runs once per check.
    ''' </summary>
    Private Sub CheckSum_Invo_Qty(ByVal Ri As Integer)
        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)
        Dim PS_ID As Integer = CType(fgMR(Ri, "PS_ID"), Integer)

        Dim Ci As Integer, thistable As DataTable
        Dim boolSubTotal As Boolean = False
        Ci = fgMR.Cols("结算数量").Index

        thistable = GetDetail_InvoicedQty(CF_ID, PS_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (thistable Is Nothing OrElse thistable.Rows.Count = 0) Then
            boolSubTotal = True
            Exit Sub
        End If

        Dim DgColSum As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        Dim DtColSum As Decimal = DC.Isnull(thistable.Compute("Sum(开票数量)", ""), 0)

        If Math.Abs(DgColSum - DtColSum) >= 1 Then
            '数值不匹配
            boolSubTotal = False
        Else
            '数值匹配
            boolSubTotal = True
            Exit Sub
        End If

        If boolSubTotal = False Then
            ' 设置背景颜色
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

    ''' <summary>
    ''' Checks the 金额 cell against the 含税金额 total of the same GetDetail_InvoicedQty detail used for
    ''' the quantity check.
    ''' </summary>
    Private Sub CheckSum_Invo_Value(ByVal Ri As Integer)
        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)
        Dim PS_ID As Integer = CType(fgMR(Ri, "PS_ID"), Integer)

        Dim Ci As Integer, thistable As DataTable
        Dim boolSubTotal As Boolean = False
        Ci = fgMR.Cols("金额").Index

        thistable = GetDetail_InvoicedQty(CF_ID, PS_ID)

        ' A zero 金额 cell with an empty detail table returns here. A zero cell whose detail rows
        ' total 50 proceeds and is flagged, since the gap of 50 is at least 1.
        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (thistable Is Nothing OrElse thistable.Rows.Count = 0) Then
            boolSubTotal = True
            Exit Sub
        End If

        Dim DgColSum As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        Dim DtColSum As Decimal = DC.Isnull(thistable.Compute("Sum(含税金额)", ""), 0)

        If Math.Abs(DgColSum - DtColSum) >= 1 Then
            '数值不匹配
            boolSubTotal = False
        Else
            '数值匹配
            boolSubTotal = True
            Exit Sub
        End If

        If boolSubTotal = False Then
            ' 设置背景颜色
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

    ''' <summary>
    ''' Checks 本月退件 against the 数量 total of GetDetail_NotGoodIn for this CF_ID and PS_ID.
    ''' </summary>
    Private Sub CheckSum_Return(ByVal Ri As Integer)
        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)
        Dim PS_ID As Integer = CType(fgMR(Ri, "PS_ID"), Integer)

        Dim Ci As Integer, thistable As DataTable
        Dim boolSubTotal As Boolean = False
        Ci = fgMR.Cols("本月退件").Index

        thistable = GetDetail_NotGoodIn(CF_ID, PS_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (thistable Is Nothing OrElse thistable.Rows.Count = 0) Then
            boolSubTotal = True
            Exit Sub
        End If

        Dim DgColSum As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        Dim DtColSum As Decimal = DC.Isnull(thistable.Compute("Sum(数量)", ""), 0)

        If Math.Abs(DgColSum - DtColSum) >= 1 Then
            '数值不匹配
            boolSubTotal = False
        Else
            '数值匹配
            boolSubTotal = True
            Exit Sub
        End If

        If boolSubTotal = False Then
            ' 设置背景颜色
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
    ''' <summary>
    ''' Counterpart of CheckSum_Not_Invo_Lm: it totals the same 未开票数 column, but the cell is 结算本月结余
    ''' and the detail comes from GetDetail_NotInvoiced.
    ''' </summary>
    Private Sub CheckSum_Not_Invo_M(ByVal Ri As Integer)

        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)
        Dim PS_ID As Integer = CType(fgMR(Ri, "PS_ID"), Integer)

        Dim Ci As Integer, thistable As DataTable

        Dim boolSubTotal As Boolean = False
        Ci = fgMR.Cols("结算本月结余").Index

        thistable = GetDetail_NotInvoiced(CF_ID, PS_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (thistable Is Nothing OrElse thistable.Rows.Count = 0) Then
            boolSubTotal = True
            Exit Sub
        End If

        Dim DgColSum As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        Dim DtColSum As Decimal = DC.Isnull(thistable.Compute("Sum(未开票数)", ""), 0)

        If Math.Abs(DgColSum - DtColSum) >= 1 Then
            '数值不匹配
            boolSubTotal = False
        Else
            '数值匹配
            boolSubTotal = True
            Exit Sub
        End If

        If boolSubTotal = False Then
            ' 设置背景颜色
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
    ''' <summary>
    ''' Checks the sum_ not_ invo_ value_ sum.
    ''' </summary>
    ''' <param name="Ri">The ri.</param>
    Private Sub CheckSum_Not_Invo_Value_Sum(ByVal Ri As Integer)
        ' Like CheckSum_Inv_Value_Sum, this totals rows of the grid's own table that share the
        ' CF_ID. It has no empty-data shortcut, so every call reaches the comparison.
        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)
        Dim PS_ID As Integer = CType(fgMR(Ri, "PS_ID"), Integer)

        Dim Ci As Integer, thistable As DataTable

        Dim boolSubTotal As Boolean = False

        Ci = fgMR.Cols("结余金额汇总").Index
        ' CType requires the grid to be bound to a DataTable; any other DataSource type raises
        ' InvalidCastException here.
        thistable = CType(fgMR.DataSource, DataTable)

        Dim DgColSum As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        ' Totals 结余金额 over all rows with the same CF_ID; a row whose CF_ID is 7 gives the filter
        ' "CF_ID=7".
        Dim DtColSum As Decimal = DC.Isnull(thistable.Compute("Sum(结余金额)", "CF_ID=" & CF_ID), 0)

        If Math.Abs(DgColSum - DtColSum) >= 1 Then
            '数值不匹配
            boolSubTotal = False
        Else
            '数值匹配
            boolSubTotal = True
            Exit Sub
        End If

        If boolSubTotal = False Then
            ' 设置背景颜色
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub


    ''' <summary>
    ''' Checks the sum_ pay left_ lm.
    ''' </summary>
    ''' <param name="Ri">The ri.</param>
    Private Sub CheckSum_PayLeft_LM(ByVal Ri As Integer)
        ' This and the checks below key on CF_ID alone. PS_ID is never read, and each helper
        ' receives only the CF_ID.
        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)

        Dim Ci As Integer, thistable As DataTable
        Dim boolSubTotal As Boolean = False
        Ci = fgMR.Cols("应收款上月结余").Index


        thistable = GetDetail_NotPayLM(CF_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (thistable Is Nothing OrElse thistable.Rows.Count = 0) Then
            boolSubTotal = True
            Exit Sub
        End If

        Dim DgColSum As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        ' CheckSum_PayLeft_M also sums a column named 未支付金额, but against 应收款本月结余 and over
        ' GetDetail_NotPay.
        Dim DtColSum As Decimal = DC.Isnull(thistable.Compute("Sum(未支付金额)", ""), 0)

        If Math.Abs(DgColSum - DtColSum) >= 1 Then
            '数值不匹配
            boolSubTotal = False
        Else
            '数值匹配
            boolSubTotal = True
            Exit Sub
        End If

        If boolSubTotal = False Then
            ' 设置背景颜色
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

    ''' <summary>
    ''' Checks the sum_ inv_ value.
    ''' </summary>
    ''' <param name="Ri">The ri.</param>
    Private Sub CheckSum_Inv_Value(ByVal Ri As Integer)
        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)

        Dim Ci As Integer, thistable As DataTable
        Dim boolSubTotal As Boolean = False
        ' Compares 本月票额 with the 金额 total of the table GetDetail_Invoiced returns for this CF_ID.
        Ci = fgMR.Cols("本月票额").Index


        thistable = GetDetail_Invoiced(CF_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (thistable Is Nothing OrElse thistable.Rows.Count = 0) Then
            boolSubTotal = True
            Exit Sub
        End If

        Dim DgColSum As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        Dim DtColSum As Decimal = DC.Isnull(thistable.Compute("Sum(金额)", ""), 0)

        If Math.Abs(DgColSum - DtColSum) >= 1 Then
            '数值不匹配
            boolSubTotal = False
        Else
            '数值匹配
            boolSubTotal = True
            Exit Sub
        End If

        If boolSubTotal = False Then
            ' 设置背景颜色
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
    ''' <summary>
    ''' Checks the sum_ pay_ cash.
    ''' </summary>
    ''' <param name="Ri">The ri.</param>
    Private Sub CheckSum_Pay_Cash(ByVal Ri As Integer)
        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)

        Dim Ci As Integer, thistable As DataTable
        Dim boolSubTotal As Boolean = False
        ' The pairing of the 转账 column with GetDetail_Cash is fixed here, so moving either side
        ' means changing both this index and the helper call.
        Ci = fgMR.Cols("转账").Index


        thistable = GetDetail_Cash(CF_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (thistable Is Nothing OrElse thistable.Rows.Count = 0) Then
            boolSubTotal = True
            Exit Sub
        End If

        Dim DgColSum As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        Dim DtColSum As Decimal = DC.Isnull(thistable.Compute("Sum(金额)", ""), 0)

        If Math.Abs(DgColSum - DtColSum) >= 1 Then
            '数值不匹配
            boolSubTotal = False
        Else
            '数值匹配
            boolSubTotal = True
            Exit Sub
        End If

        If boolSubTotal = False Then
            ' 设置背景颜色
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub


    ''' <summary>
    ''' Checks the sum_ pay_ acceptance.
    ''' </summary>
    ''' <param name="Ri">The ri.</param>
    Private Sub CheckSum_Pay_Acceptance(ByVal Ri As Integer)
        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)

        Dim Ci As Integer, thistable As DataTable
        Dim boolSubTotal As Boolean = False
        ' Checks the 承兑 cell against the 金额 total from GetDetail_Acceptance.
        Ci = fgMR.Cols("承兑").Index


        thistable = GetDetail_Acceptance(CF_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (thistable Is Nothing OrElse thistable.Rows.Count = 0) Then
            boolSubTotal = True
            Exit Sub
        End If

        Dim DgColSum As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        Dim DtColSum As Decimal = DC.Isnull(thistable.Compute("Sum(金额)", ""), 0)

        If Math.Abs(DgColSum - DtColSum) >= 1 Then
            '数值不匹配
            boolSubTotal = False
        Else
            '数值匹配
            boolSubTotal = True
            Exit Sub
        End If

        If boolSubTotal = False Then
            ' 设置背景颜色
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

    ''' <summary>
    ''' Checks the sum_ pay_ punish.
    ''' </summary>
    ''' <param name="Ri">The ri.</param>
    Private Sub CheckSum_Pay_Punish(ByVal Ri As Integer)
        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)

        Dim Ci As Integer, thistable As DataTable
        Dim boolSubTotal As Boolean = False
        ' Checks the 三包罚款 cell against the 金额 total from GetDetail_Warrant_Money. The 转账, 承兑 and
        ' 三包罚款 checks all sum a column named 金额, each over a different helper's table.
        Ci = fgMR.Cols("三包罚款").Index


        thistable = GetDetail_Warrant_Money(CF_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (thistable Is Nothing OrElse thistable.Rows.Count = 0) Then
            boolSubTotal = True
            Exit Sub
        End If

        Dim DgColSum As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        Dim DtColSum As Decimal = DC.Isnull(thistable.Compute("Sum(金额)", ""), 0)

        ' Math.Abs makes the tolerance symmetric: a cell of 300 against a detail total of 298.5
        ' (gap 1.5) is flagged, just as 298.5 against 300 would be.
        If Math.Abs(DgColSum - DtColSum) >= 1 Then
            '数值不匹配
            boolSubTotal = False
        Else
            '数值匹配
            boolSubTotal = True
            Exit Sub
        End If

        If boolSubTotal = False Then
            ' 设置背景颜色
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

    ''' <summary>
    ''' Checks the sum_ pay left_ m.
    ''' </summary>
    ''' <param name="Ri">The ri.</param>
    Private Sub CheckSum_PayLeft_M(ByVal Ri As Integer)
        Dim CF_ID As Integer = CType(fgMR(Ri, "CF_ID"), Integer)

        Dim Ci As Integer, thistable As DataTable
        Dim boolSubTotal As Boolean = False
        ' 应收款本月结余 is checked against the 未支付金额 total of the table GetDetail_NotPay returns for
        ' this CF_ID.
        Ci = fgMR.Cols("应收款本月结余").Index


        thistable = GetDetail_NotPay(CF_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (thistable Is Nothing OrElse thistable.Rows.Count = 0) Then
            boolSubTotal = True
            Exit Sub
        End If

        Dim DgColSum As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        Dim DtColSum As Decimal = DC.Isnull(thistable.Compute("Sum(未支付金额)", ""), 0)

        If Math.Abs(DgColSum - DtColSum) >= 1 Then
            '数值不匹配
            boolSubTotal = False
        Else
            '数值匹配
            boolSubTotal = True
            Exit Sub
        End If

        ' These Subs return no value, so a mismatch surfaces only through what
        ' SetDetailSumNotMatchStyle does to the cell.
        If boolSubTotal = False Then
            ' 设置背景颜色
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
#End Region

End Class
