' Manages a customer's sale-value records across several grids. It lists quantities still waiting
' for an invoice, moves records between the checked grid and the to-be-checked grid, and queries
' and edits sale lines in cfgSale. It also opens dialogs for prices and other sale entries, and
' queries invoices. Each query button first runs RALDATEC.Check_Permit, then a query routine sets
' the shared Cur_CF from Get_Current_CF and binds a grid. Editing in cfgSale is gated by
' BeforeEdit and written back to the database record by AfterEdit. Refresh_Check reloads both
' check grids together and reads Cur_CF without setting it, so a facility must already have been
' resolved.
Imports ERP.ERP_RALDATEC
Imports C1.Win.C1FlexGrid
Imports C1_Common
Imports DataControl
Imports ERP
Partial Public Class frmSO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills cfgNotCheck with one row per customer facility and product version, summing
    ''' Ac_IO*S_Qty over the rows whose S_Invoice is null or 0. For example, a row with Ac_IO 1 and
    ''' qty 10 plus a row with Ac_IO -1 and qty 3 give 7. CF_ID stays in the table but is hidden
    ''' from view.
    ''' </summary>
    Private Sub LoadNewSettle()
        Dim tbn As String = iBook.Bu.SV_Table
        ' The table name comes from the current book's Bu, so the same query runs against
        ' whichever book is loaded. Every non-aggregated column is repeated in the Group By, as
        ' the SQL requires.
        Dim dt As DataTable = DC.GetTable("Select Customer_Facility.CF_ID, Customer_Facility.CF_Chinese_Name As 客户, PS_Version.PS_ID, Product.Product_Chinese_Name As 名称, Product.Product_PartNo As 客户零件号, Product.Abb As 客户通称, PS_Version.PS_Version As 版本, Sum(Ac_IO*S_Qty) As 待开票数  From " & tbn & " As SV " & DC.Join("SV", "Product", "Product_ID") & DC.Join("SV", "PS_Version", "PS_ID") & DC.Join("SV", "Customer_Facility", "CF_ID") & " Where Isnull(S_Invoice,0) = 0  Group By Customer_Facility.CF_ID, Customer_Facility.CF_Chinese_Name, PS_Version.PS_ID, Product.Product_Chinese_Name, Product.Product_PartNo, Product.Abb, PS_Version.PS_Version ", True)
        cfgNotCheck.DataSource = dt
        CCommon.cfg_Hide_Columns(cfgNotCheck, "CF_ID")
    End Sub

    Private Sub fgSale_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgChecked.AfterEdit
        If cfgChecked.Cols(e.Col).Name = "对帐" Then
            ' Ticking registers the line and unticking removes it. The unchecked grid is
            ' refreshed either way because it is read from the same records.
            If cfgChecked(e.Row, e.Col) = True Then
                ' Register_Sale reports no outcome, so the grids are refreshed even when no record
                ' was created.
                Register_Sale(e.Row)
                Me.Refresh_Check()
            Else
                ' If the removal returns no operation, the tick is put back so it stays on
                ' and matches the stored state.
                If Not RegisterNot_Sale(e.Row) Then
                    cfgChecked(e.Row, e.Col) = True
                    Return
                End If
                Me.Refresh_Check()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Calls op_Sale_AW with the row's Ac_ID. A positive OP_Result is the new record ID, and it is
    ''' stored in the row's SV_ID cell so that a later untick can pass it to the delete call. A null
    ''' operation or a result of 0 or less leaves SV_ID unchanged.
    ''' </summary>
    Private Sub Register_Sale(ByVal RowIndex As Integer)
        Dim SV_ID As Long = cfgChecked(RowIndex, "Ac_ID")
        Dim mOp As DataControl.Op = ERP.t_sale_value.op_Sale_AW(iBook, SV_ID)
        If mOp IsNot Nothing Then
            If mOp.OP_Result > 0 Then
                Dim IV As Long = mOp.OP_Result
                cfgChecked(RowIndex, "SV_ID") = IV
            End If
        End If
    End Sub
    ''' <summary>
    ''' Passes both the Ac_ID and the stored SV_ID to the delete operation. It returns False only
    ''' when the operation comes back as Nothing. On success SV_ID is reset to 0, so the row no
    ''' longer points at the removed record.
    ''' </summary>
    Private Function RegisterNot_Sale(ByVal RowIndex As Integer) As Boolean
        Dim Ac_ID As Long = cfgChecked(RowIndex, "Ac_ID")
        Dim SV_ID As Long = cfgChecked(RowIndex, "SV_ID")
        Dim mOp As DataControl.Op = ERP.t_sale_value.op_Sale_AW_Delete(iBook, Ac_ID, SV_ID)
        If mOp Is Nothing Then
            Return False
        Else
            cfgChecked(RowIndex, "SV_ID") = 0
            Return True
        End If
    End Function

    Private Sub fgSale_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgChecked.BeforeEdit

    End Sub

    ''' <summary>
    ''' Acts only when cfgNotCheck is bound and has rows beyond the fixed header. It collects the
    ''' SV_ID of each selected row, marks them checked in one call, and then reloads both grids.
    ''' With an empty selection nothing happens.
    ''' </summary>
    Private Sub btnRegisterSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegisterSV.Click
        If cfgNotCheck.DataSource IsNot Nothing AndAlso cfgNotCheck.Rows.Count <> cfgNotCheck.Rows.Fixed Then
            Dim ID_List As List(Of Long) = CCommon.cfg_Get_Selected_ID_List(cfgNotCheck, "SV_ID")
            If ID_List IsNot Nothing AndAlso ID_List.Count > 0 Then
                ERP.t_sale_value.Check_Sale_Value(ID_List)
                Me.Refresh_Check()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Both grids use the same date option, filter text and Cur_CF, so each sale record shows in
    ''' one grid or the other, according to the two queries. SV_ID is passed as the key column for
    ''' the refresh.
    ''' </summary>
    Private Sub Refresh_Check()
        Dim mDateOption As DateOption = ERP.Bu.Get_Date_Option(cboCheckDate)
        Dim mFilter As String = cboCheckFilter.Text.Trim
        CCommon.Refresh_Cfg_By_New_DataTable(cfgChecked, ERP.t_sale_value._Sale_Get_Authorized_Checked(iBu.ID, mDateOption, mFilter, Cur_CF.f_Customer_ID, Cur_CF.f_CF_ID), "SV_ID")
        CCommon.Refresh_Cfg_By_New_DataTable(cfgNotCheck, ERP.t_sale_value._Sale_Get_Authorized_To_Be_Checked(iBu.ID, mDateOption, mFilter, Cur_CF.f_Customer_ID, Cur_CF.f_CF_ID), "SV_ID")
    End Sub
    ''' <summary>
    ''' The reverse of the register button: the selected SV_IDs in cfgChecked are sent back to the
    ''' not-checked state, and then both grids reload.
    ''' </summary>
    Private Sub btnRegisterNotSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegisterNotSV.Click
        If cfgChecked.DataSource IsNot Nothing AndAlso cfgChecked.Rows.Count <> cfgChecked.Rows.Fixed Then
            Dim ID_List As List(Of Long) = CCommon.cfg_Get_Selected_ID_List(cfgChecked, "SV_ID")
            If ID_List IsNot Nothing AndAlso ID_List.Count > 0 Then
                ERP.t_sale_value.Check_Sale_Value_Ini_Not_Checked(ID_List)
                Me.Refresh_Check()
            End If
        End If
    End Sub

    Private Sub fgSale_AfterSelChange(ByVal sender As Object, ByVal e As RangeEventArgs) Handles cfgChecked.AfterSelChange
        ' Shows the sum of the newly selected cells of cfgChecked in lblSum each time the
        ' selection changes.
        lblSum.Text = CCommon.CFG_SelectedCell_Sum_String(cfgChecked, e.NewRange)
    End Sub

    ''' <summary>
    ''' Resolves the facility before the permission check, so Cur_CF is updated even when permission
    ''' is refused. The contract prices are filtered by the trimmed text box value.
    ''' </summary>
    Private Sub btnQueryPrice_Click(sender As System.Object, e As System.EventArgs) Handles btnQueryPrice.Click
        Cur_CF = Get_Current_CF()
        If Cur_CF Is Nothing Then Return
        If RALDATEC.Check_Permit(t_FM_Fun.en_Fun.FUN_Prod_Check, iBu, "AW_ID", AW.IDValue, 0) = False Then Return
        Dim mFilter As String = txtPriceFilter.Text.Trim
        cfgCP.DataSource = ERP.t_Cu_Pr.cupr_dt_Get_Contract(iBu, Cur_CF.f_Customer_ID, Cur_CF.f_CF_ID, mFilter)
        Format_cfgCP()
    End Sub
    Private Sub Format_cfgCP()
        ' The price columns allow up to ten decimals, with trailing zeros dropped and thousands
        ' grouped; for example, 1234.5 is shown as 1,234.5.
        CCommon.cfg_AutoSize_Columns(cfgCP, "ID,Item_ID,Product_ID,币种")
        CCommon.cfg_Hide_Columns(cfgCP, "Product_ID,Item_ID,Program_ID")
        CCommon.cfg_AutoSize_Columns(cfgCP, "PS_ID,版本,最新版本,是否含税")
        CCommon.cfg_Format_Columns(cfgCP, "样品价格,批量价格,备品价格", "###,###,###,###,###,##0.##########")
    End Sub

    Private Sub btnQuery_Sale_All_Customer_Click(sender As System.Object, e As System.EventArgs)
    End Sub

    Private Sub btnQuery_Sale_Single_Customer_Click(sender As System.Object, e As System.EventArgs)
    End Sub

    Private Sub btnQuery_Sale_Click(sender As System.Object, e As System.EventArgs) Handles btnQuery_Sale.Click
        ' The permission check must pass before any query runs; on refusal the grid keeps its
        ' previous contents.
        If Not RALDATEC.Check_Permit(t_FM_Fun.en_Fun.FUN_Prod_Check, iBu, "AW_ID", AW.IDValue, 0) Then Return
        Query_Sale_Single_Customer()
    End Sub
    Private Sub btnQuery_Sale_Union_Click(sender As System.Object, e As System.EventArgs) Handles btnQuery_Sale_Union.Click
        If Not RALDATEC.Check_Permit(t_FM_Fun.en_Fun.FUN_Prod_Check, iBu, "AW_ID", AW.IDValue, 0) Then Return
        Query_Sale_Single_Customer_Union()
    End Sub
    ''' <summary>
    ''' Reloads cfgSale for the current facility only. Editing is allowed only while
    ''' rbcfgSaleValue_Editable is pressed. The read-only list leaves the invoice code, name and
    ''' spec, price, tax rate and remark columns editable, which matches the whitelist in
    ''' cfgSale_BeforeEdit. Quantity shows four decimals; price and amounts show up to ten.
    ''' </summary>
    Private Sub Query_Sale_Single_Customer()
        Cur_CF = Get_Current_CF()
        If Cur_CF Is Nothing Then Return
        Dim mDateOption As DateOption = ERP.Bu.Get_Date_Option(cboQuery_Sale_Date)
        Dim mFilter As String = cboSale_Filter.Text.Trim
        Company.ComboBox_New_Item(cboSale_Filter)

        cfgSale.DataSource = Nothing
        cfgSale.DataSource = ERP.t_sale_value._Sale_Get_Authorized(iBu.ID, mDateOption, mFilter, Cur_CF.f_Customer_ID, Cur_CF.IDValue)
        CCommon.cfg_Hide_Columns(cfgSale, "Ac_Book_ID,Ac_ID,Ac_Title_ID,IV_ID,Product_ID,SV_ID,cf_id,ac_IO,Program_ID,Item_ID")
        CCommon.cfg_AutoSize_Columns(cfgSale, "PS_ID,Item_ID,版本,科目,项目")
        CCommon.cfg_Format_Columns(cfgSale, "数量", "###,###,###,###,###,##0.####")
        CCommon.cfg_Format_Columns(cfgSale, "单价,金额,含税金额", "###,###,###,###,###,##0.##########")
        cfgSale.AllowEditing = rbcfgSaleValue_Editable.Pressed
        CCommon.cfg_ReadOnly_Columns(cfgSale, "SV_ID,Ac_IO,Product_ID,PS_ID,Item_ID,IV_ID,客户工厂,CF_ID,生产基地,Program_ID,项目,科目,发生日期,客户运单号,客户零件号,产品通称,版本,数量,金额,含税金额,币种,开票,来源账本")
        CCommon.cfg_Hide_Columns_Empty(cfgSale, "客户运单号")
    End Sub
    ''' <summary>
    ''' The union variant of the sale query. It asks Wa for its Bu list. With none, it exits and
    ''' leaves the grid empty, because the grid was already unbound. With exactly one, it queries by
    ''' the current iBu.ID rather than by the returned Bu. With several, it passes the whole list.
    ''' The union result also carries Delivery_ID, Bu_ID and 业务, which are hidden or locked on top
    ''' of the single-customer settings.
    ''' </summary>
    Private Sub Query_Sale_Single_Customer_Union()
        Cur_CF = Get_Current_CF()
        If Cur_CF Is Nothing Then Return
        Dim mDateOption As DateOption = ERP.Bu.Get_Date_Option(cboQuery_Sale_Date)
        Dim mFilter As String = cboSale_Filter.Text.Trim
        Company.ComboBox_New_Item(cboSale_Filter)

        cfgSale.DataSource = Nothing
        Dim dt As DataTable = Nothing
        Dim Bus As List(Of Bu) = Wa.Get_Warehouse_Bu
        If Bus.Count = 0 Then Exit Sub
        If Bus.Count = 1 Then
            dt = ERP.t_sale_value._Sale_Get_Authorized(iBu.ID, mDateOption, mFilter, Cur_CF.f_Customer_ID, Cur_CF.IDValue)
        Else
            dt = ERP.t_sale_value._Sale_Get_Authorized(Bus, mDateOption, mFilter, Cur_CF.f_Customer_ID, Cur_CF.IDValue)
        End If
        cfgSale.DataSource = dt

        CCommon.cfg_Hide_Columns(cfgSale, "Delivery_ID,Bu_ID,Ac_Book_ID,Ac_ID,Ac_Title_ID,IV_ID,Product_ID,SV_ID,cf_id,ac_IO,Program_ID,Item_ID")
        CCommon.cfg_AutoSize_Columns(cfgSale, "PS_ID,Item_ID,版本,科目,项目")
        CCommon.cfg_Format_Columns(cfgSale, "数量", "###,###,###,###,###,##0.####")
        CCommon.cfg_Format_Columns(cfgSale, "单价,金额,含税金额", "###,###,###,###,###,##0.##########")
        cfgSale.AllowEditing = rbcfgSaleValue_Editable.Pressed
        CCommon.cfg_ReadOnly_Columns(cfgSale, "Delivery_ID,Bu_ID,业务,SV_ID,Ac_IO,Product_ID,PS_ID,Item_ID,IV_ID,客户工厂,CF_ID,生产基地,Program_ID,项目,科目,发生日期,客户运单号,客户零件号,产品通称,版本,数量,金额,含税金额,币种,开票,来源账本")
        CCommon.cfg_Hide_Columns_Empty(cfgSale, "客户运单号")
    End Sub

    ''' <summary>
    ''' Cancels any edit except the remark, which returns before every test and so stays editable
    ''' even on checked rows. A row whose 对账 value is true is locked. After that, only the
    ''' whitelisted columns pass. A locked row still reaches the whitelist test, but that test can
    ''' only set Cancel to True again, never clear it.
    ''' </summary>
    Private Sub cfgSale_BeforeEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles cfgSale.BeforeEdit
        If cfgSale.DataSource Is Nothing Then Return
        If cfgSale.Cols(e.Col).Name = "备注" Then Return
        If cfgSale.Cols.Contains("对账") Then
            If DC.Isnull(cfgSale(e.Row, "对账"), False) = True Then
                e.Cancel = True
            End If
        End If
        If DC.Equals_Any(cfgSale.Cols(e.Col).Name, "开票编码", "开票品名", "开票规格", "单价", "税率", "备注") = False Then e.Cancel = True
        Exit Sub
    End Sub

    ''' <summary>
    ''' Loads a fresh t_sale_value by the row's SV_ID, sets the one edited field, and saves through
    ''' Update_DirtyCols. A null text cell is saved as an empty string; a null price or rate is
    ''' saved as 0.
    ''' </summary>
    Private Sub cfgSale_AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles cfgSale.AfterEdit
        If cfgSale.DataSource Is Nothing Then Return
        Dim SV_ID As Long = cfgSale(e.Row, "SV_ID")
        Dim cn As String = cfgSale.Cols(e.Col).Name
        If DC.Equals_Any(cn, "开票编码", "开票品名", "开票规格", "备注") Then
            Dim mSV As New t_sale_value(SV_ID)
            Select Case cn
                Case "开票编码"
                    mSV.f_Invoice_Item_No = DC.Isnull(cfgSale(e.Row, e.Col), "")
                Case "开票品名"
                    mSV.f_Invoice_Item_Name = DC.Isnull(cfgSale(e.Row, e.Col), "")
                Case "开票规格"
                    mSV.f_Invoice_Item_Spec = DC.Isnull(cfgSale(e.Row, e.Col), "")
                Case "备注"
                    mSV.f_SV_Remark = DC.Isnull(cfgSale(e.Row, e.Col), "")
            End Select
            mSV.Update_DirtyCols()
        ElseIf DC.Equals_Any(cn, "单价", "税率") Then
            Dim mSV As New t_sale_value(SV_ID)
            Select Case cn
                Case "单价"
                    mSV.f_S_Price = DC.Isnull(cfgSale(e.Row, e.Col), 0)
                    ' Worked example: price 10, rate 0.13 and qty 5 give PriceTax 1.3,
                    ' PricePlusTax 11.3, Value 50, ValueTax 6.5 and ValuePlusTax 56.5. Each step
                    ' uses the result of the one before, so the order of these assignments
                    ' matters.
                    mSV.f_S_PriceTax = mSV.f_S_Price * mSV.f_S_TaxRate
                    mSV.f_S_PricePlusTax = mSV.f_S_Price + mSV.f_S_PriceTax
                    mSV.f_S_Value = mSV.f_S_Price * mSV.f_S_Qty
                    mSV.f_S_ValueTax = mSV.f_S_PriceTax * mSV.f_S_Qty
                    mSV.f_S_ValuePlusTax = mSV.f_S_Value + mSV.f_S_ValueTax
                Case "税率"
                    ' The same chain as for a price change runs here; only the input field
                    ' differs, and the stored price is reused.
                    mSV.f_S_TaxRate = DC.Isnull(cfgSale(e.Row, e.Col), 0)
                    mSV.f_S_PriceTax = mSV.f_S_Price * mSV.f_S_TaxRate
                    mSV.f_S_PricePlusTax = mSV.f_S_Price + mSV.f_S_PriceTax
                    mSV.f_S_Value = mSV.f_S_Price * mSV.f_S_Qty
                    mSV.f_S_ValueTax = mSV.f_S_PriceTax * mSV.f_S_Qty
                    mSV.f_S_ValuePlusTax = mSV.f_S_Value + mSV.f_S_ValueTax
            End Select
            mSV.Update_DirtyCols()
            ' Only the value and tax-inclusive value cells are written back to the grid. The other
            ' derived fields are refreshed in the grid only by the next query.
            If cfgSale.Cols.Contains("金额") Then
                cfgSale(e.Row, "金额") = mSV.f_S_Value
            End If
            If cfgSale.Cols.Contains("含税金额") Then
                cfgSale(e.Row, "含税金额") = mSV.f_S_ValuePlusTax
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns -1 when the grid is unbound, when the cursor is on row 0 or above, or when there is
    ''' no SV_ID column. Callers treat any negative result as "nothing selected".
    ''' </summary>
    Private Function Get_Current_Sale_ID() As Long
        If cfgSale.DataSource Is Nothing Then Return -1
        If cfgSale.Row <= 0 Then Return -1
        If cfgSale.Cols.Contains("SV_ID") = False Then
            Return -1
        Else
            Return cfgSale(cfgSale.Row, "SV_ID")
        End If
    End Function
    ''' <summary>
    ''' The selected rows must share at most one PS_ID, because one price entry cannot cover several
    ''' products. The single-record path refuses a record that is already checked. With several
    ''' records, the list goes straight to frmSaleValue and is not tested here. After OK, the
    ''' single-customer query reruns, which replaces any union view.
    ''' </summary>
    Private Sub rbInputPrice_Click(sender As System.Object, e As System.EventArgs) Handles rbInputPrice.Click
        If cfgSale.DataSource Is Nothing Then Return
        Dim PS_ID_List As List(Of Long) = CCommon.cfg_Get_Selected_ID_List(cfgSale, "PS_ID")
        If PS_ID_List Is Nothing Then Return
        If PS_ID_List.Count > 1 Then
            MsgBox("可以选择一种产品的多个记录，不能同时输入多个产品的价格信息。")
            Return
        End If
        Dim mlist As List(Of Long) = CCommon.cfg_Get_Selected_ID_List(cfgSale, "SV_ID")
        If mlist.Count = 0 Then Return
        If mlist.Count = 1 Then
            Dim mOde As New ERP.t_sale_value(mlist(0))
            If mOde.f_Checked Then
                MsgBox("当前销售款项已核对过，如需更改，请先恢复为未对账")
                Return
            End If
            Dim mForm As New ERP.frmSaleValue(mOde)
            If mForm.ShowDialog() = DialogResult.OK Then
                Query_Sale_Single_Customer()
            End If
            mForm.Dispose()
        Else
            Dim mForm As New ERP.frmSaleValue(mlist)
            If mForm.ShowDialog() = DialogResult.OK Then
                Query_Sale_Single_Customer()
            End If
            mForm.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Follows the same route as rbInputPrice_Click, except that the single-record path does not
    ''' test whether the record is already checked.
    ''' </summary>
    Private Sub rbInputPriceMany_Click(sender As System.Object, e As System.EventArgs)
        If cfgSale.DataSource Is Nothing Then Return
        Dim PS_ID_List As List(Of Long) = CCommon.cfg_Get_Selected_ID_List(cfgSale, "PS_ID")
        If PS_ID_List Is Nothing Then Return
        If PS_ID_List.Count > 1 Then
            MsgBox("可以选择一种产品的多个记录，不能同时输入多个产品的价格信息。")
            Return
        End If
        Dim mlist As List(Of Long) = CCommon.cfg_Get_Selected_ID_List(cfgSale, "SV_ID")
        If mlist.Count = 0 Then Return

        If mlist.Count = 1 Then
            Dim mSV As New t_sale_value(mlist(0))
            Dim mForm As New frmSaleValue(mSV)
            If mForm.ShowDialog() = DialogResult.OK Then
                Query_Sale_Single_Customer()
            End If
            mForm.Dispose()
        Else
            Dim mForm As New frmSaleValue(mlist)
            If mForm.ShowDialog() = DialogResult.OK Then
                Query_Sale_Single_Customer()
            End If
            mForm.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Collects the SV_ID of every grid row from index 1 on, regardless of the selection, and hands
    ''' the whole list to the contract-based price input. The grid reloads only when that operation
    ''' returns a result.
    ''' </summary>
    Private Sub rbInputPriceByContract_Click(sender As System.Object, e As System.EventArgs) Handles rbInputPriceByContract.Click
        If cfgSale.DataSource Is Nothing Then Return
        Dim List As New ArrayList
        For i = 1 To cfgSale.Rows.Count - 1
            List.Add(cfgSale(i, "SV_ID"))
        Next
        If op_CPP.op_Sale_Value_Input_By_Contract(List) IsNot Nothing Then
            Query_Sale_Single_Customer()
        End If
    End Sub
    Private Sub rbInputPriceMany_ByTable_Click(sender As System.Object, e As System.EventArgs)
        If cfgSale.DataSource Is Nothing Then Return
    End Sub
    ''' <summary>
    ''' Opens an other-sale entry for the current facility under title 2300. Unlike the sibling
    ''' buttons, this one also passes iBook. The page refreshes only when the operation returns a
    ''' result.
    ''' </summary>
    Private Sub rbSaleIni_Click(sender As System.Object, e As System.EventArgs) Handles rbSaleIni.Click
        Cur_CF = Get_Current_CF()
        If Cur_CF Is Nothing Then Return
        If op_CPP.op_Sale_Value_Other_Input(iBu, Cur_CF.f_CF_ID, 2300, iBook) IsNot Nothing Then
            Update_Sale_Value_Page()
        End If
    End Sub
    ''' <summary>
    ''' Requeries only when the sale tab is the one on screen. Otherwise the grid stays stale until
    ''' the next explicit query.
    ''' </summary>
    Private Sub Update_Sale_Value_Page()
        If tcCustomer.SelectedTab Is tpSale Then
            Query_Sale_Single_Customer()
        End If
    End Sub

    Private Sub rbSaleTooling_Click(sender As System.Object, e As System.EventArgs) Handles rbSaleTooling.Click
        Cur_CF = Get_Current_CF()
        If Cur_CF Is Nothing Then Return
        ' The same pattern as the button above, with title 2305 and no book argument.
        If op_CPP.op_Sale_Value_Other_Input(iBu, Cur_CF.f_CF_ID, 2305) IsNot Nothing Then
            Update_Sale_Value_Page()
        End If
    End Sub
    Private Sub rbSaleOtherIn_Click(sender As System.Object, e As System.EventArgs) Handles rbSaleOtherIn.Click
        Cur_CF = Get_Current_CF()
        If Cur_CF Is Nothing Then Return
        ' The same pattern with title 2349.
        If op_CPP.op_Sale_Value_Other_Input(iBu, Cur_CF.f_CF_ID, 2349) IsNot Nothing Then
            Update_Sale_Value_Page()
        End If
    End Sub
    Private Sub rbSaleQualityFee_Click(sender As System.Object, e As System.EventArgs) Handles rbSaleQualityFee.Click
        Cur_CF = Get_Current_CF()
        If Cur_CF Is Nothing Then Return
        ' The same pattern with title 2351.
        If op_CPP.op_Sale_Value_Other_Input(iBu, Cur_CF.f_CF_ID, 2351) IsNot Nothing Then
            Update_Sale_Value_Page()
        End If
    End Sub
    Private Sub rbSaleOtherOut_Click(sender As System.Object, e As System.EventArgs) Handles rbSaleOtherOut.Click
        Cur_CF = Get_Current_CF()
        If Cur_CF Is Nothing Then Return
        ' The same pattern with title 2399.
        If op_CPP.op_Sale_Value_Other_Input(iBu, Cur_CF.f_CF_ID, 2399) IsNot Nothing Then
            Update_Sale_Value_Page()
        End If
    End Sub
    ''' <summary>
    ''' Copies the current record only if its Ac_Title_ID is one of the five titles used by the
    ''' other-input buttons; any other record is ignored without a message. Unlike modify and
    ''' delete, copying does not test the checked flag.
    ''' </summary>
    Private Sub rbSaleOtherCopy_Click(sender As System.Object, e As System.EventArgs) Handles rbSaleOtherCopy.Click
        Dim SV_ID As Long = Get_Current_Sale_ID()
        If SV_ID < 0 Then Return
        Dim mSV As New t_sale_value(SV_ID)
        If DC.Equals_Any(mSV.f_Ac_Title_ID, 2300, 2305, 2349, 2351, 2399) = False Then Return
        If op_CPP.op_Sale_Value_Other_Input_Copy(mSV) IsNot Nothing Then
            Update_Sale_Value_Page()
        End If
    End Sub
    ''' <summary>
    ''' Blocks checked records. Records under the five other-input titles go to the other-input
    ''' update dialog; all remaining records use the general sale-value update.
    ''' </summary>
    Private Sub rbSaleOtherModify_Click(sender As System.Object, e As System.EventArgs) Handles rbSaleOtherModify.Click
        Dim SV_ID As Long = Get_Current_Sale_ID()
        If SV_ID < 0 Then Return
        Dim mSV As New t_sale_value(SV_ID)
        If mSV.f_Checked Then
            MsgBox("已经对账，不可修改")
            Return
        End If
        If DC.Equals_Any(mSV.f_Ac_Title_ID, 2300, 2305, 2349, 2351, 2399) Then
            If op_CPP.op_Sale_Value_Other_Input_Update(SV_ID) IsNot Nothing Then
                Update_Sale_Value_Page()
            End If
        Else
            If op_CPP.op_Sale_Value_Update(SV_ID) IsNot Nothing Then
                Update_Sale_Value_Page()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Blocks checked records with a message. Records outside the five other-input titles return
    ''' without a message, so only those entries can be deleted here.
    ''' </summary>
    Private Sub rbSaleOtherDelete_Click(sender As System.Object, e As System.EventArgs) Handles rbSaleOtherDelete.Click
        Dim SV_ID As Long = Get_Current_Sale_ID()
        If SV_ID < 0 Then Return
        Dim mSV As New t_sale_value(SV_ID)
        If mSV.f_Checked Then
            MsgBox("已经对账，不可删除")
            Return
        End If
        If DC.Equals_Any(mSV.f_Ac_Title_ID, 2300, 2305, 2349, 2351, 2399) = False Then Return
        If op_CPP.op_Sale_Value_Other_Input_Delete(SV_ID) IsNot Nothing Then
            Update_Sale_Value_Page()
        End If
    End Sub

    Private Sub btnInvoice_Customer_Click(sender As System.Object, e As System.EventArgs) Handles btnInvoice_Customer.Click
        ' The permission check comes before resolving the facility, the reverse of the order in
        ' btnQueryPrice_Click.
        If Not RALDATEC.Check_Permit(t_FM_Fun.en_Fun.FUN_Prod_Check, iBu, "AW_ID", AW.IDValue, 0) Then Return
        Query_Invoice_Current_Customer()
    End Sub
    ''' <summary>
    ''' The trimmed filter is inserted at the top of the combo's history only when it is not already
    ''' listed. The table is fetched before the grid is unbound, so a slow query leaves the old rows
    ''' on screen until it finishes. The tax-inclusive total shows two decimals, while the amount
    ''' and tax show up to ten.
    ''' </summary>
    Private Sub Query_Invoice_Current_Customer()
        Cur_CF = Get_Current_CF()
        If Cur_CF Is Nothing Then Return
        Dim mFilter As String = cboInvoiceFilter.Text.Trim
        If cboInvoiceFilter.Items.Contains(mFilter) = False Then cboInvoiceFilter.Items.Insert(0, mFilter)
        Dim dt As DataTable = ERP.t_Cu_Invoice._Sale_Invoice_Get_Authorize(iBu, ERP.Bu.Get_Date_Option(cboInvoiceDate), Cur_CF.f_Customer_ID, Cur_CF.f_CF_ID, mFilter)
        cfgInvoice.DataSource = Nothing
        cfgInvoice.DataSource = dt
        CCommon.cfg_Hide_Columns(cfgInvoice, "customer_id,Ci_ID")
        CCommon.cfg_AutoSize_Columns(cfgInvoice, "发票ID")
        CCommon.cfg_Format_Columns(cfgInvoice, "金额,税额", "###,###,###,###,###,##0.##########")
        CCommon.cfg_Format_Columns(cfgInvoice, "含税金额", "###,###,###,###,###,##0.##")
    End Sub
    Private Sub btnInvoice_Customer_Union_Click(sender As System.Object, e As System.EventArgs) Handles btnInvoice_Customer_Union.Click
        ' Gated by the same permission check as the single-customer invoice query before the union
        ' query runs.
        If Not RALDATEC.Check_Permit(t_FM_Fun.en_Fun.FUN_Prod_Check, iBu, "AW_ID", AW.IDValue, 0) Then Return
        Query_Invoice_Current_Customer_Union()
    End Sub

End Class
