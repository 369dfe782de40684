' Builds a one-month sales settlement and receivables report for a single customer facility, and
' drives the C1FlexGrid and DataGridView that display it. Ini_Data sets Bu and CF_ID.
' Exe_Real_Time_Stat_Sale then sets the month, runs SQL built from the shared Bu, CF_ID, Ye and Mo
' fields, and joins the results into one row per program and product version. Once that table is
' bound to fgReport, the grid methods relabel headers, format, subtotal and merge it.
' fgMR_EnterCell routes the current cell to a ShowDetail_ method whose GetDetail_ query lists the
' records behind the number. CheckReportWithDetailSum reruns the same GetDetail_ queries by name
' through reflection and marks cells whose detail sum differs by 1 or more.
Imports C1.Win.C1FlexGrid
Imports C1_Common
Imports DataControl
Imports ERP.ERP_RALDATEC

Public Class SaleReport_Exw_CF
    ''' <summary>
    ''' Business unit for the report. Bu.ID filters the sale and invoice queries and Company.ID
    ''' filters the payment and receivable queries. The SQL builders read it directly, so it must be
    ''' set through Ini_Data or Bu before any query is built.
    ''' </summary>
    Private iBu As ERP.Bu
    ''' <summary>
    ''' The one customer facility the whole report covers. The SQL builders embed it both as a
    ''' filter and as a constant CF_ID column, so every summary table has a CF_ID key that the
    ''' three-key Find_In_Table lookups can match.
    ''' </summary>
    Private CF_ID As Integer
    ''' <summary>
    ''' Grid that every ShowDetail_ method rebinds, and that fgMR_EnterCell clears for columns with
    ''' no detail view. It must be assigned through DgvDetail before any of those methods runs.
    ''' </summary>
    Private dgvRDetail As DataGridView
    ''' <summary>
    ''' Report grid bound to the table from Exe_Real_Time_Stat_Sale. fgReport exposes the same
    ''' object, so the layout, subtotal, merge and check methods all act on one grid.
    ''' </summary>
    Private fgMR As C1FlexGrid
    ''' <summary>
    ''' Cancel flag for CheckReportWithDetailSum. It is reset when a check starts, set by
    ''' CheckReportWithDetailSum_Stop, and read once per row, so a stop takes effect after the
    ''' current row's checks finish.
    ''' </summary>
    Private CheckDetailStop As Boolean = False
    ''' <summary>
    ''' Label that CheckReportWithDetailSum writes the current row number to and clears when it is
    ''' done. It must be assigned before a check runs.
    ''' </summary>
    Public Property StatusLabel() As System.Windows.Forms.ToolStripStatusLabel
		Get
			Return Me._StatusLabel
		End Get
        Set(ByVal Value As ToolStripStatusLabel)
            Me._StatusLabel = Value
        End Set
    End Property : Private _StatusLabel As ToolStripStatusLabel
    Private lbl As Global.C1.Win.C1Ribbon.RibbonLabel
    Public Property Bu() As ERP.Bu
        Get
            Return Me.iBu
        End Get
        Set(ByVal Value As ERP.Bu)
            Me.iBu = Value
        End Set
    End Property
    Public Property fgReport() As C1.Win.C1FlexGrid.C1FlexGrid
        Set(ByVal Value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgMR = Value
        End Set
        Get
            Return fgMR
        End Get
    End Property
    Public Property DgvDetail() As DataGridView
        Set(ByVal Value As DataGridView)
            dgvRDetail = Value
        End Set
        Get
            Return dgvRDetail
        End Get
    End Property
    Public Property ShowCellInfoLabel() As C1.Win.C1Ribbon.RibbonLabel
        Set(ByVal Value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = Value
        End Set
        Get
            Return lbl
        End Get
    End Property
    ''' <summary>
    ''' Sets the shared state the SQL builders read. Exe_Real_Time_Stat_Sale overwrites Ye and Mo
    ''' with its own arguments, so reports and later detail views use the month last passed there,
    ''' not the one set here.
    ''' </summary>
    Public Sub Ini_Data(ByVal _B As ERP.Bu, ByVal _CF_ID As Integer, ByVal _Ye As Integer, ByVal _Mo As Integer)
        Bu = _B

        CF_ID = _CF_ID
        Ye = _Ye
        Mo = _Mo
    End Sub
    ''' <summary>
    ''' Chooses which subtotal levels Exe_SubTotal_ByProgram adds: per customer (合计) and per program
    ''' (小计). Both fields default to True.
    ''' </summary>
    Public Sub Ini_SubTotal(ByVal _CF As Boolean, ByVal _Pm As Boolean)
        SubTotal_CF = _CF
        SubTotal_Program = _Pm
    End Sub
    ''' <summary>
    ''' Report month used by Get_SD and Get_ED, and by the year-to-date queries, which start on the
    ''' first day of Ye. It defaults to the month the object was created in.
    ''' </summary>
    Private Ye As Integer = Year(Today)
    Private Mo As Integer = Month(Today)

    Private _SubTotal_CF As Boolean = True
    Public Property SubTotal_CF() As Boolean
        Get
            Return _SubTotal_CF
        End Get
        Set(ByVal value As Boolean)
            _SubTotal_CF = value
        End Set
    End Property

    Private _SubTotal_Program As Boolean = True
    Public Property SubTotal_Program() As Boolean
        Get
            Return _SubTotal_Program
        End Get
        Set(ByVal value As Boolean)
            _SubTotal_Program = value
        End Set
    End Property
    ''' <summary>
    ''' Builds the report table for CF_ID and the given month. It loads every summary table first,
    ''' then collects each program and version that has a year-to-date shipment, an opening or
    ''' closing uninvoiced balance, or a year-to-date invoice, and fills one row per pair by key
    ''' lookups. If a collected Program_ID cannot be loaded, it shows a message box and returns
    ''' Nothing. With Cal_All_Cols False, Block_Price_Cols blanks the price and money cells of each
    ''' row.
    ''' </summary>
    Public Function Exe_Real_Time_Stat_Sale(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        Ye = _Ye
        Mo = _Mo
        ' Month before the chosen month. The opening uninvoiced balance is that month's closing
        ' balance, computed by SQL_Not_Invoiced_Qty with these values.
        Dim LM_Y As Integer = DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim LM_M As Integer = DC.GetLM_Mo(New Date(Ye, Mo, 1))

        ' Each SQL_ function reads Ye, Mo, CF_ID and Bu at the moment it is called, so the
        ' assignments above must come before these loads.
        Dim dtS As DataTable = DC.GetTable(SQL_Sale, True)                                      'All PS + Program
        Dim dtSLm As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty(LM_Y, LM_M), True)            '未开票数: 这边需要LM_Ye,LM_Mo
        Dim dtI As DataTable = DC.GetTable(SQL_Invoiced_Qty, True)
        Dim dtSNM As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty(Ye, Mo), True)                '(本月结余)未开票数: 这边需要This_Ye,This_Mo
        Dim dtIv As DataTable = DC.GetTable(SQL_Invoiced_Value, True)
        Dim dtP As DataTable = DC.GetTable(SQL_Get_Price, True)                                 '正确的价格: 用Ye,Mo
        Dim dtOldP As DataTable = DC.GetTable(SQL_Get_OldPrice, True)                           '解除合同关系后的最后一个价格,Mo>Ye 
        Dim dtP_BBP As DataTable = DC.GetTable(SQL_Get_Price_BBP, True)                         '2015不变价格
        Dim dtPayNotY As DataTable = DC.GetTable(SQL_NotPay_Lm, True)                           '客户 CF_ID 上个月结余欠款
        Dim dtPay As DataTable = DC.GetTable(SQL_Pay, True)                                     '客户 CF_ID 本月实付欠款汇总
        Dim dtPayNot As DataTable = DC.GetTable(SQL_NotPay, True)                               '客户 CF_ID 本月结余欠款 = 上月结余欠款 + 本月结算 !!! 而不是累计发票金额 - 累计付款金额
        Dim dtSA As DataTable = DC.GetTable(SQL_Sale_Accu, True)                                '累计数
        Dim dtIva As DataTable = DC.GetTable(SQL_Invoiced_Qty_Accu, True)                       '累计数
        Dim dtIvVa As DataTable = DC.GetTable(SQL_Invoiced_Value_Accu, True)                    '累计数
        Dim dtPa As DataTable = DC.GetTable(SQL_Pay_Accu, True)                                 '累计数

        ' Top 0 returns no rows but gives the empty table its columns in this exact order. Literal
        ' 0 makes integer columns, 0.0 decimal columns and '' text columns.
        ' Exe_SetupColumnHeader's band list depends on this column order and count.
        Dim TBL_R As DataTable = DC.GetTable("Select Top 0 0 As CF_ID, '' As 客户, 0 As Program_ID,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本, 0 As 结算上月结余, 0 As 结算本月入库, 0 As 结算数量, 0.0 As 不变价,0.0 As 单价不含税, 0.0 As 单价含税, 0.0 As 金额, 0 As 结算本月结余, 0.0 As 结余金额, 0.0 As 结余金额汇总,0.0 As 应收款上月结余, 0.0 As 本月结算, 0.0 As 模具费, 0.0 As 扣款, 0.0 As 转账, 0.0 as 承兑, 0.0 As 应收款本月结余,0.0 As 累计发货数量, 0.0 As 累计结算数量, 0.0 As 累计结算金额, 0.0 As 累计结算金额汇总, 0.0 As 累计回款, 0.0 As 累计扣款 ", True)
        ' Programs and versions are gathered from the year-to-date shipment table, both balance
        ' tables and the year-to-date invoice table. dtS and dtI need no pass of their own: they
        ' use the same filters as dtSA and dtIva over a period inside the year-to-date one, so
        ' each of their keys also appears there.
        Dim PM_L As List(Of Long) = GetProgramList(dtSA, dtSLm, dtIva, dtSNM)                                                   'Customer's All SaleValue PS Program_ID 包括实收 客户 项目
        Dim PS_L As List(Of Long) = GetPSList(dtSA, dtSLm, dtIva, dtSNM)                                                        'Customer's All SaleValue PS_ID 包括实收  客户 规格型号

        ' Descriptive data for every collected version, limited to products linked to a program of
        ' this customer through Cu_Pm. A product in several of the customer's programs gives
        ' several rows. The Order By sorts them by Program_ID then No, and the loop takes the
        ' first row per PS_ID, so No and the names come from the lowest Program_ID.
        Dim PSVD As DataTable = DC.GetTable("Select Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version " & _
                                            " From PS_Version " & _
                                            " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & _
                                            " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                                            " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " & _
                                            " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " & _
                                            " Where PS_Version.PS_ID In " & DC.SQL_Get_List_For_In(PS_L) & " And Cu_Pm.CF_ID =" & CF_ID & _
                                            " Order By Program.Program_ID, Pm_PD.No ", True)
        ' Lets the UI process pending messages after the long run of queries and before the row
        ' loop starts.
        Application.DoEvents()
        Dim oCF As New ERP.t_Customer_Facility(CF_ID)
        ' Sorting makes program blocks appear in ascending Program_ID order. The per-program
        ' subtotals and merges rely on each program's rows being adjacent.
        PM_L.Sort()
        For Each Program_ID As Long In PM_L
            Dim oP As New ERP.t_Program
            ' A Program_ID found in the data that can no longer be loaded stops the whole report
            ' instead of producing a partial table.
            If oP.IDExistAndFill(Program_ID) = False Then
                MsgBox("该客户(CF_ID=" & CF_ID & ") 数据中存在已经删除的项目Program_ID(" & Program_ID & ")")
                Return Nothing
            End If
            ' Versions for this program come in first-seen order across dtSA, dtSLm, dtIva and
            ' dtSNM. They are not sorted.
            Dim FPS_L As List(Of Long) = Get_Pro_Ps_List(Program_ID, dtSA, dtSLm, dtIva, dtSNM)
            For Each PS_ID As Long In FPS_L
                Dim r As DataRow = TBL_R.NewRow '                       ' Value Form Matrix
                Dim drPSV As DataRow = DC.Find_In_Table_First_Row(PSVD, "PS_ID", PS_ID)
                ' A version with no PSVD row gets no report row at all. This happens, for example,
                ' when its product is not linked to this customer through Cu_Pm.
                If drPSV IsNot Nothing Then
                    r("CF_ID") = CF_ID
                    r("客户") = oCF.f_CF_Chinese_Name
                    r("Program_ID") = oP.IDValue
                    r("项目") = oP.f_Program_Name
                    r("No") = DC.Isnull(drPSV("No"), 0)
                    r("Product_ID") = drPSV("Product_ID")
                    r("PS_ID") = PS_ID
                    r("名称") = drPSV("Product_Chinese_Name")
                    r("编码") = drPSV("Abb")
                    r("客户图号") = drPSV("Product_PartNo")
                    r("版本") = drPSV("PS_Version")
                    '----------------------
                    Dim bbp As Decimal = DC.Isnull(DC.Find_In_Table(dtP_BBP, "PS_ID", PS_ID, "BBP"), 0)
                    r("不变价") = bbp
                    ' The price in force at the start of the month is tried first, then an expired
                    ' price. A result of 0 leaves the cell empty rather than showing zero.
                    Dim Price As Decimal = Get_PS_Price(dtP, dtOldP, CF_ID, Program_ID, PS_ID)
                    If Price <> 0 Then r("单价含税") = Price
                    Dim PriceNoTax As Decimal = Get_PS_Price_NoTax(dtP, dtOldP, CF_ID, Program_ID, PS_ID)
                    If PriceNoTax <> 0 Then r("单价不含税") = PriceNoTax
                    '00 Stat for Mo
                    r("结算上月结余") = DC.Find_In_Table(dtSLm, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "Qty")
                    r("结算本月入库") = DC.Find_In_Table(dtS, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "Qty")
                    r("结算数量") = DC.Find_In_Table(dtI, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "InvoicedQty")
                    r("金额") = DC.Find_In_Table(dtIv, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "InvoicedValue")
                    r("结算本月结余") = DC.Find_In_Table(dtSNM, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "Qty")
                    ' Value of the customer's closing uninvoiced stock at the tax-included price.
                    ' For example, 120 units at 3.5 give 420, and a null balance counts as 0.
                    ' Format rounds to at most two decimals, and the text is stored into the
                    ' decimal column.
                    r("结余金额") = Format(DC.Isnull(r("结算本月结余"), 0) * Price, "###,###,###,###,###,##0.##")     ' 客户处实物结余价值
                    ' Gives the same value on every row of this customer and is recomputed for
                    ' each row. Exe_Merge_Data later merges it by CF_ID.
                    r("结余金额汇总") = Cal_Invoiced_Value_Not_Pay(CF_ID, dtSNM, dtP, dtOldP)
                    '------------------------------------
                    '-- 客户 CF_ID 上个月结余欠款
                    r("应收款上月结余") = DC.Find_In_Table(dtPayNotY, "CF_ID", New Object() {CF_ID}, "LeftPay")
                    ' Program-level sums over dtIv. Every version row of the program shows the
                    ' same total, which Exe_Merge_Data merges by 项目.
                    r("本月结算") = DC.Find_In_Table_Compute(dtIv, "CF_ID,Program_ID", New Object() {CF_ID, Program_ID}, "Sum(InvoicedValue)")
                    r("模具费") = DC.Find_In_Table_Compute(dtIv, "CF_ID,Program_ID", New Object() {CF_ID, Program_ID}, "Sum(InvoicedPlusValue)")
                    r("扣款") = DC.Find_In_Table_Compute(dtIv, "CF_ID,Program_ID", New Object() {CF_ID, Program_ID}, "Sum(InvoicedMinusValue)")
                    ' Customer-level payment figures from SQL_Pay. 转账 holds non-acceptance money
                    ' and 承兑 holds acceptance money.
                    r("转账") = DC.Find_In_Table(dtPay, "CF_ID", New Object() {CF_ID}, "Cash")
                    r("承兑") = DC.Find_In_Table(dtPay, "CF_ID", New Object() {CF_ID}, "Acceptance")
                    r("应收款本月结余") = DC.Find_In_Table(dtPayNot, "CF_ID", New Object() {CF_ID}, "LeftPay")
                    r("累计发货数量") = DC.Find_In_Table(dtSA, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "Qty")
                    r("累计结算数量") = DC.Find_In_Table(dtIva, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "InvoicedQty")
                    r("累计结算金额") = DC.Find_In_Table(dtIvVa, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "InvoicedValue")
                    ' Sums InvoicedValueTotal over every program and version group of the
                    ' customer, so all titles are included. 累计结算金额 above holds only the version's
                    ' own InvoicedValue.
                    r("累计结算金额汇总") = DC.Find_In_Table_Compute(dtIvVa, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedValueTotal)")
                    r("累计回款") = DC.Find_In_Table(dtPa, "CF_ID", New Object() {CF_ID}, "Pay")
                    ' Year-to-date InvoicedMinusValue summed over every group of the customer, not
                    ' just this program.
                    r("累计扣款") = DC.Find_In_Table_Compute(dtIvVa, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedMinusValue)")
                    '------------------------------------
                    TBL_R.Rows.Add(r)

                    ' Runs after Rows.Add, so the row already belongs to TBL_R and
                    ' Block_Price_Cols can check its Table.Columns.
                    Block_Price_Cols(r, Cal_All_Cols)
                End If
            Next
        Next
        DC.CleanZero(TBL_R, "单价含税,,结算本月入库,结余金额,本月出库金额")           ' Clean All ZERO
        Return TBL_R
    End Function
    ''' <summary>
    ''' Blanks the price and money columns so the row shows quantities only. The stock and outbound
    ''' value columns are blanked only when the row's table has them; the others must exist.
    ''' </summary>
    Public Shared Sub Block_Price_Cols(ByVal dr As DataRow, Optional ByVal Cal_All_Col As Boolean = True)
        ' With the default True the row is left unchanged.
        If Cal_All_Col = False Then
            dr("单价含税") = DBNull.Value
            If dr.Table.Columns.Contains("库存金额(90%)") Then dr("库存金额(90%)") = DBNull.Value
            If dr.Table.Columns.Contains("库存金额汇总") Then dr("库存金额汇总") = DBNull.Value
            dr("金额") = DBNull.Value
            dr("结余金额") = DBNull.Value
            dr("结余金额汇总") = DBNull.Value
            If dr.Table.Columns.Contains("本月出库金额") Then dr("本月出库金额") = DBNull.Value
        End If
    End Sub
    ''' <summary>
    ''' Price lookup with no fallback: returns 0 when the key is missing or the price is null.
    ''' MarkObsoletePrice uses it to test whether a price is currently in force.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Return DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "批量含税价"), 0)
    End Function
    ''' <summary>
    ''' Tax-included price with fallback. If the price in force at the start of the month is null,
    ''' missing or within 0.0001 of zero, the expired price from dtOldPrice is used, and if that is
    ''' also absent the result is 0. For example, no current row plus an expired price of 12.5
    ''' returns 12.5.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Dim Price As Decimal = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "批量含税价"), 0)
        If Math.Abs(Price) < 0.0001 Then
            Price = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "批量含税价"), 0)
        End If
        Return Price
    End Function
    ''' <summary>
    ''' Same fallback rule as Get_PS_Price, applied to the tax-excluded price. The two price cells
    ''' can therefore come from different sources when only one of the current prices is zero.
    ''' </summary>
    Private Function Get_PS_Price_NoTax(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Dim PriceNotax As Decimal = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "批量不含税价"), 0)
        If Math.Abs(PriceNotax) < 0.0001 Then
            PriceNotax = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "批量不含税价"), 0)
        End If
        Return PriceNotax
    End Function
    ''' <summary>
    ''' Sums quantity times the tax-included price over every closing-balance row of the customer,
    ''' across all programs and versions. For example, 100 units at 2 plus 50 units at 4 give 400. A
    ''' row with no price adds 0.
    ''' </summary>
    Private Function Cal_Invoiced_Value_Not_Pay(ByVal CF_ID As Integer, ByVal dtNotInvoice As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        '-- Cal 结余金额汇总, 计算客户处实物结余价值不是客户拖欠的未付款
        Dim drs As DataRow() = dtNotInvoice.Select("CF_ID=" & CF_ID)
        Cal_Invoiced_Value_Not_Pay = 0
        For i As Integer = 0 To drs.Length - 1
            Dim Program_ID As Long = drs(i)("Program_ID")
            Dim PS_ID As Long = drs(i)("PS_ID")
            Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, Program_ID, PS_ID)
            Dim M As Decimal = drs(i)("Qty") * Price
            Cal_Invoiced_Value_Not_Pay = Cal_Invoiced_Value_Not_Pay + M
        Next
        ' Format rounds the sum to at most two decimals, and the text is converted back to the
        ' Decimal return type.
        Return Format(Cal_Invoiced_Value_Not_Pay, "###,###,###,###,###,##0.##")
    End Function
    ''' <summary>
    ''' Collects distinct CF_IDs from the given tables, then rereads them from Customer_Facility so
    ''' the list is ordered by Customer_ID and then CF_ID. IDs that are not in Customer_Facility
    ''' drop out.
    ''' </summary>
    Private Function GetCFList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim l As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim d As DataTable = dt(i)
            For nrow As Integer = 0 To d.Rows.Count - 1
                Dim CF_ID As Integer = d.Rows(nrow).Item("CF_ID")
                If l.Contains(CF_ID) = False Then
                    l.Add(CF_ID)
                End If
            Next
        Next

        l = DC.Column_To_ListOfLong(DC.GetTable("Select CF_ID From Customer_Facility Where CF_ID In " & DC.SQL_Get_List_For_In(l) & " Order By Customer_ID,CF_ID ", True), "CF_ID")
        Return l
    End Function
    ''' <summary>
    ''' Returns distinct Program_IDs from all given tables in first-seen order. Each List.Contains
    ''' call is a linear scan.
    ''' </summary>
    Private Function GetProgramList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim l As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim d As DataTable = dt(i)
            For nrow As Integer = 0 To d.Rows.Count - 1
                Dim Program_ID As Integer = d.Rows(nrow).Item("Program_ID")
                If l.Contains(Program_ID) = False Then
                    l.Add(Program_ID)
                End If
            Next
        Next

        Return l
    End Function
    ''' <summary>
    ''' Returns distinct PS_IDs from all given tables in first-seen order, regardless of program.
    ''' </summary>
    Private Function GetPSList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim l As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim d As DataTable = dt(i)
            For nrow As Integer = 0 To d.Rows.Count - 1
                Dim PS_ID As Integer = d.Rows(nrow).Item("PS_ID")
                If l.Contains(PS_ID) = False Then
                    l.Add(PS_ID)
                End If
            Next
        Next

        Return l
    End Function
    ''' <summary>
    ''' Collects the customer's PS_IDs from the tables, then has the database order them by
    ''' CF_PM_NO, Program_ID and No. The left joins can return one row per program link, so Distinct
    ''' removes repeated PS_IDs. IDs without a PS_Version row joined to a Product drop out.
    ''' </summary>
    Private Function GetCF_PSList(ByVal CF_ID As Integer, ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim l As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim d As DataTable = dt(i)
            Dim drs As DataRow() = d.Select("CF_ID=" & CF_ID)
            For nrow As Integer = 0 To drs.Length - 1
                Dim PS_ID As Integer = drs(nrow).Item("PS_ID")
                If l.Contains(PS_ID) = False Then
                    l.Add(PS_ID)
                End If
            Next
        Next
        l = DC.Column_To_ListOfLong(DC.GetTable("Select PS_Version.PS_ID From PS_Version " & _
                                                " Inner Join Product On PS_Version.Product_ID=Product.Product_ID " & _
                                                " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                                                " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID & _
                                                " Where PS_Version.PS_ID In " & DC.SQL_Get_List_For_In(l) & _
                                                " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "PS_ID").Distinct().ToList()
        Return l
    End Function
    ''' <summary>
    ''' Returns the versions of one program for this object's CF_ID field, which is not a parameter.
    ''' They come from the rows with that CF_ID and Program_ID in every given table, in first-seen
    ''' order.
    ''' </summary>
    Private Function Get_Pro_Ps_List(ByVal Pro As Long, ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim l As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim d As DataTable = dt(i)
            Dim drs As DataRow() = d.Select("CF_ID=" & CF_ID & " And Program_ID=" & Pro)
            For nrow As Integer = 0 To drs.Length - 1
                Dim PS_ID As Integer = drs(nrow).Item("PS_ID")
                If l.Contains(PS_ID) = False Then
                    l.Add(PS_ID)
                End If
            Next
        Next
        Return l
    End Function
#Region "Global Date"
    ''' <summary>
    ''' Get_SD and Get_ED bound the month as a half-open range. Get_SD is the first day of the month
    ''' and Get_ED the first day of the next month; queries use &gt;= start and &lt; end, so the
    ''' whole last day is included. For month 12, DateAdd rolls Get_ED into month 1 of the next
    ''' year.
    ''' </summary>
    Private Function Get_SD() As Date          'StartDate
        Dim d As New Date(Ye, Mo, 1)
        Return d
    End Function
    ''' <summary>
    ''' Overload for any given month. Its parameters hide the Ye and Mo fields.
    ''' </summary>
    Private Function Get_SD(ByVal Ye As Integer, ByVal Mo As Integer) As Date          'StartDate
        Dim d As New Date(Ye, Mo, 1)
        Return d
    End Function
    Private Function Get_ED() As Date          'EndDate
        Dim d As New Date(Ye, Mo, 1)
        d = DateAdd(DateInterval.Month, 1, d)
        Return d
    End Function
    Private Function Get_ED(ByVal Ye As Integer, ByVal Mo As Integer) As Date          'EndDate
        Dim d As New Date(Ye, Mo, 1)
        d = DateAdd(DateInterval.Month, 1, d)
        Return d
    End Function
#End Region
#Region "SQL"
    ''' <summary>
    ''' Shipped quantity of the month per program and version, summed as Ac_IO times S_Qty, so a row
    ''' with a negative Ac_IO reduces the total. CF_ID is added as a constant because the query
    ''' groups only by Program_ID and PS_ID.
    ''' </summary>
    Private Function SQL_Sale()
        Dim SQL As String
        SQL = " Select " & CF_ID & " As CF_ID, Program_ID, PS_ID,"
        SQL = SQL & " Sum(Ac_IO*S_Qty) As Qty "
        SQL = SQL & " " & " From Sale_Value "
        ' Dates are joined into the SQL as text in the current culture's format, so the database
        ' must be able to read that format.
        SQL = SQL & " Where Sale_Value.Bu_ID=" & Bu.ID & " And Sale_Value.CF_ID= " & CF_ID & " And S_Date>='" & Get_SD() & "' And S_Date< '" & Get_ED() & "'"
        SQL = SQL & " And Sale_Value.Ac_Title_ID In (2302,2350) And Sale_Value.PS_ID>0 "
        SQL = SQL & " Group By Program_ID,PS_ID " & vbNewLine

        Return SQL
    End Function
    ''' <summary>
    ''' Same query as SQL_Sale, but from the first day of Ye to the end of the chosen month.
    ''' </summary>
    Private Function SQL_Sale_Accu()
        Dim Start_Date As Date = New Date(Ye, 1, 1)
        Dim SQL As String
        SQL = " Select " & CF_ID & " As CF_ID,Program_ID, PS_ID,"
        SQL = SQL & " Sum(Ac_IO*S_Qty) As Qty "
        SQL = SQL & " " & " From Sale_Value "
        SQL = SQL & " Where  Sale_Value.Bu_ID=" & Bu.ID & " And Sale_Value.CF_ID= " & CF_ID & " And S_Date>='" & Start_Date & "' And S_Date< '" & Get_ED() & "'"
        SQL = SQL & " And Sale_Value.Ac_Title_ID In (2302,2350)  And Sale_Value.PS_ID>0 "
        SQL = SQL & " Group By  Program_ID,PS_ID " & vbNewLine

        Return SQL
    End Function
    ''' <summary>
    ''' Quantities invoiced this month, taken from the SV_CII rows that link invoice lines to sale
    ''' records and limited to titles 2302 and 2350. Invoices of CI_Type 4 are left out, and Having
    ''' drops groups that net to zero.
    ''' </summary>
    Private Function SQL_Invoiced_Qty()
        Dim SQL As String = "Select "
        SQL = SQL & " " & CF_ID & " As CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID, "
        SQL = SQL & "Sum(SV_CII.Qty) As InvoicedQty "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & Bu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Not Cu_Invoice.CI_Type=4 "
        SQL = SQL & " And Sale_Value.Ac_Title_ID In (2302,2350) And Sale_Value.PS_ID>0 "
        SQL = SQL & " And Cu_Invoice.CF_ID=" & CF_ID
        SQL = SQL & " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        SQL = SQL & " Having Sum(SV_CII.Qty)<>0  "
        Return SQL
    End Function
    ''' <summary>
    ''' Invoiced values this month, split by the title of the linked sale record. Titles 2302 and
    ''' 2350 go to InvoicedValue, 2300, 2305 and 2349 to InvoicedPlusValue, and 2351 and 2399 to
    ''' InvoicedMinusValue. Each amount is link quantity × (1 + tax rate) × line price, for example
    ''' 10 × 1.13 × 50 = 565, and a null tax rate counts as 0. InvoicedValueTotal instead sums the
    ''' stored SV_CII.Money.
    ''' </summary>
    Private Function SQL_Invoiced_Value()
        Dim SQL As String = "Select "
        SQL = SQL & " " & CF_ID & " As CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID, "
        SQL = SQL & "   Sum(Case When Sale_Value.Ac_Title_ID In (2302,2350) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price  Else 0 End) As InvoicedValue,  "
        SQL = SQL & "   Sum(Case When Sale_Value.Ac_Title_ID In (2300,2305,2349) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedPlusValue,  "
        SQL = SQL & "   Sum(Case When Sale_Value.Ac_Title_ID In (2351,2399) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedMinusValue, "
        SQL = SQL & "   Sum(SV_CII.Money) As InvoicedValueTotal "       '总开票金额
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & Bu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Not Cu_Invoice.CI_Type=4 "
        ' There is no title filter here, so a group whose sale records carry only plus or minus
        ' titles still appears, with InvoicedValue 0.
        SQL = SQL & " And Sale_Value.PS_ID>0 "
        SQL = SQL & " And Cu_Invoice.CF_ID=" & CF_ID
        SQL = SQL & " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Year-to-date invoiced quantity, from the first day of Ye to the end of the month, with the
    ''' same filters as SQL_Invoiced_Qty.
    ''' </summary>
    Private Function SQL_Invoiced_Qty_Accu() As String
        Dim Start_Date As Date = New Date(Ye, 1, 1)
        Dim SQL As String = "Select "
        SQL = SQL & " " & CF_ID & " As CF_ID,  Sale_Value.Program_ID, Sale_Value.PS_ID,"
        SQL = SQL & " Sum(SV_CII.Qty) As InvoicedQty "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & Bu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" & Start_Date & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Not Cu_Invoice.CI_Type=4 "
        SQL = SQL & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL = SQL & " And Sale_Value.PS_ID>0 "
        SQL = SQL & " And Cu_Invoice.CF_ID=" & CF_ID
        SQL = SQL & " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        SQL = SQL & " Having Sum(SV_CII.Qty)<>0 "
        Return SQL
    End Function
    ''' <summary>
    ''' Year-to-date invoiced values. Only the InvoicedValue CASE tests CI_Type, so the plus and
    ''' minus columns include invoices of every type.
    ''' </summary>
    Private Function SQL_Invoiced_Value_Accu()
        Dim Start_Date As Date = New Date(Ye, 1, 1)
        Dim SQL As String = "Select "
        SQL = SQL & " " & CF_ID & " As CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID, "
        SQL = SQL & "   Sum(Case When Sale_Value.Ac_Title_ID In (2302,2350) And Not Cu_Invoice.CI_Type=4 Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedValue,  "
        SQL = SQL & "   Sum(Case When Sale_Value.Ac_Title_ID In (2300,2305,2349) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedPlusValue,  "
        SQL = SQL & "   Sum(Case When Sale_Value.Ac_Title_ID In (2351,2399) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedMinusValue, "
        ' Total over all titles and products, summed per CF_ID into 累计结算金额汇总. This total keeps
        ' CI_Type 4 invoices, as does GetDetail_Invoiced_Value_Accu, which the detail check
        ' compares it with.
        SQL = SQL & "   Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As InvoicedValueTotal "    '总开票金额
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & Bu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" & Start_Date & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Sale_Value.PS_ID>0 "
        SQL = SQL & " And Cu_Invoice.CF_ID=" & CF_ID
        SQL = SQL & " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Uninvoiced quantity per version at the end of month Y/M. It takes everything shipped from a
    ''' fixed start date to that month end, minus everything invoiced against those shipments on
    ''' invoices dated before the same month end. For example, 500 shipped and 320 invoiced leave
    ''' 180, and a version left at 0 is dropped by the final Where. It is called with last month for
    ''' the opening balance and with this month for the closing one.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty(ByVal Y As Integer, ByVal M As Integer) As String
        '-- GetDetail_NotInvoicedLM 同步 本页没实现汇总的数值
        Dim SD As Date = Get_SD(Y, M)       'Last month starting date
        Dim ED As Date = Get_ED(Y, M)       'Last month ending date
        Dim SQL_Qty As String = "Select "
        SQL_Qty = SQL_Qty & "Sale_Value.CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID, Sum(S_Qty*Ac_IO) As SV_Qty "
        SQL_Qty = SQL_Qty & " From Sale_Value "
        SQL_Qty = SQL_Qty & " Where "
        SQL_Qty = SQL_Qty & " Sale_Value.Bu_ID=" & Bu.ID
        SQL_Qty = SQL_Qty & " And Sale_Value.CF_ID=" & CF_ID
        SQL_Qty = SQL_Qty & " And S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        ' Shipment rows dated before a second fixed date are left out when S_Invoice is 0.
        SQL_Qty = SQL_Qty & " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_Qty = SQL_Qty & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Qty = SQL_Qty & " And Sale_Value.PS_ID>0 "
        SQL_Qty = SQL_Qty & " Group By Sale_Value.CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID "

        ' The invoiced side counts invoices of every CI_Type. It repeats the shipment filters of
        ' SQL_Qty, so only invoicing against counted shipments is subtracted.
        Dim SQL_Invoiced_Qty As String = " Select "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & CF_ID & " As CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " From Sale_Value "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Where Sale_Value.CF_ID=" & CF_ID
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " And Sale_Value.Bu_ID=" & Bu.ID
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " And S_Date>='2014-1-1' And Sale_Value.S_Date <'" & ED & "' "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " And Sale_Value.PS_ID>0 "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Group By Sale_Value.CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID "

        ' Left join, so a version with shipments but no invoices keeps its full quantity; isnull
        ' turns the missing invoiced sum into 0. A version with invoices but no qualifying
        ' shipments does not appear.
        Dim SQL_Join As String = "Select SV.Cf_ID,Sv.Program_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty "
        SQL_Join = SQL_Join & " From (" & SQL_Qty & ") As SV "
        SQL_Join = SQL_Join & " Left Join (" & SQL_Invoiced_Qty & ") As Invoiced "
        SQL_Join = SQL_Join & " On SV.CF_ID=Invoiced.CF_ID And Sv.Program_ID = Invoiced.Program_ID  And Sv.PS_ID = Invoiced.PS_ID  "
        SQL_Join = SQL_Join & " Where Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0)<>0 "
        Return SQL_Join
    End Function
    ''' <summary>
    ''' Prices in force on the first day of the month, from cu_pr and cu_pr_his combined with union
    ''' all. The tax-excluded price is Price as stored when ContractPriceIncludeTax is 0, otherwise
    ''' Price / (1 + TaxRate), so 113 at rate 0.13 gives 100. Rows whose bulk and sample
    ''' tax-included prices are both zero or null are skipped.
    ''' </summary>
    Private Function SQL_Get_Price() As String
        Dim SQLa As String
        SQLa = "Select CU_PR.CF_ID,Cu_Pr.Program_ID, Cu_PR.PS_ID,Case When ContractPriceIncludeTax=0 Then Price Else Price/(1+isnull(TaxRate,0)) End As 批量不含税价, PricePlusTax As 批量含税价, Case When ContractPriceIncludeTax=0 Then SamplePrice Else SamplePrice/(1+isnull(TaxRate,0)) End As 样品不含税价, SamplePricePlusTax As 样品含税价 " & _
                "From cu_pr " & _
                "  Where  '" & Get_SD() & "' >= cu_pr.EffectiveDate And '" & Get_SD() & "' < ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(SamplePricePlusTax,0)<>0) "
        Dim SQLb As String
        SQLb = "Select CF_ID, Program_ID, PS_ID,Case When ContractPriceIncludeTax=0 Then Price Else Price/(1+isnull(TaxRate,0)) End As 批量不含税价, PricePlusTax As 批量含税价, Case When ContractPriceIncludeTax=0 Then SamplePrice Else SamplePrice/(1+isnull(TaxRate,0)) End As 样品不含税价, SamplePricePlusTax As 样品含税价 " & _
            "From cu_pr_his " & _
            "  Where '" & Get_SD() & "' >= EffectiveDate And '" & Get_SD() & "' < ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(SamplePricePlusTax,0)<>0) "

        Return SQLa & " union all " & SQLb
    End Function
    ''' <summary>
    ''' Prices in cu_pr that expired on or before the first day of the month, used by Get_PS_Price
    ''' as its fallback. The history table is not searched, and several expired rows can match one
    ''' key.
    ''' </summary>
    Private Function SQL_Get_OldPrice() As String
        Dim SQL As String = "Select CU_PR.CF_ID, Cu_Pr.Program_ID, Cu_PR.PS_ID,Case When ContractPriceIncludeTax=0 Then Price Else Price/(1+isnull(TaxRate,0)) End As 批量不含税价, PricePlusTax As 批量含税价, Case When ContractPriceIncludeTax=0 Then SamplePrice Else SamplePrice/(1+isnull(TaxRate,0)) End As 样品不含税价, SamplePricePlusTax As 样品含税价 " & _
            "From cu_pr " & _
            "  Where  '" & Get_SD() & "' >= ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(SamplePricePlusTax,0)<>0) "
        Return SQL
    End Function
    ''' <summary>
    ''' Constant price per version for the company given by RALDATEC.ID, not for the report's Bu.
    ''' </summary>
    Private Function SQL_Get_Price_BBP() As String
        Return "Select PS_ID, BBP From Product_BBP Where Company_ID=" & RALDATEC.ID
    End Function
    ''' <summary>
    ''' Opening receivable per customer before the chosen month: total tax-included invoice amount
    ''' minus total payments, both dated before the month's first day. The query is not limited to
    ''' CF_ID; the caller picks out the CF_ID row.
    ''' </summary>
    Private Function SQL_NotPay_Lm() As String
        '客户期初 CF_ID 欠款
        Dim SD As Date = Get_SD()           'Start Month's Start Date

        Dim SQL As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        SQL = SQL & " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CI_Date<'" & SD & "' "
        SQL = SQL & " Group By Cu_Invoice.CF_ID "

        ' Payments recorded under this company.
        Dim SQL_Pay As String = "Select CF_ID, Sum(Pay_Money) As Pay From Cu_Pay "
        SQL_Pay = SQL_Pay & " Where Company_ID=" & iBu.Company.ID & " And Pay_Date<'" & SD & "' "
        SQL_Pay = SQL_Pay & " Group By CF_ID "

        ' Payments recorded under another company but linked through CU_Pay_Invoice to this
        ' company's invoices are also credited. Distinct stops a payment linked to several
        ' invoices from being counted once per invoice.
        Dim SQL_J As String = "Select Distinct  Cu_Pay.CP_ID From CU_Pay "
        SQL_J = SQL_J & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_J = SQL_J & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_J = SQL_J & " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_J = SQL_J & " And CU_Pay.Company_ID<>" & iBu.Company.ID

        Dim SQL_Pay2 As String = "Select CF_ID, Sum(Pay_Money) As Pay "
        SQL_Pay2 = SQL_Pay2 & " From Cu_Pay "
        SQL_Pay2 = SQL_Pay2 & " Inner Join (" & SQL_J & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SQL_Pay2 = SQL_Pay2 & " Where  Pay_Date<'" & SD & "' "
        SQL_Pay2 = SQL_Pay2 & " Group By CF_ID "

        ' Union All followed by a regroup, so a customer with both kinds of payment gets one
        ' summed Pay.
        Dim SQLPay As String = "Select CF_ID, Sum(Pay) As Pay " & _
                            " From ((" & SQL_Pay & ") " & _
                            " Union All " & _
                            " (" & SQL_Pay2 & ")) As PPlus " & _
                            " Group By CF_ID "
        ' The full outer join keeps customers that appear on only one side. Invoices of 10000 and
        ' payments of 7500 give 2500. Payments with no invoices give a negative balance, and
        ' invoices with no payments give the full amount.
        Dim SQL3 As String = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From " & _
                            "(" & SQL & ") As IV " & _
                            " Full Outer Join (" & SQLPay & ") As P On IV.CF_ID=P.CF_ID "
        Return SQL3
    End Function
    ''' <summary>
    ''' Closing receivable at the end of the chosen month, for this CF_ID only. It subtracts
    ''' payments dated before Get_ED from invoices dated before Get_ED, using the same two payment
    ''' sources and full outer join as SQL_NotPay_Lm.
    ''' </summary>
    Private Function SQL_NotPay() As String
        '  CF_ID 结余欠款 XXXXXXX这个是错的,是上月结余欠款 + 本月结算!!! 不是累计加减)累计发票金额 - (累计付款金额) 客户欠款
        Dim CF_ID As Integer = Me.CF_ID
        Dim ED As Date = Get_ED()           'Start Month's END Date
        Dim SQL As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        SQL = SQL & " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID In (" & CF_ID & ") And CI_Date<'" & ED & "' "
        SQL = SQL & " Group By Cu_Invoice.CF_ID "

        Dim SQL_Pay As String = "Select CF_ID, Sum(Pay_Money) As Pay From Cu_Pay "
        SQL_Pay = SQL_Pay & " Where Company_ID=" & iBu.Company.ID & " And CF_ID In (" & CF_ID & ") And Pay_Date<'" & ED & "' "
        SQL_Pay = SQL_Pay & " Group By CF_ID "

        Dim SQL_J As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        SQL_J = SQL_J & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_J = SQL_J & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_J = SQL_J & " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_J = SQL_J & " And CU_Pay.Company_ID<>" & iBu.Company.ID
        Dim SQL_Pay2 As String = "Select CF_ID, Sum(Pay_Money) As Pay "
        SQL_Pay2 = SQL_Pay2 & " From Cu_Pay "
        SQL_Pay2 = SQL_Pay2 & " Inner Join (" & SQL_J & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SQL_Pay2 = SQL_Pay2 & " Where CF_ID In (" & CF_ID & ") And Pay_Date<'" & ED & "' "
        SQL_Pay2 = SQL_Pay2 & " Group By CF_ID "

        Dim SQL_PayPlus As String = "Select CF_ID, Sum(Pay) As Pay " & _
                            " From ((" & SQL_Pay & ") " & _
                            " Union All " & _
                            " (" & SQL_Pay2 & ")) As PPlus " & _
                            " Group By CF_ID "

        Dim SQL3 As String = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From " & _
                            "(" & SQL & ") As IV " & _
                            " Full Outer Join (" & SQL_PayPlus & ") As P On IV.CF_ID=P.CF_ID "
        Return SQL3
    End Function
    ''' <summary>
    ''' This month's payments for CF_ID from both payment sources. Each is split into Cash
    ''' (Is_Acceptance null or 0) and Acceptance (Is_Acceptance 1), so a payment with any other
    ''' Is_Acceptance value counts in Pay but in neither split.
    ''' </summary>
    Private Function SQL_Pay() As String
        ' Hides the field with a text copy for the In clause.
        Dim CF_ID As String = Me.CF_ID
        Dim SQL_Pay1 As String = "Select CF_ID, Sum(Pay_Money) As Pay, "
        SQL_Pay1 = SQL_Pay1 & " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, "
        SQL_Pay1 = SQL_Pay1 & " Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance "
        SQL_Pay1 = SQL_Pay1 & " From Cu_Pay "
        SQL_Pay1 = SQL_Pay1 & " Where Company_ID=" & iBu.Company.ID & " And CF_ID In (" & CF_ID & ") And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay1 = SQL_Pay1 & " Group By CF_ID "

        Dim SQL_J As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        SQL_J = SQL_J & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_J = SQL_J & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_J = SQL_J & " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_J = SQL_J & " And CU_Pay.Company_ID<>" & iBu.Company.ID

        Dim SQL_Pay2 As String = "Select CF_ID, Sum(Pay_Money) As Pay, "
        SQL_Pay2 = SQL_Pay2 & " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, "
        SQL_Pay2 = SQL_Pay2 & " Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance "
        SQL_Pay2 = SQL_Pay2 & " From Cu_Pay "
        SQL_Pay2 = SQL_Pay2 & " Inner Join (" & SQL_J & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SQL_Pay2 = SQL_Pay2 & " Where CF_ID In (" & CF_ID & ") And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay2 = SQL_Pay2 & " Group By CF_ID "

        Dim SQL_Pay_Plus As String = "Select CF_ID, Sum(Pay) As Pay, Sum(Cash) As Cash, Sum(Acceptance) As Acceptance " & _
                            " From ((" & SQL_Pay1 & ") " & _
                            " Union All " & _
                            " (" & SQL_Pay2 & ")) As PPlus " & _
                            " Group By CF_ID "
        Return SQL_Pay_Plus
    End Function
    ''' <summary>
    ''' Year-to-date version of SQL_Pay, from the first day of Ye up to Get_ED.
    ''' </summary>
    Private Function SQL_Pay_Accu() As String
        Dim Start_Date As Date = New Date(Ye, 1, 1)
        Dim CF_ID As String = Me.CF_ID
        Dim SQL_Pay As String = "Select CF_ID, Sum(Pay_Money) As Pay, "
        SQL_Pay = SQL_Pay & " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, "
        SQL_Pay = SQL_Pay & " Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance "
        SQL_Pay = SQL_Pay & " From Cu_Pay "
        SQL_Pay = SQL_Pay & " Where Company_ID=" & iBu.Company.ID & " And CF_ID In (" & CF_ID & ") And Pay_Date>='" & Start_Date & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay = SQL_Pay & " Group By CF_ID "

        Dim SQL_J As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        SQL_J = SQL_J & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_J = SQL_J & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_J = SQL_J & " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_J = SQL_J & " And CU_Pay.Company_ID<>" & iBu.Company.ID
        Dim SQL_Pay2 As String = "Select CF_ID, Sum(Pay_Money) As Pay, "
        SQL_Pay2 = SQL_Pay2 & " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, "
        SQL_Pay2 = SQL_Pay2 & " Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance "
        SQL_Pay2 = SQL_Pay2 & " From Cu_Pay "
        SQL_Pay2 = SQL_Pay2 & " Inner Join (" & SQL_J & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SQL_Pay2 = SQL_Pay2 & " Where CF_ID In (" & CF_ID & ") And Pay_Date>='" & Start_Date & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay2 = SQL_Pay2 & " Group By CF_ID "
        Dim SQL_Pay_Plus As String = "Select CF_ID, Sum(Pay) As Pay, Sum(Cash) As Cash, Sum(Acceptance) As Acceptance " & _
                            " From ((" & SQL_Pay & ") " & _
                            " Union All " & _
                            " (" & SQL_Pay2 & ")) As PPlus " & _
                            " Group By CF_ID "
        Return SQL_Pay_Plus
    End Function
#End Region
    ''' <summary>
    ''' Calls a public instance method chosen by name, ignoring case, with two Integer arguments in
    ''' order. The target must take exactly two parameters. A name that matches no public instance
    ''' method makes GetMethod return Nothing, and the Invoke call then fails.
    ''' </summary>
    Public Sub ShowDetail(ByVal ShowDetailSubName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Me.GetType().GetMethod(ShowDetailSubName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID, PS_ID})
    End Sub
    ''' <summary>
    ''' Routes the current cell to the detail view for its column. It does nothing for column 0,
    ''' fixed rows, an unbound grid, or a row whose CF_ID or PS_ID is null or 0, which excludes rows
    ''' without a version.
    ''' </summary>
    Public Sub fgMR_EnterCell()
        If fgMR Is Nothing Then Return
        If (fgMR.Col <= 0) Or (fgMR.Row < fgMR.Rows.Fixed) Then 'Not a detail cell
            Exit Sub
        End If
        If fgMR.DataSource Is Nothing Then Exit Sub
        If fgMR.Rows.Count <= fgMR.Row Then Exit Sub
        If Not fgMR.Cols.Contains("CF_ID") Then Exit Sub
        If IsDBNull(fgMR.Item(fgMR.Row, "CF_ID")) Then Exit Sub
        If fgMR.Item(fgMR.Row, "CF_ID") = 0 Then Exit Sub
        If IsDBNull(fgMR.Item(fgMR.Row, "PS_ID")) Then Exit Sub
        If fgMR.Item(fgMR.Row, "PS_ID") = 0 Then Exit Sub
        Dim _CF_ID As Integer = fgMR.Item(fgMR.Row, "CF_ID")
        Dim _Program_ID As Integer = fgMR.Item(fgMR.Row, "Program_ID")
        Dim _PS_ID As Integer = fgMR.Item(fgMR.Row, "PS_ID")
        ' Dispatch uses the column's Name, which Exe_SetupColumnHeader keeps while changing
        ' captions. Version columns open per-version detail, program sums open per-program detail,
        ' and customer totals open per-customer detail.
        Select Case fgMR.Cols.Item(fgMR.Col).Name
            Case "结算上月结余"
                ShowDetail_NotInvoicedLm(_CF_ID, _Program_ID, _PS_ID)
            Case "结算本月入库"
                ShowDetail_Sale(_CF_ID, _Program_ID, _PS_ID)
            Case "结算数量", "金额"
                ShowDetail_InvoicedQty(_CF_ID, _Program_ID, _PS_ID)
            Case "结算本月结余"
                ShowDetail_NotInvoiced(_CF_ID, _Program_ID, _PS_ID)
            Case "应收款上月结余"
                ShowDetail_NotPayLM(_CF_ID)
            Case "本月结算"
                ShowDetail_Invoiced(_CF_ID, _Program_ID)
            Case "模具费"
                ShowDetail_Invoiced_Plus(_CF_ID, _Program_ID)
            Case "扣款"
                ShowDetail_Invoiced_Minus(_CF_ID, _Program_ID)
            Case "转账"
                ShowDetail_Cash(_CF_ID)
            Case "承兑"
                ShowDetail_Acceptance(_CF_ID)
            Case "应收款本月结余"
                ShowDetail_NotPay(_CF_ID)
            Case "累计发货数量"
                ShowDetail_Sale_Accu(_CF_ID, _Program_ID, _PS_ID)
            Case "累计结算数量", "累计结算金额"
                ShowDetail_Invoiced_Accu(_CF_ID, _Program_ID, _PS_ID)
            Case "累计结算金额汇总"
                ShowDetail_Invoiced_Value_Accu(_CF_ID)
            Case "累计回款"
                ShowDetail_Pay_Accu(_CF_ID)
            Case "累计扣款"
                ShowDetail_Invoiced_Minus_Accu(_CF_ID)
            Case Else
                ' Columns with no detail view clear the detail grid.
                dgvRDetail.DataSource = Nothing
        End Select

    End Sub
    ''' <summary>
    ''' The ShowDetail_ methods share one pattern. Each loads its GetDetail_ table, sets DataSource
    ''' to Nothing before rebinding so the previous columns are dropped, applies number formats, and
    ''' makes the column-hiding call for 事业部 and 客户.
    ''' </summary>
    Public Sub ShowDetail_NotInvoicedLm(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable
        dt = GetDetail_NotInvoicedLM(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "原数量,已开票数,未开票数,本月开票数", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Detail behind 结算上月结余: the balance records of the month before Ye/Mo. Their 未开票数 sum is what
    ''' CheckSum compares with the report cell.
    ''' </summary>
    Public Function GetDetail_NotInvoicedLM(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        '上月结余
        Dim LM_Y As Integer = DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim LM_M As Integer = DC.GetLM_Mo(New Date(Ye, Mo, 1))
        Dim SQL As String = SQL_Not_Invoiced_Qty_Detail_LM(LM_Y, LM_M, CF_ID, Program_ID, PS_ID)
        Return DC.GetTable(SQL, True)
    End Function
    ''' <summary>
    ''' Lists each shipment record of one version with its original quantity, the quantity invoiced
    ''' before the end of month Y/M, and the rest, keeping only records whose rest is nonzero. It
    ''' also lists the following month's invoices against each record, showing how last month's
    ''' balance was invoiced.
    ''' </summary>
    Public Function SQL_Not_Invoiced_Qty_Detail_LM(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As String
        '-- GetDetail_NotInvoicedLM 本月的releation
        Dim SD As Date = Get_SD(Y, M)       'Last month starting date
        Dim ED As Date = Get_ED(Y, M)       'Last month ending date

        ' TY/TM is the month after Y/M, which is the report month when the call comes from
        ' GetDetail_NotInvoicedLM.
        Dim TY As Integer = DC.GetNM_Ye(Y, M)
        Dim TM As Integer = DC.GetNM_Mo(Y, M)
        Dim TSD As Date = Get_SD(TY, TM)       ' This Month starting date
        Dim TED As Date = Get_ED(TY, TM)       ' This Month ending date

        Dim s As String = "Select "
        s = s & " Cu_Invoice.CI_No, SV_CII.SV_ID, SV_CII.Qty "
        s = s & " From Cu_Invoice "
        s = s & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        s = s & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        s = s & " Where "
        s = s & " Cu_Invoice.CI_Date> = '" & TSD & "' And Cu_Invoice.CI_Date< '" & TED & "' "
        s = s & " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        s = s & " And Not Cu_Invoice.CI_Type=4 "
        '-- Group CI_No
        Dim sCI As String = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        sCI = sCI & "stuff((Select ',' + CI_No From (" & s & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') From (" & s & ") As a "
        sCI = sCI & " Group By a.SV_ID "
        '-- Group CI_No
        Dim SQL_Invoiced_Qty As String = " Select "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " From Sale_Value "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Where "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Sale_Value.S_Date <'" & ED & "' "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " And S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Group By Sale_Value.SV_ID "

        Dim sR As String = "Select " & Get_CF_CC(CF_ID) & " S_Date As 日期, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数, "
        sR = sR & " n.CI_No As 本月开票号, n.Qty As 本月开票数 "
        sR = sR & " From Sale_Value "
        sR = sR & " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        sR = sR & " Left Join (" & SQL_Invoiced_Qty & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        sR = sR & " Left Join (" & sCI & ") As n On Sale_Value.SV_ID=n.SV_ID "
        sR = sR & " Where "
        sR = sR & " Sale_Value.Bu_ID=" & Bu.ID & " And S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        sR = sR & " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        sR = sR & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        sR = sR & " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID

        ' Drops fully invoiced records, matching the <>0 filter in SQL_Not_Invoiced_Qty.
        sR = sR & " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        Return sR
    End Function
    ''' <summary>
    ''' Closing-balance detail for month Y/M, one row per shipment record, with every invoice linked
    ''' to the record listed. sR picks records with some invoicing and a nonzero rest. sCI gathers
    ''' all non-type-4 invoice links of those records without a date limit, and sCI2 concatenates
    ''' them. sR2 is the returned query, and its left joins keep records that were never invoiced.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty_Detail(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As String
        '-- GetDetail_NotInvoiced
        Dim SD As Date = Get_SD(Y, M)       'Last month starting date
        Dim ED As Date = Get_ED(Y, M)       'Last month ending date

        Dim SQL_Invoiced_Qty As String = " Select "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " From Sale_Value "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Where "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & "  S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_Invoiced_Qty = SQL_Invoiced_Qty & " Group By Sale_Value.SV_ID "
        Dim sR As String = "Select "
        sR = sR & " Sale_Value.SV_ID, S_Date As 日期,  Ac_Title.Ac_Title As 科目,"
        sR = sR & " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        sR = sR & " From Sale_Value "
        sR = sR & " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        sR = sR & " Inner Join (" & SQL_Invoiced_Qty & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        sR = sR & " Where "
        sR = sR & " Sale_Value.Bu_ID=" & Bu.ID & " And S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        sR = sR & " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        sR = sR & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        sR = sR & " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        sR = sR & " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        Dim sCI As String = "Select "
        sCI = sCI & " Cu_Invoice.CI_No,Cu_Invoice.CI_Date,  SV_CII.SV_ID, SV_CII.Qty "
        sCI = sCI & " From Cu_Invoice "
        sCI = sCI & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        sCI = sCI & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        sCI = sCI & " Inner Join (" & sR & ") As sl on sl.SV_ID=SV_CII.SV_ID "
        sCI = sCI & " Where "
        sCI = sCI & "  Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        sCI = sCI & " And Not Cu_Invoice.CI_Type=4 "
        '--一个SV可能对应多次开票
        Dim sCI2 As String = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        ' Each item is the invoice number, a space and the invoice date in CONVERT style 111
        ' (year/month/day). STUFF removes the leading comma.
        sCI2 = sCI2 & "stuff((Select ',' + CI_No+' '+ CONVERT(varchar(100), CI_Date,111) From (" & sCI & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') From (" & sCI & ") As a "
        sCI2 = sCI2 & " Group By a.SV_ID "

        Dim sR2 As String = "Select " & Get_CF_CC(CF_ID) & " Sale_Value.SV_ID, S_Date As 日期, Ac_Title.Ac_Title As 科目,"
        sR2 = sR2 & " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, n.CI_No As 发票号, "
        sR2 = sR2 & " Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        sR2 = sR2 & " From Sale_Value "
        sR2 = sR2 & " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        sR2 = sR2 & " Left Join (" & SQL_Invoiced_Qty & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        sR2 = sR2 & " Left Join (" & sCI2 & ") As n on N.SV_ID=Sale_Value.SV_ID "
        sR2 = sR2 & " Where "
        sR2 = sR2 & " S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        sR2 = sR2 & " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        sR2 = sR2 & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        sR2 = sR2 & " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        sR2 = sR2 & " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "
        Return sR2
    End Function
    Public Sub ShowDetail_Sale(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = GetDetail_Sale(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Shipment records of the month for one version, in date order. Each 数量 is Ac_IO × S_Qty, the
    ''' same expression SQL_Sale sums for 结算本月入库.
    ''' </summary>
    Public Function GetDetail_Sale(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " Sale_Value.S_Date As 日期, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*S_Qty As 数量 "
        SQL = SQL & " " & " From Sale_Value "
        SQL = SQL & " Inner Join Ac_Title On Sale_Value.Ac_Title_ID=Ac_Title.Ac_Title_ID "
        SQL = SQL & " Where Sale_Value.Bu_ID=" & Bu.ID & " And CF_ID= " & CF_ID & " And S_Date>='" & Get_SD() & "' And S_Date< '" & Get_ED() & "'"
        SQL = SQL & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL = SQL & " And Program_ID=" & Program_ID & " And PS_ID=" & PS_ID
        SQL = SQL & " Order By S_Date "
        Return DC.GetTable(SQL, True)
    End Function
    Public Sub ShowDetail_Sale_Accu(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable = GetDetail_Sale_Accu(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Year-to-date shipments summed per calendar month number and ordered by month. The total over
    ''' all months is what CheckSum compares with 累计发货数量.
    ''' </summary>
    Public Function GetDetail_Sale_Accu(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim Start_Date As Date = New Date(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " DatePart(month,S_Date) As 月份, Sum(Sale_Value.Ac_IO*S_Qty) As 数量 "
        SQL = SQL & " " & " From Sale_Value "
        SQL = SQL & " Inner Join Ac_Title On Sale_Value.Ac_Title_ID=Ac_Title.Ac_Title_ID "
        SQL = SQL & " Where Sale_Value.Bu_ID=" & Bu.ID & " And CF_ID= " & CF_ID & " And S_Date>='" & Start_Date & "' And S_Date< '" & Get_ED() & "'"
        SQL = SQL & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL = SQL & " And Program_ID=" & Program_ID & " And PS_ID=" & PS_ID
        SQL = SQL & "Group By DatePart(month,S_Date) "
        SQL = SQL & " Order By DatePart(month,S_Date) "
        Return DC.GetTable(SQL, True)
    End Function
    Public Sub ShowDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable
        dt = GetDetail_InvoicedQty(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "开票数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Format_Columns(DgvDetail, "含税单价", "###,###,###,###,###,##0.##########")
        DataControl.AA.DV_Format_Columns(DgvDetail, "含税金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' One row per invoice link of the month for one version, with the tax-included unit price and
    ''' amount. 开票数量 is checked against 结算数量 and 含税金额 against 金额. The version is filtered through
    ''' CII.PS_ID and the program through the linked sale record.
    ''' </summary>
    Public Function GetDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " Cu_Invoice.CI_Date As 开票日期, CI_No As 发票号码, " & _
            " SV_CII.Qty As 开票数量, (1+ isnull(CII.TaxRate,0))*CII.Price As 含税单价, " & _
            " SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price As 含税金额 "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_Cii On Sv_Cii.CII_ID=Cii.Cii_ID "
        SQL = SQL & " Inner Join Sale_Value as SV On Sv.Sv_ID=Sv_Cii.Sv_ID "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Cu_Invoice.CF_ID=" & CF_ID & "And SV.Program_ID=" & Program_ID & " And CII.PS_ID=" & PS_ID
        SQL = SQL & " And Not Cu_Invoice.CI_Type=4 "
        SQL = SQL & " And Sv.Ac_Title_ID In (2302,2350) "
        Return DC.GetTable(SQL, True)
    End Function
    Public Sub ShowDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable
        dt = GetDetail_NotInvoiced(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Hide_Columns_Empty(DgvDetail, "事业部,客户,SV_ID")
        DataControl.AA.DV_Format_Columns(DgvDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户,SV_ID", False)
    End Sub
    ''' <summary>
    ''' Closing-balance detail for the report month itself, built by SQL_Not_Invoiced_Qty_Detail.
    ''' </summary>
    Public Function GetDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SQL As String = SQL_Not_Invoiced_Qty_Detail(Ye, Mo, CF_ID, Program_ID, PS_ID)
        Return DC.GetTable(SQL, True)
    End Function
    Public Sub ShowDetail_NotPayLM(ByVal CF_ID As Integer)
        '-- 客户往年欠款
        Dim dt As DataTable = GetDetail_NotPayLM(CF_ID)
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Per-invoice view of the opening receivable. It lists the company's invoices to the customer
    ''' dated before the month, each reduced by amounts linked to it in Cu_Pay_Invoice from payments
    ''' dated before the month. An invoice of 5000 with 3000 linked shows 2000, and fully covered
    ''' invoices are left out. It is checked against 应收款上月结余, which subtracts total payments rather
    ''' than linked amounts.
    ''' </summary>
    Public Function GetDetail_NotPayLM(ByVal CF_ID As Integer) As DataTable
        Dim SD As Date = Get_SD() 'Start Month's Start Date

        Dim SQL_PayX As String = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        SQL_PayX = SQL_PayX & " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        SQL_PayX = SQL_PayX & " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        SQL_PayX = SQL_PayX & " Where Cu_Invoice.CF_ID=" & CF_ID
        SQL_PayX = SQL_PayX & " And Cu_Pay.Pay_Date<'" & SD & "' "
        SQL_PayX = SQL_PayX & " Group By Cu_Pay_Invoice.CI_ID "

        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & "CI_Date As 发票日期, CI_No As 号码,  CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额 From Cu_Invoice "
        SQL = SQL & " Left Join (" & SQL_PayX & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        SQL = SQL & " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & SD & "' "
        SQL = SQL & " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "

        Return DC.GetTable(SQL, True)
    End Function
    Public Sub ShowDetail_Invoiced(ByVal CF_ID As Integer, ByVal Program_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced(CF_ID, Program_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' One row per invoice of the month that has links to this program's records on titles 2302 and
    ''' 2350. 金额 is the whole invoice amount and 结算金额 only the part from those links; 结算金额 is what
    ''' the check sums against 本月结算. Grouping by CI_ID keeps apart invoices that share a number.
    ''' </summary>
    Public Function GetDetail_Invoiced(ByVal CF_ID As Integer, ByVal Program_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额, " & _
                            "Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额  "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Cu_Invoice.CF_ID = " & CF_ID
        SQL = SQL & " And Sale_Value.Program_ID=" & Program_ID
        SQL = SQL & " And Sale_Value.Ac_Title_ID in (2302,2350) "
        SQL = SQL & " And Not Cu_Invoice.CI_Type=4 "
        SQL = SQL & " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return DC.GetTable(SQL, True)
    End Function
    Public Sub ShowDetail_Invoiced_Plus(ByVal CF_ID As Integer, ByVal Program_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced_Plus(CF_ID, Program_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Same shape as GetDetail_Invoiced, for titles 2300, 2305 and 2349. This query has no CI_Type
    ''' condition.
    ''' </summary>
    Public Function GetDetail_Invoiced_Plus(ByVal CF_ID As Integer, ByVal Program_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额, " & _
                            "Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额  "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Cu_Invoice.CF_ID = " & CF_ID
        SQL = SQL & " And Sale_Value.Program_ID=" & Program_ID
        SQL = SQL & " And Sale_Value.Ac_Title_ID in (2300,2305,2349) "
        SQL = SQL & " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return DC.GetTable(SQL, True)
    End Function
    Public Sub ShowDetail_Invoiced_Minus(ByVal CF_ID As Integer, ByVal Program_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced_Minus(CF_ID, Program_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Same shape as GetDetail_Invoiced, for titles 2351 and 2399. This query has no CI_Type
    ''' condition.
    ''' </summary>
    Public Function GetDetail_Invoiced_Minus(ByVal CF_ID As Integer, ByVal Program_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额," & _
                            "Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额 "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Cu_Invoice.CF_ID = " & CF_ID
        SQL = SQL & " And Sale_Value.Program_ID=" & Program_ID
        SQL = SQL & " And Sale_Value.Ac_Title_ID in (2351,2399) "
        SQL = SQL & " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return DC.GetTable(SQL, True)
    End Function
    Public Sub ShowDetail_Cash(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Cash(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' This month's non-acceptance payments as individual rows. Union All adds those recorded under
    ''' this company to those recorded under another company but linked to this company's invoices,
    ''' so the rows sum to 转账.
    ''' </summary>
    Public Function GetDetail_Cash(ByVal CF_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额 "
        SQL = SQL & " From Cu_Pay "
        SQL = SQL & " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL = SQL & " And  isnull(Is_Acceptance,0)=0 "

        Dim SQL_J As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        SQL_J = SQL_J & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_J = SQL_J & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_J = SQL_J & " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_J = SQL_J & " And CU_Pay.Company_ID<>" & iBu.Company.ID
        SQL_J = SQL_J & " And CU_Pay.CF_ID=" & CF_ID

        Dim SQLp As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额 "
        SQLp = SQLp & " From Cu_Pay "
        SQLp = SQLp & " Inner Join (" & SQL_J & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SQLp = SQLp & " Where Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQLp = SQLp & " And  isnull(Is_Acceptance,0)=0 "

        Return DC.GetTable(SQL & " Union All " & SQLp, True)
    End Function
    Public Sub ShowDetail_Acceptance(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Acceptance(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' This month's acceptance payments from the same two sources as GetDetail_Cash, with the
    ''' acceptance number and due date. The rows sum to 承兑.
    ''' </summary>
    Public Function GetDetail_Acceptance(ByVal CF_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        SQL = SQL & " From Cu_Pay "
        SQL = SQL & " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL = SQL & " And  isnull(Is_Acceptance,0)=1 "

        Dim SQL_J As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        SQL_J = SQL_J & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_J = SQL_J & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_J = SQL_J & " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_J = SQL_J & " And CU_Pay.Company_ID<>" & iBu.Company.ID
        SQL_J = SQL_J & " And CU_Pay.CF_ID=" & CF_ID

        Dim SQLp As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        SQLp = SQLp & " From Cu_Pay "
        SQLp = SQLp & " Inner Join (" & SQL_J & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SQLp = SQLp & " Where Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQLp = SQLp & " And  isnull(Is_Acceptance,0)=1 "

        Return DC.GetTable(SQL & " Union All " & SQLp, True)
    End Function
    Public Sub ShowDetail_NotPay(ByVal CF_ID As Integer)
        '截止本月结余欠款, CF_ID 客户
        Dim dt As DataTable = GetDetail_NotPay(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Same as GetDetail_NotPayLM with the cutoff moved to the end of the month, and it also shows
    ''' Expect_Pay_Date.
    ''' </summary>
    Public Function GetDetail_NotPay(ByVal CF_ID As Integer) As DataTable
        Dim ED As Date = Get_ED()

        Dim SQL_PayX As String = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        SQL_PayX = SQL_PayX & " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        SQL_PayX = SQL_PayX & " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        SQL_PayX = SQL_PayX & " Where Cu_Invoice.CF_ID=" & CF_ID
        SQL_PayX = SQL_PayX & " And Cu_Pay.Pay_Date<'" & ED & "' "
        SQL_PayX = SQL_PayX & " Group By Cu_Pay_Invoice.CI_ID "

        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & "CI_Date As 发票日期, CI_No As 号码,  CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额, Expect_Pay_Date As 应付日期 From Cu_Invoice "
        SQL = SQL & " Left Join (" & SQL_PayX & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        SQL = SQL & " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & ED & "' "
        SQL = SQL & " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "

        Return DC.GetTable(SQL, True)
    End Function
    ''' <summary>
    ''' Returns the start of a select list: two constant text columns holding the business unit's CC
    ''' name and the customer's Chinese name. It ends with a comma so the caller can append more
    ''' columns. Each call loads the customer again.
    ''' </summary>
    Public Function Get_CF_CC(ByVal CF_ID As Integer) As String
        Dim cf As New ERP.t_Customer_Facility(CF_ID)
        Return " '" & DC.Y(iBu.CC.f_CC_Name) & "' As 事业部, '" & DC.Y(cf.f_CF_Chinese_Name) & "' As 客户, "
    End Function
    Public Sub ShowDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim dt As DataTable
        dt = GetDetail_Invoiced_Accu(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "开票数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Format_Columns(DgvDetail, "含税金额", "###,###,###,###,###,##0.00")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Year-to-date invoiced quantity and value per month number for one program and version,
    ''' counting non-type-4 invoices on titles 2302 and 2350. It is checked against 累计结算数量 and
    ''' 累计结算金额.
    ''' </summary>
    Public Function GetDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim Start_Date As Date = New Date(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " DatePart(Month,CI_Date) As 月份, Sum(SV_CII.Qty) As 开票数量, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 含税金额  "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" & Start_Date & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        SQL = SQL & " And Not Cu_Invoice.CI_Type=4 "
        SQL = SQL & " And Sale_Value.Program_ID=" & Program_ID
        SQL = SQL & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL = SQL & " Group by DatePart(Month,CI_Date)"
        Return DC.GetTable(SQL, True)
    End Function
    Public Sub ShowDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable
        dt = GetDetail_Invoiced_Value_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "含税金额", "###,###,###,###,###,##0.00")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Year-to-date invoiced value of the whole customer per month number, over every title. This
    ''' is the detail behind 累计结算金额汇总.
    ''' </summary>
    Public Function GetDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer) As DataTable
        Dim Start_Date As Date = New Date(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " DatePart(Month,CI_Date) As 月份, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 含税金额 "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" & Start_Date & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Cu_Invoice.CF_ID=" & CF_ID
        SQL = SQL & " Group by DatePart(Month,CI_Date)"
        Return DC.GetTable(SQL, True)
    End Function
    Public Sub ShowDetail_Pay_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Pay_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Year-to-date payments by month from both payment sources. Each part groups by month and the
    ''' outer query adds them again by month. For example, 1000 of own payments and 200 of
    ''' other-company payments in month 3 give one row of 1200.
    ''' </summary>
    Public Function GetDetail_Pay_Accu(ByVal CF_ID As Integer) As DataTable
        Dim Start_Date As Date = New Date(Ye, 1, 1)
        Dim SQL_Pay As String = "Select DatePart(Month,Pay_Date) As 月份, Sum(Pay_Money) As 金额"
        SQL_Pay = SQL_Pay & " From Cu_Pay "
        SQL_Pay = SQL_Pay & " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Start_Date & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay = SQL_Pay & "  Group by DatePart(Month,Pay_Date)"

        Dim SQL_J As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        SQL_J = SQL_J & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_J = SQL_J & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_J = SQL_J & " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_J = SQL_J & " And CU_Pay.Company_ID<>" & iBu.Company.ID
        SQL_J = SQL_J & " And CU_Pay.CF_ID=" & CF_ID

        Dim SQL_Pay2 As String = "Select DatePart(Month,Pay_Date) As 月份, Sum(Pay_Money) As 金额 "
        SQL_Pay2 = SQL_Pay2 & " From Cu_Pay "
        SQL_Pay2 = SQL_Pay2 & " Inner Join (" & SQL_J & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SQL_Pay2 = SQL_Pay2 & " Where Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Start_Date & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay2 = SQL_Pay2 & "  Group by DatePart(Month,Pay_Date)"
        Return DC.GetTable("Select " & Get_CF_CC(CF_ID) & "月份, Sum(金额) As 金额 From (" & SQL_Pay & " Union All " & SQL_Pay2 & ") As Ux Group By 月份 Order By 月份 ", True)
    End Function
    Public Sub ShowDetail_Invoiced_Minus_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced_Minus_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部,客户", False)
    End Sub
    ''' <summary>
    ''' Year-to-date invoices with links on titles 2351 and 2399 for the customer, across all
    ''' programs, one row per invoice.
    ''' </summary>
    Public Function GetDetail_Invoiced_Minus_Accu(ByVal CF_ID As Integer) As DataTable
        Dim Start_Date As Date = New Date(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额," & _
                            "Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额 "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" & Start_Date & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Cu_Invoice.CF_ID = " & CF_ID
        SQL = SQL & " And Sale_Value.Ac_Title_ID in (2351,2399) "
        SQL = SQL & " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return DC.GetTable(SQL, True)
    End Function
    ''' <summary>
    ''' Turns the bound grid's header into two rows. Row 1 gets short captions and row 0 gets a band
    ''' title for each column. It depends on the column order of the table from
    ''' Exe_Real_Time_Stat_Sale.
    ''' </summary>
    Public Sub Exe_SetupColumnHeader()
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
        ' Moves the caption row down to row 1 so row 0 can hold the band titles.
        fgMR.Rows(0).Move(1)
        Dim t As New List(Of String)
        ' One band title per data column: 34 entries for TBL_R's 34 columns in the same order.
        ' Grid column 0 is the row-number column and gets none, so adding or reordering a report
        ' column needs the same change here. Adjacent equal titles merge into one band; for
        ' example, the eight 本月结算 entries span 结算上月结余 through 结算本月结余. Where a title equals the
        ' caption below it, as for 客户处结余金额, the two header cells merge vertically.
        t.AddRange(New String() {"CF_ID", "客户", "Program_ID", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本",
                                    "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", "本月结算",
                                    "客户处结余金额", "客户处结余金额汇总",
                                    "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", "应收款",
                                    "本年累计", "本年累计", "本年累计", "本年累计", "本年累计", "本年累计"})

        For i As Integer = 1 To fgMR.Cols.Count - 1
            fgMR(0, i) = t.Item(i - 1)
        Next
        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        fgMR.Rows(0).TextAlign = TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = TextAlignEnum.CenterCenter
        For i As Integer = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowMerging = True
        Next
        CCommon.cfg_Hide_Columns(fgMR, "CF_ID", False)
        CCommon.cfg_Set_Col_Merging(fgMR, "CF_ID,客户", True)
        CCommon.cfg_Set_Width(fgMR, "客户", 40)
        CCommon.cfg_AutoSize_Columns(fgMR, "PS_ID,版本", 0)
        ' Every column from 结算上月结余 to the last gets a fixed width of 65.
        For i As Integer = fgMR.Cols("结算上月结余").Index To fgMR.Cols.Count - 1
            fgMR.Cols(i).Width = 65
        Next
        ' Sorting is turned off for every data column. A sort would reorder rows across the
        ' program blocks that the subtotals and merges are built on.
        For i As Integer = 1 To fgMR.Cols.Count - 1
            fgMR.Cols.Item(i).AllowSorting = False
        Next
    End Sub
    Public Sub Exe_Format_Data()
        fgMR.Cols.Frozen = fgMR.Cols("版本").Index
        CCommon.cfg_Hide_Columns(fgMR, "客户图号,名称", False)
        CCommon.cfg_Set_Width(fgMR, "项目", 100)
        ' Numbers data rows from 1 in column 0. With two fixed rows, grid row 2 shows 1.
        For i As Integer = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            fgMR(i, 0) = i - fgMR.Rows.Fixed + 1
        Next

        CCommon.cfg_Format_Columns(fgMR, "金额,结余金额汇总,应收款上月结余,本月结算,模具费,扣款,转账,承兑,应收款本月结余,本月出库金额汇总,累计结算金额,累计结算金额汇总,累计回款,累计扣款", "###,###,###,###,###,##0.00")
        CCommon.cfg_Format_Columns(fgMR, "累计入库,累计出库,累计结算数量", "###,###,###,###,###,##0.##")
        CCommon.cfg_Format_Columns(fgMR, "不变价,单价不含税,单价含税", "###,###,###,###,###,##0.##########")
        CCommon.cfg_AutoSize_Columns(fgMR, "CF_ID,No,版本,PS_ID,编码", 0)
        CCommon.cfg_Hide_Columns(fgMR, "不变价,单价含税", False)
    End Sub
    ''' <summary>
    ''' Rebuilds the subtotals. Clear first removes earlier subtotal rows, so this method can run
    ''' repeatedly. For each listed column it adds level-0 totals per 客户 and level-1 totals per 项目,
    ''' each only when the matching SubTotal_ flag is True. Customer- and program-level columns such
    ''' as 本月结算 and 应收款 are not summed.
    ''' </summary>
    Public Sub Exe_SubTotal_ByProgram()
        Dim ColCF As Integer = fgMR.Cols("客户").Index
        Dim ColPM As Integer = fgMR.Cols("项目").Index
        ' The outline tree is drawn in 项目, and Exe_Merge_Data reads the subtotal captions from
        ' that column.
        fgMR.Tree.Column = ColPM
        fgMR.Subtotal(AggregateEnum.Clear)

        Dim Col_Layout_s As Integer = fgMR.Cols("结算上月结余").Index
        Dim Col_Layout_e As Integer = fgMR.Cols("结余金额").Index
        For i As Integer = Col_Layout_s To Col_Layout_e
            If fgMR.Cols(i).Name = "单价含税" Then
            Else
            End If
        Next
        If SubTotal_CF = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "结算上月结余", "{0} 合计")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "结算上月结余", "{0} 小计")
        End If
        '------------------------------------
        If SubTotal_CF = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "结算本月入库", "{0} 合计")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "结算本月入库", "{0} 小计")
        End If
        '-------------------------------------
        If SubTotal_CF = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "结算数量", "{0} 合计")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "结算数量", "{0} 小计")
        End If
        '-------------------------------------
        If SubTotal_CF = True Then
            ' The customer total for 金额 uses the plain caption 合计 without the group name. The
            ' caption still contains 合计, which Exe_Merge_Data looks for.
            fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "金额", "合计")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "金额", "{0} 小计")
        End If
        '-------------------------------------
        If SubTotal_CF = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "结算本月结余", "{0} 合计")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "结算本月结余", "{0} 小计")
        End If
        '-------------------------------------
        If SubTotal_CF = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "结余金额", "{0} 合计")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "结余金额", "{0} 小计")
        End If
        '----------Accu
        If SubTotal_CF = True Then
            ' The year-to-date columns get totals with the default caption.
            fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "累计发货数量")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "累计发货数量")
        End If
        '-------------------------------------
        If SubTotal_CF = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "累计结算数量")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "累计结算数量")
        End If
        '-------------------------------------
        If SubTotal_CF = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "累计结算金额")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "累计结算金额")
        End If
        If SubTotal_Program = True Then
            ' Min of CF_ID gives each program subtotal row the CF_ID of its group, so the row
            ' carries a CF_ID like the rows around it.
            fgMR.Subtotal(AggregateEnum.Min, 1, "项目", "CF_ID")
        End If
        '------
        Dim CFN As String = ""
        ' Copies the last seen 客户 name down into rows where it is empty, such as subtotal rows,
        ' and switches to each new name when it appears. Rows A, empty, B, empty become A, A, B,
        ' B.
        For i As Integer = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            If fgMR.Item(i, "客户") <> "" And CFN = "" Then
                CFN = fgMR.Item(i, "客户")
            End If
            If fgMR.Item(i, "客户") = "" And CFN <> "" Then
                fgMR.Item(i, "客户") = CFN
            End If
            If fgMR.Item(i, "客户") <> "" And CFN <> "" AndAlso fgMR.Item(i, "客户") <> CFN Then
                CFN = fgMR.Item(i, "客户")
            End If
        Next
    End Sub
    ''' <summary>
    ''' Subtotals are rebuilt before merging because Exe_Merge_Data reads their captions, and the
    ''' grid is hidden while both run. Nothing happens when fgReport or its data source is missing.
    ''' </summary>
    Public Sub Exe_Refresh_SubTotal()
        If fgReport Is Nothing Then Exit Sub
        If fgReport.DataSource Is Nothing Then Exit Sub

        fgReport.Visible = False
        Exe_SubTotal_ByProgram()
        Exe_Merge_Data()
        fgReport.Visible = True
    End Sub
    ''' <summary>
    ''' Merges cells by value. Clear drops ranges from an earlier run. MergeCol then merges the
    ''' identity columns and the customer- and program-level value columns, so a value repeated on
    ''' every row of a customer or program shows once. The loop then stretches each subtotal caption
    ''' across 项目 through 版本.
    ''' </summary>
    Public Sub Exe_Merge_Data()
        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = AllowMergingEnum.Custom
        CCommon.MergeCol(fgMR, 2, "CF_ID")
        CCommon.MergeCol(fgMR, 2, "项目")
        CCommon.MergeCol(fgMR, 2, "客户")
        ' Customer-wide value columns merge by CF_ID. The program-wide columns 本月结算, 模具费 and 扣款
        ' merge by 项目.
        CCommon.MergeCol(fgMR, 2, "CF_ID", "结余金额汇总")
        CCommon.MergeCol(fgMR, 2, "CF_ID", "应收款上月结余")
        CCommon.MergeCol(fgMR, 2, "项目", "本月结算")
        CCommon.MergeCol(fgMR, 2, "项目", "模具费")
        CCommon.MergeCol(fgMR, 2, "项目", "扣款")
        CCommon.MergeCol(fgMR, 2, "CF_ID", "转账")
        CCommon.MergeCol(fgMR, 2, "CF_ID", "承兑")
        CCommon.MergeCol(fgMR, 2, "CF_ID", "应收款本月结余")
        CCommon.MergeCol(fgMR, 2, "CF_ID", "本月出库金额汇总")
        CCommon.MergeCol(fgMR, 2, "CF_ID", "累计结算金额汇总")
        CCommon.MergeCol(fgMR, 2, "CF_ID", "累计回款")
        CCommon.MergeCol(fgMR, 2, "CF_ID", "累计扣款")
        For i As Integer = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            Dim Lb As Object = DC.Isnull(fgMR.Rows(i).Item("项目"), "")
            If CStr(Lb).Contains("小计") Then
                ' The merged range covers 项目 through 版本 in the subtotal row and takes the caption
                ' as its data.
                Dim cRG As CellRange = fgMR.GetCellRange(i, fgMR.Cols("项目").Index, i, fgMR.Cols("版本").Index)
                cRG.Data = Lb
                fgMR.MergedRanges.Add(cRG, True)
            End If
            If CStr(Lb).Contains("合计") Then
                Dim cRG As CellRange = fgMR.GetCellRange(i, fgMR.Cols("项目").Index, i, fgMR.Cols("版本").Index)
                cRG.Data = Lb
                fgMR.MergedRanges.Add(cRG, True)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Checks report cells against the sums of their detail queries. A multi-cell selection limits
    ''' the rows checked; a single cell means all data rows. Cells that differ from their detail sum
    ''' by 1 or more get the DetailNotMatch style, and earlier marks are not cleared. DoEvents keeps
    ''' the UI, including CheckReportWithDetailSum_Stop, responsive.
    ''' </summary>
    Public Sub CheckReportWithDetailSum()
        CheckDetailStop = False
        Dim r1, r2 As Integer
        If fgMR.Selection.r1 <> fgMR.Selection.r2 Or fgMR.Selection.c1 <> fgMR.Selection.c2 Then
            r1 = Math.Min(fgMR.Selection.r1, fgMR.Selection.r2)
            r2 = Math.Max(fgMR.Selection.r1, fgMR.Selection.r2)
        End If
        ' A single-cell selection leaves r1 and r2 at 0, which selects every data row. The loop
        ' bounds then clamp any range to the data rows.
        If r1 = 0 And r2 = 0 Then
            r1 = fgMR.Rows.Fixed
            r2 = fgMR.Rows.Count - 1
        End If
        For i As Integer = Math.Max(r1, fgMR.Rows.Fixed) To Math.Min(r2, fgMR.Rows.Count - 1)
            If CheckDetailStop Then Exit For
            ' Shows the 1-based data row; with two fixed rows, grid row 5 shows 第4行.
            StatusLabel.Text = "第" & i - fgMR.Rows.Fixed + 1 & "行"
            Application.DoEvents()
            '1. Check Detail with value in Matrix with the same Format of Non-estate value 
            CheckSum(i, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
            CheckSum(i, "结算本月入库", "GetDetail_Sale", "数量")
            CheckSum(i, "结算数量", "GetDetail_InvoicedQty", "开票数量")
            CheckSum(i, "金额", "GetDetail_InvoicedQty", "含税金额")
            CheckSum(i, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")
            CheckSum_CF(i, "应收款上月结余", "GetDetail_NotPayLM", "未支付金额")
            CheckSum_CF_Pm(i, "本月结算", "GetDetail_Invoiced", "结算金额")
            CheckSum_CF_Pm(i, "模具费", "GetDetail_Invoiced_Plus", "结算金额")
            CheckSum_CF_Pm(i, "扣款", "GetDetail_Invoiced_Minus", "结算金额")
            CheckSum_CF(i, "转账", "GetDetail_Cash", "金额")
            CheckSum_CF(i, "承兑", "GetDetail_Acceptance", "金额")
            CheckSum_CF(i, "应收款本月结余", "GetDetail_NotPay", "未支付金额")
            CheckSum(i, "累计发货数量", "GetDetail_Sale_Accu", "数量")
            CheckSum(i, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
            CheckSum(i, "累计结算金额", "GetDetail_Invoiced_Accu", "含税金额")
            CheckSum_CF(i, "累计结算金额汇总", "GetDetail_Invoiced_Value_Accu", "含税金额")
            CheckSum_CF(i, "累计回款", "GetDetail_Pay_Accu", "金额")
            CheckSum_CF(i, "累计扣款", "GetDetail_Invoiced_Minus_Accu", "结算金额")
            '1. Check Detail with value in Matrix with the same Format of Non-estate value end
            Application.DoEvents()
        Next
        StatusLabel.Text = ""
    End Sub
    ''' <summary>
    ''' Only sets the flag. A running check sees it at the top of its next row, which can happen
    ''' during the check's DoEvents calls.
    ''' </summary>
    Public Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
    End Sub
    ''' <summary>
    ''' A style named DetailNotMatch must exist in fgMR.Styles.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
        fgMR.SetCellStyle(Ri, Ci, fgMR.Styles.Item("DetailNotMatch"))
    End Sub
    ''' <summary>
    ''' Skips rows whose CF_ID, Program_ID or PS_ID is null or 0, which excludes rows without a
    ''' version. A cell that is null or 0 passes when the detail table is empty. Otherwise the cell
    ''' passes only if it is less than 1 away from the detail column's sum: 100.4 against 99.6
    ''' passes, while 100 against 98.9 is marked.
    ''' </summary>
    Private Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        '-- GetDetailFuncName FUNC需要以CF_ID, Program_ID, PS_ID 为参数
        Dim CF_ID As Integer = DC.Isnull(fgMR(Ri, "CF_ID"), 0)
        Dim Program_ID As Integer = DC.Isnull(fgMR(Ri, "Program_ID"), 0)
        Dim PS_ID As Integer = DC.Isnull(fgMR(Ri, "PS_ID"), 0)
        If CF_ID = 0 Then Exit Sub
        If Program_ID = 0 Then Exit Sub
        If PS_ID = 0 Then Exit Sub
        Dim IsOk As Boolean = False
        Dim CV As Integer = fgMR.Cols(ColName).Index
        Dim dt As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, Program_ID, PS_ID)
        If (IsDBNull(fgMR(Ri, CV)) OrElse fgMR(Ri, CV) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            IsOk = True
            Exit Sub
        End If
        Dim V As Decimal = DC.Isnull(fgMR(Ri, CV), 0)
        Dim V2 As Decimal = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
        If Math.Abs(V - V2) >= 1 Then
            IsOk = False
        Else
            IsOk = True
            Exit Sub
        End If
        If IsOk = False Then
            SetDetailSumNotMatchStyle(Ri, CV)
        End If
    End Sub
    ''' <summary>
    ''' Customer-level variant. It skips subtotal node rows but checks every detail row, even though
    ''' the customer value repeats on each. The tolerance is the same as in CheckSum.
    ''' </summary>
    Private Sub CheckSum_CF(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        '-- GetDetailFuncName FUNC需要以CF_ID为参数
        Dim CF_ID As Integer = DC.Isnull(fgMR(Ri, "CF_ID"), 0)
        If CF_ID = 0 OrElse fgMR.Rows(Ri).IsNode Then Exit Sub
        Dim IsOk As Boolean = False
        Dim CV As Integer = fgMR.Cols(ColName).Index
        Dim dt As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)
        If (IsDBNull(fgMR(Ri, CV)) OrElse fgMR(Ri, CV) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            IsOk = True
            Exit Sub
        End If
        Dim V As Decimal = DC.Isnull(fgMR(Ri, CV), 0)
        Dim V2 As Decimal = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
        If Math.Abs(V - V2) >= 1 Then
            IsOk = False
        Else
            IsOk = True
            Exit Sub
        End If
        If IsOk = False Then
            SetDetailSumNotMatchStyle(Ri, CV)
        End If
    End Sub
    ''' <summary>
    ''' Program-level variant. It passes Program_ID through the two-argument Exe_Query_By_Func_Name
    ''' overload by position.
    ''' </summary>
    Private Sub CheckSum_CF_Pm(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        '-- GetDetailFuncName FUNC需要以CF_ID, Program_ID为参数
        Dim CF_ID As Integer = DC.Isnull(fgMR(Ri, "CF_ID"), 0)
        If CF_ID = 0 Then Exit Sub
        Dim Program_ID As Integer = DC.Isnull(fgMR(Ri, "Program_ID"), 0)
        If Program_ID = 0 Then Exit Sub
        Dim IsOk As Boolean = False
        Dim CV As Integer = fgMR.Cols(ColName).Index
        Dim dt As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, Program_ID)
        If (IsDBNull(fgMR(Ri, CV)) OrElse fgMR(Ri, CV) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            IsOk = True
            Exit Sub
        End If
        Dim V As Decimal = DC.Isnull(fgMR(Ri, CV), 0)
        Dim V2 As Decimal = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
        If Math.Abs(V - V2) >= 1 Then
            IsOk = False
        Else
            IsOk = True
            Exit Sub
        End If
        If IsOk = False Then
            SetDetailSumNotMatchStyle(Ri, CV)
        End If
    End Sub
    ''' <summary>
    ''' Runs a public instance GetDetail_ method by name, ignoring case, with CF_ID, Program_ID and
    ''' PS_ID in that order. Any result that is not a DataTable, including Nothing, comes back as
    ''' Nothing.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim R As Object = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID, Program_ID, PS_ID})
        If TypeOf (R) Is DataTable Then
            Return DirectCast(R, DataTable)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' The second argument is passed by position whatever the target method calls it;
    ''' CheckSum_CF_Pm passes a Program_ID here.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim R As Object = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID, PS_ID})
        If TypeOf (R) Is DataTable Then
            Return DirectCast(R, DataTable)
        Else
            Return Nothing
        End If
    End Function
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer) As DataTable
        Dim R As Object = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID})
        If TypeOf (R) Is DataTable Then
            Return DirectCast(R, DataTable)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Marks 单价含税 cells that show a positive price while no price is in force at the start of the
    ''' month, meaning the shown price came from Get_PS_Price's expired-price fallback. It reloads
    ''' SQL_Get_Price and uses the no-fallback overload, treating prices of 0.001 or less as absent.
    ''' A style named ObsoletePrice must exist in the grid.
    ''' </summary>
    Public Sub MarkObsoletePrice()
        '-- for at latest normally 1 month
        If fgReport.Cols.Contains("单价含税") = False Then Exit Sub
        Dim dtP As DataTable = DC.GetTable(SQL_Get_Price, True)        '单价 -- 用这个month
        Dim Col As Integer = fgReport.Cols("单价含税").Index
        For i As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1
            Dim PS_ID As Integer = fgReport(i, "PS_ID")
            Dim Program_ID As Integer = fgReport(i, "Program_ID")
            Dim CF_ID As Integer = fgReport(i, "CF_ID")
            ' Price cells that are empty or zero are not checked.
            If DC.Isnull(fgReport(i, Col), 0) > 0 Then
                Dim Price As Decimal = Get_PS_Price(dtP, CF_ID, Program_ID, PS_ID)   '正确的单价 -- 用这个month
                If Price <= 0.001 Then
                    fgMR.SetCellStyle(i, Col, "ObsoletePrice")
                End If
            End If
        Next
    End Sub
End Class
