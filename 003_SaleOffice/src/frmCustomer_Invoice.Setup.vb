' Sets up a customer-invoice form in insert or update mode. Every constructor first runs the
' parameterless one, which fills the subject-company list and binds an empty line grid. In update
' mode, Update_Load_Sheet copies a stored invoice into the controls. Load_CII loads the invoice
' lines and, for each line, a table of its sale-value rows, which it stores in hts keyed by that
' line's DataRow; it then binds the outstanding sale values through Bind_SV. Both grids are
' formatted and checked by column captions such as 金额.
Partial Public Class frmCustomer_Invoice
    Inherits System.Windows.Forms.Form

    Public Property CI() As ERP.t_Cu_Invoice
    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

        Dim dtCompany As DataTable = DataControl.DC.GetTable("Select Company_ID,Company_Chinese_Name From Company", True)
        cboInvoiceSubjectCompany.DataSource = dtCompany
        cboInvoiceSubjectCompany.DisplayMember = "Company_Chinese_Name"
        cboInvoiceSubjectCompany.ValueMember = "Company_ID"
        ' The subject company starts on the RALDATEC ID. Update_Load_Sheet later overwrites it
        ' with the stored invoice's company.
        cboInvoiceSubjectCompany.SelectedValue = ERP.ERP_RALDATEC.RALDATEC.ID

        HideCFBase()
        Ini_CII()
    End Sub
    Private Sub Ini_CII()
        ' The filter CII_ID = 0 is used to get the line columns with no rows to load. Currency is
        ' blank and CID is 0 because no Currency join is made here.
        Dim dt As DataTable = DataControl.DC.GetTable("Select CII_ID,CI_ID,PS_ID,Product_ID,Item_ID,IV_ID,Abstract, Invoice_Item_No As 开票编码,Invoice_Item_Name As 货物, Invoice_Item_Spec As 规格型号,Item_Unit As 单位, Qty As 数量,Price As 单价,[Money] As 金额,TaxRate As 税率,Tax As 税额, MoneyPlusTax As 含税金额, '' As 币种,0 As CID,Remark As 备注,'' AS State From CII Where CII_ID = 0", True)
        ' Rows added to the grid later start with State "Insert".
        dt.Columns("State").DefaultValue = "Insert"
        dgvSII.DataSource = dt
        Format_dgvSII()
    End Sub
    Private Sub Format_dgvSII()
        ' The ID, state and currency-key columns stay bound but are hidden from the user.
        DataControl.AA.DV_Hide_Columns(dgvSII, "ps_id,Item_ID,CII_ID,CI_ID,Product_ID,IV_ID,State,CID,Abstract", False)
        DataControl.AA.DV_WriteOnly_Columns(dgvSII, "含税金额,备注")
        DataControl.AA.DV_Format_Columns(dgvSII, "数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Format_Columns(dgvSII, "金额,税额,含税金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Format_Columns(dgvSII, "单价", "###,###,###,###,###,##0.##########")
        DataControl.AA.DV_Format_Columns(dgvSII, "税率", "P0")
    End Sub
    ''' <summary>
    ''' Compares each line's 金额 with the sum of 金额 in its sale-value table from hts. Only a gap
    ''' above 1 is marked, with the tooltip showing that sum. For example, a line of 100 against a
    ''' sum of 98.5 is marked, but against 99.2 it is not.
    ''' </summary>
    Private Sub Format_dgvSII_MarkOut_PriceManulChange()
        Dim RS As New DataGridViewCellStyle(dgvSII.DefaultCellStyle)
        For n As Integer = 0 To dgvSII.RowCount - 1
            Dim dgr As DataGridViewRow = dgvSII.Rows(n)
            Dim Dr As DataRow = dgr.DataBoundItem.Row
            Dim e1 As Decimal = CType(hts(Dr), DataTable).Compute("Sum(金额)", "")
            Dim e2 As Decimal = CDec(Dr("金额"))
            If Math.Abs(e1 - e2) > 1 Then
                dgr.Cells("金额").Style = RS
                dgr.Cells("金额").ToolTipText = e1
                tssERR.Text = "?"
                dgr.Cells("金额").ErrorText = "？"
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs the customer-change handler by hand so that the controls depending on the customer
    ''' match the first customer bound to cboC.
    ''' </summary>
    Sub New(B As ERP.Bu)
        Me.New()
        FM = DataControl.OP_Mode.Insert
        Bu = B
        B.Bind_Combo_Customer(cboC, "")
        cboC_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    Sub New(B As ERP.Bu, Customer_ID As Integer, Optional Cur_CF_ID As Integer = 0)
        Me.New()
        FM = DataControl.OP_Mode.Insert
        ' The date picker is limited using a span of 1000 days.
        DataControl.DC.Confine_Date_Control(dtpDate, New TimeSpan(1000, 0, 0, 0))
        Bu = B
        B.Bind_Combo_Customer(cboC, "")
        Text = "登记 开票给客户 [生产方:" & B.Company.Brief & "." & B.Name & "]"
        cboC_SelectedIndexChanged(Nothing, Nothing)
        ' A customer ID of 0 or less keeps the default customer. cboCF is set only after cboC, and
        ' only when a customer was given.
        If Customer_ID > 0 Then
            cboC.SelectedValue = Customer_ID
            If Cur_CF_ID <> 0 Then
                cboCF.SelectedValue = Cur_CF_ID
            End If
        End If
    End Sub
    Sub New(B As ERP.Bu, xSV As ArrayList)
        Me.New()
        FM = DataControl.OP_Mode.Insert
        Bu = B
        B.Bind_Combo_Customer(cboC, "")
        cboC_SelectedIndexChanged(Nothing, Nothing)
        ' The preselected sale values are stored only after the customer handler has run.
        PreSelectedSV = xSV
    End Sub
    ''' <summary>
    ''' A Long ID picks this overload, while an Integer customer ID picks the (B, Integer) one. The
    ''' mode is first set to Insert by New(B) and then overwritten to Update.
    ''' </summary>
    Sub New(B As ERP.Bu, xCI_ID As Long)
        Me.New(B)
        FM = DataControl.OP_Mode.Update
        CI_ID = xCI_ID
        CI = New ERP.t_Cu_Invoice(CI_ID)
    End Sub
    Private Sub Update_Load_Sheet()
        cboInvoiceSubjectCompany.SelectedValue = CI.f_SubjectCompany_ID
        ' Errors from the company handler are caught with an empty Catch, so loading carries on.
        Try
            cboInvoiceSubjectCompany_SelectedIndexChanged(Nothing, Nothing)
        Catch ex As Exception
        End Try
        ' The cost-centre value is applied after the company handler has run for the chosen
        ' company.
        cboInvoiceSubjectCC.SelectedValue = CI.f_SubjectCC_ID
        ' CF_ID must be set here because Load_CII passes it when fetching the outstanding sale
        ' values.
        CF_ID = CI.f_CF_ID
        cboC.SelectedValue = CI.f_Customer_ID
        cboCF.SelectedValue = CI.f_CF_ID
        ' In update mode the customer and contract stay fixed, so their filters are disabled too.
        cboCF.Enabled = False
        cboC.Enabled = False
        txtCustomerFilter.Enabled = False
        txtCFFilter.Enabled = False
        LoadCFBase(CI.f_CF_ID)
        If CI.f_CFB_ID > 0 Then cboCFBase.SelectedValue = CI.f_CFB_ID
        dtpDate.Value = CI.f_CI_Date
        dtpExpectPayDate.Value = CI.f_Expect_Pay_Date
        txtNo.Text = CI.f_CI_No
        txtRemark.Text = CI.f_CI_Remark
        If CI.f_Invoice_Limit > 0 Then txtMaxInvoiceValue.Text = CI.f_Invoice_Limit
        ' Types 1 to 5 each check one radio button. Any other value leaves the buttons as they
        ' were.
        Select Case CI.f_CI_Type
            Case 1
                rbZeng.Checked = True
            Case 2
                rbNormal.Checked = True
            Case 3
                rbAbroad.Checked = True
            Case 4
                rbFromCustomer.Checked = True
            Case 5
                rbReceipe.Checked = True
        End Select
        Load_CII()
        dgvSII_Tss_Sum()
    End Sub
    Private Sub Load_CII()
        Dim dt As DataTable = DataControl.DC.GetTable("Select CII_ID,CI_ID,PS_ID,Product_ID,Item_ID,IV_ID,Abstract, Invoice_Item_No As 开票编码,Invoice_Item_Name As 货物, Invoice_Item_Spec As 规格型号,Item_Unit As 单位, Qty As 数量,Price As 单价,[Money] As 金额,TaxRate As 税率,Tax As 税额, MoneyPlusTax As 含税金额, Currency.Currency As 币种,CID,Remark As 备注,'' AS State From CII " + DataControl.DC.Join("CII", "Currency", "Currency", "CID") +
   "Where CI_ID=" & CI_ID, True)
        dt.Columns("State").DefaultValue = "Insert"
        dgvSII.DataSource = dt
        For m As Integer = 0 To dt.Rows.Count - 1
            Dim Dr As DataRow = dt.Rows(m)
            Dim CII_ID As Long = Dr("CII_ID")
            ' 税额 is computed as TaxRate times Money. For example, a rate of 0.13 on 100 gives 13.
            Dim dtSII As DataTable = DataControl.DC.GetTable("Select SV_Cii.SV_CII_ID,SV_Cii.SV_ID, Sale_Value.Invoice_Item_No As 开票编码,Sale_Value.Invoice_Item_Name As 货物, " +
    "Sale_Value.Invoice_Item_Spec As 规格型号,SV_Cii.Qty As 数量,SV_Cii.Price As 单价, SV_Cii.[Money] As 金额,SV_Cii.TaxRate As 税率,SV_Cii.TaxRate*SV_Cii.[Money] As 税额, '' As State From SV_Cii Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID Where CII_ID=" & CII_ID, True)
            dtSII.Columns("State").DefaultValue = "Insert"
            hts.Add(Dr, dtSII)
        Next

        Dim dtSV As DataTable = ERP.t_sale_value._Sale_Get_Not_Complete_Invoiced_Edit(Bu.ID, CF_ID, CI_ID)
        Bind_SV(dtSV)
        Format_dgvSII()

    End Sub
    Private Sub Bind_SV(dtSV As DataTable)
        ' NoCellChange is raised while the grid is cleared and rebound and lowered once column
        ' setup is done, so handlers that check it can ignore changes made here.
        NoCellChange = True
        cfgSV.Clear()
        cfgSV.DataSource = dtSV
        C1_Common.CCommon.cfg_Hide_Columns(cfgSV, "IV_ID,Product_ID,Ac_Title_ID,Item_ID,SV_ID,PS_ID,Ac_IO,CID", False)
        C1_Common.CCommon.cfg_AutoSize_Columns(cfgSV, "版本,币种,待开金额,开票,待开数量,单价,税率,包含", 0)
        C1_Common.CCommon.cfg_Format_Columns(cfgSV, "单价,待开金额", "###,###,###,###,###,##0.##########")
        C1_Common.CCommon.cfg_Format_Columns(cfgSV, "待开数量", "###,###,###,###,###,##0.##")
        ' When every row has CID 1, the currency column is hidden. A single row with another CID
        ' keeps it visible.
        Dim Currecny_Rows() As DataRow = dtSV.Select("CID<>1")
        If Currecny_Rows.Length = 0 Then
            C1_Common.CCommon.cfg_Hide_Columns(cfgSV, "币种", False)
        End If
        cfgSV.AllowEditing = True
        C1_Common.CCommon.cfg_WriteOnly_Columns(cfgSV, "包含")
        NoCellChange = False

        ' Custom merging joins cells in the site, project and product-name columns. The product
        ' and item columns merge only where both 项目 and 产品通称 match.
        cfgSV.MergedRanges.Clear()
        cfgSV.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Dim StringList As New List(Of String)({"项目", "产品通称"})
        C1_Common.CCommon.MergeCol(cfgSV, 1, "生产基地", "生产基地")
        C1_Common.CCommon.MergeCol(cfgSV, 1, "项目", "项目")
        C1_Common.CCommon.MergeCol_ByManyCols(cfgSV, 1, StringList, "产品通称")
        C1_Common.CCommon.MergeCol_ByManyCols(cfgSV, 1, StringList, "开票编码")
        C1_Common.CCommon.MergeCol_ByManyCols(cfgSV, 1, StringList, "货物")
        C1_Common.CCommon.MergeCol_ByManyCols(cfgSV, 1, StringList, "规格型号")

        ' When Coexist_NotInvoice_OverInvoice returns true, editing and the context menu are
        ' locked until the adjust button is used.
        If Coexist_NotInvoice_OverInvoice() Then
            MsgBox("存在过量开票未调整的销售项，请先处理。")
            cmSV.Enabled = False
            cfgSV.AllowEditing = False
            btnAdjustOverInvoice.Visible = True
        Else
            cmSV.Enabled = True
            cfgSV.AllowEditing = True
            btnAdjustOverInvoice.Visible = False
        End If

        MarkValueERR()
    End Sub
    ''' <summary>
    ''' Marks a row where 待开数量 times 单价 differs from 待开金额 by at least 0.01. For example, 3 times
    ''' 33.333 gives 99.999, which is not marked against 100 but is marked against 100.5.
    ''' </summary>
    Private Sub MarkValueERR()
        If (cfgSV.Cols.Contains("待开数量") And cfgSV.Cols.Contains("单价") And cfgSV.Cols.Contains("待开金额")) Then
            Dim col_待开金额 As Integer = cfgSV.Cols("待开金额").Index
            ' Starting at Rows.Fixed skips the header rows.
            For n As Integer = cfgSV.Rows.Fixed To cfgSV.Rows.Count - 1
                Dim value As Decimal = cfgSV.Item(n, "待开数量") * cfgSV.Item(n, "单价")
                If Math.Abs(value - cfgSV.Item(n, "待开金额")) >= 0.01 Then
                    cfgSV.SetCellStyle(n, col_待开金额, "ValueErr")
                End If
            Next
        End If
    End Sub
End Class
