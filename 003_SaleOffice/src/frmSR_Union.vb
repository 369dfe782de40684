' Shows a sales report across a range of months: one docked tab per month, each holding a
' ucSaleReport, plus a summary grid fgSRS with one total row per month. IniType picks the report
' type and builds the SaleReport2018 helpers, and SR_C among them supplies the summary table's
' SQL, the currency list and the grid formatting. Each query button sets SaleReport and then calls
' Exe_Query. Exe_Query creates any missing month pages, has every page in the range query itself,
' and copies each page's drCF_Total row into the summary table. Pages are cached by their
' first-of-month date, so a later query or currency switch reuses them instead of building new
' ones.
Imports SaleOffice.SaleReport2018_Company_ZenleVo
Imports SaleOffice.SaleReport2018_Company
Imports SaleOffice.SaleReport2018_Company_Shanghai

Imports CellNotesVB
Imports C1.Win.C1Command
Imports ERP
Imports DataControl

Public Class frmSR_Union
    Inherits C1.Win.C1Ribbon.C1RibbonForm
    ''' <summary>
    ''' Report type of the whole form; it starts as AW, is set by IniType, and is moved within the
    ''' Company or Companys family by the three query buttons.
    ''' </summary>
    Dim SaleReport As t_Sale_Report.SaleReportType = t_Sale_Report.SaleReportType.AW
    '
    Dim iBu As Bu = ERP.ERP_RALDATEC.theBu
    '
    Dim DicMonthPage As New Dictionary(Of Date, C1.Win.C1Command.C1DockingTabPage)
    Dim DicMonthUC As New Dictionary(Of Date, ucSaleReport)
    ''' <summary>
    ''' SR_C is the instance whose summary SQL, currency list and Format_CF_Total this form calls,
    ''' so it must exist before any query runs.
    ''' </summary>
    Private WithEvents SR_C As SaleReport2018_Company
    Private WithEvents SR_S As SaleReport2018_Companys
    Private WithEvents SR_C_ZenleVo As SaleReport2018_Company_ZenleVo
    Private WithEvents SR_S_ZenleVo As SaleReport2018_Companys_Zenlevo
    Private WithEvents SR_C_Shanghai As SaleReport2018_Company_Shanghai
    Private WithEvents SR_S_Shanghai As SaleReport2018_Companys_Shanghai
    Public Sub New()
        InitializeComponent()

        Me.tssRole.Text = ERP.ERP_RALDATEC.theRole.Department.Name & "." & ERP.ERP_RALDATEC.theRole.HR_Name
        Me.tssCompany.Text = ERP.ERP_RALDATEC.SHB.ChineseName
        Me.tssServer.Text = ""
        Me.lblSum.Text = ""
        Me.tssCompareShowInfo.Text = ""

        ' Sets three rows on the empty summary grid; Exe_Query replaces its contents by binding a
        ' DataTable.
        Me.fgSRS.Rows.Count = 3
        ' The month range starts on the first of January of the current year and ends today.
        Me.dtpFromMonth.Value = New DateTime(Today.Year, 1, 1)
        Me.dtpToMonth.Value = Today
    End Sub
    ''' <summary>
    ''' Must run before any query, with Company or Companys, because only Ini_SR_Company creates
    ''' SR_C, which Exe_Query and rbQueryAgain_Click dereference.
    ''' </summary>
    Public Sub IniType(ByVal rt As t_Sale_Report.SaleReportType)
        SaleReport = rt
        After_Set_SR_Type()

    End Sub
    ''' <summary>
    ''' For Companys, Ini_SR_Companys must run before the Zenlevo and Shanghai setups because they
    ''' read SR_S. The window title is written by each of them, so the last one called sets it.
    ''' </summary>
    Sub After_Set_SR_Type()
        Select Case SaleReport
            Case t_Sale_Report.SaleReportType.AW
                Ini_SR_AW()
            Case t_Sale_Report.SaleReportType.AWS
                Ini_SR_AWS()
            Case t_Sale_Report.SaleReportType.Company
                Ini_SR_Company()
            Case t_Sale_Report.SaleReportType.Companys
                Ini_SR_Companys()
                Ini_SR_Companys_Zenlevo()
                Ini_SR_Companys_Shanghai()
        End Select
    End Sub
    ''' <summary>
    ''' AW and AWS set up no helpers, so SR_C stays unset for these types.
    ''' </summary>
    Public Sub Ini_SR_AW()

    End Sub
    Public Sub Ini_SR_AWS()

    End Sub
    Public Sub Ini_SR_Company()

        SR_C = New SaleReport2018_Company
        SR_C.theBu = iBu
        SR_C.ShowCellInfoLabel = Me.tssCompareShowInfo
        ' The grid handlers are removed before fgSRS is handed over as fgTotal.
        SR_C.Remove_Fg_Handle()
        SR_C.fgTotal = Me.fgSRS


        ' The ZenleVo and Shanghai helpers wrap the same SR_C instance instead of getting their
        ' own.
        SR_C_ZenleVo = New SaleReport2018_Company_ZenleVo
        SR_C_ZenleVo.SR_Company = SR_C
        SR_C_ZenleVo.theBu = iBu
        SR_C_ZenleVo.ShowCellInfoLabel = Me.tssCompareShowInfo

        SR_C_Shanghai = New SaleReport2018_Company_Shanghai
        SR_C_Shanghai.SR_Company = SR_C
        SR_C_Shanghai.theBu = iBu

    End Sub
    Public Sub Ini_SR_Companys()
        ' Builds SR_C and its wrappers first, so the Companys form still has the SR_C that the
        ' queries need.
        Ini_SR_Company()

        SR_S = New SaleReport2018_Companys
        SR_S.theBu = iBu


        ' The three checks below cover every Bu ID, so exactly one of them runs and this starting
        ' text is always overwritten.
        Dim sText = iBu.Company.ChineseName & "." & iBu.CC.f_CC_Name
        Dim vBuList As New List(Of Bu)
        ' For Z54 the list holds this Bu plus the one SHB.GetBu returns for 3, and the title joins
        ' both names with "+", for example "A.x+B.y".
        If theBu.ID = en_Bu.Z54 Then
            vBuList.Add(theBu)
            Dim theOtherBu = SHB.GetBu(3)
            vBuList.Add(theOtherBu)
            sText = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name & "+" & theOtherBu.Company.ChineseName & "." & theOtherBu.CC.f_CC_Name
        End If
        If theBu.ID = en_Bu.HGI Then
            vBuList.Add(theBu)
            Dim theOtherBu = SHB.GetBu(54)
            vBuList.Add(SHB.GetBu(54))
            sText = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name & "+" & theOtherBu.Company.ChineseName & "." & theOtherBu.CC.f_CC_Name
        End If
        ' Any other Bu reports on its own, giving a one-item list.
        If theBu.ID <> en_Bu.HGI AndAlso theBu.ID <> en_Bu.Z54 Then
            vBuList.Add(theBu)
            sText = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name
        End If


        SR_S.BuList = vBuList
        Me.Text = "销售报表 - " & sText


    End Sub
    ''' <summary>
    ''' Uses SR_S, so it must run after Ini_SR_Companys; it builds the same Bu list and title by the
    ''' same three rules.
    ''' </summary>
    Public Sub Ini_SR_Companys_Zenlevo()
        SR_S_ZenleVo = New SaleReport2018_Companys_Zenlevo
        SR_S_ZenleVo.SRS_Company = SR_S
        SR_S_ZenleVo.theBu = iBu

        Dim sText = iBu.Company.ChineseName & "." & iBu.CC.f_CC_Name
        Dim vBuList As New List(Of Bu)
        If theBu.ID = en_Bu.Z54 Then
            vBuList.Add(theBu)
            Dim theOtherBu = SHB.GetBu(3)
            vBuList.Add(theOtherBu)
            sText = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name & "+" & theOtherBu.Company.ChineseName & "." & theOtherBu.CC.f_CC_Name
        End If
        If theBu.ID = en_Bu.HGI Then
            vBuList.Add(theBu)
            Dim theOtherBu = SHB.GetBu(54)
            vBuList.Add(SHB.GetBu(54))
            sText = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name & "+" & theOtherBu.Company.ChineseName & "." & theOtherBu.CC.f_CC_Name
        End If
        If theBu.ID <> en_Bu.HGI AndAlso theBu.ID <> en_Bu.Z54 Then
            vBuList.Add(theBu)
            sText = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name
        End If
        SR_S_ZenleVo.BuList = vBuList

        Me.Text = "销售报表 - " & sText
    End Sub
    ''' <summary>
    ''' Same Bu list and title rules as Ini_SR_Companys, applied to the Shanghai helper, which also
    ''' reads SR_S.
    ''' </summary>
    Public Sub Ini_SR_Companys_Shanghai()
        SR_S_Shanghai = New SaleReport2018_Companys_Shanghai
        SR_S_Shanghai.SRS_Company = SR_S
        SR_S_Shanghai.theBu = iBu
        Dim sText = iBu.Company.ChineseName & "." & iBu.CC.f_CC_Name
        Dim vBuList As New List(Of Bu)
        If theBu.ID = en_Bu.Z54 Then
            vBuList.Add(theBu)
            Dim theOtherBu = SHB.GetBu(3)
            vBuList.Add(theOtherBu)
            sText = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name & "+" & theOtherBu.Company.ChineseName & "." & theOtherBu.CC.f_CC_Name
        End If
        If theBu.ID = en_Bu.HGI Then
            vBuList.Add(theBu)
            Dim theOtherBu = SHB.GetBu(54)
            vBuList.Add(SHB.GetBu(54))
            sText = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name & "+" & theOtherBu.Company.ChineseName & "." & theOtherBu.CC.f_CC_Name
        End If
        If theBu.ID <> en_Bu.HGI AndAlso theBu.ID <> en_Bu.Z54 Then
            vBuList.Add(theBu)
            sText = theBu.Company.ChineseName & "." & theBu.CC.f_CC_Name
        End If
        SR_S_Shanghai.BuList = vBuList

        Me.Text = "销售报表 - " & sText

    End Sub

    Private Sub rbQueryAgain_Click(sender As Object, e As EventArgs) Handles rbQueryAgain.Click
        ' The standard query always falls back from a Zenlevo or Shanghai view to the base type of
        ' the same family, Company or Companys.
        If SaleReport = t_Sale_Report.SaleReportType.Company_Zenlevo_Business Or
            SaleReport = t_Sale_Report.SaleReportType.Company_Shanghai_DF Then
            SaleReport = t_Sale_Report.SaleReportType.Company
        End If
        If SaleReport = t_Sale_Report.SaleReportType.Companys_Zenlevo_Business Or
            SaleReport = t_Sale_Report.SaleReportType.Companys_Shanghai_DF Then
            SaleReport = t_Sale_Report.SaleReportType.Companys
        End If

        Exe_Query()

        ' After the query, the currency menu is rebuilt from SR_C, with its current display
        ' currency selected.
        Ini_MoneyKind(SR_C.CurrencyList, SR_C.ShowCurrency)

    End Sub
    ''' <summary>
    ''' Both ends are moved to the first of their month before counting. For example, from the 15th
    ''' of one month to the 2nd of the month two later gives a difference of 2 and loops over three
    ''' months. If the end falls before the start, nothing runs, and the grid and pages stay as they
    ''' were.
    ''' </summary>
    Private Sub Exe_Query()
        Dim D1 As Date = dtpFromMonth.Value.Date
        Dim D2 As Date = dtpToMonth.Value.Date
        D1 = DC.GetMonth_FirstDay(D1)
        D2 = DC.GetMonth_FirstDay(D2)
        If DateDiff(DateInterval.Month, D1, D2) >= 0 Then
            For O As Integer = 0 To DateDiff(DateInterval.Month, D1, D2)
                Dim FD As Date = DateAdd(DateInterval.Month, O, D1)
                ' Existing pages are reused, so widening the range only adds tabs, and narrowing
                ' it leaves the old tabs in place.
                If DicMonthPage.Keys.Contains(FD) = False Then
                    Dim vPage = NewTabPage(FD)
                    DicMonthPage.Add(FD, vPage)
                End If
            Next
            ' The result table's columns come from SR_C's SQL; its rows are built below, one for
            ' each month in range, in month order.
            Dim tCF_Total As DataTable = DC.GetTable(SR_C.SQL_Get_Main_CF_Month_Total, True)
            For O As Integer = 0 To DateDiff(DateInterval.Month, D1, D2)
                Dim FD As Date = DateAdd(DateInterval.Month, O, D1)
                AA.Debug_ShowTime("Start Month " & O)
                ' Every month in range has a UC at this point, because the loop above creates any
                ' missing pages.
                If DicMonthUC.Keys.Contains(FD) = True Then
                    Dim uc As ucSaleReport = DicMonthUC(FD)
                    Query_Page_Data(FD, uc)
                    Dim r = tCF_Total.NewRow
                    r("年") = FD.Year
                    r("月") = FD.Month
                    ' Year and month are set first, then CopyRowMost fills the rest from the
                    ' page's own total row.
                    DC.CopyRowMost(uc.drCF_Total, r)
                    tCF_Total.Rows.Add(r)
                End If
            Next
            Me.fgSRS.DataSource = tCF_Total
            SR_C.Format_CF_Total()
            Me.tssCompareShowInfo.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' The page Tag holds the month date; rbCFSaleMonth_Click reads it back to find the page's UC.
    ''' The caption is year.month without padding, for example "2018.3".
    ''' </summary>
    Private Function NewTabPage(ByVal Dx As Date) As C1DockingTabPage
        Dim vPage As New C1DockingTabPage
        vPage.Dock = DockStyle.Fill
        vPage.Visible = True
        vPage.Tag = Dx
        Me.dtSR.TabPages.Add(vPage)
        vPage.Text = Dx.Year & "." & Dx.Month

        Dim vUC As New ucSaleReport
        vUC.Dock = DockStyle.Fill
        vPage.Controls.Add(vUC)

        DicMonthUC.Add(Dx, vUC)

        Return vPage
    End Function
    ''' <summary>
    ''' DoEvents lets the status text repaint before a slow query. The type and date are set on the
    ''' UC before its query is called, and every query variant gets the shared SR_C. For AW and AWS
    ''' no Case matches, so only the type and month are set.
    ''' </summary>
    Private Sub Query_Page_Data(ByVal Dx As Date, ByVal uc As ucSaleReport)
        Me.tssCompareShowInfo.Text = "查询" & Dx.Year & "." & Dx.Month & "报表"
        Application.DoEvents()
        uc.IniType(SaleReport)
        uc.Ini_Date(Dx.Year, Dx.Month)
        Select Case SaleReport
            Case t_Sale_Report.SaleReportType.Company, t_Sale_Report.SaleReportType.Companys
                uc.rbQueryAgain_Click(SR_C)
            Case t_Sale_Report.SaleReportType.Company_Zenlevo_Business, t_Sale_Report.SaleReportType.Companys_Zenlevo_Business
                uc.rbQueryZenleVo_Click(SR_C)
            Case t_Sale_Report.SaleReportType.Company_Shanghai_DF, t_Sale_Report.SaleReportType.Companys_Shanghai_DF
                uc.rbQueryShangHai_Click(SR_C)
        End Select
    End Sub

    ''' <summary>
    ''' Runs the sum checks on the summary grid first, then on each cached month page, including
    ''' pages outside the current range.
    ''' </summary>
    Private Sub rbCheck_CF_Click(sender As Object, e As EventArgs) Handles rbCheck_CF.Click
        SimpleCheck_CF(Me.fgSRS)
        For Each uc In DicMonthUC.Values
            uc.SimpleCheck()
        Next
    End Sub

    ''' <summary>
    ''' Each call names a target column, its source columns, and a +1 or −1 for each source in the
    ''' same order. The first call reads as 本月结余 set against 上月结余 + 本月入库小计 + 其它入库 − 客户提取小计 − 零售出库 −
    ''' 组装分拆 − 其它出库. The loop covers every non-fixed row.
    ''' </summary>
    Sub SimpleCheck_CF(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid)
        For j = fg.Rows.Fixed To fg.Rows.Count - 1
            frmSR.Simple_Check_Sum(fg, j, "本月结余", New List(Of String)({"上月结余", "本月入库小计", "其它入库", "客户提取小计", "零售出库", "组装分拆", "其它出库"}), New List(Of Integer)({1, 1, 1, -1, -1, -1, -1}))
            frmSR.Simple_Check_Sum(fg, j, "结算本月结余", New List(Of String)({"结算上月结余", "结算本月入库", "结算数量", "销售调整数量"}), New List(Of Integer)({1, 1, -1, 1}))
            frmSR.Simple_Check_Sum(fg, j, "结余金额", New List(Of String)({"结算上月结余金额", "客户提取金额", "结算金额", "结算价差金额", "销售调整金额"}), New List(Of Integer)({1, 1, -1, 1, 1}))
            frmSR.Simple_Check_Sum(fg, j, "应收款本月结余", New List(Of String)({"应收款上月结余", "本月票额", "回款小计", "三包罚款"}), New List(Of Integer)({1, 1, -1, 1}))
        Next
    End Sub
    Private NoteManager As CellNoteManager
    Private Sub frmSR_Union_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        NoteManager = New CellNoteManager(Me.fgSRS)
        NoteManager.ShowOpMenu = False
    End Sub

    ''' <summary>
    ''' Company and Company_Zenlevo_Business move to Company_Shanghai_DF, and the Companys pair
    ''' moves to Companys_Shanghai_DF. A type already on Shanghai, or AW/AWS, is left unchanged. The
    ''' currency menu is not rebuilt here.
    ''' </summary>
    Private Sub rbQueryShangHai_Click(sender As Object, e As EventArgs) Handles rbQueryShangHai.Click
        If SaleReport = t_Sale_Report.SaleReportType.Company_Zenlevo_Business Or
            SaleReport = t_Sale_Report.SaleReportType.Company Then
            Me.SaleReport = t_Sale_Report.SaleReportType.Company_Shanghai_DF
        End If
        If SaleReport = t_Sale_Report.SaleReportType.Companys_Zenlevo_Business Or
            SaleReport = t_Sale_Report.SaleReportType.Companys Then
            Me.SaleReport = t_Sale_Report.SaleReportType.Companys_Shanghai_DF
        End If

        Exe_Query()
    End Sub

    ''' <summary>
    ''' Mirror of the Shanghai button: the base or Shanghai type of each family moves to its
    ''' Zenlevo_Business type before the query runs.
    ''' </summary>
    Private Sub rbQueryZenleVo_Click(sender As Object, e As EventArgs) Handles rbQueryZenleVo.Click
        If SaleReport = t_Sale_Report.SaleReportType.Company Or
            SaleReport = t_Sale_Report.SaleReportType.Company_Shanghai_DF Then
            Me.SaleReport = t_Sale_Report.SaleReportType.Company_Zenlevo_Business
        End If
        If SaleReport = t_Sale_Report.SaleReportType.Companys Or
            SaleReport = t_Sale_Report.SaleReportType.Companys_Shanghai_DF Then
            Me.SaleReport = t_Sale_Report.SaleReportType.Companys_Zenlevo_Business
        End If
        Exe_Query()
    End Sub

    ''' <summary>
    ''' With no list, the menu holds only the basic currency. Otherwise the selected item is the one
    ''' whose f_Currency matches ShowCurrency; if none matches, the first item is selected, and if
    ''' several match, the last one is. Each rebuild clears the old buttons and attaches the click
    ''' handler to the new ones.
    ''' </summary>
    Sub Ini_MoneyKind(ByVal CurrencyList As List(Of t_Currency), ByVal ShowCurrency As t_Currency)
        Me.cboMoneyKind.Items.Clear()
        If CurrencyList Is Nothing Then
            Me.cboMoneyKind.Items.Clear()
            Dim vCurrency = t_Currency.Get_Basic_Currency()
            Dim vRibbonItem = New C1.Win.C1Ribbon.RibbonButton(vCurrency.f_Currency)
            vRibbonItem.Tag = vCurrency
            Me.cboMoneyKind.Items.Add(vRibbonItem)
            Me.cboMoneyKind.SelectedIndex = 0
            AddHandler vRibbonItem.Click, AddressOf Currency_Item_Click
            Exit Sub
        End If

        Dim SelectIndex As Integer = 0
        For i As Integer = 0 To CurrencyList.Count - 1
            Dim vRibbonItem = New C1.Win.C1Ribbon.RibbonButton(CurrencyList(i).f_Currency)
            vRibbonItem.Tag = CurrencyList(i)
            Me.cboMoneyKind.Items.Add(vRibbonItem)
            If CurrencyList(i).f_Currency = ShowCurrency.f_Currency Then
                SelectIndex = i
            End If
            AddHandler vRibbonItem.Click, AddressOf Currency_Item_Click
        Next
        Me.cboMoneyKind.SelectedIndex = SelectIndex
    End Sub

    ''' <summary>
    ''' The switch happens only while the type is exactly Company; for every other type a click
    ''' changes nothing.
    ''' </summary>
    Private Sub Currency_Item_Click(sender As Object, e As EventArgs)
        If TypeOf sender Is C1.Win.C1Ribbon.RibbonButton Then
            Dim CR = CType(sender, C1.Win.C1Ribbon.RibbonButton)
            Dim tc As t_Currency = CR.Tag
            If SaleReport = t_Sale_Report.SaleReportType.Company Then
                Switch_Currency(tc)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the summary from the existing pages without creating new ones: each cached month in
    ''' range redraws in the chosen currency, and then its total row is copied again just as in
    ''' Exe_Query.
    ''' </summary>
    Private Sub Switch_Currency(ByVal tc As t_Currency)
        Dim D1 As Date = dtpFromMonth.Value.Date
        Dim D2 As Date = dtpToMonth.Value.Date
        D1 = DC.GetMonth_FirstDay(D1)
        D2 = DC.GetMonth_FirstDay(D2)
        If DateDiff(DateInterval.Month, D1, D2) >= 0 Then

            Dim tCF_Total As DataTable = DC.GetTable(SR_C.SQL_Get_Main_CF_Month_Total, True)
            For O As Integer = 0 To DateDiff(DateInterval.Month, D1, D2)
                Dim FD As Date = DateAdd(DateInterval.Month, O, D1)
                If DicMonthUC.Keys.Contains(FD) = True Then
                    Me.tssCompareShowInfo.Text = "正在加载" & FD.ToShortDateString
                    Application.DoEvents()
                    Dim uc As ucSaleReport = DicMonthUC(FD)
                    Page_Switch_Currency(uc, tc)
                    Dim r = tCF_Total.NewRow
                    r("年") = FD.Year
                    r("月") = FD.Month
                    DC.CopyRowMost(uc.drCF_Total, r)
                    tCF_Total.Rows.Add(r)
                End If
            Next
            Me.fgSRS.DataSource = tCF_Total
            SR_C.Format_CF_Total()
            Me.tssCompareShowInfo.Text = ""
        End If

    End Sub
    Private Sub Page_Switch_Currency(ByVal uc As ucSaleReport, ByVal tc As t_Currency)
        uc.Show_Currency_Sale_Report(tc)
    End Sub

    ''' <summary>
    ''' Cell notes on fgSRS are cleared before saving. The flags write the fixed header cells and
    ''' visible cells only, values as displayed, with merged ranges kept.
    ''' </summary>
    Private Sub rbExportExcel_Click(sender As Object, e As EventArgs) Handles rbExportExcel.Click
        Dim tSaveFile As New SaveFileDialog
        tSaveFile.Title = "保存历月销售汇总表"

        tSaveFile.Filter = "xls文件|*.xls"

        If tSaveFile.ShowDialog() = DialogResult.OK Then
            Dim strDirectory As String = tSaveFile.FileName
            NoteManager.ClearNotes()
            C1_Common.CCommon.SaveExcel(fgSRS, strDirectory, "历月销售汇总表", C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or C1.Win.C1FlexGrid.FileFlags.VisibleOnly Or C1.Win.C1FlexGrid.FileFlags.AsDisplayed Or C1.Win.C1FlexGrid.FileFlags.LoadMergedRanges)

        End If
    End Sub

    ''' <summary>
    ''' The status label shows a summary of the cells currently selected in fgSRS.
    ''' </summary>
    Private Sub fgSRS_SelChange(sender As Object, e As EventArgs) Handles fgSRS.SelChange
        lblSum.Text = C1_Common.CCommon.CFG_SelectedCell_Sum_String(fgSRS)
    End Sub

    ''' <summary>
    ''' Works only when the selected tab carries a month date in its Tag, that month has a cached
    ''' UC, and the UC reports a CF ID above zero; otherwise nothing happens.
    ''' </summary>
    Private Sub rbCFSaleMonth_Click(sender As Object, e As EventArgs) Handles rbCFSaleMonth.Click

        Dim vTabPage As C1.Win.C1Command.C1DockingTabPage = CType(dtSR.SelectedTab, C1.Win.C1Command.C1DockingTabPage)
        If TypeOf vTabPage.Tag Is Date Then
            Dim MonthDate As Date = vTabPage.Tag
            If DicMonthUC.Keys.Contains(MonthDate) Then
                Dim uc As ucSaleReport = CType(DicMonthUC(MonthDate), ucSaleReport)
                Dim CF_ID As Integer = uc.Get_Current_CF_ID
                If CF_ID > 0 Then
                    Show_CF_Month_Sale(CF_ID)
                End If
            End If
        End If

    End Sub
    Sub Show_CF_Month_Sale(ByVal CF_ID As Integer)
    End Sub

End Class
