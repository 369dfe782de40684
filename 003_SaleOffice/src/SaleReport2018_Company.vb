' Builds a monthly sales report for one business unit, with one row for each customer facility,
' currency and product, and shows it in C1FlexGrid controls that the host form supplies. The host
' calls Ini_Control (grids, progress label, panel, text box) and sets theBu, then optionally
' Ini_Date, before any Show_ or Load_ method. Each display method gets a DataTable, binds it while
' the grid is hidden, and then runs the header, merge and format routines in a fixed order.
' Real_Time_Stat_Sale queries inventory, invoicing, payment and year-to-date tables for Ye/Mo,
' works out which facilities and products appear in them, and fills the rows. Price tables it
' loads are published in public fields, and shared dictionaries map detail column captions to
' routine names.
Partial Public Class SaleReport2018_Company
    ''' <summary>
    ''' Backing field for theBu. Real_Time_Stat_Sale reads theBu.Name for its progress messages, so
    ''' this must be set before that method runs or the access throws NullReferenceException.
    ''' </summary>
    Dim iBu As ERP.Bu
    Dim fgData As C1.Win.C1FlexGrid.C1FlexGrid
    Dim fgData_Single As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Summary grid. The fgReport property reads and writes this field, and Show_Sale_Report and
    ''' Load_Sale_Report bind their results to it.
    ''' </summary>
    Private WithEvents fgCF As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Product grid. The fgReport_CF property reads and writes this field, and
    ''' Show_Sale_Product_Report binds dtMR to it.
    ''' </summary>
    Private WithEvents fgPro As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents fgSinglePro As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents fgCFTotals As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents _txtColDes As TextBox

    Dim CheckDetailStop As Boolean = False

    ''' <summary>
    ''' Ye and Mo default to the current year and month when the object is created. Ini_Date and
    ''' every Real_Time_Stat_Sale call overwrite them, and the Show_ methods read them.
    ''' </summary>
    Property Ye As Integer = Year(Today)
    Property Mo As Integer = Month(Today)
    ''' <summary>
    ''' Source table for both the currency-filtered Show_Sale_Report overload and
    ''' Show_Sale_Product_Report, which binds it to fgPro unchanged.
    ''' </summary>
    Dim dtMR As DataTable
    ''' <summary>
    ''' SharePrice, ShareOldPrice and ShareFuturePrice are replaced with freshly queried tables on
    ''' every Real_Time_Stat_Sale run, so outside readers see the prices of the most recent run.
    ''' </summary>
    Public SharePrice As DataTable
    Public ShareOldPrice As DataTable
    Public ShareFuturePrice As DataTable
    Public dtAW_CF As DataTable
    ''' <summary>
    ''' Holds facility IDs whose product list Real_Time_Stat_Sale narrows to the current currency
    ''' before it builds rows.
    ''' </summary>
    Dim MultiCurrencyCFList As New List(Of Long)

    Property CurrencyList As List(Of ERP.t_Currency)
    ''' <summary>
    ''' Defaults to the basic currency when the object is created. Show_Sale_Report(C) replaces it
    ''' with the currency being filtered on.
    ''' </summary>
    Property ShowCurrency As ERP.t_Currency = ERP.t_Currency.Get_Basic_Currency()

    ''' <summary>
    ''' Shared by all instances and filled once by the shared constructor. Keys are grid column
    ''' captions and values are detail routine names. Several captions share one routine, for
    ''' example both previous-month balance captions map to GetDetail_InvLm.
    ''' </summary>
    Public Shared DicColName_GetDetail As New Dictionary(Of String, String)
    Public Shared DicColName_GetDetail_CF As New Dictionary(Of String, String)

    Dim Current_SR As ERP.t_Sale_Report
    Dim Current_PS_PR As Decimal
    Property Single_CF_ID As Integer
    Property Single_PS_ID As Integer
    Public ReadOnly Property drCF_Total As DataRow
    Dim fgInvTM As C1.Win.C1FlexGrid.C1FlexGrid ''' 库存过多
    Dim lbl As C1.Win.C1Ribbon.RibbonLabel
    Public Event SR_Shown()
    Dim dicOnWayAdjust As New Dictionary(Of Integer, DataTable)
    Dim dicOnwayAdjustMonth As New Dictionary(Of Integer, Integer)
    Dim _CF_ID As Long = 0
    Dim ColDesChanged As Boolean = False
    ''' <summary>
    ''' Runs once, before the class is first used. Dictionary.Add throws on a repeated key, so
    ''' adding a caption that is already present here makes type initialization fail.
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

        ' Receivables and payment columns have their own dictionary, separate from the product and
        ' inventory captions above.
        DicColName_GetDetail_CF.Add("应收款上月结余", "GetDetail_NotPayLM")
        DicColName_GetDetail_CF.Add("本月票额", "GetDetail_Invoiced")
        DicColName_GetDetail_CF.Add("转账", "GetDetail_Cash")
        DicColName_GetDetail_CF.Add("承兑", "GetDetail_Acceptance")
        DicColName_GetDetail_CF.Add("三包罚款", "GetDetail_Warrant_Money")
        DicColName_GetDetail_CF.Add("应收款本月结余", "GetDetail_NotPay")
        DicColName_GetDetail_CF.Add("累计回款", "GetDetail_Pay_Accu")
        DicColName_GetDetail_CF.Add("累计三包", "GetDetail_Punish_Accu")

    End Sub
    Property theBu() As ERP.Bu
        Set(ByVal value As ERP.Bu)
            iBu = value
        End Set
        Get
            theBu = iBu
        End Get
    End Property
    ''' <summary>
    ''' fgReport gives access to the summary grid field fgCF, not to fgPro, despite the similar
    ''' names of the two properties.
    ''' </summary>
    Property fgReport() As C1.Win.C1FlexGrid.C1FlexGrid
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgCF = value
        End Set
        Get
            fgReport = fgCF
        End Get
    End Property
    ''' <summary>
    ''' fgReport_CF gives access to the product grid field fgPro.
    ''' </summary>
    Property fgReport_CF() As C1.Win.C1FlexGrid.C1FlexGrid
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgPro = value
        End Set
        Get
            fgReport_CF = fgPro
        End Get
    End Property
    Property fgInvTooMuch() As C1.Win.C1FlexGrid.C1FlexGrid
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgInvTM = value
        End Set
        Get
            fgInvTooMuch = fgInvTM
        End Get
    End Property
    Property fgDetail() As C1.Win.C1FlexGrid.C1FlexGrid
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgData = value
        End Set
        Get
            fgDetail = fgData
        End Get
    End Property
    Property fgDetail_Single() As C1.Win.C1FlexGrid.C1FlexGrid
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgData_Single = value
        End Set
        Get
            fgDetail_Single = fgData_Single
        End Get
    End Property
    Property ShowCellInfoLabel() As C1.Win.C1Ribbon.RibbonLabel
        Set(ByVal value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = value
        End Set
        Get
            ShowCellInfoLabel = lbl
        End Get
    End Property
    Property txtColDes() As TextBox
        Set(ByVal value As TextBox)
            _txtColDes = value
        End Set
        Get
            txtColDes = _txtColDes
        End Get
    End Property
    Property PanelDetailDes() As C1.Win.C1SplitContainer.C1SplitterPanel
        Set(ByVal value As C1.Win.C1SplitContainer.C1SplitterPanel)
            _PanelDetailDes = value
        End Set
        Get
            PanelDetailDes = _PanelDetailDes
        End Get
    End Property
    Property fgSingle() As C1.Win.C1FlexGrid.C1FlexGrid
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgSinglePro = value
        End Set
        Get
            fgSingle = fgSinglePro
        End Get
    End Property
    Property fgTotal() As C1.Win.C1FlexGrid.C1FlexGrid
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgCFTotals = value
        End Set
        Get
            fgTotal = fgCFTotals
        End Get
    End Property

    ''' <summary>
    ''' Only stores the period. No grid is refreshed until a Show_ or Load_ method runs.
    ''' </summary>
    Public Sub Ini_Date(ByVal _Ye As Integer, ByVal _Mo As Integer)
        Me.Ye = _Ye
        Me.Mo = _Mo
    End Sub

    ''' <summary>
    ''' Assigns through the properties. fgSingle, fgTotal, fgInvTooMuch and fgDetail_Single are not
    ''' set here and must be assigned through their own properties before code that uses them.
    ''' </summary>
    Public Sub Ini_Control(ByVal _fgReport As C1.Win.C1FlexGrid.C1FlexGrid, _
                           ByVal _fgReport_CF As C1.Win.C1FlexGrid.C1FlexGrid, _
                           ByVal _fgDetail As C1.Win.C1FlexGrid.C1FlexGrid, _
                           ByVal _ShowLabel As C1.Win.C1Ribbon.RibbonLabel, _
                           ByVal _PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel, _
                           ByVal _txtColDes As TextBox)
        fgReport = _fgReport
        fgReport_CF = _fgReport_CF
        fgDetail = _fgDetail
        ShowCellInfoLabel = _ShowLabel
        PanelDetailDes = _PanelDetailDes
        txtColDes = _txtColDes
    End Sub

    ''' <summary>
    ''' Resets _CF_ID and computes totals for Ye/Mo. The grid stays hidden while the data source is
    ''' replaced and formatted, so intermediate states are not painted. Column headers are set up
    ''' before merging and formatting because those steps work on the columns. Clears Current_SR
    ''' once the grid is shown again.
    ''' </summary>
    Public Sub Show_Sale_Report()
        Show_Process("开始查询数据")
        _CF_ID = 0
        Dim dt As DataTable = Real_Time_Stat_Sale_Total(Ye, Mo, True)
        Show_Process("加载并处理显示格式")
        fgCF.Visible = False
        fgCF.DataSource = dt
        SetupColumnHeaderTotal(fgCF)
        Merge_Data(fgCF)
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        fgCF.Visible = True
        Show_Process("")
        Current_SR = Nothing
    End Sub

    ''' <summary>
    ''' Same display pipeline as Show_Sale_Report, but the data comes from
    ''' Load_Real_Time_Stat_Sale_Total instead of a computation for Ye/Mo. Unlike Show_Sale_Report,
    ''' it leaves Current_SR unchanged.
    ''' </summary>
    Public Sub Load_Sale_Report()
        _CF_ID = 0
        Show_Process("开始查询数据")
        Dim dt As DataTable = Load_Real_Time_Stat_Sale_Total(True)
        Show_Process("加载并处理显示格式")
        fgCF.Visible = False
        fgCF.DataSource = dt
        SetupColumnHeaderTotal(fgCF)
        Merge_Data(fgCF)
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        fgCF.Visible = True
        Show_Process("")
    End Sub

    ''' <summary>
    ''' Does nothing when no label is set. Application.DoEvents lets the label repaint during long
    ''' synchronous queries, but it also handles any other pending UI messages, so user actions can
    ''' run in the middle of a report.
    ''' </summary>
    Public Sub Show_Process(ByVal txt As String)
        If ShowCellInfoLabel IsNot Nothing Then
            ShowCellInfoLabel.Text = txt
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Filters the already loaded dtMR by currency C instead of querying the database again, and
    ''' shows no progress messages.
    ''' </summary>
    Public Sub Show_Sale_Report(ByVal C As ERP.t_Currency)
        ShowCurrency = C
        _CF_ID = 0
        Dim dt As DataTable = Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, C, Nothing)
        fgCF.Visible = False
        fgCF.DataSource = dt
        SetupColumnHeaderTotal(fgCF)
        Merge_Data(fgCF)
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        fgCF.Visible = True
    End Sub

    Public Sub Show_Sale_Report_UpdateMoneyExchange()
        Add_Or_Update_MoneyExchange_Row(fgCF)
    End Sub

    ''' <summary>
    ''' Uses a different pipeline from the summary grid: column setup, then merge and format, then
    ''' facility-specific formatting and hiding of sum columns, with CFSubTotal last so subtotals
    ''' are built on the final layout.
    ''' </summary>
    Public Sub Show_Sale_Product_Report()
        fgPro.DataSource = dtMR
        fgPro.Visible = False
        SetupColumnHeader(fgPro)
        Merge_Data(fgPro)
        Format_Data(fgPro)
        Format_Data_CF(fgPro)
        Hide_Sum_Cols(fgPro)
        CFSubTotal(fgPro)
        fgPro.Visible = True
    End Sub

    ''' <summary>
    ''' Stores the facility and product IDs in Single_CF_ID and Single_PS_ID, then calls
    ''' Remove_Fg_Handle before Set_Fg_Handle on each call, and binds the detail rows for the given
    ''' date range to fgSinglePro.
    ''' </summary>
    Public Sub Show_Sale_Report_Single_Product(ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal StartDate As Date, ByVal EndDate As Date)
        Me.Single_CF_ID = CF_ID
        Me.Single_PS_ID = PS_ID
        Remove_Fg_Handle()
        Set_Fg_Handle()
        Dim dt As DataTable = Real_Time_Stat_Sale_Single_Product(CF_ID, PS_ID, StartDate, EndDate)
        fgSinglePro.DataSource = dt
        SetupColumnHeader_Single_Product(fgSinglePro)
    End Sub

    ''' <summary>
    ''' Returns one row per facility, currency and product, with inventory movement, invoicing,
    ''' payment and year-to-date columns. Cal_All_Cols is passed to Block_Price_Cols for each row.
    ''' </summary>
    Public Function Real_Time_Stat_Sale(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        ' 上月结余
        ' + 公司出库
        ' + 配套入库
        ' + 客户退件给公司
        ' + 外库退件给公司
        ' + 不合格入库
        ' + 其它入库
        ' - 配套出库
        ' - 备品出库
        ' - 提取客户退件
        ' - 零售出库
        ' - 0公里
        ' - 三包

        If ShowCellInfoLabel IsNot Nothing Then
            ShowCellInfoLabel.Text = ""
        End If

        ' Side effect: the period used here becomes the object's period, so later calls that read
        ' Ye/Mo use the same month.
        Me.Ye = _Ye
        Me.Mo = _Mo

        ' The previous period is derived from the first day of Ye/Mo through DataControl.DC and
        ' feeds the opening on-way and not-invoiced queries.
        Dim _Ye_Lm As Integer = DataControl.DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim _Mo_Lm As Integer = DataControl.DC.GetLM_Mo(New Date(Ye, Mo, 1))

        ''======================Step1:检索库存=====================
        Show_Process(theBu.Name & ".检索本月出入库")
        Dim strSQL As String
        strSQL = SQL_Get_AW_CF()
        dtAW_CF = DataControl.DC.GetTable(strSQL)

        strSQL = SQL_Inv_Lm()
        Dim inv_lm As DataTable = DataControl.DC.GetTable(strSQL)

        ' On-way stock is queried twice, once for the previous period (opening) and once for Ye/Mo
        ' (closing). Get_Onway_Adjustment is then called for the current period only.
        strSQL = SQL_OnWay_V3(_Ye_Lm, _Mo_Lm)
        Dim OnwayLM As DataTable = DataControl.DC.GetTable(strSQL)
        strSQL = SQL_OnWay_V3(Ye, Mo)
        Dim OnWay As DataTable = DataControl.DC.GetTable(strSQL)
        Get_Onway_Adjustment(Ye, Mo)

        strSQL = SQL_Local_Out()
        Dim local_out As DataTable = DataControl.DC.GetTable(strSQL)
        strSQL = SQL_Local_CF_Return()
        Dim local_cf_return As DataTable = DataControl.DC.GetTable(strSQL)
        strSQL = SQL_Local_AW_Return()
        Dim local_AW_return As DataTable = DataControl.DC.GetTable(strSQL)

        ''' Xu ly cot In_Out
        strSQL = SQL_In_Out()
        Dim In_Out As DataTable = DataControl.DC.GetTable(strSQL)

        strSQL = SQL_Inv()
        Dim inv As DataTable = DataControl.DC.GetTable(strSQL)
        ''=============Step2:检索结算============
        Show_Process(theBu.Name & ".检索结算数据")
        ' Uses December of the year before the _Ye argument, that is year _Ye - 1 with month 12.
        strSQL = SQL_Not_Invoiced_Qty(_Ye - 1, 12)
        Dim Not_Invoiced_Qty_Lm As DataTable = DataControl.DC.GetTable(strSQL)
        ' Not-invoiced quantities are taken at the previous-period cut here and at the Ye/Mo cut
        ' further down. Both tables are passed on as balances to the row-filling steps.
        strSQL = SQL_Not_Invoiced_Qty(_Ye_Lm, _Mo_Lm)
        Dim Not_Invoiced_Qty As DataTable = DataControl.DC.GetTable(strSQL)
        strSQL = SQL_Invoiced()
        Dim Invoiced As DataTable = DataControl.DC.GetTable(strSQL)
        strSQL = SQL_Not_Invoiced_Qty(Ye, Mo)
        Dim Not_Invoiced_Qty_Current As DataTable = DataControl.DC.GetTable(strSQL)
        strSQL = SQL_Invoiced_Normal()
        Dim Invoiced_Normal As DataTable = DataControl.DC.GetTable(strSQL)

        strSQL = SQL_Sale_Adjust()
        Dim sale_adj As DataTable = DataControl.DC.GetTable(strSQL)

        strSQL = SQL_Invoiced_Normal_Not()
        Dim Invoiced_Normal_Not As DataTable = DataControl.DC.GetTable(strSQL)
        ''=============Step3:检索支付数据============
        Show_Process(theBu.Name & ".检索支付数据")

        strSQL = SQL_Get_Price()
        Dim dtPrice As DataTable = DataControl.DC.GetTable(strSQL)
        strSQL = SQL_Get_OldPrice()
        Dim dtPriceOld As DataTable = DataControl.DC.GetTable(strSQL)
        strSQL = SQL_Get_Price_Future()
        Dim dtPriceFuture As DataTable = DataControl.DC.GetTable(strSQL)

        ' Prices are published in the public fields before the rows are built.
        SharePrice = dtPrice
        ShareOldPrice = dtPriceOld
        ShareFuturePrice = dtPriceFuture

        ' All three receivable and payment queries use the same AfterKPI settle scope, so the
        ' opening balance, payments and closing balance cover the same scope.
        strSQL = SQL_NotPay_Lm(ERP.t_Sale_Report.SettleScope.AfterKPI)
        Dim not_pay_lm As DataTable = DataControl.DC.GetTable(strSQL)
        strSQL = SQL_Pay(ERP.t_Sale_Report.SettleScope.AfterKPI)
        Dim Pay As DataTable = DataControl.DC.GetTable(strSQL)
        strSQL = SQL_NotPay(ERP.t_Sale_Report.SettleScope.AfterKPI)
        Dim not_pay As DataTable = DataControl.DC.GetTable(strSQL)

        strSQL = SQL_Warrent_Punish()
        Dim dtWarrentPunish As DataTable = DataControl.DC.GetTable(strSQL)

        strSQL = SQL_Warrent_Punish_Kou()
        Dim Warrent_Punish_Kou As DataTable = DataControl.DC.GetTable(strSQL)

        Show_Process(theBu.Name & ".检索年度累计数据")
        strSQL = SQL_In_Out_Accu()
        Dim In_Out_Accu As DataTable = DataControl.DC.GetTable(strSQL)

        strSQL = SQL_Local_Out_Accu()
        Dim Local_Out_Accu As DataTable = DataControl.DC.GetTable(strSQL)

        strSQL = SQL_Invoiced_Accu()
        Dim Invoiced_Accu As DataTable = DataControl.DC.GetTable(strSQL)
        strSQL = SQL_Pay_Accu(ERP.t_Sale_Report.SettleScope.AfterKPI)
        Dim Pay_Accu As DataTable = DataControl.DC.GetTable(strSQL)
        strSQL = SQL_Warrent_Punish_Accu()
        Dim Warrent_Punish_Accu As DataTable = DataControl.DC.GetTable(strSQL)
        strSQL = SQL_Warrent_Punish_Kou_Accu()
        Dim Warrent_Punish_Kou_Accu As DataTable = DataControl.DC.GetTable(strSQL)

        strSQL = SQL_NotPay_PS()
        Dim dtPS_NotPay As DataTable = DataControl.DC.GetTable(strSQL)
        strSQL = SQL_NotPay_PS2()
        Dim dtPS_NotPay2 As DataTable = DataControl.DC.GetTable(strSQL)

        ' Supplies the schema for NewRow. Rows are only ever appended to this table.
        Dim main As DataTable = DataControl.DC.GetTable(Me.SQL_Get_Main)

        ' The facility, facility-currency and product lists are each built from the same set of
        ' query results, so a facility or product appears when at least one of those tables holds
        ' it.
        Dim CFList = GetCFList(local_out, inv_lm, OnwayLM, In_Out_Accu, inv, OnWay, _
                               Not_Invoiced_Qty, Invoiced_Accu, Not_Invoiced_Qty_Current, not_pay, _
                               not_pay_lm, dtPS_NotPay, dtPS_NotPay2)
        Dim dtCFInfo = New ERP.t_Customer_Facility().DictionaryMe(CFList)
        ' Each entry carries a facility ID in Item1 and a currency ID in Item2, so a facility with
        ' two currencies is processed twice in the loop below.
        Dim CFCurrencyList = GetCFCurrencyList(local_out, inv_lm, OnwayLM, In_Out_Accu, inv, OnWay, _
                                               Not_Invoiced_Qty, Invoiced_Accu, Not_Invoiced_Qty_Current, not_pay, _
                                               not_pay_lm, dtPS_NotPay, dtPS_NotPay2)
        Dim PSList = GetPSList(local_out, inv_lm, OnwayLM, In_Out_Accu, inv, OnWay, _
                               Not_Invoiced_Qty, Invoiced_Accu, Not_Invoiced_Qty_Current, _
                                dtPS_NotPay, dtPS_NotPay2)
        ' Product details for every listed facility and product are loaded in one query and reused
        ' inside the loop.
        Dim dtProInfo = DataControl.DC.GetTable(SQL_Get_Main_Product_Info(CFList, PSList))

        Application.DoEvents()

        ''========================TINH TONG THANH 1 DATATABLE=============
        Show_Process(theBu.Name & ".计算合成查询报表")

        ' Each facility-currency pair runs two more database queries below, so run time grows with
        ' the number of pairs.
        For Each obj In CFCurrencyList
            Dim CF_ID = obj.Item1
            Dim CurrencyID = obj.Item2


            Dim newPSList As List(Of Long)
            newPSList = GetCF_PSList(CF_ID, inv_lm, OnwayLM, In_Out_Accu, inv, OnWay, _
                                    Not_Invoiced_Qty, Invoiced_Accu, Not_Invoiced_Qty_Current, _
                                    dtPS_NotPay, dtPS_NotPay2)
            ' For facilities in MultiCurrencyCFList, the product list is narrowed to the products
            ' that belong to CurrencyID, so the other currency's pass does not repeat them.
            If MultiCurrencyCFList.Contains(CF_ID) Then
                newPSList = GET_CF_Currency_PSList(newPSList, dtProInfo, CF_ID, CurrencyID)

            End If

            ' These two year-to-date tables are specific to the facility and are fetched inside
            ' the loop, unlike the other accumulated tables.
            strSQL = SQL_Local_Out_Accu_Before_AW_Start(CF_ID)
            Dim Local_Out_Accu_Before_AW_Start As DataTable = DataControl.DC.GetTable(strSQL)
            strSQL = SQL_Local_CF_Return_Accu(CF_ID)
            Dim Local_CF_Return_Accu As DataTable = DataControl.DC.GetTable(strSQL)

            Dim infoMainCF As ERP.t_Customer_Facility = dtCFInfo(CF_ID)

            For Each PS In newPSList

                Dim dr As DataRow = main.NewRow
                Fill_Dr_Product(dr, infoMainCF, CurrencyID, dtProInfo, PS)
                ' PSID is read back from the row after Fill_Dr_Product fills it, and both the list
                ' entry PS and PSID are passed to the price lookups.
                Dim PSID As Integer = CInt(dr("Product_ID"))

                ' The tax-inclusive and tax-free prices are rounded through FormatDot10. The
                ' back-tax price is passed on without that rounding.
                Dim Price As Decimal = DataControl.DC.FormatDot10(Get_PS_Price(dtPrice, _
                                                                            dtPriceOld, _
                                                                            dtPriceFuture, CF_ID, PS, PSID))
                Dim PriceNoTax As Decimal = DataControl.DC.FormatDot10(Get_PS_PriceNoTax(dtPrice, _
                                                                            dtPriceOld, _
                                                                            dtPriceFuture, CF_ID, PS, PSID))
                Dim PriceBackTax As Decimal = Get_PS_Price_Back(dtPrice, _
                                                            dtPriceOld, _
                                                            dtPriceFuture, CF_ID, PS, PSID)
                ' Order of filling: product fields, then inventory movement, then invoicing, then
                ' payment, then year-to-date figures. All of them write into the same row before
                ' it is added.
                Fill_Dr_IO(dr, CF_ID, PS, Price, PriceNoTax, PriceBackTax, OnwayLM, inv_lm, local_out, In_Out, OnWay, local_cf_return, local_AW_return, inv)

                Fill_Dr_Invoice(dr, CF_ID, PS, Price, PriceNoTax, Not_Invoiced_Qty, Invoiced_Normal, _
                                sale_adj, Invoiced_Normal_Not, Invoiced, Not_Invoiced_Qty_Current)

                ' Gets no product argument, so the payment figures depend only on the facility and
                ' the same values go on every product row of that facility.
                Fill_Dr_Pay(dr, CF_ID, not_pay_lm, Invoiced, Pay, dtWarrentPunish, Warrent_Punish_Kou, not_pay)

                Fill_Dr_Accu(dr, CF_ID, PS, Price, PriceNoTax, PriceBackTax, Local_Out_Accu, In_Out_Accu, Local_Out_Accu_Before_AW_Start, Local_CF_Return_Accu, _
                             Invoiced_Accu, Pay_Accu, Warrent_Punish_Accu, Warrent_Punish_Kou_Accu)

                main.Rows.Add(dr)

                ' Runs after the row is already in main, so it changes a row that is already part
                ' of the table.
                Block_Price_Cols(dr, Cal_All_Cols)
            Next
        Next

        ' Runs once, after all rows are built. The comma-separated names must match main's column
        ' captions exactly.
        DataControl.DC.CleanZero(main, "公司出库,配套入库,不合格入库,其它入库,配套出库,组装分拆,备品出库,零售出库,0公里,三包,其它出库,不合格结余,在途,含税单价,库存金额,结算本月入库,本月退件,结余金额,本月出库金额,累计出库,累计入库")
        Return main
    End Function

    Private Sub Fill_Dr()
    End Sub

End Class
