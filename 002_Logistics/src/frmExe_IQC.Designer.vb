<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExe_IQC
    Inherits C1.Win.C1Ribbon.C1RibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExe_IQC))
        Me.cbbItemIncome = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.rtItemIncome = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup11 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbDII_Refresh = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator5 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.txtQueryFilter = New C1.Win.C1Ribbon.RibbonTextBox()
        Me.rbQueryDII_ToBeIQC_Case = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryDII_ToBeIQC_All = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup4 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbIQC_Setup = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbIQC_Working = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbDII_IQC = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup2 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButton6 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton7 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rtProcess = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup7 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbQueryProcess_Supplier = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbQueryProcess_Inner = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtAudit = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup111 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbDII_Refresh1 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator51 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.txtQueryFilterAudit = New C1.Win.C1Ribbon.RibbonTextBox()
        Me.rbQueryDII_ToBeAudit_Supplier = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup41 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbDII_Audit = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup12 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbDII_Audit_Done = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        Me.cdtDII = New C1.Win.C1Command.C1DockingTab()
        Me.tpIQC = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgII = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpProcess = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1SplitContainer1 = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.C1SplitterPanel1 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgDII_ToBeIQC = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1SplitterPanel2 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgDII_ToBeAudit = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpAudit = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgAudit = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.cbbItemIncome, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cdtDII, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cdtDII.SuspendLayout()
        Me.tpIQC.SuspendLayout()
        CType(Me.fgII, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpProcess.SuspendLayout()
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitContainer1.SuspendLayout()
        Me.C1SplitterPanel1.SuspendLayout()
        CType(Me.fgDII_ToBeIQC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitterPanel2.SuspendLayout()
        CType(Me.fgDII_ToBeAudit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpAudit.SuspendLayout()
        CType(Me.fgAudit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbbItemIncome
        '
        Me.cbbItemIncome.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.cbbItemIncome.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.cbbItemIncome.BottomToolBarHolder = Me.RibbonBottomToolBar1
        Me.cbbItemIncome.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.cbbItemIncome.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cbbItemIncome.Location = New System.Drawing.Point(0, 0)
        Me.cbbItemIncome.Margin = New System.Windows.Forms.Padding(4)
        Me.cbbItemIncome.Name = "cbbItemIncome"
        Me.cbbItemIncome.QatHolder = Me.RibbonQat1
        Me.cbbItemIncome.Size = New System.Drawing.Size(1123, 155)
        Me.cbbItemIncome.Tabs.Add(Me.rtItemIncome)
        Me.cbbItemIncome.Tabs.Add(Me.rtProcess)
        Me.cbbItemIncome.Tabs.Add(Me.rtAudit)
        Me.cbbItemIncome.ToolTipSettings.Active = False
        Me.cbbItemIncome.TopToolBarHolder = Me.RibbonTopToolBar1
        '
        'RibbonApplicationMenu1
        '
        Me.RibbonApplicationMenu1.LargeImage = CType(resources.GetObject("RibbonApplicationMenu1.LargeImage"), System.Drawing.Image)
        Me.RibbonApplicationMenu1.Name = "RibbonApplicationMenu1"
        '
        'RibbonBottomToolBar1
        '
        Me.RibbonBottomToolBar1.Name = "RibbonBottomToolBar1"
        '
        'RibbonConfigToolBar1
        '
        Me.RibbonConfigToolBar1.Name = "RibbonConfigToolBar1"
        '
        'RibbonQat1
        '
        Me.RibbonQat1.Name = "RibbonQat1"
        '
        'rtItemIncome
        '
        Me.rtItemIncome.Groups.Add(Me.RibbonGroup11)
        Me.rtItemIncome.Groups.Add(Me.RibbonGroup4)
        Me.rtItemIncome.Groups.Add(Me.RibbonGroup2)
        Me.rtItemIncome.Groups.Add(Me.RibbonGroup1)
        Me.rtItemIncome.Image = CType(resources.GetObject("rtItemIncome.Image"), System.Drawing.Image)
        Me.rtItemIncome.Name = "rtItemIncome"
        Me.rtItemIncome.Text = "待检来料检索"
        '
        'RibbonGroup11
        '
        Me.RibbonGroup11.Items.Add(Me.rbDII_Refresh)
        Me.RibbonGroup11.Items.Add(Me.RibbonSeparator5)
        Me.RibbonGroup11.Items.Add(Me.txtQueryFilter)
        Me.RibbonGroup11.Items.Add(Me.rbQueryDII_ToBeIQC_Case)
        Me.RibbonGroup11.Items.Add(Me.rbQueryDII_ToBeIQC_All)
        Me.RibbonGroup11.Name = "RibbonGroup11"
        Me.RibbonGroup11.Text = "待检验来料记录查询"
        '
        'rbDII_Refresh
        '
        Me.rbDII_Refresh.LargeImage = CType(resources.GetObject("rbDII_Refresh.LargeImage"), System.Drawing.Image)
        Me.rbDII_Refresh.Name = "rbDII_Refresh"
        Me.rbDII_Refresh.SmallImage = CType(resources.GetObject("rbDII_Refresh.SmallImage"), System.Drawing.Image)
        Me.rbDII_Refresh.Text = "刷新查询"
        '
        'RibbonSeparator5
        '
        Me.RibbonSeparator5.Name = "RibbonSeparator5"
        '
        'txtQueryFilter
        '
        Me.txtQueryFilter.Label = "关键字"
        Me.txtQueryFilter.Name = "txtQueryFilter"
        Me.txtQueryFilter.TextAreaWidth = 200
        '
        'rbQueryDII_ToBeIQC_Case
        '
        Me.rbQueryDII_ToBeIQC_Case.LargeImage = CType(resources.GetObject("rbQueryDII_ToBeIQC_Case.LargeImage"), System.Drawing.Image)
        Me.rbQueryDII_ToBeIQC_Case.Name = "rbQueryDII_ToBeIQC_Case"
        Me.rbQueryDII_ToBeIQC_Case.SmallImage = CType(resources.GetObject("rbQueryDII_ToBeIQC_Case.SmallImage"), System.Drawing.Image)
        Me.rbQueryDII_ToBeIQC_Case.Text = "检索待检索来料"
        '
        'rbQueryDII_ToBeIQC_All
        '
        Me.rbQueryDII_ToBeIQC_All.LargeImage = CType(resources.GetObject("rbQueryDII_ToBeIQC_All.LargeImage"), System.Drawing.Image)
        Me.rbQueryDII_ToBeIQC_All.Name = "rbQueryDII_ToBeIQC_All"
        Me.rbQueryDII_ToBeIQC_All.SmallImage = CType(resources.GetObject("rbQueryDII_ToBeIQC_All.SmallImage"), System.Drawing.Image)
        Me.rbQueryDII_ToBeIQC_All.Text = "检索待检索来料-所有来源"
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Items.Add(Me.rbIQC_Setup)
        Me.RibbonGroup4.Items.Add(Me.rbIQC_Working)
        Me.RibbonGroup4.Items.Add(Me.rbDII_IQC)
        Me.RibbonGroup4.Name = "RibbonGroup4"
        Me.RibbonGroup4.Text = "来料检验"
        '
        'rbIQC_Setup
        '
        Me.rbIQC_Setup.LargeImage = CType(resources.GetObject("rbIQC_Setup.LargeImage"), System.Drawing.Image)
        Me.rbIQC_Setup.Name = "rbIQC_Setup"
        Me.rbIQC_Setup.SmallImage = CType(resources.GetObject("rbIQC_Setup.SmallImage"), System.Drawing.Image)
        Me.rbIQC_Setup.Text = "来料检验指导书"
        '
        'rbIQC_Working
        '
        Me.rbIQC_Working.LargeImage = CType(resources.GetObject("rbIQC_Working.LargeImage"), System.Drawing.Image)
        Me.rbIQC_Working.Name = "rbIQC_Working"
        Me.rbIQC_Working.SmallImage = CType(resources.GetObject("rbIQC_Working.SmallImage"), System.Drawing.Image)
        Me.rbIQC_Working.Text = "数字化lQC"
        '
        'rbDII_IQC
        '
        Me.rbDII_IQC.LargeImage = CType(resources.GetObject("rbDII_IQC.LargeImage"), System.Drawing.Image)
        Me.rbDII_IQC.Name = "rbDII_IQC"
        Me.rbDII_IQC.SmallImage = CType(resources.GetObject("rbDII_IQC.SmallImage"), System.Drawing.Image)
        Me.rbDII_IQC.Text = "输入IQC结果"
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Items.Add(Me.RibbonButton6)
        Me.RibbonGroup2.Items.Add(Me.RibbonButton7)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Text = "报表"
        '
        'RibbonButton6
        '
        Me.RibbonButton6.LargeImage = CType(resources.GetObject("RibbonButton6.LargeImage"), System.Drawing.Image)
        Me.RibbonButton6.Name = "RibbonButton6"
        Me.RibbonButton6.SmallImage = CType(resources.GetObject("RibbonButton6.SmallImage"), System.Drawing.Image)
        Me.RibbonButton6.Text = "供应商质量评定月报"
        '
        'RibbonButton7
        '
        Me.RibbonButton7.LargeImage = CType(resources.GetObject("RibbonButton7.LargeImage"), System.Drawing.Image)
        Me.RibbonButton7.Name = "RibbonButton7"
        Me.RibbonButton7.SmallImage = CType(resources.GetObject("RibbonButton7.SmallImage"), System.Drawing.Image)
        Me.RibbonButton7.Text = "IQC月报"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "分组"
        '
        'rtProcess
        '
        Me.rtProcess.Groups.Add(Me.RibbonGroup7)
        Me.rtProcess.Name = "rtProcess"
        Me.rtProcess.Text = "流转物料"
        '
        'RibbonGroup7
        '
        Me.RibbonGroup7.Items.Add(Me.rbQueryProcess_Supplier)
        Me.RibbonGroup7.Items.Add(Me.RibbonSeparator2)
        Me.RibbonGroup7.Items.Add(Me.rbQueryProcess_Inner)
        Me.RibbonGroup7.Name = "RibbonGroup7"
        Me.RibbonGroup7.Text = "流转物料"
        '
        'rbQueryProcess_Supplier
        '
        Me.rbQueryProcess_Supplier.LargeImage = CType(resources.GetObject("rbQueryProcess_Supplier.LargeImage"), System.Drawing.Image)
        Me.rbQueryProcess_Supplier.Name = "rbQueryProcess_Supplier"
        Me.rbQueryProcess_Supplier.SmallImage = CType(resources.GetObject("rbQueryProcess_Supplier.SmallImage"), System.Drawing.Image)
        Me.rbQueryProcess_Supplier.Text = "检索流转中来料"
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'rbQueryProcess_Inner
        '
        Me.rbQueryProcess_Inner.LargeImage = CType(resources.GetObject("rbQueryProcess_Inner.LargeImage"), System.Drawing.Image)
        Me.rbQueryProcess_Inner.Name = "rbQueryProcess_Inner"
        Me.rbQueryProcess_Inner.SmallImage = CType(resources.GetObject("rbQueryProcess_Inner.SmallImage"), System.Drawing.Image)
        Me.rbQueryProcess_Inner.Text = "检索自制来料"
        '
        'rtAudit
        '
        Me.rtAudit.Groups.Add(Me.RibbonGroup111)
        Me.rtAudit.Groups.Add(Me.RibbonGroup41)
        Me.rtAudit.Groups.Add(Me.RibbonGroup12)
        Me.rtAudit.Name = "rtAudit"
        Me.rtAudit.Text = "待评审物料"
        '
        'RibbonGroup111
        '
        Me.RibbonGroup111.Items.Add(Me.rbDII_Refresh1)
        Me.RibbonGroup111.Items.Add(Me.RibbonSeparator51)
        Me.RibbonGroup111.Items.Add(Me.txtQueryFilterAudit)
        Me.RibbonGroup111.Items.Add(Me.rbQueryDII_ToBeAudit_Supplier)
        Me.RibbonGroup111.Name = "RibbonGroup111"
        Me.RibbonGroup111.Text = "待评审记录查询"
        '
        'rbDII_Refresh1
        '
        Me.rbDII_Refresh1.LargeImage = CType(resources.GetObject("rbDII_Refresh1.LargeImage"), System.Drawing.Image)
        Me.rbDII_Refresh1.Name = "rbDII_Refresh1"
        Me.rbDII_Refresh1.SmallImage = CType(resources.GetObject("rbDII_Refresh1.SmallImage"), System.Drawing.Image)
        Me.rbDII_Refresh1.Text = "刷新查询"
        '
        'RibbonSeparator51
        '
        Me.RibbonSeparator51.Name = "RibbonSeparator51"
        '
        'txtQueryFilterAudit
        '
        Me.txtQueryFilterAudit.Label = "关键字"
        Me.txtQueryFilterAudit.Name = "txtQueryFilterAudit"
        Me.txtQueryFilterAudit.TextAreaWidth = 120
        '
        'rbQueryDII_ToBeAudit_Supplier
        '
        Me.rbQueryDII_ToBeAudit_Supplier.LargeImage = CType(resources.GetObject("rbQueryDII_ToBeAudit_Supplier.LargeImage"), System.Drawing.Image)
        Me.rbQueryDII_ToBeAudit_Supplier.Name = "rbQueryDII_ToBeAudit_Supplier"
        Me.rbQueryDII_ToBeAudit_Supplier.SmallImage = CType(resources.GetObject("rbQueryDII_ToBeAudit_Supplier.SmallImage"), System.Drawing.Image)
        Me.rbQueryDII_ToBeAudit_Supplier.Text = "检索待评审来料"
        '
        'RibbonGroup41
        '
        Me.RibbonGroup41.Items.Add(Me.rbDII_Audit)
        Me.RibbonGroup41.Name = "RibbonGroup41"
        Me.RibbonGroup41.Text = "不合格评审"
        '
        'rbDII_Audit
        '
        Me.rbDII_Audit.LargeImage = CType(resources.GetObject("rbDII_Audit.LargeImage"), System.Drawing.Image)
        Me.rbDII_Audit.Name = "rbDII_Audit"
        Me.rbDII_Audit.SmallImage = CType(resources.GetObject("rbDII_Audit.SmallImage"), System.Drawing.Image)
        Me.rbDII_Audit.Text = "不合格评审"
        '
        'RibbonGroup12
        '
        Me.RibbonGroup12.Items.Add(Me.rbDII_Audit_Done)
        Me.RibbonGroup12.Name = "RibbonGroup12"
        Me.RibbonGroup12.Text = "已完成的评审"
        '
        'rbDII_Audit_Done
        '
        Me.rbDII_Audit_Done.LargeImage = CType(resources.GetObject("rbDII_Audit_Done.LargeImage"), System.Drawing.Image)
        Me.rbDII_Audit_Done.Name = "rbDII_Audit_Done"
        Me.rbDII_Audit_Done.SmallImage = CType(resources.GetObject("rbDII_Audit_Done.SmallImage"), System.Drawing.Image)
        Me.rbDII_Audit_Done.Text = "检索已完成的评审"
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'cdtDII
        '
        Me.cdtDII.Controls.Add(Me.tpIQC)
        Me.cdtDII.Controls.Add(Me.tpProcess)
        Me.cdtDII.Controls.Add(Me.tpAudit)
        Me.cdtDII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cdtDII.Location = New System.Drawing.Point(0, 155)
        Me.cdtDII.Margin = New System.Windows.Forms.Padding(4)
        Me.cdtDII.Name = "cdtDII"
        Me.cdtDII.SelectedIndex = 2
        Me.cdtDII.Size = New System.Drawing.Size(1123, 614)
        Me.cdtDII.TabIndex = 0
        Me.cdtDII.TabsSpacing = 5
        Me.cdtDII.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2010
        Me.cdtDII.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2010Blue
        '
        'tpIQC
        '
        Me.tpIQC.Controls.Add(Me.fgII)
        Me.tpIQC.Location = New System.Drawing.Point(1, 25)
        Me.tpIQC.Name = "tpIQC"
        Me.tpIQC.Size = New System.Drawing.Size(1121, 588)
        Me.tpIQC.TabIndex = 0
        Me.tpIQC.Text = "待检来料记录"
        '
        'fgII
        '
        Me.fgII.AllowEditing = False
        Me.fgII.AllowFiltering = True
        Me.fgII.AutoClipboard = True
        Me.fgII.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgII.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgII.Location = New System.Drawing.Point(0, 0)
        Me.fgII.Name = "fgII"
        Me.fgII.Rows.DefaultSize = 20
        Me.fgII.Size = New System.Drawing.Size(1121, 588)
        Me.fgII.StyleInfo = resources.GetString("fgII.StyleInfo")
        Me.fgII.TabIndex = 1
        '
        'tpProcess
        '
        Me.tpProcess.Controls.Add(Me.C1SplitContainer1)
        Me.tpProcess.Location = New System.Drawing.Point(1, 25)
        Me.tpProcess.Name = "tpProcess"
        Me.tpProcess.Size = New System.Drawing.Size(1121, 588)
        Me.tpProcess.TabIndex = 1
        Me.tpProcess.Text = "流转物料"
        '
        'C1SplitContainer1
        '
        Me.C1SplitContainer1.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.C1SplitContainer1.BackColor = System.Drawing.Color.FromArgb(CType(CType(164, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.C1SplitContainer1.CollapsingAreaColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.C1SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1SplitContainer1.FixedLineColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.C1SplitContainer1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.C1SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.C1SplitContainer1.Name = "C1SplitContainer1"
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel1)
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel2)
        Me.C1SplitContainer1.Size = New System.Drawing.Size(1121, 588)
        Me.C1SplitContainer1.SplitterColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.C1SplitContainer1.TabIndex = 0
        Me.C1SplitContainer1.ToolTipGradient = C1.Win.C1SplitContainer.ToolTipGradient.Blue
        '
        'C1SplitterPanel1
        '
        Me.C1SplitterPanel1.Controls.Add(Me.fgDII_ToBeIQC)
        Me.C1SplitterPanel1.Height = 292
        Me.C1SplitterPanel1.Location = New System.Drawing.Point(0, 21)
        Me.C1SplitterPanel1.Name = "C1SplitterPanel1"
        Me.C1SplitterPanel1.Size = New System.Drawing.Size(1121, 271)
        Me.C1SplitterPanel1.TabIndex = 0
        Me.C1SplitterPanel1.Text = "待检物料"
        '
        'fgDII_ToBeIQC
        '
        Me.fgDII_ToBeIQC.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgDII_ToBeIQC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgDII_ToBeIQC.Location = New System.Drawing.Point(0, 0)
        Me.fgDII_ToBeIQC.Name = "fgDII_ToBeIQC"
        Me.fgDII_ToBeIQC.Rows.DefaultSize = 20
        Me.fgDII_ToBeIQC.Size = New System.Drawing.Size(1121, 271)
        Me.fgDII_ToBeIQC.TabIndex = 0
        '
        'C1SplitterPanel2
        '
        Me.C1SplitterPanel2.Controls.Add(Me.fgDII_ToBeAudit)
        Me.C1SplitterPanel2.Height = 292
        Me.C1SplitterPanel2.Location = New System.Drawing.Point(0, 317)
        Me.C1SplitterPanel2.Name = "C1SplitterPanel2"
        Me.C1SplitterPanel2.Size = New System.Drawing.Size(1121, 271)
        Me.C1SplitterPanel2.TabIndex = 1
        Me.C1SplitterPanel2.Text = "待评审物料"
        '
        'fgDII_ToBeAudit
        '
        Me.fgDII_ToBeAudit.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgDII_ToBeAudit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgDII_ToBeAudit.Location = New System.Drawing.Point(0, 0)
        Me.fgDII_ToBeAudit.Name = "fgDII_ToBeAudit"
        Me.fgDII_ToBeAudit.Rows.DefaultSize = 20
        Me.fgDII_ToBeAudit.Size = New System.Drawing.Size(1121, 271)
        Me.fgDII_ToBeAudit.TabIndex = 1
        '
        'tpAudit
        '
        Me.tpAudit.Controls.Add(Me.fgAudit)
        Me.tpAudit.Location = New System.Drawing.Point(1, 25)
        Me.tpAudit.Name = "tpAudit"
        Me.tpAudit.Size = New System.Drawing.Size(1121, 588)
        Me.tpAudit.TabIndex = 2
        Me.tpAudit.Text = "待评审物料"
        '
        'fgAudit
        '
        Me.fgAudit.AllowEditing = False
        Me.fgAudit.AllowFiltering = True
        Me.fgAudit.AutoClipboard = True
        Me.fgAudit.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgAudit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgAudit.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgAudit.Location = New System.Drawing.Point(0, 0)
        Me.fgAudit.Name = "fgAudit"
        Me.fgAudit.Rows.DefaultSize = 20
        Me.fgAudit.Size = New System.Drawing.Size(1121, 588)
        Me.fgAudit.StyleInfo = resources.GetString("fgAudit.StyleInfo")
        Me.fgAudit.TabIndex = 2
        '
        'frmExe_IQC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1123, 769)
        Me.Controls.Add(Me.cdtDII)
        Me.Controls.Add(Me.cbbItemIncome)
        Me.Name = "frmExe_IQC"
        Me.Text = "大物流系统 -- 来料检验"
        CType(Me.cbbItemIncome, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cdtDII, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cdtDII.ResumeLayout(False)
        Me.tpIQC.ResumeLayout(False)
        CType(Me.fgII, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpProcess.ResumeLayout(False)
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitContainer1.ResumeLayout(False)
        Me.C1SplitterPanel1.ResumeLayout(False)
        CType(Me.fgDII_ToBeIQC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitterPanel2.ResumeLayout(False)
        CType(Me.fgDII_ToBeAudit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpAudit.ResumeLayout(False)
        CType(Me.fgAudit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbbItemIncome As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents RibbonApplicationMenu1 As C1.Win.C1Ribbon.RibbonApplicationMenu
    Friend WithEvents RibbonConfigToolBar1 As C1.Win.C1Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Friend WithEvents rtItemIncome As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup11 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbDII_Refresh As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbQueryDII_ToBeIQC_Case As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator5 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents txtQueryFilter As C1.Win.C1Ribbon.RibbonTextBox
    Friend WithEvents RibbonGroup4 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbDII_IQC As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cdtDII As C1.Win.C1Command.C1DockingTab
    Friend WithEvents tpIQC As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents fgII As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents rbIQC_Setup As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbIQC_Working As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup2 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonButton6 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButton7 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonBottomToolBar1 As C1.Win.C1Ribbon.RibbonBottomToolBar
    Friend WithEvents RibbonTopToolBar1 As C1.Win.C1Ribbon.RibbonTopToolBar
    Friend WithEvents rbQueryDII_ToBeIQC_All As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents tpProcess As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1SplitContainer1 As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents C1SplitterPanel1 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents C1SplitterPanel2 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgDII_ToBeIQC As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgDII_ToBeAudit As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents RibbonGroup1 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rtProcess As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup7 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbQueryProcess_Supplier As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbQueryProcess_Inner As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rtAudit As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup111 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbDII_Refresh1 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator51 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents txtQueryFilterAudit As C1.Win.C1Ribbon.RibbonTextBox
    Friend WithEvents rbQueryDII_ToBeAudit_Supplier As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup41 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbDII_Audit As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup12 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbDII_Audit_Done As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents tpAudit As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents fgAudit As C1.Win.C1FlexGrid.C1FlexGrid
End Class
