' Builds a monthly sales, stock, invoicing and receivables report for one business unit, with one
' row per customer and product, and lays it out in a C1FlexGrid. Real_Time_Stat_Sale builds SQL
' text with the SQL_ functions, which read iBu, Ye and Mo as set by Ini_Data, and fetches each
' result into a DataTable. It then walks the customers and products found in the quantity and
' invoice tables and fills a 53-column table. Several columns hold customer totals that repeat on
' each of that customer's product rows. SetupColumnHeader, Format_Data and Merge_Data then work on
' the grid held in fgReport: they add group-title rows, number and format the rows, and merge the
' repeated customer columns.
Imports DataControl

''' <summary>
''' Before Real_Time_Stat_Sale is called, the caller must set the unit, year and month through
''' Ini_Data and assign StatusLabel, because the query builders and the progress updates use them
''' without checking.
''' </summary>
Public Class SaleReport_Union_Customer
    ''' <summary>
    ''' Report year and month. Every date window below is derived from them. Until Ini_Data sets
    ''' them they are 0, and New Date(0, 0, 1) in Get_SD or Get_ED throws.
    ''' </summary>
    Private Ye, Mo As Integer
    ''' <summary>
    ''' Its ID, Company.ID, Lot_Table and Get_Ac_Books_byType results are spliced into nearly every
    ''' SQL string, so it must be set before any query is built.
    ''' </summary>
    Private iBu As ERP.Bu
    Public Property Bu() As ERP.Bu
        Get
            Return iBu
        End Get
        Set(ByVal value As ERP.Bu)
            iBu = value
        End Set
    End Property
    ''' <summary>
    ''' Only stores the three values; nothing is queried here, so calling it again just retargets
    ''' the next Real_Time_Stat_Sale run.
    ''' </summary>
    Public Sub Ini_Data(ByVal _B As ERP.Bu, ByVal _Ye As Integer, ByVal _Mo As Integer)
        iBu = _B
        Ye = _Ye
        Mo = _Mo
    End Sub
    Private dgvRDetail As DataGridView
    Private fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' SetupColumnHeader, Format_Data and Merge_Data index this grid's columns by the report's
    ''' column names, so it must already carry columns with those names when they run.
    ''' </summary>
    Public Property fgReport() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgMR
        End Get
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgMR = value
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

    Private CheckDetailStop As Boolean = False
    Private lbl As C1.Win.C1Ribbon.RibbonLabel
    Public Property ShowCellInfoLabel() As C1.Win.C1Ribbon.RibbonLabel
        Get
            Return lbl
        End Get
        Set(ByVal value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = value
        End Set
    End Property
    Private tssQueryStatus As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Real_Time_Stat_Sale writes progress text to this label before each fetch and never checks it
    ''' for Nothing, so it has to be assigned before the report runs.
    ''' </summary>
    Public Property StatusLabel() As System.Windows.Forms.ToolStripStatusLabel
        Get
            Return tssQueryStatus
        End Get
        Set(ByVal value As System.Windows.Forms.ToolStripStatusLabel)
            tssQueryStatus = value
        End Set
    End Property
    ''' <summary>
    ''' Fetches every source table first, in a fixed order, with a progress message before each
    ''' fetch. Only then does it loop over customers and their products, filling one row each.
    ''' Quantity columns come from lookups keyed by Customer_ID and PS_ID. Receivable, payment and
    ''' penalty columns are keyed by Customer_ID alone, so they repeat on each product row of a
    ''' customer. Finally the zero-prone columns listed at the end go through DC.CleanZero, and the
    ''' table is returned.
    ''' </summary>
    Public Function Real_Time_Stat_Sale() As DataTable
        '------------------------------------------------------------------------------------------------
        ' ''1) 确定上月、本月的开始结束日期：获取某时间段入/出库数据(分地点)
        '2）上月在途：	Sum(于发货时间小于本月开始日期，于到工厂日期大于等于本月开始日期，于发货时间大于等于上月开始时间中的发货数量)
        '3)  本月收到合格数=上月在途+本月入合格品模式：  操作合格品入的合格数量、确认入合格数量、本月调入合格数量、本月售后客户回收数量
        '                                             上月托收交本月确认合格的商品、三包退货中检测合格的件、因虚收退回合格入库然后售出的件、用户调换售出的件、销售商品尺寸误差杂品售出都不需正常入库再售出的数量扣减
        '上月指月中存在于其它地点到本地点未收到的货物，未确认入库故，本月确认后结余。计算*扣减哪个月保存的入库数量
        '对发货时间距当月已很长时间的未收到的货物，本月求结余时不再考虑，直接不再去处理
        '4)  本月售出数量=	每日填单结余中该日的（公司出库+零售出库+其它出库）+ 三包换出的周期件（表Cu_Ac）+ 0公里检测不合格后直接调出的
        '                  (领料扣减由于质量问题的出库数量，如果需要则直接在入库上退货处理)
        '5) 在库数量：合格、不合格
        '6) 客户实收数量：月中的出库数量+（出入总±虚收/少发数量）
        'a) 正确发货：客户丢件赔付、少付
        'b) 合计错发：客户未退货的错发客户实收中不加，公司的补发，客户实收中扣减已补发的那部分。客户急需的件由客户发出的，公司再补发回执再发起发票，并之后再扣减
        'c) 虚报：客户多付、公司虚报退回客户实收仍加，然后再退回公司
        '------------------------------------------------------------------------------------------------

        Dim YLst As Integer = DC.GetLM_Ye(New Date(Me.Ye, Me.Mo, 1))
        ' YLst and MLst drive the prior-period calls of SQL_OnWay_V2 and SQL_Not_Invoiced_Qty.
        ' SQL_Inv_Lm reaches the same cut-off differently, by using the first day of the report
        ' month as its exclusive upper bound.
        Dim MLst As Integer = DC.GetLM_Mo(New Date(Me.Ye, Me.Mo, 1))

        ' Stock in the InvestAndAsset books dated before the report month starts. It is the stock
        ' half of 上月结余; the other half is the previous month's on-way quantity.
        Dim sSQLLmInv As String = SQL_Inv_Lm()
        ' Setting the text and calling Application.DoEvents lets the window repaint the status
        ' before the next fetch starts. Each fetch below repeats this pattern.
        tssQueryStatus.Text = "查询上月库存结余" : Application.DoEvents()
        Dim dtInvest As DataTable = DC.GetTable(sSQLLmInv, True)

        ' On-way quantity at the end of the previous month. The loop adds it to the opening
        ' balance and subtracts it from this month's set-in receipts.
        Dim sSQLLmOnWay_V2 As String = SQL_OnWay_V2(YLst, MLst)
        tssQueryStatus.Text = "查询上月在途" : Application.DoEvents()
        Dim dtLmOnWay As DataTable = DC.GetTable(sSQLLmOnWay_V2, True)
        ' On-way quantity at the end of the report month. It appears both in 在途 and in the 配套入库
        ' adjustment.
        Dim sSQLOnWay_V2 As String = SQL_OnWay_V2(Ye, Mo)
        tssQueryStatus.Text = "查询本月在途" : Application.DoEvents()
        Dim dtOnWay As DataTable = DC.GetTable(sSQLOnWay_V2, True)

        Dim sSQLIn_Out As String = SQL_In_Out()
        tssQueryStatus.Text = "查询本月出入库" : Application.DoEvents()
        ' Monthly movement table with eight columns per customer and product (SetIn, NGIn, SetOut,
        ' BackOut, RetailOut, NGOut, WarrantIn, OtherOut). Most quantity columns of a row are read
        ' from it.
        Dim dtIOBook As DataTable = DC.GetTable(sSQLIn_Out, True)
        ' Feeds only 公司出库. It is not passed to GetCustomerList or GetPSList, so a customer or
        ' product that appears only here gets no row.
        Dim dtLocalOut As DataTable = DC.GetTable(SQL_Local_Out(), True)

        Dim sSQLInv As String = SQL_Inv()
        tssQueryStatus.Text = "查询本月库存结余" : Application.DoEvents()
        Dim dtInv As DataTable = DC.GetTable(sSQLInv, True)

        ' The not-yet-invoiced balance at the end of the previous month fills 结算上月结余. The same
        ' builder is called again below for the current month and for the previous year end.
        Dim sSQLNotTi As String = SQL_Not_Invoiced_Qty(YLst, MLst)
        tssQueryStatus.Text = "查询上月未开票结余" : Application.DoEvents()
        Dim dtNotInvoiceLm As DataTable = DC.GetTable(sSQLNotTi, True)

        Dim sSQLTi As String = SQL_Invoiced()
        tssQueryStatus.Text = "查询本月开票" : Application.DoEvents()
        Dim dtInvoiceBook As DataTable = DC.GetTable(sSQLTi, True)

        Dim sSQLNotTi2 As String = SQL_Not_Invoiced_Qty(Ye, Mo)
        tssQueryStatus.Text = "查询本月未开票结余" : Application.DoEvents()
        Dim dtNotInvoice As DataTable = DC.GetTable(sSQLNotTi2, True)

        ' dtPrice holds prices in force on the month's first day and dtOldPrice holds expired
        ' ones. Get_PS_Price looks in the first table and then falls back to the second.
        Dim sSQLPrice As String = SQL_Get_Price()
        tssQueryStatus.Text = "查询价格" : Application.DoEvents()
        Dim dtPrice As DataTable = DC.GetTable(sSQLPrice, True)
        Dim dtOldPrice As DataTable = DC.GetTable(SQL_Get_OldPrice(), True)

        Dim sSQLLmPay As String = SQL_NotPay_Lm()
        tssQueryStatus.Text = "查询上月应付款结余" : Application.DoEvents()
        ' Receivable balance before the month starts, followed by the month's payments and the
        ' receivable balance at month end. All three are keyed by Customer_ID only.
        Dim dtBalLm As DataTable = DC.GetTable(sSQLLmPay, True)
        Dim sSQLPay As String = SQL_Pay()
        tssQueryStatus.Text = "查询本月支付" : Application.DoEvents()
        Dim dtPay As DataTable = DC.GetTable(sSQLPay, True)
        Dim sSQLNotPay As String = SQL_NotPay()
        tssQueryStatus.Text = "查询本月应付款结余" : Application.DoEvents()
        Dim dtBal As DataTable = DC.GetTable(sSQLNotPay, True)

        Dim sSQLW As String = SQL_Warrent_Punish()
        tssQueryStatus.Text = "查询三包罚款" : Application.DoEvents()
        ' Type-4 invoices of the month, negated. The loop adds dtWarrentIn (the negated value of
        ' ordinary invoices tied to title-2351 sale values) to it to form 三包罚款.
        Dim dtDebt As DataTable = DC.GetTable(sSQLW, True)

        Dim dtWarrentIn As DataTable = DC.GetTable(SQL_Warrent_Punish_Kou(), True)

        ' Passing Ye - 1 and month 12 makes the cut-off the first day of Ye, because
        ' SQL_Not_Invoiced_Qty ends its window one month after the month it is given. This yields
        ' the balance not yet invoiced at the start of the year, which fills the 期初未结算 columns.
        Dim sSQLNotTi3 As String = SQL_Not_Invoiced_Qty(Ye - 1, 12)
        tssQueryStatus.Text = "查询上年未开票结余" : Application.DoEvents()
        Dim dtLyNotInvoice As DataTable = DC.GetTable(sSQLNotTi3, True)

        Dim sSQLIn_Out_Accu As String = SQL_In_Out_Accu()
        tssQueryStatus.Text = "查询累计出入库" : Application.DoEvents()
        ' Year-to-date counterparts run from the first day of Ye to the end of the report month.
        ' They feed the 累计 columns.
        Dim dtIOBookA As DataTable = DC.GetTable(sSQLIn_Out_Accu, True)

        Dim sSQLTiA As String = SQL_Invoiced_Accu()
        tssQueryStatus.Text = "查询累计开票" : Application.DoEvents()
        Dim dtInvoiceBookA As DataTable = DC.GetTable(sSQLTiA, True)

        Dim sSQLPayA As String = SQL_Pay_Accu()
        tssQueryStatus.Text = "查询累计支付" : Application.DoEvents()
        Dim dtPayA As DataTable = DC.GetTable(sSQLPayA, True)

        Dim sSQLWA As String = SQL_Warrent_Punish_Accu()
        tssQueryStatus.Text = "查询累计三包罚款" : Application.DoEvents()
        Dim dtDebtA As DataTable = DC.GetTable(sSQLWA, True)

        Dim dtWarrentInA As DataTable = DC.GetTable(SQL_Warrent_Punish_Kou_Accu(), True)

        Dim dt As DataTable
        ' A zero-row query defines the report's 53 columns. SetupColumnHeader's two title lists
        ' follow this exact column order, so adding, removing or moving a column here means
        ' changing those lists too.
        dt = DC.GetTable("Select Top 0 0 As Customer_ID, " & _
                         "'' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本, " & _
                         "0 As 上月结余,0 As 公司出库, 0 As 配套入库,0 As 不合格入库, 0 As 配套出库, 0 As 备品出库, " & _
                         "0 As 零售出库, 0 As [0公里],0 As 三包, 0 As 其它,  0.0 As 本月出库金额,0 As 本月结余, 0 As 合格结余, " & _
                         "0 As 不合格结余,0 As 在途, 0.0 As [库存金额(75%)], 0.0 As 库存金额汇总,0 As 结算上月结余, 0 As 结算本月入库, " & _
                         "0 As 结算数量, 0.0 As 单价含税, 0.0 As 金额, 0 As 本月退件, 0 As 结算本月结余, 0.0 As 结余金额,0.0 As 结余金额汇总," & _
                         "0.0 As 应收款上月结余, 0.0 As 本月票额, 0.0 As 转账, 0.0 as 承兑, 0.0 As 三包罚款, 0.0 As 应收款本月结余," & _
                         "0 As 期初未结算数量, 0.0 As 期初未结算金额, 0.0 As 期初未结算金额汇总," & _
                         "0.0 As 累计入库, 0.0 As 累计出库, 0.0 As 本月出库金额汇总, 0.0 As 累计出库金额, 0.0 As 累计结算数量, 0.0 As 累计结算金额汇总, " & _
                         "0.0 As 累计回款, 0.0 As 累计三包 ", True)

        ' Customers are the union of Customer_ID values across the eight quantity and invoice
        ' tables, in first-seen order. Price, payment, penalty and local-out tables add no
        ' customers, so a customer with only payments gets no row.
        Dim lstC As List(Of Long) = GetCustomerList(dtInvest, dtLmOnWay, dtIOBook, dtInv, dtOnWay, dtNotInvoiceLm, dtInvoiceBook, dtNotInvoice)
        tssQueryStatus.Text = "查询客户信息" : Application.DoEvents()
        Dim dtC As DataTable = DC.GetTable("Select CF_ID, CF_Chinese_Name From Customer_Facility Where CF_ID In " & dc.SQL_Get_List_For_In(lstC), True)

        ' Products are collected from the same eight tables. The product list then restricts the
        ' master-data query below.
        Dim lstP As List(Of Long) = GetPSList(dtInvest, dtLmOnWay, dtIOBook, dtInv, dtOnWay, dtNotInvoiceLm, dtInvoiceBook, dtNotInvoice)
        tssQueryStatus.Text = "查询产品信息"
        ' Product master data per customer through the program links. A product reached through
        ' several programs gives several rows here, and the loop asks only for the first one that
        ' matches the customer and PS_ID.
        Dim dtP As DataTable = DC.GetTable("Select CF.Customer_ID, Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID," & _
                                           "Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version " & _
                                           " From PS_Version " & _
                                           " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & _
                                           " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                                           " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " & _
                                           " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " & _
                                           " Inner Join Customer_Facility As CF On CF.CF_ID=Cu_Pm.CF_ID " & _
                                           " Where PS_Version.PS_ID In " + dc.SQL_Get_List_For_In(lstP), True)
        Application.DoEvents()

        tssQueryStatus.Text = "构造表格内容" : Application.DoEvents()
        For Each _Cu_ID As Long In lstC

            ' GetCu_PSList returns the customer's products in program order. Because every row for
            ' one customer is added in one pass, that customer's rows stay adjacent, which the
            ' merges in Merge_Data act on.
            Dim lstPS As List(Of Long) = GetCu_PSList(_Cu_ID, dtInvest, dtLmOnWay, dtIOBook, dtInv, dtOnWay, dtNotInvoiceLm, dtInvoiceBook, dtNotInvoice)

            ' Built once per customer, and only its Chinese name is read, for each product row.
            Dim oC As New ERP.t_Customer(_Cu_ID)

            For Each _PS_ID As Long In lstPS
                Dim dr As DataRow = dt.NewRow
                ' The match needs both Customer_ID and PS_ID, so master data listed under another
                ' customer's program is not used for this customer.
                Dim drP As DataRow = dc.Find_In_Table_First_Row(dtP, "Customer_ID,PS_ID", New Object() {_Cu_ID, _PS_ID})
                If Not drP Is Nothing Then
                    dr("Customer_ID") = _Cu_ID : dr("客户") = oC.f_Customer_Chinese_Name
                    dr("项目") = drP("Program_Name") : dr("No") = drP("NO")
                    dr("Product_ID") = drP("Product_ID") : dr("PS_ID") = _PS_ID
                    dr("名称") = drP("Product_Chinese_Name") : dr("编码") = drP("Abb")
                    dr("客户图号") = drP("Product_PartNo") : dr("版本") = drP("PS_Version")
                Else
                    ' When the program join gives no row, the descriptive fields come from an
                    ' ERP.t_Ps_Version object instead. This branch never sets No, so that cell
                    ' stays empty.
                    Dim oP As New ERP.t_Ps_Version(_PS_ID)
                    dr("Customer_ID") = _Cu_ID : dr("客户") = oC.f_Customer_Chinese_Name
                    dr("项目") = oP.Product.Program.f_Program_Name
                    dr("Product_ID") = oP.f_Product_ID : dr("PS_ID") = _PS_ID
                    dr("名称") = oP.Product.f_Product_Chinese_Name : dr("编码") = oP.Product.f_Abb
                    dr("客户图号") = oP.Product.f_Product_PartNo : dr("版本") = oP.f_PS_Version

                End If

                ' Example: 8 units on way at the previous month end and 30 in stock before the
                ' month gives 上月结余 = 38.
                Dim LastMoQty As Decimal = DC.Isnull(DC.Find_In_Table(dtLmOnWay, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "Qty"), 0)

                Dim LastMoInvQty As Decimal = DC.Isnull(DC.Find_In_Table(dtInvest, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "Qty"), 0)

                dr("上月结余") = LastMoQty + LastMoInvQty

                ' Stored as the lookup returns it, with no zero default. 公司出库 is in the column
                ' list handed to DC.CleanZero at the end.
                dr("公司出库") = DC.Find_In_Table(dtLocalOut, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "Qty")

                ' Example: SetIn 50, previous on-way 8 and current on-way 5 give 配套入库 = 50 - 8 + 5
                ' = 47. LastMoQty is already inside 上月结余, and OnWayQty is inside 本月结余 through 在途.
                ' So opening balance plus 配套入库 differs from the closing balance only by stock
                ' movements, with on-way goods on both sides.
                Dim SetIn As Decimal = DC.Isnull(DC.Find_In_Table(dtIOBook, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "SetIn"), 0)
                Dim OnWayQty As Decimal = DC.Isnull(DC.Find_In_Table(dtOnWay, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "Qty"), 0)

                dr("配套入库") = SetIn - LastMoQty + OnWayQty

                ' The outflow columns come from dtIOBook as stored. Note the mapping: 0公里 takes
                ' NGOut and 三包 takes WarrantIn.
                dr("不合格入库") = DC.Find_In_Table(dtIOBook, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "NGIn")

                dr("配套出库") = DC.Find_In_Table(dtIOBook, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "SetOut")
                dr("备品出库") = DC.Find_In_Table(dtIOBook, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "BackOut")
                dr("零售出库") = DC.Find_In_Table(dtIOBook, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "RetailOut")
                dr("0公里") = DC.Find_In_Table(dtIOBook, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "NGOut")
                dr("三包") = DC.Find_In_Table(dtIOBook, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "WarrantIn")
                dr("其它") = DC.Find_In_Table(dtIOBook, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "OtherOut")

                ' Statuses 101 and 106 count toward GoodQty, and 107 and 102 toward NGQty (see
                ' SQL_Inv).
                dr("合格结余") = DC.Find_In_Table(dtInv, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "GoodQty")

                dr("不合格结余") = DC.Find_In_Table(dtInv, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "NGQty")

                dr("在途") = DC.Find_In_Table(dtOnWay, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "Qty")

                ' Example: good 20, not good 3 and on way 5 give 本月结余 = 28.
                dr("本月结余") = DC.Isnull(dr("合格结余"), 0) + DC.Isnull(dr("不合格结余"), 0) + DC.Isnull(dr("在途"), 0)

                ' Uses the four-step fallback: current bulk price, then current spare-part price,
                ' then the same two from the expired prices.
                Dim sngPrice As Decimal = Get_PS_Price(dtPrice, dtOldPrice, _Cu_ID, _PS_ID)

                ' A zero price leaves 单价含税 empty instead of writing 0. The formulas below read it
                ' through Isnull with a default of 0.
                If Not sngPrice = 0 Then
                    dr("单价含税") = sngPrice
                End If

                ' Only good stock and on-way goods are valued; not-good stock is left out.
                ' Example: good 10, on way 4 and unit price 20 give 14 × 20 × 0.75 = 210, which
                ' Format writes as the text "210".
                dr("库存金额(75%)") = Format((DC.Isnull(dr("合格结余"), 0) + DC.Isnull(dr("在途"), 0)) * DC.Isnull(dr("单价含税"), 0) * 0.75, "###,###,###,###,###,##0.##")
                ' A customer-level total, recomputed for every product row of the same customer,
                ' so every one of those rows carries the same figure.
                dr("库存金额汇总") = Cal_Inv_Value_90P_CF(_Cu_ID, dtInv, dtOnWay, dtPrice, dtOldPrice)

                dr("结算上月结余") = DC.Find_In_Table(dtNotInvoiceLm, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "Qty")

                ' When 备品出库 is null, the cell copies 配套出库 as it is. Otherwise both are added with
                ' 0 for a missing value; for example, 配套出库 30 and 备品出库 5 give 35.
                If IsDBNull(dr("备品出库")) Then
                    dr("结算本月入库") = dr("配套出库")
                Else
                    dr("结算本月入库") = DC.Isnull(dr("配套出库"), 0) + DC.Isnull(dr("备品出库"), 0)
                End If


                dr("结算数量") = DC.Find_In_Table(dtInvoiceBook, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "InvoicedQty")
                dr("金额") = DC.Find_In_Table(dtInvoiceBook, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "InvoicedValue")

                ' The return column mirrors 不合格入库 exactly, so both show the same figure.
                dr("本月退件") = dr("不合格入库")

                dr("结算本月结余") = DC.Find_In_Table(dtNotInvoice, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "Qty")
                ' 结余金额 is this product's uninvoiced value. 结余金额汇总 sums Value over every row of the
                ' customer in dtNotInvoice, including products that get no row of their own here.
                dr("结余金额") = Format(DC.Isnull(DC.Find_In_Table(dtNotInvoice, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "Value"), 0), "###,###,###,###,###,##0.##")
                dr("结余金额汇总") = Format(DC.Isnull(DC.Find_In_Table_Compute(dtNotInvoice, "Customer_ID", {_Cu_ID}, "Sum(Value)"), 0), "###,###,###,###,###,##0.##")

                ' Receivable columns are read by Customer_ID alone, so each product row of a
                ' customer repeats them. Merge_Data later merges them by Customer_ID.
                dr("应收款上月结余") = DC.Find_In_Table(dtBalLm, "Customer_ID", {_Cu_ID}, "LeftPay")

                ' The month's invoiced value for the whole customer, summed over its rows in
                ' dtInvoiceBook.
                dr("本月票额") = DC.Find_In_Table_Compute(dtInvoiceBook, "Customer_ID", {_Cu_ID}, "Sum(InvoicedValue)")
                ' Cash counts payments with Is_Acceptance 0 or null, and 承兑 counts those with
                ' Is_Acceptance 1 (see SQL_Pay).
                dr("转账") = DC.Find_In_Table(dtPay, "Customer_ID", {_Cu_ID}, "Cash")
                dr("承兑") = DC.Find_In_Table(dtPay, "Customer_ID", {_Cu_ID}, "Acceptance")
                ' The penalty is built in two steps. First comes the type-4 invoice value; the
                ' next line adds the goods-offset value from dtWarrentIn through PlusNullable and
                ' rounds with FormatDot2.
                dr("三包罚款") = DC.Find_In_Table(dtDebt, "Customer_ID", {_Cu_ID}, "InvoicedValue")

                '用货抵偿的三包罚款要抵入
                dr("三包罚款") = dc.FormatDot2(dc.PlusNullable(dr("三包罚款"), DC.Find_In_Table(dtWarrentIn, "Customer_ID", {_Cu_ID}, "InvoicedValue")))
                dr("应收款本月结余") = DC.Find_In_Table(dtBal, "Customer_ID", {_Cu_ID}, "LeftPay")

                ' Balances at the start of the year come from the Ye - 1, month 12 query. Quantity
                ' and value default to 0 here, unlike most lookups.
                dr("期初未结算数量") = DC.Isnull(DC.Find_In_Table(dtLyNotInvoice, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "Qty"), 0)
                dr("期初未结算金额") = DC.Isnull(DC.Find_In_Table(dtLyNotInvoice, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "Value"), 0)
                dr("期初未结算金额汇总") = Format(DC.Isnull(DC.Find_In_Table_Compute(dtLyNotInvoice, "Customer_ID", {_Cu_ID}, "Sum(Value)"), 0), "###,###,###,###,###,##0.##")

                dr("累计入库") = DC.Find_In_Table(dtIOBookA, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "SetIn")
                ' Year-to-date spare-part quantity. It decides below whether 累计出库 is SetOut alone
                ' or SetOut plus spare parts, the same rule used for 结算本月入库.
                Dim v备品 As Object = DC.Find_In_Table(dtIOBookA, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "BackOut")


                If IsDBNull(v备品) Then
                    dr("累计出库") = DC.Find_In_Table(dtIOBookA, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "SetOut")
                Else
                    dr("累计出库") = DC.Isnull(DC.Find_In_Table(dtIOBookA, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "SetOut"), 0) + DC.Isnull(v备品, 0)
                End If


                ' Example: 配套出库 30 at 单价含税 20 and 备品出库 5 at spare price 24 give 600 + 120 = 720,
                ' rounded by FormatDot4. The spare price is read from dtPrice only, with no
                ' fallback to expired prices, while 单价含税 came through the fallback.
                If IsDBNull(dr("备品出库")) Then
                    dr("本月出库金额") = DC.FormatDot4(DC.Isnull(dr("配套出库"), 0) * DC.Isnull(dr("单价含税"), 0))
                Else
                    '计算本月出库金额
                    Dim sngPs As Decimal = DC.Isnull(DC.Find_In_Table(dtPrice, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "备品含税价"), 0)
                    dr("本月出库金额") = DC.FormatDot4(DC.Isnull(dr("配套出库"), 0) * DC.Isnull(dr("单价含税"), 0) + DC.Isnull(dr("备品出库"), 0) * sngPs)
                End If

                ' Customer totals of set-out plus spare-part value. The year-to-date figure prices
                ' its quantities with the prices in force on the report month's first day.
                dr("本月出库金额汇总") = Cal_SetOut_BackOut_Value(_Cu_ID, dtIOBook, dtPrice)
                dr("累计出库金额") = Cal_SetOut_BackOut_Value(_Cu_ID, dtIOBookA, dtPrice)

                dr("累计结算数量") = DC.Find_In_Table(dtInvoiceBookA, "Customer_ID,PS_ID", {_Cu_ID, _PS_ID}, "InvoicedQty")
                dr("累计结算金额汇总") = DC.Find_In_Table_Compute(dtInvoiceBookA, "Customer_ID", {_Cu_ID}, "Sum(InvoicedValue)")

                ' 累计回款 takes the year-to-date Pay column, which includes payments counted neither
                ' as cash nor as acceptance.
                dr("累计回款") = DC.Find_In_Table(dtPayA, "Customer_ID", {_Cu_ID}, "Pay")
                dr("累计三包") = DC.Find_In_Table(dtDebtA, "Customer_ID", {_Cu_ID}, "InvoicedValue")
                dr("累计三包") = dc.FormatDot2(dc.PlusNullable(dr("累计三包"), DC.Find_In_Table(dtWarrentInA, "Customer_ID", {_Cu_ID}, "InvoicedValue")))


                dt.Rows.Add(dr)
            Next

        Next
        ' Clearing the text marks the end of the run on the status bar.
        tssQueryStatus.Text = "" : Application.DoEvents()

        ' Customer-level totals and the 累计 value columns are not in this list, so they pass
        ' through DC.CleanZero untouched.
        DC.CleanZero(dt, "公司出库,配套入库,不合格入库,配套出库,备品出库,零售出库,0公里,三包,其它,不合格结余,在途,单价含税,库存金额(75%),结算本月入库,本月退件,结余金额,本月出库金额,累计出库,累计入库")
        Return dt
    End Function

    ''' <summary>
    ''' Reads the bulk price and uses the spare-part price instead when the bulk price is within
    ''' 0.0001 of zero. It looks only at the one table it is given.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal Customer_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Dim sngPrice As Decimal = DC.Isnull(DC.Find_In_Table(dtPrice, "Customer_ID,PS_ID", {Customer_ID, PS_ID}, "批量含税价"), 0)
        If Math.Abs(sngPrice) < 0.0001 Then sngPrice = DC.Isnull(DC.Find_In_Table(dtPrice, "Customer_ID,PS_ID", {Customer_ID, PS_ID}, "备品含税价"), 0)
        Return sngPrice
    End Function

    ''' <summary>
    ''' Tries four sources in order and stops at the first price whose absolute value is at least
    ''' 0.0001: current bulk, current spare, expired bulk, expired spare. Example: current bulk 0,
    ''' current spare 0 and expired bulk 18 give 18. When all four are empty, it returns 0.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal Customer_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Dim sngPrice As Decimal = DC.Isnull(DC.Find_In_Table(dtPrice, "Customer_ID,PS_ID", {Customer_ID, PS_ID}, "批量含税价"), 0)
        If Math.Abs(sngPrice) < 0.0001 Then
            sngPrice = DC.Isnull(DC.Find_In_Table(dtPrice, "Customer_ID,PS_ID", {Customer_ID, PS_ID}, "备品含税价"), 0)

            If Math.Abs(sngPrice) < 0.0001 Then
                sngPrice = DC.Isnull(DC.Find_In_Table(dtOldPrice, "Customer_ID,PS_ID", {Customer_ID, PS_ID}, "批量含税价"), 0)

                If Math.Abs(sngPrice) < 0.0001 Then
                    sngPrice = DC.Isnull(DC.Find_In_Table(dtOldPrice, "Customer_ID,PS_ID", {Customer_ID, PS_ID}, "备品含税价"), 0)
                End If
            End If


        End If
        Return sngPrice
    End Function

    ''' <summary>
    ''' Sums good stock and on-way quantity for one customer at 75% of the fallback price, over that
    ''' customer's rows in both tables. Not-good stock is excluded. The Decimal total passes through
    ''' Format before it is returned.
    ''' </summary>
    Private Function Cal_Inv_Value_90P_CF(ByVal Customer_ID As Integer, ByVal dtInv As DataTable, ByVal dtOnWay As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim dr() As DataRow = dtInv.Select("Customer_ID=" & Customer_ID)
        Dim sng As Decimal = 0.0
        For i As Integer = 0 To dr.Length - 1
            Dim PS_ID As Long = dr(i)("PS_ID")
            Dim sngPrice As Decimal = Get_PS_Price(dtPrice, dtOldPrice, Customer_ID, PS_ID)
            Dim sng2 As Decimal = dr(i)("GoodQty") * sngPrice * 0.75
            sng += sng2
        Next
        Dim dr1() As DataRow = dtOnWay.Select("Customer_ID=" & Customer_ID)
        For i As Integer = 0 To dr1.Length - 1
            Dim PS_ID As Long = dr1(i)("PS_ID")
            Dim sngPrice As Decimal = Get_PS_Price(dtPrice, dtOldPrice, Customer_ID, PS_ID)

            Dim sng2 As Decimal = dr1(i)("Qty") * sngPrice * 0.75
            sng += sng2
        Next

        Return Format(sng, "###,###,###,###,###,##0.##")
    End Function

    ''' <summary>
    ''' Values one customer's uninvoiced quantities at the fallback price, with no 75% factor, and
    ''' sums them over that customer's rows.
    ''' </summary>
    Private Function Cal_Invoiced_Value_Not_Pay(ByVal Customer_ID As Integer, ByVal dtNotInvoice As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim dr() As DataRow = dtNotInvoice.Select("Customer_ID=" & Customer_ID)
        Dim sng As Decimal = 0.0
        For i As Integer = 0 To dr.Length - 1
            Dim PS_ID As Long = dr(i)("PS_ID")
            Dim sngPrice As Decimal = Get_PS_Price(dtPrice, dtOldPrice, Customer_ID, PS_ID)
            Dim sng2 As Decimal = dr(i)("Qty") * sngPrice
            sng += sng2
        Next
        Return Format(sng, "###,###,###,###,###,##0.##")
    End Function

    ''' <summary>
    ''' For each of the customer's movement rows it computes SetOut × current bulk price plus
    ''' BackOut × current spare price. A product with no current price adds 0, since expired prices
    ''' are not consulted. Example: SetOut 10 at 15 and BackOut 2 at 20 add 190.
    ''' </summary>
    Private Function Cal_SetOut_BackOut_Value(ByVal Customer_ID As Integer, ByVal dtIO As DataTable, ByVal dtPrice As DataTable) As Decimal
        Dim dr() As DataRow = dtIO.Select("Customer_ID=" & Customer_ID)
        Dim sng As Decimal = 0.0
        For i As Integer = 0 To dr.Length - 1
            Dim PS_ID As Long = dr(i)("PS_ID")

            Dim sngPrice As Decimal = DC.Isnull(DC.Find_In_Table(dtPrice, "Customer_ID,PS_ID", {Customer_ID, PS_ID}, "批量含税价"), 0)

            Dim sng1 As Decimal = dr(i)("SetOut") * sngPrice

            Dim sngBP As Decimal = DC.Isnull(DC.Find_In_Table(dtPrice, "Customer_ID,PS_ID", {Customer_ID, PS_ID}, "备品含税价"), 0)
            Dim sng2 As Decimal = DC.Isnull(dr(i)("BackOut"), 0) * sngBP

            sng = sng + sng1 + sng2
        Next
        Return Format(sng, "###,###,###,###,###,##0.##")
    End Function

    ''' <summary>
    ''' Collects distinct Customer_ID values from every table given, in first-seen order. Every
    ''' table must have a Customer_ID column.
    ''' </summary>
    Private Function GetCustomerList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim lst As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim _dt As DataTable = dt(i)
            For j As Integer = 0 To _dt.Rows.Count - 1
                Dim _id As Integer = _dt.Rows(j)("Customer_ID")
                If Not lst.Contains(_id) Then lst.Add(_id)
            Next
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Same scan as GetCustomerList, but over PS_ID. The result only narrows the master-data query,
    ''' so its order does not matter.
    ''' </summary>
    Private Function GetPSList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim lst As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim _dt As DataTable = dt(i)
            For j As Integer = 0 To _dt.Rows.Count - 1
                Dim _id As Integer = _dt.Rows(j)("PS_ID")
                If Not lst.Contains(_id) Then lst.Add(_id)
            Next
        Next
        Return lst
    End Function

    ''' <summary>
    ''' First gathers the customer's distinct PS_IDs from every table given, then re-queries to
    ''' order them by the customer program number, program and position. The ordered list replaces
    ''' the gathered one.
    ''' </summary>
    Private Function GetCu_PSList(ByVal Cu_ID As Integer, ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim lst As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim _dr() As DataRow = dt(i).Select("Customer_ID=" & Cu_ID)
            For j As Integer = 0 To _dr.Length - 1
                Dim _id As Integer = _dr(j)("PS_ID")
                If Not lst.Contains(_id) Then lst.Add(_id)
            Next
        Next
        ' Distinct is needed because the left joins repeat a product once per program link. The In
        ' list is never empty here, because the customer itself was found in at least one of the
        ' tables scanned above.
        lst = dc.Column_To_ListOfLong(dc.GetTable("Select PS_Version.PS_ID" & _
                    " From PS_Version " & _
                    " Inner Join Product On PS_Version.Product_ID=Product.Product_ID " & _
                    " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                    " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " & _
                    " Left Join Customer_Facility As CF On CF.CF_ID=Cu_Pm.CF_ID And CF.Customer_ID=" & Cu_ID & _
                    " Where PS_Version.PS_ID In " & dc.SQL_Get_List_For_In(lst) & _
                    " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "PS_ID").Distinct().ToList()
        Return lst
    End Function

    ''' <summary>
    ''' Start of the report month. Together with Get_ED it forms the half-open window [start, start
    ''' of next month) used by every monthly query.
    ''' </summary>
    Private Function Get_SD() As Date
        Return New Date(Ye, Mo, 1)
    End Function
    Private Function Get_SD(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Return New Date(Ye, Mo, 1)
    End Function
    ''' <summary>
    ''' DateAdd carries the year over, so for Mo = 12 the end falls on month 1 of Ye + 1.
    ''' </summary>
    Private Function Get_ED() As Date
        Dim dt As Date = New Date(Ye, Mo, 1)
        dt = DateAdd(DateInterval.Month, 1, dt)
        Return dt
    End Function
    Private Function Get_ED(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Dim dt As Date = New Date(Ye, Mo, 1)
        dt = DateAdd(DateInterval.Month, 1, dt)
        Return dt
    End Function

    ''' <summary>
    ''' Stock balance before the report month, per customer and product, across all InvestAndAsset
    ''' books. dtEndOfMonth holds the first day of the month and is used as an exclusive bound.
    ''' </summary>
    Private Function SQL_Inv_Lm() As String
        Dim lst As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.InvestAndAsset)
        Dim dtEndOfMonth As Date
        dtEndOfMonth = Get_SD()

        Dim sSQLLmInv As String = ""
        ' With no books it returns a zero-row query with the same columns, so later lookups and
        ' GetCustomerList still get a table of the expected shape.
        If lst.Count = 0 Then
            Return "Select Top 0 0 As Customer_ID, 0 As PS_ID, 0 As Qty "
        End If

        For i As Integer = 0 To lst.Count - 1
            Dim oBook As ERP.Ac_Book = lst(i)
            ' The inner query nets the signed quantity per lot and product for the four stock
            ' statuses and drops lots that net to zero. The outer query maps each lot to its
            ' destination through Des_ID in the lot table and sums per destination facility.
            Dim _sql As String = "Select L.Des_ID As CF_ID, Lx.PS_ID, Sum(Lx.Qty) As Qty" & _
                                " from " & _
                                " (Select LotID, PS_ID, Sum(Ac_IO*Ac_Quantity) As Qty From [" & oBook.Ac_Table & "] " & _
                                " Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & " Or Status_ID=" & 107 & " Or Status_ID=" & 102 & ")  And Ac_Date< '" & dtEndOfMonth & "'" & _
                                " Group By LotID, PS_ID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                                " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                                " Group By L.Des_ID, Lx.PS_ID "
            ' Book queries are chained with Union All and summed again in the wrapper below, so a
            ' product held in several books appears once.
            If i = 0 Then
                sSQLLmInv = _sql & vbCrLf
            Else
                sSQLLmInv = sSQLLmInv & " Union All " & vbCrLf & _sql
            End If
        Next

        ' Maps facility to customer, so quantities at several facilities of one customer are added
        ' together.
        Return "Select CF.Customer_ID, PS_ID, Sum(Qty) As Qty" & _
            " From (" & sSQLLmInv & ") As CFI " & _
            " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
            " Group By CF.Customer_ID, PS_ID "
    End Function

    ''' <summary>
    ''' On-way quantity at the end of month Y/M. Start from what is on way now for open deliveries:
    ''' quantity shipped under titles 657/658 minus quantity received against those deliveries in
    ''' InvestAndAsset books. Then rewind to the cut-off by adding back receipts (title 801 with a
    ''' Delivery_ID) dated after it and removing shipments dated after it.
    ''' </summary>
    Private Function SQL_OnWay_V2(ByVal Y As Integer, ByVal M As Integer) As String
        Dim BoOut_SOIn As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.InvestAndAsset)

        Dim sSQLOnWay_V2 As String = ""

        ' Lists the distinct account tables referenced by the delivery sheets of deliveries not
        ' yet marked Done, so only those tables are joined below.
        Dim dtLastOrLocal As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table" & _
                                                    " From Account_Delivery As AD " & _
                                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                                    " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
                                                    " Where Isnull(AD.Done,0)=0" & _
                                                    " And AD.Bu_ID=" & iBu.ID, True)
        Dim dtEndOfMonth As Date
        If dtLastOrLocal.Rows.Count > 0 Then
            Dim sSQLLastOrLocalOutBooks As String = ""

            For i1 As Integer = 0 To dtLastOrLocal.Rows.Count - 1
                Dim _Ac_Table As String = dtLastOrLocal.Rows(i1)("Ac_Table")
                ' Shipped quantity per facility and product for open deliveries, taken from one
                ' account table through the sheet's SID.
                Dim _sql1 As String = "Select ADS.CF_ID, Ac.PS_ID, Sum(Ac_Quantity) As Delivery_Qty" & _
                                        " From Account_Delivery As AD " & _
                                        " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                        " Inner Join " & _Ac_Table & " As Ac On Ac.SID=ADS.SID " & _
                                        " Where Isnull(AD.Done,0)=0 " & _
                                        " And ADS.Ac_Title_ID In (657,658) " & _
                                        " And AD.Bu_ID=" & iBu.ID & _
                                        " Group By ADS.CF_ID, Ac.PS_ID "
                If i1 = 0 Then
                    sSQLLastOrLocalOutBooks = _sql1
                Else
                    sSQLLastOrLocalOutBooks += vbCrLf & " Union All " & vbCrLf & _sql1
                End If
            Next
            ' With several tables the union can repeat a facility and product pair, so it is
            ' summed once more. A single table is already grouped.
            If dtLastOrLocal.Rows.Count > 1 Then
                sSQLLastOrLocalOutBooks = "Select CF_ID, PS_ID, Sum(Delivery_Qty) As Delivery_Qty" & _
                    " From (" & sSQLLastOrLocalOutBooks & ") As Books" & _
                    " Group By CF_ID, PS_ID "
            End If
            Dim sSQLCFSetInBooks As String = ""
            For i As Integer = 0 To BoOut_SOIn.Count - 1
                Dim oAc_Book As ERP.Ac_Book = BoOut_SOIn(i)
                If oAc_Book.Ac_Table <> "" Then
                    ' Receipts booked against open deliveries, keyed by Ac_Entity, which is
                    ' matched to the delivery sheet's CF_ID below. Books with an empty table name
                    ' are skipped.
                    Dim _sql1 As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID, Sum(Ac_Quantity) As In_Qty" & _
                                            " From " & oAc_Book.Ac_Table & " As AC " & _
                                            " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " & _
                                            " Where Isnull(AD.Done,0)=0 " & _
                                             " And AD.Bu_ID=" & iBu.ID & _
                                            " Group By Ac.Ac_Entity, Ac.PS_ID "
                    If sSQLCFSetInBooks = "" Then
                        sSQLCFSetInBooks = _sql1
                    Else
                        sSQLCFSetInBooks += " Union All " + _sql1
                    End If
                End If
            Next
            ' The full outer join keeps products that were only shipped or only received. Example:
            ' shipped 12 and received 7 give OnWayQty 5; received 3 with nothing shipped gives -3.
            sSQLOnWay_V2 = "Select Isnull(Delivery_Out.CF_ID,SOIn.CF_ID) As CF_ID, Isnull(Delivery_Out.PS_ID,SOIn.PS_ID) As PS_ID, " & _
                " Isnull(Delivery_Out.Delivery_Qty,0) - Isnull(SoIn.In_Qty,0) As OnWayQty " & _
                " From (" & sSQLLastOrLocalOutBooks & ") As Delivery_Out " & _
                " Full Outer Join (" & If(sSQLCFSetInBooks = "", "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As In_Qty ", sSQLCFSetInBooks) & ") As SOIn On Delivery_Out.CF_ID=SOIn.CF_ID And Delivery_Out.PS_ID=SOIn.PS_ID "
        Else
            ' With no open deliveries, VNow is an empty shaped table, and the later joins can
            ' still carry receipts made after the cut-off.
            sSQLOnWay_V2 = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As OnWayQty "
        End If

        ' The cut-off is the first day after month M. Activity on or after this day happened later
        ' than the month being reported.
        dtEndOfMonth = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))

        ' Finds the tables holding 657/658 shipments dated after the cut-off. These are
        ' subtracted, because at the cut-off those goods had not left yet.
        Dim dtDeliveryOut As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table" & _
                                                    " From Account_Delivery As AD " & _
                                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                                    " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
                                                    " Where AD.Delivery_Date>='" & dtEndOfMonth & "' " & _
                                                    " And ADS.Ac_Title_ID In (657,658) " & _
                                                    " And AD.Bu_ID=" & iBu.ID, True)


        Dim _sql2 As String = ""
        If dtDeliveryOut.Rows.Count > 0 Then
            For i1 As Integer = 0 To dtDeliveryOut.Rows.Count - 1
                Dim _Ac_Table As String = dtDeliveryOut.Rows(i1)("Ac_Table")
                Dim _sql1 As String = "Select ADS.CF_ID, Ac.PS_ID, Sum(Ac_Quantity) As Delivery_Qty" & _
                                        " From Account_Delivery As AD " & _
                                        " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                        " Inner Join " & _Ac_Table & " As Ac On Ac.SID=ADS.SID " & _
                                        " Where AD.Delivery_Date>='" & dtEndOfMonth & "' " & _
                                        " And ADS.Ac_Title_ID In (657,658) " & _
                                        " And AD.Bu_ID=" & iBu.ID & _
                                        " Group By ADS.CF_ID, Ac.PS_ID "
                If i1 = 0 Then
                    _sql2 = _sql1
                Else
                    _sql2 += vbCrLf & " Union All " & vbCrLf & _sql1
                End If
            Next
            If dtDeliveryOut.Rows.Count > 1 Then
                _sql2 = "Select CF_ID, PS_ID, Sum(Delivery_Qty) As Delivery_Qty" & _
                    " From (" & _sql2 & ") As Books" & _
                    " Group By CF_ID, PS_ID "
            End If

        Else
            _sql2 = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Delivery_Qty "
        End If

        Dim sngAcBookBegin As String = ""
        For i As Integer = 0 To BoOut_SOIn.Count - 1
            Dim oAc_Book As ERP.Ac_Book = BoOut_SOIn(i)
            If oAc_Book.Ac_Table <> "" Then
                ' Receipts after the cut-off that belong to a delivery. At the cut-off those goods
                ' were still on the way, so they are added back.
                Dim _sql1 As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID, Sum(Ac_Quantity) As In_Qty" & _
                                        " From " & oAc_Book.Ac_Table & " As AC " & _
                                        " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0 And AC.Ac_Date>='" & dtEndOfMonth & "' " & _
                                        " Group By Ac.Ac_Entity, Ac.PS_ID "

                If sngAcBookBegin = "" Then
                    sngAcBookBegin = _sql1
                Else
                    sngAcBookBegin += " Union All " + _sql1
                End If
            End If
        Next

        ' Example: on way now 10, received after the cut-off 4, shipped after the cut-off 6 give
        ' 10 + 4 - 6 = 8 on way at month M's end.
        Dim sSQLQty As String = "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, Isnull(VNow.PS_ID,AI.PS_ID) As PS_ID, Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty" & _
                " From (" & sSQLOnWay_V2 & ") As VNow " & _
                " Full Outer Join (" & If(sngAcBookBegin = "", "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As In_Qty ", sngAcBookBegin) & ") As AI On VNow.CF_ID=AI.CF_ID And VNow.PS_ID=AI.PS_ID " & _
                " Left Join (" & _sql2 & ") As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID And Isnull(VNow.PS_ID,AI.PS_ID)=SO.PS_ID "

        Return " Select CF.Customer_ID, PS_ID, Sum(Qty) As Qty" & _
            " From (" & sSQLQty & ") As CFOW " & _
            " Inner Join Customer_Facility As CF On CF.CF_ID=CFOW.CF_ID " & _
            " Group By CF.Customer_ID, PS_ID "
    End Function

    '库存
    Private Function SQL_Inv() As String
        ' Stock at the end of the report month, split by quality status. It uses the same books,
        ' lot mapping and zero-lot filter as SQL_Inv_Lm but cuts off at Get_ED.
        Dim lst As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.InvestAndAsset)
        If lst.Count = 0 Then Return "Select Top 0 0 As Customer_ID, 0 As PS_ID, 0 As GoodQty, 0 As NGQty "

        Dim sSQLInv As String = ""
        For i As Integer = 0 To lst.Count - 1
            Dim oBook As ERP.Ac_Book = lst(i)
            Dim _sqlInv As String = " Select L.Des_ID As CF_ID, Lx.PS_ID, "
            ' Statuses 101 and 106 become GoodQty and 107 and 102 become NGQty. Status_ID stays in
            ' the inner grouping so each status keeps its own signed total.
            _sqlInv += " Sum(Case When Status_ID=" & 101 &
                " Or Status_ID=" & 106 & " Then Qty Else 0 End) As GoodQty, "
            _sqlInv += " Sum(Case When Status_ID=" & 107 & " Or Status_ID=" & 102 & " Then Qty Else 0 End) As NGQty  "
            _sqlInv += " from "
            _sqlInv += " (Select LotID, Status_ID, PS_ID, Sum(Ac_IO*Ac_Quantity) As Qty From [" & oBook.Ac_Table & "] "
            _sqlInv += " Where (Status_ID=" & 101 &
                " Or Status_ID=" & 106 & " Or Status_ID=" & 107 & " Or Status_ID=" & 102 & ") "
            _sqlInv += " And Ac_Date< '" & Get_ED() & "'"
            ' The Having filter drops lot, status and product groups that net to zero before the
            ' lot table is joined.
            _sqlInv += " Group By LotID,Status_ID, PS_ID Having Sum(Ac_IO*Ac_Quantity) <> 0) As Lx "
            _sqlInv += " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID "
            _sqlInv += " Group By L.Des_ID, Lx.PS_ID "
            If i = 0 Then
                sSQLInv = _sqlInv + vbCrLf
            Else
                sSQLInv += " Union All " & vbCrLf & _sqlInv
            End If
        Next

        Return "Select CF.Customer_ID, PS_ID,Sum(GoodQty) As GoodQty, Sum(NGQty) As NGQty" & _
            " From (" & sSQLInv & ") As CFI " & _
            " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
            " Group By CF.Customer_ID, PS_ID "
    End Function

    '返物控集团（单本账）
    Private Function SQL_Local_Out() As String
        ' Reads only Local books for the month and adds up titles 658 and 657 within the window.
        ' Quantities are not signed by Ac_IO, unlike the InvestAndAsset movement queries.
        Dim lst As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Local, Get_SD(), Get_ED())
        If lst.Count = 0 Then Return " Select Top 0 0 As Customer_ID, 0 As PS_ID, 0 As Qty "

        Dim sSQLOut As String = ""
        For i As Integer = 0 To lst.Count - 1
            Dim oB As ERP.Ac_Book = lst(i)
            Dim _sqlOut As String = "Select Ac_Entity As CF_ID, PS_ID, Sum(Ac_Quantity) As Qty" & _
                " From " & oB.Ac_Table & " As Ac " & _
                " Where Ac_Title_ID In (" & 658 & "," &
                                        657 & ") " & _
                " And Ac_Date>='" & Get_SD() & "'" & _
                " And Ac_Date<'" & Get_ED() & "'" & _
                " Group By Ac_Entity, PS_ID "
            If i = 0 Then
                sSQLOut = _sqlOut
            Else
                sSQLOut = sSQLOut & " Union All " & _sqlOut
            End If
        Next

        ' Summing again is needed only when several books can repeat a facility and product pair.
        If lst.Count > 1 Then
            sSQLOut = "Select CF_ID, PS_ID, Sum(Qty) As Qty" & _
                " From (" & sSQLOut & ") As XX" & _
                " Group By CF_ID, PS_ID "
        End If

        Return "Select CF.Customer_ID, PS_ID, Sum(Qty) As Qty " & _
            " From (" & sSQLOut & ") As CFI " & _
            " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
            " Group By CF.Customer_ID, PS_ID "
    End Function

    '合并取值出入库
    Private Function SQL_In_Out() As String
        ' Monthly movements per customer and product, classified by Ac_Title_ID. Each book's rows
        ' are attributed to the lot's destination facility, so stock bought for a customer's site
        ' counts for that customer.
        Dim lst As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.InvestAndAsset)
        If lst.Count = 0 Then Return "Select Top 0 0 As Customer_ID, 0 As PS_ID, 0 As SetIn, 0 As NGIn, 0 As SetOut, 0 As BackOut, 0 As RetailOut, 0 As NGOut, 0 As WarrantIn, 0 As OtherOut "

        Dim sSQLInOut As String = ""
        For i As Integer = 0 To lst.Count - 1
            Dim oB As ERP.Ac_Book = lst(i)
            Dim _sql As String = "Select L.Des_ID As CF_ID, PS_ID,"
            ' SetIn and NGIn keep the Ac_IO sign, so reversing entries reduce them.
            _sql += " Sum(Case When Ac_Title_ID In (800,801,804,807,808,809,840,841,843) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
            _sql += " Sum(Case When Ac_Title_ID In (820) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
            ' SetOut and NGOut are negated so that outflows booked with a negative Ac_IO come out
            ' positive. Example: Ac_IO -1 with quantity 5 gives 5.
            _sql += " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
            ' BackOut, RetailOut and OtherOut take the raw quantity, ignoring Ac_IO.
            _sql += " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
            _sql += " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
            _sql += " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
            '三包收到合格入库  /  收到返件不合格入此  \  返件后请购不合格  /   确认返件后领用例如：更换后的零件不合格没能装用必需不合格入库再领合格装用的
            _sql += " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
            _sql += " Sum(Case When Ac_Title_ID In (825,842) Then Ac_Quantity Else 0 End) As OtherOut "
            _sql += " " &
                " From [" & oB.Ac_Table & "] As Ac " &
                " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID " &
                " Where Ac.Ac_Date>='" & Get_SD() & "' And Ac.Ac_Date< '" & Get_ED() & "'"
            _sql += " Group By L.Des_ID, Ac.PS_ID " & vbCrLf
            If i = 0 Then
                sSQLInOut = _sql & vbCrLf
            Else
                sSQLInOut += " Union All " + vbCrLf + _sql
            End If
        Next

        Return "Select CF.Customer_ID, PS_ID, Sum(SetIn) As SetIn, Sum(NGIn) As NGIn, Sum(SetOut) As SetOut, " & _
            " Sum(BackOut) As BackOut, Sum(RetailOut) As RetailOut, Sum(NGOut) As NGOut, " & _
            " Sum(WarrantIn) As WarrantIn, Sum(OtherOut) As OtherOut  " & _
            " From (" & sSQLInOut & ") As CFI " & _
            " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
            " Group By CF.Customer_ID, PS_ID "
    End Function
    '累计合并取值出入库
    Private Function SQL_In_Out_Accu()
        ' Same classification as SQL_In_Out, over the window from the first day of Ye to the end
        ' of the report month.
        Dim lst As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.InvestAndAsset)
        If lst.Count = 0 Then Return "Select Top 0 0 As Customer_ID, 0 As PS_ID, 0 As SetIn, 0 As NGIn, 0 As SetOut, 0 As BackOut, 0 As RetailOut, 0 As NGOut, 0 As WarrantIn, 0 As OtherOut "

        Dim sSQLInOut As String = ""
        Dim dtBegin As Date = New Date(Ye, 1, 1)
        For i As Integer = 0 To lst.Count - 1
            Dim oB As ERP.Ac_Book = lst(i)
            Dim _sql As String = "Select L.Des_ID As CF_ID, PS_ID,"
            ' SetIn here is netted by Ac_IO, as in the monthly query, so reversed entries
            ' subtract.
            _sql += " Sum(Case When Ac_Title_ID In (800,801,804,807,808,809,840,841,843) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
            _sql += " Sum(Case When Ac_Title_ID In (820) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
            _sql += " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
            _sql += " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
            _sql += " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
            _sql += " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
            '三包收到合格入库  /  收到返件不合格入此  \  返件后请购不合格  /   确认返件后领用例如：更换后的零件不合格没能装用必需不合格入库再领合格装用的
            _sql += " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
            _sql += " Sum(Case When Ac_Title_ID In (825,842) Then Ac_Quantity Else 0 End) As OtherOut "
            _sql += " " &
                " From [" & oB.Ac_Table & "] As Ac " &
                " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID " &
                " Where Ac.Ac_Date>='" & dtBegin & "' And Ac.Ac_Date< '" & Get_ED() & "'"
            _sql += " Group By L.Des_ID, Ac.PS_ID " & vbCrLf
            If i = 0 Then
                sSQLInOut = _sql & vbCrLf
            Else
                sSQLInOut += " Union All " + vbCrLf + _sql
            End If
        Next

        Return "Select CF.Customer_ID, PS_ID, Sum(SetIn) As SetIn, Sum(NGIn) As NGIn, Sum(SetOut) As SetOut, " & _
            " Sum(BackOut) As BackOut, Sum(RetailOut) As RetailOut, Sum(NGOut) As NGOut, " & _
            " Sum(WarrantIn) As WarrantIn, Sum(OtherOut) As OtherOut  " & _
            " From (" & sSQLInOut & ") As CFI " & _
            " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
            " Group By CF.Customer_ID, PS_ID "
    End Function

    '已开票数量 
    Private Function SQL_Invoiced()
        ' The month's invoiced quantity and tax-inclusive value per facility and product, rolled
        ' up to customer.
        Dim _sql As String = "Select "
        _sql += " Cu_Invoice.CF_ID, CII.PS_ID, " & _
            " Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        _sql += " From Cu_Invoice "
        _sql += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        _sql += " Where "
        _sql += " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        _sql += " And Cu_Invoice.Bu_ID =" & iBu.ID

        ' Type-4 invoices are left out here. SQL_Warrent_Punish counts them separately, negated,
        ' for 三包罚款.
        _sql += " And Not Cu_Invoice.CI_Type=4 "

        _sql += " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return "Select CF.Customer_ID, PS_ID, Sum(InvoicedQty) As InvoicedQty, Sum(InvoicedValue) As InvoicedValue " & _
            " From (" & _sql & ") As CFI " & _
            " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
                " Group By CF.Customer_ID, PS_ID "
    End Function

    '累计已开票数量 
    Private Function SQL_Invoiced_Accu()
        ' Same query as SQL_Invoiced, over the window from the first day of Ye to the end of the
        ' report month.
        Dim dtBegin As Date = New Date(Ye, 1, 1)

        Dim _sql As String = "Select "
        _sql += " Cu_Invoice.CF_ID, CII.PS_ID, " & _
                " Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        _sql += " From Cu_Invoice "
        _sql += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        _sql += " Where "
        _sql += " Cu_Invoice.CI_Date> = '" & dtBegin & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        _sql += " And Cu_Invoice.Bu_ID=" & iBu.ID

        _sql += " And Not Cu_Invoice.CI_Type=4 "

        _sql += " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return "Select CF.Customer_ID, PS_ID, Sum(InvoicedQty) As InvoicedQty, Sum(InvoicedValue) As InvoicedValue " & _
            " From (" & _sql & ") As CFI " & _
            " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
            " Group By CF.Customer_ID, PS_ID "
    End Function

    '未开票本月结余
    Private Function SQL_Not_Invoiced_Qty(ByVal Y As Integer, ByVal M As Integer) As String
        ' Quantity and value sold but not yet invoiced at the end of month Y/M. There is no lower
        ' date bound, so the result is a running balance rather than a monthly figure.
        Dim sSQL As String = ""
        Dim dtBegin As Date = Get_SD(Y, M)
        Dim dtEnd As Date = Get_ED(Y, M)

        Dim _sqlSV As String = "Select "
        ' Sale quantities and values are signed by Ac_IO, so returns reduce the sold totals.
        _sqlSV += "CF_ID, PS_ID, Sum(S_Qty*Ac_IO) As SV_Qty, Sum(S_ValuePlusTax*Ac_IO) As SV_Value " & _
            " From Sale_Value " & _
            " Where "
        _sqlSV += " Sale_Value.Bu_ID=" & iBu.ID
        _sqlSV += " And S_Date <'" & dtEnd & "' "
        _sqlSV += " And CF_ID>0 And PS_ID>0 "

        _sqlSV += " Group By CF_ID,PS_ID "


        Dim _sql As String = " Select "
        ' The invoiced part is measured through the SV_CII links, with value Money × (1 +
        ' CII.TaxRate), and only from invoices dated before the cut-off.
        _sql += " Sale_Value.CF_ID, Sale_Value.PS_ID, Sum(SV_Cii.Qty) As Invoiced_Qty, Sum(SV_Cii.Money*(1+CII.TaxRate)) As Invoiced_Value "
        _sql += " From Sale_Value "
        _sql += " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        _sql += " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        _sql += " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        _sql += " Where Sale_Value.Bu_ID=" & iBu.ID
        _sql += " And Sale_Value.S_Date <'" & dtEnd & "' "
        _sql += " And Sale_Value.CF_ID>0 And Sale_Value.PS_ID>0 "
        _sql += " And CU_Invoice.CI_Date <'" & dtEnd & "' "


        _sql += " Group By Sale_Value.CF_ID, Sale_Value.PS_ID "


        ' The left join keeps sales that have no invoice at all. Example: sold 100 and invoiced 60
        ' give Qty 40; sold 20 and never invoiced gives 20.
        sSQL = "Select SV.Cf_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty, Isnull(SV_Value,0)-isnull(Invoiced_Value,0) As Value  " & _
            " From (" & _sqlSV & ") As SV " & _
            " Left Join (" & _sql & ") As Invoiced " & _
            " On SV.CF_ID=Invoiced.CF_ID And Sv.PS_ID = Invoiced.PS_ID "

        Return "Select CF.Customer_ID, PS_ID, Sum(Qty) As Qty,Sum(Value) As Value " & _
            "  From (" & sSQL & ") As CFI " & _
            " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
            " Group By CF.Customer_ID, PS_ID "
    End Function

    '应收款价格
    Private Function SQL_Get_Price() As String
        ' Prices in force on the month's first day, from both the current and the history price
        ' tables. A row is kept when either its bulk or spare price is non-zero, so one of the two
        ' can still be null.
        Dim SQL1 As String = "Select CU_PR.CF_ID, Cu_PR.PS_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " & _
        " From cu_pr  " & _
        " Where cu_pr.Bu_ID=" & iBu.ID & _
        " And '" & Get_SD() & "' >= cu_pr.EffectiveDate And '" & Get_SD() & "' < ExpireDate " & _
        " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Dim sSQL2 As String = "Select CF_ID, PS_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " & _
        " From cu_pr_his  " & _
         " Where cu_pr_his.Bu_ID=" & iBu.ID & _
        " And '" & Get_SD() & "' >= EffectiveDate And '" & Get_SD() & "' < ExpireDate " & _
        " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Dim SQL3 As String = SQL1 & " union all " & sSQL2

        ' Both price tables are mapped to customers but stay keyed by facility as well. Lookups
        ' here use Customer_ID and PS_ID.
        Return "Select CF.Customer_ID, CF.CF_ID, PS_ID, 批量含税价,备品含税价 " & _
            " From (" & SQL3 & ") As P " & _
            " Inner Join Customer_Facility As CF On CF.CF_ID=P.CF_ID "

    End Function

    '历史价格 
    Private Function SQL_Get_OldPrice() As String
        ' Expired rows of the current price table, whose ExpireDate falls on or before the month's
        ' first day. They serve only as the second stage of the Get_PS_Price fallback.
        Dim SQL1 As String = "Select CU_PR.CF_ID, Cu_PR.PS_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " & _
        " From cu_pr  " & _
        " Where cu_pr.Bu_ID=" & iBu.ID & _
        " And '" & Get_SD() & "' >= ExpireDate " & _
        " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Return "Select CF.Customer_ID, CF.CF_ID, PS_ID, 批量含税价,备品含税价 " & _
            " From (" & SQL1 & ") As P " & _
            " Inner Join Customer_Facility As CF On CF.CF_ID=P.CF_ID "

    End Function

    '应收款上月结余
    Private Function SQL_NotPay_Lm() As String
        ' Receivable before the month starts: every invoice of this company and unit (all types,
        ' including type 4) minus payments. Payments are the unit's own, plus payments recorded
        ' under another company but linked to this company's invoices.
        Dim dt As Date = Get_SD()

        Dim _sqlInvoice As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        _sqlInvoice += " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And Cu_Invoice.Bu_ID=" & iBu.ID & " And CI_Date<'" & dt & "' "
        _sqlInvoice += " Group By Cu_Invoice.CF_ID "

        Dim _sqlPay As String = "Select CF_ID, Sum(Pay_Money) As Pay From Cu_Pay "
        _sqlPay += " Where Company_ID=" & iBu.Company.ID & " And Cu_Pay.Bu_ID=" & iBu.ID & " And Pay_Date<'" & dt & "' "
        _sqlPay += " Group By CF_ID "

        ' Picks payments made under another company that are linked to this company's invoices.
        ' The DC.Join fragments bring in CU_Pay_Invoice and Cu_Invoice so the Where clause can
        ' test the invoice's company.
        Dim _sqlDlPay As String = "Select Distinct  Cu_Pay.CP_ID From CU_Pay "
        _sqlDlPay += DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        _sqlDlPay += DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        _sqlDlPay += " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        _sqlDlPay += " And CU_Pay.Company_ID<>" & iBu.Company.ID

        Dim _sqlDlPay2 As String = "Select CF_ID, Sum(Pay_Money) As Pay "
        _sqlDlPay2 += " From Cu_Pay "
        _sqlDlPay2 += " Inner Join (" & _sqlDlPay & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        _sqlDlPay2 += " Where Pay_Date<'" & dt & "' "
        _sqlDlPay2 += " Group By CF_ID "

        Dim _sqlInpay_Plus As String
        ' Own and cross-company payments are stacked with Union All and summed per facility.
        _sqlInpay_Plus = "Select CF_ID, Sum(Pay) As Pay " & _
            " From ((" & _sqlPay & ") " & _
            " Union All " & _
            " (" & _sqlDlPay2 & ")) As PPlus " & _
            " Group By CF_ID "

        Dim _sqlNotPay As String
        ' The full outer join keeps customers who only have invoices or only have payments.
        ' Example: invoices 5,000 and payments 3,200 give LeftPay 1,800.
        _sqlNotPay = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "
        _sqlNotPay += "(" & _sqlInvoice & ") As IV "
        _sqlNotPay += " Full Outer Join (" & _sqlInpay_Plus & ") As P On IV.CF_ID=P.CF_ID "
        Return "Select CF.Customer_ID,  Sum(LeftPay) As LeftPay " & _
                "  From (" & _sqlNotPay & ") As CFI " & _
                " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
                " Group By CF.Customer_ID "
    End Function

    '应收款本月结余
    Private Function SQL_NotPay() As String
        ' Same structure as SQL_NotPay_Lm, with the cut-off moved to the end of the report month.
        Dim dt As Date = Get_ED()

        Dim _sqlInvoice As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        _sqlInvoice += " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And Cu_Invoice.Bu_ID=" & iBu.ID & " And CI_Date<'" & dt & "' "
        _sqlInvoice += " Group By Cu_Invoice.CF_ID "

        Dim _sqlPay As String = "Select CF_ID, Sum(Pay_Money) As Pay From Cu_Pay "
        _sqlPay += " Where Company_ID=" & iBu.Company.ID & " And Cu_Pay.Bu_ID=" & iBu.ID & " And Pay_Date<'" & dt & "' "
        _sqlPay += " Group By CF_ID "

        Dim _sqlDlPay As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        _sqlDlPay += DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        _sqlDlPay += DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        _sqlDlPay += " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        _sqlDlPay += " And CU_Pay.Company_ID<>" & iBu.Company.ID

        Dim _sqlDlPay2 As String = "Select CF_ID, Sum(Pay_Money) As Pay "
        _sqlDlPay2 += " From Cu_Pay "
        _sqlDlPay2 += " Inner Join (" & _sqlDlPay & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        _sqlDlPay2 += " Where Pay_Date<'" & dt & "' "
        _sqlDlPay2 += " Group By CF_ID "

        Dim _sqlInpay_Plus As String
        _sqlInpay_Plus = "Select CF_ID, Sum(Pay) As Pay " & _
            " From ((" & _sqlPay & ") " & _
            " Union All " & _
            " (" & _sqlDlPay2 & ")) As PPlus " & _
            " Group By CF_ID "

        Dim _sqlNotPay As String
        _sqlNotPay = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "
        _sqlNotPay += "(" & _sqlInvoice & ") As IV "
        _sqlNotPay += " Full Outer Join (" & _sqlInpay_Plus & ") As P On IV.CF_ID=P.CF_ID "
        Return "Select CF.Customer_ID,  Sum(LeftPay) As LeftPay " & _
                "  From (" & _sqlNotPay & ") As CFI " & _
                " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
                " Group By CF.Customer_ID "
    End Function

    '支付
    Private Function SQL_Pay() As String
        ' The month's payments per facility. Pay counts every payment, Cash those with
        ' Is_Acceptance 0 or null, and Acceptance those with 1. Any other flag value is counted in
        ' Pay only.
        Dim _sqlPay As String = "Select CF_ID, Sum(Pay_Money) As Pay, "
        _sqlPay += " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, "
        _sqlPay += " Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance "
        _sqlPay += " From Cu_Pay "
        _sqlPay += " Where Company_ID=" & iBu.Company.ID & " And Cu_Pay.Bu_ID=" & iBu.ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        _sqlPay += " Group By CF_ID "


        ' Cross-company payments here also require that the paying unit's delegate unit belong to
        ' this company, a tighter rule than the one the receivable queries use.
        Dim _sqlDlPay As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        _sqlDlPay += DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        _sqlDlPay += DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        _sqlDlPay += DC.Join("Cu_Pay", "Bu", "Bu_ID")
        _sqlDlPay += " Inner Join Bu As Delegate On Bu.Delegate_Bu_ID=Delegate.Bu_ID "
        _sqlDlPay += " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        _sqlDlPay += " And CU_Pay.Company_ID<>" & iBu.Company.ID
        _sqlDlPay += " And Delegate.Company_ID=" & iBu.Company.ID

        Dim _sqlDlPay2 As String = "Select CF_ID, Sum(Pay_Money) As Pay, "
        _sqlDlPay2 += " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, "
        _sqlDlPay2 += " Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance "
        _sqlDlPay2 += " From Cu_Pay "
        _sqlDlPay2 += " Inner Join (" & _sqlDlPay & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        _sqlDlPay2 += " Where  Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        _sqlDlPay2 += " Group By CF_ID "

        Dim _sqlInpay_Plus As String
        ' Own and cross-company payments are combined before mapping to customers, so a customer's
        ' 转账 and 承兑 include both.
        _sqlInpay_Plus = "Select CF_ID, Sum(Pay) As Pay, Sum(Cash) As Cash, Sum(Acceptance) As Acceptance " & _
            " From ((" & _sqlPay & ") " & _
            " Union All " & _
            " (" & _sqlDlPay2 & ")) As PPlus " & _
            " Group By CF_ID "

        Return "Select CF.Customer_ID,  Sum(Pay) As Pay,Sum(Cash) As Cash,Sum(Acceptance) As Acceptance " & _
                " From (" & _sqlInpay_Plus & ") As CFI " & _
                " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
                " Group By CF.Customer_ID "
    End Function
    '累计支付
    Private Function SQL_Pay_Accu() As String
        ' Same as SQL_Pay, over the window from the first day of Ye to the end of the report
        ' month.
        Dim dtY1 As Date = New Date(Ye, 1, 1)

        Dim _sqlPay As String = "Select CF_ID, Sum(Pay_Money) As Pay, "
        _sqlPay += " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, "
        _sqlPay += " Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance "
        _sqlPay += " From Cu_Pay "
        _sqlPay += " Where Company_ID=" & iBu.Company.ID & " And Cu_Pay.Bu_ID=" & iBu.ID & " And Pay_Date>='" & dtY1 & "' And Pay_Date<'" & Get_ED() & "' "
        _sqlPay += " Group By CF_ID "


        Dim _sqlDlPay As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        _sqlDlPay += DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        _sqlDlPay += DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        _sqlDlPay += DC.Join("Cu_Pay", "Bu", "Bu_ID")
        _sqlDlPay += " Inner Join Bu As Delegate On Bu.Delegate_Bu_ID=Delegate.Bu_ID "
        _sqlDlPay += " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        _sqlDlPay += " And CU_Pay.Company_ID<>" & iBu.Company.ID
        _sqlDlPay += " And Delegate.Company_ID=" & iBu.Company.ID

        Dim _sqlDlPay2 As String = "Select CF_ID, Sum(Pay_Money) As Pay, "
        _sqlDlPay2 += " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, "
        _sqlDlPay2 += " Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance "
        _sqlDlPay2 += " From Cu_Pay "
        _sqlDlPay2 += " Inner Join (" & _sqlDlPay & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        _sqlDlPay2 += " Where Pay_Date>='" & dtY1 & "' And Pay_Date<'" & Get_ED() & "' "
        _sqlDlPay2 += " Group By CF_ID "

        Dim _sqlInpay_Plus As String
        _sqlInpay_Plus = "Select CF_ID, Sum(Pay) As Pay, Sum(Cash) As Cash, Sum(Acceptance) As Acceptance " & _
            " From ((" & _sqlPay & ") " & _
            " Union All " & _
            " (" & _sqlDlPay2 & ")) As PPlus " & _
            " Group By CF_ID "

        Return "Select CF.Customer_ID,  Sum(Pay) As Pay,Sum(Cash) As Cash,Sum(Acceptance) As Acceptance " & _
                " From (" & _sqlInpay_Plus & ") As CFI " & _
                " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
                " Group By CF.Customer_ID "
    End Function

    '三包罚款
    Private Function SQL_Warrent_Punish_Kou() As String
        ' Value settled in goods: ordinary (non-type-4) invoices of the month whose lines link to
        ' sale values with title 2351. Value is SV_CII Money × (1 + TaxRate), negated to match the
        ' sign of SQL_Warrent_Punish.
        Dim s As String = "Select "
        s += " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        s += " From Cu_Invoice "
        s += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        s += " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        s += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        s += " Where "
        s += " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        s += " And Cu_Invoice.Bu_ID=" & iBu.ID
        s += " And Cu_Invoice.CI_Type<> 4 "

        s += " And Sale_Value.Ac_Title_ID = " & 2351
        s += " Group By Cu_Invoice.CF_ID "

        Return "Select CF.Customer_ID,  Sum(InvoicedValue) As InvoicedValue  " & _
                " From (" & s & ") As CFI " & _
                " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
                " Group By CF.Customer_ID "
    End Function

    '累计三包罚款
    Private Function SQL_Warrent_Punish_Kou_Accu() As String
        ' Year-to-date version of SQL_Warrent_Punish_Kou. Its result is added to 累计三包.
        Dim y1 As Date = New Date(Ye, 1, 1)
        Dim s As String = "Select "
        s += " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        s += " From Cu_Invoice "
        s += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        s += " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        s += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        s += " Where "
        s += " Cu_Invoice.CI_Date> = '" & y1 & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        s += " And Cu_Invoice.Bu_ID=" & iBu.ID
        s += " And Cu_Invoice.CI_Type<> 4 "
        s += " And Sale_Value.Ac_Title_ID = " & 2351
        s += " Group By Cu_Invoice.CF_ID "
        Return "Select CF.Customer_ID,  Sum(InvoicedValue) As InvoicedValue  " & _
                " From (" & s & ") As CFI " & _
                " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
                " Group By CF.Customer_ID "
    End Function

    ''' <summary>
    ''' The month's type-4 invoices per customer, negated. Example: a type-4 invoice of 500 gives
    ''' -500.
    ''' </summary>
    Private Function SQL_Warrent_Punish() As String
        Dim s As String = "Select "
        s += " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        s += " From Cu_Invoice "
        s += " Where "
        s += " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        s += " And Cu_Invoice.Bu_ID=" & iBu.ID
        s += " And Cu_Invoice.CI_Type=4 "

        s += " Group By Cu_Invoice.CF_ID "

        Return "Select CF.Customer_ID,  Sum(InvoicedValue) As InvoicedValue " & _
                " From (" & s & ") As CFI " & _
                " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
                " Group By CF.Customer_ID "
    End Function

    '累计三包罚款
    Private Function SQL_Warrent_Punish_Accu() As String
        ' Type-4 invoices from the first day of Ye to the end of the report month, negated like
        ' the monthly query.
        Dim y1 As Date = New Date(Ye, 1, 1)
        Dim s As String = "Select "
        s += " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        s += " From Cu_Invoice "
        s += " Where "
        s += " Cu_Invoice.CI_Date> = '" & y1 & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        s += " And Cu_Invoice.Bu_ID=" & iBu.ID

        s += " And Cu_Invoice.CI_Type=4 "
        s += " Group By Cu_Invoice.CF_ID "
        Return "Select CF.Customer_ID,  Sum(InvoicedValue) As InvoicedValue " & _
                " From (" & s & ") As CFI " & _
                " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
                " Group By CF.Customer_ID "
    End Function

    ''' <summary>
    ''' Builds a three-row header: two group-title rows above the column-name row. It then sets
    ''' merging, alignment, widths and sorting. It expects the grid's columns to match the report
    ''' table's names and order.
    ''' </summary>
    Public Sub SetupColumnHeader()
        ' The short captions rely on the group titles above for context. For example, 结算本月结余 and
        ' 应收款本月结余 both show 本月结余.
        fgMR.Cols("配套出库").Caption = "配套"
        fgMR.Cols("备品出库").Caption = "备品"
        fgMR.Cols("零售出库").Caption = "零售"
        fgMR.Cols("本月结余").Caption = "结余"
        fgMR.Cols("合格结余").Caption = "合格"
        fgMR.Cols("不合格结余").Caption = "不合格"
        fgMR.Cols("结算上月结余").Caption = "上月结余"
        fgMR.Cols("结算本月入库").Caption = "本月入库"
        fgMR.Cols("结算数量").Caption = "数量"
        fgMR.Cols("结算本月结余").Caption = "本月结余"

        fgMR.Cols("结余金额").Caption = "客户处结余金额"
        fgMR.Cols("结余金额汇总").Caption = "客户处结余金额汇总"
        fgMR.Cols("应收款上月结余").Caption = "上月结余"
        fgMR.Cols("三包罚款").Caption = "三包"
        fgMR.Cols("应收款本月结余").Caption = "本月结余"
        fgMR.Cols("期初未结算数量").Caption = "数量"
        fgMR.Cols("期初未结算金额").Caption = "金额"
        fgMR.Cols("期初未结算金额汇总").Caption = "金额汇总"

        fgMR.Cols("累计入库").Caption = "入库"
        fgMR.Cols("累计出库").Caption = "数量"
        fgMR.Cols("本月出库金额").Caption = "本月销售金额"
        fgMR.Cols("本月出库金额汇总").Caption = "本月金额汇总"
        fgMR.Cols("累计出库金额").Caption = "累计金额"

        fgMR.Cols("累计结算数量").Caption = "数量"
        fgMR.Cols("累计结算金额汇总").Caption = "金额"
        fgMR.Cols("累计回款").Caption = "回款"
        fgMR.Cols("累计三包").Caption = "三包"

        ' Moves the column-name row to index 2, so rows 0 and 1 can take the group titles written
        ' below. The grid therefore needs at least three rows here, and Format_Data and Merge_Data
        ' treat row 3 as the first data row.
        fgMR.Rows(0).Move(2)
        '插入新行形成组标题
        Dim lst0 As New List(Of String)
        ' Each list has 53 entries, one per column of the report table, in the same order. Equal
        ' neighbouring titles, such as the six 应收款, are what the merging below joins into one
        ' cell.
        lst0.AddRange({"Customer_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", _
                       "上月结余", "入库", "入库", "入库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", _
                       "本月销售金额", "本月结余", "本月结余", "本月结余", "本月结余", "库存金额(75%)", "库存金额汇总", _
                       "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", _
                       "客户结算情况", "客户处结余金额", "客户处结余金额汇总", _
                       "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", _
                       "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计"})

        Dim lst1 As New List(Of String)
        lst1.AddRange({"Customer_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", _
                       "上月结余", "公司出库", "配套入库", "不合格入库", "配套", "备品", "零售", "退货", "退货", "其它", _
                       "本月销售金额", "结余", "其中", "其中", "其中", "库存金额(75%)", "库存金额汇总", _
                        "上月结余", "本月入库", "本月结算(开票)", "本月结算(开票)", "本月结算(开票)", "本月退件", "本月结余", _
                        "客户处结余金额", "客户处结余金额汇总", _
                        "上月结余", "本月票额", "本月收回", "本月收回", "本月收回", "本月结余", _
                         "期初未结算", "期初未结算", "期初未结算", _
                         "入库", "出库", "出库", "出库", "结算(开票)", "结算(开票)", "回款", "三包"})

        ' Grid column i takes entry i - 1, since column 0 holds row numbers. A grid with more than
        ' 54 columns would index past the end of the lists.
        For i As Integer = 1 To fgMR.Cols.Count - 1
            fgMR(0, i) = lst0(i - 1)
            fgMR(1, i) = lst1(i - 1)
        Next

        ' Merging is allowed on all three header rows and on every column, so equal adjacent
        ' titles join both across columns and down rows.
        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        fgMR.Rows(2).AllowMerging = True

        fgMR.Rows(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgMR.Rows(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        For j As Integer = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(j).AllowMerging = True
        Next

        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "Customer_ID", False)
        C1_Common.CCommon.cfg_Set_Col_Merging(fgMR, "Customer_ID,客户", True)
        C1_Common.CCommon.cfg_Set_Width(fgMR, "客户", 40)
        C1_Common.CCommon.cfg_AutoSize_Columns(fgMR, "PS_ID,版本", 0)

        ' Every column from 上月结余 to the last gets width 55; the descriptive columns to its left
        ' keep their own widths.
        For j As Integer = fgMR.Cols("上月结余").Index To fgMR.Cols.Count - 1
            fgMR.Cols(j).Width = 55
        Next

        '所有标题不能 点击排序
        For i As Integer = 1 To fgMR.Cols.Count - 1
            ' Sorting is turned off because reordering rows would split a customer's adjacent rows
            ' and break the merges made in Merge_Data.
            fgMR.Cols(i).AllowSorting = False
        Next

    End Sub
    Public Sub Format_Data()
        ' Freezes the grid up to the index of 版本, keeping the descriptive columns in view while
        ' the figures scroll.
        fgMR.Cols.Frozen = fgMR.Cols("版本").Index
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "Product_ID", False)
        C1_Common.CCommon.cfg_Set_Width(fgMR, "No", 40)
        ' Data rows start at row 3 after the three header rows, so j - 2 numbers the first data
        ' row as 1.
        For j As Integer = 3 To fgMR.Rows.Count - 1
            fgMR(j, 0) = j - 2
        Next
        ' Money totals show two fixed decimals. The cumulative and opening quantities show up to
        ' two decimals with none forced.
        C1_Common.CCommon.cfg_Format_Columns(fgMR, "库存金额汇总,结余金额汇总,应收款上月结余,本月票额,转账,承兑,应收款本月结余,本月出库金额汇总,累计出库金额,累计结算金额汇总,累计回款,累计三包,期初未结算金额,期初未结算金额汇总", "###,###,###,###,###,##0.00")
        C1_Common.CCommon.cfg_Format_Columns(fgMR, "累计入库,累计出库,累计结算数量,期初未结算数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Clears earlier merges and allows merging in fixed cells only, then adds ranges from row 3
    ''' down. The customer-level columns are keyed by Customer_ID because the report repeats their
    ''' values on each of a customer's rows.
    ''' </summary>
    Public Sub Merge_Data()
        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly

        ' Customer_ID, 项目 and 客户 are merged on their own values, so identical adjacent entries
        ' collapse into one cell.
        C1_Common.CCommon.MergeCol(fgMR, 3, "Customer_ID")
        C1_Common.CCommon.MergeCol(fgMR, 3, "项目")
        C1_Common.CCommon.MergeCol(fgMR, 3, "客户")

        ' Each call pairs a per-customer total with Customer_ID, so the figure merges only within
        ' one customer's block even when two neighbouring customers share the same value.
        C1_Common.CCommon.MergeCol(fgMR, 3, "Customer_ID", "库存金额汇总")
        C1_Common.CCommon.MergeCol(fgMR, 3, "Customer_ID", "结余金额汇总")

        '应收款 
        C1_Common.CCommon.MergeCol(fgMR, 3, "Customer_ID", "应收款上月结余")
        C1_Common.CCommon.MergeCol(fgMR, 3, "Customer_ID", "本月票额")
        C1_Common.CCommon.MergeCol(fgMR, 3, "Customer_ID", "转账")
        C1_Common.CCommon.MergeCol(fgMR, 3, "Customer_ID", "承兑")
        C1_Common.CCommon.MergeCol(fgMR, 3, "Customer_ID", "三包罚款")
        C1_Common.CCommon.MergeCol(fgMR, 3, "Customer_ID", "应收款本月结余")

        '期初未结算
        C1_Common.CCommon.MergeCol(fgMR, 3, "Customer_ID", "期初未结算金额汇总")

        '累计
        C1_Common.CCommon.MergeCol(fgMR, 3, "Customer_ID", "本月出库金额汇总")
        C1_Common.CCommon.MergeCol(fgMR, 3, "Customer_ID", "累计出库金额")
        C1_Common.CCommon.MergeCol(fgMR, 3, "Customer_ID", "累计结算金额汇总")
        C1_Common.CCommon.MergeCol(fgMR, 3, "Customer_ID", "累计回款")
        C1_Common.CCommon.MergeCol(fgMR, 3, "Customer_ID", "累计三包")

    End Sub
End Class
