' Holds the selection state for a sale report: a warehouse, a t_Awarehouse, a business unit, a
' ledger book, a year and month, and a display currency. It also holds references to the grids and
' controls that show the report. Callers first pass in that state with Ini_Data or Ini_Date, and
' the controls with Ini_Control. The Show and Load methods then produce a DataTable, bind it to a
' grid and run the header, merge and format routines on it. The shared dictionaries, filled once
' by the shared constructor, tie each report column caption to a detail routine name and to its
' captions in two header rows.
Imports C1.Win.C1FlexGrid

Partial Public Class SaleReport2018_AW
    Private Wa As ERP.WareHouse 'Object lưu Warehouse đang chọn
    Private AW As ERP.t_Awarehouse
    Private iBook As ERP.Ac_Book 'Object lưu Sổ cái đang chọn
    Private iBu As ERP.Bu  'Object lưu Bộ phận đang chọn
    Private fgData As C1FlexGrid

#Region "khai báo"
    ''' <summary>
    ''' Because fgCF, fgPro and _txtColDes are WithEvents, any Handles-clause handlers in the class
    ''' move to the new control whenever the field is reassigned, including through the fgReport,
    ''' fgReport_CF and txtColDes setters.
    ''' </summary>
    Private WithEvents fgCF As C1FlexGrid
    Private WithEvents fgPro As C1FlexGrid
    Private WithEvents _txtColDes As System.Windows.Forms.TextBox
    Private CheckDetailStop As Boolean = False
    ''' <summary>
    ''' Year and month default to today's date when the instance is built, so a report shown before
    ''' Ini_Date or Ini_Data uses the current month.
    ''' </summary>
    Private _Ye As Integer = Year(Date.Today)
    Private _Mo As Integer = Month(Date.Today)
    ''' <summary>
    ''' dtMR is the source for both the currency-filtered summary and the product grid, and neither
    ''' of those methods assigns it, so it must already hold report data when they run.
    ''' </summary>
    Private dtMR As DataTable
    Private SharePrice As DataTable
    Private ShareOldPrice As DataTable
    Private MultiCurrencyCFList As List(Of Long) = New List(Of Long)
    ''' <summary>
    ''' Ye and Mo are the period that Show_Sale_Report passes to Real_Time_Stat_Sale_Total; the
    ''' setters do no range checking, so any integer is accepted.
    ''' </summary>
    Public Property Ye() As Integer
        Get
            Return _Ye
        End Get
        Set(ByVal value As Integer)
            _Ye = value
        End Set
    End Property
    Public Property Mo() As Integer
        Get
            Return _Mo
        End Get
        Set(ByVal value As Integer)
            _Mo = value
        End Set
    End Property
    Private _CurrencyList As List(Of ERP.t_Currency)

    Public Property CurrencyList() As List(Of ERP.t_Currency)
        Get
            Return _CurrencyList
        End Get
        Set(ByVal value As List(Of ERP.t_Currency))
            _CurrencyList = value
        End Set
    End Property
    ''' <summary>
    ''' The initializer runs for each instance, so every new report starts in the basic currency
    ''' until Show_Sale_Report(C) or the setter changes it.
    ''' </summary>
    Private _ShowCurrency As ERP.t_Currency = ERP.t_Currency.Get_Basic_Currency
    Public Property ShowCurrency() As ERP.t_Currency
        Get
            Return _ShowCurrency
        End Get
        Set(ByVal value As ERP.t_Currency)
            _ShowCurrency = value
        End Set
    End Property
    ''' <summary>
    ''' Shared, so one copy serves every instance of the class. Keys are column captions and values
    ''' are detail routine names held as strings. DicColName_GetDetail covers the quantity and
    ''' amount columns, and DicColName_GetDetail_CF covers the receivable and payment columns.
    ''' </summary>
    Public Shared DicColName_GetDetail As New Dictionary(Of String, String)
    Public Shared DicColName_GetDetail_CF As New Dictionary(Of String, String)
    Private Current_SR As ERP.t_Sale_Report
    ''' <summary>
    ''' HeaderRowZero gives each column's caption for the top header row, and HeaderRowOne gives its
    ''' caption for the second row; key columns such as 年 or CF_ID map to themselves in both.
    ''' </summary>
    Public Shared HeaderRowZero As New Dictionary(Of String, String)
    Public Shared HeaderRowOne As New Dictionary(Of String, String)
    ''' <summary>
    ''' Runs once, before the class is first used. Dictionary.Add throws on a duplicate key, so
    ''' adding a caption twice makes this constructor fail and leaves the type unusable for the rest
    ''' of the process. When adding a column, give it a new key in each dictionary it belongs to.
    ''' </summary>
    Shared Sub New()
        ' Several captions share one routine: the quantity column 上月结余 and its amount column
        ' 上月结余金额 both map to GetDetail_InvLm, so either cell leads to the same detail lookup.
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
        ' 结算金额 and 结算数量 both resolve to GetDetail_InvoicedNormalQty, while 累计结算数量 and 累计结算金额 below
        ' map to two different routines.
        DicColName_GetDetail.Add("结算金额", "GetDetail_InvoicedNormalQty")
        DicColName_GetDetail.Add("结算数量", "GetDetail_InvoicedNormalQty")
        DicColName_GetDetail.Add("其它发票金额", "GetDetail_InvoicedNormalNotQty")
        DicColName_GetDetail.Add("本月退件", "GetDetail_NotGoodIn")
        DicColName_GetDetail.Add("结算本月结余", "GetDetail_NotInvoiced")
        DicColName_GetDetail.Add("累计入库", "GetDetail_SetIn_Accu")
        DicColName_GetDetail.Add("累计入库金额", "GetDetail_SetIn_Accu")
        DicColName_GetDetail.Add("累计出库", "GetDetail_SetOut_Accu")
        DicColName_GetDetail.Add("累计出库金额", "GetDetail_SetOut_Accu")
        DicColName_GetDetail.Add("累计结算数量", "GetDetail_Invoiced_Accu")
        DicColName_GetDetail.Add("累计结算金额", "GetDetail_Invoiced_Value_Accu")

        DicColName_GetDetail_CF.Add("应收款上月结余", "GetDetail_NotPayLM")
        DicColName_GetDetail_CF.Add("本月票额", "GetDetail_Invoiced")
        DicColName_GetDetail_CF.Add("转账", "GetDetail_Cash")
        DicColName_GetDetail_CF.Add("承兑", "GetDetail_Acceptance")
        DicColName_GetDetail_CF.Add("三包罚款", "GetDetail_Warrant_Money")
        DicColName_GetDetail_CF.Add("应收款本月结余", "GetDetail_NotPay")
        DicColName_GetDetail_CF.Add("累计回款", "GetDetail_Pay_Accu")
        DicColName_GetDetail_CF.Add("累计三包", "GetDetail_Punish_Accu")

        HeaderRowZero.Add("年", "年")
        HeaderRowZero.Add("月", "月")
        HeaderRowZero.Add("Customer_ID", "Customer_ID")
        HeaderRowZero.Add("客户集团", "客户集团")
        HeaderRowZero.Add("CF_ID", "CF_ID")
        HeaderRowZero.Add("客户", "客户")
        HeaderRowZero.Add("Currency", "Currency")
        HeaderRowZero.Add("项目", "项目")
        HeaderRowZero.Add("No", "No")
        HeaderRowZero.Add("Product_ID", "Product_ID")
        HeaderRowZero.Add("PS_ID", "PS_ID")
        HeaderRowZero.Add("Item_ID", "Item_ID")
        HeaderRowZero.Add("名称", "名称")
        HeaderRowZero.Add("编码", "编码")
        HeaderRowZero.Add("客户图号", "客户图号")
        HeaderRowZero.Add("版本", "版本")


        ' Top-row captions repeat across consecutive columns: the seven columns from 公司出库 through
        ' 其它入库 all carry 本月入库 in row zero.
        HeaderRowZero.Add("上月结余", "外库上月结余")
        HeaderRowZero.Add("上月结余金额", "外库上月结余")
        HeaderRowZero.Add("公司出库", "本月入库")
        HeaderRowZero.Add("配套入库", "本月入库")
        HeaderRowZero.Add("客户退件给公司", "本月入库")
        HeaderRowZero.Add("外库退件给公司", "本月入库")
        HeaderRowZero.Add("本月入库小计", "本月入库")
        HeaderRowZero.Add("本月入库金额", "本月入库")
        HeaderRowZero.Add("其它入库", "本月入库")

        HeaderRowZero.Add("配套出库", "本月客户提取出库")
        HeaderRowZero.Add("备品出库", "本月客户提取出库")
        HeaderRowZero.Add("提取客户退件", "本月客户提取出库")
        HeaderRowZero.Add("客户提取小计", "本月客户提取出库")
        HeaderRowZero.Add("客户提取金额", "本月客户提取出库")
        HeaderRowZero.Add("零售出库", "本月客户提取出库")
        HeaderRowZero.Add("组装分拆", "本月客户提取出库")
        HeaderRowZero.Add("其它出库", "本月客户提取出库")
        HeaderRowZero.Add("结余客户退件", "本月客户提取出库")


        HeaderRowZero.Add("本月结余", "外库本月结余")
        HeaderRowZero.Add("合格结余", "外库本月结余")
        HeaderRowZero.Add("不合格结余", "外库本月结余")
        HeaderRowZero.Add("在途", "外库本月结余")
        HeaderRowZero.Add("库存金额", "外库本月结余")

        HeaderRowZero.Add("结算上月结余", "客户结算开票")
        HeaderRowZero.Add("结算上月结余金额", "客户结算开票")
        HeaderRowZero.Add("结算本月入库", "客户结算开票")
        HeaderRowZero.Add("结算数量", "客户结算开票")
        HeaderRowZero.Add("含税单价", "客户结算开票")
        HeaderRowZero.Add("不含税单价", "客户结算开票")
        HeaderRowZero.Add("结算金额", "客户结算开票")
        HeaderRowZero.Add("结算价差金额", "客户结算开票")
        HeaderRowZero.Add("销售调整数量", "客户结算开票")
        HeaderRowZero.Add("销售调整金额", "客户结算开票")
        HeaderRowZero.Add("其它发票金额", "客户结算开票")
        HeaderRowZero.Add("结算金额小计", "客户结算开票")
        HeaderRowZero.Add("结算本月结余", "客户结算开票")
        HeaderRowZero.Add("结余金额", "客户结算开票")

        HeaderRowZero.Add("应收款上月结余", "应收款")
        HeaderRowZero.Add("本月票额", "应收款")
        HeaderRowZero.Add("转账", "应收款")
        HeaderRowZero.Add("承兑", "应收款")
        HeaderRowZero.Add("回款小计", "应收款")
        HeaderRowZero.Add("三包罚款", "应收款")
        HeaderRowZero.Add("应收款本月结余", "应收款")

        HeaderRowZero.Add("累计入库", "累计")
        HeaderRowZero.Add("累计入库金额", "累计")
        HeaderRowZero.Add("累计出库", "累计")
        HeaderRowZero.Add("累计出库金额", "累计")
        HeaderRowZero.Add("累计结算数量", "累计")
        HeaderRowZero.Add("累计结算金额", "累计")
        HeaderRowZero.Add("累计回款", "累计")
        HeaderRowZero.Add("累计三包", "累计")

        HeaderRowOne.Add("年", "年")
        HeaderRowOne.Add("月", "月")
        HeaderRowOne.Add("Customer_ID", "Customer_ID")
        HeaderRowOne.Add("客户集团", "客户集团")
        HeaderRowOne.Add("CF_ID", "CF_ID")
        HeaderRowOne.Add("客户", "客户")
        HeaderRowOne.Add("Currency", "Currency")
        HeaderRowOne.Add("项目", "项目")
        HeaderRowOne.Add("No", "No")
        HeaderRowOne.Add("Product_ID", "Product_ID")
        HeaderRowOne.Add("PS_ID", "PS_ID")
        HeaderRowOne.Add("Item_ID", "Item_ID")
        HeaderRowOne.Add("名称", "名称")
        HeaderRowOne.Add("编码", "编码")
        HeaderRowOne.Add("客户图号", "客户图号")
        HeaderRowOne.Add("版本", "版本")


        ' Second-row captions split those groups further: 公司出库 and 配套入库 both get 入库, and the two
        ' return columns get 退件, all under the same top-row 本月入库. For example, 合格结余 resolves to
        ' 外库本月结余 in row zero and to 其中 in row one.
        HeaderRowOne.Add("上月结余", "上月结余数量")
        HeaderRowOne.Add("上月结余金额", "上月结余金额")
        HeaderRowOne.Add("公司出库", "入库")
        HeaderRowOne.Add("配套入库", "入库")
        HeaderRowOne.Add("客户退件给公司", "退件")
        HeaderRowOne.Add("外库退件给公司", "退件")
        HeaderRowOne.Add("本月入库小计", "本月入库小计")
        HeaderRowOne.Add("本月入库金额", "本月入库小计")
        HeaderRowOne.Add("其它入库", "其它")

        HeaderRowOne.Add("配套出库", "客户提取")
        HeaderRowOne.Add("备品出库", "客户提取")
        HeaderRowOne.Add("提取客户退件", "客户退件给公司")
        HeaderRowOne.Add("客户提取小计", "客户提取小计")
        HeaderRowOne.Add("客户提取金额", "客户提取小计")

        HeaderRowOne.Add("零售出库", "零售")
        HeaderRowOne.Add("组装分拆", "组装分拆")
        HeaderRowOne.Add("其它出库", "其它")
        HeaderRowOne.Add("结余客户退件", "客户退件给外库")


        HeaderRowOne.Add("本月结余", "结余数量")
        HeaderRowOne.Add("合格结余", "其中")
        HeaderRowOne.Add("不合格结余", "其中")
        HeaderRowOne.Add("在途", "其中")
        HeaderRowOne.Add("库存金额", "库存金额")
        HeaderRowOne.Add("结算上月结余", "上月未结算结余")
        HeaderRowOne.Add("结算上月结余金额", "上月未结算结余")
        HeaderRowOne.Add("结算本月入库", "本月客户提取入库")
        HeaderRowOne.Add("结算数量", "本月结算(开票)")
        HeaderRowOne.Add("含税单价", "本月结算(开票)")
        HeaderRowOne.Add("不含税单价", "本月结算(开票)")
        HeaderRowOne.Add("结算金额", "本月结算(开票)")
        HeaderRowOne.Add("结算价差金额", "本月结算(开票)")

        HeaderRowOne.Add("销售调整数量", "销售调整")
        HeaderRowOne.Add("销售调整金额", "销售调整")

        HeaderRowOne.Add("其它发票金额", "本月结算(开票)")
        HeaderRowOne.Add("结算金额小计", "本月结算(开票)")
        HeaderRowOne.Add("结算本月结余", "本月未结算结余")
        HeaderRowOne.Add("结余金额", "本月未结算结余")


        HeaderRowOne.Add("应收款上月结余", "上月应收款结余")
        HeaderRowOne.Add("本月票额", "本月票额")
        HeaderRowOne.Add("转账", "本月回款金额")
        HeaderRowOne.Add("承兑", "本月回款金额")
        HeaderRowOne.Add("回款小计", "本月回款金额")
        HeaderRowOne.Add("三包罚款", "本月其它货款(扣款)")
        HeaderRowOne.Add("应收款本月结余", "本月应收款结余")

        HeaderRowOne.Add("累计入库", "入库")
        HeaderRowOne.Add("累计入库金额", "入库")
        HeaderRowOne.Add("累计出库", "客户提取")
        HeaderRowOne.Add("累计出库金额", "客户提取")
        HeaderRowOne.Add("累计结算数量", "结算(开票)")
        HeaderRowOne.Add("累计结算金额", "结算(开票)")
        HeaderRowOne.Add("累计回款", "回款")
        HeaderRowOne.Add("累计三包", "其它货款(扣款)累计")

    End Sub
    ''' <summary>
    ''' lbl backs ShowCellInfoLabel, which Show_Process writes to, so it must be set through
    ''' Ini_Control before any Show or Load call.
    ''' </summary>
    Private fgInvTM As C1.Win.C1FlexGrid.C1FlexGrid, lbl As C1.Win.C1Ribbon.RibbonLabel
    ''' <summary>
    ''' _CF_ID is reset to 0 at the start of every Show_Sale_Report() run.
    ''' </summary>
    Private _CF_ID As Long = 0
    Private ColDesChanged As Boolean = False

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
    Public Property theBu() As ERP.Bu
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
    ''' fgReport stores into fgCF, the grid that every summary Show and Load method binds;
    ''' fgReport_CF stores into fgPro, the grid bound by Show_Sale_Product_Report.
    ''' </summary>
    Public Property fgReport() As C1FlexGrid
        Get
            Return fgCF
        End Get
        Set(ByVal value As C1FlexGrid)
            fgCF = value
        End Set
    End Property
    Public Property fgReport_CF() As C1FlexGrid
        Get
            Return fgPro
        End Get
        Set(ByVal value As C1FlexGrid)
            fgPro = value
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
    Public Property fgDetail() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgData
        End Get
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgData = value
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
    Public Property txtColDes() As System.Windows.Forms.TextBox
        Get
            Return _txtColDes
        End Get
        Set(ByVal value As System.Windows.Forms.TextBox)
            _txtColDes = value
        End Set
    End Property
    Public Property PanelDetailDes() As C1.Win.C1SplitContainer.C1SplitterPanel
        Get
            Return _PanelDetailDes
        End Get
        Set(ByVal value As C1.Win.C1SplitContainer.C1SplitterPanel)
            _PanelDetailDes = value
        End Set
    End Property
    ''' <summary>
    ''' The parameters shadow the _Ye and _Mo fields inside this method, so the values go in through
    ''' the Ye and Mo properties rather than directly into the fields.
    ''' </summary>
    Public Sub Ini_Date(ByVal _Ye As Integer, ByVal _Mo As Integer)
        Me.Ye = _Ye
        Me.Mo = _Mo
    End Sub
    ''' <summary>
    ''' Sets the whole selection in one call. Wa and AW are assigned directly and the rest through
    ''' their properties, which store the values unchanged, so the result is the same either way.
    ''' </summary>
    Public Sub Ini_Data(ByVal _W As ERP.WareHouse, ByVal _AW As ERP.t_Awarehouse, ByVal _B As ERP.Bu, ByVal _Ab As ERP.Ac_Book, ByVal _Ye As Integer, ByVal _Mo As Integer)
        Wa = _W
        AW = _AW
        Me.theBu = _B
        Me.Ac_Book = _Ab
        Me.Ye = _Ye
        Me.Mo = _Mo
    End Sub
    ''' <summary>
    ''' All six controls must be supplied before any Show or Load method runs, because those methods
    ''' use fgCF, fgPro and the label without checking for Nothing.
    ''' </summary>
    Public Sub Ini_Control(ByVal _fgReport As C1.Win.C1FlexGrid.C1FlexGrid, _
                           ByVal _fgReport_CF As C1.Win.C1FlexGrid.C1FlexGrid, _
                           ByVal _fgDetail As C1.Win.C1FlexGrid.C1FlexGrid, _
                           ByVal _ShowLabel As C1.Win.C1Ribbon.RibbonLabel, _
                           ByVal _PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel, _
                           ByVal _txtColDes As System.Windows.Forms.TextBox)
        Me.fgReport = _fgReport
        Me.fgReport_CF = _fgReport_CF
        Me.fgDetail = _fgDetail
        Me.ShowCellInfoLabel = _ShowLabel
        Me.PanelDetailDes = _PanelDetailDes
        Me.txtColDes = _txtColDes

    End Sub
    ''' <summary>
    ''' Re-queries the report for the stored Ye and Mo, clearing _CF_ID first and Current_SR last,
    ''' so no earlier selection carries over into a fresh run.
    ''' </summary>
    Public Sub Show_Sale_Report()
        Show_Process("开始查询数据")
        _CF_ID = 0
        Dim dt As DataTable = Real_Time_Stat_Sale_Total(Ye, Mo, True)

        Show_Process("加载并处理显示格式")
        ' The grid stays hidden while the table is bound and its headers, merges and formats are
        ' applied, so it repaints once when made visible again. Each summary path runs the same
        ' four formatting steps in the same order.
        fgCF.Visible = False
        fgCF.DataSource = dt
        SetupColumnHeaderTotal(fgCF)
        Merge_Data(fgCF)
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        fgCF.Visible = True
        ' An empty string clears the progress label once the grid is shown.
        Show_Process("")
        Current_SR = Nothing
    End Sub
    ''' <summary>
    ''' Unlike Show_Sale_Report, this takes no period from Ye and Mo and leaves _CF_ID and
    ''' Current_SR as they were.
    ''' </summary>
    Public Sub Load_Sale_Report()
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
    ''' Application.DoEvents lets the form process pending messages, so the new label text is
    ''' painted before the caller goes on to a long query or formatting step. It also processes any
    ''' other queued input at that moment.
    ''' </summary>
    Public Sub Show_Process(ByVal txt As String)
        Me.ShowCellInfoLabel.Text = txt
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Changes the display currency and rebuilds the summary from dtMR filtered by it, without a
    ''' new query. ShowCurrency is set first, so it already holds C while the grid is formatted.
    ''' </summary>
    Public Sub Show_Sale_Report(ByVal C As ERP.t_Currency)
        Me.ShowCurrency = C
        Dim dt As DataTable = Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, C)
        fgCF.DataSource = dt
        fgCF.Visible = False
        SetupColumnHeaderTotal(fgCF)
        Merge_Data(fgCF)
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        fgCF.Visible = True
    End Sub
    ''' <summary>
    ''' Only adds or updates the MoneyExchange row on the grid already shown; the grid is not
    ''' rebound.
    ''' </summary>
    Public Sub Show_Sale_Report_UpdateMoneyExchange()
        Add_Or_Update_MoneyExchange_Row(fgCF)
    End Sub
    ''' <summary>
    ''' Binds dtMR itself, not a filtered copy, to fgPro and runs the product-grid sequence. It uses
    ''' SetupColumnHeader instead of the summary header routine and Format_Data_CF in place of
    ''' Format_Data_Main, then runs Hide_Sum_Cols and CFSubTotal after formatting.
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
#End Region
End Class
