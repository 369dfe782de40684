' Shows incoming-material records at different stages of handling, one button handler per stage,
' all in the grid fg. Each handler fetches a DataTable, detaches the old data, binds the new table
' and then shapes the columns. Most handlers share Format_DII for that shaping and read the filter
' text from txtFilter. The in-transit view formats the grid itself and ignores the filter. It also
' switches the grid to custom merging so that one shipment's supplier and logistics details can
' span its item rows.
Imports ERP.Model
Imports ERP.DAL.SQLDirectCS
Imports DataControl.RALDATECDataGridView
Imports C1.Win.C1Command
Imports C1.Win.C1Input
Imports C1_Common.CCommon
Imports ERP.t_DS_Item_Income_Status
Imports C1.Win.C1BarCode
Imports ERP.t_DS_Item_Income
Imports ERP.t_DS_Item_Incoming
Imports ERP.BaseInfo.LoadFile
Public Class frmLogisticsPublicQuery

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    '查询在途
    Private Sub rbQueryIncomeOnWay_Click(sender As System.Object, e As System.EventArgs) Handles rbQueryIncomeOnWay.Click
        Query_OnWay(fg)
    End Sub

    ''' <summary>
    ''' Receives the grid as a parameter, unlike the other handlers, which use fg directly. Its
    ''' query takes no arguments, so the result does not depend on txtFilter.
    ''' </summary>
    Private Sub Query_OnWay(ByVal fgOnway As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim dt As DataTable
        dt = t_DS_Item_Income.dtGetProcessingDII_SupplierOnWay()

        ' Clearing DataSource before assigning the new table forces the grid to drop the columns
        ' of the previous view. The next view may have a different set of columns.
        fgOnway.DataSource = Nothing
        fgOnway.DataSource = dt

        ' Old merged ranges are cleared after binding here, but before binding in the other
        ' handlers. Either way they are gone before the MergeCol calls below add new ones.
        fgOnway.MergedRanges.Clear()
        ' Only this handler sets AllowMerging. The other handlers leave whatever mode was last
        ' set, so after this view it stays Custom.
        fgOnway.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom

        MergeCol(fgOnway, 1, "公司")
        MergeCol(fgOnway, 1, "车间")
        ' From here on each call also passes DSIM_ID, which ties the supplier, contact and
        ' logistics columns to that ID column. 公司 and 车间 above are merged without it.
        MergeCol(fgOnway, 1, "DSIM_ID", "供应商")
        '设置供应商，供方联系人等合并
        MergeCol(fgOnway, 1, "DSIM_ID", "供方联系人")
        MergeCol(fgOnway, 1, "DSIM_ID", "供方联系电话")
        MergeCol(fgOnway, 1, "DSIM_ID", "发货单号")
        MergeCol(fgOnway, 1, "DSIM_ID", "发货时间")
        MergeCol(fgOnway, 1, "DSIM_ID", "需用时")
        MergeCol(fgOnway, 1, "DSIM_ID", "已用时")
        MergeCol(fgOnway, 1, "DSIM_ID", "剩余时")
        MergeCol(fgOnway, 1, "DSIM_ID", "物流公司")
        MergeCol(fgOnway, 1, "DSIM_ID", "物流号")
        MergeCol(fgOnway, 1, "DSIM_ID", "物流联系人")
        MergeCol(fgOnway, 1, "DSIM_ID", "物流联系电话")
        MergeCol(fgOnway, 1, "DSIM_ID", "接收联系人")
        MergeCol(fgOnway, 1, "DSIM_ID", "接收联系人电话")

        ' Hides DSIM_ID as well as the three ID columns that Format_DII hides. DSIM_ID is needed
        ' for merging but is not shown.
        cfg_Hide_Columns(fgOnway, "DSIM_ID,Company_ID,Supplier_ID,DII_ID", False)

        cfg_Format_Columns(fgOnway, "发货时间", "yyyy/MM/dd HH:mm")
        cfg_Format_Columns(fgOnway, "数量,散件", "###,###,###,###,###,##0.####")

        cfg_AutoSize_Columns(fgOnway, "Item_ID,数量,件数,散件,版本,规格", 0)
        cfg_AutoSize_Columns(fgOnway, "需用时,已用时,剩余时", 0)
        cfg_Set_Width(fgOnway, "供方联系人,供方联系电话,物流公司,物流号,物流联系人,物流联系电话,接收联系人,接收联系人电话", 54)
        ' Rows(0) is the header row. It is made 40 high, presumably so the long column captions
        ' fit in the narrow 54-wide columns set above.
        fgOnway.Rows(0).Height = 40
        cfg_Set_Width(fgOnway, "公司,车间", 60)

    End Sub

#Region "来料区库存"

    '外协供应商区
    Private Sub rbIncomeAreaInv_Click(sender As System.Object, e As System.EventArgs) Handles rbIncomeAreaInv.Click
        Dim dt As DataTable
        dt = t_DS_Item_Income.dtGetProcessingDII_Supplier(txtFilter.Text.Trim)

        fg.DataSource = Nothing
        fg.MergedRanges.Clear()
        fg.DataSource = dt
        Format_DII()
    End Sub

    ''' <summary>
    ''' Always called after fg.DataSource is assigned, because it shapes whatever columns the newly
    ''' bound table has. It expects the columns named here to exist in every view that uses it.
    ''' </summary>
    Sub Format_DII()
        cfg_Hide_Columns(fg, "Company_ID,Supplier_ID,DII_ID", False)

        cfg_Format_Columns(fg, "数量,散件", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(fg, "Item_ID,数量,件数,散件,版本,规格", 0)
        fg.Rows(0).Height = 40
        cfg_Set_Width(fg, "公司,车间", 60)

    End Sub

    '自制
    Private Sub rbIncomeAreaInv1_Click(sender As System.Object, e As System.EventArgs) Handles rbIncomeAreaInv_Self.Click
        Dim dt As DataTable
        dt = t_DS_Item_Income.dtGetProcessingDII_Inner(txtFilter.Text.Trim)

        fg.DataSource = Nothing
        fg.MergedRanges.Clear()
        fg.DataSource = dt
        Format_DII()
    End Sub

#End Region

    '待检验
    Private Sub rbQueryNeedIQC_Click(sender As System.Object, e As System.EventArgs) Handles rbQueryNeedIQC.Click
        Dim strFilter As String = txtFilter.Text.Trim

        ' The status value chooses the stage, and DateOption.None passes no date limit. The four
        ' status handlers differ only in this value.
        Dim dt As DataTable = dtLoadProcessingDII_State(enDII_Status.waitIQ, ERP.DateOption.None, strFilter)

        fg.DataSource = Nothing
        fg.MergedRanges.Clear()
        fg.DataSource = dt
        Format_DII()
    End Sub

    '待评审
    Private Sub rbQueryToReview_Click(sender As System.Object, e As System.EventArgs) Handles rbQueryToReview.Click
        Dim strFilter As String = txtFilter.Text.Trim

        Dim dt As DataTable = dtLoadProcessingDII_State(enDII_Status.waitReview, ERP.DateOption.None, strFilter)

        fg.DataSource = Nothing
        fg.MergedRanges.Clear()
        fg.DataSource = dt
        Format_DII()
    End Sub

    '待返工
    Private Sub rbNeedToRework_Click(sender As System.Object, e As System.EventArgs) Handles rbNeedToRework.Click
        Dim strFilter As String = txtFilter.Text.Trim

        Dim dt As DataTable = dtLoadProcessingDII_State(enDII_Status.DII_Rework, ERP.DateOption.None, strFilter)

        fg.DataSource = Nothing
        fg.MergedRanges.Clear()
        fg.DataSource = dt
        Format_DII()
    End Sub

    '待入库
    Private Sub rbQueryIncomeNeedToSend_Click(sender As System.Object, e As System.EventArgs) Handles rbQueryIncomeNeedToSend.Click
        Dim strFilter As String = txtFilter.Text.Trim

        Dim dt As DataTable = dtLoadProcessingDII_State(enDII_Status.waitIncomeN, ERP.DateOption.None, strFilter)

        fg.DataSource = Nothing
        fg.MergedRanges.Clear()
        fg.DataSource = dt
        Format_DII()
    End Sub

    '半成品待入库
    Private Sub rbQueryAssemblyNeedToSend_Click(sender As System.Object, e As System.EventArgs) Handles rbQueryAssemblyNeedToSend.Click
        Dim dt As DataTable
        ' A separate query for semi-finished items, still filtered by the trimmed text in
        ' txtFilter.
        dt = t_DS_Item_Income.dtGetProcessingDII_Half_Product(txtFilter.Text.Trim)

        fg.DataSource = Nothing
        fg.MergedRanges.Clear()
        fg.DataSource = dt
        Format_DII()
    End Sub

    '查询待返回物料
    Private Sub rbQueryItemReturnNeedToSend_Click(sender As System.Object, e As System.EventArgs) Handles rbQueryItemReturnNeedToSend.Click
        Dim strFilter As String = txtFilter.Text.Trim
        Dim dt As DataTable
        ' This query takes no arguments, so the rows shown do not depend on the filter text.
        dt = t_DS_Item_Income.dtGetProcessingDII_ToWarehouse_Return()

        fg.DataSource = Nothing
        fg.MergedRanges.Clear()
        fg.DataSource = dt
        Format_DII()
    End Sub
End Class
