' Builds a monthly sales statement and shows it in C1FlexGrid controls supplied by the host form.
' The statement covers stock movements, invoicing, payments and year-to-date totals per customer
' facility, currency and product version. Callers wire the grids and status label through
' Ini_Control, and set the period through Ini_Date or the Ye/Mo properties, before asking for a
' report. Real_Time_Stat_Sale runs a series of SQL queries and then builds the rows in memory,
' delegating the row arithmetic to the SaleReport2018_Company instance in SR_Company, to which it
' also hands the price and AW/CF tables. Its result is kept in dtMR, which the currency-filtered
' report and the product report bind to, while the Show/Load entry points bind summary tables to
' fgCF and run the same header, merge and format steps.
Partial Public Class SaleReport2018_Company_Shanghai
    ''' <summary>
    ''' Business unit whose Name prefixes the progress messages in Real_Time_Stat_Sale, so it must
    ''' be set before that function runs or those lines throw.
    ''' </summary>
    Private iBu As ERP.Bu
    Public Property theBu() As ERP.Bu
        Set(ByVal value As ERP.Bu)
            iBu = value
        End Set
        Get
            theBu = iBu
        End Get
    End Property
    Private fgData As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Exposes fgCF, the grid that Show_Sale_Report, Load_Sale_Report and the currency overload
    ''' bind and format.
    ''' </summary>
    Public Property fgReport() As C1.Win.C1FlexGrid.C1FlexGrid
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgCF = value
        End Set
        Get
            fgReport = fgCF
        End Get
    End Property
    Private WithEvents fgCF As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Exposes fgPro, the grid that Show_Sale_Product_Report binds to dtMR.
    ''' </summary>
    Public Property fgReport_CF() As C1.Win.C1FlexGrid.C1FlexGrid
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgPro = value
        End Set
        Get
            fgReport_CF = fgPro
        End Get
    End Property
    Private WithEvents fgPro As C1.Win.C1FlexGrid.C1FlexGrid
    Private fgInvTM As C1.Win.C1FlexGrid.C1FlexGrid
    Public Property fgInvTooMuch() As C1.Win.C1FlexGrid.C1FlexGrid
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgInvTM = value
        End Set
        Get
            fgInvTooMuch = fgInvTM
        End Get
    End Property
    WithEvents fgCFTotals As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Exposes fgData; Ini_Control assigns it from its detail grid argument.
    ''' </summary>
    Public Property fgDetail() As C1.Win.C1FlexGrid.C1FlexGrid
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgData = value
        End Set
        Get
            fgDetail = fgData
        End Get
    End Property
    ''' <summary>
    ''' Exposes fgCFTotals; Ini_Control does not set it, so the host must assign it directly if it
    ''' is needed.
    ''' </summary>
    Public Property fgTotal() As C1.Win.C1FlexGrid.C1FlexGrid
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgCFTotals = value
        End Set
        Get
            fgTotal = fgCFTotals
        End Get
    End Property
    Private lbl As C1.Win.C1Ribbon.RibbonLabel
    ''' <summary>
    ''' Status label written by Show_Process; it must be assigned before any report runs, because
    ''' Show_Process reads its Text property without a Nothing check.
    ''' </summary>
    Public Property ShowCellInfoLabel() As C1.Win.C1Ribbon.RibbonLabel
        Set(ByVal value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = value
        End Set
        Get
            ShowCellInfoLabel = lbl
        End Get
    End Property

    Public Property txtColDes() As TextBox
        Get
            Return _txtColDes
        End Get
        Set(value As TextBox)
            _txtColDes = value
        End Set
    End Property
    Private WithEvents _txtColDes As TextBox
    Public Property PanelDetailDes() As C1.Win.C1SplitContainer.C1SplitterPanel
        Set(ByVal value As C1.Win.C1SplitContainer.C1SplitterPanel)
            _PanelDetailDes = value
        End Set
        Get
            PanelDetailDes = _PanelDetailDes
        End Get
    End Property

    Public Event SR_Shown As SR_ShownEventHandler
    Private CheckDetailStop As Boolean = False

    ''' <summary>
    ''' Defaults to the current year and month at construction; Real_Time_Stat_Sale and
    ''' Query_Basic_Data overwrite both with their arguments.
    ''' </summary>
    Private _Ye As Integer = Year(Today)
    Public Property Ye() As Integer
        Set(ByVal value As Integer)
            _Ye = value
        End Set
        Get
            Ye = _Ye
        End Get
    End Property
    Private _Mo As Integer = Month(Today)
    Public Property Mo() As Integer
        Set(ByVal value As Integer)
            _Mo = value
        End Set
        Get
            Mo = _Mo
        End Get
    End Property

    Dim dtMR As DataTable


    Dim SharePrice As DataTable
    Dim ShareOldPrice As DataTable
    Dim ShareFuturePrice As DataTable
    Dim dtAW_CF As DataTable
    ''' <summary>
    ''' Customer facility IDs checked in Real_Time_Stat_Sale; for a listed ID, each row group's
    ''' product versions are narrowed to that row's currency.
    ''' </summary>
    Dim MultiCurrencyCFList As New List(Of Long)

    ''' <summary>
    ''' Sets the report period used by Show_Sale_Report; the parameters shadow the backing fields,
    ''' so the assignments must go through the properties to reach the fields.
    ''' </summary>
    Public Sub Ini_Date(ByVal _Ye As Integer, ByVal _Mo As Integer)
        Ye = _Ye
        Mo = _Mo
    End Sub
    ''' <summary>
    ''' Wires the host form's controls in one call; through the property setters fgReport goes to
    ''' fgCF and fgReport_CF to fgPro, while fgTotal is left unset.
    ''' </summary>
    Public Sub Ini_Control(ByVal _fgReport As C1.Win.C1FlexGrid.C1FlexGrid, ByVal _fgReport_CF As C1.Win.C1FlexGrid.C1FlexGrid, ByVal _fgDetail As C1.Win.C1FlexGrid.C1FlexGrid, _
     ByVal _ShowLabel As C1.Win.C1Ribbon.RibbonLabel, ByVal _PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel, ByVal _txtColDes As TextBox)
        fgReport = _fgReport
        fgReport_CF = _fgReport_CF
        fgDetail = _fgDetail
        ShowCellInfoLabel = _ShowLabel
        PanelDetailDes = _PanelDetailDes
        txtColDes = _txtColDes
    End Sub

   
    ''' <summary>
    ''' Queries summary totals for Ye/Mo and binds them to fgCF. The grid is hidden while the data
    ''' source, headers, merges and formats are applied, so it is not redrawn after each step, and
    ''' shown again at the end. _CF_ID is reset to 0 before the query and Current_SR is cleared
    ''' afterwards.
    ''' </summary>
    Public Sub Show_Sale_Report()
        _CF_ID = 0
        Show_Process("开始查询数据")
        Dim dt_Stat As DataTable = Real_Time_Stat_Sale_Total(Ye, Mo, True)
        Show_Process("加载并处理显示格式")
        fgCF.Visible = False
        fgCF.DataSource = dt_Stat
        SetupColumnHeaderTotal(fgCF)
        Merge_Data(fgCF)
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        fgCF.Visible = True
        Show_Process("")
        Current_SR = Nothing
    End Sub

    ''' <summary>
    ''' Uses the same bind-and-format pipeline as Show_Sale_Report, but takes its table from
    ''' Load_Real_Time_Stat_Sale_Total instead of a period query, and leaves _CF_ID and Current_SR
    ''' as they were.
    ''' </summary>
    Public Sub Load_Sale_Report()
        Show_Process("开始查询数据")
        Dim dt_Stat As DataTable = Load_Real_Time_Stat_Sale_Total(True)
        Show_Process("加载并处理显示格式")
        fgCF.Visible = False
        fgCF.DataSource = dt_Stat
        SetupColumnHeaderTotal(fgCF)
        Merge_Data(fgCF)
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        fgCF.Visible = True
        Show_Process("")
    End Sub

  

    ''' <summary>
    ''' Writes progress text and calls Application.DoEvents so the label repaints while long queries
    ''' run on the UI thread; pending user input is also processed at that point. Passing an empty
    ''' string clears the message.
    ''' </summary>
    Public Sub Show_Process(ByVal txt As String)
        ShowCellInfoLabel.Text = txt
        Application.DoEvents()
    End Sub
#Region "币种"
    Private _CurrencyList As List(Of ERP.t_Currency)
    Public Property CurrencyList() As List(Of ERP.t_Currency)
        Get
            Return _CurrencyList
        End Get
        Set(Value As List(Of ERP.t_Currency))
            _CurrencyList = Value
        End Set
    End Property
    ''' <summary>
    ''' Currency the summary grid currently shows; it starts as the ERP basic currency and is
    ''' replaced by the currency overload of Show_Sale_Report.
    ''' </summary>
    Private _ShowCurrency As ERP.t_Currency = ERP.t_Currency.Get_Basic_Currency
    Public Property ShowCurrency() As ERP.t_Currency
        Get
            Return _ShowCurrency
        End Get
        Set(Value As ERP.t_Currency)
            _ShowCurrency = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebinds fgCF to dtMR filtered to currency C without querying the database again, so dtMR
    ''' must already hold the result of Query_Basic_Data. Unlike the other entry points, it emits no
    ''' progress messages.
    ''' </summary>
    Public Sub Show_Sale_Report(ByVal C As ERP.t_Currency)
        ShowCurrency = C
        Dim dt_Stat As DataTable = Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, C, Nothing)
        fgCF.Visible = False
        fgCF.DataSource = dt_Stat
        SetupColumnHeaderTotal(fgCF)
        Merge_Data(fgCF)
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        fgCF.Visible = True
    End Sub

    ''' <summary>
    ''' Delegates to Add_Or_Update_MoneyExchange_Row on fgCF and does not rebind the grid.
    ''' </summary>
    Public Sub Show_Sale_Report_UpdateMoneyExchange()
        Add_Or_Update_MoneyExchange_Row(fgCF)
    End Sub
#End Region


    ''' <summary>
    ''' Binds the per-product table dtMR to fgPro, applies the product-level headers, merges and
    ''' formats, then hides the sum columns and adds per-customer subtotals as the last step.
    ''' </summary>
    Public Sub Show_Sale_Product_Report()
        fgPro.Visible = False
        fgPro.DataSource = Me.dtMR
        SetupColumnHeader(fgPro)
        Merge_Data(fgPro)
        Format_Data(fgPro)
        Format_Data_CF(fgPro)
        Hide_Sum_Cols(fgPro)
        CFSubTotal(fgPro)
        fgPro.Visible = True
    End Sub


    ''' <summary>
    ''' Map a grid column header to the name of the method that loads its detail rows: one
    ''' dictionary for stock and invoice columns, one for receivable and payment columns. Several
    ''' headers share a method, such as a quantity column and its matching amount column.
    ''' </summary>
    Public Shared DicColName_GetDetail As New Dictionary(Of String, String)
    Public Shared DicColName_GetDetail_CF As New Dictionary(Of String, String)
    ''' <summary>
    ''' Fills both shared dictionaries once for the type, before any instance uses them;
    ''' Dictionary.Add throws on a repeated key, so each header may appear only once per dictionary.
    ''' </summary>
    Shared Sub New()
        DicColName_GetDetail.Add("上月结余", "GetDetail_InvLm")
        DicColName_GetDetail.Add("上月结余金额", "GetDetail_InvLm")
        DicColName_GetDetail.Add("公司出库", "GetDetail_LocalOut")
        DicColName_GetDetail.Add("配套入库", "GetDetail_GoodIn")
        DicColName_GetDetail.Add("客户退件给公司", "GetDetail_CF_ReturnToCompany")
        DicColName_GetDetail.Add("外库退件给公司", "GetDetail_AW_ReturnToCompany")
        DicColName_GetDetail.Add("不合格入库", "GetDetail_NotGoodIn")
        DicColName_GetDetail.Add("其它入库", "GetDetail_OtherIn")
        DicColName_GetDetail.Add("配套出库", "GetDetail_GoodOut")
        DicColName_GetDetail.Add("备品出库", "GetDetail_BackOut")
        DicColName_GetDetail.Add("提取客户退件", "GetDetail_CF_ReturnToAW")
        DicColName_GetDetail.Add("零售出库", "GetDetail_RetailOut")
        DicColName_GetDetail.Add("0公里", "GetDetail_NGOut")
        DicColName_GetDetail.Add("三包", "GetDetail_WarrantIn")
        DicColName_GetDetail.Add("组装分拆", "GetDetail_ManuOut")
        DicColName_GetDetail.Add("其它出库", "GetDetail_OtherOut")
        DicColName_GetDetail.Add("本月结余", "GetDetail_Inv")
        DicColName_GetDetail.Add("合格结余", "GetDetail_Inv_Good")
        DicColName_GetDetail.Add("不合格结余", "GetDetail_Inv_NotGood")
        DicColName_GetDetail.Add("在途", "GetDetail_Inv_OnWay")
        DicColName_GetDetail.Add("结算上月结余", "GetDetail_NotInvoicedLm")
        DicColName_GetDetail.Add("结算本月入库", "GetDetail_GoodOut_BackOut")
        DicColName_GetDetail.Add("结算金额", "GetDetail_InvoicedNormalQty")
        DicColName_GetDetail.Add("结算数量", "GetDetail_InvoicedNormalQty")
        DicColName_GetDetail.Add("其它发票数量", "GetDetail_InvoicedNormalNotQty")
        DicColName_GetDetail.Add("其它发票金额", "GetDetail_InvoicedNormalNotQty")
        DicColName_GetDetail.Add("本月退件", "GetDetail_NotGoodIn")
        DicColName_GetDetail.Add("结算本月结余", "GetDetail_NotInvoiced")
        DicColName_GetDetail.Add("累计入库", "GetDetail_LocalOut_Accu")
        DicColName_GetDetail.Add("累计入库金额", "GetDetail_LocalOut_Accu")
        DicColName_GetDetail.Add("累计出库", "GetDetail_SetOut_Accu")
        DicColName_GetDetail.Add("累计出库金额", "GetDetail_SetOut_Accu")
        DicColName_GetDetail.Add("累计结算数量", "GetDetail_Invoiced_Accu")
        DicColName_GetDetail.Add("累计结算金额", "GetDetail_Invoiced_Value_Accu")

        ' Receivable-side headers go into the CF dictionary, kept apart from the stock and invoice
        ' headers above.
        DicColName_GetDetail_CF.Add("应收款上月结余", "GetDetail_NotPayLM")
        DicColName_GetDetail_CF.Add("本月票额", "GetDetail_Invoiced")
        DicColName_GetDetail_CF.Add("转账", "GetDetail_Cash")
        DicColName_GetDetail_CF.Add("承兑", "GetDetail_Acceptance")
        DicColName_GetDetail_CF.Add("三包罚款", "GetDetail_Warrant_Money")
        DicColName_GetDetail_CF.Add("应收款本月结余", "GetDetail_NotPay")
        DicColName_GetDetail_CF.Add("累计回款", "GetDetail_Pay_Accu")
        DicColName_GetDetail_CF.Add("累计三包", "GetDetail_Punish_Accu")
    End Sub
    
    ''' <summary>
    ''' Builds the full per-product report for the given period. Every source table is fetched first
    ''' and the rows are then assembled in memory. Only the two per-customer accumulation queries
    ''' run inside the loop, so the number of queries grows with the number of customer facility and
    ''' currency pairs.
    ''' </summary>
    Public Function Real_Time_Stat_Sale(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        ' The label is cleared only when it is assigned, but the Show_Process calls below still
        ' require it.
        If Not lbl Is Nothing Then lbl.Text = ""

        Ye = _Ye
        Mo = _Mo
        ' Previous month, derived from the first day of the report month; it is used for last
        ' month's on-way stock and not-invoiced quantities.
        Dim LMYe As Integer = DataControl.DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim LMMo As Integer = DataControl.DC.GetLM_Mo(New Date(Ye, Mo, 1))
        DataControl.AA.Debug_ShowTime("1")
        Show_Process(theBu.Name & ".检索本月出入库")
        Dim Sql As String = SQL_Get_AW_CF()
        dtAW_CF = DataControl.DC.GetTable(Sql)
        ' Published to SR_Company, so SR_Company must be assigned before this function runs or
        ' this line throws.
        SR_Company.dtAW_CF = dtAW_CF

        DataControl.AA.Debug_ShowTime("2")
        Sql = SQL_Inv_Lm()
        Dim dtInvLM As DataTable = DataControl.DC.GetTable(Sql)
        Dim dtGoodOut As DataTable
        Dim dtGoodOutLM As DataTable

        DataControl.AA.Debug_ShowTime("3")
        ' On-way goods are queried for both last month and the report month, and both tables go to
        ' Fill_Dr_IO.
        Sql = SQL_OnWay_V3(LMYe, LMMo)
        dtGoodOutLM = DataControl.DC.GetTable(Sql)
        Sql = SQL_OnWay_V3(Ye, Mo)
        dtGoodOut = DataControl.DC.GetTable(Sql)


        DataControl.AA.Debug_ShowTime("4")
        Sql = SQL_Local_Out()
        Dim dtLocalOut As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_Local_CF_Return()
        Dim dtLocalOut_CF As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_Local_AW_Return()
        Dim dtLocalOut_AW_Return As DataTable = DataControl.DC.GetTable(Sql)

        DataControl.AA.Debug_ShowTime("5")
        Sql = SQL_In_Out()
        Dim dtInOut As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_Inv()
        Dim dtInv As DataTable = DataControl.DC.GetTable(Sql)

        Show_Process(theBu.Name & ".检索结算数据")

        DataControl.AA.Debug_ShowTime("6")
        ' Not-invoiced quantities are read at three points: December of the previous year (for Ye
        ' = 2018 that is 2017/12), last month, and the report month itself.
        Sql = SQL_Not_Invoiced_Qty(Ye - 1, 12)
        Dim dtNotInvoicedLM As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_Not_Invoiced_Qty(LMYe, LMMo)
        Dim dtNotInvoicedLM2 As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_Invoiced()
        Dim dtInvoiced As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_Not_Invoiced_Qty(Ye, Mo)
        Dim dtNotInvoiced As DataTable = DataControl.DC.GetTable(Sql)

        DataControl.AA.Debug_ShowTime("7")
        Sql = SQL_Invoiced_Normal()
        Dim dtInvoicedNormal As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_Sale_Adjust()
        Dim dtSaleAdjust As DataTable = DataControl.DC.GetTable(Sql)

        Sql = SQL_Invoiced_Normal_Not()
        Dim dtInvoicedNormalNot As DataTable = DataControl.DC.GetTable(Sql)

        Show_Process(theBu.Name & ".检索支付数据")

        DataControl.AA.Debug_ShowTime("8")



        Sql = SQL_Get_Price()
        Dim dtPrice As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_Get_OldPrice()
        Dim OldPrice As DataTable = DataControl.DC.GetTable(Sql)

        Sql = SQL_Get_Price_Future()
        Dim dtNewPrice As DataTable = DataControl.DC.GetTable(Sql)


        ' Price tables are kept on this instance and copied to SR_Company; the future-price table
        ' is passed to it as dtNewPrice directly.
        SharePrice = dtPrice
        ShareOldPrice = OldPrice
        ShareFuturePrice = dtNewPrice
        SR_Company.SharePrice = SharePrice
        SR_Company.ShareOldPrice = ShareOldPrice
        SR_Company.ShareFuturePrice = dtNewPrice
        Sql = SQL_NotPay_Lm()
        Dim dtNotPayLM As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_Pay()
        Dim dtPay As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_NotPay()
        Dim dtNotPay As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_Warrent_Punish()
        Dim dtWarrnetPunish As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_Warrent_Punish_Kou()
        Dim dtWarrnetPunishKou As DataTable = DataControl.DC.GetTable(Sql)

        Show_Process(theBu.Name & ".检索年度累计数据")
        DataControl.AA.Debug_ShowTime("9")
        Sql = SQL_In_Out_Accu()
        Dim dtInOutAccu As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_Local_Out_Accu()
        Dim dtLocalOut_Accu As DataTable = DataControl.DC.GetTable(Sql)

        Sql = SQL_Invoiced_Accu()
        Dim dtInvoicedAccu As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_Pay_Accu()
        Dim dtPayAccu As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_Warrent_Punish_Accu()
        Dim dtWarrentPunishAccu As DataTable = DataControl.DC.GetTable(Sql)
        Sql = SQL_Warrent_Punish_Kou_Accu()
        Dim dtWarrentPunishKouAccu As DataTable = DataControl.DC.GetTable(Sql)

        Sql = SQL_NotPay_PS()
        Dim dtNotPayPS As DataTable = DataControl.DC.GetTable(Sql)

        Sql = SQL_NotPay_PS2()
        Dim dtNotPayPS2 As DataTable = DataControl.DC.GetTable(Sql)

        DataControl.AA.Debug_ShowTime("10")


        ' Table returned by SQL_Get_Main receives the generated rows, and NewRow takes its column
        ' layout from it.
        Dim dt As DataTable = DataControl.DC.GetTable(SQL_Get_Main())


        ' Customer facility IDs are collected from the fetched tables and loaded into ERP objects
        ' in one batch. GetCFCurrencyList is called with the same tables and yields the (CF,
        ' currency) pairs that drive the outer loop. AllCFDic is indexed below with each pair's CF
        ' ID, so the two lists must agree or that lookup throws KeyNotFoundException.
        Dim AllCFlist As List(Of Long) = GetCFList(dtLocalOut, dtInOut, dtInOutAccu, dtInv, dtInvoiced, dtNotInvoiced, dtInvoicedAccu, dtPayAccu, dtNotPayLM, _
                                              dtNotPayPS, dtNotPayPS2)
        Dim AllCFDic As Dictionary(Of Long, ERP.t_Customer_Facility) = New ERP.t_Customer_Facility().DictionaryMe(AllCFlist)
        Dim CF_As_Row_List As List(Of Tuple(Of Long, Integer)) = GetCFCurrencyList(dtLocalOut, dtInOut, dtInOutAccu, dtInv, dtInvoiced, dtNotInvoiced, dtInvoicedAccu, dtPayAccu, dtNotPayLM, _
                                              dtNotPayPS, dtNotPayPS2)


        ' Product versions from the fetched tables feed a single product-info query covering all
        ' customers and versions at once.
        Dim PS_List As List(Of Long) = GetPSList(dtLocalOut, dtInOut, dtInOutAccu, dtInv, dtInvoiced, dtNotInvoiced, dtInvoicedAccu, dtPayAccu, _
                                              dtNotPayPS, dtNotPayPS2)

        Dim dtCFPSInfo As DataTable = DataControl.DC.GetTable(SQL_Get_Main_Product_Info(AllCFlist, PS_List))


        ' Lets the UI repaint after the product-info query, before the row loop starts.
        Application.DoEvents()


        Show_Process(theBu.Name & ".计算合成查询报表")
        DataControl.AA.Debug_ShowTime("11")

        For Each RowInfo As Tuple(Of Long, Integer) In CF_As_Row_List
            Dim CF_ID As Long = RowInfo.Item1
            Dim Currency As Integer = RowInfo.Item2
            Dim PS_List_By_CF As List(Of Long) = GetCF_PSList(CF_ID, dtInOut, dtInOutAccu, dtInv, dtInvoiced, dtNotInvoiced, dtInvoicedAccu, dtPayAccu, _
                                              dtNotPayPS, dtNotPayPS2)

            ' For a facility listed in MultiCurrencyCFList, the version list is narrowed with the
            ' product info to the versions of this row's currency, so each version row falls under
            ' one currency.
            If MultiCurrencyCFList.Contains(CF_ID) Then
                PS_List_By_CF = GET_CF_Currency_PSList(PS_List_By_CF, dtCFPSInfo, CF_ID, Currency)
            End If


            ' Two accumulation tables are queried once per customer facility inside the loop and
            ' shared by all of its product rows.
            Sql = SQL_Local_Out_Accu_Before_AW_Start(CF_ID)
            Dim dtLocalOut_Accu_Before_AW_Start = DataControl.DC.GetTable(Sql)
            Sql = SQL_Local_CF_Return_Accu(CF_ID)
            Dim dtLocalOut_CF_Accu As DataTable = DataControl.DC.GetTable(Sql)
            Dim cf As ERP.t_Customer_Facility = AllCFDic(CF_ID)

            For Each PS_ID As Long In PS_List_By_CF
                Dim dr As DataRow = dt.NewRow
                ' Identity columns are filled first, because Product_ID is read back from the row
                ' for the price lookups.
                Fill_Dr_Product(dr, cf, Currency, dtCFPSInfo, PS_ID)
                Dim ProductID As Integer = CInt(dr("Product_ID"))
                ' Tax-inclusive and tax-exclusive purchase prices are looked up from the current,
                ' old and future price tables and passed through FormatDot10; the return-price
                ' lookup below is not passed through it.
                Dim PurchasePrice As Decimal = DataControl.DC.FormatDot10(SR_Company.Get_PS_Price(dtPrice, OldPrice, dtNewPrice, CF_ID, PS_ID, ProductID))
                Dim PurchasePriceNoTax As Decimal = DataControl.DC.FormatDot10(SR_Company.Get_PS_PriceNoTax(dtPrice, OldPrice, dtNewPrice, CF_ID, PS_ID, ProductID))

                '获取退件的最后一次的单价
                Dim BackPurchasePrice As Decimal = SR_Company.Get_PS_Price_Back(dtPrice, OldPrice, dtNewPrice, CF_ID, PS_ID, ProductID)


                ' Quantities and amounts are filled in stages, in this order: stock movements,
                ' invoices, payments and year-to-date figures, each stage reading its own source
                ' tables. The payment stage takes only the CF ID, not the version.
                SR_Company.Fill_Dr_IO(dr, CF_ID, PS_ID, PurchasePrice, PurchasePriceNoTax, BackPurchasePrice, _
                                      dtGoodOut, dtInOut, dtLocalOut, dtInvLM, dtGoodOutLM, dtLocalOut_CF, dtLocalOut_AW_Return, dtInv)
                SR_Company.Fill_Dr_Invoice(dr, CF_ID, PS_ID, PurchasePrice, PurchasePriceNoTax, dtNotInvoicedLM, dtInvoicedNormal, dtSaleAdjust, dtInvoicedNormalNot, dtInvoiced, dtNotInvoiced)
                SR_Company.Fill_Dr_Pay(dr, CF_ID, dtNotPayLM, dtInvoiced, dtPay, dtWarrnetPunish, dtWarrnetPunishKou, dtNotPay)
                SR_Company.Fill_Dr_Accu(dr, CF_ID, PS_ID, PurchasePrice, PurchasePriceNoTax, BackPurchasePrice, dtLocalOut_Accu, dtInOutAccu, dtLocalOut_Accu_Before_AW_Start, dtLocalOut_CF_Accu, dtInvoicedAccu, dtPayAccu, dtWarrentPunishAccu, dtWarrentPunishKouAccu)


                ' The row is added to dt before Block_Price_Cols receives it along with the
                ' Cal_All_Cols flag.
                dt.Rows.Add(dr)
                Block_Price_Cols(dr, Cal_All_Cols)
            Next
        Next


        DataControl.AA.Debug_ShowTime("12")

        ' Zero values in the columns listed by SaleReport2018_AW.CleanZeroCols are cleaned before
        ' the table is returned.
        DataControl.DC.CleanZero(dt, SaleReport2018_AW.CleanZeroCols)
        Return dt
    End Function

    Private Sub Fill_Dr()

    End Sub
    ''' <summary>
    ''' Fills a row's customer and product identity columns. The first product-info row matching
    ''' PS_ID is used when one exists. Otherwise a t_Ps_Version is constructed for PS_ID and the
    ''' values are read through its Product and Program, and that branch leaves the No column
    ''' unassigned.
    ''' </summary>
    Private Sub Fill_Dr_Product(ByVal dr As DataRow, ByVal CF As ERP.t_Customer_Facility, ByVal Currency As Integer, ByVal dtPS As DataTable, ByVal PS_ID As Long)
        Dim drPsInfo As DataRow = DataControl.DC.Find_In_Table_First_Row(dtPS, "PS_ID", PS_ID)
        If Not drPsInfo Is Nothing Then
            dr("Customer_ID") = CF.f_Customer_ID
            dr("客户集团") = CF.Customer.Show_Name
            dr("CF_ID") = CF.IDValue
            dr("客户") = CF.f_CF_Chinese_Name
            dr("Currency") = Currency
            dr("项目") = drPsInfo("Program_Name")
            dr("No") = drPsInfo("NO")
            dr("Product_ID") = drPsInfo("Product_ID")
            dr("PS_ID") = PS_ID
            dr("Item_ID") = drPsInfo("Item_ID")
            dr("名称") = drPsInfo("Product_Chinese_Name")
            dr("编码") = drPsInfo("Abb")
            dr("客户图号") = drPsInfo("Product_PartNo")
            dr("版本") = drPsInfo("PS_Version")
        Else
            Dim PS As ERP.t_Ps_Version = New ERP.t_Ps_Version(PS_ID)
            dr("Customer_ID") = CF.f_Customer_ID
            dr("客户集团") = CF.Customer.Show_Name
            dr("CF_ID") = CF.IDValue
            dr("客户") = CF.f_CF_Chinese_Name
            dr("Currency") = Currency
            dr("项目") = PS.Product.Program.f_Program_Name
            dr("Product_ID") = PS.f_Product_ID
            dr("PS_ID") = PS_ID
            dr("Item_ID") = PS.Product.f_Item_ID
            dr("名称") = PS.Product.f_Product_Chinese_Name
            dr("编码") = PS.Product.f_Abb
            dr("客户图号") = PS.Product.f_Product_PartNo
            dr("版本") = PS.f_PS_Version
        End If
    End Sub

    ''' <summary>
    ''' Runs Real_Time_Stat_Sale and keeps the result in dtMR, the table that the currency overload
    ''' of Show_Sale_Report and Show_Sale_Product_Report read.
    ''' </summary>
    Private Sub Query_Basic_Data(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True)
        If Not lbl Is Nothing Then lbl.Text = ""
        Ye = _Ye
        Mo = _Mo

        Dim LMYe As Integer = DataControl.DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim LMMo As Integer = DataControl.DC.GetLM_Mo(New Date(Ye, Mo, 1))
        Dim dtMainResult As DataTable = Real_Time_Stat_Sale(_Ye, _Mo, Cal_All_Cols)

        dtMR = dtMainResult
    End Sub



#Region "显示详细数据"


    Private _drCF_Total As DataRow '客户 客户合计只有一行
    Public ReadOnly Property drCF_Total As DataRow
        Get
            Return _drCF_Total
        End Get
    End Property

    ''' <summary>
    ''' Company-level report instance that supplies the row-filling and price functions and receives
    ''' the shared price and AW/CF tables from Real_Time_Stat_Sale.
    ''' </summary>
    Public Property SR_Company As SaleReport2018_Company
    Private Current_SR As ERP.t_Sale_Report
    Private _CF_ID As Long
    Dim _SC As ERP.t_Sale_Report.SettleScope = ERP.t_Sale_Report.SettleScope.运营结算
    Public Property SC As ERP.t_Sale_Report.SettleScope
        Set(ByVal value As ERP.t_Sale_Report.SettleScope)
            _SC = value
        End Set
        Get
            Return _SC
        End Get
    End Property


#End Region

#Region "显示样式"

    Dim ColDesChanged As Boolean = False


#End Region
End Class
