' Builds a customer invoice object (CI) from the form's controls and item grids, then saves it
' through CI.op_Customer_Invoice_Insert or CI.op_Customer_Invoice_Update. Each invoice item row in
' dgvSII's DataTable is the key into hts, which returns that item's table of sale-value allocation
' rows; these rows become the t_SV_CII children of each t_CII. Update mode depends on the State
' column ("", "Insert", "Update") that the grid handlers write, and on the Deleted and Deleted2 id
' lists, to decide what to add, change or drop. The grid handlers keep the cfgSV checkboxes, the
' cfgSV_CII amounts and the status-bar sums in step, and they do nothing while NoCellChange is
' set.
Imports System.Collections.Generic
Imports DataControl.BaseClass
Imports DataControl.LocalAudit
Imports DataControl
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports ERP

Partial Public Class frmCustomer_Invoice
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills CI with header fields, totals and a full item and allocation tree from the grids, then
    ''' inserts it. It needs at least one item row, and that row needs at least one allocation row,
    ''' because the program id is read from them.
    ''' </summary>
    Private Sub OK_Insert()
        ' An existing CI instance is reused, so fields this method does not set keep their earlier
        ' values.
        If CI Is Nothing Then
            CI = New ERP.t_Cu_Invoice
        End If

        CI.f_SubjectCompany_ID = cboInvoiceSubjectCompany.SelectedValue
        CI.f_SubjectCC_ID = cboInvoiceSubjectCC.SelectedValue


        CI.f_Company_ID = Bu.Company.ID
        CI.f_Bu_ID = Bu.ID
        CI.f_Customer_ID = cboC.SelectedValue
        CI.f_CF_ID = cboCF.SelectedValue
        ' The facility is loaded only to store its display name with the invoice.
        Dim tCF As New ERP.t_Customer_Facility(CI.f_CF_ID)
        CI.f_CF_Name = tCF.GetShowName
        CI.f_CI_Date = dtpDate.Value.Date
        CI.f_CI_No = txtNo.Text.Trim
        CI.f_CI_Remark = txtRemark.Text.Trim
        ' When the limit text is not numeric, f_Invoice_Limit is left unchanged rather than
        ' cleared.
        If IsNumeric(txtMaxInvoiceValue.Text) Then CI.f_Invoice_Limit = CLng(txtMaxInvoiceValue.Text)
        CI.f_Expect_Pay_Date = dtpExpectPayDate.Value.Date

        ' The program comes from the SV_ID of the first allocation row under the first item row.
        ' An empty item grid or an empty allocation table makes Rows(0) throw.
        Dim dt_cii As DataTable = hts.Item(dgvSII.DataSource.Rows(0))
        Dim sv As New t_sale_value(CLng(dt_cii.Rows(0)("SV_ID")))
        CI.f_Program_ID = sv.f_Program_ID
        ' The type codes are 1 to 4 for the four radio buttons in the order checked. Code 5 is the
        ' fallback when none of them is checked.
        If rbZeng.Checked Then
            CI.f_CI_Type = 1
        ElseIf rbNormal.Checked Then
            CI.f_CI_Type = 2
        ElseIf rbAbroad.Checked Then
            CI.f_CI_Type = 3
        ElseIf rbFromCustomer.Checked Then
            CI.f_CI_Type = 4
        Else
            CI.f_CI_Type = 5
        End If

        Dim dt_ii As DataTable = dgvSII.DataSource
        ' The filter "1=1" matches every row, so each total is the sum over all item rows. With no
        ' rows, Compute returns DBNull.
        CI.f_CI_Money = dt_ii.Compute("Sum(金额)", "1=1")
        CI.f_CI_MoneyPlusTax = dt_ii.Compute("Sum(含税金额)", "1=1")
        CI.f_CI_Tax = dt_ii.Compute("Sum(税额)", "1=1")
        CI.f_op_Date = DC.Get_Db_Now
        CI.f_Editor = ERP_SHB.theRole.HR_ID
        CI.f_Editor_Name = ERP_SHB.theRole.HR_Name
        ' Insert time reuses the database time just read, so both stamps are identical.
        CI.f_Insert_Time = CI.f_op_Date
        If IsNumeric(cboCFBase.SelectedValue) Then CI.f_CFB_ID = cboCFBase.SelectedValue
        CI.ListOf_CII = New List(Of t_CII)
        For i = 0 To dt_ii.Rows.Count - 1
            Dim drII = dt_ii.Rows(i)
            ' The constructor receives the row, but each field is then set explicitly from named
            ' columns. DC.Isnull supplies "" or 0 for nullable columns.
            Dim cii As New t_CII(drII)
            cii.f_Abstract = DC.Isnull(drII("Abstract"), "")
            cii.f_Invoice_Item_No = DC.Isnull(drII("开票编码"), "")
            cii.f_Invoice_Item_Name = DC.Isnull(drII("货物"), "")
            cii.f_Invoice_Item_Spec = DC.Isnull(drII("规格型号"), "")
            cii.f_Item_Unit = DC.Isnull(drII("单位"), "")
            cii.f_Item_ID = DC.Isnull(drII("Item_ID"), 0)
            cii.f_IV_ID = DC.Isnull(drII("IV_ID"), 0)
            cii.f_Product_ID = DC.Isnull(drII("Product_ID"), 0)
            cii.f_PS_ID = DC.Isnull(drII("PS_ID"), 0)

            ' 金额, 含税金额, 税额 and CID are read without a null default, so these columns must hold
            ' values.
            cii.f_Money = drII("金额")
            cii.f_MoneyPlusTax = drII("含税金额")
            cii.f_Price = DC.Isnull(drII("单价"), 0)
            cii.f_Qty = DC.Isnull(drII("数量"), 0)
            cii.f_Remark = DC.Isnull(drII("备注"), "")
            cii.f_Tax = drII("税额")
            cii.f_TaxRate = DC.Isnull(drII("税率"), 0)
            cii.f_Currency = drII("CID")
            CI.ListOf_CII.Add(cii)
            cii.ListOf_SV_CII = New List(Of t_SV_CII)
            ' The item's own DataRow is the key into hts for its allocation rows.
            Dim dt_sii As DataTable = hts.Item(drII)
            For j = 0 To dt_sii.Rows.Count - 1
                Dim dr_sii = dt_sii.Rows(j)
                Dim sii As New t_SV_CII
                sii.f_Money = dr_sii("金额")
                sii.f_Price = DC.Isnull(dr_sii("单价"), 0)
                sii.f_TaxRate = dr_sii("税率")
                sii.f_Qty = DC.Isnull(dr_sii("数量"), 0)
                sii.f_SV_ID = dr_sii("SV_ID")
                cii.ListOf_SV_CII.Add(sii)
            Next
        Next
        CI.op_Customer_Invoice_Insert()
    End Sub

    ''' <summary>
    ''' Applies the form's edits to an already loaded CI, whose ListOf_CII and children must be
    ''' populated. Company, customer and facility are not changed here. The invoice totals are
    ''' recomputed from the grid.
    ''' </summary>
    Private Sub OK_Update()
        CI.f_SubjectCompany_ID = cboInvoiceSubjectCompany.SelectedValue
        CI.f_SubjectCC_ID = cboInvoiceSubjectCC.SelectedValue
        CI.f_CI_Date = dtpDate.Value.Date
        CI.f_Expect_Pay_Date = dtpExpectPayDate.Value.Date

        CI.f_CI_No = txtNo.Text.Trim
        CI.f_CI_Remark = txtRemark.Text.Trim
        If rbZeng.Checked Then
            CI.f_CI_Type = 1
        ElseIf rbNormal.Checked Then
            CI.f_CI_Type = 2
        ElseIf rbAbroad.Checked Then
            CI.f_CI_Type = 3
        ElseIf rbFromCustomer.Checked Then
            CI.f_CI_Type = 4
        Else
            CI.f_CI_Type = 5
        End If
        If IsNumeric(txtMaxInvoiceValue.Text) Then CI.f_Invoice_Limit = CLng(txtMaxInvoiceValue.Text)
        If IsNumeric(cboCFBase.SelectedValue) Then CI.f_CFB_ID = cboCFBase.SelectedValue
        Dim dt As DataTable = dgvSII.DataSource
        CI.f_CI_Money = dt.Compute("Sum(金额)", "1=1")
        CI.f_CI_MoneyPlusTax = dt.Compute("Sum(含税金额)", "1=1")
        CI.f_CI_Tax = dt.Compute("Sum(税额)", "1=1")

        ' Deleted2 holds allocation ids. Each id is searched under every item, so it is removed
        ' wherever it appears. This runs before the item removal below.
        For i = 0 To Deleted2.Count - 1
            Dim sv_cii_id = CLng(Deleted2(i))
            For Each cii In CI.ListOf_CII
                Dim sv_cii As t_SV_CII = BaseTable.Find_Object_In_ObjectList(cii.ListOf_SV_CII, sv_cii_id)
                If sv_cii IsNot Nothing Then cii.ListOf_SV_CII.Remove(sv_cii)
            Next
        Next


        ' Deleted holds item ids. Both lists are also passed to the update call, so the save step
        ' receives the ids as well as the pruned lists.
        For i = 0 To Deleted.Count - 1
            Dim cii_id = CLng(Deleted(i))
            Dim cii As t_CII = BaseTable.Find_Object_In_ObjectList(CI.ListOf_CII, cii_id)
            If cii IsNot Nothing Then CI.ListOf_CII.Remove(cii)
        Next

        For i = 0 To dt.Rows.Count - 1
            Dim dr_ii = dt.Rows(i)

            ' Rows with an empty State are untouched and skipped. Only rows flagged by the grid
            ' handlers are applied.
            Select Case CStr(dr_ii("State"))
                Case ""
                Case "Insert"
                    Dim cii As New t_CII(dr_ii)
                    ' New items are linked to the existing invoice id. Unlike the insert path, 单价,
                    ' 数量 and 税率 are read without null defaults here.
                    cii.f_CI_ID = CI.IDValue
                    cii.f_Abstract = DC.Isnull(dr_ii("Abstract"), "")
                    cii.f_Invoice_Item_No = DC.Isnull(dr_ii("开票编码"), "")
                    cii.f_Invoice_Item_Name = DC.Isnull(dr_ii("货物"), "")
                    cii.f_Invoice_Item_Spec = DC.Isnull(dr_ii("规格型号"), "")
                    cii.f_Item_Unit = DC.Isnull(dr_ii("单位"), "")
                    cii.f_Item_ID = DC.Isnull(dr_ii("Item_ID"), 0)
                    cii.f_IV_ID = DC.Isnull(dr_ii("IV_ID"), 0)
                    cii.f_Product_ID = DC.Isnull(dr_ii("Product_ID"), 0)
                    cii.f_PS_ID = DC.Isnull(dr_ii("PS_ID"), 0)
                    cii.f_Money = dr_ii("金额")
                    cii.f_MoneyPlusTax = dr_ii("含税金额")
                    cii.f_Price = dr_ii("单价")
                    cii.f_Qty = dr_ii("数量")
                    cii.f_Remark = DC.Isnull(dr_ii("备注"), "")
                    cii.f_Tax = dr_ii("税额")
                    cii.f_TaxRate = dr_ii("税率")
                    cii.f_Currency = dr_ii("CID")
                    cii.EditState = "Insert"
                    CI.ListOf_CII.Add(cii)
                    cii.ListOf_SV_CII = New List(Of t_SV_CII)
                    Dim dt_sii As DataTable = hts.Item(dr_ii)
                    For j = 0 To dt_sii.Rows.Count - 1
                        Dim dr_sii = dt_sii.Rows(j)
                        Dim sii As New t_SV_CII
                        sii.f_Money = dr_sii("金额")
                        sii.f_Price = dr_sii("单价")
                        sii.f_TaxRate = dr_sii("税率")
                        sii.f_Qty = dr_sii("数量")
                        sii.f_SV_ID = dr_sii("SV_ID")
                        sii.EditState = "Insert"
                        cii.ListOf_SV_CII.Add(sii)
                    Next
                Case "Update"
                    ' The CII_ID column must match an item already in ListOf_CII.
                    ' Find_Object_In_ObjectList returns Nothing otherwise, and the field
                    ' assignments below would then fail.
                    Dim cii_id As Long = dr_ii("CII_ID")
                    Dim cii As t_CII = BaseTable.Find_Object_In_ObjectList(CI.ListOf_CII, cii_id)
                    cii.f_Money = dr_ii("金额")
                    cii.f_MoneyPlusTax = dr_ii("含税金额")
                    cii.f_Price = dr_ii("单价")
                    cii.f_Qty = dr_ii("数量")
                    cii.f_Remark = DC.Isnull(dr_ii("备注"), "")
                    cii.f_Tax = dr_ii("税额")
                    cii.f_TaxRate = dr_ii("税率")
                    cii.EditState = "Update"
                    Dim dt_sii As DataTable = hts.Item(dr_ii)

                    For j = 0 To dt_sii.Rows.Count - 1
                        Dim dr_sii = dt_sii.Rows(j)
                        ' Allocation rows follow the same State rules as item rows, one level
                        ' down.
                        Select Case CStr(dr_sii("State"))
                            Case ""
                            Case "Insert"
                                Dim sii As New t_SV_CII
                                ' A new allocation under an existing item is tied to that item's
                                ' id.
                                sii.f_CII_ID = cii.IDValue
                                sii.f_Money = dr_sii("金额")
                                sii.f_Price = dr_sii("单价")
                                sii.f_TaxRate = dr_sii("税率")
                                sii.f_Qty = dr_sii("数量")
                                sii.f_SV_ID = dr_sii("SV_ID")
                                sii.EditState = "Insert"
                                cii.ListOf_SV_CII.Add(sii)
                            Case "Update"
                                ' The lower-case column sv_cii_id identifies the stored allocation
                                ' to change.
                                Dim sv_cii_id As Long = dr_sii("sv_cii_id")
                                Dim sv_cii As t_SV_CII = BaseTable.Find_Object_In_ObjectList(cii.ListOf_SV_CII, sv_cii_id)
                                sv_cii.f_Money = dr_sii("金额")
                                sv_cii.f_Price = dr_sii("单价")
                                sv_cii.f_TaxRate = dr_sii("税率")
                                sv_cii.f_Qty = dr_sii("数量")
                                sv_cii.EditState = "Update"
                        End Select
                    Next
            End Select
        Next

        CI.op_Customer_Invoice_Update(Deleted, Deleted2)
    End Sub

    ''' <summary>
    ''' Ticking or clearing 包含 on a sale-value row adds it to, or removes it from, the invoice items
    ''' through AddSV or RemoveSV, always as a one-row list.
    ''' </summary>
    Private Sub cfgSV_CellChanged(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgSV.CellChanged
        If NoCellChange Then Exit Sub
        Select Case cfgSV.Cols(e.Col).Name
            Case "包含"
                Dim bl_SV_Selected As Boolean = CBool(cfgSV(e.Row, "包含"))
                Dim drSV As DataRow = cfgSV.Rows(e.Row).DataSource.Row
                Dim drSVList As New List(Of DataRow)
                drSVList.Add(drSV)
                If bl_SV_Selected Then
                    AddSV(drSVList, m_ComBind)
                Else
                    RemoveSV(drSVList)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sets the 包含 checkbox on every non-fixed cfgSV row bound to this DataRow. Object.Equals on
    ''' DataRow compares references, so only the same row instance matches.
    ''' </summary>
    Private Sub Set_drSV_Selected(ByVal drSV As DataRow, ByVal Selected As Boolean)
        For i = cfgSV.Rows.Fixed To cfgSV.Rows.Count - 1
            If Object.Equals(drSV, cfgSV.Rows(i).DataSource.Row) Then
                cfgSV(i, "包含") = Selected
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the sum of the selected cfgSV cells in the status bar.
    ''' </summary>
    Private Sub cfgSV_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgSV.SelChange
        tssSVSum.Text = C1_Common.CCommon.CFG_SelectedCell_Sum_String(cfgSV)
    End Sub

    ''' <summary>
    ''' Reacts to an allocation cell edit under the item currently selected in dgvSII. It
    ''' recalculates amounts when 数量 changes, then rolls the allocation table up into that item row.
    ''' </summary>
    Private Sub cfgSV_CII_CellChanged(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgSV_CII.CellChanged
        If NoCellChange Then Exit Sub
        If cfgSV_CII.DataSource Is Nothing Then Exit Sub
        ' Row 0 is the header row, so edits there are ignored.
        If cfgSV_CII.Row <= 0 Then Exit Sub
        Dim drGV2 As DataRow = dgvSII.CurrentRow.DataBoundItem.Row
        Dim ColName As String = cfgSV_CII.Cols(e.Col).Name
        Dim dr As DataRow = cfgSV_CII.Rows(e.Row).DataSource.Row
        ' In update mode, the first edit of an unchanged row flags it "Update" so OK_Update
        ' applies it. Rows already flagged "Insert" keep that flag.
        If FM = DataControl.OP_Mode.Update AndAlso dr("State") = "" Then dr("State") = "Update"
        ' 金额 is written first, so 税额 uses the new value. For example, 数量 3 and 单价 10 give 金额 30,
        ' and 税率 0.13 then gives 税额 3.9.
        If ColName = "数量" Then
            Try
                cfgSV_CII(e.Row, "金额") = DC.Isnull(dr("数量"), 0) * DC.Isnull(dr("单价"), 0)
                cfgSV_CII(e.Row, "税额") = DC.Isnull(dr("金额"), 0) * DC.Isnull(dr("税率"), 0)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
        Dim dt As DataTable = cfgSV_CII.DataSource
        Update_CII_After_Change_Of_CII_SV(drGV2, dt)
    End Sub

    Private Sub cfgSV_CII_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgSV_CII.SelChange
        tssSUM2.Text = C1_Common.CCommon.CFG_SelectedCell_Sum_String(cfgSV_CII)
    End Sub

    ''' <summary>
    ''' When the cursor enters an allocation row, the grid moves to the matching SV_ID row in cfgSV.
    ''' The guards skip the header, out-of-range rows and grids without an SV_ID column.
    ''' </summary>
    Private Sub cfgSV_CII_EnterCell(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cfgSV_CII.EnterCell
        If cfgSV_CII.DataSource Is Nothing Then Exit Sub
        If cfgSV_CII.Row <= 0 Then Exit Sub
        If cfgSV_CII.Row >= cfgSV_CII.Rows.Count Then Exit Sub
        If cfgSV_CII.Cols.Contains("SV_ID") = False Then Exit Sub
        Dim SV_ID As Long = cfgSV_CII.GetData(cfgSV_CII.Row, "SV_ID")
        C1_Common.CCommon.cfg_Locate_Row(cfgSV, "SV_ID", SV_ID)
    End Sub

    ''' <summary>
    ''' The expected pay date follows the invoice date at a fixed offset of MaxPayDays_Invoiced
    ''' days; with 30, it lands 30 days later.
    ''' </summary>
    Private Sub dtpDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpDate.ValueChanged
        dtpExpectPayDate.Value = DateAdd(DateInterval.Day, MaxPayDays_Invoiced, dtpDate.Value)
    End Sub

    ''' <summary>
    ''' Reloads the cost-centre list for the chosen subject company. For the Bu's own company, every
    ''' enabled CC is listed. For another company, only its CCs linked through CB to a Bu whose
    ''' Delegate_Bu_ID is this Bu are listed.
    ''' </summary>
    Private Sub cboInvoiceSubjectCompany_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboInvoiceSubjectCompany.SelectedIndexChanged
        If Bu Is Nothing Then Exit Sub
        If IsNumeric(cboInvoiceSubjectCompany.SelectedValue) = False Then Exit Sub
        Dim t_Company_ID As Integer = cboInvoiceSubjectCompany.SelectedValue
        Dim qrySubjectCC As String
        If t_Company_ID = Bu.Company.ID Then
            qrySubjectCC = "Select CC_ID,CC_Name From CC Where Company_ID=" & t_Company_ID & " And CC_Enabled=1 "
        Else
            Dim qrySubjectCCbyBu As String = "Select Distinct CC.CC_ID From CC Inner Join CB On CC.CC_ID=CB.CC_ID Inner Join Bu On CB.BU_ID=Bu.Bu_ID Where Bu.Delegate_Bu_ID = " & Bu.ID
            qrySubjectCC = "Select CC_ID,CC_Name From CC Where Company_ID=" & t_Company_ID & " And CC_ID In (" & qrySubjectCCbyBu & ") "
        End If
        Dim dtSubjectCC As DataTable = DC.GetTable(qrySubjectCC, True)
        cboInvoiceSubjectCC.DataSource = dtSubjectCC
        cboInvoiceSubjectCC.ValueMember = "CC_ID"
        cboInvoiceSubjectCC.DisplayMember = "CC_Name"
        ' On an empty list, setting index 0 throws, and the exception is swallowed so the combo
        ' simply stays blank.
        Try
            cboInvoiceSubjectCC.SelectedIndex = 0
        Catch ex As Exception

        End Try
        ' Outside insert mode, the invoice's saved CC overrides the default first entry.
        If FM <> OP_Mode.Insert Then cboInvoiceSubjectCC.SelectedValue = CI.f_SubjectCC_ID
    End Sub

    Private Sub tsmDeleteCII_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmDeleteCII.Click

    End Sub
End Class
