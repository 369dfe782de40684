' Drives several tabs of a warehouse sales-office form: an inventory grid with a per-row lot
' drill-down, a nonconforming-material ledger, delivery tracking with arrival receiving and
' done-flag toggling, a weekly pickup chart, the latest monthly report, sheet templates and
' customer sale checking. Most queries read the shared form state iBook, Wa, AW, iBu and Cur_CF,
' and rebind their grid from scratch on each run. Query_Inv must fill fgInv before fgInv_EnterCell
' can read a row's PS_ID and CF_ID. After a sort, merges and icons must be rebuilt because they
' are tied to row positions. The sale queries must run in a fixed order, because the first one
' sets Cur_CF and the second one reads it.
Imports ERP
Imports DataControl
Imports DataControl.header
Imports DataControl.AA
Imports DataControl.DC
Imports SHB_Communication.SHB
Imports C1.Win.C1Input.C1DatePicker
Imports System.Runtime.InteropServices

Imports C1.Win.C1FlexGrid
Imports C1_Common.CCommon
Imports System.Text.RegularExpressions
Imports CellNotesVB
Imports C1.Win.C1FlexGrid.ImportExport
Imports System.Drawing.Printing
Imports C1.Win.C1Chart
Imports ERP.ReportSO

Partial Public Class frmSO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebinds fgInv from iBook.DB_Get_Inv_Good using the trimmed filter text and an overdue-day
    ''' threshold, then formats the grid, merges the customer-facility column and adds product
    ''' icons. Does nothing when no book is loaded.
    ''' </summary>
    Private Sub Query_Inv()
        If iBook Is Nothing Then Exit Sub
        Dim gg As String = txtInv_Filter.Text.Trim
        ' The default of 90 days is replaced only by a numeric entry strictly between 0 and 3600.
        ' For example, "30" gives 30, while "0", "3600" or "abc" keep 90.
        Dim dd As Integer = 90
        If IsNumeric(txtOverDueDays.Text) Then
            If CLng(txtOverDueDays.Text) > 0 And CLng(txtOverDueDays.Text) < 3600 Then
                dd = CLng(txtOverDueDays.Text)
            End If
        End If
        ' The old merged ranges describe row positions of the previous data, so they are dropped
        ' before the new table is bound.
        fgInv.DataSource = Nothing
        fgInv.MergedRanges.Clear()
        fgInv.DataSource = iBook.DB_Get_Inv_Good(gg, dd)
        ' Column formatting and merging only happen when the query returned a table.
        If fgInv.DataSource Is Nothing = False Then
            cfg_Format_Columns(fgInv, "配套库存,备品库存,暂停使用,过期库存,零公里退货", "###,###,###,###,###,##0.####")
            cfg_Format_Columns(fgInv, "库存金额", "###,###,###,###,###,##0.##")
            cfg_AutoSize_Columns(fgInv, "版本,单位,质保天数", 0)
            cfg_Hide_Columns(fgInv, "Product_ID,Item_ID,CF_ID", False)
            cfg_Set_Width(fgInv, "PS_ID", 60)
            cfg_Hide_Columns(fgInv, "三包退货", False)
            ' In Custom mode only the ranges in MergedRanges are merged, so the merges come only
            ' from MergeCol and are rebuilt after every rebind or sort.
            fgInv.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
            MergeCol(fgInv, 1, "客户工厂")

            ' Each data row gets an icon from img16 at the index that dicProNo maps to its
            ' Product_ID. Index 0 and indexes at or beyond the image count are skipped. For
            ' example, with 5 images, index 3 is drawn and index 5 is not.
            Dim PS_ID_IDX As Integer = fgInv.Cols("PS_ID").Index
            For r As Integer = fgInv.Rows.Fixed To fgInv.Rows.Count - 1
                Dim Product_id As Integer = fgInv(r, "Product_ID")
                If dicProNo.ContainsKey(Product_id) Then
                    Dim imgidx As Integer = dicProNo(Product_id)
                    If imgidx <> 0 And imgidx < img16.Images.Count Then
                        fgInv.SetCellImage(r, PS_ID_IDX, img16.Images(imgidx))
                    End If
                End If
            Next
        End If
        ' Runs even when no data was returned, styling the identifying columns named in the list.
        Set_UserStyle(fgInv, "PS_ID,产品通称,名称,客户零件号,版本")
    End Sub
    ''' <summary>
    ''' When a data row (not a fixed header row) is entered, lists that row's lots into dgvLot. It
    ''' joins the book's inventory table and the business unit's lot table on LotID and filters by
    ''' the row's CF_ID and PS_ID. Lots whose status ID is 108 are excluded. Days in stock are
    ''' computed in SQL as the day difference from LotDate to the current date.
    ''' </summary>
    Private Sub fgInv_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgInv.EnterCell
        If fgInv.DataSource Is Nothing Then Exit Sub
        If iBook Is Nothing Then Exit Sub
        If fgInv.Cols.Contains("PS_ID") = False Then Exit Sub
        If fgInv.Row > fgInv.Rows.Fixed - 1 Then
            Dim PS_ID As Long = fgInv(fgInv.Row, "PS_ID")
            Dim CF_ID As Long = fgInv(fgInv.Row, "CF_ID")
            Dim T_Inv As String = iBook.Inv_Table
            Dim T_Lot As String = iBook.Bu.Lot_Table

            dgvLot.DataSource = DC.GetTable("Select Lot.LotID, Lot.LotNo As 批次号,LotStatus.LotStatus As 状态, Lot.LotDate As 入库日期, Datediff(day, Lot.LotDate,Getdate()) As 在库天数," &
                                                                            " LotQty As 入库时数量, Inv.Inv_Qty As 库存数量, Lot.LotDescription As 批次说明 " &
                                                                            " From " & T_Inv & " As Inv " &
                                                                            " Inner Join " & T_Lot & " As Lot On Inv.LotID=Lot.LotID " &
                                                                            " Inner Join LotStatus On Lot.LotStatus_ID=LotStatus.LotStatus_ID " &
                                                                            " Where " &
                                                                            " Lot.Des_ID=" & CF_ID & " And Inv.PS_ID=" & PS_ID & " And LotStatus.LotStatus_ID<>" & 108, True)
            ' LotID is fetched but hidden, so each row keeps its key without showing it.
            AA.DV_Hide_Columns(dgvLot, "LotID", False)
            AA.DV_Format_Columns(dgvLot, "入库时数量,库存数量", "###,###,###,###,###,##0.##")
        End If
    End Sub
    ''' <summary>
    ''' Shows the sum of the currently selected cells, as text built by CFG_SelectedCell_Sum_String.
    ''' </summary>
    Private Sub fgInv_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgInv.SelChange
        lblSum.Text = CFG_SelectedCell_Sum_String(fgInv)
    End Sub
    ''' <summary>
    ''' Sorting moves rows but not the merged ranges or cell images, which stay at fixed positions.
    ''' So merges are rebuilt, and every row's icon is set or explicitly cleared. Clearing is needed
    ''' here, unlike in Query_Inv, because a row may now sit where another product's icon was.
    ''' </summary>
    Private Sub fgInv_AfterSort(sender As Object, e As C1.Win.C1FlexGrid.SortColEventArgs) Handles fgInv.AfterSort
        fgInv.MergedRanges.Clear()
        MergeCol(fgInv, 1, "客户工厂")
        Dim PS_ID_IDX As Integer = fgInv.Cols("PS_ID").Index
        For r As Integer = fgInv.Rows.Fixed To fgInv.Rows.Count - 1
            Dim Product_id As Integer = fgInv(r, "Product_ID")
            If dicProNo.ContainsKey(Product_id) Then
                Dim imgidx As Integer = dicProNo(Product_id)
                If imgidx <> 0 And imgidx < img16.Images.Count Then
                    fgInv.SetCellImage(r, PS_ID_IDX, img16.Images(imgidx))
                Else
                    fgInv.SetCellImage(r, PS_ID_IDX, Nothing)
                End If
            Else
                fgInv.SetCellImage(r, PS_ID_IDX, Nothing)
            End If
        Next
        ' Styles are reset to normal first so the user style is reapplied on the newly ordered
        ' rows.
        Set_UserStyle_Normal(fgInv, "PS_ID,产品通称,名称,客户零件号,版本")
        Set_UserStyle(fgInv, "PS_ID,产品通称,名称,客户零件号,版本")
    End Sub

    ''' <summary>
    ''' Loads nonconforming-material ledger rows for the current book, using the filter text and the
    ''' date range chosen in cboAccount_Date_NG, then formats them with FormatAc.
    ''' </summary>
    Private Sub btnAcNG_Filter_Click(sender As Object, e As EventArgs) Handles btnAcNG_Filter.Click
        If iBook Is Nothing Then Exit Sub
        lblAcNGInfo.Text = iBook.Name & " 不合格物料"
        Dim From_DPicker As DateOption = Bu.Get_Date_Option(cboAccount_Date_NG)
        Dim gs As String = cboAcNG_Filter.Text
        fgAcNG.DataSource = Nothing
        fgAcNG.DataSource = iBook.Get_Ac_NG(gs, From_DPicker, False)
        FormatAc(fgAcNG)
    End Sub
    ''' <summary>
    ''' Same style reset and reapply as fgInv_AfterSort, since the sort reorders the styled rows.
    ''' </summary>
    Private Sub fgAcNG_AfterSort(sender As Object, e As C1.Win.C1FlexGrid.SortColEventArgs) Handles fgAcNG.AfterSort
        Set_UserStyle_Normal(fgAcNG, "PS_ID,项目代码,产品通称,名称,客户零件号,版本")
        Set_UserStyle(fgAcNG, "PS_ID,项目代码,产品通称,名称,客户零件号,版本")
    End Sub

    ''' <summary>
    ''' Opens the product BOM form for the current warehouse's AW_ID without blocking this form.
    ''' </summary>
    Private Sub rb_AssembleSetup_Click(sender As Object, e As EventArgs) Handles rb_AssembleSetup.Click
        Dim BOM As New frmProductBOM(Wa.AW_ID)

        BOM.Show()
    End Sub
    ''' <summary>
    ''' Brings the grid rows of one sheet (SID) in line with the database. Rows whose Ac_ID no
    ''' longer exists in the book's ledger table for that SID are removed from the bound DataTable,
    ''' then each remaining Ac_ID's visible columns are overwritten with fresh values. For example,
    ''' if the grid holds Ac_IDs 10 and 11 for SID 5 and the database now has only 11, row 10 is
    ''' removed and row 11 is refreshed. Ac_IDs new in the database are not added.
    ''' </summary>
    Private Sub UpdateUIAfterEdit(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid, ByVal SID As Long)
        Dim dtnew As DataTable = DC.GetTable("Select * From " & iBook.Ac_Table & " Where SID=" & SID, True)
        ' The grid must be bound directly to a DataTable for this cast and the row removal to
        ' work.
        Dim dto As DataTable = fg.DataSource
        Dim drows() As DataRow = dto.Select("SID=" & SID)
        Dim dblist As New ArrayList
        ' The Ac_IDs are collected first so that removing rows never changes the array being
        ' looped over.
        For i As Integer = 0 To drows.Length - 1
            dblist.Add(drows(i)("Ac_ID"))
        Next
        For li As Integer = 0 To dblist.Count - 1
            If dtnew.Select("Ac_ID=" & dblist(li)).Length = 0 Then
                Dim drlist() As DataRow = dto.Select("Ac_ID=" & dblist(li))
                If drlist.Length > 0 Then
                    dto.Rows.Remove(drlist(0))
                End If
            End If
        Next


        For r As Integer = 0 To dtnew.Rows.Count - 1
            Dim Ac_ID As Long = dtnew.Rows(r)("Ac_ID")
            ' The scan starts at grid row 1, past a single fixed row, and Exit For stops at the
            ' first matching Ac_ID.
            For f_r As Integer = 1 To fg.Rows.Count - 1
                If fg(f_r, "Ac_ID") = Ac_ID Then
                    If fg.Cols.Contains("日期") Then fg(f_r, "日期") = dtnew.Rows(r)("Ac_Date")
                    If fg.Cols.Contains("结存") Then fg(f_r, "结存") = dtnew.Rows(r)("Ac_Left")
                    ' The lot number is read through a new t_Lot built from the business unit's
                    ' lot table and the row's LotID.
                    If fg.Cols.Contains("批次") Then fg(f_r, "批次") = New t_Lot(iBook.Bu.Lot_Table, CLng(dtnew.Rows(r)("LotID"))).f_LotNo
                    If fg.Cols.Contains("发生方") Then fg(f_r, "发生方") = dtnew.Rows(r)("Ac_entity_name")
                    If fg.Cols.Contains("单据号") Then fg(f_r, "单据号") = dtnew.Rows(r)("Ac_RecordNo")
                    If fg.Cols.Contains("备注") Then fg(f_r, "备注") = dtnew.Rows(r)("Ac_Remark")
                    ' Ac_IO = 1 writes the quantity to the 入库 column, and any other value writes
                    ' it to 出库. The other quantity column is left as it was.
                    If dtnew.Rows(r)("Ac_IO") = 1 Then
                        fg(f_r, "入库") = dtnew.Rows(r)("Ac_Quantity")
                    Else
                        fg(f_r, "出库") = dtnew.Rows(r)("Ac_Quantity")
                    End If
                    Exit For
                End If
            Next
        Next

    End Sub

    Private Sub btnQueryDelivery_Click(sender As Object, e As EventArgs) Handles btnQueryDelivery.Click
        Query_Delivery()
    End Sub
    ''' <summary>
    ''' Lists deliveries for the current business unit whose facility is linked to the current
    ''' warehouse through CF_AW, newest first. The done combo works by index: 0 keeps not-done rows,
    ''' 1 keeps done rows, and any other index (including -1 for no selection) applies no done
    ''' filter. A NULL Done counts as 0.
    ''' </summary>
    Private Sub Query_Delivery()
        Dim D_From_DPicker As DateOption = Bu.Get_Date_Option(cboDeliveryDate)
        Dim gs As Integer = cboDeliveryDoneOption.SelectedIndex
        Dim gs2 As String = ""
        Select Case gs
            Case 0
                gs2 = " And isnull(AD.Done,0)=0 "
            Case 1
                gs2 = " And isnull(AD.Done,0)=1 "
            Case Else
                gs2 = ""
        End Select
        ' The expected arrival date is Delivery_Date plus eta days, with a NULL eta treated as 0.
        ' For example, eta 7 on a delivery dated the 3rd gives the 10th. The actual arrival date
        ' is shown only for fully done deliveries. The text filter and the date range are appended
        ' as SQL fragments built by DC and Bu.
        Dim sqlstr As String = "Select AD.Delivery_ID, Customer_Facility.CF_Chinese_Name As 发给客户, " _
            & " Delivery_Date As 发货日期,Dateadd(day,Isnull(eta,0),Delivery_Date) As 理论到达日期, " _
            & "Case When Isnull(AD.Done,0)=1 Then Arrive_Date Else Null End As 实际到达日期,Lc.Lc_Name As 物流公司, " _
            & "Isnull(TrackNo,'') As 物流跟踪号, dt.Delivery As 物流方式, " _
            & " Isnull(AD.Done,0) As 完全交付," & vbCrLf & " Isnull(Part_Done,0) As 部分交付 " & vbCrLf & " From Account_Delivery AD " & vbCrLf & " Inner Join LC On Ad.LC_ID=LC.LC_ID " _
            & vbCrLf & " Inner Join DT On AD.DT_ID=Dt.Dt_ID " & vbCrLf & " Left Join Customer_Facility On AD.CF_ID=Customer_Facility.CF_ID " _
            & vbCrLf & " Where AD.Bu_ID=" & iBu.ID _
            & vbCrLf & " And Ad.CF_ID In (Select CF_ID From CF_AW Inner Join Awarehouse On CF_AW.AW_ID=Awarehouse.AW_ID Where Awarehouse.AW_ID=" & Wa.AW_ID & ") " _
            & vbCrLf & " And " & DC.SQL_MakeUp_Multi_Filter("Customer_Facility.CF_Chinese_Name,Lc.LC_Name,dc_No,dt.Delivery,TrackNo", "", "Delivery_Date", cboDeliveryFilter.Text) _
            & vbCrLf & Bu.MakeUp_Query_Date("Delivery_Date", D_From_DPicker, #1/1/1900#, #1/1/1900#) _
            & vbCrLf & gs2 _
            & vbCrLf & " Order By Delivery_Date Desc "
        dgvDelivery.DataSource = DC.GetTable(sqlstr, True)
        ' Delivery_ID is hidden but kept, because the row handlers and buttons read it from the
        ' grid.
        DV_Hide_Columns(dgvDelivery, "Delivery_ID,部分交付", False)
        DV_Autosize_Columns(dgvDelivery, "完全交付,部分交付,物流方式", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
    End Sub
    ''' <summary>
    ''' Loads the entered delivery's content and receive records. Each load has its own Try, so a
    ''' failure in the first still lets the second run, and errors are silently ignored.
    ''' </summary>
    Private Sub dgvDelivery_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvDelivery.CellEnter
        If dgvDelivery.CurrentRow Is Nothing Then Exit Sub
        Dim idx As Integer = e.RowIndex
        Dim Delivery_ID As Integer = dgvDelivery.Rows(idx).Cells("Delivery_ID").Value
        Try
            UcDeliveryContent.Usage = ucDeliveryContent_Usage.单据
            UcDeliveryContent.Delivery_ID = Delivery_ID
            UcDeliveryContent.Load_Delivery()
        Catch ex As Exception

        End Try
        Try
            Load_DeliveryReceive(Delivery_ID)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebinds the receive records of one delivery for the current book. The SID column is hidden
    ''' but is still passed to MergeCol for both the 入库单号 and 日期 merges. Old merges are cleared
    ''' first because they are tied to row positions.
    ''' </summary>
    Private Sub Load_DeliveryReceive(ByVal Delivery_ID As Long)
        cfgDeliveryReceive.DataSource = Nothing
        cfgDeliveryReceive.DataSource = New t_Account_Delivery(Delivery_ID).Get_Receive_Record(iBook)
        cfg_Hide_Columns(cfgDeliveryReceive, "SID", False)
        cfgDeliveryReceive.MergedRanges.Clear()
        MergeCol(cfgDeliveryReceive, 1, "SID", "入库单号")
        MergeCol(cfgDeliveryReceive, 1, "SID", "日期")
    End Sub

    ''' <summary>
    ''' Opens a receiving sheet (title 盘点收货) for the current delivery in the abroad-warehouse book
    ''' for the delivery's business unit, then refreshes with ShowRecent50. It stops if the delivery
    ''' is already fully done, has no delivery sheets, or no such book exists.
    ''' </summary>
    Private Sub btnArrive_Click(sender As Object, e As EventArgs) Handles btnArrive.Click
        If dgvDelivery.DataSource Is Nothing Then Exit Sub
        If dgvDelivery.CurrentRow Is Nothing Then Exit Sub
        If dgvDelivery.Columns.Contains("Delivery_ID") = False Then Exit Sub
        Dim Delivery_ID As Long = dgvDelivery.CurrentRow.Cells("Delivery_ID").Value
        Dim DL As New t_Account_Delivery(Delivery_ID)
        If DL.f_Done Then
            MsgBox("此单发货已标识为完全交付。")
            Exit Sub
        End If
        ' If listing the delivery sheets throws, the exception is swallowed and flow continues to
        ' open the form.
        Try
            If DL.GetListOfAccount_Delivery_Sheet().Count = 0 Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        If Wa.Ac_Books Is Nothing Then Exit Sub
        Dim AB As Ac_Book = Wa.Ac_Books.Get_Abroad_Warehouse_Ac_Book(Wa, DL.f_Bu_ID)
        If AB Is Nothing Then Exit Sub
        Dim frm As New frmSOSheet(OP_Mode.New_Mode, Wa, AB, New Ac_Title(Ac_Title.Title_No.盘点收货), DL)
        frm.ShowDialog()
        frm.Dispose()
        ShowRecent50()
    End Sub

    ''' <summary>
    ''' Marks every selected delivery as fully done, not only the current row, then re-queries so
    ''' the list reflects the new state and the active done filter.
    ''' </summary>
    Private Sub btnSetArriveDone_Click(sender As Object, e As EventArgs) Handles btnSetArriveDone.Click
        If dgvDelivery.DataSource Is Nothing Then Exit Sub
        If dgvDelivery.CurrentRow Is Nothing Then Exit Sub
        If dgvDelivery.Columns.Contains("Delivery_ID") = False Then Exit Sub
        t_Account_Delivery.Ini_Delivery_Done(dgv_Get_Selected_ID_List(dgvDelivery, "Delivery_ID"))
        Query_Delivery()
    End Sub
    ''' <summary>
    ''' Clears the done flag on every selected delivery, then re-queries the list in the same way.
    ''' </summary>
    Private Sub btnSetArriveDoneFalse_Click(sender As Object, e As EventArgs) Handles btnSetArriveDoneFalse.Click
        If dgvDelivery.DataSource Is Nothing Then Exit Sub
        If dgvDelivery.CurrentRow Is Nothing Then Exit Sub
        If dgvDelivery.Columns.Contains("Delivery_ID") = False Then Exit Sub
        t_Account_Delivery.Ini_Delivery_Done_Not(dgv_Get_Selected_ID_List(dgvDelivery, "Delivery_ID"))
        Query_Delivery()
    End Sub

    ''' <summary>
    ''' Draws one spline series per product of weekly pickup totals, using ledger rows with the
    ''' title 物料出海外仓提货 grouped by year and week. The X values are the week label strings, so weeks
    ''' are categories. Each series gets a point for every distinct week label in the result, with
    ''' the quantity looked up by product and week through DC.Find_In_Table.
    ''' </summary>
    Private Sub btnWeekUseChart_Click(sender As Object, e As EventArgs) Handles btnWeekUseChart.Click
        '======================================================================================================================
        '按周提货对比
        Dim sqlstr As String = "Select Convert(nvarchar(4),DATEPART(Year,ac_date))+'年'+CONVERT(nvarchar(2),DATEPART(week,ac_date))+'周' As 周, " _
            & "DATEPART(Year,ac_date) As Year, DATEPART(week,ac_date) As Week, " _
            & " Product.Product_ID, Product_Chinese_Name + ' ' + Product.Abb As 产品, Sum(Ac_quantity) As 提货数 " _
            & " From " & iBook.Ac_Table & " As Ac " _
            & " Inner Join Product On Ac.Product_ID=Product.Product_ID " _
            & " Where Ac_Title_ID=" & Ac_Title.Title_No.物料出海外仓提货 _
            & " Group By Product.Product_ID, Product.Abb, Product.Product_Chinese_Name, DATEPART(Year,ac_date), DATEPART(week,ac_date) " _
            & " Order By  DATEPART(Year,ac_date), DATEPART(Week,ac_date)"
        Dim dt As DataTable = DC.GetTable(sqlstr, True)
        Dim plist As List(Of Object) = DC.SelectDistinctData(dt, "产品")
        Dim wlist As List(Of Object) = DC.SelectDistinctData(dt, "周")
        ctUse.Series.Clear()
        For r As Integer = 0 To plist.Count - 1
            Dim s As DataVisualization.Charting.Series = ctUse.Series.Add(plist(r))
            s.ChartType = DataVisualization.Charting.SeriesChartType.Spline
            s.BorderWidth = 3
            s.MarkerStyle = DataVisualization.Charting.MarkerStyle.Diamond
            s.MarkerSize = 15
            s.Label = plist(r)
            For w_idx As Int16 = 0 To wlist.Count - 1
                Dim quantity As Object = DC.Find_In_Table(dt, "产品,周", New Object() {plist(r), wlist(w_idx)}, "提货数")
                s.Points.AddXY(wlist(w_idx), quantity)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Opens the monthly report generator for this warehouse and book as a modal dialog and
    ''' disposes it after it closes.
    ''' </summary>
    Private Sub btnGenerateReport_Click(sender As Object, e As EventArgs) Handles rbGenerateSOMR.Click
        Dim frm As New frmGenerateSOMR(Wa, iBook, iBook.Bu, 4)
        frm.ShowDialog()
        frm.Dispose()
    End Sub
    ''' <summary>
    ''' Shows the items of the latest monthly report for this warehouse and business unit. If there
    ''' is none, the grid is cleared.
    ''' </summary>
    Private Sub btnLoad_InvMR_Click(sender As Object, e As EventArgs) Handles rbLoad_InvMR.Click
        Dim MR As t_WMR_SO = t_WMR_SO.Get_Lastest_MR(Wa.AW_ID, iBook.Bu.ID)
        If MR Is Nothing Then
            fgMR.DataSource = Nothing
            Exit Sub
        End If
        Dim dt As DataTable = MR.Load_MR_Item()
        fgMR.DataSource = dt
        cfg_Format_Columns(fgMR, "上月合格结余,上月不合格结余,本月合格入库,本月不合格入库,配套,备品,售后,退工程变更,退零公里退货,退三包索赔,其它入库,其它出库,本月结余,本月合格结余,本月不合格结余", "###,###,###,###,###,##0.##")
    End Sub
    Private Sub rb_New_Warrancy_Click(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Switching tabs moves the ribbon to the matching ribbon tab. The sheet templates load only
    ''' the first time, while their grid is still unbound. An empty report date defaults to today
    ''' and an empty plan month to one month from today, and plan buttons are set up from the tab's
    ''' Tag.
    ''' </summary>
    Private Sub cdtSO_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cdtSO.SelectedIndexChanged
        If Equals(cdtSO.SelectedTab, tpAc) Or Equals(cdtSO.SelectedTab, tpNGAc) Or Equals(cdtSO.SelectedTab, tpInv) Then
            C1RibbonMain.SelectedTab = rtAccount
        End If
        If Equals(cdtSO.SelectedTab, tpCheckCustomer) Then
            C1RibbonMain.SelectedTab = rtSale
        End If
        If Equals(cdtSO.SelectedTab, tpCustomerTakeTemplate) Then
            If dgvSheetTemplate.DataSource Is Nothing Then
                Load_Sheet_Template()
            End If
        End If
        If Equals(cdtSO.SelectedTab, tpReport) Then
            C1RibbonMain.SelectedTab = rtReport
            If dpReport.ValueIsNull Then dpReport.Value = Today
        End If
        If Equals(cdtSO.SelectedTab, tpSOPlan) Then
            C1RibbonMain.SelectedTab = rtSOPlan
            If dpSOPlan_Month.ValueIsNull Then dpSOPlan_Month.Value = DateAdd(DateInterval.Month, 1, Today)
            Setup_Plan_Button(tpSOPlan.Tag)
        End If

    End Sub
    ''' <summary>
    ''' Lists non-deleted sheet templates for the current business unit whose facility is linked to
    ''' this warehouse through cf_aw, with a NULL Deleted counted as not deleted. The facility list
    ''' is embedded as a SQL subquery.
    ''' </summary>
    Private Sub Load_Sheet_Template()
        Dim sqlstr_CF As String = "select cf_aw.CF_ID " &
                                    " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id" &
                                    " where cf_aw.aw_id=" & AW.f_AW_ID

        Dim sqlstr As String = "Select ST_ID As 模板ID, CF_Chinese_Name As 客户, Template_Name As 模板名称 From Sheet_Template " &
                       " Inner Join Customer_Facility On Sheet_Template.CF_ID=Customer_Facility.CF_ID " &
                       " Where Sheet_Template.Bu_ID=" & iBu.ID &
                       " And Sheet_Template.CF_ID IN (" & sqlstr_CF & ") " &
                       " And Isnull(Deleted,0) = 0 "
        Dim dt As DataTable = DC.GetTable(sqlstr, True)
        dgvSheetTemplate.DataSource = dt
    End Sub

    ''' <summary>
    ''' Runs only if the user holds the view-sale-price permission scoped to this warehouse's AW_ID.
    ''' The checked query must run first because it sets Cur_CF for the second query.
    ''' </summary>
    Private Sub btnQueryToSale_Click(sender As Object, e As EventArgs) Handles btnQueryToSale.Click
        If ERP_SHB.SHB.Check_Permit(t_FM_Fun.en_Fun.查看销售价格, iBu, "AW_ID", AW.IDValue, 0, False) = False Then Exit Sub
        Query_Sale_Checked_Single_Customer()
        Query_Sale_To_Be_Checked_Single_Customer()
    End Sub
    ''' <summary>
    ''' Sets Cur_CF from Get_Current_CF and fills cfgChecked with the authorized checked sales for
    ''' that customer and facility, within the chosen date range and filter. If there is no current
    ''' facility, it stops and leaves the grid unchanged.
    ''' </summary>
    Private Sub Query_Sale_Checked_Single_Customer()
        Cur_CF = Get_Current_CF()
        If Cur_CF Is Nothing Then Exit Sub
        Dim From_DPicker As DateOption = Bu.Get_Date_Option(cboCheckDate)
        Dim filter As String = cboCheckFilter.Text.Trim
        Company.ComboBox_New_Item(cboCheckFilter)

        cfgChecked.DataSource = Nothing
        cfgChecked.DataSource = t_sale_value._Sale_Get_Authorized_Checked(iBu.ID _
                                                                          , From_DPicker _
                                                                          , filter _
                                                                          , Cur_CF.f_Customer_ID _
                                                                          , Cur_CF.f_CF_ID)
        Format_Sale_Flex(cfgChecked)
    End Sub
    ''' <summary>
    ''' Reuses the Cur_CF set by Query_Sale_Checked_Single_Customer, with the same date range and
    ''' filter, to fill the not-yet-checked sales.
    ''' </summary>
    Private Sub Query_Sale_To_Be_Checked_Single_Customer()
        If Cur_CF Is Nothing Then Exit Sub
        Dim From_DPicker As DateOption = Bu.Get_Date_Option(cboCheckDate)
        Dim filter As String = cboCheckFilter.Text.Trim
        Company.ComboBox_New_Item(cboCheckFilter)
        cfgNotCheck.DataSource = Nothing
        cfgNotCheck.DataSource = t_sale_value._Sale_Get_Authorized_To_Be_Checked(iBu.ID _
                                                                          , From_DPicker _
                                                                          , filter _
                                                                          , Cur_CF.f_Customer_ID _
                                                                          , Cur_CF.f_CF_ID)
        Format_Sale_Flex(cfgNotCheck)
    End Sub
    ''' <summary>
    ''' Shared formatting for both sale grids: it hides ID columns, shows quantities with up to 4
    ''' decimals, and shows prices and amounts with up to 10.
    ''' </summary>
    Private Sub Format_Sale_Flex(ByVal cfg As C1FlexGrid)
        cfg_Hide_Columns(cfg, "Ac_Book_ID,Ac_ID,Ac_Title_ID,IV_ID,Product_ID,sV_ID,cf_id,ac_IO,Program_ID", False)
        cfg_AutoSize_Columns(cfg, "PS_ID,Item_ID,版本,科目,项目", 0)
        cfg_Format_Columns(cfg, "数量", "###,###,###,###,###,##0.####")
        cfg_Format_Columns(cfg, "单价,金额,含税金额", "###,###,###,###,###,##0.##########")
    End Sub
    ''' <summary>
    ''' Fills cfgChecked with customer settlement rows for the business unit, filter and date range,
    ''' then makes every column from index 1 on read-only before calling LoadNewSettle.
    ''' </summary>
    Private Sub Query_To_Register_Sale()
        Dim From_DPicker As DateOption = Bu.Get_Date_Option(cboCheckDate)
        Dim gs As String = cboCheckFilter.Text
        Dim S As New t_sale_value
        Dim dt As DataTable = S.Get_Customer_Settle(iBook.Bu, gs, From_DPicker)
        cfgChecked.DataSource = Nothing
        cfgChecked.DataSource = dt
        cfg_Hide_Columns(cfgChecked, "Ac_ID,Ac_IO,Product_ID,Ac_Title_ID,Ac_Entity,Item_ID,IV_ID,LotID,SID,Op_Date,单位,物流号,状态,批次,Sv_ID,单据号", False)
        cfg_AutoSize_Columns(cfgChecked, "日期,出/入库,Product_ID,PS_ID,版本,科目,状态,开票", 0)
        For c As Integer = 1 To cfgChecked.Cols.Count - 1
            cfgChecked.Cols(c).AllowEditing = False
        Next

        LoadNewSettle()
    End Sub


End Class
