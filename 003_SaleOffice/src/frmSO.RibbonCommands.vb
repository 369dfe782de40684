Imports ERP
Imports ERP.ERP_SHB.SHB
Imports DataControl
Imports DataControl.DC
Imports C1.Win.C1FlexGrid
Imports C1_Common
Partial Public Class frmSO
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的


    Private Sub fgSOPlan_AfterEdit(sender As System.Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgSOPlan.AfterEdit
        ' Edits are written to the database only when the plan tab's Tag holds a
        ' t_SO_Need_Plan_Month. Without one, the change stays in the grid and is not saved.
        If tpSOPlan.Tag IsNot Nothing AndAlso TypeOf (tpSOPlan.Tag) Is t_SO_Need_Plan_Month Then
            Dim iPM As t_SO_Need_Plan_Month = tpSOPlan.Tag ''目前没有使用
            ' The row's SOP_ID identifies the plan record that gets updated. If the grid has no
            ' such column, no edit is written.
            If fgSOPlan.Cols.Contains("SOP_ID") Then
                Dim ID As Long = fgSOPlan.Item(e.Row, "SOP_ID")
                ' A plan object is built from the row's SOP_ID. Each branch below sets one field,
                ' stamps the time, and calls Update_DirtyCols on this object.
                Dim iBP As New t_SO_Need_Plan(ID)

                ' The edited column's name picks the field to save. Editing any column not listed
                ' here writes nothing.
                Select Case fgSOPlan.Cols(e.Col).Name
                    Case "21-30日预估提去"
                        ' An empty cell is stored as 0. The timestamp comes from
                        ' Get_Db_Now_ByLocal rather than the local clock.
                        iBP.f_FutureUse = Isnull(fgSOPlan.Item(e.Row, e.Col), 0)
                        iBP.f_LastUpdateTime = Get_Db_Now_ByLocal()
                        iBP.Update_DirtyCols()
                        ''更新客户本月
                        ' 当月客户用量 follows by its column expression (Load_SO_Month_Plan), which makes the column read-only.
                    Case "下月客户订单"
                        iBP.f_NextMonthPredict = Isnull(fgSOPlan.Item(e.Row, e.Col), 0)
                        iBP.f_LastUpdateTime = Get_Db_Now_ByLocal()
                        iBP.Update_DirtyCols()
                    Case "下月建议订单"
                        iBP.f_NextMonthSuggest = Isnull(fgSOPlan.Item(e.Row, e.Col), 0)
                        iBP.f_LastUpdateTime = Get_Db_Now_ByLocal()
                        iBP.Update_DirtyCols()
                    Case "备注"
                        ' An empty remark cell is stored as an empty string, not null.
                        iBP.f_Remark = Isnull(fgSOPlan.Item(e.Row, e.Col), "")
                        iBP.f_LastUpdateTime = Get_Db_Now_ByLocal()
                        iBP.Update_DirtyCols()
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Releasing sets f_Released on the month plan held in the tab's Tag and saves it. The grid is
    ''' then reloaded through Load_SO_Month_Plan so it shows the new state.
    ''' </summary>
    Private Sub rbSOPlan_Release_Click(sender As System.Object, e As System.EventArgs) Handles rbSOPlan_Release.Click
        If tpSOPlan.Tag IsNot Nothing AndAlso TypeOf (tpSOPlan.Tag) Is t_SO_Need_Plan_Month Then
            Dim iPM As t_SO_Need_Plan_Month = tpSOPlan.Tag
            iPM.f_Released = True
            iPM.Update_DirtyCols()
            Load_SO_Month_Plan(iPM)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the release handler: it clears f_Released, saves, and reloads the grid through
    ''' Load_SO_Month_Plan.
    ''' </summary>
    Private Sub rbSOPlan_RevokeRelease_Click(sender As System.Object, e As System.EventArgs) Handles rbSOPlan_RevokeRelease.Click
        If tpSOPlan.Tag IsNot Nothing AndAlso TypeOf (tpSOPlan.Tag) Is t_SO_Need_Plan_Month Then
            Dim iPM As t_SO_Need_Plan_Month = tpSOPlan.Tag
            iPM.f_Released = False
            iPM.Update_DirtyCols()
            Load_SO_Month_Plan(iPM)
        End If
    End Sub

    ''' <summary>
    ''' Opens the per-product breakdown for the selected fgMR row. Each guard exits silently: no 月报表
    ''' permission for iBu, a fixed row selected, or column 0 or lower. Report types other than
    ''' Cal_ByCF do nothing.
    ''' </summary>
    Private Sub rbMR_ByProduct_Click(sender As System.Object, e As System.EventArgs) Handles rbMR_ByProduct.Click
        If SHB.Check_Permit(t_FM_Fun.en_Fun.月报表, iBu) = False Then Exit Sub
        If fgMR.Row < fgMR.Rows.Fixed Then Exit Sub
        If fgMR.Col <= 0 Then Exit Sub
        If SaleReport = t_Sale_Report.SaleReportType.Cal_ByCF Then
            ' CF_ID and PS_ID come from the current row, so fgMR must contain columns with these
            ' names.
            Dim CF_ID As Integer = fgMR.Item(fgMR.Row, "CF_ID")
            Dim PS_ID As Integer = fgMR.Item(fgMR.Row, "PS_ID")
            Dim f As New frmSaleMR_Product(AW, iBook, CF_ID, PS_ID)
            f.Show()
        End If
    End Sub


    ''' <summary>
    ''' Lists entries in the book's account table that carry a Delivery_ID with no matching row in
    ''' Account_Delivery.
    ''' </summary>
    Private Sub btnAcIn_Without_Real_Delivery_Click(sender As System.Object, e As System.EventArgs) Handles btnAcIn_Without_Real_Delivery.Click
        '' 查询没有真正发货单的库存入库
        If iBook Is Nothing Then Exit Sub

        ' The Except subquery keeps the book's Delivery_IDs that are absent from Account_Delivery.
        ' For example, if the book holds IDs 5 and 7 and Account_Delivery holds only 5, only the
        ' rows with 7 are listed.
        Dim DT As DataTable = DC.GetTable("Select Ac_ID, Delivery_ID, Ac_Date As 日期, Ac_Entity, Ac_Entity_Name As 客户, " & _
                                          " PS_ID, dbo.Get_PS_Info(PS_ID) As 产品, LotID, AcLotNo As 批次, Ac_Quantity As 数量, Op_Date As 操作日期 From " & iBook.Ac_Table & _
                                          " Where Not Delivery_ID Is Null  And Delivery_ID In ( Select Delivery_ID From " & iBook.Ac_Table & " Except Select Delivery_ID From Account_Delivery ) ", True)
        dgvNullDelivery.DataSource = DT
    End Sub

    Private Sub rbRemoveUsedAcIn_Click(sender As System.Object, e As System.EventArgs) Handles rbRemoveUsedAcIn.Click

    End Sub


    ''' <summary>
    ''' Joins each entry to its delivery and keeps rows where Datediff(month, Ac_Date,
    ''' Delivery_Date) is 1 or more.
    ''' </summary>
    Private Sub btnQueryDeliveryDoneDateErr_Click(sender As System.Object, e As System.EventArgs) Handles btnQueryDeliveryDoneDateErr.Click
        ''查询库存接收日期不在发货日期的一个月之内的记录
        If iBook Is Nothing Then Exit Sub

        ' Datediff counts month boundaries crossed, not elapsed days. A receipt on the last day of
        ' one month with delivery on the first of the next gives 1 and is listed. Receipt and
        ' delivery in the same month give 0. A delivery month earlier than the receipt month gives
        ' a negative value. Both of those are excluded.
        Dim DT As DataTable = DC.GetTable("Select Ac_ID, AD.Delivery_ID, AD.Delivery_Date As 发货日期, Ac_Date As 接收日期, Ac_Entity, Ac_Entity_Name As 客户, " & _
                                          " PS_ID, dbo.Get_PS_Info(PS_ID) As 产品, LotID, AcLotNo As 批次, Ac_Quantity As 数量, Ac.Op_Date As 操作日期 From " & iBook.Ac_Table & _
                                          " As Ac  Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID  Where Datediff(month,Ac.Ac_Date,Ad.Delivery_Date)>=1 ", True)

        dgvDeliveryDoneDateErr.DataSource = DT

    End Sub

    Private Sub rbExportExcelWan_Click(sender As System.Object, e As System.EventArgs) Handles rbExportExcelWan.Click
        ' Export runs only when fgMR is bound to data.
        If fgMR.DataSource Is Nothing = False Then Export_Sale_Report_Excel_Wan()
    End Sub

    Private Sub fgMR_LeaveCell(sender As System.Object, e As System.EventArgs) Handles fgMR.LeaveCell

    End Sub

    Private Sub fgFastOut_Click(sender As System.Object, e As System.EventArgs) Handles fgFastOut.Click

    End Sub

    ''' <summary>
    ''' Runs the 正常品转日常领用 combine on warehouse Wa and book iBook. The recent-entries view is
    ''' refreshed only when Exe_Combine_Act returns an object. A Nothing result leaves the view
    ''' unchanged.
    ''' </summary>
    Private Sub rbNormalToBak_Click(sender As System.Object, e As System.EventArgs) Handles rbNormalToBak.Click
        Dim iTitleCombine As New t_Ac_Title_Combine(t_Ac_Title_Combine.Title_Combine.正常品转日常领用)

        If Exe_Combine_Act(Wa, iBook, iTitleCombine) Is Nothing = False Then
            ShowRecent50()
        End If
    End Sub

    ''' <summary>
    ''' Reverse combine, 日常领用转正常品, with the same refresh rule as rbNormalToBak.
    ''' </summary>
    Private Sub rbBakToNormal_Click(sender As System.Object, e As System.EventArgs) Handles rbBakToNormal.Click
        Dim iTitleCombine As New t_Ac_Title_Combine(t_Ac_Title_Combine.Title_Combine.日常领用转正常品)
        If Exe_Combine_Act(Wa, iBook, iTitleCombine) Is Nothing = False Then
            ShowRecent50()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the column menu every time it opens, from fgAc column 1 onward; column 0 never
    ''' appears. Ac_Cols_Visible is cleared and refilled with the visible column names, so at this
    ''' point it matches the grid exactly.
    ''' </summary>
    Private Sub cmAcHeader_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmAcHeader.Opening
        Dim i As Integer
        Dim ci As ToolStripMenuItem

        Me.cmAcHeader.Items.Clear()
        Me.Ac_Cols_Visible.Clear()
        For i = 1 To fgAc.Cols.Count - 1
            ci = New ToolStripMenuItem(fgAc.Cols(i).Name)
            ci.CheckOnClick = True
            ci.Checked = IIf(fgAc.Cols(i).Visible, CheckState.Checked, CheckState.Unchecked)

            ' Each new item gets its own click handler. The old items were removed by Items.Clear
            ' above.
            AddHandler ci.Click, AddressOf Me.cmAcHeader_Item_Click
            If ci.Checked Then Me.Ac_Cols_Visible.Add(fgAc.Cols(i).Name)
            Me.cmAcHeader.Items.Add(ci)
        Next
    End Sub
    ''' <summary>
    ''' Shows or hides the fgAc column whose name equals the item text, and keeps Ac_Cols_Visible in
    ''' step. The IndexOf checks mean a name is added at most once and removed only when present.
    ''' Any exception, such as a column name that is not found, is swallowed, so nothing is shown to
    ''' the user.
    ''' </summary>
    Private Sub cmAcHeader_Item_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ci As ToolStripMenuItem = sender
            fgAc.Cols(ci.Text).Visible = ci.Checked
            If ci.Checked Then
                If Me.Ac_Cols_Visible.IndexOf(ci.Text) = -1 Then Me.Ac_Cols_Visible.Add(ci.Text)
            End If
            If ci.Checked = False Then
                If Not (Me.Ac_Cols_Visible.IndexOf(ci.Text) = -1) Then Me.Ac_Cols_Visible.Remove(ci.Text)
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub rbExportGridExcel_Click(sender As System.Object, e As System.EventArgs) Handles rbExportGridExcel.Click
        ' Flags used for the export: visible columns only, fixed cells and headers included, and
        ' values written as displayed.
        Dim FF As FileFlags = FileFlags.VisibleOnly Or FileFlags.IncludeFixedCells Or FileFlags.IncludeColumnHeaders Or FileFlags.AsDisplayed
        ' Exports the grid of whichever tab is selected, under a matching sheet name. Tabs not
        ' listed export nothing.
        If cdtSO.SelectedTab Is tpAc Then C1_Common.CCommon.ExportExcel(fgAc, "合格日记账", FF)
        If cdtSO.SelectedTab Is tpNGAc Then C1_Common.CCommon.ExportExcel(fgAcNG, "不合格品日记账", FF)
        If cdtSO.SelectedTab Is tpInv Then C1_Common.CCommon.ExportExcel(fgInv, "库存", FF)
        If cdtSO.SelectedTab Is tpPro Then C1_Common.CCommon.ExportExcel(fgPros, "项目清单", FF)
        If cdtSO.SelectedTab Is tpOnWay Then C1_Common.CCommon.ExportExcel(fgOnWay, "在途", FF)
        If cdtSO.SelectedTab Is tpFastOut Then C1_Common.CCommon.ExportExcel(fgFastOut, "便捷出库", FF)
    End Sub

    ''' <summary>
    ''' Takes year and month from dpInvTM. The report is calculated only when the 月报表 permission
    ''' check passes.
    ''' </summary>
    Private Sub rbInvTM_Click(sender As System.Object, e As System.EventArgs) Handles rbInvTM.Click
        Dim iY As Integer = Me.dpInvTM.Value.Year
        Dim iM As Integer = Me.dpInvTM.Value.Month
        If SHB.Check_Permit(t_FM_Fun.en_Fun.月报表, iBu, , , , True) Then
            Cal_And_Show_Report_Inv_Too_Much_CF(iY, iM)
        End If
    End Sub
    ''' <summary>
    ''' Builds the over-stock report for the single current book. It sets the title and SaleReport
    ''' mode, creates a fresh SaleReport_ByCF_Product with warehouse, book, and business unit, and
    ''' binds the computed table to fgInvTM. Merge_Data_InvTM and Format_Data_InvTM then run on the
    ''' bound grid.
    ''' </summary>
    Private Sub Cal_And_Show_Report_Inv_Too_Much_CF(ByVal Y As Integer, ByVal M As Integer)
        Me.lblInvMTTitle.Text = Me.iBu.Name & " " & Me.Wa.Name & " 库存超出报表 (" & Y & "年" & M & "月) "
        Me.SaleReport = t_Sale_Report.SaleReportType.SR_ByCF_Stat_Inv_Too_Much
        SaleReport_ByCF_Product = New SaleReport_ByCF_Product
        SaleReport_ByCF_Product.Warehouse = Me.Wa
        SaleReport_ByCF_Product.AWarehouse = Me.AW
        SaleReport_ByCF_Product.Bu = Me.iBu
        SaleReport_ByCF_Product.Ac_Book = Me.iBook

        ' The report object is handed fgInvTM, so its later merge step works on the grid this form
        ' displays.
        SaleReport_ByCF_Product.fgInvTooMuch = Me.fgInvTM
        Dim DT As DataTable = SaleReport_ByCF_Product.Real_Time_Stat_Inv_Too_Much(Y, M)
        Me.fgInvTM.DataSource = DT
        SaleReport_ByCF_Product.Merge_Data_InvTM()
        Format_Data_InvTM(Me.fgInvTM)
    End Sub

    Private Sub fgInvTM_SelChange(sender As Object, e As System.EventArgs) Handles fgInvTM.SelChange
        ' The label shows the sum of the selected fgInvTM cells and updates on every selection
        ' change.
        Me.lblSum.Text = C1_Common.CCommon.CFG_SelectedCell_Sum_String(Me.fgInvTM)
    End Sub

    Private Sub rbPreMonthInvTM_Click(sender As System.Object, e As System.EventArgs) Handles rbPreMonthInvTM.Click
        ' DateAdd keeps the day where possible and clamps it otherwise. Day 31 moved into a 30-day
        ' month becomes day 30.
        Me.dpInvTM.Value = DateAdd(DateInterval.Month, -1, dpInvTM.Value)
    End Sub

    Private Sub rbNextMonthInvTM_Click(sender As System.Object, e As System.EventArgs) Handles rbNextMonthInvTM.Click
        Me.dpInvTM.Value = DateAdd(DateInterval.Month, 1, dpInvTM.Value)
    End Sub

    Private Sub btnInvMTQuery_Click(sender As System.Object, e As System.EventArgs) Handles btnInvMTQuery.Click
        ' Searches fgInvTM for the text typed in txtInvMTQuery.
        C1_Common.CCommon.cfg_Search(Me.fgInvTM, Me.txtInvMTQuery.Text)
    End Sub

    Private Sub rbExportExcelInvTM_Click(sender As System.Object, e As System.EventArgs) Handles rbExportExcelInvTM.Click

        ' Unlike rbExportGridExcel, the AsDisplayed flag is not passed here.
        C1_Common.CCommon.ExportExcel(Me.fgInvTM, "库存超标报表", _
                                       FileFlags.IncludeColumnHeaders Or _
                                       FileFlags.VisibleOnly Or _
                                       FileFlags.IncludeFixedCells)
    End Sub

    ''' <summary>
    ''' Same period and permission handling as rbInvTM, but it runs the variant that spans several
    ''' books.
    ''' </summary>
    Private Sub rbInvTM_Combine_Click(sender As Object, e As System.EventArgs) Handles rbInvTM_Combine.Click
        Dim iY As Integer = Me.dpInvTM.Value.Year
        Dim iM As Integer = Me.dpInvTM.Value.Month
        If SHB.Check_Permit(t_FM_Fun.en_Fun.月报表, iBu, , , , True) Then
            Cal_And_Show_Report_Inv_Too_Much_CF_Combine(iY, iM)
        End If
    End Sub
    ''' <summary>
    ''' The combined variant gives the report object every book of the warehouse via
    ''' Get_Warehouse_Ac_Books instead of only iBook. It passes True as a third argument to
    ''' Real_Time_Stat_Inv_Too_Much. Its title omits the business unit name.
    ''' </summary>
    Private Sub Cal_And_Show_Report_Inv_Too_Much_CF_Combine(ByVal Y As Integer, ByVal M As Integer)
        Me.lblInvMTTitle.Text = Me.Wa.Name & " 库存超出报表 (" & Y & "年" & M & "月) "
        Me.SaleReport = 203
        SaleReport_ByCF_ManySHB_Product = New SaleReport_ByCF_ManySHB_Product
        SaleReport_ByCF_ManySHB_Product.Warehouse = Me.Wa
        SaleReport_ByCF_ManySHB_Product.AWarehouse = Me.AW
        SaleReport_ByCF_ManySHB_Product.Bu = Me.iBu
        SaleReport_ByCF_ManySHB_Product.Ac_Books = Wa.Get_Warehouse_Ac_Books
        SaleReport_ByCF_ManySHB_Product.fgInvTooMuch = Me.fgInvTM
        Dim DT As DataTable = SaleReport_ByCF_ManySHB_Product.Real_Time_Stat_Inv_Too_Much(Y, M, True)
        Me.fgInvTM.DataSource = DT
        SaleReport_ByCF_ManySHB_Product.Merge_Data_InvTM()
        Format_Data_InvTM(Me.fgInvTM)
    End Sub

    Private Sub rbNewSaleReport_Click(sender As Object, e As System.EventArgs) Handles rbNewSaleReport.Click
        ' Opens frmSR for the SR_ByCF_Spec type, using this form's AW, Wa, current book, and Ye/Mo
        ' period. The window is maximized after it is shown.
        Dim f As New frmSR()
        f.Ini(Me.AW, Me.Wa)
        f.Ini_Book(Me.iBook)
        f.IniType(t_Sale_Report.SaleReportType.SR_ByCF_Spec)
        f.Ini_Date(Ye, Mo)
        f.Show()
        f.WindowState = FormWindowState.Maximized
    End Sub

    Private Sub rbSR_WA_Bus_Click(sender As Object, e As System.EventArgs) Handles rbSR_WA_Bus.Click
        ' The warehouse-by-business-unit report gets no book and has no permission check.
        Dim f As New frmSR()
        f.Ini(Me.AW, Me.Wa)
        f.Ini_Date(Ye, Mo)
        f.IniType(t_Sale_Report.SaleReportType.SR_ByWa_Bus)
        f.Show()
        f.WindowState = FormWindowState.Maximized
    End Sub

    Private Sub rbSR_Company_Click(sender As Object, e As System.EventArgs) Handles rbSR_Company.Click
        ' Company-level reports open only after the 月报表 permission check passes.
        If SHB.Check_Permit(t_FM_Fun.en_Fun.月报表, iBu, , , , True) Then
            Dim f As New frmSR()
            f.Ini(Me.AW, Me.Wa)
            f.Ini_Date(Ye, Mo)
            f.IniType(t_Sale_Report.SaleReportType.SR_ByCompany)
            f.Show()
            f.WindowState = FormWindowState.Maximized
        End If
    End Sub

    Private Sub rbSR_Companys_Click(sender As Object, e As System.EventArgs) Handles rbSR_Companys.Click
        ' Same as rbSR_Company_Click, but with the SR_ByCompanys type.
        If SHB.Check_Permit(t_FM_Fun.en_Fun.月报表, iBu, , , , True) Then
            Dim f As New frmSR()
            f.Ini(Me.AW, Me.Wa)
            f.Ini_Date(Ye, Mo)
            f.IniType(t_Sale_Report.SaleReportType.SR_ByCompanys)
            f.Show()
            f.WindowState = FormWindowState.Maximized
        End If
    End Sub

    Private Sub cbCopyHeader_CheckedChanged(sender As Object, e As System.EventArgs) Handles cbCopyHeader.CheckedChanged
        ' Controls whether copying from fgAc includes the column headers.
        If Me.cbCopyHeader.Checked Then
            Me.fgAc.ClipboardCopyMode = ClipboardCopyModeEnum.DataAndColumnHeaders
        Else
            Me.fgAc.ClipboardCopyMode = ClipboardCopyModeEnum.DataOnly
        End If
    End Sub


    ''' <summary>
    ''' Builds one SELECT per account book of the warehouse and joins them into a single query. Each
    ''' part tags its rows with the book name and keeps entries with Ac_Title_ID 830 in the date
    ''' range, both ends inclusive. The cboReFilter text is applied through SQL_MakeUp_Multi_Filter
    ''' over customer name, product name, Abb, and part number.
    ''' </summary>
    Private Sub btnQueryReturnToFactory_Click(sender As Object, e As System.EventArgs) Handles btnQueryReturnToFactory.Click
        ' Taking .Date drops the time part, so the range compares whole days.
        Dim DT1 As Date = Me.dtpReStart.Value.Date
        Dim DT2 As Date = Me.dtpReEnd.Value.Date
        Dim BOKS As List(Of Ac_Book) = Wa.Get_Warehouse_Ac_Books

        Dim Filter As String = Me.cboReFilter.Text

        Dim SQRES As String = ""
        For I As Integer = 0 To BOKS.Count - 1
            Dim bok As Ac_Book = BOKS(I)
            Dim bookBu As Bu = bok.Bu
            ' Quantity is shown as -Ac_IO*Ac_Quantity. For example, Ac_IO -1 with quantity 10
            ' shows 10, and Ac_IO 1 shows -10.
            Dim SQ As String = "Select '" & Y(bok.Name) & "' As 账本, Cf.CF_ID, CF.CF_CHinese_Name as 客户, Ac.Ac_Date As 日期, " & _
                                      "Ac_Title.Ac_Title As 科目, Ac.PS_ID, Product.Product_Chinese_Name As 名称, Product.Abb,Product.Product_PartNo As 客户零件号, " & _
                                        "-Ac.Ac_IO*Ac.Ac_Quantity As 数量,  " & _
                                      " Account_Delivery_Sheet.Done As 已接收, Account_Delivery_Sheet.Arrive_Date As 接收日期 " & _
                                      " From Account_Delivery " & DC.Join("Account_Delivery", "Account_Delivery_Sheet", "Delivery_ID") & _
                                      " And Account_Delivery.Ac_Book_ID=" & bok.ID & " Inner Join [" & bok.Ac_Table & "] As Ac On Ac.SID=Account_Delivery_Sheet.SID " & _
                                       " Inner Join " & bookBu.Lot_Table & " As L On Ac.LotiD=L.LotID " & _
                                       " Inner Join Ac_Title On Ac.Ac_Title_ID=Ac_Title.Ac_Title_ID " & _
                                       " Inner Join Customer_Facility As Cf On CF.CF_ID=L.Des_ID " & _
                                       " Inner Join Product On Ac.Product_ID=Product.Product_ID " & _
                                      " Where Account_Delivery.Ac_Book_ID=" & bok.ID & " And Ac.Ac_Title_ID=" & 830 & _
                                      " And Ac.Ac_Date>=" & Date_Y(DT1) & " And Ac.Ac_Date<=" & Date_Y(DT2) & _
                                      " And " & SQL_MakeUp_Multi_Filter("CF.CF_Chinese_Name,Product.Product_Chinese_Name,Product.abb,Product.Product_PartNo", "PS_ID", "", Filter)
            ' The first part stands alone and each later part is prefixed with Union All. Three
            ' books therefore give "A Union All B Union All C".
            If SQRES = "" Then
                SQRES = SQ
            Else
                SQRES &= vbNewLine & " Union All " & vbNewLine & SQ
            End If
        Next
        ' When the warehouse has no books, SQRES stays empty and the grid keeps its previous
        ' contents.
        If SQRES <> "" Then
            Me.dgvReturnToFactory.DataSource = DC.GetTable(SQRES, True)
            ' Hides CF_ID and formats 数量 with thousands separators and up to two decimals.
            AA.DV_Hide_Columns(Me.dgvReturnToFactory, "CF_ID")
            AA.DV_Format_Columns(Me.dgvReturnToFactory, "数量", "###,###,###,###,###,##0.##")
        End If

    End Sub

    Private Sub rbRefreshInvoicedQty_Click(sender As Object, e As System.EventArgs) Handles rbRefreshInvoicedQty.Click
        ' Takes the SV_ID of each selected cfgSale row. A Nothing list does nothing.
        Dim IDS As List(Of Long) = CCommon.cfg_Get_Selected_ID_List(cfgSale, "SV_ID")
        If IDS Is Nothing = False Then
            For I As Integer = 0 To IDS.Count - 1
                Dim ID As Long = IDS(I)
                Dim iSV As New t_sale_value()
                ' IDs that IDExistAndFill cannot find are skipped. Found records get
                ' Update_Real_Invoiced_Status.
                If iSV.IDExistAndFill(ID) Then
                    iSV.Update_Real_Invoiced_Status()
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shows the invoices linked to the current sale record. The chain is SV_CII to CII to
    ''' Cu_Invoice, with the invoiced quantity per link.
    ''' </summary>
    Private Sub rbSV_Invoice_Click(sender As Object, e As System.EventArgs) Handles rbSV_Invoice.Click
        ''查看发票
        Dim ID As Long = CCommon.Get_Current_Row_ID(cfgSale, "SV_ID")
        ' An ID of 0 or below opens nothing.
        If ID > 0 Then
            Dim DT As DataTable = DC.GetTable("Select Cu_Invoice.CI_ID, CU_Invoice.CI_Date As 发票日期, CI_No As 发票号, SV_Cii.Qty As 开票数量 FROM SV_CII" & vbNewLine & _
                                              "        Inner Join CII On SV_CII.CII_ID=CII.CII_ID" & vbNewLine & _
                                              "        Inner Join Cu_Invoice On CU_Invoice.CI_ID=CII.CI_ID " & vbNewLine & _
                                              "        Where SV_Cii.SV_ID=" & ID, True)
            Dim f As New ERP.frmShowFlex
            f.Flex.DataSource = DT
            f.Show()
        End If
    End Sub

    ''' <summary>
    ''' Requires both a business unit and a book, then leaves the work to the book's
    ''' SO_Lot_Update_Source_LotID.
    ''' </summary>
    Private Sub rbUpdateLot_Source_LotID_Click(sender As Object, e As System.EventArgs) Handles rbUpdateLot_Source_LotID.Click
        ''更新 发货中的批次 LotID 源
        If iBu Is Nothing Or iBook Is Nothing Then Exit Sub

        iBook.SO_Lot_Update_Source_LotID()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The designer components are disposed only on an explicit dispose with components
            ' present.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Dispose sits in Finally, so it runs even if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
