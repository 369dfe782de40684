' Drives part of the sales-office form: it shows and hides per-date column groups in the fast-out
' grid, edits and stores a per-product display format, runs the grid search buttons, and manages
' the monthly need-plan tab. The fast-out handlers assume that each date forms a group of three
' adjacent columns. Row 1 captions them "入库", "出库" and "结存", and the first column's UserData holds
' a date. Format edits are previewed on lblMyPro_Format, saved to t_AW_Product_Format, then
' reapplied through LoadMyProFormat and Set_UserStyle. The current month plan lives in
' tpSOPlan.Tag after Load_SO_Month_Plan; the delete, insert, remove and recalculate handlers read
' it back from there.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports System.Windows.Forms.DataVisualization.Charting
Imports DataControl
Imports C1_Common
Imports CellNotesVB
Imports ERP

Partial Public Class frmSO
    Inherits System.Windows.Forms.Form

    '仓库信息

#Region "Tsm_XXXX"

    ''' <summary>
    ''' Judges each date group by the current row only. If the 入库 and 出库 cells of that row both come
    ''' out as 0 through DC.Isnull, the group's three columns are hidden; otherwise all three are
    ''' shown. The 结存 cell is not tested. For example, a current row with 入库 0 and 出库 5 on a date
    ''' keeps that date visible.
    ''' </summary>
    Private Sub tsmFO_Show_CurrentRow_AC_Click(sender As System.Object, e As System.EventArgs) Handles tsmFO_Show_CurrentRow_AC.Click
        If fgFastOut.DataSource IsNot Nothing AndAlso fgFastOut.Cols.Contains("PS_ID") Then
            For i As Integer = 0 To fgFastOut.Cols.Count - 1
                Dim col As C1.Win.C1FlexGrid.Column = fgFastOut.Cols(i)
                ' IsDate on UserData together with the 入库 caption picks only the first column of
                ' each group, so Index+1 and Index+2 are that date's 出库 and 结存 columns.
                If IsDate(col.UserData) Then
                    If fgFastOut(1, col.Index) = "入库" Then
                        If DC.Isnull(fgFastOut(fgFastOut.Row, col.Index), 0) = 0 AndAlso DC.Isnull(fgFastOut(fgFastOut.Row, col.Index + 1), 0) = 0 Then
                            fgFastOut.Cols(col.Index).Visible = False
                            fgFastOut.Cols(col.Index + 1).Visible = False
                            fgFastOut.Cols(col.Index + 2).Visible = False
                        Else
                            fgFastOut.Cols(col.Index).Visible = True
                            fgFastOut.Cols(col.Index + 1).Visible = True
                            fgFastOut.Cols(col.Index + 2).Visible = True
                        End If
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Makes every date group visible again, undoing both the current-row filter and the all-rows
    ''' filter; columns without a date in UserData are left as they are.
    ''' </summary>
    Private Sub tsmFO_Show_All_Click(sender As System.Object, e As System.EventArgs) Handles tsmFO_Show_All.Click
        If fgFastOut.DataSource IsNot Nothing AndAlso fgFastOut.Cols.Contains("PS_ID") Then
            For i As Integer = 0 To fgFastOut.Cols.Count - 1
                Dim col As C1.Win.C1FlexGrid.Column = fgFastOut.Cols(i)
                If IsDate(col.UserData) Then
                    If fgFastOut(1, col.Index) = "入库" Then
                        fgFastOut.Cols(col.Index).Visible = True
                        fgFastOut.Cols(col.Index + 1).Visible = True
                        fgFastOut.Cols(col.Index + 2).Visible = True
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Hides the whole group holding the selected column, whichever of its three columns is
    ''' selected, by stepping idx back to the 入库 column. For example, a selected 结存 column at index
    ''' 12 gives idx 10, which hides columns 10, 11 and 12.
    ''' </summary>
    Private Sub tsmFO_HideCurrentCol_Click(sender As System.Object, e As System.EventArgs) Handles tsmFO_HideCurrentCol.Click
        Dim col As C1.Win.C1FlexGrid.Column
        Dim idx As Integer
        If fgFastOut.DataSource IsNot Nothing AndAlso fgFastOut.Cols.Contains("PS_ID") Then
            col = fgFastOut.Cols(fgFastOut.Col)
            If IsDate(col.UserData) Then
                If fgFastOut(1, col.Index) = "入库" Then
                    idx = col.Index
                End If
                If fgFastOut(1, col.Index) = "出库" Then
                    idx = col.Index - 1
                End If
                If fgFastOut(1, col.Index) = "结存" Then
                    idx = col.Index - 2
                End If
                fgFastOut.Cols(idx).Visible = False
                fgFastOut.Cols(idx + 1).Visible = False
                fgFastOut.Cols(idx + 2).Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Hides a date group only when every data row, from Rows.Fixed onward, gives 0 for both 入库 and
    ''' 出库. The first nonzero row ends the scan and keeps the group visible. With no data rows, all0
    ''' stays True and every date group is hidden.
    ''' </summary>
    Private Sub tsmFO_Hide_NO_AC_Click(sender As System.Object, e As System.EventArgs) Handles tsmFO_Hide_NO_AC.Click
        If fgFastOut.DataSource IsNot Nothing AndAlso fgFastOut.Cols.Contains("PS_ID") Then
            For i As Integer = 0 To fgFastOut.Cols.Count - 1
                Dim col As C1.Win.C1FlexGrid.Column = fgFastOut.Cols(i)
                If IsDate(col.UserData) Then
                    If fgFastOut(1, col.Index) = "入库" Then
                        Dim all0 As Boolean = True
                        For j As Integer = fgFastOut.Rows.Fixed To fgFastOut.Rows.Count - 1
                            If DC.Isnull(fgFastOut(j, col.Index), 0) <> 0 OrElse DC.Isnull(fgFastOut(j, col.Index + 1), 0) <> 0 Then
                                all0 = False
                                Exit For
                            End If
                        Next
                        If all0 Then
                            fgFastOut.Cols(col.Index).Visible = False
                            fgFastOut.Cols(col.Index + 1).Visible = False
                            fgFastOut.Cols(col.Index + 2).Visible = False
                        Else
                            fgFastOut.Cols(col.Index).Visible = True
                            fgFastOut.Cols(col.Index + 1).Visible = True
                            fgFastOut.Cols(col.Index + 2).Visible = True
                        End If
                    End If
                End If
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' lblMyPro_Format serves as the live preview; its colors and font are exactly what
    ''' btnFormat_Apply stores. Cancelling the dialog leaves the color unchanged.
    ''' </summary>
    Private Sub btnFormat_BackColor_Click(sender As System.Object, e As System.EventArgs) Handles btnFormat_BackColor.Click
        Dim diag As New ColorDialog
        If diag.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblMyPro_Format.BackColor = diag.Color
        End If
    End Sub

#Region "按钮"

    Private Sub btnFormat_BackColor_Default_Click(sender As System.Object, e As System.EventArgs) Handles btnFormat_BackColor_Default.Click
        lblMyPro_Format.BackColor = Color.White
    End Sub

    Private Sub btnFormat_ForeColor_Click(sender As System.Object, e As System.EventArgs) Handles btnFormat_ForeColor.Click
        Dim diag As New ColorDialog
        If diag.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblMyPro_Format.ForeColor = diag.Color
        End If
    End Sub

    Private Sub btnFormat_ForeColor_Default_Click(sender As System.Object, e As System.EventArgs) Handles btnFormat_ForeColor_Default.Click
        lblMyPro_Format.ForeColor = Color.Black
    End Sub

#Region "字形"
    ''' <summary>
    ''' Handles both check boxes and rebuilds the style from Regular each time, so unticking one
    ''' drops its flag. Bold and Italic are separate bit flags, so adding them equals combining
    ''' them. The new Font keeps the label's family and size.
    ''' </summary>
    Private Sub cbFormat_Bold_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbFormat_Bold.CheckedChanged, cbFormat_Italic.CheckedChanged
        Dim style As FontStyle = FontStyle.Regular
        If cbFormat_Bold.Checked Then
            style += FontStyle.Bold
        End If
        If cbFormat_Italic.Checked Then
            style += FontStyle.Italic
        End If
        lblMyPro_Format.Font = New Font(lblMyPro_Format.Font, style)
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Stores the preview format for the product in the selected fgPros row under the current
    ''' AW.IDValue. An existing record found by ExistAndFill has only its format fields changed and
    ''' saved with Update_DirtyCols. Otherwise the key fields are set as well and a new record is
    ''' inserted. The format list is then reloaded and the grid restyled, so the change appears
    ''' without reopening the form.
    ''' </summary>
    Private Sub btnFormat_Apply_Click(sender As System.Object, e As System.EventArgs) Handles btnFormat_Apply.Click
        Dim PID As Integer
        If fgPros.DataSource IsNot Nothing AndAlso fgPros.Cols.Contains("Product_ID") AndAlso fgPros.Row >= 0 Then
            PID = fgPros(fgPros.Row, "Product_ID")
            Dim PF As New t_AW_Product_Format
            If PF.ExistAndFill("AW_ID=" & AW.IDValue & " And Product_ID=" & PID) Then
                '更新
                PF.f_BackColor = lblMyPro_Format.BackColor.Name
                PF.f_ForeColor = lblMyPro_Format.ForeColor.Name
                PF.f_FontBold = lblMyPro_Format.Font.Bold
                PF.f_FontItalic = lblMyPro_Format.Font.Italic
                PF.f_FontSize = lblMyPro_Format.Font.Size
                PF.Update_DirtyCols()
            Else
                '新增
                PF.f_AW_ID = AW.IDValue
                PF.f_Product_ID = PID
                PF.f_BackColor = lblMyPro_Format.BackColor.Name
                PF.f_ForeColor = lblMyPro_Format.ForeColor.Name
                PF.f_FontBold = lblMyPro_Format.Font.Bold
                PF.f_FontItalic = lblMyPro_Format.Font.Italic
                PF.f_FontSize = lblMyPro_Format.Font.Size
                PF.Insert()
            End If
            LoadMyProFormat()
            Set_UserStyle(fgPros, "PS_ID,产品通称,名称,客户零件号,版本")
        End If
    End Sub

    ''' <summary>
    ''' Removes the stored format for the selected product, if one exists, and returns the preview
    ''' to black on white in the form's font. Clearing the check boxes raises their CheckedChanged
    ''' handler, which rebuilds the label font as Regular. Set_UserStyle_Normal is given PID so that
    ''' product's row can lose its old styling in the grid.
    ''' </summary>
    Private Sub btnFormat_Delete_Click(sender As System.Object, e As System.EventArgs) Handles btnFormat_Delete.Click
        Dim PID As Integer
        If fgPros.DataSource IsNot Nothing AndAlso fgPros.Cols.Contains("Product_ID") AndAlso fgPros.Row >= 0 Then
            PID = fgPros(fgPros.Row, "Product_ID")
            Dim PF As New t_AW_Product_Format
            If PF.ExistAndFill("AW_ID=" & AW.IDValue & " And Product_ID=" & PID) Then
                '删除
                PF.Delete()
            End If
            lblMyPro_Format.ForeColor = Color.Black
            lblMyPro_Format.BackColor = Color.White
            lblMyPro_Format.Font = Me.Font
            cbFormat_Bold.Checked = False
            cbFormat_Italic.Checked = False
            LoadMyProFormat()
            Set_UserStyle_Normal(fgPros, PID, "PS_ID,产品通称,名称,客户零件号,版本")
        End If
    End Sub

#Region "定位"
    ''' <summary>
    ''' The three locate buttons pass their box's trimmed text to CCommon.cfg_Search for the
    ''' matching grid.
    ''' </summary>
    Private Sub btnfgPros_Locate_Click(sender As System.Object, e As System.EventArgs) Handles btnfgPros_Locate.Click
        CCommon.cfg_Search(fgPros, txtfgPros_Locate.Text.Trim)
    End Sub

    Private Sub btnfgFastOut_Locate_Click(sender As System.Object, e As System.EventArgs) Handles btnfgFastOut_Locate.Click
        CCommon.cfg_Search(fgFastOut, txtfgFastOut_Locate.Text.Trim)
    End Sub

    Private Sub btnfgMR_Locate_Click(sender As System.Object, e As System.EventArgs) Handles btnfgMR_Locate.Click
        CCommon.cfg_Search(fgMR, txtfgMR_Locate.Text.Trim)
    End Sub
#End Region

    ''' <summary>
    ''' Attaches a CellNoteManager to fgMR with its operation menu turned off.
    ''' </summary>
    Private Sub frmSO_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim MRMgr As New CellNoteManager(fgMR)
        MRMgr.ShowOpMenu = False
    End Sub

    ''' <summary>
    ''' Runs the cboOutCF selection handler once the form is first shown, so the dependent data
    ''' loads without a user pick. Any exception is caught and ignored, so the form still opens.
    ''' </summary>
    Private Sub frmSO_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        Try
            cboOutCF_SelectedIndexChanged(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnRecent50_Click(sender As System.Object, e As System.EventArgs) Handles btnRecent50.Click
        ShowRecent50()
    End Sub

    '发货
    Private Sub rbcfgSaleValue_Editable_Click(sender As System.Object, e As System.EventArgs) Handles rbcfgSaleValue_Editable.Click
        ' Editing is enabled only while the button is pressed and cfgSale has data; releasing the
        ' button disables editing whatever the data state.
        If rbcfgSaleValue_Editable.Pressed Then
            If cfgSale.DataSource IsNot Nothing Then
                cfgSale.AllowEditing = True
            End If
        Else
            cfgSale.AllowEditing = False
        End If
    End Sub

    Private Sub rbTitleChange_SetOut_2_BackOut_Click(sender As System.Object, e As System.EventArgs) Handles rbTitleChange_SetOut_2_BackOut.Click
        ' Passes the Ac_ID values of the rows selected in fgAc, along with iBook, to the
        ' title-change operation; the reverse direction below works the same way.
        Dim acids As List(Of Long) = CCommon.cfg_Get_Selected_ID_List(fgAc, "Ac_ID")
        op_Ac.op_Ac_Book_SO_Change_Title_SetOut_2_BackOut(iBook, acids)
    End Sub

    Private Sub rbTitleChange_BackOut_2_SetOut_Click(sender As System.Object, e As System.EventArgs) Handles rbTitleChange_BackOut_2_SetOut.Click
        Dim acids As List(Of Long) = CCommon.cfg_Get_Selected_ID_List(fgAc, "Ac_ID")
        op_Ac.op_Ac_Book_SO_Change_Title_BackOut_2_SetOut(iBook, acids)
    End Sub

    ''' <summary>
    ''' An empty month picker is first set to today plus one month. The plan for AW, iBu and that
    ''' month is fetched, or created with iBook when none exists, and then loaded. Nothing happens
    ''' while iBu is Nothing.
    ''' </summary>
    Private Sub rbSOPlan_NewMonth_Click(sender As System.Object, e As System.EventArgs) Handles rbSOPlan_NewMonth.Click
        If dpSOPlan_Month.ValueIsNull Then
            dpSOPlan_Month.Value = DateAdd(DateInterval.Month, 1, Today)
        End If
        Dim dm As Date = dpSOPlan_Month.Value
        If iBu IsNot Nothing Then
            Dim mp As t_SO_Need_Plan_Month = t_SO_Need_Plan_Month.Get_MonthPlan(AW, iBu, dm)
            If mp Is Nothing Then
                mp = t_SO_Need_Plan_Month.Create_MonthPlan(AW, iBu, iBook, dm)
            End If
            Load_SO_Month_Plan(mp)
        End If
    End Sub

    ''' <summary>
    ''' Loads the plan rows into fgSOPlan and sets which columns can be edited. It also draws a row
    ''' image per row, stores the plan in tpSOPlan.Tag and updates the tab title and the plan
    ''' buttons. Every plan action calls this afterward, so the grid always shows the stored state.
    ''' </summary>
    Private Sub Load_SO_Month_Plan(MP As t_SO_Need_Plan_Month)
        Dim dt As DataTable = t_SO_Need_Plan_Month.Load_SO_Need_Plan_Month(MP)
        ' DataColumn expression with null treated as 0. For example, ThisMonthUse 100 with no
        ' 21-30 estimate gives 100, and with an estimate of 40 it gives 140.
        dt.Columns("当月客户用量").Expression = "Isnull(ThisMonthUse,0) + Isnull([21-30日预估提去],0)"
        fgSOPlan.DataSource = dt
        CCommon.cfg_Hide_Columns(fgSOPlan, "SOP_ID,CF_ID,Program_ID,Product_ID,ThisMonthUse", False)
        fgSOPlan.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        CCommon.MergeCol(fgSOPlan, 1, "客户")
        CCommon.MergeCol(fgSOPlan, 1, "项目")
        CCommon.cfg_AutoSize_Columns(fgSOPlan, "产品通称,名称,客户零件号,版本", 0)
        ' An unreleased plan lets the estimate, both order columns and remarks be typed; once
        ' released, only remarks stay editable.
        If Not MP.f_Released Then
            CCommon.cfg_WriteOnly_Columns(fgSOPlan, "21-30日预估提去,下月客户订单,下月建议订单,备注")
        Else
            CCommon.cfg_WriteOnly_Columns(fgSOPlan, "备注")
        End If

        Dim NoCol As Integer = fgSOPlan.Cols("No").Index
        For i As Integer = fgSOPlan.Rows.Fixed To fgSOPlan.Rows.Count - 1
            Dim No As Integer = DC.Isnull(fgSOPlan(i, "No"), 0)
            ' Only values of No below the image count get a picture; larger numbers leave the cell
            ' without an image.
            If No < img16.Images.Count Then
                fgSOPlan.SetCellImage(i, NoCol, img16.Images(No))
            End If
        Next
        Set_UserStyle(fgSOPlan, "PS_ID,产品通称,名称,客户零件号,版本")
        ' The Tag is where the delete, insert, remove and recalculate handlers find the current
        ' plan.
        tpSOPlan.Tag = MP
        tpSOPlan.Text = "要货计划(" & MP.f_Plan_Month & "月)"
        Setup_Plan_Button(MP)
    End Sub

    ''' <summary>
    ''' With no plan, every plan button is disabled. An unreleased plan enables delete, insert,
    ''' remove, recalculate and release and disables revoke; a released plan reverses all six.
    ''' </summary>
    Private Sub Setup_Plan_Button(Optional ByVal mp As t_SO_Need_Plan_Month = Nothing)
        If mp Is Nothing Then
            rbSOPlan_ToDelete.Enabled = False
            rbSOPlan_InsertProduct.Enabled = False
            rbSOPlan_RemoveProduct.Enabled = False
            rbSOPlan_Recal.Enabled = False
            rbSOPlan_Release.Enabled = False
            rbSOPlan_RevokeRelease.Enabled = False
            Exit Sub
        End If

        '已发布，不能删除，不能插入，不能移除
        If Not mp.f_Released Then
            rbSOPlan_ToDelete.Enabled = True
            rbSOPlan_InsertProduct.Enabled = True
            rbSOPlan_RemoveProduct.Enabled = True
            rbSOPlan_Recal.Enabled = True
            rbSOPlan_Release.Enabled = True
            rbSOPlan_RevokeRelease.Enabled = False
        Else
            rbSOPlan_ToDelete.Enabled = False
            rbSOPlan_InsertProduct.Enabled = False
            rbSOPlan_RemoveProduct.Enabled = False
            rbSOPlan_Recal.Enabled = False
            rbSOPlan_Release.Enabled = False
            rbSOPlan_RevokeRelease.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Deletes the current plan by setting its f_Deleted flag and saving that column, but only when
    ''' the plan is unreleased and the user confirms. Afterward the tab returns to its empty state.
    ''' </summary>
    Private Sub rbSOPlan_ToDelete_Click(sender As System.Object, e As System.EventArgs) Handles rbSOPlan_ToDelete.Click
        If tpSOPlan.Tag Is Nothing OrElse Not TypeOf (tpSOPlan.Tag) Is t_SO_Need_Plan_Month Then
            Exit Sub
        End If
        Dim MP As t_SO_Need_Plan_Month = tpSOPlan.Tag
        If MP.f_Released Then
            MsgBox("要货计划(" & MP.f_Plan_Month & "月)已经发布，不可删除，如需删除，请先撤销发布。")
            Exit Sub
        End If
        If MsgBox("确定要删除要货计划(" & MP.f_Plan_Month & "月)吗？", vbYesNo) = vbNo Then
            Exit Sub
        End If
        MP.f_Deleted = True
        MP.Update_DirtyCols()

        '删除后关掉
        tpSOPlan.Tag = Nothing
        tpSOPlan.Text = "要货计划"
        fgSOPlan.DataSource = Nothing
        ' One row remains, the header row, so the grid shows no data.
        fgSOPlan.Rows.Count = 1
        Setup_Plan_Button(Nothing)
    End Sub

    ''' <summary>
    ''' Removes the plan products whose SOP_ID values are selected in fgSOPlan, then reloads. It
    ''' exits early when iBook is Nothing or the grid has no data.
    ''' </summary>
    Private Sub rbSOPlan_RemoveProduct_Click(sender As System.Object, e As System.EventArgs) Handles rbSOPlan_RemoveProduct.Click
        Dim mp As t_SO_Need_Plan_Month
        If tpSOPlan.Tag Is Nothing OrElse Not TypeOf (tpSOPlan.Tag) Is t_SO_Need_Plan_Month Then
            Exit Sub
        End If

        mp = tpSOPlan.Tag
        If iBook Is Nothing OrElse fgSOPlan.DataSource Is Nothing Then
            Exit Sub
        End If

        Dim SOPids As List(Of Long) = CCommon.cfg_Get_Selected_ID_List(fgSOPlan, "SOP_ID")
        mp.Remove_Products(SOPids)
        Load_SO_Month_Plan(mp)
    End Sub

    ''' <summary>
    ''' Opens the product picker for iBu limited to stock products, then reads CF_ID, CF_PM_NO,
    ''' Program_ID and No from the picker's current row. The chosen product and PS_ID are added to
    ''' the plan. When Insert_Product returns Nothing, the grid is not reloaded.
    ''' </summary>
    Private Sub rbSOPlan_InsertProduct_Click(sender As System.Object, e As System.EventArgs) Handles rbSOPlan_InsertProduct.Click
        Dim mp As t_SO_Need_Plan_Month
        If tpSOPlan.Tag Is Nothing OrElse Not TypeOf (tpSOPlan.Tag) Is t_SO_Need_Plan_Month Then
            Exit Sub
        End If

        mp = tpSOPlan.Tag
        If iBook Is Nothing Then
            Exit Sub
        End If

        Dim sp As New frmSelectProduct(iBu, en_Bu_Select_Product_Option.选择库存产品, Wa.AW_ID)
        sp.ShowItemCol = False
        sp.ShowItemPic = False
        If sp.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        If sp.dgv.CurrentRow Is Nothing Then
            Exit Sub
        End If

        Dim CF_ID As Integer = sp.dgv.CurrentRow.Cells("CF_ID").Value
        Dim CF_PM_NO As Integer = sp.dgv.CurrentRow.Cells("CF_PM_NO").Value
        Dim Program_ID As Integer = sp.dgv.CurrentRow.Cells("Program_ID").Value
        Dim No As Integer = sp.dgv.CurrentRow.Cells("No").Value
        Dim Product_ID As Integer = sp.Selected_Product_ID
        Dim PS_ID As Integer = sp.Selected_PS_ID
        Dim SOP As t_SO_Need_Plan_Product = mp.Insert_Product(CF_ID, Program_ID, CF_PM_NO, Product_ID, PS_ID, No)
        If SOP Is Nothing Then
            Exit Sub
        End If
        Load_SO_Month_Plan(mp)
    End Sub

    ''' <summary>
    ''' Recalculates the current plan against iBook and reloads the grid; it exits early when no
    ''' plan is loaded or iBook is Nothing.
    ''' </summary>
    Private Sub rbSOPlan_Recal_Click(sender As System.Object, e As System.EventArgs) Handles rbSOPlan_Recal.Click
        If tpSOPlan.Tag Is Nothing OrElse Not TypeOf (tpSOPlan.Tag) Is t_SO_Need_Plan_Month Then
            Exit Sub
        End If
        Dim mp As t_SO_Need_Plan_Month = tpSOPlan.Tag
        If iBook Is Nothing Then
            Exit Sub
        End If
        mp.Plan_Recal(iBook)
        Load_SO_Month_Plan(mp)
    End Sub

End Class
