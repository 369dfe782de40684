''' <summary>
''' Builds a sales, invoicing and receivables report for one customer facility and one month, and
''' runs the C1FlexGrid display around it. Exe_Real_Time_Stat_Sale runs a set of aggregate queries
''' built from the CF_ID, Bu, Ye and Mo fields. It then writes one row per program and PS_ID into a
''' table whose columns come from a Top 0 query. The header, format, subtotal and merge routines
''' expect fgReport to carry those columns and reach them by name. Entering a grid cell, or running
''' CheckReportWithDetailSum, calls the public GetDetail_* methods to list the rows behind a figure;
''' the check finds those methods by name through reflection and compares their sums with the report
''' cells. Ini_Data must run first, because every SQL builder reads the stored Bu and CF_ID, and the
''' detail queries reuse the Ye and Mo left by the last report run.
''' </summary>
Public Class SaleReport_Exw_CF_Sample
    ''' <summary>
    ''' Backs the Bu property; the SQL builders read Bu.ID and iBu.Company.ID from it, so it must be
    ''' set before any query string is built.
    ''' </summary>
    Private iBu As ERP.Bu
    ''' <summary>
    ''' Customer facility that every query is limited to; it is set only through Ini_Data and goes
    ''' into each SQL string as a literal and into the DataTable.Select filters of Get_Pro_Ps_List.
    ''' </summary>
    Private CF_ID As Integer
    ''' <summary>
    ''' Receives the drill-down tables; every ShowDetail_* method and the fallback branch of
    ''' fgMR_EnterCell write its DataSource, so it must be assigned before a report cell is entered.
    ''' </summary>
    Private dgvRDetail As DataGridView
    ''' <summary>
    ''' The report grid, also exposed as fgReport; the formatting, subtotal, merge and check
    ''' routines reach its columns by the names defined in the report table, not by caption.
    ''' </summary>
    Private fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Read once per row by CheckReportWithDetailSum and set by CheckReportWithDetailSum_Stop; the
    ''' DoEvents calls inside that loop are what let a stop request be processed while the check
    ''' runs.
    ''' </summary>
    Private CheckDetailStop As Boolean = False
    Private _StatusLabel As ToolStripStatusLabel
    Private lbl As C1.Win.C1Ribbon.RibbonLabel
    ''' <summary>
    ''' Both subtotal flags start True, so Exe_SubTotal_ByProgram adds customer totals and program
    ''' subtotals unless Ini_SubTotal turns them off.
    ''' </summary>
    Private _SubTotal_CF As Boolean = True
    Private _SubTotal_Program As Boolean = True
    ''' <summary>
    ''' Report year and month, which default to today. Get_SD and Get_ED turn them into the
    ''' half-open month range that every current-month query uses, and the year-to-date queries
    ''' start from month 1 of Ye.
    ''' </summary>
    Private Ye As Integer = Year(Today)
    Private Mo As Integer = Month(Today)
    ''' <summary>
    ''' Tool Strip Sttatus Label.
    ''' </summary>
    Public Property StatusLabel() As ToolStripStatusLabel
        Get
            Return _StatusLabel
        End Get
        Set(ByVal value As ToolStripStatusLabel)
            _StatusLabel = value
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
    ''' <summary>
    ''' Same grid object as fgMR; MarkObsoletePrice and Exe_Refresh_SubTotal go through this
    ''' property, while the other routines use the field directly.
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
    Public Property ShowCellInfoLabel() As C1.Win.C1Ribbon.RibbonLabel
        Get
            Return lbl
        End Get
        Set(ByVal value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = value
        End Set
    End Property
    Public Property SubTotal_CF() As Boolean
        Get
            Return _SubTotal_CF
        End Get
        Set(ByVal value As Boolean)
            _SubTotal_CF = value
        End Set
    End Property
    Public Property SubTotal_Program() As Boolean
        Get
            Return _SubTotal_Program
        End Get
        Set(ByVal value As Boolean)
            _SubTotal_Program = value
        End Set
    End Property
    ''' <summary>
    ''' Sets the context that every query builder reads. Exe_Real_Time_Stat_Sale overwrites Ye and
    ''' Mo again from its own arguments, but the GetDetail_* methods use whatever Ye and Mo are
    ''' stored when they run, so a drill-down matches the report only if no other call has changed
    ''' them in between.
    ''' </summary>
    Public Sub Ini_Data(ByVal _B As ERP.Bu, ByVal _CF_ID As Integer, ByVal _Ye As Integer, ByVal _Mo As Integer)
        Bu = _B
        CF_ID = _CF_ID
        Ye = _Ye
        Mo = _Mo
    End Sub
    ''' <summary>
    ''' Only stores the two flags; they take effect at the next Exe_SubTotal_ByProgram, for example
    ''' through Exe_Refresh_SubTotal.
    ''' </summary>
    Public Sub Ini_SubTotal(ByVal _CF As Boolean, ByVal _Pm As Boolean)
        SubTotal_CF = _CF
        SubTotal_Program = _Pm
    End Sub
    ''' <summary>
    ''' Builds the report table for month _Ye/_Mo. It fetches every aggregate table once, then fills
    ''' one row per program and PS_ID by lookups into those tables. Rows come out ordered by
    ''' Program_ID ascending, then by PS_ID in the order each first appears in the four tables
    ''' passed to Get_Pro_Ps_List. Cal_All_Cols = False blanks the price and amount fields of each
    ''' row through Block_Price_Cols.
    ''' </summary>
    Public Function Exe_Real_Time_Stat_Sale(ByVal _Ye As Integer, ByVal _Mo As Integer, _
                                            Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        ' These fields must be set before any SQL builder runs, because each builder reads Ye and
        ' Mo through Get_SD, Get_ED or the first day of Ye.
        Ye = _Ye
        Mo = _Mo
        ' The month before the report month, used only for the opening uninvoiced balance
        ' (结算上月结余); the closing balance 结算本月结余 is taken at Ye/Mo itself.
        Dim LMYe As Integer = DataControl.DC.GetLM_Ye(New DateTime(Ye, Mo, 1))
        Dim LMMo As Integer = DataControl.DC.GetLM_Mo(New DateTime(Ye, Mo, 1))
        '销售数量
        Dim dtSale As DataTable = DataControl.DC.GetTable(SQL_Sale, True)
        '不含税入库--上月结余
        Dim dtNotInvoiceLM As DataTable = DataControl.DC.GetTable(SQL_Not_Invoiced_Qty(LMYe, LMMo), True)
        '已开票数
        Dim dtInvoiced As DataTable = DataControl.DC.GetTable(SQL_Invoiced_Qty, True)
        '不含税入库--本月结余
        Dim dtNotInvoice As DataTable = DataControl.DC.GetTable(SQL_Not_Invoiced_Qty(Ye, Mo), True)
        '已开票金额
        Dim dtInvoicedValue As DataTable = DataControl.DC.GetTable(SQL_Invoiced_Value, True)
        '批量含税单价
        Dim dtPrice As DataTable = DataControl.DC.GetTable(SQL_Get_Price, True)
        ' Expired prices. Get_PS_Price and Get_PS_Price_NoTax read this table only when dtPrice
        ' gives no price for the customer, program and PS_ID.
        Dim dtOldPrice As DataTable = DataControl.DC.GetTable(SQL_Get_OldPrice, True)
        ' Looked up by PS_ID alone, so a product's 不变价 is the same on every customer and program
        ' row.
        Dim dtBBP As DataTable = DataControl.DC.GetTable(SQL_Get_Price_BBP, True)
        '应收款--上月结余
        Dim dtNotPayLM As DataTable = DataControl.DC.GetTable(SQL_NotPay_Lm, True)
        '发票支付金额
        Dim dtPay As DataTable = DataControl.DC.GetTable(SQL_Pay, True)
        '应收款--本月结余
        Dim dtNotPay As DataTable = DataControl.DC.GetTable(SQL_NotPay, True)
        '本年累计-发货数量
        Dim dtSaleAccu As DataTable = DataControl.DC.GetTable(SQL_Sale_Accu, True)
        '本年累计-结算数量
        Dim dtInvoicedAccu As DataTable = DataControl.DC.GetTable(SQL_Invoiced_Qty_Accu, True)
        '本年累计-结算金额
        Dim dtInvoicedValueAccu As DataTable = DataControl.DC.GetTable(SQL_Invoiced_Value_Accu, True)
        '本年累计-回款(含本期间回款发票非本期间回款|本期间回款非本期间回款发票)
        Dim dtPayAccu As DataTable = DataControl.DC.GetTable(SQL_Pay_Accu, True)
        '获取数据表结构
        Dim dtRS As DataTable = DataControl.DC.GetTable("Select Top 0 0 As CF_ID, '' As 客户, " & _
                                                        "0 As Program_ID,'' As 项目,0 As No," & _
                                                        "0 As Product_ID, 0 As PS_ID, '' As 名称,'' As 编码, " & _
                                                        "'' As 客户图号,'' As 版本, " & _
                                                        "0 As 结算上月结余, 0 As 结算本月入库, 0 As 结算数量, " & _
                                                        "0.0 As 不变价,0.0 As 单价不含税, 0.0 As 单价含税, " & _
                                                        "0.0 As 金额, 0 As 结算本月结余, " & _
                                                        "0.0 As 结余金额, 0.0" & _
                                                        " As 结余金额汇总,0.0 As 应收款上月结余, " & _
                                                        "0.0 As 本月结算, 0.0 As 模具费, 0.0 As 扣款, " & _
                                                        "0.0 As 转账, 0.0 as 承兑, 0.0 As 应收款本月结余," & _
                                                        "0.0 As 累计发货数量, 0.0 As 累计结算数量, 0.0 As 累计结算金额, " & _
                                                        "0.0 As 累计结算金额汇总, 0.0 As 累计回款, " & _
                                                        "0.0 As 累计扣款 ", True)

        ' The programs and PS_IDs that get rows are the union of those found in the year-to-date
        ' sales, the opening and closing uninvoiced balances and the year-to-date invoices. The
        ' current-month sale and invoice tables are not passed, because their date ranges lie
        ' inside the year-to-date ones.
        Dim alPM As List(Of Long) = GetProgramList(dtSaleAccu, dtNotInvoiceLM, dtInvoicedAccu, dtNotInvoice)
        ' alPs only limits the product lookup below; each program's own PS list is rebuilt inside
        ' the loop.
        Dim alPs As List(Of Long) = GetPSList(dtSaleAccu, dtNotInvoiceLM, dtInvoicedAccu, dtNotInvoice)
        ' Product data for each PS_ID under each program the customer is linked to through Cu_Pm.
        ' The loop reads it with Find_In_Table_First_Row by PS_ID only. When a PS_ID sits in
        ' several of this customer's programs, the first row in this Order By sequence supplies No
        ' and the other product fields for every one of them.
        Dim dtPS As DataTable = DataControl.DC.GetTable("Select Pm_PD.No, Product.Product_ID," & _
                                                        "PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo," & _
                                                        "PS_Version  " & _
                                                        "From PS_Version " & _
                                                        " Inner Join Product " & _
                                                        "On Product.Product_ID=PS_Version.Product_ID " & _
                                                        " Inner Join Pm_PD " & _
                                                        "On Product.Product_ID=Pm_PD.Product_ID " & _
                                                        " Inner Join Cu_Pm " & _
                                                        "On Cu_Pm.Program_ID=Pm_PD.Program_ID" & _
                                                        " Inner Join Program " & _
                                                        "On Program.Program_ID=Pm_PD.Program_ID" & _
                                                        " Where PS_Version.PS_ID In " & DataControl.DC.SQL_Get_List_For_In(alPs) & _
                                                        " And Cu_Pm.CF_ID =" & CF_ID & _
                                                        " Order By Program.Program_ID, Pm_PD.No ", True)
        ' Lets the UI process pending messages between the query phase and the row-building loop.
        Application.DoEvents()
        ' Loaded once; only its Chinese name is written to each row.
        Dim CF As New ERP.t_Customer_Facility(CF_ID)
        ' Sorts program IDs numerically, which fixes the program order of the result rows and
        ' therefore the grouping that subtotals rely on.
        alPM.Sort()
        For i As Integer = 0 To alPM.Count - 1
            Dim Program_ID As Long = alPM(i)
            Dim Pm As New ERP.t_Program(Program_ID)

            ' PS_IDs of this program for the stored CF_ID, with duplicates removed, in first-seen
            ' order across the four tables.
            Dim alPs_pm As List(Of Long) = Get_Pro_Ps_List(Program_ID, dtSaleAccu, dtNotInvoiceLM, dtInvoicedAccu, dtNotInvoice)
            For j As Integer = 0 To alPs_pm.Count - 1
                Dim PS_ID As Long = alPs_pm(j)
                ' NewRow takes its columns and types from the Top 0 schema in dtRS; the row is
                ' filled completely and added only after all lookups.
                Dim drPs As DataRow = dtRS.NewRow
                ' drPS_Infor is used without a Nothing check, so every PS_ID collected here must
                ' appear in dtPS for this customer.
                Dim drPS_Infor As DataRow = DataControl.DC.Find_In_Table_First_Row(dtPS, "PS_ID", PS_ID)

                drPs("CF_ID") = CF_ID
                drPs("客户") = CF.f_CF_Chinese_Name
                drPs("Program_ID") = Pm.IDValue
                drPs("项目") = Pm.f_Program_Name
                drPs("No") = drPS_Infor("No")
                drPs("Product_ID") = drPS_Infor("Product_ID")
                drPs("PS_ID") = PS_ID
                drPs("名称") = drPS_Infor("Product_Chinese_Name")
                drPs("编码") = drPS_Infor("Abb")
                drPs("客户图号") = drPS_Infor("Product_PartNo")
                drPs("版本") = drPS_Infor("PS_Version")
                '不变价
                Dim BBP As Decimal = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtBBP, "PS_ID", PS_ID, "BBP"), 0)
                drPs("不变价") = BBP
                '单价含税
                Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, Program_ID, PS_ID)
                ' A zero price leaves 单价含税 as DBNull rather than 0. Price also drives 结余金额 below:
                ' a 结算本月结余 of 180 at a Price of 12.5 gives 2250, and a missing price gives 0.
                If Price <> 0 Then
                    drPs("单价含税") = Price
                End If
                '单不含税价
                Dim PriceNoTax As Decimal = Get_PS_Price_NoTax(dtPrice, dtOldPrice, CF_ID, Program_ID, PS_ID)
                ' Same rule for the net price: when no current or expired net price exists, 单价不含税
                ' stays DBNull.
                If PriceNoTax <> 0 Then
                    drPs("单价不含税") = PriceNoTax
                End If
                '结算上月结余
                drPs("结算上月结余") = DataControl.DC.Find_In_Table(dtNotInvoiceLM, "CF_ID,Program_ID,PS_ID", _
                                                       _
                                                       New Object() {CF_ID, _
                                                                     Program_ID, _
                                                                     PS_ID}, "Qty")
                '结算本月入库
                drPs("结算本月入库") = DataControl.DC.Find_In_Table(dtSale, "CF_ID,Program_ID,PS_ID", _
                                       _
                                       New Object() {CF_ID, _
                                                     Program_ID, _
                                                     PS_ID}, "Qty")
                '结算数量
                drPs("结算数量") = DataControl.DC.Find_In_Table(dtInvoiced, "CF_ID,Program_ID,PS_ID", _
                                       _
                                        New Object() {CF_ID, _
                                                     Program_ID, _
                                                     PS_ID}, "InvoicedQty")
                '金额--到底金额
                drPs("金额") = DataControl.DC.Find_In_Table(dtInvoicedValue, "CF_ID,Program_ID,PS_ID", _
                                    _
                                     New Object() {CF_ID, _
                                                  Program_ID, _
                                                  PS_ID}, "InvoicedValue")
                '结算本月结余
                drPs("结算本月结余") = DataControl.DC.Find_In_Table(dtNotInvoice, "CF_ID,Program_ID,PS_ID", _
                                       _
                                       New Object() {CF_ID, _
                                                    Program_ID, _
                                                    PS_ID}, "Qty")
                '客户处——结余金额
                drPs("结余金额") = Format(DataControl.DC.Isnull(drPs("结算本月结余"), 0) * Price, "###,###,###,###,###,##0.##")
                '结余金额汇总
                drPs("结余金额汇总") = Cal_Invoiced_Value_Not_Pay(CF_ID, dtNotInvoice, dtPrice, dtOldPrice)
                '应收款上月结余
                drPs("应收款上月结余") = DataControl.DC.Find_In_Table(dtNotPayLM, "CF_ID", _
                                       _
                                       New Object() {CF_ID}, "LeftPay")
                '本月结算
                drPs("本月结算") = DataControl.DC.Find_In_Table_Compute(dtInvoicedValue, "CF_ID,Program_ID", _
                                      _
                                      New Object() {CF_ID, _
                                                    Program_ID}, "Sum(InvoicedValue)")
                '模具费
                drPs("模具费") = DataControl.DC.Find_In_Table_Compute(dtInvoicedValue, "CF_ID,Program_ID", _
                                      _
                                      New Object() {CF_ID, _
                                                    Program_ID}, "Sum(InvoicedPlusValue)")
                '扣款
                drPs("扣款") = DataControl.DC.Find_In_Table_Compute(dtInvoicedValue, "CF_ID,Program_ID", _
                                      _
                                      New Object() {CF_ID, _
                                                    Program_ID}, "Sum(InvoicedMinusValue)")
                '转账
                drPs("转账") = DataControl.DC.Find_In_Table(dtPay, "CF_ID", _
                                       _
                                       New Object() {CF_ID}, "Cash")
                '承兑
                drPs("承兑") = DataControl.DC.Find_In_Table(dtPay, "CF_ID", _
                       _
                       New Object() {CF_ID}, "Acceptance")
                '应收款本月结余
                drPs("应收款本月结余") = DataControl.DC.Find_In_Table(dtNotPay, "CF_ID", _
                                       _
                                       New Object() {CF_ID}, "LeftPay")

                '累计发货数量
                drPs("累计发货数量") = DataControl.DC.Find_In_Table(dtSaleAccu, "CF_ID,Program_ID,PS_ID", _
                                       _
                                       New Object() {CF_ID, _
                                                    Program_ID, _
                                                    PS_ID}, "Qty")

                '累计结算数量
                drPs("累计结算数量") = DataControl.DC.Find_In_Table(dtInvoicedAccu, "CF_ID,Program_ID,PS_ID", _
                                       _
                                       New Object() {CF_ID, _
                                                    Program_ID, _
                                                    PS_ID}, "InvoicedQty")

                '累计结算金额
                drPs("累计结算金额") = DataControl.DC.Find_In_Table(dtInvoicedValueAccu, "CF_ID,Program_ID,PS_ID", _
                                       _
                                       New Object() {CF_ID, _
                                                    Program_ID, _
                                                    PS_ID}, "InvoicedValue")
                '累计结算金额汇总
                drPs("累计结算金额汇总") = DataControl.DC.Find_In_Table_Compute(dtInvoicedValueAccu, "CF_ID", _
                                           _
                                           New Object() {CF_ID}, "Sum(InvoicedValueTotal)")

                '累计回款
                drPs("累计回款") = DataControl.DC.Find_In_Table(dtPayAccu, "CF_ID", _
                                       _
                                       New Object() {CF_ID}, "Pay")
                '累计扣款
                drPs("累计扣款") = DataControl.DC.Find_In_Table_Compute(dtInvoicedValueAccu, "CF_ID", _
                                           _
                                           New Object() {CF_ID}, "Sum(InvoicedMinusValue)")

                ' The lookups above follow the level at which each source is grouped. Quantities
                ' and 金额 are looked up by CF, program and PS_ID; 本月结算, 模具费 and 扣款 by CF and
                ' program; the receivable and payment columns, 结余金额汇总 and the customer-wide
                ' year-to-date columns by CF only. The program-level and customer-level figures
                ' therefore repeat on every row of their program or customer.
                ' Exe_SubTotal_ByProgram does not sum those columns, and Exe_Merge_Data pairs them
                ' with 项目 or CF_ID instead.
                dtRS.Rows.Add(drPs)

                ' The row is already in dtRS, so when Cal_All_Cols is False the blanking done by
                ' Block_Price_Cols lands directly in the returned table.
                Block_Price_Cols(drPs, Cal_All_Col:=Cal_All_Cols)

            Next
        Next
        DataControl.DC.CleanZero(dtRS, "单价含税,,结算本月入库,结余金额,本月出库金额")
        Return dtRS
    End Function
    ''' <summary>
    ''' Sets the listed price and amount columns to DBNull only when Cal_All_Col is False. Names
    ''' that the row's table lacks, such as 库存金额(90%) for this report, are skipped by the Contains
    ''' check, so the same list serves tables of different shapes.
    ''' </summary>
    Public Shared Sub Block_Price_Cols(ByVal dr As DataRow, Optional ByVal Cal_All_Col As Boolean = True)
        If Cal_All_Col = False Then
            For Each ColName As String In New String() {"单价含税", "库存金额(90%)", "库存金额汇总", "金额", _
                                                        "结余金额", "结余金额汇总", "本月出库金额"}
                If dr.Table.Columns.Contains(ColName) Then dr(ColName) = Convert.DBNull
            Next
        End If
    End Sub
    ''' <summary>
    ''' Current price only, with no fallback to expired prices; a missing key gives 0.
    ''' MarkObsoletePrice uses it to tell whether a displayed price came from the current price
    ''' list.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, _
                                      ByVal CF_ID As Integer, _
                                      ByVal Program_ID As Integer, _
                                      ByVal PS_ID As Integer) As Decimal
        Return DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,Program_ID,PS_ID", _
                                                                  New Object() {CF_ID, _
                                                                                Program_ID, _
                                                                                PS_ID}, "批量含税价"), 0)
    End Function
    ''' <summary>
    ''' Tax-inclusive batch price, taken from the current contract price first and from an expired
    ''' price if that is zero or missing. Example: dtPrice has no row (or 0) for the key and
    ''' dtOldPrice holds 11.3, so 11.3 is returned; if neither has a value, the result is 0.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, _
                                ByVal dtOldPrice As DataTable, _
                                ByVal CF_ID As Integer, _
                                ByVal Program_ID As Integer, _
                                ByVal PS_ID As Integer) As Decimal
        Dim price As Decimal
        price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,Program_ID,PS_ID", _
                                                                   New Object() {CF_ID, _
                                                                                 Program_ID, _
                                                                                 PS_ID}, "批量含税价"), 0)
        ' Anything within 0.0001 of zero counts as absent, so a stored 0 also triggers the
        ' fallback.
        If Math.Abs(price) < 0.0001 Then
            price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,Program_ID,PS_ID", _
                                                                   New Object() {CF_ID, _
                                                                                 Program_ID, _
                                                                                 PS_ID}, "批量含税价"), 0)
        End If
        Return price
    End Function
    ''' <summary>
    ''' Same two-step lookup as Get_PS_Price, but it reads 批量不含税价, the net price that SQL_Get_Price
    ''' and SQL_Get_OldPrice derive.
    ''' </summary>
    Private Function Get_PS_Price_NoTax(ByVal dtPrice As DataTable, _
                                        ByVal dtOldPrice As DataTable, _
                                        ByVal CF_ID As Integer, _
                                        ByVal Program_ID As Integer, _
                                        ByVal PS_ID As Integer) As Decimal
        Dim price As Decimal
        price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,Program_ID,PS_ID", _
                                                                   New Object() {CF_ID, _
                                                                                 Program_ID, _
                                                                                 PS_ID}, "批量不含税价"), 0)
        If Math.Abs(price) < 0.0001 Then
            price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,Program_ID,PS_ID", _
                                                                   New Object() {CF_ID, _
                                                                                 Program_ID, _
                                                                                 PS_ID}, "批量不含税价"), 0)
        End If
        Return price
    End Function
    ''' <summary>
    ''' Values the customer's whole closing uninvoiced quantity, across all programs, at the
    ''' tax-inclusive price. Example: rows of 100 at 2.5 and 40 at 10 give 650. The result depends
    ''' only on CF_ID and the three tables, so the caller stores the same figure on every row of the
    ''' customer.
    ''' </summary>
    Private Function Cal_Invoiced_Value_Not_Pay(ByVal CF_ID As Integer, ByVal dtNotInvoice As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim drN() As DataRow = dtNotInvoice.Select("CF_ID=" & CF_ID)
        Dim Pm_ID As Long
        Dim PS_ID As Long
        Dim Price As Decimal
        Dim Value As Decimal
        Cal_Invoiced_Value_Not_Pay = 0
        For i As Integer = 0 To drN.Length - 1
            Pm_ID = drN(i)("Program_ID")
            PS_ID = drN(i)("PS_ID")
            Price = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, Pm_ID, PS_ID)
            ' A PS_ID with no price adds 0, because Get_PS_Price returns 0 in that case.
            Value = drN(i)("Qty") * Price
            Cal_Invoiced_Value_Not_Pay = Cal_Invoiced_Value_Not_Pay + Value
        Next
        ' Passing through Format rounds the total to at most two decimals before it is returned as
        ' Decimal; for example, 650.456 becomes 650.46.
        Cal_Invoiced_Value_Not_Pay = Format(Cal_Invoiced_Value_Not_Pay, "###,###,###,###,###,##0.##")
    End Function
    ''' <summary>
    ''' Collects the distinct CF_ID values found in the given tables, then lets the database fix
    ''' their order.
    ''' </summary>
    Private Function GetCFList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim tbTemp As DataTable
        Dim alCF_ID As New List(Of Long)
        Dim CF_ID As Integer
        For i As Integer = 0 To dt.Length - 1
            tbTemp = dt(i)
            Dim Row As DataRow
            For j As Integer = 0 To tbTemp.Rows.Count - 1
                Row = tbTemp.Rows(j)
                CF_ID = Row("CF_ID")
                If alCF_ID.Contains(CF_ID) = False Then alCF_ID.Add(CF_ID)
            Next
        Next
        ' In this step, IDs that have no Customer_Facility row drop out, and the rest come back
        ' ordered by Customer_ID and then CF_ID.
        alCF_ID = DataControl.DC.Column_To_ListOfLong(DataControl.DC.GetTable("Select CF_ID From Customer_Facility" & _
                                                                              " Where CF_ID In " & DataControl.DC.SQL_Get_List_For_In(alCF_ID) & _
                                                                              " Order By Customer_ID,CF_ID ", True), "CF_ID")
        Return alCF_ID
    End Function
    ''' <summary>
    ''' Union of the Program_ID values across the tables, with duplicates removed, in order of first
    ''' appearance; Exe_Real_Time_Stat_Sale sorts the result afterwards.
    ''' </summary>
    Private Function GetProgramList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim tbTemp As DataTable
        Dim alPrograms As New List(Of Long)
        Dim program_id As Integer
        For i As Integer = 0 To dt.Length - 1
            tbTemp = dt(i)
            Dim Row As DataRow
            For j As Integer = 0 To tbTemp.Rows.Count - 1
                Row = tbTemp.Rows(j)
                program_id = Row("Program_ID")
                If alPrograms.Contains(program_id) = False Then alPrograms.Add(program_id)
            Next
        Next
        Return alPrograms
    End Function
    ''' <summary>
    ''' Same union for PS_ID; the report uses it only to build the In list of the product lookup, so
    ''' its order has no effect there.
    ''' </summary>
    Private Function GetPSList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim tbTemp As DataTable
        Dim alPs As New List(Of Long)
        Dim PS_ID As Integer
        For i As Integer = 0 To dt.Length - 1
            tbTemp = dt(i)
            Dim Row As DataRow
            For j As Integer = 0 To tbTemp.Rows.Count - 1
                Row = tbTemp.Rows(j)
                PS_ID = Row("PS_ID")
                If alPs.Contains(PS_ID) = False Then alPs.Add(PS_ID)
            Next
        Next
        Return alPs
    End Function
    ''' <summary>
    ''' PS_IDs that one customer has in any of the tables, reordered by the database by the
    ''' customer's program sequence Cu_PM.CF_PM_NO, then Program_ID and Pm_PD.No. The left joins
    ''' keep PS_IDs whose product has no program link, or a program not linked to this customer.
    ''' </summary>
    Private Function GetCF_PSList(ByVal CF_ID As Integer, ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim tbTemp As DataTable
        Dim alPs As New List(Of Long)
        Dim PS_ID As Integer
        For i As Integer = 0 To dt.Length - 1
            tbTemp = dt(i)
            Dim drTemp() As DataRow = tbTemp.Select("CF_ID=" & CF_ID)
            For j As Integer = 0 To drTemp.Length - 1
                PS_ID = drTemp(j)("PS_ID")
                If alPs.Contains(PS_ID) = False Then alPs.Add(PS_ID)
            Next
        Next
        tbTemp = DataControl.DC.GetTable("Select PS_Version.PS_ID" & _
                                         " From PS_Version " & _
                                         " Inner Join Product On PS_Version.Product_ID=Product.Product_ID " & _
                                         " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                                         " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID" & _
                                         " And Cu_Pm.CF_ID=" & CF_ID & _
                                         " Where PS_Version.PS_ID In " & DataControl.DC.SQL_Get_List_For_In(alPs) & _
                                         " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True)
        ' A product that belongs to several programs comes back once per program; Distinct reduces
        ' these to a single entry per PS_ID.
        alPs = DataControl.DC.Column_To_ListOfLong(tbTemp, "PS_ID").Distinct().ToList()
        Return alPs
    End Function
    ''' <summary>
    ''' Collects the PS_IDs of one program from each table in turn, in first-seen order, so tables
    ''' earlier in the argument list decide the order.
    ''' </summary>
    Private Function Get_Pro_Ps_List(ByVal Pro As Long, ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim tbTemp As DataTable
        Dim alPs As New List(Of Long)
        Dim PS_ID As Integer
        For i As Integer = 0 To dt.Length - 1
            tbTemp = dt(i)
            ' CF_ID here is the stored field, not a parameter, so this helper always works on the
            ' facility set by Ini_Data.
            Dim drTemp() As DataRow = tbTemp.Select("CF_ID=" & CF_ID & _
                                                    " And Program_ID=" & Pro)
            For j As Integer = 0 To drTemp.Length - 1
                PS_ID = drTemp(j)("PS_ID")
                If alPs.Contains(PS_ID) = False Then alPs.Add(PS_ID)
            Next
        Next
        Return alPs
    End Function
    ''' <summary>
    ''' Start of the stored month. Queries pair it with Get_ED as S_Date &gt;= start and S_Date &lt;
    ''' end, so the last day is covered in full whatever its time part.
    ''' </summary>
    Private Function Get_SD() As DateTime
        Return New DateTime(Ye, Mo, 1)
    End Function
    ''' <summary>
    ''' Same start for an explicit year and month, used for the previous and following months.
    ''' </summary>
    Private Function Get_SD(ByVal Ye As Integer, ByVal Mo As Integer) As DateTime
        Return New DateTime(Ye, Mo, 1)
    End Function
    ''' <summary>
    ''' Exclusive end: the first day of the next month, so for Mo = 12 it rolls over to month 1 of
    ''' Ye + 1.
    ''' </summary>
    Private Function Get_ED() As DateTime
        Dim ED As New DateTime(Ye, Mo, 1)
        ED = DateAdd(DateInterval.Month, 1, ED)
        Return ED
    End Function
    Private Function Get_ED(ByVal Ye As Integer, ByVal Mo As Integer) As DateTime
        Dim ED As New DateTime(Ye, Mo, 1)
        ED = DateAdd(DateInterval.Month, 1, ED)
        Return ED
    End Function
#Region "SQL--Get_List"
    ''' <summary>
    ''' Current-month quantity per program and PS_ID for CF_ID within Bu.ID: the sum of S_Qty times
    ''' Ac_IO, limited to account titles 2302 and 2350 and to PS_ID &gt; 0. CF_ID is emitted as a
    ''' constant column so that lookups can key on CF_ID as they do in the other tables. The return
    ''' type is left implicit and the string comes back as Object.
    ''' </summary>
    Private Function SQL_Sale()
        Dim SQL As String = " Select " & CF_ID & " As CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID,"
        SQL += " Sum(Ac_IO*S_Qty) As Qty "
        SQL += " " & _
               " From Sale_Value " & _
               " Inner Join Account_Delivery On Sale_Value.Delivery_ID=Account_Delivery.Delivery_ID And Account_Delivery.Mass=0 " & _
               " Where Sale_Value.Bu_ID=" & Bu.ID & _
               " And Sale_Value.CF_ID= " & CF_ID & _
               " And S_Date>='" & Get_SD() & "' And S_Date< '" & Get_ED() & "'"
        SQL += " And Sale_Value.Ac_Title_ID In (2302,2350) And Sale_Value.PS_ID>0 "
        SQL += " Group By Sale_Value.Program_ID,Sale_Value.PS_ID " & vbCrLf
        Return SQL
    End Function
    ''' <summary>
    ''' Same as SQL_Sale, except that the range starts on day 1 of month 1 of Ye, so it runs from
    ''' the start of the year to the end of the report month.
    ''' </summary>
    Private Function SQL_Sale_Accu()
        Dim SQL As String
        Dim FirstDayOfYe As New DateTime(Ye, 1, 1)
        SQL = " Select " & CF_ID & " As CF_ID,Program_ID, PS_ID,"
        SQL += " Sum(Ac_IO*S_Qty) As Qty "
        SQL += " " & _
                " From Sale_Value " & _
                " Inner Join Account_Delivery On Sale_Value.Delivery_ID=Account_Delivery.Delivery_ID And Account_Delivery.Mass=0 " & _
                " Where " & _
                " Sale_Value.Bu_ID=" & Bu.ID & _
                " And Sale_Value.CF_ID= " & CF_ID & _
                " And S_Date>='" & FirstDayOfYe & "' And S_Date< '" & Get_ED() & "'"
        SQL += " And Sale_Value.Ac_Title_ID In (2302,2350)  And Sale_Value.PS_ID>0 "
        SQL += " Group By  Program_ID,PS_ID " & vbCrLf
        Return SQL
    End Function
    ''' <summary>
    ''' 指定时间段的已开票--按销售价值
    ''' </summary>
    Private Function SQL_Invoiced_Qty()
        ' Quantity invoiced in the report month, by invoice date, on invoices of CF_ID within
        ' Bu.ID other than CI_Type 4, counting only sale lines with account title 2302 or 2350.
        ' The Having clause drops program/PS pairs whose lines net to zero.
        Dim SQL As String = "Select "
        SQL += " " & CF_ID & " As CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID, "
        SQL += "Sum(SV_CII.Qty) As InvoicedQty "
        SQL += " From Cu_Invoice "
        SQL += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL += " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL += " Inner Join Account_Delivery On Sale_Value.Delivery_ID=Account_Delivery.Delivery_ID And Account_Delivery.Mass=0 "
        SQL += " Where "
        SQL += " Cu_Invoice.Bu_ID=" & Bu.ID
        SQL += " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Not Cu_Invoice.CI_Type=4 "
        SQL += " And Sale_Value.Ac_Title_ID In (2302,2350) And Sale_Value.PS_ID>0 "
        SQL += " And Cu_Invoice.CF_ID=" & CF_ID
        SQL += " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        SQL += " Having Sum(SV_CII.Qty)<>0  "
        Return SQL
    End Function
    ''' <summary>
    ''' 指定时间段的开票金额--按开票日期（含税优惠后）
    ''' </summary>
    Private Function SQL_Invoiced_Value()
        ' Splits the invoiced value by the account-title group of the sale line into
        ' InvoicedValue, InvoicedPlusValue and InvoicedMinusValue. Each is Qty × (1 + TaxRate) ×
        ' Price, with a missing TaxRate read as 0. Example: Qty 100, TaxRate 0.13 and Price 10
        ' give 1130. InvoicedValueTotal instead sums the stored SV_CII.Money.
        Dim SQL As String = "Select "
        SQL += " " & CF_ID & " As CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID, "
        SQL += "   Sum(Case When Sale_Value.Ac_Title_ID In (2302,2350) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price  Else 0 End) As InvoicedValue,  "
        SQL += "   Sum(Case When Sale_Value.Ac_Title_ID In (2300,2305,2349) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedPlusValue,  "
        SQL += "   Sum(Case When Sale_Value.Ac_Title_ID In (2351,2399) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedMinusValue, "
        SQL += "   Sum(SV_CII.Money) As InvoicedValueTotal "
        SQL += " From Cu_Invoice "
        SQL += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL += " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL += " Inner Join Account_Delivery On Sale_Value.Delivery_ID=Account_Delivery.Delivery_ID And Account_Delivery.Mass=0 "
        SQL += " Where "
        SQL += " Cu_Invoice.Bu_ID=" & Bu.ID
        SQL += " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Not Cu_Invoice.CI_Type=4 "
        ' No account-title filter in the Where clause here; the Case expressions do the split.
        ' Lines outside all three groups therefore still reach InvoicedValueTotal.
        SQL += " And Sale_Value.PS_ID>0 "
        SQL += " And Cu_Invoice.CF_ID=" & CF_ID
        SQL += " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' 1月1号到指定日期的已开票数量
    ''' </summary>
    Private Function SQL_Invoiced_Qty_Accu() As String
        ' Year-to-date version of SQL_Invoiced_Qty, with the same filters and invoice dates from
        ' the first day of Ye up to Get_ED.
        Dim FirstDayOfYe As New DateTime(Ye, 1, 1)
        Dim SQL As String = "Select "
        SQL += " " & CF_ID & " As CF_ID,  Sale_Value.Program_ID, Sale_Value.PS_ID,"
        SQL += " Sum(SV_CII.Qty) As InvoicedQty "
        SQL += " From Cu_Invoice "
        SQL += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL += " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL += " Where "
        SQL += " Cu_Invoice.Bu_ID=" & Bu.ID
        SQL += " And Cu_Invoice.CI_Date> = '" & FirstDayOfYe & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Not Cu_Invoice.CI_Type=4 "
        SQL += " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL += " And Sale_Value.PS_ID>0 "
        SQL += " And Cu_Invoice.CF_ID=" & CF_ID
        SQL += " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        SQL += " Having Sum(SV_CII.Qty)<>0 "
        Return SQL
    End Function
    ''' <summary>
    ''' 1月1号到指定日期的开票金额
    ''' </summary>
    Private Function SQL_Invoiced_Value_Accu()
        ' Year-to-date values with the same three-way split as SQL_Invoiced_Value. Here
        ' InvoicedValueTotal is computed from quantity, tax rate and price over every line,
        ' whatever its account title.
        Dim FirstDayOfYe As New DateTime(Ye, 1, 1)
        Dim SQL As String = "Select "
        SQL += " " & CF_ID & " As CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID, "
        SQL += "   Sum(Case When Sale_Value.Ac_Title_ID In (2302,2350) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedValue,  "
        SQL += "   Sum(Case When Sale_Value.Ac_Title_ID In (2300,2305,2349) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedPlusValue,  "
        SQL += "   Sum(Case When Sale_Value.Ac_Title_ID In (2351,2399) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedMinusValue, "
        SQL += "   Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As InvoicedValueTotal "
        SQL += " From Cu_Invoice "
        SQL += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL += " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL += " Where "
        SQL += " Cu_Invoice.Bu_ID=" & Bu.ID
        SQL += " And Cu_Invoice.CI_Date> = '" & FirstDayOfYe & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Not Cu_Invoice.CI_Type=4 "
        SQL += " And Sale_Value.PS_ID>0 "
        SQL += " And Cu_Invoice.CF_ID=" & CF_ID
        SQL += " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' 指定时间段结束时未开票数量
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty(ByVal Y As Integer, ByVal M As Integer) As String
        ' Uninvoiced quantity per program and PS_ID at the end of month Y/M. It takes the
        ' cumulative sale quantity from a fixed start date up to the month end, minus the quantity
        ' on invoices dated before that end. Example: 500 delivered and 320 invoiced give Qty 180;
        ' a sale with no invoice keeps its full 500; a fully invoiced pair nets to 0 and is
        ' dropped.
        Dim SD As DateTime
        Dim ED As DateTime
        SD = Get_SD(Y, M)
        ED = Get_ED(Y, M)
        Dim SQL As String
        SQL = "Select "
        ' Sale side. Unlike SQL_Sale it is not limited by Bu.ID, and the customer column comes
        ' from the data so that the outer join can match on it.
        SQL += "Sale_Value.CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID, Sum(S_Qty*Ac_IO) As SV_Qty "
        SQL += " From Sale_Value "
        SQL += " Inner Join Account_Delivery On Sale_Value.Delivery_ID=Account_Delivery.Delivery_ID And Account_Delivery.Mass=0 "
        SQL += " Where "
        SQL += " Sale_Value.CF_ID=" & CF_ID
        SQL += " And S_Date>='2014-1-1' And S_Date <'" & ED & "' "

        ' Sale rows before the fixed cutoff date with S_Invoice = 0 are left out of both halves,
        ' so they never count as outstanding.
        SQL += " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL += " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL += " And Sale_Value.PS_ID>0 "
        SQL += " Group By Sale_Value.CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID "

        ' Invoiced side. It applies the same sale filter, so only invoices against sale rows
        ' counted above are subtracted, and the invoice date must also fall before ED.
        Dim sqlI As String = " Select "
        sqlI += CF_ID & " As CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        sqlI += " From Sale_Value "
        sqlI += " Inner Join Account_Delivery On Sale_Value.Delivery_ID=Account_Delivery.Delivery_ID And Account_Delivery.Mass=0 "
        sqlI += " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        sqlI += " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        sqlI += " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        sqlI += " Where Sale_Value.CF_ID=" & CF_ID
        sqlI += " And S_Date>='2014-1-1' And Sale_Value.S_Date <'" & ED & "' "
        sqlI += " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        sqlI += " And Sale_Value.Ac_Title_ID In (2302,2350) "
        sqlI += " And Sale_Value.PS_ID>0 "
        sqlI += " And CU_Invoice.CI_Date <'" & ED & "' "
        sqlI += " Group By Sale_Value.CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID "

        ' The left join keeps sale pairs that have no invoice at all; isnull turns their missing
        ' invoiced quantity into 0, and the Where clause drops pairs with nothing left.
        SQL_Not_Invoiced_Qty = "Select SV.Cf_ID,Sv.Program_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty " & _
                               " From (" & SQL & ") As SV " & _
                               " Left Join (" & sqlI & ") As Invoiced " & _
                               " On SV.CF_ID=Invoiced.CF_ID And Sv.Program_ID = Invoiced.Program_ID  And Sv.PS_ID = Invoiced.PS_ID  " & _
                               " Where Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0)<>0 "
    End Function
    ''' <summary>
    ''' 客户优惠后批量单价和样品单价
    ''' </summary>
    Private Function SQL_Get_Price() As String
        ' Prices in force on the first day of the report month (EffectiveDate <= start <
        ' ExpireDate), taken from both cu_pr and cu_pr_his. The net price is Price itself when
        ' ContractPriceIncludeTax is 0, otherwise Price / (1 + TaxRate): 113 at 0.13 gives 100.
        ' Rows with neither tax-inclusive price set are excluded. The query is not limited to one
        ' customer; the lookups key on CF_ID, Program_ID and PS_ID.
        Dim SQL As String = "Select CU_PR.CF_ID,Cu_Pr.Program_ID, Cu_PR.PS_ID,Case When ContractPriceIncludeTax=0" & _
                            " Then Price" & _
                            " Else Price/(1+isnull(TaxRate,0)) End As 批量不含税价, PricePlusTax As 批量含税价," & _
                            " Case When ContractPriceIncludeTax=0" & _
                            " Then SamplePrice" & _
                            " Else SamplePrice/(1+isnull(TaxRate,0)) End As 样品不含税价, SamplePricePlusTax As 样品含税价 From cu_pr  " & _
                            " Where  '" & Get_SD() & "' >= cu_pr.EffectiveDate And '" & Get_SD() & "' < ExpireDate " & _
                            " And (isnull(PricePlusTax,0)<>0 Or Isnull(SamplePricePlusTax,0)<>0) "
        Dim SQL2 As String = "Select CF_ID, Program_ID, PS_ID,Case When ContractPriceIncludeTax=0" & _
                            " Then Price" & _
                            " Else Price/(1+isnull(TaxRate,0)) End As 批量不含税价, PricePlusTax As 批量含税价," & _
                            " Case When ContractPriceIncludeTax=0" & _
                            " Then SamplePrice" & _
                            " Else SamplePrice/(1+isnull(TaxRate,0)) End As 样品不含税价, SamplePricePlusTax As 样品含税价 From cu_pr_his  " & _
                            " Where '" & Get_SD() & "' >= EffectiveDate And '" & Get_SD() & "' < ExpireDate " & _
                            " And (isnull(PricePlusTax,0)<>0 Or Isnull(SamplePricePlusTax,0)<>0) "
        ' Union All keeps duplicates, so a key present in both tables comes back as two rows.
        Return SQL & " union all " & SQL2
    End Function
    Private Function SQL_Get_OldPrice() As String
        ' Prices from cu_pr whose ExpireDate is on or before the month start, meaning already
        ' expired when the month begins; one key can have several such rows.
        Return "Select CU_PR.CF_ID, Cu_Pr.Program_ID, Cu_PR.PS_ID,Case When ContractPriceIncludeTax=0" & _
                            " Then Price" & _
                            " Else Price/(1+isnull(TaxRate,0)) End As 批量不含税价, PricePlusTax As 批量含税价," & _
                            " Case When ContractPriceIncludeTax=0" & _
                            " Then SamplePrice" & _
                            " Else SamplePrice/(1+isnull(TaxRate,0)) End As 样品不含税价, SamplePricePlusTax As 样品含税价 From cu_pr  " & _
                            " Where  '" & Get_SD() & "' >= ExpireDate " & _
                            " And (isnull(PricePlusTax,0)<>0 Or Isnull(SamplePricePlusTax,0)<>0) "
    End Function
    Private Function SQL_Get_Price_BBP() As String
        ' BBP per PS_ID for the company ID of ERP.ERP_SHB.SHB, independent of Bu and of the
        ' customer.
        Return "Select PS_ID, BBP From Product_BBP Where Company_ID=" & ERP.ERP_SHB.SHB.ID
    End Function
    ''' <summary>
    ''' Receivable at the start of the report month: everything invoiced to CF_ID before Get_SD,
    ''' minus everything paid before it. The full outer join keeps a side that has no counterpart,
    ''' and isnull treats the missing side as 0. For example, invoiced 50,000 and paid 30,000 give
    ''' 20,000; payments of 5,000 with no invoices give -5,000.
    ''' </summary>
    Private Function SQL_NotPay_Lm() As String
        Dim SD As DateTime = Get_SD()
        Dim IV As String = SQL_Invoiced_Until(SD)
        Dim P As String = SQL_Pay_Until(SD)
        Return "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay" & _
                " From " & _
                "(" & IV & ") As IV " & _
                " Full Outer Join " & _
                " (" & P & ") As P On IV.CF_ID=P.CF_ID "
    End Function
    ''' <summary>
    ''' Same calculation at Get_ED, giving the receivable at the end of the month. Its difference
    ''' from SQL_NotPay_Lm equals this month's invoicing minus this month's payments, as counted by
    ''' these two helpers.
    ''' </summary>
    Private Function SQL_NotPay() As String
        Dim ED As DateTime = Get_ED()
        Dim IV As String = SQL_Invoiced_Until(ED)
        Dim P As String = SQL_Pay_Until(ED)
        Return "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay" & _
                " From " & _
                "(" & IV & ") As IV " & _
                " Full Outer Join " & _
                " (" & P & ") As P On IV.CF_ID=P.CF_ID "
    End Function
    ''' <summary>
    ''' 本月支付--按发票金额分配
    ''' </summary>
    Private Function SQL_Pay() As String
        ' Payments made in the report month, summed from the per-invoice allocations PI_Money and
        ' split into Cash (Is_Acceptance 0 or null) and Acceptance (Is_Acceptance 1).
        Dim sCF_ID As String = CF_ID
        Dim tn As String = ""
        ' Distinct payment/invoice pairs, limited to invoices that reach at least one sale line
        ' through the joins. Joining on these pairs, rather than on the line chain, counts each
        ' allocation once however many lines its invoice has.
        tn += " Select Distinct Cu_Pay.CP_ID, CPI.CI_ID "
        tn += " From Cu_Pay "
        tn += " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        tn += " Inner Join Cu_Invoice On CPI.CI_ID=Cu_Invoice.CI_ID "
        tn += " Inner Join CII On CII.CI_ID=Cu_Invoice.CI_ID "
        tn += " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        tn += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        tn += " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        ' This filter uses the company of iBu rather than Bu.ID, and the In list holds only this
        ' one CF_ID.
        tn += " Where Cu_Pay.Company_ID=" & Me.iBu.Company.ID & " And Cu_Pay.CF_ID In (" & sCF_ID & ") And Pay_Date>='" & Get_SD() & "'" & _
             " And Pay_Date<'" & Get_ED() & "' "

        Dim SQL As String = "Select CF_ID, Sum(CPI.PI_Money) As Pay, "
        SQL += " Sum(Case When isnull(Is_Acceptance,0)=0 Then CPI.PI_Money Else 0 End) As Cash, "
        SQL += " Sum(Case When isnull(Is_Acceptance,0)=1 Then CPI.PI_Money Else 0 End) As Acceptance "
        SQL += " From Cu_Pay "
        SQL += " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        ' The inner join on both keys keeps only allocations whose pair passed the filter above.
        SQL += " Inner Join (" & tn & ") As P_I On CPI.CP_ID=P_I.CP_ID And CPI.CI_ID=P_I.CI_ID "
        SQL += " Where Company_ID=" & Me.iBu.Company.ID & " And CF_ID In (" & sCF_ID & ") And Pay_Date>='" & Get_SD() & "'" & _
            " And Pay_Date<'" & Get_ED() & "' "
        SQL += " Group By CF_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Tax-inclusive invoiced total per customer before ED, over every invoice type and account
    ''' title; it is the invoice side of the receivable queries.
    ''' </summary>
    Private Function SQL_Invoiced_Until(ByVal ED As DateTime) As String
        Dim SQL As String = "Select Cu_Invoice.CF_ID, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As Invoice From Cu_Invoice "
        SQL += " Inner Join CII On CII.CI_ID = Cu_Invoice.CI_ID "
        SQL += " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL += " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        SQL += " Where Cu_Invoice.Company_ID=" & Me.iBu.Company.ID & " And CI_Date<'" & ED & "' "
        SQL += " And Cu_Invoice.CF_ID=" & CF_ID
        SQL += " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Per-invoice variant grouped by CI_ID, used by the receivable detail lists so that each
    ''' invoice's unpaid balance can be shown.
    ''' </summary>
    Private Function SQL_Invoiced_CI_Until(ByVal ED As DateTime) As String
        Dim SQL As String = "Select Cu_Invoice.CI_ID, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As Invoice From Cu_Invoice "
        SQL += " Inner Join CII On CII.CI_ID = Cu_Invoice.CI_ID "
        SQL += " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL += " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        SQL += " Where Cu_Invoice.Company_ID=" & Me.iBu.Company.ID & " And CI_Date<'" & ED & "' "
        SQL += " And Cu_Invoice.CF_ID=" & CF_ID
        SQL += " Group By Cu_Invoice.CI_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' All payments for CF_ID before ED, totalled per customer, with the same distinct
    ''' payment/invoice pairing as SQL_Pay.
    ''' </summary>
    Private Function SQL_Pay_Until(ByVal ED As DateTime) As String
        Dim sCF_ID As String = CF_ID
        Dim tn As String = ""
        tn += " Select Distinct Cu_Pay.CP_ID, CPI.CI_ID "
        tn += " From Cu_Pay "
        tn += " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        tn += " Inner Join Cu_Invoice On CPI.CI_ID=Cu_Invoice.CI_ID "
        tn += " Inner Join CII On CII.CI_ID=Cu_Invoice.CI_ID "
        tn += " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        tn += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        tn += " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        tn += " Where Cu_Pay.Company_ID=" & Me.iBu.Company.ID & " And Cu_Pay.CF_ID In (" & sCF_ID & ")" & _
            " And Pay_Date<'" & ED & "' "
        Dim SQL As String = "Select CF_ID, Sum(CPI.PI_Money) As Pay, "
        SQL += " Sum(Case When isnull(Is_Acceptance,0)=0 Then CPI.PI_Money Else 0 End) As Cash, "
        SQL += " Sum(Case When isnull(Is_Acceptance,0)=1 Then CPI.PI_Money Else 0 End) As Acceptance "
        SQL += " From Cu_Pay "
        SQL += " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL += " Inner Join (" & tn & ") As P_I On CPI.CP_ID=P_I.CP_ID And CPI.CI_ID=P_I.CI_ID "
        SQL += " Where Company_ID=" & Me.iBu.Company.ID & " And CF_ID In (" & sCF_ID & ")" & _
            " And Pay_Date<'" & ED & "' "
        SQL += " Group By CF_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Payment totals per invoice before ED; they are grouped like SQL_Invoiced_CI_Until so the
    ''' detail lists can subtract them invoice by invoice.
    ''' </summary>
    Private Function SQL_Pay_CI_Until(ByVal ED As DateTime) As String
        Dim sCF_ID As String = CF_ID
        Dim tn As String = ""
        tn += " Select Distinct Cu_Pay.CP_ID, CPI.CI_ID "
        tn += " From Cu_Pay "
        tn += " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        tn += " Inner Join Cu_Invoice On CPI.CI_ID=Cu_Invoice.CI_ID "
        tn += " Inner Join CII On CII.CI_ID=Cu_Invoice.CI_ID "
        tn += " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        tn += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        tn += " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        tn += " Where Cu_Pay.Company_ID=" & Me.iBu.Company.ID & " And Cu_Pay.CF_ID In (" & sCF_ID & ")" & _
            " And Pay_Date<'" & ED & "' "
        Dim SQL As String = "Select P_I.CI_ID, Sum(CPI.PI_Money) As Pay, "
        SQL += " Sum(Case When isnull(Is_Acceptance,0)=0 Then CPI.PI_Money Else 0 End) As Cash, "
        SQL += " Sum(Case When isnull(Is_Acceptance,0)=1 Then CPI.PI_Money Else 0 End) As Acceptance "
        SQL += " From Cu_Pay "
        SQL += " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL += " Inner Join (" & tn & ") As P_I On CPI.CP_ID=P_I.CP_ID And CPI.CI_ID=P_I.CI_ID "
        SQL += " Where Company_ID=" & Me.iBu.Company.ID & " And CF_ID In (" & sCF_ID & ")" & _
            " And Pay_Date<'" & ED & "' "
        SQL += " Group By P_I.CI_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Payments from the first day of Ye up to Get_ED, with the same pairing; the report reads only
    ''' the Pay column.
    ''' </summary>
    Private Function SQL_Pay_Accu() As String
        Dim FirstDayOfYe As New DateTime(Ye, 1, 1)
        Dim sCF_ID As String = CF_ID
        Dim tn As String = ""
        tn += " Select Distinct Cu_Pay.CP_ID, CPI.CI_ID "
        tn += " From Cu_Pay "
        tn += " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        tn += " Inner Join Cu_Invoice On CPI.CI_ID=Cu_Invoice.CI_ID "
        tn += " Inner Join CII On CII.CI_ID=Cu_Invoice.CI_ID "
        tn += " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        tn += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        tn += " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        tn += " Where Cu_Pay.Company_ID=" & Me.iBu.Company.ID & " And Cu_Pay.CF_ID In (" & sCF_ID & ") And Pay_Date>='" & FirstDayOfYe & "'" & _
            " And Pay_Date<'" & Get_ED() & "' "

        Dim SQL As String = "Select CF_ID, Sum(CPI.PI_Money) As Pay, "
        SQL += " Sum(Case When isnull(Is_Acceptance,0)=0 Then CPI.PI_Money Else 0 End) As Cash, "
        SQL += " Sum(Case When isnull(Is_Acceptance,0)=1 Then CPI.PI_Money Else 0 End) As Acceptance "
        SQL += " From Cu_Pay "
        SQL += " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL += " Inner Join (" & tn & ") As P_I On CPI.CP_ID=P_I.CP_ID And CPI.CI_ID=P_I.CI_ID "
        SQL += " Where Company_ID=" & Me.iBu.Company.ID & " And CF_ID In (" & sCF_ID & ") And Pay_Date>='" & FirstDayOfYe & "'" & _
            " And Pay_Date<'" & Get_ED() & "' "
        SQL += " Group By CF_ID "
        Return SQL
    End Function
#End Region
#Region "Show--Detail"
    ''' <summary>
    ''' Calls a public instance method chosen by name, ignoring case, with CF_ID and PS_ID as its
    ''' two arguments. The named method must exist with exactly that parameter shape, or the call
    ''' fails.
    ''' </summary>
    Public Sub ShowDetail(ByVal ShowDetailSubName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Me.GetType().GetMethod(ShowDetailSubName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID, PS_ID})
    End Sub
    ''' <summary>
    ''' Shows the drill-down list for the entered cell. Column 0, header rows and rows whose CF_ID
    ''' or PS_ID is empty or 0 are ignored; subtotal rows fall in that group because no PS_ID is
    ''' aggregated into them.
    ''' </summary>
    Public Sub fgMR_EnterCell()
        If Not fgMR Is Nothing Then
            If fgMR.Col <= 0 Or fgMR.Row < fgMR.Rows.Fixed Then Exit Sub
            If fgMR.DataSource Is Nothing Then Exit Sub
            If fgMR.Rows.Count <= fgMR.Row Then Exit Sub
            If fgMR.Cols.Contains("CF_ID") = False Then Exit Sub
            If IsDBNull(fgMR(fgMR.Row, "CF_ID")) = True Then Exit Sub
            If fgMR(fgMR.Row, "CF_ID") = 0 Then Exit Sub
            If IsDBNull(fgMR(fgMR.Row, "PS_ID")) = True Then Exit Sub
            If fgMR(fgMR.Row, "PS_ID") = 0 Then Exit Sub

            Dim CF_ID As Integer = fgMR(fgMR.Row, "CF_ID")
            Dim Program_ID As Integer = fgMR(fgMR.Row, "Program_ID")
            Dim PS_ID As Integer = fgMR(fgMR.Row, "PS_ID")
            ' The column's Name, not its caption, selects the detail, so the captions shortened by
            ' Exe_SetupColumnHeader do not affect the dispatch.
            Dim Col As String = fgMR.Cols(fgMR.Col).Name
            Select Case Col
                Case "结算上月结余"
                    ShowDetail_NotInvoicedLm(CF_ID, Program_ID, PS_ID)
                Case "结算本月入库"
                    ShowDetail_Sale(CF_ID, Program_ID, PS_ID)
                ' Both columns come from one invoice-line list, which carries the quantity and the
                ' tax-inclusive amount side by side.
                Case "结算数量", "金额"
                    ShowDetail_InvoicedQty(CF_ID, Program_ID, PS_ID)
                Case "结算本月结余"
                    ShowDetail_NotInvoiced(CF_ID, Program_ID, PS_ID)
                Case "应收款上月结余"
                    ShowDetail_NotPayLM(CF_ID)
                Case "本月结算"
                    ShowDetail_Invoiced(CF_ID, Program_ID)
                Case "模具费"
                    ShowDetail_Invoiced_Plus(CF_ID, Program_ID)
                Case "扣款"
                    ShowDetail_Invoiced_Minus(CF_ID, Program_ID)
                Case "转账"
                    ShowDetail_Cash(CF_ID)
                Case "承兑"
                    ShowDetail_Acceptance(CF_ID)
                Case "应收款本月结余"
                    ShowDetail_NotPay(CF_ID)

                Case "累计发货数量"
                    ShowDetail_Sale_Accu(CF_ID, Program_ID, PS_ID)
                Case "累计结算数量", "累计结算金额"
                    ShowDetail_Invoiced_Accu(CF_ID, Program_ID, PS_ID)
                Case "累计结算金额汇总"
                    ShowDetail_Invoiced_Value_Accu(CF_ID)
                Case "累计回款"
                    ShowDetail_Pay_Accu(CF_ID)
                Case "累计扣款"
                    ShowDetail_Invoiced_Minus_Accu(CF_ID)

                ' Any other column, such as the identity or price columns, clears the detail grid.
                Case Else
                    dgvRDetail.DataSource = Nothing
            End Select
        End If
    End Sub
#Region "本月结余"
    ''' <summary>
    ''' Detail behind 结算上月结余: each sale row still uninvoiced at the end of the previous month.
    ''' DataSource is cleared before the new table is set, as in the other ShowDetail_* methods.
    ''' </summary>
    Public Sub ShowDetail_NotInvoicedLm(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = GetDetail_NotInvoicedLM(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数,本月开票数", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Uses the month before the stored Ye/Mo, the same month Exe_Real_Time_Stat_Sale used for
    ''' 结算上月结余, so CheckSum can compare the sum of 未开票数 with that column.
    ''' </summary>
    Public Function GetDetail_NotInvoicedLM(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim LMYe As Integer = DataControl.DC.GetLM_Ye(New DateTime(Ye, Mo, 1))
        Dim LMMo As Integer = DataControl.DC.GetLM_Mo(New DateTime(Ye, Mo, 1))
        Dim SQL As String = SQL_Not_Invoiced_Qty_Detail_LM(LMYe, LMMo, CF_ID, Program_ID, PS_ID)
        Return DataControl.DC.GetTable(SQL, True)
    End Function
    ''' <summary>
    ''' Lists the sale rows of one customer, program and PS_ID still uninvoiced at the end of month
    ''' Y/M, each with the invoices issued in the following month against it. Because the caller
    ''' passes the previous month, that following month is the report month. The open-balance rules
    ''' are those of SQL_Not_Invoiced_Qty: same start date, same cutoff exclusion, and invoices
    ''' dated before ED.
    ''' </summary>
    Public Function SQL_Not_Invoiced_Qty_Detail_LM(ByVal Y As Integer, ByVal M As Integer, _
                                            ByVal CF_ID As Integer, _
                                            ByVal Program_ID As Integer, ByVal PS_ID As Integer) As String
        Dim SD As DateTime = Get_SD(Y, M)
        Dim ED As DateTime = Get_ED(Y, M)
        Dim NMYe As Integer = DataControl.DC.GetNM_Ye(Y, M)
        Dim NMMo As Integer = DataControl.DC.GetNM_Mo(Y, M)

        ' NMSD and NMED bound the following month's invoices, which fill 本月开票号 and 本月开票数.
        Dim NMSD As DateTime = Get_SD(NMYe, NMMo)
        Dim NMED As DateTime = Get_ED(NMYe, NMMo)
        Dim SQL As String
        ' Invoice lines of that following month for the customer and PS_ID, other than CI_Type 4,
        ' one row per line and sale row.
        SQL = "Select "
        SQL += " Cu_Invoice.CI_No, SV_CII.SV_ID, SV_CII.Qty "
        SQL += " From Cu_Invoice "
        SQL += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass =0 "
        SQL += " Where "
        SQL += " Cu_Invoice.CI_Date> = '" & NMSD & "' And Cu_Invoice.CI_Date< '" & NMED & "' "
        SQL += " And Cu_Invoice.CF_ID=" & CF_ID & _
               " And CII.PS_ID=" & PS_ID
        SQL += " And Not Cu_Invoice.CI_Type=4 "

        ' Groups those lines by SV_ID. Sum gives 本月开票数, and the Stuff/For Xml Path pattern joins
        ' the invoice numbers with commas, Stuff removing the leading comma; invoices A1 and A2
        ' therefore give A1,A2.
        Dim V1 As String = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        V1 += "stuff((Select ',' + CI_No From (" & SQL & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') From (" & SQL & ") As a "
        V1 += " Group By a.SV_ID "

        ' Invoiced quantity per sale row on invoices dated before ED; it feeds 已开票数 and the
        ' remaining-quantity filter.
        Dim SQLIN As String = " Select "
        SQLIN += " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        SQLIN += " From Sale_Value "
        SQLIN += " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQLIN += " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQLIN += " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQLIN += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQLIN += " Where "
        SQLIN += " Sale_Value.S_Date <'" & ED & "' "
        SQLIN += " And S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQLIN += " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQLIN += " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQLIN += " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & _
                                      " And Sale_Value.PS_ID=" & PS_ID
        SQLIN += " And CU_Invoice.CI_Date <'" & ED & "' "
        SQLIN += " Group By Sale_Value.SV_ID "


        ' Get_CF_CC supplies the 事业部 and 客户 text columns and a trailing comma, so the column list
        ' continues directly.
        Dim SQL_Select As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL_Select += " S_Date As 日期, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数, "
        SQL_Select += " n.CI_No As 本月开票号, n.Qty As 本月开票数 "
        SQL_Select += " From Sale_Value "
        SQL_Select += " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        SQL_Select += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        ' The left joins keep sale rows that have no invoice at all; their 已开票数 shows empty and
        ' their 未开票数 is the full quantity.
        SQL_Select += " Left Join (" & SQLIN & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        SQL_Select += " Left Join (" & V1 & ") As n On Sale_Value.SV_ID=n.SV_ID "
        SQL_Select += " Where "
        SQL_Select += " S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL_Select += " And Not (S_Date<'2015-1-1' And S_Invoice=0) "

        SQL_Select += " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Select += " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & _
                                      " And Sale_Value.PS_ID=" & PS_ID
        ' Only rows with something left appear, matching the Where clause of SQL_Not_Invoiced_Qty:
        ' a quantity of 200 with 200 invoiced is dropped, while 200 with 150 invoiced shows 50.
        SQL_Select += " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        Return SQL_Select


    End Function
#End Region
#Region "销售数量"
    ''' <summary>
    ''' Closing uninvoiced detail for month Y/M, listing every invoice linked to each open sale row
    ''' as number plus date. The query is built in three passes. First, a list of open rows that
    ''' already have invoices, used only to pick their invoice lines. Second, the concatenated
    ''' invoice text per SV_ID. Third, the final list, whose left joins make fully uninvoiced rows
    ''' appear too.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty_Detail(ByVal Y As Integer, ByVal M As Integer, _
                                                 ByVal CF_ID As Integer, _
                                                 ByVal Program_ID As Integer, ByVal PS_ID As Integer) As String
        Dim SD As DateTime
        Dim ED As DateTime
        SD = Get_SD(Y, M)
        ED = Get_ED(Y, M)
        ' Invoiced quantity per sale row on invoices dated before ED.
        Dim SQL_IN As String = " Select "
        SQL_IN += " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        SQL_IN += " From Sale_Value "
        SQL_IN += " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_IN += " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_IN += " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_IN += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL_IN += " Where "
        SQL_IN += "  S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL_IN += " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_IN += " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_IN += " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & _
                                       " And Sale_Value.PS_ID=" & PS_ID
        SQL_IN += " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_IN += " Group By Sale_Value.SV_ID "

        ' The inner join to IVed means this first version holds only open rows that already carry
        ' some invoice; it serves as a filter for the invoice lookup below and is then rebuilt.
        Dim SQL_Select As String = "Select "
        SQL_Select += " Sale_Value.SV_ID, S_Date As 日期,  Ac_Title.Ac_Title As 科目,"
        SQL_Select += " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        SQL_Select += " From Sale_Value "
        SQL_Select += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL_Select += " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        SQL_Select += " Inner Join (" & SQL_IN & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        SQL_Select += " Where "
        SQL_Select += " S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL_Select += " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_Select += " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Select += " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & _
                                      " And Sale_Value.PS_ID=" & PS_ID
        SQL_Select += " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        ' Invoice lines of those rows for the customer and PS_ID, excluding CI_Type 4; no date
        ' bound is applied to the invoices at this step.
        Dim SQL_InvoiceID As String = "Select "
        SQL_InvoiceID += " Cu_Invoice.CI_No,Cu_Invoice.CI_Date,  SV_CII.SV_ID, SV_CII.Qty "
        SQL_InvoiceID += " From Cu_Invoice "
        SQL_InvoiceID += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_InvoiceID += " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL_InvoiceID += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_InvoiceID += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass =0 "
        SQL_InvoiceID += " Inner Join (" & SQL_Select & ") As sl on sl.SV_ID=SV_CII.SV_ID "
        SQL_InvoiceID += " Where "
        SQL_InvoiceID += "  Cu_Invoice.CF_ID=" & CF_ID & _
                        " And CII.PS_ID=" & PS_ID
        SQL_InvoiceID += " And Not Cu_Invoice.CI_Type=4 "

        ' CONVERT style 111 renders CI_Date as yyyy/mm/dd, so each entry reads as the invoice
        ' number, a space and that date, and entries are separated by commas.
        Dim V1 As String = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        V1 += "stuff((Select ',' + CI_No+' '+ CONVERT(varchar(100), CI_Date,111) From (" & SQL_InvoiceID & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') From (" & SQL_InvoiceID & ") As a "
        V1 += " Group By a.SV_ID "

        ' The final query reuses the name SQL_Select; its left joins keep open rows without any
        ' invoice, showing empty 已开票数 and 发票号.
        SQL_Select = "Select " & Get_CF_CC(CF_ID) & ""
        SQL_Select += " Sale_Value.SV_ID, S_Date As 日期, Ac_Title.Ac_Title As 科目,"
        SQL_Select += " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, n.CI_No As 发票号, "
        SQL_Select += " Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        SQL_Select += " From Sale_Value "
        SQL_Select += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL_Select += " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        SQL_Select += " Left Join (" & SQL_IN & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        SQL_Select += " Left Join (" & V1 & ") As n on N.SV_ID=Sale_Value.SV_ID "
        SQL_Select += " Where "
        SQL_Select += " S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL_Select += " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_Select += " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Select += " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & _
                                      " And Sale_Value.PS_ID=" & PS_ID
        SQL_Select += " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "
        Return SQL_Select

    End Function
    ''' <summary>
    ''' Detail behind 结算本月入库; the quantity column is formatted, then 事业部 and 客户 are passed to
    ''' DV_Hide_Columns.
    ''' </summary>
    Public Sub ShowDetail_Sale(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = GetDetail_Sale(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Same filters as SQL_Sale (Bu.ID, customer, month range, account titles 2302 and 2350),
    ''' narrowed to one program and PS_ID. CheckSum compares the sum of 数量 with 结算本月入库.
    ''' </summary>
    Public Function GetDetail_Sale(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL += " Sale_Value.S_Date As 日期, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*S_Qty As 数量 "
        SQL += "  From Sale_Value "
        SQL += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL += " Inner Join Ac_Title On Sale_Value.Ac_Title_ID=Ac_Title.Ac_Title_ID "
        SQL += " Where Sale_Value.Bu_ID=" & Bu.ID & " And Sale_Value.CF_ID= " & CF_ID & _
                " And S_Date>='" & Get_SD() & "' And S_Date< '" & Get_ED() & "'"
        SQL += " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL += " And Program_ID=" & Program_ID & " And PS_ID=" & PS_ID
        SQL += " Order By S_Date "
        Return DataControl.DC.GetTable(SQL, True)
    End Function
    Public Sub ShowDetail_Sale_Accu(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = GetDetail_Sale_Accu(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Year-to-date version, grouped by the calendar month of S_Date, giving one row for each month
    ''' that has sales; its sum backs 累计发货数量.
    ''' </summary>
    Public Function GetDetail_Sale_Accu(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim FirstDayOfYe As New DateTime(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL += " DatePart(month,S_Date) As 月份, Sum(Sale_Value.Ac_IO*S_Qty) As 数量 "
        SQL += "  From Sale_Value "
        SQL += " Inner Join Ac_Title On Sale_Value.Ac_Title_ID=Ac_Title.Ac_Title_ID "
        SQL += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL += " Where Sale_Value.Bu_ID=" & Bu.ID & " And Sale_Value.CF_ID= " & CF_ID & _
                " And S_Date>='" & FirstDayOfYe & "' And S_Date< '" & Get_ED() & "'"
        SQL += " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL += " And Program_ID=" & Program_ID & " And PS_ID=" & PS_ID
        SQL += "Group By DatePart(month,S_Date) "
        SQL += " Order By DatePart(month,S_Date) "
        Return DataControl.DC.GetTable(SQL, True)
    End Function
#End Region
#Region "结算数量+金额"
    ''' <summary>
    ''' Detail behind 结算数量 and 金额; unit prices keep up to ten decimals, while quantities and amounts
    ''' keep up to two.
    ''' </summary>
    Public Sub ShowDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = GetDetail_InvoicedQty(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "含税单价", "###,###,###,###,###,##0.##########")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Invoice lines of the report month. It applies the same Bu.ID, date, CI_Type and
    ''' account-title filters as SQL_Invoiced_Qty, narrowed by program and by CII.PS_ID. 含税金额 is
    ''' quantity × (1 + TaxRate) × Price for each line.
    ''' </summary>
    Public Function GetDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL += " Cu_Invoice.CI_Date As 开票日期, CI_No As 发票号码, " & _
               " SV_CII.Qty As 开票数量, (1+ isnull(CII.TaxRate,0))*CII.Price As 含税单价, " & _
               " SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price As 含税金额 "
        SQL += " From Cu_Invoice "
        SQL += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_Cii On Sv_Cii.CII_ID=Cii.Cii_ID "
        SQL += " Inner Join Sale_Value as SV On Sv.Sv_ID=Sv_Cii.Sv_ID "
        SQL += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=sv.Delivery_ID And Account_Delivery.Mass=0 "
        SQL += " Where "
        SQL += " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL += " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Cu_Invoice.CF_ID=" & CF_ID & "And SV.Program_ID=" & Program_ID & " And CII.PS_ID=" & PS_ID
        SQL += " And Not Cu_Invoice.CI_Type=4 "
        SQL += " And Sv.Ac_Title_ID In (2302,2350) "
        Return DataControl.DC.GetTable(SQL, True)
    End Function
#End Region
#Region "结算本月结余"
    Public Sub ShowDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = GetDetail_NotInvoiced(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Hide_Columns_Empty(dgvRDetail, "事业部,客户,SV_ID")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户,SV_ID", False)
    End Sub
    ''' <summary>
    ''' Uses the stored Ye/Mo, the month whose closing balance fills 结算本月结余.
    ''' </summary>
    Public Function GetDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SQL As String = SQL_Not_Invoiced_Qty_Detail(Ye, Mo, CF_ID, Program_ID, PS_ID)
        Return DataControl.DC.GetTable(SQL, True)
    End Function
#End Region
#Region "应收款上月结余"
    Public Sub ShowDetail_NotPayLM(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_NotPayLM(CF_ID)
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Unpaid amount per invoice as of Get_SD, the month start, which is the cut-off SQL_NotPay_Lm
    ''' uses; CheckSum_CF compares the sum of 未支付金额 with 应收款上月结余. An invoice with no payments keeps
    ''' its full amount through isnull, and a fully paid invoice stays listed with 0.
    ''' </summary>
    Public Function GetDetail_NotPayLM(ByVal CF_ID As Integer) As DataTable
        Dim ED As DateTime = Get_SD()
        Dim IV As String = SQL_Invoiced_CI_Until(ED)
        Dim P As String = SQL_Pay_CI_Until(ED)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & "CI_Date As 发票日期, CI_No As 号码, " & _
                            " CI_MoneyPlusTax  As 金额, IV.Invoice - Isnull(P.Pay,0) As 未支付金额, Expect_Pay_Date As 应付日期" & _
                            " From " & _
                            "Cu_Invoice Inner Join" & _
                            "(" & IV & ") AS IV" & _
                            " On IV.CI_ID=Cu_Invoice.CI_ID" & _
                            " Left Join " & _
                            " (" & P & ") As P On P.CI_ID=IV.CI_ID"
        Return DataControl.DC.GetTable(SQL, True)
    End Function
#End Region
#Region "本月结算"
    Public Sub ShowDetail_Invoiced(ByVal CF_ID As Integer, ByVal Program_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced(CF_ID, Program_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Invoices of the report month for the customer whose lines belong to the program, one row per
    ''' invoice. Each row shows the header amount CI_MoneyPlusTax and, as 结算金额, the computed sum of
    ''' its lines with account titles 2302 and 2350.
    ''' </summary>
    Public Function GetDetail_Invoiced(ByVal CF_ID As Integer, ByVal Program_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL += " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额  "
        SQL += " From Cu_Invoice "
        SQL += " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL += " Where "
        SQL += " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL += " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Cu_Invoice.CF_ID = " & CF_ID
        SQL += " And Sale_Value.Program_ID=" & Program_ID
        SQL += " And Sale_Value.Ac_Title_ID in (2302,2350) "
        SQL += " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return DataControl.DC.GetTable(SQL, True)
    End Function
#End Region
#Region "模具费"
    Public Sub ShowDetail_Invoiced_Plus(ByVal CF_ID As Integer, ByVal Program_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced_Plus(CF_ID, Program_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Same per-invoice shape for the account-title group 2300, 2305 and 2349, the lines summed
    ''' into 模具费.
    ''' </summary>
    Public Function GetDetail_Invoiced_Plus(ByVal CF_ID As Integer, ByVal Program_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL += " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额  "
        SQL += " From Cu_Invoice "
        SQL += " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL += " Where "
        SQL += " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL += " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Cu_Invoice.CF_ID = " & CF_ID
        SQL += " And Sale_Value.Program_ID=" & Program_ID
        SQL += " And Sale_Value.Ac_Title_ID in (2300,2305,2349) "
        SQL += " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return DataControl.DC.GetTable(SQL, True)
    End Function
#End Region
#Region "扣款"
    Public Sub ShowDetail_Invoiced_Minus(ByVal CF_ID As Integer, ByVal Program_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced_Minus(CF_ID, Program_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Same per-invoice shape for titles 2351 and 2399, the lines behind 扣款.
    ''' </summary>
    Public Function GetDetail_Invoiced_Minus(ByVal CF_ID As Integer, ByVal Program_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL += " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额," & _
               "Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额 "
        SQL += " From Cu_Invoice "
        SQL += " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL += " Where "
        SQL += " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL += " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Cu_Invoice.CF_ID = " & CF_ID
        SQL += " And Sale_Value.Program_ID=" & Program_ID
        SQL += " And Sale_Value.Ac_Title_ID in (2351,2399) "
        SQL += " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return DataControl.DC.GetTable(SQL, True)
    End Function
#End Region
#Region "转账"
    Public Sub ShowDetail_Cash(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Cash(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Each payment allocation of the report month with Is_Acceptance 0 or null. It uses the same
    ''' distinct payment/invoice pairing as SQL_Pay, so the sum of 金额 corresponds to 转账.
    ''' </summary>
    Public Function GetDetail_Cash(ByVal CF_ID As Integer) As DataTable
        Dim tn As String = ""
        tn += " Select Distinct Cu_Pay.CP_ID, CPI.CI_ID "
        tn += " From Cu_Pay "
        tn += " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        tn += " Inner Join Cu_Invoice On CPI.CI_ID=Cu_Invoice.CI_ID "
        tn += " Inner Join CII On CII.CI_ID=Cu_Invoice.CI_ID "
        tn += " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        tn += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        tn += " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        tn += " Where Cu_Pay.Company_ID=" & Me.iBu.Company.ID & " And Cu_Pay.CF_ID =" & CF_ID & _
             " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "

        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " Pay_Date As 支付日期, CPI.PI_Money As 金额  "
        SQL += " From Cu_Pay "
        SQL += " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL += " Inner Join (" & tn & ") As P_I On CPI.CP_ID=P_I.CP_ID And CPI.CI_ID=P_I.CI_ID "
        SQL += " Where Company_ID=" & Me.iBu.Company.ID & " And CF_ID =" & CF_ID & _
            " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL += " And  isnull(Is_Acceptance,0)=0 "
        Return DataControl.DC.GetTable(SQL, True)
    End Function
#End Region
#Region "承兑"
    Public Sub ShowDetail_Acceptance(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Acceptance(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Allocations flagged as acceptance, with their acceptance number and due date; their 金额 sum
    ''' corresponds to 承兑.
    ''' </summary>
    Public Function GetDetail_Acceptance(ByVal CF_ID As Integer) As DataTable
        Dim tn As String = ""
        tn += " Select Distinct Cu_Pay.CP_ID, CPI.CI_ID "
        tn += " From Cu_Pay "
        tn += " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        tn += " Inner Join Cu_Invoice On CPI.CI_ID=Cu_Invoice.CI_ID "
        tn += " Inner Join CII On CII.CI_ID=Cu_Invoice.CI_ID "
        tn += " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        tn += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        tn += " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        tn += " Where Cu_Pay.Company_ID=" & Me.iBu.Company.ID & " And Cu_Pay.CF_ID =" & CF_ID & _
             " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "

        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " Pay_Date As 支付日期, CPI.PI_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日  "
        SQL += " From Cu_Pay "
        SQL += " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL += " Inner Join (" & tn & ") As P_I On CPI.CP_ID=P_I.CP_ID And CPI.CI_ID=P_I.CI_ID "
        SQL += " Where Company_ID=" & Me.iBu.Company.ID & " And CF_ID =" & CF_ID & _
            " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL += " And  isnull(Is_Acceptance,0)=1 "
        Return DataControl.DC.GetTable(SQL, True)
    End Function
#End Region
#Region "应收款本月结余"
    Public Sub ShowDetail_NotPay(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_NotPay(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Unpaid amount per invoice at Get_ED, the cut-off of SQL_NotPay; this list backs 应收款本月结余.
    ''' </summary>
    Public Function GetDetail_NotPay(ByVal CF_ID As Integer) As DataTable
        Dim ED As DateTime = Get_ED()
        Dim IV As String = SQL_Invoiced_CI_Until(ED)
        Dim P As String = SQL_Pay_CI_Until(ED)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & "CI_Date As 发票日期, CI_No As 号码, " & _
                            " CI_MoneyPlusTax  As 金额, IV.Invoice - Isnull(P.Pay,0) As 未支付金额, Expect_Pay_Date As 应付日期" & _
                            " From " & _
                            "Cu_Invoice Inner Join" & _
                            "(" & IV & ") AS IV" & _
                            " On IV.CI_ID=Cu_Invoice.CI_ID" & _
                            " Left Join " & _
                            " (" & P & ") As P On P.CI_ID=IV.CI_ID"
        Return DataControl.DC.GetTable(SQL, True)
    End Function
#End Region
    ''' <summary>
    ''' Builds the start of a select list. The name from iBu.CC and the facility's Chinese name
    ''' become constant text columns 事业部 and 客户, each passed through Y before being quoted. The
    ''' fragment ends with ', ' so callers can append their own columns directly.
    ''' </summary>
    Public Function Get_CF_CC(ByVal CF_ID As Integer) As String
        Dim CF As New ERP.t_Customer_Facility(CF_ID)
        Return " '" & DataControl.DC.Y(iBu.CC.f_CC_Name) & "' As 事业部, '" & DataControl.DC.Y(CF.f_CF_Chinese_Name) & "' As 客户, "
    End Function
#Region "累计结算数量+结算金额"
    Public Sub ShowDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced_Accu(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Year-to-date invoiced quantity and tax-inclusive amount per calendar month for one program
    ''' and PS_ID; the same list backs both 累计结算数量 and 累计结算金额.
    ''' </summary>
    Public Function GetDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim FirstDayOfYe As New DateTime(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL += " DatePart(Month,CI_Date) As 月份, Sum(SV_CII.Qty) As 开票数量, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 含税金额  "
        SQL += " From Cu_Invoice "
        SQL += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL += " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL += " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL += " Where "
        SQL += " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL += " And Cu_Invoice.CI_Date> = '" & FirstDayOfYe & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        SQL += " And Not Cu_Invoice.CI_Type=4 "
        SQL += " And Sale_Value.Program_ID=" & Program_ID
        SQL += " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL += " Group by DatePart(Month,CI_Date)"
        Return DataControl.DC.GetTable(SQL, True)
    End Function
#End Region
#Region "累计结算金额汇总"
    Public Sub ShowDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced_Value_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Year-to-date tax-inclusive amount per month over all of the customer's invoice lines, with
    ''' no program, PS_ID or account-title limit; it is the detail behind 累计结算金额汇总.
    ''' </summary>
    Public Function GetDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer) As DataTable
        Dim FirstDayOfYe As New DateTime(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL += " DatePart(Month,CI_Date) As 月份, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 含税金额 "
        SQL += " From Cu_Invoice "
        SQL += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL += " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL += " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        SQL += " Where "
        SQL += " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL += " And Cu_Invoice.CI_Date> = '" & FirstDayOfYe & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Cu_Invoice.CF_ID=" & CF_ID
        SQL += " Group by DatePart(Month,CI_Date)"
        Return DataControl.DC.GetTable(SQL, True)
    End Function
#End Region
#Region "累计回款"
    Public Sub ShowDetail_Pay_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Pay_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Year-to-date payment allocations totalled per month of Pay_Date, with the same pairing as
    ''' SQL_Pay_Accu; this list carries no 事业部 or 客户 columns.
    ''' </summary>
    Public Function GetDetail_Pay_Accu(ByVal CF_ID As Integer) As DataTable
        Dim FirstDayOfYe As New DateTime(Ye, 1, 1)
        Dim sCF_ID As String = CF_ID
        Dim tn As String = ""
        tn += " Select Distinct Cu_Pay.CP_ID, CPI.CI_ID "
        tn += " From Cu_Pay "
        tn += " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        tn += " Inner Join Cu_Invoice On CPI.CI_ID=Cu_Invoice.CI_ID "
        tn += " Inner Join CII On CII.CI_ID=Cu_Invoice.CI_ID "
        tn += " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        tn += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        tn += " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        tn += " Where Cu_Pay.Company_ID=" & Me.iBu.Company.ID & " And Cu_Pay.CF_ID In (" & sCF_ID & ") And Pay_Date>='" & FirstDayOfYe & "'" & _
             " And Pay_Date<'" & Get_ED() & "' "

        Dim SQL As String = "Select DatePart(Month,Pay_Date) 月份, Sum(CPI.PI_Money) As 金额  "
        SQL += " From Cu_Pay "
        SQL += " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL += " Inner Join (" & tn & ") As P_I On CPI.CP_ID=P_I.CP_ID And CPI.CI_ID=P_I.CI_ID "
        SQL += " Where Company_ID=" & Me.iBu.Company.ID & " And CF_ID In (" & sCF_ID & ") And Pay_Date>='" & FirstDayOfYe & "'" & _
            " And Pay_Date<'" & Get_ED() & "' "
        SQL += " Group by DatePart(Month,Pay_Date) "
        Return DataControl.DC.GetTable(SQL, True)
    End Function
#End Region

#Region "累计扣款"
    Public Sub ShowDetail_Invoiced_Minus_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced_Minus_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Year-to-date invoices that carry lines with titles 2351 and 2399, one row per invoice; 结算金额
    ''' sums those lines for 累计扣款.
    ''' </summary>
    Public Function GetDetail_Invoiced_Minus_Accu(ByVal CF_ID As Integer) As DataTable
        Dim FirstDayOfYe As New DateTime(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL += " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额,Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额 "
        SQL += " From Cu_Invoice "
        SQL += " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL += " Inner Join Account_Delivery On Sale_Value.Delivery_ID=Account_Delivery.Delivery_ID And Account_Delivery.Mass=0 "
        SQL += " Where "
        SQL += " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL += " And Cu_Invoice.CI_Date> = '" & FirstDayOfYe & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Cu_Invoice.CF_ID = " & CF_ID
        SQL += " And Sale_Value.Ac_Title_ID in (2351,2399) "
        SQL += " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return DataControl.DC.GetTable(SQL, True)

    End Function
#End Region

#End Region
#Region "SetUp-FG--Header"
    ''' <summary>
    ''' Turns the grid's single header row into two: row 0 receives group labels, and row 1 keeps
    ''' the column captions shortened here. Labels are assigned by position, so the grid must hold
    ''' the report table's columns in their declared order.
    ''' </summary>
    Public Sub Exe_SetupColumnHeader()
        ' Only captions change and the column names stay, so every other routine keeps reaching
        ' columns by their original names.
        fgMR.Cols("结算上月结余").Caption = "上月结余"

        fgMR.Cols("结算本月入库").Caption = "本月入库"

        fgMR.Cols("结算数量").Caption = "数量"

        fgMR.Cols("结算本月结余").Caption = "本月结余"

        fgMR.Cols("结余金额").Caption = "客户处结余金额"

        fgMR.Cols("结余金额汇总").Caption = "客户处结余金额汇总"


        fgMR.Cols("应收款上月结余").Caption = "上月结余"

        fgMR.Cols("应收款本月结余").Caption = "本月结余"

        fgMR.Cols("累计发货数量").Caption = "发货数量"

        fgMR.Cols("累计结算数量").Caption = "结算数量"

        fgMR.Cols("累计结算金额").Caption = "结算金额"

        fgMR.Cols("累计结算金额汇总").Caption = "结算汇总"


        fgMR.Cols("累计回款").Caption = "回款"

        fgMR.Cols("累计扣款").Caption = "扣款"

        ' Moving the original header row down to index 1 leaves row 0 free for the group labels
        ' written below.
        fgMR.Rows(0).Move(1)
        ' 34 labels, one for each column the Top 0 schema in Exe_Real_Time_Stat_Sale declares, in
        ' the same order. The eight 本月结算 entries cover 结算上月结余 through 结算本月结余, the seven 应收款
        ' entries cover 应收款上月结余 through 应收款本月结余, and the six 本年累计 entries cover the year-to-date
        ' columns.
        Dim alM1Row As New List(Of String)
        alM1Row.AddRange(New String() {"CF_ID", "客户", "Program_ID", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", _
                                       "客户图号", "版本", "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", _
                                       "本月结算", "本月结算", "本月结算", "客户处结余金额", "客户处结余金额汇总", "应收款", "应收款", "应收款", _
                                       "应收款", "应收款", "应收款", "应收款", "本年累计", "本年累计", _
                                       "本年累计", "本年累计", "本年累计", "本年累计"})

        'Get M1 Row
        For i As Integer = 1 To fgMR.Cols.Count - 1
            ' Column 0 is the row-number column, so grid column i takes label i - 1.
            fgMR(0, i) = alM1Row(i - 1)
        Next

        ' Merging is allowed on both header rows and on all columns, so equal neighbouring header
        ' cells can join. A group label can then span its columns, and where a label equals the
        ' caption beneath it, as with 客户 or 客户处结余金额, the two cells can join vertically.
        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        ''For m1 Row
        fgMR.Rows(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        For j As Integer = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(j).AllowMerging = True
        Next
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "CF_ID", False)

        C1_Common.CCommon.cfg_Set_Col_Merging(fgMR, "CF_ID,客户", True)
        C1_Common.CCommon.cfg_Set_Width(fgMR, "客户", 40)
        C1_Common.CCommon.cfg_AutoSize_Columns(fgMR, "PS_ID,版本", 0)


        ' Every column from 结算上月结余 to the last gets width 65; the identity columns before it keep
        ' the widths set above.
        Dim ColTotalIndex As Integer = fgMR.Cols("结算上月结余").Index

        For i As Integer = ColTotalIndex To fgMR.Cols.Count - 1
            fgMR.Cols(i).Width = 65
        Next

        'Hide Sort Ability
        For i As Integer = 1 To fgMR.Cols.Count - 1
            ' Sorting is turned off from column 1 on, because sorting would move rows out of the
            ' program and customer order that the subtotals and merges depend on.
            fgMR.Cols(i).AllowSorting = False
        Next
    End Sub
#End Region
#Region "Format Data"
    ''' <summary>
    ''' Hides the ID and some descriptive columns, numbers the data rows in column 0 and applies
    ''' number formats. These formats reach only columns whose names appear in the lists.
    ''' </summary>
    Public Sub Exe_Format_Data()
        fgMR.Cols.Frozen = fgMR.Cols("版本").Index
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "Product_ID,No,Program_ID", False)
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "客户图号,名称", False)
        C1_Common.CCommon.cfg_Set_Width(fgMR, "项目", 100)

        For i As Integer = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            ' Numbering counts from the first non-fixed row, so grid row Rows.Fixed shows 1.
            fgMR(i, 0) = i - fgMR.Rows.Fixed + 1
        Next


        ' Amounts get two fixed decimals, quantities up to two and unit prices up to ten, so
        ' 1234.5 shows as 1,234.50 in an amount column and as 1,234.5 in a quantity column.
        C1_Common.CCommon.cfg_Format_Columns(fgMR, "金额,结余金额汇总,应收款上月结余,本月结算," & _
                                               "模具费,扣款,转账,承兑,应收款本月结余," & _
                                               "本月出库金额汇总,累计结算金额,累计结算金额汇总,累计回款,累计扣款", "###,###,###,###,###,##0.00")
        C1_Common.CCommon.cfg_Format_Columns(fgMR, "累计入库,累计出库,累计结算数量", "###,###,###,###,###,##0.##")
        C1_Common.CCommon.cfg_Format_Columns(fgMR, "不变价,单价不含税,单价含税", "###,###,###,###,###,##0.##########")
        C1_Common.CCommon.cfg_AutoSize_Columns(fgMR, "CF_ID,No,版本,PS_ID,编码", 0)
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "不变价,单价含税", False)

    End Sub
    ''' <summary>
    ''' Rebuilds the outline. It clears the old subtotal rows, then, for each enabled flag, adds
    ''' customer totals (level 0, grouped on 客户, suffix 合计) and program subtotals (level 1, grouped
    ''' on 项目, suffix 小计) for the per-row quantity and amount columns. Columns that repeat one
    ''' customer or program figure on every row are left out, because summing them would count that
    ''' figure once per row.
    ''' </summary>
    Public Sub Exe_SubTotal_ByProgram()
        Dim ColCF As Integer = fgMR.Cols("客户").Index
        Dim ColPm As Integer = fgMR.Cols("项目").Index
        ' The outline tree is drawn in the 项目 column, where Exe_Merge_Data later looks for the
        ' subtotal captions.
        fgMR.Tree.Column = ColPm
        ' Removing the existing subtotal rows first keeps repeated refreshes from stacking new
        ' totals on top of old ones.
        fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)

        Dim ColSumBeg As Integer = fgMR.Cols("结算上月结余").Index
        Dim ColSumEnd As Integer = fgMR.Cols("结余金额").Index
        '单价
        For i As Integer = ColSumBeg To ColSumEnd
            Select Case fgMR.Cols(i).Name
                Case "单价含税"
            End Select
        Next
        ' '{0} 合计' puts the group value before the suffix, so the caption reads as the customer
        ' name followed by 合计; the 合计 and 小计 suffixes are what Exe_Merge_Data searches for.
        If SubTotal_CF = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "结算上月结余", "{0} 合计")
        If SubTotal_Program = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "结算上月结余", "{0} 小计")
        If SubTotal_CF = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "结算本月入库", "{0} 合计")
        If SubTotal_Program = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "结算本月入库", "{0} 小计")
        If SubTotal_CF = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "结算数量", "{0} 合计")
        If SubTotal_Program = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "结算数量", "{0} 小计")
        If SubTotal_CF = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "金额", "合计")
        If SubTotal_Program = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "金额", "{0} 小计")
        If SubTotal_CF = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "结算本月结余", "{0} 合计")
        If SubTotal_Program = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "结算本月结余", "{0} 小计")
        If SubTotal_CF = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "结余金额", "{0} 合计")
        If SubTotal_Program = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "结余金额", "{0} 小计")
        If SubTotal_CF = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "累计发货数量")
        If SubTotal_Program = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "累计发货数量")
        If SubTotal_CF = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "累计结算数量")
        If SubTotal_Program = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "累计结算数量")
        If SubTotal_CF = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "累计结算金额")
        If SubTotal_Program = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "累计结算金额")
        ' The minimum CF_ID of each program group writes the customer's CF_ID into that program's
        ' subtotal row, since all rows of a group share it. The CF_ID pairings in Exe_Merge_Data
        ' can then include those rows, which is why CheckSum_CF checks IsNode to leave them out.
        If SubTotal_Program = True Then fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Min, 1, "项目", "CF_ID")
        ' Copies the last customer name seen into following rows whose 客户 cell is empty, such as
        ' subtotal rows, and switches whenever a new non-empty name appears: rows A, blank, blank,
        ' B, blank become A, A, A, B, B.
        Dim CF As String = ""
        For i As Integer = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            If fgMR(i, "客户") <> "" And CF = "" Then CF = fgMR(i, "客户")
            If fgMR(i, "客户") = "" And CF <> "" Then fgMR(i, "客户") = CF
            If fgMR(i, "客户") <> "" And CF <> "" Then If fgMR(i, "客户") <> CF Then CF = fgMR(i, "客户")
        Next
    End Sub
#End Region
#Region "合并单元格--依据SubTotal"
    ''' <summary>
    ''' Does nothing until the grid has a data source. It hides the grid while subtotals and merges
    ''' are rebuilt, so the grid is not redrawn after each Subtotal call, and shows it again
    ''' afterwards. Subtotals must come first, because the merge pass reads their captions.
    ''' </summary>
    Public Sub Exe_Refresh_SubTotal()
        If Not fgReport Is Nothing Then
            If Not fgReport.DataSource Is Nothing Then
                fgReport.Visible = False
                Exe_SubTotal_ByProgram()
                Exe_Merge_Data()
                fgReport.Visible = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Custom merging uses the ranges held in MergedRanges, so the collection is cleared here and
    ''' rebuilt on each call.
    ''' </summary>
    Public Sub Exe_Merge_Data()
        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID")
        C1_Common.CCommon.MergeCol(fgMR, 2, "项目")
        C1_Common.CCommon.MergeCol(fgMR, 2, "客户")
        ' Each column that repeats a figure is paired with the column at whose level it repeats:
        ' customer-wide figures such as 结余金额汇总, the receivable and payment columns and the
        ' year-to-date totals with CF_ID, and the program-level 本月结算, 模具费 and 扣款 with 项目.
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "结余金额汇总")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "应收款上月结余")
        C1_Common.CCommon.MergeCol(fgMR, 2, "项目", "本月结算")
        C1_Common.CCommon.MergeCol(fgMR, 2, "项目", "模具费")
        C1_Common.CCommon.MergeCol(fgMR, 2, "项目", "扣款")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "转账")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "承兑")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "应收款本月结余")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "本月出库金额汇总")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "累计结算金额汇总")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "累计回款")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "累计扣款")

        '合并产品
        Dim xPM As Object
        ' Subtotal rows are recognised by the 小计 or 合计 suffix in their 项目 text. For each one, the
        ' cells from 项目 through 版本 are merged and given that caption, so it spans the identity
        ' columns.
        For i As Integer = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            xPM = fgMR.Rows(i).Item("项目")
            If CStr(xPM).Contains("小计") Then
                Dim rng As C1.Win.C1FlexGrid.CellRange = _
                    fgMR.GetCellRange(i, fgMR.Cols("项目").Index, i, fgMR.Cols("版本").Index)
                rng.Data = xPM
                fgMR.MergedRanges.Add(rng, True)
            End If
            If CStr(xPM).Contains("合计") Then
                Dim rng As C1.Win.C1FlexGrid.CellRange = _
                    fgMR.GetCellRange(i, fgMR.Cols("项目").Index, i, fgMR.Cols("版本").Index)
                rng.Data = xPM
                fgMR.MergedRanges.Add(rng, True)
            End If

        Next

    End Sub
#End Region
#Region "Check-ValueWithDetailSum"
    ''' <summary>
    ''' Recomputes each report cell from its drill-down list and marks mismatches with the
    ''' DetailNotMatch style. A multi-cell selection limits the check to the selected rows;
    ''' otherwise every data row is checked. Progress goes to StatusLabel, which must be set, and
    ''' DoEvents keeps the form responsive and lets CheckReportWithDetailSum_Stop end the loop
    ''' before the next row.
    ''' </summary>
    Public Sub CheckReportWithDetailSum()
        CheckDetailStop = False
        Dim RowBeg As Integer
        Dim RowEnd As Integer
        If fgMR.Selection.r1 <> fgMR.Selection.r2 Or fgMR.Selection.c1 <> fgMR.Selection.c2 Then
            RowBeg = Math.Min(fgMR.Selection.r1, fgMR.Selection.r2)
            RowEnd = Math.Max(fgMR.Selection.r1, fgMR.Selection.r2)
        End If
        ' Both bounds still at 0 means there was no multi-cell selection, or one lying entirely in
        ' row 0, so the whole data range is checked.
        If RowBeg = 0 And RowEnd = 0 Then
            RowBeg = fgMR.Rows.Fixed
            RowEnd = fgMR.Rows.Count - 1
        End If
        Dim Ri As Integer
        ' The bounds are clamped to the data rows, so a selection that includes header rows starts
        ' at the first data row.
        For i As Integer = Math.Max(RowBeg, fgMR.Rows.Fixed) To Math.Min(RowEnd, fgMR.Rows.Count - 1)
            If CheckDetailStop = True Then Exit For
            ' Shows the row number as the user sees it, counting from the first data row.
            StatusLabel.Text = "第" & i - fgMR.Rows.Fixed + 1 & "行"
            Application.DoEvents()
            ' Each call below passes the report column, the public GetDetail_* method that lists
            ' its rows and the detail column to sum. The variant used matches the key the figure
            ' depends on: CF, program and PS_ID (CheckSum); CF and program (CheckSum_CF_Pm); or CF
            ' only (CheckSum_CF).
            Ri = i
            '结算上月结余
            CheckSum(Ri, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
            '结算本月入库
            CheckSum(Ri, "结算本月入库", "GetDetail_Sale", "数量")
            '结算数量
            CheckSum(Ri, "结算数量", "GetDetail_InvoicedQty", "开票数量")
            '金额
            CheckSum(Ri, "金额", "GetDetail_InvoicedQty", "含税金额")
            '结算本月结余
            CheckSum(Ri, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")
            '应收款上月结余
            CheckSum_CF(Ri, "应收款上月结余", "GetDetail_NotPayLM", "未支付金额")
            '本月结算
            CheckSum_CF_Pm(Ri, "本月结算", "GetDetail_Invoiced", "结算金额")
            '模具费
            CheckSum_CF_Pm(Ri, "模具费", "GetDetail_Invoiced_Plus", "结算金额")
            '扣款
            CheckSum_CF_Pm(Ri, "扣款", "GetDetail_Invoiced_Minus", "结算金额")
            '转账
            CheckSum_CF(Ri, "转账", "GetDetail_Cash", "金额")
            '承兑
            CheckSum_CF(Ri, "承兑", "GetDetail_Acceptance", "金额")
            '应收款本月结余
            CheckSum_CF(Ri, "应收款本月结余", "GetDetail_NotPay", "未支付金额")
            '累计发货数量
            CheckSum(Ri, "累计发货数量", "GetDetail_Sale_Accu", "数量")
            '累计结算数量
            CheckSum(Ri, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
            '累计结算金额
            CheckSum(Ri, "累计结算金额", "GetDetail_Invoiced_Accu", "含税金额")
            '累计结算金额汇总
            CheckSum_CF(Ri, "累计结算金额汇总", "GetDetail_Invoiced_Value_Accu", "含税金额")
            '累计回款
            CheckSum_CF(Ri, "累计回款", "GetDetail_Pay_Accu", "金额")
            '累计扣款
            CheckSum_CF(Ri, "累计扣款", "GetDetail_Invoiced_Minus_Accu", "结算金额")
            Application.DoEvents()
        Next
        ' Clears the progress text whether the loop finished or was stopped.
        StatusLabel.Text = ""
    End Sub
    Public Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
    End Sub
    ''' <summary>
    ''' Needs a style named DetailNotMatch to exist in fgMR.Styles.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
        fgMR.SetCellStyle(Ri, Ci, fgMR.Styles("DetailNotMatch"))
    End Sub
    ''' <summary>
    ''' Checks one per-product cell, only on rows that carry a CF_ID, Program_ID and PS_ID, so
    ''' subtotal rows are skipped. An empty or zero cell with an empty detail list counts as a
    ''' match.
    ''' </summary>
    Private Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, _
                         ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = DataControl.DC.Isnull(fgMR(Ri, "CF_ID"), 0)
        Dim Program_ID As Integer = DataControl.DC.Isnull(fgMR(Ri, "Program_ID"), 0)
        Dim PS_ID As Integer = DataControl.DC.Isnull(fgMR(Ri, "PS_ID"), 0)
        If CF_ID <> 0 AndAlso Program_ID <> 0 AndAlso PS_ID <> 0 Then
            Dim HasSpecialCase As Boolean = False
            Dim CiBegin As Integer = fgMR.Cols(ColName).Index
            Dim dt As DataTable
            ' The detail method is found by name, so it must be a public instance method taking
            ' (CF_ID, Program_ID, PS_ID) and returning a DataTable.
            dt = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, Program_ID, PS_ID)
            If (IsDBNull(fgMR(Ri, CiBegin)) = True OrElse fgMR(Ri, CiBegin) = 0) _
            And (dt Is Nothing = True OrElse dt.Rows.Count = 0) Then
                HasSpecialCase = True
                Exit Sub
            End If
            Dim RepValue As Decimal = DataControl.DC.Isnull(fgMR(Ri, CiBegin), 0)
            ' A detail column that sums to DBNull, as on an empty list, is read as 0.
            Dim DetailValue As Decimal = DataControl.DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
            ' The cell and the detail sum must differ by less than 1: 100.4 against 99.6 passes,
            ' while 100 against 98.9 is marked.
            If Math.Abs(RepValue - DetailValue) >= 1 Then
                HasSpecialCase = False
            Else : HasSpecialCase = True : Exit Sub
            End If
            If HasSpecialCase = False Then
                SetDetailSumNotMatchStyle(Ri, CiBegin)
            End If


        End If
    End Sub
    ''' <summary>
    ''' For customer-wide figures. The same value repeats on each row of the customer, so the detail
    ''' query runs once per row; the match rules are those of CheckSum.
    ''' </summary>
    Private Sub CheckSum_CF(ByVal Ri As Integer, ByVal ColName As String, _
                            ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = DataControl.DC.Isnull(fgMR(Ri, "CF_ID"), 0)
        ' Outline nodes are excluded because program subtotal rows carry a CF_ID copied in by
        ' Exe_SubTotal_ByProgram and would otherwise be checked against the customer-wide list.
        If CF_ID <> 0 AndAlso Not fgMR.Rows(Ri).IsNode Then
            Dim HasSpecialCase As Boolean = False
            Dim CiBegin As Integer = fgMR.Cols(ColName).Index
            Dim dt As DataTable
            dt = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)
            If (IsDBNull(fgMR(Ri, CiBegin)) = True OrElse fgMR(Ri, CiBegin) = 0) _
            And (dt Is Nothing = True OrElse dt.Rows.Count = 0) Then
                HasSpecialCase = True
                Exit Sub
            End If
            Dim RepValue As Decimal = DataControl.DC.Isnull(fgMR(Ri, CiBegin), 0)
            Dim DetailValue As Decimal = DataControl.DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
            If Math.Abs(RepValue - DetailValue) >= 1 Then
                HasSpecialCase = False
            Else : HasSpecialCase = True : Exit Sub
            End If
            If HasSpecialCase = False Then
                SetDetailSumNotMatchStyle(Ri, CiBegin)
            End If
        End If
    End Sub
    ''' <summary>
    ''' For program-level figures, on rows with both a CF_ID and a Program_ID. The two-argument
    ''' Exe_Query_By_Func_Name overload is reused, so Program_ID travels in the slot whose parameter
    ''' is named PS_ID and reaches the detail method as its second argument.
    ''' </summary>
    Private Sub CheckSum_CF_Pm(ByVal Ri As Integer, ByVal ColName As String, _
                            ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = DataControl.DC.Isnull(fgMR(Ri, "CF_ID"), 0)
        If CF_ID <> 0 Then
            Dim Program_ID As Integer = DataControl.DC.Isnull(fgMR(Ri, "Program_ID"), 0)
            If Program_ID <> 0 Then
                Dim HasSpecialCase As Boolean = False
                Dim CiBegin As Integer = fgMR.Cols(ColName).Index
                Dim dt As DataTable
                dt = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, Program_ID)
                If (IsDBNull(fgMR(Ri, CiBegin)) = True OrElse fgMR(Ri, CiBegin) = 0) _
                And (dt Is Nothing = True OrElse dt.Rows.Count = 0) Then
                    HasSpecialCase = True
                    Exit Sub
                End If
                Dim RepValue As Decimal = DataControl.DC.Isnull(fgMR(Ri, CiBegin), 0)
                Dim DetailValue As Decimal = DataControl.DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
                If Math.Abs(RepValue - DetailValue) >= 1 Then
                    HasSpecialCase = False
                Else : HasSpecialCase = True : Exit Sub
                End If
                If HasSpecialCase = False Then
                    SetDetailSumNotMatchStyle(Ri, CiBegin)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finds a method by name, ignoring case, among public instance members and invokes it; the
    ''' argument count picks the overload. A result that is not a DataTable comes back as Nothing.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, _
                                            ByVal CF_ID As Integer, _
                                            ByVal Program_ID As Integer, _
                                            ByVal PS_ID As Integer) As DataTable
        Dim ob As Object
        ob = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
        ob = ob.Invoke(Me, New Object() {CF_ID, Program_ID, PS_ID})
        If TypeOf (ob) Is DataTable Then
            Exe_Query_By_Func_Name = CType(ob, DataTable)
        Else : Exe_Query_By_Func_Name = Nothing
        End If
    End Function
    ''' <summary>
    ''' Two-argument form, used for detail methods that take (CF_ID, Program_ID).
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, _
                                           ByVal CF_ID As Integer, _
                                           ByVal PS_ID As Integer) As DataTable
        Dim ob As Object
        ob = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
        ob = ob.Invoke(Me, New Object() {CF_ID, PS_ID})
        If TypeOf (ob) Is DataTable Then
            Exe_Query_By_Func_Name = CType(ob, DataTable)
        Else : Exe_Query_By_Func_Name = Nothing
        End If
    End Function
    ''' <summary>
    ''' One-argument form, used for the customer-wide detail methods.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, _
                                          ByVal CF_ID As Integer) As DataTable
        Dim ob As Object
        ob = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
        ob = ob.Invoke(Me, New Object() {CF_ID})
        If TypeOf (ob) Is DataTable Then
            Exe_Query_By_Func_Name = CType(ob, DataTable)
        Else : Exe_Query_By_Func_Name = Nothing
        End If
    End Function
#End Region
    ''' <summary>
    ''' Marks a 单价含税 cell with the ObsoletePrice style when the grid shows a positive price but the
    ''' current price list gives 0.001 or less for the row's customer, program and PS_ID. The shown
    ''' price then came from the expired-price fallback of Get_PS_Price. Current prices are fetched
    ''' again using the stored Ye/Mo.
    ''' </summary>
    Public Sub MarkObsoletePrice()
        If fgReport.Cols.Contains("单价含税") Then
            Dim dtPrice As DataTable = DataControl.DC.GetTable(SQL_Get_Price, True)
            Dim ColSp As Integer = fgReport.Cols("单价含税").Index
            For i As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1
                Dim PS_ID As Integer = fgReport(i, "PS_ID")
                Dim Program_ID As Integer = fgReport(i, "Program_ID")
                Dim CF_ID As Integer = fgReport(i, "CF_ID")
                ' Only cells with a positive price are tested, so DBNull and zero prices are never
                ' marked.
                If DataControl.DC.Isnull(fgReport(i, ColSp), 0) > 0 Then
                    Dim PriceSp As Decimal = Get_PS_Price(dtPrice, CF_ID, Program_ID, PS_ID)
                    If PriceSp <= 0.001 Then
                        fgMR.SetCellStyle(i, ColSp, "ObsoletePrice")
                    End If
                End If
            Next
        End If
    End Sub
End Class
