' Checks each total shown in the master grid fgMR against the detail rows behind it, one grid cell
' per call. Each CheckSum_ method takes a grid row index and reads that row's CF_ID (and usually
' Product_ID). It finds one column by its header name and gets a detail DataTable, either from a
' GetDetail_ method or from the grid's own bound table. It then adds up one detail column with
' DataTable.Compute. If the cell and that sum differ by 1 or more, the cell goes to
' SetDetailSumNotMatchStyle; otherwise the grid is left as it is, and none of these methods calls
' another.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util
Imports DataControl
Partial Public Class SaleReport_ByCF_Product

#Region "CheckSum_BackOut"
    ''' <summary>
    ''' Checks the 备品出库 cell of grid row Ri against the 数量 total of the rows returned by
    ''' GetDetail_BackOut for the same CF_ID and Product_ID. This method is the model for the
    ''' fixed-column checks below, which differ only in column name, detail source and summed field.
    ''' </summary>
    Private Sub CheckSum_BackOut(ByVal Ri As Integer)

        ' Both keys come from row Ri and pick the detail rows, so Ri must be a data row whose
        ' CF_ID and Product_ID cells hold whole numbers.
        Dim iCF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim iProduct_ID As Integer = fgMR.Item(Ri, "Product_ID")
        Dim iCol As Integer
        Dim fgDetail As DataTable
        Dim bAllSum As Boolean = False

        ' The column is found by header text each time, so renaming the grid column breaks this
        ' lookup.
        iCol = fgMR.Cols("备品出库").Index
        fgDetail = GetDetail_BackOut(iCF_ID, iProduct_ID)
        ' Skipping happens only when both sides are empty: the cell is DBNull or 0, and the detail
        ' table is Nothing or has no rows. Because And evaluates both operands, a blank cell with
        ' detail rows still goes on to the comparison. For example, a blank cell against a detail
        ' sum of 3 gives a difference of 3 and is marked.
        If (IsDBNull(fgMR.Item(Ri, iCol)) OrElse fgMR.Item(Ri, iCol) = 0) And (fgDetail Is Nothing OrElse fgDetail.Rows.Count = 0) Then
            bAllSum = True
            Exit Sub
        End If
        Dim dSum_M As Decimal
        Dim dSum_D As Decimal
        ' DBNull cells and an empty Compute result go through DC.Isnull with 0, so a missing value
        ' counts as zero in the subtraction.
        dSum_M = DC.Isnull(fgMR.Item(Ri, iCol), 0)
        dSum_D = DC.Isnull(fgDetail.Compute("Sum(数量)", ""), 0)
        ' Differences under 1 are ignored, so fractional rounding does not flag a cell. A cell of
        ' 12 against a sum of 11.5 differs by 0.5 and is left alone; 12 against 10 differs by 2
        ' and is marked.
        If Math.Abs(dSum_M - dSum_D) >= 1 Then
            bAllSum = False
        Else
            bAllSum = True
            Exit Sub
        End If

        If bAllSum = False Then
            ' Only mismatching cells are styled; this method never clears a style that an earlier
            ' call set.
            SetDetailSumNotMatchStyle(Ri, iCol)
        End If

    End Sub
#End Region

#Region "CheckSum_RetailOut"
    ''' <summary>
    ''' Same check as CheckSum_BackOut, for the 零售出库 column against GetDetail_RetailOut rows,
    ''' summing 数量.
    ''' </summary>
    Private Sub CheckSum_RetailOut(ByVal Ri As Integer)

        Dim iCF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim iProduct_ID As Integer = fgMR.Item(Ri, "Product_ID")
        Dim iCol As Integer
        Dim fgDetail As DataTable
        Dim bAllSum As Boolean = False

        iCol = fgMR.Cols("零售出库").Index
        fgDetail = GetDetail_RetailOut(iCF_ID, iProduct_ID)
        If (IsDBNull(fgMR.Item(Ri, iCol)) OrElse fgMR.Item(Ri, iCol) = 0) And (fgDetail Is Nothing OrElse fgDetail.Rows.Count = 0) Then
            bAllSum = True
            Exit Sub
        End If
        Dim dSum_M As Decimal
        Dim dSum_D As Decimal
        dSum_M = DC.Isnull(fgMR.Item(Ri, iCol), 0)
        dSum_D = DC.Isnull(fgDetail.Compute("Sum(数量)", ""), 0)
        If Math.Abs(dSum_M - dSum_D) >= 1 Then
            bAllSum = False
        Else
            bAllSum = True
            Exit Sub
        End If

        If bAllSum = False Then
            SetDetailSumNotMatchStyle(Ri, iCol)
        End If

    End Sub
#End Region

#Region "CheckSum_0公里"
    ''' <summary>
    ''' Same check for the 0公里 column, with detail rows from GetDetail_NGOut.
    ''' </summary>
    Private Sub CheckSum_ZeroBack(ByVal Ri As Integer)

        Dim iCF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim iProduct_ID As Integer = fgMR.Item(Ri, "Product_ID")
        Dim iCol As Integer
        Dim fgDetail As DataTable
        Dim bAllSum As Boolean = False

        iCol = fgMR.Cols("0公里").Index
        fgDetail = GetDetail_NGOut(iCF_ID, iProduct_ID)
        If (IsDBNull(fgMR.Item(Ri, iCol)) OrElse fgMR.Item(Ri, iCol) = 0) And (fgDetail Is Nothing OrElse fgDetail.Rows.Count = 0) Then
            bAllSum = True
            Exit Sub
        End If
        Dim dSum_M As Decimal
        Dim dSum_D As Decimal
        dSum_M = DC.Isnull(fgMR.Item(Ri, iCol), 0)
        dSum_D = DC.Isnull(fgDetail.Compute("Sum(数量)", ""), 0)
        If Math.Abs(dSum_M - dSum_D) >= 1 Then
            bAllSum = False
        Else
            bAllSum = True
            Exit Sub
        End If

        If bAllSum = False Then
            SetDetailSumNotMatchStyle(Ri, iCol)
        End If

    End Sub
#End Region

#Region "CheckSum_三包"
    ''' <summary>
    ''' Same check for the 三包 column against GetDetail_WarrantIn rows, summing 数量.
    ''' </summary>
    Private Sub CheckSum_WarrantIn(ByVal Ri As Integer)

        Dim iCF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim iProduct_ID As Integer = fgMR.Item(Ri, "Product_ID")
        Dim iCol As Integer
        Dim fgDetail As DataTable
        Dim bAllSum As Boolean = False

        iCol = fgMR.Cols("三包").Index
        fgDetail = GetDetail_WarrantIn(iCF_ID, iProduct_ID)
        If (IsDBNull(fgMR.Item(Ri, iCol)) OrElse fgMR.Item(Ri, iCol) = 0) And (fgDetail Is Nothing OrElse fgDetail.Rows.Count = 0) Then
            bAllSum = True
            Exit Sub
        End If
        Dim dSum_M As Decimal
        Dim dSum_D As Decimal
        dSum_M = DC.Isnull(fgMR.Item(Ri, iCol), 0)
        dSum_D = DC.Isnull(fgDetail.Compute("Sum(数量)", ""), 0)
        If Math.Abs(dSum_M - dSum_D) >= 1 Then
            bAllSum = False
        Else
            bAllSum = True
            Exit Sub
        End If

        If bAllSum = False Then
            SetDetailSumNotMatchStyle(Ri, iCol)
        End If

    End Sub
#End Region

#Region "CheckSum_其它"
    ''' <summary>
    ''' Same check for the 其它 column against GetDetail_OtherOut rows.
    ''' </summary>
    Private Sub CheckSum_OtherOut(ByVal Ri As Integer)

        Dim iCF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim iProduct_ID As Integer = fgMR.Item(Ri, "Product_ID")
        Dim iCol As Integer
        Dim fgDetail As DataTable
        Dim bAllSum As Boolean = False

        iCol = fgMR.Cols("其它").Index
        fgDetail = GetDetail_OtherOut(iCF_ID, iProduct_ID)
        If (IsDBNull(fgMR.Item(Ri, iCol)) OrElse fgMR.Item(Ri, iCol) = 0) And (fgDetail Is Nothing OrElse fgDetail.Rows.Count = 0) Then
            bAllSum = True
            Exit Sub
        End If
        Dim dSum_M As Decimal
        Dim dSum_D As Decimal
        dSum_M = DC.Isnull(fgMR.Item(Ri, iCol), 0)
        dSum_D = DC.Isnull(fgDetail.Compute("Sum(数量)", ""), 0)
        If Math.Abs(dSum_M - dSum_D) >= 1 Then
            bAllSum = False
        Else
            bAllSum = True
            Exit Sub
        End If

        If bAllSum = False Then
            SetDetailSumNotMatchStyle(Ri, iCol)
        End If

    End Sub
#End Region

#Region "CheckSum_本月结余"
    ''' <summary>
    ''' Inventory form of the check: the 本月结余 cell is compared with the 剩余数量 total of
    ''' GetDetail_Inv_M rows rather than a 数量 total.
    ''' </summary>
    Private Sub CheckSum_Inv_M(ByVal Ri As Integer)

        Dim iCF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim iProduct_ID As Integer = fgMR.Item(Ri, "Product_ID")
        Dim iCol As Integer
        Dim fgDetail As DataTable
        Dim bAllSum As Boolean = False

        iCol = fgMR.Cols("本月结余").Index
        fgDetail = GetDetail_Inv_M(iCF_ID, iProduct_ID)
        If (IsDBNull(fgMR.Item(Ri, iCol)) OrElse fgMR.Item(Ri, iCol) = 0) And (fgDetail Is Nothing OrElse fgDetail.Rows.Count = 0) Then
            bAllSum = True
            Exit Sub
        End If
        Dim dSum_M As Decimal
        Dim dSum_D As Decimal
        dSum_M = DC.Isnull(fgMR.Item(Ri, iCol), 0)
        ' This check sums 剩余数量, not 数量, so the detail table must carry that column or Compute
        ' fails.
        dSum_D = DC.Isnull(fgDetail.Compute("Sum(剩余数量)", ""), 0)
        If Math.Abs(dSum_M - dSum_D) >= 1 Then
            bAllSum = False
        Else
            bAllSum = True
            Exit Sub
        End If

        If bAllSum = False Then
            SetDetailSumNotMatchStyle(Ri, iCol)
        End If

    End Sub
#End Region

#Region "CheckSum_合格结余"
    ''' <summary>
    ''' Compares the 合格结余 cell with the 剩余数量 total of GetDetail_Inv_Good rows, using the same
    ''' empty-skip and tolerance of 1.
    ''' </summary>
    Private Sub CheckSum_Inv_Good(ByVal Ri As Integer)

        Dim iCF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim iProduct_ID As Integer = fgMR.Item(Ri, "Product_ID")
        Dim iCol As Integer
        Dim fgDetail As DataTable
        Dim bAllSum As Boolean = False

        iCol = fgMR.Cols("合格结余").Index
        fgDetail = GetDetail_Inv_Good(iCF_ID, iProduct_ID)
        If (IsDBNull(fgMR.Item(Ri, iCol)) OrElse fgMR.Item(Ri, iCol) = 0) And (fgDetail Is Nothing OrElse fgDetail.Rows.Count = 0) Then
            bAllSum = True
            Exit Sub
        End If
        Dim dSum_M As Decimal
        Dim dSum_D As Decimal
        dSum_M = DC.Isnull(fgMR.Item(Ri, iCol), 0)
        dSum_D = DC.Isnull(fgDetail.Compute("Sum(剩余数量)", ""), 0)
        If Math.Abs(dSum_M - dSum_D) >= 1 Then
            bAllSum = False
        Else
            bAllSum = True
            Exit Sub
        End If

        If bAllSum = False Then
            SetDetailSumNotMatchStyle(Ri, iCol)
        End If

    End Sub
#End Region

#Region "CheckSum_不合格结余"
    ''' <summary>
    ''' Compares the 不合格结余 cell with the 剩余数量 total of GetDetail_Inv_NotGood rows.
    ''' </summary>
    Private Sub CheckSum_Inv_NotGood(ByVal Ri As Integer)

        Dim iCF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim iProduct_ID As Integer = fgMR.Item(Ri, "Product_ID")
        Dim iCol As Integer
        Dim fgDetail As DataTable
        Dim bAllSum As Boolean = False

        iCol = fgMR.Cols("不合格结余").Index
        fgDetail = GetDetail_Inv_NotGood(iCF_ID, iProduct_ID)
        If (IsDBNull(fgMR.Item(Ri, iCol)) OrElse fgMR.Item(Ri, iCol) = 0) And (fgDetail Is Nothing OrElse fgDetail.Rows.Count = 0) Then
            bAllSum = True
            Exit Sub
        End If
        Dim dSum_M As Decimal
        Dim dSum_D As Decimal
        dSum_M = DC.Isnull(fgMR.Item(Ri, iCol), 0)
        dSum_D = DC.Isnull(fgDetail.Compute("Sum(剩余数量)", ""), 0)
        If Math.Abs(dSum_M - dSum_D) >= 1 Then
            bAllSum = False
        Else
            bAllSum = True
            Exit Sub
        End If

        If bAllSum = False Then
            SetDetailSumNotMatchStyle(Ri, iCol)
        End If

    End Sub
#End Region

#Region "CheckSum_在途"
    ''' <summary>
    ''' Compares the 在途 cell with the 在途数量 total of GetDetail_Inv_Onway rows.
    ''' </summary>
    Private Sub CheckSum_Inv_Onway(ByVal Ri As Integer)

        Dim iCF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim iProduct_ID As Integer = fgMR.Item(Ri, "Product_ID")
        Dim iCol As Integer
        Dim fgDetail As DataTable
        Dim bAllSum As Boolean = False

        iCol = fgMR.Cols("在途").Index
        fgDetail = GetDetail_Inv_Onway(iCF_ID, iProduct_ID)
        If (IsDBNull(fgMR.Item(Ri, iCol)) OrElse fgMR.Item(Ri, iCol) = 0) And (fgDetail Is Nothing OrElse fgDetail.Rows.Count = 0) Then
            bAllSum = True
            Exit Sub
        End If
        Dim dSum_M As Decimal
        Dim dSum_D As Decimal
        dSum_M = DC.Isnull(fgMR.Item(Ri, iCol), 0)
        dSum_D = DC.Isnull(fgDetail.Compute("Sum(在途数量)", ""), 0)
        If Math.Abs(dSum_M - dSum_D) >= 1 Then
            bAllSum = False
        Else
            bAllSum = True
            Exit Sub
        End If

        If bAllSum = False Then
            SetDetailSumNotMatchStyle(Ri, iCol)
        End If

    End Sub
#End Region

#Region "CheckSum_Name"
    ''' <summary>
    ''' Checks within the grid itself: ColName is the grid column holding the expected total, and
    ''' DetailCol is the grid data column summed over every row with the same CF_ID. Product_ID
    ''' plays no part, so rows are grouped by CF_ID alone.
    ''' </summary>
    Private Sub CheckSum_ByMySelf(ByVal Ri As Integer, ByVal ColName As String, ByVal DetailCol As String)

        Dim iCF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim iCol As Integer
        Dim fgDetail As DataTable
        Dim bAllSum As Boolean = False

        iCol = fgMR.Cols(ColName).Index
        ' The grid's bound DataTable acts as the detail source, so fgMR must be bound to a
        ' DataTable for the cast and Compute to work.
        fgDetail = CType(fgMR.DataSource, DataTable)

        Dim dSum_M As Decimal
        Dim dSum_D As Decimal
        ' This method has no blank-and-empty shortcut. Every call compares, and a blank cell
        ' counts as 0.
        dSum_M = DC.Isnull(fgMR.Item(Ri, iCol), 0)
        ' The brackets let DetailCol contain spaces or symbols in the Compute expression. The
        ' filter is built from the integer key, for example "CF_ID=42", and only those rows are
        ' summed.
        dSum_D = DC.Isnull(fgDetail.Compute("Sum([" & DetailCol & "])", "CF_ID=" & iCF_ID), 0)
        If Math.Abs(dSum_M - dSum_D) >= 1 Then
            bAllSum = False
        Else
            bAllSum = True
            Exit Sub
        End If

        If bAllSum = False Then
            SetDetailSumNotMatchStyle(Ri, iCol)
        End If

    End Sub
#End Region

#Region "CheckSum_Inv_Value_Sum"
    ''' <summary>
    ''' Compares the 库存金额汇总 cell of row Ri with the 库存金额(75%) total over all grid rows sharing its
    ''' CF_ID, in the same way as CheckSum_ByMySelf.
    ''' </summary>
    Private Sub CheckSum_Inv_Value_Sum(ByVal Ri As Integer)

        Dim iCF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim iProduct_ID As Integer = fgMR.Item(Ri, "Product_ID")
        Dim iCol As Integer
        Dim fgDetail As DataTable
        Dim bAllSum As Boolean = False

        iCol = fgMR.Cols("库存金额汇总").Index
        fgDetail = CType(fgMR.DataSource, DataTable)

        Dim dSum_M As Decimal
        Dim dSum_D As Decimal
        dSum_M = DC.Isnull(fgMR.Item(Ri, iCol), 0)
        ' The column name contains parentheses and a percent sign, which DataColumn expressions
        ' would otherwise parse as syntax, so it must stay in brackets.
        dSum_D = DC.Isnull(fgDetail.Compute("Sum([库存金额(75%)])", "CF_ID=" & iCF_ID), 0)
        ' Amounts use the same tolerance as quantities: any difference under 1 passes.
        If Math.Abs(dSum_M - dSum_D) >= 1 Then
            bAllSum = False
        Else
            bAllSum = True
            Exit Sub
        End If

        If bAllSum = False Then
            SetDetailSumNotMatchStyle(Ri, iCol)
        End If

    End Sub
#End Region

#Region "CheckSum_结算上月结余"
    ''' <summary>
    ''' Settlement check: the 结算上月结余 cell against the 未开票数 total of GetDetail_NotInvoicedLM rows.
    ''' </summary>
    Private Sub CheckSum_Not_Invo_Lm(ByVal Ri As Integer)

        Dim iCF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim iProduct_ID As Integer = fgMR.Item(Ri, "Product_ID")
        Dim iCol As Integer
        Dim fgDetail As DataTable
        Dim bAllSum As Boolean = False

        iCol = fgMR.Cols("结算上月结余").Index
        fgDetail = GetDetail_NotInvoicedLM(iCF_ID, iProduct_ID)
        If (IsDBNull(fgMR.Item(Ri, iCol)) OrElse fgMR.Item(Ri, iCol) = 0) And (fgDetail Is Nothing OrElse fgDetail.Rows.Count = 0) Then
            bAllSum = True
            Exit Sub
        End If
        Dim dSum_M As Decimal
        Dim dSum_D As Decimal
        dSum_M = DC.Isnull(fgMR.Item(Ri, iCol), 0)
        dSum_D = DC.Isnull(fgDetail.Compute("Sum(未开票数)", ""), 0)
        If Math.Abs(dSum_M - dSum_D) >= 1 Then
            bAllSum = False
        Else
            bAllSum = True
            Exit Sub
        End If

        If bAllSum = False Then
            SetDetailSumNotMatchStyle(Ri, iCol)
        End If

    End Sub
#End Region

#Region "CheckSum_结算本月入库"
    ''' <summary>
    ''' Compares the 结算本月入库 cell with the 数量 total of GetDetail_GoodOut_BackOut rows.
    ''' </summary>
    Private Sub CheckSum_Invo_In(ByVal Ri As Integer)

        Dim iCF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim iProduct_ID As Integer = fgMR.Item(Ri, "Product_ID")
        Dim iCol As Integer
        Dim fgDetail As DataTable
        Dim bAllSum As Boolean = False

        iCol = fgMR.Cols("结算本月入库").Index
        fgDetail = GetDetail_GoodOut_BackOut(iCF_ID, iProduct_ID)
        If (IsDBNull(fgMR.Item(Ri, iCol)) OrElse fgMR.Item(Ri, iCol) = 0) And (fgDetail Is Nothing OrElse fgDetail.Rows.Count = 0) Then
            bAllSum = True
            Exit Sub
        End If
        Dim dSum_M As Decimal
        Dim dSum_D As Decimal
        dSum_M = DC.Isnull(fgMR.Item(Ri, iCol), 0)
        dSum_D = DC.Isnull(fgDetail.Compute("Sum(数量)", ""), 0)
        If Math.Abs(dSum_M - dSum_D) >= 1 Then
            bAllSum = False
        Else
            bAllSum = True
            Exit Sub
        End If

        If bAllSum = False Then
            SetDetailSumNotMatchStyle(Ri, iCol)
        End If

    End Sub
#End Region

#Region "CheckSum_结算数量"
    ''' <summary>
    ''' Compares the 结算数量 cell with the 开票数量 total of GetDetail_InvoicedQty rows, with the same skip
    ''' rule and tolerance of 1.
    ''' </summary>
    Private Sub CheckSum_Invo_Qty(ByVal Ri As Integer)

        Dim iCF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim iProduct_ID As Integer = fgMR.Item(Ri, "Product_ID")
        Dim iCol As Integer
        Dim fgDetail As DataTable
        Dim bAllSum As Boolean = False

        iCol = fgMR.Cols("结算数量").Index
        fgDetail = GetDetail_InvoicedQty(iCF_ID, iProduct_ID)
        If (IsDBNull(fgMR.Item(Ri, iCol)) OrElse fgMR.Item(Ri, iCol) = 0) And (fgDetail Is Nothing OrElse fgDetail.Rows.Count = 0) Then
            bAllSum = True
            Exit Sub
        End If
        Dim dSum_M As Decimal
        Dim dSum_D As Decimal
        dSum_M = DC.Isnull(fgMR.Item(Ri, iCol), 0)
        ' The summed field here is 开票数量; the matching GetDetail_InvoicedQty table must expose it
        ' under that name.
        dSum_D = DC.Isnull(fgDetail.Compute("Sum(开票数量)", ""), 0)
        If Math.Abs(dSum_M - dSum_D) >= 1 Then
            bAllSum = False
        Else
            bAllSum = True
            Exit Sub
        End If

        If bAllSum = False Then
            SetDetailSumNotMatchStyle(Ri, iCol)
        End If

    End Sub
#End Region


End Class
