' Builds the invoice lines of the customer invoice form from outstanding sale values. Choosing a
' customer rebinds the facility combo. Choosing a facility sets the pay-day limit and the expected
' pay date, and it reloads the uninvoiced sale values into cfgSV. AddSV turns sale-value rows into
' lines of dgvSII: each sale value is either merged into a matching line or starts a new one.
' Every line's detail rows live in a DataTable held in hts, keyed by the line's DataRow, and
' Update_CII_After_Change_Of_CII_SV recomputes a line's totals from that table after each change.
' RemoveSV undoes this and records the ids of saved rows in Deleted and Deleted2, and the
' CellChanging flag stops dgvSII edit handling from re-entering itself.
Imports System.IO
Imports DataControl
Imports DataControl.DC
Imports DataControl.FormControl
Imports ERP.ERP_SHB.SHB
Imports C1.Win.C1FlexGrid
Imports C1_Common

Partial Public Class frmCustomer_Invoice
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A SelectedValue that is not numeric is ignored. Otherwise the handler loads the customer
    ''' into Cu, rebinds cboCF for that customer, and calls the facility handler directly so the
    ''' facility settings and sale-value grid follow the newly bound list.
    ''' </summary>
    Private Sub cboC_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboC.SelectedIndexChanged
        Try
            If IsNumeric(cboC.SelectedValue) Then
                Dim Customer_ID As Integer = cboC.SelectedValue
                '-------------------
                '-------------------
                Cu = SHB.GetCustomer(Customer_ID)
                '-------------------
                Bu.Bind_Combo_Customer_Facility(cboCF, cboC.SelectedValue, "")
                cboCF_SelectedIndexChanged(Nothing, Nothing)
            End If
        Catch ex As Exception
            ' Errors from the lookup or the binding are shown to the user and not rethrown, so
            ' earlier steps of this handler may already have taken effect.
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Hides the base label, the base combo and the 生产基地 column of cfgSV together, so the grid
    ''' never shows the column while the selector is hidden.
    ''' </summary>
    Public Sub HideCFBase()
        lblCFBase.Visible = False
        cboCFBase.Visible = False
        CCommon.cfg_Hide_Columns(cfgSV, "生产基地", False)
    End Sub
    ''' <summary>
    ''' Counterpart of HideCFBase, showing the label, the combo and the 生产基地 column as one unit.
    ''' </summary>
    Public Sub ShowCFBase()
        lblCFBase.Visible = True
        cboCFBase.Visible = True
        CCommon.cfg_Hide_Columns(cfgSV, "生产基地", True)
    End Sub
    ''' <summary>
    ''' Lists the t_CF_Base records for the facility. With a Nothing or empty result the base
    ''' controls are hidden and no binding happens; otherwise cboCFBase is bound for CF_ID and the
    ''' controls are shown.
    ''' </summary>
    Public Sub LoadCFBase(ByVal CF_ID As Integer)
        Dim CFB As New ERP.t_CF_Base
        Dim L As List(Of ERP.t_CF_Base) = CFB.ListMe("CF_ID", CF_ID)
        If L Is Nothing OrElse L.Count = 0 Then
            HideCFBase()
            Exit Sub
        End If
        CFB.BindComboBox(CF_ID, cboCFBase)
        ShowCFBase()
    End Sub
    ''' <summary>
    ''' As in the customer handler, a non-numeric SelectedValue leaves every facility-dependent
    ''' value unchanged.
    ''' </summary>
    Private Sub cboCF_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboCF.SelectedIndexChanged
        If IsNumeric(cboCF.SelectedValue) Then
            CF_ID = cboCF.SelectedValue
            '---------------------
            Dim newCF As New ERP.t_Customer_Facility(CF_ID)
            ' A positive facility pay-day count sets MaxPayDays_Invoiced and the expected pay
            ' date, e.g. 30 days puts dtpExpectPayDate 30 days after dtpDate. A null or zero count
            ' resets it to 0, which lets Try_To_Set_Invoice_Expect_Pay_Date take the days from a
            ' price later.
            If Isnull(newCF.f_Invoice_Pay_Days, 0) > 0 Then
                MaxPayDays_Invoiced = newCF.f_Invoice_Pay_Days
                dtpExpectPayDate.Value = DateAdd(DateInterval.Day, MaxPayDays_Invoiced, dtpDate.Value)
            Else
                MaxPayDays_Invoiced = 0
            End If
            '---------------------
            If FM = OP_Mode.Insert Then
                Ini_CII()
                Dim dt As DataTable = ERP.t_sale_value._Sale_Get_Not_Complete_Invoiced(Bu.ID, CF_ID)
                Bind_SV(dt)
            End If
            ' Runs whatever the FM value, so the base selector always matches the chosen facility.
            LoadCFBase(CF_ID)
        End If
    End Sub
    ''' <summary>
    ''' Picks the query by FM: OP_Mode.Insert uses the plain uninvoiced query, and any other value
    ''' uses the _Edit variant, which also takes CI_ID.
    ''' </summary>
    Public Sub Reload_SV()
        If FM = OP_Mode.Insert Then
            Dim dt As DataTable = ERP.t_sale_value._Sale_Get_Not_Complete_Invoiced(Bu.ID, CF_ID)
            Bind_SV(dt)
        Else
            Dim dt As DataTable = ERP.t_sale_value._Sale_Get_Not_Complete_Invoiced_Edit(Bu.ID, CF_ID, CI_ID)
            Bind_SV(dt)
        End If
    End Sub

    ''' <summary>
    ''' Acts only when cfgSV is bound and the cursor is on a data row, since row 0 of the flex grid
    ''' is the header. m_ComBind is set to True before 包含 is ticked, and a row that is already
    ''' ticked is not written again.
    ''' </summary>
    Private Sub 登记ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 登记ToolStripMenuItem.Click
        If cfgSV.DataSource IsNot Nothing AndAlso cfgSV.Row > 0 Then
            m_ComBind = True
            If cfgSV.Item(cfgSV.Row, "包含") = False Then
                cfgSV.Item(cfgSV.Row, "包含") = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ticks 包含 on every row from the top to the bottom of the current selection, with m_ComBind
    ''' set to True.
    ''' </summary>
    Private Sub 登记所选行ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 登记所选行ToolStripMenuItem.Click
        m_ComBind = True
        For r As Integer = cfgSV.Selection.TopRow To cfgSV.Selection.BottomRow
            If cfgSV.Item(r, "包含") = False Then
                cfgSV.Item(r, "包含") = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Ticks 包含 on every data row, starting at 1 to skip the header row.
    ''' </summary>
    Private Sub 登记所有行ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 登记所有行ToolStripMenuItem.Click
        m_ComBind = True
        For r As Integer = 1 To cfgSV.Rows.Count - 1
            If cfgSV.Item(r, "包含") = False Then
                cfgSV.Item(r, "包含") = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' This handler and the two below mirror the three 登记 handlers above, except that they set
    ''' m_ComBind to False instead of True.
    ''' </summary>
    Private Sub tsmiRegisterNewRow_Click(sender As System.Object, e As System.EventArgs) Handles tsmiRegisterNewRow.Click
        If cfgSV.DataSource IsNot Nothing AndAlso cfgSV.Row > 0 Then
            m_ComBind = False
            If cfgSV.Item(cfgSV.Row, "包含") = False Then
                cfgSV.Item(cfgSV.Row, "包含") = True
            End If
        End If
    End Sub

    Private Sub tsmiRegisterNewRow_Many_Click(sender As System.Object, e As System.EventArgs) Handles tsmiRegisterNewRow_Many.Click
        m_ComBind = False
        For r As Integer = cfgSV.Selection.TopRow To cfgSV.Selection.BottomRow
            If cfgSV.Item(r, "包含") = False Then
                cfgSV.Item(r, "包含") = True
            End If
        Next
    End Sub

    Private Sub tsmiRegisterNewRow_All_Click(sender As System.Object, e As System.EventArgs) Handles tsmiRegisterNewRow_All.Click
        m_ComBind = False
        For r As Integer = 1 To cfgSV.Rows.Count - 1
            If cfgSV.Item(r, "包含") = False Then
                cfgSV.Item(r, "包含") = True
            End If
        Next
    End Sub

    Private Sub dgvSV_CellValueChanged(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs)

    End Sub

    Private Sub dgvSV_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs)

    End Sub
    ''' <summary>
    ''' Does nothing once MaxPayDays_Invoiced is positive, so the facility value or the first price
    ''' with positive pay days decides the date. Prices are cached in dic_SV_Pr by facility, program
    ''' and PS_ID, so each combination is looked up once.
    ''' </summary>
    Private Sub Try_To_Set_Invoice_Expect_Pay_Date(ByVal SV As ERP.t_sale_value)
        If MaxPayDays_Invoiced <= 0 Then
            Dim PR As ERP.t_Cu_Pr
            Dim key As Tuple(Of Integer, Integer, Integer) = Tuple.Create(SV.f_CF_ID, SV.f_Program_ID, SV.f_PS_ID)
            If dic_SV_Pr.ContainsKey(key) Then
                PR = dic_SV_Pr(key)
            Else
                PR = ERP.t_Cu_Pr.Try_To_Get_Price_For_Sale(SV)
                ' A Nothing result is cached as well, so a combination without a price is not
                ' queried again.
                dic_SV_Pr.Add(key, PR)
            End If
            ' Inside this branch MaxPayDays_Invoiced is at most 0, so Math.Max takes the price's
            ' days. For example, 45 sets the expected date 45 days after dtpDate.
            If PR IsNot Nothing AndAlso PR.f_MaxPayDays_Invoiced > 0 Then
                MaxPayDays_Invoiced = Math.Max(MaxPayDays_Invoiced, PR.f_MaxPayDays_Invoiced)
                dtpExpectPayDate.Value = DateAdd(DateInterval.Day, MaxPayDays_Invoiced, dtpDate.Value)
            End If
        End If
    End Sub
    ''' <summary>
    ''' For each sale-value row, loads the t_sale_value by SV_ID and gives it the outstanding
    ''' quantity and value, with nulls read as 0. The row then joins an existing invoice line or
    ''' creates a new one.
    ''' </summary>
    Private Sub AddSV(ByVal SV As List(Of DataRow), Optional ByVal Combind As Boolean = True)
        For item_index As Integer = 0 To SV.Count - 1
            Dim drSV As DataRow = SV(item_index)
            Dim SV_ID As Long = drSV.Item("SV_ID")
            Dim OSV As New ERP.t_sale_value(SV_ID)
            OSV.To_Invoiced_Qty = DC.Isnull(drSV.Item("待开数量"), 0)
            OSV.To_Invoiced_Value = DC.Isnull(drSV.Item("待开金额"), 0)
            '-----------------
            Try_To_Set_Invoice_Expect_Pay_Date(OSV)
            '-----------------
            Dim S_AcNo As ERP.Ac_Title_SV = OSV.f_Ac_Title_ID
            ' While dgvSII is empty, the first sale value added sets the currency shown in the
            ' status strip, with the currency id kept in Tag.
            If dgvSII.Rows.Count = 0 Then
                tssCurrency.Text = "币种： " & OSV.objCurrency.f_Currency
                tssCurrency.Tag = OSV.f_Currency
            End If
            Dim I_Need_To_Add_New_Row As Boolean = False
            Dim CurrentRow As DataGridViewRow = dgvSII.CurrentRow
            Dim Found_in_Other_Row As Boolean = False
            Dim DRR As DataGridViewRow = Nothing
            ' Sale values whose account title is in this set take this branch; all others take the
            ' Else branch, which follows the same merge-or-add steps.
            If S_AcNo = ERP.Ac_Title_SV.主营业务收入 Or S_AcNo = ERP.Ac_Title_SV.其他业务收入 Or S_AcNo = 2349 Or S_AcNo = 2300 Or S_AcNo = 2351 Then
                ' With Combind set, the current line is tried first. Failing that, the first
                ' matching line from the top is used, and DRR holds the line that will receive the
                ' sale value.
                If Combind Then
                    If Match_Row_SV_Invo(CurrentRow, OSV) Then
                        I_Need_To_Add_New_Row = True
                        DRR = dgvSII.CurrentRow
                    End If
                    If I_Need_To_Add_New_Row = False Then
                        For rr As Integer = 0 To dgvSII.Rows.Count - 1
                            If Match_Row_SV_Invo(dgvSII.Rows(rr), OSV) Then
                                Found_in_Other_Row = True
                                DRR = dgvSII.Rows(rr)
                                Exit For
                            End If
                        Next
                    End If
                End If
                ' Merge path: the sale value becomes a new detail row in that line's table in hts,
                ' and the line's quantity and amounts are recomputed from all its details.
                If Combind And (I_Need_To_Add_New_Row Or Found_in_Other_Row) Then
                    Dim dr As DataRow = DRR.DataBoundItem.row
                    Dim dt As DataTable = hts(dr)
                    Dim dr2 As DataRow = dt.NewRow
                    Fill_DrCII_SV_BySV(dr2, OSV)
                    dt.Rows.Add(dr2)
                    Update_CII_After_Change_Of_CII_SV(dr, dt)
                Else
                    ' New-line path: a line row is filled and added to the grid's table. A fresh
                    ' detail table holding only this sale value is then registered in hts under
                    ' that new DataRow, so the totals come from that single detail.
                    Dim dt As DataTable = dgvSII.DataSource
                    Dim dr As DataRow = dt.NewRow
                    Fill_DrCii_BySV(dr, OSV)
                    dt.Rows.Add(dr)
                    '-------------------
                    Dim dt2 As DataTable = Build_New_DtCII_SV()
                    Dim dr2 As DataRow = dt2.NewRow
                    Fill_DrCII_SV_BySV(dr2, OSV)
                    dt2.Rows.Add(dr2)
                    hts.Add(dr, dt2)
                    '-------------------
                    Update_CII_After_Change_Of_CII_SV(dr, dt2)
                End If
            Else
                ' Same matching as above for account titles outside the set.
                If Combind Then
                    If Match_Row_SV_Invo(CurrentRow, OSV) Then
                        I_Need_To_Add_New_Row = True
                        DRR = dgvSII.CurrentRow
                    End If
                    If I_Need_To_Add_New_Row = False Then
                        For rr As Integer = 0 To dgvSII.Rows.Count - 1
                            Dim GridRow As DataGridViewRow = dgvSII.Rows(rr)
                            If Match_Row_SV_Invo(dgvSII.Rows(rr), OSV) Then
                                Found_in_Other_Row = True
                                DRR = dgvSII.Rows(rr)
                                Exit For
                            End If
                        Next
                    End If
                End If
                ' Same merge-or-add steps as the branch above.
                If Combind And (I_Need_To_Add_New_Row Or Found_in_Other_Row) Then
                    Dim dr As DataRow = DRR.DataBoundItem.Row
                    Dim dt As DataTable = hts(dr)
                    Dim dr2 As DataRow = dt.NewRow
                    Fill_DrCII_SV_BySV(dr2, OSV)
                    dt.Rows.Add(dr2)
                    Update_CII_After_Change_Of_CII_SV(dr, dt)
                Else
                    Dim dt As DataTable = dgvSII.DataSource
                    Dim dr As DataRow = dt.NewRow
                    Fill_DrCii_BySV(dr, OSV)
                    dt.Rows.Add(dr)
                    '-------------------
                    Dim dt2 As DataTable = Build_New_DtCII_SV()
                    Dim dr2 As DataRow = dt2.NewRow
                    Fill_DrCII_SV_BySV(dr2, OSV)
                    dt2.Rows.Add(dr2)
                    hts.Add(dr, dt2)
                    '-------------------
                    Update_CII_After_Change_Of_CII_SV(dr, dt2)
                End If
            End If
        Next
        ' Refreshes the status-strip totals once after all rows have been processed.
        dgvSII_Tss_Sum()
    End Sub
    ''' <summary>
    ''' A Nothing row never matches. A match needs equal 货物 and 规格型号 (null read as empty), equal
    ''' currency id in CID and equal 税率. A sale value with PS_ID 0 then matches whatever the line's
    ''' IV_ID and PS_ID are; otherwise both must be equal, e.g. PS_ID 5 with IV_ID 2 matches only a
    ''' line holding 5 and 2.
    ''' </summary>
    Private Function Match_Row_SV_Invo(ByVal R As DataGridViewRow, ByVal SV As ERP.t_sale_value) As Boolean
        If R Is Nothing Then
            Match_Row_SV_Invo = False
        ElseIf Isnull(R.Cells("货物").Value, "") = Isnull(SV.f_Invoice_Item_Name, "") AndAlso _
                Isnull(R.Cells("规格型号").Value, "") = Isnull(SV.f_Invoice_Item_Spec, "") AndAlso _
                R.Cells("CID").Value = SV.f_Currency AndAlso _
                R.Cells("税率").Value = SV.f_S_TaxRate Then
            If SV.f_PS_ID = 0 Then
                Match_Row_SV_Invo = True
            ElseIf R.Cells("IV_ID").Value = SV.f_IV_ID And R.Cells("PS_ID").Value = SV.f_PS_ID Then
                Match_Row_SV_Invo = True
            Else
                Match_Row_SV_Invo = False
            End If
        Else
            Match_Row_SV_Invo = False
        End If
    End Function
    ''' <summary>
    ''' Copies only the descriptive and key fields onto a line; quantity and amounts are filled
    ''' later by Update_CII_After_Change_Of_CII_SV. Abstract stays untouched when there is no
    ''' product, and 单位 becomes empty when there is no item.
    ''' </summary>
    Private Sub Fill_DrCii_BySV(ByVal drCII As DataRow, ByVal OSV As ERP.t_sale_value)
        drCII.Item("开票编码") = OSV.f_Invoice_Item_No
        drCII.Item("货物") = OSV.f_Invoice_Item_Name
        drCII.Item("规格型号") = OSV.f_Invoice_Item_Spec
        drCII.Item("币种") = OSV.objCurrency.f_Currency
        drCII.Item("税率") = OSV.f_S_TaxRate
        drCII.Item("CID") = OSV.f_Currency
        drCII.Item("PS_ID") = OSV.f_PS_ID
        drCII.Item("Product_ID") = OSV.f_Product_ID
        drCII.Item("Item_ID") = OSV.f_Item_ID
        drCII.Item("IV_ID") = OSV.f_IV_ID
        If OSV.objProduct_ID IsNot Nothing Then
            drCII.Item("Abstract") = OSV.objProduct_ID.f_Abb
        End If
        If OSV.objItem_ID IsNot Nothing Then
            drCII.Item("单位") = OSV.objItem_ID.f_Item_Unit
        Else
            drCII.Item("单位") = ""
        End If
    End Sub
    ''' <summary>
    ''' 单价 is the sale value's own price, not value divided by quantity. 税额 is the outstanding value
    ''' times the rate, e.g. 200 at 0.13 gives 26.
    ''' </summary>
    Private Sub Fill_DrCII_SV_BySV(ByVal drCII_SV As DataRow, ByVal OSV As ERP.t_sale_value)
        drCII_SV.Item("SV_ID") = OSV.f_SV_ID
        drCII_SV.Item("开票编码") = OSV.f_Invoice_Item_No
        drCII_SV.Item("货物") = OSV.f_Invoice_Item_Name
        drCII_SV.Item("规格型号") = OSV.f_Invoice_Item_Spec
        drCII_SV.Item("税率") = OSV.f_S_TaxRate
        drCII_SV.Item("数量") = OSV.To_Invoiced_Qty
        drCII_SV.Item("单价") = OSV.f_S_Price
        drCII_SV.Item("金额") = OSV.To_Invoiced_Value
        drCII_SV.Item("税额") = OSV.To_Invoiced_Value * OSV.f_S_TaxRate

    End Sub
    ''' <summary>
    ''' Runs the detail query filtered on CII_ID=0 to get a table with the detail columns and a
    ''' State column. New rows default State to "Insert", and RemoveSV relies on that to skip
    ''' recording deletions for unsaved rows.
    ''' </summary>
    Private Function Build_New_DtCII_SV() As DataTable
        Build_New_DtCII_SV = DC.GetTable("Select SV_Cii.SV_ID, Invoice_Item_No As 开票编码, Invoice_Item_Name As 货物, Invoice_Item_Spec As 规格型号, SV_Cii.Qty As 数量," & _
                             "SV_Cii.Price As 单价, SV_Cii.[Money] As 金额, SV_Cii.TaxRate As 税率,SV_Cii.TaxRate*SV_Cii.[Money] As 税额, '' As State From SV_Cii " & _
                             "Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID Where CII_ID=0", True)
        Build_New_DtCII_SV.Columns.Item("State").DefaultValue = "Insert"
    End Function
    ''' <summary>
    ''' Derives a line from its detail table; Compute returns DBNull on an empty table, which Isnull
    ''' turns into 0. With details qty 10, 单价 2, 金额 21, 税额 2.73 and rate 0.13, value priority gives
    ''' 金额 21 and 税额 2.73. Price priority gives 金额 20 and 税额 2.6.
    ''' </summary>
    Private Sub Update_CII_After_Change_Of_CII_SV(ByVal drCii As DataRow, ByVal dtCii_SV As DataTable)
        drCii.Item("数量") = Isnull(dtCii_SV.Compute("Sum(数量)", "1=1"), 0)
        If rbValuePriority.Checked Then
            drCii.Item("金额") = Isnull(dtCii_SV.Compute("Sum(金额)", "1=1"), 0)
            drCii.Item("税额") = Isnull(dtCii_SV.Compute("Sum(税额)", "1=1"), 0)
        Else
            drCii.Item("金额") = Cal_Value_ByPrice(dtCii_SV)
            drCii.Item("税额") = drCii.Item("金额") * drCii.Item("税率")
        End If

        ' 含税金额 is always 金额 plus 税额. 单价 is recomputed only for a non-zero quantity, so in the
        ' example above it becomes 2.1 or 2, and with zero quantity the old price stays.
        drCii.Item("含税金额") = drCii.Item("金额") + drCii.Item("税额")
        If Not drCii.Item("数量") = 0 Then
            drCii.Item("单价") = drCii.Item("金额") / drCii.Item("数量")
        End If
        ' Only a line with an empty State is marked "Update" when FM equals OP_Mode.Update; any
        ' other State is kept.
        If FM = OP_Mode.Update And drCii.Item("State") = "" Then
            drCii.Item("State") = "Update"
        End If
        dgvSII_Tss_Sum()
    End Sub
    ''' <summary>
    ''' Adds up 单价 times 数量 over the detail rows and returns 0 for an empty table.
    ''' </summary>
    Private Function Cal_Value_ByPrice(ByVal dtCii_SV As DataTable) As Decimal
        Cal_Value_ByPrice = 0
        For r As Integer = 0 To dtCii_SV.Rows.Count - 1
            Dim drCii_SV As DataRow = dtCii_SV.Rows(r)
            Cal_Value_ByPrice = Cal_Value_ByPrice + drCii_SV.Item("单价") * drCii_SV.Item("数量")
        Next
    End Function

    ''' <summary>
    ''' For each sale-value row, searches the hts tables for the first line whose details hold that
    ''' SV_ID. A sale value that is not found leaves the lines unchanged.
    ''' </summary>
    Private Sub RemoveSV(ByVal SV As List(Of DataRow))
        For item_index As Integer = 0 To SV.Count - 1
            Dim drSV As DataRow = SV.Item(item_index)
            Dim SV_ID As Long = drSV.Item("SV_ID")
            Dim Qty As Decimal = drSV.Item("待开数量")
            Dim Value As Decimal = drSV.Item("待开金额")
            Dim Price As Decimal = drSV.Item("单价")
            Dim Currency As String = drSV.Item("币种")
            Dim Ac_Title_ID As Integer = drSV.Item("Ac_Title_ID")
            Dim PS_ID As Integer = drSV.Item("Ps_ID")
            Dim Product_ID As Integer = drSV.Item("Product_ID")
            Dim IV_ID As Integer = drSV.Item("IV_ID")
            Dim Item_ID As Integer = drSV.Item("Item_ID")
            Dim drCII As DataRow = Nothing
            Dim dtCii_SV As DataTable = Nothing
            Dim IsFound As Boolean = False
            For Each dr As DataRow In hts.Keys
                Dim dt As DataTable = hts.Item(dr)
                For i As Integer = 0 To dt.Rows.Count - 1
                    If dt.Rows(i).Item("SV_ID") = SV_ID Then
                        IsFound = True
                        drCII = dr
                        dtCii_SV = dt
                        Exit For
                    End If
                Next
                If IsFound Then
                    Exit For
                End If
            Next
            ' Removes the first matching detail row. When FM equals OP_Mode.Update and the row is
            ' not marked "Insert", its sv_cii_id goes into Deleted2 first.
            If IsFound Then
                For i As Integer = 0 To dtCii_SV.Rows.Count - 1
                    If dtCii_SV.Rows(i).Item("sv_id") = SV_ID Then
                        If FM = OP_Mode.Update AndAlso Not dtCii_SV.Rows(i).Item("State") = "Insert" Then
                            Deleted2.Add(dtCii_SV.Rows(i).Item("sv_cii_id"))
                        End If
                        dtCii_SV.Rows.Remove(dtCii_SV.Rows(i))
                        Exit For
                    End If
                Next
                '---------------------
                Update_CII_After_Change_Of_CII_SV(drCII, dtCii_SV)
                ' A line whose 数量 and 含税金额 both drop to 0 is removed from its table. Its CII_ID is
                ' recorded in Deleted under the same State rule as the details.
                If drCII.Item("数量") = 0 And drCII.Item("含税金额") = 0 Then
                    If FM = OP_Mode.Update AndAlso Not drCII.Item("State") = "Insert" Then
                        Deleted.Add(drCII.Item("CII_ID"))
                    End If
                    drCII.Table.Rows.Remove(drCII)
                End If
            End If
        Next
        dgvSII_Tss_Sum()
    End Sub
    ''' <summary>
    ''' CellChanging makes the handler return early while it writes derived cells, because those
    ''' writes raise this event again. Editing 单价 recomputes the amounts, e.g. price 2, qty 10, rate
    ''' 0.13 gives 20, 2.6 and 22.6.
    ''' </summary>
    Private Sub dgvSII_CellValueChanged(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSII.CellValueChanged
        If CellChanging Then Exit Sub
        If dgvSII.Columns(e.ColumnIndex).Name = "单价" Then
            ' A null price or quantity ends the handler before the State marking and the total
            ' refresh.
            If IsDBNull(dgvSII.Rows(e.RowIndex).Cells("单价").Value) OrElse IsDBNull(dgvSII.Rows(e.RowIndex).Cells("数量").Value) Then
                Exit Sub
            End If
            Dim Rate As Decimal = dgvSII.Rows(e.RowIndex).Cells("税率").Value
            Dim Price As Decimal = dgvSII.Rows(e.RowIndex).Cells("单价").Value
            Dim Qty As Decimal = dgvSII.Rows(e.RowIndex).Cells("数量").Value
            CellChanging = True
            dgvSII.Rows(e.RowIndex).Cells("金额").Value = Price * Qty
            dgvSII.Rows(e.RowIndex).Cells("税额").Value = Price * Qty * Rate
            dgvSII.Rows(e.RowIndex).Cells("含税金额").Value = Price * Qty * (1 + Rate)
            CellChanging = False
        End If
        If dgvSII.Columns(e.ColumnIndex).Name = "含税金额" Then
            If IsDBNull(dgvSII.Rows(e.RowIndex).Cells("含税金额").Value) OrElse IsDBNull(dgvSII.Rows(e.RowIndex).Cells("数量").Value) Then
                Exit Sub
            End If
            Dim Value_Inc As Decimal = dgvSII.Rows(e.RowIndex).Cells("含税金额").Value
            Dim Rate As Decimal = dgvSII.Rows(e.RowIndex).Cells("税率").Value
            ' A rate of -1 or less would make 1 + Rate zero or negative, so no split is attempted.
            If Rate <= -1 Then
                Exit Sub
            End If
            Dim Qty As Decimal = dgvSII.Rows(e.RowIndex).Cells("数量").Value
            CellChanging = True
            ' Works back from the tax-inclusive total, e.g. 113 at rate 0.13 for qty 10 gives
            ' price 10, 金额 100 and 税额 13.
            ' With zero quantity the unit price keeps its old value and only 金额 and 税额 are split.
            If Qty = 0 Then
                dgvSII.Rows(e.RowIndex).Cells("金额").Value = Value_Inc / (1 + Rate)
                dgvSII.Rows(e.RowIndex).Cells("税额").Value = Value_Inc / (1 + Rate) * Rate
            Else
                Dim Value_Exc As Decimal = Value_Inc / ((1 + Rate) * Qty)
                dgvSII.Rows(e.RowIndex).Cells("单价").Value = Value_Exc
                dgvSII.Rows(e.RowIndex).Cells("金额").Value = Value_Exc * Qty
                dgvSII.Rows(e.RowIndex).Cells("税额").Value = Value_Exc * Qty * Rate
            End If
            CellChanging = False
        End If
        ' Any edit that is not re-entrant marks a line with empty State as "Update" when FM equals
        ' OP_Mode.Update, and then the totals are refreshed.
        If FM = OP_Mode.Update And dgvSII.Rows(e.RowIndex).Cells("State").Value = "" Then
            dgvSII.Rows(e.RowIndex).Cells("State").Value = "Update"
        End If
        dgvSII_Tss_Sum()
    End Sub

    ''' <summary>
    ''' Shows the details of the entered line by looking up its bound DataRow in hts. Rows without a
    ''' bound item, or without a detail table, load nothing.
    ''' </summary>
    Private Sub dgvSII_RowEnter(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSII.RowEnter
        If dgvSII.CurrentRow Is Nothing Then
            Exit Sub
        End If
        If dgvSII.Rows(e.RowIndex).DataBoundItem Is Nothing Then
            Exit Sub
        End If
        Dim dt As DataTable = hts(dgvSII.Rows(e.RowIndex).DataBoundItem.Row)
        If dt Is Nothing Then Exit Sub
        Load_SV_CII(dt)
    End Sub

End Class
