''' <summary>
''' A form for looking up part inventory and starting label printing. A keyword query fills the
''' inventory grid, and selecting a row there loads that record's lots and, when Is_Wujin is False,
''' its box records, both keyed by IV_ID. Lot labels print for the current lot row through a modal
''' dialog. Wujin labels print for the Item_ID values selected in the inventory grid. Ini_Item lets
''' a caller preset the filter to one item and run the query at once.
''' </summary>
Public Class frmPrintInvLabel

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    ''' <summary>
    ''' Sets the filter to the ID followed by the item's f_Item value, then calls the query handler
    ''' with Nothing arguments, which works because that handler reads neither argument.
    ''' </summary>
    Public Sub Ini_Item(ByVal Item_ID As Integer)
        Dim theItem As New ERP.t_Item(Item_ID)
        txtQueryInvFilter.Text = Item_ID & " " & theItem.f_Item
        rbQueryInv_Click(Nothing, Nothing)
    End Sub
    Private Sub rbQueryInv_Click(sender As Object, e As EventArgs) Handles rbQueryInv.Click
        Dim cKeywords As String = txtQueryInvFilter.Text.Trim()
        fgInv.DataSource = ERP.ERP_SHB.theBu.Get_Part_Inv(cKeywords)
        C1_Common.CCommon.cfg_Hide_Columns(fgInv, "Bu_ID,业务,IV_ID", False)
        C1_Common.CCommon.cfg_AutoSize_Columns(fgInv, "Item_ID,版本", 0)
        C1_Common.CCommon.cfg_Format_Columns(fgInv, "库存,日均用量", "###,###,###,###,###,##0.####")
        C1_Common.CCommon.cfg_Format_Columns(fgInv, "库存可用天数", "N0")
    End Sub

    Private Sub fgInv_SelChange(sender As Object, e As EventArgs) Handles fgInv.SelChange
        ' Only a positive IV_ID reloads the detail grids; otherwise the lot and box grids keep
        ' their previous contents.
        Dim iv_id As Integer = C1_Common.CCommon.Get_Current_Row_ID(fgInv, "IV_ID")
        If iv_id > 0 Then
            fgInvLot.DataSource = ERP.ERP_SHB.theBu.Get_Part_Inv_IV_ID(iv_id)
            C1_Common.CCommon.cfg_Hide_Columns(fgInvLot, "Ist_ID,Sub_Ist_ID,IV_ID,LotID,Item_ID,Item,Item_Name,规格", False)
            C1_Common.CCommon.cfg_AutoSize_Columns(fgInvLot, "版本,单元,库存,新包装库存,旧包装库存,入库日期,已打印", 0)
            C1_Common.CCommon.cfg_Format_Columns(fgInvLot, "库存,新包装库存,旧包装库存", "###,###,###,###,###,##0.####")

            ' Box data loads only when Is_Wujin is False; in the other case fgInvBox keeps its
            ' previous data.
            If ERP.ERP_SHB.theBu.Is_Wujin = False Then
                Dim dtInvBox As DataTable = ERP.ERP_SHB.theBu.Part_Box_Definition.dtLoad_Inv_IV(iv_id)
                fgInvBox.DataSource = dtInvBox
                C1_Common.CCommon.cfg_Format_Columns(fgInvBox, "原始数,剩余数", "###,###,###,###,###,##0.####")
                C1_Common.CCommon.cfg_Hide_Columns(fgInvBox, "SMLI_ID,SMM_ID,SMT_ID,LotID", False)
            End If

        End If
    End Sub

    Private Sub rbPrintLotLabel_Click(sender As Object, e As EventArgs) Handles rbPrintLotLabel.Click
        Dim theRow As C1.Win.C1FlexGrid.Row = C1_Common.CCommon.Get_Current_Row(fgInvLot)
        If theRow IsNot Nothing Then
            ' These values come from columns that fgInv_SelChange hides; hiding them does not
            ' remove them from the row.
            Dim iv_id As Integer = theRow("IV_ID")
            Dim Lot_ID As Long = theRow("LotID")
            Dim Ist_ID As Integer = theRow("Ist_ID")
            Dim Sub_Ist_ID As Integer = theRow("Sub_Ist_ID")
            Dim Inv_Old_Pkg As Decimal = theRow("旧包装库存")

            Using prtLotLabel As New ERP.frmPrintLotLabel(Ist_ID, Sub_Ist_ID, iv_id, Lot_ID, Inv_Old_Pkg)
                prtLotLabel.ShowDialog()
            End Using
        End If
    End Sub

    Private Sub rbPrintWJLabel_Click(sender As Object, e As EventArgs) Handles rbPrintWJLabel.Click
        ' Does nothing unless Is_Wujin is True.
        If ERP.ERP_SHB.theBu.Is_Wujin Then
            Dim item_id_list As New List(Of Long)
            ' The selected-ID list replaces the empty list created on the line above.
            item_id_list = C1_Common.CCommon.cfg_Get_Selected_ID_List(fgInv, "Item_ID")
            Using prtWJLabel As New frmPrintLabelWJ(item_id_list)
                prtWJLabel.ShowDialog()
            End Using
        End If
    End Sub
End Class
