' Hosts the monthly sales report for one business unit or warehouse and routes every action to the
' report object that matches the current report type. The caller sets the book with Ini_Book and
' the month with Ini_Date, then calls IniType. IniType builds the report objects for that type,
' and all of them share the same fgMR, fgMrP and fgDetail grids and status controls. Each query
' clears the grids and calls one Cal_And_Show method. That method loads or computes the report,
' gives grid event handling to the active object, and rewrites SaleReport to the view it showed.
' Export, balance check, load and currency methods then dispatch on that SaleReport value.
Imports ERP
Imports DataControl

Public Class ucSaleReport

    ''' <summary>
    ''' Ye starts at the current year and Mo at a fixed month. Ini_Date replaces both, and each
    ''' report object receives the pair that holds when it is built or when a query passes it on
    ''' through Ini_Date.
    ''' </summary>
    Private Ye As Integer = Year(Today) '获得当前年
    Private Mo As Integer = 7

    ''' <summary>
    ''' Wa and AW go to the warehouse report objects in Ini_SR_AW and Ini_SR_AWS. Ini_SR_AWS also
    ''' takes its account book list from Wa.
    ''' </summary>
    Private Wa As WareHouse
    Private AW As t_AWarehouse    '分仓函数加入  2017年10月
    Private Root As TreeNode
    Private WExe As New WExe_SO  '在后台处理数据的窗体

    ''' <summary>
    ''' iBu starts as the global theBu and is replaced by the book's unit in Ini_Book. The Bus
    ''' initializers still read theBu, not iBu, when they build their unit lists.
    ''' </summary>
    Private iBu As Bu = theBu              '当前业务员所属
    Private iBook As Ac_Book
    ''' <summary>
    ''' SaleReport decides which report object each query, check, export and load call goes to. The
    ''' Cal_And_Show methods overwrite it, so after a query it names the view that was actually
    ''' shown.
    ''' </summary>
    Private SaleReport As t_Sale_Report.SaleReportType = t_Sale_Report.SaleReportType.BU_Warehouse

    ''' <summary>
    ''' All report objects are bound to the same three grids. After_Set_SR_Type creates only those
    ''' for the group SaleReport belongs to, so the others stay Nothing.
    ''' </summary>
    Private WithEvents SR_AW As SaleReport2018_AW   '分仓表单加入  2017年10月
    Private WithEvents SR_AWS As SaleReport2018_AW_Bus   '分仓加入业务员  2018年5月

    Private WithEvents SR_C As SaleReport2018_Company
    Private WithEvents SR_S As SaleReport2018_Companys
    Private WithEvents SR_C_ZenleVo As SaleReport2018_Company_ZenleVo
    Private WithEvents SR_S_ZenleVo As SaleReport2018_Companys_Zenlevo
    Private WithEvents SR_C_Shanghai As SaleReport2018_Company_Shanghai
    Private WithEvents SR_S_Shanghai As SaleReport2018_Companys_Shanghai
    ''' <summary>
    ''' Outer_SC is a company report passed in by the rbQuery methods. The currencies of each report
    ''' shown here are merged into its CurrencyList.
    ''' </summary>
    Private Outer_SC As SaleReport2018_Company


    Public Sub New()
        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        '界面初始化
        Me.tssRole.Text = theRole.Department.Name & "." & theRole.HR_Name
        Me.tssCompany.Text = RALDATEC.ChineseName
        Me.tssServer.Text = ""
        Me.lblSum.Text = ""
        Me.tssCompareShowInfo.Text = ""

        Me.fgMR.Enabled = False     '没有Load时，不能选行。以便锁定行高。
        Me.fgMrP.Enabled = False    '没有Load时，不能选行。以便锁定行高。

        ' Gives each grid three placeholder rows before any data is bound, so the locked row
        ' heights have rows to show.
        Me.fgMR.Rows.Count = 3
        Me.fgMrP.Rows.Count = 3

    End Sub


    ''' <summary>
    ''' Call this after Ini_Book and Ini_Date. The initializers copy iBu, iBook, Ye and Mo into the
    ''' new objects at this point. Later date changes reach them only through the Ini_Date calls in
    ''' the query and load methods, and later unit changes do not reach them at all.
    ''' </summary>
    Public Sub IniType(ByVal rt As t_Sale_Report.SaleReportType)
        Me.SaleReport = rt
        Call After_Set_SR_Type()
    End Sub
    ''' <summary>
    ''' All three Bu types share one initializer that builds the plain, ZenleVo and Shanghai company
    ''' objects together. Later switching between those views therefore needs no rebuild, only a
    ''' change of which object holds the grid handlers.
    ''' </summary>
    Public Sub After_Set_SR_Type()
        Select Case Me.SaleReport
            Case t_Sale_Report.SaleReportType.BU_Warehouse
                Call Ini_SR_AW()        '加入分仓函数
            Case t_Sale_Report.SaleReportType.BU_Warehouse_Businesser
                Call Ini_SR_AWS()       '加入分仓函数,加入业务员
            Case t_Sale_Report.SaleReportType.Bu,
                 t_Sale_Report.SaleReportType.Bu_ZenleVo_Account,
                 t_Sale_Report.SaleReportType.Bu_Shanghai_Account
                '统计表单的初始化
                Call Ini_SR_Company()

            ' SR_S must exist before the ZenleVo and Shanghai objects, which take it as SRS_Company.
            ' All three are built for any of the three Bus types. Me.Text ends up as set by the
            ' last one.
            Case t_Sale_Report.SaleReportType.Bus,
                t_Sale_Report.SaleReportType.Bus_ZenleVo_Account,
                t_Sale_Report.SaleReportType.Bus_Shanghai_Account
                '统计表单的初始化 
                Call Ini_SR_Companys()
                '瑞安结算独立出的三个统计报表
                Call Ini_SR_Companys_Zenlevo()
                Call Ini_SR_Companys_Shanghai()

        End Select
    End Sub


    '实例化分仓报表  2017年10月
    Public Sub Ini_SR_AW()
        ' Data goes in through Ini_Data before Ini_Control binds the grids. The title reads
        ' AW.f_AW_Name and iBook.Bu.Name, so AW and iBook must already be set when this runs.
        Me.SR_AW = New SaleReport2018_AW
        Me.SR_AW.Ini_Data(Wa, AW, iBu, iBook, Ye, Mo)
        Me.SR_AW.Ini_Control(Me.fgMR, Me.fgMrP, Me.fgDetail, tssCompareShowInfo, Me.PanelDetailDes, txtColDes)
        AddHandler Me.SR_AW.SR_Shown, AddressOf SR_Shown
        Me.Text = "销售报表 - " & AW.f_AW_Name & " - (" & iBook.Bu.Name & ")"
    End Sub

    ''' <summary>
    ''' Handles the SR_Shown event of every report object by forwarding to ShowCol, which the
    ''' rbQuery methods also call directly after a query.
    ''' </summary>
    Public Sub SR_Shown()
        Me.ShowCol()
    End Sub

    '实例化分仓报表  2018年3月
    Public Sub Ini_SR_AWS()
        ' Unlike Ini_SR_AW, this assigns the object's properties one by one. Its books come from
        ' the warehouse, not from iBook.
        Me.SR_AWS = New SaleReport2018_AW_Bus
        Me.SR_AWS.Ini_Control(Me.fgMR, Me.fgMrP, Me.fgDetail, tssCompareShowInfo, Me.PanelDetailDes, txtColDes)
        AddHandler Me.SR_AWS.SR_Shown, AddressOf SR_Shown
        Me.SR_AWS.Warehouse = Me.Wa
        Me.SR_AWS.AWarehouse = Me.AW
        Me.SR_AWS.theBu = iBu

        Me.SR_AWS.Ac_Books = Wa.Get_Warehouse_Ac_Books
        ' With no books, Ac_Book is left unset, because indexing an empty list would throw.
        If Me.SR_AWS.Ac_Books.Count >= 1 Then
            Me.SR_AWS.Ac_Book = SR_AWS.Ac_Books(0)
        End If

        Me.SR_AWS.Ye = Me.Ye
        Me.SR_AWS.Mo = Me.Mo
        ' Removes duplicate units across the books. For example, books of units A, A and B give
        ' BuList {A, B}, and the title joins their Name values through LinkUpString.
        Dim NewBuList As New List(Of Bu)
        ' The loop variable iBook hides the field of the same name, and the field is not changed
        ' here.
        For Each iBook As Ac_Book In Me.SR_AWS.Ac_Books
            If Not NewBuList.Contains(iBook.Bu) Then
                NewBuList.Add(iBook.Bu)
            End If
        Next

        Me.SR_AWS.BuList = NewBuList

        Me.Text = "销售报表 - " & AW.f_AW_Name & " - (" & LinkUpString(Me.SR_AWS.BuList, "Name") & ")"

    End Sub


    ''' <summary>
    ''' SR_C is built first because the ZenleVo and Shanghai objects hold it as SR_Company. All
    ''' three get the same grids and month. Each calls Remove_Fg_Handle at once, so none keeps grid
    ''' handlers until a Cal_And_Show method calls Set_Fg_Handle on the one it shows.
    ''' </summary>
    Public Sub Ini_SR_Company()
        '生成 SR_C
        Me.SR_C = New SaleReport2018_Company

        Me.SR_C.theBu = iBu
        Me.SR_C.fgReport = Me.fgMR
        Me.SR_C.fgReport_CF = Me.fgMrP
        Me.SR_C.fgDetail = Me.fgDetail
        Me.SR_C.ShowCellInfoLabel = Me.tssCompareShowInfo
        Me.SR_C.txtColDes = Me.txtColDes
        Me.SR_C.PanelDetailDes = Me.PanelDetailDes
        Me.SR_C.Remove_Fg_Handle()
        Me.SR_C.Ye = Me.Ye
        Me.SR_C.Mo = Me.Mo
        AddHandler Me.SR_C.SR_Shown, AddressOf SR_Shown

        ' The title comes from iBu, the unit of the book given to Ini_Book. The two settlement
        ' objects built below do not change it.
        Me.Text = "销售报表 - " & iBu.Company.ChineseName & "." & iBu.CC.f_CC_Name


        '生成 SR_C_ZenleVo
        Me.SR_C_ZenleVo = New SaleReport2018_Company_ZenleVo

        Me.SR_C_ZenleVo.SR_Company = Me.SR_C

        Me.SR_C_ZenleVo.theBu = iBu
        Me.SR_C_ZenleVo.fgReport = Me.fgMR
        Me.SR_C_ZenleVo.fgReport_CF = Me.fgMrP
        Me.SR_C_ZenleVo.fgDetail = Me.fgDetail
        Me.SR_C_ZenleVo.ShowCellInfoLabel = Me.tssCompareShowInfo
        Me.SR_C_ZenleVo.txtColDes = Me.txtColDes
        Me.SR_C_ZenleVo.PanelDetailDes = Me.PanelDetailDes
        Me.SR_C_ZenleVo.Remove_Fg_Handle()
        Me.SR_C_ZenleVo.Ye = Me.Ye
        Me.SR_C_ZenleVo.Mo = Me.Mo
        AddHandler Me.SR_C_ZenleVo.SR_Shown, AddressOf SR_Shown


        '生成 SR_C_Shanghai
        Me.SR_C_Shanghai = New SaleReport2018_Company_Shanghai

        Me.SR_C_Shanghai.SR_Company = Me.SR_C

        Me.SR_C_Shanghai.theBu = iBu
        Me.SR_C_Shanghai.fgReport = Me.fgMR
        Me.SR_C_Shanghai.fgReport_CF = Me.fgMrP
        Me.SR_C_Shanghai.fgDetail = Me.fgDetail
        Me.SR_C_Shanghai.ShowCellInfoLabel = Me.tssCompareShowInfo
        Me.SR_C_Shanghai.txtColDes = Me.txtColDes
        Me.SR_C_Shanghai.PanelDetailDes = Me.PanelDetailDes
        Me.SR_C_Shanghai.Remove_Fg_Handle()
        Me.SR_C_Shanghai.Ye = Me.Ye
        Me.SR_C_Shanghai.Mo = Me.Mo
        AddHandler Me.SR_C_Shanghai.SR_Shown, AddressOf SR_Shown
    End Sub

    ''' <summary>
    ''' Builds SR_S for the multi-unit report. It takes theBu's unit list and a title that names
    ''' every unit in the list, joined with "+".
    ''' </summary>
    Public Sub Ini_SR_Companys()
        '生成SR_S
        Me.SR_S = New SaleReport2018_Companys

        Me.SR_S.theBu = iBu

        ' Company_Text starts from iBu but is overwritten by whichever branch below matches theBu.
        ' For 苏州新业务1部, the list is [theBu, the paired unit], and the title is both
        ' "Company.Center" names joined by "+".
        Dim Company_Text As String = iBu.Company.ChineseName & "." & iBu.CC.f_CC_Name

        Dim NewBuList As New List(Of Bu)

        ' The list is built from theBu, not iBu, so Ini_Book does not change it. 苏州新业务1部 and
        ' RALDATECPoudre_业务 always report together, each pulling in the other. The three checks
        ' are exclusive, so the list holds one or two units.
        If theBu.ID = en_Bu.苏州新业务1部 Then
            NewBuList.Add(theBu)
            Dim theSHBpoudre As Bu = RALDATEC.GetBu(en_Bu.RALDATECPoudre_业务)
            NewBuList.Add(theSHBpoudre)
            Company_Text = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name & "+" & theSHBpoudre.Company.ChineseName & "." & theSHBpoudre.CC.f_CC_Name
        End If

        If theBu.ID = en_Bu.RALDATECPoudre_业务 Then
            NewBuList.Add(theBu)
            Dim theSZXYWS1 As Bu = RALDATEC.GetBu(en_Bu.苏州新业务1部)
            NewBuList.Add(RALDATEC.GetBu(en_Bu.苏州新业务1部))
            Company_Text = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name & "+" & theSZXYWS1.Company.ChineseName & "." & theSZXYWS1.CC.f_CC_Name
        End If

        If Not DC.Equals_Any(theBu.ID, en_Bu.RALDATECPoudre_业务, en_Bu.苏州新业务1部) Then      '非粉末或苏州新业务的业务员
            NewBuList.Add(theBu)
            Company_Text = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name
        End If

        ' The list is assigned before the grids and month. It is a fresh instance on each call, so
        ' rebuilding SR_S does not touch the lists held by the other Bus objects.
        Me.SR_S.BuList = NewBuList

        Me.SR_S.fgReport = Me.fgMR
        Me.SR_S.fgReport_CF = Me.fgMrP
        Me.SR_S.fgDetail = Me.fgDetail
        Me.SR_S.ShowCellInfoLabel = Me.tssCompareShowInfo
        Me.SR_S.txtColDes = Me.txtColDes
        Me.SR_S.PanelDetailDes = Me.PanelDetailDes
        Me.SR_S.Ye = Me.Ye
        Me.SR_S.Mo = Me.Mo
        AddHandler Me.SR_S.SR_Shown, AddressOf SR_Shown
        Me.Text = "销售报表 - " & Company_Text
    End Sub
    ''' <summary>
    ''' Repeats the unit list and title rules of Ini_SR_Companys with its own list instance. Its
    ''' SRS_Company link reads SR_S at this moment, so a later rebuild of SR_S does not reach this
    ''' object.
    ''' </summary>
    Public Sub Ini_SR_Companys_Zenlevo()
        Me.SR_S_ZenleVo = New SaleReport2018_Companys_Zenlevo

        Me.SR_S_ZenleVo.SRS_Company = Me.SR_S

        Me.SR_S_ZenleVo.theBu = iBu

        Dim Company_Text As String = iBu.Company.ChineseName & "." & iBu.CC.f_CC_Name

        Dim NewBuList As New List(Of Bu)

        If theBu.ID = en_Bu.苏州新业务1部 Then
            NewBuList.Add(theBu)
            Dim theSHBpoudre As Bu = RALDATEC.GetBu(en_Bu.RALDATECPoudre_业务)
            NewBuList.Add(theSHBpoudre)
            Company_Text = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name & "+" & theSHBpoudre.Company.ChineseName & "." & theSHBpoudre.CC.f_CC_Name
        End If

        If theBu.ID = en_Bu.RALDATECPoudre_业务 Then
            NewBuList.Add(theBu)
            Dim theSZXYWS1 As Bu = RALDATEC.GetBu(en_Bu.苏州新业务1部)
            NewBuList.Add(RALDATEC.GetBu(en_Bu.苏州新业务1部))
            Company_Text = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name & "+" & theSZXYWS1.Company.ChineseName & "." & theSZXYWS1.CC.f_CC_Name
        End If

        If Not DC.Equals_Any(theBu.ID, en_Bu.RALDATECPoudre_业务, en_Bu.苏州新业务1部) Then      '非粉末或苏州新业务的业务员
            NewBuList.Add(theBu)
            Company_Text = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name
        End If

        Me.SR_S_ZenleVo.BuList = NewBuList

        Me.SR_S_ZenleVo.fgReport = Me.fgMR
        Me.SR_S_ZenleVo.fgReport_CF = Me.fgMrP
        Me.SR_S_ZenleVo.fgDetail = Me.fgDetail
        Me.SR_S_ZenleVo.ShowCellInfoLabel = Me.tssCompareShowInfo
        Me.SR_S_ZenleVo.txtColDes = Me.txtColDes
        Me.SR_S_ZenleVo.PanelDetailDes = Me.PanelDetailDes
        Me.SR_S_ZenleVo.Ye = Me.Ye
        Me.SR_S_ZenleVo.Mo = Me.Mo
        AddHandler Me.SR_S_ZenleVo.SR_Shown, AddressOf SR_Shown

        ' Company_Text is worked out the same way here as in the other two Bus initializers, so
        ' the title is the same whichever of them runs last.
        Me.Text = "销售报表 - " & Company_Text
    End Sub
    ''' <summary>
    ''' Uses the same unit list and title rules as the ZenleVo initializer, and links to the SR_S
    ''' that exists at this moment through SRS_Company.
    ''' </summary>
    Public Sub Ini_SR_Companys_Shanghai()
        Me.SR_S_Shanghai = New SaleReport2018_Companys_Shanghai

        Me.SR_S_Shanghai.SRS_Company = Me.SR_S

        Me.SR_S_Shanghai.theBu = iBu

        Dim Company_Text As String = iBu.Company.ChineseName & "." & iBu.CC.f_CC_Name

        Dim NewBuList As New List(Of Bu)

        If theBu.ID = en_Bu.苏州新业务1部 Then
            NewBuList.Add(theBu)
            Dim theSHBpoudre As Bu = RALDATEC.GetBu(en_Bu.RALDATECPoudre_业务)
            NewBuList.Add(theSHBpoudre)
            Company_Text = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name & "+" & theSHBpoudre.Company.ChineseName & "." & theSHBpoudre.CC.f_CC_Name
        End If

        If theBu.ID = en_Bu.RALDATECPoudre_业务 Then
            NewBuList.Add(theBu)
            Dim theSZXYWS1 As Bu = RALDATEC.GetBu(en_Bu.苏州新业务1部)
            NewBuList.Add(RALDATEC.GetBu(en_Bu.苏州新业务1部))
            Company_Text = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name & "+" & theSZXYWS1.Company.ChineseName & "." & theSZXYWS1.CC.f_CC_Name
        End If

        If Not DC.Equals_Any(theBu.ID, en_Bu.RALDATECPoudre_业务, en_Bu.苏州新业务1部) Then      '非粉末或苏州新业务的业务员
            NewBuList.Add(theBu)
            Company_Text = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name
        End If

        Me.SR_S_Shanghai.BuList = NewBuList

        Me.SR_S_Shanghai.fgReport = Me.fgMR
        Me.SR_S_Shanghai.fgReport_CF = Me.fgMrP
        Me.SR_S_Shanghai.fgDetail = Me.fgDetail
        Me.SR_S_Shanghai.ShowCellInfoLabel = Me.tssCompareShowInfo
        Me.SR_S_Shanghai.txtColDes = Me.txtColDes
        Me.SR_S_Shanghai.PanelDetailDes = Me.PanelDetailDes
        Me.SR_S_Shanghai.Ye = Me.Ye
        Me.SR_S_Shanghai.Mo = Me.Mo
        AddHandler Me.SR_S_Shanghai.SR_Shown, AddressOf SR_Shown
        Me.Text = "销售报表 - " & Company_Text
    End Sub

    ''' <summary>
    ''' The unit always comes from the book, so iBu and iBook.Bu agree after this call until another
    ''' one replaces them.
    ''' </summary>
    Public Sub Ini_Book(ByVal _i As Ac_Book)
        Me.iBu = _i.Bu
        Me.iBook = _i
    End Sub

    ''' <summary>
    ''' Only stores the pair. The report objects see it on their next Ini_Date call, which each
    ''' Cal_And_Show and Load method makes before computing.
    ''' </summary>
    Public Sub Ini_Date(ByVal _Y As Integer, ByVal _M As Integer)
        Me.Ye = _Y
        Me.Mo = _M
    End Sub

    ''' <summary>
    ''' Attaches CellNotesVB note managers to both report grids with the operation menu hidden.
    ''' Simple_Check_Sum stores CellNotesVB.CellNote objects as grid user data on cells that fail a
    ''' check.
    ''' </summary>
    Private Sub frmSRTest_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        '打开加入查看Notes的控件
        Dim CNM1 As New CellNotesVB.CellNoteManager(Me.fgMR)
        CNM1.ShowOpMenu = False
        Dim CNM2 As New CellNotesVB.CellNoteManager(Me.fgMrP)
        CNM2.ShowOpMenu = False

        ' The detail panel starts hidden. cbShowReportDetail shows or hides it later.
        Me.scReport_Detail.Panel2Collapsed = True

    End Sub

    '显示统计表
    Private Sub Cal_And_Show_Report_CF_Total()
        ' The current month is pushed into SR_AW before every show, so a month changed with
        ' Ini_Date or rbPreMonth takes effect on the next query.
        Me.SR_AW.Ini_Date(Ye, Mo)  '加入分仓 2017年10月

        Me.SR_AW.Show_Sale_Report()

        Me.lblReport.Text = "统计报表 " & Ye & "年" & Mo & "月"


    End Sub

    Private Sub cbShowReportDetail_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbShowReportDetail.CheckedChanged
        Me.scReport_Detail.Panel2Collapsed = Not cbShowReportDetail.Checked
    End Sub


    ''' <summary>
    ''' The grids are hidden while they are unbound and their merges are dropped, then shown again.
    ''' Enabling them here lifts the lock the constructor set. Each Cal method stores a type from
    ''' its own group, so at most one check below runs per call. For example, Bu_ZenleVo_Account
    ''' runs the company total, which stores Bu, and the Bus check that follows then fails.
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

        If SaleReport = t_Sale_Report.SaleReportType.BU_Warehouse Then
            Call Cal_And_Show_Report_CF_Total()
        End If

        If SaleReport = t_Sale_Report.SaleReportType.BU_Warehouse_Businesser Then
            Call Cal_And_Show_Report_CF_Bus_Total()
        End If

        If SaleReport = t_Sale_Report.SaleReportType.Bu Or SaleReport = t_Sale_Report.SaleReportType.Bu_ZenleVo_Account Or SaleReport = t_Sale_Report.SaleReportType.Bu_Shanghai_Account Then
            Call Cal_And_Show_Report_Company_Total()
        End If

        If SaleReport = t_Sale_Report.SaleReportType.Bus Or SaleReport = t_Sale_Report.SaleReportType.Bus_ZenleVo_Account Or SaleReport = t_Sale_Report.SaleReportType.Bus_Shanghai_Account Then
            Call Cal_And_Show_Report_Companys_Total()
        End If

        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Clears the grids the same way as Show_SR_Total. The Shanghai view is computed only when iBu
    ''' is one of the two paired units and SaleReport is in the Bu or Bus group. In any other case
    ''' the grids stay cleared and SaleReport is unchanged.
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

        If (Me.iBu.ID = en_Bu.RALDATECPoudre_业务 Or Me.iBu.ID = en_Bu.苏州新业务1部) AndAlso (Me.SaleReport = t_Sale_Report.SaleReportType.Bu Or Me.SaleReport = t_Sale_Report.SaleReportType.Bu_ZenleVo_Account Or Me.SaleReport = t_Sale_Report.SaleReportType.Bu_Shanghai_Account) Then
            Call Cal_And_Show_Report_Company_Shanghai_Total()
        End If
        If (Me.iBu.ID = en_Bu.RALDATECPoudre_业务 Or Me.iBu.ID = en_Bu.苏州新业务1部) AndAlso (Me.SaleReport = t_Sale_Report.SaleReportType.Bus Or Me.SaleReport = t_Sale_Report.SaleReportType.Bus_ZenleVo_Account Or Me.SaleReport = t_Sale_Report.SaleReportType.Bus_Shanghai_Account) Then
            Call Cal_And_Show_Report_Companys_Total_Shanghai()
        End If

        Me.Cursor = Cursors.Default
    End Sub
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

        ' Only the two paired units get the ZenleVo view. For any other unit, or for a warehouse
        ' report type, the grids are cleared and left empty.
        If (Me.iBu.ID = en_Bu.RALDATECPoudre_业务 Or Me.iBu.ID = en_Bu.苏州新业务1部) AndAlso (Me.SaleReport = t_Sale_Report.SaleReportType.Bu Or Me.SaleReport = t_Sale_Report.SaleReportType.Bu_ZenleVo_Account Or Me.SaleReport = t_Sale_Report.SaleReportType.Bu_Shanghai_Account) Then
            Call Cal_And_Show_Report_Company_ZenleVo_Total()
        End If
        If (Me.iBu.ID = en_Bu.RALDATECPoudre_业务 Or Me.iBu.ID = en_Bu.苏州新业务1部) AndAlso (Me.SaleReport = t_Sale_Report.SaleReportType.Bus Or Me.SaleReport = t_Sale_Report.SaleReportType.Bus_ZenleVo_Account Or Me.SaleReport = t_Sale_Report.SaleReportType.Bus_Shanghai_Account) Then
            Call Cal_And_Show_Report_Companys_Total_Zenlevo()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Each type maps to one object's product report in fgMrP. The checks are separate Ifs, but
    ''' Show_Sale_Product_Report does not change SaleReport here, so only one of them matches.
    ''' </summary>
    Private Sub Show_SR_Union_Detail()
        If SaleReport = t_Sale_Report.SaleReportType.BU_Warehouse Then
            Call Me.SR_AW.Show_Sale_Product_Report()
        End If
        If Me.SaleReport = t_Sale_Report.SaleReportType.BU_Warehouse_Businesser Then
            '加入分仓和业务员 2018年
            Call Me.SR_AWS.Show_Sale_Product_Report()
        End If
        If Me.SaleReport = t_Sale_Report.SaleReportType.Bu Then
            Call Me.SR_C.Show_Sale_Product_Report()
        End If
        If Me.SaleReport = t_Sale_Report.SaleReportType.Bu_Shanghai_Account Then
            Call Me.SR_C_Shanghai.Show_Sale_Product_Report()
        End If
        If Me.SaleReport = t_Sale_Report.SaleReportType.Bu_ZenleVo_Account Then
            Call Me.SR_C_ZenleVo.Show_Sale_Product_Report()
        End If
        If Me.SaleReport = t_Sale_Report.SaleReportType.Bus Then
            Call Me.SR_S.Show_Sale_Product_Report()
        End If
        If Me.SaleReport = t_Sale_Report.SaleReportType.Bus_Shanghai_Account Then
            Call Me.SR_S_Shanghai.Show_Sale_Product_Report()
        End If
        If Me.SaleReport = t_Sale_Report.SaleReportType.Bus_ZenleVo_Account Then
            Call Me.SR_S_ZenleVo.Show_Sale_Product_Report()
        End If

    End Sub
    '显示统计表
    Private Sub Cal_And_Show_Report_CF_Bus_Total()
        ' Like the single-warehouse total: the month goes to SR_AWS first, then the report is
        ' shown and labelled.
        Me.SR_AWS.Ini_Date(Ye, Mo)

        Me.SR_AWS.Show_Sale_Report()
        Me.lblReport.Text = "统计报表 " & Ye & "年" & Mo & "月"

    End Sub


    ''' <summary>
    ''' Hands the grid handlers from the two settlement objects to SR_C before loading, so grid
    ''' events during and after the load reach only the plain company report.
    ''' </summary>
    Private Sub Cal_And_Show_Report_Company_Total()

        Me.SR_C.Ini_Date(Ye, Mo)
        Me.lblReport.Text = "统计报表 " & Ye & "年" & Mo & "月"
        ' This stores the plain type even when called for a ZenleVo or Shanghai type. A re-query
        ' from either settlement view therefore returns to the plain company report, and later
        ' checks and exports follow it.
        Me.SaleReport = t_Sale_Report.SaleReportType.Bu
        Me.SR_C_ZenleVo.Remove_Fg_Handle()
        Me.SR_C_Shanghai.Remove_Fg_Handle()
        Me.SR_C.Set_Fg_Handle()

        ' Show_Sale_Report runs only when Load returns False. When Load returns True, the loaded
        ' result is what stays on screen.
        If Not Me.SR_C.Load() Then Me.SR_C.Show_Sale_Report()
        ' The currency merge and total row are read after the report is in place, so they match
        ' the month just set.
        Call Set_Outer_SC_CurrencyList(Me.SR_C.CurrencyList)
        Me._drCF_Total = Me.SR_C.drCF_Total
    End Sub
    ''' <summary>
    ''' Adds to Outer_SC.CurrencyList each currency it lacks, tested by BaseTable.ListContainsOf,
    ''' and creates the list if it is missing. For example, {A} merged with {A, B} gives {A, B}.
    ''' Nothing happens when either the incoming list or Outer_SC is Nothing.
    ''' </summary>
    Private Sub Set_Outer_SC_CurrencyList(ByVal CurrencyList As Generic.List(Of t_Currency))
        If CurrencyList IsNot Nothing AndAlso Me.Outer_SC IsNot Nothing Then
            If Me.Outer_SC.CurrencyList Is Nothing Then Me.Outer_SC.CurrencyList = New Generic.List(Of t_Currency)
            For i As Integer = 0 To CurrencyList.Count - 1
                If Not BaseTable.ListContainsOf(Me.Outer_SC.CurrencyList, CurrencyList(i)) Then
                    Me.Outer_SC.CurrencyList.Add(CurrencyList(i))
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Shows the report before moving the grid handlers. Unlike the plain company total, it always
    ''' computes through Show_Sale_Report and never tries Load first.
    ''' </summary>
    Private Sub Cal_And_Show_Report_Company_Shanghai_Total()

        Me.SR_C_Shanghai.Ini_Date(Ye, Mo)
        Me.lblReport.Text = "统计报表 " & Ye & "年" & Mo & "月" & " <上海安徽结算>"
        Me.SaleReport = t_Sale_Report.SaleReportType.Bu_Shanghai_Account
        Me.SR_C_Shanghai.Show_Sale_Report()
        Me.SR_C.Remove_Fg_Handle()
        Me.SR_C_ZenleVo.Remove_Fg_Handle()
        Me.SR_C_Shanghai.Set_Fg_Handle()
        Me._drCF_Total = Me.SR_C_Shanghai.drCF_Total
        Call Set_Outer_SC_CurrencyList(Me.SR_C_Shanghai.CurrencyList)
    End Sub
    ''' <summary>
    ''' Follows the same order as the Shanghai company total: set the month, label, store the type,
    ''' show, then hand the grid handlers to SR_C_ZenleVo.
    ''' </summary>
    Private Sub Cal_And_Show_Report_Company_ZenleVo_Total()

        Me.SR_C_ZenleVo.Ini_Date(Ye, Mo)
        Me.lblReport.Text = "统计报表 " & Ye & "年" & Mo & "月" & " <瑞安结算>"
        Me.SaleReport = t_Sale_Report.SaleReportType.Bu_ZenleVo_Account
        Me.SR_C_ZenleVo.Show_Sale_Report()

        Me.SR_C.Remove_Fg_Handle()
        Me.SR_C_Shanghai.Remove_Fg_Handle()
        Me.SR_C_ZenleVo.Set_Fg_Handle()

        Me._drCF_Total = Me.SR_C_ZenleVo.drCF_Total
        Call Set_Outer_SC_CurrencyList(Me.SR_C_ZenleVo.CurrencyList)
    End Sub
    ''' <summary>
    ''' Handlers are moved to SR_S before the show, so grid events raised while it fills reach SR_S
    ''' alone.
    ''' </summary>
    Private Sub Cal_And_Show_Report_Companys_Total()

        Me.SR_S.Ini_Date(Ye, Mo)
        Me.SaleReport = t_Sale_Report.SaleReportType.Bus

        Me.SR_S_ZenleVo.Remove_Fg_Handle()
        Me.SR_S_Shanghai.Remove_Fg_Handle()
        Me.SR_S.Set_Fg_Handle()
        Me.SR_S.Show_Sale_Report()
        Me._drCF_Total = Me.SR_S.drCF_Total
        Call Set_Outer_SC_CurrencyList(Me.SR_S.CurrencyList)
        Me.lblReport.Text = "统计报表 " & Ye & "年" & Mo & "月"

    End Sub
    ''' <summary>
    ''' SR_S also gets the month, because SR_S_ZenleVo holds it as SRS_Company.
    ''' </summary>
    Private Sub Cal_And_Show_Report_Companys_Total_Zenlevo()

        Me.SR_S.Ini_Date(Ye, Mo)
        Me.SR_S_ZenleVo.Ini_Date(Ye, Mo)
        Me.SaleReport = t_Sale_Report.SaleReportType.Bus_ZenleVo_Account

        Me.SR_S.Remove_Fg_Handle()
        Me.SR_S_Shanghai.Remove_Fg_Handle()
        Me.SR_S_ZenleVo.Set_Fg_Handle()
        Me.SR_S_ZenleVo.Show_Sale_Report()
        Me._drCF_Total = Me.SR_S_ZenleVo.drCF_Total
        Call Set_Outer_SC_CurrencyList(Me.SR_S_ZenleVo.CurrencyList)
        Me.lblReport.Text = "统计报表 " & Ye & "年" & Mo & "月" & " <瑞安结算>"
    End Sub
    ''' <summary>
    ''' Load is tried first here, and Show_Sale_Report runs only if Load returns False.
    ''' </summary>
    Private Sub Cal_And_Show_Report_Companys_Total_Shanghai()

        Me.SR_S.Ini_Date(Ye, Mo)
        Me.SR_S_Shanghai.Ini_Date(Ye, Mo)
        Me.SaleReport = t_Sale_Report.SaleReportType.Bus_Shanghai_Account
        Me.SR_S.Remove_Fg_Handle()
        Me.SR_S_ZenleVo.Remove_Fg_Handle()
        Me.SR_S_Shanghai.Set_Fg_Handle()
        If Not Me.SR_S_Shanghai.Load() Then Me.SR_S_Shanghai.Show_Sale_Report()
        Call Set_Outer_SC_CurrencyList(Me.SR_S_Shanghai.CurrencyList)
        Me._drCF_Total = Me.SR_S_Shanghai.drCF_Total
        Me.lblReport.Text = "统计报表 " & Ye & "年" & Mo & "月" & " <上海安徽结算>"

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Saves fgMR as displayed: fixed header cells and merged ranges are included, and hidden rows
    ''' and columns are left out. The sheet name carries the panel's Ye and Mo.
    ''' </summary>
    Public Sub rbExportExcel_Click()
        Dim ExcelD As New SaveFileDialog
        ExcelD.Filter = "Excel文件|*.xls"

        If ExcelD.ShowDialog = Windows.Forms.DialogResult.OK Then
            Call C1_Common.CCommon.SaveExcel(Me.fgMR, ExcelD.FileName, "客户销售月报(" & Ye & "年" & Mo & "月)", C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or C1.Win.C1FlexGrid.FileFlags.VisibleOnly Or C1.Win.C1FlexGrid.FileFlags.IncludeMergedRanges)
        End If

    End Sub
    ''' <summary>
    ''' The customer is taken from the current fgMR row, and fgMrP is saved as it stands. The sheet
    ''' name comes from that customer's f_CF_Chinese_Name.
    ''' </summary>
    Public Sub rbExportExcelProductOneCF_Click()
        Dim ExcelD As New SaveFileDialog
        ExcelD.Filter = "Excel文件|*.xls"

        Dim iCF_ID As Long = C1_Common.CCommon.Get_Current_Row_ID(Me.fgMR, "CF_ID")
        Dim theCF As New t_Customer_Facility(iCF_ID)

        If ExcelD.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim sheetName As String = theCF.f_CF_Chinese_Name
            ' Sheet names keep only their first 15 characters. For example, a 20-character
            ' customer name loses its last five.
            If sheetName.Length > 15 Then sheetName = sheetName.Substring(0, 15)

            Call C1_Common.CCommon.SaveExcel(Me.fgMrP, ExcelD.FileName, sheetName, C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or C1.Win.C1FlexGrid.FileFlags.VisibleOnly Or C1.Win.C1FlexGrid.FileFlags.IncludeMergedRanges)
        End If

    End Sub

    ''' <summary>
    ''' Every customer's sheet is written into the one file chosen in the dialog, each through a
    ''' separate SaveExcel call.
    ''' </summary>
    Public Sub rbExportExcelProduct_Click()
        Dim ExcelD As New SaveFileDialog
        ExcelD.Filter = "Excel文件|*.xls"

        If ExcelD.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Setting Row moves the fgMR selection to each customer in turn. Rows with a CF_ID of
            ' 0 or less are skipped. A failure on one customer is shown to the user, and the loop
            ' goes on to the next.
            For i As Integer = Me.fgMR.Rows.Fixed To Me.fgMR.Rows.Count - 1
                Me.fgMR.Row = i
                Dim iCF_ID As Long = C1_Common.CCommon.Get_Current_Row_ID(Me.fgMR, "CF_ID")
                If Not iCF_ID <= 0 Then
                    Dim TheCF As New ERP.t_Customer_Facility(iCF_ID)
                    Try
                        Dim sheetName As String = TheCF.f_CF_Chinese_Name
                        If sheetName.Length > 15 Then sheetName = sheetName.Substring(0, 15)
                        Call C1_Common.CCommon.SaveExcel(Me.fgMrP, ExcelD.FileName, sheetName, C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or C1.Win.C1FlexGrid.FileFlags.VisibleOnly Or C1.Win.C1FlexGrid.FileFlags.IncludeMergedRanges)
                    Catch ex As Exception
                        MsgBox("CF_ID " & iCF_ID & ": " & ex.Message)
                    End Try

                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Refreshes fgMrP for the current report type first, so the export holds that type's product
    ''' report instead of whatever fgMrP last showed.
    ''' </summary>
    Public Sub rbExportExcelProduct_Click_1()
        Call Me.Show_SR_Union_Detail()
        Dim ExcelD As New SaveFileDialog
        ExcelD.Filter = "Excel文件|*.xls"

        If ExcelD.ShowDialog = Windows.Forms.DialogResult.OK Then
            Call C1_Common.CCommon.SaveExcel(Me.fgMrP, ExcelD.FileName, "产品销售月报(" & Ye & "年" & Mo & "月)", C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or C1.Win.C1FlexGrid.FileFlags.VisibleOnly Or C1.Win.C1FlexGrid.FileFlags.IncludeMergedRanges)
        End If
    End Sub

    ''' <summary>
    ''' Both values are computed from the old Ye and Mo before either field is assigned. Nothing is
    ''' shown here; a later rbQuery call displays the new month.
    ''' </summary>
    Public Sub rbPreMonth_Click(sender As System.Object, e As System.EventArgs)
        Dim iYe As Integer = GetLM_Ye(Ye, Mo)
        Dim iMo As Integer = GetLM_Mo(Ye, Mo)
        Ye = iYe
        Mo = iMo
    End Sub
    ''' <summary>
    ''' Outer_SC is stored before the query, so the currency merge inside the Cal_And_Show methods
    ''' reaches the caller's report.
    ''' </summary>
    Public Sub rbQueryAgain_Click(ControlSC As SaleReport2018_Company)
        Me.Outer_SC = ControlSC
        Me.Show_SR_Total()
        Me.ShowCol()
    End Sub
    Public Sub rbQueryShangHai_Click(ControlSC As SaleReport2018_Company)
        Me.Outer_SC = ControlSC
        Me.Show_SR_Shanghai_Total()
        Me.ShowCol()
    End Sub
    Public Sub rbQueryZenleVo_Click(ControlSC As SaleReport2018_Company)
        Me.Outer_SC = ControlSC
        Me.Show_SR_ZenleVo_Total()
        Me.ShowCol()
    End Sub
    Public Sub ShowCol()
    End Sub
    ''' <summary>
    ''' Rows leaving the selection get their banded style back by row parity: even rows Frozen, odd
    ''' rows FrozenAlternative. Rows entering it get Search. Only the CF_ID and 客户 columns are
    ''' restyled, and fixed rows are skipped in both passes. For example, moving from row 4 to row 5
    ''' sets row 4 to Frozen and row 5 to Search.
    ''' </summary>
    Private Sub fgMR_AfterSelChange(sender As System.Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgMR.AfterSelChange
        '取消选择时恢复Group色彩
        For i As Integer = e.OldRange.TopRow To e.OldRange.BottomRow
            If i >= Me.fgMR.Rows.Fixed Then
                If i Mod 2 = 0 Then
                    Call C1_Common.CCommon.cfg_Set_Cells_Style(Me.fgMR, i, "Frozen", New String() {"CF_ID", "客户"})
                Else
                    Call C1_Common.CCommon.cfg_Set_Cells_Style(Me.fgMR, i, "FrozenAlternative", New String() {"CF_ID", "客户"})

                End If

            End If
        Next

        For i As Integer = e.NewRange.TopRow To e.NewRange.BottomRow
            If i >= Me.fgMR.Rows.Fixed Then
                Call C1_Common.CCommon.cfg_Set_Cells_Style(Me.fgMR, i, "Search", New String() {"CF_ID", "客户"})
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same banding as fgMR_AfterSelChange, applied to the PS_ID and 客户图号 columns of the product
    ''' grid.
    ''' </summary>
    Private Sub fgMrP_AfterSelChange(sender As System.Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgMrP.AfterSelChange
        For i As Integer = e.OldRange.TopRow To e.OldRange.BottomRow
            If i >= Me.fgMrP.Rows.Fixed Then
                If i Mod 2 = 0 Then
                    Call C1_Common.CCommon.cfg_Set_Cells_Style(Me.fgMrP, i, "Frozen", New String() {"PS_ID", "客户图号"})
                Else
                    Call C1_Common.CCommon.cfg_Set_Cells_Style(Me.fgMrP, i, "FrozenAlternative", New String() {"PS_ID", "客户图号"})

                End If

            End If
        Next

        For i As Integer = e.NewRange.TopRow To e.NewRange.BottomRow
            If i >= Me.fgMrP.Rows.Fixed Then
                Call C1_Common.CCommon.cfg_Set_Cells_Style(Me.fgMrP, i, "Search", New String() {"PS_ID", "客户图号"})
            End If
        Next
    End Sub
    ''' <summary>
    ''' Dispatches on SaleReport as last rewritten by a Cal_And_Show method, so the check runs
    ''' against the view shown most recently.
    ''' </summary>
    Private Sub rbCheckReportWithDetailSum_Click()
        Select Case Me.SaleReport
            Case t_Sale_Report.SaleReportType.BU_Warehouse
                Me.SR_AW.CheckReportWithDetailSum()
            Case t_Sale_Report.SaleReportType.BU_Warehouse_Businesser
                Me.SR_AWS.CheckReportWithDetailSum()
            Case t_Sale_Report.SaleReportType.Bu
                Me.SR_C.CheckReportWithDetailSum()
            Case t_Sale_Report.SaleReportType.Bu_ZenleVo_Account
                Me.SR_C_ZenleVo.CheckReportWithDetailSum()
            Case t_Sale_Report.SaleReportType.Bu_Shanghai_Account
                Me.SR_C_Shanghai.CheckReportWithDetailSum()
            Case t_Sale_Report.SaleReportType.Bus
                Me.SR_S.CheckReportWithDetailSum()
            Case t_Sale_Report.SaleReportType.Bus_ZenleVo_Account
                Me.SR_S_ZenleVo.CheckReportWithDetailSum()
            Case t_Sale_Report.SaleReportType.Bus_Shanghai_Account
                Me.SR_S_Shanghai.CheckReportWithDetailSum()
        End Select
    End Sub
    ''' <summary>
    ''' Sends the stop to the same object that rbCheckReportWithDetailSum_Click would have started
    ''' for the current SaleReport.
    ''' </summary>
    Private Sub rbCheckReportWithDetailSumStop_Click()
        Select Case Me.SaleReport
            Case t_Sale_Report.SaleReportType.BU_Warehouse
                Me.SR_AW.CheckReportWithDetailSum_Stop()
            Case t_Sale_Report.SaleReportType.BU_Warehouse_Businesser
                Me.SR_AWS.CheckReportWithDetailSum_Stop()
            Case t_Sale_Report.SaleReportType.Bu
                Me.SR_C.CheckReportWithDetailSum_Stop()
            Case t_Sale_Report.SaleReportType.Bu_ZenleVo_Account
                Me.SR_C_ZenleVo.CheckReportWithDetailSum_Stop()
            Case t_Sale_Report.SaleReportType.Bu_Shanghai_Account
                Me.SR_C_Shanghai.CheckReportWithDetailSum_Stop()
            Case t_Sale_Report.SaleReportType.Bus
                Me.SR_S.CheckReportWithDetailSum_Stop()
            Case t_Sale_Report.SaleReportType.Bus_ZenleVo_Account
                Me.SR_S_ZenleVo.CheckReportWithDetailSum_Stop()
            Case t_Sale_Report.SaleReportType.Bus_Shanghai_Account
                Me.SR_S_Shanghai.CheckReportWithDetailSum_Stop()
        End Select
    End Sub

    ''' <summary>
    ''' Checks fgMR only when data is bound.
    ''' </summary>
    Private Sub rbCheck_Click()
        If Me.fgMR.DataSource IsNot Nothing Then Call SimpleCheck_CF(Me.fgMR)
    End Sub
    Private Sub rbCheck_PS_Click()
        Call SimpleCheck_CF(Me.fgMrP)
    End Sub
    ''' <summary>
    ''' Runs three balance checks on each data row: stock, settlement and receivables. A row is
    ''' skipped only when its CF_ID is null or zero and its 本月结余 is not numeric. OrElse keeps the
    ''' zero comparison away from a DBNull value.
    ''' </summary>
    Public Sub SimpleCheck_CF(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid)
        For Ri As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            If Not ((IsDBNull(fg.Item(Ri, "Cf_ID")) OrElse fg.Item(Ri, "CF_ID") = 0) And Not IsNumeric(fg.Item(Ri, "本月结余"))) Then
                Dim CustomerFacilityID As Integer = CInt(DC.Isnull(fg.Item(Ri, "CF_ID"), 0))   '客户帐号
                ' Shows the row number in the status label. DoEvents lets it repaint while the
                ' loop runs.
                Me.tssCompareShowInfo.Text = "第" & Ri & "行"
                System.Windows.Forms.Application.DoEvents()

                ' The weights give 本月结余 = 上月结余 + 本月入库小计 + 其它入库 − 客户提取小计 − 零售出库 − 组装分拆 − 其它出库.
                Call Simple_Check_Sum(fg, Ri,
                                        "本月结余",
                                        New Generic.List(Of String)(New String() {"上月结余", "本月入库小计", "其它入库", "客户提取小计", "零售出库", "组装分拆", "其它出库"}),
                                        New Generic.List(Of Integer)(New Integer() {1, 1, 1, -1, -1, -1, -1})
                )

                ' Settlement identity: 结算本月结余 = 结算上月结余 + 结算本月入库 − 结算数量.
                Call Simple_Check_Sum(fg, Ri,
                                        "结算本月结余",
                                        New Generic.List(Of String)(New String() {"结算上月结余", "结算本月入库", "结算数量"}),
                                        New Generic.List(Of Integer)(New Integer() {1, 1, -1})
                )

                ' Receivables identity: 应收款本月结余 = 应收款上月结余 + 本月票额 − 回款小计 − 三包罚款.
                Call Simple_Check_Sum(fg, Ri,
                                        "应收款本月结余",
                                        New Generic.List(Of String)(New String() {"应收款上月结余", "本月票额", "回款小计", "三包罚款"}),
                                        New Generic.List(Of Integer)(New Integer() {1, 1, -1, -1})
                )
            End If

        Next
    End Sub
    ''' <summary>
    ''' DetailCols and DetailOp are paired by index, and each op is a sign weight of 1 or −1. Null
    ''' cells count as 0. A difference under 1 in absolute value counts as a match and leaves the
    ''' cell alone. Otherwise the check cell gets a style chosen by the size of the difference, plus
    ''' a two-line note holding the formula and the values.
    ''' </summary>
    Public Shared Sub Simple_Check_Sum(ByVal f As C1.Win.C1FlexGrid.C1FlexGrid,
                                       ByVal Ri As Integer,
                                       ByVal CheckCol As String,
                                       ByVal DetailCols As Generic.List(Of String),
                                       ByVal DetailOp As Generic.List(Of Integer)
        )

        Dim Detail_Sum As Decimal = 0
        For Ci As Integer = 0 To DetailCols.Count - 1
            Dim aColName As String = DetailCols(Ci)
            Dim aColOp As Integer = DetailOp(Ci)
            Detail_Sum += DC.Isnull(f.Item(Ri, aColName), 0) * aColOp
        Next

        Dim CellNote_Fomula As String = CheckCol & "="
        Dim CellNote_Value As String = ""
        ' Example: 上月结余 100, 本月入库小计 50, the rest 0, and 本月结余 140. Detail_Sum is 150, sub_value is
        ' −10, and |−10| ≤ 10 selects DetailNotMatchMinor.
        If Not (Math.Abs(DC.Isnull(f.Item(Ri, CheckCol), 0) - Detail_Sum)) < 1 Then
            Dim sub_value As Decimal = DC.Isnull(f.Item(Ri, CheckCol), 0) - Detail_Sum
            For Ci As Integer = 0 To DetailCols.Count - 1
                Dim aColName As String = DetailCols(Ci)
                Dim aColOp_Text As String
                If DetailOp(Ci) > 0 Then
                    aColOp_Text = "+"
                Else
                    aColOp_Text = "-"
                End If

                ' A leading "+" is dropped so the formula reads "本月结余=上月结余+本月入库小计-…". A leading
                ' "-" is kept.
                If Ci = 0 Then
                    If aColOp_Text = "+" Then aColOp_Text = ""
                    CellNote_Fomula = CellNote_Fomula & aColOp_Text & aColName
                Else
                    CellNote_Fomula = CellNote_Fomula & aColOp_Text & aColName
                End If

            Next


            For Ci As Integer = 0 To DetailCols.Count - 1
                Dim aColName As String = DetailCols(Ci)
                Dim aColOp_Text As String
                If DetailOp(Ci) > 0 Then
                    aColOp_Text = "+"
                Else
                    aColOp_Text = "-"
                End If
                If Ci = 0 Then
                    If aColOp_Text = "+" Then aColOp_Text = ""
                    ' The first term assigns instead of appending, so the value line starts empty
                    ' on each failing check.
                    CellNote_Value = aColOp_Text & DC.FormatDot2(DC.Isnull(f.Item(Ri, aColName), 0))
                Else
                    CellNote_Value = CellNote_Value & aColOp_Text & DC.FormatDot2(DC.Isnull(f.Item(Ri, aColName), 0))
                End If
            Next

            ' The second line lists each signed term's value, then "=" with Detail_Sum, "<>" with
            ' the check value, and 差额 with sub_value, all formatted by DC.FormatDot2.
            CellNote_Value = CellNote_Value & "=" & DC.FormatDot2(Detail_Sum) & " <> " & DC.FormatDot2(DC.Isnull(f.Item(Ri, CheckCol), 0)) & " 差额:" & DC.FormatDot2(sub_value)

            ' Tiers on |sub_value|: up to 10, up to 100, up to 1000, below 10000, and the rest.
            ' The last bound is exclusive, so a difference of exactly 10000 is Major.
            If Math.Abs(sub_value) <= 10 Then
                C1_Common.CCommon.cfg_Set_Cells_Style(f, Ri,
                                            "DetailNotMatchMinor",
                                            New String() {CheckCol})

            ElseIf Math.Abs(sub_value) <= 100 Then
                C1_Common.CCommon.cfg_Set_Cells_Style(f, Ri,
                                            "DetailNotMatch",
                                            New String() {CheckCol})

            ElseIf Math.Abs(sub_value) <= 1000 Then
                C1_Common.CCommon.cfg_Set_Cells_Style(f, Ri,
                                            "DetailNotMatch2",
                                            New String() {CheckCol})
            ElseIf Math.Abs(sub_value) < 10000 Then
                C1_Common.CCommon.cfg_Set_Cells_Style(f, Ri,
                                           "DetailNotMatch3",
                                           New String() {CheckCol})
            Else
                C1_Common.CCommon.cfg_Set_Cells_Style(f, Ri,
                                           "DetailNotMatchMajor",
                                           New String() {CheckCol})
            End If

            ' Formula and value lines are joined with a newline into one note, which replaces any
            ' user data already on that cell.
            Dim aCellNote As New CellNotesVB.CellNote(CellNote_Fomula & vbNewLine & CellNote_Value)
            f.SetUserData(Ri, CheckCol, aCellNote)

        End If


    End Sub

    ''' <summary>
    ''' Shows the total of the selected fgDetail cells, formatted by CFG_SelectedCell_Sum_String,
    ''' each time the selection changes.
    ''' </summary>
    Private Sub fgDetail_SelChange(sender As System.Object, e As System.EventArgs) Handles fgDetail.SelChange
        Me.lblSum.Text = C1_Common.CCommon.CFG_SelectedCell_Sum_String(Me.fgDetail)
    End Sub

    Private Sub txtfgMR_Locate_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtfgMR_Locate.KeyPress
        Select Case e.KeyChar

        End Select
    End Sub

    Private Sub rbMR_ByProduct_Click()
        ' Both IDs come from fgMrP's current row, not fgMR's.
        Dim iCF_ID As Integer = C1_Common.CCommon.Get_Current_Row_ID(Me.fgMrP, "CF_ID")
        Dim iPS_ID As Integer = C1_Common.CCommon.Get_Current_Row_ID(Me.fgMrP, "PS_ID")

        Select Case Me.SaleReport
            Case t_Sale_Report.SaleReportType.BU_Warehouse,
                 t_Sale_Report.SaleReportType.Bu,
                 t_Sale_Report.SaleReportType.Bu_ZenleVo_Account,
                 t_Sale_Report.SaleReportType.Bu_Shanghai_Account
                ' Builds new SR_C, SR_C_ZenleVo and SR_C_Shanghai, replacing the ones the panel was
                ' showing, and resets Me.Text. Warehouse types take this path too. Both IDs come
                ' from the current fgMrP row.
                Call Ini_SR_Company()
                Dim f As New frmSR_Product(SR_C, iCF_ID, iPS_ID)
                f.Show()
            Case t_Sale_Report.SaleReportType.BU_Warehouse_Businesser,
                 t_Sale_Report.SaleReportType.Bus,
                 t_Sale_Report.SaleReportType.Bus_ZenleVo_Account,
                 t_Sale_Report.SaleReportType.Bus_Shanghai_Account
                ' Builds new SR_S and resets Me.Text. The ZenleVo and Shanghai objects keep the SR_S
                ' they were given earlier.
                Call Ini_SR_Companys()
                Dim f As New frmSR_Product(SR_S, iCF_ID, iPS_ID)
                f.Show()
        End Select

    End Sub

    ''' <summary>
    ''' Searches both grids for the same text, so a match in either the customer grid or the product
    ''' grid is located.
    ''' </summary>
    Private Sub btnfgMR_Locate_Click(sender As Object, e As System.EventArgs) Handles btnfgMR_Locate.Click
        Call C1_Common.CCommon.cfg_Search(Me.fgMR, Me.txtfgMR_Locate.Text)
        Call C1_Common.CCommon.cfg_Search(Me.fgMrP, Me.txtfgMR_Locate.Text)
    End Sub

#Region "专为测试分仓协作表单 2017年10月"
    ''' <summary>
    ''' Loads the object for SaleReport through the Load_ methods below. This skips the Cal_And_Show
    ''' path, so grid handlers, lblReport, _drCF_Total and Outer_SC are untouched.
    ''' </summary>
    Public Function Load_SR() As Boolean

        Select Case Me.SaleReport
            Case t_Sale_Report.SaleReportType.BU_Warehouse
                Call Me.Load_SR_AW()
            Case t_Sale_Report.SaleReportType.BU_Warehouse_Businesser
                Call Me.Load_SR_AWS()
            Case t_Sale_Report.SaleReportType.Bu
                Call Me.Load_SR_Company()
            Case t_Sale_Report.SaleReportType.Bu_ZenleVo_Account
                Call Me.Load_SR_Company_Zenlevo()
            Case t_Sale_Report.SaleReportType.Bu_Shanghai_Account
                Call Me.Load_SR_Company_Shanghai()
            Case t_Sale_Report.SaleReportType.Bus
                Call Me.Load_SR_Companys()
            Case t_Sale_Report.SaleReportType.Bus_ZenleVo_Account
                Call Me.Load_SR_Companys_Zenlevo()
            Case t_Sale_Report.SaleReportType.Bus_Shanghai_Account
                Call Me.Load_SR_Companys_Shanghai()
        End Select
    End Function

    ''' <summary>
    ''' Each Load_ method gives its object the panel's month before Load, so a changed Ye or Mo
    ''' takes effect.
    ''' </summary>
    Public Sub Load_SR_AW()
        SR_AW.Ini_Date(Ye, Mo)
        Me.SR_AW.Load()
    End Sub

    Public Sub Load_SR_AWS()
        SR_AWS.Ini_Date(Ye, Mo)
        Me.SR_AWS.Load()
    End Sub

    Public Sub Load_SR_Company()
        SR_C.Ini_Date(Ye, Mo)
        Me.SR_C.Load()
    End Sub
    Public Sub Load_SR_Company_Zenlevo()
        ' SR_C gets the date too, because SR_C_ZenleVo holds it as SR_Company.
        SR_C.Ini_Date(Ye, Mo)
        SR_C_ZenleVo.Ini_Date(Ye, Mo)
        Me.SR_C_ZenleVo.Load()
    End Sub
    ''' <summary>
    ''' SR_C also gets the month, because SR_C_Shanghai holds it as SR_Company.
    ''' </summary>
    Public Sub Load_SR_Company_Shanghai()
        SR_C.Ini_Date(Ye, Mo)
        SR_C_Shanghai.Ini_Date(Ye, Mo)
        Me.SR_C_Shanghai.Load()
    End Sub

    Public Sub Load_SR_Companys()
        SR_S.Ini_Date(Ye, Mo)
        Me.SR_S.Load()
    End Sub
    Public Sub Load_SR_Companys_Zenlevo()
        SR_S_ZenleVo.Ini_Date(Ye, Mo)
        Me.SR_S_ZenleVo.Load()
    End Sub
    Public Sub Load_SR_Companys_Shanghai()
        SR_S_Shanghai.Ini_Date(Ye, Mo)
        Me.SR_S_Shanghai.Load()
    End Sub
#End Region

    ''' <summary>
    ''' Only the plain company type responds, showing SR_C for the given currency and refreshing the
    ''' total row. Any other type does nothing, and _drCF_Total keeps its previous row.
    ''' </summary>
    Public Sub Show_Currency_Sale_Report(tc As t_Currency)
        Select Case Me.SaleReport
            Case t_Sale_Report.SaleReportType.Bu
                Me.SR_C.Show_Sale_Report(tc)
                Me._drCF_Total = Me.SR_C.drCF_Total
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Checks each grid only when it is bound.
    ''' </summary>
    Public Sub SimpleCheck()
        If Me.fgMR.DataSource IsNot Nothing Then Call frmSR.SimpleCheck_CF(Me.fgMR)
        If Me.fgMrP.DataSource IsNot Nothing Then Call frmSR.SimpleCheck_CF(Me.fgMrP)
    End Sub

    Public Function Get_Current_CF_ID() As Integer
        Return C1_Common.CCommon.Get_Current_Row_ID(Me.fgMR, "CF_ID")
    End Function

    ''' <summary>
    ''' fgMR's DataSource must be a DataTable, or DirectCast throws. The filter is built by
    ''' concatenation, so CF_ID 42 gives "CF_ID=42". Returns the first matching row, or Nothing when
    ''' none matches.
    ''' </summary>
    Public Function Get_CF_Data(CF_ID As Integer) As DataRow
        Dim drs As DataRow() = DirectCast(Me.fgMR.DataSource, DataTable).Select("CF_ID=" & CF_ID)
        If drs.Length > 0 Then
            Return drs(0)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The total row of the report last shown by a Cal_And_Show method or
    ''' Show_Currency_Sale_Report; Nothing until one of them runs.
    ''' </summary>
    Public ReadOnly Property drCF_Total As DataRow
        Get
            Return Me._drCF_Total
        End Get
    End Property
    Private _drCF_Total As DataRow

End Class
