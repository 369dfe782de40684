Partial Class frmSO
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows Form 设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSO))
        Dim DataGridViewCellStyle49 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle50 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle51 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle52 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle53 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle54 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle55 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle56 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle57 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle58 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle59 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle60 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle61 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tpPro.Controls.Add(Me.Panel_Pros)
        Me.tpPro.Location = New System.Drawing.Point(4, 22)
        Me.tpPro.Name = "tpPro"
        Me.tpPro.Size = New System.Drawing.Size(1268, 497)
        Me.tpPro.TabIndex = 11
        Me.tpPro.Text = "项目清单"
        Me.tpPro.UseVisualStyleBackColor = True
        '
        'scMyPros
        '
        Me.scMyPros.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scMyPros.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.scMyPros.IsSplitterFixed = True
        Me.scMyPros.Location = New System.Drawing.Point(0, 30)
        Me.scMyPros.Name = "scMyPros"
        '
        'scMyPros.Panel1
        '
        Me.scMyPros.Panel1.Controls.Add(Me.fgPros)
        '
        'scMyPros.Panel2
        '
        Me.scMyPros.Panel2.Controls.Add(Me.btnFormat_Delete)
        Me.scMyPros.Panel2.Controls.Add(Me.cbFormat_Italic)
        Me.scMyPros.Panel2.Controls.Add(Me.cbFormat_Bold)
        Me.scMyPros.Panel2.Controls.Add(Me.btnFormat_ForeColor_Default)
        Me.scMyPros.Panel2.Controls.Add(Me.btnFormat_ForeColor)
        Me.scMyPros.Panel2.Controls.Add(Me.Label39)
        Me.scMyPros.Panel2.Controls.Add(Me.btnFormat_BackColor_Default)
        Me.scMyPros.Panel2.Controls.Add(Me.btnFormat_Apply)
        Me.scMyPros.Panel2.Controls.Add(Me.btnFormat_BackColor)
        Me.scMyPros.Panel2.Controls.Add(Me.lblMyPro_Format)
        Me.scMyPros.Panel2.Controls.Add(Me.Label36)
        Me.scMyPros.Panel2.Controls.Add(Me.Label35)
        Me.scMyPros.Size = New System.Drawing.Size(1268, 467)
        Me.scMyPros.SplitterDistance = 960
        Me.scMyPros.TabIndex = 2
        '
        'fgPros
        '
        Me.fgPros.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgPros.AllowFiltering = True
        Me.fgPros.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.fgPros.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgPros.AutoClipboard = True
        Me.fgPros.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgPros.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgPros.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgPros.Location = New System.Drawing.Point(0, 0)
        Me.fgPros.Name = "fgPros"
        Me.fgPros.Rows.DefaultSize = 20
        Me.fgPros.Size = New System.Drawing.Size(960, 467)
        Me.fgPros.StyleInfo = resources.GetString("fgPros.StyleInfo")
        Me.fgPros.TabIndex = 0
        Me.fgPros.Tree.Indent = 18
        '
        'btnFormat_Delete
        '
        Me.btnFormat_Delete.Location = New System.Drawing.Point(45, 228)
        Me.btnFormat_Delete.Name = "btnFormat_Delete"
        Me.btnFormat_Delete.Size = New System.Drawing.Size(113, 23)
        Me.btnFormat_Delete.TabIndex = 9
        Me.btnFormat_Delete.Text = "删除格式"
        Me.btnFormat_Delete.UseVisualStyleBackColor = True
        '
        'cbFormat_Italic
        '
        Me.cbFormat_Italic.AutoSize = True
        Me.cbFormat_Italic.Location = New System.Drawing.Point(22, 179)
        Me.cbFormat_Italic.Name = "cbFormat_Italic"
        Me.cbFormat_Italic.Size = New System.Drawing.Size(72, 16)
        Me.cbFormat_Italic.TabIndex = 8
        Me.cbFormat_Italic.Text = "字体斜体"
        Me.cbFormat_Italic.UseVisualStyleBackColor = True
        '
        'cbFormat_Bold
        '
        Me.cbFormat_Bold.AutoSize = True
        Me.cbFormat_Bold.Location = New System.Drawing.Point(22, 146)
        Me.cbFormat_Bold.Name = "cbFormat_Bold"
        Me.cbFormat_Bold.Size = New System.Drawing.Size(72, 16)
        Me.cbFormat_Bold.TabIndex = 8
        Me.cbFormat_Bold.Text = "字体加粗"
        Me.cbFormat_Bold.UseVisualStyleBackColor = True
        '
        'btnFormat_ForeColor_Default
        '
        Me.btnFormat_ForeColor_Default.Location = New System.Drawing.Point(164, 105)
        Me.btnFormat_ForeColor_Default.Name = "btnFormat_ForeColor_Default"
        Me.btnFormat_ForeColor_Default.Size = New System.Drawing.Size(79, 23)
        Me.btnFormat_ForeColor_Default.TabIndex = 7
        Me.btnFormat_ForeColor_Default.Text = "默认"
        Me.btnFormat_ForeColor_Default.UseVisualStyleBackColor = True
        '
        'btnFormat_ForeColor
        '
        Me.btnFormat_ForeColor.Location = New System.Drawing.Point(79, 105)
        Me.btnFormat_ForeColor.Name = "btnFormat_ForeColor"
        Me.btnFormat_ForeColor.Size = New System.Drawing.Size(79, 23)
        Me.btnFormat_ForeColor.TabIndex = 6
        Me.btnFormat_ForeColor.Text = "选择"
        Me.btnFormat_ForeColor.UseVisualStyleBackColor = True
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(20, 110)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(53, 12)
        Me.Label39.TabIndex = 5
        Me.Label39.Text = "字体颜色"
        '
        'btnFormat_BackColor_Default
        '
        Me.btnFormat_BackColor_Default.Location = New System.Drawing.Point(164, 70)
        Me.btnFormat_BackColor_Default.Name = "btnFormat_BackColor_Default"
        Me.btnFormat_BackColor_Default.Size = New System.Drawing.Size(79, 23)
        Me.btnFormat_BackColor_Default.TabIndex = 4
        Me.btnFormat_BackColor_Default.Text = "默认"
        Me.btnFormat_BackColor_Default.UseVisualStyleBackColor = True
        '
        'btnFormat_Apply
        '
        Me.btnFormat_Apply.Location = New System.Drawing.Point(164, 228)
        Me.btnFormat_Apply.Name = "btnFormat_Apply"
        Me.btnFormat_Apply.Size = New System.Drawing.Size(113, 23)
        Me.btnFormat_Apply.TabIndex = 3
        Me.btnFormat_Apply.Text = "保存更改"
        Me.btnFormat_Apply.UseVisualStyleBackColor = True
        '
        'btnFormat_BackColor
        '
        Me.btnFormat_BackColor.Location = New System.Drawing.Point(79, 70)
        Me.btnFormat_BackColor.Name = "btnFormat_BackColor"
        Me.btnFormat_BackColor.Size = New System.Drawing.Size(79, 23)
        Me.btnFormat_BackColor.TabIndex = 3
        Me.btnFormat_BackColor.Text = "选择"
        Me.btnFormat_BackColor.UseVisualStyleBackColor = True
        '
        'lblMyPro_Format
        '
        Me.lblMyPro_Format.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMyPro_Format.Location = New System.Drawing.Point(22, 31)
        Me.lblMyPro_Format.Name = "lblMyPro_Format"
        Me.lblMyPro_Format.Size = New System.Drawing.Size(255, 23)
        Me.lblMyPro_Format.TabIndex = 2
        Me.lblMyPro_Format.Text = "产品"
        Me.lblMyPro_Format.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(20, 75)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(53, 12)
        Me.Label36.TabIndex = 1
        Me.Label36.Text = "背景颜色"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(3, 3)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(137, 12)
        Me.Label35.TabIndex = 0
        Me.Label35.Text = "产品信息显示自定义格式"
        '
        'Panel_Pros
        '
        Me.Panel_Pros.Controls.Add(Me.btnfgPros_Locate)
        Me.Panel_Pros.Controls.Add(Me.txtfgPros_Locate)
        Me.Panel_Pros.Controls.Add(Me.btnLoadMyPros)
        Me.Panel_Pros.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Pros.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Pros.Name = "Panel_Pros"
        Me.Panel_Pros.Size = New System.Drawing.Size(1268, 30)
        Me.Panel_Pros.TabIndex = 1
        '
        'btnfgPros_Locate
        '
        Me.btnfgPros_Locate.Location = New System.Drawing.Point(133, 4)
        Me.btnfgPros_Locate.Name = "btnfgPros_Locate"
        Me.btnfgPros_Locate.Size = New System.Drawing.Size(60, 23)
        Me.btnfgPros_Locate.TabIndex = 2
        Me.btnfgPros_Locate.Text = "定位"
        Me.btnfgPros_Locate.UseVisualStyleBackColor = True
        '
        'txtfgPros_Locate
        '
        Me.txtfgPros_Locate.Location = New System.Drawing.Point(7, 4)
        Me.txtfgPros_Locate.Name = "txtfgPros_Locate"
        Me.txtfgPros_Locate.Size = New System.Drawing.Size(120, 21)
        Me.txtfgPros_Locate.TabIndex = 1
        '
        'btnLoadMyPros
        '
        Me.btnLoadMyPros.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoadMyPros.Location = New System.Drawing.Point(1118, 4)
        Me.btnLoadMyPros.Name = "btnLoadMyPros"
        Me.btnLoadMyPros.Size = New System.Drawing.Size(132, 23)
        Me.btnLoadMyPros.TabIndex = 0
        Me.btnLoadMyPros.Text = "检索"
        Me.btnLoadMyPros.UseVisualStyleBackColor = True
        '
        'tpCustomerTakeTemplate
        '
        Me.tpCustomerTakeTemplate.Controls.Add(Me.scOutTemplate)
        Me.tpCustomerTakeTemplate.Location = New System.Drawing.Point(4, 22)
        Me.tpCustomerTakeTemplate.Name = "tpCustomerTakeTemplate"
        Me.tpCustomerTakeTemplate.Size = New System.Drawing.Size(1268, 497)
        Me.tpCustomerTakeTemplate.TabIndex = 9
        Me.tpCustomerTakeTemplate.Text = "提货单模板"
        Me.tpCustomerTakeTemplate.UseVisualStyleBackColor = True
        '
        'scOutTemplate
        '
        Me.scOutTemplate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scOutTemplate.Location = New System.Drawing.Point(0, 0)
        Me.scOutTemplate.Name = "scOutTemplate"
        '
        'scOutTemplate.Panel1
        '
        Me.scOutTemplate.Panel1.Controls.Add(Me.dgvSheetTemplate)
        '
        'scOutTemplate.Panel2
        '
        Me.scOutTemplate.Panel2.Controls.Add(Me.dgvTemplateItem)
        Me.scOutTemplate.Panel2.Controls.Add(Me.Label16)
        Me.scOutTemplate.Size = New System.Drawing.Size(1268, 497)
        Me.scOutTemplate.SplitterDistance = 795
        Me.scOutTemplate.TabIndex = 0
        '
        'dgvSheetTemplate
        '
        Me.dgvSheetTemplate.AllowUserToAddRows = False
        Me.dgvSheetTemplate.AllowUserToDeleteRows = False
        Me.dgvSheetTemplate.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle49.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle49.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle49.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle49.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle49.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle49.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle49.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSheetTemplate.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle49
        Me.dgvSheetTemplate.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle50.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle50.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle50.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle50.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle50.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle50.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle50.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvSheetTemplate.DefaultCellStyle = DataGridViewCellStyle50
        Me.dgvSheetTemplate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvSheetTemplate.Location = New System.Drawing.Point(0, 0)
        Me.dgvSheetTemplate.Name = "dgvSheetTemplate"
        Me.dgvSheetTemplate.ReadOnly = True
        Me.dgvSheetTemplate.RowTemplate.Height = 23
        Me.dgvSheetTemplate.Size = New System.Drawing.Size(795, 497)
        Me.dgvSheetTemplate.TabIndex = 0
        '
        'dgvTemplateItem
        '
        Me.dgvTemplateItem.AllowUserToAddRows = False
        Me.dgvTemplateItem.AllowUserToDeleteRows = False
        Me.dgvTemplateItem.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvTemplateItem.BackgroundColor = System.Drawing.Color.Honeydew
        DataGridViewCellStyle51.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle51.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle51.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle51.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle51.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle51.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle51.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvTemplateItem.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle51
        Me.dgvTemplateItem.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle52.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle52.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle52.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle52.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle52.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle52.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle52.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvTemplateItem.DefaultCellStyle = DataGridViewCellStyle52
        Me.dgvTemplateItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvTemplateItem.Location = New System.Drawing.Point(0, 20)
        Me.dgvTemplateItem.Name = "dgvTemplateItem"
        Me.dgvTemplateItem.ReadOnly = True
        Me.dgvTemplateItem.RowTemplate.Height = 23
        Me.dgvTemplateItem.Size = New System.Drawing.Size(469, 477)
        Me.dgvTemplateItem.TabIndex = 1
        '
        'Label16
        '
        Me.Label16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label16.Location = New System.Drawing.Point(0, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(469, 20)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "模板样式"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tpDelivery
        '
        Me.tpDelivery.Controls.Add(Me.scDelivery)
        Me.tpDelivery.Location = New System.Drawing.Point(4, 22)
        Me.tpDelivery.Name = "tpDelivery"
        Me.tpDelivery.Size = New System.Drawing.Size(1268, 497)
        Me.tpDelivery.TabIndex = 4
        Me.tpDelivery.Text = "工厂发货"
        Me.tpDelivery.UseVisualStyleBackColor = True
        '
        'scDelivery
        '
        Me.scDelivery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDelivery.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scDelivery.IsSplitterFixed = True
        Me.scDelivery.Location = New System.Drawing.Point(0, 0)
        Me.scDelivery.Name = "scDelivery"
        Me.scDelivery.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scDelivery.Panel1
        '
        Me.scDelivery.Panel1.Controls.Add(Me.btnSetArriveDoneFalse)
        Me.scDelivery.Panel1.Controls.Add(Me.btnSetArriveDone)
        Me.scDelivery.Panel1.Controls.Add(Me.Label7)
        Me.scDelivery.Panel1.Controls.Add(Me.cboDeliveryDoneOption)
        Me.scDelivery.Panel1.Controls.Add(Me.btnArrive)
        Me.scDelivery.Panel1.Controls.Add(Me.Label5)
        Me.scDelivery.Panel1.Controls.Add(Me.cboDeliveryDate)
        Me.scDelivery.Panel1.Controls.Add(Me.cboDeliveryFilter)
        Me.scDelivery.Panel1.Controls.Add(Me.Label6)
        Me.scDelivery.Panel1.Controls.Add(Me.btnQueryDelivery)
        '
        'scDelivery.Panel2
        '
        Me.scDelivery.Panel2.Controls.Add(Me.scDelivery2)
        Me.scDelivery.Size = New System.Drawing.Size(1268, 497)
        Me.scDelivery.SplitterDistance = 37
        Me.scDelivery.TabIndex = 0
        '
        'btnSetArriveDoneFalse
        '
        Me.btnSetArriveDoneFalse.Location = New System.Drawing.Point(220, 11)
        Me.btnSetArriveDoneFalse.Name = "btnSetArriveDoneFalse"
        Me.btnSetArriveDoneFalse.Size = New System.Drawing.Size(137, 23)
        Me.btnSetArriveDoneFalse.TabIndex = 35
        Me.btnSetArriveDoneFalse.Text = "更改为未完全交付"
        Me.btnSetArriveDoneFalse.UseVisualStyleBackColor = True
        '
        'btnSetArriveDone
        '
        Me.btnSetArriveDone.Location = New System.Drawing.Point(110, 11)
        Me.btnSetArriveDone.Name = "btnSetArriveDone"
        Me.btnSetArriveDone.Size = New System.Drawing.Size(104, 23)
        Me.btnSetArriveDone.TabIndex = 34
        Me.btnSetArriveDone.Text = "更改为已交付"
        Me.btnSetArriveDone.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(469, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 12)
        Me.Label7.TabIndex = 33
        Me.Label7.Text = "交付情况"
        '
        'cboDeliveryDoneOption
        '
        Me.cboDeliveryDoneOption.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboDeliveryDoneOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDeliveryDoneOption.FormattingEnabled = True
        Me.cboDeliveryDoneOption.Items.AddRange(New Object() {"未完全交付", "已交付", "不限"})
        Me.cboDeliveryDoneOption.Location = New System.Drawing.Point(528, 13)
        Me.cboDeliveryDoneOption.Name = "cboDeliveryDoneOption"
        Me.cboDeliveryDoneOption.Size = New System.Drawing.Size(110, 20)
        Me.cboDeliveryDoneOption.TabIndex = 32
        '
        'btnArrive
        '
        Me.btnArrive.Location = New System.Drawing.Point(8, 10)
        Me.btnArrive.Name = "btnArrive"
        Me.btnArrive.Size = New System.Drawing.Size(75, 23)
        Me.btnArrive.TabIndex = 31
        Me.btnArrive.Text = "接收入库"
        Me.btnArrive.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(662, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 12)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "日期"
        '
        'cboDeliveryDate
        '
        Me.cboDeliveryDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboDeliveryDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDeliveryDate.FormattingEnabled = True
        Me.cboDeliveryDate.Items.AddRange(New Object() {"不限", "今日", "本周", "本月", "上月", "上上月", "本年", "去年", "前年", "前年以前", "今年+去年"})
        Me.cboDeliveryDate.Location = New System.Drawing.Point(696, 13)
        Me.cboDeliveryDate.Name = "cboDeliveryDate"
        Me.cboDeliveryDate.Size = New System.Drawing.Size(110, 20)
        Me.cboDeliveryDate.TabIndex = 29
        '
        'cboDeliveryFilter
        '
        Me.cboDeliveryFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboDeliveryFilter.FormattingEnabled = True
        Me.cboDeliveryFilter.Location = New System.Drawing.Point(905, 13)
        Me.cboDeliveryFilter.Name = "cboDeliveryFilter"
        Me.cboDeliveryFilter.Size = New System.Drawing.Size(274, 20)
        Me.cboDeliveryFilter.TabIndex = 28
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(834, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "查询关键字"
        '
        'btnQueryDelivery
        '
        Me.btnQueryDelivery.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQueryDelivery.Location = New System.Drawing.Point(1185, 11)
        Me.btnQueryDelivery.Name = "btnQueryDelivery"
        Me.btnQueryDelivery.Size = New System.Drawing.Size(75, 23)
        Me.btnQueryDelivery.TabIndex = 27
        Me.btnQueryDelivery.Text = "查询"
        Me.btnQueryDelivery.UseVisualStyleBackColor = True
        '
        'scDelivery2
        '
        Me.scDelivery2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDelivery2.Location = New System.Drawing.Point(0, 0)
        Me.scDelivery2.Name = "scDelivery2"
        '
        'scDelivery2.Panel1
        '
        Me.scDelivery2.Panel1.Controls.Add(Me.dgvDelivery)
        '
        'scDelivery2.Panel2
        '
        Me.scDelivery2.Panel2.Controls.Add(Me.scDelivery_Out_In)
        Me.scDelivery2.Size = New System.Drawing.Size(1268, 456)
        Me.scDelivery2.SplitterDistance = 618
        Me.scDelivery2.TabIndex = 0
        '
        'dgvDelivery
        '
        Me.dgvDelivery.AllowUserToAddRows = False
        Me.dgvDelivery.AllowUserToDeleteRows = False
        Me.dgvDelivery.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle53.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle53.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle53.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle53.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle53.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle53.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle53.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDelivery.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle53
        Me.dgvDelivery.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle54.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle54.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle54.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle54.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle54.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle54.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle54.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvDelivery.DefaultCellStyle = DataGridViewCellStyle54
        Me.dgvDelivery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvDelivery.Location = New System.Drawing.Point(0, 0)
        Me.dgvDelivery.Name = "dgvDelivery"
        Me.dgvDelivery.ReadOnly = True
        Me.dgvDelivery.RowTemplate.Height = 23
        Me.dgvDelivery.Size = New System.Drawing.Size(618, 456)
        Me.dgvDelivery.TabIndex = 0
        '
        'scDelivery_Out_In
        '
        Me.scDelivery_Out_In.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDelivery_Out_In.Location = New System.Drawing.Point(0, 0)
        Me.scDelivery_Out_In.Name = "scDelivery_Out_In"
        Me.scDelivery_Out_In.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scDelivery_Out_In.Panel1
        '
        Me.scDelivery_Out_In.Panel1.Controls.Add(Me.UcDeliveryContent)
        '
        'scDelivery_Out_In.Panel2
        '
        Me.scDelivery_Out_In.Panel2.Controls.Add(Me.cfgDeliveryReceive)
        Me.scDelivery_Out_In.Panel2.Controls.Add(Me.Label27)
        Me.scDelivery_Out_In.Size = New System.Drawing.Size(646, 456)
        Me.scDelivery_Out_In.SplitterDistance = 297
        Me.scDelivery_Out_In.TabIndex = 3
        '
        'UcDeliveryContent
        '
        Me.UcDeliveryContent.CF_ID = 0
        Me.UcDeliveryContent.Delivery_ID = CType(0, Long)
        Me.UcDeliveryContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcDeliveryContent.Location = New System.Drawing.Point(0, 0)
        Me.UcDeliveryContent.Margin = New System.Windows.Forms.Padding(6)
        Me.UcDeliveryContent.Name = "UcDeliveryContent"
        Me.UcDeliveryContent.Size = New System.Drawing.Size(646, 297)
        Me.UcDeliveryContent.TabIndex = 2
        Me.UcDeliveryContent.Usage = ERP.ucDeliveryContent_Usage.None
        '
        'cfgDeliveryReceive
        '
        Me.cfgDeliveryReceive.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgDeliveryReceive.AllowEditing = False
        Me.cfgDeliveryReceive.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Me.cfgDeliveryReceive.AutoClipboard = True
        Me.cfgDeliveryReceive.BackColor = System.Drawing.Color.White
        Me.cfgDeliveryReceive.ColumnInfo = "10,1,0,0,0,100,Columns:0{Width:9;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.cfgDeliveryReceive.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgDeliveryReceive.ExtendLastCol = True
        Me.cfgDeliveryReceive.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cfgDeliveryReceive.ForeColor = System.Drawing.Color.DarkSlateGray
        Me.cfgDeliveryReceive.Location = New System.Drawing.Point(0, 20)
        Me.cfgDeliveryReceive.Name = "cfgDeliveryReceive"
        Me.cfgDeliveryReceive.Rows.DefaultSize = 20
        Me.cfgDeliveryReceive.Size = New System.Drawing.Size(646, 135)
        Me.cfgDeliveryReceive.StyleInfo = resources.GetString("cfgDeliveryReceive.StyleInfo")
        Me.cfgDeliveryReceive.TabIndex = 4
        Me.cfgDeliveryReceive.Tree.Indent = 18
        '
        'Label27
        '
        Me.Label27.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label27.Location = New System.Drawing.Point(0, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(646, 20)
        Me.Label27.TabIndex = 0
        Me.Label27.Text = "到货收货记录"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tpOnWay
        '
        Me.tpOnWay.Controls.Add(Me.fgOnWay)
        Me.tpOnWay.Controls.Add(Me.dgvInDetail)
        Me.tpOnWay.Controls.Add(Me.Panel_OnWay)
        Me.tpOnWay.Location = New System.Drawing.Point(4, 22)
        Me.tpOnWay.Name = "tpOnWay"
        Me.tpOnWay.Padding = New System.Windows.Forms.Padding(3)
        Me.tpOnWay.Size = New System.Drawing.Size(1268, 497)
        Me.tpOnWay.TabIndex = 12
        Me.tpOnWay.Text = "发货在途"
        Me.tpOnWay.UseVisualStyleBackColor = True
        '
        'fgOnWay
        '
        Me.fgOnWay.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgOnWay.AllowEditing = False
        Me.fgOnWay.AllowFiltering = True
        Me.fgOnWay.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgOnWay.AutoClipboard = True
        Me.fgOnWay.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgOnWay.ContextMenuStrip = Me.cmfgOnWay
        Me.fgOnWay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgOnWay.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgOnWay.Location = New System.Drawing.Point(3, 33)
        Me.fgOnWay.Name = "fgOnWay"
        Me.fgOnWay.Rows.DefaultSize = 20
        Me.fgOnWay.ShowCellLabels = True
        Me.fgOnWay.Size = New System.Drawing.Size(1262, 390)
        Me.fgOnWay.StyleInfo = resources.GetString("fgOnWay.StyleInfo")
        Me.fgOnWay.TabIndex = 2
        Me.fgOnWay.Tree.Indent = 18
        '
        'cmfgOnWay
        '
        Me.cmfgOnWay.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.cmfgOnWay.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmCurrentRow_ShowData, Me.tsmHide_Done_Delivery, Me.tsmShowAllHidenCols})
        Me.cmfgOnWay.Name = "cmfgOnWay"
        Me.cmfgOnWay.Size = New System.Drawing.Size(249, 118)
        '
        'tsmCurrentRow_ShowData
        '
        Me.tsmCurrentRow_ShowData.Image = CType(resources.GetObject("tsmCurrentRow_ShowData.Image"), System.Drawing.Image)
        Me.tsmCurrentRow_ShowData.Name = "tsmCurrentRow_ShowData"
        Me.tsmCurrentRow_ShowData.Size = New System.Drawing.Size(248, 38)
        Me.tsmCurrentRow_ShowData.Text = "仅显示与当前行相关的发货列"
        '
        'tsmHide_Done_Delivery
        '
        Me.tsmHide_Done_Delivery.Name = "tsmHide_Done_Delivery"
        Me.tsmHide_Done_Delivery.Size = New System.Drawing.Size(248, 38)
        Me.tsmHide_Done_Delivery.Text = "隐藏已完全交付的发货列"
        '
        'tsmShowAllHidenCols
        '
        Me.tsmShowAllHidenCols.Name = "tsmShowAllHidenCols"
        Me.tsmShowAllHidenCols.Size = New System.Drawing.Size(248, 38)
        Me.tsmShowAllHidenCols.Text = "显示所有的隐藏列"
        '
        'dgvInDetail
        '
        Me.dgvInDetail.AllowUserToAddRows = False
        Me.dgvInDetail.AllowUserToDeleteRows = False
        DataGridViewCellStyle55.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle55.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle55.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle55.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle55.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle55.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle55.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvInDetail.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle55
        Me.dgvInDetail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle56.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle56.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle56.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle56.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle56.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle56.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle56.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvInDetail.DefaultCellStyle = DataGridViewCellStyle56
        Me.dgvInDetail.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.dgvInDetail.Location = New System.Drawing.Point(3, 423)
        Me.dgvInDetail.Name = "dgvInDetail"
        Me.dgvInDetail.ReadOnly = True
        Me.dgvInDetail.RowTemplate.Height = 23
        Me.dgvInDetail.Size = New System.Drawing.Size(1262, 71)
        Me.dgvInDetail.TabIndex = 4
        '
        'Panel_OnWay
        '
        Me.Panel_OnWay.Controls.Add(Me.btnfgOnway_locate)
        Me.Panel_OnWay.Controls.Add(Me.txtfgOnway_Locate)
        Me.Panel_OnWay.Controls.Add(Me.Label29)
        Me.Panel_OnWay.Controls.Add(Me.dtpOnWaySD)
        Me.Panel_OnWay.Controls.Add(Me.dtpOnWayED)
        Me.Panel_OnWay.Controls.Add(Me.cboOnWayDesCF)
        Me.Panel_OnWay.Controls.Add(Me.Label28)
        Me.Panel_OnWay.Controls.Add(Me.btnOnWayArrive)
        Me.Panel_OnWay.Controls.Add(Me.btnOnWayQuery)
        Me.Panel_OnWay.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_OnWay.Location = New System.Drawing.Point(3, 3)
        Me.Panel_OnWay.Name = "Panel_OnWay"
        Me.Panel_OnWay.Size = New System.Drawing.Size(1262, 30)
        Me.Panel_OnWay.TabIndex = 3
        '
        'btnfgOnway_locate
        '
        Me.btnfgOnway_locate.Location = New System.Drawing.Point(933, 5)
        Me.btnfgOnway_locate.Name = "btnfgOnway_locate"
        Me.btnfgOnway_locate.Size = New System.Drawing.Size(60, 23)
        Me.btnfgOnway_locate.TabIndex = 40
        Me.btnfgOnway_locate.Text = "定位"
        Me.btnfgOnway_locate.UseVisualStyleBackColor = True
        '
        'txtfgOnway_Locate
        '
        Me.txtfgOnway_Locate.Location = New System.Drawing.Point(807, 5)
        Me.txtfgOnway_Locate.Name = "txtfgOnway_Locate"
        Me.txtfgOnway_Locate.Size = New System.Drawing.Size(120, 21)
        Me.txtfgOnway_Locate.TabIndex = 39
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(285, 9)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(53, 12)
        Me.Label29.TabIndex = 36
        Me.Label29.Text = "发货起止"
        '
        'dtpOnWaySD
        '
        Me.dtpOnWaySD.Location = New System.Drawing.Point(344, 5)
        Me.dtpOnWaySD.Name = "dtpOnWaySD"
        Me.dtpOnWaySD.Size = New System.Drawing.Size(112, 21)
        Me.dtpOnWaySD.TabIndex = 35
        '
        'dtpOnWayED
        '
        Me.dtpOnWayED.Location = New System.Drawing.Point(470, 6)
        Me.dtpOnWayED.Name = "dtpOnWayED"
        Me.dtpOnWayED.Size = New System.Drawing.Size(112, 21)
        Me.dtpOnWayED.TabIndex = 35
        '
        'cboOnWayDesCF
        '
        Me.cboOnWayDesCF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOnWayDesCF.FormattingEnabled = True
        Me.cboOnWayDesCF.Location = New System.Drawing.Point(64, 7)
        Me.cboOnWayDesCF.Name = "cboOnWayDesCF"
        Me.cboOnWayDesCF.Size = New System.Drawing.Size(205, 20)
        Me.cboOnWayDesCF.TabIndex = 34
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(5, 9)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(53, 12)
        Me.Label28.TabIndex = 33
        Me.Label28.Text = "客户工厂"
        '
        'btnOnWayArrive
        '
        Me.btnOnWayArrive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOnWayArrive.Location = New System.Drawing.Point(1102, 4)
        Me.btnOnWayArrive.Name = "btnOnWayArrive"
        Me.btnOnWayArrive.Size = New System.Drawing.Size(156, 23)
        Me.btnOnWayArrive.TabIndex = 32
        Me.btnOnWayArrive.Text = "接收入库"
        Me.btnOnWayArrive.UseVisualStyleBackColor = True
        '
        'btnOnWayQuery
        '
        Me.btnOnWayQuery.Location = New System.Drawing.Point(588, 4)
        Me.btnOnWayQuery.Name = "btnOnWayQuery"
        Me.btnOnWayQuery.Size = New System.Drawing.Size(210, 23)
        Me.btnOnWayQuery.TabIndex = 0
        Me.btnOnWayQuery.Text = "检索"
        Me.btnOnWayQuery.UseVisualStyleBackColor = True
        '
        'tpCheckSHB
        '
        Me.tpCheckSHB.Controls.Add(Me.cdCheckSHB)
        Me.tpCheckSHB.Location = New System.Drawing.Point(4, 22)
        Me.tpCheckSHB.Name = "tpCheckSHB"
        Me.tpCheckSHB.Size = New System.Drawing.Size(1268, 497)
        Me.tpCheckSHB.TabIndex = 10
        Me.tpCheckSHB.Text = "与工厂对账"
        Me.tpCheckSHB.UseVisualStyleBackColor = True
        '
        'cdCheckSHB
        '
        Me.cdCheckSHB.Controls.Add(Me.tpCheckBySum)
        Me.cdCheckSHB.Controls.Add(Me.tpCheckByDelivery)
        Me.cdCheckSHB.Controls.Add(Me.tpNullDelivery)
        Me.cdCheckSHB.Controls.Add(Me.tpDeliveryWrongDate)
        Me.cdCheckSHB.Controls.Add(Me.tpCheckReturnToFactory)
        Me.cdCheckSHB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cdCheckSHB.Location = New System.Drawing.Point(0, 0)
        Me.cdCheckSHB.Name = "cdCheckSHB"
        Me.cdCheckSHB.SelectedIndex = 3
        Me.cdCheckSHB.Size = New System.Drawing.Size(1268, 497)
        Me.cdCheckSHB.TabIndex = 0
        Me.cdCheckSHB.TabsSpacing = 0
        '
        'tpCheckBySum
        '
        Me.tpCheckBySum.Controls.Add(Me.scCheckSumWithSHB)
        Me.tpCheckBySum.Controls.Add(Me.Panel_CheckSHB_Sum1)
        Me.tpCheckBySum.Location = New System.Drawing.Point(1, 25)
        Me.tpCheckBySum.Name = "tpCheckBySum"
        Me.tpCheckBySum.Size = New System.Drawing.Size(1266, 471)
        Me.tpCheckBySum.TabIndex = 0
        Me.tpCheckBySum.Text = "发货汇总对比"
        '
        'scCheckSumWithSHB
        '
        Me.scCheckSumWithSHB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.scCheckSumWithSHB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scCheckSumWithSHB.Location = New System.Drawing.Point(0, 30)
        Me.scCheckSumWithSHB.Name = "scCheckSumWithSHB"
        '
        'scCheckSumWithSHB.Panel1
        '
        Me.scCheckSumWithSHB.Panel1.Controls.Add(Me.fgCheckSumSHB)
        Me.scCheckSumWithSHB.Panel1.Controls.Add(Me.Panel_CheckSHB_Sum2)
        '
        'scCheckSumWithSHB.Panel2
        '
        Me.scCheckSumWithSHB.Panel2.Controls.Add(Me.fgCheckSumSO)
        Me.scCheckSumWithSHB.Panel2.Controls.Add(Me.Panel_CheckSHB_Sum3)
        Me.scCheckSumWithSHB.Size = New System.Drawing.Size(1266, 441)
        Me.scCheckSumWithSHB.SplitterDistance = 609
        Me.scCheckSumWithSHB.TabIndex = 1
        '
        'fgCheckSumSHB
        '
        Me.fgCheckSumSHB.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgCheckSumSHB.AllowEditing = False
        Me.fgCheckSumSHB.AllowFiltering = True
        Me.fgCheckSumSHB.AutoClipboard = True
        Me.fgCheckSumSHB.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgCheckSumSHB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgCheckSumSHB.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgCheckSumSHB.Location = New System.Drawing.Point(0, 30)
        Me.fgCheckSumSHB.Name = "fgCheckSumSHB"
        Me.fgCheckSumSHB.Rows.DefaultSize = 20
        Me.fgCheckSumSHB.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.AlwaysVisible
        Me.fgCheckSumSHB.Size = New System.Drawing.Size(607, 409)
        Me.fgCheckSumSHB.StyleInfo = resources.GetString("fgCheckSumSHB.StyleInfo")
        Me.fgCheckSumSHB.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
        Me.fgCheckSumSHB.TabIndex = 2
        Me.fgCheckSumSHB.Tree.Indent = 18
        Me.fgCheckSumSHB.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
        '
        'Panel_CheckSHB_Sum2
        '
        Me.Panel_CheckSHB_Sum2.Controls.Add(Me.Label19)
        Me.Panel_CheckSHB_Sum2.Controls.Add(Me.dtpCheckSumSHBEnd)
        Me.Panel_CheckSHB_Sum2.Controls.Add(Me.dtpCheckSumSHBStart)
        Me.Panel_CheckSHB_Sum2.Controls.Add(Me.Label20)
        Me.Panel_CheckSHB_Sum2.Controls.Add(Me.Label17)
        Me.Panel_CheckSHB_Sum2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_CheckSHB_Sum2.Location = New System.Drawing.Point(0, 0)
        Me.Panel_CheckSHB_Sum2.Name = "Panel_CheckSHB_Sum2"
        Me.Panel_CheckSHB_Sum2.Size = New System.Drawing.Size(607, 30)
        Me.Panel_CheckSHB_Sum2.TabIndex = 1
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(121, 8)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(53, 12)
        Me.Label19.TabIndex = 14
        Me.Label19.Text = "日期范围"
        '
        'dtpCheckSumSHBEnd
        '
        Me.dtpCheckSumSHBEnd.Location = New System.Drawing.Point(335, 3)
        Me.dtpCheckSumSHBEnd.Name = "dtpCheckSumSHBEnd"
        Me.dtpCheckSumSHBEnd.Size = New System.Drawing.Size(126, 21)
        Me.dtpCheckSumSHBEnd.TabIndex = 17
        '
        'dtpCheckSumSHBStart
        '
        Me.dtpCheckSumSHBStart.Location = New System.Drawing.Point(180, 3)
        Me.dtpCheckSumSHBStart.Name = "dtpCheckSumSHBStart"
        Me.dtpCheckSumSHBStart.Size = New System.Drawing.Size(126, 21)
        Me.dtpCheckSumSHBStart.TabIndex = 16
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(312, 8)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(17, 12)
        Me.Label20.TabIndex = 15
        Me.Label20.Text = "到"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(7, 8)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(77, 12)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "公司发货数据"
        '
        'fgCheckSumSO
        '
        Me.fgCheckSumSO.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgCheckSumSO.AllowEditing = False
        Me.fgCheckSumSO.AllowFiltering = True
        Me.fgCheckSumSO.AutoClipboard = True
        Me.fgCheckSumSO.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgCheckSumSO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgCheckSumSO.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgCheckSumSO.Location = New System.Drawing.Point(0, 30)
        Me.fgCheckSumSO.Name = "fgCheckSumSO"
        Me.fgCheckSumSO.Rows.DefaultSize = 20
        Me.fgCheckSumSO.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.AlwaysVisible
        Me.fgCheckSumSO.Size = New System.Drawing.Size(651, 409)
        Me.fgCheckSumSO.StyleInfo = resources.GetString("fgCheckSumSO.StyleInfo")
        Me.fgCheckSumSO.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
        Me.fgCheckSumSO.TabIndex = 3
        Me.fgCheckSumSO.Tree.Indent = 18
        Me.fgCheckSumSO.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
        '
        'Panel_CheckSHB_Sum3
        '
        Me.Panel_CheckSHB_Sum3.Controls.Add(Me.Label21)
        Me.Panel_CheckSHB_Sum3.Controls.Add(Me.dtpCheckSumSOEnd)
        Me.Panel_CheckSHB_Sum3.Controls.Add(Me.dtpCheckSumSOStart)
        Me.Panel_CheckSHB_Sum3.Controls.Add(Me.Label22)
        Me.Panel_CheckSHB_Sum3.Controls.Add(Me.Label18)
        Me.Panel_CheckSHB_Sum3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_CheckSHB_Sum3.Location = New System.Drawing.Point(0, 0)
        Me.Panel_CheckSHB_Sum3.Name = "Panel_CheckSHB_Sum3"
        Me.Panel_CheckSHB_Sum3.Size = New System.Drawing.Size(651, 30)
        Me.Panel_CheckSHB_Sum3.TabIndex = 1
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(98, 8)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(53, 12)
        Me.Label21.TabIndex = 14
        Me.Label21.Text = "日期范围"
        '
        'dtpCheckSumSOEnd
        '
        Me.dtpCheckSumSOEnd.Location = New System.Drawing.Point(312, 3)
        Me.dtpCheckSumSOEnd.Name = "dtpCheckSumSOEnd"
        Me.dtpCheckSumSOEnd.Size = New System.Drawing.Size(126, 21)
        Me.dtpCheckSumSOEnd.TabIndex = 17
        '
        'dtpCheckSumSOStart
        '
        Me.dtpCheckSumSOStart.Location = New System.Drawing.Point(157, 3)
        Me.dtpCheckSumSOStart.Name = "dtpCheckSumSOStart"
        Me.dtpCheckSumSOStart.Size = New System.Drawing.Size(126, 21)
        Me.dtpCheckSumSOStart.TabIndex = 16
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(289, 8)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(17, 12)
        Me.Label22.TabIndex = 15
        Me.Label22.Text = "到"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(3, 8)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(53, 12)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "收货数据"
        '
        'Panel_CheckSHB_Sum1
        '
        Me.Panel_CheckSHB_Sum1.Controls.Add(Me.cboCheckSHBSum)
        Me.Panel_CheckSHB_Sum1.Controls.Add(Me.Label48)
        Me.Panel_CheckSHB_Sum1.Controls.Add(Me.btnLoadAcx_Sum)
        Me.Panel_CheckSHB_Sum1.Controls.Add(Me.btnLoadAcx)
        Me.Panel_CheckSHB_Sum1.Controls.Add(Me.btnCheckAcx)
        Me.Panel_CheckSHB_Sum1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_CheckSHB_Sum1.Location = New System.Drawing.Point(0, 0)
        Me.Panel_CheckSHB_Sum1.Name = "Panel_CheckSHB_Sum1"
        Me.Panel_CheckSHB_Sum1.Size = New System.Drawing.Size(1266, 30)
        Me.Panel_CheckSHB_Sum1.TabIndex = 0
        '
        'cboCheckSHBSum
        '
        Me.cboCheckSHBSum.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboCheckSHBSum.FormattingEnabled = True
        Me.cboCheckSHBSum.Location = New System.Drawing.Point(774, 3)
        Me.cboCheckSHBSum.Name = "cboCheckSHBSum"
        Me.cboCheckSHBSum.Size = New System.Drawing.Size(173, 20)
        Me.cboCheckSHBSum.TabIndex = 25
        '
        'Label48
        '
        Me.Label48.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(726, 6)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(41, 12)
        Me.Label48.TabIndex = 24
        Me.Label48.Text = "关键字"
        '
        'btnLoadAcx_Sum
        '
        Me.btnLoadAcx_Sum.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoadAcx_Sum.Location = New System.Drawing.Point(1060, 3)
        Me.btnLoadAcx_Sum.Name = "btnLoadAcx_Sum"
        Me.btnLoadAcx_Sum.Size = New System.Drawing.Size(98, 23)
        Me.btnLoadAcx_Sum.TabIndex = 23
        Me.btnLoadAcx_Sum.Text = "加载日记帐合计"
        Me.btnLoadAcx_Sum.UseVisualStyleBackColor = True
        '
        'btnLoadAcx
        '
        Me.btnLoadAcx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoadAcx.Location = New System.Drawing.Point(952, 3)
        Me.btnLoadAcx.Name = "btnLoadAcx"
        Me.btnLoadAcx.Size = New System.Drawing.Size(101, 23)
        Me.btnLoadAcx.TabIndex = 21
        Me.btnLoadAcx.Text = "加载双方日记帐"
        Me.btnLoadAcx.UseVisualStyleBackColor = True
        '
        'btnCheckAcx
        '
        Me.btnCheckAcx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCheckAcx.Location = New System.Drawing.Point(1164, 3)
        Me.btnCheckAcx.Name = "btnCheckAcx"
        Me.btnCheckAcx.Size = New System.Drawing.Size(95, 23)
        Me.btnCheckAcx.TabIndex = 22
        Me.btnCheckAcx.Text = "核对双方数据"
        Me.btnCheckAcx.UseVisualStyleBackColor = True
        '
        'tpCheckByDelivery
        '
        Me.tpCheckByDelivery.Controls.Add(Me.SplitContainer1)
        Me.tpCheckByDelivery.Controls.Add(Me.Panel_CheckByDeliveryTop)
        Me.tpCheckByDelivery.Location = New System.Drawing.Point(1, 25)
        Me.tpCheckByDelivery.Name = "tpCheckByDelivery"
        Me.tpCheckByDelivery.Size = New System.Drawing.Size(1266, 471)
        Me.tpCheckByDelivery.TabIndex = 1
        Me.tpCheckByDelivery.Text = "发货对比"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 30)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.dgvCheckDelivery)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1266, 441)
        Me.SplitContainer1.SplitterDistance = 420
        Me.SplitContainer1.TabIndex = 1
        '
        'dgvCheckDelivery
        '
        Me.dgvCheckDelivery.AllowUserToAddRows = False
        Me.dgvCheckDelivery.AllowUserToDeleteRows = False
        Me.dgvCheckDelivery.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle57.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle57.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle57.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle57.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle57.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle57.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle57.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCheckDelivery.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle57
        Me.dgvCheckDelivery.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle58.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle58.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle58.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle58.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle58.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle58.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle58.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvCheckDelivery.DefaultCellStyle = DataGridViewCellStyle58
        Me.dgvCheckDelivery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvCheckDelivery.Location = New System.Drawing.Point(0, 0)
        Me.dgvCheckDelivery.Name = "dgvCheckDelivery"
        Me.dgvCheckDelivery.ReadOnly = True
        Me.dgvCheckDelivery.RowTemplate.Height = 23
        Me.dgvCheckDelivery.Size = New System.Drawing.Size(420, 441)
        Me.dgvCheckDelivery.TabIndex = 1
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.dgvCD_Out)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label26)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.dgvCD_In)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label25)
        Me.SplitContainer2.Size = New System.Drawing.Size(842, 441)
        Me.SplitContainer2.SplitterDistance = 182
        Me.SplitContainer2.TabIndex = 0
        '
        'dgvCD_Out
        '
        Me.dgvCD_Out.AllowUserToAddRows = False
        Me.dgvCD_Out.AllowUserToDeleteRows = False
        Me.dgvCD_Out.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle59.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle59.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle59.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle59.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle59.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle59.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle59.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCD_Out.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle59
        Me.dgvCD_Out.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle60.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle60.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle60.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle60.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle60.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle60.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle60.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvCD_Out.DefaultCellStyle = DataGridViewCellStyle60
        Me.dgvCD_Out.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvCD_Out.Location = New System.Drawing.Point(0, 20)
        Me.dgvCD_Out.Name = "dgvCD_Out"
        Me.dgvCD_Out.ReadOnly = True
        Me.dgvCD_Out.RowTemplate.Height = 23
        Me.dgvCD_Out.Size = New System.Drawing.Size(842, 162)
    End Sub

End Class
