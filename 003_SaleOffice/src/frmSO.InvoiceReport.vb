' Drives the invoice and sales-report actions of the sales-office form. Each event handler first
' checks a permission through SHB.Check_Permit and reads either the current customer selection or
' the report date. It then calls t_Cu_Invoice or a SaleReport object and binds the returned
' DataTable to a grid, hiding and formatting columns by name. Invoice queries fill cfgInvoice, and
' entering a row there loads that invoice's lines, associated records and payments into three
' further grids. Each report build records its kind in SaleReport and keeps its report object in a
' matching field, and the check and stop buttons dispatch on those, so a report must be built
' before they do anything.
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Imports ERP
Imports ERP.t_FM_Fun
Imports ERP.ReportCls
Imports C1_Common.CCommon
Imports DataControl
Partial Public Class frmSO
    Inherits System.Windows.Forms.Form

#Region "Parameter"

#End Region

#Region "Query"
    ''' <summary>
    ''' Loads the invoices of the current customer selection into cfgInvoice. The typed filter text
    ''' is inserted at the top of the filter drop-down if it is not already listed, so it is kept as
    ''' history even when the query later exits for lack of warehouse entries.
    ''' </summary>
    Private Sub Query_Invoice_Current_Customer_Union()
        Cur_CF = Get_Current_CF()
        If Cur_CF Is Nothing Then Exit Sub
        Dim CII_Filter As String = cboInvoiceFilter.Text.Trim
        If Not cboInvoiceFilter.Items.Contains(CII_Filter) Then cboInvoiceFilter.Items.Insert(0, CII_Filter)
        Dim Data As DataTable
        Dim lsWBu_Warehouse As List(Of Bu)

        ' With an empty list nothing is queried and the grid keeps its previous contents. With
        ' exactly one entry the form's own iBu is passed instead of the list, and with two or more
        ' the whole list goes to the list overload.
        lsWBu_Warehouse = Wa.Get_Warehouse_Bu()
        If lsWBu_Warehouse.Count = 0 Then Exit Sub
        If lsWBu_Warehouse.Count = 1 Then
            Data = t_Cu_Invoice._Sale_Invoice_Get_Authorize(iBu, Bu.Get_Date_Option(cboInvoiceDate), Cur_CF.f_Customer_ID, Cur_CF.f_CF_ID, CII_Filter)
        Else
            Data = t_Cu_Invoice._Sale_Invoice_Get_Authorize(lsWBu_Warehouse, Bu.Get_Date_Option(cboInvoiceDate), Cur_CF.f_Customer_ID, Cur_CF.f_CF_ID, CII_Filter)
        End If

        ' Rebinding from Nothing makes the grid rebuild its columns from the new table before the
        ' hide, size and format calls address them by name.
        cfgInvoice.DataSource = Nothing
        cfgInvoice.DataSource = Data
        cfg_Hide_Columns(cfgInvoice, "customer_id,Ci_ID", False)
        cfg_AutoSize_Columns(cfgInvoice, "发票ID", 0)
        ' The first call shows up to ten decimals without trailing zeros and the second at most
        ' two, so 1234.567 shows as 1,234.567 under the first and 1,234.57 under the second.
        cfg_Format_Columns(cfgInvoice, "金额,税额", "###,###,###,###,###,##0.##########")
        cfg_Format_Columns(cfgInvoice, "含税金额", "###,###,###,###,###,##0.##")

    End Sub
    Private Sub rbQueryInvoiceDateErr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryInvoiceDateErr.Click
        If Not SHB.Check_Permit(en_Fun.SO_Invoice_Query_Auto, iBu, "AW_ID", AW.IDValue, 0, False) Then Exit Sub
        Query_Invoice_Date_ERR()

    End Sub
    ''' <summary>
    ''' Fills cfgInvoice from _Sale_Invoice_Get_Wrong_Date for AW. The warehouse list is only tested
    ''' for being empty, which leaves the grid unchanged; it is not passed to the query.
    ''' </summary>
    Private Sub Query_Invoice_Date_ERR()
        Dim lsWBu_Warehouse As List(Of Bu)

        lsWBu_Warehouse = Wa.Get_Warehouse_Bu()
        If lsWBu_Warehouse.Count = 0 Then Exit Sub
        Dim data As DataTable = t_Cu_Invoice._Sale_Invoice_Get_Wrong_Date(AW)
        cfgInvoice.DataSource = Nothing
        cfgInvoice.DataSource = data
        cfg_Hide_Columns(cfgInvoice, "customer_id,cf_id,Ci_ID", False)
        cfg_AutoSize_Columns(cfgInvoice, "发票ID", 0)
        cfg_Format_Columns(cfgInvoice, "含税金额", "###,###,###,###,###,##0.##")

    End Sub
#End Region

#Region "Invoice"
    ''' <summary>
    ''' Handles both the button and the ribbon entry. The dialog is built from the customer and CF
    ''' IDs of the current selection. Only an OK result reloads the list through
    ''' Query_Invoice_Current_Customer, and the Using block disposes the dialog in every case.
    ''' </summary>
    Private Sub btnNewInvoice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewInvoice.Click, rbNewInvoice.Click
        Cur_CF = Get_Current_CF()
        If Cur_CF Is Nothing Then Exit Sub
        If SHB.Check_Permit(en_Fun.SO_Invoice_Query_Auto, iBu, "AW_ID", AW.IDValue, 0, False) Then
            Using frm As New frmCustomer_Invoice(iBu, Cur_CF.f_Customer_ID, Cur_CF.f_CF_ID)
                If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Query_Invoice_Current_Customer()
                End If
            End Using
        End If

    End Sub
    ''' <summary>
    ''' Runs whenever the current cell of cfgInvoice changes, so each move re-queries three data
    ''' sets for the invoice in the current row. It returns early when nothing is bound, when the
    ''' bound table has no CI_ID column, or when the row yields an ID of zero or less. The view
    ''' permission is checked against ERP.ERP_RALDATEC.theBu rather than iBu.
    ''' </summary>
    Private Sub cfgInvoice_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgInvoice.EnterCell
        If cfgInvoice.DataSource Is Nothing Then Exit Sub
        If cfgInvoice.Cols.Contains("CI_ID") = False Then Exit Sub
        Dim CI_ID As Long
        CI_ID = Get_Current_Row_ID(cfgInvoice, "CI_ID")
        If CI_ID <= 0 Then Exit Sub
        If Not SHB.Check_Permit(en_Fun.SO_Invoice_View, ERP.ERP_RALDATEC.theBu, "", 0, 0, False) Then Exit Sub
        ' One t_Cu_Invoice built from the row's ID serves all three queries, filling dgvCII,
        ' cfgSV_CII and cfgInvoicePay in turn and replacing whatever they showed for the previous
        ' row.
        Dim iInv As New t_Cu_Invoice(CI_ID), Data As DataTable
        Data = iInv._Sale_Invoice_Get_Detail()
        dgvCII.DataSource = Data
        AA.DV_Hide_Columns(dgvCII, "cii_id,item_id,iv_id,ps_id,product_id", False)
        AA.DV_Format_Columns(dgvCII, "金额,税额,单价", "###,###,###,###,###,##0.##########")
        AA.DV_Format_Columns(dgvCII, "含税金额,数量", "###,###,###,###,###,##0.##")
        ' P1 shows the rate as a percentage with one decimal, so 0.13 appears as 13.0 with a
        ' percent sign; the exact spacing depends on the current culture.
        AA.DV_Format_Columns(dgvCII, "税率", "P1")
        Data = iInv._Sale_Invoice_Get_SV_Associate()
        cfgSV_CII.DataSource = Data
        cfg_Hide_Columns(cfgSV_CII, "cii_id,item_id,iv_id,ps_id,product_id,ac_title_id,cf_id", False)
        cfg_AutoSize_Columns(cfgSV_CII, "版本,币种", 0)
        cfg_Format_Columns(cfgSV_CII, "金额,数量,开票金额,开票数量", "###,###,###,###,###,##0.##")
        cfg_Format_Columns(cfgSV_CII, "单价,含税金额", "###,###,###,###,###,##0.##########")
        ' Turns on merging for the listed columns so that adjacent rows with equal values can be
        ' drawn as one cell.
        cfg_Set_Col_Merging(cfgSV_CII, "客户工厂,CF_ID,项目,产品通称,客户零件号,版本,科目", True)


        Data = iInv.Query_Who_Pay_Me()
        cfgInvoicePay.DataSource = Data
        cfg_Format_Columns(cfgInvoicePay, "金额,支付本发票金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Edits the invoice in the selected row. Here the dialog is constructed from the invoice ID
    ''' instead of the customer IDs, and the list is reloaded only after an OK result.
    ''' </summary>
    Private Sub rbUpdateInvoice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUpdateInvoice.Click
        If Not SHB.Check_Permit(en_Fun.SO_Invoice_Query_Auto, iBu, "AW_ID", AW.IDValue, 0, False) Then Exit Sub
        If cfgInvoice.DataSource Is Nothing Then Exit Sub
        Dim CI_ID As Long
        CI_ID = Get_Current_Row_ID(cfgInvoice, "CI_ID")
        If CI_ID <= 0 Then Exit Sub
        Using frm As New frmCustomer_Invoice(iBu, CI_ID)
            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Query_Invoice_Current_Customer()
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Deletes the selected invoice once two gates pass: the function permission for AW, and
    ''' Invoice_Authorize_View for the current role's HR_ID. No confirmation is asked; the delete
    ''' runs directly and the list is requeried afterwards.
    ''' </summary>
    Private Sub rbDeleteInvoice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDeleteInvoice.Click

        If Not SHB.Check_Permit(en_Fun.SO_Invoice_Query_Auto, iBu, "AW_ID", AW.IDValue, 0, False) Then Exit Sub
        If cfgInvoice.DataSource Is Nothing Then Exit Sub
        Dim CI_ID As Long
        CI_ID = Get_Current_Row_ID(cfgInvoice, "CI_ID")
        If CI_ID <= 0 Then Exit Sub
        If t_Cu_Invoice.Invoice_Authorize_View(CI_ID, theRole.HR_ID) = False Then
            Exit Sub
        End If

        t_Cu_Invoice.op_Customer_Invoice_Delete(iBu, CI_ID)
        Query_Invoice_Current_Customer()

    End Sub
    ''' <summary>
    ''' Lists invoices of the current CF that are past their payment due date, scoped to iBu alone.
    ''' Unlike the other queries, the hide list here leaves the invoice ID column visible, and that
    ''' column is auto-sized.
    ''' </summary>
    Private Sub rbInvoiceQueryDue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInvoiceQueryDue.Click
        If Not SHB.Check_Permit(en_Fun.SO_Invoice_Query_Auto, iBu, "AW_ID", AW.IDValue, 0, False) Then Exit Sub
        Cur_CF = Get_Current_CF()
        If Cur_CF Is Nothing Then Exit Sub

        Dim Data = t_Cu_Invoice._Sale_Invoice_Over_Pay_DueDate_Get_Authorize(iBu, Cur_CF.f_CF_ID)

        cfgInvoice.DataSource = Nothing
        cfgInvoice.DataSource = Data
        cfg_Hide_Columns(cfgInvoice, "customer_id,cf_id", False)
        cfg_AutoSize_Columns(cfgInvoice, "ci_Id", 0)
        cfg_Format_Columns(cfgInvoice, "金额,税额", "###,###,###,###,###,##0.##########")
        cfg_Format_Columns(cfgInvoice, "含税金额", "###,###,###,###,###,##0.##")
    End Sub
#End Region

#Region "Report"
    ''' <summary>
    ''' Both branches copy the year and month of dpReport into Ye and Mo before building. The
    ''' permission result only chooses between the full by-CF report and its _Q variant.
    ''' </summary>
    Private Sub rbStat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbStat.Click
        If SHB.Check_Permit(en_Fun.SO_Invoice_Mark_AsKT, iBu, "", 0, 0, True) Then
            Ye = dpReport.Value.Year
            Mo = dpReport.Value.Month
            Cal_And_Show_Report_CF()
        Else
            Ye = dpReport.Value.Year
            Mo = dpReport.Value.Month
            Cal_And_Show_Report_CF_Q()
        End If

    End Sub
    ''' <summary>
    ''' Builds the by-CF report. SaleReport is set first so the check and stop buttons route to the
    ''' SaleReport_ByCF created here, which replaces any earlier instance. The instance is given the
    ''' grids and the status label it writes to. The computed table is bound to fgMR before header
    ''' setup and merging run, and the obsolete-price and invoice-mismatch marks are applied after
    ''' Format_Data.
    ''' </summary>
    Private Sub Cal_And_Show_Report_CF()
        SaleReport = ERP.t_Sale_Report.SaleReportType.Cal_ByCF
        SaleReport_ByCF = New SaleReport_ByCF
        SaleReport_ByCF.Warehouse = Wa
        SaleReport_ByCF.AWarehouse = AW
        SaleReport_ByCF.Bu = iBu
        SaleReport_ByCF.Ac_Book = iBook
        SaleReport_ByCF.fgReport = fgMR
        SaleReport_ByCF.DgvDetail = dgvRDetail
        SaleReport_ByCF.ShowCellInfoLabel = tssCompareShowInfo
        ' True is passed for the full calculation. The customer and grouped builds further down
        ' pass False instead when their permission check fails.
        Dim Data = SaleReport_ByCF.Real_Time_Stat_Sale(Ye, Mo, True)
        fgMR.DataSource = Data
        SaleReport_ByCF.SetupColumnHeader()
        SaleReport_ByCF.Merge_Data()
        Format_Data()
        SaleReport_ByCF.MarkObsoletePrice()
        SaleReport_ByCF.MarkNotMatchInvoiceNot()
        ' Ye and Mo are appended as plain numbers, so month 3 appears as 3 with no leading zero.
        lblReport.Text = "统计报表 " & Ye & "年" & Mo & "月"
    End Sub
    ''' <summary>
    ''' Follows the same sequence as the by-CF build, registered as Cal_ByCF_Product and kept in
    ''' SaleReport_ByCF_Product, with product-level marking methods at the end.
    ''' </summary>
    Private Sub Cal_And_Show_Report_CF_Product()
        SaleReport = ERP.t_Sale_Report.SaleReportType.Cal_ByCF_Product
        SaleReport_ByCF_Product = New SaleReport_ByCF_Product
        SaleReport_ByCF_Product.Warehouse = Wa
        SaleReport_ByCF_Product.AWarehouse = AW
        SaleReport_ByCF_Product.Bu = iBu
        SaleReport_ByCF_Product.Ac_Book = iBook
        SaleReport_ByCF_Product.fgReport = fgMR
        SaleReport_ByCF_Product.DgvDetail = dgvRDetail
        SaleReport_ByCF_Product.ShowCellInfoLabel = tssCompareShowInfo
        Dim Data = SaleReport_ByCF_Product.Real_Time_Stat_Sale(Ye, Mo, True)
        fgMR.DataSource = Data
        SaleReport_ByCF_Product.SetupColumnHeader()
        SaleReport_ByCF_Product.Merge_Data()
        Format_Data()
        SaleReport_ByCF_Product.MarkObsoletePrice_Product()
        SaleReport_ByCF_Product.MarkNotMatchInvoiceNot_Product()
        lblReport.Text = "统计报表 " & Ye & "年" & Mo & "月"
    End Sub

    ''' <summary>
    ''' Used by rbStat_Click when the permission is not granted. It registers as Cal_ByCF, so
    ''' checking and stopping act on this SaleReport_ByCF exactly as for the full report. It uses
    ''' the _Q calculation, header and merge methods and skips both marking steps.
    ''' </summary>
    Private Sub Cal_And_Show_Report_CF_Q()
        SaleReport = ERP.t_Sale_Report.SaleReportType.Cal_ByCF
        SaleReport_ByCF = New SaleReport_ByCF
        SaleReport_ByCF.Warehouse = Wa
        SaleReport_ByCF.AWarehouse = AW
        SaleReport_ByCF.Bu = iBu
        SaleReport_ByCF.Ac_Book = iBook
        SaleReport_ByCF.fgReport = fgMR
        SaleReport_ByCF.DgvDetail = dgvRDetail
        SaleReport_ByCF.ShowCellInfoLabel = tssCompareShowInfo
        Dim Data = SaleReport_ByCF.Real_Time_Stat_Sale_Q(Ye, Mo)
        fgMR.DataSource = Data
        SaleReport_ByCF.SetupColumnHeader_Q()
        SaleReport_ByCF.Merge_Data_Q()
        Format_Data()
        lblReport.Text = "统计报表 " & Ye & "年" & Mo & "月"
    End Sub
    Private Sub SubTotal_Data()
        Dim C_KH_ID As Integer, C_XM_ID As Integer
        C_KH_ID = fgMR.Cols("客户").Index
        C_XM_ID = fgMR.Cols("项目").Index

    End Sub
    ''' <summary>
    ''' Shared formatting that every report build applies to fgMR after binding and merging.
    ''' </summary>
    Private Sub Format_Data()
        ' The frozen setting is taken from that column's position, so the leading columns up to it
        ' stay in view during horizontal scrolling. When the column is absent the frozen setting
        ' is left as it was.
        If fgMR.Cols.Contains("客户图号") Then fgMR.Cols.Frozen = fgMR.Cols("客户图号").Index
        Set_UserStyle(fgMR, "PS_ID,客户零件号,产品通称,名称,版本")
        ' Money totals use a fixed two-decimal format, so 1234.5 shows as 1,234.50. The quantity
        ' columns below drop trailing zeros and would show the same value as 1,234.5.
        cfg_Format_Columns(fgMR, "库存金额汇总,结余金额汇总,应收款上月结余,本月票额,转账,承兑,应收款本月结余,期初未结算金额,本月出库金额汇总,累计出库金额,累计结算金额汇总,累计回款,累计三包", "###,###,###,###,###,##0.00")
        cfg_Format_Columns(fgMR, "累计入库,累计出库,累计结算数量", "###,###,###,###,###,##0.##")
        cfg_Set_Width(fgMR, "No", 40)
        Set_Cell_Product_Image(fgMR)
        cfg_Mark_Row_No(fgMR)
    End Sub
    ''' <summary>
    ''' Applies the Format_Data styling to any grid passed in. It first hides CF_ID and Product_ID
    ''' and applies two-decimal formatting only to the two listed columns.
    ''' </summary>
    Private Sub Format_Data_InvTM(ByVal f As C1FlexGrid)
        cfg_Hide_Columns(f, "CF_ID", False)
        cfg_Hide_Columns(f, "Product_ID", False)
        Set_UserStyle(f, "PS_ID,客户零件号,产品通称,名称,版本")
        cfg_AutoSize_Columns(f, "版本,PS_ID", 0)
        cfg_Format_Columns(f, "库存超出金额,库存超出罚款额", "###,###,###,###,###,##0.00")
        cfg_Set_Width(f, "No", 40)
        Set_Cell_Product_Image(f)
        cfg_Mark_Row_No(f)
    End Sub

    ''' <summary>
    ''' Routes the check to whichever report object the last build registered in SaleReport. Each
    ''' helper returns at once if its object was never created, so a click before any report is
    ''' built has no effect.
    ''' </summary>
    Private Sub rbCheckReportWithDetailSum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCheckReportWithDetailSum.Click
        Select Case SaleReport
            Case ERP.t_Sale_Report.SaleReportType.Cal_ByCF
                Me.CheckReportWithDetailSum_CF()
            Case ERP.t_Sale_Report.SaleReportType.Cal_ByCu
                Me.CheckReportWithDetailSum_Customer()
            Case ERP.t_Sale_Report.SaleReportType.Cal_Group_ManySHB_CF
                Me.CheckReportWithDetailSum_ManySHB_CF()
            Case ERP.t_Sale_Report.SaleReportType.Cal_ByCu_ManySHB
                Me.CheckReportWithDetailSum_ManySHB_Cu()
            Case ERP.t_Sale_Report.SaleReportType.Cal_ByCF_Product
                Me.CheckReportWithDetailSum_CF_Product()
            Case ERP.t_Sale_Report.SaleReportType.Cal_Group_ManySHB_CF_Product
                Me.CheckReportWithDetailSum_ManySHB_CF_Product()
        End Select
    End Sub
    ''' <summary>
    ''' The stop button is visible only while CheckReportWithDetailSum runs and is hidden again when
    ''' the call returns. Because the call runs on the UI thread, a click on that button can be
    ''' handled only if the check lets window messages be processed while it works.
    ''' </summary>
    Private Sub CheckReportWithDetailSum_CF()
        If Me.SaleReport_ByCF Is Nothing Then Exit Sub
        rbCheckReportWithDetailSumStop.Visible = True
        Me.SaleReport_ByCF.CheckReportWithDetailSum()
        rbCheckReportWithDetailSumStop.Visible = False
    End Sub
    Private Sub CheckReportWithDetailSum_CF_Product()
        If Me.SaleReport_ByCF_Product Is Nothing Then Exit Sub
        rbCheckReportWithDetailSumStop.Visible = True
        Me.SaleReport_ByCF_Product.CheckReportWithDetailSum()
        rbCheckReportWithDetailSumStop.Visible = False
    End Sub
    Private Sub CheckReportWithDetailSum_Customer()
        If SaleReport_ByCu Is Nothing Then Exit Sub
        rbCheckReportWithDetailSumStop.Visible = True
        SaleReport_ByCu.CheckReportWithDetailSum()
        rbCheckReportWithDetailSumStop.Visible = False
    End Sub
    Private Sub CheckReportWithDetailSum_ManySHB_CF()
        If Me.SaleReport_ByCF_ManySHB Is Nothing Then Exit Sub
        rbCheckReportWithDetailSumStop.Visible = True
        Me.SaleReport_ByCF_ManySHB.CheckReportWithDetailSum()
        rbCheckReportWithDetailSumStop.Visible = False
    End Sub
    Private Sub CheckReportWithDetailSum_ManySHB_CF_Product()
        If Me.SaleReport_ByCF_ManySHB_Product Is Nothing Then Exit Sub
        rbCheckReportWithDetailSumStop.Visible = True
        Me.SaleReport_ByCF_ManySHB_Product.CheckReportWithDetailSum()
        rbCheckReportWithDetailSumStop.Visible = False
    End Sub
    Private Sub CheckReportWithDetailSum_ManySHB_Cu()
        If SaleReport_ByCu_ManySHB Is Nothing Then Exit Sub
        rbCheckReportWithDetailSumStop.Visible = True
        SaleReport_ByCu_ManySHB.CheckReportWithDetailSum()
        rbCheckReportWithDetailSumStop.Visible = False
    End Sub

    ''' <summary>
    ''' The button is hidden before dispatching. The stop request then goes to the report object
    ''' registered in SaleReport, and each stop helper ignores a report that was never built.
    ''' </summary>
    Private Sub rbCheckReportWithDetailSumStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCheckReportWithDetailSumStop.Click
        rbCheckReportWithDetailSumStop.Visible = False
        Select Case SaleReport
            Case ERP.t_Sale_Report.SaleReportType.Cal_ByCF
                Me.CheckReportWithDetailSum_CF_Stop()
            Case ERP.t_Sale_Report.SaleReportType.Cal_ByCu
                Me.CheckReportWithDetailSum_Customer_Stop()
            Case ERP.t_Sale_Report.SaleReportType.Cal_Group_ManySHB_CF
                Me.CheckReportWithDetailSum_ManySHB_CF_Stop()
            Case ERP.t_Sale_Report.SaleReportType.Cal_ByCu_ManySHB
                Me.CheckReportWithDetailSum_ManySHB_CU_Stop()
            Case ERP.t_Sale_Report.SaleReportType.Cal_ByCF_Product
                Me.CheckReportWithDetailSum_CF_Product_Stop()
            Case ERP.t_Sale_Report.SaleReportType.Cal_Group_ManySHB_CF_Product
                Me.CheckReportWithDetailSum_ManySHB_CF_Product_Stop()
        End Select

    End Sub
    ''' <summary>
    ''' These stop helpers are Public, unlike the starting helpers, so code outside the form can
    ''' halt a running check as well.
    ''' </summary>
    Public Sub CheckReportWithDetailSum_CF_Stop()
        If Me.SaleReport_ByCF Is Nothing Then Exit Sub
        Me.SaleReport_ByCF.CheckReportWithDetailSum_Stop()

    End Sub
    Public Sub CheckReportWithDetailSum_CF_Product_Stop()
        If Me.SaleReport_ByCF_Product Is Nothing Then Exit Sub
        Me.SaleReport_ByCF_Product.CheckReportWithDetailSum_Stop()

    End Sub
    Public Sub CheckReportWithDetailSum_Customer_Stop()
        If SaleReport_ByCu Is Nothing Then Exit Sub
        SaleReport_ByCu.CheckReportWithDetailSum_Stop()

    End Sub

#Region "Cu - Group"
    ''' <summary>
    ''' Builds the by-customer report, passing False for Cal_All_Col when the permission is denied
    ''' and True otherwise. Ye and Mo are set on both paths before the build.
    ''' </summary>
    Private Sub rbStat_CU_Group_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbStat_CU_Group.Click
        If Not SHB.Check_Permit(en_Fun.SO_Invoice_Mark_AsKT, iBu, "", 0, 0, True) Then
            Ye = dpReport.Value.Year
            Mo = dpReport.Value.Month
            Cal_And_Show_Report_Cu(False)
            Exit Sub
        End If
        Ye = dpReport.Value.Year
        Mo = dpReport.Value.Month
        Cal_And_Show_Report_Cu(True)
    End Sub
    ''' <summary>
    ''' Wired the same way as the by-CF build, registered as Cal_ByCu and kept in SaleReport_ByCu.
    ''' Only the obsolete-price mark follows; this report gets no invoice-mismatch pass.
    ''' </summary>
    Private Sub Cal_And_Show_Report_Cu(Optional ByVal Cal_All_Col As Boolean = True)
        SaleReport = ERP.t_Sale_Report.SaleReportType.Cal_ByCu
        SaleReport_ByCu = New SaleReport_ByCustomer
        SaleReport_ByCu.Warehouse = Wa
        SaleReport_ByCu.AWarehouse = AW
        SaleReport_ByCu.Bu = iBu
        SaleReport_ByCu.Ac_Book = iBook
        SaleReport_ByCu.fgReport = fgMR
        SaleReport_ByCu.DgvDetail = dgvRDetail
        SaleReport_ByCu.ShowCellInfoLabel = tssCompareShowInfo
        Dim Data = SaleReport_ByCu.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Col)
        fgMR.DataSource = Data
        SaleReport_ByCu.SetupColumnHeader()
        SaleReport_ByCu.Merge_Data()
        Format_Data()
        SaleReport_ByCu.MarkObsoletePrice()
        lblReport.Text = "统计报表 " & Ye & "年" & Mo & "月"
    End Sub
    Public Sub CheckReportWithDetailSum_ManySHB_CF_Stop()
        If Me.SaleReport_ByCF_ManySHB Is Nothing Then Exit Sub
        Me.SaleReport_ByCF_ManySHB.CheckReportWithDetailSum_Stop()

    End Sub
    Public Sub CheckReportWithDetailSum_ManySHB_CF_Product_Stop()
        If Me.SaleReport_ByCF_ManySHB_Product Is Nothing Then Exit Sub
        Me.SaleReport_ByCF_ManySHB_Product.CheckReportWithDetailSum_Stop()

    End Sub
    Public Sub CheckReportWithDetailSum_ManySHB_CU_Stop()
        If SaleReport_ByCu_ManySHB Is Nothing Then Exit Sub
        SaleReport_ByCu_ManySHB.CheckReportWithDetailSum_Stop()

    End Sub
#End Region

#Region "ManySHB"
    ''' <summary>
    ''' Ye and Mo are set before the permission check, so both branches build for the chosen month.
    ''' A denied check runs the build with Cal_All_Cols set to False.
    ''' </summary>
    Private Sub rbMergeManySHB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMergeManySHB.Click
        Ye = dpReport.Value.Year
        Mo = dpReport.Value.Month
        If Not SHB.Check_Permit(en_Fun.SO_Invoice_Mark_AsKT, iBu, "", 0, 0, True) Then
            Cal_And_Show_Report_ManySHB(False)
            Exit Sub
        End If
        Cal_And_Show_Report_ManySHB()
    End Sub
    ''' <summary>
    ''' Differs from the single-book builds by taking Ac_Books from Wa.Get_Warehouse_Ac_Books rather
    ''' than iBook. It ends with only the invoice-mismatch mark.
    ''' </summary>
    Private Sub Cal_And_Show_Report_ManySHB(Optional ByVal Cal_All_Cols As Boolean = True)
        SaleReport = ERP.t_Sale_Report.SaleReportType.Cal_Group_ManySHB_CF
        SaleReport_ByCF_ManySHB = New SaleReport_ByCF_ManySHB
        SaleReport_ByCF_ManySHB.Warehouse = Wa
        SaleReport_ByCF_ManySHB.AWarehouse = AW
        SaleReport_ByCF_ManySHB.Bu = iBu
        SaleReport_ByCF_ManySHB.Ac_Books = Wa.Get_Warehouse_Ac_Books
        SaleReport_ByCF_ManySHB.fgReport = fgMR
        SaleReport_ByCF_ManySHB.DgvDetail = dgvRDetail
        SaleReport_ByCF_ManySHB.ShowCellInfoLabel = tssCompareShowInfo
        Dim Data = SaleReport_ByCF_ManySHB.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
        fgMR.DataSource = Data
        SaleReport_ByCF_ManySHB.SetupColumnHeader()
        SaleReport_ByCF_ManySHB.Merge_Data()
        Format_Data()
        SaleReport_ByCF_ManySHB.MarkNotMatchInvoiceNot()
        lblReport.Text = "统计报表 " & Ye & "年" & Mo & "月"
    End Sub
    ''' <summary>
    ''' Product-level counterpart of the grouped by-CF build. It is registered as
    ''' Cal_Group_ManySHB_CF_Product, so the check and stop buttons reach
    ''' SaleReport_ByCF_ManySHB_Product.
    ''' </summary>
    Private Sub Cal_And_Show_Report_ManySHB_Product(Optional ByVal Cal_All_Cols As Boolean = True)
        SaleReport = ERP.t_Sale_Report.SaleReportType.Cal_Group_ManySHB_CF_Product
        SaleReport_ByCF_ManySHB_Product = New SaleReport_ByCF_ManySHB_Product
        SaleReport_ByCF_ManySHB_Product.Warehouse = Wa
        SaleReport_ByCF_ManySHB_Product.AWarehouse = AW
        SaleReport_ByCF_ManySHB_Product.Bu = iBu
        SaleReport_ByCF_ManySHB_Product.Ac_Books = Wa.Get_Warehouse_Ac_Books
        SaleReport_ByCF_ManySHB_Product.fgReport = fgMR
        SaleReport_ByCF_ManySHB_Product.DgvDetail = dgvRDetail
        SaleReport_ByCF_ManySHB_Product.ShowCellInfoLabel = tssCompareShowInfo
        Dim Data = SaleReport_ByCF_ManySHB_Product.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
        fgMR.DataSource = Data
        SaleReport_ByCF_ManySHB_Product.SetupColumnHeader()
        SaleReport_ByCF_ManySHB_Product.Merge_Data()
        Format_Data()
        SaleReport_ByCF_ManySHB_Product.MarkNotMatchInvoiceNot()
        lblReport.Text = "统计报表 " & Ye & "年" & Mo & "月"
    End Sub
    ''' <summary>
    ''' Uses the same permission pattern as rbMergeManySHB_Click, for the grouped by-customer
    ''' report.
    ''' </summary>
    Private Sub rbMergeManySHB_Cu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMergeManySHB_Cu.Click
        Ye = dpReport.Value.Year
        Mo = dpReport.Value.Month
        If Not SHB.Check_Permit(en_Fun.SO_Invoice_Mark_AsKT, iBu, "", 0, 0, True) Then
            Cal_And_Show_Report_CU_ManySHB(False)
            Exit Sub
        End If
        Cal_And_Show_Report_CU_ManySHB()
    End Sub
    ''' <summary>
    ''' Grouped by-customer build using the warehouse's account books. No marking step follows
    ''' Format_Data.
    ''' </summary>
    Private Sub Cal_And_Show_Report_CU_ManySHB(Optional ByVal Cal_All_Cols As Boolean = True)
        SaleReport = ERP.t_Sale_Report.SaleReportType.Cal_ByCu_ManySHB
        SaleReport_ByCu_ManySHB = New SaleReport_ByCustomer_ManySHB
        SaleReport_ByCu_ManySHB.Warehouse = Wa
        SaleReport_ByCu_ManySHB.AWarehouse = AW
        SaleReport_ByCu_ManySHB.Bu = iBu
        SaleReport_ByCu_ManySHB.Ac_Books = Wa.Get_Warehouse_Ac_Books
        SaleReport_ByCu_ManySHB.fgReport = fgMR
        SaleReport_ByCu_ManySHB.DgvDetail = dgvRDetail
        SaleReport_ByCu_ManySHB.ShowCellInfoLabel = tssCompareShowInfo
        Dim Data = SaleReport_ByCu_ManySHB.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
        fgMR.DataSource = Data
        SaleReport_ByCu_ManySHB.SetupColumnHeader()
        SaleReport_ByCu_ManySHB.Merge_Data()
        Format_Data()
        lblReport.Text = "统计报表 " & Ye & "年" & Mo & "月"
    End Sub

#End Region

    ''' <summary>
    ''' Clears the highlight from the rows of the old selection before marking the rows of the new
    ''' one, so only the current selection stays highlighted.
    ''' </summary>
    Private Sub fgMR_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgMR.AfterSelChange
        LeaveCell_Mark_PS_ID(e.OldRange)
        EnterCell_Mark_PS_ID(e.NewRange)

    End Sub
    ''' <summary>
    ''' Highlights each row from the range's top row to its bottom row through the Integer overload.
    ''' The range's columns play no part.
    ''' </summary>
    Sub EnterCell_Mark_PS_ID(ByVal R As CellRange)
        For I = R.TopRow To R.BottomRow
            EnterCell_Mark_PS_ID(I)
        Next
    End Sub

    ''' <summary>
    ''' Sets the Highlight style on five identifying cells of row R. Rows 0 and below are skipped,
    ''' as is any grid without a PS_ID column. Once PS_ID is present, the other four columns are
    ''' looked up by name without a check, so a grid that carries PS_ID must carry them too.
    ''' </summary>
    Sub EnterCell_Mark_PS_ID(ByVal R As Integer)
        If fgMR.Cols.Contains("PS_ID") = False OrElse R <= 0 Then Exit Sub
        Dim C As Integer
        With fgMR
            C = .Cols("PS_ID").Index
            .SetCellStyle(R, C, "Highlight")
            C = .Cols("名称").Index
            .SetCellStyle(R, C, "Highlight")
            C = .Cols("编码").Index
            .SetCellStyle(R, C, "Highlight")
            C = .Cols("客户图号").Index
            .SetCellStyle(R, C, "Highlight")
            C = .Cols("版本").Index
            .SetCellStyle(R, C, "Highlight")
        End With

    End Sub

#End Region

End Class
