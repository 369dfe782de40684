' Checks one row of the fgMR grid by comparing a summary quantity cell with the total of the
' detail records behind it, and calls SetDetailSumNotMatchStyle on that cell when the two differ
' by one unit or more. Each per-column method reads the row's CF_ID and PS_ID, finds its column by
' caption, fetches a detail DataTable through its own GetDetail_ function and sums one detail
' column with DataTable.Compute. CheckSum_ByMySelf sums rows of the grid's own DataSource that
' share the row's CF_ID instead of fetching details. No state is kept between calls, and the
' methods can run in any order.
Imports C1.Win.C1FlexGrid
Imports DataControl.DC
Imports System.Data.SqlClient
Imports SHB_Communication

Partial Public Class SaleReport_ByCF

#Region " Form variables "

#End Region

#Region " Form functions "     

#Region " CheckSum Functions "

    ''' <summary>
    ''' Checks the 上月结余 cell against the sum of 剩余数量 in the rows from GetDetail_InvLm; the other
    ''' per-column methods below follow this same template with their own column, fetch function and
    ''' summed field.
    ''' </summary>
    Private Sub CheckSum_InvLm(ByVal Ri As Integer)
        ' The row must hold non-null CF_ID and PS_ID values, because the grid value is converted
        ' to Integer here and a DBNull cannot convert.
        Dim cf_id As Integer = fgMR.Item(Ri, "CF_ID")
        Dim ps_id As Integer = fgMR.Item(Ri, "PS_ID")
        Dim Ci As Integer
        Dim dt As DataTable
        Dim flg As Boolean

        flg = False
        ' The column is found by its caption, so this text must match a column in fgMR exactly.
        Ci = fgMR.Cols.Item("上月结余").Index
        dt = GetDetail_InvLm(cf_id, ps_id)
        ' A null or zero cell with no detail rows counts as agreeing, so the cell is left unmarked
        ' and no sum is computed.
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            flg = True
            Return
        End If

        Dim dTotal1 As Decimal
        Dim dTotal2 As Decimal
        dTotal1 = Isnull(fgMR.Item(Ri, Ci), 0)
        ' An empty filter string makes Compute sum every detail row; the result goes through
        ' Isnull with 0 as its second argument before the comparison.
        dTotal2 = Isnull(dt.Compute("Sum(剩余数量)", ""), 0)
        ' The tolerance is one whole unit: a cell of 10 against a detail sum of 9.5 differs by 0.5
        ' and passes, while 10 against 8.7 differs by 1.3 and is marked.
        If Math.Abs(dTotal1 - dTotal2) >= 1 Then
            flg = False
        Else
            flg = True
            Return
        End If

        ' Execution only gets here when the difference was at least 1, so the cell at (Ri, Ci)
        ' always receives the mismatch style.
        If Not flg Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub

    ''' <summary>
    ''' Checks the 配套入库 cell against the sum of 数量 in the rows from GetDetail_GoodIn.
    ''' </summary>
    Private Sub CheckSum_SetIn(ByVal Ri As Integer)
        Dim cf_id As Integer = fgMR.Item(Ri, "CF_ID")
        Dim ps_id As Integer = fgMR.Item(Ri, "PS_ID")
        Dim Ci As Integer
        Dim dt As DataTable
        Dim flg As Boolean

        flg = False
        Ci = fgMR.Cols.Item("配套入库").Index
        dt = GetDetail_GoodIn(cf_id, ps_id)
        ' A zero cell whose detail table still has rows goes on to the comparison: details summing
        ' to 0 pass, details summing to 3 mark the cell.
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            flg = True
            Return
        End If

        Dim dTotal1 As Decimal
        Dim dTotal2 As Decimal
        dTotal1 = Isnull(fgMR.Item(Ri, Ci), 0)
        dTotal2 = Isnull(dt.Compute("Sum(数量)", ""), 0)
        If Math.Abs(dTotal1 - dTotal2) >= 1 Then
            flg = False
        Else
            flg = True
            Return
        End If

        If Not flg Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub

    ''' <summary>
    ''' Checks the 不合格入库 cell against the sum of 数量 in the rows from GetDetail_NotGoodIn.
    ''' </summary>
    Private Sub CheckSum_NGIn(ByVal Ri As Integer)
        Dim cf_id As Integer = fgMR.Item(Ri, "CF_ID")
        Dim ps_id As Integer = fgMR.Item(Ri, "PS_ID")
        Dim Ci As Integer
        Dim dt As DataTable
        Dim flg As Boolean

        flg = False
        Ci = fgMR.Cols.Item("不合格入库").Index
        dt = GetDetail_NotGoodIn(cf_id, ps_id)
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            flg = True
            Return
        End If

        Dim dTotal1 As Decimal
        Dim dTotal2 As Decimal
        dTotal1 = Isnull(fgMR.Item(Ri, Ci), 0)
        dTotal2 = Isnull(dt.Compute("Sum(数量)", ""), 0)
        If Math.Abs(dTotal1 - dTotal2) >= 1 Then
            flg = False
        Else
            flg = True
            Return
        End If

        If Not flg Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub

    ''' <summary>
    ''' Checks the 配套出库 cell against the sum of 数量 in the rows from GetDetail_GoodOut.
    ''' </summary>
    Private Sub CheckSum_SetOut(ByVal Ri As Integer)
        Dim cf_id As Integer = fgMR.Item(Ri, "CF_ID")
        Dim ps_id As Integer = fgMR.Item(Ri, "PS_ID")
        Dim Ci As Integer
        Dim dt As DataTable
        Dim flg As Boolean

        flg = False
        Ci = fgMR.Cols.Item("配套出库").Index
        dt = GetDetail_GoodOut(cf_id, ps_id)
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            flg = True
            Return
        End If

        Dim dTotal1 As Decimal
        Dim dTotal2 As Decimal
        dTotal1 = Isnull(fgMR.Item(Ri, Ci), 0)
        dTotal2 = Isnull(dt.Compute("Sum(数量)", ""), 0)
        If Math.Abs(dTotal1 - dTotal2) >= 1 Then
            flg = False
        Else
            flg = True
            Return
        End If

        If Not flg Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub

    ''' <summary>
    ''' Checks the 备品出库 cell against the sum of 数量 in the rows from GetDetail_BackOut.
    ''' </summary>
    Private Sub CheckSum_BackOut(ByVal Ri As Integer)
        Dim cf_id As Integer = fgMR.Item(Ri, "CF_ID")
        Dim ps_id As Integer = fgMR.Item(Ri, "PS_ID")
        Dim Ci As Integer
        Dim dt As DataTable
        Dim flg As Boolean

        flg = False
        Ci = fgMR.Cols.Item("备品出库").Index
        dt = GetDetail_BackOut(cf_id, ps_id)
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            flg = True
            Return
        End If

        Dim dTotal1 As Decimal
        Dim dTotal2 As Decimal
        dTotal1 = Isnull(fgMR.Item(Ri, Ci), 0)
        dTotal2 = Isnull(dt.Compute("Sum(数量)", ""), 0)
        If Math.Abs(dTotal1 - dTotal2) >= 1 Then
            flg = False
        Else
            flg = True
            Return
        End If

        If Not flg Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub

    ''' <summary>
    ''' Checks the 零售出库 cell against the sum of 数量 in the rows from GetDetail_RetailOut.
    ''' </summary>
    Private Sub CheckSum_RetailOut(ByVal Ri As Integer)
        Dim cf_id As Integer = fgMR.Item(Ri, "CF_ID")
        Dim ps_id As Integer = fgMR.Item(Ri, "PS_ID")
        Dim Ci As Integer
        Dim dt As DataTable
        Dim flg As Boolean

        flg = False
        Ci = fgMR.Cols.Item("零售出库").Index
        dt = GetDetail_RetailOut(cf_id, ps_id)
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            flg = True
            Return
        End If

        Dim dTotal1 As Decimal
        Dim dTotal2 As Decimal
        dTotal1 = Isnull(fgMR.Item(Ri, Ci), 0)
        dTotal2 = Isnull(dt.Compute("Sum(数量)", ""), 0)
        If Math.Abs(dTotal1 - dTotal2) >= 1 Then
            flg = False
        Else
            flg = True
            Return
        End If

        If Not flg Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub

    ''' <summary>
    ''' Checks the 0公里 cell against the sum of 数量 in the rows from GetDetail_NGOut.
    ''' </summary>
    Private Sub CheckSum_ZeroBack(ByVal Ri As Integer)
        Dim cf_id As Integer = fgMR.Item(Ri, "CF_ID")
        Dim ps_id As Integer = fgMR.Item(Ri, "PS_ID")
        Dim Ci As Integer
        Dim dt As DataTable
        Dim flg As Boolean

        flg = False
        Ci = fgMR.Cols.Item("0公里").Index
        dt = GetDetail_NGOut(cf_id, ps_id)
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            flg = True
            Return
        End If

        Dim dTotal1 As Decimal
        Dim dTotal2 As Decimal
        dTotal1 = Isnull(fgMR.Item(Ri, Ci), 0)
        dTotal2 = Isnull(dt.Compute("Sum(数量)", ""), 0)
        If Math.Abs(dTotal1 - dTotal2) >= 1 Then
            flg = False
        Else
            flg = True
            Return
        End If

        If Not flg Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub

    ''' <summary>
    ''' Checks the 三包 cell against the sum of 数量 in the rows from GetDetail_WarrantIn.
    ''' </summary>
    Private Sub CheckSum_WarrantIn(ByVal Ri As Integer)
        Dim cf_id As Integer = fgMR.Item(Ri, "CF_ID")
        Dim ps_id As Integer = fgMR.Item(Ri, "PS_ID")
        Dim Ci As Integer
        Dim dt As DataTable
        Dim flg As Boolean

        flg = False
        Ci = fgMR.Cols.Item("三包").Index
        dt = GetDetail_WarrantIn(cf_id, ps_id)
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            flg = True
            Return
        End If

        Dim dTotal1 As Decimal
        Dim dTotal2 As Decimal
        dTotal1 = Isnull(fgMR.Item(Ri, Ci), 0)
        dTotal2 = Isnull(dt.Compute("Sum(数量)", ""), 0)
        If Math.Abs(dTotal1 - dTotal2) >= 1 Then
            flg = False
        Else
            flg = True
            Return
        End If

        If Not flg Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub

    ''' <summary>
    ''' Checks the 其它 cell against the sum of 数量 in the rows from GetDetail_OtherOut.
    ''' </summary>
    Private Sub CheckSum_OtherOut(ByVal Ri As Integer)
        Dim cf_id As Integer = fgMR.Item(Ri, "CF_ID")
        Dim ps_id As Integer = fgMR.Item(Ri, "PS_ID")
        Dim Ci As Integer
        Dim dt As DataTable
        Dim flg As Boolean

        flg = False
        Ci = fgMR.Cols.Item("其它").Index
        dt = GetDetail_OtherOut(cf_id, ps_id)
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            flg = True
            Return
        End If

        Dim dTotal1 As Decimal
        Dim dTotal2 As Decimal
        dTotal1 = Isnull(fgMR.Item(Ri, Ci), 0)
        dTotal2 = Isnull(dt.Compute("Sum(数量)", ""), 0)
        If Math.Abs(dTotal1 - dTotal2) >= 1 Then
            flg = False
        Else
            flg = True
            Return
        End If

        If Not flg Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub

    ''' <summary>
    ''' Checks the 本月结余 cell against the sum of 剩余数量 from GetDetail_Inv_M, so it sums the same field
    ''' as the 上月结余 check but over a different detail set.
    ''' </summary>
    Private Sub CheckSum_Inv_M(ByVal Ri As Integer)
        Dim cf_id As Integer = fgMR.Item(Ri, "CF_ID")
        Dim ps_id As Integer = fgMR.Item(Ri, "PS_ID")
        Dim Ci As Integer
        Dim dt As DataTable
        Dim flg As Boolean

        flg = False
        Ci = fgMR.Cols.Item("本月结余").Index
        dt = GetDetail_Inv_M(cf_id, ps_id)
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            flg = True
            Return
        End If

        Dim dTotal1 As Decimal
        Dim dTotal2 As Decimal
        dTotal1 = Isnull(fgMR.Item(Ri, Ci), 0)
        dTotal2 = Isnull(dt.Compute("Sum(剩余数量)", ""), 0)
        If Math.Abs(dTotal1 - dTotal2) >= 1 Then
            flg = False
        Else
            flg = True
            Return
        End If

        If Not flg Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub

    ''' <summary>
    ''' Checks the 合格结余 cell against the sum of 剩余数量 in the rows from GetDetail_Inv_Good.
    ''' </summary>
    Private Sub CheckSum_Inv_Good(ByVal Ri As Integer)
        Dim cf_id As Integer = fgMR.Item(Ri, "CF_ID")
        Dim ps_id As Integer = fgMR.Item(Ri, "PS_ID")
        Dim Ci As Integer
        Dim dt As DataTable
        Dim flg As Boolean

        flg = False
        Ci = fgMR.Cols.Item("合格结余").Index
        dt = GetDetail_Inv_Good(cf_id, ps_id)
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            flg = True
            Return
        End If

        Dim dTotal1 As Decimal
        Dim dTotal2 As Decimal
        dTotal1 = Isnull(fgMR.Item(Ri, Ci), 0)
        dTotal2 = Isnull(dt.Compute("Sum(剩余数量)", ""), 0)
        If Math.Abs(dTotal1 - dTotal2) >= 1 Then
            flg = False
        Else
            flg = True
            Return
        End If

        If Not flg Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub


    ''' <summary>
    ''' Checks the 不合格结余 cell against the sum of 剩余数量 in the rows from GetDetail_Inv_NotGood.
    ''' </summary>
    Private Sub CheckSum_Inv_NotGood(ByVal Ri As Integer)
        Dim cf_id As Integer = fgMR.Item(Ri, "CF_ID")
        Dim ps_id As Integer = fgMR.Item(Ri, "PS_ID")
        Dim Ci As Integer
        Dim dt As DataTable
        Dim flg As Boolean

        flg = False
        Ci = fgMR.Cols.Item("不合格结余").Index
        dt = GetDetail_Inv_NotGood(cf_id, ps_id)
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            flg = True
            Return
        End If

        Dim dTotal1 As Decimal
        Dim dTotal2 As Decimal
        dTotal1 = Isnull(fgMR.Item(Ri, Ci), 0)
        dTotal2 = Isnull(dt.Compute("Sum(剩余数量)", ""), 0)
        If Math.Abs(dTotal1 - dTotal2) >= 1 Then
            flg = False
        Else
            flg = True
            Return
        End If

        If Not flg Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub

    ''' <summary>
    ''' Checks the 在途 cell against the sum of 在途数量 in the rows from GetDetail_Inv_Onway.
    ''' </summary>
    Private Sub CheckSum_Inv_Onway(ByVal Ri As Integer)
        Dim cf_id As Integer = fgMR.Item(Ri, "CF_ID")
        Dim ps_id As Integer = fgMR.Item(Ri, "PS_ID")
        Dim Ci As Integer
        Dim dt As DataTable
        Dim flg As Boolean

        flg = False
        Ci = fgMR.Cols.Item("在途").Index
        dt = GetDetail_Inv_Onway(cf_id, ps_id)
        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            flg = True
            Return
        End If

        Dim dTotal1 As Decimal
        Dim dTotal2 As Decimal
        dTotal1 = Isnull(fgMR.Item(Ri, Ci), 0)
        dTotal2 = Isnull(dt.Compute("Sum(在途数量)", ""), 0)
        If Math.Abs(dTotal1 - dTotal2) >= 1 Then
            flg = False
        Else
            flg = True
            Return
        End If

        If Not flg Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub

    'ColName为明细的本月数;DetailCol为明细中相应的列名
    Private Sub CheckSum_ByMySelf(ByVal Ri As Integer, ByVal ColName As String, ByVal DetailCol As String)
        ' Only CF_ID is read here, because the sum is grouped by CF_ID alone and PS_ID plays no
        ' part. Unlike the other checks, this one has no early exit for empty values: a null or
        ' zero cell is compared with the sum like any other value.
        Dim cf_id As Integer = fgMR.Item(Ri, "CF_ID")
        Dim Ci As Integer
        Dim dt As DataTable
        Dim flg As Boolean

        flg = False
        Ci = fgMR.Cols.Item(ColName).Index
        ' The grid's bound source is used directly as a DataTable, so the grid must be bound to
        ' one when this runs.
        dt = fgMR.DataSource
        Dim dTotal1 As Decimal
        Dim dTotal2 As Decimal
        dTotal1 = Isnull(fgMR.Item(Ri, Ci), 0)
        ' Square brackets let DetailCol contain characters that Compute would not accept in a bare
        ' column name. The CF_ID filter sums every source row with this row's CF_ID, this row
        ' included. With Ri's own value of 4 and another row of 6 under the same CF_ID, the sum is
        ' 10.
        dTotal2 = Isnull(dt.Compute("Sum([" & DetailCol & "])", "CF_ID=" & cf_id), 0)
        ' The same one-unit tolerance applies: a cell of 10 against a group sum of 10.6 passes,
        ' while 12 against 10 is marked.
        If Math.Abs(dTotal1 - dTotal2) >= 1 Then
            flg = False
        Else
            flg = True
            Return
        End If

        If Not flg Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub

#End Region

#End Region

End Class
