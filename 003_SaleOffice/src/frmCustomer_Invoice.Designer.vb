Partial Class frmCustomer_Invoice
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomer_Invoice))
        Me.scInvoice_Main = New System.Windows.Forms.SplitContainer()
        Me.dtpExpectPayDate = New System.Windows.Forms.DateTimePicker()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cboCFBase = New System.Windows.Forms.ComboBox()
        Me.cboCF = New System.Windows.Forms.ComboBox()
        Me.txtCFFilter = New System.Windows.Forms.TextBox()
        Me.txtCustomerFilter = New System.Windows.Forms.TextBox()
        Me.lblCFBase = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboC = New System.Windows.Forms.ComboBox()
        Me.txtRemark = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.scInvoice_Body = New System.Windows.Forms.SplitContainer()
        Me.dgvSII = New System.Windows.Forms.DataGridView()
        Me.cmCII = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmCII_Input_Qty_To_Select_PV = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmCII_Manul_Update_Price = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmCII_Manul_Update_MoneyWithTax = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmDeleteCII = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiTax17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiTax16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiTax13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblContent = New System.Windows.Forms.Label()
        Me.ssInvoice_item = New System.Windows.Forms.StatusStrip()
        Me.ttssSIICount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tssSum = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tssCurrency = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tssTotalNoTax = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tssTax = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tssTotal = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tssERR = New System.Windows.Forms.ToolStripStatusLabel()
        Me.scInvoice_Suppliment = New System.Windows.Forms.SplitContainer()
        Me.cfgSV = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cmSV = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiRegisterByLimit_Combine = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiRegisterByLimit_Rows = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.登记ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.登记所选行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.登记所有行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiRegisterNewRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiRegisterNewRow_Many = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiRegisterNewRow_All = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiLocateSV = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiAddExtraSV = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmAdjustOverInvoice = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ssSV = New System.Windows.Forms.StatusStrip()
        Me.tssSVSum = New System.Windows.Forms.ToolStripStatusLabel()
        Me.cfgSV_CII = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ssSV_CII = New System.Windows.Forms.StatusStrip()
        Me.tssSUM2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtNo = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmSII_PV = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.txtMaxInvoiceValue = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.rbAbroad = New System.Windows.Forms.RadioButton()
        Me.rbZeng = New System.Windows.Forms.RadioButton()
        Me.rbNormal = New System.Windows.Forms.RadioButton()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.rbFromCustomer = New System.Windows.Forms.RadioButton()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cboInvoiceSubjectCompany = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cboInvoiceSubjectCC = New System.Windows.Forms.ComboBox()
        Me.btnAdjustOverInvoice = New System.Windows.Forms.Button()
        Me.rbReceipe = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbValuePriority = New System.Windows.Forms.RadioButton()
        Me.rbPricePriority = New System.Windows.Forms.RadioButton()
        CType(Me.scInvoice_Main, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scInvoice_Main.Panel1.SuspendLayout()
        Me.scInvoice_Main.Panel2.SuspendLayout()
        Me.scInvoice_Main.SuspendLayout()
        CType(Me.scInvoice_Body, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scInvoice_Body.Panel1.SuspendLayout()
        Me.scInvoice_Body.Panel2.SuspendLayout()
        Me.scInvoice_Body.SuspendLayout()
        CType(Me.dgvSII, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmCII.SuspendLayout()
        Me.ssInvoice_item.SuspendLayout()
        CType(Me.scInvoice_Suppliment, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scInvoice_Suppliment.Panel1.SuspendLayout()
        Me.scInvoice_Suppliment.Panel2.SuspendLayout()
        Me.scInvoice_Suppliment.SuspendLayout()
        CType(Me.cfgSV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmSV.SuspendLayout()
        Me.ssSV.SuspendLayout()
        CType(Me.cfgSV_CII, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ssSV_CII.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'scInvoice_Main
        '
        Me.scInvoice_Main.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.scInvoice_Main.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.scInvoice_Main.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scInvoice_Main.IsSplitterFixed = True
        Me.scInvoice_Main.Location = New System.Drawing.Point(12, 38)
        Me.scInvoice_Main.Name = "scInvoice_Main"
        Me.scInvoice_Main.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scInvoice_Main.Panel1
        '
        Me.scInvoice_Main.Panel1.Controls.Add(Me.dtpExpectPayDate)
        Me.scInvoice_Main.Panel1.Controls.Add(Me.Label9)
        Me.scInvoice_Main.Panel1.Controls.Add(Me.cboCFBase)
        Me.scInvoice_Main.Panel1.Controls.Add(Me.cboCF)
        Me.scInvoice_Main.Panel1.Controls.Add(Me.txtCFFilter)
        Me.scInvoice_Main.Panel1.Controls.Add(Me.txtCustomerFilter)
        Me.scInvoice_Main.Panel1.Controls.Add(Me.lblCFBase)
        Me.scInvoice_Main.Panel1.Controls.Add(Me.Label7)
        Me.scInvoice_Main.Panel1.Controls.Add(Me.cboC)
        Me.scInvoice_Main.Panel1.Controls.Add(Me.txtRemark)
        Me.scInvoice_Main.Panel1.Controls.Add(Me.Label6)
        Me.scInvoice_Main.Panel1.Controls.Add(Me.dtpDate)
        Me.scInvoice_Main.Panel1.Controls.Add(Me.Label3)
        Me.scInvoice_Main.Panel1.Controls.Add(Me.Label1)
        '
        'scInvoice_Main.Panel2
        '
        Me.scInvoice_Main.Panel2.Controls.Add(Me.scInvoice_Body)
        Me.scInvoice_Main.Size = New System.Drawing.Size(1326, 647)
        Me.scInvoice_Main.SplitterDistance = 90
        Me.scInvoice_Main.TabIndex = 1
        '
        'dtpExpectPayDate
        '
        Me.dtpExpectPayDate.Location = New System.Drawing.Point(671, 39)
        Me.dtpExpectPayDate.Name = "dtpExpectPayDate"
        Me.dtpExpectPayDate.Size = New System.Drawing.Size(158, 21)
        Me.dtpExpectPayDate.TabIndex = 81
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(605, 44)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 12)
        Me.Label9.TabIndex = 82
        Me.Label9.Text = "应付日期"
        '
        'cboCFBase
        '
        Me.cboCFBase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCFBase.FormattingEnabled = True
        Me.cboCFBase.Location = New System.Drawing.Point(69, 65)
        Me.cboCFBase.Name = "cboCFBase"
        Me.cboCFBase.Size = New System.Drawing.Size(412, 20)
        Me.cboCFBase.TabIndex = 76
        '
        'cboCF
        '
        Me.cboCF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCF.FormattingEnabled = True
        Me.cboCF.Location = New System.Drawing.Point(69, 42)
        Me.cboCF.Name = "cboCF"
        Me.cboCF.Size = New System.Drawing.Size(412, 20)
        Me.cboCF.TabIndex = 76
        '
        'txtCFFilter
        '
        Me.txtCFFilter.Location = New System.Drawing.Point(487, 42)
        Me.txtCFFilter.Name = "txtCFFilter"
        Me.txtCFFilter.Size = New System.Drawing.Size(46, 21)
        Me.txtCFFilter.TabIndex = 80
        Me.txtCFFilter.TabStop = False
        '
        'txtCustomerFilter
        '
        Me.txtCustomerFilter.Location = New System.Drawing.Point(487, 12)
        Me.txtCustomerFilter.Name = "txtCustomerFilter"
        Me.txtCustomerFilter.Size = New System.Drawing.Size(46, 21)
        Me.txtCustomerFilter.TabIndex = 80
        Me.txtCustomerFilter.TabStop = False
        '
        'lblCFBase
        '
        Me.lblCFBase.AutoSize = True
        Me.lblCFBase.Location = New System.Drawing.Point(10, 69)
        Me.lblCFBase.Name = "lblCFBase"
        Me.lblCFBase.Size = New System.Drawing.Size(53, 12)
        Me.lblCFBase.TabIndex = 75
        Me.lblCFBase.Text = "生产基地"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 45)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(59, 12)
        Me.Label7.TabIndex = 75
        Me.Label7.Text = "工厂/机构"
        '
        'cboC
        '
        Me.cboC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboC.FormattingEnabled = True
        Me.cboC.Location = New System.Drawing.Point(69, 13)
        Me.cboC.Name = "cboC"
        Me.cboC.Size = New System.Drawing.Size(412, 20)
        Me.cboC.TabIndex = 74
        '
        'txtRemark
        '
        Me.txtRemark.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRemark.Location = New System.Drawing.Point(1027, 9)
        Me.txtRemark.Multiline = True
        Me.txtRemark.Name = "txtRemark"
        Me.txtRemark.Size = New System.Drawing.Size(291, 72)
        Me.txtRemark.TabIndex = 5
        Me.txtRemark.TabStop = False
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(993, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(29, 12)
        Me.Label6.TabIndex = 72
        Me.Label6.Text = "备注"
        '
        'dtpDate
        '
        Me.dtpDate.Location = New System.Drawing.Point(671, 10)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(158, 21)
        Me.dtpDate.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(605, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 68
        Me.Label3.Text = "开票日期"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 49
        Me.Label1.Text = "集团客户"
        '
        'scInvoice_Body
        '
        Me.scInvoice_Body.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.scInvoice_Body.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scInvoice_Body.Location = New System.Drawing.Point(0, 0)
        Me.scInvoice_Body.Name = "scInvoice_Body"
        Me.scInvoice_Body.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scInvoice_Body.Panel1
        '
        Me.scInvoice_Body.Panel1.Controls.Add(Me.dgvSII)
        Me.scInvoice_Body.Panel1.Controls.Add(Me.lblContent)
        Me.scInvoice_Body.Panel1.Controls.Add(Me.ssInvoice_item)
        '
        'scInvoice_Body.Panel2
        '
        Me.scInvoice_Body.Panel2.Controls.Add(Me.scInvoice_Suppliment)
        Me.scInvoice_Body.Size = New System.Drawing.Size(1326, 553)
        Me.scInvoice_Body.SplitterDistance = 180
        Me.scInvoice_Body.TabIndex = 1
        '
        'dgvSII
        '
        Me.dgvSII.AllowUserToAddRows = False
        Me.dgvSII.AllowUserToDeleteRows = False
        Me.dgvSII.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvSII.BackgroundColor = System.Drawing.Color.White
        Me.dgvSII.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSII.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.dgvSII.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSII.ContextMenuStrip = Me.cmCII
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.Color.Blue
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvSII.DefaultCellStyle = DataGridViewCellStyle12
        Me.dgvSII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvSII.GridColor = System.Drawing.Color.GreenYellow
        Me.dgvSII.Location = New System.Drawing.Point(0, 20)
        Me.dgvSII.Name = "dgvSII"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSII.RowHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.dgvSII.RowTemplate.Height = 23
        Me.dgvSII.Size = New System.Drawing.Size(1322, 126)
        Me.dgvSII.TabIndex = 0
        '
        'cmCII
        '
        Me.cmCII.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmCII_Input_Qty_To_Select_PV, Me.tsmCII_Manul_Update_Price, Me.tsmCII_Manul_Update_MoneyWithTax, Me.tsmDeleteCII, Me.ToolStripSeparator5, Me.tsmiTax17, Me.tsmiTax16, Me.tsmiTax13})
        Me.cmCII.Name = "cmSII"
        Me.cmCII.Size = New System.Drawing.Size(221, 164)
        '
        'tsmCII_Input_Qty_To_Select_PV
        '
        Me.tsmCII_Input_Qty_To_Select_PV.Name = "tsmCII_Input_Qty_To_Select_PV"
        Me.tsmCII_Input_Qty_To_Select_PV.Size = New System.Drawing.Size(220, 22)
        Me.tsmCII_Input_Qty_To_Select_PV.Text = "输入数量，自动匹配销售项"
        '
        'tsmCII_Manul_Update_Price
        '
        Me.tsmCII_Manul_Update_Price.Name = "tsmCII_Manul_Update_Price"
        Me.tsmCII_Manul_Update_Price.Size = New System.Drawing.Size(220, 22)
        Me.tsmCII_Manul_Update_Price.Text = "手动更改单价"
        '
        'tsmCII_Manul_Update_MoneyWithTax
        '
        Me.tsmCII_Manul_Update_MoneyWithTax.Name = "tsmCII_Manul_Update_MoneyWithTax"
        Me.tsmCII_Manul_Update_MoneyWithTax.Size = New System.Drawing.Size(220, 22)
        Me.tsmCII_Manul_Update_MoneyWithTax.Text = "手动更改含税金额"
        '
        'tsmDeleteCII
        '
        Me.tsmDeleteCII.Name = "tsmDeleteCII"
        Me.tsmDeleteCII.Size = New System.Drawing.Size(220, 22)
        Me.tsmDeleteCII.Text = "删除发票行"
        Me.tsmDeleteCII.Visible = False
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(217, 6)
        '
        'tsmiTax17
        '
        Me.tsmiTax17.Name = "tsmiTax17"
        Me.tsmiTax17.Size = New System.Drawing.Size(220, 22)
        Me.tsmiTax17.Text = "修改税率为17%"
        '
        'tsmiTax16
        '
        Me.tsmiTax16.Name = "tsmiTax16"
        Me.tsmiTax16.Size = New System.Drawing.Size(220, 22)
        Me.tsmiTax16.Text = "修改税率为16%"
        '
        'tsmiTax13
        '
        Me.tsmiTax13.Name = "tsmiTax13"
        Me.tsmiTax13.Size = New System.Drawing.Size(220, 22)
        Me.tsmiTax13.Text = "修改税率为13%"
        '
        'lblContent
        '
        Me.lblContent.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblContent.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblContent.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblContent.Location = New System.Drawing.Point(0, 0)
        Me.lblContent.Name = "lblContent"
        Me.lblContent.Size = New System.Drawing.Size(1322, 20)
        Me.lblContent.TabIndex = 103
        Me.lblContent.Text = "发票内容"
        Me.lblContent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ssInvoice_item
        '
        Me.ssInvoice_item.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ttssSIICount, Me.tssSum, Me.tssCurrency, Me.tssTotalNoTax, Me.tssTax, Me.tssTotal, Me.tssERR})
        Me.ssInvoice_item.Location = New System.Drawing.Point(0, 146)
        Me.ssInvoice_item.Name = "ssInvoice_item"
        Me.ssInvoice_item.Size = New System.Drawing.Size(1322, 30)
        Me.ssInvoice_item.SizingGrip = False
        Me.ssInvoice_item.TabIndex = 79
        Me.ssInvoice_item.Text = "StatusStrip1"
        '
        'ttssSIICount
        '
        Me.ttssSIICount.Name = "ttssSIICount"
        Me.ttssSIICount.Size = New System.Drawing.Size(32, 25)
        Me.ttssSIICount.Text = "几笔"
        '
        'tssSum
        '
        Me.tssSum.Name = "tssSum"
        Me.tssSum.Size = New System.Drawing.Size(699, 25)
        Me.tssSum.Spring = True
        Me.tssSum.Text = "计算"
        '
        'tssCurrency
        '
        Me.tssCurrency.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom
        Me.tssCurrency.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedInner
        Me.tssCurrency.Name = "tssCurrency"
        Me.tssCurrency.Size = New System.Drawing.Size(36, 25)
        Me.tssCurrency.Text = "币种"
        '
        'tssTotalNoTax
        '
        Me.tssTotalNoTax.AutoSize = False
        Me.tssTotalNoTax.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.tssTotalNoTax.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.tssTotalNoTax.Name = "tssTotalNoTax"
        Me.tssTotalNoTax.Size = New System.Drawing.Size(180, 25)
        Me.tssTotalNoTax.Text = "金额（不含税）"
        '
        'tssTax
        '
        Me.tssTax.AutoSize = False
        Me.tssTax.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.tssTax.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.tssTax.Name = "tssTax"
        Me.tssTax.Size = New System.Drawing.Size(180, 25)
        Me.tssTax.Text = "税额"
        '
        'tssTotal
        '
        Me.tssTotal.AutoSize = False
        Me.tssTotal.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.tssTotal.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.tssTotal.Name = "tssTotal"
        Me.tssTotal.Size = New System.Drawing.Size(180, 25)
        Me.tssTotal.Text = "金额（含税）"
        '
        'tssERR
        '
        Me.tssERR.Name = "tssERR"
        Me.tssERR.Size = New System.Drawing.Size(0, 25)
        '
        'scInvoice_Suppliment
        '
        Me.scInvoice_Suppliment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scInvoice_Suppliment.Location = New System.Drawing.Point(0, 0)
        Me.scInvoice_Suppliment.Name = "scInvoice_Suppliment"
        '
        'scInvoice_Suppliment.Panel1
        '
        Me.scInvoice_Suppliment.Panel1.Controls.Add(Me.cfgSV)
        Me.scInvoice_Suppliment.Panel1.Controls.Add(Me.Label4)
        Me.scInvoice_Suppliment.Panel1.Controls.Add(Me.ssSV)
        '
        'scInvoice_Suppliment.Panel2
        '
        Me.scInvoice_Suppliment.Panel2.Controls.Add(Me.cfgSV_CII)
        Me.scInvoice_Suppliment.Panel2.Controls.Add(Me.ssSV_CII)
        Me.scInvoice_Suppliment.Panel2.Controls.Add(Me.Label5)
        Me.scInvoice_Suppliment.Size = New System.Drawing.Size(1322, 365)
        Me.scInvoice_Suppliment.SplitterDistance = 892
        Me.scInvoice_Suppliment.TabIndex = 0
        '
        'cfgSV
        '
        Me.cfgSV.AllowFiltering = True
        Me.cfgSV.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.cfgSV.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.None
        Me.cfgSV.AutoClipboard = True
        Me.cfgSV.AutoResize = True
        Me.cfgSV.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.cfgSV.ContextMenuStrip = Me.cmSV
        Me.cfgSV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgSV.ExtendLastCol = True
        Me.cfgSV.Location = New System.Drawing.Point(0, 20)
        Me.cfgSV.Name = "cfgSV"
        Me.cfgSV.Rows.DefaultSize = 20
        Me.cfgSV.Size = New System.Drawing.Size(892, 323)
        Me.cfgSV.StyleInfo = resources.GetString("cfgSV.StyleInfo")
        Me.cfgSV.TabIndex = 105
        Me.cfgSV.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'cmSV
        '
        Me.cmSV.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiRegisterByLimit_Combine, Me.tsmiRegisterByLimit_Rows, Me.ToolStripSeparator4, Me.登记ToolStripMenuItem, Me.登记所选行ToolStripMenuItem, Me.登记所有行ToolStripMenuItem, Me.ToolStripSeparator1, Me.tsmiRegisterNewRow, Me.tsmiRegisterNewRow_Many, Me.tsmiRegisterNewRow_All, Me.ToolStripSeparator2, Me.tsmiLocateSV, Me.ToolStripSeparator3, Me.tsmiAddExtraSV, Me.ToolStripSeparator6, Me.tsmAdjustOverInvoice})
        Me.cmSV.Name = "cmPV"
        Me.cmSV.Size = New System.Drawing.Size(267, 276)
        '
        'tsmiRegisterByLimit_Combine
        '
        Me.tsmiRegisterByLimit_Combine.Name = "tsmiRegisterByLimit_Combine"
        Me.tsmiRegisterByLimit_Combine.Size = New System.Drawing.Size(266, 22)
        Me.tsmiRegisterByLimit_Combine.Text = "按限额选择开票内容（合并）"
        '
        'tsmiRegisterByLimit_Rows
        '
        Me.tsmiRegisterByLimit_Rows.Name = "tsmiRegisterByLimit_Rows"
        Me.tsmiRegisterByLimit_Rows.Size = New System.Drawing.Size(266, 22)
        Me.tsmiRegisterByLimit_Rows.Text = "按限额选择开票内容（独立）"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(263, 6)
        '
        '登记ToolStripMenuItem
        '
        Me.登记ToolStripMenuItem.Name = "登记ToolStripMenuItem"
        Me.登记ToolStripMenuItem.Size = New System.Drawing.Size(266, 22)
        Me.登记ToolStripMenuItem.Text = "登记当前行到发票(合并)"
        '
        '登记所选行ToolStripMenuItem
        '
        Me.登记所选行ToolStripMenuItem.Name = "登记所选行ToolStripMenuItem"
        Me.登记所选行ToolStripMenuItem.Size = New System.Drawing.Size(266, 22)
        Me.登记所选行ToolStripMenuItem.Text = "登记所选多行(合并)"
        '
        '登记所有行ToolStripMenuItem
        '
        Me.登记所有行ToolStripMenuItem.Name = "登记所有行ToolStripMenuItem"
        Me.登记所有行ToolStripMenuItem.Size = New System.Drawing.Size(266, 22)
        Me.登记所有行ToolStripMenuItem.Text = "登记所有行(合并)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(263, 6)
        '
        'tsmiRegisterNewRow
        '
        Me.tsmiRegisterNewRow.Name = "tsmiRegisterNewRow"
        Me.tsmiRegisterNewRow.Size = New System.Drawing.Size(266, 22)
        Me.tsmiRegisterNewRow.Text = "登记当前行到发票(独立)"
        '
        'tsmiRegisterNewRow_Many
        '
        Me.tsmiRegisterNewRow_Many.Name = "tsmiRegisterNewRow_Many"
        Me.tsmiRegisterNewRow_Many.Size = New System.Drawing.Size(266, 22)
        Me.tsmiRegisterNewRow_Many.Text = "登记所选多行(独立)"
        '
        'tsmiRegisterNewRow_All
        '
        Me.tsmiRegisterNewRow_All.Name = "tsmiRegisterNewRow_All"
        Me.tsmiRegisterNewRow_All.Size = New System.Drawing.Size(266, 22)
        Me.tsmiRegisterNewRow_All.Text = "登记所有行(独立)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(263, 6)
        '
        'tsmiLocateSV
        '
        Me.tsmiLocateSV.Name = "tsmiLocateSV"
        Me.tsmiLocateSV.Size = New System.Drawing.Size(266, 22)
        Me.tsmiLocateSV.Text = "在发票中定位"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(263, 6)
        '
        'tsmiAddExtraSV
        '
        Me.tsmiAddExtraSV.Name = "tsmiAddExtraSV"
        Me.tsmiAddExtraSV.Size = New System.Drawing.Size(266, 22)
        Me.tsmiAddExtraSV.Text = "额外增加""未登记发票的销售明细帐"""
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(263, 6)
        '
        'tsmAdjustOverInvoice
        '
        Me.tsmAdjustOverInvoice.Name = "tsmAdjustOverInvoice"
        Me.tsmAdjustOverInvoice.Size = New System.Drawing.Size(266, 22)
        Me.tsmAdjustOverInvoice.Text = "调整过量开票"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(892, 20)
        Me.Label4.TabIndex = 104
        Me.Label4.Text = "未登记发票的销售明细帐"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ssSV
        '
        Me.ssSV.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssSVSum})
        Me.ssSV.Location = New System.Drawing.Point(0, 343)
        Me.ssSV.Name = "ssSV"
        Me.ssSV.Size = New System.Drawing.Size(892, 22)
        Me.ssSV.SizingGrip = False
        Me.ssSV.TabIndex = 82
        Me.ssSV.Text = "StatusStrip2"
        '
        'tssSVSum
        '
        Me.tssSVSum.Name = "tssSVSum"
        Me.tssSVSum.Size = New System.Drawing.Size(877, 17)
        Me.tssSVSum.Spring = True
        Me.tssSVSum.Text = "加和"
        '
        'cfgSV_CII
        '
        Me.cfgSV_CII.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.cfgSV_CII.AutoClipboard = True
        Me.cfgSV_CII.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.cfgSV_CII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgSV_CII.ExtendLastCol = True
        Me.cfgSV_CII.Location = New System.Drawing.Point(0, 20)
        Me.cfgSV_CII.Name = "cfgSV_CII"
        Me.cfgSV_CII.Rows.DefaultSize = 20
        Me.cfgSV_CII.Size = New System.Drawing.Size(426, 323)
        Me.cfgSV_CII.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
        Me.cfgSV_CII.TabIndex = 107
        '
        'ssSV_CII
        '
        Me.ssSV_CII.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssSUM2})
        Me.ssSV_CII.Location = New System.Drawing.Point(0, 343)
        Me.ssSV_CII.Name = "ssSV_CII"
        Me.ssSV_CII.Size = New System.Drawing.Size(426, 22)
        Me.ssSV_CII.SizingGrip = False
        Me.ssSV_CII.TabIndex = 106
        Me.ssSV_CII.Text = "StatusStrip3"
        '
        'tssSUM2
        '
        Me.tssSUM2.Name = "tssSUM2"
        Me.tssSUM2.Size = New System.Drawing.Size(411, 17)
        Me.tssSUM2.Spring = True
        Me.tssSUM2.Text = "加和"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(426, 20)
        Me.Label5.TabIndex = 104
        Me.Label5.Text = "发票当前行对应的销售发生明细帐（待登记）"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtNo
        '
        Me.txtNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNo.Location = New System.Drawing.Point(1175, 8)
        Me.txtNo.Name = "txtNo"
        Me.txtNo.Size = New System.Drawing.Size(158, 21)
        Me.txtNo.TabIndex = 2
        Me.txtNo.TabStop = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(1109, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 70
        Me.Label2.Text = "发票号"
        '
        'cmSII_PV
        '
        Me.cmSII_PV.Name = "cmSII_PV"
        Me.cmSII_PV.Size = New System.Drawing.Size(61, 4)
        '
        'txtMaxInvoiceValue
        '
        Me.txtMaxInvoiceValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtMaxInvoiceValue.Location = New System.Drawing.Point(542, 697)
        Me.txtMaxInvoiceValue.Name = "txtMaxInvoiceValue"
        Me.txtMaxInvoiceValue.Size = New System.Drawing.Size(75, 21)
        Me.txtMaxInvoiceValue.TabIndex = 77
        Me.txtMaxInvoiceValue.TabStop = False
        Me.txtMaxInvoiceValue.Text = "1130000"
        Me.txtMaxInvoiceValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(447, 700)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(89, 12)
        Me.Label8.TabIndex = 78
        Me.Label8.Text = "增值税发票限额"
        '
        'rbAbroad
        '
        Me.rbAbroad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbAbroad.AutoSize = True
        Me.rbAbroad.Location = New System.Drawing.Point(181, 698)
        Me.rbAbroad.Name = "rbAbroad"
        Me.rbAbroad.Size = New System.Drawing.Size(71, 16)
        Me.rbAbroad.TabIndex = 73
        Me.rbAbroad.Text = "海外发票"
        Me.rbAbroad.UseVisualStyleBackColor = True
        '
        'rbZeng
        '
        Me.rbZeng.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbZeng.AutoSize = True
        Me.rbZeng.Checked = True
        Me.rbZeng.Location = New System.Drawing.Point(12, 698)
        Me.rbZeng.Name = "rbZeng"
        Me.rbZeng.Size = New System.Drawing.Size(83, 16)
        Me.rbZeng.TabIndex = 3
        Me.rbZeng.TabStop = True
        Me.rbZeng.Text = "增值税发票"
        Me.rbZeng.UseVisualStyleBackColor = True
        '
        'rbNormal
        '
        Me.rbNormal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbNormal.AutoSize = True
        Me.rbNormal.Location = New System.Drawing.Point(104, 698)
        Me.rbNormal.Name = "rbNormal"
        Me.rbNormal.Size = New System.Drawing.Size(71, 16)
        Me.rbNormal.TabIndex = 4
        Me.rbNormal.Text = "普通发票"
        Me.rbNormal.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(1175, 695)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "保存(&S)"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(1263, 695)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'rbFromCustomer
        '
        Me.rbFromCustomer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbFromCustomer.AutoSize = True
        Me.rbFromCustomer.Location = New System.Drawing.Point(273, 698)
        Me.rbFromCustomer.Name = "rbFromCustomer"
        Me.rbFromCustomer.Size = New System.Drawing.Size(71, 16)
        Me.rbFromCustomer.TabIndex = 73
        Me.rbFromCustomer.Text = "客户罚金"
        Me.rbFromCustomer.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(14, 11)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(41, 12)
        Me.Label10.TabIndex = 79
        Me.Label10.Text = "开票方"
        '
        'cboInvoiceSubjectCompany
        '
        Me.cboInvoiceSubjectCompany.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboInvoiceSubjectCompany.FormattingEnabled = True
        Me.cboInvoiceSubjectCompany.Location = New System.Drawing.Point(83, 8)
        Me.cboInvoiceSubjectCompany.Name = "cboInvoiceSubjectCompany"
        Me.cboInvoiceSubjectCompany.Size = New System.Drawing.Size(412, 20)
        Me.cboInvoiceSubjectCompany.TabIndex = 80
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(501, 11)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(41, 12)
        Me.Label11.TabIndex = 81
        Me.Label11.Text = "事业部"
        '
        'cboInvoiceSubjectCC
        '
        Me.cboInvoiceSubjectCC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboInvoiceSubjectCC.FormattingEnabled = True
        Me.cboInvoiceSubjectCC.Location = New System.Drawing.Point(548, 8)
        Me.cboInvoiceSubjectCC.Name = "cboInvoiceSubjectCC"
        Me.cboInvoiceSubjectCC.Size = New System.Drawing.Size(188, 20)
        Me.cboInvoiceSubjectCC.TabIndex = 82
        '
        'btnAdjustOverInvoice
        '
        Me.btnAdjustOverInvoice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAdjustOverInvoice.Location = New System.Drawing.Point(641, 695)
        Me.btnAdjustOverInvoice.Name = "btnAdjustOverInvoice"
        Me.btnAdjustOverInvoice.Size = New System.Drawing.Size(147, 23)
        Me.btnAdjustOverInvoice.TabIndex = 83
        Me.btnAdjustOverInvoice.Text = "调整过量开票销售"
        Me.btnAdjustOverInvoice.UseVisualStyleBackColor = True
        '
        'rbReceipe
        '
        Me.rbReceipe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbReceipe.AutoSize = True
        Me.rbReceipe.Location = New System.Drawing.Point(364, 698)
        Me.rbReceipe.Name = "rbReceipe"
        Me.rbReceipe.Size = New System.Drawing.Size(47, 16)
        Me.rbReceipe.TabIndex = 84
        Me.rbReceipe.Text = "收据"
        Me.rbReceipe.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.rbValuePriority)
        Me.GroupBox1.Controls.Add(Me.rbPricePriority)
        Me.GroupBox1.Location = New System.Drawing.Point(831, 690)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(194, 37)
        Me.GroupBox1.TabIndex = 85
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "数量*单价<>待开金额"
        '
        'rbValuePriority
        '
        Me.rbValuePriority.AutoSize = True
        Me.rbValuePriority.Checked = True
        Me.rbValuePriority.Location = New System.Drawing.Point(102, 17)
        Me.rbValuePriority.Name = "rbValuePriority"
        Me.rbValuePriority.Size = New System.Drawing.Size(71, 16)
        Me.rbValuePriority.TabIndex = 1
        Me.rbValuePriority.TabStop = True
        Me.rbValuePriority.Text = "锁定金额"
        Me.rbValuePriority.UseVisualStyleBackColor = True
        '
        'rbPricePriority
        '
        Me.rbPricePriority.AutoSize = True
        Me.rbPricePriority.Location = New System.Drawing.Point(25, 17)
        Me.rbPricePriority.Name = "rbPricePriority"
        Me.rbPricePriority.Size = New System.Drawing.Size(71, 16)
        Me.rbPricePriority.TabIndex = 0
        Me.rbPricePriority.Text = "锁定单价"
        Me.rbPricePriority.UseVisualStyleBackColor = True
        '
        'frmCustomer_Invoice
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1350, 730)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.rbReceipe)
        Me.Controls.Add(Me.btnAdjustOverInvoice)
        Me.Controls.Add(Me.cboInvoiceSubjectCC)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.cboInvoiceSubjectCompany)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtMaxInvoiceValue)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.rbFromCustomer)
        Me.Controls.Add(Me.rbAbroad)
        Me.Controls.Add(Me.txtNo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.scInvoice_Main)
        Me.Controls.Add(Me.rbZeng)
        Me.Controls.Add(Me.rbNormal)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCustomer_Invoice"
        Me.Text = "登记 开票给客户"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.scInvoice_Main.Panel1.ResumeLayout(False)
        Me.scInvoice_Main.Panel1.PerformLayout()
        Me.scInvoice_Main.Panel2.ResumeLayout(False)
        CType(Me.scInvoice_Main, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scInvoice_Main.ResumeLayout(False)
        Me.scInvoice_Body.Panel1.ResumeLayout(False)
        Me.scInvoice_Body.Panel1.PerformLayout()
        Me.scInvoice_Body.Panel2.ResumeLayout(False)
        CType(Me.scInvoice_Body, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scInvoice_Body.ResumeLayout(False)
        CType(Me.dgvSII, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmCII.ResumeLayout(False)
        Me.ssInvoice_item.ResumeLayout(False)
        Me.ssInvoice_item.PerformLayout()
        Me.scInvoice_Suppliment.Panel1.ResumeLayout(False)
        Me.scInvoice_Suppliment.Panel1.PerformLayout()
        Me.scInvoice_Suppliment.Panel2.ResumeLayout(False)
        Me.scInvoice_Suppliment.Panel2.PerformLayout()
        CType(Me.scInvoice_Suppliment, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scInvoice_Suppliment.ResumeLayout(False)
        CType(Me.cfgSV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmSV.ResumeLayout(False)
        Me.ssSV.ResumeLayout(False)
        Me.ssSV.PerformLayout()
        CType(Me.cfgSV_CII, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ssSV_CII.ResumeLayout(False)
        Me.ssSV_CII.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
