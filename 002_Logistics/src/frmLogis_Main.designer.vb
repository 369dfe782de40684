<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogis_Main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogis_Main))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tcDelivery = New System.Windows.Forms.TabControl()
        Me.tpDelivery_Record = New System.Windows.Forms.TabPage()
        Me.scDelivery_Record = New System.Windows.Forms.SplitContainer()
        Me.btnCombine = New System.Windows.Forms.Button()
        Me.btnQueryStatus = New System.Windows.Forms.Button()
        Me.btnArrive = New System.Windows.Forms.Button()
        Me.btnDeleteEmptyLogis = New System.Windows.Forms.Button()
        Me.btnLogisFee_Detail = New System.Windows.Forms.Button()
        Me.btnModify = New System.Windows.Forms.Button()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.cboDeliveryFilter = New System.Windows.Forms.ComboBox()
        Me.btnDelivery_Query = New System.Windows.Forms.Button()
        Me.cboDelivery_Date = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.scDR = New System.Windows.Forms.SplitContainer()
        Me.cfgDelivery = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cmDelivery = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmNewDelivery = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmCopyDelivery = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmUpdateDelivery = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmDeleteEmptyDelivery = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmDeliveryFee = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmQueryDeliveryStatus = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmDeliveryDone = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmDeliveryUndone = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmExceptionQuery = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmExceptionQuery_ByYear = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmExceptionQuery_ByMonth = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmExceptionQuery_ByDay = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.dgvPallets = New System.Windows.Forms.DataGridView()
        Me.lblPallets = New System.Windows.Forms.Label()
        Me.cfgAcs = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnDivideDelivery = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tpDelivery_Logist = New System.Windows.Forms.TabPage()
        Me.scLogis = New System.Windows.Forms.SplitContainer()
        Me.dgvLog = New System.Windows.Forms.DataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnQueryLogis = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tpDelivery_Sum = New System.Windows.Forms.TabPage()
        Me.scDelivery_Sum1 = New System.Windows.Forms.SplitContainer()
        Me.btnLocate_Delivery_Sum = New System.Windows.Forms.Button()
        Me.cboLocate_Delivery_Sum = New System.Windows.Forms.ComboBox()
        Me.btnLoad_Delivery_Monthly_Current_Customer = New System.Windows.Forms.Button()
        Me.btnLoad_Delivery_Monthly_All_Customer = New System.Windows.Forms.Button()
        Me.dtpDelivery_Monthly = New System.Windows.Forms.DateTimePicker()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.scDelivery_Sum2 = New System.Windows.Forms.SplitContainer()
        Me.dgvDelivery_Month_Sum = New System.Windows.Forms.DataGridView()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.SplitContainer9 = New System.Windows.Forms.SplitContainer()
        Me.dgvDelivery_Month_Sum_Detail = New System.Windows.Forms.DataGridView()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.dgvDelivery_Month_Sum_Detail2 = New System.Windows.Forms.DataGridView()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.tpDelivery_Company = New System.Windows.Forms.TabPage()
        Me.scDelivery_Company = New System.Windows.Forms.SplitContainer()
        Me.dgvLC = New System.Windows.Forms.DataGridView()
        Me.cmLogistics_Company = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.新的物流公司ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.修改物流公司信息ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tpDelivery_Fee = New System.Windows.Forms.TabPage()
        Me.btnDelivery_Fee = New System.Windows.Forms.Button()
        Me.cboDelivery_Fee = New System.Windows.Forms.ComboBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tvBu = New System.Windows.Forms.TreeView()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tssCompany = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tssSum = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tcDelivery.SuspendLayout()
        Me.tpDelivery_Record.SuspendLayout()
        CType(Me.scDelivery_Record, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDelivery_Record.Panel1.SuspendLayout()
        Me.scDelivery_Record.Panel2.SuspendLayout()
        Me.scDelivery_Record.SuspendLayout()
        CType(Me.scDR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDR.Panel1.SuspendLayout()
        Me.scDR.Panel2.SuspendLayout()
        Me.scDR.SuspendLayout()
        CType(Me.cfgDelivery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmDelivery.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.dgvPallets, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cfgAcs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpDelivery_Logist.SuspendLayout()
        CType(Me.scLogis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scLogis.Panel1.SuspendLayout()
        Me.scLogis.Panel2.SuspendLayout()
        Me.scLogis.SuspendLayout()
        CType(Me.dgvLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.SuspendLayout()
        Me.tpDelivery_Sum.SuspendLayout()
        CType(Me.scDelivery_Sum1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDelivery_Sum1.Panel1.SuspendLayout()
        Me.scDelivery_Sum1.Panel2.SuspendLayout()
        Me.scDelivery_Sum1.SuspendLayout()
        CType(Me.scDelivery_Sum2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDelivery_Sum2.Panel1.SuspendLayout()
        Me.scDelivery_Sum2.Panel2.SuspendLayout()
        Me.scDelivery_Sum2.SuspendLayout()
        CType(Me.dgvDelivery_Month_Sum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer9.Panel1.SuspendLayout()
        Me.SplitContainer9.Panel2.SuspendLayout()
        Me.SplitContainer9.SuspendLayout()
        CType(Me.dgvDelivery_Month_Sum_Detail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvDelivery_Month_Sum_Detail2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpDelivery_Company.SuspendLayout()
        CType(Me.scDelivery_Company, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDelivery_Company.Panel1.SuspendLayout()
        Me.scDelivery_Company.SuspendLayout()
        CType(Me.dgvLC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmLogistics_Company.SuspendLayout()
        Me.tpDelivery_Fee.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcDelivery
        '
        Me.tcDelivery.Controls.Add(Me.tpDelivery_Record)
        Me.tcDelivery.Controls.Add(Me.tpDelivery_Logist)
        Me.tcDelivery.Controls.Add(Me.tpDelivery_Sum)
        Me.tcDelivery.Controls.Add(Me.tpDelivery_Company)
        Me.tcDelivery.Controls.Add(Me.tpDelivery_Fee)
        Me.tcDelivery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcDelivery.Location = New System.Drawing.Point(0, 0)
        Me.tcDelivery.Name = "tcDelivery"
        Me.tcDelivery.SelectedIndex = 0
        Me.tcDelivery.Size = New System.Drawing.Size(1283, 819)
        Me.tcDelivery.TabIndex = 8
        '
        'tpDelivery_Record
        '
        Me.tpDelivery_Record.Controls.Add(Me.scDelivery_Record)
        Me.tpDelivery_Record.Location = New System.Drawing.Point(4, 22)
        Me.tpDelivery_Record.Name = "tpDelivery_Record"
        Me.tpDelivery_Record.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDelivery_Record.Size = New System.Drawing.Size(1275, 793)
        Me.tpDelivery_Record.TabIndex = 1
        Me.tpDelivery_Record.Text = "仓库发货记录"
        Me.tpDelivery_Record.UseVisualStyleBackColor = True
        '
        'scDelivery_Record
        '
        Me.scDelivery_Record.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDelivery_Record.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scDelivery_Record.IsSplitterFixed = True
        Me.scDelivery_Record.Location = New System.Drawing.Point(3, 3)
        Me.scDelivery_Record.Name = "scDelivery_Record"
        Me.scDelivery_Record.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scDelivery_Record.Panel1
        '
        Me.scDelivery_Record.Panel1.Controls.Add(Me.btnCombine)
        Me.scDelivery_Record.Panel1.Controls.Add(Me.btnQueryStatus)
        Me.scDelivery_Record.Panel1.Controls.Add(Me.btnArrive)
        Me.scDelivery_Record.Panel1.Controls.Add(Me.btnDeleteEmptyLogis)
        Me.scDelivery_Record.Panel1.Controls.Add(Me.btnLogisFee_Detail)
        Me.scDelivery_Record.Panel1.Controls.Add(Me.btnModify)
        Me.scDelivery_Record.Panel1.Controls.Add(Me.btnNew)
        Me.scDelivery_Record.Panel1.Controls.Add(Me.Label47)
        Me.scDelivery_Record.Panel1.Controls.Add(Me.cboDeliveryFilter)
        Me.scDelivery_Record.Panel1.Controls.Add(Me.btnDelivery_Query)
        Me.scDelivery_Record.Panel1.Controls.Add(Me.cboDelivery_Date)
        Me.scDelivery_Record.Panel1.Controls.Add(Me.Label10)
        '
        'scDelivery_Record.Panel2
        '
        Me.scDelivery_Record.Panel2.Controls.Add(Me.scDR)
        Me.scDelivery_Record.Size = New System.Drawing.Size(1269, 787)
        Me.scDelivery_Record.SplitterDistance = 42
        Me.scDelivery_Record.TabIndex = 7
        '
        'btnCombine
        '
        Me.btnCombine.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCombine.Location = New System.Drawing.Point(1195, 10)
        Me.btnCombine.Name = "btnCombine"
        Me.btnCombine.Size = New System.Drawing.Size(74, 23)
        Me.btnCombine.TabIndex = 225
        Me.btnCombine.Text = "合并"
        Me.btnCombine.UseVisualStyleBackColor = True
        '
        'btnQueryStatus
        '
        Me.btnQueryStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQueryStatus.Location = New System.Drawing.Point(1039, 11)
        Me.btnQueryStatus.Name = "btnQueryStatus"
        Me.btnQueryStatus.Size = New System.Drawing.Size(74, 23)
        Me.btnQueryStatus.TabIndex = 225
        Me.btnQueryStatus.Text = "查询状态"
        Me.btnQueryStatus.UseVisualStyleBackColor = True
        '
        'btnArrive
        '
        Me.btnArrive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnArrive.Location = New System.Drawing.Point(1117, 10)
        Me.btnArrive.Name = "btnArrive"
        Me.btnArrive.Size = New System.Drawing.Size(74, 23)
        Me.btnArrive.TabIndex = 224
        Me.btnArrive.Text = "到达"
        Me.btnArrive.UseVisualStyleBackColor = True
        '
        'btnDeleteEmptyLogis
        '
        Me.btnDeleteEmptyLogis.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteEmptyLogis.Location = New System.Drawing.Point(787, 10)
        Me.btnDeleteEmptyLogis.Name = "btnDeleteEmptyLogis"
        Me.btnDeleteEmptyLogis.Size = New System.Drawing.Size(120, 23)
        Me.btnDeleteEmptyLogis.TabIndex = 223
        Me.btnDeleteEmptyLogis.Text = "删除空物流信息"
        Me.btnDeleteEmptyLogis.UseVisualStyleBackColor = True
        '
        'btnLogisFee_Detail
        '
        Me.btnLogisFee_Detail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLogisFee_Detail.Location = New System.Drawing.Point(913, 11)
        Me.btnLogisFee_Detail.Name = "btnLogisFee_Detail"
        Me.btnLogisFee_Detail.Size = New System.Drawing.Size(120, 23)
        Me.btnLogisFee_Detail.TabIndex = 221
        Me.btnLogisFee_Detail.Text = "输入物流费用明细"
        Me.btnLogisFee_Detail.UseVisualStyleBackColor = True
        '
        'btnModify
        '
        Me.btnModify.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnModify.Location = New System.Drawing.Point(661, 10)
        Me.btnModify.Name = "btnModify"
        Me.btnModify.Size = New System.Drawing.Size(120, 23)
        Me.btnModify.TabIndex = 221
        Me.btnModify.Text = "更正物流信息"
        Me.btnModify.UseVisualStyleBackColor = True
        '
        'btnNew
        '
        Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNew.Location = New System.Drawing.Point(535, 10)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(120, 23)
        Me.btnNew.TabIndex = 222
        Me.btnNew.Text = "新建物流服务"
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(200, 16)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(29, 12)
        Me.Label47.TabIndex = 12
        Me.Label47.Text = "筛选"
        '
        'cboDeliveryFilter
        '
        Me.cboDeliveryFilter.FormattingEnabled = True
        Me.cboDeliveryFilter.Location = New System.Drawing.Point(235, 13)
        Me.cboDeliveryFilter.Name = "cboDeliveryFilter"
        Me.cboDeliveryFilter.Size = New System.Drawing.Size(138, 20)
        Me.cboDeliveryFilter.TabIndex = 13
        '
        'btnDelivery_Query
        '
        Me.btnDelivery_Query.Location = New System.Drawing.Point(379, 11)
        Me.btnDelivery_Query.Name = "btnDelivery_Query"
        Me.btnDelivery_Query.Size = New System.Drawing.Size(75, 23)
        Me.btnDelivery_Query.TabIndex = 7
        Me.btnDelivery_Query.Text = "查询"
        Me.btnDelivery_Query.UseVisualStyleBackColor = True
        '
        'cboDelivery_Date
        '
        Me.cboDelivery_Date.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDelivery_Date.FormattingEnabled = True
        Me.cboDelivery_Date.Items.AddRange(New Object() {"不限", "本月", "上月", "上上月", "本年", "去年", "前年", "前年以前"})
        Me.cboDelivery_Date.Location = New System.Drawing.Point(74, 13)
        Me.cboDelivery_Date.Name = "cboDelivery_Date"
        Me.cboDelivery_Date.Size = New System.Drawing.Size(121, 20)
        Me.cboDelivery_Date.TabIndex = 4
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(15, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(53, 12)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "发货日期"
        '
        'scDR
        '
        Me.scDR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDR.Location = New System.Drawing.Point(0, 0)
        Me.scDR.Name = "scDR"
        '
        'scDR.Panel1
        '
        Me.scDR.Panel1.Controls.Add(Me.cfgDelivery)
        Me.scDR.Panel1.Controls.Add(Me.Label19)
        '
        'scDR.Panel2
        '
        Me.scDR.Panel2.Controls.Add(Me.SplitContainer2)
        Me.scDR.Size = New System.Drawing.Size(1269, 741)
        Me.scDR.SplitterDistance = 1006
        Me.scDR.TabIndex = 6
        '
        'cfgDelivery
        '
        Me.cfgDelivery.AllowEditing = False
        Me.cfgDelivery.AllowFiltering = True
        Me.cfgDelivery.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.cfgDelivery.AutoClipboard = True
        Me.cfgDelivery.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.cfgDelivery.ContextMenuStrip = Me.cmDelivery
        Me.cfgDelivery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgDelivery.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.cfgDelivery.Location = New System.Drawing.Point(0, 23)
        Me.cfgDelivery.Name = "cfgDelivery"
        Me.cfgDelivery.Rows.DefaultSize = 20
        Me.cfgDelivery.Size = New System.Drawing.Size(1006, 718)
        Me.cfgDelivery.StyleInfo = resources.GetString("cfgDelivery.StyleInfo")
        Me.cfgDelivery.TabIndex = 7
        '
        'cmDelivery
        '
        Me.cmDelivery.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmNewDelivery, Me.tsmCopyDelivery, Me.tsmUpdateDelivery, Me.tsmDeleteEmptyDelivery, Me.ToolStripSeparator1, Me.tsmDeliveryFee, Me.ToolStripSeparator2, Me.tsmQueryDeliveryStatus, Me.ToolStripSeparator3, Me.tsmDeliveryDone, Me.tsmDeliveryUndone, Me.ToolStripSeparator4, Me.tsmExceptionQuery})
        Me.cmDelivery.Name = "cmDelivery"
        Me.cmDelivery.Size = New System.Drawing.Size(209, 262)
        '
        'tsmNewDelivery
        '
        Me.tsmNewDelivery.Name = "tsmNewDelivery"
        Me.tsmNewDelivery.Size = New System.Drawing.Size(208, 26)
        Me.tsmNewDelivery.Text = "新建物流服务"
        '
        'tsmCopyDelivery
        '
        Me.tsmCopyDelivery.Name = "tsmCopyDelivery"
        Me.tsmCopyDelivery.Size = New System.Drawing.Size(208, 26)
        Me.tsmCopyDelivery.Text = "复制新建物流服务"
        '
        'tsmUpdateDelivery
        '
        Me.tsmUpdateDelivery.Name = "tsmUpdateDelivery"
        Me.tsmUpdateDelivery.Size = New System.Drawing.Size(208, 26)
        Me.tsmUpdateDelivery.Text = "更正物流服务"
        '
        'tsmDeleteEmptyDelivery
        '
        Me.tsmDeleteEmptyDelivery.Name = "tsmDeleteEmptyDelivery"
        Me.tsmDeleteEmptyDelivery.Size = New System.Drawing.Size(208, 26)
        Me.tsmDeleteEmptyDelivery.Text = "删除空物流信息"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(205, 6)
        '
        'tsmDeliveryFee
        '
        Me.tsmDeliveryFee.Name = "tsmDeliveryFee"
        Me.tsmDeliveryFee.Size = New System.Drawing.Size(208, 26)
        Me.tsmDeliveryFee.Text = "输入物流费用明细"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(205, 6)
        '
        'tsmQueryDeliveryStatus
        '
        Me.tsmQueryDeliveryStatus.Name = "tsmQueryDeliveryStatus"
        Me.tsmQueryDeliveryStatus.Size = New System.Drawing.Size(208, 26)
        Me.tsmQueryDeliveryStatus.Text = "查询快递状态"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(205, 6)
        '
        'tsmDeliveryDone
        '
        Me.tsmDeliveryDone.Name = "tsmDeliveryDone"
        Me.tsmDeliveryDone.Size = New System.Drawing.Size(208, 26)
        Me.tsmDeliveryDone.Text = "到达"
        '
        'tsmDeliveryUndone
        '
        Me.tsmDeliveryUndone.Name = "tsmDeliveryUndone"
        Me.tsmDeliveryUndone.Size = New System.Drawing.Size(208, 26)
        Me.tsmDeliveryUndone.Text = "撤销到达"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(205, 6)
        '
        'tsmExceptionQuery
        '
        Me.tsmExceptionQuery.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmExceptionQuery_ByYear, Me.tsmExceptionQuery_ByMonth, Me.tsmExceptionQuery_ByDay})
        Me.tsmExceptionQuery.Name = "tsmExceptionQuery"
        Me.tsmExceptionQuery.Size = New System.Drawing.Size(208, 26)
        Me.tsmExceptionQuery.Text = "异常查询"
        '
        'tsmExceptionQuery_ByYear
        '
        Me.tsmExceptionQuery_ByYear.Name = "tsmExceptionQuery_ByYear"
        Me.tsmExceptionQuery_ByYear.Size = New System.Drawing.Size(176, 26)
        Me.tsmExceptionQuery_ByYear.Text = "跨年错误"
        Me.tsmExceptionQuery_ByYear.ToolTipText = "发货日期与单据出库日期"
        '
        'tsmExceptionQuery_ByMonth
        '
        Me.tsmExceptionQuery_ByMonth.Name = "tsmExceptionQuery_ByMonth"
        Me.tsmExceptionQuery_ByMonth.Size = New System.Drawing.Size(176, 26)
        Me.tsmExceptionQuery_ByMonth.Text = "跨月错误"
        Me.tsmExceptionQuery_ByMonth.ToolTipText = "发货日期与单据出库日期"
        '
        'tsmExceptionQuery_ByDay
        '
        Me.tsmExceptionQuery_ByDay.Name = "tsmExceptionQuery_ByDay"
        Me.tsmExceptionQuery_ByDay.Size = New System.Drawing.Size(176, 26)
        Me.tsmExceptionQuery_ByDay.Text = "日期不同错误"
        Me.tsmExceptionQuery_ByDay.ToolTipText = "发货日期与单据出库日期"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label19.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label19.Location = New System.Drawing.Point(0, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(1006, 23)
        Me.Label19.TabIndex = 6
        Me.Label19.Text = "发货记录"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.SplitContainer2.Panel1.Controls.Add(Me.dgvPallets)
        Me.SplitContainer2.Panel1.Controls.Add(Me.lblPallets)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.cfgAcs)
        Me.SplitContainer2.Panel2.Controls.Add(Me.btnDivideDelivery)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer2.Size = New System.Drawing.Size(259, 741)
        Me.SplitContainer2.SplitterDistance = 287
        Me.SplitContainer2.TabIndex = 8
        '
        'dgvPallets
        '
        Me.dgvPallets.AllowUserToAddRows = False
        Me.dgvPallets.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.dgvPallets.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvPallets.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvPallets.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvPallets.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvPallets.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgvPallets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvPallets.Location = New System.Drawing.Point(0, 23)
        Me.dgvPallets.Name = "dgvPallets"
        Me.dgvPallets.ReadOnly = True
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvPallets.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvPallets.RowTemplate.Height = 23
        Me.dgvPallets.Size = New System.Drawing.Size(259, 264)
        Me.dgvPallets.TabIndex = 8
        '
        'lblPallets
        '
        Me.lblPallets.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPallets.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPallets.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPallets.Location = New System.Drawing.Point(0, 0)
        Me.lblPallets.Name = "lblPallets"
        Me.lblPallets.Size = New System.Drawing.Size(259, 23)
        Me.lblPallets.TabIndex = 9
        Me.lblPallets.Text = "包装清单"
        Me.lblPallets.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cfgAcs
        '
        Me.cfgAcs.AllowEditing = False
        Me.cfgAcs.AllowFiltering = True
        Me.cfgAcs.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Me.cfgAcs.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.cfgAcs.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.cfgAcs.AutoClipboard = True
        Me.cfgAcs.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.cfgAcs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgAcs.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.cfgAcs.Location = New System.Drawing.Point(0, 23)
        Me.cfgAcs.Name = "cfgAcs"
        Me.cfgAcs.Rows.DefaultSize = 20
        Me.cfgAcs.Size = New System.Drawing.Size(259, 427)
        Me.cfgAcs.StyleInfo = resources.GetString("cfgAcs.StyleInfo")
        Me.cfgAcs.TabIndex = 11
        '
        'btnDivideDelivery
        '
        Me.btnDivideDelivery.Location = New System.Drawing.Point(63, 0)
        Me.btnDivideDelivery.Name = "btnDivideDelivery"
        Me.btnDivideDelivery.Size = New System.Drawing.Size(143, 23)
        Me.btnDivideDelivery.TabIndex = 10
        Me.btnDivideDelivery.Text = "分离到新物流服务"
        Me.btnDivideDelivery.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(259, 23)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "货物清单"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tpDelivery_Logist
        '
        Me.tpDelivery_Logist.Controls.Add(Me.scLogis)
        Me.tpDelivery_Logist.Location = New System.Drawing.Point(4, 22)
        Me.tpDelivery_Logist.Name = "tpDelivery_Logist"
        Me.tpDelivery_Logist.Size = New System.Drawing.Size(1275, 797)
        Me.tpDelivery_Logist.TabIndex = 4
        Me.tpDelivery_Logist.Text = "物流结算记录"
        Me.tpDelivery_Logist.UseVisualStyleBackColor = True
        '
        'scLogis
        '
        Me.scLogis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scLogis.Location = New System.Drawing.Point(0, 0)
        Me.scLogis.Name = "scLogis"
        '
        'scLogis.Panel1
        '
        Me.scLogis.Panel1.Controls.Add(Me.dgvLog)
        Me.scLogis.Panel1.Controls.Add(Me.Panel1)
        Me.scLogis.Panel1.Controls.Add(Me.Label2)
        '
        'scLogis.Panel2
        '
        Me.scLogis.Panel2.Controls.Add(Me.SplitContainer3)
        Me.scLogis.Panel2.Controls.Add(Me.Label3)
        Me.scLogis.Size = New System.Drawing.Size(1275, 797)
        Me.scLogis.SplitterDistance = 651
        Me.scLogis.TabIndex = 0
        '
        'dgvLog
        '
        Me.dgvLog.AllowUserToAddRows = False
        Me.dgvLog.AllowUserToDeleteRows = False
        Me.dgvLog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvLog.Location = New System.Drawing.Point(0, 71)
        Me.dgvLog.Name = "dgvLog"
        Me.dgvLog.ReadOnly = True
        Me.dgvLog.RowTemplate.Height = 23
        Me.dgvLog.Size = New System.Drawing.Size(651, 726)
        Me.dgvLog.TabIndex = 9
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ComboBox1)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.btnQueryLogis)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 23)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(651, 48)
        Me.Panel1.TabIndex = 8
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"不限", "本月", "上月", "上上月", "本年", "去年", "前年", "前年以前"})
        Me.ComboBox1.Location = New System.Drawing.Point(73, 16)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(121, 20)
        Me.ComboBox1.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "发货日期"
        '
        'btnQueryLogis
        '
        Me.btnQueryLogis.Location = New System.Drawing.Point(200, 14)
        Me.btnQueryLogis.Name = "btnQueryLogis"
        Me.btnQueryLogis.Size = New System.Drawing.Size(75, 23)
        Me.btnQueryLogis.TabIndex = 0
        Me.btnQueryLogis.Text = "查询"
        Me.btnQueryLogis.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(651, 23)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "物流记录"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 23)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer3.Size = New System.Drawing.Size(620, 774)
        Me.SplitContainer3.SplitterDistance = 283
        Me.SplitContainer3.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(620, 23)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "关联仓库发货记录"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tpDelivery_Sum
        '
        Me.tpDelivery_Sum.Controls.Add(Me.scDelivery_Sum1)
        Me.tpDelivery_Sum.Location = New System.Drawing.Point(4, 22)
        Me.tpDelivery_Sum.Name = "tpDelivery_Sum"
        Me.tpDelivery_Sum.Size = New System.Drawing.Size(1275, 797)
        Me.tpDelivery_Sum.TabIndex = 3
        Me.tpDelivery_Sum.Text = "发货汇总"
        Me.tpDelivery_Sum.UseVisualStyleBackColor = True
        '
        'scDelivery_Sum1
        '
        Me.scDelivery_Sum1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.scDelivery_Sum1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDelivery_Sum1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scDelivery_Sum1.IsSplitterFixed = True
        Me.scDelivery_Sum1.Location = New System.Drawing.Point(0, 0)
        Me.scDelivery_Sum1.Name = "scDelivery_Sum1"
        Me.scDelivery_Sum1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scDelivery_Sum1.Panel1
        '
        Me.scDelivery_Sum1.Panel1.Controls.Add(Me.btnLocate_Delivery_Sum)
        Me.scDelivery_Sum1.Panel1.Controls.Add(Me.cboLocate_Delivery_Sum)
        Me.scDelivery_Sum1.Panel1.Controls.Add(Me.btnLoad_Delivery_Monthly_Current_Customer)
        Me.scDelivery_Sum1.Panel1.Controls.Add(Me.btnLoad_Delivery_Monthly_All_Customer)
        Me.scDelivery_Sum1.Panel1.Controls.Add(Me.dtpDelivery_Monthly)
        Me.scDelivery_Sum1.Panel1.Controls.Add(Me.Label48)
        '
        'scDelivery_Sum1.Panel2
        '
        Me.scDelivery_Sum1.Panel2.Controls.Add(Me.scDelivery_Sum2)
        Me.scDelivery_Sum1.Size = New System.Drawing.Size(1275, 797)
        Me.scDelivery_Sum1.SplitterDistance = 42
        Me.scDelivery_Sum1.TabIndex = 0
        '
        'btnLocate_Delivery_Sum
        '
        Me.btnLocate_Delivery_Sum.Location = New System.Drawing.Point(575, 11)
        Me.btnLocate_Delivery_Sum.Name = "btnLocate_Delivery_Sum"
        Me.btnLocate_Delivery_Sum.Size = New System.Drawing.Size(44, 23)
        Me.btnLocate_Delivery_Sum.TabIndex = 5
        Me.btnLocate_Delivery_Sum.Text = "定位"
        Me.btnLocate_Delivery_Sum.UseVisualStyleBackColor = True
        '
        'cboLocate_Delivery_Sum
        '
        Me.cboLocate_Delivery_Sum.FormattingEnabled = True
        Me.cboLocate_Delivery_Sum.Location = New System.Drawing.Point(448, 12)
        Me.cboLocate_Delivery_Sum.Name = "cboLocate_Delivery_Sum"
        Me.cboLocate_Delivery_Sum.Size = New System.Drawing.Size(121, 20)
        Me.cboLocate_Delivery_Sum.TabIndex = 4
        '
        'btnLoad_Delivery_Monthly_Current_Customer
        '
        Me.btnLoad_Delivery_Monthly_Current_Customer.Location = New System.Drawing.Point(291, 10)
        Me.btnLoad_Delivery_Monthly_Current_Customer.Name = "btnLoad_Delivery_Monthly_Current_Customer"
        Me.btnLoad_Delivery_Monthly_Current_Customer.Size = New System.Drawing.Size(114, 23)
        Me.btnLoad_Delivery_Monthly_Current_Customer.TabIndex = 3
        Me.btnLoad_Delivery_Monthly_Current_Customer.Text = "加载(当前客户)"
        Me.btnLoad_Delivery_Monthly_Current_Customer.UseVisualStyleBackColor = True
        '
        'btnLoad_Delivery_Monthly_All_Customer
        '
        Me.btnLoad_Delivery_Monthly_All_Customer.Location = New System.Drawing.Point(176, 10)
        Me.btnLoad_Delivery_Monthly_All_Customer.Name = "btnLoad_Delivery_Monthly_All_Customer"
        Me.btnLoad_Delivery_Monthly_All_Customer.Size = New System.Drawing.Size(107, 23)
        Me.btnLoad_Delivery_Monthly_All_Customer.TabIndex = 2
        Me.btnLoad_Delivery_Monthly_All_Customer.Text = "加载(所有客户)"
        Me.btnLoad_Delivery_Monthly_All_Customer.UseVisualStyleBackColor = True
        '
        'dtpDelivery_Monthly
        '
        Me.dtpDelivery_Monthly.CustomFormat = "yyyy 年 MM 月"
        Me.dtpDelivery_Monthly.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDelivery_Monthly.Location = New System.Drawing.Point(45, 12)
        Me.dtpDelivery_Monthly.Name = "dtpDelivery_Monthly"
        Me.dtpDelivery_Monthly.Size = New System.Drawing.Size(124, 21)
        Me.dtpDelivery_Monthly.TabIndex = 1
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(7, 16)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(29, 12)
        Me.Label48.TabIndex = 0
        Me.Label48.Text = "月份"
        '
        'scDelivery_Sum2
        '
        Me.scDelivery_Sum2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDelivery_Sum2.Location = New System.Drawing.Point(0, 0)
        Me.scDelivery_Sum2.Name = "scDelivery_Sum2"
        '
        'scDelivery_Sum2.Panel1
        '
        Me.scDelivery_Sum2.Panel1.Controls.Add(Me.dgvDelivery_Month_Sum)
        Me.scDelivery_Sum2.Panel1.Controls.Add(Me.Label49)
        '
        'scDelivery_Sum2.Panel2
        '
        Me.scDelivery_Sum2.Panel2.Controls.Add(Me.SplitContainer9)
        Me.scDelivery_Sum2.Size = New System.Drawing.Size(1271, 747)
        Me.scDelivery_Sum2.SplitterDistance = 828
        Me.scDelivery_Sum2.TabIndex = 0
        '
        'dgvDelivery_Month_Sum
        '
        Me.dgvDelivery_Month_Sum.AllowUserToAddRows = False
        Me.dgvDelivery_Month_Sum.AllowUserToDeleteRows = False
        Me.dgvDelivery_Month_Sum.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDelivery_Month_Sum.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvDelivery_Month_Sum.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvDelivery_Month_Sum.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgvDelivery_Month_Sum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvDelivery_Month_Sum.Location = New System.Drawing.Point(0, 23)
        Me.dgvDelivery_Month_Sum.Name = "dgvDelivery_Month_Sum"
        Me.dgvDelivery_Month_Sum.ReadOnly = True
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDelivery_Month_Sum.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvDelivery_Month_Sum.RowTemplate.Height = 23
        Me.dgvDelivery_Month_Sum.Size = New System.Drawing.Size(828, 724)
        Me.dgvDelivery_Month_Sum.TabIndex = 2
        '
        'Label49
        '
        Me.Label49.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label49.Location = New System.Drawing.Point(0, 0)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(828, 23)
        Me.Label49.TabIndex = 1
        Me.Label49.Text = "月度发货汇总 (按发货日期)"
        Me.Label49.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer9
        '
        Me.SplitContainer9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer9.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer9.Name = "SplitContainer9"
        Me.SplitContainer9.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer9.Panel1
        '
        Me.SplitContainer9.Panel1.Controls.Add(Me.dgvDelivery_Month_Sum_Detail)
        Me.SplitContainer9.Panel1.Controls.Add(Me.Label50)
        '
        'SplitContainer9.Panel2
        '
        Me.SplitContainer9.Panel2.Controls.Add(Me.dgvDelivery_Month_Sum_Detail2)
        Me.SplitContainer9.Panel2.Controls.Add(Me.Label51)
        Me.SplitContainer9.Size = New System.Drawing.Size(439, 747)
        Me.SplitContainer9.SplitterDistance = 480
        Me.SplitContainer9.TabIndex = 4
        '
        'dgvDelivery_Month_Sum_Detail
        '
        Me.dgvDelivery_Month_Sum_Detail.AllowUserToAddRows = False
        Me.dgvDelivery_Month_Sum_Detail.AllowUserToDeleteRows = False
        Me.dgvDelivery_Month_Sum_Detail.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDelivery_Month_Sum_Detail.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.dgvDelivery_Month_Sum_Detail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvDelivery_Month_Sum_Detail.DefaultCellStyle = DataGridViewCellStyle9
        Me.dgvDelivery_Month_Sum_Detail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvDelivery_Month_Sum_Detail.Location = New System.Drawing.Point(0, 23)
        Me.dgvDelivery_Month_Sum_Detail.Name = "dgvDelivery_Month_Sum_Detail"
        Me.dgvDelivery_Month_Sum_Detail.ReadOnly = True
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDelivery_Month_Sum_Detail.RowHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.dgvDelivery_Month_Sum_Detail.RowTemplate.Height = 23
        Me.dgvDelivery_Month_Sum_Detail.Size = New System.Drawing.Size(439, 457)
        Me.dgvDelivery_Month_Sum_Detail.TabIndex = 3
        '
        'Label50
        '
        Me.Label50.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label50.Location = New System.Drawing.Point(0, 0)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(439, 23)
        Me.Label50.TabIndex = 3
        Me.Label50.Text = "明细1 - 成品仓库出库明细"
        Me.Label50.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgvDelivery_Month_Sum_Detail2
        '
        Me.dgvDelivery_Month_Sum_Detail2.AllowUserToAddRows = False
        Me.dgvDelivery_Month_Sum_Detail2.AllowUserToDeleteRows = False
        Me.dgvDelivery_Month_Sum_Detail2.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDelivery_Month_Sum_Detail2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.dgvDelivery_Month_Sum_Detail2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvDelivery_Month_Sum_Detail2.DefaultCellStyle = DataGridViewCellStyle12
        Me.dgvDelivery_Month_Sum_Detail2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvDelivery_Month_Sum_Detail2.Location = New System.Drawing.Point(0, 23)
        Me.dgvDelivery_Month_Sum_Detail2.Name = "dgvDelivery_Month_Sum_Detail2"
        Me.dgvDelivery_Month_Sum_Detail2.ReadOnly = True
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDelivery_Month_Sum_Detail2.RowHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.dgvDelivery_Month_Sum_Detail2.RowTemplate.Height = 23
        Me.dgvDelivery_Month_Sum_Detail2.Size = New System.Drawing.Size(439, 240)
        Me.dgvDelivery_Month_Sum_Detail2.TabIndex = 5
        '
        'Label51
        '
        Me.Label51.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label51.Location = New System.Drawing.Point(0, 0)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(439, 23)
        Me.Label51.TabIndex = 4
        Me.Label51.Text = "明细2 - 发货明细"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tpDelivery_Company
        '
        Me.tpDelivery_Company.Controls.Add(Me.scDelivery_Company)
        Me.tpDelivery_Company.Location = New System.Drawing.Point(4, 22)
        Me.tpDelivery_Company.Name = "tpDelivery_Company"
        Me.tpDelivery_Company.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDelivery_Company.Size = New System.Drawing.Size(1275, 797)
        Me.tpDelivery_Company.TabIndex = 0
        Me.tpDelivery_Company.Text = "物流公司"
        Me.tpDelivery_Company.UseVisualStyleBackColor = True
        '
        'scDelivery_Company
        '
        Me.scDelivery_Company.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDelivery_Company.Location = New System.Drawing.Point(3, 3)
        Me.scDelivery_Company.Name = "scDelivery_Company"
        '
        'scDelivery_Company.Panel1
        '
        Me.scDelivery_Company.Panel1.Controls.Add(Me.dgvLC)
        Me.scDelivery_Company.Panel1.Controls.Add(Me.Label9)
        Me.scDelivery_Company.Panel2Collapsed = True
        Me.scDelivery_Company.Size = New System.Drawing.Size(1269, 791)
        Me.scDelivery_Company.SplitterDistance = 258
        Me.scDelivery_Company.TabIndex = 0
        '
        'dgvLC
        '
        Me.dgvLC.AllowUserToAddRows = False
        Me.dgvLC.AllowUserToDeleteRows = False
        DataGridViewCellStyle14.BackColor = System.Drawing.Color.Snow
        Me.dgvLC.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle14
        Me.dgvLC.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvLC.BackgroundColor = System.Drawing.Color.Snow
        Me.dgvLC.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvLC.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.dgvLC.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLC.ContextMenuStrip = Me.cmLogistics_Company
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle16.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvLC.DefaultCellStyle = DataGridViewCellStyle16
        Me.dgvLC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvLC.Location = New System.Drawing.Point(0, 23)
        Me.dgvLC.Name = "dgvLC"
        Me.dgvLC.ReadOnly = True
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle17.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvLC.RowHeadersDefaultCellStyle = DataGridViewCellStyle17
        Me.dgvLC.RowTemplate.Height = 23
        Me.dgvLC.Size = New System.Drawing.Size(1269, 768)
        Me.dgvLC.TabIndex = 4
        '
        'cmLogistics_Company
        '
        Me.cmLogistics_Company.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.新的物流公司ToolStripMenuItem, Me.修改物流公司信息ToolStripMenuItem})
        Me.cmLogistics_Company.Name = "cmLogistics_Company"
        Me.cmLogistics_Company.Size = New System.Drawing.Size(209, 56)
        '
        '新的物流公司ToolStripMenuItem
        '
        Me.新的物流公司ToolStripMenuItem.Name = "新的物流公司ToolStripMenuItem"
        Me.新的物流公司ToolStripMenuItem.Size = New System.Drawing.Size(208, 26)
        Me.新的物流公司ToolStripMenuItem.Text = "新的物流公司"
        '
        '修改物流公司信息ToolStripMenuItem
        '
        Me.修改物流公司信息ToolStripMenuItem.Name = "修改物流公司信息ToolStripMenuItem"
        Me.修改物流公司信息ToolStripMenuItem.Size = New System.Drawing.Size(208, 26)
        Me.修改物流公司信息ToolStripMenuItem.Text = "修改物流公司信息"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label9.Location = New System.Drawing.Point(0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(1269, 23)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "物流公司"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tpDelivery_Fee
        '
        Me.tpDelivery_Fee.Controls.Add(Me.btnDelivery_Fee)
        Me.tpDelivery_Fee.Controls.Add(Me.cboDelivery_Fee)
        Me.tpDelivery_Fee.Controls.Add(Me.Label44)
        Me.tpDelivery_Fee.Controls.Add(Me.DataGridView1)
        Me.tpDelivery_Fee.Controls.Add(Me.Label43)
        Me.tpDelivery_Fee.Location = New System.Drawing.Point(4, 22)
        Me.tpDelivery_Fee.Name = "tpDelivery_Fee"
        Me.tpDelivery_Fee.Size = New System.Drawing.Size(1275, 797)
        Me.tpDelivery_Fee.TabIndex = 2
        Me.tpDelivery_Fee.Text = "物流费用"
        Me.tpDelivery_Fee.UseVisualStyleBackColor = True
        '
        'btnDelivery_Fee
        '
        Me.btnDelivery_Fee.Location = New System.Drawing.Point(289, 4)
        Me.btnDelivery_Fee.Name = "btnDelivery_Fee"
        Me.btnDelivery_Fee.Size = New System.Drawing.Size(75, 23)
        Me.btnDelivery_Fee.TabIndex = 10
        Me.btnDelivery_Fee.Text = "查询"
        Me.btnDelivery_Fee.UseVisualStyleBackColor = True
        '
        'cboDelivery_Fee
        '
        Me.cboDelivery_Fee.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDelivery_Fee.FormattingEnabled = True
        Me.cboDelivery_Fee.Items.AddRange(New Object() {"不限", "本月", "上月", "上上月", "本年", "上年"})
        Me.cboDelivery_Fee.Location = New System.Drawing.Point(162, 6)
        Me.cboDelivery_Fee.Name = "cboDelivery_Fee"
        Me.cboDelivery_Fee.Size = New System.Drawing.Size(121, 20)
        Me.cboDelivery_Fee.TabIndex = 9
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(103, 9)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(53, 12)
        Me.Label44.TabIndex = 8
        Me.Label44.Text = "发货日期"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        DataGridViewCellStyle18.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle18
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle19.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle19.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle19.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle19.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle19.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle19
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle20.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle20.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle20.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle20.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle20.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle20
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(0, 30)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle21.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle21
        Me.DataGridView1.RowTemplate.Height = 23
        Me.DataGridView1.Size = New System.Drawing.Size(1275, 767)
        Me.DataGridView1.TabIndex = 7
        '
        'Label43
        '
        Me.Label43.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label43.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label43.Location = New System.Drawing.Point(0, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(1275, 30)
        Me.Label43.TabIndex = 6
        Me.Label43.Text = "物流费用"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvBu)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.tcDelivery)
        Me.SplitContainer1.Size = New System.Drawing.Size(1442, 819)
        Me.SplitContainer1.SplitterDistance = 155
        Me.SplitContainer1.TabIndex = 9
        '
        'tvBu
        '
        Me.tvBu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvBu.HideSelection = False
        Me.tvBu.ImageIndex = 0
        Me.tvBu.ImageList = Me.ImageList2
        Me.tvBu.Location = New System.Drawing.Point(0, 0)
        Me.tvBu.Name = "tvBu"
        Me.tvBu.SelectedImageIndex = 0
        Me.tvBu.ShowRootLines = False
        Me.tvBu.Size = New System.Drawing.Size(155, 819)
        Me.tvBu.TabIndex = 8
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "group")
        Me.ImageList2.Images.SetKeyName(1, "company")
        Me.ImageList2.Images.SetKeyName(2, "bu")
        Me.ImageList2.Images.SetKeyName(3, "pro")
        Me.ImageList2.Images.SetKeyName(4, "part")
        Me.ImageList2.Images.SetKeyName(5, "trans")
        Me.ImageList2.Images.SetKeyName(6, "Deposit")
        Me.ImageList2.Images.SetKeyName(7, "AW")
        Me.ImageList2.Images.SetKeyName(8, "depositx")
        Me.ImageList2.Images.SetKeyName(9, "eol")
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssCompany, Me.tssSum})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 819)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1442, 26)
        Me.StatusStrip1.TabIndex = 10
        Me.StatusStrip1.Text = "公司"
        '
        'tssCompany
        '
        Me.tssCompany.AutoSize = False
        Me.tssCompany.Name = "tssCompany"
        Me.tssCompany.Size = New System.Drawing.Size(500, 21)
        Me.tssCompany.Text = "公司"
        Me.tssCompany.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tssSum
        '
        Me.tssSum.Name = "tssSum"
        Me.tssSum.Size = New System.Drawing.Size(42, 21)
        Me.tssSum.Text = "合计"
        '
        'frmLogis_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1442, 845)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "frmLogis_Main"
        Me.Text = "发货管理"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.tcDelivery.ResumeLayout(False)
        Me.tpDelivery_Record.ResumeLayout(False)
        Me.scDelivery_Record.Panel1.ResumeLayout(False)
        Me.scDelivery_Record.Panel1.PerformLayout()
        Me.scDelivery_Record.Panel2.ResumeLayout(False)
        CType(Me.scDelivery_Record, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDelivery_Record.ResumeLayout(False)
        Me.scDR.Panel1.ResumeLayout(False)
        Me.scDR.Panel2.ResumeLayout(False)
        CType(Me.scDR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDR.ResumeLayout(False)
        CType(Me.cfgDelivery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmDelivery.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.dgvPallets, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cfgAcs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpDelivery_Logist.ResumeLayout(False)
        Me.scLogis.Panel1.ResumeLayout(False)
        Me.scLogis.Panel2.ResumeLayout(False)
        CType(Me.scLogis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scLogis.ResumeLayout(False)
        CType(Me.dgvLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.tpDelivery_Sum.ResumeLayout(False)
        Me.scDelivery_Sum1.Panel1.ResumeLayout(False)
        Me.scDelivery_Sum1.Panel1.PerformLayout()
        Me.scDelivery_Sum1.Panel2.ResumeLayout(False)
        CType(Me.scDelivery_Sum1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDelivery_Sum1.ResumeLayout(False)
        Me.scDelivery_Sum2.Panel1.ResumeLayout(False)
        Me.scDelivery_Sum2.Panel2.ResumeLayout(False)
        CType(Me.scDelivery_Sum2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDelivery_Sum2.ResumeLayout(False)
        CType(Me.dgvDelivery_Month_Sum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer9.Panel1.ResumeLayout(False)
        Me.SplitContainer9.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer9.ResumeLayout(False)
        CType(Me.dgvDelivery_Month_Sum_Detail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvDelivery_Month_Sum_Detail2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpDelivery_Company.ResumeLayout(False)
        Me.scDelivery_Company.Panel1.ResumeLayout(False)
        CType(Me.scDelivery_Company, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDelivery_Company.ResumeLayout(False)
        CType(Me.dgvLC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmLogistics_Company.ResumeLayout(False)
        Me.tpDelivery_Fee.ResumeLayout(False)
        Me.tpDelivery_Fee.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tcDelivery As System.Windows.Forms.TabControl
    Friend WithEvents tpDelivery_Record As System.Windows.Forms.TabPage
    Friend WithEvents scDelivery_Record As System.Windows.Forms.SplitContainer
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents cboDeliveryFilter As System.Windows.Forms.ComboBox
    Friend WithEvents btnDelivery_Query As System.Windows.Forms.Button
    Friend WithEvents cboDelivery_Date As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents scDR As System.Windows.Forms.SplitContainer
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents tpDelivery_Sum As System.Windows.Forms.TabPage
    Friend WithEvents scDelivery_Sum1 As System.Windows.Forms.SplitContainer
    Friend WithEvents btnLocate_Delivery_Sum As System.Windows.Forms.Button
    Friend WithEvents cboLocate_Delivery_Sum As System.Windows.Forms.ComboBox
    Friend WithEvents btnLoad_Delivery_Monthly_Current_Customer As System.Windows.Forms.Button
    Friend WithEvents btnLoad_Delivery_Monthly_All_Customer As System.Windows.Forms.Button
    Friend WithEvents dtpDelivery_Monthly As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents scDelivery_Sum2 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvDelivery_Month_Sum As System.Windows.Forms.DataGridView
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer9 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvDelivery_Month_Sum_Detail As System.Windows.Forms.DataGridView
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents dgvDelivery_Month_Sum_Detail2 As System.Windows.Forms.DataGridView
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents tpDelivery_Company As System.Windows.Forms.TabPage
    Friend WithEvents scDelivery_Company As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvLC As System.Windows.Forms.DataGridView
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tpDelivery_Fee As System.Windows.Forms.TabPage
    Friend WithEvents btnDelivery_Fee As System.Windows.Forms.Button
    Friend WithEvents cboDelivery_Fee As System.Windows.Forms.ComboBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvBu As System.Windows.Forms.TreeView
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents cmLogistics_Company As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 新的物流公司ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 修改物流公司信息ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvPallets As System.Windows.Forms.DataGridView
    Friend WithEvents lblPallets As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tpDelivery_Logist As System.Windows.Forms.TabPage
    Friend WithEvents scLogis As System.Windows.Forms.SplitContainer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dgvLog As System.Windows.Forms.DataGridView
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnQueryLogis As System.Windows.Forms.Button
    Friend WithEvents btnModify As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cfgDelivery As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnLogisFee_Detail As System.Windows.Forms.Button
    Friend WithEvents btnDeleteEmptyLogis As System.Windows.Forms.Button
    Friend WithEvents btnArrive As System.Windows.Forms.Button
    Friend WithEvents btnQueryStatus As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tssCompany As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tssSum As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmDelivery As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmNewDelivery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmUpdateDelivery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmDeleteEmptyDelivery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmDeliveryFee As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmQueryDeliveryStatus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmDeliveryDone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmDeliveryUndone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCopyDelivery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnDivideDelivery As System.Windows.Forms.Button
    Friend WithEvents cfgAcs As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmExceptionQuery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmExceptionQuery_ByYear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmExceptionQuery_ByMonth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmExceptionQuery_ByDay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnCombine As System.Windows.Forms.Button
End Class
