''' <summary>
''' Dialog that edits the price of sale lines and saves them when confirmed. For one line (New(SV)): date,
''' quantity (signed, the sign gives Ac_IO; only for a new line or a hand-entered title 2300/2305/2349/2351/2399),
''' unit price without tax, tax rate, currency, invoice name and remark; a new line (IDValue 0) is inserted,
''' a stored one updated. For several lines of one product (New(List)): price and tax rate, applied to every
''' line of the list that is not reconciled. Derived tax and amounts are recomputed from the price.
''' Saved_Op is the Op the save ran (Nothing until saved).
''' </summary>
Public Class frmSaleValue
    Inherits Form

    ''' <summary>
    ''' Exactly one of mSV and mList is set, depending on the constructor used; btnOK_Click tests
    ''' mList Is Nothing to choose between single-line and list mode.
    ''' </summary>
    Private ReadOnly mSV As t_sale_value
    Private ReadOnly mList As List(Of Long)
    ''' <summary>
    ''' Stays Nothing after Cancel, after a validation message or after a failed save; it is set
    ''' only once Commit has succeeded.
    ''' </summary>
    Private mSaved_Op As Op

    Private ReadOnly lblInfo As New Label With {.AutoSize = False, .Height = 40, .Dock = DockStyle.Top}
    Private ReadOnly tbl As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoSize = True}
    Private ReadOnly dtpDate As New DateTimePicker With {.Format = DateTimePickerFormat.Short}
    Private ReadOnly txtQty As New TextBox
    Private ReadOnly txtPrice As New TextBox
    Private ReadOnly txtTaxRate As New TextBox
    Private ReadOnly cboCurrency As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly txtInvoiceName As New TextBox
    Private ReadOnly txtRemark As New TextBox
    Private ReadOnly btnOK As New Button With {.Text = "确定"}
    Private ReadOnly btnCancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' Edits one sale line (new or stored).
    ''' </summary>
    Public Sub New(ByVal SV As t_sale_value)
        mSV = SV
        Build()
        Me.Text = If(SV.IDValue > 0, "销售项 " & SV.IDValue, "新的销售项")
        lblInfo.Text = "客户工厂：" & SV.f_CF_Name & "    科目：" & SV.f_Ac_Title_ID
        dtpDate.Value = If(SV.f_S_Date = Date.MinValue, Today, SV.f_S_Date)
        ' The box shows a signed quantity built from the stored magnitude f_S_Qty and the
        ' direction f_Ac_IO, where an IO of 0 (a new line) counts as +1. For example, IO -1 with
        ' Qty 5 shows "-5".
        txtQty.Text = (If(SV.f_Ac_IO = 0, 1, SV.f_Ac_IO) * SV.f_S_Qty).ToString
        txtPrice.Text = SV.f_S_Price.ToString
        txtTaxRate.Text = SV.f_S_TaxRate.ToString
        ' With no positive currency the combo keeps the selection it got from data binding, and
        ' that value is saved on OK.
        If SV.f_Currency > 0 Then cboCurrency.SelectedValue = SV.f_Currency
        txtInvoiceName.Text = DC.NotNull(SV.f_Invoice_Item_Name)
        txtRemark.Text = DC.NotNull(SV.f_SV_Remark)
        ' Hand decides whether the date and the signed quantity can be edited. The save reads
        ' txtQty.Enabled to decide whether to write date, Ac_IO and S_Qty, so this flag governs
        ' both the display and what is stored.
        Dim Hand As Boolean = SV.IDValue <= 0 OrElse DC.Equals_Any(SV.f_Ac_Title_ID, 2300, 2305, 2349, 2351, 2399)
        txtQty.Enabled = Hand
        dtpDate.Enabled = Hand
    End Sub

    ''' <summary>
    ''' Sets price and tax rate of several sale lines (SV_IDs) at once.
    ''' </summary>
    Public Sub New(ByVal SV_IDs As List(Of Long))
        mList = SV_IDs
        Build()
        Me.Text = "销售项价格（" & SV_IDs.Count & " 项）"
        lblInfo.Text = "为所选的 " & SV_IDs.Count & " 个销售项输入相同的单价和税率（已对账的不改）。"
        ' SV_IDs must hold at least one ID. Only the first line's price and tax rate are shown as
        ' starting values, even if the other lines differ.
        Dim First As New t_sale_value(SV_IDs(0))
        txtPrice.Text = First.f_S_Price.ToString
        txtTaxRate.Text = First.f_S_TaxRate.ToString
        ' In list mode only price and tax rate are applied, so every other field is disabled and
        ' ignored on save.
        dtpDate.Enabled = False
        txtQty.Enabled = False
        cboCurrency.Enabled = False
        txtInvoiceName.Enabled = False
        txtRemark.Enabled = False
    End Sub

    ''' <summary>
    ''' The Op of the save (OP_Result: the SV_ID of one line, the count of lines changed for a list).
    ''' </summary>
    Public ReadOnly Property Saved_Op As Op
        Get
            Return mSaved_Op
        End Get
    End Property

    Private Sub Build()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ClientSize = New Size(420, 330)
        ' CID is the value member, so SelectedValue can be matched against and written to
        ' f_Currency directly.
        cboCurrency.DataSource = ERP_Sql.PTable("Select CID, Currency From Currency Order By CID")
        cboCurrency.DisplayMember = "Currency"
        cboCurrency.ValueMember = "CID"
        Dim Rows As New List(Of KeyValuePair(Of String, Control)) From {
            New KeyValuePair(Of String, Control)("日期", dtpDate), New KeyValuePair(Of String, Control)("数量", txtQty),
            New KeyValuePair(Of String, Control)("单价（不含税）", txtPrice), New KeyValuePair(Of String, Control)("税率", txtTaxRate),
            New KeyValuePair(Of String, Control)("币种", cboCurrency), New KeyValuePair(Of String, Control)("开票品名", txtInvoiceName),
            New KeyValuePair(Of String, Control)("备注", txtRemark)}
        ' Each pair adds a caption and then its editor; with two columns the table places them
        ' side by side.
        For Each KV In Rows
            tbl.Controls.Add(New Label With {.Text = KV.Key, .AutoSize = True, .Anchor = AnchorStyles.Left})
            KV.Value.Width = 240
            tbl.Controls.Add(KV.Value)
        Next
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 40}
        pnl.Controls.Add(btnCancel)
        pnl.Controls.Add(btnOK)
        Me.Controls.Add(tbl)
        Me.Controls.Add(pnl)
        Me.Controls.Add(lblInfo)
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        ' Only OK needs a handler; Cancel closes through its DialogResult and CancelButton.
        AddHandler btnOK.Click, AddressOf btnOK_Click
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Qty is parsed only when the quantity box is in use; otherwise it stays 0 and is never
        ' written.
        Dim Price, Rate, Qty As Decimal
        If Not Decimal.TryParse(txtPrice.Text.Trim, Price) OrElse Price < 0 Then
            MsgBox("请输入正确的单价。")
            Return
        End If
        ' The rate is a fraction, so 0.13 means 13%; a value of 1 or more is rejected.
        If Not Decimal.TryParse(txtTaxRate.Text.Trim, Rate) OrElse Rate < 0 OrElse Rate >= 1 Then
            MsgBox("税率应在 0 和 1 之间，例如 0.13。")
            Return
        End If
        If mList Is Nothing AndAlso txtQty.Enabled Then
            ' "-3" is accepted as a decrease of 3, while "2.5" and "0" are rejected.
            If Not Decimal.TryParse(txtQty.Text.Trim, Qty) OrElse Qty = 0 OrElse Qty <> Math.Truncate(Qty) Then
                MsgBox("请输入不为零的整数数量（负数表示减少）。")
                Return
            End If
        End If
        Dim mop As Op = Nothing
        Try
            If mList Is Nothing Then
                ' The reconciled flag is read from a fresh load of the stored line, not from mSV
                ' as it was at opening, so a reconciliation made meanwhile blocks the save.
                If mSV.IDValue > 0 AndAlso New t_sale_value(mSV.IDValue).f_Checked Then
                    MsgBox("当前销售款项已核对过，如需更改，请先恢复为未对账")
                    Return
                End If
                mop = New Op(op_Code.销售价格, "销售项价格", True, True, "")
                If txtQty.Enabled Then
                    mSV.f_S_Date = dtpDate.Value.Date
                    ' For example, a quantity of -3 gives Ac_IO -1 and S_Qty 3.
                    mSV.f_Ac_IO = CShort(Math.Sign(Qty))
                    mSV.f_S_Qty = CInt(Math.Abs(Qty))
                End If
                mSV.f_S_Price = Price
                mSV.f_S_TaxRate = Rate
                If cboCurrency.SelectedValue IsNot Nothing Then mSV.f_Currency = CInt(cboCurrency.SelectedValue)
                mSV.f_Invoice_Item_Name = txtInvoiceName.Text.Trim
                mSV.f_SV_Remark = txtRemark.Text.Trim
                ' This runs after price, rate and quantity are all set, because the derived tax
                ' and amounts come from them.
                mSV.Recal_Value_By_Price()
                mSV.f_opDate = DC.Get_Db_Now
                ' A new line gets its record date, editor and zero invoiced/paid/unreconciled
                ' state before Insert; a stored line writes only its changed columns.
                If mSV.IDValue <= 0 Then
                    mSV.f_RecDate = mSV.f_opDate
                    mSV.f_Editor = ERP_RALDATEC.theRole.HR_ID
                    mSV.f_Editor_Name = ERP_RALDATEC.theRole.HR_Name
                    mSV.f_S_Invoice = 0
                    mSV.f_Payed = 0
                    mSV.f_Checked = False
                    mSV.Insert(mop)
                Else
                    mSV.Update_DirtyCols(mop)
                End If
                ' After Insert this is the new line's ID.
                mop.OP_Result = mSV.IDValue
            Else
                mop = New Op(op_Code.销售价格, "销售项价格", True, True, "")
                Dim N As Integer = 0
                For Each ID As Long In mList
                    ' Lines not found or already reconciled are skipped and not counted, so N can
                    ' be smaller than the list.
                    Dim SV As New t_sale_value(mop, ID)
                    If SV.IDValue <= 0 OrElse SV.f_Checked Then Continue For
                    SV.f_S_Price = Price
                    SV.f_S_TaxRate = Rate
                    SV.Recal_Value_By_Price()
                    SV.Update_DirtyCols(mop)
                    N += 1
                Next
                mop.OP_Result = N
            End If
            ' Changes are kept only on Commit. On any exception the Op goes to AfterFail and the
            ' dialog stays open for another try.
            mop.Commit()
        Catch ex As Exception
            If mop IsNot Nothing Then Op.AfterFail(mop)
            MsgBox("保存失败：" & ex.Message)
            Return
        End Try
        ' This is reached only after a successful commit; setting DialogResult closes the modal
        ' dialog with OK.
        mSaved_Op = mop
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
