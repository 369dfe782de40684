' Checks report grid figures against recomputed values, and builds an inventory-overage table. The
' per-row checks compare a cumulative cell in fgMR with the sum of a detail table. They restyle
' the cell when the two differ by one or more. The two Mark methods walk every data row of
' fgReport and recompute price, amount or balance. They then set styles, and for the balance check
' a CellNote, on fgMR at the same row and column index, so both grids must share their layout.
' Real_Time_Stat_Inv_Too_Much sets the period fields Ye and Mo, which the balance check also
' reads, then assembles one row per customer-facility and product.
Imports ERP
Imports DataControl
Imports CellNotesVB
Partial Public Class SaleReport_ByCF_Product
#Region "属性"
    ' Public Property fgReport As C1.Win.C1FlexGrid.C1FlexGrid  ' repeat; declared in SaleReport_ByCF_Product.vb
#End Region

#Region "逐月"
    ''' <summary>
    ''' Flags row Ri's 累计回款 cell when it disagrees with the total of 金额 in the payment detail for
    ''' that row's CF_ID, with nulls on either side counting as zero. Example: a cell of 1000.50
    ''' against a detail sum of 999.40 gives a gap of 1.10, so the cell is styled; a gap of 0.90
    ''' returns without change.
    ''' </summary>
    Private Sub CheckSum_Accu_Pay(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR(Ri, "CF_ID")
        Dim ColCurTotal As Integer
        Dim bRight As Boolean = False
        Dim curQty As Decimal
        Dim calQty As Decimal
        Dim Tb As DataTable

        ColCurTotal = fgMR.Cols("累计回款").Index
        Tb = Me.GetDetail_Pay_Accu(CF_ID)


        curQty = DC.Isnull(fgMR(Ri, ColCurTotal), 0)
        calQty = DC.Isnull(Tb.Compute("Sum(金额)", ""), 0)
        If Math.Abs(curQty - calQty) >= 1 Then
            bRight = False
        Else
            bRight = True
            Exit Sub
        End If
        If Not bRight Then
            SetDetailSumNotMatchStyle(Ri, ColCurTotal)
        End If
    End Sub
    ''' <summary>
    ''' Same comparison as CheckSum_Accu_Pay, applied to the 累计三包 column against the summed 金额 of
    ''' GetDetail_Punish_Accu for the row's CF_ID.
    ''' </summary>
    Private Sub CheckSum_Accu_Punish(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR(Ri, "CF_ID")
        Dim ColCurTotal As Integer
        Dim bRight As Boolean = False
        Dim curQty As Decimal
        Dim calQty As Decimal
        Dim Tb As DataTable

        ColCurTotal = fgMR.Cols("累计三包").Index
        Tb = GetDetail_Punish_Accu(CF_ID)


        curQty = DC.Isnull(fgMR(Ri, ColCurTotal), 0)
        calQty = DC.Isnull(Tb.Compute("Sum(金额)", ""), 0)
        If Math.Abs(curQty - calQty) >= 1 Then
            bRight = False
        Else
            bRight = True
            Exit Sub
        End If
        If Not bRight Then
            SetDetailSumNotMatchStyle(Ri, ColCurTotal)
        End If
    End Sub

    ''' <summary>
    ''' Finds a public instance method by name, ignoring case, and invokes it with CF_ID and
    ''' Product_ID, so the target must take exactly those two parameters. Any result that is not a
    ''' DataTable, including Nothing, comes back as Nothing. If no such method exists, GetMethod
    ''' returns Nothing and the Invoke call throws; if several overloads share the name, GetMethod
    ''' throws an ambiguity error.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        ' The binding flags are distinct bits, so adding them gives the same value as Or-ing them.
        Dim ResultObject = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.Instance + Reflection.BindingFlags.IgnoreCase + Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID, Product_ID})
        If (TypeOf (ResultObject) Is DataTable) Then
            Return ResultObject
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Single-argument variant: the named method is invoked with CF_ID only, with the same Nothing
    ''' and exception behaviour.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer) As DataTable
        Dim ResultObject = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.Instance + Reflection.BindingFlags.IgnoreCase + Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID})
        If (TypeOf (ResultObject) Is DataTable) Then
            Return ResultObject
        Else
            Return Nothing
        End If
    End Function

#End Region


#Region "检查单价 标记单价超过1年的 红色"
    ''' <summary>
    ''' Styles a 单价含税 cell as ObsoletePrice when the grid shows a positive price but
    ''' Get_Product_Price finds no price above 0.001 for that CF_ID and Product_ID. Grids without
    ''' the column are left untouched.
    ''' </summary>
    Public Sub MarkObsoletePrice_Product()
        Dim ColPriceCol As Integer
        Dim rStartData As Integer
        Dim rEndData As Integer
        If Not fgReport.Cols.Contains("单价含税") Then
            Exit Sub
        End If
        ' The price table is loaded once and then searched for every row.
        Dim tbPrice As DataTable = DC.GetTable(SQL_Get_Price, True)
        ColPriceCol = fgReport.Cols("单价含税").Index
        ' Rows before Rows.Fixed are headers; every row after them is treated as data and must
        ' carry CF_ID and Product_ID.
        rStartData = fgReport.Rows.Fixed
        rEndData = fgReport.Rows.Count - 1
        Dim iR As Integer
        Dim CF_ID As Integer
        Dim Product_ID As Integer
        For iR = rStartData To rEndData
            Product_ID = fgReport(iR, "Product_ID")
            CF_ID = fgReport(iR, "CF_ID")

            If DC.Isnull(fgReport(iR, ColPriceCol), 0) > 0 _
                AndAlso CDbl(Me.Get_Product_Price(tbPrice, CF_ID, Product_ID)) <= 0.001 Then
                fgMR.SetCellStyle(iR, ColPriceCol, "ObsoletePrice")
            End If
        Next

    End Sub
#End Region

#Region "单价*数量 与 金额不匹配 的检查"
    ''' <summary>
    ''' Runs two independent checks, each only when all of its columns exist.
    ''' </summary>
    Public Sub MarkNotMatchInvoiceNot_Product()
        If fgReport.Cols.Contains("结算数量") And fgReport.Cols.Contains("单价含税") And fgReport.Cols.Contains("金额") Then
            Dim ColAmt As Integer
            Dim rStartData As Integer
            Dim rEndData As Integer
            ColAmt = fgMR.Cols("金额").Index
            rStartData = fgReport.Rows.Fixed
            rEndData = fgReport.Rows.Count - 1
            Dim iR As Integer
            Dim invQty
            Dim Price
            Dim Amt
            For iR = rStartData To rEndData
                invQty = fgReport(iR, "结算数量")
                Price = fgReport(iR, "单价含税")
                Amt = fgReport(iR, "金额")
                ' And and AndAlso share precedence and group from the left, so the product is
                ' computed only after all three values are positive. Example: 100 × 12.35 = 1235
                ' against 金额 1233 differs by 2, so the cell is marked CalErr.
                If DC.Isnull(Price, 0) > 0 _
                    And DC.Isnull(invQty, 0) > 0 _
                    And DC.Isnull(Amt, 0) > 0 _
                    AndAlso Math.Abs(invQty * Price - Amt) > 1 Then
                    fgMR.SetCellStyle(iR, ColAmt, "CalErr")
                End If
            Next
        End If
        ' Second check: opening uninvoiced plus cumulative outbound plus returns, minus cumulative
        ' invoiced, should equal 结算本月结余 within 1.
        If fgReport.Cols.Contains("累计结算数量") And fgReport.Cols.Contains("期初未结算数量") And fgReport.Cols.Contains("结算本月结余") And fgReport.Cols.Contains("累计出库") Then
            Dim ColCurTotal As Integer
            Dim rStartData As Integer
            Dim rEndData As Integer
            Dim tbReturn As DataTable
            ' Return quantities for the period in Ye and Mo are fetched once; a CF_ID and
            ' Product_ID pair with no row counts as zero.
            tbReturn = DC.GetTable(SQL_Refund_Year_Qty(Ye, Mo), True)
            ColCurTotal = fgReport.Cols("结算本月结余").Index
            rStartData = fgReport.Rows.Fixed
            rEndData = fgReport.Rows.Count - 1
            Dim iR As Integer
            Dim CF_ID As Integer
            Dim Product_ID As Integer
            Dim StartInvQty As Decimal
            Dim returnQty As Decimal
            Dim InvUsed As Decimal
            Dim StockLess As Decimal
            Dim invQty As Decimal
            For iR = rStartData To rEndData
                Product_ID = fgReport(iR, "Product_ID")
                CF_ID = fgReport(iR, "CF_ID")
                StartInvQty = DC.Isnull(fgReport(iR, "期初未结算数量"), 0)
                invQty = DC.Isnull(fgReport(iR, "累计出库"), 0)
                InvUsed = DC.Isnull(fgReport(iR, "累计结算数量"), 0)
                StockLess = DC.Isnull(fgReport(iR, "结算本月结余"), 0)
                returnQty = DC.Isnull(DC.Find_In_Table(tbReturn, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "Qty"), 0)
                ' Returns are added as stored, so the sign of Qty in the refund query decides
                ' their effect. Example: 50 + 200 + (−10) − 180 = 60 against a balance of 58
                ' differs by 2, so the cell is marked and given a note ending "= 60 <> 结算结余 58".
                If Math.Abs(StartInvQty + invQty + returnQty - InvUsed - StockLess) > 1 Then
                    fgMR.SetCellStyle(iR, ColCurTotal, "CalErr")
                    Dim Note As String
                    Note = "期初数 " & Format(StartInvQty, "###,###,###,###,###,##0.##") & " + 销售出库 " & DC.FormatDot2(invQty) & " + 退货 " & Format(returnQty, "###,###,###,###,###,##0.##") & " - 开票 " & DC.FormatDot2(InvUsed) & " = " & DC.FormatDot2(StartInvQty + invQty + returnQty - InvUsed) & " <> 结算结余 " & DC.FormatDot2(StockLess)
                    Dim Note2 = New CellNote(Note)
                    ' The note is attached as the cell's user data, so it travels with that grid
                    ' cell.
                    fgMR.SetUserData(iR, ColCurTotal, Note2)
                End If
            Next
        End If

    End Sub
#End Region


#Region "库存低于2天的项目"
    ''' <summary>
    ''' 结算后结余 库存小于2天的
    ''' </summary>
    Public Function Real_Time_Stat_Inv_Too_Much(ByVal Y As Integer, ByVal M As Integer) As DataTable

        ' Ye and Mo are class fields; setting them first makes this period visible to other
        ' methods here that read them, such as the refund lookup in
        ' MarkNotMatchInvoiceNot_Product.
        Ye = Y
        Mo = M
        Dim tbInv As DataTable = DC.GetTable(SQL_Inv, True)
        Dim tbInOut As DataTable = DC.GetTable(SQL_In_Out(), True)
        Dim tbOnWay As DataTable = DC.GetTable(SQL_OnWay_V2(Ye, Mo), True)
        Dim tbPrice As DataTable = DC.GetTable(SQL_Get_Price, True)
        Dim tbOldPrice As DataTable = DC.GetTable(SQL_Get_OldPrice, True)

        ' A Top 0 select returns no rows but gives the result table its column names, with types
        ' taken from the literals.
        Dim TableResult As DataTable = DC.GetTable("Select Top 0 " & _
                                                   "0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, '' As 名称,'' As 编码, '' As 客户图号, " & _
                                                   "0 As 本月结余, " & _
                                                   "0 As 本月出库, " & _
                                                   "0 As 日装车量, " & _
                                                   "0 As 天数, " & _
                                                   "0 As 公司要求库存, " & _
                                                   "0 As 库存超出数量," & _
                                                   "0.0 As 单价含税, " & _
                                                   "0.0 As 库存超出金额, " & _
                                                   "0.01 As 超出率, " & _
                                                   "0.0 As 库存超出罚款额 ", True)
        ' IDs are gathered across the inventory, on-way and in/out tables, and product details for
        ' all of them are fetched in one query.
        Dim listCF_ID As List(Of Long) = GetCFList(New DataTable() {tbInv, tbOnWay, tbInOut})
        Dim listProduct_ID As List(Of Long) = GetProductList(New DataTable() {tbInv, tbOnWay, tbInOut})
        Dim tbProduct As DataTable = DC.GetTable(SQL_Product(listCF_ID, listProduct_ID), True)
        For Each cf_id As Long In listCF_ID
            Dim listCF_Product_ID As List(Of Long) = GetCF_ProductList(CInt(cf_id), New DataTable() {tbInv, tbOnWay, tbInOut})
            Dim ent As New t_Customer_Facility(cf_id)
            For Each product_ID As Long In listCF_Product_ID
                Dim dr As DataRow = TableResult.NewRow
                Fill_dr_Basic(dr, ent, tbProduct, product_ID)
                dr("天数") = DC.Isnull(ent.f_OutInvDays, 0)
                ' The price comes from the current price table, with the old price table as a
                ' second source. A zero price leaves 单价含税 empty and makes the overage amount and
                ' fine zero.
                Dim PriceCol As Decimal = Get_Product_Price(tbPrice, tbOldPrice, CInt(cf_id), CInt(product_ID))
                If PriceCol <> 0 Then dr("单价含税") = PriceCol
                dr("超出率") = 0.01
                Dim invOutQty As Decimal = DC.Find_In_Table_Qty(tbInOut, "CF_ID,Product_ID", New Object() {cf_id, product_ID}, "SetOut")
                Dim backQty As Decimal = DC.Find_In_Table_Qty(tbInOut, "CF_ID,Product_ID", New Object() {cf_id, product_ID}, "BackOut")
                ' Outbound for the month counts both SetOut and BackOut quantities.
                Dim SetOut = invOutQty + backQty
                dr("本月出库") = SetOut
                Dim onWay As Decimal = DC.Isnull(DC.Find_In_Table(tbOnWay, "CF_ID,Product_ID", New Object() {cf_id, product_ID}, "Qty"), 0)
                Dim GoodQty As Decimal = DC.Find_In_Table_Qty(tbInv, "CF_ID,Product_ID", New Object() {cf_id, product_ID}, "GoodQty")
                Dim NGQty As Decimal = DC.Find_In_Table_Qty(tbInv, "CF_ID,Product_ID", New Object() {cf_id, product_ID}, "NGQty")
                ' Stock counts good, NG and on-way quantities together; a missing on-way row
                ' counts as zero.
                Dim invQty = GoodQty + NGQty + onWay
                dr("本月结余") = invQty
                ' The daily quantity divides by 26. CInt rounds halves to even, so 13/26 = 0.5
                ' gives 0 while 39/26 = 1.5 gives 2.
                Dim SetPerDay = CInt(SetOut / 26)
                Dim Days As Integer = dr("天数")
                dr("日装车量") = SetPerDay
                dr("公司要求库存") = Days * SetPerDay
                ' Example: SetOut 2600 gives 100 per day, and with 天数 2 the required stock is 200.
                ' Stock of 350 is then over by 150, which at price 10 is 1500, and the fine at
                ' rate 0.01 is 15. Rows at or under the requirement keep the overage columns
                ' empty.
                If invQty > Days * SetPerDay Then
                    Dim Over = CInt(invQty - Days * SetPerDay)
                    dr("库存超出数量") = Over
                    dr("库存超出金额") = Over * PriceCol
                    dr("库存超出罚款额") = Over * PriceCol * dr("超出率")
                End If
                TableResult.Rows.Add(dr)
            Next
        Next
        Call DC.CleanZero(TableResult, "本月结余,本月出库,日装车量,公司要求库存")
        Return TableResult
    End Function
#End Region


End Class
