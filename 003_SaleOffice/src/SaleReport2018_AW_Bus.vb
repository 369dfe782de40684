' Wraps one or more SaleReport2018_AW instances, one per account book, so that a monthly sales
' report for a warehouse can cover several books and drive one shared set of grids. Ini_Data and
' Ini_Control must be called first to supply the warehouse, Bu, period and controls. After that,
' Real_Time_Stat_Sale or Load fills dtMR, the combined detail table that every display, save and
' check step reads. With several books, each book's table is merged row by row into the first
' non-empty one, and their currency lists are joined. Formatting is forwarded to the current SR,
' while drill-down queries run on every SR_List entry and their results are joined. Entering a
' cell in fgCF shows that CF's rows in fgPro, and entering a cell in fgPro loads the matching
' detail rows into fgDetail.
Imports DataControl.DC
Imports ERP
Imports C1.Win.C1FlexGrid
Imports C1_Common.CCommon
Imports C1.C1Excel
Imports C1.Win.C1SuperTooltip
Imports C1.Win.C1Ribbon
Imports System.Data.SqlClient
Imports C1.Win.C1SplitContainer

Public Class SaleReport2018_AW_Bus
    Private Wa As WareHouse
    Private AW As t_Awarehouse
    Private iBook As Ac_Book
    Private iBooks As List(Of Ac_Book)
    Private iBu As Bu
    Private fgData As C1FlexGrid
    WithEvents fgCF As C1FlexGrid
    WithEvents fgPro As C1FlexGrid
    WithEvents _txtColDes As TextBox
    ''' <summary>
    ''' Set by CheckReportWithDetailSum_Stop and checked once per row by CheckReportWithDetailSum;
    ''' the loop can see the change because Application.DoEvents lets the stop request run while it
    ''' works.
    ''' </summary>
    Private CheckDetailStop As Boolean = False
    Property Ye As Integer = Year(Today)
    Property Mo As Integer = Month(Today)
    ''' <summary>
    ''' Merged table from the last query or load. fgPro shows it whole or filtered by CF_ID, fgCF
    ''' shows a currency-filtered summary of it, and Save stores it.
    ''' </summary>
    Private dtMR As DataTable
    Private SharePrice As DataTable
    Private ShareOldPrice As DataTable
    Private MultiCurrencyCFList As New List(Of Long)()
    Property CurrencyList As List(Of t_Currency)
    Property ShowCurrency As t_Currency = t_Currency.Get_Basic_Currency
    ''' <summary>
    ''' Instance that formatting and single-book queries are forwarded to. After a multi-book query
    ''' it holds the last book's instance; after Load_SR_List it holds the first book's.
    ''' </summary>
    Dim SR As New SaleReport2018_AW
    ''' <summary>
    ''' One SaleReport2018_AW per account book, in book order. Multi-book detail queries run on each
    ''' entry, and Save writes one report per entry.
    ''' </summary>
    Dim SR_List As New List(Of SaleReport2018_AW)
    Dim iBuList As List(Of ERP.Bu)
    Event SR_Shown()
    Dim fgInvTM As C1FlexGrid
    Dim lbl As RibbonLabel
    Dim _PanelDetailDes As C1SplitterPanel
    Dim Current_SR As t_Sale_Report
    ''' <summary>
    ''' CF_ID last shown in fgPro. Each new query resets it to 0, so the next cell entry rebuilds
    ''' fgPro even when the CF is the same.
    ''' </summary>
    Dim _CF_ID As Long = 0

    Property Warehouse() As WareHouse
        Get
            Return Wa
        End Get
        Set(ByVal value As WareHouse)
            Wa = value
        End Set
    End Property

    Property AWarehouse() As t_Awarehouse
        Get
            Return AW
        End Get
        Set(ByVal value As t_Awarehouse)
            AW = value
        End Set
    End Property
    Property theBu() As Bu
        Get
            Return iBu
        End Get
        Set(ByVal value As Bu)
            iBu = value
        End Set
    End Property
    Property Ac_Book() As Ac_Book
        Get
            Return iBook
        End Get
        Set(ByVal value As Ac_Book)
            iBook = value
        End Set
    End Property
    Property Ac_Books() As List(Of Ac_Book)
        Get
            Return iBooks
        End Get
        Set(ByVal value As List(Of Ac_Book))
            iBooks = value
        End Set
    End Property

    Property BuList() As List(Of Bu)
        Get
            Return iBuList
        End Get
        Set(ByVal value As List(Of Bu))
            iBuList = value
        End Set
    End Property

    ''' <summary>
    ''' fgReport is backed by fgCF, the per-CF summary grid, and fgReport_CF by fgPro, the product
    ''' grid. Because those fields are WithEvents, assigning through these properties also moves the
    ''' EnterCell handlers to the new grids.
    ''' </summary>
    Property fgReport() As C1FlexGrid
        Get
            Return fgCF
        End Get
        Set(ByVal value As C1FlexGrid)
            fgCF = value
        End Set
    End Property

    Property fgReport_CF() As C1FlexGrid
        Get
            Return fgPro
        End Get
        Set(ByVal value As C1FlexGrid)
            fgPro = value
        End Set
    End Property

    Property fgInvTooMuch() As C1FlexGrid
        Get
            Return fgInvTM
        End Get
        Set(ByVal value As C1FlexGrid)
            fgInvTM = value
        End Set
    End Property

    Property fgDetail() As C1FlexGrid
        Get
            Return fgData
        End Get
        Set(ByVal value As C1FlexGrid)
            fgData = value
        End Set
    End Property

    Property ShowCellInfoLabel() As RibbonLabel
        Get
            Return lbl
        End Get
        Set(ByVal value As RibbonLabel)
            lbl = value
        End Set
    End Property
    Property txtColDes() As TextBox
        Get
            Return _txtColDes
        End Get
        Set(ByVal value As TextBox)
            _txtColDes = value
        End Set
    End Property

    Property PanelDetailDes() As C1SplitterPanel
        Get
            Return _PanelDetailDes
        End Get
        Set(ByVal value As C1SplitterPanel)
            _PanelDetailDes = value
        End Set
    End Property

    Sub Ini_Date(_Ye As Integer, _Mo As Integer)
        Ye = _Ye
        Mo = _Mo
    End Sub

    ''' <summary>
    ''' Must run before any query: the query paths read Wa, AW and iBu from here, one-book queries
    ''' use Ac_Book, and multi-book queries take the book list from Ac_Books.
    ''' </summary>
    Sub Ini_Data(_W As WareHouse, _AW As t_Awarehouse, _B As Bu, _Ab As Ac_Book, _Ye As Integer, _Mo As Integer)
        Wa = _W
        AW = _AW
        theBu = _B
        Ac_Book = _Ab
        Ye = _Ye
        Mo = _Mo
    End Sub

    ''' <summary>
    ''' Every SaleReport2018_AW created later gets these same controls, so this must run before the
    ''' first query or load.
    ''' </summary>
    Sub Ini_Control(_fgReport As C1FlexGrid, _fgReport_CF As C1FlexGrid, _fgDetail As C1FlexGrid, _ShowLabel As RibbonLabel, _PanelDetailDes As C1SplitterPanel, _txtColDes As TextBox)
        fgReport = _fgReport
        fgReport_CF = _fgReport_CF
        fgDetail = _fgDetail
        ShowCellInfoLabel = _ShowLabel
        PanelDetailDes = _PanelDetailDes
        txtColDes = _txtColDes
    End Sub

#Region "显示报表"

    ''' <summary>
    ''' Queries the period from scratch, then binds and formats fgCF while it is hidden, so the
    ''' merge and style steps are not redrawn one by one.
    ''' </summary>
    Sub Show_Sale_Report()
        Show_Process("开始查询数据库")
        Dim dt As DataTable = Real_Time_Stat_Sale_Total(Ye, Mo)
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
    ''' Same display steps as Show_Sale_Report, but over the dtMR already in memory and without
    ''' querying. Load sets Current_SR again after this clears it.
    ''' </summary>
    Sub Load_Sale_Report()
        Show_Process("开始查询数据")
        Dim dt As DataTable = Load_Real_Time_Stat_Sale_Total()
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
    ''' Application.DoEvents lets the label repaint before slow work continues. It also lets other
    ''' UI events, such as a stop click, run in between.
    ''' </summary>
    Sub Show_Process(txt As String)
        ShowCellInfoLabel.Text = txt
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Filters the cached dtMR to currency C without querying again, and keeps C in ShowCurrency so
    ''' later reloads use the same currency.
    ''' </summary>
    Sub Show_Sale_Report(C As t_Currency)
        ShowCurrency = C
        Dim dt As DataTable
        dt = Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, C)
        fgCF.DataSource = dt
        fgCF.Visible = False
        SetupColumnHeaderTotal(fgCF)
        Merge_Data(fgCF)
        Format_Data(fgCF)
        Format_Data_Main(fgCF)
        fgCF.Visible = True

    End Sub

    '刷新汇率后，重新muti_currency
    Sub Show_Sale_Report_UpdateMoneyExchange()
        SR.Show_Sale_Report_UpdateMoneyExchange()
    End Sub

    ''' <summary>
    ''' Binds all of dtMR to fgPro, hides the receivable and payment sum columns, and adds CF
    ''' subtotals.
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


#End Region

    ''' <summary>
    ''' Chooses the single-book or merged path by the size of iBooks; a list that is Nothing or
    ''' empty returns Nothing. Resetting _CF_ID makes fgPro refresh on the next cell entry.
    ''' </summary>
    Function Real_Time_Stat_Sale(_Ye As Integer, _Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        _CF_ID = 0
        Ye = _Ye
        Mo = _Mo
        GetLM_Ye(New Date(Ye, Mo, 1))
        GetLM_Mo(New Date(Ye, Mo, 1))

        If iBooks Is Nothing Then
            Real_Time_Stat_Sale = Nothing

        ElseIf iBooks.Count = 1 Then
            Real_Time_Stat_Sale = One_Ac_Book_Stat(Ye, Mo, Cal_All_Cols)

        ElseIf iBooks.Count > 1 Then
            Real_Time_Stat_Sale = More_Ac_Book_Stat(Ye, Mo, Cal_All_Cols)

        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Builds a new instance for the single book, makes it both SR and the only SR_List entry, and
    ''' copies its currency settings up to this object.
    ''' </summary>
    Private Function One_Ac_Book_Stat(Ye As Integer, Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        SR = New SaleReport2018_AW
        SR.Ini_Data(Wa, AW, iBu, iBook, Ye, Mo)
        SR.Ini_Control(fgReport, fgReport_CF, fgDetail, ShowCellInfoLabel, PanelDetailDes, txtColDes)
        SR.Remove_Fg_Handle()
        SR_List.Clear()
        SR_List.Add(SR)
        Dim dt As DataTable = SR.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
        ShowCurrency = SR.ShowCurrency
        CurrencyList = SR.CurrencyList
        Return dt
    End Function
    ''' <summary>
    ''' Queries each book with its own Bu and merges the results into the first table that has rows.
    ''' If no table has rows, the last empty table is returned; if every result was Nothing, Nothing
    ''' is returned.
    ''' </summary>
    Private Function More_Ac_Book_Stat(Ye As Integer, Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        '获取所有的datatable
        Dim dtList As New List(Of DataTable)
        Dim dt_Empty As DataTable = Nothing
        SR_List.Clear()
        For i As Integer = 0 To iBooks.Count - 1
            SR = New SaleReport2018_AW
            SR.Ini_Data(Wa, AW, iBooks(i).Bu, iBooks(i), Ye, Mo)
            SR.Ini_Control(fgReport, fgReport_CF, fgDetail, ShowCellInfoLabel, PanelDetailDes, txtColDes)
            SR.Remove_Fg_Handle()
            Dim dt As DataTable = SR.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
            ' The first book sets ShowCurrency. Later books only add currencies not yet in the
            ' list, so the list keeps the order in which currencies were first seen.
            If i = 0 Then
                ShowCurrency = SR.ShowCurrency
                CurrencyList = SR.CurrencyList
            Else
                For j As Integer = 0 To SR.CurrencyList.Count - 1
                    If Not CurrencyList.Contains(SR.CurrencyList(j)) Then
                        CurrencyList.Add(SR.CurrencyList(j))
                    End If
                Next
            End If
            ' Empty tables are kept only as a fallback schema for the result.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                dtList.Add(dt)
            ElseIf dt IsNot Nothing Then
                dt_Empty = dt
            End If
            SR_List.Add(SR)
        Next

        '第一步：将所有DataTable的数值相加
        Dim dt_All As DataTable = If(dtList.Count > 0, dtList(0), dt_Empty)
        ' dt_All is the first non-empty table object itself, so the merge below changes that table
        ' directly.
        For i As Integer = 1 To dtList.Count - 1
            Dim o_dt As DataTable = dtList(i)
            ' Records the CFs whose total step has already run for this source table, so the step
            ' runs once per CF per table even when the CF has several rows.
            Dim CF_List As New List(Of Integer)
            For j As Integer = 0 To o_dt.Rows.Count - 1
                Dim DR As DataRow = o_dt.Rows(j)
                Dim CF_ID As Integer = DR("CF_ID")
                Dim Item As String = [Isnull](DR("项目"), "")
                Dim P_ID As Integer = DR("Product_ID")
                Dim PS_ID As Integer = DR("PS_ID")
                ' Rows are matched on CF_ID plus PS_ID. 项目 and Product_ID only decide where an
                ' unmatched row is placed.
                Dim DR_ALL As DataRow = Find_In_Table_First_Row(dt_All, "CF_ID,PS_ID", CF_ID, PS_ID)
                If DR_ALL Is Nothing Then
                    Dim DR_CF As DataRow = Find_In_Table_First_Row(dt_All, "CF_ID", CF_ID)
                    If DR_CF Is Nothing Then
                        '全新客户
                        AppendRow(dt_All, DR)
                        ' This CF has no rows in dt_All yet, so nothing needs totalling and it is
                        ' marked done straight away.
                        CF_List.Add(CF_ID)
                    Else
                        '新产品
                        Dim i_Sameitem As Integer = GetLastIndexOfRow(dt_All, "CF_ID", CF_ID, "项目", Item, "Product_ID", P_ID)
                        Dim i_ZhongItem As Integer = GetLastIndexOfRow(dt_All, "CF_ID", CF_ID, "项目", Item)
                        Dim i_SameCF As Integer = GetLastIndexOfRow(dt_All, "CF_ID", CF_ID)
                        ' The three lookups give a chain of fallbacks for the insert point: after
                        ' the last row with the same CF, 项目 and Product_ID, else after the last
                        ' with the same CF and 项目, else after the last with the same CF. Example:
                        ' if the CF's rows are at indexes 4 to 7 and only index 6 shares 项目, the
                        ' new row goes in at 7.
                        If i_SameCF = -1 And i_ZhongItem = -1 And i_Sameitem = -1 Then
                            AppendRow(dt_All, DR)
                        ElseIf i_Sameitem >= 0 Then
                            InsertRow(dt_All, DR, i_Sameitem + 1)
                        ElseIf i_ZhongItem >= 0 Then
                            InsertRow(dt_All, DR, i_ZhongItem + 1)
                        Else
                            InsertRow(dt_All, DR, i_SameCF + 1)
                        End If

                        ' After the insert, every row of this CF is passed to Row_Plus together
                        ' with a new row copied from the CF's first row and the incoming DR, using
                        ' SR's CF special columns.
                        If Not CF_List.Contains(CF_ID) Then
                            Dim DRX_S() As DataRow = dt_All.Select("CF_ID=" & CF_ID)
                            Dim DR_Total As DataRow = dt_All.NewRow
                            CopyRow(DR_CF, DR_Total)
                            For m As Integer = 0 To DRX_S.Length - 1
                                '每一行加到合计这一行  
                                Row_Plus(DRX_S(m), DR_Total, DR, SR.CF_SpecialCols)
                            Next
                            CF_List.Add(CF_ID)
                        End If
                    End If
                Else
                    '找到了PS行
                    '再等量添加DR 
                    Dim DR_CFOld As DataRow = dt_All.NewRow
                    ' The row's values are copied into DR_CFOld before Row_Plus adds DR's
                    ' GroupSumCols into DR_ALL in place, and that copy is what the CF pass below
                    ' receives.
                    CopyRow(DR_ALL, DR_CFOld)
                    Row_Plus(DR_ALL, DR_ALL, DR, SaleReport2018_AW.GroupSumCols)

                    If Not CF_List.Contains(CF_ID) Then
                        Dim DRX_S() As DataRow = dt_All.Select("CF_ID=" & CF_ID)
                        For m As Integer = 0 To DRX_S.Length - 1
                            '每一行加到合计这一行
                            '尤其是：不合格的要减掉   
                            Row_Plus(DRX_S(m), DR_CFOld, DR, SR.CF_SpecialCols)
                        Next
                        CF_List.Add(CF_ID)
                    End If
                End If
            Next
        Next

        Return dt_All
    End Function


    ''' <summary>
    ''' Runs the query and caches the merged table in dtMR. All later display, drill-down, save and
    ''' check steps read that cached table.
    ''' </summary>
    Private Sub Query_Basic_Data(_Ye As Integer, _Mo As Integer, Optional Cal_All_Cols As Boolean = True)
        If lbl IsNot Nothing Then
            lbl.Text = ""
        End If
        Ye = _Ye
        Mo = _Mo
        GetLM_Ye(New Date(Ye, Mo, 1))
        GetLM_Mo(New Date(Ye, Mo, 1))
        Dim dt As DataTable = Real_Time_Stat_Sale(_Ye, _Mo, Cal_All_Cols)
        '返回合计行
        dtMR = dt
    End Sub

    ''' <summary>
    ''' Returns the summary filtered to ShowCurrency, while the full detail stays in dtMR.
    ''' </summary>
    Function Real_Time_Stat_Sale_Total(_Ye As Integer, _Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        Query_Basic_Data(_Ye, _Mo, Cal_All_Cols)
        Return Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, ShowCurrency)
    End Function

    ''' <summary>
    ''' Rebuilds the summary from the cached dtMR only and runs no query.
    ''' </summary>
    Function Load_Real_Time_Stat_Sale_Total(Optional Cal_All_Cols As Boolean = True) As DataTable
        '返回合计行
        Return Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, ShowCurrency)
    End Function

    ''' <summary>
    ''' Forwarded to the current SR, so it depends on SR's state from the last query or from
    ''' Load_SR_List.
    ''' </summary>
    Function Real_Time_Stat_Sale_Total_Filter_Currency(dtDetail As DataTable, C As t_Currency) As DataTable
        Real_Time_Stat_Sale_Total_Filter_Currency = SR.Real_Time_Stat_Sale_Total_Filter_Currency(dtDetail, C)
    End Function

    ''' <summary>
    ''' The inner query picks the distinct CF_IDs linked to AW in CF_AW. The outer query returns
    ''' those Customer_Facility rows ordered by Customer_ID.
    ''' </summary>
    Private Function SQL_Get_AW_CF() As String
        Dim SQL As String = "Select Distinct CF_ID From CF_AW " & _
                " Where CF_AW.AW_ID=" & AW.IDValue
        Return "Select * From Customer_Facility Where CF_ID In (" & SQL & ")  Order By Customer_ID "


    End Function

#Region "格式化"


    ''' <summary>
    ''' Used only on fgPro, where the receivable and payment columns listed here are hidden.
    ''' </summary>
    Sub Hide_Sum_Cols(f As C1FlexGrid)
        cfg_Hide_Columns(f, "应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计回款,累计三包", False)
    End Sub
    ''' <summary>
    ''' Header setup is called on the SaleReport2018_AW class itself, so it does not depend on SR
    ''' holding data.
    ''' </summary>
    Sub SetupColumnHeader(f As C1FlexGrid)
        SaleReport2018_AW.SetupColumnHeader(f)
    End Sub
    Sub SetupColumnHeaderTotal(fgCF As C1FlexGrid)
        SaleReport2018_AW.SetupColumnHeaderTotal(fgCF)
    End Sub


    ''' <summary>
    ''' These forwarders do nothing while SR is Nothing; otherwise they act through whichever
    ''' SaleReport2018_AW is current.
    ''' </summary>
    Sub SetupColumnHeader_Q()
        If SR IsNot Nothing Then SR.SetupColumnHeader_Q()
    End Sub
    Sub Merge_Data(f As C1FlexGrid)
        If SR IsNot Nothing Then SR.Merge_Data(f)
    End Sub
    Sub Merge_Data_Q()
        If SR IsNot Nothing Then SR.Merge_Data_Q()
    End Sub

    Sub Merge_Data_InvTM()
        If SR IsNot Nothing Then SR.Merge_Data_InvTM()
    End Sub
    Sub Format_Data(f As C1FlexGrid)
        If SR IsNot Nothing Then SR.Format_Data(f)
    End Sub
    Sub Format_Data_Main(f As C1FlexGrid)
        If SR IsNot Nothing Then SR.Format_Data_Main(f)
    End Sub

    Sub Format_Data_CF(f As C1FlexGrid)
        If SR IsNot Nothing Then SR.Format_Data_CF(f)
    End Sub

    Sub SetMoneyColStyle(f As C1FlexGrid)
        If SR IsNot Nothing Then SR.SetMoneyColStyle(f)
    End Sub

    Sub MainSubTotal(f As C1FlexGrid)
        If SR IsNot Nothing Then SR.MainSubTotal(f)
    End Sub

    Sub CFSubTotal(f As C1FlexGrid)
        If SR IsNot Nothing Then SR.CFSubTotal(f)
    End Sub


#End Region

#Region "点击fgCF时联动fgCF_CF"

    ''' <summary>
    ''' Rebuilds fgPro only when the CF changes. It then moves fgPro to the column with the same
    ''' name, so both grids point at the same figure; errors while moving the column are ignored.
    ''' </summary>
    Private Sub fgMR_EnterCell(sender As Object, e As EventArgs) Handles fgCF.EnterCell
        If TypeOf (sender) Is C1FlexGrid Then
            Dim CF_ID As Long = Get_Current_Row_ID(fgCF, "CF_ID")
            If CF_ID > 0 Then
                If _CF_ID <> CF_ID Then
                    ShowPart_fgCF(CF_ID)
                    _CF_ID = CF_ID
                End If
                Try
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

    ''' <summary>
    ''' Rows 0 to 2 hold the three header rows, whose texts are joined to form the column note; for
    ''' example, the header texts A, B and C give A/B/C. A data row lacking either CF_ID or PS_ID
    ''' does nothing.
    ''' </summary>
    Private Sub fgMR_EnterCell_ByCF(sender As Object, e As EventArgs) Handles fgPro.EnterCell
        If TypeOf (sender) Is C1FlexGrid Then
            Dim f As C1FlexGrid = sender
            If f.Col <= 0 Or f.Row <= 2 Then
            ElseIf f.DataSource IsNot Nothing AndAlso f.Rows.Count > f.Row AndAlso f.Cols.Contains("CF_ID") Then
                If Not [IsDBNull](f(f.Row, "CF_ID")) AndAlso f(f.Row, "CF_ID") <> 0 AndAlso
                    Not [IsDBNull](f(f.Row, "PS_ID")) AndAlso f(f.Row, "PS_ID") <> 0 Then
                    Dim CF_ID As Integer = f(f.Row, "CF_ID")
                    Dim PS_ID As Integer = f(f.Row, "PS_ID")
                    Dim ColName As String = f.Cols(f.Col).Name
                    Dim ColDes As String = f(0, f.Col) & "/" & f(1, f.Col) & "/" & f(2, f.Col)
                    CommonShowDetail(ColName, CF_ID, PS_ID)
                    PanelDetailDes.Text = "列注释：" & ColDes

                    Dim s_ColDes As String = t_Sale_Report_Col_Des.Get_Col_Des(ColName)
                    _txtColDes.Text = s_ColDes
                    _txtColDes.Tag = ColName
                    ' Filling the box raises TextChanged, so the flag is cleared afterwards. That
                    ' way only later user edits count as changes.
                    ColDesChanged = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the note when focus leaves the box, but only if the text changed since it was filled
    ''' and both the column name and the text are non-empty. An emptied box is not written.
    ''' </summary>
    Private Sub _txtColDes_LostFocus(sender As Object, e As EventArgs) Handles _txtColDes.LostFocus
        If ColDesChanged Then
            Dim ColName As String = _txtColDes.Tag
            Dim s_ColDes As String = _txtColDes.Text
            If ColName <> "" And s_ColDes <> "" Then
                t_Sale_Report_Col_Des.Update_Col_Des(ColName, s_ColDes)
            End If
        End If
    End Sub
    Dim ColDesChanged As Boolean = False
    Private Sub _txtColDes_TextChanged(sender As Object, e As EventArgs) Handles _txtColDes.TextChanged
        ColDesChanged = True
    End Sub

#End Region

#Region "显示详细数据"

    ''' <summary>
    ''' The column name chooses the query. A name in DicColName_GetDetail runs per CF and PS, a name
    ''' in DicColName_GetDetail_CF runs per CF only, and any other name leaves fgData empty. The
    ''' source is cleared and the merges dropped before rebinding, so old merged ranges do not carry
    ''' over.
    ''' </summary>
    Sub CommonShowDetail(ColName As String, CF_ID As Integer, PS_ID As Integer)
        Dim FuncName As String
        Dim dt As DataTable = Nothing
        If SaleReport2018_AW.DicColName_GetDetail.ContainsKey(ColName) Then
            FuncName = SaleReport2018_AW.DicColName_GetDetail(ColName)
            dt = Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID)
        ElseIf SaleReport2018_AW.DicColName_GetDetail_CF.ContainsKey(ColName) Then
            FuncName = SaleReport2018_AW.DicColName_GetDetail_CF(ColName)
            dt = Exe_Query_By_Func_Name(FuncName, CF_ID)
        End If
        fgData.DataSource = Nothing
        fgData.MergedRanges.Clear()
        fgData.DataSource = dt
        SR.FormatDetailCommon()
    End Sub

    ''' <summary>
    ''' With one book, the current SR answers. Otherwise every SR_List entry runs the same query and
    ''' the later results are appended to the first table. Ac_Books decides the branch, while
    ''' SR_List supplies the instances.
    ''' </summary>
    Function Exe_Query_By_Func_Name(FuncName As String, CF_ID As Integer, PS_ID As Integer) As DataTable
        If SR_List.Count = 0 Then
            Return Nothing
        End If
        If Ac_Books.Count = 1 Then
            Return SR.Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID)
        Else
            Dim All_DT As DataTable = Nothing
            For i As Integer = 0 To SR_List.Count - 1
                Dim _dt As DataTable = SR_List(i).Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID)
                If i = 0 Then
                    All_DT = _dt
                Else
                    AppendTable(All_DT, _dt)
                End If
            Next
            Return All_DT
        End If
    End Function

    ''' <summary>
    ''' Same as the CF and PS overload, for detail queries keyed only by CF.
    ''' </summary>
    Function Exe_Query_By_Func_Name(FuncName As String, CF_ID As Integer) As DataTable
        If SR_List.Count = 0 Then
            Return Nothing
        End If
        If Ac_Books.Count = 1 Then
            Return SR.Exe_Query_By_Func_Name(FuncName, CF_ID)
        Else
            Dim All_DT As DataTable = Nothing
            For i As Integer = 0 To SR_List.Count - 1
                Dim _dt As DataTable = SR_List(i).Exe_Query_By_Func_Name(FuncName, CF_ID)
                If i = 0 Then
                    All_DT = _dt
                Else
                    AppendTable(All_DT, _dt)
                End If
            Next
            Return All_DT
        End If
    End Function

    ''' <summary>
    ''' Filters dtMR to one CF, keeping the original row order, and formats the rows as the product
    ''' grid. Quantities and amounts show up to two decimals and unit prices up to ten. fgReport_CF
    ''' is the same grid as fgPro, and SR_Shown tells listeners the grid has been redrawn.
    ''' </summary>
    Sub ShowPart_fgCF(CF_ID As Long)
        Dim dt_S As DataTable = SelectTable_OriginalOrder(dtMR, "CF_ID=" & CF_ID)
        If fgPro IsNot Nothing Then
            fgPro.DataSource = dt_S
            SetupColumnHeader(fgPro)
            Merge_Data(fgPro)
            Format_Data(fgPro)
            Format_Data_CF(fgPro)
            Hide_Sum_Cols(fgPro)
            cfg_Format_Columns(fgPro, "上月结余,上月结余金额,公司出库,配套入库,客户退件给公司,外库退件给公司,本月入库小计,本月入库金额,其它入库,配套出库,备品出库,提取客户退件,客户提取小计,客户提取金额,零售出库,组装分拆,其它出库,结余客户退件,本月结余,合格结余,不合格结余,在途,库存金额,结算上月结余,结算上月结余金额,结算本月入库,结算数量,结算金额,结算价差金额,销售调整数量,销售调整金额,其它发票金额,结算金额小计,结算本月结余,结余金额,应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计入库,累计入库金额,累计出库,累计出库金额,累计结算数量,累计结算金额,累计回款,累计三包", _
                               "###,###,###,###,###,##0.##")
            cfg_Format_Columns(fgPro, "含税单价,不含税单价", "###,###,###,###,###,##0.##########")
            CFSubTotal(fgReport_CF)

            RaiseEvent SR_Shown()
        End If
    End Sub


    ''' <summary>
    ''' Builds one t_Sale_Report per SR_List entry. Each carries the whole dtMR and CurrencyList but
    ''' its own company, Bu and book ids, and all are saved in one call. Current_SR is set only when
    ''' the save returns an Op.
    ''' </summary>
    Sub Save()
        Dim R_List As New List(Of t_Sale_Report)
        For i1 As Integer = 0 To SR_List.Count - 1
            Dim S1 As SaleReport2018_AW = SR_List(i1)
            Dim R1 As New t_Sale_Report
            R1.Fill_New_Report(S1.theBu.Company.ID, AW.IDValue, S1.theBu.CC.IDValue, S1.theBu.ID, S1.Ac_Book.ID, Ye, Mo, t_Sale_Report.SaleReportType.AWarehousePlusType, dtMR, CurrencyList)
            R_List.Add(R1)
        Next
        Dim Op As DataControl.Op = t_Sale_Report.Save_New_Report(R_List)
        If Op IsNot Nothing Then
            Current_SR = Op.OP_Result_Object
            MsgBox("报表已经保存", , "销售月报")
        End If
    End Sub

    ''' <summary>
    ''' Looks up a saved report by company, AW, Bu and book for the current Ye and Mo. When one is
    ''' found, dtMR and the currency list come from it, the first currency is shown, and each book
    ''' gets an instance that reuses the stored table instead of querying.
    ''' </summary>
    Friend Sub Load()
        Dim R As New t_Sale_Report
        R.Fill_New_Report(iBu.Company.ID, AW.IDValue, iBu.CC_ID, iBu.ID, iBook.ID, Ye, Mo, t_Sale_Report.SaleReportType.AWarehousePlusType, Nothing, Nothing)
        If R.Load() Then
            dtMR = R.dtProduct
            CurrencyList = R.CurrencyList
            ShowCurrency = CurrencyList(0)
            Load_SR_List(R)
            Load_Sale_Report()
            fgCF.Enabled = True
            fgPro.Enabled = True
            Show_Process("当前加载报表，保存者:" & R.f_Editor_Name & "@" & R.f_Insert_Time)
            Current_SR = R
        End If
    End Sub

    ''' <summary>
    ''' Ends with SR set to the first book's instance, so forwarded formatting and single-book
    ''' queries act on it.
    ''' </summary>
    Sub Load_SR_List(R As t_Sale_Report)
        SR_List = New List(Of SaleReport2018_AW)
        For i As Integer = 0 To Ac_Books.Count - 1
            SR = New SaleReport2018_AW
            SR.Ini_Data(Wa, AW, Ac_Books(i).Bu, Ac_Books(i), Ye, Mo)
            SR.Ini_Control(fgReport, fgReport_CF, fgDetail, ShowCellInfoLabel, PanelDetailDes, txtColDes)
            SR.Set_dtProduct(R.dtProduct)
            SR_List.Add(SR)
        Next
        If SR_List.Count >= 1 Then
            SR = SR_List(0)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Compares report cells in fgPro with the sums of their detail queries and marks the cells
    ''' that differ. A multi-cell selection limits the rows. A single selected cell leaves r1 and r2
    ''' at 0, which means every data row. Example: a selection dragged from row 9 up to row 5 checks
    ''' rows 5 to 9.
    ''' </summary>
    Sub CheckReportWithDetailSum()
        CheckDetailStop = False
        Dim r1 As Integer
        Dim r2 As Integer
        If fgPro.Selection.r1 <> fgPro.Selection.r2 Or fgPro.Selection.c1 <> fgPro.Selection.c2 Then
            r1 = Math.Min(fgPro.Selection.r1, fgPro.Selection.r2)
            r2 = Math.Max(fgPro.Selection.r1, fgPro.Selection.r2)

        End If
        If r1 = 0 And r2 = 0 Then
            '全部
            r1 = fgPro.Rows.Fixed
            r2 = fgPro.Rows.Count - 1
        End If
        ' The bounds are clipped to the data rows, so fixed header rows are never checked.
        For ri As Integer = Math.Max(r1, fgPro.Rows.Fixed) To Math.Min(r2, fgPro.Rows.Count - 1)

            If CheckDetailStop Then
                Exit For
            End If

            If [IsDBNull](fgPro(ri, "PS_ID")) OrElse fgPro(ri, "PS_ID") = 0 OrElse
                fgPro(ri, "CF_ID") = 0 Then
                Continue For
            End If
            ' Shows the 1-based data row; for example, with 3 fixed rows, grid row 3 shows 1.
            lbl.Text = "第" & ri - fgPro.Rows.Fixed + 1 & "行"
            Application.DoEvents()
            '判断合计是否相符
            CheckSum(ri, "上月结余", "GetDetail_InvLm", "剩余数量")
            ' Each check pairs a report column with a detail query and the detail column to be
            ' summed.
            CheckSum(ri, "公司出库", "GetDetail_LocalOut", "数量")
            CheckSum(ri, "配套入库", "GetDetail_GoodIn", "数量")
            CheckSum(ri, "配套出库", "GetDetail_GoodOut", "数量")
            CheckSum(ri, "备品出库", "GetDetail_BackOut", "数量")
            CheckSum(ri, "零售出库", "GetDetail_RetailOut", "数量")
            CheckSum(ri, "三包罚款", "GetDetail_WarrantIn", "数量")
            CheckSum(ri, "其它出库", "GetDetail_OtherOut", "数量")
            CheckSum(ri, "本月结余", "GetDetail_Inv_M", "剩余数量")
            CheckSum(ri, "合格结余", "GetDetail_Inv_Good", "剩余数量")
            CheckSum(ri, "不合格结余", "GetDetail_Inv_NotGood", "剩余数量")
            CheckSum(ri, "在途", "GetDetail_Inv_Onway", "在途数量")
            CheckSum(ri, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")

            CheckSum(ri, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")
            ' 结算数量 and 结算金额 use the same detail query, summed over different columns.
            CheckSum(ri, "结算数量", "GetDetail_InvoicedNormalQty", "开票数量")
            CheckSum(ri, "结算金额", "GetDetail_InvoicedNormalQty", "含税金额")
            CheckSum(ri, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")
            CheckSum(ri, "累计入库", "GetDetail_SetIn_Accu", "数量")
            CheckSum(ri, "累计出库", "GetDetail_SetOut_Accu", "数量")
            CheckSum(ri, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
            Application.DoEvents()
        Next
        lbl.Text = ""

    End Sub

    ''' <summary>
    ''' Only sets the flag. The check loop stops at its next row, once its DoEvents call lets this
    ''' handler run.
    ''' </summary>
    Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
        lbl.Text = ""
    End Sub

#Region "确保明细和合计一致"
    ''' <summary>
    ''' A cell passes when the report value is empty or zero and there are no detail rows, or when
    ''' it differs from the detail sum by less than 1. For example, 100 against 99.5 passes, while
    ''' 100 against 98.9 is marked.
    ''' </summary>
    Private Sub CheckSum(ri As Integer, ColName As String, GetDetailFuncName As String, DetailCol As String)
        Dim CF_ID As Integer = fgPro(ri, "CF_ID")
        Dim PS_ID As Integer = fgPro(ri, "PS_ID")
        Dim cidx As Integer
        Dim dt As DataTable
        Dim CheckOK As Boolean = False
        cidx = fgPro.Cols(ColName).Index
        dt = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, PS_ID)
        If ([IsDBNull](fgPro(ri, cidx)) OrElse fgPro(ri, cidx) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            CheckOK = True
            Exit Sub
        End If
        Dim v1 As Decimal = [Isnull](fgPro(ri, cidx), 0)
        Dim v2 As Decimal = [Isnull](dt.Compute("Sum(" & DetailCol & ")", ""), 0)
        If Math.Abs(v1 - v2) >= 1 Then
            CheckOK = False
        Else
            CheckOK = True
            Exit Sub
        End If
        If Not CheckOK Then
            SetDetailSumNotMatchStyle(ri, cidx)
        End If

    End Sub

    ''' <summary>
    ''' Applies fgPro's DetailNotMatch style to this one cell only.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(Ri As Integer, Ci As Integer)
        fgPro.SetCellStyle(Ri, Ci, fgPro.Styles("DetailNotMatch"))
    End Sub

    ''' <summary>
    ''' CF-level form of CheckSum for detail queries keyed only by CF_ID, with the same tolerance of
    ''' 1.
    ''' </summary>
    Private Sub CheckSum_CF(ri As Integer, ColName As String, GetDetailFuncName As String, DetailCol As String)
        Dim CF_ID As Integer = fgPro(ri, "CF_ID")
        Dim cidx As Integer
        Dim dt As DataTable
        Dim CheckOK As Boolean = False
        cidx = fgPro.Cols(ColName).Index
        dt = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)
        If ([IsDBNull](fgPro(ri, cidx)) OrElse fgPro(ri, cidx) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            CheckOK = True
            Exit Sub
        End If
        Dim v1 As Decimal = [Isnull](fgPro(ri, cidx), 0)
        Dim v2 As Decimal = [Isnull](dt.Compute("Sum(" & DetailCol & ")", ""), 0)
        If Math.Abs(v1 - v2) >= 1 Then
            CheckOK = False
        Else
            CheckOK = True
            Exit Sub
        End If
        If Not CheckOK Then
            SetDetailSumNotMatchStyle(ri, cidx)
        End If

    End Sub


#End Region

End Class
