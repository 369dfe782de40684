' Provides a window for bringing reworked incoming items into the warehouse. It can open the
' warehouse entry form empty, or reopen it with the current user's last unfinished send. It also
' lists pending rework items and their boxes, and reprints labels for the selected box row. Both
' query buttons run the same loader, which fills the item grid and the box grid together. They
' differ only in which container they make visible.
Imports C1.Win.C1FlexGrid
Imports C1_Common.CCommon
Imports ERP
Imports DataControl
Public Class frmExe_Warehouse_ReworkIn

    Public Sub New()
        InitializeComponent()
    End Sub
    Private Sub rbToWarehouse_Take_Click(sender As System.Object, e As System.EventArgs) Handles rbToWarehouse_Take.Click
        Dim fm As New Logistics.frmToWarehouse
        fm.WindowState = FormWindowState.Maximized
        fm.ShowDialog()
    End Sub


    Private Sub rbQueryToWarehouse_Click(sender As System.Object, e As System.EventArgs) Handles rbQueryToWarehouse.Click
        LoadProcessingDII_ToWarehouse(fgII_Warehosue)

        csDII.Visible = True
        csDII_Box.Visible = False
    End Sub

    Private Sub Format_fgII(fg As C1FlexGrid)
        ' Column lists are comma-separated header captions and must match the captions of the
        ' query's DataTable.
        cfg_AutoSize_Columns(fg, "DII_ID,日期,Item_ID,公司,车间,Supplier_ID,版本,件数,返工,报检,检验,评审,交付,完全交付,记账", 0)
        cfg_Format_Columns(fg, "数量,包装数量", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(fg, "数量,包装数量,批次,录入", 0)
    End Sub

    Private Sub LoadProcessingDII_ToWarehouse(fgx As C1FlexGrid)
        Dim dtDII As DataTable = t_DS_Item_Income.dtGetProcessingDII_ToWarehouse_Rework()
        fgx.DataSource = dtDII

        Format_fgII(fgx)

        cfg_Hide_Columns(fgx, "DII_ID,Supplier_ID,录入,过程状态,公司,返工,检验,检验报告,评审,处理,发出日期,交付,完全交付,记账", False)

        Dim dtBox As DataTable = t_DS_Item_Income.dtGetProcessingDII_ToWarehouse_Rework_Boxes()
        fgBox_Warehouse.DataSource = dtBox

        cfg_Hide_Columns(fgBox_Warehouse, "DIII_ID,DII_ID,Supplier_ID,SMT_ID,SMM_ID,SMLI_ID", False)
        cfg_Hide_Columns(fgBox_Warehouse, "标签", False)

        cfg_Format_Columns(fgBox_Warehouse, "数量", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(fgBox_Warehouse, "Item_ID,No,版本,装载,入库", 0)

        ' Existing merged ranges are cleared before merging is rebuilt, so ranges from an earlier
        ' query do not carry over onto the new rows.
        fgBox_Warehouse.MergedRanges.Clear()
        fgBox_Warehouse.AllowMerging = AllowMergingEnum.Custom
        ' Each descriptive column is passed to MergeCol with DII_ID as the grouping column.
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "Item_ID")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "图号")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "名称")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "规格")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "版本")
        MergeCol(fgBox_Warehouse, 1, "DII_ID", "供应商")

    End Sub

    Private Sub rbToWarehouse_Take_Resume_Click(sender As System.Object, e As System.EventArgs) Handles rbToWarehouse_Take_Resume.Click
        Dim dis As t_DS_Item_Income_Send
        ' Nothing comes back when there is no unfinished send, and the button then does nothing.
        dis = t_DS_Item_Income_Send.Get_My_Last_Unfinished_Send()
        If dis IsNot Nothing Then
            Dim fw As New Logistics.frmToWarehouse(dis)
            fw.WindowState = FormWindowState.Maximized

            ' Any exception while selecting the first data row is swallowed, so the dialog still
            ' opens.
            Try
                fw.fgBOX.Row = 1
            Catch ex As Exception

            End Try

            fw.ShowDialog()
        End If
    End Sub

    Private Sub rbClose_Click(sender As System.Object, e As System.EventArgs) Handles rbClose.Click
        Me.Close()
    End Sub

    Private Sub rbQueryToWarehouse_Box_Click(sender As System.Object, e As System.EventArgs) Handles rbQueryToWarehouse_Box.Click
        LoadProcessingDII_ToWarehouse(fgII_Warehosue)

        csDII.Visible = False
        csDII_Box.Visible = True
    End Sub

    Private Sub rbReprintLabel_Click(sender As System.Object, e As System.EventArgs) Handles rbReprintLabel.Click

        ' The three IDs are read from the focused row of the box grid.
        Dim id_Lot_Item As Long = Get_Current_Row_ID(fgBox_Warehouse, "SMLI_ID")
        Dim id_Middle_Box As Long = Get_Current_Row_ID(fgBox_Warehouse, "SMM_ID")
        Dim id_Top_Box As Long = Get_Current_Row_ID(fgBox_Warehouse, "SMT_ID")

        Dim bts As New List(Of BaseTable)

        ' Only positive IDs are added, in the order lot item, middle box, top box. For example,
        ' SMLI_ID 0, SMM_ID 12 and SMT_ID 5 produce a middle-box table followed by a top-box
        ' table.
        If id_Lot_Item > 0 Then
            bts.Add(New t_Supplier_Manu_Lot_Item(id_Lot_Item))
        End If

        If id_Middle_Box > 0 Then
            bts.Add(New t_Supplier_Manu_Middle_Box(id_Middle_Box))
        End If

        If id_Top_Box > 0 Then
            bts.Add(New t_Supplier_Manu_Top_Box(id_Top_Box))
        End If

        ' No print dialog opens when the row carries none of the three IDs.
        If bts.Count = 0 Then Exit Sub
        Dim fm As Form
        fm = New Web_Supplier_Service.frmPrintExistBoxLabelList(bts)
        fm.StartPosition = FormStartPosition.CenterParent
        fm.ShowDialog()
    End Sub
End Class
