' Builds a monthly sales and settlement report for a business unit as a DataTable, with one row
' per customer-facility and product-version pair. The caller first supplies the Bu, year and month
' through Ini_Data and assigns a status label; only then does it call Real_Time_Stat_Sale. That
' method runs a fixed sequence of queries, collects customer and product-version IDs from their
' results, and loads names for them. It then fills each row with stock movement, inventory,
' invoicing, payment, warranty-penalty and cumulative figures. Per-customer figures such as
' payments and the 汇总 totals are repeated on every row of that customer.
Imports System.Runtime.InteropServices
Imports ERP
Imports DataControl
Partial Public Class SaleReport_Union_CF
    ''' <summary>
    ''' Report year and month, set only by Ini_Data; Real_Time_Stat_Sale builds New Date(Ye, Mo, 1),
    ''' so Mo must be 1 to 12 and Ye a valid year or that call throws.
    ''' </summary>
    Private Ye As Integer
    Private Mo As Integer

    Private iBu As Bu
    Private dgvRDetail As DataGridView
    Private fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    Private CheckDetailStop As Boolean
    Private lbl As C1.Win.C1Ribbon.RibbonLabel
    ''' <summary>
    ''' Must be assigned through StatusLabel before Real_Time_Stat_Sale runs, because that method
    ''' writes its Text before the first query.
    ''' </summary>
    Private tssQueryStatus As ToolStripStatusLabel
#Region "Setting"
    Public Property Bu() As Bu
        Get
            Return iBu
        End Get
        Set(ByVal Value As Bu)
            iBu = Value
        End Set
    End Property
    Public Property fgReport() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgMR
        End Get
        Set(ByVal Value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgMR = Value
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
    Public Property StatusLabel() As ToolStripStatusLabel
        Get
            Return tssQueryStatus
        End Get
        Set(ByVal value As ToolStripStatusLabel)
            tssQueryStatus = value
        End Set
    End Property
    ''' <summary>
    ''' Must run before Real_Time_Stat_Sale, since Ye and Mo start at 0 and New Date(0, 0, 1) would
    ''' throw.
    ''' </summary>
    Public Sub Ini_Data(ByVal _B As Bu, ByVal _Ye As Integer, ByVal _Mo As Integer)
        Me.Bu = _B
        Ye = _Ye
        Mo = _Mo
    End Sub
#End Region

    Public Sub New()
        CheckDetailStop = False
    End Sub


#Region "Real time statistic"
    Public Function Real_Time_Stat_Sale() As DataTable
        ' Last month's year and month are derived from the first day of the report month and feed
        ' the last-month on-way, unsettled-quantity and payment queries below.
        Dim Ye_LM As Integer = DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim Mo_LM As Integer = DC.GetLM_Mo(New Date(Ye, Mo, 1))

        'Get_Data
        Dim sql_inv_lm As String = Me.SQL_Inv_Lm()
        tssQueryStatus.Text = "查询上月库存结余"
        ' Each query blocks the UI thread, so DoEvents after setting the label lets the new status
        ' text repaint before the wait.
        Application.DoEvents()
        Dim dt_Inv_Lm As DataTable = DC.GetTable(sql_inv_lm, True)

        Dim sql_OnWay_Lm As String = SQL_OnWay_V2(Ye_LM, Mo_LM)
        tssQueryStatus.Text = "查询上月在途"
        Application.DoEvents()
        Dim dt_OnWay_Lm As DataTable = DC.GetTable(sql_OnWay_Lm, True)

        Dim sql_OnWay As String = SQL_OnWay_V2(Ye, Mo)
        tssQueryStatus.Text = "查询本月在途"
        Application.DoEvents()
        Dim dt_OnWay As DataTable = DC.GetTable(sql_OnWay, True)

        Dim dt_Local_Out As DataTable = DC.GetTable(SQL_Local_Out(), True)

        Dim sql_stk_out_In As String = SQL_In_Out()
        tssQueryStatus.Text = "查询本月出入库"
        Application.DoEvents()
        Dim dt_Stk_Out_In As DataTable = DC.GetTable(sql_stk_out_In, True)

        Dim sql_inv_this_month As String = SQL_Inv()
        tssQueryStatus.Text = "查询本月库存结余"
        Application.DoEvents()
        Dim dt_Inv As DataTable = DC.GetTable(sql_inv_this_month, True)

        Dim sql_Not_Invoiced_LM As String = SQL_Not_Invoiced_Qty(Ye_LM, Mo_LM)
        tssQueryStatus.Text = "查询上月未开票结余"
        Application.DoEvents()
        Dim dt_Not_Invoiced_LM As DataTable = DC.GetTable(sql_Not_Invoiced_LM, True)


        Dim sql_Invoiced As String = Me.SQL_Invoiced()
        tssQueryStatus.Text = "查询本月开票"
        Application.DoEvents()
        Dim dt_Invoiced As DataTable = DC.GetTable(sql_Invoiced, True)

        Dim sql_Not_Invoiced As String = SQL_Not_Invoiced_Qty(Ye, Mo)
        tssQueryStatus.Text = "查询本月未开票结余"
        Application.DoEvents()
        Dim dt_Not_Invoiced As DataTable = DC.GetTable(sql_Not_Invoiced, True)


        Dim sql_price As String = SQL_Get_Price()
        tssQueryStatus.Text = "查询价格"
        Application.DoEvents()
        Dim dt_price As DataTable = DC.GetTable(sql_price, True)

        Dim dt_oldPrice As DataTable = DC.GetTable(SQL_Get_OldPrice(), True)

        Dim sql_Not_Pay_LM As String = SQL_NotPay_Lm()
        tssQueryStatus.Text = "查询上月应付款结余"
        Application.DoEvents()
        Dim dt_Not_Pay_LM As DataTable = DC.GetTable(sql_Not_Pay_LM, True)

        Dim sql_pay As String = Me.SQL_Pay()
        tssQueryStatus.Text = "查询本月支付"
        Application.DoEvents()
        Dim dt_pay As DataTable = DC.GetTable(sql_pay, True)

        Dim sql_Not_Pay As String = SQL_NotPay()
        tssQueryStatus.Text = "查询本月应付款结余"
        Application.DoEvents()
        Dim dt_Not_Pay As DataTable = DC.GetTable(sql_Not_Pay, True)

        Dim sql_Warrant_Punish As String = SQL_Warrent_Punish()
        tssQueryStatus.Text = "查询三包罚款"
        Application.DoEvents()
        Dim dt_Warrant_Punish As DataTable = DC.GetTable(sql_Warrant_Punish, True)

        Dim dt_Warrant_Punish_Kou As DataTable = DC.GetTable(SQL_Warrent_Punish_Kou(), True)

        ' Asking for month 12 of the previous year gives the balance carried into this year, used
        ' for the 期初未结算 columns.
        Dim sql_Not_Invoiced_LY As String = SQL_Not_Invoiced_Qty(Ye - 1, 12)
        tssQueryStatus.Text = "查询上年未开票结余"
        Application.DoEvents()
        Dim dt_Not_invoiced_LY As DataTable = DC.GetTable(sql_Not_Invoiced_LY, True)

        Dim sql_total_out_in As String = SQL_In_Out_Accu()
        tssQueryStatus.Text = "查询累计出入库"
        Application.DoEvents()
        Dim dt_total_out_in As DataTable = DC.GetTable(sql_total_out_in, True)

        Dim sql_total_invoiced As String = SQL_Invoiced_Accu()
        tssQueryStatus.Text = "查询累计开票"
        Application.DoEvents()
        Dim dt_total_invoiced As DataTable = DC.GetTable(sql_total_invoiced, True)

        Dim sql_total_pay As String = SQL_Pay_Accu()
        tssQueryStatus.Text = "查询累计支付"
        Application.DoEvents()
        Dim dt_total_pay As DataTable = DC.GetTable(sql_total_pay, True)

        Dim sql_total_Warrant_Punish As String = SQL_Warrent_Punish_Accu()
        tssQueryStatus.Text = "查询累计三包罚款"
        Application.DoEvents()
        Dim dt_total_Warrant_Punish As DataTable = DC.GetTable(sql_total_Warrant_Punish, True)

        Dim dt_total_Warrant_Punish_Kou As DataTable = DC.GetTable(SQL_Warrent_Punish_Kou_Accu(), True)

        'Get_table_Structure

        Dim dt_Total As DataTable = DC.GetTable("Select Top 0 " & _
        "0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID,0 As ITEM_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本, " & _
        "0 As 上月结余, " & _
        "0 as 公司出库, " & _
        "0 As 配套入库,0 As 不合格入库, 0 As 配套出库, 0 As 备品出库, 0 As 零售出库, 0 As [0公里],0 As 三包, 0 As 其它, 0.0 As 本月出库金额,0 As 本月结余, " & _
        "0 As 合格结余, 0 As 不合格结余,0 As 在途, 0.0 As [库存金额(75%)], " & _
                "0.0 As 库存金额汇总,0 As 结算上月结余, 0 As 结算本月入库, 0 As 结算数量, 0.0 As 单价含税, 0.0 As 金额, 0 As 本月退件, 0 As 结算本月结余, 0.0 As 结余金额,0.0 As 结余金额汇总," & _
                "0.0 As 应收款上月结余, 0.0 As 本月票额, 0.0 As 转账, 0.0 as 承兑, 0.0 As 三包罚款, 0.0 As 应收款本月结余," & _
                "0 As 期初未结算数量, 0.0 As 期初未结算金额, 0.0 As 期初未结算金额汇总," & _
                "0.0 As 累计入库, 0.0 As 累计出库, 0.0 As 本月出库金额汇总, 0.0 As 累计出库金额, " & _
                "0.0 As 累计结算数量, 0.0 As 累计结算金额汇总, " & _
                "0.0 As 累计回款, 0.0 As 累计三包 ", True)
        ' Get_CF_List
        Dim lstCF As List(Of Long) = GetCFList(New DataTable() {dt_Inv_Lm, dt_OnWay_Lm, dt_Stk_Out_In, dt_Inv, dt_OnWay, dt_Not_Invoiced_LM, dt_total_invoiced, dt_Not_Invoiced})

        ' Get CF_Information
        tssQueryStatus.Text = "查询客户信息"
        Application.DoEvents()
        ' Only names for customer facilities found in the result tables are loaded; rows later
        ' look them up by CF_ID.
        Dim dt_CF As DataTable = DC.GetTable("Select CF_ID, CF_Chinese_Name From Customer_Facility Where CF_ID In " & DC.SQL_Get_List_For_In(lstCF), True)

        'Get_PS_List
        Dim lstPS As List(Of Long) = GetPSList(New DataTable() {dt_Inv_Lm, dt_OnWay_Lm, dt_total_out_in, dt_Inv, dt_OnWay, dt_Not_Invoiced_LM, dt_Invoiced, dt_Not_Invoiced})

        'Get_PS_Information
        tssQueryStatus.Text = "查询产品信息"
        ' Joining through Cu_Pm can return a product version once per customer linked to its
        ' program, which is why rows are looked up by both CF_ID and PS_ID.
        Dim dt_PS As DataTable = DC.GetTable("Select Cu_Pm.CF_ID, Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Product.ITEM_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version " & _
        " From PS_Version " & _
        " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & _
        " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " &
        " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " &
        " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " & _
        " Where PS_Version.PS_ID In " & DC.SQL_Get_List_For_In(lstPS), True)


        'Build Table
        Application.DoEvents()
        tssQueryStatus.Text = "构造表格内容"
        Application.DoEvents()
        ' Each customer gets its own list of product versions drawn from the passed tables, so a
        ' version appears only under customers it has data for.
        For Each CF_ID As Long In lstCF
            Dim lstCF_PS As List(Of Long) = Me.GetCF_PSList(CF_ID, New DataTable() {dt_Inv_Lm, dt_OnWay_Lm, dt_total_out_in, dt_Inv, dt_OnWay, dt_Not_Invoiced_LM, dt_total_invoiced, dt_Not_Invoiced})
            Dim cf_Name As String = DC.Find_In_Table(dt_CF, "CF_ID", CF_ID, "CF_Chinese_Name")

            For Each PS As Long In lstCF_PS
                Dim R As DataRow = dt_Total.NewRow
                'Fill value
                Dim RPS As DataRow = DC.Find_In_Table_First_Row(dt_PS, "CF_ID,PS_ID", New Object() {CF_ID, PS})
                ' When the version has no joined row for this customer, details come from a
                ' t_Ps_Version object instead; in that branch No and ITEM_ID are left unset.
                If RPS IsNot Nothing Then

                    R("CF_ID") = CF_ID
                    R("客户") = cf_Name
                    R("项目") = RPS("Program_Name")
                    R("No") = RPS("NO")
                    R("Product_ID") = RPS("Product_ID")
                    R("PS_ID") = PS

                    R("ITEM_ID") = RPS("ITEM_ID")
                    R("名称") = RPS("Product_Chinese_Name")
                    R("编码") = RPS("Abb")
                    R("客户图号") = RPS("Product_PartNo")
                    R("版本") = RPS("PS_Version")


                Else
                    Dim objPS As New t_Ps_Version(PS)
                    R("CF_ID") = CF_ID
                    R("客户") = cf_Name
                    R("项目") = objPS.Product.Program.f_Program_Name
                    R("Product_ID") = objPS.f_Product_ID
                    R("PS_ID") = PS

                    R("名称") = objPS.Product.f_Product_Chinese_Name
                    R("编码") = objPS.Product.f_Abb
                    R("客户图号") = objPS.Product.f_Product_PartNo
                    R("版本") = objPS.f_PS_Version

                End If


                ' Product_ID is read back from the row so both branches above feed the same price
                ' lookups.
                Dim Product_ID As Integer = CInt(R("Product_ID"))

                ' Despite the names, Qty_LM_Inv holds last month's on-way quantity and
                ' Qty_LM_OnWay last month's stock; their sum is the same either way. DC.Isnull
                ' with 0 lets the arithmetic run when a pair has no row.
                Dim Qty_LM_Inv As Decimal = DC.Isnull(DC.Find_In_Table(dt_OnWay_Lm, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "Qty"), 0)
                Dim Qty_LM_OnWay As Decimal = DC.Isnull(DC.Find_In_Table(dt_Inv_Lm, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "Qty"), 0)

                R("上月结余") = Qty_LM_Inv + Qty_LM_OnWay
                '公司出库
                R("公司出库") = DC.Find_In_Table(dt_Local_Out, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "Qty")

                Dim Qty_In_From_Set_Exclude_NG As Decimal = DC.Isnull(DC.Find_In_Table(dt_Stk_Out_In, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "SetIn"), 0)
                Dim Qty_Out_To_Set As Decimal = DC.Isnull(DC.Find_In_Table(dt_OnWay, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "Qty"), 0)

                ' Received-from-set quantity is adjusted for goods in transit: e.g. SetIn 100,
                ' last-month on-way 20, this-month on-way 30 gives 100 − 20 + 30 = 110.
                R("配套入库") = Qty_In_From_Set_Exclude_NG - Qty_LM_Inv + Qty_Out_To_Set

                R("不合格入库") = DC.Find_In_Table(dt_Stk_Out_In, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "NGIn")
                R("配套出库") = DC.Find_In_Table(dt_Stk_Out_In, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "SetOut")
                R("备品出库") = DC.Find_In_Table(dt_Stk_Out_In, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "BackOut")
                R("零售出库") = DC.Find_In_Table(dt_Stk_Out_In, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "RetailOut")
                R("0公里") = DC.Find_In_Table(dt_Stk_Out_In, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "NGOut")
                R("三包") = DC.Find_In_Table(dt_Stk_Out_In, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "WarrantIn")
                R("其它") = DC.Find_In_Table(dt_Stk_Out_In, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "OtherOut")

                R("合格结余") = DC.Find_In_Table(dt_Inv, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "GoodQty")
                R("不合格结余") = DC.Find_In_Table(dt_Inv, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "NGQty")
                R("在途") = DC.Find_In_Table(dt_OnWay, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "Qty")
                ' The month-end balance counts good stock, rejected stock and goods in transit,
                ' e.g. 80 + 5 + 15 = 100.
                R("本月结余") = DC.Isnull(R("合格结余"), 0) + DC.Isnull(R("不合格结余"), 0) + DC.Isnull(R("在途"), 0)

                Dim PriceEX_VAT As Decimal = Get_PS_Price(dt_price, dt_oldPrice, CF_ID, PS, Product_ID)
                ' A zero price leaves 单价含税 empty rather than 0; the value calculation below then
                ' treats it as 0 through DC.Isnull.
                If PriceEX_VAT <> 0 Then
                    R("单价含税") = PriceEX_VAT
                End If

                ' Only good stock and on-way quantity are valued, and rejected stock is excluded,
                ' at 75% of the unit price. For example, (100 + 20) × 10 × 0.75 = 900, which is
                ' stored as the formatted text "900".
                R("库存金额(75%)") = Format((DC.Isnull(R("合格结余"), 0) + DC.Isnull(R("在途"), 0)) * DC.Isnull(R("单价含税"), 0) * 0.75, "###,###,###,###,###,##0.##")
                ' Per-customer value figure computed by Cal_Inv_Value_90P_CF from the same
                ' inventory, on-way and price tables; it is repeated on each row of this customer.
                R("库存金额汇总") = Cal_Inv_Value_90P_CF(CF_ID, dt_Inv, dt_OnWay, dt_price, dt_oldPrice)

                'Invoice
                R("结算上月结余") = DC.Find_In_Table(dt_Not_Invoiced_LM, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "Qty")

                ' Quantity entering settlement is set-out plus spare-part-out. When there is no
                ' spare-part figure, the set-out value is copied as-is and may stay empty.
                If IsDBNull(R("备品出库")) = True Then
                    R("结算本月入库") = R("配套出库")
                Else
                    R("结算本月入库") = DC.Isnull(R("配套出库"), 0) + DC.Isnull(R("备品出库"), 0)
                End If

                R("结算数量") = DC.Find_In_Table(dt_Invoiced, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "InvoicedQty")
                R("金额") = DC.Find_In_Table(dt_Invoiced, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "InvoicedValue")
                ' Returns to settle this month are the rejected-goods receipts of the month.
                R("本月退件") = R("不合格入库")

                R("结算本月结余") = DC.Find_In_Table(dt_Not_Invoiced, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "Qty")
                R("结余金额") = Format(DC.Isnull(DC.Find_In_Table(dt_Not_Invoiced, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "Value"), 0), "###,###,###,###,###,##0.##")
                ' Sums unsettled value over all of this customer's rows in dt_Not_Invoiced, so
                ' every row of the customer shows the same total.
                R("结余金额汇总") = Format(DC.Isnull(DC.Find_In_Table_Compute(dt_Not_Invoiced, "CF_ID", New Object() {CF_ID}, "Sum(Value)"), 0), "###,###,###,###,###,##0.##")

                'Payment
                R("应收款上月结余") = DC.Find_In_Table(dt_Not_Pay_LM, "CF_ID", New Object() {CF_ID}, "LeftPay")

                ' Invoiced value is summed per customer, not per version; the 金额 column above
                ' holds the per-version amount.
                R("本月票额") = DC.Find_In_Table_Compute(dt_Invoiced, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedValue)")
                R("转账") = DC.Find_In_Table(dt_pay, "CF_ID", New Object() {CF_ID}, "Cash")
                R("承兑") = DC.Find_In_Table(dt_pay, "CF_ID", New Object() {CF_ID}, "Acceptance")

                R("三包罚款") = DC.Find_In_Table(dt_Warrant_Punish, "CF_ID", New Object() {CF_ID}, "InvoicedValue")
                ' The penalty adds two sources through DC.PlusNullable, so one of them can be
                ' missing, and the result goes through DC.FormatDot2.
                R("三包罚款") = DC.FormatDot2(DC.PlusNullable(R("三包罚款"), DC.Find_In_Table(dt_Warrant_Punish_Kou, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))

                R("应收款本月结余") = DC.Find_In_Table(dt_Not_Pay, "CF_ID", New Object() {CF_ID}, "LeftPay")

                '期初未结算
                R("期初未结算数量") = DC.Isnull(DC.Find_In_Table(dt_Not_invoiced_LY, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "Qty"), 0)
                ' The opening figures come from the previous December's unsettled query and
                ' default to 0, so they are never empty even when the pair has no row.
                R("期初未结算金额") = DC.Isnull(DC.Find_In_Table(dt_Not_invoiced_LY, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "Value"), 0)
                R("期初未结算金额汇总") = Format(DC.Isnull(DC.Find_In_Table_Compute(dt_Not_invoiced_LY, "CF_ID", New Object() {CF_ID}, "Sum(Value)"), 0), "###,###,###,###,###,##0.##")

                '累计
                R("累计入库") = DC.Find_In_Table(dt_total_out_in, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "SetIn")
                ' The cumulative spare-part-out is kept in an Object so a DBNull result can be
                ' told apart from zero before adding it to set-out.
                Dim BakOutOut As Object
                BakOutOut = DC.Find_In_Table(dt_total_out_in, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "BackOut")
                ' With no spare-part row, the cumulative out is only the set-out lookup and may be
                ' empty. Otherwise it is, e.g., 200 set-out + 10 spare = 210.
                If IsDBNull(BakOutOut) Then
                    R("累计出库") = DC.Find_In_Table(dt_total_out_in, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "SetOut")
                Else
                    R("累计出库") = DC.Isnull(DC.Find_In_Table(dt_total_out_in, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "SetOut"), 0) + DC.Isnull(BakOutOut, 0)

                End If

                '本月出库金额
                If IsDBNull(R("备品出库")) = True Then
                    ' Without spare parts, the value is set-out quantity times the price found
                    ' above.
                    R("本月出库金额") = DC.FormatDot4(DC.Isnull(R("配套出库"), 0) * PriceEX_VAT)
                Else
                    ' Spare parts are priced with their own lookup, so the mixed value is, e.g.,
                    ' 50 × 10 + 5 × 12 = 560.
                    Dim BackOutPrice As Decimal = Get_PS_Price_Back(dt_price, dt_oldPrice, CF_ID, PS, Product_ID)
                    R("本月出库金额") = DC.FormatDot4(DC.Isnull(R("配套出库"), 0) * PriceEX_VAT + DC.Isnull(R("备品出库"), 0) * BackOutPrice)
                End If


                ' The same helper values the month's movements and, with the cumulative table, the
                ' running totals; both are per customer and repeat on each of its rows.
                R("本月出库金额汇总") = Cal_SetOut_BackOut_Value(CF_ID, dt_Stk_Out_In, dt_price, dt_oldPrice)
                R("累计出库金额") = Cal_SetOut_BackOut_Value(CF_ID, dt_total_out_in, dt_price, dt_oldPrice)

                '累计结算*
                R("累计结算数量") = DC.Find_In_Table(dt_total_invoiced, "CF_ID,PS_ID", New Object() {CF_ID, PS}, "InvoicedQty")
                ' Settled value is a per-customer sum, while 累计结算数量 is per version.
                R("累计结算金额汇总") = DC.Find_In_Table_Compute(dt_total_invoiced, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedValue)")

                '累计回款
                R("累计回款") = DC.Find_In_Table(dt_total_pay, "CF_ID", New Object() {CF_ID}, "Pay")

                ' The cumulative penalty follows the same two-source addition as the monthly 三包罚款.
                R("累计三包") = DC.Find_In_Table(dt_total_Warrant_Punish, "CF_ID", New Object() {CF_ID}, "InvoicedValue")
                R("累计三包") = DC.FormatDot2(DC.PlusNullable(R("累计三包"), DC.Find_In_Table(dt_total_Warrant_Punish_Kou, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))

                ' The row is added even when every figure is empty, since the pair was already
                ' found in one of the source tables.
                dt_Total.Rows.Add(R)
            Next
        Next

        ' The label is cleared once all rows are built, and DoEvents lets it repaint.
        tssQueryStatus.Text = ""
        Application.DoEvents()

        ' Only the listed columns go through DC.CleanZero. Columns such as 上月结余, 本月结余 and the
        ' payment columns are returned as built.
        DC.CleanZero(dt_Total, "配套入库,不合格入库,配套出库,备品出库,零售出库,0公里,三包,其它,不合格结余,在途,单价含税,库存金额(75%),结算本月入库,本月退件,结余金额,本月出库金额,累计出库,累计入库")

        Return dt_Total
    End Function
    ''' <summary>
    ''' Returns the bulk tax-inclusive price for the customer and version. It falls back to the
    ''' spare-part price when the bulk price is missing or within 0.0001 of zero; for example, a
    ''' bulk price of 0 with a spare-part price of 12.5 returns 12.5. If both are missing, it
    ''' returns 0.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Dim Price As Decimal = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
        If Math.Abs(Price) < 0.0001 Then
            Price = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
        End If
        Return Price
    End Function
#End Region
End Class
