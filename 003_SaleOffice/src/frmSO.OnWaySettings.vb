' Handles the sale office form's in-transit grid (fgOnWay), a few maintenance buttons and the
' outbound facility filters. Receiving starts in btnOnWayArrive_Click, which checks the delivery
' under the selected grid column and opens a frmSOSheet in add mode. On OK, it passes the new
' sheet's entity to Update_OnWay_NewArrive, which rewrites that delivery's received and remaining
' columns and moves the change from the in-transit column to the stock-in column. Choosing an
' outbound facility reloads the program and base combos, choosing a base narrows the programs, and
' btnQueryOut_Click picks one of three fast-out queries.
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports ERP
Imports DataControl
Imports ERP.Ac_Title
Imports ERP.ERP_RALDATEC

Partial Public Class frmSO
    Inherits System.Windows.Forms.Form


#Region "共有数据"
    '各个仓库

    '各个仓库的账本

    '出库发票所属公司设施

    '副产品标识

#End Region


#Region "在途设置"


    '在途数据接收批发货 点里面 部分载入
    Private Sub btnOnWayArrive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOnWayArrive.Click
        ' Needs a bound grid and a column past the first. The selected column's UserData must be
        ' numeric to be read as the delivery ID.
        If fgOnWay.DataSource Is Nothing OrElse fgOnWay.Col <= 0 Then Exit Sub
        Dim Temp = fgOnWay.Cols(fgOnWay.Col).UserData
        If Not IsNumeric(Temp) Then Exit Sub
        Dim Delivery_ID As Long = Temp

        Dim AcD As New t_Account_Delivery
        ' Checks that the ID exists before loading a full instance, so a missing delivery ends the
        ' click without an error.
        If Not AcD.IDExist(Delivery_ID) Then Exit Sub
        AcD = New t_Account_Delivery(Delivery_ID)
        If AcD.f_Done Then
            MsgBox("此单发货已标识为完全交付。")
            Exit Sub
        End If

        Dim DeliverySheets = AcD.GetListOfAccount_Delivery_Sheet
        Try
            If DeliverySheets.Count = 0 Then Exit Sub
        Catch ex As Exception

        End Try

        ' A sheet line marked as arrived in another book (arrive book ID and SID both positive) is
        ' looked up in that book's ledger table by SID. A matching row means another unit already
        ' received the goods, so receiving stops. Lines arrived in the current book are not
        ' blocked here.
        For i = 0 To DeliverySheets.Count - 1
            If DeliverySheets(i).f_Arrive_Ac_Book_ID > 0 And DeliverySheets(i).f_Arrive_SID > 0 Then
                If DeliverySheets(i).f_Arrive_Ac_Book_ID <> iBook.ID Then
                    Dim AcBu As New ERP.t_Bu_ac
                    If AcBu.IDExistAndFill(DeliverySheets(i).f_Arrive_Ac_Book_ID) Then
                        If DC.GetRow("Select Count(*) As RC From " & AcBu.f_Ac_Table & " Where SID=" & DeliverySheets(i).f_Arrive_SID, Nothing)("RC") > 0 Then
                            MsgBox("该发货已经被'" & AcBu.f_Name & "'接收，不可再接收。")
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Next

        If Wa.Ac_Books Is Nothing Then Exit Sub
        ' The receiving ledger is the abroad-warehouse book of the delivery's business unit. If
        ' there is none, no sheet form opens.
        Dim SaleAc As ERP.Ac_Book = Wa.Ac_Books.Get_Abroad_Warehouse_Ac_Book(Wa, AcD.f_Bu_ID)
        If SaleAc Is Nothing Then
            Exit Sub
        End If
        ' The delivery and the on-pass title are handed to the sheet form, which creates the
        ' receipt.
        Dim frmSheet As New frmSOSheet(DataControl.OP_Mode.Add, Wa, SaleAc, New ERP.Ac_Title(Title_No._OnPass), AcD)
        If frmSheet.ShowDialog = DialogResult.OK Then
            ' The recent list is refreshed, then the grid is updated from the created sheet, whose
            ' Entity serves as the CF_ID filter.
            ShowRecent50()
            Dim ArriveAcSheet As ERP.Ac_Sheet = frmSheet.Op.OP_Result_Object

            '更新在途表格
            Update_OnWay_NewArrive(ArriveAcSheet.Entity, Delivery_ID)
        End If
        ' The form is disposed whether the dialog was confirmed or cancelled.
        frmSheet.Dispose()
    End Sub

    '更新在途表格
    '收货后，更新在途表格的数量和金额
    Private Sub Update_OnWay_NewArrive(ByVal CF_ID As Integer, ByVal Delivery_ID As Long)
        ' Sums Ac_Quantity per PS_ID over every current-book row tied to this delivery and entity,
        ' so Qty is the total received so far, not only this receipt.
        Dim Tb = DC.GetTable("Select PS_ID, Sum(Ac_Quantity) As Qty  From Account_Delivery " & _
                             " Inner Join " & iBook.Ac_Table & " As AC On Ac.Delivery_ID=Account_Delivery.Delivery_ID " & vbCrLf & _
                             " Where Account_Delivery.Delivery_ID=" & Delivery_ID & " And Ac.Ac_Entity=" & CF_ID & " Group By PS_ID ", True)
        ' The delivery's group holds shipped quantity at this column, received at +1 and remaining
        ' at +2. If the column is not found (-1), the grid is left unchanged.
        Dim Delivery_ID_Col As Integer = Get_fgOnWay_Delivery_Col_Index(Delivery_ID)
        If Delivery_ID_Col <> -1 Then
            For r = fgOnWay.Rows.Fixed To fgOnWay.Rows.Count - 1
                Dim PS_ID As Integer = DC.Isnull(fgOnWay(r, "PS_ID"), 0)
                If PS_ID > 0 Then
                    Dim Qty As Long = DC.Isnull(fgOnWay(r, Delivery_ID_Col), 0)
                    Dim Arrive_Qty As Long = DC.Isnull(fgOnWay(r, Delivery_ID_Col + 1), 0)
                    Dim New_Arrive_Qty As Long = DC.Isnull(DC.Find_In_Table(Tb, "PS_ID", PS_ID, "Qty"), 0)
                    ' Zero received shows as a blank cell, and a fully received row shows a blank
                    ' remaining cell.
                    If New_Arrive_Qty = 0 Then
                        fgOnWay(r, Delivery_ID_Col + 1) = DBNull.Value
                    Else
                        fgOnWay(r, Delivery_ID_Col + 1) = New_Arrive_Qty
                    End If
                    If Qty = New_Arrive_Qty Then
                        fgOnWay(r, Delivery_ID_Col + 2) = DBNull.Value
                    Else
                        fgOnWay(r, Delivery_ID_Col + 2) = Qty - New_Arrive_Qty
                    End If

                    '差异数量
                    Dim DevQty As Long = New_Arrive_Qty - Arrive_Qty '本次收货的数量-上次收货的数量
                    ' The change is measured against what the grid last showed, so rerunning with
                    ' unchanged data moves nothing.
                    If DevQty <> 0 Then
                        '差异数量入库
                        fgOnWay(r, "入库") = DC.Isnull(fgOnWay(r, "入库"), 0) + DevQty
                        '差异数量从在途中扣除
                        fgOnWay(r, "在途") = DC.Isnull(fgOnWay(r, "在途"), 0) - DevQty
                    End If
                Else
                    ' Rows without a PS_ID are skipped, except the row labelled 合计. That row is
                    ' updated the same way using the sum of all products.
                    If DC.Isnull(fgOnWay(r, "版本"), "") = "合计" Then
                        '更新合计行
                        Dim Qty As Long = DC.Isnull(fgOnWay(r, Delivery_ID_Col), 0)
                        Dim Arrive_Qty As Long = DC.Isnull(fgOnWay(r, Delivery_ID_Col + 1), 0)
                        ' Summing an empty table gives DBNull, which becomes 0.
                        Dim New_Arrive_Qty As Long = DC.Isnull(Tb.Compute("Sum(Qty)", ""), 0)
                        If New_Arrive_Qty = 0 Then
                            fgOnWay(r, Delivery_ID_Col + 1) = DBNull.Value
                        Else
                            fgOnWay(r, Delivery_ID_Col + 1) = New_Arrive_Qty
                        End If
                        If Qty = New_Arrive_Qty Then
                            fgOnWay(r, Delivery_ID_Col + 2) = DBNull.Value
                        Else
                            fgOnWay(r, Delivery_ID_Col + 2) = Qty - New_Arrive_Qty
                        End If

                        '合计行的差异
                        Dim DevQty As Long = New_Arrive_Qty - Arrive_Qty '本次收货的数量-上次收货的数量
                        If DevQty <> 0 Then
                            '差异数量入库
                            fgOnWay(r, "入库") = DC.Isnull(fgOnWay(r, "入库"), 0) + DevQty
                            '差异数量从在途中扣除
                            fgOnWay(r, "在途") = DC.Isnull(fgOnWay(r, "在途"), 0) - DevQty
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the first column whose UserData equals the delivery ID and whose row-1 cell reads
    ''' "发货". Returns -1 if the grid is unbound or no column matches. Missing UserData counts as 0.
    ''' </summary>
    Private Function Get_fgOnWay_Delivery_Col_Index(ByVal Delivery_ID As Long) As Integer
        If fgOnWay.DataSource Is Nothing Then Return -1
        For i = 0 To fgOnWay.Cols.Count - 1
            If DC.Isnull(fgOnWay.Cols(i).UserData, 0) = Delivery_ID And fgOnWay(1, i) = "发货" Then
                Return i
            End If
        Next
        Return -1
    End Function

#End Region

    '在途接收过渡
    Private Sub rbUpdate_AcSOVerERR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUpdate_AcSOVerERR.Click
        ' The form opens only when the current role's HR name equals one fixed name. For everyone
        ' else the click does nothing.
        If theRole.HR_Name = "王建国" Then
            Dim frm As New frmSO_PS_ERR
            frm.Show()
        End If
    End Sub

    '更新出库类别
    Private Sub rbUpdate_AcSO_PS_Err_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUpdate_AcSO_PS_Err.Click
        ' A current book is required because the form is built around it.
        If iBook Is Nothing Then Exit Sub
        Dim frm As New frmSO_Product_Err(Wa, iBook)
        frm.Show()
    End Sub

    '更改发生设施
    Private Sub rbChangeBelongCF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbChangeBelongCF.Click
        Dim TitComb As New ERP.t_Ac_Title_Combine(ERP.t_Ac_Title_Combine.Title_Combine._Change_CF_Rollback)
        ' The recent list is refreshed only when the combined action returns a result.
        If Exe_Combine_Act(Wa, iBook, TitComb) IsNot Nothing Then
            ShowRecent50()
        End If
    End Sub

    '更新原币余额
    Private Sub rbUpdateAcLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUpdateAcLeft.Click
        iBook.Update_SO_Ac_Left_All()
    End Sub



    Private Sub cboOutCF_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOutCF.SelectedIndexChanged
        ' Non-numeric values, such as those seen while the combo is being bound, are ignored.
        If IsNumeric(cboOutCF.SelectedValue) Then
            Dim OutCF_idx As Integer = cboOutCF.SelectedValue
            '注册号
            Try
                Dim tb = DC.GetTable("Select Program.Program_ID,Program.Program_Name From CU_PM " & _
                 "Inner Join Program On Cu_Pm.Program_ID=Program.Program_ID Where Cu_Pm.CF_ID=" & OutCF_idx, True)
                ' A "不限" row with ID -1 is put first so the default choice sets no program filter.
                Dim Rw As DataRow = tb.NewRow
                Rw("Program_ID") = -1
                Rw("Program_Name") = "不限"
                tb.Rows.InsertAt(Rw, 0)
                cboOutProgram.DataSource = tb
                cboOutProgram.DisplayMember = "Program_Name"
                cboOutProgram.ValueMember = "Program_ID"
            Catch ex As Exception

            End Try

            '更新快速出库发货方
            Try
                Dim tb2 = DC.GetTable("Select CFB_ID, CF_Base_Name From CF_Base Where CF_ID=" & OutCF_idx, True)
                ' Binding can change the base combo's selection and fire its handler, which may
                ' replace the program list just loaded.
                cboFastOut_CF_Base.DataSource = tb2
                cboFastOut_CF_Base.DisplayMember = "CF_Base_Name"
                cboFastOut_CF_Base.ValueMember = "CFB_ID"

                ' The base combo is hidden when the facility has no bases.
                If tb2 Is Nothing OrElse tb2.Rows.Count = 0 Then
                    cboFastOut_CF_Base.Visible = False
                Else
                    cboFastOut_CF_Base.Visible = True
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub cboFastOut_CF_Base_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFastOut_CF_Base.SelectedIndexChanged
        If IsNumeric(cboFastOut_CF_Base.SelectedValue) Then
            Dim cfb_ID As Integer = cboFastOut_CF_Base.SelectedValue
            Dim cfb As New t_CF_Base(cfb_ID)
            '本年发货方
            Dim tb = DC.GetTable("Select Program.Program_ID,Program.Program_Name From CF_Base_Program " & _
                                 " Inner Join Program On CF_Base_Program.Program_ID=Program.Program_ID " & _
                                 " Where CF_Base_Program.CFB_ID=" & cfb_ID & _
                                 " And Program.Program_ID In (Select Program_ID From Cu_Pm Where CF_ID=" & cfb.f_CF_ID & ") ", True)
            ' If none match, falls back to every program of that facility.
            If tb.Rows.Count = 0 Then
                tb = DC.GetTable("Select Program.Program_ID,Program.Program_Name From CU_PM " & _
                                 "Inner Join Program On Cu_Pm.Program_ID=Program.Program_ID Where Cu_Pm.CF_ID=" & cfb.f_CF_ID, True)
            End If
            Dim Rw As DataRow = tb.NewRow
            Rw("Program_ID") = -1
            Rw("Program_Name") = "不限"
            tb.Rows.InsertAt(Rw, 0)
            cboOutProgram.DataSource = tb
            cboOutProgram.DisplayMember = "Program_Name"
            cboOutProgram.ValueMember = "Program_ID"
        End If
    End Sub
    Private Sub btnQueryOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQueryOut.Click
        ' Stores the chosen facility in the form-level OutCF_ID. Zero means nothing is selected.
        OutCF_ID = cboOutCF.SelectedValue
        If OutCF_ID = 0 Then Exit Sub

        Dim cf As New ERP.t_Customer_Facility(OutCF_ID)
        ' Facilities belonging to Raldatec take precedence over the by-product flag. Otherwise the
        ' normal query runs.
        If cf.f_BelongToRaldatec Then
            Sub_FastOut_Ex()
            Exit Sub
        End If

        ' For facilities without the ownership flag, the by-product flag picks the by-product
        ' query; otherwise the standard fast-out query runs.
        If ByProduct Then
            Sub_FastOut_ByProduct()
            Exit Sub
        End If

        Sub_FastOut()
    End Sub


End Class
