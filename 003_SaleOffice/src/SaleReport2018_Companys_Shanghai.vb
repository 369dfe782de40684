' Builds a monthly sales report for one or several business units and shows it in two linked
' grids. Statistics for each unit come from a SaleReport2018_Company_Shanghai helper, and the
' per-unit tables are merged into one product-level table, dtMR. The summary grid shows that table
' filtered by currency and grouped by CF. Entering a summary row loads that CF's products into the
' product grid, and entering a product cell fills the detail grid and an editable column
' description. Most header, merge and format steps go to the company helper held in SR, so a
' query, Load or Load_SR_List must create SR before those steps do anything; the report can also
' be saved, reloaded and checked against detail sums.
Imports C1.Win.C1FlexGrid

Public Class SaleReport2018_Companys_Shanghai
  Dim iBu As ERP.Bu
  Dim iBuList As List(Of ERP.Bu)
  Dim fgData As C1FlexGrid
  ''' <summary>
  ''' Summary grid, exposed as fgReport; WithEvents lets its EnterCell drive the product grid.
  ''' </summary>
  Private WithEvents fgCF As C1FlexGrid
  ''' <summary>
  ''' Product grid, exposed as fgReport_CF despite the name; its EnterCell loads detail rows and the
  ''' column description.
  ''' </summary>
  Private WithEvents fgPro As C1FlexGrid
  Private WithEvents _txtColDes As TextBox
  ''' <summary>
  ''' Set by CheckReportWithDetailSum_Stop and polled once per row by the running check, which
  ''' yields through DoEvents so the stop request can arrive.
  ''' </summary>
  Dim CheckDetailStop As Boolean = False '是否停止检查
  ''' <summary>
  ''' Year and month default to today, but Real_Time_Stat_Sale, Query_Basic_Data and Ini_Date
  ''' overwrite them before a query.
  ''' </summary>
  Dim _Ye As Integer = Year(Today)
  Dim _Mo As Integer = Month(Today)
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
  ''' <summary>
  ''' Merged product-level result of the last query or load; the summary view, the product grid, the
  ''' per-CF view and Save all read it.
  ''' </summary>
  Dim dtMR As DataTable
  Dim SharePrice As DataTable, ShareOldPrice As DataTable
  ''' <summary>
  ''' Company helper that all the formatting and detail-query wrappers call; it is replaced on every
  ''' query and after a load, so it is the last unit built, or the first after Load_SR_List.
  ''' </summary>
  Dim SR As New SaleReport2018_Company
  ''' <summary>
  ''' One company helper per business unit, in BuList order; the detail queries and Save loop over
  ''' it.
  ''' </summary>
  Dim SR_List As New List(Of SaleReport2018_Company)
  ''' <summary>
  ''' Shanghai helper that produces the statistics; SR_Company links it to the matching company
  ''' helper.
  ''' </summary>
  Dim SR_Shanghai As New SaleReport2018_Company_Shanghai
  Dim SR_Shanghai_List As New List(Of SaleReport2018_Company_Shanghai)
  Dim MultiCurrencyCFList As New List(Of Long)
  Dim _CurrencyList As List(Of ERP.t_Currency)
  Public Property CurrencyList() As List(Of ERP.t_Currency)
    Get
      Return _CurrencyList
    End Get
    Set(ByVal value As List(Of ERP.t_Currency))
      _CurrencyList = value
    End Set
  End Property
  Dim _ShowCurrency As ERP.t_Currency = ERP.t_Currency.Get_Basic_Currency
  Public Property ShowCurrency() As ERP.t_Currency
    Get
      Return _ShowCurrency
    End Get
    Set(ByVal value As ERP.t_Currency)
      _ShowCurrency = value
    End Set
  End Property
  ''' <summary>
  ''' Stored report that the shown data belongs to; Save and Load set it and a fresh query clears
  ''' it.
  ''' </summary>
  Dim Current_SR As ERP.t_Sale_Report
  Dim _SRS_Company As SaleReport2018_Companys
  Public Property SRS_Company() As SaleReport2018_Companys
    Get
      Return _SRS_Company
    End Get
    Set(ByVal value As SaleReport2018_Companys)
      _SRS_Company = value
    End Set
  End Property
  Dim _SC As ERP.t_Sale_Report.SettleScope = ERP.t_Sale_Report.SettleScope.Mo
  Public Property SC() As ERP.t_Sale_Report.SettleScope
    Get
      Return _SC
    End Get
    Set(ByVal value As ERP.t_Sale_Report.SettleScope)
      _SC = value
    End Set
  End Property
  ''' <summary>
  ''' Copy of the summary grid's total row as a row of its data table, filled by GetTotalDataRow.
  ''' </summary>
  Dim _drCF_Total As DataRow

  Public ReadOnly Property drCF_Total() As DataRow 'CF合计行
    Get
      Return _drCF_Total
    End Get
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
  ''' <summary>
  ''' Maps to fgCF, the summary grid, even though the name differs.
  ''' </summary>
  Public Property fgReport As C1FlexGrid
    Get
      Return fgCF
    End Get
    Set(ByVal value As C1FlexGrid)
      fgCF = value
    End Set
  End Property
  ''' <summary>
  ''' Maps to fgPro, the product grid; assigning either grid property also attaches its
  ''' Handles-clause event handler.
  ''' </summary>
  Public Property fgReport_CF As C1FlexGrid
    Get
      Return fgPro
    End Get
    Set(ByVal value As C1FlexGrid)
      fgPro = value
    End Set
  End Property
  Dim fgInvTM As C1FlexGrid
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
  Dim lbl As C1.Win.C1Ribbon.RibbonLabel
  Public Property ShowCellInfoLabel() As C1.Win.C1Ribbon.RibbonLabel
    Get
      Return lbl
    End Get
    Set(ByVal value As C1.Win.C1Ribbon.RibbonLabel)
      lbl = value
    End Set
  End Property
  Public Property txtColDes() As TextBox
    Get
      Return _txtColDes
    End Get
    Set(ByVal value As TextBox)
      _txtColDes = value
    End Set
  End Property
  Dim _PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel
  Public Property PanelDetailDes() As C1.Win.C1SplitContainer.C1SplitterPanel
    Get
      Return _PanelDetailDes
    End Get
    Set(ByVal value As C1.Win.C1SplitContainer.C1SplitterPanel)
      _PanelDetailDes = value
    End Set
  End Property
  ''' <summary>
  ''' 报表显示后引发
  ''' </summary>
  Public Event SR_Shown()
  ''' <summary>
  ''' CF shown in the product grid at the moment; EnterCell reloads the product grid only when the
  ''' selected CF differs from it.
  ''' </summary>
  Dim _CF_ID As Long = 0
  ''' <summary>
  ''' Set by any TextChanged on the description box, including programmatic ones, so the EnterCell
  ''' handler resets it after filling the box.
  ''' </summary>
  Dim ColDesChanged As Boolean = False
  Public Sub Ini_Date(ByVal _Ye As Integer, ByVal _Mo As Integer)
    Ye = _Ye
    Mo = _Mo
  End Sub
  ''' <summary>
  ''' 显示单家公司月报
  ''' </summary>
  Public Sub Show_Sale_Report()
    Dim dt As DataTable
    '显示汇总 CF
    Show_Process("开始查询数据")
    ' Resetting to 0 makes the next EnterCell reload the product grid even if the same CF is
    ' selected again.
    _CF_ID = 0
    dt = Real_Time_Stat_Sale_Total(Ye, Mo)
    Show_Process("加载并处理显示格式")
    ' The grid stays hidden while it is rebound and formatted, so intermediate states are never
    ' painted.
    fgCF.Visible = False
    fgCF.DataSource = dt
    SetupColumnHeaderTotal(fgCF) '设置列标题
    Merge_Data(fgCF) '数据并行
    Format_Data(fgCF) '格式化数据
    Format_Data_Main(fgCF) '格式化数据
    fgCF.Visible = True
    ' Reads the grid's last row, so it must run after the formatting steps have built the final
    ' layout.
    GetTotalDataRow(fgCF) '获取合计行
    Show_Process("")
    ' The data is freshly computed and belongs to no stored report until Save runs.
    Current_SR = Nothing

  End Sub
  ''' <summary>
  ''' 加载已有的公司月报(未校验是否结算了上月)
  ''' </summary>
  Public Sub Load_Sale_Report()
    Dim dt As DataTable
    _CF_ID = 0
    '显示汇总 CF 
    Show_Process("开始查询数据")
    ' Re-filters the dtMR already loaded by Load instead of querying again; Load therefore sets
    ' dtMR and ShowCurrency before calling this.
    dt = Load_Real_Time_Stat_Sale_Total()
    Show_Process("加载并处理显示格式")
    fgCF.Visible = False
    fgCF.DataSource = dt
    SetupColumnHeaderTotal(fgCF) '设置列标题
    Merge_Data(fgCF) '数据并行
    Format_Data(fgCF) '格式化数据
    Format_Data_Main(fgCF) '格式化数据
    GetTotalDataRow(fgCF) '获取合计行
    fgCF.Visible = True
    Show_Process("")
  End Sub
  ''' <summary>
  ''' Shows progress text on the ribbon label, then lets the UI repaint during long queries;
  ''' DoEvents also lets other UI events run in the middle.
  ''' </summary>
  Public Sub Show_Process(ByVal txt As String)
    ShowCellInfoLabel.Text = txt
    Application.DoEvents()
  End Sub
  ''' <summary>
  ''' 更新子公司的货币
  ''' </summary>
  ''' <param name="C"></param>
  Public Sub Show_Sale_Report(ByVal C As ERP.t_Currency)
    Dim dt As DataTable
    '显示汇总 CF
    ShowCurrency = C
    ' Changes the display currency by re-filtering the existing dtMR; nothing is queried again.
    dt = Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, C)
    fgCF.Visible = False
    fgCF.DataSource = dt
    SetupColumnHeaderTotal(fgCF) '设置列标题
    Merge_Data(fgCF) '数据并行
    Format_Data(fgCF) '格式化数据
    Format_Data_Main(fgCF) '格式化数据
    GetTotalDataRow(fgCF) '获取合计行
    fgCF.Visible = True
  End Sub
  ''' <summary>
  ''' 更新子公司的货币
  ''' </summary>
  Public Sub Show_Sale_Report_UpdateMoneyExchange()
    SR.Add_Or_Update_MoneyExchange_Row(fgCF)
  End Sub
  ''' <summary>
  ''' 显示月报 CF
  ''' </summary>
  Public Sub Show_Sale_Product_Report()
    ' Binds the full merged table across all CFs; ShowPart_fgCF later narrows the same grid to one
    ' CF.
    fgPro.DataSource = dtMR
    fgPro.Visible = False
    SetupColumnHeader(fgPro) '设置列标题
    Merge_Data(fgPro) '数据并行
    Format_Data(fgPro) '格式化数据
    Format_Data_CF(fgPro) '格式化数据
    Hide_Sum_Cols(fgPro)
    ' Runs last so the subtotal and total rows are built from the final, formatted data.
    CFSubTotal(fgPro) '形成CF分组小计、合计行
    fgPro.Visible = True
  End Sub
  ''' <summary>
  ''' 单个或者全部业务账簿的真实月报
  ''' </summary>
  Public Function Real_Time_Stat_Sale(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
    Dim dt As DataTable
    ' The requested period is stored on this object, so later detail queries, Save and Load use
    ' the same year and month.
    Ye = _Ye
    Mo = _Mo
    Dim LYe As Integer = DataControl.DC.GetLM_Ye(New Date(Ye, Mo, 1))
    Dim LMo As Integer = DataControl.DC.GetLM_Mo(New Date(Ye, Mo, 1))
    SR_List.Clear()
    SR_Shanghai_List.Clear()
    ' One unit gives that unit's own table, several units give a merged table, and an empty BuList
    ' gives Nothing.
    If iBuList.Count = 1 Then
      dt = One_Ac_Book_Stat(Ye, Mo, Cal_All_Cols)
    ElseIf iBuList.Count > 1 Then
      dt = More_Ac_Book_Stat(Ye, Mo, Cal_All_Cols)
    Else
      dt = Nothing
    End If
    Return dt
  End Function
  ''' <summary>
  ''' 单个业务账簿的真实月报
  ''' </summary>
  Private Function One_Ac_Book_Stat(ByVal Ye As Integer, ByVal Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
    ' Both helpers share this object's grids, label and detail panel; Remove_Fg_Handle is called
    ' on each before it is used.
    SR = New SaleReport2018_Company
    SR.theBu = iBu
    SR.fgReport_CF = fgReport_CF
    SR.fgReport = fgReport
    SR.fgDetail = fgDetail
    SR.ShowCellInfoLabel = ShowCellInfoLabel
    SR.PanelDetailDes = PanelDetailDes
    SR.Remove_Fg_Handle()
    SR_List.Add(SR)

    SR_Shanghai = New SaleReport2018_Company_Shanghai
    SR_Shanghai.theBu = iBu
    SR_Shanghai.fgReport_CF = fgReport_CF
    SR_Shanghai.fgReport = fgReport
    SR_Shanghai.fgDetail = fgDetail
    SR_Shanghai.ShowCellInfoLabel = ShowCellInfoLabel
    SR_Shanghai.PanelDetailDes = PanelDetailDes
    SR_Shanghai.Remove_Fg_Handle()
    SR_Shanghai_List.Add(SR_Shanghai)
    ' Links the Shanghai helper to its company helper; the company helper stays in SR for
    ' formatting and detail queries.
    SR_Shanghai.SR_Company = SR

    Dim dt As DataTable
    ' The display currency and the currency list are taken from the helper only after this query
    ' has run.
    dt = SR_Shanghai.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)

    ShowCurrency = SR_Shanghai.ShowCurrency '获取主币种
    CurrencyList = SR_Shanghai.CurrencyList '获取币种清单
    Return dt
  End Function
  ''' <summary>
  ''' 多个业务账簿的真实月报
  ''' </summary>
  Private Function More_Ac_Book_Stat(ByVal Ye As Integer, ByVal Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
    ' Queries each unit in turn, then merges every later table into the first non-empty one (j1),
    ' keeping rows grouped by CF.
    Dim SRC As New List(Of SaleReport2018_AW)
    Dim dt As DataTable
    Dim DTL As New List(Of DataTable)
    Dim dtNoRows As DataTable = Nothing
    SR_List.Clear()
    SR_Shanghai_List.Clear()
    For i As Integer = 0 To iBuList.Count - 1
      SR = New SaleReport2018_Company
      SR.theBu = iBuList(i)
      SR.fgReport = fgReport
      SR.fgDetail = fgDetail
      SR.fgReport_CF = fgReport_CF
      SR.ShowCellInfoLabel = ShowCellInfoLabel
      SR.PanelDetailDes = PanelDetailDes
      SR.Ye = Ye
      SR.Mo = Mo
      SR.Remove_Fg_Handle()

      SR_Shanghai = New SaleReport2018_Company_Shanghai
      SR_Shanghai.theBu = iBuList(i)
      SR_Shanghai.fgReport_CF = fgReport_CF
      SR_Shanghai.fgReport = fgReport
      SR_Shanghai.fgDetail = fgDetail
      SR_Shanghai.ShowCellInfoLabel = ShowCellInfoLabel
      SR_Shanghai.PanelDetailDes = PanelDetailDes
      SR_Shanghai.Remove_Fg_Handle()
      SR_Shanghai_List.Add(SR_Shanghai)
      SR_Shanghai.SR_Company = SR

      Dim d As DataTable = SR_Shanghai.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
      ' The first unit sets the main currency; later units only add currencies not yet in the
      ' list, so the list keeps first-seen order without duplicates.
      If i = 0 Then
        ShowCurrency = SR_Shanghai.ShowCurrency '获取主币种
        CurrencyList = SR_Shanghai.CurrencyList '获取币种清单
      Else
        For j As Integer = 0 To SR_Shanghai.CurrencyList.Count - 1 '合并币种清单
          If Not CurrencyList.Contains(SR_Shanghai.CurrencyList(j)) Then
            CurrencyList.Add(SR_Shanghai.CurrencyList(j))
          End If
        Next
      End If
      ' Nothing is skipped; an empty table is kept only as a fallback, and a later empty table
      ' replaces an earlier one.
      If Not d Is Nothing Then
        If d.Rows.Count > 0 Then
          DTL.Add(d)
        Else
          dtNoRows = d
        End If
      End If
      SR_List.Add(SR)
    Next
    DataControl.AA.Debug_ShowTime("Combine 0")
    ' When no unit returned rows, the result is the last empty table, or Nothing if every query
    ' returned Nothing.
    If DTL.Count = 0 Then Return dtNoRows
    Dim j1 As DataTable = DTL(0)
    Dim Exist_CF_ID_List As List(Of Integer)
    '合并报表
    For i As Integer = 1 To DTL.Count - 1 '将后续的报表更新到开始报表中
      Dim j2 As DataTable = DTL(i)
      Exist_CF_ID_List = New List(Of Integer)
      For j As Integer = 0 To j2.Rows.Count - 1 '处理一个报表
        Dim R2 As DataRow = j2.Rows(j)
        Dim CF_ID As Integer = R2("CF_ID")
        Dim ProName As String = DataControl.DC.Isnull(R2("项目"), "")
        Dim Product_ID As Integer = R2("Product_ID")
        Dim PS_ID As Integer = R2("PS_ID")
        '在J1中搜索当前行
        Dim R As DataRow
        ' A row matches on CF_ID and PS_ID together; for example, a later table's row with CF 7
        ' and PS 3 merges into j1's row with CF 7 and PS 3 if one exists.
        R = DataControl.DC.Find_In_Table_First_Row(j1, "CF_ID,PS_ID", {CF_ID, PS_ID})
        If R Is Nothing Then
          ' With no matching pair, the code checks whether j1 has any row of that CF.
          Dim drCF As DataRow = DataControl.DC.Find_In_Table_First_Row(j1, "CF_ID", {CF_ID})
          ' A CF new to j1 is appended whole and marked, so its later rows in the same table skip
          ' the CF-level update.
          If drCF Is Nothing Then '基準表にないCF, 直接追加
            DataControl.DC.AppendRow(j1, R2)
            Exist_CF_ID_List.Add(CF_ID)
          Else
            '存在 CF
            Dim iLast_Index_of_Row_By_CF_ProName_ProID As Integer = DataControl.DC.GetLastIndexOfRow(j1, "CF_ID", CF_ID, "项目", ProName, "Product_ID", Product_ID)
            Dim iLast_Index_of_Row_By_CF_ProName As Integer = DataControl.DC.GetLastIndexOfRow(j1, "CF_ID", CF_ID, "项目", ProName)
            Dim iLast_Index_of_Row_By_CF As Integer = DataControl.DC.GetLastIndexOfRow(j1, "CF_ID", CF_ID)
            ' Appends at the end only when none of the three searches finds a row.
            If iLast_Index_of_Row_By_CF = -1 And iLast_Index_of_Row_By_CF_ProName = -1 And iLast_Index_of_Row_By_CF_ProName_ProID = -1 Then
              DataControl.DC.AppendRow(j1, R2)
            ElseIf iLast_Index_of_Row_By_CF_ProName_ProID >= 0 Then
              DataControl.DC.InsertRow(j1, R2, iLast_Index_of_Row_By_CF_ProName_ProID + 1)
            ElseIf iLast_Index_of_Row_By_CF_ProName >= 0 Then
              DataControl.DC.InsertRow(j1, R2, iLast_Index_of_Row_By_CF_ProName + 1)
            Else
              DataControl.DC.InsertRow(j1, R2, iLast_Index_of_Row_By_CF + 1)
            End If

            ' The CF-level columns come from drCF, the CF's first row in j1 before the update.
            ' Row_Plus is called for every row of that CF with that copy and R2 over
            ' CF_SpecialCols, so all rows of the CF carry the same combined CF values.
            If Not Exist_CF_ID_List.Contains(CF_ID) Then
              Dim RL() As DataRow = j1.Select("CF_ID=" & CF_ID)
              Dim drCF_New As DataRow = j1.NewRow
              DataControl.DC.CopyRow(drCF, drCF_New) '保留月底结余
              For k As Integer = 0 To RL.Length - 1
                DataControl.DC.Row_Plus(RL(k), drCF_New, R2, SaleReport2018_AW.CF_SpecialCols)
              Next
              Exist_CF_ID_List.Add(CF_ID)
            End If
          End If
        Else '存在(CF,PS)组合
          ' OldR keeps the row's values from before the product sums are added, because the
          ' CF-level update below must start from the pre-merge values and not from values already
          ' summed.
          Dim OldR As DataRow = j1.NewRow
          DataControl.DC.CopyRow(R, OldR)
          ' Product columns (GroupSumCols) of the existing row are combined with the incoming row
          ' in place.
          DataControl.DC.Row_Plus(R, R, R2, SaleReport2018_AW.GroupSumCols) '直接追加
          ' As in the branch above, the CF-level columns of every row of this CF are updated once
          ' per source table, starting from OldR.
          If Not Exist_CF_ID_List.Contains(CF_ID) Then
            Dim RL() As DataRow = j1.Select("CF_ID=" & CF_ID)
            For k As Integer = 0 To RL.Length - 1 '全部累加，跳过产品项
              DataControl.DC.Row_Plus(RL(k), OldR, R2, SaleReport2018_AW.CF_SpecialCols)
            Next
            Exist_CF_ID_List.Add(CF_ID)
          End If
        End If
      Next
    Next

    DataControl.AA.Debug_ShowTime("Combine 1")

    Return j1
  End Function
  ''' <summary>
  '''  查询基础数据
  ''' </summary>
  Private Sub Query_Basic_Data(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True)
    '查询主数据 CF
    If Not lbl Is Nothing Then
      lbl.Text = ""
    End If
    Ye = _Ye
    Mo = _Mo
    Dim LYe As Integer = DataControl.DC.GetLM_Ye(New Date(Ye, Mo, 1))
    Dim LMo As Integer = DataControl.DC.GetLM_Mo(New Date(Ye, Mo, 1))
    Dim dt As DataTable
    dt = Real_Time_Stat_Sale(_Ye, _Mo, Cal_All_Cols)
    '显示产品条目CF
    dtMR = dt
  End Sub
  ''' <summary>
  ''' 显示总月报CF, 按照ShowCurency过滤数据
  ''' </summary>
  Public Function Real_Time_Stat_Sale_Total(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
    Query_Basic_Data(_Ye, _Mo, Cal_All_Cols)
    ' Runs a full query first, because the currency filter works on the dtMR that Query_Basic_Data
    ' has just replaced.
    Return Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, ShowCurrency)
  End Function
  ''' <summary>
  ''' 显示总月报CF, 按照ShowCurency过滤数据
  ''' </summary>
  Public Function Load_Real_Time_Stat_Sale_Total(Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
    Return Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, ShowCurrency)
  End Function
  ''' <summary>
  ''' 显示总月报CF, 按照币种C过滤数据 
  ''' </summary>
  Public Function Real_Time_Stat_Sale_Total_Filter_Currency(ByVal dtDetail As DataTable, ByVal C As ERP.t_Currency) As DataTable
    ' The filter is done by the current company helper, which also gets the full unit list.
    Return SR.Real_Time_Stat_Sale_Total_Filter_Currency(dtDetail, C, iBuList)
  End Function
  ''' <summary>
  ''' 隐藏合计列 Hide_Sum_Cols
  ''' </summary>
  Public Sub Hide_Sum_Cols(ByVal f As C1FlexGrid)
    ' Hides the receivables columns on the product grid.
    Dim ColList As String = "应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计回款,累计三包"
    C1_Common.CCommon.cfg_Hide_Columns(f, ColList, False)

  End Sub
  Public Sub SetupColumnHeader(ByVal f As C1FlexGrid)
    ' Each wrapper below does nothing while SR is Nothing, that is, before the first query or
    ' load.
    If Not SR Is Nothing Then
      SR.SetupColumnHeader(f)
    End If
  End Sub
  Public Sub SetupColumnHeaderTotal(ByVal fgCF As C1FlexGrid)
    If Not SR Is Nothing Then
      SR.SetupColumnHeaderTotal(fgCF)
    End If
  End Sub
  Public Sub SetupColumnHeader_Q()
    If Not SR Is Nothing Then
      SR.SetupColumnHeader_Q()
    End If
  End Sub
  Public Sub Merge_Data(ByVal f As C1FlexGrid)
    If Not SR Is Nothing Then
      SR.Merge_Data(f)
    End If
  End Sub
  Public Sub Merge_Data_Q()
    If Not SR Is Nothing Then
      SR.Merge_Data_Q()
    End If
  End Sub
  Public Sub Merge_Data_InvTM()
    If Not SR Is Nothing Then
      SR.Merge_Data_InvTM()
    End If
  End Sub
  Public Sub Format_Data(ByVal f As C1FlexGrid)
    If Not SR Is Nothing Then
      SR.Format_Data(f)
    End If
  End Sub
  Public Sub Format_Data_Main(ByVal f As C1FlexGrid)
    If Not SR Is Nothing Then
      SR.Format_Data_Main(f)
    End If
  End Sub
  Public Sub Format_Data_CF(ByVal f As C1FlexGrid)
    If Not SR Is Nothing Then
      SR.Format_Data_CF(f)
    End If
  End Sub
  Public Sub SetMoneyColStyle(ByVal f As C1FlexGrid)
    If Not SR Is Nothing Then
      SR.SetMoneyColStyle(f)
    End If
  End Sub
  Public Sub MainSubTotal(ByVal f As C1FlexGrid)
    If Not SR Is Nothing Then
      SR.MainSubTotal(f)
    End If
  End Sub
  Public Sub GetTotalDataRow(ByVal f As C1FlexGrid)
    Dim TotalRow As C1.Win.C1FlexGrid.Row
    ' The last grid row is treated as the total row. Grid column i is copied into data column i -
    ' 1, starting at grid column 5, so data columns 0 to 3 stay empty, and only numeric cells are
    ' copied.
    TotalRow = f.Rows(f.Rows.Count - 1)
    Dim dt As DataTable = f.DataSource
    _drCF_Total = dt.NewRow
    For i As Integer = 5 To f.Cols.Count - 1
      If IsNumeric(TotalRow(i)) Then
        _drCF_Total(i - 1) = TotalRow(i)
      End If
    Next

  End Sub
  Public Sub CFSubTotal(ByVal f As C1FlexGrid)
    If Not SR Is Nothing Then
      SR.CFSubTotal(f)
    End If
  End Sub

  Private Sub fgMR_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgCF.EnterCell
    If TypeOf (sender) Is C1FlexGrid Then
      Dim F As C1FlexGrid = sender
      ' A CF_ID of 0 or less, such as on a total row, leaves the product grid as it is.
      Dim CF_ID As Long = C1_Common.CCommon.Get_Current_Row_ID(fgCF, "CF_ID")
      If CF_ID > 0 Then
        If _CF_ID <> CF_ID Then
          ShowPart_fgCF(CF_ID)
          _CF_ID = CF_ID
        End If
        Try
          ' Keeps the product grid on the column with the same name; errors from this step are
          ' ignored, so a missing or odd column never blocks navigation.
          If fgCF.Col > 0 Then
            Dim ColName As String = fgCF.Cols(fgCF.Col).Name
            If fgPro.Cols.Contains(ColName) Then
              fgPro.Col = fgPro.Cols(ColName).Index
            End If
          End If
        Catch ex As Exception
        End Try
      End If
    End If
  End Sub
  Private Sub fgMR_EnterCell_ByCF(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgPro.EnterCell
    If TypeOf (sender) Is C1FlexGrid Then
      Dim F As C1FlexGrid = sender
      ' Header rows 0 to 2, column 0 and rows without a real CF_ID and PS_ID are ignored, so
      ' subtotal and total rows load no detail.
      If F.Col <= 0 Or F.Row <= 2 Then Exit Sub
      If F.DataSource Is Nothing Then Exit Sub
      If F.Rows.Count <= F.Row Then Exit Sub
      If Not F.Cols.Contains("CF_ID") Then Exit Sub
      If IsDBNull(F(F.Row, "CF_ID")) Then Exit Sub
      If F(F.Row, "CF_ID") = 0 Then Exit Sub
      If IsDBNull(F(F.Row, "PS_ID")) Then Exit Sub
      If F(F.Row, "PS_ID") = 0 Then Exit Sub

      Dim CF_ID As Integer = F(F.Row, "CF_ID")
      Dim PS_ID As Integer = F(F.Row, "PS_ID")
      Dim ColName As String = F.Cols(F.Col).Name
      Dim ColDes As String
      ' The column description joins the three header rows with "/".
      ColDes = F(0, F.Col) & "/" & F(1, F.Col) & "/" & F(2, F.Col)
      CommonShowDetail(ColName, CF_ID, PS_ID)
      Me.PanelDetailDes.Text = "列注释：" & ColDes
      ' The stored description is looked up by column name, and the column name is kept in Tag so
      ' LostFocus knows which column to update.
      Dim Des As String = ERP.t_Sale_Report_Col_Des.Get_Col_Des(ColName)
      _txtColDes.Text = Des
      _txtColDes.Tag = ColName
      ' Setting Text above raised TextChanged, so the flag is cleared here; otherwise just moving
      ' between cells would cause a save.
      ColDesChanged = False
    End If
  End Sub
  ''' <summary>
  ''' 列注释 失去焦点时, 若发生改变，则更新数据库
  ''' </summary>
  Private Sub _txtColDes_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtColDes.LostFocus

    If ColDesChanged Then
      Dim ColName As String = _txtColDes.Tag
      Dim Des As String = _txtColDes.Text
      ' An empty description is never saved, so clearing the box does not clear the stored text.
      If ColName <> "" And Des <> "" Then
        ERP.t_Sale_Report_Col_Des.Update_Col_Des(ColName, Des)
      End If
    End If
  End Sub
  Private Sub _txtColDes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtColDes.TextChanged
    ColDesChanged = True
  End Sub
  Public Sub CommonShowDetail(ByVal ColName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
    Dim FuncName As String
    Dim dtDetail As DataTable = Nothing
    ' The per-product detail query map is checked first, then the per-CF one; a column in neither
    ' leaves dtDetail as Nothing and the detail grid empty.
    If SaleReport2018_Company.DicColName_GetDetail.ContainsKey(ColName) Then
      FuncName = SaleReport2018_Company.DicColName_GetDetail(ColName)
      dtDetail = Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID)
    ElseIf SaleReport2018_Company.DicColName_GetDetail_CF.ContainsKey(ColName) Then
      FuncName = SaleReport2018_Company.DicColName_GetDetail_CF(ColName)
      dtDetail = Exe_Query_By_Func_Name(FuncName, CF_ID)
    End If
    ' Unbinding and clearing merged ranges first stops merges from the previous detail table being
    ' applied to the new one.
    fgDetail.DataSource = Nothing
    fgDetail.MergedRanges.Clear()
    fgDetail.DataSource = dtDetail
    SR.FormatDetailCommon(fgDetail)
  End Sub
  ''' <summary>
  ''' 主要为了批量结算用的
  ''' </summary>
  Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
    ' With no helpers yet the result is Nothing; with a single unit only SR is queried.
    If SR_List.Count = 0 Then
      Exe_Query_By_Func_Name = Nothing
    ElseIf iBuList.Count = 1 Then
      Exe_Query_By_Func_Name = SR.Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID, SC)
    Else
      ' With several units, each helper's result is appended to the first helper's table in
      ' SR_List order.
      Dim dt As DataTable = Nothing
      For i As Integer = 0 To SR_List.Count - 1
        Dim dti As DataTable = SR_List(i).Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID, SC)
        If i = 0 Then
          dt = dti
        Else
          DataControl.DC.AppendTable(dt, dti)
        End If
      Next
      Return dt
    End If
  End Function
  ''' <summary>
  ''' 主要为了批量结算用的
  ''' </summary>
  Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer) As DataTable
    If SR_List.Count = 0 Then
      Exe_Query_By_Func_Name = Nothing
    ElseIf iBuList.Count = 1 Then
      Exe_Query_By_Func_Name = SR.Exe_Query_By_Func_Name(FuncName, CF_ID, SC)
    Else
      Dim dt As DataTable = Nothing
      For i As Integer = 0 To SR_List.Count - 1
        Dim dti As DataTable = SR_List(i).Exe_Query_By_Func_Name(FuncName, CF_ID, SC)
        If i = 0 Then
          dt = dti
        Else
          DataControl.DC.AppendTable(dt, dti)
        End If
      Next
      Return dt
    End If
  End Function
  Public Sub Remove_Fg_Handle()
    ' Both grids also have Handles clauses, which attach these handlers whenever a grid is
    ' assigned to the field; these subs detach or reattach them by hand.
    RemoveHandler fgCF.EnterCell, AddressOf fgMR_EnterCell
    RemoveHandler fgPro.EnterCell, AddressOf fgMR_EnterCell_ByCF
  End Sub
  Public Sub Set_Fg_Handle()
    AddHandler fgCF.EnterCell, AddressOf fgMR_EnterCell
    AddHandler fgPro.EnterCell, AddressOf fgMR_EnterCell_ByCF
  End Sub

  Public Sub ShowPart_fgCF(ByVal CF_ID As Long)
    Dim dt As DataTable
    ' Takes only the given CF's rows from dtMR and keeps their original order, so the product grid
    ' shows one CF at a time.
    dt = DataControl.DC.SelectTable_OriginalOrder(dtMR, "CF_ID=" & CF_ID)
    If Not fgPro Is Nothing Then
      fgPro.DataSource = dt
      SetupColumnHeader(fgPro) '设置列标题
      Merge_Data(fgPro) '数据并行
      Format_Data(fgPro) '格式化数据
      Format_Data_CF(fgPro) '格式化数据
      Hide_Sum_Cols(fgPro)
      ' Quantity and amount columns show thousands separators and at most two decimals.
      C1_Common.CCommon.cfg_Format_Columns(fgPro, "上月结余,上月结余金额,公司出库,配套入库,客户退件给公司,外库退件给公司,本月入库小计,本月入库金额,其它入库,配套出库,备品出库,提取客户退件,客户提取小计,客户提取金额,零售出库,组装分拆,其它出库,结余客户退件,本月结余,合格结余,不合格结余,在途,库存金额,结算上月结余,结算上月结余金额,结算本月入库,结算数量,结算金额,结算价差金额,销售调整数量,销售调整金额,其它发票金额,结算金额小计,结算本月结余,结余金额,应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计入库,累计入库金额,累计出库,累计出库金额,累计结算数量,累计结算金额,累计回款,累计三包", "###,###,###,###,###,##0.##")
      ' Unit prices keep up to ten decimals.
      C1_Common.CCommon.cfg_Format_Columns(fgPro, "含税单价,不含税单价", "###,###,###,###,###,##0.##########")
      CFSubTotal(fgPro) '形成CF分组小计、合计行
    End If

  End Sub

  Public Sub Save()
    ' This local SR hides the SR field, so saving does not change the company helper used for
    ' formatting.
    Dim SR As ERP.t_Sale_Report
    Dim SRL As New List(Of ERP.t_Sale_Report)
    For i As Integer = 0 To SR_List.Count - 1
      Dim S As SaleReport2018_Company = SR_List(i)
      SR = New ERP.t_Sale_Report
      ' One report record is built for each unit helper, each carrying the whole merged dtMR and
      ' the merged currency list.
      SR.Fill_New_Report(S.theBu.Company.ID, Nothing, S.theBu.CC_ID, S.theBu.ID, Nothing, Ye, Mo, ERP.t_Sale_Report.SaleReportType.上海分公司月报, dtMR, CurrencyList)
      SRL.Add(SR)
    Next
    ' All records are saved in one call; only a returned Op marks the report as current and shows
    ' the message.
    Dim op As DataControl.Op = ERP.t_Sale_Report.Save_New_Report(SRL)
    If Not op Is Nothing Then
      Current_SR = op.OP_Result_Object
      MsgBox("报表已经保存", , "销售月报")
    End If
  End Sub

  ''' <summary>
  ''' 加载当前的报表
  ''' </summary>
  Friend Function Load() As Boolean
    ' Local SR again hides the field; this record only identifies the report to load by company,
    ' cost centre, unit, period and report type.
    Dim SR As New ERP.t_Sale_Report
    SR.Fill_New_Report(iBu.Company.ID, Nothing, iBu.CC_ID, iBu.ID, Nothing, Ye, Mo, ERP.t_Sale_Report.SaleReportType.上海分公司月报, Nothing, Nothing)
    Dim SRSL As New List(Of ERP.t_Sale_Report_Sub)
    ' One sub entry for each unit in BuList goes into the load request.
    For i As Integer = 0 To BuList.Count - 1
      Dim Bu As ERP.Bu = BuList(i)
      Dim SRS As New ERP.t_Sale_Report_Sub
      SRS.f_Bu_ID = Bu.ID
      SRS.f_CC_ID = Bu.CC_ID
      SRS.f_Company_ID = Bu.Company.ID
      SRSL.Add(SRS)
    Next
    SR.SR_Sub = SRSL
    ' After a load the stored product table replaces dtMR and the helpers are rebuilt before
    ' rendering; Load_Sale_Report depends on that order. On failure nothing changes and the result
    ' is False.
    If SR.Load Then
      dtMR = SR.dtProduct
      CurrencyList = SR.CurrencyList
      ' The first stored currency becomes the display currency, so the stored currency list must
      ' not be empty.
      ShowCurrency = CurrencyList(0)
      Load_SR_List(SR)
      Load_Sale_Report() '加载
      fgCF.Enabled = True
      fgPro.Enabled = True
      Show_Process("当前加载报表，保存者:" & SR.f_Editor_Name & "@" & SR.f_Insert_Time)
      Current_SR = SR
      Return True
    End If

    Return False
  End Function
  ''' <summary>
  ''' 加载结算公司 
  ''' </summary>
  Public Sub Load_SR_List(ByVal R As ERP.t_Sale_Report)
    SR_List = New List(Of SaleReport2018_Company)
    ' Unit helpers are rebuilt from the Sale_Report_Sub rows of the loaded report; each gets the
    ' controls, its unit and the stored product table.
    Dim dsSub As DataTable = DataControl.DC.GetTable("Select * From Sale_Report_Sub Where SR_ID=" & R.IDValue, True)
    For i As Integer = 0 To dsSub.Rows.Count - 1
      Dim SRS As ERP.t_Sale_Report_Sub = New ERP.t_Sale_Report_Sub(dsSub.Rows(i))
      SR = New SaleReport2018_Company
      SR.Ini_Date(Ye, Mo)
      SR.Ini_Control(fgReport, fgReport_CF, fgDetail, ShowCellInfoLabel, PanelDetailDes, txtColDes)
      SR.theBu = ERP.ERP_SHB.SHB.GetBu(SRS.f_Bu_ID)
      SR.Set_dtProduct(R.dtProduct)
      SR_List.Add(SR)
    Next

    '加载第一个公司
    If SR_List.Count >= 1 Then
      ' After the loop, SR is the first unit's helper, which the formatting wrappers then use.
      SR = SR_List(0) '加载第一个
    End If

  End Sub
  ''' <summary>
  ''' 检查月报与明细是否一致
  ''' </summary>
  Public Sub CheckReportWithDetailSum()
        Dim iQiShiRow As Integer, iZhongZhiRow As Integer
        CheckDetailStop = False
        ' A multi-cell selection limits the check to its rows; a single cell leaves both bounds at
        ' 0, and the check then covers every data row.
        If fgPro.Selection.r1 <> fgPro.Selection.r2 Or fgPro.Selection.c1 <> fgPro.Selection.c2 Then
            iQiShiRow = Math.Min(fgPro.Selection.r1, fgPro.Selection.r2)
            iZhongZhiRow = Math.Max(fgPro.Selection.r1, fgPro.Selection.r2)
        End If
        If iQiShiRow = 0 And iZhongZhiRow = 0 Then
            iQiShiRow = fgPro.Rows.Fixed
            iZhongZhiRow = fgPro.Rows.Count - 1
        End If

        ' The bounds are clamped to the data rows, so a selection that includes header rows starts
        ' at the first data row.
        For i = Math.Max(iQiShiRow, fgPro.Rows.Fixed) To Math.Min(iZhongZhiRow, fgPro.Rows.Count - 1)
            If CheckDetailStop Then Exit For
            ' A row without a real PS_ID or CF_ID ends the whole check, not just that row, and the
            ' progress label is left as it is.
            If IsDBNull(fgPro(i, "PS_ID")) Then Exit Sub
            If fgPro(i, "PS_ID") = 0 Then Exit Sub
            If fgPro(i, "CF_ID") = 0 Then Exit Sub

            ' Shows a 1-based data row number: with three fixed rows, grid row 3 shows as row 1.
            Me.lbl.Text = "第" & i - fgPro.Rows.Fixed + 1 & "行"
            ' Yielding here lets the stop command set CheckDetailStop between rows.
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
  Private Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
    Dim CF_ID As Integer = fgPro(Ri, "CF_ID")
    Dim PS_ID As Integer = fgPro(Ri, "PS_ID")
    Dim DetailMatch As Boolean = False
    Dim Ci As Integer = fgPro.Cols(ColName).Index
    Dim dtDetail As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, PS_ID)
    ' An empty or zero report cell with no detail rows counts as matching and is left unmarked.
    If (IsDBNull(fgPro(Ri, Ci)) OrElse (fgPro(Ri, Ci) = 0)) And (dtDetail Is Nothing OrElse dtDetail.Rows.Count = 0) Then
      DetailMatch = True
      Exit Sub
    End If
    Dim RV As Decimal = DataControl.DC.Isnull(fgPro(Ri, Ci), 0)
    Dim DV As Decimal = DataControl.DC.Isnull(dtDetail.Compute("Sum(" & DetailCol & ")", ""), 0)
    ' Differences under 1 are accepted: report 100 against detail 99.5 passes, while 100 against
    ' 98 marks the cell.
    If Math.Abs(RV - DV) >= 1 Then
      DetailMatch = False
    Else
      DetailMatch = True
      Exit Sub
    End If

    If Not DetailMatch Then
      SetDetailSumNotMatchStyle(Ri, Ci)
    End If
  End Sub
  ''' <summary>
  ''' The grid's Styles collection must already contain a style named DetailNotMatch.
  ''' </summary>
  Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
    fgPro.SetCellStyle(Ri, Ci, fgPro.Styles("DetailNotMatch"))
  End Sub
  ''' <summary>
  ''' Same comparison as CheckSum, but against a per-CF detail query that takes no PS_ID.
  ''' </summary>
  Private Sub CheckSum_CF(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
    Dim CF_ID As Integer = fgPro(Ri, "CF_ID")
    Dim DetailMatch As Boolean = False
    Dim Ci As Integer = fgPro.Cols(ColName).Index
    Dim dtDetail As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)
    If (IsDBNull(fgPro(Ri, Ci)) OrElse (fgPro(Ri, Ci) = 0)) And (dtDetail Is Nothing OrElse dtDetail.Rows.Count = 0) Then
      DetailMatch = True
      Exit Sub
    End If
    Dim RV As Decimal = DataControl.DC.Isnull(fgPro(Ri, Ci), 0)
    Dim DV As Decimal = DataControl.DC.Isnull(dtDetail.Compute("Sum(" & DetailCol & ")", ""), 0)
    If Math.Abs(RV - DV) >= 1 Then
      DetailMatch = False
    Else
      DetailMatch = True
      Exit Sub
    End If

    If Not DetailMatch Then
      SetDetailSumNotMatchStyle(Ri, Ci)
    End If
  End Sub
End Class
