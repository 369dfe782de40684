' A form for returning items from work centers to the warehouse. The two query buttons load the
' same pending-return data into an item grid and a box grid. They then toggle which of the two
' panels is visible. The take and resume buttons open frmToWarehouse as a maximized modal dialog,
' and resume passes in the user's last unfinished send. Reprinting reads the label IDs from the
' selected box row.
Imports C1.Win.C1FlexGrid
Imports C1_Common.CCommon
Imports ERP
Public Class frmExe_Warehouse_ItemReturnFromWC

    Private Sub rbToWarehouse_Take_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbToWarehouse_Take.Click
        Dim cf As New frmToWarehouse
        cf.WindowState = FormWindowState.Maximized
        cf.ShowDialog()
    End Sub

    Private Sub rbQueryToWarehouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryToWarehouse.Click
        ' Both grids are reloaded here. Only the panel visibility below decides which view the
        ' user sees.
        LoadProcessingDII_ToWarehouse(fgII_Warehosue)
        csDII.Visible = True
        csDII_Box.Visible = False
    End Sub

    Private Sub Format_fgII(ByVal fg As C1FlexGrid)
        cfg_AutoSize_Columns(fg, "DII_ID,日期,Item_ID,公司,车间,Supplier_ID,版本,件数,返工,报检,检验,评审,交付,完全交付,记账", 0)
        cfg_Format_Columns(fg, "数量,包装数量", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(fg, "数量,包装数量,批次,录入", 0)
    End Sub

    ''' <summary>
    ''' Fills the passed grid with item rows, but always fills fgBox_Warehouse with box rows. Both
    ''' views therefore stay in sync after either query.
    ''' </summary>
    Private Sub LoadProcessingDII_ToWarehouse(ByVal fgx As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim dt As DataTable = t_DS_Item_Income.dtGetProcessingDII_ToWarehouse_Return
        fgx.DataSource = dt
        Format_fgII(fgx)

        cfg_Hide_Columns(fgx, "DII_ID,Supplier_ID,录入,过程状态,公司,返工,检验,检验报告,评审,处理,发出日期,交付,完全交付,记账", False)

        Dim dt_1 As DataTable = t_DS_Item_Income.dtGetProcessingDII_ToWarehouse_Return_Boxes
        fgBox_Warehouse.DataSource = dt_1
        cfg_Hide_Columns(fgBox_Warehouse, "DIII_ID,DII_ID,Supplier_ID,SMT_ID,SMM_ID,SMLI_ID", False)
        cfg_Hide_Columns(fgBox_Warehouse, "标签", False)

        cfg_Format_Columns(fgBox_Warehouse, "数量", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(fgBox_Warehouse, "Item_ID,No,版本,装载,入库", 0)
        ' Ranges from a previous load are cleared first so merges do not accumulate across
        ' reloads. Custom merging makes the grid honour only the ranges added by MergeCol.
        fgBox_Warehouse.MergedRanges.Clear()
        fgBox_Warehouse.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        ' Each call pairs DII_ID with one descriptive column, so every such column is handled per
        ' DII_ID.
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "Item_ID")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "图号")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "名称")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "规格")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "版本")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "供应商")

    End Sub


    Private Sub rbToWarehouse_Take_Resume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbToWarehouse_Take_Resume.Click
        ' Nothing opens when there is no unfinished send.
        Dim dobj As t_DS_Item_Income_Send = t_DS_Item_Income_Send.Get_My_Last_Unfinished_Send
        If Not dobj Is Nothing Then
            Dim cf As New frmToWarehouse(dobj)
            cf.WindowState = FormWindowState.Maximized
            Try
                ' Selecting the first box row may throw, for example with too few rows. The
                ' exception is ignored so the dialog still opens.
                cf.fgBOX.Row = 1
            Catch ex As Exception

            End Try

            cf.ShowDialog()
        End If
    End Sub

    Private Sub rbClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbClose.Click
        Me.Close()
    End Sub

    Private Sub rbQueryToWarehouse_Box_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryToWarehouse_Box.Click
        LoadProcessingDII_ToWarehouse(fgII_Warehosue)
        csDII.Visible = False
        csDII_Box.Visible = True
    End Sub

    Private Sub rbReprintLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbReprintLabel.Click
        ' IDs of zero or less are skipped below, so only the levels present on the selected box
        ' row are reprinted, added in lot, middle, top order.
        Dim SMLI_ID As Long = Get_Current_Row_ID(fgBox_Warehouse, "SMLI_ID")
        Dim SMM_ID As Long = Get_Current_Row_ID(fgBox_Warehouse, "SMM_ID")
        Dim SMT_ID As Long = Get_Current_Row_ID(fgBox_Warehouse, "SMT_ID")
        Dim objs As New List(Of DataControl.BaseTable)
        If SMLI_ID > 0 Then objs.Add(New t_Supplier_Manu_Lot_Item(SMLI_ID))
        If SMM_ID > 0 Then objs.Add(New t_Supplier_Manu_Middle_Box(SMM_ID))
        If SMT_ID > 0 Then objs.Add(New t_Supplier_Manu_Top_Box(SMT_ID))
        Dim cf As New Web_Supplier_Service.frmPrintExistBoxLabelList(objs)
        cf.StartPosition = FormStartPosition.CenterParent
        cf.ShowDialog()
    End Sub
End Class
