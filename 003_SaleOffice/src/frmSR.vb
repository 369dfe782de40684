''' <summary>
''' Hosts the monthly sales reports: one report object is built per SaleReportType and is handed the
''' shared grids fgMR (summary), fgMrP (products), fgDetail and the status controls, and ribbon
''' commands for query, currency, save, load, checks and export go to the object that matches
''' SaleReport. Callers set warehouse, book and month through Ini, Ini_Book and Ini_Date before
''' IniType, because the Ini_SR_* methods copy those values when they build the report objects. A
''' query reads the month from dpReport, clears both grids, lets the chosen report fill them,
''' rebuilds the currency menu and reapplies column visibility. The single-company and combined
''' families each have a base report plus ZenleVo and Shanghai variants bound to the same grids, and
''' the Cal_And_Show_* methods move SaleReport and the grid event hookup to the variant being shown.
''' Simple_Check_Sum checks balance formulas row by row and marks cells that do not add up.
''' </summary>
Public Class frmSR

    ''' <summary>
    ''' Report year and month start as the current year and month 7; Ini_Date, the month buttons and
    ''' Get_Stat_Month overwrite them before a query runs.
    ''' </summary>
    Dim Ye As Integer = Year(Today())
    Dim Mo As Integer = 7
    Dim Wa As ERP.WareHouse
    Dim AW As ERP.t_Awarehouse
    Dim Root As TreeNode

    Dim WExe As New WExe_SO

    ''' <summary>
    ''' Starts as the logged-in unit; Ini and Ini_Book replace it with the Bu of the chosen account
    ''' book, and the Ini_SR_* methods copy whatever value it holds when they run.
    ''' </summary>
    Dim iBu As ERP.Bu = ERP.ERP_RALDATEC.theBu
    Dim iBook As ERP.Ac_Book
    ''' <summary>
    ''' Selects which report object every command acts on; IniType sets it first, and the
    ''' Cal_And_Show_* methods switch it among the base, ZenleVo and Shanghai subtypes as they are
    ''' shown.
    ''' </summary>
    Dim SaleReport As ERP.t_Sale_Report.SaleReportType = ERP.t_Sale_Report.SaleReportType.SR2016_AW


#Region "新方法"
    Private WithEvents SR_AW As SaleReport2018_AW '销售月报表 按辅助核算单位 - 报表
    Private WithEvents SR_AWS As SaleReport2018_AW_Bus '销售月报表 上海贸易 按材料产品线 - 报表
    Private WithEvents SR_C As SaleReport2018_Company '销售月报表 苏州或者上海 - 报表 按事业部 事业部（苏州、上海）
    Private WithEvents SR_S As SaleReport2018_Companys '销售月报表 苏州+上海 按法律实体 - 报表
    Private WithEvents SR_C_ZenleVo As SaleReport2018_Company_ZenleVo '雨刮瑞安结算
    ''' <summary>
    ''' SR_C_ZenleVo and SR_C_Shanghai hold SR_C as SR_Company, SR_S_ZenleVo and SR_S_Shanghai hold
    ''' SR_S as SRS_Company, and every object's SR_Shown event is handled by this form's SR_Shown,
    ''' which reapplies column visibility.
    ''' </summary>
    Private WithEvents SR_S_ZenleVo As SaleReport2018_Companys_Zenlevo
    Private WithEvents SR_C_Shanghai As SaleReport2018_Company_Shanghai
    Private WithEvents SR_S_Shanghai As SaleReport2018_Companys_Shanghai
#End Region
#Region "新方式"
    Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        tssRole.Text = ERP.ERP_RALDATEC.theRole.Department.Name + "." + ERP.ERP_RALDATEC.theRole.HR_Name  '登录到右侧的职位信息
        tssCompany.Text = ERP.ERP_RALDATEC.RALDATEC.ChineseName

        tssServer.Text = ""
        lblSum.Text = ""
        tssCompareShowInfo.Text = ""

        ' Both grids stay disabled with three placeholder rows until a Show_SR_* method enables
        ' and rebinds them.
        Me.fgMR.Enabled = False
        Me.fgMrP.Enabled = False
        Me.fgMR.Rows.Count = 3
        Me.fgMrP.Rows.Count = 3

    End Sub
    ''' <summary>
    ''' Load_Ac_Book fills Wa.Ac_Books before it is read. With exactly one book that book is used.
    ''' With more than one, the book at index 1 becomes the default, and iBu follows the chosen book.
    ''' </summary>
    Public Sub Ini(ByVal xAW As ERP.t_Awarehouse, ByVal xWa As ERP.WareHouse)
        Me.Wa = xWa
        Me.AW = xAW
        Wa.Load_Ac_Book()
        ' With no books at all, neither branch runs: iBook stays Nothing and iBu keeps its field
        ' default, the logged-in unit.
        If Wa.Ac_Books.Count = 1 Then '出错的情况 只有一个事业部
            iBook = Wa.Ac_Books(0)
            iBu = iBook.Bu
        ElseIf Wa.Ac_Books.Count > 1 Then
            iBook = Wa.Ac_Books(1) '修改 02-13 上海默认事业部位 上海
            iBu = iBook.Bu
        End If

    End Sub

    ''' <summary>
    ''' Set SaleReport and build the report objects; run Ini, Ini_Book and Ini_Date first, because
    ''' the objects take copies of Wa, AW, iBu, iBook, Ye and Mo at this point.
    ''' </summary>
    Public Sub IniType(ByVal rt As ERP.t_Sale_Report.SaleReportType)
        SaleReport = rt
        After_Set_SR_Type()
    End Sub

    ''' <summary>
    ''' SR_S is built before its ZenleVo and Shanghai variants because they receive it as SRS_Company.
    ''' Reversing the calls would hand them Nothing or an earlier SR_S. Every Ini_SR_* call
    ''' overwrites Me.Text, so the last call sets the caption.
    ''' </summary>
    Public Sub After_Set_SR_Type()
        Select Case SaleReport
            Case ERP.t_Sale_Report.SaleReportType.SR2016_AW
                Ini_SR_AW()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_AWS
                Ini_SR_AWS()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Company
                Ini_SR_Company()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Companys
                ' Only the four base types are handled here; the subtypes use the objects these
                ' calls create.
                Ini_SR_Companys()
                Ini_SR_Companys_Zenlevo()
                Ini_SR_Companys_Shanghai()
        End Select
    End Sub

    ''' <summary>
    ''' SR_AW gets its data and controls through two calls, Ini_Data and Ini_Control, while the
    ''' other Ini_SR_* methods set the same values property by property. The caption shows the
    ''' warehouse name and the name of iBook's unit.
    ''' </summary>
    Public Sub Ini_SR_AW()
        SR_AW = New SaleReport2018_AW
        SR_AW.Ini_Data(Wa, AW, iBu, iBook, Ye, Mo)
        SR_AW.Ini_Control(fgMR, fgMrP, fgDetail, tssCompareShowInfo, PanelDetailDes, txtColDes)
        AddHandler SR_AW.SR_Shown, AddressOf SR_Shown
        Me.Text = "销售报表 - " + AW.f_AW_Name + " - (" + iBook.Bu.Name + ")"
    End Sub

    ''' <summary>
    ''' Raised by any report object after it has drawn itself; reapplying ShowCol keeps the grid
    ''' columns in step with the ribbon toggles.
    ''' </summary>
    Public Sub SR_Shown()
        ShowCol()
    End Sub

    Public Sub Ini_SR_AWS()
        SR_AWS = New SaleReport2018_AW_Bus
        SR_AWS.Ini_Control(fgMR, fgMrP, fgDetail, tssCompareShowInfo, PanelDetailDes, txtColDes)
        AddHandler SR_AWS.SR_Shown, AddressOf SR_Shown

        ' The report takes the warehouse, unit and date directly; Get_Warehouse_Ac_Books supplies
        ' its book list, and the first book, if one exists, becomes the current book.
        SR_AWS.Warehouse = Wa
        SR_AWS.AWarehouse = AW
        SR_AWS.theBu = iBu
        SR_AWS.Ac_Books = Wa.Get_Warehouse_Ac_Books
        If SR_AWS.Ac_Books.Count >= 1 Then
            SR_AWS.Ac_Book = SR_AWS.Ac_Books(0)
        End If
        SR_AWS.Ye = Ye
        SR_AWS.Mo = Mo

        ' Collects each distinct Bu among the books, testing membership with List.Contains.
        ' Example: books for units A, B and A give BuList [A, B], and the caption joins their Name
        ' values through LinkUpString.
        Dim buList As New List(Of ERP.Bu)
        For Each ii As ERP.Ac_Book In SR_AWS.Ac_Books
            If buList.Contains(ii.Bu) Then
            Else
                buList.Add(ii.Bu)
            End If
        Next
        SR_AWS.BuList = buList

        Me.Text = "销售报表 - " + AW.f_AW_Name + " - (" + DataControl.DC.LinkUpString(SR_AWS.BuList, "Name") + ")"

    End Sub

    '上海+分公司
    Public Sub Ini_SR_Company()
        ' SR_C is created first because the ZenleVo and Shanghai objects take it as SR_Company. All
        ' three get the same grids, so Remove_Fg_Handle is called on each here. A Cal_And_Show_*
        ' method later wires exactly one of them with Set_Fg_Handle.
        SR_C = New SaleReport2018_Company
        SR_C.theBu = iBu
        SR_C.fgReport = fgMR
        SR_C.fgReport_CF = fgMrP
        SR_C.fgDetail = fgDetail
        SR_C.ShowCellInfoLabel = tssCompareShowInfo
        SR_C.txtColDes = txtColDes
        SR_C.PanelDetailDes = PanelDetailDes
        ' Detaches any handlers this object had on the shared grids, so that a report that is
        ' built but not shown does not react to grid events.
        SR_C.Remove_Fg_Handle()
        SR_C.Ye = Ye
        SR_C.Mo = Mo
        AddHandler SR_C.SR_Shown, AddressOf SR_Shown
        Me.Text = "销售报表 - " + iBu.Company.ChineseName + "." + iBu.CC.f_CC_Name

        ' Configured like SR_C but linked to it through SR_Company; its grid handlers stay removed
        ' until Cal_And_Show_Report_Company_ZenleVo_Total attaches them.
        SR_C_ZenleVo = New SaleReport2018_Company_ZenleVo
        SR_C_ZenleVo.SR_Company = SR_C
        SR_C_ZenleVo.theBu = iBu
        SR_C_ZenleVo.fgReport = fgMR
        SR_C_ZenleVo.fgReport_CF = fgMrP
        SR_C_ZenleVo.fgDetail = fgDetail
        SR_C_ZenleVo.ShowCellInfoLabel = tssCompareShowInfo
        SR_C_ZenleVo.txtColDes = txtColDes
        SR_C_ZenleVo.PanelDetailDes = PanelDetailDes
        SR_C_ZenleVo.Remove_Fg_Handle()
        SR_C_ZenleVo.Ye = Ye
        SR_C_ZenleVo.Mo = Mo
        AddHandler SR_C_ZenleVo.SR_Shown, AddressOf SR_Shown

        ' Same setup as the ZenleVo object; Cal_And_Show_Report_Company_Shanghai_Total is the one
        ' that attaches its grid handlers.
        SR_C_Shanghai = New SaleReport2018_Company_Shanghai
        SR_C_Shanghai.SR_Company = SR_C
        SR_C_Shanghai.theBu = iBu
        SR_C_Shanghai.fgReport = fgMR
        SR_C_Shanghai.fgReport_CF = fgMrP
        SR_C_Shanghai.fgDetail = fgDetail
        SR_C_Shanghai.ShowCellInfoLabel = tssCompareShowInfo
        SR_C_Shanghai.txtColDes = txtColDes
        SR_C_Shanghai.PanelDetailDes = PanelDetailDes
        SR_C_Shanghai.Remove_Fg_Handle()
        SR_C_Shanghai.Ye = Ye
        SR_C_Shanghai.Mo = Mo
        AddHandler SR_C_Shanghai.SR_Shown, AddressOf SR_Shown
    End Sub

    '上海合并分公司 加一个分page 显示出来
    Public Sub Ini_SR_Companys()
        ' Builds the combined report. BuList starts with the logged-in unit (ERP_RALDATEC.theBu,
        ' not iBu). When that unit is 上海贸易 or 苏州汽雨杰, the other of the two is added; any other unit
        ' gets a one-entry list.
        SR_S = New SaleReport2018_Companys

        SR_S.theBu = iBu
        ' This default title from iBu is replaced in each of the three branches below, which build
        ' the title from the logged-in unit and, for the two paired units, its partner.
        Dim Title As String = iBu.Company.ChineseName + "." + iBu.CC.f_CC_Name

        Dim ThreeBu As New List(Of ERP.Bu)
        If ERP.ERP_RALDATEC.theBu.ID = ERP.en_Bu.苏州汽雨杰 Then
            ThreeBu.Add(ERP.ERP_RALDATEC.theBu)
            Dim suzhoumain As ERP.Bu = ERP.ERP_RALDATEC.RALDATEC.GetBu(ERP.en_Bu.上海贸易)
            ThreeBu.Add(suzhoumain)
            Title = ERP.ERP_RALDATEC.theBu.Company.ChineseName + "." + ERP.ERP_RALDATEC.theBu.CC.f_CC_Name + "+" + suzhoumain.Company.ChineseName + "." + suzhoumain.CC.f_CC_Name
        End If
        If ERP.ERP_RALDATEC.theBu.ID = ERP.en_Bu.上海贸易 Then
            ThreeBu.Add(ERP.ERP_RALDATEC.theBu)
            Dim ssi As ERP.Bu = ERP.ERP_RALDATEC.RALDATEC.GetBu(ERP.en_Bu.苏州汽雨杰)
            ThreeBu.Add(ERP.ERP_RALDATEC.RALDATEC.GetBu(ERP.en_Bu.苏州汽雨杰))
            Title = ERP.ERP_RALDATEC.theBu.Company.ChineseName + "." + ERP.ERP_RALDATEC.theBu.CC.f_CC_Name + "+" + ssi.Company.ChineseName + "." + ssi.CC.f_CC_Name
        End If
        If Not (DataControl.DC.Equals_Any(ERP.ERP_RALDATEC.theBu.ID, ERP.en_Bu.上海贸易, ERP.en_Bu.苏州汽雨杰)) Then
            ThreeBu.Add(ERP.ERP_RALDATEC.theBu)
            Title = ERP.ERP_RALDATEC.theBu.Company.ChineseName + "." + ERP.ERP_RALDATEC.theBu.CC.f_CC_Name
        End If
        ' The combined report receives a list with one or two units, and the caption comes from
        ' the same branch that built that list.
        SR_S.BuList = ThreeBu

        SR_S.fgReport = fgMR
        SR_S.fgReport_CF = fgMrP
        SR_S.fgDetail = fgDetail
        SR_S.ShowCellInfoLabel = tssCompareShowInfo
        SR_S.txtColDes = txtColDes
        SR_S.PanelDetailDes = PanelDetailDes
        SR_S.Ye = Ye
        SR_S.Mo = Mo
        AddHandler SR_S.SR_Shown, AddressOf SR_Shown
        Me.Text = "销售报表 - " + Title
    End Sub

    ''' <summary>
    ''' Builds the ZenleVo variant of the combined report on top of SR_S, so Ini_SR_Companys must
    ''' run first.
    ''' </summary>
    Public Sub Ini_SR_Companys_Zenlevo()
        SR_S_ZenleVo = New SaleReport2018_Companys_Zenlevo
        SR_S_ZenleVo.SRS_Company = SR_S
        SR_S_ZenleVo.theBu = iBu

        Dim Title As String = iBu.Company.ChineseName + "." + iBu.CC.f_CC_Name

        ' Builds its own list with the same rules as Ini_SR_Companys, so SR_S and this object each
        ' hold a separate list instance with the same units.
        Dim ThreeBu As New List(Of ERP.Bu)
        If ERP.ERP_RALDATEC.theBu.ID = ERP.en_Bu.苏州汽雨杰 Then
            ThreeBu.Add(ERP.ERP_RALDATEC.theBu)
            Dim suzhoumain As ERP.Bu = ERP.ERP_RALDATEC.RALDATEC.GetBu(ERP.en_Bu.上海贸易)
            ThreeBu.Add(suzhoumain)
            Title = ERP.ERP_RALDATEC.theBu.Company.ChineseName + "." + ERP.ERP_RALDATEC.theBu.CC.f_CC_Name + "+" + suzhoumain.Company.ChineseName + "." + suzhoumain.CC.f_CC_Name
        End If
        If ERP.ERP_RALDATEC.theBu.ID = ERP.en_Bu.上海贸易 Then
            ThreeBu.Add(ERP.ERP_RALDATEC.theBu)
            Dim ssi As ERP.Bu = ERP.ERP_RALDATEC.RALDATEC.GetBu(ERP.en_Bu.苏州汽雨杰)
            ThreeBu.Add(ERP.ERP_RALDATEC.RALDATEC.GetBu(ERP.en_Bu.苏州汽雨杰))
            Title = ERP.ERP_RALDATEC.theBu.Company.ChineseName + "." + ERP.ERP_RALDATEC.theBu.CC.f_CC_Name + "+" + ssi.Company.ChineseName + "." + ssi.CC.f_CC_Name
        End If
        If Not (DataControl.DC.Equals_Any(ERP.ERP_RALDATEC.theBu.ID, ERP.en_Bu.上海贸易, ERP.en_Bu.苏州汽雨杰)) Then
            ThreeBu.Add(ERP.ERP_RALDATEC.theBu)
            Title = ERP.ERP_RALDATEC.theBu.Company.ChineseName + "." + ERP.ERP_RALDATEC.theBu.CC.f_CC_Name
        End If
        SR_S_ZenleVo.BuList = ThreeBu

        SR_S_ZenleVo.fgReport = fgMR
        SR_S_ZenleVo.fgReport_CF = fgMrP
        SR_S_ZenleVo.fgDetail = fgDetail
        SR_S_ZenleVo.ShowCellInfoLabel = tssCompareShowInfo
        SR_S_ZenleVo.txtColDes = txtColDes
        SR_S_ZenleVo.PanelDetailDes = PanelDetailDes
        SR_S_ZenleVo.Ye = Ye
        SR_S_ZenleVo.Mo = Mo
        AddHandler SR_S_ZenleVo.SR_Shown, AddressOf SR_Shown
        Me.Text = "销售报表 - " + Title
    End Sub

    ''' <summary>
    ''' Shanghai variant of the combined report; it takes SR_S as SRS_Company, rebuilds the unit
    ''' list with the same three branches, and sets the caption last.
    ''' </summary>
    Public Sub Ini_SR_Companys_Shanghai()
        SR_S_Shanghai = New SaleReport2018_Companys_Shanghai
        SR_S_Shanghai.SRS_Company = SR_S
        SR_S_Shanghai.theBu = iBu

        Dim Title As String = iBu.Company.ChineseName + "." + iBu.CC.f_CC_Name

        Dim ThreeBu As New List(Of ERP.Bu)
        If ERP.ERP_RALDATEC.theBu.ID = ERP.en_Bu.苏州汽雨杰 Then
            ThreeBu.Add(ERP.ERP_RALDATEC.theBu)
            Dim suzhoumain As ERP.Bu = ERP.ERP_RALDATEC.RALDATEC.GetBu(ERP.en_Bu.上海贸易)
            ThreeBu.Add(suzhoumain)
            Title = ERP.ERP_RALDATEC.theBu.Company.ChineseName + "." + ERP.ERP_RALDATEC.theBu.CC.f_CC_Name + "+" + suzhoumain.Company.ChineseName + "." + suzhoumain.CC.f_CC_Name
        End If
        If ERP.ERP_RALDATEC.theBu.ID = ERP.en_Bu.上海贸易 Then
            ThreeBu.Add(ERP.ERP_RALDATEC.theBu)
            Dim ssi As ERP.Bu = ERP.ERP_RALDATEC.RALDATEC.GetBu(ERP.en_Bu.苏州汽雨杰)
            ThreeBu.Add(ERP.ERP_RALDATEC.RALDATEC.GetBu(ERP.en_Bu.苏州汽雨杰))
            Title = ERP.ERP_RALDATEC.theBu.Company.ChineseName + "." + ERP.ERP_RALDATEC.theBu.CC.f_CC_Name + "+" + ssi.Company.ChineseName + "." + ssi.CC.f_CC_Name
        End If
        If Not (DataControl.DC.Equals_Any(ERP.ERP_RALDATEC.theBu.ID, ERP.en_Bu.上海贸易, ERP.en_Bu.苏州汽雨杰)) Then
            ThreeBu.Add(ERP.ERP_RALDATEC.theBu)
            Title = ERP.ERP_RALDATEC.theBu.Company.ChineseName + "." + ERP.ERP_RALDATEC.theBu.CC.f_CC_Name
        End If
        SR_S_Shanghai.BuList = ThreeBu

        SR_S_Shanghai.fgReport = fgMR
        SR_S_Shanghai.fgReport_CF = fgMrP
        SR_S_Shanghai.fgDetail = fgDetail
        SR_S_Shanghai.ShowCellInfoLabel = tssCompareShowInfo
        SR_S_Shanghai.txtColDes = txtColDes
        SR_S_Shanghai.PanelDetailDes = PanelDetailDes
        SR_S_Shanghai.Ye = Ye
        SR_S_Shanghai.Mo = Mo
        AddHandler SR_S_Shanghai.SR_Shown, AddressOf SR_Shown
        Me.Text = "销售报表 - " + Title
    End Sub

    ''' <summary>
    ''' Points the form at another book and its unit; objects that are already built are not
    ''' changed, so call IniType again to have them use the new book.
    ''' </summary>
    Public Sub Ini_Book(ByVal _i As ERP.Ac_Book)
        iBu = _i.Bu
        iBook = _i
    End Sub

    ''' <summary>
    ''' Sets the report month and moves the picker to day 1 of that month. A month outside 1–12
    ''' makes the DateTime constructor throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub Ini_Date(ByVal _Y As Integer, ByVal _M As Integer)
        Ye = _Y
        Mo = _M
        dpReport.Value = New DateTime(Ye, Mo, 1)
    End Sub
#End Region

#Region "界面操作"

    ''' <summary>
    ''' Attaches a cell-note manager to each report grid with its operation menu turned off, and
    ''' keeps the detail pane collapsed until cbShowReportDetail is checked.
    ''' </summary>
    Private Sub frmSRTest_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim xcn As CellNotesVB.CellNoteManager = New CellNotesVB.CellNoteManager(fgMR)
        xcn.ShowOpMenu = False
        Dim xcn2 As CellNotesVB.CellNoteManager = New CellNotesVB.CellNoteManager(fgMrP)
        xcn2.ShowOpMenu = False

        scReport_Detail.Panel2Collapsed = True
    End Sub


    ''' <summary>
    ''' Query path for SR2016_AW: dates the report, fills the grids, labels the month and loads the
    ''' currency choices the report exposes.
    ''' </summary>
    Private Sub Cal_And_Show_Report_CF_Total() '统计一个客户 。。。
        SR_AW.Ini_Date(Ye, Mo)
        SR_AW.Show_Sale_Report()
        lblReport.Text = "统计报表 " + Ye.ToString + "年" + Mo.ToString + "月"
        Ini_MoneyKind(SR_AW.CurrencyList, SR_AW.ShowCurrency)
    End Sub

    ''' <summary>
    ''' Fills the currency dropdown with one ribbon button per currency, each carrying its
    ''' t_Currency in Tag and wired to Currency_Item_Click. The list branch does not clear the
    ''' items, so the query buttons call ClearAndDisposeItems before they get here.
    ''' </summary>
    Public Sub Ini_MoneyKind(ByVal CurrencyList As List(Of ERP.t_Currency), ByVal ShowCurrency As ERP.t_Currency)
        ' When there is no currency list, the dropdown is reset to a single entry for the basic
        ' currency, which is then selected.
        If CurrencyList Is Nothing Then
            Me.cboMoneyKind.Items.Clear()
            Dim bc As ERP.t_Currency = ERP.t_Currency.Get_Basic_Currency
            Dim b1 As New C1.Win.C1Ribbon.RibbonButton(bc.f_Currency)
            b1.Tag = bc
            Me.cboMoneyKind.Items.Add(b1)
            Me.cboMoneyKind.SelectedIndex = 0
            AddHandler b1.Click, AddressOf Currency_Item_Click
            Exit Sub
        End If
        ' The selected index starts at 0 and is moved to each currency whose f_Currency equals
        ' ShowCurrency's; with two matches the later one wins, and with no match the first entry
        ' stays selected.
        Dim selectedidx As Integer = 0
        For i As Integer = 0 To CurrencyList.Count - 1
            Dim b1 As New C1.Win.C1Ribbon.RibbonButton(CurrencyList(i).f_Currency)
            b1.Tag = CurrencyList(i)
            Me.cboMoneyKind.Items.Add(b1)
            If CurrencyList(i).f_Currency = ShowCurrency.f_Currency Then
                selectedidx = i
            End If
            AddHandler b1.Click, AddressOf Currency_Item_Click
        Next
        Me.cboMoneyKind.SelectedIndex = selectedidx
    End Sub

    ''' <summary>
    ''' Shows the picked currency's RMB rate in txtMoneyExchange, or 1 when its f_CID is 1, then
    ''' asks the active report to redraw in that currency.
    ''' </summary>
    Private Sub Currency_Item_Click(sender As Object, e As EventArgs)
        If TypeOf sender Is C1.Win.C1Ribbon.RibbonButton Then
            Dim ri As C1.Win.C1Ribbon.RibbonButton = CType(sender, C1.Win.C1Ribbon.RibbonButton)
            Dim tg As ERP.t_Currency = CType(ri.Tag, ERP.t_Currency)
            If tg.f_CID <> 1 Then
                txtMoneyExchange.Text = tg.f_RMB_Rate
            Else
                txtMoneyExchange.Text = 1
            End If
            If SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_AW Then
                SR_AW.Show_Sale_Report(tg)
            End If
            If SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_AWS Then
                SR_AWS.Show_Sale_Report(tg)
            End If
            If SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company Then
                SR_C.Show_Sale_Report(tg)
            End If
            If SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys Then
                SR_S.Show_Sale_Report(tg)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the rate typed in txtMoneyExchange on the selected currency and has the active report
    ''' recompute its amounts. Nothing happens when no item is selected, the Tag is not a
    ''' t_Currency, f_CID is 1, or the text is not numeric.
    ''' </summary>
    Private Sub rbUpdateRMBExchange_Click(sender As Object, e As EventArgs) Handles rbUpdateRMBExchange.Click
        If Me.cboMoneyKind.SelectedItem Is Nothing Then Exit Sub
        If TypeOf Me.cboMoneyKind.SelectedItem Is C1.Win.C1Ribbon.RibbonButton Then
            Dim i As C1.Win.C1Ribbon.RibbonButton = CType(Me.cboMoneyKind.SelectedItem, C1.Win.C1Ribbon.RibbonButton)
            If i.Tag Is Nothing Then Exit Sub
            If TypeOf i.Tag Is ERP.t_Currency Then
                Dim t As ERP.t_Currency = CType(i.Tag, ERP.t_Currency)
                If t.f_CID = 1 Then
                    Exit Sub
                End If
                If Not IsNumeric(txtMoneyExchange.Text) Then
                    Exit Sub
                End If
                ' The new rate is written to the t_Currency held in the button's Tag, which is the
                ' instance Ini_MoneyKind took from the report's CurrencyList.
                t.f_RMB_Rate = txtMoneyExchange.Text
                If SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_AW Then
                    SR_AW.Show_Sale_Report_UpdateMoneyExchange()
                End If
                If SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_AWS Then
                    SR_AWS.Show_Sale_Report_UpdateMoneyExchange()
                End If
                If SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company Then
                    SR_C.Show_Sale_Report_UpdateMoneyExchange()
                End If
                If SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys Then
                    SR_S.Show_Sale_Report_UpdateMoneyExchange()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The detail pane shows only while the checkbox is checked.
    ''' </summary>
    Private Sub cbShowReportDetail_CheckedChanged(sender As Object, e As EventArgs) Handles cbShowReportDetail.CheckedChanged
        scReport_Detail.Panel2Collapsed = (Not (cbShowReportDetail.Checked))
    End Sub

    ''' <summary>
    ''' Standard query: the grids are hidden while their DataSource and merged ranges are cleared,
    ''' so old merges do not carry into the new layout, and are enabled for the first time.
    ''' </summary>
    Private Sub Show_SR_Total()
        Me.Cursor = Cursors.WaitCursor
        Me.fgMR.Visible = False
        Me.fgMrP.Visible = False
        Me.fgMR.Enabled = True
        Me.fgMrP.Enabled = True
        Me.fgMR.DataSource = Nothing
        Me.fgMR.MergedRanges.Clear()
        Me.fgMrP.DataSource = Nothing
        Me.fgMrP.MergedRanges.Clear()

        Me.fgMR.Visible = True
        Me.fgMrP.Visible = True

        If SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_AW Then
            Cal_And_Show_Report_CF_Total()
        End If

        If SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_AWS Then
            Cal_And_Show_Report_CF_Bus_Total()
        End If

        ' The ZenleVo and Shanghai subtypes fall back to the base report here, so a normal query
        ' after a variant view shows the base company report again.
        If (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company) _
            Or (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company_ZenleVo) _
            Or (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company_Shanghai) _
                 Then
            Cal_And_Show_Report_Company_Total()
        End If

        If (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys) _
            Or (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys_ZenleVo) _
            Or (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys_Shanghai) _
                 Then
            Cal_And_Show_Report_Companys_Total()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same clearing as Show_SR_Total, then the Shanghai variant is shown only when iBu is 上海贸易 or
    ''' 苏州汽雨杰 and SaleReport belongs to the company or combined family.
    ''' </summary>
    Private Sub Show_SR_Shanghai_Total()
        Me.Cursor = Cursors.WaitCursor
        Me.fgMR.Visible = False
        Me.fgMrP.Visible = False
        Me.fgMR.Enabled = True
        Me.fgMrP.Enabled = True
        Me.fgMR.DataSource = Nothing
        Me.fgMR.MergedRanges.Clear()
        Me.fgMrP.DataSource = Nothing
        Me.fgMrP.MergedRanges.Clear()

        Me.fgMR.Visible = True
        Me.fgMrP.Visible = True

        ' If iBu is neither of these units, both conditions fail and the cleared grids stay empty.
        If (iBu.ID = ERP.en_Bu.上海贸易 Or iBu.ID = ERP.en_Bu.苏州汽雨杰) _
            AndAlso ((SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company) _
                 Or (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company_ZenleVo) _
                 Or (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company_Shanghai) _
                 ) Then
            Cal_And_Show_Report_Company_Shanghai_Total()
        End If

        If (iBu.ID = ERP.en_Bu.上海贸易 Or iBu.ID = ERP.en_Bu.苏州汽雨杰) _
            AndAlso ((SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys) _
                 Or (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys_ZenleVo) _
                 Or (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys_Shanghai) _
                 ) Then
            Cal_And_Show_Report_Companys_Total_Shanghai()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' ZenleVo query, with the same unit and report-family conditions as Show_SR_Shanghai_Total.
    ''' </summary>
    Private Sub Show_SR_ZenleVo_Total()
        Me.Cursor = Cursors.WaitCursor
        Me.fgMR.Visible = False
        Me.fgMrP.Visible = False
        Me.fgMR.Enabled = True
        Me.fgMrP.Enabled = True
        Me.fgMR.DataSource = Nothing
        Me.fgMR.MergedRanges.Clear()
        Me.fgMrP.DataSource = Nothing
        Me.fgMrP.MergedRanges.Clear()

        Me.fgMR.Visible = True
        Me.fgMrP.Visible = True

        If (iBu.ID = ERP.en_Bu.上海贸易 Or iBu.ID = ERP.en_Bu.苏州汽雨杰) _
            AndAlso ((SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company) _
                 Or (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company_ZenleVo) _
                 Or (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company_Shanghai) _
                 ) Then
            Cal_And_Show_Report_Company_ZenleVo_Total()
        End If

        If (iBu.ID = ERP.en_Bu.上海贸易 Or iBu.ID = ERP.en_Bu.苏州汽雨杰) _
            AndAlso ((SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys) _
                 Or (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys_ZenleVo) _
                 Or (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys_Shanghai) _
                 ) Then
            Cal_And_Show_Report_Companys_Total_Zenlevo()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub frmSRTest_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    End Sub

    ''' <summary>
    ''' Fills fgMrP with the product report of the object that SaleReport selects, before the
    ''' product export saves it; each of the eight types has its own branch.
    ''' </summary>
    Private Sub Show_SR_Union_Detail()
        If SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_AW Then
            SR_AW.Show_Sale_Product_Report()
        End If

        If SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_AWS Then
            SR_AWS.Show_Sale_Product_Report()
        End If

        If (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company) Then
            SR_C.Show_Sale_Product_Report()
        End If
        If (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company_Shanghai) Then
            SR_C_Shanghai.Show_Sale_Product_Report()
        End If
        If (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company_ZenleVo) Then
            SR_C_ZenleVo.Show_Sale_Product_Report()
        End If
        If (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys) Then
            SR_S.Show_Sale_Product_Report()
        End If
        If (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys_Shanghai) Then
            SR_S_Shanghai.Show_Sale_Product_Report()
        End If
        If (SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys_ZenleVo) Then
            SR_S_ZenleVo.Show_Sale_Product_Report()
        End If
    End Sub

    ''' <summary>
    ''' Query path for SR2016_AWS, parallel to Cal_And_Show_Report_CF_Total.
    ''' </summary>
    Private Sub Cal_And_Show_Report_CF_Bus_Total()
        SR_AWS.Ini_Date(Ye, Mo)
        SR_AWS.Show_Sale_Report()
        lblReport.Text = "统计报表 " + Ye.ToString + "年" + Mo.ToString + "月"
        Ini_MoneyKind(SR_AWS.CurrencyList, SR_AWS.ShowCurrency)
    End Sub

    Private Sub Cal_And_Show_Report_Company_Total()
        SR_C.Ini_Date(Ye, Mo)

        lblReport.Text = "统计报表 " + Ye.ToString + "年" + Mo.ToString + "月"

        ' SaleReport is switched to the type now on screen. Save, Load, the detail checks and the
        ' product export then go to this object. Show_SR_Total accepts the ZenleVo and Shanghai
        ' subtypes, so the base report can be queried again from them.
        SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company
        ' The two variants drop their grid handlers before SR_C attaches its own, so only one
        ' object reacts to events on the shared grids.
        Me.SR_C_ZenleVo.Remove_Fg_Handle()
        Me.SR_C_Shanghai.Remove_Fg_Handle()
        Me.SR_C.Set_Fg_Handle()
        Me.SR_C.Show_Sale_Report()

        Ini_MoneyKind(SR_C.CurrencyList, SR_C.ShowCurrency)
    End Sub

    ''' <summary>
    ''' Shanghai view of the single-company report; the label gets the &lt;上海安徽结算&gt; suffix.
    ''' </summary>
    Private Sub Cal_And_Show_Report_Company_Shanghai_Total()
        SR_C_Shanghai.Ini_Date(Ye, Mo)

        lblReport.Text = "统计报表 " + Ye.ToString + "年" + Mo.ToString + "月" + " <上海安徽结算>"

        SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company_Shanghai
        ' Unlike the base method, this one fills the grids before it moves the grid handlers to
        ' SR_C_Shanghai.
        SR_C_Shanghai.Show_Sale_Report()
        Me.SR_C.Remove_Fg_Handle()
        Me.SR_C_ZenleVo.Remove_Fg_Handle()
        SR_C_Shanghai.Set_Fg_Handle()

        Ini_MoneyKind(SR_C_Shanghai.CurrencyList, SR_C_Shanghai.ShowCurrency)
    End Sub

    ''' <summary>
    ''' ZenleVo view of the single-company report, labelled &lt;瑞安结算&gt;, with the same order of
    ''' steps as the Shanghai view.
    ''' </summary>
    Private Sub Cal_And_Show_Report_Company_ZenleVo_Total()
        SR_C_ZenleVo.Ini_Date(Ye, Mo)

        lblReport.Text = "统计报表 " + Ye.ToString + "年" + Mo.ToString + "月" + " <瑞安结算>"

        SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Company_ZenleVo
        SR_C_ZenleVo.Show_Sale_Report()
        Me.SR_C.Remove_Fg_Handle()
        Me.SR_C_Shanghai.Remove_Fg_Handle()
        SR_C_ZenleVo.Set_Fg_Handle()

        Ini_MoneyKind(SR_C_ZenleVo.CurrencyList, SR_C_ZenleVo.ShowCurrency)
    End Sub

    ''' <summary>
    ''' Base combined report: the two variants release the grids, SR_S attaches its handlers and
    ''' then fills the grids.
    ''' </summary>
    Private Sub Cal_And_Show_Report_Companys_Total()
        SR_S.Ini_Date(Ye, Mo)
        SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys
        Me.SR_S_ZenleVo.Remove_Fg_Handle()
        Me.SR_S_Shanghai.Remove_Fg_Handle()
        SR_S.Set_Fg_Handle()
        SR_S.Show_Sale_Report()

        Ini_MoneyKind(SR_S.CurrencyList, SR_S.ShowCurrency)
        lblReport.Text = "统计报表 " + Ye.ToString + "年" + Mo.ToString + "月"
    End Sub

    ''' <summary>
    ''' ZenleVo view of the combined report; the handler swap and label follow the base method, with
    ''' the &lt;瑞安结算&gt; suffix.
    ''' </summary>
    Private Sub Cal_And_Show_Report_Companys_Total_Zenlevo()
        SR_S.Ini_Date(Ye, Mo)

        ' SR_S is dated as well, since SR_S_ZenleVo holds it as SRS_Company.
        SR_S_ZenleVo.Ini_Date(Ye, Mo)
        SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys_ZenleVo
        Me.SR_S.Remove_Fg_Handle()
        Me.SR_S_Shanghai.Remove_Fg_Handle()
        SR_S_ZenleVo.Set_Fg_Handle()
        SR_S_ZenleVo.Show_Sale_Report()

        Ini_MoneyKind(SR_S_ZenleVo.CurrencyList, SR_S_ZenleVo.ShowCurrency)
        lblReport.Text = "统计报表 " + Ye.ToString + "年" + Mo.ToString + "月" + " <瑞安结算>"
    End Sub

    ''' <summary>
    ''' Shanghai view of the combined report; SR_S and SR_S_Shanghai are both dated before the
    ''' variant is shown.
    ''' </summary>
    Private Sub Cal_And_Show_Report_Companys_Total_Shanghai()
        SR_S.Ini_Date(Ye, Mo)

        SR_S_Shanghai.Ini_Date(Ye, Mo)
        SaleReport = ERP.t_Sale_Report.SaleReportType.SR2016_Companys_Shanghai
        Me.SR_S.Remove_Fg_Handle()
        Me.SR_S_ZenleVo.Remove_Fg_Handle()
        SR_S_Shanghai.Set_Fg_Handle()
        SR_S_Shanghai.Show_Sale_Report()

        Ini_MoneyKind(SR_S_Shanghai.CurrencyList, SR_S_Shanghai.ShowCurrency)
        lblReport.Text = "统计报表 " + Ye.ToString + "年" + Mo.ToString + "月" + " <上海安徽结算>"
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Saves the summary grid to an .xls file with a sheet named after the report month; only
    ''' visible cells are written, fixed cells and merges are included, and empty rows are left out.
    ''' </summary>
    Private Sub rbExportExcel_Click(sender As Object, e As EventArgs) Handles rbExportExcel.Click
        Dim opf As New SaveFileDialog
        opf.Filter = "Excel文件|*.xls"
        If opf.ShowDialog = Windows.Forms.DialogResult.OK Then
            C1_Common.CCommon.SaveExcel(fgMR, opf.FileName, "客户销售月报(" + Ye.ToString + "年" + Mo.ToString + "月)", C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or C1.Win.C1FlexGrid.FileFlags.VisibleOnly Or C1.Win.C1FlexGrid.FileFlags.SaveMergedRanges Or C1.Win.C1FlexGrid.FileFlags.ExcludeEmptyRows)
        End If
    End Sub

    Private Sub rbExportExcelProductOneCF_Click(sender As Object, e As EventArgs) Handles rbExportExcelProductOneCF.Click
        Dim opf As New SaveFileDialog
        opf.Filter = "Excel文件|*.xls"
        ' The customer is read from the CF_ID of fgMR's current row, and its record is loaded
        ' before the dialog opens.
        Dim iCF_ID As Long = C1_Common.CCommon.Get_Current_Row_ID(Me.fgMR, "CF_ID")
        Dim iCF As New ERP.t_Customer_Facility(iCF_ID)
        If opf.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim sheetname As String = iCF.f_CF_Chinese_Name
            ' Sheet names longer than 15 characters are cut to their first 15; a 20-character
            ' customer name keeps characters 0–14.
            If sheetname.Length > 15 Then
                sheetname = sheetname.Substring(0, 15)
            End If
            C1_Common.CCommon.SaveExcel(fgMrP, opf.FileName, sheetname, C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or C1.Win.C1FlexGrid.FileFlags.VisibleOnly Or C1.Win.C1FlexGrid.FileFlags.SaveMergedRanges Or C1.Win.C1FlexGrid.FileFlags.ExcludeEmptyRows)
        End If
    End Sub

    Private Sub rbExportExcelProduct_Click(sender As Object, e As EventArgs) Handles rbExportExcelProductPage.Click
        Dim opf As New SaveFileDialog
        opf.Filter = "Excel文件|*.xls"
        If opf.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Each data row of fgMR is made current in turn, and fgMrP is written into the same
            ' file as a sheet named after that row's customer. Rows with no positive CF_ID are
            ' skipped. A failure on one sheet is shown, and the loop goes on to the next row.
            For i As Integer = Me.fgMR.Rows.Fixed To Me.fgMR.Rows.Count - 1
                Me.fgMR.Row = i
                Dim icf As Long = C1_Common.CCommon.Get_Current_Row_ID(Me.fgMR, "CF_ID")
                ' Rows whose CF_ID is 0 or less, as Get_Current_Row_ID returns it, are skipped.
                If icf > 0 Then
                    Dim cf As New ERP.t_Customer_Facility(icf)
                    Try
                        Dim sheetname As String = cf.f_CF_Chinese_Name
                        If sheetname.Length > 15 Then
                            sheetname = sheetname.Substring(0, 15)
                        End If
                        C1_Common.CCommon.SaveExcel(fgMrP, opf.FileName, sheetname, C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or C1.Win.C1FlexGrid.FileFlags.VisibleOnly Or C1.Win.C1FlexGrid.FileFlags.SaveMergedRanges Or C1.Win.C1FlexGrid.FileFlags.ExcludeEmptyRows)
                    Catch ex As Exception
                        MsgBox("CF_ID " & icf & ": " & ex.Message)
                    End Try
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills the product grid through Show_SR_Union_Detail before the dialog opens, so the file
    ''' holds the product report for the current type and month.
    ''' </summary>
    Private Sub rbExportExcelProduct_Click_1(sender As Object, e As EventArgs) Handles rbExportExcelProduct.Click
        Show_SR_Union_Detail()
        Dim opf As New SaveFileDialog
        opf.Filter = "Excel文件|*.xls"
        If opf.ShowDialog = Windows.Forms.DialogResult.OK Then
            C1_Common.CCommon.SaveExcel(fgMrP, opf.FileName, "产品销售月报(" + Ye.ToString + "年" + Mo.ToString + "月)", C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or C1.Win.C1FlexGrid.FileFlags.VisibleOnly Or C1.Win.C1FlexGrid.FileFlags.SaveMergedRanges Or C1.Win.C1FlexGrid.FileFlags.ExcludeEmptyRows)
        End If
    End Sub

    ''' <summary>
    ''' Steps back one month through GetLM_Ye and GetLM_Mo and moves the picker. No query runs,
    ''' because dpReport_ValueChanged is empty; the next query or load uses the new month.
    ''' </summary>
    Private Sub rbPreMonth_Click(sender As Object, e As EventArgs) Handles rbPreMonth.Click
        Dim iYe As Integer = DataControl.DC.GetLM_Ye(Ye, Mo)
        Dim iMo As Integer = DataControl.DC.GetLM_Mo(Ye, Mo)
        Ye = iYe
        Mo = iMo
        dpReport.Value = New DateTime(Ye, Mo, 1)
    End Sub

    Private Sub dpReport_ValueChanged(sender As Object, e As EventArgs) Handles dpReport.ValueChanged

    End Sub

    ''' <summary>
    ''' The query buttons take the report month from the picker, so a date picked by hand only takes
    ''' effect on the next query.
    ''' </summary>
    Private Sub Get_Stat_Month()
        Ye = dpReport.Value.Year
        Mo = dpReport.Value.Month
    End Sub

    ''' <summary>
    ''' The old currency buttons are disposed first because Ini_MoneyKind appends to the dropdown;
    ''' then the month is read, the grids are refilled and column visibility is applied to the new
    ''' columns.
    ''' </summary>
    Private Sub rbQueryAgain_Click(sender As Object, e As EventArgs) Handles rbQueryAgain.Click
        Me.cboMoneyKind.Items.ClearAndDisposeItems()
        txtMoneyExchange.Text = ""
        Get_Stat_Month()
        Show_SR_Total()
        ShowCol()
    End Sub

    ''' <summary>
    ''' Same steps as rbQueryAgain, using the Shanghai view.
    ''' </summary>
    Private Sub rbQueryShangHai_Click(sender As Object, e As EventArgs) Handles rbQueryShangHai.Click
        Me.cboMoneyKind.Items.ClearAndDisposeItems()
        txtMoneyExchange.Text = ""
        Get_Stat_Month()
        Show_SR_Shanghai_Total()
        ShowCol()
    End Sub

    ''' <summary>
    ''' Same steps as rbQueryAgain, using the ZenleVo view.
    ''' </summary>
    Private Sub rbQueryZenleVo_Click(sender As Object, e As EventArgs) Handles rbQueryZenleVo.Click
        Me.cboMoneyKind.Items.ClearAndDisposeItems()
        txtMoneyExchange.Text = ""
        Get_Stat_Month()
        Show_SR_ZenleVo_Total()
        ShowCol()
    End Sub

    ''' <summary>
    ''' Steps forward one month through GetNM_Ye and GetNM_Mo; as with rbPreMonth, only the picker
    ''' and the stored month change.
    ''' </summary>
    Private Sub rbNextMonth_Click(sender As Object, e As EventArgs) Handles rbNextMonth.Click
        Dim iYe As Integer = DataControl.DC.GetNM_Ye(Ye, Mo)
        Dim iMo As Integer = DataControl.DC.GetNM_Mo(Ye, Mo)
        Ye = iYe
        Mo = iMo
        dpReport.Value = New DateTime(Ye, Mo, 1)
    End Sub

    ''' <summary>
    ''' Saving is ignored until a query has bound fgMR.
    ''' </summary>
    Private Sub rbSaveSR_Click(sender As Object, e As EventArgs) Handles rbSaveSR.Click
        If Me.fgMR.DataSource Is Nothing Then
            Exit Sub
        End If
        Save_SR()
    End Sub

    ''' <summary>
    ''' Sends the save to the object SaleReport names; after a variant view this is the variant, not
    ''' the base report.
    ''' </summary>
    Public Sub Save_SR()
        Select Case SaleReport
            Case ERP.t_Sale_Report.SaleReportType.SR2016_AW
                Save_SR_AW()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_AWS
                Save_SR_AWS()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Company
                Save_SR_Company()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Company_ZenleVo
                Save_SR_Company_Zenlevo()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Company_Shanghai
                Save_SR_Company_Shanghai()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Companys
                Save_SR_Companys()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Companys_ZenleVo
                Save_SR_Companys_Zenlevo()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Companys_Shanghai
                Save_SR_Companys_Shanghai()
        End Select
    End Sub

    Public Sub Save_SR_AW()
        SR_AW.Save()
    End Sub

    Public Sub Save_SR_AWS()
        SR_AWS.Save()
    End Sub

    Public Sub Save_SR_Company()
        SR_C.Save()
    End Sub

    Public Sub Save_SR_Company_Zenlevo()
        SR_C_ZenleVo.Save()
    End Sub

    Public Sub Save_SR_Company_Shanghai()
        SR_C_Shanghai.Save()
    End Sub

    Public Sub Save_SR_Companys()
        SR_S.Save()
    End Sub

    Public Sub Save_SR_Companys_Zenlevo()
        SR_S_ZenleVo.Save()
    End Sub

    Public Sub Save_SR_Companys_Shanghai()
        SR_S_Shanghai.Save()
    End Sub

    ''' <summary>
    ''' Loads the stored report for the current Ye and Mo, which are not read from the picker here,
    ''' then reapplies column visibility.
    ''' </summary>
    Private Sub rbLoadSR_Click(sender As Object, e As EventArgs) Handles rbLoadSR.Click
        Load_SR()
        ShowCol()
    End Sub

    ''' <summary>
    ''' Routes the load like Save_SR, for all eight report types.
    ''' </summary>
    Public Sub Load_SR()
        Select Case SaleReport
            Case ERP.t_Sale_Report.SaleReportType.SR2016_AW
                Load_SR_AW()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_AWS
                Load_SR_AWS()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Company
                Load_SR_Company()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Company_ZenleVo
                Load_SR_Company_Zenlevo()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Company_Shanghai
                Load_SR_Company_Shanghai()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Companys
                Load_SR_Companys()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Companys_ZenleVo
                Load_SR_Companys_Zenlevo()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Companys_Shanghai
                Load_SR_Companys_Shanghai()
        End Select
    End Sub

    Public Sub Load_SR_AW()
        SR_AW.Ini_Date(Ye, Mo)
        SR_AW.Load()
    End Sub

    Public Sub Load_SR_AWS()
        SR_AWS.Ini_Date(Ye, Mo)
        SR_AWS.Load()
    End Sub

    Public Sub Load_SR_Company()
        SR_C.Ini_Date(Ye, Mo)
        SR_C.Load()
    End Sub

    Public Sub Load_SR_Company_Zenlevo()
        ' SR_C is dated as well, since SR_C_ZenleVo holds it as SR_Company.
        SR_C.Ini_Date(Ye, Mo)
        SR_C_ZenleVo.Ini_Date(Ye, Mo)
        SR_C_ZenleVo.Load()
    End Sub

    Public Sub Load_SR_Company_Shanghai()
        SR_C.Ini_Date(Ye, Mo)
        SR_C_Shanghai.Ini_Date(Ye, Mo)
        SR_C_Shanghai.Load()
    End Sub

    Public Sub Load_SR_Companys()
        SR_S.Ini_Date(Ye, Mo)
        SR_S.Load()
    End Sub

    ''' <summary>
    ''' Only the variant is dated here, unlike the query path, which dates SR_S as well.
    ''' </summary>
    Public Sub Load_SR_Companys_Zenlevo()
        SR_S_ZenleVo.Ini_Date(Ye, Mo)
        SR_S_ZenleVo.Load()
    End Sub

    Public Sub Load_SR_Companys_Shanghai()
        SR_S_Shanghai.Ini_Date(Ye, Mo)
        SR_S_Shanghai.Load()
    End Sub

    ''' <summary>
    ''' The same search text is applied to both grids.
    ''' </summary>
    Private Sub btnfgMR_Locate_Click(sender As Object, e As EventArgs) Handles btnfgMR_Locate.Click
        C1_Common.CCommon.cfg_Search(fgMR, txtfgMR_Locate.Text)
        C1_Common.CCommon.cfg_Search(fgMrP, txtfgMR_Locate.Text)
    End Sub

    ''' <summary>
    ''' Applies every column toggle to the grids in one pass, passing each toggle's Pressed state to
    ''' cfg_Hide_Columns. The column lists match those in the individual toggle handlers, so changes
    ''' must be made in both places.
    ''' </summary>
    Sub ShowCol()
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "客户集团", Me.rbShowCustomer.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "CF_ID", Me.rbShowCF_ID.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "Item_ID", Me.rbShowItem_ID.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "Product_ID", Me.rbShowProduct_ID.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "PS_ID", Me.rbShowPS_ID.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "编码", Me.rbShowAbb.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "客户图号", Me.rbShowPartNo.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "版本", Me.rbShowVer.Pressed)

        ' Customer, project and row-number toggles act only on the product grid.
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "客户", Me.rbShowCF.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "项目", Me.rbShowProgram.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "No", Me.rbShowNO.Pressed)

        ' The stock in/out group is applied to both grids with the same column list.
        Dim strcols As String = "上月结余,上月结余金额,公司出库,配套入库,客户退件给公司,外库退件给公司,本月入库小计,本月入库金额,配套出库,备品出库,提取客户退件,客户提取小计,客户提取金额,零售出库,组装分拆,其它入库,其它出库,结余客户退件,本月结余,合格结余,不合格结余,在途,库存金额"
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, strcols, Me.rbShowIO.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, strcols, Me.rbShowIO.Pressed)
        strcols = "结算上月结余,结算本月入库,结算数量,含税单价,不含税单价,结算金额,其它发票,结算金额小计,结算本月结余,结余金额"
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, strcols, Me.rbShowInvoice.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, strcols, Me.rbShowInvoice.Pressed)
        ' The payment columns are applied to the summary grid only.
        strcols = "应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余"
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, strcols, Me.rbShowPay.Pressed)
        ' The summary grid's cumulative list also has 累计回款 and 累计三包, which the product grid's list
        ' lacks.
        strcols = "累计入库,累计入库金额,累计出库,累计出库金额,累计结算数量,累计结算金额,累计回款,累计三包"
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, strcols, Me.rbShowCum.Pressed)
        strcols = "累计入库,累计入库金额,累计出库,累计出库金额,累计结算数量,累计结算金额"
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, strcols, Me.rbShowCum.Pressed)
    End Sub

    Private Sub rbShowCustomer_Click(sender As Object, e As EventArgs) Handles rbShowCustomer.Click
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "客户集团", Me.rbShowCustomer.Pressed)
    End Sub

    Private Sub rbShowCF_ID_Click(sender As Object, e As EventArgs) Handles rbShowCF_ID.Click
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "CF_ID", Me.rbShowCF_ID.Pressed)
    End Sub

    Private Sub rbShowItem_ID_Click(sender As Object, e As EventArgs) Handles rbShowItem_ID.Click
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "Item_ID", Me.rbShowItem_ID.Pressed)
    End Sub

    Private Sub rbShowProduct_ID_Click(sender As Object, e As EventArgs) Handles rbShowProduct_ID.Click
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "Product_ID", Me.rbShowProduct_ID.Pressed)
    End Sub

    Private Sub rbShowPS_ID_Click(sender As Object, e As EventArgs) Handles rbShowPS_ID.Click
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "PS_ID", Me.rbShowPS_ID.Pressed)
    End Sub

    Private Sub rbShowAbb_Click(sender As Object, e As EventArgs) Handles rbShowAbb.Click
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "编码", Me.rbShowAbb.Pressed)
    End Sub

    Private Sub rbShowPartNo_Click(sender As Object, e As EventArgs) Handles rbShowPartNo.Click
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "客户图号", Me.rbShowPartNo.Pressed)
    End Sub

    Private Sub rbShowVer_Click(sender As Object, e As EventArgs) Handles rbShowVer.Click
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "版本", Me.rbShowVer.Pressed)
    End Sub

    Private Sub rbShowCF_Click(sender As Object, e As EventArgs) Handles rbShowCF.Click
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "客户", Me.rbShowCF.Pressed)
    End Sub

    Private Sub rbShowProgram_Click(sender As Object, e As EventArgs) Handles rbShowProgram.Click
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "项目", Me.rbShowProgram.Pressed)
    End Sub

    Private Sub rbShowNO_Click(sender As Object, e As EventArgs) Handles rbShowNO.Click
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "No", Me.rbShowNO.Pressed)
    End Sub

    ''' <summary>
    ''' Resets five product-grid toggles to not pressed and applies them; the 客户图号, 版本, 客户 and PS_ID
    ''' toggles are left as they are.
    ''' </summary>
    Private Sub rbHideProCols_Click(sender As Object, e As EventArgs) Handles rbHideProCols.Click
        Me.rbShowProgram.Pressed = False
        Me.rbShowNO.Pressed = False
        Me.rbShowAbb.Pressed = False
        Me.rbShowItem_ID.Pressed = False
        Me.rbShowProduct_ID.Pressed = False
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "项目", Me.rbShowProgram.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "编码", Me.rbShowAbb.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "No", Me.rbShowNO.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "Product_ID", Me.rbShowProduct_ID.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, "Item_ID", Me.rbShowItem_ID.Pressed)
    End Sub

    ''' <summary>
    ''' Must use the same column list as the stock group in ShowCol.
    ''' </summary>
    Private Sub rbShowIO_Click(sender As Object, e As EventArgs) Handles rbShowIO.Click
        Dim strcols As String = "上月结余,上月结余金额,公司出库,配套入库,客户退件给公司,外库退件给公司,本月入库小计,本月入库金额,配套出库,备品出库,提取客户退件,客户提取小计,客户提取金额,零售出库,组装分拆,其它入库,其它出库,结余客户退件,本月结余,合格结余,不合格结余,在途,库存金额"
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, strcols, Me.rbShowIO.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, strcols, Me.rbShowIO.Pressed)
    End Sub

    Private Sub rbShowInvoice_Click(sender As Object, e As EventArgs) Handles rbShowInvoice.Click
        Dim strcols As String = "结算上月结余,结算本月入库,结算数量,含税单价,不含税单价,结算金额,其它发票,结算金额小计,结算本月结余,结余金额"
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, strcols, Me.rbShowInvoice.Pressed)
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, strcols, Me.rbShowInvoice.Pressed)
    End Sub

    Private Sub rbShowPay_Click(sender As Object, e As EventArgs) Handles rbShowPay.Click
        Dim strcols As String = "应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余"
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, strcols, Me.rbShowPay.Pressed)
    End Sub

    Private Sub rbShowCum_Click(sender As Object, e As EventArgs) Handles rbShowCum.Click
        Dim strcols As String = "累计入库,累计入库金额,累计出库,累计出库金额,累计结算数量,累计结算金额,累计回款,累计三包"
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, strcols, Me.rbShowCum.Pressed)
        strcols = "累计入库,累计入库金额,累计出库,累计出库金额,累计结算数量,累计结算金额"
        C1_Common.CCommon.cfg_Hide_Columns(fgMrP, strcols, Me.rbShowCum.Pressed)
    End Sub

    ''' <summary>
    ''' Rows leaving the selection get their Frozen style back by parity, even rows Frozen and odd
    ''' rows FrozenAlternative, and newly selected rows get the Search style; fixed header rows are
    ''' skipped, with CF_ID and 客户 as the column arguments.
    ''' </summary>
    Private Sub fgMR_AfterSelChange(sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgMR.AfterSelChange
        For i As Integer = e.OldRange.TopRow To e.OldRange.BottomRow
            If i >= Me.fgMR.Rows.Fixed Then
                If i Mod 2 = 0 Then
                    C1_Common.CCommon.cfg_Set_Cells_Style(Me.fgMR, i, "Frozen", "CF_ID", "客户")
                Else
                    C1_Common.CCommon.cfg_Set_Cells_Style(Me.fgMR, i, "FrozenAlternative", "CF_ID", "客户")
                End If
            End If
        Next
        ' A selection of rows 5–7 gives each of those three rows the Search style.
        For i As Integer = e.NewRange.TopRow To e.NewRange.BottomRow
            If i >= Me.fgMR.Rows.Fixed Then
                C1_Common.CCommon.cfg_Set_Cells_Style(Me.fgMR, i, "Search", "CF_ID", "客户")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same restyling as fgMR_AfterSelChange, on the product grid with PS_ID and 客户图号 as the column
    ''' arguments.
    ''' </summary>
    Private Sub fgMrP_AfterSelChange(sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgMrP.AfterSelChange
        For i As Integer = e.OldRange.TopRow To e.OldRange.BottomRow
            If i >= Me.fgMrP.Rows.Fixed Then
                If i Mod 2 = 0 Then
                    C1_Common.CCommon.cfg_Set_Cells_Style(Me.fgMrP, i, "Frozen", "PS_ID", "客户图号")
                Else
                    C1_Common.CCommon.cfg_Set_Cells_Style(Me.fgMrP, i, "FrozenAlternative", "PS_ID", "客户图号")
                End If
            End If
        Next
        For i As Integer = e.NewRange.TopRow To e.NewRange.BottomRow
            If i >= Me.fgMrP.Rows.Fixed Then
                C1_Common.CCommon.cfg_Set_Cells_Style(Me.fgMrP, i, "Search", "PS_ID", "客户图号")
            End If
        Next
    End Sub

    Private Sub rbCheckReportWithDetailSum_Click(sender As Object, e As EventArgs) Handles rbCheckReportWithDetailSum.Click
        Select Case SaleReport
            Case ERP.t_Sale_Report.SaleReportType.SR2016_AW
                SR_AW.CheckReportWithDetailSum()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_AWS
                SR_AWS.CheckReportWithDetailSum()
            ' The case list covers every report type that Cal_And_Show_* can set, including the
            ' ZenleVo and Shanghai subtypes.
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Company
                SR_C.CheckReportWithDetailSum()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Company_ZenleVo
                SR_C_ZenleVo.CheckReportWithDetailSum()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Company_Shanghai
                SR_C_Shanghai.CheckReportWithDetailSum()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Companys
                SR_S.CheckReportWithDetailSum()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Companys_ZenleVo
                SR_S_ZenleVo.CheckReportWithDetailSum()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Companys_Shanghai
                SR_S_Shanghai.CheckReportWithDetailSum()
        End Select

    End Sub

    ''' <summary>
    ''' Stops the running detail check on the same object that rbCheckReportWithDetailSum_Click
    ''' would have started it on.
    ''' </summary>
    Private Sub rbCheckReportWithDetailSumStop_Click(sender As Object, e As EventArgs) Handles rbCheckReportWithDetailSumStop.Click
        Select Case SaleReport
            Case ERP.t_Sale_Report.SaleReportType.SR2016_AW
                SR_AW.CheckReportWithDetailSum_Stop()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_AWS
                SR_AWS.CheckReportWithDetailSum_Stop()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Company
                SR_C.CheckReportWithDetailSum_Stop()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Company_ZenleVo
                SR_C_ZenleVo.CheckReportWithDetailSum_Stop()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Company_Shanghai
                SR_C_Shanghai.CheckReportWithDetailSum_Stop()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Companys
                SR_S.CheckReportWithDetailSum_Stop()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Companys_ZenleVo
                SR_S_ZenleVo.CheckReportWithDetailSum_Stop()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_Companys_Shanghai
                SR_S_Shanghai.CheckReportWithDetailSum_Stop()
        End Select
    End Sub

    ''' <summary>
    ''' The customer check runs only once fgMR has been bound.
    ''' </summary>
    Private Sub rbCheck_Click(sender As Object, e As EventArgs) Handles rbCheck_CF.Click

        If Me.fgMR.DataSource Is Nothing Then
            Exit Sub
        End If

        SimpleCheck_CF(Me.fgMR)

    End Sub

    ''' <summary>
    ''' The product grid is checked without the binding test that the customer check has.
    ''' </summary>
    Private Sub rbCheck_PS_Click(sender As Object, e As EventArgs) Handles rbCheck_PS.Click
        SimpleCheck_CF(Me.fgMrP)
    End Sub

    ''' <summary>
    ''' Runs the four balance checks on each data row. A row is skipped only when it has no CF_ID
    ''' (DBNull or 0) and its 本月结余 is not numeric, so a row without a customer is still checked when
    ''' its balance is numeric.
    ''' </summary>
    Public Shared Sub SimpleCheck_CF(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid)
        For i As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            ' OrElse stops at the DBNull test, so a null CF_ID is never compared with 0.
            If (IsDBNull(fg(i, "Cf_ID")) OrElse fg(i, "CF_ID") = 0) And Not IsNumeric(fg(i, "本月结余")) Then
            Else

                Dim xCF_Id As Integer = DataControl.DC.Isnull(fg(i, "CF_ID"), 0)
                ' Processes pending window messages once per row, so the form keeps repainting
                ' during a long check.
                System.Windows.Forms.Application.DoEvents()
                Dim SumItems As New List(Of String)
                Dim SumItemSign As New List(Of Integer)
                Dim CheckItem As String
                ' Stock balance: 本月结余 = 上月结余 + 本月入库小计 + 其它入库 − 客户提取小计 − 零售出库 − 组装分拆 − 其它出库.
                ' Example: 100 + 50 + 0 − 30 − 0 − 0 − 0 = 120; a cell showing 118 gives Diff −2.
                CheckItem = "本月结余"
                SumItems = New List(Of String)
                SumItemSign = New List(Of Integer)
                SumItems.Add("上月结余") : SumItemSign.Add(1)
                SumItems.Add("本月入库小计") : SumItemSign.Add(1)
                SumItems.Add("其它入库") : SumItemSign.Add(1)
                SumItems.Add("客户提取小计") : SumItemSign.Add(-1)
                SumItems.Add("零售出库") : SumItemSign.Add(-1)
                SumItems.Add("组装分拆") : SumItemSign.Add(-1)
                SumItems.Add("其它出库") : SumItemSign.Add(-1)
                Simple_Check_Sum(fg, i, CheckItem, SumItems, SumItemSign)
                ' Settlement quantity: 结算本月结余 = 结算上月结余 + 结算本月入库 − 结算数量 + 销售调整数量.
                CheckItem = "结算本月结余"
                SumItems = New List(Of String)
                SumItemSign = New List(Of Integer)
                SumItems.Add("结算上月结余") : SumItemSign.Add(1)
                SumItems.Add("结算本月入库") : SumItemSign.Add(1)
                SumItems.Add("结算数量") : SumItemSign.Add(-1)
                SumItems.Add("销售调整数量") : SumItemSign.Add(1)
                Simple_Check_Sum(fg, i, CheckItem, SumItems, SumItemSign)
                ' Amount balance: 结余金额 = 结算上月结余金额 + 客户提取金额 − 结算金额 + 结算价差金额 + 销售调整金额.
                CheckItem = "结余金额"
                SumItems = New List(Of String)
                SumItemSign = New List(Of Integer)
                SumItems.Add("结算上月结余金额") : SumItemSign.Add(1)
                SumItems.Add("客户提取金额") : SumItemSign.Add(1)
                SumItems.Add("结算金额") : SumItemSign.Add(-1)
                SumItems.Add("结算价差金额") : SumItemSign.Add(1)
                SumItems.Add("销售调整金额") : SumItemSign.Add(1)
                Simple_Check_Sum(fg, i, CheckItem, SumItems, SumItemSign)
                ' Receivables: 应收款本月结余 = 应收款上月结余 + 本月票额 − 回款小计 + 三包罚款.
                CheckItem = "应收款本月结余"
                SumItems = New List(Of String)
                SumItemSign = New List(Of Integer)
                SumItems.Add("应收款上月结余") : SumItemSign.Add(1)
                SumItems.Add("本月票额") : SumItemSign.Add(1)
                SumItems.Add("回款小计") : SumItemSign.Add(-1)
                SumItems.Add("三包罚款") : SumItemSign.Add(1)
                Simple_Check_Sum(fg, i, CheckItem, SumItems, SumItemSign)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks one row: each detail value is multiplied by its +1 or −1 sign and summed, with nulls
    ''' counted as 0. A difference of 1 or more from CheckCol colours that cell by size and
    ''' direction and attaches a note giving the formula and the values. DetailCols and DetailOp
    ''' must have the same length and order.
    ''' </summary>
    Public Shared Sub Simple_Check_Sum(ByVal f As C1.Win.C1FlexGrid.C1FlexGrid, ByVal Ri As Integer, ByVal CheckCol As String, ByVal DetailCols As List(Of String), ByVal DetailOp As List(Of Integer))
        Dim SumValue As Decimal = 0
        Dim Formula As String
        Dim Values As String
        For i As Integer = 0 To DetailCols.Count - 1
            Dim col As String = DetailCols(i)
            Dim op As Integer = DetailOp(i)
            SumValue = SumValue + DataControl.DC.Isnull(f(Ri, col), 0) * op
        Next
        Formula = CheckCol + "="
        Values = ""
        ' Differences under 1 in absolute value are accepted as matches, so a gap of 0.6 leaves
        ' the cell unmarked.
        If Not (Math.Abs(DataControl.DC.Isnull(f(Ri, CheckCol), 0) - SumValue) < 1) Then
            Dim Diff As Decimal = DataControl.DC.Isnull(f(Ri, CheckCol), 0) - SumValue
            Dim Note As CellNotesVB.CellNote
            ' Builds the formula text from the column names; a leading plus sign is dropped, while
            ' a leading minus is kept.
            For i As Integer = 0 To DetailCols.Count - 1
                Dim col As String = DetailCols(i)
                Dim sign As String
                If DetailOp(i) > 0 Then
                    sign = "+"
                Else
                    sign = "-"
                End If
                If i = 0 Then
                    If sign = "+" Then
                        sign = ""
                    End If
                    Formula = Formula + sign + col
                Else
                    Formula = Formula + sign + col
                End If
            Next
            ' Builds the same expression from the row's values, each passed through FormatDot2.
            For i As Integer = 0 To DetailCols.Count - 1
                Dim col As String = DetailCols(i)
                Dim sign As String
                If DetailOp(i) > 0 Then
                    sign = "+"
                Else
                    sign = "-"
                End If
                If i = 0 Then
                    If sign = "+" Then
                        sign = ""
                    End If
                    Values = sign & DataControl.DC.FormatDot2(DataControl.DC.Isnull(f(Ri, col), 0))
                Else
                    Values = Values + sign & DataControl.DC.FormatDot2(DataControl.DC.Isnull(f(Ri, col), 0))
                End If
            Next
            ' The values line ends with the computed sum, the cell's value and the difference Diff
            ' = cell − sum.
            Values = Values + "=" & DataControl.DC.FormatDot2(SumValue) & " <> " & DataControl.DC.FormatDot2(DataControl.DC.Isnull(f(Ri, CheckCol), 0)) & " 差额:" & DataControl.DC.FormatDot2(Diff)
            ' A positive Diff (cell above the sum) takes the _P styles, and a zero or negative
            ' Diff takes the plain ones. The bands are ≤10, ≤100, ≤1000, <10000 and >10000; Diff
            ' 2.5 maps to DetailNotMatchMinor_P, Diff −250 to DetailNotMatch2, and a difference of
            ' exactly 10000 matches no band and keeps its current style.
            If Diff > 0 Then
                If Math.Abs(Diff) <= 10 Then
                    C1_Common.CCommon.cfg_Set_Cells_Style(f, Ri, "DetailNotMatchMinor_P", CheckCol)
                ElseIf Math.Abs(Diff) <= 100 Then
                    C1_Common.CCommon.cfg_Set_Cells_Style(f, Ri, "DetailNotMatch_P", CheckCol)
                ElseIf Math.Abs(Diff) <= 1000 Then
                    C1_Common.CCommon.cfg_Set_Cells_Style(f, Ri, "DetailNotMatch2_P", CheckCol)
                ElseIf Math.Abs(Diff) < 10000 Then
                    C1_Common.CCommon.cfg_Set_Cells_Style(f, Ri, "DetailNotMatch3_P", CheckCol)
                ElseIf Math.Abs(Diff) > 10000 Then
                    C1_Common.CCommon.cfg_Set_Cells_Style(f, Ri, "DetailNotMatchMajor_P", CheckCol)
                End If
            Else
                If Math.Abs(Diff) <= 10 Then
                    C1_Common.CCommon.cfg_Set_Cells_Style(f, Ri, "DetailNotMatchMinor", CheckCol)
                ElseIf Math.Abs(Diff) <= 100 Then
                    C1_Common.CCommon.cfg_Set_Cells_Style(f, Ri, "DetailNotMatch", CheckCol)
                ElseIf Math.Abs(Diff) <= 1000 Then
                    C1_Common.CCommon.cfg_Set_Cells_Style(f, Ri, "DetailNotMatch2", CheckCol)
                ElseIf Math.Abs(Diff) < 10000 Then
                    C1_Common.CCommon.cfg_Set_Cells_Style(f, Ri, "DetailNotMatch3", CheckCol)
                ElseIf Math.Abs(Diff) > 10000 Then
                    C1_Common.CCommon.cfg_Set_Cells_Style(f, Ri, "DetailNotMatchMajor", CheckCol)
                End If
            End If
            ' The note is stored as the cell's user data, with the formula on the first line and
            ' the values on the second.
            Note = New CellNotesVB.CellNote(Formula + vbCrLf + Values)
            f.SetUserData(Ri, CheckCol, Note)
        End If
    End Sub

    ''' <summary>
    ''' Each grid's selection change writes that grid's selection sum to the shared lblSum, so the
    ''' last grid touched sets the text.
    ''' </summary>
    Private Sub fgDetail_SelChange(sender As Object, e As EventArgs) Handles fgDetail.SelChange
        lblSum.Text = C1_Common.CCommon.CFG_SelectedCell_Sum_String(fgDetail)
    End Sub

    ''' <summary>
    ''' Enter in the search box runs the same search as the locate button; the handler does not use
    ''' its sender or event arguments.
    ''' </summary>
    Private Sub txtfgMR_Locate_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtfgMR_Locate.KeyPress
        If e.KeyChar = Chr(13) Then
            btnfgMR_Locate_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Opens the product detail form for the CF_ID and PS_ID of fgMrP's current row, building it on
    ''' a freshly created base report.
    ''' </summary>
    Private Sub rbMR_ByProduct_Click(sender As Object, e As EventArgs) Handles rbMR_ByProduct.Click
        Dim iCF_ID As Integer = C1_Common.CCommon.Get_Current_Row_ID(Me.fgMrP, "CF_ID")
        Dim iPS_ID As Integer = C1_Common.CCommon.Get_Current_Row_ID(Me.fgMrP, "PS_ID")
        Select Case SaleReport
            Case ERP.t_Sale_Report.SaleReportType.SR2016_AW, _
                 ERP.t_Sale_Report.SaleReportType.SR2016_Company, _
                 ERP.t_Sale_Report.SaleReportType.SR2016_Company_ZenleVo, _
                 ERP.t_Sale_Report.SaleReportType.SR2016_Company_Shanghai
                ' Ini_SR_Company replaces SR_C and its ZenleVo and Shanghai companions with new
                ' objects built from the current iBu, Ye and Mo. The new SR_C is what
                ' frmSR_Product receives. SR2016_AW also takes this branch.
                Ini_SR_Company()

                Dim f As New frmSR_Product(SR_C, iCF_ID, iPS_ID)
                f.Show()
            Case ERP.t_Sale_Report.SaleReportType.SR2016_AWS, _
                 ERP.t_Sale_Report.SaleReportType.SR2016_Companys, _
                 ERP.t_Sale_Report.SaleReportType.SR2016_Companys_ZenleVo, _
                 ERP.t_Sale_Report.SaleReportType.SR2016_Companys_Shanghai
                ' Only SR_S is rebuilt here; SR_S_ZenleVo and SR_S_Shanghai keep the SR_S they
                ' received earlier. SR2016_AWS also takes this branch, and the form caption is
                ' overwritten by Ini_SR_Companys.
                Ini_SR_Companys()

                Dim f As New frmSR_Product(SR_S, iCF_ID, iPS_ID)
                f.Show()
        End Select
    End Sub

    Private Sub fgMR_SelChange(sender As Object, e As EventArgs) Handles fgMR.SelChange
        lblSum.Text = C1_Common.CCommon.CFG_SelectedCell_Sum_String(fgMR)
    End Sub

    Private Sub fgMrP_SelChange(sender As Object, e As EventArgs) Handles fgMrP.SelChange
        lblSum.Text = C1_Common.CCommon.CFG_SelectedCell_Sum_String(fgMrP)
    End Sub

#End Region


End Class
