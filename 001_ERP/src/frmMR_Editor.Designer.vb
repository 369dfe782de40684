<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMR_Editor
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle30 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle31 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.cmEditor = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.新增一行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmReCalFromThisRowOn = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmInsertMissedMonth = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmInsertPreMonth = New System.Windows.Forms.ToolStripMenuItem()
        Me.scmr = New System.Windows.Forms.SplitContainer()
        Me.dgv = New System.Windows.Forms.DataGridView()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tssMR_Data_Label = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tssMR_Data_Value = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblMR = New System.Windows.Forms.Label()
        Me.dgvSum = New System.Windows.Forms.DataGridView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnLocate = New System.Windows.Forms.Button()
        Me.cboFindString = New System.Windows.Forms.ComboBox()
        Me.lblSum = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.dgvDetails = New System.Windows.Forms.DataGridView()
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.tssDetail_Sum = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblDetail = New System.Windows.Forms.Label()
        Me.cmEditor.SuspendLayout()
        CType(Me.scmr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scmr.Panel1.SuspendLayout()
        Me.scmr.Panel2.SuspendLayout()
        Me.scmr.SuspendLayout()
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.dgvSum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgvDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(12, 15)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(53, 12)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Text = "月报标题"
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(71, 12)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(282, 21)
        Me.txtTitle.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(790, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "查找"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(844, 533)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "保存"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(941, 533)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(12, 538)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(0, 12)
        Me.lblInfo.TabIndex = 4
        '
        'cmEditor
        '
        Me.cmEditor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.新增一行ToolStripMenuItem, Me.删除行ToolStripMenuItem, Me.ToolStripMenuItem1, Me.tsmReCalFromThisRowOn, Me.tsmInsertMissedMonth, Me.tsmInsertPreMonth})
        Me.cmEditor.Name = "cmEditor"
        Me.cmEditor.Size = New System.Drawing.Size(257, 162)
        '
        '新增一行ToolStripMenuItem
        '
        Me.新增一行ToolStripMenuItem.Name = "新增一行ToolStripMenuItem"
        Me.新增一行ToolStripMenuItem.Size = New System.Drawing.Size(256, 26)
        Me.新增一行ToolStripMenuItem.Text = "新增一行(&A)"
        '
        '删除行ToolStripMenuItem
        '
        Me.删除行ToolStripMenuItem.Name = "删除行ToolStripMenuItem"
        Me.删除行ToolStripMenuItem.Size = New System.Drawing.Size(256, 26)
        Me.删除行ToolStripMenuItem.Text = "删除行(&D)"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(253, 6)
        '
        'tsmReCalFromThisRowOn
        '
        Me.tsmReCalFromThisRowOn.Name = "tsmReCalFromThisRowOn"
        Me.tsmReCalFromThisRowOn.Size = New System.Drawing.Size(256, 26)
        Me.tsmReCalFromThisRowOn.Text = "在当前月份之后重算数据"
        '
        'tsmInsertMissedMonth
        '
        Me.tsmInsertMissedMonth.Name = "tsmInsertMissedMonth"
        Me.tsmInsertMissedMonth.Size = New System.Drawing.Size(256, 26)
        Me.tsmInsertMissedMonth.Text = "补充丢失的月份行"
        '
        'tsmInsertPreMonth
        '
        Me.tsmInsertPreMonth.Name = "tsmInsertPreMonth"
        Me.tsmInsertPreMonth.Size = New System.Drawing.Size(256, 26)
        Me.tsmInsertPreMonth.Text = "往前插入月份行"
        '
        'scmr
        '
        Me.scmr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scmr.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.scmr.Location = New System.Drawing.Point(0, 0)
        Me.scmr.Name = "scmr"
        Me.scmr.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scmr.Panel1
        '
        Me.scmr.Panel1.Controls.Add(Me.dgv)
        Me.scmr.Panel1.Controls.Add(Me.StatusStrip1)
        Me.scmr.Panel1.Controls.Add(Me.lblMR)
        '
        'scmr.Panel2
        '
        Me.scmr.Panel2.Controls.Add(Me.dgvSum)
        Me.scmr.Panel2.Controls.Add(Me.Label3)
        Me.scmr.Size = New System.Drawing.Size(803, 488)
        Me.scmr.SplitterDistance = 417
        Me.scmr.TabIndex = 5
        '
        'dgv
        '
        Me.dgv.AllowUserToAddRows = False
        Me.dgv.AllowUserToDeleteRows = False
        Me.dgv.AllowUserToOrderColumns = True
        Me.dgv.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.dgv.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle29.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle29.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle29.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle29.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle29.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle29.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle29
        Me.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv.ContextMenuStrip = Me.cmEditor
        DataGridViewCellStyle30.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle30.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle30.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle30.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle30.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle30.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle30.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgv.DefaultCellStyle = DataGridViewCellStyle30
        Me.dgv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.dgv.Location = New System.Drawing.Point(0, 23)
        Me.dgv.Name = "dgv"
        DataGridViewCellStyle31.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle31.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle31.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle31.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle31.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle31.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle31.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv.RowHeadersDefaultCellStyle = DataGridViewCellStyle31
        Me.dgv.RowTemplate.Height = 23
        Me.dgv.Size = New System.Drawing.Size(803, 368)
        Me.dgv.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssMR_Data_Label, Me.tssMR_Data_Value})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 391)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(803, 26)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tssMR_Data_Label
        '
        Me.tssMR_Data_Label.Name = "tssMR_Data_Label"
        Me.tssMR_Data_Label.Size = New System.Drawing.Size(78, 21)
        Me.tssMR_Data_Label.Text = "月报数据:"
        '
        'tssMR_Data_Value
        '
        Me.tssMR_Data_Value.Name = "tssMR_Data_Value"
        Me.tssMR_Data_Value.Size = New System.Drawing.Size(0, 21)
        '
        'lblMR
        '
        Me.lblMR.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.lblMR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMR.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblMR.Location = New System.Drawing.Point(0, 0)
        Me.lblMR.Name = "lblMR"
        Me.lblMR.Size = New System.Drawing.Size(803, 23)
        Me.lblMR.TabIndex = 1
        Me.lblMR.Text = "月报内容"
        Me.lblMR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dgvSum
        '
        Me.dgvSum.AllowUserToAddRows = False
        Me.dgvSum.AllowUserToDeleteRows = False
        Me.dgvSum.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.dgvSum.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle32.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle32.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle32.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle32.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle32.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle32.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSum.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle32
        Me.dgvSum.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSum.ColumnHeadersVisible = False
        DataGridViewCellStyle33.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle33.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle33.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle33.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle33.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle33.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle33.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvSum.DefaultCellStyle = DataGridViewCellStyle33
        Me.dgvSum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvSum.Location = New System.Drawing.Point(0, 23)
        Me.dgvSum.Name = "dgvSum"
        Me.dgvSum.ReadOnly = True
        DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle34.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle34.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle34.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle34.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle34.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle34.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSum.RowHeadersDefaultCellStyle = DataGridViewCellStyle34
        Me.dgvSum.RowTemplate.Height = 23
        Me.dgvSum.Size = New System.Drawing.Size(803, 44)
        Me.dgvSum.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(803, 23)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "数据汇总"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnLocate
        '
        Me.btnLocate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLocate.Location = New System.Drawing.Point(959, 10)
        Me.btnLocate.Name = "btnLocate"
        Me.btnLocate.Size = New System.Drawing.Size(57, 20)
        Me.btnLocate.TabIndex = 6
        Me.btnLocate.Text = "定位"
        Me.btnLocate.UseVisualStyleBackColor = True
        '
        'cboFindString
        '
        Me.cboFindString.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboFindString.FormattingEnabled = True
        Me.cboFindString.Location = New System.Drawing.Point(825, 10)
        Me.cboFindString.Name = "cboFindString"
        Me.cboFindString.Size = New System.Drawing.Size(128, 20)
        Me.cboFindString.TabIndex = 7
        '
        'lblSum
        '
        Me.lblSum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSum.AutoSize = True
        Me.lblSum.Location = New System.Drawing.Point(12, 538)
        Me.lblSum.Name = "lblSum"
        Me.lblSum.Size = New System.Drawing.Size(0, 12)
        Me.lblSum.TabIndex = 1
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 39)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.scmr)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgvDetails)
        Me.SplitContainer1.Panel2.Controls.Add(Me.StatusStrip2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblDetail)
        Me.SplitContainer1.Size = New System.Drawing.Size(1004, 488)
        Me.SplitContainer1.SplitterDistance = 803
        Me.SplitContainer1.TabIndex = 8
        '
        'dgvDetails
        '
        Me.dgvDetails.AllowUserToAddRows = False
        Me.dgvDetails.AllowUserToDeleteRows = False
        Me.dgvDetails.AllowUserToOrderColumns = True
        Me.dgvDetails.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.dgvDetails.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle35.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle35.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle35.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle35.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle35.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle35.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle35.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDetails.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle35
        Me.dgvDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDetails.ContextMenuStrip = Me.cmEditor
        DataGridViewCellStyle36.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle36.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle36.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle36.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle36.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle36.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle36.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvDetails.DefaultCellStyle = DataGridViewCellStyle36
        Me.dgvDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvDetails.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.dgvDetails.Location = New System.Drawing.Point(0, 23)
        Me.dgvDetails.Name = "dgvDetails"
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle37.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle37.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle37.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle37.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle37.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle37.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDetails.RowHeadersDefaultCellStyle = DataGridViewCellStyle37
        Me.dgvDetails.RowTemplate.Height = 23
        Me.dgvDetails.Size = New System.Drawing.Size(197, 439)
        Me.dgvDetails.TabIndex = 3
        '
        'StatusStrip2
        '
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssDetail_Sum})
        Me.StatusStrip2.Location = New System.Drawing.Point(0, 462)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(197, 26)
        Me.StatusStrip2.SizingGrip = False
        Me.StatusStrip2.TabIndex = 4
        Me.StatusStrip2.Text = "StatusStrip2"
        '
        'tssDetail_Sum
        '
        Me.tssDetail_Sum.Name = "tssDetail_Sum"
        Me.tssDetail_Sum.Size = New System.Drawing.Size(182, 21)
        Me.tssDetail_Sum.Spring = True
        Me.tssDetail_Sum.Text = "明细汇总"
        Me.tssDetail_Sum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDetail
        '
        Me.lblDetail.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.lblDetail.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDetail.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDetail.Location = New System.Drawing.Point(0, 0)
        Me.lblDetail.Name = "lblDetail"
        Me.lblDetail.Size = New System.Drawing.Size(197, 23)
        Me.lblDetail.TabIndex = 2
        Me.lblDetail.Text = "明细"
        Me.lblDetail.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmMR_Editor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(1028, 568)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.lblSum)
        Me.Controls.Add(Me.cboFindString)
        Me.Controls.Add(Me.btnLocate)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "frmMR_Editor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "月报编辑器"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.cmEditor.ResumeLayout(False)
        Me.scmr.Panel1.ResumeLayout(False)
        Me.scmr.Panel1.PerformLayout()
        Me.scmr.Panel2.ResumeLayout(False)
        CType(Me.scmr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scmr.ResumeLayout(False)
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.dgvSum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgvDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents cmEditor As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 新增一行ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 删除行ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents scmr As System.Windows.Forms.SplitContainer
    Friend WithEvents dgv As System.Windows.Forms.DataGridView
    Friend WithEvents dgvSum As System.Windows.Forms.DataGridView
    Friend WithEvents btnLocate As System.Windows.Forms.Button
    Friend WithEvents cboFindString As System.Windows.Forms.ComboBox
    Friend WithEvents lblSum As System.Windows.Forms.Label
    Friend WithEvents tsmReCalFromThisRowOn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lblMR As System.Windows.Forms.Label
    Friend WithEvents lblDetail As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tssMR_Data_Label As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents dgvDetails As System.Windows.Forms.DataGridView
    Friend WithEvents tssMR_Data_Value As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip2 As System.Windows.Forms.StatusStrip
    Friend WithEvents tssDetail_Sum As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsmInsertMissedMonth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmInsertPreMonth As System.Windows.Forms.ToolStripMenuItem
End Class
