<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCheckDeliveryMain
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
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCheckDeliveryMain))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.dgvAW = New System.Windows.Forms.DataGridView()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.dgvAW_Service = New System.Windows.Forms.DataGridView()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.cdCheckSHB = New C1.Win.C1Command.C1DockingTab()
        Me.tpCheckBySum = New C1.Win.C1Command.C1DockingTabPage()
        Me.scCheckSumWithSHB = New System.Windows.Forms.SplitContainer()
        Me.fgCheckSumSHB = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel_CheckSHB_Sum2 = New System.Windows.Forms.Panel()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.dtpCheckSumSHBEnd = New System.Windows.Forms.DateTimePicker()
        Me.dtpCheckSumSHBStart = New System.Windows.Forms.DateTimePicker()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.fgCheckSumSO = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel_CheckSHB_Sum3 = New System.Windows.Forms.Panel()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.dtpCheckSumSOEnd = New System.Windows.Forms.DateTimePicker()
        Me.dtpCheckSumSOStart = New System.Windows.Forms.DateTimePicker()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Panel_CheckSHB_Sum1 = New System.Windows.Forms.Panel()
        Me.cboCheckSHBSum = New System.Windows.Forms.ComboBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.btnLoadAcx_Sum = New System.Windows.Forms.Button()
        Me.btnLoadAcx = New System.Windows.Forms.Button()
        Me.btnCheckAcx = New System.Windows.Forms.Button()
        Me.tpCheckByDelivery = New C1.Win.C1Command.C1DockingTabPage()
        Me.scDelivery = New System.Windows.Forms.SplitContainer()
        Me.dgvCheckDelivery = New System.Windows.Forms.DataGridView()
        Me.scDelivery_IO = New System.Windows.Forms.SplitContainer()
        Me.dgvCD_Out = New System.Windows.Forms.DataGridView()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.scDelivery_IO_In = New System.Windows.Forms.SplitContainer()
        Me.dgvCD_In = New System.Windows.Forms.DataGridView()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.cfgDeliveryReceive = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel_CheckByDeliveryTop = New System.Windows.Forms.Panel()
        Me.btnCheckOutDelivery = New System.Windows.Forms.Button()
        Me.btnCheckDelivery = New System.Windows.Forms.Button()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.cboCheckDeliveryDate = New System.Windows.Forms.ComboBox()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgOnWay = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cmfgOnWay = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmCurrentRow_ShowData = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmHide_Done_Delivery = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmShowAllHidenCols = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel_OnWay = New System.Windows.Forms.Panel()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.dtpOnWaySD = New System.Windows.Forms.DateTimePicker()
        Me.dtpOnWayED = New System.Windows.Forms.DateTimePicker()
        Me.cboOnWayDesCF = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.btnOnWayQuery = New System.Windows.Forms.Button()
        Me.lblAc_Book = New System.Windows.Forms.Label()
        Me.C1DockingTabPage2 = New C1.Win.C1Command.C1DockingTabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnAcIn_Without_Real_Delivery = New System.Windows.Forms.Button()
        Me.dgvNullDelivery = New System.Windows.Forms.DataGridView()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.dgvAW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvAW_Service, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cdCheckSHB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cdCheckSHB.SuspendLayout()
        Me.tpCheckBySum.SuspendLayout()
        CType(Me.scCheckSumWithSHB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scCheckSumWithSHB.Panel1.SuspendLayout()
        Me.scCheckSumWithSHB.Panel2.SuspendLayout()
        Me.scCheckSumWithSHB.SuspendLayout()
        CType(Me.fgCheckSumSHB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_CheckSHB_Sum2.SuspendLayout()
        CType(Me.fgCheckSumSO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_CheckSHB_Sum3.SuspendLayout()
        Me.Panel_CheckSHB_Sum1.SuspendLayout()
        Me.tpCheckByDelivery.SuspendLayout()
        CType(Me.scDelivery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDelivery.Panel1.SuspendLayout()
        Me.scDelivery.Panel2.SuspendLayout()
        Me.scDelivery.SuspendLayout()
        CType(Me.dgvCheckDelivery, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.scDelivery_IO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDelivery_IO.Panel1.SuspendLayout()
        Me.scDelivery_IO.Panel2.SuspendLayout()
        Me.scDelivery_IO.SuspendLayout()
        CType(Me.dgvCD_Out, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.scDelivery_IO_In, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDelivery_IO_In.Panel1.SuspendLayout()
        Me.scDelivery_IO_In.Panel2.SuspendLayout()
        Me.scDelivery_IO_In.SuspendLayout()
        CType(Me.dgvCD_In, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cfgDeliveryReceive, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_CheckByDeliveryTop.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        CType(Me.fgOnWay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmfgOnWay.SuspendLayout()
        Me.Panel_OnWay.SuspendLayout()
        Me.C1DockingTabPage2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.dgvNullDelivery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.cdCheckSHB)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblAc_Book)
        Me.SplitContainer1.Size = New System.Drawing.Size(1404, 779)
        Me.SplitContainer1.SplitterDistance = 201
        Me.SplitContainer1.TabIndex = 0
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
        Me.SplitContainer2.Panel1.Controls.Add(Me.dgvAW)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label24)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.dgvAW_Service)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label60)
        Me.SplitContainer2.Size = New System.Drawing.Size(201, 779)
        Me.SplitContainer2.SplitterDistance = 599
        Me.SplitContainer2.TabIndex = 0
        '
        'dgvAW
        '
        Me.dgvAW.AllowUserToAddRows = False
        Me.dgvAW.AllowUserToDeleteRows = False
        Me.dgvAW.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvAW.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.dgvAW.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvAW.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvAW.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvAW.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgvAW.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvAW.Location = New System.Drawing.Point(0, 23)
        Me.dgvAW.Name = "dgvAW"
        Me.dgvAW.ReadOnly = True
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvAW.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvAW.RowTemplate.Height = 23
        Me.dgvAW.Size = New System.Drawing.Size(201, 576)
        Me.dgvAW.TabIndex = 11
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label24.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label24.Location = New System.Drawing.Point(0, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(201, 23)
        Me.Label24.TabIndex = 10
        Me.Label24.Text = "公司外部仓库清单"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgvAW_Service
        '
        Me.dgvAW_Service.AllowUserToAddRows = False
        Me.dgvAW_Service.AllowUserToDeleteRows = False
        Me.dgvAW_Service.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvAW_Service.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.dgvAW_Service.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvAW_Service.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvAW_Service.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvAW_Service.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgvAW_Service.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvAW_Service.Location = New System.Drawing.Point(0, 30)
        Me.dgvAW_Service.Name = "dgvAW_Service"
        Me.dgvAW_Service.ReadOnly = True
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvAW_Service.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvAW_Service.RowTemplate.Height = 23
        Me.dgvAW_Service.Size = New System.Drawing.Size(201, 146)
        Me.dgvAW_Service.TabIndex = 14
        '
        'Label60
        '
        Me.Label60.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label60.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label60.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label60.Location = New System.Drawing.Point(0, 0)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(201, 30)
        Me.Label60.TabIndex = 15
        Me.Label60.Text = "服务客户工厂列表"
        Me.Label60.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cdCheckSHB
        '
        Me.cdCheckSHB.Controls.Add(Me.tpCheckBySum)
        Me.cdCheckSHB.Controls.Add(Me.tpCheckByDelivery)
        Me.cdCheckSHB.Controls.Add(Me.C1DockingTabPage1)
        Me.cdCheckSHB.Controls.Add(Me.C1DockingTabPage2)
        Me.cdCheckSHB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cdCheckSHB.Location = New System.Drawing.Point(0, 23)
        Me.cdCheckSHB.Name = "cdCheckSHB"
        Me.cdCheckSHB.SelectedIndex = 3
        Me.cdCheckSHB.Size = New System.Drawing.Size(1199, 756)
        Me.cdCheckSHB.TabIndex = 1
        '
        'tpCheckBySum
        '
        Me.tpCheckBySum.Controls.Add(Me.scCheckSumWithSHB)
        Me.tpCheckBySum.Controls.Add(Me.Panel_CheckSHB_Sum1)
        Me.tpCheckBySum.Location = New System.Drawing.Point(1, 25)
        Me.tpCheckBySum.Name = "tpCheckBySum"
        Me.tpCheckBySum.Size = New System.Drawing.Size(1197, 730)
        Me.tpCheckBySum.TabIndex = 0
        Me.tpCheckBySum.Text = "汇总对比"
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
        Me.scCheckSumWithSHB.Size = New System.Drawing.Size(1197, 700)
        Me.scCheckSumWithSHB.SplitterDistance = 577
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
        Me.fgCheckSumSHB.Size = New System.Drawing.Size(575, 668)
        Me.fgCheckSumSHB.StyleInfo = resources.GetString("fgCheckSumSHB.StyleInfo")
        Me.fgCheckSumSHB.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
        Me.fgCheckSumSHB.TabIndex = 2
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
        Me.Panel_CheckSHB_Sum2.Size = New System.Drawing.Size(575, 30)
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
        Me.fgCheckSumSO.Size = New System.Drawing.Size(614, 668)
        Me.fgCheckSumSO.StyleInfo = resources.GetString("fgCheckSumSO.StyleInfo")
        Me.fgCheckSumSO.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
        Me.fgCheckSumSO.TabIndex = 3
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
        Me.Panel_CheckSHB_Sum3.Size = New System.Drawing.Size(614, 30)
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
        Me.Panel_CheckSHB_Sum1.Size = New System.Drawing.Size(1197, 30)
        Me.Panel_CheckSHB_Sum1.TabIndex = 0
        '
        'cboCheckSHBSum
        '
        Me.cboCheckSHBSum.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboCheckSHBSum.FormattingEnabled = True
        Me.cboCheckSHBSum.Location = New System.Drawing.Point(704, 3)
        Me.cboCheckSHBSum.Name = "cboCheckSHBSum"
        Me.cboCheckSHBSum.Size = New System.Drawing.Size(173, 20)
        Me.cboCheckSHBSum.TabIndex = 25
        '
        'Label48
        '
        Me.Label48.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(657, 6)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(41, 12)
        Me.Label48.TabIndex = 24
        Me.Label48.Text = "关键字"
        '
        'btnLoadAcx_Sum
        '
        Me.btnLoadAcx_Sum.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoadAcx_Sum.Location = New System.Drawing.Point(991, 3)
        Me.btnLoadAcx_Sum.Name = "btnLoadAcx_Sum"
        Me.btnLoadAcx_Sum.Size = New System.Drawing.Size(98, 23)
        Me.btnLoadAcx_Sum.TabIndex = 23
        Me.btnLoadAcx_Sum.Text = "加载日记帐合计"
        Me.btnLoadAcx_Sum.UseVisualStyleBackColor = True
        '
        'btnLoadAcx
        '
        Me.btnLoadAcx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoadAcx.Location = New System.Drawing.Point(883, 3)
        Me.btnLoadAcx.Name = "btnLoadAcx"
        Me.btnLoadAcx.Size = New System.Drawing.Size(101, 23)
        Me.btnLoadAcx.TabIndex = 21
        Me.btnLoadAcx.Text = "加载双方日记帐"
        Me.btnLoadAcx.UseVisualStyleBackColor = True
        '
        'btnCheckAcx
        '
        Me.btnCheckAcx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCheckAcx.Location = New System.Drawing.Point(1095, 3)
        Me.btnCheckAcx.Name = "btnCheckAcx"
        Me.btnCheckAcx.Size = New System.Drawing.Size(95, 23)
        Me.btnCheckAcx.TabIndex = 22
        Me.btnCheckAcx.Text = "核对双方数据"
        Me.btnCheckAcx.UseVisualStyleBackColor = True
        '
        'tpCheckByDelivery
        '
        Me.tpCheckByDelivery.Controls.Add(Me.scDelivery)
        Me.tpCheckByDelivery.Controls.Add(Me.Panel_CheckByDeliveryTop)
        Me.tpCheckByDelivery.Location = New System.Drawing.Point(1, 25)
        Me.tpCheckByDelivery.Name = "tpCheckByDelivery"
        Me.tpCheckByDelivery.Size = New System.Drawing.Size(1197, 730)
        Me.tpCheckByDelivery.TabIndex = 1
        Me.tpCheckByDelivery.Text = "发货对比"
        '
        'scDelivery
        '
        Me.scDelivery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDelivery.Location = New System.Drawing.Point(0, 30)
        Me.scDelivery.Name = "scDelivery"
        '
        'scDelivery.Panel1
        '
        Me.scDelivery.Panel1.Controls.Add(Me.dgvCheckDelivery)
        '
        'scDelivery.Panel2
        '
        Me.scDelivery.Panel2.Controls.Add(Me.scDelivery_IO)
        Me.scDelivery.Size = New System.Drawing.Size(1197, 700)
        Me.scDelivery.SplitterDistance = 350
        Me.scDelivery.TabIndex = 1
        '
        'dgvCheckDelivery
        '
        Me.dgvCheckDelivery.AllowUserToAddRows = False
        Me.dgvCheckDelivery.AllowUserToDeleteRows = False
        Me.dgvCheckDelivery.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvCheckDelivery.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCheckDelivery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvCheckDelivery.Location = New System.Drawing.Point(0, 0)
        Me.dgvCheckDelivery.Name = "dgvCheckDelivery"
        Me.dgvCheckDelivery.ReadOnly = True
        Me.dgvCheckDelivery.RowTemplate.Height = 23
        Me.dgvCheckDelivery.Size = New System.Drawing.Size(350, 700)
        Me.dgvCheckDelivery.TabIndex = 1
        '
        'scDelivery_IO
        '
        Me.scDelivery_IO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDelivery_IO.Location = New System.Drawing.Point(0, 0)
        Me.scDelivery_IO.Name = "scDelivery_IO"
        Me.scDelivery_IO.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scDelivery_IO.Panel1
        '
        Me.scDelivery_IO.Panel1.Controls.Add(Me.dgvCD_Out)
        Me.scDelivery_IO.Panel1.Controls.Add(Me.Label26)
        '
        'scDelivery_IO.Panel2
        '
        Me.scDelivery_IO.Panel2.Controls.Add(Me.scDelivery_IO_In)
        Me.scDelivery_IO.Size = New System.Drawing.Size(843, 700)
        Me.scDelivery_IO.SplitterDistance = 218
        Me.scDelivery_IO.TabIndex = 0
        '
        'dgvCD_Out
        '
        Me.dgvCD_Out.AllowUserToAddRows = False
        Me.dgvCD_Out.AllowUserToDeleteRows = False
        Me.dgvCD_Out.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvCD_Out.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCD_Out.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvCD_Out.Location = New System.Drawing.Point(0, 20)
        Me.dgvCD_Out.Name = "dgvCD_Out"
        Me.dgvCD_Out.ReadOnly = True
        Me.dgvCD_Out.RowTemplate.Height = 23
        Me.dgvCD_Out.Size = New System.Drawing.Size(843, 198)
        Me.dgvCD_Out.TabIndex = 2
        '
        'Label26
        '
        Me.Label26.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label26.Location = New System.Drawing.Point(0, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(843, 20)
        Me.Label26.TabIndex = 1
        Me.Label26.Text = "公司发货数据"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scDelivery_IO_In
        '
        Me.scDelivery_IO_In.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDelivery_IO_In.Location = New System.Drawing.Point(0, 0)
        Me.scDelivery_IO_In.Name = "scDelivery_IO_In"
        Me.scDelivery_IO_In.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scDelivery_IO_In.Panel1
        '
        Me.scDelivery_IO_In.Panel1.Controls.Add(Me.dgvCD_In)
        Me.scDelivery_IO_In.Panel1.Controls.Add(Me.Label25)
        '
        'scDelivery_IO_In.Panel2
        '
        Me.scDelivery_IO_In.Panel2.Controls.Add(Me.cfgDeliveryReceive)
        Me.scDelivery_IO_In.Panel2.Controls.Add(Me.Label1)
        Me.scDelivery_IO_In.Size = New System.Drawing.Size(843, 478)
        Me.scDelivery_IO_In.SplitterDistance = 208
        Me.scDelivery_IO_In.TabIndex = 4
        '
        'dgvCD_In
        '
        Me.dgvCD_In.AllowUserToAddRows = False
        Me.dgvCD_In.AllowUserToDeleteRows = False
        Me.dgvCD_In.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvCD_In.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCD_In.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvCD_In.Location = New System.Drawing.Point(0, 20)
        Me.dgvCD_In.Name = "dgvCD_In"
        Me.dgvCD_In.ReadOnly = True
        Me.dgvCD_In.RowTemplate.Height = 23
        Me.dgvCD_In.Size = New System.Drawing.Size(843, 188)
        Me.dgvCD_In.TabIndex = 3
        '
        'Label25
        '
        Me.Label25.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label25.Location = New System.Drawing.Point(0, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(843, 20)
        Me.Label25.TabIndex = 3
        Me.Label25.Text = "收货汇总数据"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.cfgDeliveryReceive.Size = New System.Drawing.Size(843, 246)
        Me.cfgDeliveryReceive.StyleInfo = resources.GetString("cfgDeliveryReceive.StyleInfo")
        Me.cfgDeliveryReceive.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(843, 20)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "收货明细数据"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel_CheckByDeliveryTop
        '
        Me.Panel_CheckByDeliveryTop.Controls.Add(Me.btnCheckOutDelivery)
        Me.Panel_CheckByDeliveryTop.Controls.Add(Me.btnCheckDelivery)
        Me.Panel_CheckByDeliveryTop.Controls.Add(Me.Label23)
        Me.Panel_CheckByDeliveryTop.Controls.Add(Me.cboCheckDeliveryDate)
        Me.Panel_CheckByDeliveryTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_CheckByDeliveryTop.Location = New System.Drawing.Point(0, 0)
        Me.Panel_CheckByDeliveryTop.Name = "Panel_CheckByDeliveryTop"
        Me.Panel_CheckByDeliveryTop.Size = New System.Drawing.Size(1197, 30)
        Me.Panel_CheckByDeliveryTop.TabIndex = 0
        '
        'btnCheckOutDelivery
        '
        Me.btnCheckOutDelivery.Location = New System.Drawing.Point(266, 3)
        Me.btnCheckOutDelivery.Name = "btnCheckOutDelivery"
        Me.btnCheckOutDelivery.Size = New System.Drawing.Size(136, 23)
        Me.btnCheckOutDelivery.TabIndex = 33
        Me.btnCheckOutDelivery.Text = "检索不一致发货"
        Me.btnCheckOutDelivery.UseVisualStyleBackColor = True
        '
        'btnCheckDelivery
        '
        Me.btnCheckDelivery.Location = New System.Drawing.Point(185, 3)
        Me.btnCheckDelivery.Name = "btnCheckDelivery"
        Me.btnCheckDelivery.Size = New System.Drawing.Size(75, 23)
        Me.btnCheckDelivery.TabIndex = 32
        Me.btnCheckDelivery.Text = "查询"
        Me.btnCheckDelivery.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(9, 7)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(29, 12)
        Me.Label23.TabIndex = 31
        Me.Label23.Text = "日期"
        '
        'cboCheckDeliveryDate
        '
        Me.cboCheckDeliveryDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCheckDeliveryDate.FormattingEnabled = True
        Me.cboCheckDeliveryDate.Items.AddRange(New Object() {"今日", "本周", "本月", "上月", "上上月", "本年", "去年", "前年", "前年以前", "今年+去年"})
        Me.cboCheckDeliveryDate.Location = New System.Drawing.Point(41, 4)
        Me.cboCheckDeliveryDate.Name = "cboCheckDeliveryDate"
        Me.cboCheckDeliveryDate.Size = New System.Drawing.Size(138, 20)
        Me.cboCheckDeliveryDate.TabIndex = 30
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Controls.Add(Me.fgOnWay)
        Me.C1DockingTabPage1.Controls.Add(Me.Panel_OnWay)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 25)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(1197, 730)
        Me.C1DockingTabPage1.TabIndex = 2
        Me.C1DockingTabPage1.Text = "在途"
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
        Me.fgOnWay.Location = New System.Drawing.Point(0, 30)
        Me.fgOnWay.Name = "fgOnWay"
        Me.fgOnWay.Rows.DefaultSize = 20
        Me.fgOnWay.ShowCellLabels = True
        Me.fgOnWay.Size = New System.Drawing.Size(1197, 700)
        Me.fgOnWay.StyleInfo = resources.GetString("fgOnWay.StyleInfo")
        Me.fgOnWay.TabIndex = 40
        '
        'cmfgOnWay
        '
        Me.cmfgOnWay.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmCurrentRow_ShowData, Me.tsmHide_Done_Delivery, Me.tsmShowAllHidenCols})
        Me.cmfgOnWay.Name = "cmfgOnWay"
        Me.cmfgOnWay.Size = New System.Drawing.Size(289, 82)
        '
        'tsmCurrentRow_ShowData
        '
        Me.tsmCurrentRow_ShowData.Image = CType(resources.GetObject("tsmCurrentRow_ShowData.Image"), System.Drawing.Image)
        Me.tsmCurrentRow_ShowData.Name = "tsmCurrentRow_ShowData"
        Me.tsmCurrentRow_ShowData.Size = New System.Drawing.Size(288, 26)
        Me.tsmCurrentRow_ShowData.Text = "仅显示与当前行相关的发货列"
        '
        'tsmHide_Done_Delivery
        '
        Me.tsmHide_Done_Delivery.Name = "tsmHide_Done_Delivery"
        Me.tsmHide_Done_Delivery.Size = New System.Drawing.Size(288, 26)
        Me.tsmHide_Done_Delivery.Text = "隐藏已完全交付的发货列"
        '
        'tsmShowAllHidenCols
        '
        Me.tsmShowAllHidenCols.Name = "tsmShowAllHidenCols"
        Me.tsmShowAllHidenCols.Size = New System.Drawing.Size(288, 26)
        Me.tsmShowAllHidenCols.Text = "显示所有的隐藏列"
        '
        'Panel_OnWay
        '
        Me.Panel_OnWay.Controls.Add(Me.Label29)
        Me.Panel_OnWay.Controls.Add(Me.dtpOnWaySD)
        Me.Panel_OnWay.Controls.Add(Me.dtpOnWayED)
        Me.Panel_OnWay.Controls.Add(Me.cboOnWayDesCF)
        Me.Panel_OnWay.Controls.Add(Me.Label28)
        Me.Panel_OnWay.Controls.Add(Me.btnOnWayQuery)
        Me.Panel_OnWay.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_OnWay.Location = New System.Drawing.Point(0, 0)
        Me.Panel_OnWay.Name = "Panel_OnWay"
        Me.Panel_OnWay.Size = New System.Drawing.Size(1197, 30)
        Me.Panel_OnWay.TabIndex = 4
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
        'btnOnWayQuery
        '
        Me.btnOnWayQuery.Location = New System.Drawing.Point(799, 5)
        Me.btnOnWayQuery.Name = "btnOnWayQuery"
        Me.btnOnWayQuery.Size = New System.Drawing.Size(74, 23)
        Me.btnOnWayQuery.TabIndex = 0
        Me.btnOnWayQuery.Text = "检索"
        Me.btnOnWayQuery.UseVisualStyleBackColor = True
        '
        'lblAc_Book
        '
        Me.lblAc_Book.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblAc_Book.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAc_Book.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblAc_Book.Font = New System.Drawing.Font("宋体", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblAc_Book.Location = New System.Drawing.Point(0, 0)
        Me.lblAc_Book.Name = "lblAc_Book"
        Me.lblAc_Book.Size = New System.Drawing.Size(1199, 23)
        Me.lblAc_Book.TabIndex = 11
        Me.lblAc_Book.Text = "外部仓库账本"
        Me.lblAc_Book.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'C1DockingTabPage2
        '
        Me.C1DockingTabPage2.Controls.Add(Me.dgvNullDelivery)
        Me.C1DockingTabPage2.Controls.Add(Me.Panel3)
        Me.C1DockingTabPage2.Location = New System.Drawing.Point(1, 25)
        Me.C1DockingTabPage2.Name = "C1DockingTabPage2"
        Me.C1DockingTabPage2.Size = New System.Drawing.Size(1197, 730)
        Me.C1DockingTabPage2.TabIndex = 3
        Me.C1DockingTabPage2.Text = "凭空收货"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnAcIn_Without_Real_Delivery)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1197, 30)
        Me.Panel3.TabIndex = 1
        '
        'btnAcIn_Without_Real_Delivery
        '
        Me.btnAcIn_Without_Real_Delivery.Location = New System.Drawing.Point(7, 3)
        Me.btnAcIn_Without_Real_Delivery.Name = "btnAcIn_Without_Real_Delivery"
        Me.btnAcIn_Without_Real_Delivery.Size = New System.Drawing.Size(240, 23)
        Me.btnAcIn_Without_Real_Delivery.TabIndex = 0
        Me.btnAcIn_Without_Real_Delivery.Text = "检索没有发货单的收货记录"
        Me.btnAcIn_Without_Real_Delivery.UseVisualStyleBackColor = True
        '
        'dgvNullDelivery
        '
        Me.dgvNullDelivery.AllowUserToAddRows = False
        Me.dgvNullDelivery.AllowUserToDeleteRows = False
        Me.dgvNullDelivery.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvNullDelivery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvNullDelivery.Location = New System.Drawing.Point(0, 30)
        Me.dgvNullDelivery.Name = "dgvNullDelivery"
        Me.dgvNullDelivery.ReadOnly = True
        Me.dgvNullDelivery.RowTemplate.Height = 23
        Me.dgvNullDelivery.Size = New System.Drawing.Size(1197, 700)
        Me.dgvNullDelivery.TabIndex = 2
        '
        'frmCheckDeliveryMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1404, 779)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCheckDeliveryMain"
        Me.Text = "发货与收货核对"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.dgvAW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvAW_Service, System.ComponentModel.ISupportInitialize).EndInit()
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
        Me.scDelivery.Panel1.ResumeLayout(False)
        Me.scDelivery.Panel2.ResumeLayout(False)
        CType(Me.scDelivery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDelivery.ResumeLayout(False)
        CType(Me.dgvCheckDelivery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDelivery_IO.Panel1.ResumeLayout(False)
        Me.scDelivery_IO.Panel2.ResumeLayout(False)
        CType(Me.scDelivery_IO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDelivery_IO.ResumeLayout(False)
        CType(Me.dgvCD_Out, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDelivery_IO_In.Panel1.ResumeLayout(False)
        Me.scDelivery_IO_In.Panel2.ResumeLayout(False)
        CType(Me.scDelivery_IO_In, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDelivery_IO_In.ResumeLayout(False)
        CType(Me.dgvCD_In, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cfgDeliveryReceive, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_CheckByDeliveryTop.ResumeLayout(False)
        Me.Panel_CheckByDeliveryTop.PerformLayout()
        Me.C1DockingTabPage1.ResumeLayout(False)
        CType(Me.fgOnWay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmfgOnWay.ResumeLayout(False)
        Me.Panel_OnWay.ResumeLayout(False)
        Me.Panel_OnWay.PerformLayout()
        Me.C1DockingTabPage2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.dgvNullDelivery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvAW As System.Windows.Forms.DataGridView
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents dgvAW_Service As System.Windows.Forms.DataGridView
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents cdCheckSHB As C1.Win.C1Command.C1DockingTab
    Friend WithEvents tpCheckBySum As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents scCheckSumWithSHB As System.Windows.Forms.SplitContainer
    Friend WithEvents fgCheckSumSHB As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Panel_CheckSHB_Sum2 As System.Windows.Forms.Panel
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents dtpCheckSumSHBEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpCheckSumSHBStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents fgCheckSumSO As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Panel_CheckSHB_Sum3 As System.Windows.Forms.Panel
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents dtpCheckSumSOEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpCheckSumSOStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Panel_CheckSHB_Sum1 As System.Windows.Forms.Panel
    Friend WithEvents cboCheckSHBSum As System.Windows.Forms.ComboBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents btnLoadAcx_Sum As System.Windows.Forms.Button
    Friend WithEvents btnLoadAcx As System.Windows.Forms.Button
    Friend WithEvents btnCheckAcx As System.Windows.Forms.Button
    Friend WithEvents tpCheckByDelivery As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents scDelivery As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvCheckDelivery As System.Windows.Forms.DataGridView
    Friend WithEvents scDelivery_IO As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvCD_Out As System.Windows.Forms.DataGridView
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents dgvCD_In As System.Windows.Forms.DataGridView
    Friend WithEvents Panel_CheckByDeliveryTop As System.Windows.Forms.Panel
    Friend WithEvents btnCheckOutDelivery As System.Windows.Forms.Button
    Friend WithEvents btnCheckDelivery As System.Windows.Forms.Button
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents cboCheckDeliveryDate As System.Windows.Forms.ComboBox
    Friend WithEvents lblAc_Book As System.Windows.Forms.Label
    Friend WithEvents scDelivery_IO_In As System.Windows.Forms.SplitContainer
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cfgDeliveryReceive As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents Panel_OnWay As System.Windows.Forms.Panel
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents dtpOnWaySD As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpOnWayED As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboOnWayDesCF As System.Windows.Forms.ComboBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents btnOnWayQuery As System.Windows.Forms.Button
    Friend WithEvents fgOnWay As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmfgOnWay As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmCurrentRow_ShowData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmHide_Done_Delivery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmShowAllHidenCols As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents C1DockingTabPage2 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnAcIn_Without_Real_Delivery As System.Windows.Forms.Button
    Friend WithEvents dgvNullDelivery As System.Windows.Forms.DataGridView
End Class
