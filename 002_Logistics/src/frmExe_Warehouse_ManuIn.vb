' Production warehouse intake screen that opens the intake dialog, either fresh or resuming the
' user's last unfinished send, and lists pending inbound items and their boxes. Each query button
' fills both the item grid and the box grid through LoadProcessingDII_ToWarehouse, then shows one
' panel and hides the other. Label reprinting reads the IDs from the box grid's current row, so a
' box query must have been loaded first.
Imports C1.Win.C1FlexGrid
Imports C1_Common
Imports DataControl
Imports ERP
Imports Web_Supplier_Service

Public Class frmExe_Warehouse_ManuIn

#Region " 生产入库 "

    '生产入库(需要检验的项)
    Private Sub rbToWarehouse_Take_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbToWarehouse_Take.Click
        Dim mfrm As New frmToWarehouse()
        mfrm.WindowState = FormWindowState.Maximized
        mfrm.ShowDialog()
    End Sub
    '查询待检项
    Private Sub rbQueryToWarehouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryToWarehouse.Click
        ' This shares its loading routine with the box query, so only the visibility of the two
        ' panels differs between the buttons.
        LoadProcessingDII_ToWarehouse(fgII_Warehosue)
        Me.csDII.Visible = True
        Me.csDII_Box.Visible = False
    End Sub
    Private Sub Format_fgII(ByVal fg As C1FlexGrid)
        cfg_AutoSize_Columns(fg, _
                                    "DII_ID,日期,Item_ID,公司,车间,Supplier_ID,版本,件数,返工,报检,检验,评审,交付,完全交付,记账", _
                                    0)
        ' The quantity columns show up to four decimals and keep thousands separators.
        cfg_Format_Columns(fg, "数量,包装数量", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(fg, "数量,包装数量,批次,录入", 0)
    End Sub
    Private Sub LoadProcessingDII_ToWarehouse(ByVal fgx As C1FlexGrid)
        Dim dt As DataTable = t_DS_Item_Income.dtGetProcessingDII_ToWarehouse_ManuIn()
        fgx.DataSource = dt
        Format_fgII(fgx)
        cfg_Hide_Columns(fgx, "DII_ID,Supplier_ID,录入,过程状态,公司,返工,检验,检验报告,评审,处理,发出日期,交付,完全交付,记账", False)

        ' The box grid gets its own query, so both grids are refreshed on each load.
        dt = t_DS_Item_Income.dtGetProcessingDII_ToWarehouse_ManuIn_Boxes()
        Me.fgBox_Warehouse.DataSource = dt
        cfg_Hide_Columns(fgBox_Warehouse, "DIII_ID,DII_ID,Supplier_ID,SMT_ID,SMM_ID,SMLI_ID", False)
        cfg_Hide_Columns(fgBox_Warehouse, "标签", False)

        cfg_Format_Columns(Me.fgBox_Warehouse, "数量", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(fgBox_Warehouse, "Item_ID,No,版本,装载,入库", 0)
        ' Existing ranges are cleared before re-merging so repeated loads don't pile up ranges.
        ' Custom merging applies only the ranges that the MergeCol calls set, each grouping one
        ' item-description column by DII_ID.
        Me.fgBox_Warehouse.MergedRanges.Clear()
        Me.fgBox_Warehouse.AllowMerging = AllowMergingEnum.Custom
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "Item_ID")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "图号")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "名称")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "规格")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "版本")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "供应商")
    End Sub

    Private Sub rbToWarehouse_Take_Resume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbToWarehouse_Take_Resume.Click

        Dim iiSend As t_DS_Item_Income_Send = t_DS_Item_Income_Send.Get_My_Last_Unfinished_Send()
        ' If the user has no unfinished send, nothing opens.
        If iiSend Is Nothing Then Exit Sub
        Dim mfrm As New frmToWarehouse(iiSend)
        mfrm.WindowState = FormWindowState.Maximized
        Try
            ' Preselects the first box row. The empty catch lets the dialog still open when that
            ' row can't be selected.
            mfrm.fgBOX.Row = 1
        Catch ex As Exception

        End Try
        mfrm.ShowDialog()

    End Sub
    Private Sub rbClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbClose.Click
        Me.Close()
    End Sub
    Private Sub rbQueryToWarehouse_Box_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryToWarehouse_Box.Click
        LoadProcessingDII_ToWarehouse(fgII_Warehosue)
        Me.csDII.Visible = False
        Me.csDII_Box.Visible = True
    End Sub

    Private Sub rbReprintLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbReprintLabel.Click
        Dim SMLID As Long = Get_Current_Row_ID(fgBox_Warehouse, "SMLI_ID")
        Dim SMM_ID As Long = Get_Current_Row_ID(fgBox_Warehouse, "SMM_ID")
        Dim SMT_ID As Long = Get_Current_Row_ID(fgBox_Warehouse, "SMT_ID")
        ' Only IDs above zero add a label source, in lot item, middle box, top box order. For
        ' example, SMLI_ID 0, SMM_ID 12 and SMT_ID 5 give a list holding the middle box and then
        ' the top box.
        Dim sl As New List(Of BaseTable)
        If SMLID > 0 Then sl.Add(New t_Supplier_Manu_Lot_Item(SMLID))
        If (SMM_ID > 0) Then sl.Add(New t_Supplier_Manu_Middle_Box(SMM_ID))
        If (SMT_ID > 0) Then sl.Add(New t_Supplier_Manu_Top_Box(SMT_ID))
        Dim mf As Form = New frmPrintExistBoxLabelList(sl)
        mf.StartPosition = FormStartPosition.CenterParent
        mf.ShowDialog()
    End Sub

#End Region
End Class
