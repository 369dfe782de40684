' Links an existing customer payment to the sale-value records it settles. The constructor that
' takes a payment ID loads the payment, shows and locks its header fields, and fills two grids:
' dgvSV lists the business unit's unsettled sale values, and dgvSVP lists the links already saved
' for this payment. Ticking 支付 in dgvSV adds or removes a link row in dgvSVP. Each link row
' carries a State value ("" when loaded, "Insert" when new, "Update" after an amount edit). Save
' sends the payment, the link table and Deleted to t_Cu_pay.op_Associate_Pay_And_SV.
Imports ERP_RALDATEC
Imports DataControl

Public Class frmCU_SVP
    Dim B As Bu
    Dim tcp As t_Cu_pay
    ''' <summary>
    ''' Holds the SVP_ID values of loaded link rows that the user removed from dgvSVP; it is passed
    ''' to the save call together with the remaining rows.
    ''' </summary>
    Public Deleted As New ArrayList
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        cboCurrency.DataSource = DC.GetTable("Select * from Currency", True)
        cboCurrency.DisplayMember = "Currency"
        cboCurrency.ValueMember = "CID"
    End Sub
    ''' <summary>
    ''' Me.New must run first so cboCurrency is bound before its SelectedValue is set. B must be
    ''' assigned before cboC is filled, because the customer change handler uses B.
    ''' </summary>
    Public Sub New(ByVal CP_ID As Long)
        Me.New()
        tcp = New t_Cu_pay(CP_ID)
        B = RALDATEC.GetBu(tcp.f_Bu_ID)
        B.Bind_Combo_Customer(cboC, "")
        dtpS_date.Value = tcp.f_Pay_Date
        cboC.SelectedValue = tcp.f_Customer_ID
        ' Called directly so cboCF is filled with the chosen customer's facilities before its
        ' SelectedValue is assigned on the next line.
        cboC_SelectedIndexChanged(Nothing, Nothing)
        cboCF.SelectedValue = tcp.f_CF_ID
        cboCurrency.SelectedValue = tcp.f_Currency
        txtValue.Text = tcp.f_Pay_Money
        txtRemark.Text = tcp.f_Remark
        ' Customer, facility, currency and date are locked, but amount and remark stay editable.
        cboC.Enabled = False
        cboCF.Enabled = False
        cboCurrency.Enabled = False
        dtpS_date.Enabled = False
        Dim SV As DataTable = t_sale_value._Sale_Get_Not_Complete_Payed_Edit(B.ID, CP_ID)
        dgvSV.DataSource = SV
        AA.DV_Hide_Columns(Me.dgvSV, "IV_ID,Product_ID,Ac_Title_ID,Item_ID,SV_ID,PS_ID,Ac_IO,CID,币种", False)
        AA.DV_Autosize_Columns(Me.dgvSV, "版本,币种,金额,未付金额,开票,单价,支付", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
        AA.DV_Format_Columns(Me.dgvSV, "金额,未开金额,单价", "###,###,###,###,###,##0.##")
        dgvSV.ReadOnly = False
        AA.DV_WriteOnly_Columns(Me.dgvSV, "支付")
        Dim SVP As DataTable = DC.GetTable("Select SVP_ID,SV_Pay.SV_ID, (Case When Sale_Value.PS_ID is null then dbo.get_title(Ac_title_ID) else dbo.PS_Get_PartNo_V(Sale_Value.PS_ID) end) As 货物, [Money] As 金额,'' As State From SV_Pay Inner Join Sale_Value On Sale_Value.SV_ID=SV_Pay.SV_ID Where CP_ID=" & CP_ID, True)
        ' The default is set only after the query has filled the table. Loaded rows therefore keep
        ' the '' State from the SQL, while rows later made with NewRow start as "Insert".
        SVP.Columns("State").DefaultValue = "Insert"
        dgvSVP.DataSource = SVP
        AA.DV_Hide_Columns(Me.dgvSVP, "SVP_ID,State", False)
        AA.DV_Format_Columns(Me.dgvSVP, "金额", "###,###,###,###,###,##0.##")
        AA.DV_WriteOnly_Columns(Me.dgvSVP, "金额")
    End Sub

    Private Sub cboC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboC.SelectedIndexChanged
        Try
            ' Non-numeric selections, such as an empty selection, are skipped. Errors while
            ' binding facilities are swallowed.
            If IsNumeric(cboC.SelectedValue) = False Then
                Exit Sub
            End If
            Dim C As Integer = cboC.SelectedValue
            B.Bind_Combo_Customer_Facility(cboCF, cboC.SelectedValue, "")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dgvSV_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSV.CellContentClick
        ' Commits a checkbox click at once, so CellValueChanged fires without the user leaving the
        ' cell.
        Me.dgvSV.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub dgvSV_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvSV.CellValidating
        ' Cancels an edit of 支付 when the row's currency CID differs from the payment's currency,
        ' so mixed-currency links cannot be made.
        If Me.dgvSV.Columns(e.ColumnIndex).Name = "支付" AndAlso dgvSV.Rows(e.RowIndex).Cells("CID").Value <> tcp.f_Currency Then
            MsgBox("目前尚且不能处理不同的币种的转换，如真有这样的需要，请联系信息部。")
            e.Cancel = True
        End If
    End Sub

    Private Sub dgvSV_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSV.CellValueChanged
        If Me.dgvSV.Columns(e.ColumnIndex).HeaderText = "支付" Then
            Dim IsCheck As Boolean = dgvSV.Rows(e.RowIndex).Cells("支付").Value
            Dim SV As New ArrayList
            SV.Add(dgvSV.Rows(e.RowIndex).DataBoundItem.Row)
            If IsCheck = True Then
                AddSV(SV)
            Else
                RemoveSV(SV)
            End If
        End If
    End Sub
    ''' <summary>
    ''' For each row, appends a link row whose 金额 starts at the row's full unpaid amount (未付金额). The
    ''' total is then refreshed.
    ''' </summary>
    Private Sub AddSV(ByVal SV As ArrayList)
        For i = 0 To SV.Count - 1
            Dim R As DataRow = SV(i)
            Dim SV_ID As Long = R("SV_ID")
            Dim Left As Decimal = R("未付金额")
            Dim ATID As Ac_Title_SV = R("Ac_Title_ID")
            Dim PSID As Integer = DC.Isnull(R("Ps_ID"), 0)
            Dim PID As Integer = DC.Isnull(R("Product_ID"), 0)
            Dim IV_ID As Integer = DC.Isnull(R("IV_ID"), 0)
            Dim Item_ID As Integer = DC.Isnull(R("Item_ID"), 0)
            Dim SVP As DataTable = dgvSVP.DataSource
            Dim Have As Integer = 0
            Dim FR As DataRow = Nothing
            If Have Then
                With FR
                    .Item("金额") += Left
                End With
            Else
                Dim NR As DataRow = SVP.NewRow
                NR("SV_ID") = SV_ID
                ' These account titles show the enum name as the goods label. Other titles look up
                ' a part number by PS_ID, which is 0 when PS_ID is null.
                If ATID = Ac_Title_SV.模具费 Or ATID = Ac_Title_SV.其它扣款 Or ATID = Ac_Title_SV.其它收款 Or ATID = Ac_Title_SV.销售初始化 Or ATID = Ac_Title_SV.质量罚金 Then
                    NR("货物") = System.Enum.GetName(GetType(Ac_Title_SV), ATID)
                Else
                    NR("货物") = DC.GetRow("Select dbo.PS_Get_PartNo_V(" & PSID & ") As P", Nothing)("P")
                End If
                NR("金额") = Left
                SVP.Rows.Add(NR)
            End If
        Next
        Sum_SVP()
    End Sub
    ''' <summary>
    ''' Removes the first link row whose SV_ID matches. If that row is not "Insert" (it was loaded
    ''' or updated), its SVP_ID goes into Deleted. The Exit For is needed because the loop bound is
    ''' fixed while removal shifts the rows.
    ''' </summary>
    Private Sub RemoveSV(ByVal SV As ArrayList)
        For i = 0 To SV.Count - 1
            Dim SV_ID As Long = SV(i)("SV_ID")
            Dim SVP As DataTable = dgvSVP.DataSource
            For j = 0 To SVP.Rows.Count - 1
                If SVP.Rows(j)("SV_ID") = SV_ID Then
                    If Not SVP.Rows(j)("State") = "Insert" Then Deleted.Add(SVP.Rows(j)("SVP_ID"))
                    SVP.Rows.Remove(SVP.Rows(j))
                    Exit For
                End If
            Next
        Next
        Sum_SVP()
    End Sub
    Private Sub Sum_SVP()
        ' An empty grid shows 0 directly.
        If dgvSVP.Rows.Count = 0 Then
            tssSum.Text = "合计： 0"
            Exit Sub
        End If
        Dim SVP As DataTable = dgvSVP.DataSource
        tssSum.Text = "合计: " & SVP.Compute("Sum(金额)", "1=1")
    End Sub
    ''' <summary>
    ''' A null sum counts as 0. For example, a payment of 1000 with links of 600 and 300 sums to
    ''' 900, so the prompt appears. OK is set only when the save call returns something.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The prompt appears only when the sum differs from the payment. The links are then saved
        ' (t_Cu_pay.op_Associate_Pay_And_SV) and the form returns OK.
        If (CDec(DC.Isnull(CType(dgvSVP.DataSource, DataTable).Compute("Sum(金额)", "1=1"), 0)) = tcp.f_Pay_Money OrElse MsgBox("客户支付金额与关联的销售款不相同，忽略此问题吗？", MsgBoxStyle.YesNo) <> MsgBoxResult.No) AndAlso t_Cu_pay.op_Associate_Pay_And_SV(tcp, dgvSVP.DataSource, Deleted) IsNot Nothing Then Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub dgvSVP_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSVP.CellValueChanged
        If Me.dgvSVP.Columns(e.ColumnIndex).HeaderText = "金额" Then
            ' Only loaded rows (State "") become "Update". Rows that are already "Insert" stay
            ' "Insert".
            If Me.dgvSVP.Rows(e.RowIndex).Cells("State").Value = "" Then
                Me.dgvSVP.Rows(e.RowIndex).Cells("State").Value = "Update"
            End If
        End If
    End Sub
End Class
