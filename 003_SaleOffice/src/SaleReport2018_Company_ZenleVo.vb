' Builds a monthly sales report per customer facility, product version and currency, and shows it
' in C1FlexGrid controls. Ini_Control hands over the grids and status label, and Ini_Date sets the
' period. Show_Sale_Report reaches Real_Time_Stat_Sale through Query_Basic_Data. That method runs
' a series of SQL queries, builds one row per facility, currency and product version, and lets
' SR_Company fill the quantity, invoice, payment and accumulated columns. The unfiltered result is
' cached in dtMR, so Load_Sale_Report, the currency overload of Show_Sale_Report and
' Show_Sale_Product_Report re-filter or re-bind it without querying again. Each display path hides
' its grid, binds it, and applies header, merge and format steps before showing it.
Imports ERP
Imports DataControl.DC
Imports ERP.ShareClass
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Math
Imports C1.Win.C1FlexGrid

Partial Public Class SaleReport2018_Company_ZenleVo

    ''' <summary>
    ''' Business unit whose Name prefixes each progress message in Real_Time_Stat_Sale; it is set
    ''' through theBu.
    ''' </summary>
    Dim iBu As Bu
    Dim fgData As C1FlexGrid
    ' Private WithEvents fgPro As C1FlexGrid  ' repeat; declared in SaleReport2018_Company_ZenleVo.GridEvents.vb
    Private WithEvents fgCFTotals As C1FlexGrid
    Private WithEvents _txtColDes As TextBox
    Dim CheckDetailStop As Boolean = False
    ''' <summary>
    ''' Both default to the current year and month when the instance is created; Ini_Date and every
    ''' call to Real_Time_Stat_Sale or Query_Basic_Data overwrite them.
    ''' </summary>
    Property Ye As Integer = Year(Today)
    Property Mo As Integer = Month(Today)
    ''' <summary>
    ''' Unfiltered report table cached by Query_Basic_Data and read by the display methods that take
    ''' no period. Methods that declare a local dtMR shadow this field, so they must write Me.dtMR
    ''' to update it.
    ''' </summary>
    Dim dtMR As DataTable
    ''' <summary>
    ''' These price tables are loaded in Real_Time_Stat_Sale and also handed to SR_Company, so after
    ''' a query both objects hold the same price data.
    ''' </summary>
    Dim SharePrice As DataTable
    Dim ShareOldPrice As DataTable
    Dim ShareFuturePrice As DataTable
    ''' <summary>
    ''' Loaded first in Real_Time_Stat_Sale and shared with SR_Company through its dtAW_CF.
    ''' </summary>
    Dim dtAW_CF As DataTable
    ''' <summary>
    ''' Customer facility IDs tested in Real_Time_Stat_Sale; a facility listed here has its product
    ''' version list narrowed to one currency on each pass.
    ''' </summary>
    Dim MultiCurrencyCFList As New List(Of Long)
    Dim _CurrencyList As List(Of t_Currency)
    ''' <summary>
    ''' Currency the displayed table is filtered to; it starts as the basic currency returned by
    ''' t_Currency.Get_Basic_Currency.
    ''' </summary>
    Dim _ShowCurrency As t_Currency = t_Currency.Get_Basic_Currency
    ''' <summary>
    ''' Shared maps from a report column caption to the name of the detail method for that column.
    ''' Paired quantity and amount captions share one method name; for example, both
    ''' accumulated-inbound captions map to GetDetail_LocalOut_Accu.
    ''' </summary>
    Public Shared DicColName_GetDetail As New Dictionary(Of String, String)
    Public Shared DicColName_GetDetail_CF As New Dictionary(Of String, String)
    Property CurrencyList As List(Of t_Currency)
        Get
            Return _CurrencyList
        End Get
        Set(value As List(Of t_Currency))
            _CurrencyList = value
        End Set
    End Property
    Property ShowCurrency As t_Currency
        Get
            Return _ShowCurrency
        End Get
        Set(value As t_Currency)
            _ShowCurrency = value
        End Set
    End Property
    Dim Current_SR As t_Sale_Report
    ''' <summary>
    ''' Company-level report object that Real_Time_Stat_Sale uses for price lookups and for filling
    ''' each row's figures; it must be set before a query runs.
    ''' </summary>
    Property SR_Company As SaleReport2018_Company
    Dim _SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.Until_LastDay
    Property SC As t_Sale_Report.SettleScope
        Get
            Return _SC
        End Get
        Set(value As t_Sale_Report.SettleScope)
            _SC = value
        End Set
    End Property
    Dim _drCF_Total As DataRow
    Public ReadOnly Property drCF_Total As DataRow
        Get
            Return _drCF_Total
        End Get
    End Property
    ''' <summary>
    ''' A shared constructor runs once per type before first use, so these Add calls never meet an
    ''' existing key. Any new caption must be unique within its dictionary, or Dictionary.Add
    ''' throws.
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

        ' Captions of the customer payment columns are kept in a separate map from the stock and
        ' invoice captions above.
        DicColName_GetDetail_CF.Add("应收款上月结余", "GetDetail_NotPayLM")
        DicColName_GetDetail_CF.Add("本月票额", "GetDetail_Invoiced")
        DicColName_GetDetail_CF.Add("转账", "GetDetail_Cash")
        DicColName_GetDetail_CF.Add("承兑", "GetDetail_Acceptance")
        DicColName_GetDetail_CF.Add("三包罚款", "GetDetail_Warrant_Money")
        DicColName_GetDetail_CF.Add("应收款本月结余", "GetDetail_NotPay")
        DicColName_GetDetail_CF.Add("累计回款", "GetDetail_Pay_Accu")
        DicColName_GetDetail_CF.Add("累计三包", "GetDetail_Punish_Accu")

    End Sub
    Property theBu As Bu
        Set(value As Bu)
            iBu = value
        End Set
        Get
            Return iBu
        End Get
    End Property
    ''' <summary>
    ''' fgReport reads and writes fgCF, the grid filled by Show_Sale_Report and Load_Sale_Report;
    ''' fgReport_CF below reads and writes fgPro, the grid filled by Show_Sale_Product_Report.
    ''' </summary>
    Property fgReport As C1FlexGrid
        Get
            Return fgCF
        End Get
        Set(value As C1FlexGrid)
            fgCF = value
        End Set
    End Property
    Property fgReport_CF As C1FlexGrid
        Get
            Return fgPro
        End Get
        Set(value As C1FlexGrid)
            fgPro = value
        End Set
    End Property
    Dim fgInvTM As C1FlexGrid
    Property fgInvTooMuch As C1FlexGrid
        Set(value As C1FlexGrid)
            fgInvTM = value
        End Set
        Get
            Return fgInvTM
        End Get
    End Property
    Property fgDetail As C1FlexGrid
        Get
            Return fgData
        End Get
        Set(value As C1FlexGrid)
            fgData = value
        End Set
    End Property
    ''' <summary>
    ''' fgTotal stores into fgCFTotals, which is declared WithEvents, so any Handles clauses for it
    ''' attach to the grid assigned here.
    ''' </summary>
    Property fgTotal As C1FlexGrid
        Get
            Return fgCFTotals
        End Get
        Set(value As C1FlexGrid)
            fgCFTotals = value
        End Set
    End Property
    Dim lbl As C1.Win.C1Ribbon.RibbonLabel

    Property ShowCellInfoLabel As C1.Win.C1Ribbon.RibbonLabel
        Get
            Return lbl
        End Get
        Set(value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = value
        End Set
    End Property
    Property txtColDes As TextBox
        Get
            Return _txtColDes
        End Get
        Set(value As TextBox)
            _txtColDes = value
        End Set
    End Property
    Property PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel
        Set(value As C1.Win.C1SplitContainer.C1SplitterPanel)
            _PanelDetailDes = value
        End Set
        Get
            Return _PanelDetailDes
        End Get
    End Property

    Public Event SR_Shown As SR_ShownEventHandler

    ''' <summary>
    ''' Only stores the period; no query runs until Show_Sale_Report.
    ''' </summary>
    Sub Ini_Date(ByVal _Ye As Integer, _Mo As Integer)
        Ye = _Ye
        Mo = _Mo
    End Sub

    ''' <summary>
    ''' Must be called before any Show_ or Load_ method, since those write to fgCF, fgPro and the
    ''' status label through the references stored here.
    ''' </summary>
    Sub Ini_Control(_fgReport As C1FlexGrid, _fgReport_CF As C1FlexGrid, _fgDetail As C1FlexGrid, _ShowLabel As C1.Win.C1Ribbon.RibbonLabel, _PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel, _txtColDes As TextBox)
        fgReport = _fgReport
        fgReport_CF = _fgReport_CF
        fgDetail = _fgDetail
        ShowCellInfoLabel = _ShowLabel
        PanelDetailDes = _PanelDetailDes
        txtColDes = _txtColDes
    End Sub

    Dim _CF_ID As Long = 0
    Dim ColDesChanged As Boolean = False
    ''' <summary>
    ''' Full refresh: clears _CF_ID, queries the period in Ye and Mo, and binds the
    ''' currency-filtered result to fgCF.
    ''' </summary>
    Sub Show_Sale_Report()
        _CF_ID = 0
        Show_Process("开始查询数据")
        Dim dtMR As DataTable
        dtMR = Real_Time_Stat_Sale_Total(Ye, Mo)
        Show_Process("加载并处理显示格式")

        ' The grid stays hidden while its data source and formatting change, so it does not
        ' repaint at each step; it is shown again only after Format_Data_Main.
        fgCF.Visible = False
        fgCF.DataSource = dtMR
        SetupColumnHeaderTotal(fgCF)

        Merge_Data(fgCF)
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        fgCF.Visible = True

        Show_Process("")
        ' Clears Current_SR after a fresh query.
        Current_SR = Nothing
    End Sub

    ''' <summary>
    ''' Rebinds fgCF from the cached Me.dtMR, filtered to ShowCurrency, without touching the
    ''' database. It relies on an earlier Show_Sale_Report or Query_Basic_Data having filled the
    ''' cache.
    ''' </summary>
    Sub Load_Sale_Report()
        Show_Process("开始查询数据")
        Dim dtMR As DataTable
        dtMR = Load_Real_Time_Stat_Sale_Total()
        Show_Process("加载并处理显示格式")

        fgCF.Visible = False
        fgCF.DataSource = dtMR
        SetupColumnHeaderTotal(fgCF)

        Merge_Data(fgCF)
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        fgCF.Visible = True

        Show_Process("")
    End Sub

    ''' <summary>
    ''' Sets the status text and calls Application.DoEvents so the label repaints while the long
    ''' synchronous query work continues on the UI thread. ShowCellInfoLabel must already be set
    ''' through Ini_Control.
    ''' </summary>
    Sub Show_Process(ByVal txt As String)
        ShowCellInfoLabel.Text = txt
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Stores C in ShowCurrency and re-filters the cached Me.dtMR with it, so later
    ''' Load_Sale_Report calls keep the same currency choice.
    ''' </summary>
    Sub Show_Sale_Report(ByVal C As t_Currency)
        ShowCurrency = C
        Dim dtMR As DataTable
        dtMR = Real_Time_Stat_Sale_Total_Filter_Currency(Me.dtMR, C, Nothing)
        fgCF.Visible = False
        fgCF.DataSource = dtMR
        SetupColumnHeaderTotal(fgCF)

        Merge_Data(fgCF)
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        fgCF.Visible = True

    End Sub

    ''' <summary>
    ''' Delegates to Add_Or_Update_MoneyExchange_Row on fgCF and leaves the bound data and formats
    ''' as they are.
    ''' </summary>
    Sub Show_Sale_Report_UpdateMoneyExchange()
        Add_Or_Update_MoneyExchange_Row(fgCF)
    End Sub

    ''' <summary>
    ''' Binds the whole cached Me.dtMR to fgPro rather than a currency-filtered copy. It then
    ''' applies product-level formatting, hides the sum columns and adds per-facility subtotals
    ''' through CFSubTotal.
    ''' </summary>
    Sub Show_Sale_Product_Report()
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


#Region "各行数据检索函数"

    ''' <summary>
    ''' Builds the unfiltered report table for the given month. It loads all source tables, works
    ''' out the facility and currency pairs and their product versions, then creates one row per
    ''' version per pair. Cal_All_Cols is passed on to Block_Price_Cols for each row.
    ''' </summary>
    Function Real_Time_Stat_Sale(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        Dim Until_Ye, Until_Mo As Integer
        If lbl IsNot Nothing Then
            lbl.Text = ""
        End If


        Ye = _Ye
        Mo = _Mo

        ' The period that GetLM_Ye and GetLM_Mo derive from the first day of (Ye, Mo) is queried
        ' alongside (Ye, Mo) itself for on-way and not-invoiced quantities. This gives a prior
        ' figure next to each current one.
        Until_Ye = GetLM_Ye(New Date(Ye, Mo, 1))
        Until_Mo = GetLM_Mo(New Date(Ye, Mo, 1))

        Show_Process(theBu.Name + ".检索本月出入库")
        Dim sql As String
        sql = SQL_Get_AW_CF()
        ' dtAW_CF must be loaded and passed to SR_Company before any of the Fill_Dr_ calls below
        ' use it.
        dtAW_CF = GetTable(sql, True)
        SR_Company.dtAW_CF = dtAW_CF

        sql = SQL_Inv_Lm()
        Dim dtInvLm As DataTable = GetTable(sql, True)

        sql = SQL_OnWay_V3(Until_Ye, Until_Mo)
        Dim dtOnWayLm As DataTable = GetTable(sql, True)

        sql = SQL_OnWay_V3(Ye, Mo)
        Dim dtOnWay As DataTable = GetTable(sql, True)

        sql = SQL_Local_Out()
        Dim dtLocalOut As DataTable = GetTable(sql, True)

        sql = SQL_Local_CF_Return()
        Dim dtLocalCFReturn As DataTable = GetTable(sql, True)

        sql = SQL_Local_AW_Return()
        Dim dtLocalAWReturn As DataTable = GetTable(sql, True)

        sql = SQL_In_Out()
        Dim dtIO As DataTable = GetTable(sql, True)

        sql = SQL_Inv()
        Dim dtInv As DataTable = GetTable(sql, True)

        Show_Process(theBu.Name + ".检索结算数据")

        sql = SQL_Not_Invoiced_Qty(Ye - 1, 12)
        Dim dtNotInvoicedLastYear As DataTable = GetTable(sql, True)

        sql = SQL_Not_Invoiced_Qty(Until_Ye, Until_Mo)
        Dim dtNotInvoicedLm As DataTable = GetTable(sql, True)

        sql = SQL_Invoiced()
        Dim dtInvoiced As DataTable = GetTable(sql, True)

        sql = SQL_Not_Invoiced_Qty(Ye, Mo)
        Dim dtNotInvoiced As DataTable = GetTable(sql, True)

        sql = SQL_Invoiced_Normal()
        Dim dtInvoiced_Normal As DataTable = GetTable(sql, True)

        sql = SQL_Invoiced_Normal_Adjust()
        Dim dtInvoiced_Normal_Adjust As DataTable = GetTable(sql, True)

        sql = SQL_Sale_Adjust()
        Dim dtSaleAdjust As DataTable = GetTable(sql, True)

        sql = SQL_Invoiced_Normal_Not()
        Dim dtInvoiced_Normal_Not As DataTable = GetTable(sql, True)

        Show_Process(theBu.Name + ".检索支付数据")

        ' Current, old and future price tables are read once here and reused for every row; they
        ' are also stored on this object and on SR_Company.
        sql = SQL_Get_Price()
        Dim dtPrice As DataTable = GetTable(sql, True)
        sql = SQL_Get_OldPrice()
        Dim dtOldPrice As DataTable = GetTable(sql, True)
        sql = SQL_Get_Price_Future()
        Dim dtPrice_Future As DataTable = GetTable(sql, True)
        SharePrice = dtPrice
        ShareOldPrice = dtOldPrice
        ShareFuturePrice = dtPrice_Future

        SR_Company.SharePrice = SharePrice
        SR_Company.ShareOldPrice = ShareOldPrice
        SR_Company.ShareFuturePrice = dtPrice_Future

        sql = SQL_NotPay_Lm()
        Dim dtNotPayLm As DataTable = GetTable(sql, True)

        sql = SQL_Pay()
        Dim dtPay As DataTable = GetTable(sql, True)

        sql = SQL_NotPay()
        Dim dtNotPay As DataTable = GetTable(sql, True)

        sql = SQL_Warrent_Punish()
        Dim dtWarrent_Punish As DataTable = GetTable(sql, True)

        sql = SQL_Warrent_Punish_Kou()
        Dim dtWarrent_Punish_Kou As DataTable = GetTable(sql, True)


        Show_Process(theBu.Name + ".检索年度累计数据")

        sql = SQL_In_Out_Accu()
        Dim dtIOAccu As DataTable = GetTable(sql, True)

        sql = SQL_Local_Out_Accu()
        Dim dtLocalOut_Accu As DataTable = GetTable(sql, True)

        sql = SQL_Invoiced_Accu()
        Dim dtInvoiced_Accu As DataTable = GetTable(sql, True)

        sql = SQL_Pay_Accu()
        Dim dtPay_Accu As DataTable = GetTable(sql, True)

        sql = SQL_Warrent_Punish_Accu()
        Dim dtWarrent_Punish_Accu As DataTable = GetTable(sql, True)

        sql = SQL_Warrent_Punish_Kou_Accu()
        Dim dtWarrent_Punish_Kou_Accu As DataTable = GetTable(sql, True)

        sql = SQL_NotPay_PS()
        Dim dtNotPayPS As DataTable = GetTable(sql, True)

        sql = SQL_NotPay_PS2()
        Dim dtNotPayPS2 As DataTable = GetTable(sql, True)

        Dim dtNew As DataTable = GetTable(SQL_Get_Main(), True)
        ' All three lists are drawn from the same source tables. CFList and PSList feed one
        ' product information query, and CFCurrencyList yields the (facility ID, currency) pairs
        ' that drive the loop below.
        Dim CFList = GetCFList(dtLocalOut, dtInvLm, dtOnWayLm, dtIOAccu, dtInv, dtOnWay, dtNotInvoicedLm, dtInvoiced_Accu, _
                               dtNotInvoiced, dtNotPay, dtNotPayLm, dtNotPayPS, dtNotPayPS2)
        Dim CFCurrencyList = GetCFCurrencyList(dtLocalOut, dtInvLm, dtOnWayLm, dtIOAccu, dtInv, dtOnWay, dtNotInvoicedLm, dtInvoiced_Accu, _
                   dtNotInvoiced, dtNotPay, dtNotPayLm, dtNotPayPS, dtNotPayPS2) '多币种客户、币种的列表
        Dim PSList As List(Of Long) = GetPSList(dtLocalOut, dtInvLm, dtOnWayLm, dtIOAccu, dtInv, dtOnWay, dtNotInvoicedLm, dtInvoiced_Accu, _
                               dtNotInvoiced, dtNotPayPS, dtNotPayPS2)

        ' One query fetches product details for all listed facilities and versions at once, so
        ' Fill_Dr_Product can look rows up in memory instead of loading each version separately.
        sql = SQL_Get_Main_Product_Info(CFList, PSList)
        Dim dtPS_Info As DataTable = GetTable(sql, True)

        Application.DoEvents()
        Show_Process(theBu.Name + ".计算合成查询报表")
        Dim PS_List As List(Of Long)
        ' Each pass handles one facility in one currency, so a facility with two currencies is
        ' processed twice and gets two separate sets of rows.
        For Each TP As Tuple(Of Long, Integer) In CFCurrencyList
            Dim CF_ID As Long = TP.Item1
            Dim Currency As Integer = TP.Item2
            PS_List = GetCF_PSList(CF_ID, dtInvLm, dtOnWayLm, dtIOAccu, dtInv, dtOnWay, dtNotInvoicedLm, dtInvoiced_Accu, _
                               dtNotInvoiced, dtNotPayPS, dtNotPayPS2)
            ' For a facility in MultiCurrencyCFList, the version list is narrowed with dtPS_Info
            ' to the current currency; otherwise every version found for the facility is used.
            If MultiCurrencyCFList.Contains(CF_ID) Then
                PS_List = GET_CF_Currency_PSList(PS_List, dtPS_Info, CF_ID, Currency)
            End If

            ' These two queries run once per facility and currency pair, not once per report, so
            ' their cost grows with the number of pairs.
            sql = SQL_Local_Out_Accu_Before_AW_Start(CF_ID)
            Dim dtLocalOutAccuCF_BeforeAWStart As DataTable = GetTable(sql, True)

            sql = SQL_Local_CF_Return_Accu(CF_ID)
            Dim dtLocalCFReturnAccu As DataTable = GetTable(sql, True)

            Dim cf = New ERP.t_Customer_Facility(CF_ID)
            For Each PS_ID As Long In PS_List
                Dim dr As DataRow = dtNew.NewRow
                ' Product columns are filled first because Product_ID, read on the next line,
                ' comes from them and is needed by the price lookups.
                Fill_Dr_Product(dr, cf, Currency, dtPS_Info, PS_ID)
                Dim Product_ID As Integer = dr("Product_ID")
                ' Price and PriceNoTax are rounded through FormatDot10 before use; Price_Back is
                ' passed on as returned.
                Dim Price As Decimal = FormatDot10(SR_Company.Get_PS_Price(dtPrice, dtOldPrice, dtPrice_Future, CF_ID, PS_ID, Product_ID))
                Dim PriceNoTax As Decimal = FormatDot10(SR_Company.Get_PS_PriceNoTax(dtPrice, dtOldPrice, dtPrice_Future, CF_ID, PS_ID, Product_ID))
                Dim Price_Back As Decimal = SR_Company.Get_PS_Price_Back(dtPrice, dtOldPrice, dtPrice_Future, CF_ID, PS_ID, Product_ID)

                ' Each SR_Company call fills its own group of columns from the tables loaded
                ' above: stock movements, then invoices, then payments, then year-to-date totals.
                SR_Company.Fill_Dr_IO(dr, CF_ID, PS_ID, Price, PriceNoTax, Price_Back, dtOnWayLm, dtInvLm, dtLocalOut, dtIO, dtOnWay, dtLocalCFReturn, dtLocalAWReturn, dtInv)
                SR_Company.Fill_Dr_Invoice(dr, CF_ID, PS_ID, Price, PriceNoTax, dtNotInvoicedLm, dtInvoiced_Normal, _
                    dtSaleAdjust, dtInvoiced_Normal_Not, dtInvoiced, dtNotInvoiced)
                SR_Company.Fill_Dr_Pay(dr, CF_ID, dtNotPayLm, dtInvoiced, dtPay, dtWarrent_Punish, dtWarrent_Punish_Kou, dtNotPay)
                SR_Company.Fill_Dr_Accu(dr, CF_ID, PS_ID, Price, PriceNoTax, Price_Back, dtLocalOut_Accu, dtIOAccu, dtLocalOutAccuCF_BeforeAWStart, dtLocalCFReturnAccu, dtInvoiced_Accu, dtPay_Accu, dtWarrent_Punish_Accu, dtWarrent_Punish_Kou_Accu)
                ' For every row, whatever the fill calls wrote into 三包罚款 and 累计三包 is overwritten
                ' with zero.
                dr("三包罚款") = 0
                dr("累计三包") = 0

                ' The row is added to dtNew before Block_Price_Cols runs, so that call sees a row
                ' already attached to the table.
                dtNew.Rows.Add(dr)
                Block_Price_Cols(dr, Cal_All_Cols)
            Next
        Next
        ' CleanZero receives a single comma-separated string naming the quantity and amount
        ' columns, applied across the whole table.
        CleanZero(dtNew, "公司出库,配套入库,不合格入库,其它入库,配套出库,组装分拆,备品出库,零售出库,0公里,三包,其它出库,不合格结余,在途,含税单价,库存金额,结算本月入库,本月退件,结余金额,本月出库金额,累计出库,累计入库")

        Return dtNew
    End Function

    ''' <summary>
    ''' Copies the identifying columns of a facility and product version into dr. Values come from
    ''' the matching row of dtPS when one exists; otherwise a t_Ps_Version is built for PS_ID and
    ''' read through its product and program.
    ''' </summary>
    Private Sub Fill_Dr_Product(ByVal dr As DataRow, ByVal CF As t_Customer_Facility, ByVal Currency As Integer, ByVal dtPS As DataTable, ByVal PS_ID As Long)
        ' Only the first row with this PS_ID is used.
        Dim drPS As DataRow = Find_In_Table_First_Row(dtPS, "PS_ID", PS_ID)
        If drPS IsNot Nothing Then
            dr("Customer_ID") = CF.f_Customer_ID
            dr("客户集团") = CF.Customer.Show_Name
            dr("CF_ID") = CF.IDValue
            dr("客户") = CF.f_CF_Chinese_Name
            dr("Currency") = Currency
            dr("项目") = drPS("Program_Name")
            dr("No") = drPS("NO")
            dr("Product_ID") = drPS("Product_ID")
            dr("PS_ID") = PS_ID
            dr("Item_ID") = drPS("Item_ID")
            dr("名称") = drPS("Product_Chinese_Name")
            dr("编码") = drPS("Abb")
            dr("客户图号") = drPS("Product_PartNo")
            dr("版本") = drPS("PS_Version")
        Else
            ' Loads the version object for this one row when the batch query returned nothing for
            ' PS_ID. This branch fills the same columns as the branch above except No.
            Dim PS_ = New t_Ps_Version(PS_ID)
            dr("Customer_ID") = CF.f_Customer_ID
            dr("客户集团") = CF.Customer.Show_Name
            dr("CF_ID") = CF.IDValue
            dr("客户") = CF.f_CF_Chinese_Name
            dr("Currency") = Currency
            dr("项目") = PS_.Product.Program.f_Program_Name
            dr("Product_ID") = PS_.f_Product_ID
            dr("PS_ID") = PS_ID
            dr("Item_ID") = PS_.Product.f_Item_ID
            dr("名称") = PS_.Product.f_Product_Chinese_Name
            dr("编码") = PS_.Product.f_Abb
            dr("客户图号") = PS_.Product.f_Product_PartNo
            dr("版本") = PS_.f_PS_Version

        End If
    End Sub

    ''' <summary>
    ''' Runs Real_Time_Stat_Sale for the period and caches its unfiltered result in Me.dtMR for the
    ''' display methods that reuse it.
    ''' </summary>
    Private Sub Query_Basic_Data(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True)
        Dim Until_Ye, Until_Mo As Integer
        Dim dtMR As DataTable
        If lbl IsNot Nothing Then
            lbl.Text = ""
        End If

        Ye = _Ye
        Mo = _Mo

        Until_Ye = GetLM_Ye(New Date(Ye, Mo, 1))
        Until_Mo = GetLM_Mo(New Date(Ye, Mo, 1))

        ' Cal_All_Cols passes straight through to Real_Time_Stat_Sale.
        dtMR = Real_Time_Stat_Sale(_Ye, _Mo, Cal_All_Cols)
        Me.dtMR = dtMR
    End Sub

    ''' <summary>
    ''' Refreshes the cache through Query_Basic_Data, then returns only the part for ShowCurrency.
    ''' </summary>
    Function Real_Time_Stat_Sale_Total(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        Query_Basic_Data(_Ye, _Mo, Cal_All_Cols)
        Return Real_Time_Stat_Sale_Total_Filter_Currency(Me.dtMR, ShowCurrency, Nothing)
    End Function

    ''' <summary>
    ''' Runs no query; it filters whatever Query_Basic_Data last cached.
    ''' </summary>
    Function Load_Real_Time_Stat_Sale_Total(Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        Return Real_Time_Stat_Sale_Total_Filter_Currency(Me.dtMR, ShowCurrency, Nothing)
    End Function

#End Region

End Class
