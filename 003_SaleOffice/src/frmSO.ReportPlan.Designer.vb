Partial Class frmSO
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSO))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(983, 33)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "发票登记"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scInvoice_Detail
        '
        Me.scInvoice_Detail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scInvoice_Detail.Location = New System.Drawing.Point(0, 0)
        Me.scInvoice_Detail.Name = "scInvoice_Detail"
        Me.scInvoice_Detail.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scInvoice_Detail.Panel1
        '
        Me.scInvoice_Detail.Panel1.Controls.Add(Me.dgvCII)
        Me.scInvoice_Detail.Panel1.Controls.Add(Me.Label40)
        '
        'scInvoice_Detail.Panel2
        '
        Me.scInvoice_Detail.Panel2.Controls.Add(Me.scInvoice_Detail2)
        Me.scInvoice_Detail.Size = New System.Drawing.Size(983, 222)
        Me.scInvoice_Detail.SplitterDistance = 70
        Me.scInvoice_Detail.TabIndex = 0
        '
        'dgvCII
        '
        Me.dgvCII.AllowUserToAddRows = False
        Me.dgvCII.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.dgvCII.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvCII.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvCII.BackgroundColor = System.Drawing.Color.White
        Me.dgvCII.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCII.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvCII.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.[AutoSize]
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvCII.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgvCII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvCII.GridColor = System.Drawing.Color.GreenYellow
        Me.dgvCII.Location = New System.Drawing.Point(0, 23)
        Me.dgvCII.Name = "dgvCII"
        Me.dgvCII.ReadOnly = True
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCII.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvCII.RowTemplate.Height = 23
        Me.dgvCII.Size = New System.Drawing.Size(983, 47)
        Me.dgvCII.TabIndex = 7
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label40.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label40.Location = New System.Drawing.Point(0, 0)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(983, 23)
        Me.Label40.TabIndex = 6
        Me.Label40.Text = "发票明细内容"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scInvoice_Detail2
        '
        Me.scInvoice_Detail2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scInvoice_Detail2.Location = New System.Drawing.Point(0, 0)
        Me.scInvoice_Detail2.Name = "scInvoice_Detail2"
        Me.scInvoice_Detail2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scInvoice_Detail2.Panel1
        '
        Me.scInvoice_Detail2.Panel1.Controls.Add(Me.cfgSV_CII)
        Me.scInvoice_Detail2.Panel1.Controls.Add(Me.Label41)
        '
        'scInvoice_Detail2.Panel2
        '
        Me.scInvoice_Detail2.Panel2.Controls.Add(Me.cfgInvoicePay)
        Me.scInvoice_Detail2.Panel2.Controls.Add(Me.Label46)
        Me.scInvoice_Detail2.Size = New System.Drawing.Size(983, 148)
        Me.scInvoice_Detail2.SplitterDistance = 68
        Me.scInvoice_Detail2.TabIndex = 109
        '
        'cfgSV_CII
        '
        Me.cfgSV_CII.AllowEditing = False
        Me.cfgSV_CII.AllowFiltering = True
        Me.cfgSV_CII.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.RestrictCols
        Me.cfgSV_CII.AutoClipboard = True
        Me.cfgSV_CII.AutoResize = True
        Me.cfgSV_CII.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.cfgSV_CII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgSV_CII.ExtendLastCol = True
        Me.cfgSV_CII.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.cfgSV_CII.Location = New System.Drawing.Point(0, 23)
        Me.cfgSV_CII.Name = "cfgSV_CII"
        Me.cfgSV_CII.Rows.DefaultSize = 20
        Me.cfgSV_CII.Size = New System.Drawing.Size(983, 45)
        Me.cfgSV_CII.StyleInfo = resources.GetString("cfgSV_CII.StyleInfo")
        Me.cfgSV_CII.TabIndex = 108
        Me.cfgSV_CII.Tree.Indent = 18
        '
        'Label41
        '
        Me.Label41.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label41.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label41.Location = New System.Drawing.Point(0, 0)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(983, 23)
        Me.Label41.TabIndex = 7
        Me.Label41.Text = "关联销售明细"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cfgInvoicePay
        '
        Me.cfgInvoicePay.AllowEditing = False
        Me.cfgInvoicePay.AllowFiltering = True
        Me.cfgInvoicePay.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.RestrictCols
        Me.cfgInvoicePay.AutoClipboard = True
        Me.cfgInvoicePay.AutoResize = True
        Me.cfgInvoicePay.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.cfgInvoicePay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgInvoicePay.ExtendLastCol = True
        Me.cfgInvoicePay.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.cfgInvoicePay.Location = New System.Drawing.Point(0, 23)
        Me.cfgInvoicePay.Name = "cfgInvoicePay"
        Me.cfgInvoicePay.Rows.DefaultSize = 20
        Me.cfgInvoicePay.Size = New System.Drawing.Size(983, 53)
        Me.cfgInvoicePay.StyleInfo = resources.GetString("cfgInvoicePay.StyleInfo")
        Me.cfgInvoicePay.TabIndex = 110
        Me.cfgInvoicePay.Tree.Indent = 18
        '
        'Label46
        '
        Me.Label46.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label46.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label46.Location = New System.Drawing.Point(0, 0)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(983, 23)
        Me.Label46.TabIndex = 109
        Me.Label46.Text = "实际支付明细"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCustomerPay
        '
        Me.lblCustomerPay.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCustomerPay.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCustomerPay.Location = New System.Drawing.Point(0, 0)
        Me.lblCustomerPay.Name = "lblCustomerPay"
        Me.lblCustomerPay.Size = New System.Drawing.Size(1268, 23)
        Me.lblCustomerPay.TabIndex = 4
        Me.lblCustomerPay.Text = "与客户结算：对帐核销/索赔/开票..."
        Me.lblCustomerPay.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblCustomerPay.Visible = False
        '
        'tpReport
        '
        Me.tpReport.Controls.Add(Me.scReport)
        Me.tpReport.Location = New System.Drawing.Point(4, 22)
        Me.tpReport.Name = "tpReport"
        Me.tpReport.Size = New System.Drawing.Size(1268, 497)
        Me.tpReport.TabIndex = 6
        Me.tpReport.Text = "报表"
        Me.tpReport.UseVisualStyleBackColor = True
        '
        'scReport
        '
        Me.scReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scReport.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scReport.IsSplitterFixed = True
        Me.scReport.Location = New System.Drawing.Point(0, 0)
        Me.scReport.Name = "scReport"
        Me.scReport.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scReport.Panel1
        '
        Me.scReport.Panel1.Controls.Add(Me.btnfgMR_Locate)
        Me.scReport.Panel1.Controls.Add(Me.txtfgMR_Locate)
        Me.scReport.Panel1.Controls.Add(Me.cbShowReportDetail)
        Me.scReport.Panel1.Controls.Add(Me.lblReport)
        '
        'scReport.Panel2
        '
        Me.scReport.Panel2.Controls.Add(Me.scReport_Detail)
        Me.scReport.Size = New System.Drawing.Size(1268, 497)
        Me.scReport.SplitterDistance = 40
        Me.scReport.TabIndex = 0
        '
        'btnfgMR_Locate
        '
        Me.btnfgMR_Locate.Location = New System.Drawing.Point(274, 12)
        Me.btnfgMR_Locate.Name = "btnfgMR_Locate"
        Me.btnfgMR_Locate.Size = New System.Drawing.Size(60, 23)
        Me.btnfgMR_Locate.TabIndex = 44
        Me.btnfgMR_Locate.Text = "定位"
        Me.btnfgMR_Locate.UseVisualStyleBackColor = True
        '
        'txtfgMR_Locate
        '
        Me.txtfgMR_Locate.Location = New System.Drawing.Point(148, 12)
        Me.txtfgMR_Locate.Name = "txtfgMR_Locate"
        Me.txtfgMR_Locate.Size = New System.Drawing.Size(120, 21)
        Me.txtfgMR_Locate.TabIndex = 43
        '
        'cbShowReportDetail
        '
        Me.cbShowReportDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbShowReportDetail.AutoSize = True
        Me.cbShowReportDetail.Checked = True
        Me.cbShowReportDetail.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShowReportDetail.Location = New System.Drawing.Point(1140, 16)
        Me.cbShowReportDetail.Name = "cbShowReportDetail"
        Me.cbShowReportDetail.Size = New System.Drawing.Size(120, 16)
        Me.cbShowReportDetail.TabIndex = 1
        Me.cbShowReportDetail.Text = "显示数据明细构成"
        Me.cbShowReportDetail.UseVisualStyleBackColor = True
        '
        'lblReport
        '
        Me.lblReport.AutoSize = True
        Me.lblReport.Location = New System.Drawing.Point(8, 16)
        Me.lblReport.Name = "lblReport"
        Me.lblReport.Size = New System.Drawing.Size(53, 12)
        Me.lblReport.TabIndex = 0
        Me.lblReport.Text = "统计报表"
        '
        'scReport_Detail
        '
        Me.scReport_Detail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scReport_Detail.Location = New System.Drawing.Point(0, 0)
        Me.scReport_Detail.Name = "scReport_Detail"
        '
        'scReport_Detail.Panel1
        '
        Me.scReport_Detail.Panel1.Controls.Add(Me.fgMR)
        '
        'scReport_Detail.Panel2
        '
        Me.scReport_Detail.Panel2.Controls.Add(Me.dgvRDetail)
        Me.scReport_Detail.Panel2.Controls.Add(Me.Label15)
        Me.scReport_Detail.Size = New System.Drawing.Size(1268, 453)
        Me.scReport_Detail.SplitterDistance = 980
        Me.scReport_Detail.TabIndex = 2
        '
        'fgMR
        '
        Me.fgMR.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgMR.AllowEditing = False
        Me.fgMR.AllowFiltering = True
        Me.fgMR.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.RestrictCols
        Me.fgMR.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.fgMR.AutoClipboard = True
        Me.fgMR.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgMR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgMR.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgMR.Location = New System.Drawing.Point(0, 0)
        Me.fgMR.Name = "fgMR"
        Me.fgMR.Rows.DefaultSize = 20
        Me.fgMR.Rows.Fixed = 3
        Me.fgMR.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.DelayedScroll
        Me.fgMR.Size = New System.Drawing.Size(980, 453)
        Me.fgMR.StyleInfo = resources.GetString("fgMR.StyleInfo")
        Me.fgMR.TabIndex = 1
        Me.fgMR.Tree.Indent = 18
        '
        'dgvRDetail
        '
        Me.dgvRDetail.AllowUserToAddRows = False
        Me.dgvRDetail.AllowUserToDeleteRows = False
        Me.dgvRDetail.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvRDetail.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvRDetail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.[AutoSize]
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvRDetail.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgvRDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvRDetail.Location = New System.Drawing.Point(0, 20)
        Me.dgvRDetail.Name = "dgvRDetail"
        Me.dgvRDetail.ReadOnly = True
        Me.dgvRDetail.RowTemplate.Height = 23
        Me.dgvRDetail.Size = New System.Drawing.Size(284, 433)
        Me.dgvRDetail.TabIndex = 0
        '
        'Label15
        '
        Me.Label15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label15.Location = New System.Drawing.Point(0, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(284, 20)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "数据明细构成"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tpSOPlan
        '
        Me.tpSOPlan.Controls.Add(Me.fgSOPlan)
        Me.tpSOPlan.Location = New System.Drawing.Point(4, 22)
        Me.tpSOPlan.Name = "tpSOPlan"
        Me.tpSOPlan.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSOPlan.Size = New System.Drawing.Size(1268, 497)
        Me.tpSOPlan.TabIndex = 14
        Me.tpSOPlan.Text = "公司要货计划"
        Me.tpSOPlan.UseVisualStyleBackColor = True
        '
        'fgSOPlan
        '
        Me.fgSOPlan.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.fgSOPlan.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgSOPlan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgSOPlan.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgSOPlan.Location = New System.Drawing.Point(3, 3)
        Me.fgSOPlan.Name = "fgSOPlan"
        Me.fgSOPlan.Rows.DefaultSize = 20
        Me.fgSOPlan.Size = New System.Drawing.Size(1262, 491)
        Me.fgSOPlan.StyleInfo = resources.GetString("fgSOPlan.StyleInfo")
        Me.fgSOPlan.TabIndex = 0
        Me.fgSOPlan.Tree.Indent = 18
        '
        'tpCustomerNeed
        '
        Me.tpCustomerNeed.Location = New System.Drawing.Point(4, 22)
        Me.tpCustomerNeed.Name = "tpCustomerNeed"
        Me.tpCustomerNeed.Size = New System.Drawing.Size(1268, 497)
        Me.tpCustomerNeed.TabIndex = 15
        Me.tpCustomerNeed.Text = "客户日需求计划"
        Me.tpCustomerNeed.UseVisualStyleBackColor = True
        '
        'tpInvTooMuch
        '
        Me.tpInvTooMuch.Controls.Add(Me.C1SplitContainer1)
        Me.tpInvTooMuch.Location = New System.Drawing.Point(4, 22)
        Me.tpInvTooMuch.Name = "tpInvTooMuch"
        Me.tpInvTooMuch.Padding = New System.Windows.Forms.Padding(3)
        Me.tpInvTooMuch.Size = New System.Drawing.Size(1268, 497)
        Me.tpInvTooMuch.TabIndex = 16
        Me.tpInvTooMuch.Text = "库存超标报表"
        Me.tpInvTooMuch.UseVisualStyleBackColor = True
        '
        'C1SplitContainer1
        '
        Me.C1SplitContainer1.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.C1SplitContainer1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.C1SplitContainer1.CollapsingCueColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.C1SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1SplitContainer1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.C1SplitContainer1.Location = New System.Drawing.Point(3, 3)
        Me.C1SplitContainer1.Name = "C1SplitContainer1"
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel1)
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel2)
        Me.C1SplitContainer1.Size = New System.Drawing.Size(1262, 491)
        Me.C1SplitContainer1.TabIndex = 0
        '
        'C1SplitterPanel1
        '
        Me.C1SplitterPanel1.Controls.Add(Me.btnInvMTQuery)
        Me.C1SplitterPanel1.Controls.Add(Me.txtInvMTQuery)
        Me.C1SplitterPanel1.Controls.Add(Me.lblInvMTTitle)
        Me.C1SplitterPanel1.Height = 80
        Me.C1SplitterPanel1.KeepRelativeSize = False
        Me.C1SplitterPanel1.Location = New System.Drawing.Point(0, 0)
        Me.C1SplitterPanel1.Name = "C1SplitterPanel1"
        Me.C1SplitterPanel1.Resizable = False
        Me.C1SplitterPanel1.Size = New System.Drawing.Size(1262, 80)
        Me.C1SplitterPanel1.SizeRatio = 10.267R
        Me.C1SplitterPanel1.TabIndex = 0
        Me.C1SplitterPanel1.Width = 1262
        '
        'btnInvMTQuery
        '
        Me.btnInvMTQuery.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInvMTQuery.Location = New System.Drawing.Point(1175, 13)
        Me.btnInvMTQuery.Name = "btnInvMTQuery"
        Me.btnInvMTQuery.Size = New System.Drawing.Size(60, 23)
        Me.btnInvMTQuery.TabIndex = 47
        Me.btnInvMTQuery.Text = "定位"
        Me.btnInvMTQuery.UseVisualStyleBackColor = True
        '
        'txtInvMTQuery
        '
        Me.txtInvMTQuery.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInvMTQuery.Location = New System.Drawing.Point(943, 13)
        Me.txtInvMTQuery.Name = "txtInvMTQuery"
        Me.txtInvMTQuery.Size = New System.Drawing.Size(226, 21)
        Me.txtInvMTQuery.TabIndex = 46
        '
        'lblInvMTTitle
        '
        Me.lblInvMTTitle.AutoSize = True
        Me.lblInvMTTitle.Location = New System.Drawing.Point(11, 18)
        Me.lblInvMTTitle.Name = "lblInvMTTitle"
        Me.lblInvMTTitle.Size = New System.Drawing.Size(77, 12)
        Me.lblInvMTTitle.TabIndex = 45
        Me.lblInvMTTitle.Text = "库存超出报表"
        '
        'C1SplitterPanel2
        '
        Me.C1SplitterPanel2.Controls.Add(Me.fgInvTM)
        Me.C1SplitterPanel2.Height = 410
        Me.C1SplitterPanel2.Location = New System.Drawing.Point(0, 81)
        Me.C1SplitterPanel2.Name = "C1SplitterPanel2"
        Me.C1SplitterPanel2.Size = New System.Drawing.Size(1262, 410)
        Me.C1SplitterPanel2.TabIndex = 1
        Me.C1SplitterPanel2.Width = 1262
        '
        'fgInvTM
        '
        Me.fgInvTM.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgInvTM.AllowEditing = False
        Me.fgInvTM.AllowFiltering = True
        Me.fgInvTM.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.RestrictCols
        Me.fgInvTM.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.fgInvTM.AutoClipboard = True
        Me.fgInvTM.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgInvTM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgInvTM.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgInvTM.Location = New System.Drawing.Point(0, 0)
        Me.fgInvTM.Name = "fgInvTM"
        Me.fgInvTM.Rows.DefaultSize = 20
        Me.fgInvTM.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.DelayedScroll
        Me.fgInvTM.Size = New System.Drawing.Size(1262, 410)
        Me.fgInvTM.StyleInfo = resources.GetString("fgInvTM.StyleInfo")
        Me.fgInvTM.TabIndex = 2
        Me.fgInvTM.Tree.Indent = 18
        Me.fgInvTM.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
        '
        'img16
        '
        Me.img16.ImageStream = CType(resources.GetObject("img16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.img16.TransparentColor = System.Drawing.Color.Transparent
        Me.img16.Images.SetKeyName(0, "Apple_0_16.ico")
        Me.img16.Images.SetKeyName(1, "watermelon_16.ico")
        Me.img16.Images.SetKeyName(2, "Banana_16.ico")
        Me.img16.Images.SetKeyName(3, "Bell_Pepper_16.ico")
        Me.img16.Images.SetKeyName(4, "broccoli_16.ico")
        Me.img16.Images.SetKeyName(5, "Orange_16.ico")
        Me.img16.Images.SetKeyName(6, "Eggplant_16.ico")
        Me.img16.Images.SetKeyName(7, "grapes_16.ico")
        Me.img16.Images.SetKeyName(8, "lettuce_16.ico")
        Me.img16.Images.SetKeyName(9, "Onion_16.ico")
        Me.img16.Images.SetKeyName(10, "papaya_16.ico")
        Me.img16.Images.SetKeyName(11, "pear_16.ico")
        Me.img16.Images.SetKeyName(12, "BlueBerries_16.ico")
        Me.img16.Images.SetKeyName(13, "Apple_2_16.ico")
        Me.img16.Images.SetKeyName(14, "Bell_Pepper_32.ico")
        Me.img16.Images.SetKeyName(15, "blueberries_32.ico")
        Me.img16.Images.SetKeyName(16, "Apple_1_16.ico")
        Me.img16.Images.SetKeyName(17, "pumpkin_16.ico")
        Me.img16.Images.SetKeyName(18, "radish_16.ico")
        Me.img16.Images.SetKeyName(19, "sugar_snap_16.ico")
        Me.img16.Images.SetKeyName(20, "tomato_16.ico")
        Me.img16.Images.SetKeyName(21, "Apple_3_16.ico")
        Me.img16.Images.SetKeyName(22, "zuccini_16.ico")
        Me.img16.Images.SetKeyName(23, "MSN Blue.ico")
        Me.img16.Images.SetKeyName(24, "treble clef.ico")
        Me.img16.Images.SetKeyName(25, "World Cup.ico")
        Me.img16.Images.SetKeyName(26, "Tank1.ico")
        Me.img16.Images.SetKeyName(27, "Truck1.ico")
        Me.img16.Images.SetKeyName(28, "Truck2.ico")
        '
        'RibbonGroup29
        '
        Me.RibbonGroup29.Items.Add(Me.rbUpdateLot_Source_LotID)
        Me.RibbonGroup29.Name = "RibbonGroup29"
        Me.RibbonGroup29.Text = "批次"
        '
        'rbUpdateLot_Source_LotID
        '
        Me.rbUpdateLot_Source_LotID.LargeImage = CType(resources.GetObject("rbUpdateLot_Source_LotID.LargeImage"), System.Drawing.Image)
        Me.rbUpdateLot_Source_LotID.Name = "rbUpdateLot_Source_LotID"
        Me.rbUpdateLot_Source_LotID.SmallImage = CType(resources.GetObject("rbUpdateLot_Source_LotID.SmallImage"), System.Drawing.Image)
        Me.rbUpdateLot_Source_LotID.Text = "批次溯源"
        '
        'frmSO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1276, 730)
        Me.Controls.Add(Me.cdtSO)
        Me.Controls.Add(Me.C1RibbonMain)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.tssStatusBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSO"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "驻外办公室仓储管理"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.C1RibbonMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tssStatusBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.cdtSO.ResumeLayout(False)
        Me.tpAc.ResumeLayout(False)
        Me.scAc.Panel1.ResumeLayout(False)
        Me.scAc.Panel1.PerformLayout()
        Me.scAc.Panel2.ResumeLayout(False)
        CType(Me.scAc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scAc.ResumeLayout(False)
        CType(Me.fgAc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpNGAc.ResumeLayout(False)
        Me.scAcNG.Panel1.ResumeLayout(False)
        Me.scAcNG.Panel1.PerformLayout()
        Me.scAcNG.Panel2.ResumeLayout(False)
        CType(Me.scAcNG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scAcNG.ResumeLayout(False)
        CType(Me.fgAcNG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpInv.ResumeLayout(False)
        Me.scInv.Panel1.ResumeLayout(False)
        Me.scInv.Panel2.ResumeLayout(False)
        CType(Me.scInv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scInv.ResumeLayout(False)
        CType(Me.fgInv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Inv.ResumeLayout(False)
        Me.Panel_Inv.PerformLayout()
        CType(Me.dgvLot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpPro.ResumeLayout(False)
        Me.scMyPros.Panel1.ResumeLayout(False)
        Me.scMyPros.Panel2.ResumeLayout(False)
        Me.scMyPros.Panel2.PerformLayout()
        CType(Me.scMyPros, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scMyPros.ResumeLayout(False)
        CType(Me.fgPros, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Pros.ResumeLayout(False)
        Me.Panel_Pros.PerformLayout()
        Me.tpCustomerTakeTemplate.ResumeLayout(False)
        Me.scOutTemplate.Panel1.ResumeLayout(False)
        Me.scOutTemplate.Panel2.ResumeLayout(False)
        CType(Me.scOutTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scOutTemplate.ResumeLayout(False)
        CType(Me.dgvSheetTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvTemplateItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpDelivery.ResumeLayout(False)
        Me.scDelivery.Panel1.ResumeLayout(False)
        Me.scDelivery.Panel1.PerformLayout()
        Me.scDelivery.Panel2.ResumeLayout(False)
        CType(Me.scDelivery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDelivery.ResumeLayout(False)
        Me.scDelivery2.Panel1.ResumeLayout(False)
        Me.scDelivery2.Panel2.ResumeLayout(False)
        CType(Me.scDelivery2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDelivery2.ResumeLayout(False)
        CType(Me.dgvDelivery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDelivery_Out_In.Panel1.ResumeLayout(False)
        Me.scDelivery_Out_In.Panel2.ResumeLayout(False)
        CType(Me.scDelivery_Out_In, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDelivery_Out_In.ResumeLayout(False)
        CType(Me.cfgDeliveryReceive, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpOnWay.ResumeLayout(False)
        CType(Me.fgOnWay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmfgOnWay.ResumeLayout(False)
        CType(Me.dgvInDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_OnWay.ResumeLayout(False)
        Me.Panel_OnWay.PerformLayout()
        Me.tpCheckSHB.ResumeLayout(False)
        CType(Me.cdCheckSHB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cdCheckSHB.ResumeLayout(False)
        Me.tpCheckBySum.ResumeLayout(False)
        Me.scCheckSumWithSHB.Panel1.ResumeLayout(False)
        Me.scCheckSumWithSHB.Panel2.ResumeLayout(False)
        CType(Me.scCheckSumWithSHB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scCheckSumWithSHB.ResumeLayout(False)
        CType(Me.fgCheckSumSHB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_CheckSHB_Sum2.ResumeLayout(False)
        Me.Panel_CheckSHB_Sum2.PerformLayout()
        CType(Me.fgCheckSumSO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_CheckSHB_Sum3.ResumeLayout(False)
        Me.Panel_CheckSHB_Sum3.PerformLayout()
        Me.Panel_CheckSHB_Sum1.ResumeLayout(False)
        Me.Panel_CheckSHB_Sum1.PerformLayout()
        Me.tpCheckByDelivery.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgvCheckDelivery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.dgvCD_Out, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvCD_In, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_CheckByDeliveryTop.ResumeLayout(False)
        Me.Panel_CheckByDeliveryTop.PerformLayout()
        Me.tpNullDelivery.ResumeLayout(False)
        CType(Me.dgvNullDelivery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.tpDeliveryWrongDate.ResumeLayout(False)
        Me.scDeliveryDoneDateErr.Panel1.ResumeLayout(False)
        Me.scDeliveryDoneDateErr.Panel1.PerformLayout()
        Me.scDeliveryDoneDateErr.Panel2.ResumeLayout(False)
        CType(Me.scDeliveryDoneDateErr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDeliveryDoneDateErr.ResumeLayout(False)
        CType(Me.dgvDeliveryDoneDateErr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpCheckReturnToFactory.ResumeLayout(False)
        CType(Me.dgvReturnToFactory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.tpFastOut.ResumeLayout(False)
        CType(Me.fgFastOut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmFastOut.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.tpChart.ResumeLayout(False)
        Me.scChart.Panel1.ResumeLayout(False)
        Me.scChart.Panel2.ResumeLayout(False)
        CType(Me.scChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scChart.ResumeLayout(False)
        CType(Me.ctUse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpCheckCustomer.ResumeLayout(False)
        Me.scSale_Whole.Panel1.ResumeLayout(False)
        Me.scSale_Whole.Panel2.ResumeLayout(False)
        CType(Me.scSale_Whole, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scSale_Whole.ResumeLayout(False)
        CType(Me.dgvCur_CF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tcCustomer.ResumeLayout(False)
        Me.tpSalePrice.ResumeLayout(False)
        Me.scSalePrice.Panel1.ResumeLayout(False)
        Me.scSalePrice.Panel1.PerformLayout()
        Me.scSalePrice.Panel2.ResumeLayout(False)
        CType(Me.scSalePrice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scSalePrice.ResumeLayout(False)
        CType(Me.cfgCP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpSale.ResumeLayout(False)
        Me.tpSale.PerformLayout()
        CType(Me.cfgSale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpCheck.ResumeLayout(False)
        Me.scCheckSale.Panel1.ResumeLayout(False)
        Me.scCheckSale.Panel1.PerformLayout()
        Me.scCheckSale.Panel2.ResumeLayout(False)
        CType(Me.scCheckSale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scCheckSale.ResumeLayout(False)
        Me.scChcekSale_Exe.Panel1.ResumeLayout(False)
        Me.scChcekSale_Exe.Panel2.ResumeLayout(False)
        CType(Me.scChcekSale_Exe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scChcekSale_Exe.ResumeLayout(False)
        CType(Me.cfgChecked, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cfgNotCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpInvoice.ResumeLayout(False)
        Me.scInvoices.Panel1.ResumeLayout(False)
        Me.scInvoices.Panel1.PerformLayout()
        Me.scInvoices.Panel2.ResumeLayout(False)
        CType(Me.scInvoices, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scInvoices.ResumeLayout(False)
        CType(Me.cfgInvoice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scInvoice_Detail.Panel1.ResumeLayout(False)
        Me.scInvoice_Detail.Panel2.ResumeLayout(False)
        CType(Me.scInvoice_Detail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scInvoice_Detail.ResumeLayout(False)
        CType(Me.dgvCII, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scInvoice_Detail2.Panel1.ResumeLayout(False)
        Me.scInvoice_Detail2.Panel2.ResumeLayout(False)
        CType(Me.scInvoice_Detail2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scInvoice_Detail2.ResumeLayout(False)
        CType(Me.cfgSV_CII, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cfgInvoicePay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpReport.ResumeLayout(False)
        Me.scReport.Panel1.ResumeLayout(False)
        Me.scReport.Panel1.PerformLayout()
        Me.scReport.Panel2.ResumeLayout(False)
        CType(Me.scReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scReport.ResumeLayout(False)
        Me.scReport_Detail.Panel1.ResumeLayout(False)
        Me.scReport_Detail.Panel2.ResumeLayout(False)
        CType(Me.scReport_Detail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scReport_Detail.ResumeLayout(False)
        CType(Me.fgMR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvRDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpSOPlan.ResumeLayout(False)
        CType(Me.fgSOPlan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpInvTooMuch.ResumeLayout(False)
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitContainer1.ResumeLayout(False)
        Me.C1SplitterPanel1.ResumeLayout(False)
        Me.C1SplitterPanel1.PerformLayout()
        Me.C1SplitterPanel2.ResumeLayout(False)
        CType(Me.fgInvTM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
