' Builds a monthly sales report across one or more business units by running a
' SaleReport2018_Company instance for each unit and merging their product tables into one. The
' merged table is shown in a total grid, a per-item product grid, a single-product month grid and
' detail grids. Statistics flow from Real_Time_Stat_Sale into dtMR, which the currency filter, the
' per-item view, Save and Load all read. The SR field holds the instance that formatting and
' single-unit queries delegate to, and SR_List holds one instance per unit for multi-unit detail
' queries. A statistic run or a Load must come before the display, detail, check and save methods,
' because they depend on dtMR, SR and SR_List. Entering a total-grid cell filters dtMR into the
' product grid, and entering a product cell loads detail rows and the editable column description.
Option Explicit On
Imports C1.Win.C1FlexGrid
Imports DataControl
Imports ERP.ERP_RALDATEC
Imports C1_Common.CCommon

Public Class SaleReport2018_Companys
    Private iBu As ERP.Bu
    Private iBuList As List(Of ERP.Bu)
    Private fgData As C1FlexGrid
    Private fgData_Single As C1FlexGrid
    ''' <summary>
    ''' fgCF is the total grid exposed as fgReport, fgPro is the per-item product grid exposed as
    ''' fgReport_CF, and fgSinglePro is the month-by-month grid of one product exposed as fgSingle;
    ''' the first two also get EnterCell handlers through Handles clauses and Set_Fg_Handle.
    ''' </summary>
    Private WithEvents fgCF As C1FlexGrid
    Private WithEvents fgPro As C1FlexGrid
    Private WithEvents fgSinglePro As C1FlexGrid

    Private WithEvents _txtColDes As TextBox

    ''' <summary>
    ''' Set by CheckReportWithDetailSum_Stop and polled once per row by CheckReportWithDetailSum, so
    ''' a running check can be ended from the UI between rows.
    ''' </summary>
    Private CheckDetailStop As Boolean = False

    ''' <summary>
    ''' Default to the current year and month until Ini_Date, Real_Time_Stat_Sale or
    ''' Query_Basic_Data overwrite them; Save and Load use these values as the report period.
    ''' </summary>
    Private _Ye As Integer = Year(Today())
    Private _Mo As Integer = Month(Today())

    ''' <summary>
    ''' Combined product table from the last statistic run or Load; the total grid, the product
    ''' grid, Save and the per-item filter are all built from it.
    ''' </summary>
    Private dtMR As DataTable
    Private SharePrice As DataTable
    Private ShareOldPrice As DataTable
    ''' <summary>
    ''' Replaced on every statistic run, single-product run and Load_SR_List; after a multi-unit run
    ''' it refers to the last unit's instance, and after Load_SR_List to the first.
    ''' </summary>
    Private SR As New SaleReport2018_Company
    ''' <summary>
    ''' One instance per business unit, in BuList order, used when detail queries must be run for
    ''' every unit and when saving.
    ''' </summary>
    Private SR_List As New List(Of SaleReport2018_Company)
    Private MultiCurrencyCFList As New List(Of Long)

    Private _CurrencyList As List(Of ERP.t_Currency)
    ''' <summary>
    ''' Starts as the value of ERP.t_Currency.Get_Basic_Currency and is replaced by the first unit's
    ''' currency after each statistic run, or by the first stored currency after Load.
    ''' </summary>
    Private _ShowCurrency As ERP.t_Currency = ERP.t_Currency.Get_Basic_Currency()
    ''' <summary>
    ''' Holds the report last saved or loaded; a fresh statistic run sets it back to Nothing.
    ''' </summary>
    Private Current_SR As ERP.t_Sale_Report
    ''' <summary>
    ''' Blank row of the total grid's table filled from the grid's last row by GetTotalDataRow.
    ''' </summary>
    Private _drCF_Total As DataRow

    Private fgInvTM As C1FlexGrid
    Private lbl As C1.Win.C1Ribbon.RibbonLabel
    Private _PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel

    Public Event SR_Shown()
    Public Sub New()

    End Sub
    Public Property Ye As Integer
        Get
            Return _Ye
        End Get
        Set(ByVal value As Integer)
            _Ye = value
        End Set
    End Property
    Public Property Mo As Integer
        Get
            Return _Mo
        End Get
        Set(ByVal value As Integer)
            _Mo = value
        End Set
    End Property
    Public Property CurrencyList As List(Of ERP.t_Currency)
        Get
            Return _CurrencyList
        End Get
        Set(ByVal value As List(Of ERP.t_Currency))
            _CurrencyList = value
        End Set
    End Property
    Public Property ShowCurrency As ERP.t_Currency
        Get
            Return _ShowCurrency
        End Get
        Set(ByVal value As ERP.t_Currency)
            _ShowCurrency = value
        End Set
    End Property
    Public Property theBu As ERP.Bu
        Get
            Return iBu
        End Get
        Set(ByVal value As ERP.Bu)
            iBu = value
        End Set
    End Property
    Public Property BuList As List(Of ERP.Bu)
        Get
            Return iBuList
        End Get
        Set(ByVal value As List(Of ERP.Bu))
            iBuList = value
        End Set
    End Property
    Public Property fgReport As C1FlexGrid
        Get
            Return fgCF
        End Get
        Set(ByVal value As C1FlexGrid)
            fgCF = value
        End Set
    End Property
    Public Property fgReport_CF As C1FlexGrid
        Get
            Return fgPro
        End Get
        Set(ByVal value As C1FlexGrid)
            fgPro = value
        End Set
    End Property
    Public Property fgInvTooMuch As C1FlexGrid
        Get
            Return fgInvTM
        End Get
        Set(ByVal value As C1FlexGrid)
            fgInvTM = value
        End Set
    End Property
    Public Property fgDetail As C1FlexGrid
        Get
            Return fgData
        End Get
        Set(ByVal value As C1FlexGrid)
            fgData = value
        End Set
    End Property
    Public Property fgDetail_Single As C1FlexGrid
        Get
            Return fgData_Single
        End Get
        Set(ByVal value As C1FlexGrid)
            fgData_Single = value
        End Set
    End Property
    Public Property fgSingle As C1FlexGrid
        Get
            Return fgSinglePro
        End Get
        Set(ByVal value As C1FlexGrid)
            fgSinglePro = value
        End Set
    End Property
    Public Property ShowCellInfoLabel As C1.Win.C1Ribbon.RibbonLabel
        Get
            Return lbl
        End Get
        Set(ByVal value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = value
        End Set
    End Property
    Public Property txtColDes As TextBox
        Get
            Return _txtColDes
        End Get
        Set(ByVal value As TextBox)
            _txtColDes = value
        End Set
    End Property
    Public Property PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel
        Get
            Return _PanelDetailDes
        End Get
        Set(ByVal value As C1.Win.C1SplitContainer.C1SplitterPanel)
            _PanelDetailDes = value
        End Set
    End Property
    ''' <summary>
    ''' The parameters shadow the _Ye and _Mo fields, so the assignments go through the Ye and Mo
    ''' properties to reach the fields.
    ''' </summary>
    Public Sub Ini_Date(ByVal _Ye As Integer, ByVal _Mo As Integer)
        Ye = _Ye
        Mo = _Mo
    End Sub
    ''' <summary>
    ''' Runs a new statistic for Ye/Mo and binds the currency-filtered total to fgCF; the grid is
    ''' hidden while header, merge and format steps run so it is redrawn only once.
    ''' </summary>
    Public Sub Show_Sale_Report()
        Show_Process("开始查询数据")

        ' Resetting the last shown item to 0 makes the next EnterCell on fgCF rebuild fgPro even
        ' when the same item row is entered again.
        _CF_ID = 0
        Dim dt As DataTable = Real_Time_Stat_Sale_Total(Me.Ye, Me.Mo)

        Show_Process("加载并处理显示格式")
        fgCF.Visible = False
        fgCF.DataSource = dt
        SetupColumnHeaderTotal()
        Merge_Data(fgCF)
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        fgCF.Visible = True
        Show_Process("")
        ' Marks the shown data as newly calculated rather than saved or loaded.
        Current_SR = Nothing
    End Sub
    ''' <summary>
    ''' Same display chain as Show_Sale_Report but without querying: it filters whatever dtMR holds,
    ''' which Load sets just before calling this.
    ''' </summary>
    Public Sub Load_Sale_Report()
        Show_Process("开始查询数据")

        Dim dt As DataTable = Load_Real_Time_Stat_Sale_Total()

        Show_Process("加载并处理显示格式")
        fgCF.Visible = False
        fgCF.DataSource = dt
        SetupColumnHeaderTotal()
        Merge_Data(fgCF)
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        fgCF.Visible = True
        Show_Process("")
    End Sub
    ''' <summary>
    ''' DoEvents lets the label repaint before the long query or formatting step that follows, since
    ''' this runs on the UI thread.
    ''' </summary>
    Public Sub Show_Process(ByVal txt As String)
        ShowCellInfoLabel.Text = txt
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Switches the display currency by filtering the existing dtMR again, with no new query, and
    ''' then captures the grid's last row through GetTotalDataRow.
    ''' </summary>
    Public Sub Show_Sale_Report(ByVal C As ERP.t_Currency)
        Me.ShowCurrency = C
        Dim dt As DataTable = Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, C)
        fgCF.Visible = False
        fgCF.DataSource = dt
        SetupColumnHeaderTotal()
        Merge_Data(fgCF)
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        GetTotalDataRow(fgCF)
        fgCF.Visible = True
    End Sub
    Public Sub Show_Sale_Report_UpdateMoneyExchange()
        SR.Add_Or_Update_MoneyExchange_Row(fgCF)
    End Sub
    ''' <summary>
    ''' Binds the whole merged table to the product grid; the receivable columns are hidden and item
    ''' subtotals are added after formatting.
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
    ''' Passes the product and target grids to SR before querying; handlers are removed before being
    ''' added so repeated calls do not attach the EnterCell handlers twice.
    ''' </summary>
    Public Sub Show_Sale_Report_Single_Product(ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal StartDate As Date, ByVal EndDate As Date)
        SR.Single_CF_ID = CF_ID
        SR.Single_PS_ID = PS_ID
        SR.fgSingle = fgSingle
        SR.fgDetail_Single = fgDetail
        Remove_Fg_Handle()
        Set_Fg_Handle()
        Dim dt As DataTable = Real_Time_Stat_Sale_Single_Product(CF_ID, PS_ID, StartDate, EndDate)
        fgSinglePro.DataSource = dt
        SR.SetupColumnHeader_Single_Product(fgSinglePro)
    End Sub
    '总的函数，多个公司循环调用By公司的函数并进行累加
    Public Function Real_Time_Stat_Sale(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        ' The parameters shadow the fields of the same name, so these lines store the requested
        ' period through the properties.
        Ye = _Ye
        Mo = _Mo
        Dim LM_Ye = DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim LM_Mo = DC.GetLM_Mo(New Date(Ye, Mo, 1))
        Dim dto As DataTable
        ' Exactly one unit goes through the single-book path, more than one unit is merged, and an
        ' empty BuList returns Nothing.
        If iBuList.Count = 1 Then
            dto = One_Ac_Book_Stat(Ye, Mo, Cal_All_Cols)
        ElseIf iBuList.Count > 1 Then
            dto = More_Ac_Book_Stat(Ye, Mo, Cal_All_Cols)
        Else
            dto = Nothing
        End If
        Return dto
    End Function
    ''' <summary>
    ''' Uses theBu rather than an element of BuList, rebuilds SR and SR_List around that one
    ''' instance, and copies the display currency and currency list back from it.
    ''' </summary>
    Private Function One_Ac_Book_Stat(ByVal Ye As Integer, ByVal Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        SR = New SaleReport2018_Company
        SR.theBu = iBu
        SR.fgReport_CF = fgReport_CF
        SR.fgReport = fgReport
        SR.fgDetail = fgDetail
        SR.ShowCellInfoLabel = ShowCellInfoLabel
        SR.PanelDetailDes = PanelDetailDes
        ' Handlers are removed on the new instance before its statistic runs, so the shared grids
        ' do not get its EnterCell handlers in addition to this class's handlers.
        SR.Remove_Fg_Handle()
        SR_List.Clear()
        SR_List.Add(SR)
        Dim dto As DataTable = SR.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
        ShowCurrency = SR.ShowCurrency
        CurrencyList = SR.CurrencyList
        Return dto
    End Function
    '当iBuList.Count>1的时候，不同公司循环调用By公司的函数并进行累加
    Private Function More_Ac_Book_Stat(ByVal Ye As Integer, ByVal Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        ' Runs each unit in turn into its own SaleReport2018_Company instance, then folds every
        ' later non-empty table into the first one row by row.
        Dim AWList As New List(Of SaleReport2018_AW)
        Dim dtList As New List(Of DataTable)
        Dim dtNoRows As DataTable = Nothing
        Dim dto As DataTable
        Dim CF_IDList As List(Of Integer)

        SR_List.Clear()
        For i As Integer = 0 To iBuList.Count - 1
            SR = New SaleReport2018_Company
            SR.theBu = iBuList(i)
            SR.fgReport = fgReport
            SR.fgDetail = fgDetail
            SR.fgReport_CF = Me.fgReport_CF
            SR.ShowCellInfoLabel = Me.ShowCellInfoLabel
            SR.PanelDetailDes = Me.PanelDetailDes
            SR.Ye = Ye
            SR.Mo = Mo
            SR.Remove_Fg_Handle()
            Dim dti As DataTable = SR.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
            ' The first unit sets the display currency and the currency list; later units only add
            ' currencies that are not yet in the list, so the list becomes a union without
            ' duplicates.
            If i = 0 Then
                ShowCurrency = SR.ShowCurrency
                CurrencyList = SR.CurrencyList
            Else
                For j As Integer = 0 To SR.CurrencyList.Count - 1
                    If CurrencyList.Contains(SR.CurrencyList(j)) = False Then
                        CurrencyList.Add(SR.CurrencyList(j))
                    End If
                Next
            End If
            ' A table with no rows is remembered rather than merged, so an empty result still
            ' carries the column layout.
            If dti IsNot Nothing AndAlso dti.Rows.Count > 0 Then
                dtList.Add(dti)
            ElseIf dti IsNot Nothing Then
                dtNoRows = dti
            End If
            SR_List.Add(SR)
        Next
        ' The first unit that returned rows becomes the base table, and every later table is
        ' folded into it. If no unit returns rows, the empty table of the last unit is returned.
        If dtList.Count = 0 Then Return dtNoRows
        dto = dtList(0)
        For i As Integer = 1 To dtList.Count - 1
            Dim dt = dtList(i)
            ' Reset for each source table so the special item columns are combined at most once
            ' per item and per source table.
            CF_IDList = New List(Of Integer)
            For j As Integer = 0 To dt.Rows.Count - 1
                Dim dr = dt.Rows(j)
                Dim CF_ID As Integer = dr("CF_ID")
                Dim CF_Des As String = DC.Isnull(dr("项目"), "")
                Dim Product_ID As Integer = dr("Product_ID")
                Dim PS_ID As Integer = dr("PS_ID")
                ' A row is matched on the pair of item and product ids; rows that match only on
                ' the item are inserted near their item group instead of being summed.
                Dim drf = DC.Find_In_Table_First_Row(dto, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID})
                If drf Is Nothing Then
                    Dim CF_Row = DC.Find_In_Table_First_Row(dto, "CF_ID", New Object() {CF_ID})
                    ' The item is new to the base table, so the whole row is appended at the end
                    ' and the item is marked as handled.
                    If CF_Row Is Nothing Then
                        DC.AppendRow(dto, dr)
                        CF_IDList.Add(CF_ID)
                    Else
                        ' Picks an insert position from the narrowest match that exists: the last
                        ' row with the same item, description and product, then the same item and
                        ' description, then the same item. For example, if the base rows 0–1
                        ' belong to item 7 with the same description and the incoming product is
                        ' new, the row goes in at index 2.
                        Dim iRow_Product = DC.GetLastIndexOfRow(dto, "CF_ID", CF_ID, "项目", CF_Des, "Product_ID", Product_ID)
                        Dim iRow_CF_Des = DC.GetLastIndexOfRow(dto, "CF_ID", CF_ID, "项目", CF_Des)
                        Dim iRow_CF_ID = DC.GetLastIndexOfRow(dto, "CF_ID", CLng(CF_ID))
                        If iRow_CF_ID = -1 And iRow_CF_Des = -1 And iRow_Product = -1 Then
                            DC.AppendRow(dto, dr)
                        Else
                            If iRow_Product >= 0 Then
                                DC.InsertRow(dto, dr, iRow_Product + 1)
                            ElseIf iRow_CF_Des >= 0 Then
                                DC.InsertRow(dto, dr, iRow_CF_Des + 1)
                            Else
                                DC.InsertRow(dto, dr, iRow_CF_ID + 1)
                            End If

                        End If
                        If CF_IDList.Contains(CF_ID) = False Then
                            '如果属于不同公司但是项目一样，需要把所有特殊的项目行都加到一行中
                            Dim drfList = dto.Select("CF_ID=" & CF_ID)
                            Dim drn = dto.NewRow()
                            DC.CopyRow(CF_Row, drn)
                            For k As Integer = 0 To drfList.Length - 1
                                DC.Row_Plus(drfList(k), drn, dr, SaleReport2018_AW.CF_SpecialCols)
                            Next
                            CF_IDList.Add(CF_ID)
                        End If
                    End If
                Else
                    ' Same item and product already present: the group sum columns of the incoming
                    ' row are added into the existing row in place.
                    Dim drn As DataRow = dto.NewRow
                    DC.CopyRow(drf, drn)
                    DC.Row_Plus(drf, drf, dr, SaleReport2018_AW.GroupSumCols)
                    If CF_IDList.Contains(CF_ID) = False Then
                        Dim drfList = dto.Select("CF_ID=" & CF_ID)
                        For k As Integer = 0 To drfList.Length - 1
                            DC.Row_Plus(drfList(k), drn, dr, SaleReport2018_AW.CF_SpecialCols)
                        Next
                        CF_IDList.Add(CF_ID)
                    End If
                End If
            Next

        Next
        Return dto
    End Function
    ''' <summary>
    ''' Clears the status label, stores the period, runs the statistic and keeps the result in dtMR
    ''' for the display and save methods.
    ''' </summary>
    Private Sub Query_Basic_Data(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True)
        If lbl Is Nothing = False Then
            lbl.Text = ""
        End If
        Ye = _Ye
        Mo = _Mo
        Dim LM_Ye = DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim LM_Mo = DC.GetLM_Mo(New Date(Ye, Mo, 1))
        Dim dt As DataTable = Real_Time_Stat_Sale(_Ye, _Mo, Cal_All_Cols)
        dtMR = dt
    End Sub
    ''' <summary>
    ''' The query has to run first, because the currency filter reads dtMR and ShowCurrency, and the
    ''' run sets both.
    ''' </summary>
    Public Function Real_Time_Stat_Sale_Total(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        Query_Basic_Data(_Ye, _Mo, Cal_All_Cols)
        Return Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, ShowCurrency)
    End Function
    ''' <summary>
    ''' Does not query; it depends on dtMR and ShowCurrency already holding data, as they do after
    ''' Load.
    ''' </summary>
    Public Function Load_Real_Time_Stat_Sale_Total(Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        Return Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, ShowCurrency)
    End Function

    ''' <summary>
    ''' Delegates to the current SR, passing the full BuList so the filter can take every unit into
    ''' account.
    ''' </summary>
    Public Function Real_Time_Stat_Sale_Total_Filter_Currency(ByVal dtDetail As DataTable, ByVal C As ERP.t_Currency) As DataTable
        Return SR.Real_Time_Stat_Sale_Total_Filter_Currency(dtDetail, C, iBuList)
    End Function
    ''' <summary>
    ''' With one unit the existing SR is reused as it stands; with several, every unit is queried
    ''' again into new instances.
    ''' </summary>
    Public Function Real_Time_Stat_Sale_Single_Product(ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As DataTable
        Dim dto As DataTable
        If iBuList.Count = 1 Then
            dto = SR.Real_Time_Stat_Sale_Single_Product(CF_ID, PS_ID, StartDate, EndDate)
        ElseIf iBuList.Count > 1 Then
            dto = More_Ac_Book_Stat_Single_Product(CF_ID, PS_ID, StartDate, EndDate)
        Else
            dto = Nothing
        End If
        Return dto
    End Function
    ''' <summary>
    ''' Parameters are declared without types and arrive as Object; each unit's month rows are
    ''' merged into the first non-empty table, keyed on year and month.
    ''' </summary>
    Private Function More_Ac_Book_Stat_Single_Product(ByVal CF_ID, ByVal PS_ID, ByVal StartDate, ByVal EndDate) As DataTable
        Dim dtList As New List(Of DataTable)
        Dim dto As DataTable
        SR_List.Clear()
        For i As Integer = 0 To iBuList.Count - 1
            SR = New SaleReport2018_Company
            SR.theBu = iBuList(i)
            SR.Single_CF_ID = CF_ID
            SR.Single_PS_ID = PS_ID
            '用于计算菊变子公司的时候需要传递数据至少的报表，而这个报表不显示到屏幕上，只是用于取数
            SR.fgSingle = fgSingle
            SR.fgDetail_Single = fgDetail
            SR.Remove_Fg_Handle()
            Dim dti As DataTable = SR.Real_Time_Stat_Sale_Single_Product(CF_ID, PS_ID, StartDate, EndDate)
            If dti IsNot Nothing AndAlso dti.Rows.Count > 0 Then
                dtList.Add(dti)
            End If

            SR_List.Add(SR)
        Next
        dto = dtList(0)
        For i As Integer = 1 To dtList.Count - 1
            Dim dt = dtList(i)
            For j As Integer = 0 To dt.Rows.Count - 1
                Dim dr = dt.Rows(j)
                Dim Ye As Integer = dr("年")
                Dim Mo As Integer = dr("月")
                ' A month not present in the base table is appended, and a month already present
                ' has its group sum columns added into the existing row.
                Dim drf = DC.Find_In_Table_First_Row(dto, "年,月", New Object() {Ye, Mo})
                If drf Is Nothing Then
                    DC.AppendRow(dto, dr)
                Else
                    Dim drn As DataRow = dto.NewRow
                    DC.CopyRow(drf, drn)
                    DC.Row_Plus(drf, drf, dr, SaleReport2018_AW.GroupSumCols)
                End If
            Next
        Next
        Return dto
    End Function
    Public Sub Hide_Sum_Cols(ByVal f As C1FlexGrid)
        ' Passes the comma-separated receivable column names together with False to
        ' cfg_Hide_Columns.
        cfg_Hide_Columns(f, "应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计回款,累计三包", False)
    End Sub
    ''' <summary>
    ''' This wrapper and the ones below forward to whatever instance SR currently refers to, and do
    ''' nothing when SR is Nothing.
    ''' </summary>
    Public Sub SetupColumnHeader(ByVal f As C1FlexGrid)
        If SR Is Nothing = False Then
            SR.SetupColumnHeader(f)
        End If
    End Sub

    Public Sub SetupColumnHeaderTotal()
        If SR Is Nothing = False Then
            SR.SetupColumnHeaderTotal(fgCF)
        End If
    End Sub
    Public Sub SetupColumnHeader_Q()
        If SR Is Nothing = False Then
            SR.SetupColumnHeader_Q()
        End If
    End Sub
    Public Sub Merge_Data(ByVal f As C1FlexGrid)
        If SR Is Nothing = False Then
            SR.Merge_Data(f)
        End If
    End Sub
    Public Sub Merge_Data_Q()
        If SR Is Nothing = False Then
            SR.Merge_Data_Q()
        End If
    End Sub
    Public Sub Merge_Data_InvTM()
        If SR Is Nothing = False Then
            SR.Merge_Data_InvTM()
        End If
    End Sub
    Public Sub Format_Data(ByVal f As C1FlexGrid)
        If SR Is Nothing = False Then
            SR.Format_Data(f)
        End If
    End Sub
    Public Sub Format_Data_Main(ByVal f As C1FlexGrid)
        If SR Is Nothing = False Then
            SR.Format_Data_Main(f)
        End If
    End Sub
    Public Sub Format_Data_CF(ByVal f As C1FlexGrid)
        If SR Is Nothing = False Then
            SR.Format_Data_CF(f)
        End If
    End Sub
    Public Sub SetMoneyColStyle(ByVal f As C1FlexGrid)
        If SR Is Nothing = False Then
            SR.SetMoneyColStyle(f)
        End If
    End Sub
    Public Sub MainSubTotal(ByVal f As C1FlexGrid)
        If SR Is Nothing = False Then
            SR.MainSubTotal(f)
        End If
    End Sub
    Public ReadOnly Property drCF_Total As DataRow
        Get
            Return _drCF_Total
        End Get
    End Property
    ''' <summary>
    ''' Copies the numeric cells of the grid's last row into a new, unattached row of the bound
    ''' table. Grid column i is written to table column i-1, so grid column 5 fills table column 4,
    ''' which assumes a single unbound column in front of the data.
    ''' </summary>
    Public Sub GetTotalDataRow(ByVal f As C1FlexGrid)
        Dim r = f.Rows(f.Rows.Count - 1)
        Dim dt As DataTable = f.DataSource
        _drCF_Total = dt.NewRow
        For i As Integer = 5 To f.Cols.Count - 1
            If IsNumeric(r(i)) Then
                _drCF_Total(i - 1) = r(i)
            End If
        Next
    End Sub
    Public Sub CFSubTotal(ByVal f As C1FlexGrid)
        If SR Is Nothing = False Then
            SR.CFSubTotal(f)
        End If
    End Sub
    ''' <summary>
    ''' Item id last shown in fgPro; it keeps fgPro from being rebuilt while the user moves across
    ''' the same item row.
    ''' </summary>
    Private _CF_ID As Long = 0
    '显示不同项目的另一种方法，只把选中的项目数据显示到fgPro里面
    Private Sub fgMR_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgCF.EnterCell

        If TypeOf sender Is C1FlexGrid Then
            ' Rows without a positive item id are ignored. The product grid is refiltered only
            ' when the item changes, and its current column then follows the total grid's column
            ' by name.
            Dim CF_ID = Get_Current_Row_ID(fgCF, "CF_ID")
            If CF_ID > 0 Then
                If _CF_ID <> CF_ID Then
                    ShowPart_fgCF(CF_ID)
                    _CF_ID = CF_ID
                End If
                Try
                    If fgCF.Col > 0 Then
                        Dim ColName = fgCF.Cols(fgCF.Col).Name
                        If fgPro.Cols.Contains(ColName) Then
                            fgPro.Col = fgPro.Cols(ColName).Index
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Set by TextChanged and read on LostFocus, so the column description is written back only
    ''' after the user edits it.
    ''' </summary>
    Private ColDesChanged As Boolean = False

    Private Sub fgMR_EnterCell_ByCF(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgPro.EnterCell
        If TypeOf sender Is C1FlexGrid Then
            Dim F As C1FlexGrid = sender
            ' Rows 0–2 are the three header rows used for the caption below, so only data rows in
            ' a non-fixed column with nonzero item and product ids lead to a detail query.
            If F.Col <= 0 Or F.Row <= 2 Then Return
            If F.DataSource Is Nothing Then Return
            If F.Rows.Count <= F.Row Then Return
            If F.Cols.Contains("CF_ID") = False Then
                Exit Sub
            End If
            If IsDBNull(F(F.Row, "CF_ID")) Then
                Exit Sub
            End If
            If F(F.Row, "CF_ID") = 0 Then
                Exit Sub
            End If
            If IsDBNull(F(F.Row, "PS_ID")) Then
                Exit Sub
            End If
            If F(F.Row, "PS_ID") = 0 Then
                Exit Sub
            End If
            Dim CF_ID As Integer = F(F.Row, "CF_ID")
            Dim PS_ID As Integer = F(F.Row, "PS_ID")
            Dim ColName As String = F.Cols(F.Col).Name
            ' Caption built by joining the three header cells of the column with "/", shown as the
            ' detail panel's column note.
            Dim ColCap As String = F(0, F.Col) & "/" & F(1, F.Col) & "/" & F(2, F.Col)
            CommonShowDetail(fgDetail, ColName, CF_ID, PS_ID)
            PanelDetailDes.Text = "列注释：" & ColCap
            Dim ColDes As String = ERP.t_Sale_Report_Col_Des.Get_Col_Des(ColName)
            _txtColDes.Text = ColDes
            ' The column name is kept in Tag so LostFocus knows which description to update.
            _txtColDes.Tag = ColName
            ' Setting Text above raises TextChanged, which sets the flag, so it is cleared
            ' afterwards; otherwise merely viewing a column would save its description.
            ColDesChanged = False
        End If
    End Sub

    ''' <summary>
    ''' Has no Handles clause; it is attached by Set_Fg_Handle when fgSinglePro is set.
    ''' </summary>
    Private Sub fgSingProduct_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender Is C1FlexGrid Then
            Dim F As C1FlexGrid = sender
            If F.Col <= 0 Or F.Row <= 2 Then Return
            If F.DataSource Is Nothing Then Return
            If F.Rows.Count <= F.Row Then Return


            If F.Cols.Contains("年") = False Or F.Cols.Contains("月") = False Then
                Exit Sub
            End If

            Dim Ye As Integer = F(F.Row, "年")
            Dim Mo As Integer = F(F.Row, "月")
            ' The ids come from SR because the single-product rows carry only year and month.
            Dim CF_ID As Integer = SR.Single_CF_ID
            Dim PS_ID As Integer = SR.Single_PS_ID
            ' Each unit instance is switched to the clicked row's year and month so the detail
            ' queries run for that month, and the old periods are restored in Finally even if a
            ' query throws. For example, with a report for 2018/6 and a click on the 2018/3 row,
            ' the details come from 2018/3 and every instance returns to 2018/6.
            Dim OldPeriods As New List(Of Integer())
            For i As Integer = 0 To SR_List.Count - 1
                Dim s = SR_List(i)
                OldPeriods.Add(New Integer() {s.Ye, s.Mo})
                s.Ye = Ye
                s.Mo = Mo
            Next
            Dim ColName As String = F.Cols(F.Col).Name
            Dim ColCap As String = F(0, F.Col) & "/" & F(1, F.Col) & "/" & F(2, F.Col)
            Try
                CommonShowDetail(fgDetail_Single, ColName, CF_ID, PS_ID)
            Finally
                For i As Integer = 0 To OldPeriods.Count - 1
                    SR_List(i).Ye = OldPeriods(i)(0)
                    SR_List(i).Mo = OldPeriods(i)(1)
                Next
            End Try
            If PanelDetailDes Is Nothing = False Then
                PanelDetailDes.Text = "列注释：" & ColCap
                Dim ColDes As String = ERP.t_Sale_Report_Col_Des.Get_Col_Des(ColName)
                _txtColDes.Text = ColDes
                _txtColDes.Tag = ColName
                ColDesChanged = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' The update happens only after an edit and only when both the column name and the text are
    ''' non-empty, so clearing the box never writes an empty description.
    ''' </summary>
    Private Sub _txtColDes_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtColDes.LostFocus
        If ColDesChanged Then
            Dim ColName As String = _txtColDes.Tag
            Dim ColDes As String = _txtColDes.Text
            If ColName <> "" And ColDes <> "" Then
                ERP.t_Sale_Report_Col_Des.Update_Col_Des(ColName, ColDes)
            End If
        End If
    End Sub
    Private Sub _txtColDes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtColDes.TextChanged
        ColDesChanged = True
    End Sub


    ''' <summary>
    ''' Looks up the column first in the product-level table of detail functions and then in the
    ''' item-level one. If neither has the column, dt stays Nothing and the grid is left empty.
    ''' </summary>
    Public Sub CommonShowDetail(ByVal f As C1FlexGrid, ByVal ColName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim FuncName As String
        Dim dt As DataTable = Nothing
        If SaleReport2018_AW.DicColName_GetDetail.ContainsKey(ColName) Then
            FuncName = SaleReport2018_AW.DicColName_GetDetail(ColName)
            dt = Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID)
        ElseIf SaleReport2018_AW.DicColName_GetDetail_CF.ContainsKey(ColName) Then
            FuncName = SaleReport2018_AW.DicColName_GetDetail_CF(ColName)
            dt = Exe_Query_By_Func_Name(FuncName, CF_ID)
        End If
        ' Unbinding and clearing merged ranges before rebinding keeps merges of the earlier detail
        ' table from applying to the new rows.
        f.DataSource = Nothing
        f.MergedRanges.Clear()
        f.DataSource = dt
        SR.FormatDetailCommon(f)
    End Sub
    ''' <summary>
    ''' Returns Nothing when no unit instance exists. With one unit the query runs on SR; otherwise
    ''' every instance in SR_List runs it with SettleScope.All and their tables are appended to the
    ''' first one.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        If SR_List.Count = 0 Then
            Return Nothing
        End If
        If iBuList.Count = 1 Then
            Return SR.Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID, ERP.t_Sale_Report.SettleScope.All)
        Else
            Dim dt As DataTable = Nothing
            For i As Integer = 0 To SR_List.Count - 1
                Dim dti = SR_List(i).Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID, ERP.t_Sale_Report.SettleScope.All)
                If i = 0 Then
                    dt = dti
                Else
                    DC.AppendTable(dt, dti)
                End If
            Next
            Return dt
        End If
    End Function
    ''' <summary>
    ''' Item-level version of the query dispatch above, without a product id.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer) As DataTable
        If SR_List.Count = 0 Then
            Return Nothing
        End If
        If iBuList.Count = 1 Then
            Return SR.Exe_Query_By_Func_Name(FuncName, CF_ID, ERP.t_Sale_Report.SettleScope.All)
        Else
            Dim dt As DataTable = Nothing
            For i As Integer = 0 To SR_List.Count - 1
                Dim dti = SR_List(i).Exe_Query_By_Func_Name(FuncName, CF_ID, ERP.t_Sale_Report.SettleScope.All)
                If i = 0 Then
                    dt = dti
                Else
                    DC.AppendTable(dt, dti)
                End If
            Next
            Return dt
        End If
    End Function
    ''' <summary>
    ''' The handler on fgPro is removed together with the one on fgCF, under the check on fgCF.
    ''' </summary>
    Public Sub Remove_Fg_Handle()
        If fgCF Is Nothing = False Then
            RemoveHandler fgCF.EnterCell, AddressOf fgMR_EnterCell
            RemoveHandler fgPro.EnterCell, AddressOf fgMR_EnterCell_ByCF
        End If
        If fgSinglePro Is Nothing = False Then
            RemoveHandler fgSinglePro.EnterCell, AddressOf fgSingProduct_EnterCell
        End If
    End Sub

    Public Sub Set_Fg_Handle()
        If fgCF Is Nothing = False Then
            AddHandler fgCF.EnterCell, AddressOf fgMR_EnterCell
            AddHandler fgPro.EnterCell, AddressOf fgMR_EnterCell_ByCF
        End If
        If fgSinglePro Is Nothing = False Then
            AddHandler fgSinglePro.EnterCell, AddressOf fgSingProduct_EnterCell
        End If
    End Sub
    ''' <summary>
    ''' Filters dtMR to one item while keeping its row order, then formats the product grid as in
    ''' Show_Sale_Product_Report. Quantities and amounts get up to two decimals, so 1234567.891
    ''' shows as 1,234,567.89 and 0 shows as 0. Unit prices keep up to ten decimals.
    ''' </summary>
    Public Sub ShowPart_fgCF(ByVal CF_ID As Long)
        If dtMR Is Nothing = False Then
            Dim dt As DataTable = DC.SelectTable_OriginalOrder(dtMR, "CF_ID=" & CF_ID)
            If fgPro Is Nothing = False Then
                fgPro.DataSource = dt
                SetupColumnHeader(fgPro)
                Merge_Data(fgPro)
                Format_Data(fgPro)
                Format_Data_CF(fgPro)
                Hide_Sum_Cols(fgPro)
                cfg_Format_Columns(fgPro, "上月结余,上月结余金额,公司出库,配套入库,客户退件给公司,外库退件给公司,本月入库小计,本月入库金额,其它入库,配套出库,备品出库,提取客户退件,客户提取小计,客户提取金额,零售出库,组装分拆,其它出库,结余客户退件,本月结余,合格结余,不合格结余,在途,库存金额,结算上月结余,结算上月结余金额,结算本月入库,结算数量,结算金额,结算价差金额,销售调整数量,销售调整金额,其它发票金额,结算金额小计,结算本月结余,结余金额,应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计入库,累计入库金额,累计出库,累计出库金额,累计结算数量,累计结算金额,累计回款,累计三包", "###,###,###,###,###,##0.##")
                cfg_Format_Columns(fgPro, "含税单价,不含税单价", "###,###,###,###,###,##0.##########")
                CFSubTotal(fgPro)

            End If

        End If
    End Sub
    ''' <summary>
    ''' Builds one report record per unit instance, each filled with the same merged dtMR and
    ''' currency list, and saves them together. Current_SR is set and a "report saved" message box
    ''' appears only when Save_New_Report returns a result.
    ''' </summary>
    Public Sub Save()
        Dim rList As New List(Of ERP.t_Sale_Report)
        Dim op As Op
        For i As Integer = 0 To SR_List.Count - 1
            Dim s As SaleReport2018_Company = SR_List(i)
            Dim rp As New ERP.t_Sale_Report
            rp.Fill_New_Report(s.theBu.Company.ID, 0, s.theBu.CC_ID, s.theBu.ID, 0, Ye, Mo, ERP.t_Sale_Report.SaleReportType.各个公司销售表2018, dtMR, CurrencyList)
            rList.Add(rp)
        Next
        op = ERP.t_Sale_Report.Save_New_Report(rList)
        If op Is Nothing = False Then
            Current_SR = op.OP_Result_Object
            MsgBox("报表已经保存", , "销售月报")
        End If
    End Sub
    ''' <summary>
    ''' Finds the saved report by theBu and period, listing every unit of BuList as a sub entry. On
    ''' success it restores dtMR and the currencies, shows the first stored currency, rebuilds
    ''' SR_List and redraws without running a query.
    ''' </summary>
    Friend Sub Load()
        Dim r As New ERP.t_Sale_Report
        r.Fill_New_Report(iBu.Company.ID, 0, iBu.CC_ID, iBu.ID, 0, Ye, Mo, ERP.t_Sale_Report.SaleReportType.各个公司销售表2018, Nothing, Nothing)
        Dim SR_Sub_List As New List(Of ERP.t_Sale_Report_Sub)
        For i As Integer = 0 To BuList.Count - 1
            Dim cc = BuList(i)
            Dim sr_s As New ERP.t_Sale_Report_Sub
            sr_s.f_Bu_ID = cc.ID
            sr_s.f_CC_ID = cc.CC_ID
            sr_s.f_Company_ID = cc.Company.ID
            SR_Sub_List.Add(sr_s)
        Next
        r.SR_Sub = SR_Sub_List
        If r.Load Then
            dtMR = r.dtProduct
            CurrencyList = r.CurrencyList
            ShowCurrency = CurrencyList(0)
            Load_SR_List(r)
            Load_Sale_Report()
            fgCF.Enabled = True
            fgPro.Enabled = True
            ' The status line shows who saved the loaded report and when, taken from the loaded
            ' record.
            Show_Process("当前加载报表，保存者:" & r.f_Editor_Name & "@" & r.f_Insert_Time)
            Current_SR = r
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds one instance per stored sub-report row, each given the period, the shared controls,
    ''' its unit and the full stored product table. SR is then pointed at the first instance so the
    ''' forwarding wrappers have a target.
    ''' </summary>
    Public Sub Load_SR_List(ByVal R As ERP.t_Sale_Report)
        SR_List = New List(Of SaleReport2018_Company)
        Dim dt = DC.GetTable("Select * From Sale_Report_Sub Where SR_ID=" & R.IDValue, True)
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim r_sub As New ERP.t_Sale_Report_Sub(dt.Rows(i))
            SR = New SaleReport2018_Company
            SR.Ini_Date(Ye, Mo)
            SR.Ini_Control(fgReport, fgReport_CF, fgDetail, ShowCellInfoLabel, PanelDetailDes, txtColDes)
            SR.theBu = ERP.ERP_RALDATEC.RALDATEC.GetBu(r_sub.f_Bu_ID)
            SR.Set_dtProduct(R.dtProduct)
            SR_List.Add(SR)
        Next
        If SR_List.Count >= 1 Then
            SR = SR_List(0)
        End If
    End Sub
    ''' <summary>
    ''' Compares product-grid figures with the sums of their detail queries and highlights
    ''' mismatches. If the selection covers more than one cell, only its rows are checked; otherwise
    ''' both bounds stay 0 and every data row is checked.
    ''' </summary>
    Public Sub CheckReportWithDetailSum()
        Dim StartRi, EndRi As Integer
        CheckDetailStop = False
        If fgPro.Selection.r1 <> fgPro.Selection.r2 Or fgPro.Selection.c1 <> fgPro.Selection.c2 Then
            StartRi = Math.Min(fgPro.Selection.r1, fgPro.Selection.r2)
            EndRi = Math.Max(fgPro.Selection.r1, fgPro.Selection.r2)

        End If
        If StartRi = 0 And EndRi = 0 Then
            StartRi = fgPro.Rows.Fixed
            EndRi = fgPro.Rows.Count - 1
        End If
        ' This local SR is an Integer start row that hides the SR field inside this method. Both
        ' bounds are clamped to the data rows.
        Dim SR As Integer = Math.Max(StartRi, fgPro.Rows.Fixed)
        Dim ER As Integer = Math.Min(EndRi, fgPro.Rows.Count - 1)
        For i As Integer = SR To ER
            If CheckDetailStop Then Exit For
            ' The whole check ends at the first row without a product id or item id, so later rows
            ' are not checked.
            If IsDBNull(fgPro(i, "PS_ID")) OrElse fgPro(i, "PS_ID") = 0 OrElse fgPro(i, "CF_ID") = 0 Then
                Exit Sub
            End If
            ' Progress counts from the first data row; with three fixed rows, grid row 5 shows as
            ' row 3.
            lbl.Text = "第" & i - fgPro.Rows.Fixed + 1 & "行"
            Application.DoEvents()

            CheckSum(i, "上月结余", "GetDetail_InvLm", "剩余数量")
            CheckSum(i, "公司出库", "GetDetail_LocalOut", "数量")
            CheckSum(i, "配套入库", "GetDetail_GoodIn", "数量")
            CheckSum(i, "配套出库", "GetDetail_GoodOut", "数量")
            CheckSum(i, "备品出库", "GetDetail_BackOut", "数量")
            CheckSum(i, "零售出库", "GetDetail_RetailOut", "数量")
            CheckSum(i, "三包罚款", "GetDetail_WarrantIn", "数量")
            CheckSum(i, "其它出库", "GetDetail_OtherOut", "数量")
            CheckSum(i, "本月结余", "GetDetail_Inv_M", "剩余数量")
            CheckSum(i, "合格结余", "GetDetail_Inv_Good", "剩余数量")
            CheckSum(i, "不合格结余", "GetDetail_Inv_NotGood", "剩余数量")
            CheckSum(i, "在途", "GetDetail_Inv_Onway", "在途数量")
            CheckSum(i, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
            CheckSum(i, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")
            CheckSum(i, "结算数量", "GetDetail_InvoicedNormalQty", "开票数量")
            CheckSum(i, "结算金额", "GetDetail_InvoicedNormalQty", "含税金额")
            CheckSum(i, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")
            CheckSum(i, "累计入库", "GetDetail_LocalOut_Accu", "数量")
            CheckSum(i, "累计出库", "GetDetail_SetOut_Accu", "数量")
            CheckSum(i, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
            Application.DoEvents()
        Next
        lbl.Text = ""

    End Sub
    Public Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
        lbl.Text = ""
    End Sub
    ''' <summary>
    ''' Marks a cell when it differs from the detail sum by at least 1. For example, a grid value of
    ''' 100 with a detail sum of 99.5 is left as it is, while 98 is marked. A blank or zero cell
    ''' with no detail rows is skipped.
    ''' </summary>
    Private Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = fgPro(Ri, "CF_ID")
        Dim PS_ID As Integer = fgPro(Ri, "PS_ID")
        Dim hasError As Boolean = False
        Dim Ci As Integer = fgPro.Cols(ColName).Index
        Dim dt As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, PS_ID)
        If (IsDBNull(fgPro(Ri, Ci)) OrElse fgPro(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            hasError = True
            Exit Sub
        End If
        Dim d1 As Decimal = DC.Isnull(fgPro(Ri, Ci), 0)
        Dim d2 As Decimal = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
        If Math.Abs(d1 - d2) >= 1 Then
            hasError = False
        Else
            hasError = True
            Exit Sub
        End If
        If hasError = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub
    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
        fgPro.SetCellStyle(Ri, Ci, fgPro.Styles("DetailNotMatch"))
    End Sub
    ''' <summary>
    ''' Item-level variant of CheckSum that runs the detail query by item id only and applies the
    ''' same tolerance of 1.
    ''' </summary>
    Private Sub CheckSum_CF(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = fgPro(Ri, "CF_ID")
        Dim hasError As Boolean = False
        Dim Ci As Integer = fgPro.Cols(ColName).Index
        Dim dt As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)
        If (IsDBNull(fgPro(Ri, Ci)) OrElse fgPro(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            hasError = True
            Exit Sub
        End If
        Dim d1 As Decimal = DC.Isnull(fgPro(Ri, Ci), 0)
        Dim d2 As Decimal = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
        If Math.Abs(d1 - d2) >= 1 Then
            hasError = False
        Else
            hasError = True
            Exit Sub
        End If
        If hasError = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub

End Class
