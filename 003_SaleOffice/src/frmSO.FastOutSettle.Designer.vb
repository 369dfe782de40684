Partial Class frmSO
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSO))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvCD_Out.TabIndex = 2
        Me.Label26.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label26.Location = New System.Drawing.Point(0, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(842, 20)
        Me.Label26.TabIndex = 1
        Me.Label26.Text = "公司发货数据"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.dgvCD_In.AllowUserToAddRows = False
        Me.dgvCD_In.AllowUserToDeleteRows = False
        Me.dgvCD_In.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCD_In.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvCD_In.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvCD_In.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvCD_In.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvCD_In.Location = New System.Drawing.Point(0, 20)
        Me.dgvCD_In.Name = "dgvCD_In"
        Me.dgvCD_In.ReadOnly = True
        Me.dgvCD_In.RowTemplate.Height = 23
        Me.dgvCD_In.Size = New System.Drawing.Size(842, 235)
        Me.dgvCD_In.TabIndex = 3
        Me.Label25.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label25.Location = New System.Drawing.Point(0, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(842, 20)
        Me.Label25.TabIndex = 2
        Me.Label25.Text = "收货数据"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Panel_CheckByDeliveryTop.Controls.Add(Me.btnCheckOutDelivery)
        Me.Panel_CheckByDeliveryTop.Controls.Add(Me.btnCheckDelivery)
        Me.Panel_CheckByDeliveryTop.Controls.Add(Me.Label23)
        Me.Panel_CheckByDeliveryTop.Controls.Add(Me.cboCheckDeliveryDate)
        Me.Panel_CheckByDeliveryTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_CheckByDeliveryTop.Location = New System.Drawing.Point(0, 0)
        Me.Panel_CheckByDeliveryTop.Name = "Panel_CheckByDeliveryTop"
        Me.Panel_CheckByDeliveryTop.Size = New System.Drawing.Size(1266, 30)
        Me.Panel_CheckByDeliveryTop.TabIndex = 0
        Me.btnCheckOutDelivery.Location = New System.Drawing.Point(266, 3)
        Me.btnCheckOutDelivery.Name = "btnCheckOutDelivery"
        Me.btnCheckOutDelivery.Size = New System.Drawing.Size(136, 23)
        Me.btnCheckOutDelivery.TabIndex = 33
        Me.btnCheckOutDelivery.Text = "检索不一致发货"
        Me.btnCheckOutDelivery.UseVisualStyleBackColor = True
        Me.btnCheckDelivery.Location = New System.Drawing.Point(185, 3)
        Me.btnCheckDelivery.Name = "btnCheckDelivery"
        Me.btnCheckDelivery.Size = New System.Drawing.Size(75, 23)
        Me.btnCheckDelivery.TabIndex = 32
        Me.btnCheckDelivery.Text = "查询"
        Me.btnCheckDelivery.UseVisualStyleBackColor = True
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(9, 7)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(29, 12)
        Me.Label23.TabIndex = 31
        Me.Label23.Text = "日期"
        Me.cboCheckDeliveryDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCheckDeliveryDate.FormattingEnabled = True
        Me.cboCheckDeliveryDate.Items.AddRange(New Object() {"今日", "本周", "本月", "上月", "上上月", "本年", "去年", "前年", "前年以前", "今年+去年"})
        Me.cboCheckDeliveryDate.Location = New System.Drawing.Point(41, 4)
        Me.cboCheckDeliveryDate.Name = "cboCheckDeliveryDate"
        Me.cboCheckDeliveryDate.Size = New System.Drawing.Size(138, 20)
        Me.cboCheckDeliveryDate.TabIndex = 30
        Me.tpNullDelivery.Controls.Add(Me.dgvNullDelivery)
        Me.tpNullDelivery.Controls.Add(Me.Panel3)
        Me.tpNullDelivery.Location = New System.Drawing.Point(1, 25)
        Me.tpNullDelivery.Name = "tpNullDelivery"
        Me.tpNullDelivery.Size = New System.Drawing.Size(1266, 471)
        Me.tpNullDelivery.TabIndex = 2
        Me.tpNullDelivery.Text = "凭空收货"
        Me.dgvNullDelivery.AllowUserToAddRows = False
        Me.dgvNullDelivery.AllowUserToDeleteRows = False
        Me.dgvNullDelivery.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvNullDelivery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvNullDelivery.Location = New System.Drawing.Point(0, 30)
        Me.dgvNullDelivery.Name = "dgvNullDelivery"
        Me.dgvNullDelivery.ReadOnly = True
        Me.dgvNullDelivery.RowTemplate.Height = 23
        Me.dgvNullDelivery.Size = New System.Drawing.Size(1266, 441)
        Me.dgvNullDelivery.TabIndex = 1
        Me.Panel3.Controls.Add(Me.btnAcIn_Without_Real_Delivery)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1266, 30)
        Me.Panel3.TabIndex = 0
        Me.btnAcIn_Without_Real_Delivery.Location = New System.Drawing.Point(7, 3)
        Me.btnAcIn_Without_Real_Delivery.Name = "btnAcIn_Without_Real_Delivery"
        Me.btnAcIn_Without_Real_Delivery.Size = New System.Drawing.Size(240, 23)
        Me.btnAcIn_Without_Real_Delivery.TabIndex = 0
        Me.btnAcIn_Without_Real_Delivery.Text = "检索没有发货单的收货记录"
        Me.btnAcIn_Without_Real_Delivery.UseVisualStyleBackColor = True
        Me.tpDeliveryWrongDate.Controls.Add(Me.scDeliveryDoneDateErr)
        Me.tpDeliveryWrongDate.Location = New System.Drawing.Point(1, 25)
        Me.tpDeliveryWrongDate.Name = "tpDeliveryWrongDate"
        Me.tpDeliveryWrongDate.Size = New System.Drawing.Size(1266, 471)
        Me.tpDeliveryWrongDate.TabIndex = 3
        Me.tpDeliveryWrongDate.Text = "收货日期早于发货日期"
        Me.scDeliveryDoneDateErr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDeliveryDoneDateErr.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scDeliveryDoneDateErr.IsSplitterFixed = True
        Me.scDeliveryDoneDateErr.Location = New System.Drawing.Point(0, 0)
        Me.scDeliveryDoneDateErr.Name = "scDeliveryDoneDateErr"
        Me.scDeliveryDoneDateErr.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scDeliveryDoneDateErr.Panel1
        '
        Me.scDeliveryDoneDateErr.Panel1.Controls.Add(Me.btnQueryDeliveryDoneDateErr)
        Me.scDeliveryDoneDateErr.Panel1.Controls.Add(Me.Label30)
        '
        'scDeliveryDoneDateErr.Panel2
        '
        Me.scDeliveryDoneDateErr.Panel2.Controls.Add(Me.dgvDeliveryDoneDateErr)
        Me.scDeliveryDoneDateErr.Size = New System.Drawing.Size(1266, 471)
        Me.scDeliveryDoneDateErr.SplitterDistance = 42
        Me.scDeliveryDoneDateErr.TabIndex = 0
        Me.btnQueryDeliveryDoneDateErr.Location = New System.Drawing.Point(385, 9)
        Me.btnQueryDeliveryDoneDateErr.Name = "btnQueryDeliveryDoneDateErr"
        Me.btnQueryDeliveryDoneDateErr.Size = New System.Drawing.Size(240, 23)
        Me.btnQueryDeliveryDoneDateErr.TabIndex = 1
        Me.btnQueryDeliveryDoneDateErr.Text = "检索日期有误的收货记录"
        Me.btnQueryDeliveryDoneDateErr.UseVisualStyleBackColor = True
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(7, 14)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(353, 12)
        Me.Label30.TabIndex = 0
        Me.Label30.Text = "若收货日期早于发货的日期，并且跨月的早，将导致在途计算错误"
        Me.dgvDeliveryDoneDateErr.AllowUserToAddRows = False
        Me.dgvDeliveryDoneDateErr.AllowUserToDeleteRows = False
        Me.dgvDeliveryDoneDateErr.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDeliveryDoneDateErr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvDeliveryDoneDateErr.Location = New System.Drawing.Point(0, 0)
        Me.dgvDeliveryDoneDateErr.Name = "dgvDeliveryDoneDateErr"
        Me.dgvDeliveryDoneDateErr.ReadOnly = True
        Me.dgvDeliveryDoneDateErr.RowTemplate.Height = 23
        Me.dgvDeliveryDoneDateErr.Size = New System.Drawing.Size(1266, 425)
        Me.dgvDeliveryDoneDateErr.TabIndex = 2
        Me.tpCheckReturnToFactory.Controls.Add(Me.dgvReturnToFactory)
        Me.tpCheckReturnToFactory.Controls.Add(Me.Panel8)
        Me.tpCheckReturnToFactory.Location = New System.Drawing.Point(1, 25)
        Me.tpCheckReturnToFactory.Name = "tpCheckReturnToFactory"
        Me.tpCheckReturnToFactory.Size = New System.Drawing.Size(1266, 471)
        Me.tpCheckReturnToFactory.TabIndex = 4
        Me.tpCheckReturnToFactory.Text = "退回工厂记录"
        Me.dgvReturnToFactory.AllowUserToAddRows = False
        Me.dgvReturnToFactory.AllowUserToDeleteRows = False
        Me.dgvReturnToFactory.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.dgvReturnToFactory.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvReturnToFactory.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvReturnToFactory.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvReturnToFactory.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgvReturnToFactory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvReturnToFactory.Location = New System.Drawing.Point(0, 40)
        Me.dgvReturnToFactory.Name = "dgvReturnToFactory"
        Me.dgvReturnToFactory.ReadOnly = True
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvReturnToFactory.RowHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvReturnToFactory.RowTemplate.Height = 23
        Me.dgvReturnToFactory.Size = New System.Drawing.Size(1266, 431)
        Me.dgvReturnToFactory.TabIndex = 19
        Me.Panel8.Controls.Add(Me.cboReFilter)
        Me.Panel8.Controls.Add(Me.Label44)
        Me.Panel8.Controls.Add(Me.Label45)
        Me.Panel8.Controls.Add(Me.dtpReEnd)
        Me.Panel8.Controls.Add(Me.dtpReStart)
        Me.Panel8.Controls.Add(Me.btnQueryReturnToFactory)
        Me.Panel8.Controls.Add(Me.Label47)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(1266, 40)
        Me.Panel8.TabIndex = 18
        Me.cboReFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboReFilter.FormattingEnabled = True
        Me.cboReFilter.Location = New System.Drawing.Point(954, 8)
        Me.cboReFilter.Name = "cboReFilter"
        Me.cboReFilter.Size = New System.Drawing.Size(173, 20)
        Me.cboReFilter.TabIndex = 20
        Me.Label44.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(907, 11)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(41, 12)
        Me.Label44.TabIndex = 19
        Me.Label44.Text = "关键字"
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(17, 13)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(53, 12)
        Me.Label45.TabIndex = 0
        Me.Label45.Text = "日期范围"
        Me.dtpReEnd.Location = New System.Drawing.Point(231, 8)
        Me.dtpReEnd.Name = "dtpReEnd"
        Me.dtpReEnd.Size = New System.Drawing.Size(126, 21)
        Me.dtpReEnd.TabIndex = 13
        Me.dtpReStart.Location = New System.Drawing.Point(76, 8)
        Me.dtpReStart.Name = "dtpReStart"
        Me.dtpReStart.Size = New System.Drawing.Size(126, 21)
        Me.dtpReStart.TabIndex = 12
        Me.btnQueryReturnToFactory.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQueryReturnToFactory.Location = New System.Drawing.Point(1134, 8)
        Me.btnQueryReturnToFactory.Name = "btnQueryReturnToFactory"
        Me.btnQueryReturnToFactory.Size = New System.Drawing.Size(101, 23)
        Me.btnQueryReturnToFactory.TabIndex = 14
        Me.btnQueryReturnToFactory.Text = "加载日记帐"
        Me.btnQueryReturnToFactory.UseVisualStyleBackColor = True
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(208, 13)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(17, 12)
        Me.Label47.TabIndex = 11
        Me.Label47.Text = "到"
        Me.tpFastOut.Controls.Add(Me.fgFastOut)
        Me.tpFastOut.Controls.Add(Me.Panel2)
        Me.tpFastOut.Location = New System.Drawing.Point(4, 22)
        Me.tpFastOut.Name = "tpFastOut"
        Me.tpFastOut.Padding = New System.Windows.Forms.Padding(3)
        Me.tpFastOut.Size = New System.Drawing.Size(1268, 497)
        Me.tpFastOut.TabIndex = 13
        Me.tpFastOut.Text = "便捷出库"
        Me.tpFastOut.UseVisualStyleBackColor = True
        Me.fgFastOut.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgFastOut.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgFastOut.AutoClipboard = True
        Me.fgFastOut.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgFastOut.ContextMenuStrip = Me.cmFastOut
        Me.fgFastOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgFastOut.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgFastOut.Location = New System.Drawing.Point(3, 33)
        Me.fgFastOut.Name = "fgFastOut"
        Me.fgFastOut.Rows.DefaultSize = 20
        Me.fgFastOut.ShowCellLabels = True
        Me.fgFastOut.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Both
        Me.fgFastOut.Size = New System.Drawing.Size(1262, 461)
        Me.fgFastOut.StyleInfo = resources.GetString("fgFastOut.StyleInfo")
        Me.fgFastOut.TabIndex = 5
        Me.fgFastOut.Tree.Indent = 18
        Me.cmFastOut.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.cmFastOut.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmFO_Show_CurrentRow_AC, Me.tsmFO_HideCurrentCol, Me.tsmFO_Hide_NO_AC, Me.tsmFO_Show_All})
        Me.cmFastOut.Name = "cmFastOut"
        Me.cmFastOut.Size = New System.Drawing.Size(261, 156)
        Me.tsmFO_Show_CurrentRow_AC.Image = CType(resources.GetObject("tsmFO_Show_CurrentRow_AC.Image"), System.Drawing.Image)
        Me.tsmFO_Show_CurrentRow_AC.Name = "tsmFO_Show_CurrentRow_AC"
        Me.tsmFO_Show_CurrentRow_AC.Size = New System.Drawing.Size(260, 38)
        Me.tsmFO_Show_CurrentRow_AC.Text = "仅显示当前行有出入库的日期列"
        Me.tsmFO_HideCurrentCol.Image = CType(resources.GetObject("tsmFO_HideCurrentCol.Image"), System.Drawing.Image)
        Me.tsmFO_HideCurrentCol.Name = "tsmFO_HideCurrentCol"
        Me.tsmFO_HideCurrentCol.Size = New System.Drawing.Size(260, 38)
        Me.tsmFO_HideCurrentCol.Text = "隐藏当前日期列"
        Me.tsmFO_Hide_NO_AC.Name = "tsmFO_Hide_NO_AC"
        Me.tsmFO_Hide_NO_AC.Size = New System.Drawing.Size(260, 38)
        Me.tsmFO_Hide_NO_AC.Text = "仅显示有出入库的日期列"
        Me.tsmFO_Show_All.Name = "tsmFO_Show_All"
        Me.tsmFO_Show_All.Size = New System.Drawing.Size(260, 38)
        Me.tsmFO_Show_All.Text = "全部显示"
        Me.Panel2.Controls.Add(Me.cboFastOut_CF_Base)
        Me.Panel2.Controls.Add(Me.btnfgFastOut_Locate)
        Me.Panel2.Controls.Add(Me.txtfgFastOut_Locate)
        Me.Panel2.Controls.Add(Me.cboOutTitle)
        Me.Panel2.Controls.Add(Me.Label34)
        Me.Panel2.Controls.Add(Me.cboOutProgram)
        Me.Panel2.Controls.Add(Me.Label31)
        Me.Panel2.Controls.Add(Me.Label32)
        Me.Panel2.Controls.Add(Me.dtpOutSD)
        Me.Panel2.Controls.Add(Me.dtpOutED)
        Me.Panel2.Controls.Add(Me.cboOutCF)
        Me.Panel2.Controls.Add(Me.Label33)
        Me.Panel2.Controls.Add(Me.btnQueryOut)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1262, 30)
        Me.Panel2.TabIndex = 4
        Me.cboFastOut_CF_Base.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFastOut_CF_Base.FormattingEnabled = True
        Me.cboFastOut_CF_Base.Location = New System.Drawing.Point(275, 6)
        Me.cboFastOut_CF_Base.Name = "cboFastOut_CF_Base"
        Me.cboFastOut_CF_Base.Size = New System.Drawing.Size(75, 20)
        Me.cboFastOut_CF_Base.TabIndex = 174
        Me.btnfgFastOut_Locate.Location = New System.Drawing.Point(1205, 5)
        Me.btnfgFastOut_Locate.Name = "btnfgFastOut_Locate"
        Me.btnfgFastOut_Locate.Size = New System.Drawing.Size(54, 23)
        Me.btnfgFastOut_Locate.TabIndex = 42
        Me.btnfgFastOut_Locate.Text = "定位"
        Me.btnfgFastOut_Locate.UseVisualStyleBackColor = True
        Me.txtfgFastOut_Locate.Location = New System.Drawing.Point(1127, 5)
        Me.txtfgFastOut_Locate.Name = "txtfgFastOut_Locate"
        Me.txtfgFastOut_Locate.Size = New System.Drawing.Size(72, 21)
        Me.txtfgFastOut_Locate.TabIndex = 41
        Me.cboOutTitle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOutTitle.FormattingEnabled = True
        Me.cboOutTitle.Location = New System.Drawing.Point(891, 6)
        Me.cboOutTitle.Name = "cboOutTitle"
        Me.cboOutTitle.Size = New System.Drawing.Size(115, 20)
        Me.cboOutTitle.TabIndex = 40
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(832, 9)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(53, 12)
        Me.Label34.TabIndex = 39
        Me.Label34.Text = "出库类型"
        Me.cboOutProgram.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOutProgram.FormattingEnabled = True
        Me.cboOutProgram.Location = New System.Drawing.Point(394, 7)
        Me.cboOutProgram.Name = "cboOutProgram"
        Me.cboOutProgram.Size = New System.Drawing.Size(132, 20)
        Me.cboOutProgram.TabIndex = 38
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(364, 9)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(29, 12)
        Me.Label31.TabIndex = 37
        Me.Label31.Text = "项目"
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(537, 9)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(29, 12)
        Me.Label32.TabIndex = 36
        Me.Label32.Text = "起止"
        Me.dtpOutSD.Location = New System.Drawing.Point(572, 4)
        Me.dtpOutSD.Name = "dtpOutSD"
        Me.dtpOutSD.Size = New System.Drawing.Size(112, 21)
        Me.dtpOutSD.TabIndex = 35
        Me.dtpOutED.Location = New System.Drawing.Point(698, 5)
        Me.dtpOutED.Name = "dtpOutED"
        Me.dtpOutED.Size = New System.Drawing.Size(112, 21)
        Me.dtpOutED.TabIndex = 35
        Me.cboOutCF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOutCF.FormattingEnabled = True
        Me.cboOutCF.Location = New System.Drawing.Point(64, 7)
        Me.cboOutCF.Name = "cboOutCF"
        Me.cboOutCF.Size = New System.Drawing.Size(205, 20)
        Me.cboOutCF.TabIndex = 34
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(5, 9)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(53, 12)
        Me.Label33.TabIndex = 33
        Me.Label33.Text = "客户工厂"
        Me.btnQueryOut.Location = New System.Drawing.Point(1031, 4)
        Me.btnQueryOut.Name = "btnQueryOut"
        Me.btnQueryOut.Size = New System.Drawing.Size(74, 23)
        Me.btnQueryOut.TabIndex = 0
        Me.btnQueryOut.Text = "检索"
        Me.btnQueryOut.UseVisualStyleBackColor = True
        Me.tpChart.Controls.Add(Me.scChart)
        Me.tpChart.Location = New System.Drawing.Point(4, 22)
        Me.tpChart.Name = "tpChart"
        Me.tpChart.Size = New System.Drawing.Size(1268, 497)
        Me.tpChart.TabIndex = 7
        Me.tpChart.Text = "用量趋势"
        Me.tpChart.UseVisualStyleBackColor = True
        Me.scChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scChart.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scChart.IsSplitterFixed = True
        Me.scChart.Location = New System.Drawing.Point(0, 0)
        Me.scChart.Name = "scChart"
        Me.scChart.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scChart.Panel1
        '
        Me.scChart.Panel1.Controls.Add(Me.btnWeekUseChart)
        '
        'scChart.Panel2
        '
        Me.scChart.Panel2.Controls.Add(Me.ctUse)
        Me.scChart.Size = New System.Drawing.Size(1268, 497)
        Me.scChart.SplitterDistance = 41
        Me.scChart.TabIndex = 0
        Me.btnWeekUseChart.Location = New System.Drawing.Point(8, 8)
        Me.btnWeekUseChart.Name = "btnWeekUseChart"
        Me.btnWeekUseChart.Size = New System.Drawing.Size(208, 23)
        Me.btnWeekUseChart.TabIndex = 0
        Me.btnWeekUseChart.Text = "产品每周用量查询"
        Me.btnWeekUseChart.UseVisualStyleBackColor = True
        ChartArea1.Name = "ChartArea1"
        Me.ctUse.ChartAreas.Add(ChartArea1)
        Me.ctUse.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.Name = "Legend1"
        Me.ctUse.Legends.Add(Legend1)
        Me.ctUse.Location = New System.Drawing.Point(0, 0)
        Me.ctUse.Name = "ctUse"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Me.ctUse.Series.Add(Series1)
        Me.ctUse.Size = New System.Drawing.Size(1268, 452)
        Me.ctUse.TabIndex = 0
        Me.ctUse.Text = "产品每周使用量"
        Me.tpCheckCustomer.Controls.Add(Me.scSale_Whole)
        Me.tpCheckCustomer.Controls.Add(Me.lblCustomerPay)
        Me.tpCheckCustomer.Location = New System.Drawing.Point(4, 22)
        Me.tpCheckCustomer.Name = "tpCheckCustomer"
        Me.tpCheckCustomer.Size = New System.Drawing.Size(1268, 497)
        Me.tpCheckCustomer.TabIndex = 8
        Me.tpCheckCustomer.Text = "客户结算"
        Me.tpCheckCustomer.UseVisualStyleBackColor = True
        Me.scSale_Whole.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scSale_Whole.Location = New System.Drawing.Point(0, 23)
        Me.scSale_Whole.Name = "scSale_Whole"
        '
        'scSale_Whole.Panel1
        '
        Me.scSale_Whole.Panel1.Controls.Add(Me.dgvCur_CF)
        Me.scSale_Whole.Panel1.Controls.Add(Me.Label13)
        '
        'scSale_Whole.Panel2
        '
        Me.scSale_Whole.Panel2.Controls.Add(Me.tcCustomer)
        Me.scSale_Whole.Size = New System.Drawing.Size(1268, 474)
        Me.scSale_Whole.SplitterDistance = 273
        Me.scSale_Whole.TabIndex = 5
        Me.dgvCur_CF.AllowUserToAddRows = False
        Me.dgvCur_CF.AllowUserToDeleteRows = False
        Me.dgvCur_CF.AllowUserToOrderColumns = True
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.dgvCur_CF.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle6
        Me.dgvCur_CF.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvCur_CF.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvCur_CF.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.dgvCur_CF.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCur_CF.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvCur_CF.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCur_CF.DefaultCellStyle = DataGridViewCellStyle8
        Me.dgvCur_CF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvCur_CF.Location = New System.Drawing.Point(0, 23)
        Me.dgvCur_CF.Name = "dgvCur_CF"
        Me.dgvCur_CF.ReadOnly = True
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCur_CF.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.dgvCur_CF.RowTemplate.Height = 23
        Me.dgvCur_CF.Size = New System.Drawing.Size(273, 451)
        Me.dgvCur_CF.TabIndex = 9
        Me.Label13.BackColor = System.Drawing.Color.Navy
        Me.Label13.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(0, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(273, 23)
        Me.Label13.TabIndex = 5
        Me.Label13.Text = "客户工厂"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label13.Visible = False
        Me.tcCustomer.Controls.Add(Me.tpSalePrice)
        Me.tcCustomer.Controls.Add(Me.tpSale)
        Me.tcCustomer.Controls.Add(Me.tpCheck)
        Me.tcCustomer.Controls.Add(Me.tpInvoice)
        Me.tcCustomer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcCustomer.Location = New System.Drawing.Point(0, 0)
        Me.tcCustomer.Name = "tcCustomer"
        Me.tcCustomer.SelectedIndex = 0
        Me.tcCustomer.Size = New System.Drawing.Size(991, 474)
        Me.tcCustomer.TabIndex = 3
        Me.tpSalePrice.Controls.Add(Me.scSalePrice)
        Me.tpSalePrice.Location = New System.Drawing.Point(4, 22)
        Me.tpSalePrice.Name = "tpSalePrice"
        Me.tpSalePrice.Size = New System.Drawing.Size(983, 448)
        Me.tpSalePrice.TabIndex = 2
        Me.tpSalePrice.Text = "销售合同(定价)"
        Me.tpSalePrice.UseVisualStyleBackColor = True
        Me.scSalePrice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scSalePrice.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scSalePrice.IsSplitterFixed = True
        Me.scSalePrice.Location = New System.Drawing.Point(0, 0)
        Me.scSalePrice.Name = "scSalePrice"
        Me.scSalePrice.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scSalePrice.Panel1
        '
        Me.scSalePrice.Panel1.Controls.Add(Me.txtPriceFilter)
        Me.scSalePrice.Panel1.Controls.Add(Me.btnQueryPrice)
        '
        'scSalePrice.Panel2
        '
        Me.scSalePrice.Panel2.Controls.Add(Me.cfgCP)
        Me.scSalePrice.Size = New System.Drawing.Size(983, 448)
        Me.scSalePrice.SplitterDistance = 30
        Me.scSalePrice.TabIndex = 0
        Me.txtPriceFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPriceFilter.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtPriceFilter.Location = New System.Drawing.Point(527, 4)
        Me.txtPriceFilter.Name = "txtPriceFilter"
        Me.txtPriceFilter.Size = New System.Drawing.Size(371, 21)
        Me.txtPriceFilter.TabIndex = 24
        Me.btnQueryPrice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQueryPrice.Location = New System.Drawing.Point(904, 3)
        Me.btnQueryPrice.Name = "btnQueryPrice"
        Me.btnQueryPrice.Size = New System.Drawing.Size(75, 23)
        Me.btnQueryPrice.TabIndex = 23
        Me.btnQueryPrice.Text = "查询"
        Me.btnQueryPrice.UseVisualStyleBackColor = True
        Me.cfgCP.AllowEditing = False
        Me.cfgCP.AllowFiltering = True
        Me.cfgCP.AutoClipboard = True
        Me.cfgCP.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.cfgCP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgCP.Location = New System.Drawing.Point(0, 0)
        Me.cfgCP.Name = "cfgCP"
        Me.cfgCP.Rows.DefaultSize = 20
        Me.cfgCP.Size = New System.Drawing.Size(983, 414)
        Me.cfgCP.TabIndex = 11
        Me.cfgCP.Tree.Indent = 18
        Me.tpSale.Controls.Add(Me.btnQuery_Sale_Union)
        Me.tpSale.Controls.Add(Me.cfgSale)
        Me.tpSale.Controls.Add(Me.btnQuery_Sale)
        Me.tpSale.Controls.Add(Me.cboQuery_Sale_Date)
        Me.tpSale.Controls.Add(Me.Label37)
        Me.tpSale.Controls.Add(Me.cboSale_Filter)
        Me.tpSale.Controls.Add(Me.Label38)
        Me.tpSale.Controls.Add(Me.Label11)
        Me.tpSale.Location = New System.Drawing.Point(4, 22)
        Me.tpSale.Name = "tpSale"
        Me.tpSale.Size = New System.Drawing.Size(983, 447)
        Me.tpSale.TabIndex = 3
        Me.tpSale.Text = "销售款发生项"
        Me.tpSale.UseVisualStyleBackColor = True
        Me.btnQuery_Sale_Union.Location = New System.Drawing.Point(672, 3)
        Me.btnQuery_Sale_Union.Name = "btnQuery_Sale_Union"
        Me.btnQuery_Sale_Union.Size = New System.Drawing.Size(100, 23)
        Me.btnQuery_Sale_Union.TabIndex = 26
        Me.btnQuery_Sale_Union.Text = "合并查询"
        Me.btnQuery_Sale_Union.UseVisualStyleBackColor = True
        Me.cfgSale.AllowEditing = False
        Me.cfgSale.AllowFiltering = True
        Me.cfgSale.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.cfgSale.AutoClipboard = True
        Me.cfgSale.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.cfgSale.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgSale.ExtendLastCol = True
        Me.cfgSale.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.cfgSale.Location = New System.Drawing.Point(0, 29)
        Me.cfgSale.Name = "cfgSale"
        Me.cfgSale.Rows.DefaultSize = 20
        Me.cfgSale.Size = New System.Drawing.Size(983, 418)
        Me.cfgSale.StyleInfo = resources.GetString("cfgSale.StyleInfo")
        Me.cfgSale.TabIndex = 25
        Me.cfgSale.Tree.Indent = 18
        Me.btnQuery_Sale.Location = New System.Drawing.Point(538, 3)
        Me.btnQuery_Sale.Name = "btnQuery_Sale"
        Me.btnQuery_Sale.Size = New System.Drawing.Size(100, 23)
        Me.btnQuery_Sale.TabIndex = 24
        Me.btnQuery_Sale.Text = "查询"
        Me.btnQuery_Sale.UseVisualStyleBackColor = True
        Me.cboQuery_Sale_Date.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQuery_Sale_Date.FormattingEnabled = True
        Me.cboQuery_Sale_Date.Items.AddRange(New Object() {"不限", "本月", "上月", "上上月", "本年", "去年", "前年", "前年以前", "今年+去年"})
        Me.cboQuery_Sale_Date.Location = New System.Drawing.Point(183, 5)
        Me.cboQuery_Sale_Date.Name = "cboQuery_Sale_Date"
        Me.cboQuery_Sale_Date.Size = New System.Drawing.Size(138, 20)
        Me.cboQuery_Sale_Date.TabIndex = 21
        Me.Label37.AutoSize = True
        Me.Label37.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(331, 8)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(29, 12)
        Me.Label37.TabIndex = 20
        Me.Label37.Text = "筛选"
        Me.cboSale_Filter.FormattingEnabled = True
        Me.cboSale_Filter.Location = New System.Drawing.Point(366, 5)
        Me.cboSale_Filter.Name = "cboSale_Filter"
        Me.cboSale_Filter.Size = New System.Drawing.Size(138, 20)
        Me.cboSale_Filter.TabIndex = 22
        Me.Label38.AutoSize = True
        Me.Label38.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label38.Location = New System.Drawing.Point(148, 8)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(29, 12)
        Me.Label38.TabIndex = 19
        Me.Label38.Text = "日期"
        Me.Label11.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label11.Location = New System.Drawing.Point(0, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(983, 29)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "销售明细账目"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tpCheck.Controls.Add(Me.scCheckSale)
        Me.tpCheck.Location = New System.Drawing.Point(4, 22)
        Me.tpCheck.Name = "tpCheck"
        Me.tpCheck.Padding = New System.Windows.Forms.Padding(3)
        Me.tpCheck.Size = New System.Drawing.Size(983, 447)
        Me.tpCheck.TabIndex = 1
        Me.tpCheck.Text = "与客户对帐"
        Me.tpCheck.UseVisualStyleBackColor = True
        Me.scCheckSale.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scCheckSale.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scCheckSale.IsSplitterFixed = True
        Me.scCheckSale.Location = New System.Drawing.Point(3, 3)
        Me.scCheckSale.Name = "scCheckSale"
        Me.scCheckSale.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scCheckSale.Panel1
        '
        Me.scCheckSale.Panel1.Controls.Add(Me.Label8)
        Me.scCheckSale.Panel1.Controls.Add(Me.cboCheckDate)
        Me.scCheckSale.Panel1.Controls.Add(Me.cboCheckFilter)
        Me.scCheckSale.Panel1.Controls.Add(Me.Label9)
        Me.scCheckSale.Panel1.Controls.Add(Me.btnQueryToSale)
        '
        'scCheckSale.Panel2
        '
        Me.scCheckSale.Panel2.Controls.Add(Me.scChcekSale_Exe)
        Me.scCheckSale.Size = New System.Drawing.Size(977, 441)
        Me.scCheckSale.SplitterDistance = 30
        Me.scCheckSale.TabIndex = 3
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(405, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(29, 12)
        Me.Label8.TabIndex = 25
        Me.Label8.Text = "日期"
        Me.cboCheckDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboCheckDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCheckDate.FormattingEnabled = True
        Me.cboCheckDate.Items.AddRange(New Object() {"不限", "今日", "本周", "本月", "上月", "上上月", "本年", "去年", "前年", "前年以前", "今年+去年"})
        Me.cboCheckDate.Location = New System.Drawing.Point(438, 5)
        Me.cboCheckDate.Name = "cboCheckDate"
        Me.cboCheckDate.Size = New System.Drawing.Size(138, 20)
        Me.cboCheckDate.TabIndex = 24
        Me.cboCheckFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboCheckFilter.FormattingEnabled = True
        Me.cboCheckFilter.Location = New System.Drawing.Point(670, 5)
        Me.cboCheckFilter.Name = "cboCheckFilter"
        Me.cboCheckFilter.Size = New System.Drawing.Size(226, 20)
        Me.cboCheckFilter.TabIndex = 23
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(599, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 12)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "查询关键字"
        Me.btnQueryToSale.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQueryToSale.Location = New System.Drawing.Point(902, 3)
        Me.btnQueryToSale.Name = "btnQueryToSale"
        Me.btnQueryToSale.Size = New System.Drawing.Size(75, 23)
        Me.btnQueryToSale.TabIndex = 22
        Me.btnQueryToSale.Text = "查询"
        Me.btnQueryToSale.UseVisualStyleBackColor = True
        Me.scChcekSale_Exe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scChcekSale_Exe.Location = New System.Drawing.Point(0, 0)
        Me.scChcekSale_Exe.Name = "scChcekSale_Exe"
        Me.scChcekSale_Exe.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scChcekSale_Exe.Panel1
        '
        Me.scChcekSale_Exe.Panel1.Controls.Add(Me.btnRegisterNotSV)
        Me.scChcekSale_Exe.Panel1.Controls.Add(Me.cfgChecked)
        Me.scChcekSale_Exe.Panel1.Controls.Add(Me.Label12)
        '
        'scChcekSale_Exe.Panel2
        '
        Me.scChcekSale_Exe.Panel2.Controls.Add(Me.btnRegisterSV)
        Me.scChcekSale_Exe.Panel2.Controls.Add(Me.cfgNotCheck)
        Me.scChcekSale_Exe.Panel2.Controls.Add(Me.Label10)
        Me.scChcekSale_Exe.Size = New System.Drawing.Size(977, 407)
        Me.scChcekSale_Exe.SplitterDistance = 198
        Me.scChcekSale_Exe.TabIndex = 1
        Me.btnRegisterNotSV.Location = New System.Drawing.Point(169, 0)
        Me.btnRegisterNotSV.Name = "btnRegisterNotSV"
        Me.btnRegisterNotSV.Size = New System.Drawing.Size(200, 23)
        Me.btnRegisterNotSV.TabIndex = 23
        Me.btnRegisterNotSV.Text = "恢复为""未核对销售款发生项"""
        Me.btnRegisterNotSV.UseVisualStyleBackColor = True
        Me.cfgChecked.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgChecked.AllowEditing = False
        Me.cfgChecked.AllowFiltering = True
        Me.cfgChecked.AutoClipboard = True
        Me.cfgChecked.AutoResize = True
        Me.cfgChecked.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.cfgChecked.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgChecked.ExtendLastCol = True
        Me.cfgChecked.Location = New System.Drawing.Point(0, 23)
        Me.cfgChecked.Name = "cfgChecked"
        Me.cfgChecked.Rows.DefaultSize = 20
        Me.cfgChecked.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.DelayedScroll
        Me.cfgChecked.Size = New System.Drawing.Size(977, 175)
        Me.cfgChecked.TabIndex = 1
        Me.cfgChecked.Tree.Indent = 18
        Me.Label12.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label12.Location = New System.Drawing.Point(0, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(977, 23)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "已核对待开票销售款发生项"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRegisterSV.Location = New System.Drawing.Point(169, 0)
        Me.btnRegisterSV.Name = "btnRegisterSV"
        Me.btnRegisterSV.Size = New System.Drawing.Size(200, 23)
        Me.btnRegisterSV.TabIndex = 23
        Me.btnRegisterSV.Text = "与客户对帐核实"
        Me.btnRegisterSV.UseVisualStyleBackColor = True
        Me.cfgNotCheck.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgNotCheck.AllowEditing = False
        Me.cfgNotCheck.AllowFiltering = True
        Me.cfgNotCheck.AutoClipboard = True
        Me.cfgNotCheck.AutoResize = True
        Me.cfgNotCheck.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.cfgNotCheck.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgNotCheck.ExtendLastCol = True
        Me.cfgNotCheck.Location = New System.Drawing.Point(0, 23)
        Me.cfgNotCheck.Name = "cfgNotCheck"
        Me.cfgNotCheck.Rows.DefaultSize = 20
        Me.cfgNotCheck.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.DelayedScroll
        Me.cfgNotCheck.Size = New System.Drawing.Size(977, 182)
        Me.cfgNotCheck.TabIndex = 2
        Me.cfgNotCheck.Tree.Indent = 18
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label10.Location = New System.Drawing.Point(0, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(977, 23)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "未核对销售款发生项"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tpInvoice.Controls.Add(Me.scInvoices)
        Me.tpInvoice.Location = New System.Drawing.Point(4, 22)
        Me.tpInvoice.Name = "tpInvoice"
        Me.tpInvoice.Size = New System.Drawing.Size(983, 447)
        Me.tpInvoice.TabIndex = 4
        Me.tpInvoice.Text = "发票"
        Me.tpInvoice.UseVisualStyleBackColor = True
        Me.scInvoices.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scInvoices.Location = New System.Drawing.Point(0, 0)
        Me.scInvoices.Name = "scInvoices"
        Me.scInvoices.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scInvoices.Panel1
        '
        Me.scInvoices.Panel1.Controls.Add(Me.btnInvoice_Customer_Union)
        Me.scInvoices.Panel1.Controls.Add(Me.Label43)
        Me.scInvoices.Panel1.Controls.Add(Me.cboInvoiceFilter)
        Me.scInvoices.Panel1.Controls.Add(Me.btnNewInvoice)
        Me.scInvoices.Panel1.Controls.Add(Me.cfgInvoice)
        Me.scInvoices.Panel1.Controls.Add(Me.btnInvoice_Customer)
        Me.scInvoices.Panel1.Controls.Add(Me.cboInvoiceDate)
        Me.scInvoices.Panel1.Controls.Add(Me.Label42)
        Me.scInvoices.Panel1.Controls.Add(Me.Label14)
        '
        'scInvoices.Panel2
        '
        Me.scInvoices.Panel2.Controls.Add(Me.scInvoice_Detail)
        Me.scInvoices.Size = New System.Drawing.Size(983, 447)
        Me.scInvoices.SplitterDistance = 221
        Me.scInvoices.TabIndex = 7
        Me.btnInvoice_Customer_Union.Location = New System.Drawing.Point(556, 5)
        Me.btnInvoice_Customer_Union.Name = "btnInvoice_Customer_Union"
        Me.btnInvoice_Customer_Union.Size = New System.Drawing.Size(123, 23)
        Me.btnInvoice_Customer_Union.TabIndex = 88
        Me.btnInvoice_Customer_Union.Text = "合并查询"
        Me.btnInvoice_Customer_Union.UseVisualStyleBackColor = True
        Me.Label43.AutoSize = True
        Me.Label43.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label43.Location = New System.Drawing.Point(248, 10)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(29, 12)
        Me.Label43.TabIndex = 86
        Me.Label43.Text = "筛选"
        Me.cboInvoiceFilter.FormattingEnabled = True
        Me.cboInvoiceFilter.Location = New System.Drawing.Point(283, 6)
        Me.cboInvoiceFilter.Name = "cboInvoiceFilter"
        Me.cboInvoiceFilter.Size = New System.Drawing.Size(138, 20)
        Me.cboInvoiceFilter.TabIndex = 87
        Me.btnNewInvoice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewInvoice.Location = New System.Drawing.Point(853, 5)
        Me.btnNewInvoice.Name = "btnNewInvoice"
        Me.btnNewInvoice.Size = New System.Drawing.Size(123, 23)
        Me.btnNewInvoice.TabIndex = 85
        Me.btnNewInvoice.Text = "新的发票"
        Me.btnNewInvoice.UseVisualStyleBackColor = True
        Me.cfgInvoice.AllowEditing = False
        Me.cfgInvoice.AllowFiltering = True
        Me.cfgInvoice.AutoClipboard = True
        Me.cfgInvoice.AutoResize = True
        Me.cfgInvoice.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.cfgInvoice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgInvoice.ExtendLastCol = True
        Me.cfgInvoice.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.cfgInvoice.Location = New System.Drawing.Point(0, 33)
        Me.cfgInvoice.Name = "cfgInvoice"
        Me.cfgInvoice.Rows.DefaultSize = 20
        Me.cfgInvoice.Size = New System.Drawing.Size(983, 188)
        Me.cfgInvoice.StyleInfo = resources.GetString("cfgInvoice.StyleInfo")
        Me.cfgInvoice.TabIndex = 84
        Me.cfgInvoice.Tree.Indent = 18
        Me.btnInvoice_Customer.Location = New System.Drawing.Point(427, 5)
        Me.btnInvoice_Customer.Name = "btnInvoice_Customer"
        Me.btnInvoice_Customer.Size = New System.Drawing.Size(123, 23)
        Me.btnInvoice_Customer.TabIndex = 22
        Me.btnInvoice_Customer.Text = "查询"
        Me.btnInvoice_Customer.UseVisualStyleBackColor = True
        Me.cboInvoiceDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboInvoiceDate.FormattingEnabled = True
        Me.cboInvoiceDate.Items.AddRange(New Object() {"不限", "本月", "上月", "上上月", "本年", "去年", "前年", "前年以前", "今年+去年"})
        Me.cboInvoiceDate.Location = New System.Drawing.Point(104, 7)
        Me.cboInvoiceDate.Name = "cboInvoiceDate"
        Me.cboInvoiceDate.Size = New System.Drawing.Size(138, 20)
        Me.cboInvoiceDate.TabIndex = 20
        Me.Label42.AutoSize = True
        Me.Label42.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label42.Location = New System.Drawing.Point(69, 10)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(29, 12)
        Me.Label42.TabIndex = 19
        Me.Label42.Text = "日期"
        Me.Label14.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label14.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label14.Location = New System.Drawing.Point(0, 0)
    End Sub

End Class
