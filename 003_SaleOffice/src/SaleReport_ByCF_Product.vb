' Builds the monthly sales report as one DataTable row per customer facility (CF) and product. The
' caller first supplies context through the properties or Ini_Data, then calls Real_Time_Stat_Sale
' for a year and month. That method runs a series of queries for the month, the month before it
' and the running totals. It gathers every CF and product that appears in them and fills each row,
' using Fill_dr_Basic for the identity columns. Block_Price_Cols then blanks the price columns
' when the caller asks for quantities only.
Imports DataControl
Imports DataControl.DC
Imports cn = DataControl.ClientName.CN
Imports C1.Win.C1FlexGrid
Imports ERP
Partial Public Class SaleReport_ByCF_Product
    ''' <summary>
    ''' Context fields read and written through the properties below; Ye and Mo start at today's
    ''' year and month until Ini_Data or Real_Time_Stat_Sale overwrites them.
    ''' </summary>
    Dim Wa As ERP.WareHouse
    Dim AW As ERP.t_Awarehouse
    Dim iBook As ERP.Ac_Book
    Dim iBu As ERP.Bu
    Dim dgvRDetail As DataGridView
    Dim fgMR As C1FlexGrid
    Dim CheckDetailStop As Boolean = False
    Dim fgInvTM As C1FlexGrid
    Dim lbl As C1.Win.C1Ribbon.RibbonLabel
    Dim Ye As Integer = Year(Today)
    Dim Mo As Integer = Month(Today)

    Sub New()
    End Sub
#Region "Basic"
    ''' <summary>
    ''' Plain accessors over the context fields, so a host form can set the warehouse, book, grids
    ''' and status label one at a time instead of calling Ini_Data.
    ''' </summary>
    Public Property Warehouse() As ERP.WareHouse
        Get
            Return Wa
        End Get
        Set(ByVal value As ERP.WareHouse)
            Wa = value
        End Set
    End Property
    Public Property AWarehouse() As ERP.t_Awarehouse
        Get
            Return AW
        End Get
        Set(ByVal value As ERP.t_Awarehouse)
            AW = value
        End Set
    End Property
    Public Property Bu() As ERP.Bu
        Get
            Return iBu
        End Get
        Set(ByVal value As ERP.Bu)
            iBu = value
        End Set
    End Property
    Public Property Ac_Book() As ERP.Ac_Book
        Get
            Return iBook
        End Get
        Set(ByVal value As ERP.Ac_Book)
            iBook = value
        End Set
    End Property
    Public Property fgReport() As C1FlexGrid
        Get
            Return fgMR
        End Get
        Set(ByVal value As C1FlexGrid)
            fgMR = value
        End Set
    End Property
    Public Property fgInvTooMuch() As C1FlexGrid
        Get
            Return fgInvTM
        End Get
        Set(ByVal value As C1FlexGrid)
            fgInvTM = value
        End Set
    End Property
    Public Property DgvDetail() As DataGridView
        Get
            Return dgvRDetail
        End Get
        Set(ByVal value As DataGridView)
            dgvRDetail = value
        End Set
    End Property
    Public Property ShowCellInfoLabel() As C1.Win.C1Ribbon.RibbonLabel
        Get
            Return lbl
        End Get
        Set(ByVal value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the whole context in one call; Bu and Ac_Book go through their properties, which write
    ''' the same fields as the direct assignments.
    ''' </summary>
    Public Sub Ini_Data(ByVal _W As ERP.WareHouse, ByVal _AW As ERP.t_Awarehouse, ByVal _B As ERP.Bu, ByVal _Ab As ERP.Ac_Book,
                        ByVal _Ye As Integer, ByVal _Mo As Integer)
        Wa = _W
        AW = _AW
        Bu = _B
        Ac_Book = _Ab
        Ye = _Ye
        Mo = _Mo
    End Sub

    ''' <summary>
    ''' Cal_All_Cols = False keeps the quantity columns and clears the price and amount columns of
    ''' each row through Block_Price_Cols. Any label that was passed in is cleared first, so an old
    ''' cell note does not stay on screen during the rebuild.
    ''' </summary>
    Public Function Real_Time_Stat_Sale(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        If lbl IsNot Nothing Then
            lbl.Text = ""
        End If

        ' The requested period is stored in the shared fields before any query is built, because
        ' the SQL builders called without arguments below take no period of their own.
        Ye = _Ye
        Mo = _Mo

        Dim LY As Integer = GetLM_Ye(New Date(Ye, Mo, 1))
        Dim LM As Integer = GetLM_Mo(New Date(Ye, Mo, 1))
        Dim dtInvLm As DataTable = GetTable(SQL_Inv_Lm(), True)
        Dim dtOnWayLm As DataTable = GetTable(SQL_OnWay_V2(LY, LM), True)
        Dim dtOnWay As DataTable = GetTable(SQL_OnWay_V2(Ye, Mo), True)
        Dim dtLocalOut As DataTable = GetTable(SQL_Local_Out, True)
        Dim dtInOut As DataTable = GetTable(SQL_In_Out, True)
        Dim dtInv As DataTable = GetTable(SQL_Inv, True)
        ' The opening not-invoiced figure is always December of the year before. For Ye = 2024 it
        ' is queried as (2023, 12), while dtNotInv uses the month before and dtNnotInvoice uses
        ' the month asked for.
        Dim dtNotInvLm As DataTable = GetTable(SQL_Not_Invoiced_Qty(Ye - 1, 12), True)
        Dim dtNotInv As DataTable = GetTable(SQL_Not_Invoiced_Qty(LY, LM), True)
        Dim dtInvoiced As DataTable = GetTable(SQL_Invoiced, True)
        Dim dtNnotInvoice As DataTable = GetTable(SQL_Not_Invoiced_Qty(Ye, Mo), True)
        Dim dt_Price As DataTable = GetTable(SQL_Get_Price, True)
        Dim dt_Old_Price As DataTable = GetTable(SQL_Get_OldPrice, True)
        Dim dtNotPayLM As DataTable = GetTable(SQL_NotPay_Lm, True)
        Dim dtPay As DataTable = GetTable(SQL_Pay, True)
        Dim dtNotPay As DataTable = GetTable(SQL_NotPay, True)
        Dim dt_3B As DataTable = GetTable(SQL_Warrent_Punish, True)
        Dim dt_3B_Kou As DataTable = GetTable(SQL_Warrent_Punish_Kou, True)
        Dim dtInOutAccu As DataTable = GetTable(SQL_In_Out_Accu, True)
        Dim dtInvoicedAccu As DataTable = GetTable(SQL_Invoiced_Accu, True)
        Dim dtPayAccu As DataTable = GetTable(SQL_Pay_Accu, True)
        Dim dt_3B_Accu As DataTable = GetTable(SQL_Warrent_Punish_Accu, True)
        Dim dt_3B_Accu_Kou As DataTable = GetTable(SQL_Warrent_Punish_Kou_Accu, True) 'Đã trừ tiền bảo trì bàn giao

        ' Top 0 returns no rows, only a schema. Each alias becomes a column: 0 gives an integer
        ' column and 0.0 a decimal one. Rows made with NewRow start as DBNull until a value is
        ' assigned.
        Dim dtExcept As DataTable = GetTable("Select Top 0 0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, '' As 名称,'' As 编码, '' As 客户图号," &
                                             "0 As 上月结余, 0 As 公司出库, 0 As 配套入库,0 As 不合格入库, 0 As 配套出库, 0 As 备品出库, 0 As 零售出库, 0 As [0公里]," &
                                             "0 As 三包, 0 As 其它, 0.0 As 本月出库金额,0 As 本月结余, 0 As 合格结余, 0 As 不合格结余,0 As 在途, 0.0 As [库存金额(75%)], 0.0 As 库存金额汇总," &
                                             "0 As 结算上月结余, 0 As 结算本月入库, 0 As 结算数量, 0.0 As 单价含税, 0.0 As 金额, 0 As 本月退件, 0 As 结算本月结余, 0.0 As 结余金额,0.0 As 结余金额汇总," &
                                             "0.0 As 应收款上月结余, 0.0 As 本月票额, 0.0 As 转账, 0.0 as 承兑, 0.0 As 三包罚款, 0.0 As 应收款本月结余,0 As 期初未结算数量, 0.0 As 期初未结算金额, 0.0 As 期初未结算金额汇总," &
                                             "0.0 As 累计入库, 0.0 As 累计出库,  0.0 As 本月出库金额汇总, 0.0 As 累计出库金额, 0.0 As 累计结算数量, 0.0 As 累计结算金额汇总, 0.0 As 累计回款, 0.0 As 累计三包 ", True)

        ' The CF list also scans the two unpaid-balance tables, so a facility that only has a
        ' receivable still gets rows. The product lists below leave those tables out because they
        ' are keyed by CF_ID alone.
        Dim LCF As List(Of Long) = GetCFList({dtInvLm, dtOnWayLm, dtInOutAccu, dtInv, dtOnWay, dtNotInv, dtInvoicedAccu, dtNnotInvoice, dtNotPay, dtNotPayLM})
        Dim LProduct As List(Of Long) = GetProductList({dtInvLm, dtOnWayLm, dtInOutAccu, dtInv, dtOnWay, dtNotInv, dtInvoicedAccu, dtNnotInvoice})
        Dim dt As DataTable = GetTable(SQL_Product(LCF, LProduct), True)
        ' Lets the UI process its pending messages after the long run of queries, before the row
        ' loop starts.
        Application.DoEvents()

        For Each CF As Long In LCF
            ' Only products that appear for this CF in the quantity tables get a row, so no row is
            ' made for a CF and product pair with no movement.
            Dim LProduct_CF As List(Of Long) = GetCF_ProductList(CF, {dtInvLm, dtOnWayLm, dtInOutAccu, dtInv, dtOnWay, dtNotInv, dtInvoicedAccu, dtNnotInvoice})
            Dim iCF As New t_Customer_Facility(CF)
            For Each Product_ID As Long In LProduct_CF
                Dim dr As DataRow = dtExcept.NewRow

                Fill_dr_Basic(dr, iCF, dt, Product_ID)

                'Tồn kho lỳ trước của Old item
                Dim InvLM As Decimal = Isnull(Find_In_Table(dtOnWayLm, "CF_ID,Product_ID", {CF, Product_ID}, "Qty"), 0)
                ' The last-month balance is last month's in-transit quantity plus last month's
                ' stock.
                Dim InvLM_New As Decimal = Isnull(Find_In_Table(dtInvLm, "CF_ID,Product_ID", {CF, Product_ID}, "Qty"), 0)
                dr("上月结余") = InvLM + InvLM_New
                dr("公司出库") = Find_In_Table(dtLocalOut, "CF_ID,Product_ID", {CF, Product_ID}, "Qty")

                'Xem trong kỳ hiện tại là SetIn hay là trong kỳ: trả hàng tồn của KH củ ra hay góp thêm hàng Old mới từ SF.
                Dim InOut_SetIn As Decimal = Isnull(Find_In_Table(dtInOut, "CF_ID,Product_ID", {CF, Product_ID}, "SetIn"), 0)
                Dim OnWay As Decimal = Isnull(Find_In_Table(dtOnWay, "CF_ID,Product_ID", {CF, Product_ID}, "Qty"), 0)

                ' Last month's in-transit quantity is taken out of this month's set-in and this
                ' month's in-transit quantity is added. Example: SetIn 10, last month in transit
                ' 3, now in transit 5 gives 12.
                dr("配套入库") = (InOut_SetIn - InvLM) + OnWay
                dr("不合格入库") = Find_In_Table(dtInOut, "CF_ID,Product_ID", {CF, Product_ID}, "NGIn")

                dr("配套出库") = Find_In_Table(dtInOut, "CF_ID,Product_ID", {CF, Product_ID}, "SetOut")
                dr("备品出库") = Find_In_Table(dtInOut, "CF_ID,Product_ID", {CF, Product_ID}, "BackOut")

                dr("零售出库") = Find_In_Table(dtInOut, "CF_ID,Product_ID", {CF, Product_ID}, "RetailOut")
                dr("0公里") = Find_In_Table(dtInOut, "CF_ID,Product_ID", {CF, Product_ID}, "NGOut")
                dr("三包") = Find_In_Table(dtInOut, "CF_ID,Product_ID", {CF, Product_ID}, "WarrantIn")
                dr("其它") = Find_In_Table(dtInOut, "CF_ID,Product_ID", {CF, Product_ID}, "OtherOut")

                dr("合格结余") = Find_In_Table(dtInv, "CF_ID,Product_ID", {CF, Product_ID}, "GoodQty")
                dr("不合格结余") = Find_In_Table(dtInv, "CF_ID,Product_ID", {CF, Product_ID}, "NGQty")
                dr("在途") = OnWay
                ' Null parts count as 0. Example: good 8, NG 1, in transit 2 gives 11.
                dr("本月结余") = Isnull(dr("合格结余"), 0) + Isnull(dr("不合格结余"), 0) + OnWay

                Dim Price As Decimal = Get_Product_Price(dt_Price, dt_Old_Price, CF, Product_ID)
                ' When no price is found, 单价含税 stays DBNull and the amounts below work out to 0.
                If Price <> 0 Then 'Tính giá cho hàng Old
                    dr("单价含税") = Price
                End If

                ' Good stock plus in-transit stock is valued at 75% of the price and stored as a
                ' formatted string. Example: (8 + 2) × 100 × 0.75 = 750.
                dr("库存金额(75%)") = Format((Isnull(dr("合格结余"), 0) + Isnull(dr("在途"), 0)) * Price * 0.75, "###,###,###,###,###,##0.##")
                ' This is a total for the whole CF, so each product row of that CF carries the
                ' same value.
                dr("库存金额汇总") = Cal_Inv_Value_90P_CF_Product(CF, dtInv, dtOnWay, dt_Price, dt_Old_Price)

                dr("结算上月结余") = Find_In_Table(dtNotInv, "CF_ID,Product_ID", {CF, Product_ID}, "Qty")
                'Đoạn bên dưới nhắm vào hàng bán qua cái mop từ Old items Inventory
                If IsDBNull(dr("备品出库")) Then
                    dr("结算本月入库") = dr("配套出库")
                Else
                    dr("结算本月入库") = Isnull(dr("配套出库"), 0) + Isnull(dr("备品出库"), 0)
                End If
                dr("结算数量") = Find_In_Table(dtInvoiced, "CF_ID,Product_ID", {CF, Product_ID}, "InvoicedQty")
                dr("金额") = Find_In_Table(dtInvoiced, "CF_ID,Product_ID", {CF, Product_ID}, "InvoicedValue")

                dr("本月退件") = dr("不合格入库")
                dr("结算本月结余") = Find_In_Table(dtNnotInvoice, "CF_ID,Product_ID", {CF, Product_ID}, "Qty")

                dr("结余金额") = Format(Isnull(Find_In_Table(dtNnotInvoice, "CF_ID,Product_ID", {CF, Product_ID}, "Value"), 0), "###,###,###,###,###,##0.##")
                ' This sums Value over every product of the CF, and the same total is repeated on
                ' each of its rows; the same holds for the CF-keyed payment columns below.
                dr("结余金额汇总") = Format(Isnull(Find_In_Table_Compute(dtNnotInvoice, "CF_ID", {CF}, "Sum(Value)"), 0), "###,###,###,###,###,##0.##")

                dr("应收款上月结余") = Find_In_Table(dtNotPayLM, "CF_ID", {CF}, "LeftPay")
                dr("本月票额") = Find_In_Table_Compute(dtInvoiced, "CF_ID", {CF}, "Sum(InvoicedValue)")
                dr("转账") = Find_In_Table(dtPay, "CF_ID", {CF}, "Cash")
                dr("承兑") = Find_In_Table(dtPay, "CF_ID", {CF}, "Acceptance")
                dr("三包罚款") = Find_In_Table(dt_3B, "CF_ID", {CF}, "InvoicedValue")
                ' PlusNullable adds the two values and FormatDot2 formats the result to two
                ' decimals.
                dr("三包罚款") = DC.FormatDot2(DC.PlusNullable(dr("三包罚款"), Find_In_Table(dt_3B_Kou, "CF_ID", {CF}, "InvoicedValue"))) 'Trả hàng bảo trì thì trừ 1 phần đã lấy tiền

                dr("应收款本月结余") = Find_In_Table(dtNotPay, "CF_ID", {CF}, "LeftPay")

                dr("期初未结算数量") = Isnull(Find_In_Table(dtNotInvLm, "CF_ID,Product_ID", {CF, Product_ID}, "Qty"), 0)
                dr("期初未结算金额") = Isnull(Find_In_Table(dtNotInvLm, "CF_ID,Product_ID", {CF, Product_ID}, "Value"), 0)
                ' This is the CF-wide sum of the December opening values, formatted the same way
                ' as 结余金额汇总.
                dr("期初未结算金额汇总") = Format(Isnull(Find_In_Table_Compute(dtNotInvLm, "CF_ID", {CF}, "Sum(Value)"), 0), "###,###,###,###,###,##0.##")

                dr("累计入库") = Find_In_Table(dtInOutAccu, "CF_ID,Product_ID", {CF, Product_ID}, "SetIn")
                ' This follows the same rule as 结算本月入库: a null cumulative back-out keeps set-out
                ' unchanged, and otherwise both are added with nulls counted as 0.
                Dim AccuBack As Object = Find_In_Table(dtInOutAccu, "CF_ID,Product_ID", {CF, Product_ID}, "BackOut")
                If IsDBNull(AccuBack) Then
                    dr("累计出库") = Find_In_Table(dtInOutAccu, "CF_ID,Product_ID", {CF, Product_ID}, "SetOut")
                Else
                    dr("累计出库") = Isnull(Find_In_Table(dtInOutAccu, "CF_ID,Product_ID", {CF, Product_ID}, "SetOut"), 0) + Isnull(AccuBack, 0)
                End If

                ' With no spare-part out-flow, only set-out is valued at Price. Otherwise the
                ' back-out is valued at its own price. Example: 4 × 100 + 2 × 80 = 560.
                If IsDBNull(dr("备品出库")) Then 'Không bán trên giá Old items được
                    dr("本月出库金额") = DC.FormatDot4(Isnull(dr("配套出库"), 0) * Price)
                Else
                    Dim Price_Back As Decimal = Get_Product_Price_Back(dt_Price, dt_Old_Price, CF, Product_ID)
                    dr("本月出库金额") = DC.FormatDot4(Isnull(dr("配套出库"), 0) * Price + Isnull(dr("备品出库"), 0) * Price_Back)
                End If

                ' These are CF-level totals over all products: one for the month's in/out table
                ' and one for the running in/out table.
                dr("本月出库金额汇总") = Cal_SetOut_BackOut_Value_Product(CF, dtInOut, dt_Price, dt_Old_Price)
                dr("累计出库金额") = Cal_SetOut_BackOut_Value_Product(CF, dtInOutAccu, dt_Price, dt_Old_Price)

                dr("累计结算数量") = Find_In_Table(dtInvoicedAccu, "CF_ID,Product_ID", {CF, Product_ID}, "InvoicedQty")
                dr("累计结算金额汇总") = Find_In_Table_Compute(dtInvoicedAccu, "CF_ID", {CF}, "Sum(InvoicedValue)")

                dr("累计回款") = Find_In_Table(dtPayAccu, "CF_ID", {CF}, "Pay")
                dr("累计三包") = Find_In_Table(dt_3B_Accu, "CF_ID", {CF}, "InvoicedValue")
                dr("累计三包") = DC.FormatDot2(DC.PlusNullable(dr("累计三包"), Find_In_Table(dt_3B_Accu_Kou, "CF_ID", {CF}, "InvoicedValue"))) 'Trả hàng bảo trì thì trừ 1 phần đã lấy tiền

                dtExcept.Rows.Add(dr)
                ' The row is already in the table when the price columns are blanked. The blanking
                ' comes after every amount has been computed, so the quantities do not depend on
                ' the flag.
                Block_Price_Cols(dr, Cal_All_Cols)
            Next
        Next
        ' The zero cleanup runs once, after all rows exist, and only on the listed columns; the
        ' CF-level totals keep their zeros.
        DC.CleanZero(dtExcept, "公司出库,配套入库,不合格入库,配套出库,备品出库,零售出库,0公里,三包,其它,不合格结余,在途,单价含税,库存金额(75%),结算本月入库,本月退件,结余金额,本月出库金额,累计出库,累计入库")
        Return dtExcept
    End Function


    ''' <summary>
    ''' First it looks for the product in the table returned by SQL_Product. If the product is
    ''' missing there, it loads it as a t_Product object. On that path the "No" column is not
    ''' assigned and stays DBNull.
    ''' </summary>
    Public Sub Fill_dr_Basic(ByVal dr As DataRow, ByVal CF As t_Customer_Facility, ByVal dtProduct As DataTable, ByVal Product_ID As Long)
        Dim drProduct As DataRow = DC.Find_In_Table_First_Row(dtProduct, "Product_ID", Product_ID)
        If drProduct IsNot Nothing Then
            dr("CF_ID") = CF.f_CF_ID
            dr("客户") = CF.f_CF_Chinese_Name
            dr("项目") = drProduct("Program_Name")
            dr("No") = drProduct("NO")
            dr("Product_ID") = drProduct("Product_ID")
            dr("名称") = drProduct("Product_Chinese_Name")
            dr("编码") = drProduct("Abb")
            dr("客户图号") = drProduct("Product_PartNo")
        Else
            Dim iProduct As New t_Product(Product_ID)
            dr("CF_ID") = CF.f_CF_ID
            dr("客户") = CF.f_CF_Chinese_Name
            dr("项目") = iProduct.Program.f_Program_Name
            dr("Product_ID") = iProduct.f_Product_ID
            dr("名称") = iProduct.f_Product_Chinese_Name
            dr("编码") = iProduct.f_Abb
            dr("客户图号") = iProduct.f_Product_PartNo
        End If
    End Sub

    ''' <summary>
    ''' Shared, so it works on any row with these column names. With the default True it changes
    ''' nothing; with False it sets seven price and amount columns to DBNull.
    ''' </summary>
    Public Shared Sub Block_Price_Cols(ByVal dr As DataRow, Optional ByVal Cal_All_Col As Boolean = True)
        If Cal_All_Col = False Then
            dr("单价含税") = DBNull.Value
            dr("库存金额(75%)") = DBNull.Value
            dr("库存金额汇总") = DBNull.Value
            dr("金额") = DBNull.Value
            dr("结余金额") = DBNull.Value
            dr("结余金额汇总") = DBNull.Value
            dr("本月出库金额") = DBNull.Value
        End If
    End Sub
#End Region

End Class
