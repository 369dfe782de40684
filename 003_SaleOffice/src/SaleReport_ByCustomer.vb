' Builds a monthly sales, stock, invoicing and receivables report with one row per customer and
' product, shows the detail records behind a chosen cell, and checks report cells against the sums
' of those details. Real_Time_Stat_Sale runs twenty-two queries produced by the SQL_ builders and
' then walks each customer and its products to fill a table shaped by dtNull. All the builders
' read the shared Ye and Mo through Get_SD and Get_ED, so the month must be set before any query
' is built. SetupColumnHeader and Merge_Data lay out the grid bound to that table. The ShowDetail
' and CheckSum methods all go through Exe_Query_By_Func_Name, which runs the named detail query
' once for each facility of a customer.
Imports C1.Win.C1FlexGrid
Imports ERP
Imports DataControl
Imports C1_Common
Public Class SaleReport_ByCustomer
    ''' <summary>
    ''' Held only so that Exe_Query_By_Func_Name can pass it to SaleReport_ByCF through Ini_Data. No
    ''' query built in this class reads it.
    ''' </summary>
    Private Wa As ERP.WareHouse
    ''' <summary>
    ''' Wherever a query must be limited by facility, its SQL_Get_CF text is placed inside a CF_ID
    ''' join or In list. Exe_Query_By_Func_Name also uses it to turn a Customer_ID into a list of
    ''' facility IDs.
    ''' </summary>
    Private AW As ERP.t_Awarehouse
    ''' <summary>
    ''' Ac_Table names the ledger that the lot, movement and receipt queries read. ID selects the
    ''' Sale_Value rows in SQL_Not_Invoiced_Qty.
    ''' </summary>
    Private iBook As ERP.Ac_Book
    ''' <summary>
    ''' Supplies the lot table joined by the stock and movement queries, the Bu_ID filter for
    ''' invoices and delivery books, the company ID used by the payment and punishment queries, and
    ''' the local-out books.
    ''' </summary>
    Private iBu As ERP.Bu
    Private fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    Private dgvRDetail As DataGridView
    ''' <summary>
    ''' Stop flag for the check loop. CheckReportWithDetailSum resets it at start and
    ''' CheckReportWithDetailSum_Stop sets it. The stop method can only run while the loop yields
    ''' through Application.DoEvents, and the flag is read once per row.
    ''' </summary>
    Private CheckDetailStop As Boolean
    ''' <summary>
    ''' Progress label that CheckReportWithDetailSum fills with the current row number and clears
    ''' when the loop ends.
    ''' </summary>
    Private lbl As C1.Win.C1Ribbon.RibbonLabel
    ''' <summary>
    ''' Report year and month, which default to today's. Get_SD and Get_ED derive every date window
    ''' from them, so they must hold the intended month before any SQL_ builder runs.
    ''' Real_Time_Stat_Sale overwrites them on each call, and Exe_Query_By_Func_Name passes them on
    ''' to the detail queries.
    ''' </summary>
    Private Ye As Integer = Year(Today)
    Private Mo As Integer = Month(Today)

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
    ''' <summary>
    ''' Refers to the same field as fgMR. MarkObsoletePrice reads the grid through this property,
    ''' while the layout and check methods use the field directly.
    ''' </summary>
    Public Property fgReport() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgMR
        End Get
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgMR = value
        End Set
    End Property
    ''' <summary>
    ''' Target grid of every ShowDetail method, so it must be assigned before any of them is called.
    ''' </summary>
    Public Property DgvDetail() As System.Windows.Forms.DataGridView
        Get
            Return dgvRDetail
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridView)
            dgvRDetail = value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before CheckReportWithDetailSum runs, because that method writes the row counter
    ''' into it.
    ''' </summary>
    Public Property ShowCellInfoLabel() As C1.Win.C1Ribbon.RibbonLabel
        Get
            Return lbl
        End Get
        Set(ByVal value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the whole context in one call. The same six values are later passed to SaleReport_ByCF,
    ''' so detail queries use the same books and month as the report.
    ''' </summary>
    Public Sub Ini_Data(ByVal _W As ERP.WareHouse, ByVal _AW As ERP.t_Awarehouse, ByVal _B As ERP.Bu, ByVal _Ab As ERP.Ac_Book, ByVal _Ye As Integer, ByVal _Mo As Integer)
        Wa = _W
        AW = _AW
        ' Bu and Ac_Book are assigned through their properties and the other four through fields;
        ' both routes end in the same backing fields.
        Bu = _B
        Ac_Book = _Ab
        Ye = _Ye
        Mo = _Mo
    End Sub

    ''' <summary>
    ''' Fills one row per customer and product for the month _Ye/_Mo. Every source table is fetched
    ''' first, and each cell is then a keyed lookup on Customer_ID and PS_ID, or on Customer_ID
    ''' alone for customer-level money columns. Those customer-level values therefore repeat on
    ''' every product row of the customer, which is why Merge_Data merges them. Cal_All_Col is only
    ''' passed on to SaleReport_ByCF.Block_Price_Cols, once per row.
    ''' </summary>
    Public Function Real_Time_Stat_Sale(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Col As Boolean = True) As DataTable
        ' Must come before the queries below, because each SQL_ builder reads Ye and Mo through
        ' Get_SD and Get_ED at the moment it builds its text.
        Ye = _Ye : Mo = _Mo
        ' YeLM and MoLM come from DC.GetLM_Ye and DC.GetLM_Mo, taken on the first day of the
        ' report month. They feed the on-way and not-invoiced queries used for the opening
        ' columns.
        Dim YeLM As Integer = DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim MoLM As Integer = DC.GetLM_Mo(New Date(Ye, Mo, 1))
        Dim dtInvLM As DataTable = DC.GetTable(SQL_Inv_Lm(), True)
        Dim dtOnWayLM As DataTable = DC.GetTable(SQL_OnWay_V2(YeLM, MoLM), True)
        ' The same builder serves both months. Only its rollback stage depends on the arguments,
        ' so the current and earlier on-way tables share one definition of on-way.
        Dim dtOnWay As DataTable = DC.GetTable(SQL_OnWay_V2(Ye, Mo), True)
        Dim dtLocalOut As DataTable = DC.GetTable(SQL_Local_Out(), True)
        Dim dtInOut As DataTable = DC.GetTable(SQL_In_Out(), True)
        Dim dtInv As DataTable = DC.GetTable(SQL_Inv(), True)
        ' Asking for December of the previous year makes the cutoff Get_ED(Ye - 1, 12), which is
        ' January 1 of Ye. This is the not-invoiced balance carried into the year, and it feeds
        ' the three 期初未结算 columns.
        Dim dtInvoicedLm As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty(Ye - 1, 12), True)
        Dim dtNotInvoiced As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty(YeLM, MoLM), True)
        Dim dtInvoiced As DataTable = DC.GetTable(SQL_Invoiced, True)
        Dim dtNotInvoice As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty(Ye, Mo), True)
        ' Current prices and expired prices are kept as separate tables so that Get_PS_Price can
        ' try the current ones first and fall back to the expired ones.
        Dim dtPrice As DataTable = DC.GetTable(SQL_Get_Price(), True)
        Dim dtOldPrice As DataTable = DC.GetTable(SQL_Get_OldPrice(), True)
        Dim dtNotPayLm As DataTable = DC.GetTable(SQL_NotPay_Lm(), True)
        Dim dtPay As DataTable = DC.GetTable(SQL_Pay, True)
        Dim dtNotPay As DataTable = DC.GetTable(SQL_NotPay(), True)
        Dim dtWarrantPunish As DataTable = DC.GetTable(SQL_Warrent_Punish(), True)
        Dim dtWarrantPunishKou As DataTable = DC.GetTable(SQL_Warrent_Punish_Kou(), True)
        ' The _Accu queries run from January 1 of Ye up to Get_ED. They therefore include the
        ' report month itself and cover the same movements and invoices as the monthly tables.
        Dim dtInOutAccu As DataTable = DC.GetTable(SQL_In_Out_Accu(), True)
        Dim dtInvoicedAccu As DataTable = DC.GetTable(SQL_Invoiced_Accu(), True)
        Dim dtPayAccu As DataTable = DC.GetTable(SQL_Pay_Accu(), True)
        Dim dtWarrantPunishAccu As DataTable = DC.GetTable(SQL_Warrent_Punish_Accu(), True)
        Dim dtWarrantPunishKouAccu As DataTable = DC.GetTable(SQL_Warrent_Punish_Kou_Accu(), True)
        ' A zero-row query that defines the output columns and their order. SetupColumnHeader's
        ' two header lists follow this exact order by position, so adding, removing or moving a
        ' column here means updating both lists. The literals 0 and 0.0 only set each column's
        ' type.
        Dim dtNull As DataTable = DC.GetTable("Select Top 0 0 As Customer_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本, 0 As 上月结余,0 As 公司出库,  0 As 配套入库,0 As 不合格入库, 0 As 配套出库, 0 As 备品出库, 0 As 零售出库, 0 As [0公里],0 As 三包, 0 As 其它, 0.0 As 本月出库金额,0 As 本月结余, 0 As 合格结余, 0 As 不合格结余,0 As 在途, 0.0 As [库存金额(75%)], 0.0 As 库存金额汇总,0 As 结算上月结余, 0 As 结算本月入库, 0 As 结算数量, 0.0 As 单价含税, 0.0 As 金额, 0 As 本月退件, 0 As 结算本月结余, 0.0 As 结余金额,0.0 As 结余金额汇总,0.0 As 应收款上月结余, 0.0 As 本月票额, 0.0 As 转账, 0.0 as 承兑, 0.0 As 三包罚款, 0.0 As 应收款本月结余,0 As 期初未结算数量, 0.0 As 期初未结算金额, 0.0 As 期初未结算金额汇总,0.0 As 累计入库, 0.0 As 累计出库,  0.0 As 本月出库金额汇总, 0.0 As 累计出库金额, 0.0 As 累计结算数量, 0.0 As 累计结算金额汇总, 0.0 As 累计回款, 0.0 As 累计三包 ", True)
        ' Customers are collected only from the stock, on-way, year-to-date movement, year-to-date
        ' invoice and not-invoiced tables. A customer found only in the payment, punishment, price
        ' or local-out tables gets no row. The order in which customers are first seen across
        ' these tables is the customer order of the result.
        Dim CustomerList As List(Of Long) = GetCustomerList(dtInvLM, dtOnWayLM, dtInOutAccu, dtInv, dtOnWay, dtNotInvoiced, dtInvoicedAccu, dtNotInvoice)
        ' PSList is the union of products across all customers. It only narrows the program lookup
        ' below; each customer's own product list is rebuilt inside the loop.
        Dim PSList As List(Of Long) = GetPSList(dtInvLM, dtOnWayLM, dtInOutAccu, dtInv, dtOnWay, dtNotInvoiced, dtInvoicedAccu, dtNotInvoice)
        ' Maps each facility's customer and each product version to program name, position No and
        ' product fields, going through Cu_Pm and Pm_PD. A product that belongs to several
        ' programs of the same customer yields several rows here.
        Dim dtPm_PD As DataTable = DC.GetTable("Select CF.Customer_ID, Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version  From PS_Version " & _
                " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & _
                " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " & _
                " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " & _
                " Inner Join Customer_Facility As CF On CF.CF_ID=Cu_Pm.CF_ID " & _
                " Where PS_Version.PS_ID In " & DC.SQL_Get_List_For_In(PSList) & _
                " And CF.Customer_ID In " & DC.SQL_Get_List_For_In(CustomerList), True)
        ' Lets the window process pending messages after the long batch of queries and before the
        ' row loop begins.
        Application.DoEvents()
        'Customer_ID ,客户 ,项目 ,No 
        'Customer_ID ,客户 ,项目 ,No ,Product_ID , PS_ID ,名称 ,编码 , 客户图号 ,版本
        Dim Customer_ID As Long, PS_ID As Long, OutLM_Qty As Decimal, Lm_Left_Qty As Decimal, InWay_Qty As Decimal
        For Each Customer_ID In CustomerList
            ' Each customer's products come in the order GetCu_PSList returns, and that order is
            ' the row order within the customer.
            Dim PSL As List(Of Long) = GetCu_PSList(Customer_ID, dtInvLM, dtOnWayLM, dtInOutAccu, dtInv, dtOnWay, dtNotInvoiced, dtInvoicedAccu, dtNotInvoice)
            Dim CF As New t_Customer(Customer_ID)
            For Each PS_ID In PSL
                Dim thisRow As DataRow = dtNull.NewRow
                ' The lookup uses Customer_ID and PS_ID. When a product belongs to several of the
                ' customer's programs, the first row found supplies 项目 and No.
                Dim PDRow As DataRow = DC.Find_In_Table_First_Row(dtPm_PD, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID})
                If PDRow IsNot Nothing Then
                    thisRow("Customer_ID") = Customer_ID
                    thisRow("客户") = Me.AW.Get_CF_Names(Customer_ID)
                    thisRow("项目") = PDRow("Program_Name")
                    thisRow("No") = PDRow("NO")
                    thisRow("Product_ID") = PDRow("Product_ID")
                    thisRow("PS_ID") = PS_ID
                    thisRow("名称") = PDRow("Product_Chinese_Name")
                    thisRow("编码") = PDRow("Abb")
                    thisRow("客户图号") = PDRow("Product_PartNo")
                    thisRow("版本") = PDRow("PS_Version")
                Else
                    ' With no program mapping, the identity columns are filled from the product
                    ' version object instead. No stays empty because it exists only on the mapping
                    ' row.
                    Dim PSv As New t_Ps_Version(PS_ID)
                    thisRow("Customer_ID") = Customer_ID
                    thisRow("客户") = Me.AW.Get_CF_Names(Customer_ID)
                    thisRow("项目") = PSv.Product.Program.f_Program_Name
                    thisRow("Product_ID") = PSv.f_Product_ID
                    thisRow("PS_ID") = PS_ID
                    thisRow("名称") = PSv.Product.f_Product_Chinese_Name
                    thisRow("编码") = PSv.Product.f_Abb
                    thisRow("客户图号") = PSv.Product.f_Product_PartNo
                    thisRow("版本") = PSv.f_PS_Version
                End If

                ' 上月结余 adds last month's on-way quantity to the stock left before the first of the
                ' month. For example, 5 still on the way plus 20 in stock gives 25. Both parts are
                ' read through DC.Isnull with 0 because either may be missing for the pair.
                OutLM_Qty = DC.Isnull(DC.Find_In_Table(dtOnWayLM, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Qty"), 0)
                Lm_Left_Qty = DC.Isnull(DC.Find_In_Table(dtInvLM, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Qty"), 0)
                thisRow("上月结余") = OutLM_Qty + Lm_Left_Qty

                thisRow("公司出库") = DC.Find_In_Table(dtLocalOut, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Qty")
                Dim SetInLM_Qty As Decimal = DC.Isnull(DC.Find_In_Table(dtInOut, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "SetIn"), 0)
                InWay_Qty = DC.Isnull(DC.Find_In_Table(dtOnWay, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Qty"), 0)
                ' 配套入库 = SetIn − last month's on-way + current on-way. With SetIn 30, last month's
                ' on-way 10 and current on-way 5 it is 30 − 10 + 5 = 25. With this formula, 上月结余 +
                ' 配套入库 equals opening stock + SetIn + current on-way, so the on-way quantity
                ' already counted in 上月结余 is not counted again.
                thisRow("配套入库") = (SetInLM_Qty - OutLM_Qty) + InWay_Qty
                ' The remaining movement columns are copied straight from the dtInOut pivot. 0公里
                ' takes NGOut and 三包 takes WarrantIn; the source column names differ from the
                ' captions.
                thisRow("不合格入库") = DC.Find_In_Table(dtInOut, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "NGIn")
                thisRow("配套出库") = DC.Find_In_Table(dtInOut, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "SetOut")
                thisRow("备品出库") = DC.Find_In_Table(dtInOut, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "BackOut")
                thisRow("零售出库") = DC.Find_In_Table(dtInOut, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "RetailOut")
                thisRow("0公里") = DC.Find_In_Table(dtInOut, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "NGOut")
                thisRow("三包") = DC.Find_In_Table(dtInOut, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "WarrantIn")
                thisRow("其它") = DC.Find_In_Table(dtInOut, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "OtherOut")

                ' 合格结余 and 不合格结余 are the GoodQty and NGQty split of month-end stock from SQL_Inv.
                ' 在途 is the current-month on-way quantity, the same value that was added into
                ' 配套入库.
                thisRow("合格结余") = DC.Find_In_Table(dtInv, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "GoodQty")
                thisRow("不合格结余") = DC.Find_In_Table(dtInv, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "NGQty")
                thisRow("在途") = DC.Find_In_Table(dtOnWay, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Qty")
                ' 本月结余 = good + not-good + on-way, for example 80 + 5 + 15 = 100. Each part is
                ' read through DC.Isnull with 0, so a missing part adds nothing.
                thisRow("本月结余") = DC.Isnull(thisRow("合格结余"), 0) + DC.Isnull(thisRow("不合格结余"), 0) + DC.Isnull(thisRow("在途"), 0)

                ' Goes through the four-step fallback in Get_PS_Price. The result is 0 when none
                ' of the sources holds a price for the customer and product.
                thisRow("单价含税") = Get_PS_Price(dtPrice, dtOldPrice, Customer_ID, PS_ID)

                ' Only good stock and on-way quantities are valued; not-good stock is left out.
                ' For example, (100 + 20) × 2.5 × 0.75 = 225. Format turns the value into grouped
                ' text with at most two decimals before it is stored.
                thisRow("库存金额(75%)") = Format((DC.Isnull(thisRow("合格结余"), 0) + DC.Isnull(thisRow("在途"), 0)) * DC.Isnull(thisRow("单价含税"), 0) * 0.75, "###,###,###,###,###,##0.##")

                ' A customer-level figure computed the same way as 库存金额(75%), but over every dtInv
                ' and dtOnWay row of the customer. The same figure lands on each product row of
                ' the customer, and CheckReportWithDetailSum compares it with the sum of the
                ' 库存金额(75%) cells in those rows.
                thisRow("库存金额汇总") = Cal_Inv_Value_90P_Cu(Customer_ID, dtInv, dtOnWay, dtPrice, dtOldPrice)

                ' The 结算 block tracks quantities delivered but not yet invoiced: the balance at
                ' the end of the earlier month from dtNotInvoiced, this month's intake, the
                ' invoiced quantity, returns, and the month-end balance from dtNotInvoice.
                thisRow("结算上月结余") = DC.Find_In_Table(dtNotInvoiced, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Qty")
                ' When 备品出库 is empty, the intake copies 配套出库 unchanged, so a pair with neither
                ' movement keeps an empty cell instead of 0. Otherwise both are added as numbers,
                ' for example 40 + 6 = 46.
                If IsDBNull(thisRow("备品出库")) Then
                    thisRow("结算本月入库") = thisRow("配套出库")
                Else
                    thisRow("结算本月入库") = DC.Isnull(thisRow("配套出库"), 0) + DC.Isnull(thisRow("备品出库"), 0)
                End If
                thisRow("结算数量") = DC.Find_In_Table(dtInvoiced, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "InvoicedQty")
                thisRow("金额") = DC.Find_In_Table(dtInvoiced, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "InvoicedValue")
                ' 本月退件 reuses 不合格入库. CheckReportWithDetailSum checks both columns against the same
                ' GetDetail_NotGoodIn query.
                thisRow("本月退件") = thisRow("不合格入库")
                thisRow("结算本月结余") = DC.Find_In_Table(dtNotInvoice, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Qty")

                ' 结余金额 is the month-end not-invoiced value of this product. 结余金额汇总 sums Value over
                ' all the customer's products, for example 100 + 250 = 350, and repeats it on each
                ' of the customer's rows.
                thisRow("结余金额") = Format(DC.Isnull(DC.Find_In_Table(dtNotInvoice, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Value"), 0), "###,###,###,###,###,##0.##")
                thisRow("结余金额汇总") = Format(DC.Isnull(DC.Find_In_Table_Compute(dtNotInvoice, "Customer_ID", New Object() {Customer_ID}, "Sum(Value)"), 0), "###,###,###,###,###,##0.##")

                ' The receivables columns are keyed on Customer_ID alone. Every product row of the
                ' customer therefore carries the same values, and Merge_Data merges them into one
                ' cell per customer.
                thisRow("应收款上月结余") = DC.Find_In_Table(dtNotPayLm, "Customer_ID", New Object() {Customer_ID}, "LeftPay")
                ' Sums InvoicedValue over all the customer's products in dtInvoiced. That table
                ' excludes CI_Type 4 invoices, which are counted under 三包罚款 instead.
                thisRow("本月票额") = DC.Find_In_Table_Compute(dtInvoiced, "Customer_ID", New Object() {Customer_ID}, "Sum(InvoicedValue)")
                thisRow("转账") = DC.Find_In_Table(dtPay, "Customer_ID", New Object() {Customer_ID}, "Cash")
                thisRow("承兑") = DC.Find_In_Table(dtPay, "Customer_ID", New Object() {Customer_ID}, "Acceptance")
                ' 三包罚款 combines two negated sums: CI_Type 4 invoices from dtWarrantPunish, and
                ' lines of other invoices tied to Sale_Value title 2351 from dtWarrantPunishKou.
                ' They are added with DC.PlusNullable and formatted by DC.FormatDot2.
                thisRow("三包罚款") = DC.Find_In_Table(dtWarrantPunish, "Customer_ID", New Object() {Customer_ID}, "InvoicedValue")
                thisRow("三包罚款") = DC.FormatDot2(DC.PlusNullable(thisRow("三包罚款"), DC.Find_In_Table(dtWarrantPunishKou, "Customer_ID", New Object() {Customer_ID}, "InvoicedValue")))
                thisRow("应收款本月结余") = DC.Find_In_Table(dtNotPay, "Customer_ID", New Object() {Customer_ID}, "LeftPay")

                ' 期初未结算 comes from dtInvoicedLm, the not-invoiced balance carried into the year.
                ' Quantity and value are read through DC.Isnull with 0, while the customer total
                ' is formatted text like the other totals.
                thisRow("期初未结算数量") = DC.Isnull(DC.Find_In_Table(dtInvoicedLm, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Qty"), 0)
                thisRow("期初未结算金额") = DC.Isnull(DC.Find_In_Table(dtInvoicedLm, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Value"), 0)
                thisRow("期初未结算金额汇总") = Format(DC.Isnull(DC.Find_In_Table_Compute(dtInvoicedLm, "Customer_ID", New Object() {Customer_ID}, "Sum(Value)"), 0), "###,###,###,###,###,##0.##")

                ' 累计出库 follows the same empty-cell rule as 结算本月入库, applied to the year-to-date
                ' table: SetOut alone when BackOut is empty, otherwise SetOut + BackOut.
                thisRow("累计入库") = DC.Find_In_Table(dtInOutAccu, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "SetIn")
                Dim BackOut As Object = DC.Find_In_Table(dtInOutAccu, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "BackOut")
                If IsDBNull(BackOut) Then
                    thisRow("累计出库") = DC.Find_In_Table(dtInOutAccu, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "SetOut")
                Else
                    thisRow("累计出库") = DC.Isnull(DC.Find_In_Table(dtInOutAccu, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "SetOut"), 0) + DC.Isnull(BackOut, 0)
                End If

                ' 本月出库金额 prices 配套出库 at the normal price and 备品出库 at the spare price from
                ' Get_PS_Price_Back. For example, 10 × 2.5 + 4 × 3 = 37. When 备品出库 is empty, only
                ' the first term is used and the spare price is never looked up.
                If IsDBNull(thisRow("备品出库")) Then
                    thisRow("本月出库金额") = DC.FormatDot4((DC.Isnull(thisRow("配套出库"), 0)) * (DC.Isnull(thisRow("单价含税"), 0)))
                Else
                    Dim Price_Back As Decimal = Get_PS_Price_Back(dtPrice, dtOldPrice, Customer_ID, PS_ID)
                    thisRow("本月出库金额") = DC.FormatDot4((DC.Isnull(thisRow("配套出库"), 0)) * (DC.Isnull(thisRow("单价含税"), 0)) + (DC.Isnull(thisRow("备品出库"), 0)) * (Price_Back))
                End If
                ' Customer-level sales value for the month and for the year to date. The same
                ' routine runs over every product row of the customer in dtInOut and in
                ' dtInOutAccu.
                thisRow("本月出库金额汇总") = Cal_SetOut_BackOut_Value(Customer_ID, dtInOut, dtPrice, dtOldPrice)
                thisRow("累计出库金额") = Cal_SetOut_BackOut_Value(Customer_ID, dtInOutAccu, dtPrice, dtOldPrice)

                ' Year-to-date invoicing, payments and punishments. Only 累计结算数量 is per product;
                ' the other three are customer totals that repeat on every product row.
                thisRow("累计结算数量") = DC.Find_In_Table(dtInvoicedAccu, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "InvoicedQty")
                thisRow("累计结算金额汇总") = DC.Find_In_Table_Compute(dtInvoicedAccu, "Customer_ID", New Object() {Customer_ID}, "Sum(InvoicedValue)")
                thisRow("累计回款") = DC.Find_In_Table(dtPayAccu, "Customer_ID", New Object() {Customer_ID}, "Pay")
                thisRow("累计三包") = DC.Find_In_Table(dtWarrantPunishAccu, "Customer_ID", New Object() {Customer_ID}, "InvoicedValue")

                thisRow("累计三包") = DC.FormatDot2(DC.PlusNullable(thisRow("累计三包"), DC.Find_In_Table(dtWarrantPunishKouAccu, "Customer_ID", New Object() {Customer_ID}, "InvoicedValue")))

                ' The row is added to dtNull before Block_Price_Cols runs, so that call works on a
                ' row already attached to the result table.
                dtNull.Rows.Add(thisRow)
                SaleReport_ByCF.Block_Price_Cols(thisRow, Cal_All_Col)
            Next
        Next
        Return dtNull
    End Function
    ''' <summary>
    ''' Current-price-only lookup used by MarkObsoletePrice. It takes the largest batch price for
    ''' the customer and product and falls back to the largest spare price. Values below 0.0001
    ''' count as missing.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal Customer_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Get_PS_Price = CDec(DC.Isnull(DC.Find_In_Table_Compute(dtPrice, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Max(批量含税价)"), 0))
        If Math.Abs(Get_PS_Price) < 0.0001 Then
            Get_PS_Price = CDec(DC.Isnull(DC.Find_In_Table_Compute(dtPrice, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Max(备品含税价)"), 0))
        End If
    End Function
    ''' <summary>
    ''' Takes the largest value among all matching rows, since one customer can have several
    ''' facilities and both cu_pr and cu_pr_his rows. It tries current batch price, current spare
    ''' price, expired batch price, then expired spare price, and treats anything below 0.0001 as
    ''' missing. For example, current batch 0 and current spare 3.2 give 3.2; if all four are
    ''' missing the result is 0.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal Customer_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Get_PS_Price = CDec(DC.Isnull(DC.Find_In_Table_Compute(dtPrice, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Max(批量含税价)"), 0))
        If Math.Abs(Get_PS_Price) < 0.0001 Then
            Get_PS_Price = CDec(DC.Isnull(DC.Find_In_Table_Compute(dtPrice, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Max(备品含税价)"), 0))
            If Math.Abs(Get_PS_Price) < 0.0001 Then
                Get_PS_Price = CDec(DC.Isnull(DC.Find_In_Table_Compute(dtOldPrice, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Max(批量含税价)"), 0))
                If Math.Abs(Get_PS_Price) < 0.0001 Then
                    Get_PS_Price = CDec(DC.Isnull(DC.Find_In_Table_Compute(dtOldPrice, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "Max(备品含税价)"), 0))
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Counterpart of Get_PS_Price for spare-part deliveries. In each table the spare price is
    ''' tried before the batch price, and the current table before the expired one. It reads a
    ''' single value through DC.Find_In_Table rather than a Max over matching rows, and treats
    ''' anything below 0.0001 as missing.
    ''' </summary>
    Private Function Get_PS_Price_Back(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal Customer_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Get_PS_Price_Back = CDec(DC.Isnull(DC.Find_In_Table(dtPrice, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "备品含税价"), 0))
        If Math.Abs(Get_PS_Price_Back) < 0.0001 Then
            Get_PS_Price_Back = CDec(DC.Isnull(DC.Find_In_Table(dtPrice, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "批量含税价"), 0))
            If Math.Abs(Get_PS_Price_Back) < 0.0001 Then
                Get_PS_Price_Back = CDec(DC.Isnull(DC.Find_In_Table(dtOldPrice, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "备品含税价"), 0))
                If Math.Abs(Get_PS_Price_Back) < 0.0001 Then
                    Get_PS_Price_Back = CDec(DC.Isnull(DC.Find_In_Table(dtOldPrice, "Customer_ID,PS_ID", New Object() {Customer_ID, PS_ID}, "批量含税价"), 0))
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Sums good stock and on-way quantities of one customer at 0.75 of the price from
    ''' Get_PS_Price, over every dtInv and dtOnWay row with that Customer_ID. For example, good 100
    ''' at 2.5 gives 187.5 and on-way 20 at 2.5 gives 37.5, for a total of 225. The customer has no
    ''' rows in either table, the result is 0.
    ''' </summary>
    Private Function Cal_Inv_Value_90P_Cu(ByVal Cu_ID As Integer, ByVal dtInv As DataTable, ByVal dtOnWay As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim InvRows() As DataRow = dtInv.Select("Customer_ID=" & Cu_ID)
        Cal_Inv_Value_90P_Cu = 0
        For i As Integer = 0 To InvRows.Length - 1
            Dim thisPS_ID As Long = InvRows(i)("PS_ID")
            Dim thisPrice As Decimal = Get_PS_Price(dtPrice, dtOldPrice, Cu_ID, thisPS_ID)
            ' Only GoodQty is valued here, which matches the per-row 库存金额(75%) that leaves
            ' not-good stock out.
            Dim thisValue As Decimal = InvRows(i)("GoodQty") * thisPrice * 0.75
            Cal_Inv_Value_90P_Cu += thisValue
        Next
        Dim OnWayRows() As DataRow = dtOnWay.Select("Customer_ID=" & Cu_ID)
        For i As Integer = 0 To OnWayRows.Length - 1
            Dim thisPS_ID As Long = OnWayRows(i)("PS_ID")
            Dim thisPrice As Decimal = Get_PS_Price(dtPrice, dtOldPrice, Cu_ID, thisPS_ID)
            Dim thisValue As Decimal = OnWayRows(i)("Qty") * thisPrice * 0.75
            Cal_Inv_Value_90P_Cu += thisValue
        Next
        ' The total goes through Format, which rounds it to at most two decimals, before it is
        ' converted back to the Decimal return value.
        Cal_Inv_Value_90P_Cu = Format(Cal_Inv_Value_90P_Cu, "###,###,###,###,###,##0.##")
    End Function
    ''' <summary>
    ''' Values the customer's not-invoiced quantities from dtNotInvoice at the full Get_PS_Price
    ''' price, with no 0.75 factor. Rows are summed and rounded through Format like the other
    ''' totals.
    ''' </summary>
    Private Function Cal_Invoiced_Value_Not_Pay(ByVal Cu_ID As Integer, ByVal dtNotInvoice As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim InvRows() As DataRow = dtNotInvoice.Select("Customer_ID=" & Cu_ID)
        Cal_Invoiced_Value_Not_Pay = 0
        For i As Integer = 0 To InvRows.Length - 1
            Dim thisPS_ID As Long = InvRows(i)("PS_ID")
            Dim thisPrice As Decimal = Get_PS_Price(dtPrice, dtOldPrice, Cu_ID, thisPS_ID)
            Dim thisValue As Decimal = InvRows(i)("Qty") * thisPrice
            Cal_Invoiced_Value_Not_Pay += thisValue
        Next
        Cal_Invoiced_Value_Not_Pay = Format(Cal_Invoiced_Value_Not_Pay, "###,###,###,###,###,##0.##")
    End Function
    ''' <summary>
    ''' For each in/out row of the customer, adds SetOut × normal price and BackOut × spare price.
    ''' The same routine serves the month total (dtInOut) and the year-to-date total (dtInOutAccu).
    ''' For example, SetOut 10 at 2.5 plus BackOut 4 at 3 adds 37.
    ''' </summary>
    Private Function Cal_SetOut_BackOut_Value(ByVal Cu_ID As Integer, ByVal dtIO As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim IORows() As DataRow = dtIO.Select("Customer_ID=" & Cu_ID)
        Cal_SetOut_BackOut_Value = 0
        Dim i As Integer
        For i = 0 To IORows.Length - 1
            Dim thisPS_ID As Long = IORows(i)("PS_ID")
            Dim thisPrice As Decimal = Get_PS_Price(dtPrice, dtOldPrice, Cu_ID, thisPS_ID)
            Dim thisValue As Decimal = IORows(i)("SetOut") * thisPrice

            Dim thisBackPrice As Decimal = Get_PS_Price_Back(dtPrice, dtOldPrice, Cu_ID, thisPS_ID)
            ' BackOut goes through DC.Isnull with 0 before the multiply, while SetOut is used as
            ' read.
            Dim thisBackValue As Decimal = DC.Isnull(IORows(i)("BackOut"), 0) * thisBackPrice

            Cal_SetOut_BackOut_Value += thisValue
            Cal_SetOut_BackOut_Value += thisBackValue
        Next
        Cal_SetOut_BackOut_Value = Format(Cal_SetOut_BackOut_Value, "###,###,###,###,###,##0.##")
    End Function

    ''' <summary>
    ''' Collects distinct Customer_ID values from the given tables, then replaces the list with the
    ''' Customer_ID column of the matching Customer_Facility rows, ordered by Customer_ID. A
    ''' customer with several facility rows therefore appears once per row in the result.
    ''' </summary>
    Private Function GetCFList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        GetCFList = New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim thisDT As DataTable = dt(i)
            For ci As Integer = 0 To thisDT.Rows.Count - 1
                Dim thisCF_ID As Integer = thisDT.Rows(ci)("Customer_ID")
                If GetCFList.Contains(thisCF_ID) = False Then
                    GetCFList.Add(thisCF_ID)
                End If
            Next
        Next
        GetCFList = DC.Column_To_ListOfLong(DC.GetTable("Select Customer_ID From Customer_Facility " & _
                                                     "Where Customer_ID In " & DC.SQL_Get_List_For_In(GetCFList) & " " & _
                                                     "Order By Customer_ID,Customer_ID ", True), "Customer_ID")
    End Function

    ''' <summary>
    ''' Distinct Customer_IDs in first-seen order, reading table by table and row by row. The first
    ''' table passed decides which customers lead the report.
    ''' </summary>
    Private Function GetCustomerList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        GetCustomerList = New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim thisDT As DataTable = dt(i)
            For ci As Integer = 0 To thisDT.Rows.Count - 1
                Dim thisCF_ID As Integer = thisDT.Rows(ci)("Customer_ID")
                If GetCustomerList.Contains(thisCF_ID) = False Then
                    GetCustomerList.Add(thisCF_ID)
                End If
            Next
        Next
    End Function
    ''' <summary>
    ''' Distinct PS_IDs across all given tables, in first-seen order. It is used only to narrow the
    ''' In list of the program mapping query.
    ''' </summary>
    Private Function GetPSList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        GetPSList = New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim thisDT As DataTable = dt(i)
            For ci As Integer = 0 To thisDT.Rows.Count - 1
                Dim thisPS_ID As Integer = thisDT.Rows(ci)("PS_ID")
                If GetPSList.Contains(thisPS_ID) = False Then
                    GetPSList.Add(thisPS_ID)
                End If
            Next
        Next
    End Function
    ''' <summary>
    ''' Gathers this customer's distinct PS_IDs from every given table, then re-queries them so the
    ''' products follow the customer's program order: Cu_PM.CF_PM_NO, then program, then position
    ''' No. Only PS_IDs with a PS_Version row and a Product survive the inner join. Distinct drops
    ''' the repeats that the left joins produce when a product sits in several programs.
    ''' </summary>
    Private Function GetCu_PSList(ByVal Cu_ID As Integer, ByVal ParamArray dt() As DataTable) As List(Of Long)
        GetCu_PSList = New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim thisDT As DataTable = dt(i)
            Dim thisRows() As DataRow = thisDT.Select("Customer_ID=" & Cu_ID)
            For ci As Integer = 0 To thisRows.Length - 1
                Dim thisPS_ID As Integer = thisRows(ci)("PS_ID")
                If GetCu_PSList.Contains(thisPS_ID) = False Then
                    GetCu_PSList.Add(thisPS_ID)
                End If
            Next
        Next
        GetCu_PSList = DC.Column_To_ListOfLong(DC.GetTable("Select PS_Version.PS_ID From PS_Version " & _
                 " Inner Join Product On PS_Version.Product_ID=Product.Product_ID " & _
                " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " & _
                " Left Join Customer_Facility As CF On CF.CF_ID=Cu_Pm.CF_ID And CF.Customer_ID=" & Cu_ID & _
                " Where PS_Version.PS_ID In " & DC.SQL_Get_List_For_In(GetCu_PSList) & _
                " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "PS_ID").Distinct().ToList()
    End Function


    ''' <summary>
    ''' Start of the report window, the first day of month Mo. Queries use it as an inclusive bound
    ''' (&gt;=).
    ''' </summary>
    Private Function Get_SD() As Date
        Return New Date(Ye, Mo, 1)
    End Function
    ''' <summary>
    ''' Same as Get_SD but for an explicit year and month, without touching Ye and Mo.
    ''' </summary>
    Private Function Get_SD(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Return New Date(Ye, Mo, 1)
    End Function
    ''' <summary>
    ''' Exclusive end of the window, the first day of the next month, so queries read Ac_Date &lt;
    ''' Get_ED. For Mo = 12, DateAdd rolls it over to January 1 of the following year.
    ''' </summary>
    Private Function Get_ED() As Date
        Get_ED = New Date(Ye, Mo, 1)
        Get_ED = DateAdd(DateInterval.Month, 1, Get_ED)
    End Function
    ''' <summary>
    ''' Used by SQL_Not_Invoiced_Qty to set the cutoff for any year and month. For example, (Ye - 1,
    ''' 12) gives January 1 of Ye.
    ''' </summary>
    Private Function Get_ED(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Get_ED = New Date(Ye, Mo, 1)
        Get_ED = DateAdd(DateInterval.Month, 1, Get_ED)
    End Function

    ''' <summary>
    ''' Opening stock per customer and product. It nets Ac_IO × Ac_Quantity per lot and product for
    ''' the four listed statuses before the first of the month, and drops zero balances with Having.
    ''' Each lot is then assigned to a facility through the lot table's Des_ID.
    ''' </summary>
    Private Function SQL_Inv_Lm() As String
        Dim SD As Date = Get_SD()
        Dim SQLInv As String
        SQLInv = "select L.Des_ID As CF_ID, Lx.PS_ID, Sum(Lx.Qty) As Qty from " & _
                      " (Select LotID, PS_ID, Sum(Ac_IO*Ac_Quantity) As Qty From [" & iBook.Ac_Table & "] " & _
                       " Where (Status_ID=101 Or Status_ID=106 Or Status_ID=107 Or Status_ID=102) " & _
                       " And Ac_Date< '" & SD & "'" & _
                       " Group By LotID, PS_ID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                       " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                       " Group By L.Des_ID, Lx.PS_ID "
        ' Maps facility to customer and sums. A facility with no Customer_Facility row drops out
        ' of the inner join.
        SQL_Inv_Lm = "Select CF.Customer_ID, PS_ID, Sum(Qty) As Qty From (" & SQLInv & ") As CFI " & _
             " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
             " Group By CF.Customer_ID, PS_ID "
        Return SQL_Inv_Lm
    End Function
    ''' <summary>
    ''' On-way quantity at the end of month (Y, M), built in two stages. The first stage computes
    ''' what is on the way now from open deliveries; the second rolls back movements dated after
    ''' that month. Only the second stage depends on Y and M.
    ''' </summary>
    Private Function SQL_OnWay_V2(ByVal Y As Integer, ByVal M As Integer) As String
        SQL_OnWay_V2 = ""
        Dim SQLCF As String = AW.SQL_Get_CF
        ' Finds the books that hold delivery sheets of still-open deliveries (Done null or 0) for
        ' the facilities in AW and this Bu. Each book's ledger table is then queried separately.
        Dim Delivery_Book As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " & _
            " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
            " Inner Join (" & SQLCF & ")  As CF On CF.CF_ID=ADS.CF_ID " & _
            " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
            " Where Isnull(AD.Done,0)=0 And Bu_Ac.Bu_ID=" & iBu.ID, True)
        If Delivery_Book.Rows.Count > 0 Then
            Dim SQLDeliveryOut As String = ""
            For i As Integer = 0 To Delivery_Book.Rows.Count - 1
                Dim thisAc_Table As String = Delivery_Book.Rows(i)("Ac_Table")
                ' For one book, the delivered quantity on open delivery sheets under the two
                ' listed titles, per facility and product.
                Dim thisSQL As String = "Select ADS.CF_ID, Ac.PS_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " & _
                " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                " Inner Join (" & SQLCF & ") As CF On CF.CF_ID=ADS.CF_ID " & _
                " Inner Join " & thisAc_Table & " As Ac On Ac.SID=ADS.SID " & _
                " Where Isnull(AD.Done,0)=0 And ADS.Ac_Title_ID In (657,658) " & _
                " Group By ADS.CF_ID, Ac.PS_ID "
                If i = 0 Then
                    SQLDeliveryOut = thisSQL
                Else
                    SQLDeliveryOut &= vbNewLine & " Union All " & vbNewLine & thisSQL
                End If
            Next
            ' With more than one book, the Union All can repeat a facility and product, so the
            ' union is grouped and summed again. With one book, the single query is already
            ' grouped.
            If Delivery_Book.Rows.Count > 1 Then
                SQLDeliveryOut = "Select CF_ID, PS_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & SQLDeliveryOut & ") As Books Group By CF_ID, PS_ID "
            End If

            ' Quantity booked into this report's ledger against the same open deliveries, keyed by
            ' the entity that received it.
            Dim SQLOut As String = "Select CF.CF_ID, Ac.PS_ID, Sum(Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " & _
                " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " & _
                " Inner Join (" & SQLCF & ") As CF On CF.CF_ID = Ac.Ac_Entity " & _
                " Where Isnull(AD.Done,0)=0 " & _
                " Group By CF.CF_ID, Ac.PS_ID "
            ' Current on-way = delivered − received, per facility and product. The full outer join
            ' keeps pairs found on one side only. For example, 50 delivered and 45 received leaves
            ' 5, and a receipt with no delivery row gives a negative value.
            SQL_OnWay_V2 = "Select Isnull(Delivery_Out.CF_ID,SOIn.CF_ID) As CF_ID, Isnull(Delivery_Out.PS_ID,SOIn.PS_ID) As PS_ID, " & _
                " Isnull(Delivery_Out.Delivery_Qty,0) - Isnull(SoIn.In_Qty,0) As OnWayQty " & _
                " From (" & SQLDeliveryOut & ") As Delivery_Out " & _
                " Full Outer Join (" & SQLOut & ") As SOIn On Delivery_Out.CF_ID=SOIn.CF_ID And Delivery_Out.PS_ID=SOIn.PS_ID "
        Else
            ' With no open delivery book, an empty query with the same columns keeps the joins in
            ' the second stage valid.
            SQL_OnWay_V2 = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As OnWayQty "
        End If

        'Find _ Invoiced_Not_hook 
        Dim SD_LM As Date
        ' SD_LM is the first day after month (Y, M). Movements on or after it happened after the
        ' period and are undone below.
        SD_LM = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))
        ' Books that hold deliveries dated on or after SD_LM, whether those deliveries are open or
        ' done.
        Dim IBook_Inout As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " & _
            " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
            " Inner Join (" & SQLCF & ")  As CF On CF.CF_ID=ADS.CF_ID " & _
            " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
            " Where AD.Delivery_Date>='" & SD_LM & "' And Bu_Ac.Bu_ID=" & iBu.ID, True)
        Dim SQLDeliveryOut_LM As String
        If IBook_Inout.Rows.Count > 0 Then
            SQLDeliveryOut_LM = ""
            For i As Integer = 0 To IBook_Inout.Rows.Count - 1
                Dim thisAc_Table As String = IBook_Inout.Rows(i)("Ac_Table")
                Dim thisSQL As String = "Select ADS.CF_ID, Ac.PS_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " & _
                " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                " Inner Join (" & SQLCF & ") As CF On CF.CF_ID=ADS.CF_ID " & _
                " Inner Join " & thisAc_Table & " As Ac On Ac.SID=ADS.SID " & _
                " Where AD.Delivery_Date>='" & SD_LM & "' " & _
                " And ADS.Ac_Title_ID In (657,658) " & _
                " Group By ADS.CF_ID, Ac.PS_ID "
                If i = 0 Then
                    SQLDeliveryOut_LM = thisSQL
                Else
                    SQLDeliveryOut_LM &= vbNewLine & " Union All " & vbNewLine & thisSQL
                End If
            Next
            If IBook_Inout.Rows.Count > 1 Then
                SQLDeliveryOut_LM = "Select CF_ID, PS_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & SQLDeliveryOut_LM & ") As Books Group By CF_ID, PS_ID "
            End If
        Else
            ' Empty placeholder with the Delivery_Qty column, so the left join below still finds
            ' the column it expects.
            SQLDeliveryOut_LM = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Delivery_Qty "
        End If
        Dim SQLIn_LM As String
        ' Receipts in this ledger after the period: title 801 with a delivery ID. These receipts
        ' lowered the current on-way, so they are added back.
        SQLIn_LM = "Select CF.CF_ID, Ac.PS_ID, Sum(Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " & _
                " Inner Join (" & SQLCF & ") As CF On CF.CF_ID = Ac.Ac_Entity " & _
                " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0 And AC.Ac_Date>='" & SD_LM & "' " & _
                " Group By CF.CF_ID, Ac.PS_ID "
        ' On-way at the end of (Y, M) = current on-way + received after the period − delivered
        ' after the period. With 5 on the way now, 8 received since and 6 delivered since, the
        ' period ended with 7 on the way. The later deliveries are left-joined, so a pair that has
        ' only later deliveries does not appear.
        Dim SQLOnWay_V2_LM As String = "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, Isnull(VNow.PS_ID,AI.PS_ID) As PS_ID, " & _
             "Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty " & _
             "From (" & SQL_OnWay_V2 & ") As VNow " & _
             " Full Outer Join (" & SQLIn_LM & ") As AI On VNow.CF_ID=AI.CF_ID And VNow.PS_ID=AI.PS_ID " & _
             " Left Join (" & SQLDeliveryOut_LM & ") As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID And Isnull(VNow.PS_ID,AI.PS_ID)=SO.PS_ID "
        ' Rolls up from facility to customer and names the result column Qty, for both the current
        ' and the earlier call.
        Return " Select CF.Customer_ID, PS_ID, Sum(Qty) As Qty From (" & SQLOnWay_V2_LM & ") As CFOW " & _
           " Inner Join Customer_Facility As CF On CF.CF_ID=CFOW.CF_ID " & _
           " Group By CF.Customer_ID, PS_ID "
    End Function

    ''' <summary>
    ''' Month-end stock per customer and product. Statuses 101 and 106 go to GoodQty and 107 and 102
    ''' go to NGQty. Zero balances are dropped per lot, status and product, whereas SQL_Inv_Lm nets
    ''' all four statuses per lot. The window ends at Get_ED.
    ''' </summary>
    Private Function SQL_Inv() As String
        Dim SQLInv As String
        SQLInv = " Select L.Des_ID As CF_ID, Lx.PS_ID, "
        SQLInv &= " Sum(Case When Status_ID=101 Or Status_ID=106 Then Qty Else 0 End) As GoodQty, "
        SQLInv &= " Sum(Case When Status_ID=107 Or Status_ID=102 Then Qty Else 0 End) As NGQty  "
        SQLInv &= " from "
        SQLInv &= " (Select LotID, Status_ID, PS_ID, Sum(Ac_IO*Ac_Quantity) As Qty From [" & iBook.Ac_Table & "] "
        SQLInv &= " Where (Status_ID=101 Or Status_ID=106 Or Status_ID=107 Or Status_ID=102) "
        SQLInv &= " And Ac_Date< '" & Get_ED() & "'"
        SQLInv &= " Group By LotID,Status_ID, PS_ID Having Sum(Ac_IO*Ac_Quantity) <> 0) As Lx "
        SQLInv &= " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID "
        SQLInv &= " Group By L.Des_ID, Lx.PS_ID "

        SQL_Inv = "Select CF.Customer_ID, PS_ID,Sum(GoodQty) As GoodQty, Sum(NGQty) As NGQty From (" & SQLInv & ") As CFI " & _
             " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
             " Group By CF.Customer_ID, PS_ID "
    End Function
    ''' <summary>
    ''' Quantity posted under the two listed titles during the month, in every local-out book the Bu
    ''' returns for the window, per facility and then per customer. With no such book, an empty
    ''' query with the right columns is returned, so the lookups in Real_Time_Stat_Sale find
    ''' nothing.
    ''' </summary>
    Private Function SQL_Local_Out() As String
        Dim SQLLocal_Out As String
        Dim Books As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.LocalOut, Get_SD(), Get_ED())
        If Books.Count = 0 Then
            SQLLocal_Out = " Select Top 0 0 As Customer_ID, 0 As PS_ID, 0 As Qty "
            Return SQLLocal_Out
        End If

        Dim SQLIn As String = ""
        For i As Integer = 0 To Books.Count - 1
            Dim LocalBook As ERP.Ac_Book = Books(i)
            Dim thisSQL As String
            thisSQL = "Select Ac_Entity As CF_ID, PS_ID, Sum(Ac_Quantity) As Qty From " & LocalBook.Ac_Table & " As Ac " & _
                   " Where Ac_Title_ID In (658,657) " & _
                   " And Ac_Date>='" & Get_SD() & "' And Ac_Date<'" & Get_ED() & "'" & _
                   " Group By Ac_Entity, PS_ID "
            If i = 0 Then
                SQLIn = thisSQL
            Else
                SQLIn &= " Union All " & thisSQL
            End If
        Next
        ' Several books can report the same facility and product, so the union is summed again.
        If Books.Count > 1 Then
            SQLIn = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & SQLIn & ") As XX Group By CF_ID, PS_ID "
        End If
        SQLLocal_Out = "Select CF.Customer_ID, PS_ID, Sum(Qty) As Qty " & _
             " From (" & SQLIn & ") As CFI " & _
             " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
             " Group By CF.Customer_ID, PS_ID "
        Return SQLLocal_Out
    End Function
    ''' <summary>
    ''' Pivots one month of postings into eight movement columns per lot destination and product,
    ''' chosen by title ID. The signs differ by column: SetIn, NGIn and WarrantIn sum Ac_IO ×
    ''' quantity, SetOut and NGOut sum its negation, and BackOut, RetailOut and OtherOut sum the raw
    ''' quantity whatever Ac_IO is.
    ''' </summary>
    Private Function SQL_In_Out()
        Dim SQLIO As String
        SQLIO = "Select L.Des_ID As CF_ID, PS_ID,"
        SQLIO &= " Sum(Case When Ac_Title_ID In (800,801,804,807,808,809,840,841,843)" & _
          " Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
        SQLIO &= " Sum(Case When Ac_Title_ID In (820)" & _
                    " Then Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
        SQLIO &= " Sum(Case When Ac_Title_ID In (802,805,821)" & _
                    " Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
        SQLIO &= " Sum(Case When Ac_Title_ID In (811)" & _
            " Then Ac_Quantity Else 0 End) As BackOut, "
        SQLIO &= " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
        SQLIO &= " Sum(Case When Ac_Title_ID In (830)" & _
            " Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
        SQLIO &= " Sum(Case When Ac_Title_ID In (817)" & _
            " Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
        SQLIO &= " Sum(Case When Ac_Title_ID In (825,842)" & _
            " Then Ac_Quantity Else 0 End) As OtherOut "
        SQLIO &= "  From [" & iBook.Ac_Table & "] As Ac "
        SQLIO &= " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
        ' Half-open month window from Get_SD to Get_ED, so a posting on the first day of the next
        ' month belongs to that next month.
        SQLIO &= " Where Ac.Ac_Date>='" & Get_SD() & "' And Ac.Ac_Date< '" & Get_ED() & "'"
        SQLIO &= " Group By L.Des_ID, Ac.PS_ID " & vbNewLine
        SQL_In_Out = "Select CF.Customer_ID, PS_ID, Sum(SetIn) As SetIn, Sum(NGIn) As NGIn, Sum(SetOut) As SetOut, " & _
            " Sum(BackOut) As BackOut, Sum(RetailOut) As RetailOut, Sum(NGOut) As NGOut, " & _
            " Sum(WarrantIn) As WarrantIn, Sum(OtherOut) As OtherOut  " & _
            " From (" & SQLIO & ") As CFI " & _
            " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
            " Group By CF.Customer_ID, PS_ID "
    End Function
    ''' <summary>
    ''' The same pivot as SQL_In_Out, starting at January 1 of Ye. The title lists are written out
    ''' twice, so changing one without the other makes the month and year-to-date columns disagree.
    ''' </summary>
    Private Function SQL_In_Out_Accu()
        Dim SQLIO As String
        Dim SD As New Date(Ye, 1, 1)
        SQLIO = "Select L.Des_ID As CF_ID, PS_ID,"
        SQLIO &= " Sum(Case When Ac_Title_ID In (800,801,804,807,808,809,840,841,843)" & _
          " Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
        SQLIO &= " Sum(Case When Ac_Title_ID In (820)" & _
                    " Then Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
        SQLIO &= " Sum(Case When Ac_Title_ID In (802,805,821)" & _
                    " Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
        SQLIO &= " Sum(Case When Ac_Title_ID In (811)" & _
            " Then Ac_Quantity Else 0 End) As BackOut, "
        SQLIO &= " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
        SQLIO &= " Sum(Case When Ac_Title_ID In (830)" & _
            " Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
        SQLIO &= " Sum(Case When Ac_Title_ID In (817)" & _
            " Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
        SQLIO &= " Sum(Case When Ac_Title_ID In (825,842)" & _
            " Then Ac_Quantity Else 0 End) As OtherOut "
        SQLIO &= "  From [" & iBook.Ac_Table & "] As Ac "
        SQLIO &= " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
        SQLIO &= " Where Ac.Ac_Date>='" & SD & "' And Ac.Ac_Date< '" & Get_ED() & "'"
        SQLIO &= " Group By L.Des_ID, Ac.PS_ID " & vbNewLine
        SQL_In_Out_Accu = "Select CF.Customer_ID, PS_ID, Sum(SetIn) As SetIn, Sum(NGIn) As NGIn, Sum(SetOut) As SetOut, " & _
            " Sum(BackOut) As BackOut, Sum(RetailOut) As RetailOut, Sum(NGOut) As NGOut, " & _
            " Sum(WarrantIn) As WarrantIn, Sum(OtherOut) As OtherOut  " & _
            " From (" & SQLIO & ") As CFI " & _
            " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
            " Group By CF.Customer_ID, PS_ID "
    End Function
    ''' <summary>
    ''' Invoice lines of this Bu dated in the month, for the facilities in AW and excluding CI_Type
    ''' 4. Quantity and MoneyPlusTax are summed per facility and product, then rolled up to
    ''' customer.
    ''' </summary>
    Private Function SQL_Invoiced()
        Dim CF_SQL As String = Me.AW.SQL_Get_CF
        Dim SQLIV As String
        SQLIV = "Select "
        SQLIV &= " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQLIV &= " From Cu_Invoice "
        SQLIV &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQLIV &= " Where "
        SQLIV &= " Cu_Invoice.Bu_ID=" & Bu.ID
        SQLIV &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQLIV &= " And Cu_Invoice.CF_ID In (" & CF_SQL & ") "
        SQLIV &= " And Not Cu_Invoice.CI_Type=4 "
        SQLIV &= " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        SQL_Invoiced = "Select CF.Customer_ID, PS_ID, Sum(InvoicedQty) As InvoicedQty, Sum(InvoicedValue) As InvoicedValue " & _
              " From (" & SQLIV & ") As CFI " & _
              " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
              " Group By CF.Customer_ID, PS_ID "
    End Function

    ''' <summary>
    ''' Same as SQL_Invoiced but starting at January 1 of Ye, which feeds 累计结算数量 and 累计结算金额汇总.
    ''' </summary>
    Private Function SQL_Invoiced_Accu()
        Dim SD As New Date(Ye, 1, 1)
        Dim CF_SQL As String = Me.AW.SQL_Get_CF
        Dim SQLIV As String
        SQLIV = "Select "
        SQLIV &= " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQLIV &= " From Cu_Invoice "
        SQLIV &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQLIV &= " Where "
        SQLIV &= " Cu_Invoice.Bu_ID=" & Bu.ID
        SQLIV &= " And Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQLIV &= " And Cu_Invoice.CF_ID In (" & CF_SQL & ") "
        SQLIV &= " And Not Cu_Invoice.CI_Type=4 "
        SQLIV &= " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        SQL_Invoiced_Accu = "Select CF.Customer_ID, PS_ID, Sum(InvoicedQty) As InvoicedQty, Sum(InvoicedValue) As InvoicedValue " & _
              " From (" & SQLIV & ") As CFI " & _
              " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
              " Group By CF.Customer_ID, PS_ID "
    End Function


    ''' <summary>
    ''' Quantity and taxed value delivered through this book's Sale_Value rows up to the first day
    ''' after (Y, M) but not yet invoiced, per customer and product. The caller's choice of Y and M
    ''' decides whether this is the balance carried into the year, into the month, or at month end.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty(ByVal Y As Integer, ByVal M As Integer) As String
        Dim ED As Date = Get_ED(Y, M)
        Dim SQLSV As String = "Select "
        ' Each sale row's value is S_ValuePlusTax × Ac_IO. When that is null, Isnull falls back to
        ' Ac_IO × S_Qty × X.Pr.
        SQLSV &= "CF_ID, PS_ID, Sum(S_Qty*Ac_IO) As SV_Qty, Sum(Isnull(S_ValuePlusTax*Ac_IO, Ac_IO*S_Qty*X.Pr)) As SV_Value "
        SQLSV &= " From Sale_Value "
        ' X.Pr is the facility's largest batch price for the product, or its largest spare price
        ' when no batch price exists. Price rows with Product_ID 0 are ignored.
        SQLSV &= " Left Join (Select CF_ID As CF, Product_ID As P, isnull(max(PricePlusTax),max(BackupPlusTax)) As Pr From Cu_Pr where Not Product_ID=0 Group by CF_id, Product_ID) As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        SQLSV &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SQLSV &= " And S_Date <'" & ED & "' "
        SQLSV &= " And CF_ID>0 And PS_ID>0 "
        SQLSV &= " Group By CF_ID,PS_ID "
        Dim SQLInvoiced As String = " Select "
        ' The invoiced part: quantities and Money × (1 + TaxRate) of invoice lines linked to those
        ' sale rows through SV_CII. Only invoices dated before the same cutoff count.
        SQLInvoiced &= " Sale_Value.CF_ID, Sale_Value.PS_ID, Sum(SV_Cii.Qty) As Invoiced_Qty, Sum(SV_Cii.Money*(1+CII.TaxRate)) As Invoiced_Value  "
        SQLInvoiced &= " From Sale_Value "
        SQLInvoiced &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQLInvoiced &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQLInvoiced &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQLInvoiced &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SQLInvoiced &= " And Sale_Value.S_Date <'" & ED & "' "
        SQLInvoiced &= " And Sale_Value.CF_ID>0 And Sale_Value.PS_ID>0 "
        SQLInvoiced &= " And CU_Invoice.CI_Date <'" & ED & "' "
        SQLInvoiced &= " Group By Sale_Value.CF_ID, Sale_Value.PS_ID "
        ' Not invoiced = sold − invoiced, and the left join keeps the full sale when nothing was
        ' invoiced. For example, 100 sold worth 250 with 60 invoiced worth 150 gives Qty 40 and
        ' Value 100.
        SQLSV = "Select SV.CF_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty, " & _
            "Isnull(SV_Value,0)-isnull(Invoiced_Value,0) As Value " & _
            " From (" & SQLSV & ") As SV " & _
            " Left Join (" & SQLInvoiced & ") As Invoiced " & _
            " On SV.CF_ID=Invoiced.CF_ID And Sv.PS_ID = Invoiced.PS_ID "
        SQL_Not_Invoiced_Qty = "Select CF.Customer_ID, PS_ID, Sum(Qty) As Qty, Sum(Value) As Value  " & _
            " From (" & SQLSV & ") As CFI " & _
            " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
            " Group By CF.Customer_ID, PS_ID "
    End Function

    ''' <summary>
    ''' Prices in force on the first day of the report month, taken from both cu_pr and cu_pr_his
    ''' with EffectiveDate ≤ day &lt; ExpireDate. Rows where both prices are 0 or null are skipped.
    ''' Each row carries Customer_ID, so Get_PS_Price can match all facilities of one customer at
    ''' once.
    ''' </summary>
    Private Function SQL_Get_Price() As String
        Dim CF_SQL As String = AW.SQL_Get_CF()
        Dim Thisday As Date = Get_SD()
        Dim SQL1 As String = "Select CU_PR.CF_ID, Cu_PR.PS_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 From cu_pr  " & _
              " Where cu_pr.CF_ID in (" & CF_SQL & ")" & _
              " And '" & Thisday & "' >= cu_pr.EffectiveDate And '" & Thisday & "' < ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "
        Dim SQL2 As String = "Select CF_ID, PS_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 From cu_pr_his  " & _
              " Where CF_ID in (" & CF_SQL & ")" & _
              " And '" & Thisday & "' >= EffectiveDate And '" & Thisday & "' < ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Dim SQL3 As String = SQL1 & " union all " & SQL2

        Dim SQLPr As String = "Select CF.Customer_ID, CF.CF_ID, PS_ID, 批量含税价,备品含税价 " & _
        " From (" & SQL3 & ") As P " & _
        " Inner Join Customer_Facility As CF On CF.CF_ID=P.CF_ID "

        Return SQLPr
    End Function

    ''' <summary>
    ''' cu_pr rows whose ExpireDate is on or before the first day of the month. Get_PS_Price falls
    ''' back to these only when no current price exists.
    ''' </summary>
    Private Function SQL_Get_OldPrice() As String
        Dim CF_SQL As String = AW.SQL_Get_CF()
        Dim Thisday As Date = Get_SD()
        Dim SQL1 As String = "Select CU_PR.CF_ID, Cu_PR.PS_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 From cu_pr  " & _
              " Where cu_pr.cf_id in (" & CF_SQL & ")" & _
             " And '" & Thisday & "' >= ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Dim SQLPr As String = "Select CF.Customer_ID, CF.CF_ID, PS_ID, 批量含税价,备品含税价 " & _
        " From (" & SQL1 & ") As P " & _
        " Inner Join Customer_Facility As CF On CF.CF_ID=P.CF_ID "
        Return SQLPr
    End Function

    ''' <summary>
    ''' Receivable at the start of the month, per facility and then per customer. It is the
    ''' company-wide invoice total before the first day minus payments applied to invoices and dated
    ''' before that day. The full outer join keeps facilities that have only invoices or only
    ''' payments. For example, invoiced 1000 and paid 600 leaves 400.
    ''' </summary>
    Private Function SQL_NotPay_Lm() As String
        Dim SD As Date = Get_SD()
        Dim CF_SQL As String = AW.SQL_Get_CF()

        Dim SQLIV As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice " & _
             " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID In (" & CF_SQL & ") And CI_Date<'" & SD & "' " & _
             " Group By Cu_Invoice.CF_ID "
        Dim SQLP As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        SQLP &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQLP &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQLP &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID & " And CU_Pay.CF_ID In (" & CF_SQL & ") And Pay_Date<'" & SD & "' " & _
             " Group By CU_Pay.CF_ID "
        Dim strSQL As String = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "
        strSQL &= "(" & SQLIV & ") As IV "
        strSQL &= " Full Outer Join (" & SQLP & ") As P On IV.CF_ID=P.CF_ID "

        SQL_NotPay_Lm = "Select CF.Customer_ID,  Sum(LeftPay) As LeftPay  " & _
              " From (" & strSQL & ") As CFI " & _
              " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
              " Group By CF.Customer_ID "
    End Function
    ''' <summary>
    ''' Same as SQL_NotPay_Lm with the cutoff moved to Get_ED, which gives the receivable at month
    ''' end.
    ''' </summary>
    Private Function SQL_NotPay() As String
        Dim ED As Date = Get_ED()
        Dim CF_SQL As String = AW.SQL_Get_CF()

        Dim SQLIV As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice " & _
                         " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID In (" & CF_SQL & ") And CI_Date<'" & ED & "' " & _
                         " Group By Cu_Invoice.CF_ID "
        Dim SQLP As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        SQLP &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQLP &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQLP &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID & " And CU_Pay.CF_ID In (" & CF_SQL & ") And Pay_Date<'" & ED & "' " & _
                         " Group By CU_Pay.CF_ID "
        Dim strSQL As String = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "
        strSQL &= "(" & SQLIV & ") As IV "
        strSQL &= " Full Outer Join (" & SQLP & ") As P On IV.CF_ID=P.CF_ID "
        SQL_NotPay = "Select CF.Customer_ID,  Sum(LeftPay) As LeftPay  " & _
              " From (" & strSQL & ") As CFI " & _
              " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
              " Group By CF.Customer_ID "
    End Function
    ''' <summary>
    ''' Payments applied to invoices and dated in the month. They are split by Is_Acceptance: 0 or
    ''' null goes to Cash and 1 goes to Acceptance, while Pay totals all of them.
    ''' </summary>
    Private Function SQL_Pay() As String
        Dim CF_SQL As String = AW.SQL_Get_CF()
        Dim SQLP As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        SQLP &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        SQLP &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        SQLP &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQLP &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQLP &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID & " And CU_Pay.CF_ID In (" & CF_SQL & ") And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' " & _
             " Group By CU_Pay.CF_ID "
        SQL_Pay = SQLP
        SQL_Pay = "Select CF.Customer_ID,  Sum(Pay) As Pay,Sum(Cash) As Cash,Sum(Acceptance) As Acceptance " & _
              " From (" & SQL_Pay & ") As CFI " & _
              " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
              " Group By CF.Customer_ID "
    End Function
    ''' <summary>
    ''' Same as SQL_Pay but starting at January 1 of Ye. Real_Time_Stat_Sale reads only its Pay
    ''' column.
    ''' </summary>
    Private Function SQL_Pay_Accu() As String
        Dim SD As New Date(Ye, 1, 1)
        Dim CF_SQL As String = AW.SQL_Get_CF()
        Dim SQLP As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        SQLP &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        SQLP &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        SQLP &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQLP &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQLP &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID & " And CU_Pay.CF_ID In (" & CF_SQL & ") And Pay_Date>='" & SD & "' And Pay_Date<'" & Get_ED() & "' " & _
             " Group By CU_Pay.CF_ID "
        SQL_Pay_Accu = "Select CF.Customer_ID,  Sum(Pay) As Pay,Sum(Cash) As Cash,Sum(Acceptance) As Acceptance " & _
              " From (" & SQLP & ") As CFI " & _
              " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
              " Group By CF.Customer_ID "
    End Function
    ''' <summary>
    ''' Deductions on ordinary invoices (CI_Type other than 4): Money × (1 + TaxRate) of invoice
    ''' lines tied to Sale_Value rows with title 2351, negated and summed per customer for the
    ''' month. The negation gives it the same sign as SQL_Warrent_Punish, so the two can be added.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Kou() As String
        Dim CF_SQL As String = AW.SQL_Get_CF()
        Dim SQLIV As String
        SQLIV = "Select "
        SQLIV &= " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        SQLIV &= " From Cu_Invoice "
        SQLIV &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQLIV &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SQLIV &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        SQLIV &= " Where "
        SQLIV &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQLIV &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQLIV &= " And Cu_Invoice.CF_ID In (" & CF_SQL & ") "
        SQLIV &= " And Cu_Invoice.CI_Type<> 4 "
        SQLIV &= " And Sale_Value.Ac_Title_ID = " & 2351
        SQLIV &= " Group By Cu_Invoice.CF_ID "
        SQL_Warrent_Punish_Kou = "Select CF.Customer_ID,  Sum(InvoicedValue) As InvoicedValue  " & _
              " From (" & SQLIV & ") As CFI " & _
              " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
              " Group By CF.Customer_ID "
    End Function


    ''' <summary>
    ''' Same deduction as SQL_Warrent_Punish_Kou from January 1 of Ye. It is added into 累计三包.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Kou_Accu() As String
        Dim SD As New Date(Ye, 1, 1)
        Dim CF_SQL As String = AW.SQL_Get_CF()
        Dim SQLIV As String
        SQLIV = "Select "
        SQLIV &= " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        SQLIV &= " From Cu_Invoice "
        SQLIV &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQLIV &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SQLIV &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        SQLIV &= " Where "
        SQLIV &= " Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQLIV &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQLIV &= " And Cu_Invoice.CF_ID In (" & CF_SQL & ") "
        SQLIV &= " And Cu_Invoice.CI_Type<> 4 "
        SQLIV &= " And Sale_Value.Ac_Title_ID = " & 2351
        SQLIV &= " Group By Cu_Invoice.CF_ID "
        SQL_Warrent_Punish_Kou_Accu = "Select CF.Customer_ID,  Sum(InvoicedValue) As InvoicedValue  " & _
              " From (" & SQLIV & ") As CFI " & _
              " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
              " Group By CF.Customer_ID "
    End Function

    ''' <summary>
    ''' CI_Type 4 invoices of the company in the month, negated and summed per customer.
    ''' Real_Time_Stat_Sale adds this to the SQL_Warrent_Punish_Kou figure to get 三包罚款.
    ''' </summary>
    Private Function SQL_Warrent_Punish() As String
        Dim CF_SQL As String = AW.SQL_Get_CF()
        Dim SQLIV As String
        SQLIV = "Select "
        SQLIV &= " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        SQLIV &= " From Cu_Invoice "
        SQLIV &= " Where "
        SQLIV &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQLIV &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQLIV &= " And Cu_Invoice.CF_ID In (" & CF_SQL & ") "
        SQLIV &= " And Cu_Invoice.CI_Type=4 "
        SQLIV &= " Group By Cu_Invoice.CF_ID "
        SQL_Warrent_Punish = "Select CF.Customer_ID,  Sum(InvoicedValue) As InvoicedValue " & _
              " From (" & SQLIV & ") As CFI " & _
              " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
              " Group By CF.Customer_ID "
    End Function
    ''' <summary>
    ''' Same as SQL_Warrent_Punish from January 1 of Ye. It is the first part of 累计三包.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Accu() As String
        Dim SD As New Date(Ye, 1, 1)
        Dim CF_SQL As String = AW.SQL_Get_CF()
        Dim SQLIV As String
        SQLIV = "Select "
        SQLIV &= " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        SQLIV &= " From Cu_Invoice "
        SQLIV &= " Where "
        SQLIV &= " Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQLIV &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQLIV &= " And Cu_Invoice.CF_ID In (" & CF_SQL & ") "
        SQLIV &= " And Cu_Invoice.CI_Type=4 "
        SQLIV &= " Group By Cu_Invoice.CF_ID "
        SQL_Warrent_Punish_Accu = "Select CF.Customer_ID,  Sum(InvoicedValue) As InvoicedValue " & _
              " From (" & SQLIV & ") As CFI " & _
              " Inner Join Customer_Facility As CF On CF.CF_ID=CFI.CF_ID " & _
              " Group By CF.Customer_ID "
    End Function

    ''' <summary>
    ''' Each ShowDetail method binds the combined facility results of one named detail query to the
    ''' detail grid, then formats or hides columns by name. Clearing DataSource first drops the
    ''' previous binding before the new table is attached. The query names match those used by
    ''' CheckReportWithDetailSum, so the records shown for a cell are the ones its check sums.
    ''' </summary>
    Public Sub ShowDetail_InvLm(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_InvLm", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Hide_Columns(Me.DgvDetail, "事业部", False)
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Detail behind 配套入库; the check sums its 数量 column.
    ''' </summary>
    Public Sub ShowDetail_GoodIn(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_GoodIn", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Serves both 不合格入库 and 本月退件, which hold the same value.
    ''' </summary>
    Public Sub ShowDetail_NotGoodIn(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NotGoodIn", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
    End Sub
    ''' <summary>
    ''' Detail behind 配套出库. The 生产基地 column is hidden when it is empty.
    ''' </summary>
    Public Sub ShowDetail_GoodOut(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_GoodOut", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_BackOut(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_BackOut", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Detail behind 结算本月入库, which counts 配套 and 备品 deliveries together.
    ''' </summary>
    Public Sub ShowDetail_GoodOut_BackOut(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_GoodOut_BackOut", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_RetailOut(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_RetailOut", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Detail behind the 0公里 column, which Real_Time_Stat_Sale fills from NGOut.
    ''' </summary>
    Public Sub ShowDetail_NGOut(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NGOut", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Detail behind the 三包 quantity column, which is filled from WarrantIn.
    ''' </summary>
    Public Sub ShowDetail_WarrantIn(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_WarrantIn", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_OtherOut(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_OtherOut", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Detail behind 在途. Its 在途数量 column is the one CheckSum sums.
    ''' </summary>
    Public Sub ShowDetail_OnWay(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_Onway", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "发货数,入库数,在途数量", "###,###,###,###,###,##0.##")
        AA.DV_Hide_Columns(dgvRDetail, "Delivery_ID", False)
    End Sub
    ''' <summary>
    ''' Detail behind 本月结余. Its 剩余数量 is compared with good + not-good + on-way.
    ''' </summary>
    Public Sub ShowDetail_Inv(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_M", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_Inv_Good(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_Good", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_Inv_NotGood(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_NotGood", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Detail behind 结算上月结余; the check sums its 未开票数 column.
    ''' </summary>
    Public Sub ShowDetail_NotInvoicedLm(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NotInvoicedLM", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数,本月开票数", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Serves two cells: 结算数量 is checked against 开票数量 and 金额 against 含税金额. The unit price keeps up
    ''' to ten decimals so small prices are not rounded away.
    ''' </summary>
    Public Sub ShowDetail_InvoicedQty(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_InvoicedQty", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        AA.DV_Format_Columns(dgvRDetail, "含税单价", "###,###,###,###,###,##0.##########")
        AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Detail behind 结算本月结余. 生产基地 and SV_ID are hidden when empty.
    ''' </summary>
    Public Sub ShowDetail_NotInvoiced(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NotInvoiced", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地,SV_ID")
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' A customer-level detail with no PS_ID, so it goes through the two-argument
    ''' Exe_Query_By_Func_Name.
    ''' </summary>
    Public Sub ShowDetail_NotPayLM(ByVal Customer_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NotPayLM", Customer_ID)
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_Invoiced(ByVal Customer_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Invoiced", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(Me.DgvDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_Cash(ByVal Customer_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Cash", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_Acceptance(ByVal Customer_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Acceptance", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Detail behind 三包罚款. Amounts are always shown with two decimals.
    ''' </summary>
    Public Sub ShowDetail_Warrant_Money(ByVal Customer_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Warrant_Money", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub


    ''' <summary>
    ''' Detail behind the month-end receivable. Its 未支付金额 is the column CheckSum_Cu sums.
    ''' </summary>
    Public Sub ShowDetail_NotPay(ByVal Customer_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NotPay", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_SetIn_Accu(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_SetIn_Accu", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_SetOut_Accu(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_SetOut_Accu", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Detail behind 累计出库金额, which is a customer total computed by Cal_SetOut_BackOut_Value.
    ''' </summary>
    Public Sub ShowDetail_SetOut_Value_Accu(ByVal Customer_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_SetOut_Value_Accu", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub
    Public Sub ShowDetail_Invoiced_Accu(ByVal Customer_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Invoiced_Accu", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
    End Sub


    ''' <summary>
    ''' Customer-level counterpart of ShowDetail_Invoiced_Accu, used for 累计结算金额汇总.
    ''' </summary>
    Public Sub ShowDetail_Invoiced_Value_Accu(ByVal Customer_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Invoiced_Value_Accu", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
    End Sub
    Public Sub ShowDetail_Pay_Accu(ByVal Customer_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Pay_Accu", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_Punish_Accu(ByVal Customer_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Punish_Accu", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub

    ''' <summary>
    ''' Builds a three-row header over the grid bound to Real_Time_Stat_Sale's table. Data column
    ''' captions are shortened, the caption row is moved down to row 2, and rows 0 and 1 receive
    ''' group and subgroup titles. Adjacent equal texts merge because row and column merging is
    ''' turned on, so the six 本月出库 entries span 配套出库 through 其它.
    ''' </summary>
    Public Sub SetupColumnHeader()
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

        fgMR.Cols("累计入库").Caption = "入库"
        fgMR.Cols("累计出库").Caption = "数量"
        fgMR.Cols("本月出库金额").Caption = "本月销售金额"
        fgMR.Cols("本月出库金额汇总").Caption = "本月金额汇总"
        fgMR.Cols("累计出库金额").Caption = "累计金额"
        fgMR.Cols("累计结算数量").Caption = "数量"
        fgMR.Cols("累计结算金额汇总").Caption = "金额"
        fgMR.Cols("累计回款").Caption = "回款"
        fgMR.Cols("累计三包").Caption = "三包"

        ' Moving row 0 to position 2 puts the shortened captions on the bottom header row. Rows 0
        ' and 1 are then overwritten by the loop below.
        fgMR.Rows(0).Move(2)
        Dim TextLine5 As New List(Of String)
        Dim TextLine6 As New List(Of String)
        ' Each list has 53 entries, one per column of dtNull in the same order. Grid column 0 has
        ' no entry, hence c - 1 in the loop. A column added to dtNull needs an entry in both
        ' lists, or the loop reads past the end of the list.
        TextLine5.AddRange(New String() {"Customer_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", "上月结余", "入库", "入库", "入库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月销售金额", "本月结余", "本月结余", "本月结余", "本月结余", "库存金额(75%)", "库存金额汇总", "客户结算情况", _
                                         "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户处结余金额", "客户处结余金额汇总", _
                                         "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", _
                                         "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计"})
        ' Second-level titles. 0公里 and 三包 share 退货, 合格/不合格/在途 share 其中, and 结算数量, 单价含税 and 金额
        ' share 本月结算(开票).
        TextLine6.AddRange(New String() {"Customer_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", "上月结余", "公司出库", "配套入库", "不合格入库", "配套", "备品", "零售", "退货", "退货", "其它", "本月销售金额", "结余", "其中", "其中", "其中", "库存金额(75%)", "库存金额汇总", "上月结余", _
                                         "本月入库", "本月结算(开票)", "本月结算(开票)", "本月结算(开票)", "本月退件", "本月结余", "客户处结余金额", "客户处结余金额汇总", _
                                         "上月结余", "本月票额", "本月收回", "本月收回", "本月收回", "本月结余", _
                                         "期初未结算", "期初未结算", "期初未结算", "入库", "出库", "出库", "出库", "结算(开票)", "结算(开票)", "回款", "三包"})
        ' Starts at column 1, so the row-header column 0 keeps its own content.
        For c As Integer = 1 To fgMR.Cols.Count - 1
            fgMR(0, c) = TextLine5(c - 1)
            fgMR(1, c) = TextLine6(c - 1)
        Next

        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        fgMR.Rows(2).AllowMerging = True


        fgMR.Rows(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgMR.Rows(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        For i As Integer = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowMerging = True
        Next



        CCommon.cfg_Hide_Columns(fgMR, "Customer_ID", False)
        CCommon.cfg_Set_Col_Merging(fgMR, "Customer_ID,客户", True)

        CCommon.cfg_Set_Width(fgMR, "客户", 40)
        CCommon.cfg_AutoSize_Columns(fgMR, "PS_ID,版本", 0)
        ' Every column from 上月结余 to the last one gets the same fixed width.
        For i As Integer = fgMR.Cols("上月结余").Index To fgMR.Cols.Count - 1
            fgMR.Cols(i).Width = 55
        Next
        For i As Integer = 1 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowSorting = False
        Next
    End Sub

    ''' <summary>
    ''' Replaces earlier merged ranges with custom merges. Identity columns merge on their own
    ''' values, while the customer-level money columns merge keyed on Customer_ID.
    ''' Real_Time_Stat_Sale writes the same customer figure on each product row of that customer, so
    ''' those cells become one block per customer.
    ''' </summary>
    Public Sub Merge_Data()
        fgMR.MergedRanges.Clear()

        ' With Custom merging, only the ranges added by the calls below are merged.
        fgMR.AllowMerging = AllowMergingEnum.Custom
        CCommon.MergeCol(fgMR, 3, "Customer_ID")
        CCommon.MergeCol(fgMR, 3, "项目")
        CCommon.MergeCol(fgMR, 3, "客户")
        CCommon.MergeCol(fgMR, 3, "Customer_ID", "库存金额汇总")
        CCommon.MergeCol(fgMR, 3, "Customer_ID", "结余金额汇总")

        CCommon.MergeCol(fgMR, 3, "Customer_ID", "应收款上月结余")
        CCommon.MergeCol(fgMR, 3, "Customer_ID", "本月票额")
        CCommon.MergeCol(fgMR, 3, "Customer_ID", "转账")
        CCommon.MergeCol(fgMR, 3, "Customer_ID", "承兑")
        CCommon.MergeCol(fgMR, 3, "Customer_ID", "三包罚款")
        CCommon.MergeCol(fgMR, 3, "Customer_ID", "应收款本月结余")

        CCommon.MergeCol(fgMR, 3, "Customer_ID", "期初未结算金额汇总")
        CCommon.MergeCol(fgMR, 3, "Customer_ID", "本月出库金额汇总")
        CCommon.MergeCol(fgMR, 3, "Customer_ID", "累计出库金额")
        CCommon.MergeCol(fgMR, 3, "Customer_ID", "累计结算金额汇总")
        CCommon.MergeCol(fgMR, 3, "Customer_ID", "累计回款")
        CCommon.MergeCol(fgMR, 3, "Customer_ID", "累计三包")
    End Sub
    ''' <summary>
    ''' Recomputes most report cells from detail queries and paints mismatches with the
    ''' DetailNotMatch style. Quantity cells are checked against detail for the customer and
    ''' product, and customer-level money cells against detail for the customer. The 汇总 columns are
    ''' checked against the sum of their per-row columns in the grid itself. DoEvents runs between
    ''' rows, so the stop button and the row label keep responding.
    ''' </summary>
    Public Sub CheckReportWithDetailSum()

        CheckDetailStop = False
        Dim Ri1 As Integer
        Dim Ri2 As Integer
        ' A selection larger than one cell limits the check to its rows. A single-cell selection
        ' leaves Ri1 and Ri2 at 0, and the next test turns that into all data rows.
        If fgMR.Selection.r1 <> fgMR.Selection.r2 Or fgMR.Selection.c1 <> fgMR.Selection.c2 Then
            Ri1 = Math.Min(fgMR.Selection.r1, fgMR.Selection.r2)
            Ri2 = Math.Max(fgMR.Selection.r1, fgMR.Selection.r2)
        End If
        If Ri1 = 0 And Ri2 = 0 Then
            Ri1 = fgMR.Rows.Fixed
            Ri2 = fgMR.Rows.Count - 1
        End If
        ' Bounds are clamped to the data rows, so header rows that fall inside a selection are
        ' skipped.
        For ri As Integer = Math.Max(Ri1, fgMR.Rows.Fixed) To Math.Min(Ri2, fgMR.Rows.Count - 1)
            If CheckDetailStop = True Then Exit For

            ' Shows the 1-based data row number. For example, with 3 fixed rows, grid row 3 is
            ' shown as 第1行.
            lbl.Text = "第" & ri - fgMR.Rows.Fixed + 1 & "行"
            Application.DoEvents()

            ' Each CheckSum call runs its own detail query, so every row costs one round of
            ' queries per checked column.
            CheckSum(ri, "上月结余", "GetDetail_InvLm", "剩余数量")

            CheckSum(ri, "配套入库", "GetDetail_GoodIn", "数量")
            CheckSum(ri, "不合格入库", "GetDetail_NotGoodIn", "数量")

            CheckSum(ri, "配套出库", "GetDetail_GoodOut", "数量")
            CheckSum(ri, "备品出库", "GetDetail_BackOut", "数量")
            CheckSum(ri, "零售出库", "GetDetail_RetailOut", "数量")

            CheckSum(ri, "0公里", "GetDetail_NGOut", "数量")
            CheckSum(ri, "三包", "GetDetail_WarrantIn", "数量")
            CheckSum(ri, "其它", "GetDetail_OtherOut", "数量")

            CheckSum(ri, "本月结余", "GetDetail_Inv_M", "剩余数量")
            CheckSum(ri, "合格结余", "GetDetail_Inv_Good", "剩余数量")
            CheckSum(ri, "不合格结余", "GetDetail_Inv_NotGood", "剩余数量")
            CheckSum(ri, "在途", "GetDetail_Inv_Onway", "在途数量")

            CheckSum_ByMySelf(ri, "库存金额汇总", "库存金额(75%)")

            'Lu ý ở đây là 2 kết quả phải giống nhau, KHÔNG suy ra từ dưới và trên, dưới và giữa, giữa và trên!
            'Mọi thứ chỉ phụ thuộc vào 1 bảng, không phụ thuộc vào kết quả của các bảng khác
            'Kiểu tự cung tự cấp

            CheckSum(ri, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
            CheckSum(ri, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")
            CheckSum(ri, "结算数量", "GetDetail_InvoicedQty", "开票数量")
            CheckSum(ri, "金额", "GetDetail_InvoicedQty", "含税金额")
            CheckSum(ri, "本月退件", "GetDetail_NotGoodIn", "数量")
            CheckSum(ri, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")

            CheckSum_ByMySelf(ri, "结余金额汇总", "结余金额")

            'Lu ý ở đây là 2 kết quả phải giống nhau, KHÔNG suy ra từ dưới và trên, dưới và giữa, giữa và trên!
            'Mọi thứ chỉ phụ thuộc vào 1 bảng, không phụ thuộc vào kết quả của các bảng khác
            'Kiểu tự cung tự cấp

            CheckSum_Cu(ri, "应收款上月结余", "GetDetail_NotPayLM", "未支付金额")
            CheckSum_Cu(ri, "本月票额", "GetDetail_Invoiced", "金额")
            CheckSum_Cu(ri, "转账", "GetDetail_Cash", "金额")
            CheckSum_Cu(ri, "承兑", "GetDetail_Acceptance", "金额")
            CheckSum_Cu(ri, "三包罚款", "GetDetail_Warrant_Money", "金额")
            CheckSum_Cu(ri, "应收款本月结余", "GetDetail_NotPay", "未支付金额")

            CheckSum(ri, "累计入库", "GetDetail_SetIn_Accu", "数量")
            CheckSum(ri, "累计出库", "GetDetail_SetOut_Accu", "数量")

            CheckSum_ByMySelf(ri, "本月出库金额汇总", "本月出库金额")

            CheckSum_Cu(ri, "累计出库金额", "GetDetail_SetOut_Value_Accu", "金额")

            CheckSum(ri, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
            CheckSum_Cu(ri, "累计结算金额汇总", "GetDetail_Invoiced_Value_Accu", "含税金额")
            CheckSum_Cu(ri, "累计回款", "GetDetail_Pay_Accu", "金额")
            CheckSum_Cu(ri, "累计三包", "GetDetail_Punish_Accu", "金额")

            System.Windows.Forms.Application.DoEvents()
        Next
        lbl.Text = ""
    End Sub
    Public Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
    End Sub
    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
        fgMR.SetCellStyle(Ri, Ci, fgMR.Styles.Item("DetailNotMatch"))
    End Sub


    ''' <summary>
    ''' Compares one cell with the sum of DetailCol over the detail rows for the row's customer and
    ''' product. An empty or zero cell with no detail rows counts as a match. Otherwise the two
    ''' match when they differ by less than 1: 100 against 100.6 passes, while 100 against 101 is
    ''' flagged. Only mismatches change the cell style, and matching cells keep whatever style they
    ''' already had.
    ''' </summary>
    Private Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim Customer_ID As Integer = fgMR(Ri, "Customer_ID")
        Dim PS_ID As Integer = fgMR(Ri, "PS_ID")

        Dim CCol1 As Integer
        Dim dt As DataTable
        Dim KQ As Boolean = False
        CCol1 = fgMR.Cols.Item(ColName).Index
        dt = Exe_Query_By_Func_Name(GetDetailFuncName, Customer_ID, PS_ID)
        If (IsDBNull(fgMR(Ri, CCol1)) OrElse fgMR(Ri, CCol1) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            KQ = True
            Exit Sub
        End If
        Dim Sum1 As Decimal = DC.Isnull(fgMR(Ri, CCol1), 0)
        Dim Sum2 As Decimal = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
        If Math.Abs(Sum1 - Sum2) >= 1 Then
            KQ = False
        Else
            KQ = True
            Exit Sub
        End If
        If KQ = False Then
            SetDetailSumNotMatchStyle(Ri, CCol1)
        End If
    End Sub
    ''' <summary>
    ''' Same test as CheckSum, but the detail is fetched for the Customer_ID alone. It is used for
    ''' the customer-level money columns.
    ''' </summary>
    Private Sub CheckSum_Cu(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim Customer_ID As Integer = fgMR(Ri, "Customer_ID")

        Dim CCol1 As Integer
        Dim dt As DataTable
        Dim KQ As Boolean = False
        CCol1 = fgMR.Cols.Item(ColName).Index
        dt = Exe_Query_By_Func_Name(GetDetailFuncName, Customer_ID)
        If (IsDBNull(fgMR(Ri, CCol1)) OrElse fgMR(Ri, CCol1) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            KQ = True
            Exit Sub
        End If
        Dim Sum1 As Decimal = DC.Isnull(fgMR(Ri, CCol1), 0)
        Dim Sum2 As Decimal = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
        If Math.Abs(Sum1 - Sum2) >= 1 Then
            KQ = False
        Else
            KQ = True
            Exit Sub
        End If
        If KQ = False Then
            SetDetailSumNotMatchStyle(Ri, CCol1)
        End If
    End Sub
    ''' <summary>
    ''' Checks a customer total column against the sum of its per-row column over every row of the
    ''' same customer in the grid's bound DataTable, with the same tolerance of 1. For example, rows
    ''' with 库存金额(75%) 225 and 75 need 库存金额汇总 within 1 of 300. The grid must be bound to a DataTable
    ''' for the assignment from DataSource to succeed.
    ''' </summary>
    Private Sub CheckSum_ByMySelf(ByVal Ri As Integer, ByVal ColName As String, ByVal DetailCol As String)
        Dim Customer_ID As Integer = fgMR(Ri, "Customer_ID")


        Dim CCol1 As Integer
        Dim dt As DataTable
        Dim KQ As Boolean = False
        CCol1 = fgMR.Cols.Item(ColName).Index
        dt = fgMR.DataSource
        Dim Sum1 As Decimal = DC.Isnull(fgMR(Ri, CCol1), 0)
        ' The brackets are needed because column names such as 库存金额(75%) contain parentheses and a
        ' percent sign, which the expression parser would otherwise read as operators.
        Dim Sum2 As Decimal = DC.Isnull(dt.Compute("Sum([" & DetailCol & "])", "Customer_ID=" & Customer_ID), 0)
        If Math.Abs(Sum1 - Sum2) >= 1 Then
            KQ = False
        Else
            KQ = True
            Exit Sub
        End If
        If KQ = False Then
            SetDetailSumNotMatchStyle(Ri, CCol1)
        End If
    End Sub

    ''' <summary>
    ''' Runs a named detail query for each facility of the customer, using a SaleReport_ByCF set up
    ''' with this report's context and month. Each facility's table is appended onto the first one.
    ''' With no facility in the list it returns Nothing, which CheckSum counts as having no detail
    ''' rows.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal Customer_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim at As New SaleReport_ByCF
        ' Passes the current Ye and Mo, so the detail covers the month loaded last by Ini_Data or
        ' Real_Time_Stat_Sale.
        at.Ini_Data(Wa, AW, Bu, Ac_Book, Ye, Mo)
        Dim CFList As List(Of Long) = AW.Get_CFList_By_Customer_ID(Customer_ID)
        Dim dt0 As DataTable = Nothing
        For i As Integer = 0 To CFList.Count - 1
            Dim CF_ID As Integer = CFList(i)
            Dim dt1 As DataTable = at.Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID)
            If i = 0 Then
                dt0 = dt1
            Else
                DC.AppendTable(dt0, dt1)
            End If
        Next
        Return dt0
    End Function
    ''' <summary>
    ''' Customer-level variant: the same fan-out over facilities, calling the two-argument query on
    ''' SaleReport_ByCF.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal Customer_ID As Integer) As DataTable
        Dim at As New SaleReport_ByCF
        at.Ini_Data(Wa, AW, Bu, Ac_Book, Ye, Mo)
        Dim CFList As List(Of Long) = AW.Get_CFList_By_Customer_ID(Customer_ID)
        Dim dt0 As DataTable = Nothing
        For i As Integer = 0 To CFList.Count - 1
            Dim CF_ID As Integer = CFList(i)
            Dim dt1 As DataTable = at.Exe_Query_By_Func_Name(FuncName, CF_ID)
            If i = 0 Then
                dt0 = dt1
            Else
                DC.AppendTable(dt0, dt1)
            End If
        Next
        Return dt0
    End Function


    ''' <summary>
    ''' Flags price cells that show a price while no current price exists for the pair. The
    ''' single-table Get_PS_Price looks only at SQL_Get_Price rows, so a cell priced from the
    ''' expired list by the four-step lookup gets the ObsoletePrice style. For example, a shown 12.5
    ''' with no current batch or spare price is marked. The method does nothing when the grid has no
    ''' 单价含税 column.
    ''' </summary>
    Public Sub MarkObsoletePrice()
        If Not fgReport.Cols.Contains("单价含税") Then Exit Sub

        Dim dtPrice As DataTable = DC.GetTable(SQL_Get_Price, True)
        Dim CiPriceCol As Integer = fgReport.Cols("单价含税").Index
        Dim Customer_ID As Integer
        Dim PS_ID As Integer
        For Ri As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1
            PS_ID = fgReport(Ri, "PS_ID")
            Customer_ID = fgReport(Ri, "Customer_ID")
            ' A cell must be above 0 to be marked, so rows that had no price anywhere are left
            ' unstyled. The current price counts as missing at 0.001 or below.
            If DC.Isnull(fgReport(Ri, CiPriceCol), 0) > 0 AndAlso CDbl(Get_PS_Price(dtPrice, Customer_ID, PS_ID)) <= 0.001 Then
                fgMR.SetCellStyle(Ri, CiPriceCol, "ObsoletePrice")
            End If
        Next
    End Sub
End Class
