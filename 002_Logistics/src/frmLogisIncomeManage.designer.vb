Partial Class frmLogisIncomeManage
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogisIncomeManage))
        Me.cbbItemIncome = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.rtUserRole = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup8 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rblCompany = New C1.Win.C1Ribbon.RibbonLabel()
        Me.RibbonSeparator3 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rblCurrentBu = New C1.Win.C1Ribbon.RibbonLabel()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rcbRole = New C1.Win.C1Ribbon.RibbonComboBox()
        Me.rbRoleLogistics = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbRoleIQC = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbRoleReceiver = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbRoleSender = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtDeputySupplier = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup14 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbDeputySupplierQuery = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator6 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbDeputySupplierNew = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbDeputySupplierDelete = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator7 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbDeputySupplier_Run = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtSupplierOnway = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup12 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbQuerySupplierOnWay = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQuerySupplierOnWayRecentAccept = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup13 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbAcceptSupplierIncome = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup20 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbPrintDII_Onway = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtItemIncome = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbDII_Refresh = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup4 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbDII_SendToWarehouse = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup201 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbPrintDII = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup11 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbQueryWeek = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryMonth = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator5 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.txtQueryFilter = New C1.Win.C1Ribbon.RibbonTextBox()
        Me.rbQuery = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtToBeIQC = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup17 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbQueryDSII_ToBeIQC = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator9 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbQueryDSII_IQC_Done = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup3 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbII_IQC = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbDII_IQCResult = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup2 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButton6 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton7 = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtNGReview = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup18 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbQueryDSII_NGReview = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryDSII_NGReview_DoneRecent = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup19 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbII_NG_Review = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtRework = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup15 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbReworkItemQuery = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator8 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbReworkItemAdd = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbReworkItemRemove = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup5 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbItemIncomeNew_Rework = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbItemIncomeModify_Rework = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbItemIncomeDelete_Rework = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup16 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbQueryDSII_Rework = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbReworkStart = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbReworkDoneWSS = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryDSII_ReworkDone = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup202 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbPrintDII_Rework = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtOuterJob = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup51 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbItemIncomeNew_Outer = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbItemIncomeModify_Outer = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbItemIncomeDelete_Outer = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup7 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbOuterDIIQuery_Outering = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbOuterSendOut = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbOuter_DII = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbOuterDIIQuery_OuteringDone = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup203 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbPrintDII_Outer = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtTakeToWarehouse = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup6 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbQueryToWarehouse = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator4 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbPrintBoxTag = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator10 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbToWarehouse_Take = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator11 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbToWarehouse_Take_Resume = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.scItemIncome = New System.Windows.Forms.SplitContainer()
        Me.cdtII = New C1.Win.C1Command.C1DockingTab()
        Me.dtpDSII = New C1.Win.C1Command.C1DockingTabPage()
        Me.scDII = New System.Windows.Forms.SplitContainer()
        Me.fgII = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.dtpDeputySupplier = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgDeputySupplier = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.dtpSupplierOnWay = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgOnway = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.dtpDSII_IQC = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgII_IQC = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.dtpDSII_Review = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgII_Review = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.dtpReworkItem = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgItemRework = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.dtpDSII_Rework = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgII_Rework = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.dtpOuterJob = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgII_Outer = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.dtpToWarehouse = New C1.Win.C1Command.C1DockingTabPage()
        Me.csToWarehouse = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.C1SplitterPanel1 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgII_Warehosue = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1SplitterPanel2 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgBox_Warehouse = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1StatusBar1 = New C1.Win.C1Ribbon.C1StatusBar()
        Me.lblCurrentCell = New C1.Win.C1Ribbon.RibbonLabel()
        CType(Me.cbbItemIncome, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.scItemIncome, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scItemIncome.Panel2.SuspendLayout()
        Me.scItemIncome.SuspendLayout()
        CType(Me.cdtII, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cdtII.SuspendLayout()
        Me.dtpDSII.SuspendLayout()
        CType(Me.scDII, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDII.Panel1.SuspendLayout()
        Me.scDII.SuspendLayout()
        CType(Me.fgII, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtpDeputySupplier.SuspendLayout()
        CType(Me.fgDeputySupplier, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtpSupplierOnWay.SuspendLayout()
        CType(Me.fgOnway, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtpDSII_IQC.SuspendLayout()
        CType(Me.fgII_IQC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtpDSII_Review.SuspendLayout()
        CType(Me.fgII_Review, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtpReworkItem.SuspendLayout()
        CType(Me.fgItemRework, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtpDSII_Rework.SuspendLayout()
        CType(Me.fgII_Rework, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtpOuterJob.SuspendLayout()
        CType(Me.fgII_Outer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtpToWarehouse.SuspendLayout()
        CType(Me.csToWarehouse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.csToWarehouse.SuspendLayout()
        Me.C1SplitterPanel1.SuspendLayout()
        CType(Me.fgII_Warehosue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitterPanel2.SuspendLayout()
        CType(Me.fgBox_Warehouse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbbItemIncome
        '
        Me.cbbItemIncome.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.cbbItemIncome.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.cbbItemIncome.BottomToolBarHolder = Me.RibbonBottomToolBar1
        Me.cbbItemIncome.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.cbbItemIncome.Location = New System.Drawing.Point(0, 0)
        Me.cbbItemIncome.Name = "cbbItemIncome"
        Me.cbbItemIncome.QatHolder = Me.RibbonQat1
        Me.cbbItemIncome.Size = New System.Drawing.Size(1136, 155)
        Me.cbbItemIncome.Tabs.Add(Me.rtUserRole)
        Me.cbbItemIncome.Tabs.Add(Me.rtDeputySupplier)
        Me.cbbItemIncome.Tabs.Add(Me.rtSupplierOnway)
        Me.cbbItemIncome.Tabs.Add(Me.rtItemIncome)
        Me.cbbItemIncome.Tabs.Add(Me.rtToBeIQC)
        Me.cbbItemIncome.Tabs.Add(Me.rtNGReview)
        Me.cbbItemIncome.Tabs.Add(Me.rtRework)
        Me.cbbItemIncome.Tabs.Add(Me.rtOuterJob)
        Me.cbbItemIncome.Tabs.Add(Me.rtTakeToWarehouse)
        Me.cbbItemIncome.ToolTipSettings.Active = False
        Me.cbbItemIncome.TopToolBarHolder = Me.RibbonTopToolBar1
        '
        'RibbonApplicationMenu1
        '
        Me.RibbonApplicationMenu1.LargeImage = CType(resources.GetObject("RibbonApplicationMenu1.LargeImage"), System.Drawing.Image)
        Me.RibbonApplicationMenu1.Name = "RibbonApplicationMenu1"
        '
        'RibbonConfigToolBar1
        '
        Me.RibbonConfigToolBar1.Name = "RibbonConfigToolBar1"
        '
        'RibbonQat1
        '
        Me.RibbonQat1.Name = "RibbonQat1"
        '
        'rtUserRole
        '
        Me.rtUserRole.Groups.Add(Me.RibbonGroup8)
        Me.rtUserRole.Name = "rtUserRole"
        Me.rtUserRole.Text = "用户"
        '
        'RibbonGroup8
        '
        Me.RibbonGroup8.Items.Add(Me.rblCompany)
        Me.RibbonGroup8.Items.Add(Me.RibbonSeparator3)
        Me.RibbonGroup8.Items.Add(Me.rblCurrentBu)
        Me.RibbonGroup8.Items.Add(Me.RibbonSeparator2)
        Me.RibbonGroup8.Items.Add(Me.rcbRole)
        Me.RibbonGroup8.Name = "RibbonGroup8"
        Me.RibbonGroup8.Text = "用户"
        '
        'rblCompany
        '
        Me.rblCompany.Name = "rblCompany"
        Me.rblCompany.SmallImage = CType(resources.GetObject("rblCompany.SmallImage"), System.Drawing.Image)
        Me.rblCompany.Text = "标签"
        '
        'RibbonSeparator3
        '
        Me.RibbonSeparator3.Name = "RibbonSeparator3"
        '
        'rblCurrentBu
        '
        Me.rblCurrentBu.Name = "rblCurrentBu"
        Me.rblCurrentBu.Text = "当前车间"
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'rcbRole
        '
        Me.rcbRole.Items.Add(Me.rbRoleLogistics)
        Me.rcbRole.Items.Add(Me.rbRoleIQC)
        Me.rcbRole.Items.Add(Me.rbRoleReceiver)
        Me.rcbRole.Items.Add(Me.rbRoleSender)
        Me.rcbRole.Label = "角色"
        Me.rcbRole.Name = "rcbRole"
        Me.rcbRole.ReadOnly = True
        Me.rcbRole.TextAreaWidth = 160
        '
        'rbRoleLogistics
        '
        Me.rbRoleLogistics.Name = "rbRoleLogistics"
        Me.rbRoleLogistics.SmallImage = CType(resources.GetObject("rbRoleLogistics.SmallImage"), System.Drawing.Image)
        Me.rbRoleLogistics.Tag = "1"
        Me.rbRoleLogistics.Text = "我是物流管理员"
        '
        'rbRoleIQC
        '
        Me.rbRoleIQC.Name = "rbRoleIQC"
        Me.rbRoleIQC.SmallImage = CType(resources.GetObject("rbRoleIQC.SmallImage"), System.Drawing.Image)
        Me.rbRoleIQC.Tag = "2"
        Me.rbRoleIQC.Text = "我是质检员"
        '
        'rbRoleReceiver
        '
        Me.rbRoleReceiver.Name = "rbRoleReceiver"
        Me.rbRoleReceiver.SmallImage = CType(resources.GetObject("rbRoleReceiver.SmallImage"), System.Drawing.Image)
        Me.rbRoleReceiver.Tag = "3"
        Me.rbRoleReceiver.Text = "我是收货车间"
        '
        'rbRoleSender
        '
        Me.rbRoleSender.Name = "rbRoleSender"
        Me.rbRoleSender.SmallImage = CType(resources.GetObject("rbRoleSender.SmallImage"), System.Drawing.Image)
        Me.rbRoleSender.Tag = "4"
        Me.rbRoleSender.Text = "我是供货车间"
        '
        'rtDeputySupplier
        '
        Me.rtDeputySupplier.Groups.Add(Me.RibbonGroup14)
        Me.rtDeputySupplier.Name = "rtDeputySupplier"
        Me.rtDeputySupplier.Text = "供应商代理服务"
        '
        'RibbonGroup14
        '
        Me.RibbonGroup14.Items.Add(Me.rbDeputySupplierQuery)
        Me.RibbonGroup14.Items.Add(Me.RibbonSeparator6)
        Me.RibbonGroup14.Items.Add(Me.rbDeputySupplierNew)
        Me.RibbonGroup14.Items.Add(Me.rbDeputySupplierDelete)
        Me.RibbonGroup14.Items.Add(Me.RibbonSeparator7)
        Me.RibbonGroup14.Items.Add(Me.rbDeputySupplier_Run)
        Me.RibbonGroup14.Name = "RibbonGroup14"
        Me.RibbonGroup14.Text = "供应商列表"
        '
        'rbDeputySupplierQuery
        '
        Me.rbDeputySupplierQuery.LargeImage = CType(resources.GetObject("rbDeputySupplierQuery.LargeImage"), System.Drawing.Image)
        Me.rbDeputySupplierQuery.Name = "rbDeputySupplierQuery"
        Me.rbDeputySupplierQuery.SmallImage = CType(resources.GetObject("rbDeputySupplierQuery.SmallImage"), System.Drawing.Image)
        Me.rbDeputySupplierQuery.Text = "供应商代理服务列表"
        '
        'RibbonSeparator6
        '
        Me.RibbonSeparator6.Name = "RibbonSeparator6"
        '
        'rbDeputySupplierNew
        '
        Me.rbDeputySupplierNew.LargeImage = CType(resources.GetObject("rbDeputySupplierNew.LargeImage"), System.Drawing.Image)
        Me.rbDeputySupplierNew.Name = "rbDeputySupplierNew"
        Me.rbDeputySupplierNew.SmallImage = CType(resources.GetObject("rbDeputySupplierNew.SmallImage"), System.Drawing.Image)
        Me.rbDeputySupplierNew.Text = "增加供应商"
        '
        'rbDeputySupplierDelete
        '
        Me.rbDeputySupplierDelete.LargeImage = CType(resources.GetObject("rbDeputySupplierDelete.LargeImage"), System.Drawing.Image)
        Me.rbDeputySupplierDelete.Name = "rbDeputySupplierDelete"
        Me.rbDeputySupplierDelete.SmallImage = CType(resources.GetObject("rbDeputySupplierDelete.SmallImage"), System.Drawing.Image)
        Me.rbDeputySupplierDelete.Text = "删除供应商"
        '
        'RibbonSeparator7
        '
        Me.RibbonSeparator7.Name = "RibbonSeparator7"
        '
        'rbDeputySupplier_Run
        '
        Me.rbDeputySupplier_Run.LargeImage = CType(resources.GetObject("rbDeputySupplier_Run.LargeImage"), System.Drawing.Image)
        Me.rbDeputySupplier_Run.Name = "rbDeputySupplier_Run"
        Me.rbDeputySupplier_Run.SmallImage = CType(resources.GetObject("rbDeputySupplier_Run.SmallImage"), System.Drawing.Image)
        Me.rbDeputySupplier_Run.Text = "代理运行供应商程序"
        '
        'rtSupplierOnway
        '
        Me.rtSupplierOnway.Groups.Add(Me.RibbonGroup12)
        Me.rtSupplierOnway.Groups.Add(Me.RibbonGroup13)
        Me.rtSupplierOnway.Groups.Add(Me.RibbonGroup20)
        Me.rtSupplierOnway.Name = "rtSupplierOnway"
        Me.rtSupplierOnway.Text = "供应商送货在途"
        '
        'RibbonGroup12
        '
        Me.RibbonGroup12.Items.Add(Me.rbQuerySupplierOnWay)
        Me.RibbonGroup12.Items.Add(Me.rbQuerySupplierOnWayRecentAccept)
        Me.RibbonGroup12.Name = "RibbonGroup12"
        Me.RibbonGroup12.Text = "查询"
        '
        'rbQuerySupplierOnWay
        '
        Me.rbQuerySupplierOnWay.LargeImage = CType(resources.GetObject("rbQuerySupplierOnWay.LargeImage"), System.Drawing.Image)
        Me.rbQuerySupplierOnWay.Name = "rbQuerySupplierOnWay"
        Me.rbQuerySupplierOnWay.SmallImage = CType(resources.GetObject("rbQuerySupplierOnWay.SmallImage"), System.Drawing.Image)
        Me.rbQuerySupplierOnWay.Text = "查询供应商送货在途"
        '
        'rbQuerySupplierOnWayRecentAccept
        '
        Me.rbQuerySupplierOnWayRecentAccept.LargeImage = CType(resources.GetObject("rbQuerySupplierOnWayRecentAccept.LargeImage"), System.Drawing.Image)
        Me.rbQuerySupplierOnWayRecentAccept.Name = "rbQuerySupplierOnWayRecentAccept"
        Me.rbQuerySupplierOnWayRecentAccept.SmallImage = CType(resources.GetObject("rbQuerySupplierOnWayRecentAccept.SmallImage"), System.Drawing.Image)
        Me.rbQuerySupplierOnWayRecentAccept.Text = "查询供应商送货近来接收"
        '
        'RibbonGroup13
        '
        Me.RibbonGroup13.Items.Add(Me.rbAcceptSupplierIncome)
        Me.RibbonGroup13.Name = "RibbonGroup13"
        Me.RibbonGroup13.Text = "操作"
        '
        'rbAcceptSupplierIncome
        '
        Me.rbAcceptSupplierIncome.LargeImage = CType(resources.GetObject("rbAcceptSupplierIncome.LargeImage"), System.Drawing.Image)
        Me.rbAcceptSupplierIncome.Name = "rbAcceptSupplierIncome"
        Me.rbAcceptSupplierIncome.SmallImage = CType(resources.GetObject("rbAcceptSupplierIncome.SmallImage"), System.Drawing.Image)
        Me.rbAcceptSupplierIncome.Text = "接收确认到货"
        '
        'RibbonGroup20
        '
        Me.RibbonGroup20.Items.Add(Me.rbPrintDII_Onway)
        Me.RibbonGroup20.Name = "RibbonGroup20"
        Me.RibbonGroup20.Text = "打印"
        '
        'rbPrintDII_Onway
        '
        Me.rbPrintDII_Onway.LargeImage = CType(resources.GetObject("rbPrintDII_Onway.LargeImage"), System.Drawing.Image)
        Me.rbPrintDII_Onway.Name = "rbPrintDII_Onway"
        Me.rbPrintDII_Onway.SmallImage = CType(resources.GetObject("rbPrintDII_Onway.SmallImage"), System.Drawing.Image)
        Me.rbPrintDII_Onway.Text = "打印来料标签"
        '
        'rtItemIncome
        '
        Me.rtItemIncome.Groups.Add(Me.RibbonGroup1)
        Me.rtItemIncome.Groups.Add(Me.RibbonGroup4)
        Me.rtItemIncome.Groups.Add(Me.RibbonGroup201)
        Me.rtItemIncome.Groups.Add(Me.RibbonGroup11)
        Me.rtItemIncome.Image = CType(resources.GetObject("rtItemIncome.Image"), System.Drawing.Image)
        Me.rtItemIncome.Name = "rtItemIncome"
        Me.rtItemIncome.Text = "来料管理"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.RibbonSeparator1)
        Me.RibbonGroup1.Items.Add(Me.rbDII_Refresh)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "来料"
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'rbDII_Refresh
        '
        Me.rbDII_Refresh.LargeImage = CType(resources.GetObject("rbDII_Refresh.LargeImage"), System.Drawing.Image)
        Me.rbDII_Refresh.Name = "rbDII_Refresh"
        Me.rbDII_Refresh.SmallImage = CType(resources.GetObject("rbDII_Refresh.SmallImage"), System.Drawing.Image)
        Me.rbDII_Refresh.Text = "刷新查询"
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Items.Add(Me.rbDII_SendToWarehouse)
        Me.RibbonGroup4.Name = "RibbonGroup4"
        Me.RibbonGroup4.Text = "入库"
        '
        'rbDII_SendToWarehouse
        '
        Me.rbDII_SendToWarehouse.LargeImage = CType(resources.GetObject("rbDII_SendToWarehouse.LargeImage"), System.Drawing.Image)
        Me.rbDII_SendToWarehouse.Name = "rbDII_SendToWarehouse"
        Me.rbDII_SendToWarehouse.SmallImage = CType(resources.GetObject("rbDII_SendToWarehouse.SmallImage"), System.Drawing.Image)
        Me.rbDII_SendToWarehouse.Text = "交付仓库"
        '
        'RibbonGroup201
        '
        Me.RibbonGroup201.Items.Add(Me.rbPrintDII)
        Me.RibbonGroup201.Name = "RibbonGroup201"
        Me.RibbonGroup201.Text = "打印"
        '
        'rbPrintDII
        '
        Me.rbPrintDII.LargeImage = CType(resources.GetObject("rbPrintDII.LargeImage"), System.Drawing.Image)
        Me.rbPrintDII.Name = "rbPrintDII"
        Me.rbPrintDII.SmallImage = CType(resources.GetObject("rbPrintDII.SmallImage"), System.Drawing.Image)
        Me.rbPrintDII.Text = "打印来料标签"
        '
        'RibbonGroup11
        '
        Me.RibbonGroup11.Items.Add(Me.rbQueryWeek)
        Me.RibbonGroup11.Items.Add(Me.rbQueryMonth)
        Me.RibbonGroup11.Items.Add(Me.RibbonSeparator5)
        Me.RibbonGroup11.Items.Add(Me.txtQueryFilter)
        Me.RibbonGroup11.Items.Add(Me.rbQuery)
        Me.RibbonGroup11.Name = "RibbonGroup11"
        Me.RibbonGroup11.Text = "查询"
        '
        'rbQueryWeek
        '
        Me.rbQueryWeek.LargeImage = CType(resources.GetObject("rbQueryWeek.LargeImage"), System.Drawing.Image)
        Me.rbQueryWeek.Name = "rbQueryWeek"
        Me.rbQueryWeek.SmallImage = CType(resources.GetObject("rbQueryWeek.SmallImage"), System.Drawing.Image)
        Me.rbQueryWeek.Text = "检索本周记录"
        '
        'rbQueryMonth
        '
        Me.rbQueryMonth.LargeImage = CType(resources.GetObject("rbQueryMonth.LargeImage"), System.Drawing.Image)
        Me.rbQueryMonth.Name = "rbQueryMonth"
        Me.rbQueryMonth.SmallImage = CType(resources.GetObject("rbQueryMonth.SmallImage"), System.Drawing.Image)
        Me.rbQueryMonth.Text = "检索本月记录"
        '
        'RibbonSeparator5
        '
        Me.RibbonSeparator5.Name = "RibbonSeparator5"
        '
        'txtQueryFilter
        '
        Me.txtQueryFilter.Label = "关键字"
        Me.txtQueryFilter.Name = "txtQueryFilter"
        Me.txtQueryFilter.TextAreaWidth = 120
        '
        'rbQuery
        '
        Me.rbQuery.LargeImage = CType(resources.GetObject("rbQuery.LargeImage"), System.Drawing.Image)
        Me.rbQuery.Name = "rbQuery"
        Me.rbQuery.SmallImage = CType(resources.GetObject("rbQuery.SmallImage"), System.Drawing.Image)
        Me.rbQuery.Text = "条件筛选"
        '
        'rtToBeIQC
        '
        Me.rtToBeIQC.Groups.Add(Me.RibbonGroup17)
        Me.rtToBeIQC.Groups.Add(Me.RibbonGroup3)
        Me.rtToBeIQC.Groups.Add(Me.RibbonGroup2)
        Me.rtToBeIQC.Name = "rtToBeIQC"
        Me.rtToBeIQC.Text = "产品检验"
        '
        'RibbonGroup17
        '
        Me.RibbonGroup17.Items.Add(Me.rbQueryDSII_ToBeIQC)
        Me.RibbonGroup17.Items.Add(Me.RibbonSeparator9)
        Me.RibbonGroup17.Items.Add(Me.rbQueryDSII_IQC_Done)
        Me.RibbonGroup17.Name = "RibbonGroup17"
        Me.RibbonGroup17.Text = "来料记录"
        '
        'rbQueryDSII_ToBeIQC
        '
        Me.rbQueryDSII_ToBeIQC.LargeImage = CType(resources.GetObject("rbQueryDSII_ToBeIQC.LargeImage"), System.Drawing.Image)
        Me.rbQueryDSII_ToBeIQC.Name = "rbQueryDSII_ToBeIQC"
        Me.rbQueryDSII_ToBeIQC.SmallImage = CType(resources.GetObject("rbQueryDSII_ToBeIQC.SmallImage"), System.Drawing.Image)
        Me.rbQueryDSII_ToBeIQC.Text = "检索待检验来料"
        '
        'RibbonSeparator9
        '
        Me.RibbonSeparator9.Name = "RibbonSeparator9"
        '
        'rbQueryDSII_IQC_Done
        '
        Me.rbQueryDSII_IQC_Done.LargeImage = CType(resources.GetObject("rbQueryDSII_IQC_Done.LargeImage"), System.Drawing.Image)
        Me.rbQueryDSII_IQC_Done.Name = "rbQueryDSII_IQC_Done"
        Me.rbQueryDSII_IQC_Done.SmallImage = CType(resources.GetObject("rbQueryDSII_IQC_Done.SmallImage"), System.Drawing.Image)
        Me.rbQueryDSII_IQC_Done.Text = "检索近来IQC完成"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.Items.Add(Me.rbII_IQC)
        Me.RibbonGroup3.Items.Add(Me.rbDII_IQCResult)
        Me.RibbonGroup3.Name = "RibbonGroup3"
        Me.RibbonGroup3.Text = "检验"
        '
        'rbII_IQC
        '
        Me.rbII_IQC.LargeImage = CType(resources.GetObject("rbII_IQC.LargeImage"), System.Drawing.Image)
        Me.rbII_IQC.Name = "rbII_IQC"
        Me.rbII_IQC.SmallImage = CType(resources.GetObject("rbII_IQC.SmallImage"), System.Drawing.Image)
        Me.rbII_IQC.Text = "电子化IQC"
        '
        'rbDII_IQCResult
        '
        Me.rbDII_IQCResult.LargeImage = CType(resources.GetObject("rbDII_IQCResult.LargeImage"), System.Drawing.Image)
        Me.rbDII_IQCResult.Name = "rbDII_IQCResult"
        Me.rbDII_IQCResult.SmallImage = CType(resources.GetObject("rbDII_IQCResult.SmallImage"), System.Drawing.Image)
        Me.rbDII_IQCResult.Text = "IQC结果"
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
        'rtNGReview
        '
        Me.rtNGReview.Groups.Add(Me.RibbonGroup18)
        Me.rtNGReview.Groups.Add(Me.RibbonGroup19)
        Me.rtNGReview.Name = "rtNGReview"
        Me.rtNGReview.Text = "不合格评审"
        '
        'RibbonGroup18
        '
        Me.RibbonGroup18.Items.Add(Me.rbQueryDSII_NGReview)
        Me.RibbonGroup18.Items.Add(Me.rbQueryDSII_NGReview_DoneRecent)
        Me.RibbonGroup18.Name = "RibbonGroup18"
        Me.RibbonGroup18.Text = "来料记录"
        '
        'rbQueryDSII_NGReview
        '
        Me.rbQueryDSII_NGReview.LargeImage = CType(resources.GetObject("rbQueryDSII_NGReview.LargeImage"), System.Drawing.Image)
        Me.rbQueryDSII_NGReview.Name = "rbQueryDSII_NGReview"
        Me.rbQueryDSII_NGReview.SmallImage = CType(resources.GetObject("rbQueryDSII_NGReview.SmallImage"), System.Drawing.Image)
        Me.rbQueryDSII_NGReview.Text = "检索不合格来料"
        '
        'rbQueryDSII_NGReview_DoneRecent
        '
        Me.rbQueryDSII_NGReview_DoneRecent.LargeImage = CType(resources.GetObject("rbQueryDSII_NGReview_DoneRecent.LargeImage"), System.Drawing.Image)
        Me.rbQueryDSII_NGReview_DoneRecent.Name = "rbQueryDSII_NGReview_DoneRecent"
        Me.rbQueryDSII_NGReview_DoneRecent.SmallImage = CType(resources.GetObject("rbQueryDSII_NGReview_DoneRecent.SmallImage"), System.Drawing.Image)
        Me.rbQueryDSII_NGReview_DoneRecent.Text = "检索近来完成的评审"
        '
        'RibbonGroup19
        '
        Me.RibbonGroup19.Items.Add(Me.rbII_NG_Review)
        Me.RibbonGroup19.Name = "RibbonGroup19"
        Me.RibbonGroup19.Text = "不合格评审"
        '
        'rbII_NG_Review
        '
        Me.rbII_NG_Review.LargeImage = CType(resources.GetObject("rbII_NG_Review.LargeImage"), System.Drawing.Image)
        Me.rbII_NG_Review.Name = "rbII_NG_Review"
        Me.rbII_NG_Review.SmallImage = CType(resources.GetObject("rbII_NG_Review.SmallImage"), System.Drawing.Image)
        Me.rbII_NG_Review.Text = "不合格评审"
        '
        'rtRework
        '
        Me.rtRework.Groups.Add(Me.RibbonGroup15)
        Me.rtRework.Groups.Add(Me.RibbonGroup5)
        Me.rtRework.Groups.Add(Me.RibbonGroup16)
        Me.rtRework.Groups.Add(Me.RibbonGroup202)
        Me.rtRework.Name = "rtRework"
        Me.rtRework.Text = "返工组"
        '
        'RibbonGroup15
        '
        Me.RibbonGroup15.Items.Add(Me.rbReworkItemQuery)
        Me.RibbonGroup15.Items.Add(Me.RibbonSeparator8)
        Me.RibbonGroup15.Items.Add(Me.rbReworkItemAdd)
        Me.RibbonGroup15.Items.Add(Me.rbReworkItemRemove)
        Me.RibbonGroup15.Name = "RibbonGroup15"
        Me.RibbonGroup15.Text = "挑拣黑名单"
        '
        'rbReworkItemQuery
        '
        Me.rbReworkItemQuery.LargeImage = CType(resources.GetObject("rbReworkItemQuery.LargeImage"), System.Drawing.Image)
        Me.rbReworkItemQuery.Name = "rbReworkItemQuery"
        Me.rbReworkItemQuery.SmallImage = CType(resources.GetObject("rbReworkItemQuery.SmallImage"), System.Drawing.Image)
        Me.rbReworkItemQuery.Text = "检索黑名单"
        '
        'RibbonSeparator8
        '
        Me.RibbonSeparator8.Name = "RibbonSeparator8"
        '
        'rbReworkItemAdd
        '
        Me.rbReworkItemAdd.LargeImage = CType(resources.GetObject("rbReworkItemAdd.LargeImage"), System.Drawing.Image)
        Me.rbReworkItemAdd.Name = "rbReworkItemAdd"
        Me.rbReworkItemAdd.SmallImage = CType(resources.GetObject("rbReworkItemAdd.SmallImage"), System.Drawing.Image)
        Me.rbReworkItemAdd.Text = "增加新物料"
        '
        'rbReworkItemRemove
        '
        Me.rbReworkItemRemove.LargeImage = CType(resources.GetObject("rbReworkItemRemove.LargeImage"), System.Drawing.Image)
        Me.rbReworkItemRemove.Name = "rbReworkItemRemove"
        Me.rbReworkItemRemove.SmallImage = CType(resources.GetObject("rbReworkItemRemove.SmallImage"), System.Drawing.Image)
        Me.rbReworkItemRemove.Text = "移除物料"
        '
        'RibbonGroup5
        '
        Me.RibbonGroup5.Items.Add(Me.rbItemIncomeNew_Rework)
        Me.RibbonGroup5.Items.Add(Me.rbItemIncomeModify_Rework)
        Me.RibbonGroup5.Items.Add(Me.rbItemIncomeDelete_Rework)
        Me.RibbonGroup5.Name = "RibbonGroup5"
        Me.RibbonGroup5.Text = "初始登记"
        '
        'rbItemIncomeNew_Rework
        '
        Me.rbItemIncomeNew_Rework.LargeImage = CType(resources.GetObject("rbItemIncomeNew_Rework.LargeImage"), System.Drawing.Image)
        Me.rbItemIncomeNew_Rework.Name = "rbItemIncomeNew_Rework"
        Me.rbItemIncomeNew_Rework.SmallImage = CType(resources.GetObject("rbItemIncomeNew_Rework.SmallImage"), System.Drawing.Image)
        Me.rbItemIncomeNew_Rework.Text = "翻检来料初始登记"
        '
        'rbItemIncomeModify_Rework
        '
        Me.rbItemIncomeModify_Rework.LargeImage = CType(resources.GetObject("rbItemIncomeModify_Rework.LargeImage"), System.Drawing.Image)
        Me.rbItemIncomeModify_Rework.Name = "rbItemIncomeModify_Rework"
        Me.rbItemIncomeModify_Rework.SmallImage = CType(resources.GetObject("rbItemIncomeModify_Rework.SmallImage"), System.Drawing.Image)
        Me.rbItemIncomeModify_Rework.Text = "修改来料记录"
        '
        'rbItemIncomeDelete_Rework
        '
        Me.rbItemIncomeDelete_Rework.LargeImage = CType(resources.GetObject("rbItemIncomeDelete_Rework.LargeImage"), System.Drawing.Image)
        Me.rbItemIncomeDelete_Rework.Name = "rbItemIncomeDelete_Rework"
        Me.rbItemIncomeDelete_Rework.SmallImage = CType(resources.GetObject("rbItemIncomeDelete_Rework.SmallImage"), System.Drawing.Image)
        Me.rbItemIncomeDelete_Rework.Text = "删除来料"
        '
        'RibbonGroup16
        '
        Me.RibbonGroup16.Items.Add(Me.rbQueryDSII_Rework)
        Me.RibbonGroup16.Items.Add(Me.rbReworkStart)
        Me.RibbonGroup16.Items.Add(Me.rbReworkDoneWSS)
        Me.RibbonGroup16.Items.Add(Me.rbQueryDSII_ReworkDone)
        Me.RibbonGroup16.Name = "RibbonGroup16"
        Me.RibbonGroup16.Text = "翻检与完成"
        '
        'rbQueryDSII_Rework
        '
        Me.rbQueryDSII_Rework.LargeImage = CType(resources.GetObject("rbQueryDSII_Rework.LargeImage"), System.Drawing.Image)
        Me.rbQueryDSII_Rework.Name = "rbQueryDSII_Rework"
        Me.rbQueryDSII_Rework.SmallImage = CType(resources.GetObject("rbQueryDSII_Rework.SmallImage"), System.Drawing.Image)
        Me.rbQueryDSII_Rework.Text = "检索待翻检来料"
        '
        'rbReworkStart
        '
        Me.rbReworkStart.LargeImage = CType(resources.GetObject("rbReworkStart.LargeImage"), System.Drawing.Image)
        Me.rbReworkStart.Name = "rbReworkStart"
        Me.rbReworkStart.SmallImage = CType(resources.GetObject("rbReworkStart.SmallImage"), System.Drawing.Image)
        Me.rbReworkStart.Text = "开始翻检"
        '
        'rbReworkDoneWSS
        '
        Me.rbReworkDoneWSS.LargeImage = CType(resources.GetObject("rbReworkDoneWSS.LargeImage"), System.Drawing.Image)
        Me.rbReworkDoneWSS.Name = "rbReworkDoneWSS"
        Me.rbReworkDoneWSS.SmallImage = CType(resources.GetObject("rbReworkDoneWSS.SmallImage"), System.Drawing.Image)
        Me.rbReworkDoneWSS.Text = "翻检完成重包装"
        '
        'rbQueryDSII_ReworkDone
        '
        Me.rbQueryDSII_ReworkDone.LargeImage = CType(resources.GetObject("rbQueryDSII_ReworkDone.LargeImage"), System.Drawing.Image)
        Me.rbQueryDSII_ReworkDone.Name = "rbQueryDSII_ReworkDone"
        Me.rbQueryDSII_ReworkDone.SmallImage = CType(resources.GetObject("rbQueryDSII_ReworkDone.SmallImage"), System.Drawing.Image)
        Me.rbQueryDSII_ReworkDone.Text = "检索已完成的翻检"
        '
        'RibbonGroup202
        '
        Me.RibbonGroup202.Items.Add(Me.rbPrintDII_Rework)
        Me.RibbonGroup202.Name = "RibbonGroup202"
        Me.RibbonGroup202.Text = "打印"
        '
        'rbPrintDII_Rework
        '
        Me.rbPrintDII_Rework.LargeImage = CType(resources.GetObject("rbPrintDII_Rework.LargeImage"), System.Drawing.Image)
        Me.rbPrintDII_Rework.Name = "rbPrintDII_Rework"
        Me.rbPrintDII_Rework.SmallImage = CType(resources.GetObject("rbPrintDII_Rework.SmallImage"), System.Drawing.Image)
        Me.rbPrintDII_Rework.Text = "打印来料标签"
        '
        'rtOuterJob
        '
        Me.rtOuterJob.Groups.Add(Me.RibbonGroup51)
        Me.rtOuterJob.Groups.Add(Me.RibbonGroup7)
        Me.rtOuterJob.Groups.Add(Me.RibbonGroup203)
        Me.rtOuterJob.Name = "rtOuterJob"
        Me.rtOuterJob.Text = "外加工"
        '
        'RibbonGroup51
        '
        Me.RibbonGroup51.Items.Add(Me.rbItemIncomeNew_Outer)
        Me.RibbonGroup51.Items.Add(Me.rbItemIncomeModify_Outer)
        Me.RibbonGroup51.Items.Add(Me.rbItemIncomeDelete_Outer)
        Me.RibbonGroup51.Name = "RibbonGroup51"
        Me.RibbonGroup51.Text = "初始登记"
        '
        'rbItemIncomeNew_Outer
        '
        Me.rbItemIncomeNew_Outer.LargeImage = CType(resources.GetObject("rbItemIncomeNew_Outer.LargeImage"), System.Drawing.Image)
        Me.rbItemIncomeNew_Outer.Name = "rbItemIncomeNew_Outer"
        Me.rbItemIncomeNew_Outer.SmallImage = CType(resources.GetObject("rbItemIncomeNew_Outer.SmallImage"), System.Drawing.Image)
        Me.rbItemIncomeNew_Outer.Text = "外加工来料初始登记"
        '
        'rbItemIncomeModify_Outer
        '
        Me.rbItemIncomeModify_Outer.LargeImage = CType(resources.GetObject("rbItemIncomeModify_Outer.LargeImage"), System.Drawing.Image)
        Me.rbItemIncomeModify_Outer.Name = "rbItemIncomeModify_Outer"
        Me.rbItemIncomeModify_Outer.SmallImage = CType(resources.GetObject("rbItemIncomeModify_Outer.SmallImage"), System.Drawing.Image)
        Me.rbItemIncomeModify_Outer.Text = "修改来料记录"
        '
        'rbItemIncomeDelete_Outer
        '
        Me.rbItemIncomeDelete_Outer.LargeImage = CType(resources.GetObject("rbItemIncomeDelete_Outer.LargeImage"), System.Drawing.Image)
        Me.rbItemIncomeDelete_Outer.Name = "rbItemIncomeDelete_Outer"
        Me.rbItemIncomeDelete_Outer.SmallImage = CType(resources.GetObject("rbItemIncomeDelete_Outer.SmallImage"), System.Drawing.Image)
        Me.rbItemIncomeDelete_Outer.Text = "删除来料"
        '
        'RibbonGroup7
        '
        Me.RibbonGroup7.Items.Add(Me.rbOuterDIIQuery_Outering)
        Me.RibbonGroup7.Items.Add(Me.rbOuterSendOut)
        Me.RibbonGroup7.Items.Add(Me.rbOuter_DII)
        Me.RibbonGroup7.Items.Add(Me.rbOuterDIIQuery_OuteringDone)
        Me.RibbonGroup7.Name = "RibbonGroup7"
        Me.RibbonGroup7.Text = "外加工"
        '
        'rbOuterDIIQuery_Outering
        '
        Me.rbOuterDIIQuery_Outering.LargeImage = CType(resources.GetObject("rbOuterDIIQuery_Outering.LargeImage"), System.Drawing.Image)
        Me.rbOuterDIIQuery_Outering.Name = "rbOuterDIIQuery_Outering"
        Me.rbOuterDIIQuery_Outering.SmallImage = CType(resources.GetObject("rbOuterDIIQuery_Outering.SmallImage"), System.Drawing.Image)
        Me.rbOuterDIIQuery_Outering.Text = "检索外发加工"
        '
        'rbOuterSendOut
        '
        Me.rbOuterSendOut.LargeImage = CType(resources.GetObject("rbOuterSendOut.LargeImage"), System.Drawing.Image)
        Me.rbOuterSendOut.Name = "rbOuterSendOut"
        Me.rbOuterSendOut.SmallImage = CType(resources.GetObject("rbOuterSendOut.SmallImage"), System.Drawing.Image)
        Me.rbOuterSendOut.Text = "外发登记"
        '
        'rbOuter_DII
        '
        Me.rbOuter_DII.LargeImage = CType(resources.GetObject("rbOuter_DII.LargeImage"), System.Drawing.Image)
        Me.rbOuter_DII.Name = "rbOuter_DII"
        Me.rbOuter_DII.SmallImage = CType(resources.GetObject("rbOuter_DII.SmallImage"), System.Drawing.Image)
        Me.rbOuter_DII.Text = "外加工完成"
        '
        'rbOuterDIIQuery_OuteringDone
        '
        Me.rbOuterDIIQuery_OuteringDone.LargeImage = CType(resources.GetObject("rbOuterDIIQuery_OuteringDone.LargeImage"), System.Drawing.Image)
        Me.rbOuterDIIQuery_OuteringDone.Name = "rbOuterDIIQuery_OuteringDone"
        Me.rbOuterDIIQuery_OuteringDone.SmallImage = CType(resources.GetObject("rbOuterDIIQuery_OuteringDone.SmallImage"), System.Drawing.Image)
        Me.rbOuterDIIQuery_OuteringDone.Text = "检索外发加工完成记录"
        '
        'RibbonGroup203
        '
        Me.RibbonGroup203.Items.Add(Me.rbPrintDII_Outer)
        Me.RibbonGroup203.Name = "RibbonGroup203"
        Me.RibbonGroup203.Text = "打印"
        '
        'rbPrintDII_Outer
        '
        Me.rbPrintDII_Outer.LargeImage = CType(resources.GetObject("rbPrintDII_Outer.LargeImage"), System.Drawing.Image)
        Me.rbPrintDII_Outer.Name = "rbPrintDII_Outer"
        Me.rbPrintDII_Outer.SmallImage = CType(resources.GetObject("rbPrintDII_Outer.SmallImage"), System.Drawing.Image)
        Me.rbPrintDII_Outer.Text = "打印来料标签"
        '
        'rtTakeToWarehouse
        '
        Me.rtTakeToWarehouse.Groups.Add(Me.RibbonGroup6)
        Me.rtTakeToWarehouse.Name = "rtTakeToWarehouse"
        Me.rtTakeToWarehouse.Text = "入库"
        '
        'RibbonGroup6
        '
        Me.RibbonGroup6.Image = CType(resources.GetObject("RibbonGroup6.Image"), System.Drawing.Image)
        Me.RibbonGroup6.Items.Add(Me.rbQueryToWarehouse)
        Me.RibbonGroup6.Items.Add(Me.RibbonSeparator4)
        Me.RibbonGroup6.Items.Add(Me.rbPrintBoxTag)
        Me.RibbonGroup6.Items.Add(Me.RibbonSeparator10)
        Me.RibbonGroup6.Items.Add(Me.rbToWarehouse_Take)
        Me.RibbonGroup6.Items.Add(Me.RibbonSeparator11)
        Me.RibbonGroup6.Items.Add(Me.rbToWarehouse_Take_Resume)
        Me.RibbonGroup6.Name = "RibbonGroup6"
        Me.RibbonGroup6.Text = "入库"
        '
        'rbQueryToWarehouse
        '
        Me.rbQueryToWarehouse.LargeImage = CType(resources.GetObject("rbQueryToWarehouse.LargeImage"), System.Drawing.Image)
        Me.rbQueryToWarehouse.Name = "rbQueryToWarehouse"
        Me.rbQueryToWarehouse.Text = "检索待入库项"
        '
        'RibbonSeparator4
        '
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        '
        'rbPrintBoxTag
        '
        Me.rbPrintBoxTag.LargeImage = CType(resources.GetObject("rbPrintBoxTag.LargeImage"), System.Drawing.Image)
        Me.rbPrintBoxTag.Name = "rbPrintBoxTag"
        Me.rbPrintBoxTag.SmallImage = CType(resources.GetObject("rbPrintBoxTag.SmallImage"), System.Drawing.Image)
        Me.rbPrintBoxTag.Text = "打印托盘标签"
        '
        'RibbonSeparator10
        '
        Me.RibbonSeparator10.Name = "RibbonSeparator10"
        '
        'rbToWarehouse_Take
        '
        Me.rbToWarehouse_Take.LargeImage = CType(resources.GetObject("rbToWarehouse_Take.LargeImage"), System.Drawing.Image)
        Me.rbToWarehouse_Take.Name = "rbToWarehouse_Take"
        Me.rbToWarehouse_Take.SmallImage = CType(resources.GetObject("rbToWarehouse_Take.SmallImage"), System.Drawing.Image)
        Me.rbToWarehouse_Take.Text = "运送托盘给仓库入库"
        '
        'RibbonSeparator11
        '
        Me.RibbonSeparator11.Name = "RibbonSeparator11"
        '
        'rbToWarehouse_Take_Resume
        '
        Me.rbToWarehouse_Take_Resume.LargeImage = CType(resources.GetObject("rbToWarehouse_Take_Resume.LargeImage"), System.Drawing.Image)
        Me.rbToWarehouse_Take_Resume.Name = "rbToWarehouse_Take_Resume"
        Me.rbToWarehouse_Take_Resume.SmallImage = CType(resources.GetObject("rbToWarehouse_Take_Resume.SmallImage"), System.Drawing.Image)
        Me.rbToWarehouse_Take_Resume.Text = "运送托盘给仓库入库(恢复)"
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'RibbonBottomToolBar1
        '
        Me.RibbonBottomToolBar1.Name = "RibbonBottomToolBar1"
        '
        'scItemIncome
        '
        Me.scItemIncome.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scItemIncome.Location = New System.Drawing.Point(0, 155)
        Me.scItemIncome.Name = "scItemIncome"
        Me.scItemIncome.Panel1Collapsed = True
        '
        'scItemIncome.Panel2
        '
        Me.scItemIncome.Panel2.Controls.Add(Me.cdtII)
        Me.scItemIncome.Size = New System.Drawing.Size(1136, 803)
        Me.scItemIncome.SplitterDistance = 363
        Me.scItemIncome.TabIndex = 1
        '
        'cdtII
        '
        Me.cdtII.Controls.Add(Me.dtpDSII)
        Me.cdtII.Controls.Add(Me.dtpDeputySupplier)
        Me.cdtII.Controls.Add(Me.dtpSupplierOnWay)
        Me.cdtII.Controls.Add(Me.dtpDSII_IQC)
        Me.cdtII.Controls.Add(Me.dtpDSII_Review)
        Me.cdtII.Controls.Add(Me.dtpReworkItem)
        Me.cdtII.Controls.Add(Me.dtpDSII_Rework)
        Me.cdtII.Controls.Add(Me.dtpOuterJob)
        Me.cdtII.Controls.Add(Me.dtpToWarehouse)
        Me.cdtII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cdtII.Location = New System.Drawing.Point(0, 0)
        Me.cdtII.Name = "cdtII"
        Me.cdtII.SelectedIndex = 8
        Me.cdtII.SelectedTabBold = True
        Me.cdtII.Size = New System.Drawing.Size(1136, 803)
        Me.cdtII.TabIndex = 0
        Me.cdtII.TabsSpacing = 5
        Me.cdtII.TabStyle = C1.Win.C1Command.TabStyleEnum.PropertyPage
        Me.cdtII.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2010Blue
        '
        'dtpDSII
        '
        Me.dtpDSII.Controls.Add(Me.scDII)
        Me.dtpDSII.Location = New System.Drawing.Point(1, 25)
        Me.dtpDSII.Name = "dtpDSII"
        Me.dtpDSII.Size = New System.Drawing.Size(1134, 777)
        Me.dtpDSII.TabIndex = 0
        Me.dtpDSII.Text = "来料记录"
        '
        'scDII
        '
        Me.scDII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDII.Location = New System.Drawing.Point(0, 0)
        Me.scDII.Name = "scDII"
        Me.scDII.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scDII.Panel1
        '
        Me.scDII.Panel1.Controls.Add(Me.fgII)
        Me.scDII.Panel2Collapsed = True
        Me.scDII.Size = New System.Drawing.Size(1134, 777)
        Me.scDII.SplitterDistance = 511
        Me.scDII.TabIndex = 1
        '
        'fgII
        '
        Me.fgII.AllowEditing = False
        Me.fgII.AllowFiltering = True
        Me.fgII.AutoClipboard = True
        Me.fgII.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgII.Location = New System.Drawing.Point(0, 0)
        Me.fgII.Name = "fgII"
        Me.fgII.Rows.DefaultSize = 20
        Me.fgII.Size = New System.Drawing.Size(1134, 777)
        Me.fgII.TabIndex = 0
        '
        'dtpDeputySupplier
        '
        Me.dtpDeputySupplier.Controls.Add(Me.fgDeputySupplier)
        Me.dtpDeputySupplier.Location = New System.Drawing.Point(1, 25)
        Me.dtpDeputySupplier.Name = "dtpDeputySupplier"
        Me.dtpDeputySupplier.Size = New System.Drawing.Size(1134, 777)
        Me.dtpDeputySupplier.TabIndex = 2
        Me.dtpDeputySupplier.Text = "代理供应商"
        '
        'fgDeputySupplier
        '
        Me.fgDeputySupplier.AllowEditing = False
        Me.fgDeputySupplier.AllowFiltering = True
        Me.fgDeputySupplier.AutoClipboard = True
        Me.fgDeputySupplier.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgDeputySupplier.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgDeputySupplier.Location = New System.Drawing.Point(0, 0)
        Me.fgDeputySupplier.Name = "fgDeputySupplier"
        Me.fgDeputySupplier.Rows.DefaultSize = 20
        Me.fgDeputySupplier.Size = New System.Drawing.Size(1134, 777)
        Me.fgDeputySupplier.TabIndex = 1
        '
        'dtpSupplierOnWay
        '
        Me.dtpSupplierOnWay.Controls.Add(Me.fgOnway)
        Me.dtpSupplierOnWay.Location = New System.Drawing.Point(1, 25)
        Me.dtpSupplierOnWay.Name = "dtpSupplierOnWay"
        Me.dtpSupplierOnWay.Size = New System.Drawing.Size(1134, 777)
        Me.dtpSupplierOnWay.TabIndex = 1
        Me.dtpSupplierOnWay.Text = "供应商送货在途"
        '
        'fgOnway
        '
        Me.fgOnway.AllowEditing = False
        Me.fgOnway.AllowFiltering = True
        Me.fgOnway.AutoClipboard = True
        Me.fgOnway.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgOnway.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgOnway.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgOnway.Location = New System.Drawing.Point(0, 0)
        Me.fgOnway.Name = "fgOnway"
        Me.fgOnway.Rows.DefaultSize = 20
        Me.fgOnway.Size = New System.Drawing.Size(1134, 777)
        Me.fgOnway.StyleInfo = resources.GetString("fgOnway.StyleInfo")
        Me.fgOnway.TabIndex = 1
        '
        'dtpDSII_IQC
        '
        Me.dtpDSII_IQC.Controls.Add(Me.fgII_IQC)
        Me.dtpDSII_IQC.Location = New System.Drawing.Point(1, 25)
        Me.dtpDSII_IQC.Name = "dtpDSII_IQC"
        Me.dtpDSII_IQC.Size = New System.Drawing.Size(1134, 777)
        Me.dtpDSII_IQC.TabIndex = 5
        Me.dtpDSII_IQC.Text = "来料记录-待检验"
        '
        'fgII_IQC
        '
        Me.fgII_IQC.AllowEditing = False
        Me.fgII_IQC.AllowFiltering = True
        Me.fgII_IQC.AutoClipboard = True
        Me.fgII_IQC.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgII_IQC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgII_IQC.Location = New System.Drawing.Point(0, 0)
        Me.fgII_IQC.Name = "fgII_IQC"
        Me.fgII_IQC.Rows.DefaultSize = 20
        Me.fgII_IQC.Size = New System.Drawing.Size(1134, 777)
        Me.fgII_IQC.TabIndex = 2
        '
        'dtpDSII_Review
        '
        Me.dtpDSII_Review.Controls.Add(Me.fgII_Review)
        Me.dtpDSII_Review.Location = New System.Drawing.Point(1, 25)
        Me.dtpDSII_Review.Name = "dtpDSII_Review"
        Me.dtpDSII_Review.Size = New System.Drawing.Size(1134, 777)
        Me.dtpDSII_Review.TabIndex = 6
        Me.dtpDSII_Review.Text = "来料记录-不合格评审"
        '
        'fgII_Review
        '
        Me.fgII_Review.AllowEditing = False
        Me.fgII_Review.AllowFiltering = True
        Me.fgII_Review.AutoClipboard = True
        Me.fgII_Review.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgII_Review.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgII_Review.Location = New System.Drawing.Point(0, 0)
        Me.fgII_Review.Name = "fgII_Review"
        Me.fgII_Review.Rows.DefaultSize = 20
        Me.fgII_Review.Size = New System.Drawing.Size(1134, 777)
        Me.fgII_Review.TabIndex = 2
        '
        'dtpReworkItem
        '
        Me.dtpReworkItem.Controls.Add(Me.fgItemRework)
        Me.dtpReworkItem.Location = New System.Drawing.Point(1, 25)
        Me.dtpReworkItem.Name = "dtpReworkItem"
        Me.dtpReworkItem.Size = New System.Drawing.Size(1134, 777)
        Me.dtpReworkItem.TabIndex = 3
        Me.dtpReworkItem.Text = "挑拣黑名单"
        '
        'fgItemRework
        '
        Me.fgItemRework.AllowEditing = False
        Me.fgItemRework.AllowFiltering = True
        Me.fgItemRework.AutoClipboard = True
        Me.fgItemRework.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgItemRework.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgItemRework.Location = New System.Drawing.Point(0, 0)
        Me.fgItemRework.Name = "fgItemRework"
        Me.fgItemRework.Rows.DefaultSize = 20
        Me.fgItemRework.Size = New System.Drawing.Size(1134, 777)
        Me.fgItemRework.TabIndex = 2
        '
        'dtpDSII_Rework
        '
        Me.dtpDSII_Rework.Controls.Add(Me.fgII_Rework)
        Me.dtpDSII_Rework.Location = New System.Drawing.Point(1, 25)
        Me.dtpDSII_Rework.Name = "dtpDSII_Rework"
        Me.dtpDSII_Rework.Size = New System.Drawing.Size(1134, 777)
        Me.dtpDSII_Rework.TabIndex = 4
        Me.dtpDSII_Rework.Text = "来料记录-待翻检"
        '
        'fgII_Rework
        '
        Me.fgII_Rework.AllowEditing = False
        Me.fgII_Rework.AllowFiltering = True
        Me.fgII_Rework.AutoClipboard = True
        Me.fgII_Rework.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgII_Rework.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgII_Rework.Location = New System.Drawing.Point(0, 0)
        Me.fgII_Rework.Name = "fgII_Rework"
        Me.fgII_Rework.Rows.DefaultSize = 20
        Me.fgII_Rework.Size = New System.Drawing.Size(1134, 777)
        Me.fgII_Rework.TabIndex = 1
        '
        'dtpOuterJob
        '
        Me.dtpOuterJob.CaptionText = "外加工"
        Me.dtpOuterJob.Controls.Add(Me.fgII_Outer)
        Me.dtpOuterJob.Location = New System.Drawing.Point(1, 25)
        Me.dtpOuterJob.Name = "dtpOuterJob"
        Me.dtpOuterJob.Size = New System.Drawing.Size(1134, 777)
        Me.dtpOuterJob.TabIndex = 7
        Me.dtpOuterJob.Text = "外加工"
        '
        'fgII_Outer
        '
        Me.fgII_Outer.AllowEditing = False
        Me.fgII_Outer.AllowFiltering = True
        Me.fgII_Outer.AutoClipboard = True
        Me.fgII_Outer.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgII_Outer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgII_Outer.Location = New System.Drawing.Point(0, 0)
        Me.fgII_Outer.Name = "fgII_Outer"
        Me.fgII_Outer.Rows.DefaultSize = 20
        Me.fgII_Outer.Size = New System.Drawing.Size(1134, 777)
        Me.fgII_Outer.TabIndex = 2
        '
        'dtpToWarehouse
        '
        Me.dtpToWarehouse.Controls.Add(Me.csToWarehouse)
        Me.dtpToWarehouse.Location = New System.Drawing.Point(1, 25)
        Me.dtpToWarehouse.Name = "dtpToWarehouse"
        Me.dtpToWarehouse.Size = New System.Drawing.Size(1134, 777)
        Me.dtpToWarehouse.TabIndex = 8
        Me.dtpToWarehouse.Text = "入库"
        '
        'csToWarehouse
        '
        Me.csToWarehouse.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.csToWarehouse.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.csToWarehouse.CollapsingCueColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.csToWarehouse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.csToWarehouse.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.csToWarehouse.Location = New System.Drawing.Point(0, 0)
        Me.csToWarehouse.Name = "csToWarehouse"
        Me.csToWarehouse.Panels.Add(Me.C1SplitterPanel1)
        Me.csToWarehouse.Panels.Add(Me.C1SplitterPanel2)
        Me.csToWarehouse.Size = New System.Drawing.Size(1134, 777)
        Me.csToWarehouse.TabIndex = 0
        '
        'C1SplitterPanel1
        '
        Me.C1SplitterPanel1.Controls.Add(Me.fgII_Warehosue)
        Me.C1SplitterPanel1.Dock = C1.Win.C1SplitContainer.PanelDockStyle.Left
        Me.C1SplitterPanel1.Location = New System.Drawing.Point(0, 21)
        Me.C1SplitterPanel1.Name = "C1SplitterPanel1"
        Me.C1SplitterPanel1.Size = New System.Drawing.Size(565, 756)
        Me.C1SplitterPanel1.TabIndex = 0
        Me.C1SplitterPanel1.Text = "来料记录"
        Me.C1SplitterPanel1.Width = 565
        '
        'fgII_Warehosue
        '
        Me.fgII_Warehosue.AllowEditing = False
        Me.fgII_Warehosue.AllowFiltering = True
        Me.fgII_Warehosue.AutoClipboard = True
        Me.fgII_Warehosue.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgII_Warehosue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgII_Warehosue.Location = New System.Drawing.Point(0, 0)
        Me.fgII_Warehosue.Name = "fgII_Warehosue"
        Me.fgII_Warehosue.Rows.DefaultSize = 20
        Me.fgII_Warehosue.Size = New System.Drawing.Size(565, 756)
        Me.fgII_Warehosue.TabIndex = 3
        '
        'C1SplitterPanel2
        '
        Me.C1SplitterPanel2.Controls.Add(Me.fgBox_Warehouse)
        Me.C1SplitterPanel2.Height = 777
        Me.C1SplitterPanel2.Location = New System.Drawing.Point(569, 21)
        Me.C1SplitterPanel2.Name = "C1SplitterPanel2"
        Me.C1SplitterPanel2.Size = New System.Drawing.Size(565, 756)
        Me.C1SplitterPanel2.TabIndex = 1
        Me.C1SplitterPanel2.Text = "包装清单"
        '
        'fgBox_Warehouse
        '
        Me.fgBox_Warehouse.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgBox_Warehouse.AllowEditing = False
        Me.fgBox_Warehouse.AllowFiltering = True
        Me.fgBox_Warehouse.AutoClipboard = True
        Me.fgBox_Warehouse.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgBox_Warehouse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgBox_Warehouse.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgBox_Warehouse.Location = New System.Drawing.Point(0, 0)
        Me.fgBox_Warehouse.Name = "fgBox_Warehouse"
        Me.fgBox_Warehouse.Rows.DefaultSize = 20
        Me.fgBox_Warehouse.Size = New System.Drawing.Size(565, 756)
        Me.fgBox_Warehouse.StyleInfo = resources.GetString("fgBox_Warehouse.StyleInfo")
        Me.fgBox_Warehouse.TabIndex = 4
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.C1StatusBar1.LeftPaneItems.Add(Me.lblCurrentCell)
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 958)
        Me.C1StatusBar1.Name = "C1StatusBar1"
        Me.C1StatusBar1.Size = New System.Drawing.Size(1136, 23)
        '
        'lblCurrentCell
        '
        Me.lblCurrentCell.Name = "lblCurrentCell"
        Me.lblCurrentCell.Text = "行 列"
        '
        'frmLogisIncomeManage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1136, 981)
        Me.Controls.Add(Me.scItemIncome)
        Me.Controls.Add(Me.C1StatusBar1)
        Me.Controls.Add(Me.cbbItemIncome)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.KeyPreview = True
        Me.Name = "frmLogisIncomeManage"
        Me.Text = "物流来料管理"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.cbbItemIncome, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scItemIncome.Panel2.ResumeLayout(False)
        CType(Me.scItemIncome, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scItemIncome.ResumeLayout(False)
        CType(Me.cdtII, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cdtII.ResumeLayout(False)
        Me.dtpDSII.ResumeLayout(False)
        Me.scDII.Panel1.ResumeLayout(False)
        CType(Me.scDII, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDII.ResumeLayout(False)
        CType(Me.fgII, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtpDeputySupplier.ResumeLayout(False)
        CType(Me.fgDeputySupplier, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtpSupplierOnWay.ResumeLayout(False)
        CType(Me.fgOnway, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtpDSII_IQC.ResumeLayout(False)
        CType(Me.fgII_IQC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtpDSII_Review.ResumeLayout(False)
        CType(Me.fgII_Review, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtpReworkItem.ResumeLayout(False)
        CType(Me.fgItemRework, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtpDSII_Rework.ResumeLayout(False)
        CType(Me.fgII_Rework, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtpOuterJob.ResumeLayout(False)
        CType(Me.fgII_Outer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtpToWarehouse.ResumeLayout(False)
        CType(Me.csToWarehouse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.csToWarehouse.ResumeLayout(False)
        Me.C1SplitterPanel1.ResumeLayout(False)
        CType(Me.fgII_Warehosue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitterPanel2.ResumeLayout(False)
        CType(Me.fgBox_Warehouse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
