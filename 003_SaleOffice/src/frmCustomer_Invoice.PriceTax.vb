' Invoice-line handlers for the customer invoice form. They change how much of a line is drawn
' from its shipment rows, open the price and tax-inclusive amount cells for editing, repaint
' amounts that no longer match their breakdown, and reset every line's tax rate. Each invoice
' line's breakdown is the DataTable that hts returns for its DataRow. Quantity changes edit that
' table and then pass it to Update_CII_After_Change_Of_CII_SV, and the 金额 painter compares the
' table's sum with the line. The shipment grid cfgSV supplies candidate shipments by PS_ID, can be
' flagged for mixed over-invoicing, and is reloaded after the adjustment dialog.
Imports DataControl
Imports C1.Win.C1FlexGrid
Imports System.Drawing
Imports C1.Win.C1FlexGrid.Util
Imports C1_Common.CCommon
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO.ErrorEventArgs
Imports System.Exception

Partial Public Class frmCustomer_Invoice
    Inherits System.Windows.Forms.Form

    Private Sub tsmCII_Input_Qty_To_Select_PV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCII_Input_Qty_To_Select_PV.Click

        If dgvSII.DataSource Is Nothing Then Exit Sub
        Dim dgvr = dgvSII.CurrentRow
        If dgvr Is Nothing Then Exit Sub
        Dim MT As String = DC.Isnull(dgvr.Cells("货物").Value, "") + " " + DC.Isnull(dgvr.Cells("规格型号").Value, "")
        '未录入数量的时候为原有数量
        Dim Input_Qty As String = DC.FormatDot4(DC.Isnull(dgvr.Cells("数量").Value, ""))
        ' The prompt is prefilled with the line's quantity at four decimals. A cancel gives an
        ' empty string, and a non-number is ignored. The text is compared as a string, so an entry
        ' identical to the prefilled text counts as no change.
        Dim strInputQty As String = InputBox("请输入" & MT & "开票的数量:", "客户开票", Input_Qty)
        If strInputQty = "" Then Exit Sub
        If IsNumeric(strInputQty) = False Then Exit Sub
        If strInputQty = Input_Qty Then Exit Sub

        ' CDec keeps a fractional entry as entered, so 2.5 stays 2.5.
        Dim Iq As Decimal = CDec(strInputQty)
        Dim dr As DataRow = dgvr.DataBoundItem.Row
        Dim PS_ID As Integer = DC.Isnull(dr("PS_ID"), 0)

        ' A quantity below the line's own takes the excess off the line's shipments, the last added
        ' first, none below zero, and adds no shipment.
        Dim dtLine As DataTable = hts(dr)
        ' Excess is the breakdown's total minus the wanted quantity, and an empty breakdown's null
        ' Sum counts as 0. Example: shipments of 5 and 3 with 6 entered give an excess of 2, which
        ' the loop takes from the 3, leaving 5 and 1.
        Dim Excess As Decimal = DC.Isnull(dtLine.Compute("Sum(数量)", ""), 0) - Iq
        If Excess > 0 Then
            For r = dtLine.Rows.Count - 1 To 0 Step -1
                Dim svr As DataRow = dtLine.Rows(r)
                ' Cut is capped by the excess still left and by the row's own quantity, with a
                ' negative quantity counted as 0. So no row goes below zero and no more than the
                ' excess is removed.
                Dim Cut As Decimal = Min(Excess, Max(0D, CDec(svr("数量"))))
                If Cut = 0 Then Continue For
                svr("数量") = svr("数量") - Cut
                svr("金额") = svr("数量") * svr("单价")
                svr("税额") = svr("金额") * svr("税率")
                ' In update mode, a row with an empty State is marked Update; a row that already
                ' has a state keeps it.
                If FM = OP_Mode.Update AndAlso svr("State") = "" Then svr("State") = "Update"
                Excess -= Cut
            Next
            ' The trimmed breakdown is written back to the invoice line, and the add-shipment
            ' branch below is skipped.
            Update_CII_After_Change_Of_CII_SV(dr, dtLine)
            Exit Sub
        End If

        Dim drsv = CType(Me.cfgSV.DataSource, DataTable).Select("PS_ID" & "=" & PS_ID, "发生日期")  '按发生日期升序排列，以确定哪个在前哪个在后
        For i = 0 To drsv.Length - 1 Step 1
            Dim svrow = drsv(i)
            ' Only the line's own PS_ID shipments are tried, and any already included are skipped,
            ' so each pass adds from the oldest unincluded shipment onward.
            If svrow("包含") <> False Then Continue For

            Dim SV_ID As Long = svrow("SV_ID")
            Set_drSV_Selected(svrow, True)

            ' The breakdown is read again after each selection. While its total is still below the
            ' wanted quantity, the line is updated and the next shipment is tried; at or above it,
            ' the loop ends.
            Dim dtCII As DataTable = hts(dr)
            Dim Qty_CII As Decimal = dtCII.Compute("Sum(数量)", "")
            '结束循环所对应
            If Qty_CII < Iq Then
                Update_CII_After_Change_Of_CII_SV(dr, dtCII)
                Continue For
            Else
                '过量的部分纠正之后重新开票
                If Qty_CII > Iq Then
                    Dim drOVER() = dtCII.Select("SV_ID" & "=" & SV_ID)
                    Dim oversv() As DataRow = drOVER
                    '这里是取第一条数据
                    Dim overqty As Decimal = Qty_CII - Iq
                    Dim svobj As New ERP.t_sale_value(SV_ID)
                    oversv(0)("数量") = oversv(0)("数量") - overqty
                    oversv(0)("金额") = oversv(0)("数量") * svobj.f_S_Price
                    oversv(0)("税额") = oversv(0)("金额") * svobj.f_S_TaxRate
                End If
                Update_CII_After_Change_Of_CII_SV(dr, dtCII)
                Exit For

            End If


        Next

    End Sub

    Private Sub tsmCII_Manul_Update_Price_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCII_Manul_Update_Price.Click

        If dgvSII.DataSource Is Nothing Then Exit Sub
        Dim dgvr = dgvSII.CurrentRow
        If dgvr Is Nothing Then Exit Sub
        ' Focus moves to the current line's unit-price cell, which opens for editing with its text
        ' selected, so the new price replaces the old one.
        dgvSII.CurrentCell = dgvr.Cells("单价")
        dgvSII.BeginEdit(True)

    End Sub
    Private Sub tsmCII_Manul_Update_MoneyWithTax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCII_Manul_Update_MoneyWithTax.Click
        If dgvSII.DataSource Is Nothing Then Exit Sub
        Dim dgvr = dgvSII.CurrentRow
        If dgvr Is Nothing Then Exit Sub
        ' Works the same as the price item, but opens the tax-inclusive amount cell instead.
        dgvSII.CurrentCell = dgvr.Cells("含税金额")
        dgvSII.BeginEdit(True)
    End Sub

    Private Sub dgvSII_CellPainting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvSII.CellPainting

        If dgvSII.DataSource Is Nothing Then Exit Sub
        ' Header cells carry index -1 and keep default painting.
        If e.RowIndex <= -1 Or e.ColumnIndex <= -1 Then Exit Sub

        If dgvSII.Columns(e.ColumnIndex).HeaderText = "金额" Then
            ' Selected cells keep the grid's own selection colours.
            If (e.State And DataGridViewElementStates.Selected) <> DataGridViewElementStates.Selected Then

                '如果说手工更改数量和数字的话用颜色标出来
                '这两个数值不相等的话标注过来 1 是开票的分解数据 2 client date
                Try
                    ' Any exception here, such as a null sum from an empty breakdown, is
                    ' swallowed, and the cell gets default painting.
                    Dim dr As DataRow = dgvSII.Rows(e.RowIndex).DataBoundItem.Row
                    If hts.ContainsKey(dr) Then
                        ' When the breakdown total and the line amount differ by 0.01 or more, the
                        ' line amount is drawn in red and right-aligned. Handled then keeps the
                        ' grid from painting over it.
                        Dim dtCII_S_Amount As Decimal = CType(hts(dr), DataTable).Compute("Sum(金额)", "")
                        Dim S_Amount As Decimal = dr("金额")
                        If Abs(dtCII_S_Amount - S_Amount) < 0.01 Then Exit Sub '判断相等的话
                        AA.Paint_Wipe_Cell(e)
                        e.Paint(e.CellBounds, DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border)
                        AA.Paint_DataGridView_Text(DC.FormatDot4(dr("金额")), e, Color.Red, StringAlignment.Far, StringAlignment.Center) '红色数字右对齐
                        e.Handled = True
                    End If
                Catch ex As Exception

                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets one tax rate on every invoice line: tax is rate times amount, and the tax-inclusive
    ''' amount is (1 + rate) times amount, so 100 at 0.13 gives 13 and 113. Totals are then
    ''' recomputed.
    ''' </summary>
    Sub ResetTaxRate(ByVal TR As Single)
        Dim dt As DataTable = dgvSII.DataSource
        For i = 0 To dt.Rows.Count - 1 Step 1
            dt.Rows(i)("税率") = TR
            dt.Rows(i)("税额") = TR * dt.Rows(i)("金额")
            dt.Rows(i)("含税金额") = (1 + TR) * dt.Rows(i)("金额")
            If FM = OP_Mode.Update Then
                dt.Rows(i)("State") = "Update"
            End If
        Next
        dgvSII_Tss_Sum()
    End Sub
    Private Sub tsmiTax17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiTax17.Click
        ' Each tax-rate menu item acts only while a new invoice is being entered; in any other
        ' mode it does nothing.
        If FM = OP_Mode.Insert Then
            ResetTaxRate(0.17)
        End If
    End Sub

    Private Sub tsmiTax16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiTax16.Click
        If FM = OP_Mode.Insert Then
            ResetTaxRate(0.16)
        End If
    End Sub
    Private Sub tsmiTax13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiTax13.Click
        If FM = OP_Mode.Insert Then
            ResetTaxRate(0.13)
        End If
    End Sub
    '并存开票和过量开票功能移到对账单页面
    Private Function Coexist_NotInvoice_OverInvoice() As Boolean

        ' Returns True when some PS_ID, at one unit price, has an over-invoiced row that is not a
        ' customer return next to a row still awaiting invoicing. An unbound or empty grid returns
        ' False.
        If cfgSV.DataSource Is Nothing Then Return False
        Dim dt As DataTable = cfgSV.DataSource
        If dt.Rows.Count = 0 Then Return False

        Dim ids As New List(Of Long) '出库单价在这个范围内,同时存在 过量开票  is nothing, '客户退货'
        For i = 0 To dt.Rows.Count - 1 Step 1
            Dim PS_ID As Long = dt.Rows(i)("PS_ID")
            Dim dj As Decimal = dt.Rows(i)("单价")
            ' Both filters match on PS_ID and unit price together, so the same PS_ID at two prices
            ' is judged separately for each price.
            Dim OverInvoice_Count = dt.Select("PS_ID" & "=" & PS_ID & " And 单价" & "=" & dj & " And 开票='过量开票' and 科目<>'客户退货'")
            Dim NotOverInvoice_Count = dt.Select("PS_ID" & "=" & PS_ID & " And 单价" & "=" & dj & " And 待开数量>0 And 开票<>'过量开票'")
            If NotOverInvoice_Count.Length >= 1 And OverInvoice_Count.Length >= 1 Then
                ' Rows sharing a PS_ID are each tested, but the list keeps that PS_ID only once.
                If Not ids.Contains(PS_ID) Then
                    ids.Add(PS_ID)
                End If
            End If
        Next

        '修改某一出库单的开票状态
        If ids.Count > 0 Then
            ' Rows from 1 onward are recoloured in the 开票 column: affected PS_IDs get InvoiceErr
            ' and all others get Normal, which clears earlier flags.
            For i = 1 To cfgSV.Rows.Count - 1 Step 1
                Dim ID As Long
                ID = DC.Isnull(cfgSV(i, "PS_ID"), 0)
                If ids.Contains(ID) Then
                    '将affect的行打上颜色
                    cfg_Set_Cells_Style(cfgSV, i, "InvoiceErr", "开票")
                Else
                    '将un affect的行用普通颜色标出
                    cfg_Set_Cells_Style(cfgSV, i, "Normal", "开票")
                End If
            Next
            Return True
        Else
            Return False
        End If

    End Function
    '如果我们消除了过量则将所有的过量消除
    Private Sub btnAdjustOverInvoice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdjustOverInvoice.Click


        Dim CU_ID As Integer = CType(Bu.ID, Integer)
        '        调整客户开票
        Dim PS_ID As Long = Get_Current_Row_ID(cfgSV, "PS_ID")
        ' With no valid current row, the PS_ID is 0 or less and no dialog opens.
        If PS_ID <= 0 Then Exit Sub

        ' The adjustment dialog is modal. Once it closes, the shipment rows are reloaded so the
        ' grid reflects what the dialog changed.
        Dim F = New frmSaleValue_Invoice_Adjust(CU_ID, CF_ID, PS_ID)
        F.ShowDialog()
        F.Dispose()
        Reload_SV()
    End Sub

    Private Sub cboCFBase_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCFBase.SelectedIndexChanged
    End Sub

End Class
