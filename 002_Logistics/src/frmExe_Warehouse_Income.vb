' Handles warehouse receipt of incoming items from this form. It starts or resumes a to-warehouse
' take in a maximized frmToWarehouse dialog, lists pending incoming records and their boxes in two
' grids, and reprints existing box labels. Both query buttons run the same load and differ only in
' which container they show. Label reprinting reads IDs from the current row of fgBox_Warehouse,
' so it needs a query to have filled that grid first.
Imports C1.Win.C1FlexGrid
Imports C1_Common.CCommon
Imports ERP
Public Class frmExe_Warehouse_Income
    Private Sub fmExe_Warehouse_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub
    Private Sub rbToWarehouse_Take_Click(sender As Object, e As EventArgs) Handles rbToWarehouse_Take.Click
        Using frm As New frmToWarehouse
            frm.WindowState = FormWindowState.Maximized
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub rbQueryToWarehouse_Click(sender As Object, e As EventArgs) Handles rbQueryToWarehouse.Click
        ' Reloads both grids and then shows the record view while hiding the box view.
        LoadProcessingDII_ToWarehouse(fgII_Warehosue)
        csDII.Visible = True
        csDII_Box.Visible = False
    End Sub
    Private Sub rbQueryToWarehouse_Box_Click(sender As Object, e As EventArgs) Handles rbQueryToWarehouse_Box.Click
        ' Runs the same load as the record query; only the visibility of the two containers is
        ' swapped.
        LoadProcessingDII_ToWarehouse(fgII_Warehosue)
        csDII.Visible = False
        csDII_Box.Visible = True
    End Sub

    Private Sub Format_fgII(fg As C1FlexGrid)
        cfg_AutoSize_Columns(fg, "DII_ID,日期,Item_ID,公司,车间,Supplier_ID,版本,件数,返工,报检,检验,评审,交付,完全交付,记账", 0)
        cfg_Format_Columns(fg, "数量,包装数量", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(fg, "数量,包装数量,批次,录入", 0)
    End Sub
    ''' <summary>
    ''' Fills the passed grid with incoming records, but always fills fgBox_Warehouse with the box
    ''' rows, whatever grid is passed in.
    ''' </summary>
    Private Sub LoadProcessingDII_ToWarehouse(fgx As C1FlexGrid)
        Dim dt As DataTable = ERP.t_DS_Item_Income.dtGetProcessingDII_ToWarehouse_Income()
        fgx.DataSource = dt
        Format_fgII(fgx)
        cfg_Hide_Columns(fgx, "DII_ID,Supplier_ID,录入,过程状态,公司,返工,检验,检验报告,评审,处理,发出日期,交付,完全交付,记账", False)
        Dim dtx As DataTable = ERP.t_DS_Item_Income.dtGetProcessingDII_ToWarehouse_Income_Boxes()
        fgBox_Warehouse.DataSource = dtx
        cfg_Hide_Columns(fgBox_Warehouse, "DIII_ID,DII_ID,Supplier_ID,SMT_ID,SMM_ID,SMLI_ID", False)
        cfg_Hide_Columns(fgBox_Warehouse, "标签", False)
        cfg_Format_Columns(fgBox_Warehouse, "数量", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(fgBox_Warehouse, "Item_ID,No,版本,装载,入库", 0)

        ' Clears old merged ranges before adding new ones, so repeated queries do not leave ranges
        ' from an earlier, possibly shorter, data set.
        fgBox_Warehouse.MergedRanges.Clear()
        ' Custom merging makes the grid use the ranges that the MergeCol calls add; each call
        ' passes DII_ID as the grouping column for one shared item column.
        fgBox_Warehouse.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "Item_ID")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "图号")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "名称")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "规格")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "版本")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "供应商")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "发出日期")
    End Sub


    Private Sub rbToWarehouse_Take_Resume_Click(sender As Object, e As EventArgs) Handles rbToWarehouse_Take_Resume.Click
        ' When there is no unfinished send, nothing opens.
        Dim unfinished As t_DS_Item_Income_Send = t_DS_Item_Income_Send.Get_My_Last_Unfinished_Send()
        If Not unfinished Is Nothing Then
            Dim frm As New frmToWarehouse(unfinished)
            frm.WindowState = FormWindowState.Maximized
            Try
                ' Selects the first box row; any failure here, such as a grid with no data rows,
                ' is ignored so the dialog still opens.
                frm.fgBOX.Row = 1
            Catch ex As Exception
            End Try
            frm.ShowDialog()
        End If
    End Sub

    Private Sub rbClose_Click(sender As Object, e As EventArgs) Handles rbClose.Click
        Me.Close()
    End Sub

    Private Sub rbReprintLabel_Click(sender As Object, e As EventArgs) Handles rbReprintLabel.Click
        ' Any ID that is not positive is skipped. For example, a row with only a lot item ID
        ' builds a one-item list, and a row with no IDs opens no dialog.
        Dim li_ID As Long = Get_Current_Row_ID(fgBox_Warehouse, "SMLI_ID")
        Dim ma_ID As Long = Get_Current_Row_ID(fgBox_Warehouse, "SMM_ID")
        Dim ta_ID As Long = Get_Current_Row_ID(fgBox_Warehouse, "SMT_ID")
        Dim btl As New List(Of DataControl.BaseTable)
        If li_ID > 0 Then
            btl.Add(New t_Supplier_Manu_Lot_Item(li_ID))
        End If
        If ma_ID > 0 Then
            btl.Add(New t_Supplier_Manu_Middle_Box(ma_ID))
        End If
        If ta_ID > 0 Then
            btl.Add(New t_Supplier_Manu_Top_Box(ta_ID))
        End If
        If btl.Count > 0 Then
            Using f As Form = New Web_Supplier_Service.frmPrintExistBoxLabelList(btl)
                f.StartPosition = FormStartPosition.CenterParent
                f.ShowDialog()
            End Using
        End If


    End Sub
End Class
