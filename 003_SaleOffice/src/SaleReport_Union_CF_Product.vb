' Builds a per-customer, per-product monthly sales and settlement report as a DataTable for the
' year and month passed to Ini_Data. Real_Time_Stat_Sale runs a fixed series of queries:
' last-month and current stock, in-transit stock, in/out movements, invoicing, prices, payables,
' warranty penalties and year-to-date totals. It then walks each customer facility ID and each of
' that customer's product IDs, merging lookups from those tables into one row of an empty schema
' table. Ini_Data and the StatusLabel property must be set before the report runs, because the
' month dates and the progress text depend on them. Fill_dr_Basic fills each row's descriptive
' columns, and Get_Product_Price fills its unit price.
Imports DataControl

Partial Public Class SaleReport_Union_CF_Product
    ''' <summary>
    ''' Report year and month, set only through Ini_Data. Left at 0, New Date(Ye, Mo, 1) in
    ''' Real_Time_Stat_Sale throws before any query runs.
    ''' </summary>
    Private Ye, Mo As Integer

    Private iBu As ERP.Bu
    Private dgvRDetail As DataGridView
    Private fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    Private CheckDetailStop As Boolean = False
    Private lbl As C1.Win.C1Ribbon.RibbonLabel
    ''' <summary>
    ''' Written at every step of Real_Time_Stat_Sale with no null check, so StatusLabel must be
    ''' assigned before the report is built.
    ''' </summary>
    Private tssQueryStatus As ToolStripStatusLabel

    ''' <summary>
    ''' Must run before Real_Time_Stat_Sale. _Mo has to be 1 to 12 and _Ye a valid year, or the date
    ''' construction there fails.
    ''' </summary>
    Public Sub Ini_Data(ByVal _B As ERP.Bu, ByVal _Ye As Integer, ByVal _Mo As Integer)
        Bu = _B
        Ye = _Ye
        Mo = _Mo
    End Sub

    Public Property Bu() As ERP.Bu
        Get
            Return iBu
        End Get
        Set(ByVal value As ERP.Bu)
            iBu = value
        End Set
    End Property

    Public Property fgReport() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgMR
        End Get
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgMR = value
        End Set
    End Property

    Public Property DgvDetail() As System.Windows.Forms.DataGridView
        Get
            Return dgvRDetail
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridView)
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

    Public Function Real_Time_Stat_Sale() As DataTable
        ' The previous period is derived from the first day of the report month. It feeds only the
        ' last-month in-transit and last-month not-invoiced queries. The last-month stock query
        ' takes no arguments.
        Dim Ye_LM As Integer = DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim Mo_LM As Integer = DC.GetLM_Mo(New Date(Ye, Mo, 1))

        '上月结余
        Dim SQL As String = Me.SQL_Inv_Lm()
        tssQueryStatus.Text = "查询上月库存结余"
        ' DoEvents processes pending window messages so the new status text is painted before the
        ' next blocking query. It also lets other UI input run while the report is being built.
        Application.DoEvents()
        Dim dt_Inv_LM As DataTable = DC.GetTable(SQL, True)

        '在途lm
        SQL = Me.SQL_OnWay_V2(Ye_LM, Mo_LM)
        tssQueryStatus.Text = "查询上月在途"
        Application.DoEvents()
        Dim dt_OnWay_LM As DataTable = DC.GetTable(SQL, True)

        '在途
        SQL = Me.SQL_OnWay_V2(Ye, Mo)
        tssQueryStatus.Text = "查询本月在途"
        Application.DoEvents()
        Dim dt_OnWay As DataTable = DC.GetTable(SQL, True)

        '公司出库
        Dim dt_LocOut As DataTable = DC.GetTable(Me.SQL_Local_Out, True)

        '入库,其它出库,零售出库，三包出库，其它出库
        SQL = Me.SQL_In_Out
        tssQueryStatus.Text = "查询本月出入库"
        Application.DoEvents()
        Dim dt_In_Out = DC.GetTable(SQL, True)

        '取结余
        SQL = Me.SQL_Inv
        tssQueryStatus.Text = "查询本月库存结余"
        Application.DoEvents()
        Dim dt_Inv As DataTable = DC.GetTable(SQL, True)

        '上月未开票结余
        SQL = Me.SQL_Not_Invoiced_Qty(Ye_LM, Mo_LM)
        tssQueryStatus.Text = "查询上月未开票结余"
        Application.DoEvents()
        Dim dt_LM_NOT_Invoiced_Qty As DataTable = DC.GetTable(SQL, True)

        '本月结算
        SQL = Me.SQL_Invoiced
        tssQueryStatus.Text = "查询本月开票"
        Application.DoEvents()
        Dim dt_Invoice = DC.GetTable(SQL, True)

        '本月未开票
        SQL = Me.SQL_Not_Invoiced_Qty(Ye, Mo)
        tssQueryStatus.Text = "查询本月未开票结余"
        Application.DoEvents()
        Dim dt_Not_Invoiced_Qty As DataTable = DC.GetTable(SQL, True)

        '价格
        SQL = SQL_Get_Price()
        tssQueryStatus.Text = "查询价格"
        Application.DoEvents()
        Dim dt_Price As DataTable = DC.GetTable(SQL, True)

        '老价格
        Dim dt_OldPrice As DataTable = DC.GetTable(SQL_Get_OldPrice(), True)

        '获取上月应收款结余
        SQL = Me.SQL_NotPay_Lm
        tssQueryStatus.Text = "查询上月应付款结余"
        Application.DoEvents()
        Dim dt_LM_NotPay_Leave As DataTable = DC.GetTable(SQL, True)

        '回款
        SQL = Me.SQL_Pay
        tssQueryStatus.Text = "查询本月支付"
        Application.DoEvents()
        Dim dt_Pay As DataTable = DC.GetTable(SQL, True)

        '获取本月应收款结余
        SQL = Me.SQL_NotPay
        tssQueryStatus.Text = "查询本月应付款结余"
        Application.DoEvents()
        Dim dt_NotPay_Leave As DataTable = DC.GetTable(SQL, True)


        '三包罚款
        SQL = Me.SQL_Warrent_Punish()
        tssQueryStatus.Text = "查询三包罚款"
        Application.DoEvents()
        Dim dtWarrent_Punish As DataTable = DC.GetTable(SQL, True)

        '三包罚款抵扣的
        Dim dtWarrent_Punish_K As DataTable = DC.GetTable(Me.SQL_Warrent_Punish_Kou(), True)

        'previous year not invoiced qty
        SQL = Me.SQL_Not_Invoiced_Qty(Ye - 1, 12)
        tssQueryStatus.Text = "查询上年未开票结余"
        Application.DoEvents()
        Dim dt_Pre_Year_Not_Invoiced_Qty As DataTable = DC.GetTable(SQL, True)

        '累计出入库
        SQL = Me.SQL_In_Out_Accu
        tssQueryStatus.Text = "查询累计出入库"
        Application.DoEvents()
        Dim dt_In_Out_Accu = DC.GetTable(SQL, True)

        '累计开票
        SQL = SQL_Invoiced_Accu()
        tssQueryStatus.Text = "查询累计开票"
        Application.DoEvents()
        Dim dt_Invoiced_Accu As DataTable = DC.GetTable(SQL, True)

        '累计回款
        SQL = SQL_Pay_Accu()
        tssQueryStatus.Text = "查询累计支付"
        Application.DoEvents()
        Dim dtPay_Accu As DataTable = DC.GetTable(SQL, True)

        '累计三包罚款
        SQL = Me.SQL_Warrent_Punish_Accu()
        tssQueryStatus.Text = "查询累计三包罚款"
        Application.DoEvents()
        Dim dtWarrent_Punish_Accu As DataTable = DC.GetTable(SQL, True)

        '累计三包罚款已抵扣的
        Dim dtWarrent_Punish_K_Accu As DataTable = DC.GetTable(SQL_Warrent_Punish_Kou_Accu(), True)

        ' Top 0 returns no rows, only the column names and types. Every report row is created from
        ' this schema with NewRow, so a column written below must exist here.
        Dim dtLast As DataTable = DC.GetTable( _
                "Select Top 0 0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID,0 AS PS_ID, " & _
                " '' As 名称,'' As 编码, '' As 客户图号, " & _
                "0 As 上月结余, 0 as 公司出库, " & _
                "0 As 配套入库,0 As 不合格入库, 0 As 配套出库, 0 As 备品出库, 0 As 零售出库, 0 As [0公里]," & _
                "0 As 三包, 0 As 其它, 0.0 As 本月出库金额,0 As 本月结余, 0 As 合格结余, 0 As 不合格结余,0 As 在途, 0.0 As [库存金额(75%)], 0.0 As 库存金额汇总," & _
                "0 As 结算上月结余, 0 As 结算本月入库, 0 As 结算数量, 0.0 As 单价含税, 0.0 As 金额, " & _
                "0 As 本月退件, 0 As 结算本月结余, 0.0 As 结余金额,0.0 As 结余金额汇总," & _
                "0.0 As 应收款上月结余, 0.0 As 本月票额, 0.0 As 转账, 0.0 as 承兑, 0.0 As 三包罚款, 0.0 As 应收款本月结余," & _
                "0 As 期初未结算数量,Convert(decimal(19,2),0.0) As 期初未结算金额, Convert(decimal(19,2),0.0) As 期初未结算金额汇总," & _
                "0.0 As 累计入库, 0.0 As 累计出库, 0.0 As 本月出库金额汇总, 0.0 As 累计出库金额, 0.0 As 累计结算数量, 0.0 As 累计结算金额汇总, 0.0 As 累计回款, 0.0 As 累计三包 ", True)


        ' The customer IDs in l drive the outer loop and the customer-name lookup. They are
        ' gathered from the monthly dt_In_Out, while the product lists below are given
        ' dt_In_Out_Accu instead.
        Dim l As List(Of Long) = Me.GetCFList(dt_Inv_LM, dt_OnWay_LM, dt_In_Out, dt_Inv, dt_OnWay, _
            dt_LM_NOT_Invoiced_Qty, dt_Invoiced_Accu, dt_Not_Invoiced_Qty)

        tssQueryStatus.Text = "查询客户信息"
        Application.DoEvents()
        Dim dtCF As DataTable = DC.GetTable( _
            "Select CF_ID, CF_Chinese_Name From Customer_Facility Where CF_ID In " & DC.SQL_Get_List_For_In(l), True)

        Dim proL As List(Of Long) = Me.GetProductList(dt_Inv_LM, dt_OnWay_LM, dt_In_Out_Accu, dt_Inv, dt_OnWay, dt_LM_NOT_Invoiced_Qty, dt_Invoiced_Accu, dt_Not_Invoiced_Qty)

        tssQueryStatus.Text = "查询产品信息"
        Dim dtProduct As DataTable = DC.GetTable(SQL_Product(proL), True)
        Application.DoEvents()

        tssQueryStatus.Text = "构造表格内容"
        Application.DoEvents()

        For Each CF_ID As Long In l
            Dim CF As New ERP.t_Customer_Facility(CF_ID)
            ' Each customer gets its own product list, so a row exists only for product IDs
            ' returned for that CF_ID.
            Dim l1 As List(Of Long) = Me.GetCF_ProductList(CF_ID, dt_Inv_LM, dt_OnWay_LM, dt_In_Out_Accu, dt_Inv, dt_OnWay, dt_LM_NOT_Invoiced_Qty, dt_Invoiced_Accu, dt_Not_Invoiced_Qty)

            Dim sCustomerName As String = DC.Find_In_Table(dtCF, "CF_ID", CF_ID, "CF_Chinese_Name")

            For Each prID As Long In l1
                Dim dr As DataRow = dtLast.NewRow()
                Fill_dr_Basic(dr, CF, dtProduct, prID)

                '上月库存
                Dim LM1 As Decimal = DC.Isnull(DC.Find_In_Table(dt_OnWay_LM, "CF_ID,Product_ID", CF_ID, prID, "Qty"), 0)
                Dim LM2 As Decimal = DC.Isnull(DC.Find_In_Table(dt_Inv_LM, "CF_ID,Product_ID", CF_ID, prID, "Qty"), 0)
                dr("上月结余") = LM1 + LM2
                '公司出库,实际应该是出入库表里面的入库
                dr("公司出库") = DC.Find_In_Table(dt_LocOut, "CF_ID,Product_ID", CF_ID, prID, "Qty")

                '入库:配套入库-上月在途 + 本月在途
                Dim In1 As Decimal = DC.Isnull(DC.Find_In_Table(dt_In_Out, "CF_ID,Product_ID", CF_ID, prID, "SetIn"), 0)
                Dim OnW As Decimal = DC.Isnull(DC.Find_In_Table(dt_OnWay, "CF_ID,Product_ID", CF_ID, prID, "Qty"), 0)
                ' For example, SetIn 100, last-month in-transit 20 and this month in-transit 30
                ' give 100 − 20 + 30 = 110.
                dr("配套入库") = In1 - LM1 + OnW
                '不合格入库:
                dr("不合格入库") = DC.Find_In_Table(dt_In_Out, "CF_ID,Product_ID", CF_ID, prID, "NGIn")

                dr("配套出库") = DC.Find_In_Table(dt_In_Out, "CF_ID,Product_ID", CF_ID, prID, "SetOut")
                dr("备品出库") = DC.Find_In_Table(dt_In_Out, "CF_ID,Product_ID", CF_ID, prID, "BackOut")
                dr("零售出库") = DC.Find_In_Table(dt_In_Out, "CF_ID,Product_ID", CF_ID, prID, "RetailOut")

                dr("0公里") = DC.Find_In_Table(dt_In_Out, "CF_ID,Product_ID", CF_ID, prID, "NGOut")
                dr("三包") = DC.Find_In_Table(dt_In_Out, "CF_ID,Product_ID", CF_ID, prID, "WarrantIn")

                dr("其它") = DC.Find_In_Table(dt_In_Out, "CF_ID,Product_ID", CF_ID, prID, "OtherOut")

                '本月结余=合格结余+不合格结余+在途
                dr("合格结余") = DC.Find_In_Table(dt_Inv, "CF_ID,Product_ID", CF_ID, prID, "GoodQty")
                dr("不合格结余") = DC.Find_In_Table(dt_Inv, "CF_ID,Product_ID", CF_ID, prID, "NGQty")
                dr("在途") = DC.Find_In_Table(dt_OnWay, "CF_ID,Product_ID", CF_ID, prID, "Qty")

                ' Missing parts count as 0 here, so a product with only in-transit 30 shows a
                ' balance of 30.
                dr("本月结余") = DC.Isnull(dr("合格结余"), 0) + DC.Isnull(dr("不合格结余"), 0) + DC.Isnull(dr("在途"), 0)

                '价格=取当月价格，如无，则取历史表
                Dim decPrice As Decimal = Get_Product_Price(dt_Price, dt_OldPrice, CF_ID, prID)
                ' A zero price leaves 单价含税 DBNull rather than 0. The value formulas below treat it
                ' as 0 through DC.Isnull.
                If decPrice <> 0 Then dr("单价含税") = decPrice

                '库存金额(75%) = (合格结余+在途)*75%
                dr("库存金额(75%)") = Format(((DC.isnull(dr("合格结余"), 0) + DC.Isnull(dr("在途"), 0)) * DC.Isnull(dr("单价含税"), 0)) * 0.75, "###,###,###,###,###,##0.##")
                '库存金额汇总，结果类型：数，按第一行
                dr("库存金额汇总") = Cal_Inv_Value_90P_CF(CF_ID, dt_Inv, dt_OnWay, dt_Price, dt_OldPrice)

                dr("结算上月结余") = DC.Find_In_Table(dt_LM_NOT_Invoiced_Qty, "CF_ID,Product_ID", CF_ID, prID, "Qty")
                ' When spare-parts out is present, settlement intake is matching-out plus
                ' spare-parts out, with nulls as 0. Otherwise matching-out is copied as is, which
                ' may be DBNull.
                If Not IsDBNull(dr("备品出库")) Then
                    dr("结算本月入库") = DC.Isnull(dr("配套出库"), 0) + DC.Isnull(dr("备品出库"), 0)
                Else
                    dr("结算本月入库") = dr("配套出库")
                End If
                dr("结算数量") = DC.Find_In_Table(dt_Invoice, "CF_ID,Product_ID", CF_ID, prID, "InvoicedQty")

                dr("金额") = DC.Find_In_Table(dt_Invoice, "CF_ID,Product_ID", CF_ID, prID, "InvoicedValue")

                dr("本月退件") = dr("不合格入库")

                dr("结算本月结余") = DC.Find_In_Table(dt_Not_Invoiced_Qty, "CF_ID,Product_ID", CF_ID, prID, "Qty")

                dr("结余金额") = Format(DC.Isnull(DC.Find_In_Table(dt_Not_Invoiced_Qty, "CF_ID,Product_ID", CF_ID, prID, "Value"), 0), "###,###,###,###,###,##0.##")
                '结余金额汇总，结果类型：数，按第一行
                dr("结余金额汇总") = Format(DC.Isnull(DC.Find_In_Table_Compute(dt_Not_Invoiced_Qty, "CF_ID", CF_ID, "Sum(Value)"), 0), "###,###,###,###,###,##0.##")

                ' These payable, payment and penalty columns are keyed by CF_ID only, so their
                ' values repeat on every product row of the customer.
                dr("应收款上月结余") = DC.Find_In_Table(dt_LM_NotPay_Leave, "CF_ID", CF_ID, "LeftPay")
                dr("本月票额") = DC.Find_In_Table_Compute(dt_Invoice, "CF_ID", CF_ID, "Sum(InvoicedValue)")
                dr("转账") = DC.Find_In_Table(dt_Pay, "CF_ID", CF_ID, "Cash")
                dr("承兑") = DC.Find_In_Table(dt_Pay, "CF_ID", CF_ID, "Acceptance")

                dr("三包罚款") = DC.Find_In_Table(dtWarrent_Punish, "CF_ID", CF_ID, "InvoicedValue")
                ' The warranty penalty is the base penalty plus the deducted penalty, combined
                ' through PlusNullable and formatted to two decimals.
                dr("三包罚款") = DC.FormatDot2(DC.PlusNullable(dr("三包罚款"), DC.Find_In_Table(dtWarrent_Punish_K, "CF_ID", CF_ID, "InvoicedValue")))
                dr("应收款本月结余") = DC.Find_In_Table(dt_NotPay_Leave, "CF_ID", CF_ID, "LeftPay")

                '----read data end --------------------------------------------

                dr("期初未结算数量") = DC.Isnull(DC.Find_In_Table(dt_Pre_Year_Not_Invoiced_Qty, "CF_ID,Product_ID", CF_ID, prID, "Qty"), 0)
                dr("期初未结算金额") = DC.Isnull(DC.Find_In_Table(dt_Pre_Year_Not_Invoiced_Qty, "CF_ID,Product_ID", CF_ID, prID, "Value"), 0)
                '期初未结算金额汇总，结果类型：数，按第一行
                dr("期初未结算金额汇总") = Format(DC.Isnull(DC.Find_In_Table_Compute(dt_Pre_Year_Not_Invoiced_Qty, "CF_ID", CF_ID, "Sum(Value)"), 0), "###,###,###,###,###,##0.##")

                dr("累计入库") = DC.Find_In_Table(dt_In_Out_Accu, "CF_ID,Product_ID", CF_ID, prID, "SetIn")
                Dim oBE As Object = DC.Find_In_Table(dt_In_Out_Accu, "CF_ID,Product_ID", CF_ID, prID, "BackOut")
                ' With no accumulated spare-parts out, the cumulative out is the raw SetOut,
                ' possibly DBNull. Otherwise it is SetOut (null as 0) plus BackOut.
                If IsDBNull(oBE) Then
                    dr("累计出库") = DC.Find_In_Table(dt_In_Out_Accu, "CF_ID,Product_ID", CF_ID, prID, "SetOut")
                Else
                    dr("累计出库") = DC.Isnull(DC.Find_In_Table(dt_In_Out_Accu, "CF_ID,Product_ID", CF_ID, prID, "SetOut"), 0) + DC.Isnull(oBE, 0)
                End If

                ' For example, SetOut 10 at price 5 plus BackOut 2 at a back price of 7 gives 50 +
                ' 14 = 64, formatted to four decimals. Without BackOut, only 10 × 5 = 50 is used.
                If IsDBNull(dr("备品出库")) Then
                    dr("本月出库金额") = DC.FormatDot4(DC.Isnull(dr("配套出库"), 0) * decPrice)
                Else '实际本月出库金额并不是本月出库数量*单价，而是当月的出库单金额
                    Dim dOldPrice2 As Decimal = Get_Product_Price_Back(dt_Price, dt_OldPrice, CF_ID, prID)
                    dr("本月出库金额") = DC.FormatDot4(DC.Isnull(dr("配套出库"), 0) * decPrice + DC.Isnull(dr("备品出库"), 0) * dOldPrice2)
                End If
                ' The same helper runs on the monthly and the accumulated movement tables, giving
                ' customer-level monthly and cumulative out values repeated on each row.
                dr("本月出库金额汇总") = Cal_SetOut_BackOut_Value(CF_ID, dt_In_Out, dt_Price, dt_OldPrice)
                dr("累计出库金额") = Cal_SetOut_BackOut_Value(CF_ID, dt_In_Out_Accu, dt_Price, dt_OldPrice)
                dr("累计结算数量") = DC.Find_In_Table(dt_Invoiced_Accu, "CF_ID,Product_ID", CF_ID, prID, "InvoicedQty")
                dr("累计结算金额汇总") = DC.Find_In_Table_Compute(dt_Invoiced_Accu, "CF_ID", CF_ID, "Sum(InvoicedValue)")
                dr("累计回款") = DC.Find_In_Table(dtPay_Accu, "CF_ID", CF_ID, "Pay")

                dr("累计三包") = DC.Find_In_Table(dtWarrent_Punish_Accu, "CF_ID", CF_ID, "InvoicedValue")
                dr("累计三包") = DC.FormatDot2(DC.PlusNullable(dr("累计三包"), DC.Find_In_Table(dtWarrent_Punish_K_Accu, "CF_ID", CF_ID, "InvoicedValue")))
                dtLast.Rows.Add(dr)
            Next
        Next

        ' Clears the progress text once all rows are built.
        tssQueryStatus.Text = ""
        Application.DoEvents()

        '把0以下的数,转为"-"
        DC.CleanZero(dtLast, "配套入库,不合格入库,配套出库,备品出库,零售出库,0公里,三包,其它,不合格结余,在途,单价含税,库存金额(75%),结算本月入库,本月退件,结余金额,本月出库金额" & _
                                          ",累计出库,累计入库")
        Return dtLast
    End Function

    ''' <summary>
    ''' Fills the identity columns of a report row. A product found in dtProduct supplies every
    ''' column, including No and PS_ID. Otherwise the product is loaded by ID through ERP.t_Product,
    ''' and No and PS_ID stay DBNull.
    ''' </summary>
    Public Sub Fill_dr_Basic(ByVal dr As DataRow, ByVal CF As ERP.t_Customer_Facility, ByVal dtProduct As DataTable, ByVal Product_ID As Long)
        Dim dr2 As DataRow = DC.Find_In_Table_First_Row(dtProduct, "Product_ID", Product_ID)
        ' Customer columns always come from the CF object, so the customer name is filled in
        ' either branch.
        If dr2 Is Nothing = False Then
            dr("CF_ID") = CF.f_CF_ID
            dr("客户") = CF.f_CF_Chinese_Name
            dr("项目") = dr2("Program_Name")
            dr("No") = dr2("NO")
            dr("Product_ID") = dr2("Product_ID")
            dr("PS_ID") = dr2("PS_ID")
            dr("名称") = dr2("Product_Chinese_Name")
            dr("编码") = dr2("Abb")
            dr("客户图号") = dr2("Product_PartNo")
        Else 'cross product
            Dim Pro As New ERP.t_Product(Product_ID)
            dr("CF_ID") = CF.f_CF_ID
            dr("客户") = CF.f_CF_Chinese_Name
            dr("项目") = Pro.Program.f_Program_Name
            dr("Product_ID") = Pro.f_Product_ID
            dr("名称") = Pro.f_Product_Chinese_Name
            dr("编码") = Pro.f_Abb
            dr("客户图号") = Pro.f_Product_PartNo
        End If
    End Sub

    ''' <summary>
    ''' Two-step price lookup in the current price table only: the batch tax-inclusive price, then
    ''' the spare-parts price when the first is below 0.0001 in absolute value. A missing value
    ''' counts as 0.
    ''' </summary>
    Private Function Get_Product_Price(ByVal dtPrice As DataTable, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As Decimal
        Dim dPrice As Decimal
        dPrice = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", CF_ID, Product_ID, "批量含税价"), 0)
        If Math.Abs(dPrice) < 0.0001 Then
            dPrice = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", CF_ID, Product_ID, "备品含税价"), 0)
        End If

        Return dPrice
    End Function

    ''' <summary>
    ''' Falls through four sources in order: current batch price, current spare price, old batch
    ''' price, old spare price. It stops at the first value whose absolute size reaches 0.001. For
    ''' example, a current batch price of 0, a current spare price of 0 and an old batch price of
    ''' 12.5 return 12.5. If all four are missing, it returns 0.
    ''' </summary>
    Private Function Get_Product_Price(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As Decimal
        Dim dPrice As Decimal
        dPrice = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", CF_ID, Product_ID, "批量含税价"), 0)
        If Math.Abs(dPrice) < 0.001 Then
            dPrice = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", CF_ID, Product_ID, "备品含税价"), 0)
            If Math.Abs(dPrice) < 0.001 Then
                dPrice = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", CF_ID, Product_ID, "批量含税价"), 0)
                If Math.Abs(dPrice) < 0.001 Then
                    dPrice = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", CF_ID, Product_ID, "备品含税价"), 0)
                End If
            End If
        End If
        Return dPrice
    End Function

End Class
