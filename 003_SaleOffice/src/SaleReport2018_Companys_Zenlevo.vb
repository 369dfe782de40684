''' <summary>
''' Builds and shows a monthly sales report for one or more business units by creating a
''' SaleReport2018_Company and a SaleReport2018_Company_ZenleVo per unit, merging their result
''' tables into dtMR, and binding a currency-filtered total table to fgCF and per-CF product rows to
''' fgPro. Choosing a cell in fgCF refills fgPro with that CF_ID's rows, and choosing a cell in
''' fgPro fills fgData with detail rows gathered from every entry of SR_List and shows an editable
''' column description. Header, merge and format work is handed to SR, the last company object
''' created or loaded, and each wrapper does nothing while SR is Nothing. Grids, units, year and
''' month must be set before querying; the currency switch, product view and
''' Load_Real_Time_Stat_Sale_Total reuse dtMR from an earlier query or from Load. Save and Load
''' store and restore dtMR and CurrencyList, and Load rebuilds SR_List from the stored sub rows.
''' </summary>
Public Class SaleReport2018_Companys_Zenlevo
    ''' <summary>
    ''' Unit used when iBuList holds exactly one entry, and the unit whose ids key the stored report
    ''' in Load.
    ''' </summary>
    Private iBu As ERP.Bu
    ''' <summary>
    ''' Its count picks the query path in Real_Time_Stat_Sale and in both Exe_Query_By_Func_Name
    ''' overloads.
    ''' </summary>
    Private iBuList As List(Of ERP.Bu)
    Private fgData As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Declared WithEvents so fgMR_EnterCell runs on its EnterCell; the fgReport property swaps the
    ''' grid behind it.
    ''' </summary>
    Private WithEvents fgCF As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents fgPro As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents _txtColDes As TextBox
    ''' <summary>
    ''' Raised by CheckReportWithDetailSum_Stop and polled once per row, so a running check ends
    ''' before its next row.
    ''' </summary>
    Private CheckDetailStop As Boolean = False
    Public Property Ye As Integer = Year(Today)
    Public Property Mo As Integer = Month(Today)
    ''' <summary>
    ''' Full merged result of the last query or Load; the currency filter, the product grid,
    ''' ShowPart_fgCF and Save all read it.
    ''' </summary>
    Private dtMR As DataTable
    Private SharePrice As DataTable
    Private ShareOldPrice As DataTable
    ''' <summary>
    ''' After a query or Load this holds the last company object created (or the first loaded one),
    ''' and every formatting wrapper below goes through it.
    ''' </summary>
    Private SR As New SaleReport2018_Company
    Private SR_List As New List(Of SaleReport2018_Company)
    Private SR_Zenlevo As New SaleReport2018_Company_ZenleVo
    Private SR_Zenlevo_List As New List(Of SaleReport2018_Company_ZenleVo)
    Private MultiCurrencyCFList As New List(Of Long)
    Public Property CurrencyList As List(Of ERP.t_Currency)
    Public Property ShowCurrency As ERP.t_Currency = ERP.t_Currency.Get_Basic_Currency
    ''' <summary>
    ''' Set to the saved or loaded report and cleared when a fresh query is shown, so it only names
    ''' a report that matches the stored data.
    ''' </summary>
    Private Current_SR As ERP.t_Sale_Report
    Public Property SRS_Company As SaleReport2018_Companys
    Public Property SC As ERP.t_Sale_Report.SettleScope = ERP.t_Sale_Report.SettleScope.AllSettleCol
    ''' <summary>
    ''' Filled by GetTotalDataRow from the last row of the total grid.
    ''' </summary>
    Public ReadOnly Property drCF_Total As DataRow
    Private fgInvTM As C1.Win.C1FlexGrid.C1FlexGrid
    Private lbl As C1.Win.C1Ribbon.RibbonLabel
    Public Property theBu As ERP.Bu
        Get
            Return iBu
        End Get
        Set(value As ERP.Bu)
            iBu = value
        End Set
    End Property

    Public Property BuList As List(Of ERP.Bu)
        Get
            Return iBuList
        End Get
        Set(value As List(Of ERP.Bu))
            iBuList = value
        End Set
    End Property

    Public Property fgReport As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgCF
        End Get
        Set(value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgCF = value
        End Set
    End Property

    Public Property fgReport_CF As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgPro
        End Get
        Set(value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgPro = value
        End Set
    End Property

    Public Property fgInvTooMuch As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgInvTM
        End Get
        Set(value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgInvTM = value
        End Set
    End Property

    Public Property fgDetail As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgData
        End Get
        Set(value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgData = value

        End Set
    End Property

    Public Property ShowCellInfoLabel As C1.Win.C1Ribbon.RibbonLabel
        Get
            Return lbl
        End Get
        Set(value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = value
        End Set
    End Property

    Public Event SR_Shown()

    Public Property txtColDes As TextBox
        Get
            Return _txtColDes
        End Get
        Set(value As TextBox)
            _txtColDes = value
        End Set
    End Property

    Public Property PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel
    ''' <summary>
    ''' CF_ID whose rows fgPro currently shows; each Show/Load resets it to 0 so the next EnterCell
    ''' reloads fgPro even for the same CF_ID.
    ''' </summary>
    Private _CF_ID As Long = 0

    ''' <summary>
    ''' Only stores the period; Real_Time_Stat_Sale and Query_Basic_Data overwrite Ye and Mo again
    ''' with their own arguments.
    ''' </summary>
    Public Sub Ini_Date(_Ye As Integer, _Mo As Integer)
        Ye = _Ye
        Mo = _Mo
    End Sub


    ''' <summary>
    ''' Full path: query all units into dtMR, filter to ShowCurrency, bind to fgCF, build headers,
    ''' merge, format, then read the total row.
    ''' </summary>
    Public Sub Show_Sale_Report()
        _CF_ID = 0
        Show_Process("开始查询数据")
        Dim dt As DataTable = Real_Time_Stat_Sale_Total(Ye, Mo)

        Show_Process("加载并处理显示格式")

        DataControl.AA.Debug_ShowTime("Loading Format 1")
        ' Both grids stay hidden while the data source and styles change and are shown again only
        ' after formatting ends.
        fgCF.Visible = False
        fgPro.Visible = False
        fgCF.DataSource = dt
        SetupColumnHeaderTotal()
        DataControl.AA.Debug_ShowTime("Loading Format 2")
        Merge_Data(fgCF)
        DataControl.AA.Debug_ShowTime("Loading Format 3")
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        DataControl.AA.Debug_ShowTime("Loading Format 4")
        ' Must run after formatting, because it reads the grid's last row as the total row.
        GetTotalDataRow(fgCF)
        Show_Process("")
        fgPro.Visible = True
        fgCF.Visible = True
        ' A newly computed report is not a stored one, so the saved-report reference is dropped.
        Current_SR = Nothing
        DataControl.AA.Debug_ShowTime("Loading Format 5")

    End Sub

    ''' <summary>
    ''' Same display steps as Show_Sale_Report but reuses dtMR without querying; it skips the total
    ''' row capture and leaves fgPro visibility alone.
    ''' </summary>
    Public Sub Load_Sale_Report()
        _CF_ID = 0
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
    ''' DoEvents lets the label repaint during long work; it also handles other pending UI input
    ''' before returning.
    ''' </summary>
    Public Sub Show_Process(txt As String)
        ShowCellInfoLabel.Text = txt
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Switches the shown currency by refiltering the cached dtMR, so no query runs; dtMR must
    ''' already be filled.
    ''' </summary>
    Public Sub Show_Sale_Report(C As ERP.t_Currency)
        _CF_ID = 0
        ShowCurrency = C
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
    ''' Binds all of dtMR to fgPro, not only one CF_ID, with the same formatting sequence
    ''' ShowPart_fgCF uses.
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
    ''' Exactly one unit goes through One_Ac_Book_Stat with iBu (not iBuList(0)), several units are
    ''' merged by More_Ac_Book_Stat, and an empty list returns Nothing.
    ''' </summary>
    Public Function Real_Time_Stat_Sale(_Ye As Integer, _Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        Ye = _Ye
        Mo = _Mo
        Dim LM_Ye As Integer = DataControl.DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim LM_Mo As Integer = DataControl.DC.GetLM_Mo(New Date(Ye, Mo, 1))

        '20170203 更换为流动库存法
        If iBuList.Count = 1 Then
            Real_Time_Stat_Sale = One_Ac_Book_Stat(Ye, Mo, Cal_All_Cols)
        ElseIf iBuList.Count > 1 Then
            Real_Time_Stat_Sale = More_Ac_Book_Stat(Ye, Mo, Cal_All_Cols)

        Else
            Real_Time_Stat_Sale = Nothing

        End If
    End Function
    ''' <summary>
    ''' SR_Zenlevo computes the rows through SR, which it receives as SR_Company; SR is kept in
    ''' SR_List so the detail queries go through the same unit.
    ''' </summary>
    Private Function One_Ac_Book_Stat(Ye As Integer, Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        ' New objects on each call, so nothing from the previous query is carried over; both
        ' helpers share this class's grids and label.
        SR = New SaleReport2018_Company
        SR.theBu = iBu
        SR.fgReport_CF = fgReport_CF
        SR.fgReport = fgReport
        SR.fgDetail = fgDetail
        SR.ShowCellInfoLabel = ShowCellInfoLabel
        SR.PanelDetailDes = PanelDetailDes
        ' This class handles EnterCell on the shared grids itself, so Remove_Fg_Handle is called
        ' on each helper before use.
        SR.Remove_Fg_Handle()
        SR_List.Clear()
        SR_List.Add(SR)

        SR_Zenlevo = New SaleReport2018_Company_ZenleVo
        SR_Zenlevo.theBu = iBu
        SR_Zenlevo.fgReport_CF = fgReport_CF
        SR_Zenlevo.fgReport = fgReport
        SR_Zenlevo.fgDetail = fgDetail
        SR_Zenlevo.ShowCellInfoLabel = ShowCellInfoLabel
        SR_Zenlevo.PanelDetailDes = PanelDetailDes
        SR_Zenlevo.Remove_Fg_Handle()
        SR_Zenlevo_List.Clear()
        SR_Zenlevo_List.Add(SR_Zenlevo)
        ' The company object must be attached before Real_Time_Stat_Sale runs on SR_Zenlevo.
        SR_Zenlevo.SR_Company = SR
        Dim _Dt As DataTable = SR_Zenlevo.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
        ' Currency settings come from the helper after its query, so they match the returned
        ' table.
        ShowCurrency = SR_Zenlevo.ShowCurrency
        CurrencyList = SR_Zenlevo.CurrencyList
        Return _Dt
    End Function
    ''' <summary>
    ''' Runs one query per unit, keeps each non-empty table, then merges them all into the first
    ''' non-empty one, summing rows that share CF_ID and PS_ID.
    ''' </summary>
    Private Function More_Ac_Book_Stat(Ye As Integer, Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        Dim AwList As New List(Of SaleReport2018_AW)
        Dim dtCFList As New List(Of DataTable)
        SR_List.Clear()
        SR_Zenlevo_List.Clear()
        Dim dtNoRows As DataTable = Nothing

        For i As Integer = 0 To iBuList.Count - 1
            SR = New SaleReport2018_Company
            SR.theBu = iBuList(i)

            SR.fgReport = fgReport
            SR.fgDetail = fgDetail
            SR.fgReport_CF = fgReport_CF
            SR.ShowCellInfoLabel = ShowCellInfoLabel
            SR.PanelDetailDes = PanelDetailDes
            ' SR gets the period here, since the company object's query state is later used for
            ' detail lookups.
            SR.Ye = Ye
            SR.Mo = Mo
            SR.Remove_Fg_Handle()

            SR_Zenlevo = New SaleReport2018_Company_ZenleVo
            SR_Zenlevo.theBu = iBuList(i)

            SR_Zenlevo.fgReport_CF = fgReport_CF
            SR_Zenlevo.fgReport = fgReport
            SR_Zenlevo.fgDetail = fgDetail
            SR_Zenlevo.ShowCellInfoLabel = ShowCellInfoLabel
            SR_Zenlevo.PanelDetailDes = PanelDetailDes
            SR_Zenlevo.Remove_Fg_Handle()
            SR_Zenlevo_List.Add(SR_Zenlevo)
            SR_Zenlevo.SR_Company = SR
            Dim dtCF As DataTable = SR_Zenlevo.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
            ' The first unit's currency list becomes CurrencyList itself, so currencies appended
            ' for later units also land in that helper's list; duplicates are skipped with
            ' Contains.
            If i = 0 Then
                ShowCurrency = SR_Zenlevo.ShowCurrency
                CurrencyList = SR_Zenlevo.CurrencyList
            Else
                '追加币种
                For k As Integer = 0 To SR_Zenlevo.CurrencyList.Count - 1
                    If CurrencyList.Contains(SR_Zenlevo.CurrencyList(k)) = False Then
                        CurrencyList.Add(SR_Zenlevo.CurrencyList(k))
                    End If
                Next

            End If

            ' An empty table is remembered so that, when no unit returns rows, the caller gets an
            ' empty table with columns instead of Nothing; if every unit returns Nothing, Nothing
            ' is returned.
            If dtCF IsNot Nothing AndAlso dtCF.Rows.Count > 0 Then dtCFList.Add(dtCF)
            If dtCF IsNot Nothing AndAlso dtCF.Rows.Count = 0 Then dtNoRows = dtCF
            SR_List.Add(SR)
        Next

        '合并数据
        If dtCFList.Count = 0 Then Return dtNoRows
        ' The first non-empty table is changed in place and becomes the merged result.
        Dim dtCF_M As DataTable = dtCFList(0)
        Dim dtRow1 As DataRow
        Dim CF_IDList As List(Of Integer)
        ' For each further table, CF_IDList records CF_IDs whose CF-wide columns were already
        ' handled for this table, so that step runs at most once per CF_ID per source table.
        For i As Integer = 1 To dtCFList.Count - 1
            Dim dt As DataTable = dtCFList(i)
            CF_IDList = New List(Of Integer)
            For j As Integer = 0 To dt.Rows.Count - 1
                Dim dr As DataRow = dt.Rows(j)
                ' These direct casts need non-null CF_ID, Product_ID and PS_ID in every source
                ' row.
                Dim CF_ID As Integer = dr("CF_ID")
                Dim ItemName As String = DataControl.DC.Isnull(dr("项目"), "")
                Dim ProductID As Integer = dr("Product_ID")
                Dim PS_ID As Integer = dr("PS_ID")
                ' Rows merge only when both CF_ID and PS_ID match; otherwise the row is placed by
                ' CF_ID.
                dtRow1 = DataControl.DC.Find_In_Table_First_Row(dtCF_M, "CF_ID,PS_ID", CF_ID, PS_ID)
                If dtRow1 Is Nothing Then
                    Dim drCF As DataRow = DataControl.DC.Find_In_Table_First_Row(dtCF_M, "CF_ID", CF_ID)
                    ' A CF_ID not yet in the merged table is appended whole and marked in
                    ' CF_IDList, so its CF-wide columns are not added again.
                    If drCF Is Nothing Then
                        DataControl.DC.AppendRow(dtCF_M, dr)
                        CF_IDList.Add(CF_ID)
                    Else
                        '插入在同一项目的最后一个
                        Dim LsItem As Integer = DataControl.DC.GetLastIndexOfRow(dtCF_M, "CF_ID", CF_ID, "项目", ItemName, "Product_ID", ProductID)
                        Dim L As Integer = DataControl.DC.GetLastIndexOfRow(dtCF_M, "CF_ID", CF_ID, "项目", ItemName)
                        Dim CFIndex As Integer = DataControl.DC.GetLastIndexOfRow(dtCF_M, "CF_ID", CLng(CF_ID))
                        If CFIndex = -1 And L = -1 And LsItem = -1 Then
                            DataControl.DC.AppendRow(dtCF_M, dr)
                        Else
                            If LsItem >= 0 Then
                                DataControl.DC.InsertRow(dtCF_M, dr, LsItem + 1)
                            ElseIf L >= 0 Then
                                DataControl.DC.InsertRow(dtCF_M, dr, L + 1)
                            Else
                                DataControl.DC.InsertRow(dtCF_M, dr, CFIndex + 1)
                            End If

                        End If
                        ' For a CF_ID already present but first met in this source table, Row_Plus
                        ' runs over CF_SpecialCols on every row of that CF_ID, using a copy of the
                        ' CF's first found row and the incoming row.
                        If CF_IDList.Contains(CF_ID) = False Then
                            Dim drACCF() As DataRow = dtCF_M.Select("CF_ID=" & CF_ID)
                            Dim drAC As DataRow = dtCF_M.NewRow
                            DataControl.DC.CopyRow(drCF, drAC)
                            For k As Integer = 0 To drACCF.Length - 1

                                DataControl.DC.Row_Plus(drACCF(k), drAC, dr, SaleReport2018_AW.CF_SpecialCols)

                            Next
                            CF_IDList.Add(CF_ID)
                        End If
                    End If

                Else
                    ' RowOld keeps the matched row's values from before GroupSumCols are added,
                    ' and the CF-wide step below works from that snapshot.
                    Dim RowOld As DataRow = dtCF_M.NewRow
                    DataControl.DC.CopyRow(dtRow1, RowOld)
                    ' The incoming row's GroupSumCols are combined into the matched row in place.
                    DataControl.DC.Row_Plus(dtRow1, dtRow1, dr, SaleReport2018_AW.GroupSumCols)
                    If CF_IDList.Contains(CF_ID) = False Then
                        Dim drACCF() As DataRow = dtCF_M.Select("CF_ID=" & CF_ID)
                        For k As Integer = 0 To drACCF.Length - 1
                            DataControl.DC.Row_Plus(drACCF(k), RowOld, dr, SaleReport2018_AW.CF_SpecialCols)
                        Next

                        CF_IDList.Add(CF_ID)
                    End If

                End If

            Next
        Next
        Return dtCF_M
    End Function
    ''' <summary>
    ''' Clears the status label, runs the query for all units and stores the result in dtMR.
    ''' </summary>
    Private Sub Query_Basic_Data(_Ye As Integer, _Mo As Integer, Optional Cal_All_Cols As Boolean = True)
        If lbl IsNot Nothing Then lbl.Text = ""
        Ye = _Ye
        Mo = _Mo
        Dim LM_Ye As Integer = DataControl.DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim LM_Mo As Integer = DataControl.DC.GetLM_Mo(New Date(Ye, Mo, 1))
        Dim dtM As DataTable = Real_Time_Stat_Sale(_Ye, _Mo, Cal_All_Cols)
        dtMR = dtM
    End Sub
    ''' <summary>
    ''' Queries fresh data, then returns only the ShowCurrency view of it.
    ''' </summary>
    Public Function Real_Time_Stat_Sale_Total(_Ye As Integer, _Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        Query_Basic_Data(_Ye, _Mo, Cal_All_Cols)

        Return Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, ShowCurrency)

    End Function
    Public Function Load_Real_Time_Stat_Sale_Total(Optional Cal_All_Cols As Boolean = True) As DataTable

        Return Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, ShowCurrency)

    End Function
    ''' <summary>
    ''' Filtering is done by SR with the full unit list, so it works the same for merged and
    ''' single-unit data.
    ''' </summary>
    Public Function Real_Time_Stat_Sale_Total_Filter_Currency(dtDetail As DataTable, C As ERP.t_Currency) As DataTable
        Return SR.Real_Time_Stat_Sale_Total_Filter_Currency(dtDetail, C, iBuList)

    End Function


    Sub Hide_Sum_Cols(f As C1.Win.C1FlexGrid.C1FlexGrid)
        C1_Common.CCommon.cfg_Hide_Columns(f, "应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计回款,累计三包", False)
    End Sub
    ''' <summary>
    ''' Each wrapper from here on returns quietly while SR is Nothing, so nothing is drawn before a
    ''' query or Load.
    ''' </summary>
    Public Sub SetupColumnHeader(f As C1.Win.C1FlexGrid.C1FlexGrid)
        If SR Is Nothing Then Exit Sub
        SR.SetupColumnHeader(f)
    End Sub


    Public Sub SetupColumnHeaderTotal()
        If SR Is Nothing Then Exit Sub
        SR.SetupColumnHeaderTotal(fgCF)


    End Sub


    Public Sub SetupColumnHeader_Q()
        If SR Is Nothing Then Exit Sub
        SR.SetupColumnHeader_Q()

    End Sub
    Public Sub Merge_Data(f As C1.Win.C1FlexGrid.C1FlexGrid)

        If SR Is Nothing Then Exit Sub

        SR.Merge_Data(f)
    End Sub

    Public Sub Merge_Data_Q()

        If SR Is Nothing Then Exit Sub
        SR.Merge_Data_Q()

    End Sub
    Public Sub Merge_Data_InvTM()
        If SR Is Nothing Then Exit Sub

        SR.Merge_Data_InvTM()
    End Sub

    Public Sub Format_Data(f As C1.Win.C1FlexGrid.C1FlexGrid)
        If SR Is Nothing Then Exit Sub
        SR.Format_Data(f)

    End Sub

    Public Sub Format_Data_Main(f As C1.Win.C1FlexGrid.C1FlexGrid)
        If SR Is Nothing Then Exit Sub
        SR.Format_Data_Main(f)

    End Sub
    Public Sub Format_Data_CF(f As C1.Win.C1FlexGrid.C1FlexGrid)
        If SR Is Nothing Then Exit Sub

        SR.Format_Data_CF(f)

    End Sub
    Public Sub SetMoneyColStyle(f As C1.Win.C1FlexGrid.C1FlexGrid)
        If SR Is Nothing Then Exit Sub

        SR.SetMoneyColStyle(f)
    End Sub
    Public Sub MainSubTotal(f As C1.Win.C1FlexGrid.C1FlexGrid)
        If SR Is Nothing Then Exit Sub

        SR.MainSubTotal(f)

    End Sub
    ''' <summary>
    ''' Copies numeric cells of the grid's last row into a new, unattached row of the bound table,
    ''' moving grid column i to table column i-1 (grid column 5 goes to table column 4); columns
    ''' before that and non-numeric cells stay at their defaults.
    ''' </summary>
    Public Sub GetTotalDataRow(f As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim drTotalRow As C1.Win.C1FlexGrid.Row = f.Rows(f.Rows.Count - 1)
        Dim dt As DataTable = f.DataSource
        _drCF_Total = dt.NewRow
        For i As Integer = 5 To f.Cols.Count - 1
            If IsNumeric(drTotalRow(i)) Then
                _drCF_Total(i - 1) = drTotalRow(i)
            End If

        Next
    End Sub
    Public Sub CFSubTotal(f As C1.Win.C1FlexGrid.C1FlexGrid)
        If SR Is Nothing Then Exit Sub
        SR.CFSubTotal(f)


    End Sub
    ''' <summary>
    ''' Reloads fgPro only when the selected CF_ID differs from the one shown, then moves fgPro to
    ''' the column of the same name; errors from that column sync are swallowed.
    ''' </summary>
    Private Sub fgMR_EnterCell(sender As Object, e As EventArgs) Handles fgCF.EnterCell
        If TypeOf sender Is C1.Win.C1FlexGrid.C1FlexGrid Then
            Dim CF_ID As Long = C1_Common.CCommon.Get_Current_Row_ID(fgCF, "CF_ID")

            If CF_ID > 0 Then
                If _CF_ID <> CF_ID Then
                    ShowPart_fgCF(CF_ID)
                    _CF_ID = CF_ID
                End If

                Try
                    If fgCF.Col > 0 Then
                        Dim CFCol As String = fgCF.Cols(fgCF.Col).Name
                        If fgPro.Cols.Contains(CFCol) Then
                            fgPro.Col = fgPro.Cols(CFCol).Index

                        End If

                    End If

                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ignores column 0 and rows 0 to 2 (the three header rows joined for the description) and
    ''' needs non-zero CF_ID and PS_ID before showing details for the chosen cell.
    ''' </summary>
    Private Sub fgMR_EnterCell_ByCF(sender As Object, e As EventArgs) Handles fgPro.EnterCell
        If TypeOf sender Is C1.Win.C1FlexGrid.C1FlexGrid Then
            Dim f As C1.Win.C1FlexGrid.C1FlexGrid = sender
            If f.Col <= 0 Or f.Row <= 2 Then Exit Sub
            If f.DataSource IsNot Nothing AndAlso f.Rows.Count > f.Row Then
                If f.Cols.Contains("CF_ID") Then
                    If IsDBNull(f(f.Row, "CF_ID")) = False Then
                        If f(f.Row, "CF_ID") <> 0 Then
                            If IsDBNull(f(f.Row, "PS_ID")) = False AndAlso f(f.Row, "PS_ID") <> 0 Then
                                Dim CF_ID As Integer = f(f.Row, "CF_ID")
                                Dim PS_ID As Integer = f(f.Row, "PS_ID")
                                Dim ColName As String = f.Cols(f.Col).Name
                                ' The three header captions of the column are joined with "/" to
                                ' form the description shown above the detail grid.
                                Dim Des As String = f(0, f.Col) & "/" & f(1, f.Col) & "/" & f(2, f.Col)
                                CommonShowDetail(ColName, CF_ID, PS_ID)
                                Me.PanelDetailDes.Text = "列注释：" & Des
                                Dim Col_Des As String = ERP.t_Sale_Report_Col_Des.Get_Col_Des(ColName)
                                _txtColDes.Text = Col_Des
                                _txtColDes.Tag = ColName
                                ' Reset after setting the text, because that assignment raises
                                ' TextChanged, which sets the flag.
                                ColDesChanged = False
                            End If
                        End If
                    End If

                End If
            End If

        End If


    End Sub
    ''' <summary>
    ''' Marks an edit to the column description since it was loaded; read on LostFocus.
    ''' </summary>
    Dim ColDesChanged As Boolean = False
    ''' <summary>
    ''' Saves only when the text changed and both the column name and the text are non-empty, so an
    ''' emptied description is not written.
    ''' </summary>
    Private Sub _txtColDes_LostFocus(sender As Object, e As EventArgs) Handles _txtColDes.LostFocus
        If ColDesChanged Then
            Dim ColName As String = _txtColDes.Tag
            Dim Des As String = _txtColDes.Text
            If ColName <> "" And Des <> "" Then
                ERP.t_Sale_Report_Col_Des.Update_Col_Des(ColName, Des)

            End If
        End If
    End Sub
    Private Sub _txtColDes_TextChanged(sender As Object, e As EventArgs) Handles _txtColDes.TextChanged
        ColDesChanged = True

    End Sub

    ''' <summary>
    ''' Looks the column up first in the per-product map, queried with CF_ID and PS_ID, then in the
    ''' per-CF map, queried with CF_ID only; an unmapped column leaves DtDetail Nothing and the grid
    ''' empty.
    ''' </summary>
    Public Sub CommonShowDetail(ColName As String, CF_ID As Integer, PS_ID As Integer)

        Dim FuncName As String
        Dim DtDetail As DataTable = Nothing
        If SaleReport2018_Company.DicColName_GetDetail.ContainsKey(ColName) Then
            FuncName = SaleReport2018_Company.DicColName_GetDetail(ColName)
            DtDetail = Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID)

        ElseIf SaleReport2018_Company.DicColName_GetDetail_CF.ContainsKey(ColName) Then
            FuncName = SaleReport2018_Company.DicColName_GetDetail_CF(ColName)
            DtDetail = Exe_Query_By_Func_Name(FuncName, CF_ID)

        End If

        ' The grid is unbound and its merged ranges cleared before the new table is bound, so
        ' merges from the previous detail do not remain.
        fgData.DataSource = Nothing
        fgData.MergedRanges.Clear()
        fgData.DataSource = DtDetail
        SR.FormatDetailCommon(fgData)


    End Sub
    ''' <summary>
    ''' With one unit only SR is asked; with several, each entry of SR_List is queried and later
    ''' tables are appended to the first unit's result.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(FuncName As String, CF_ID As Integer, PS_ID As Integer) As DataTable
        ' No company objects yet means nothing can be queried, so Nothing is returned.
        If SR_List.Count = 0 Then Return Nothing

        '确定是否对单一SR
        If iBuList.Count = 1 Then
            Return SR.Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID, SC)
        Else

            Dim Dtdetail As DataTable = Nothing
            For i As Integer = 0 To SR_List.Count - 1
                Dim dtTemp As DataTable = SR_List(i).Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID, SC)

                If i = 0 Then
                    Dtdetail = dtTemp
                Else
                    DataControl.DC.AppendTable(Dtdetail, dtTemp)
                End If
            Next
            Return Dtdetail

        End If

    End Function
    ''' <summary>
    ''' Same pattern as the overload above, for detail lookups keyed only by CF_ID.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(FuncName As String, CF_ID As Integer) As DataTable
        If SR_List.Count = 0 Then Return Nothing

        '确定是否对单一SR
        If iBuList.Count = 1 Then
            Return SR.Exe_Query_By_Func_Name(FuncName, CF_ID, SC)
        Else
            Dim Dtdetail As DataTable = Nothing
            For i As Integer = 0 To SR_List.Count - 1
                Dim dtTemp As DataTable = SR_List(i).Exe_Query_By_Func_Name(FuncName, CF_ID, SC)

                If i = 0 Then
                    Dtdetail = dtTemp
                Else
                    DataControl.DC.AppendTable(Dtdetail, dtTemp)
                End If


            Next
            Return Dtdetail

        End If

    End Function

    ''' <summary>
    ''' Detaches both EnterCell handlers; Set_Fg_Handle attaches them again.
    ''' </summary>
    Public Sub Remove_Fg_Handle()
        RemoveHandler fgCF.EnterCell, AddressOf fgMR_EnterCell
        RemoveHandler fgPro.EnterCell, AddressOf fgMR_EnterCell_ByCF

    End Sub
    Public Sub Set_Fg_Handle()
        AddHandler fgCF.EnterCell, AddressOf fgMR_EnterCell
        AddHandler fgPro.EnterCell, AddressOf fgMR_EnterCell_ByCF

    End Sub

    ''' <summary>
    ''' Filters dtMR to one CF_ID in its original order and applies the product-grid formatting plus
    ''' number formats.
    ''' </summary>
    Public Sub ShowPart_fgCF(CF_ID As Long)
        Dim DtC As DataTable = DataControl.DC.SelectTable_OriginalOrder(dtMR, "CF_ID=" & CF_ID)
        If fgPro IsNot Nothing Then
            fgPro.DataSource = DtC
            SetupColumnHeader(fgPro)
            Merge_Data(fgPro)
            Format_Data(fgPro)
            Format_Data_CF(fgPro)
            Hide_Sum_Cols(fgPro)

            ' Quantity and money columns show grouped digits and up to two decimals; 1234.5 shows
            ' as "1,234.5" and 0 as "0".
            C1_Common.CCommon.cfg_Format_Columns(fgPro, "上月结余,上月结余金额,公司出库,配套入库,客户退件给公司,外库退件给公司,本月入库小计,本月入库金额,其它入库,配套出库,备品出库,提取客户退件,客户提取小计,客户提取金额,零售出库,组装分拆,其它出库,结余客户退件,本月结余,合格结余,不合格结余,在途,库存金额,结算上月结余,结算上月结余金额,结算本月入库,结算数量,结算金额,结算价差金额,销售调整数量,销售调整金额,其它发票金额,结算金额小计,结算本月结余,结余金额,应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计入库,累计入库金额,累计出库,累计出库金额,累计结算数量,累计结算金额,累计回款,累计三包", "###,###,###,###,###,##0.##")

            ' Unit prices keep up to ten decimals with the same grouping.
            C1_Common.CCommon.cfg_Format_Columns(fgPro, "含税单价,不含税单价", "###,###,###,###,###,##0.##########")
            CFSubTotal(fgPro)


        End If
    End Sub
    ''' <summary>
    ''' Builds one report per SR_List entry, each holding all of dtMR and CurrencyList, saves them
    ''' together, and on success keeps the returned report and confirms with a message.
    ''' </summary>
    Public Sub Save()
        Dim list_SR As New List(Of ERP.t_Sale_Report)
        For i As Integer = 0 To SR_List.Count - 1
            ' This local shadows the SR field, so saving does not change which company object the
            ' wrappers use.
            Dim SR As SaleReport2018_Company = SR_List(i)
            Dim SaleR As New ERP.t_Sale_Report
            SaleR.Fill_New_Report(SR.theBu.Company.ID, 0, SR.theBu.CC_ID, SR.theBu.ID, 0, Ye, Mo, ERP.t_Sale_Report.SaleReportType.Zenlevo_I, dtMR, CurrencyList)
            list_SR.Add(SaleR)
        Next

        Dim op As DataControl.Op = ERP.t_Sale_Report.Save_New_Report(list_SR)
        If op IsNot Nothing Then
            Current_SR = CType(op.OP_Result_Object, ERP.t_Sale_Report)
            MsgBox("报表已经保存", MsgBoxStyle.OkOnly, "销售月报")
        End If

    End Sub
    ''' <summary>
    ''' Keys the stored report by iBu plus one sub entry per unit in BuList; on a successful load it
    ''' restores dtMR, the currencies, SR_List and the grids.
    ''' </summary>
    Friend Sub Load()
        Dim R As New ERP.t_Sale_Report
        R.Fill_New_Report(iBu.Company.ID, 0, iBu.CC_ID, iBu.ID, 0, Ye, Mo, ERP.t_Sale_Report.SaleReportType.Zenlevo_I, Nothing, Nothing)
        Dim list As New List(Of ERP.t_Sale_Report_Sub)
        For i As Integer = 0 To BuList.Count - 1
            Dim theBu As ERP.Bu = BuList(i)
            Dim R1 As New ERP.t_Sale_Report_Sub
            R1.f_Bu_ID = theBu.ID
            R1.f_CC_ID = theBu.CC_ID
            R1.f_Company_ID = theBu.Company.ID
            list.Add(R1)
        Next
        R.SR_Sub = list

        If R.Load Then
            dtMR = R.dtProduct
            CurrencyList = R.CurrencyList
            ' The first stored currency becomes the shown one, so a loaded report needs at least
            ' one currency.
            ShowCurrency = CurrencyList(0)
            Load_SR_List(R)
            Load_Sale_Report()
            fgCF.Enabled = True
            fgPro.Enabled = True
            ' Status line names who saved the report and when.
            Show_Process("当前加载报表，保存者:" & R.f_Editor_Name & "@" & R.f_Insert_Time)
            Current_SR = R
        End If

    End Sub
    ''' <summary>
    ''' Builds one company object per stored sub row of report R, each given the full loaded product
    ''' table; SR becomes the first one, and with no sub rows SR keeps its earlier value.
    ''' </summary>
    Public Sub Load_SR_List(R As ERP.t_Sale_Report)
        SR_List = New List(Of SaleReport2018_Company)
        Dim dtSR_Sub As DataTable = DataControl.DC.GetTable("Select * From Sale_Report_Sub Where SR_ID=" & R.IDValue, True)
        For i As Integer = 0 To dtSR_Sub.Rows.Count - 1
            Dim SRSub As New ERP.t_Sale_Report_Sub(dtSR_Sub.Rows(i))
            SR = New SaleReport2018_Company
            SR.Ini_Date(Ye, Mo)
            SR.Ini_Control(fgReport, fgReport_CF, fgDetail, ShowCellInfoLabel, PanelDetailDes, txtColDes)
            SR.theBu = ERP.ERP_SHB.SHB.GetBu(SRSub.f_Bu_ID)
            SR.Set_dtProduct(R.dtProduct)
            SR_List.Add(SR)
        Next
        If SR_List.Count >= 1 Then
            SR = SR_List(0)
        End If

    End Sub

    ''' <summary>
    ''' Checks fgPro against detail sums: a selection spanning more than one cell limits the check
    ''' to its rows, otherwise rowMin and rowMax stay 0 and every data row is checked.
    ''' </summary>
    Public Sub CheckReportWithDetailSum()

        Dim rowMin As Integer
        Dim rowMax As Integer
        CheckDetailStop = False
        If fgPro.Selection.r1 <> fgPro.Selection.r2 Or fgPro.Selection.c1 <> fgPro.Selection.c2 Then
            ' Selection can be made in either direction; r1=8 and r2=5 give rows 5 to 8.
            rowMin = Math.Min(fgPro.Selection.r1, fgPro.Selection.r2)
            rowMax = Math.Max(fgPro.Selection.r1, fgPro.Selection.r2)

        End If
        If rowMin = 0 And rowMax = 0 Then
            rowMin = fgPro.Rows.Fixed
            rowMax = fgPro.Rows.Count - 1
        End If

        ' Clamped so header rows and rows past the end are never checked.
        For RowIndex As Integer = Math.Max(rowMin, fgPro.Rows.Fixed) To Math.Min(rowMax, fgPro.Rows.Count - 1)
            If CheckDetailStop Then Exit For
            ' The whole check returns at the first row lacking a non-zero PS_ID or CF_ID.
            If IsDBNull(fgPro(RowIndex, "PS_ID")) OrElse fgPro(RowIndex, "PS_ID") = 0 _
            OrElse fgPro(RowIndex, "CF_ID") = 0 Then Exit Sub
            ' Shows a 1-based row number; the first data row after the fixed rows shows as 1.
            lbl.Text = "第" & RowIndex - fgPro.Rows.Fixed + 1 & "行"
            System.Windows.Forms.Application.DoEvents()
            '上月结余
            CheckSum(RowIndex, "上月结余", "GetDetail_InvLm", "剩余数量")
            '公司出库
            CheckSum(RowIndex, "公司出库", "GetDetail_LocalOut", "数量")
            '配套入库
            CheckSum(RowIndex, "配套入库", "GetDetail_GoodIn", "数量")
            '配套出库
            CheckSum(RowIndex, "配套出库", "GetDetail_GoodOut", "数量")
            '备品出库
            CheckSum(RowIndex, "备品出库", "GetDetail_BackOut", "数量")
            '零售出库
            CheckSum(RowIndex, "零售出库", "GetDetail_RetailOut", "数量")

            '三包罚款
            CheckSum(RowIndex, "三包罚款", "GetDetail_WarrantIn", "数量")

            '其它出库
            CheckSum(RowIndex, "其它出库", "GetDetail_OtherOut", "数量")
            '本月结余
            CheckSum(RowIndex, "本月结余", "GetDetail_Inv_M", "剩余数量")

            '合格结余
            CheckSum(RowIndex, "合格结余", "GetDetail_Inv_Good", "剩余数量")
            '不合格结余
            CheckSum(RowIndex, "不合格结余", "GetDetail_Inv_NotGood", "剩余数量")
            '在途
            CheckSum(RowIndex, "在途", "GetDetail_Inv_Onway", "在途数量")

            '结算上月结余
            CheckSum(RowIndex, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")

            '结算本月入库
            CheckSum(RowIndex, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")
            '结算数量
            CheckSum(RowIndex, "结算数量", "GetDetail_InvoicedNormalQty", "开票数量")
            '结算金额
            CheckSum(RowIndex, "结算金额", "GetDetail_InvoicedNormalQty", "含税金额")

            '结算本月结余
            CheckSum(RowIndex, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")


            CheckSum(RowIndex, "累计入库", "GetDetail_LocalOut_Accu", "数量")
            '累计出库
            CheckSum(RowIndex, "累计出库", "GetDetail_SetOut_Accu", "数量")
            '累计结算数量
            CheckSum(RowIndex, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
            ' Lets the stop command and repaints run between rows.
            System.Windows.Forms.Application.DoEvents()
        Next
        lbl.Text = ""
    End Sub
    Public Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
        lbl.Text = ""
    End Sub
    ''' <summary>
    ''' Marks the cell when the grid value and the sum of the detail column differ by 1 or more;
    ''' grid 100 with detail 99.5 passes, with 98.9 it is marked; a zero or null cell with no detail
    ''' rows passes.
    ''' </summary>
    Private Sub CheckSum(Ri As Integer, ColName As String, GetDetailFuncName As String, DetailCol As String)
        Dim CF_ID As Integer = fgPro(Ri, "CF_ID")
        Dim PS_ID As Integer = fgPro(Ri, "PS_ID")
        Dim IsValid As Boolean = False

        Dim C As Integer = fgPro.Cols(ColName).Index
        Dim Dtdetail As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, PS_ID)
        If (IsDBNull(fgPro(Ri, C)) OrElse fgPro(Ri, C) = 0) And (Dtdetail Is Nothing OrElse Dtdetail.Rows.Count = 0) Then
            IsValid = True
            Exit Sub
        End If

        Dim MainCol As Decimal = DataControl.DC.Isnull(fgPro(Ri, C), 0)
        ' Sum over no rows yields null, which becomes 0.
        Dim DetailcolValue As Decimal = DataControl.DC.Isnull(Dtdetail.Compute("Sum(" & DetailCol & ")", ""), 0)
        If Math.Abs(MainCol - DetailcolValue) >= 1 Then
            IsValid = False
        Else
            IsValid = True
            Exit Sub
        End If

        If IsValid = False Then
            SetDetailSumNotMatchStyle(Ri, C)
        End If
    End Sub

    ''' <summary>
    ''' The grid must already define a style named DetailNotMatch.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(Ri As Integer, Ci As Integer)
        fgPro.SetCellStyle(Ri, Ci, fgPro.Styles("DetailNotMatch"))
    End Sub
    Private Sub CheckSum_CF(Ri As Integer, ColName As String, GetDetailFuncName As String, DetailCol As String)
        Dim CF_ID As Integer = fgPro(Ri, "CF_ID")
        Dim IsValid As Boolean = False

        Dim C As Integer = fgPro.Cols(ColName).Index

        Dim Dtdetail As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)
        If (IsDBNull(fgPro(Ri, C)) OrElse fgPro(Ri, C) = 0) And (Dtdetail Is Nothing OrElse Dtdetail.Rows.Count = 0) Then
            IsValid = True
            Exit Sub
        End If

        Dim MainCol As Decimal = DataControl.DC.Isnull(fgPro(Ri, C), 0)
        Dim DetailcolValue As Decimal = DataControl.DC.Isnull(Dtdetail.Compute("Sum(" & DetailCol & ")", ""), 0)

        If Math.Abs(MainCol - DetailcolValue) >= 1 Then
            IsValid = False
        Else
            IsValid = True
            Exit Sub
        End If

        If IsValid = False Then
            SetDetailSumNotMatchStyle(Ri, C)
        End If
    End Sub
End Class
