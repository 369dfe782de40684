Partial Class frmExe_Logistics
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExe_Logistics))
        Me.cbbItemIncome = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.rtOnway = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup4 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbDII_Query_OnWay = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup8 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbAcceptDIIOnWay1 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup6 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbReprintLabelDIIOnWay = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup9 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbSettleInWarehouse_DII = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtProcess = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup7 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbQueryProcess_Supplier = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbQueryProcess_Inner = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtItemIncome = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup11 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbDII_Refresh = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryWeek = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryMonth = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryMonthPre = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryMonthRecentThree = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator5 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.txtQueryFilter = New C1.Win.C1Ribbon.RibbonTextBox()
        Me.rbQuery = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup10 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbSupplier = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbInner = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbManu = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbOther = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rtDII = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup13 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbAcceptSupplierIncome = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbAcceptDIIOnWay = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbReprintLabel = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbAcceptSupplierIncomeAndLabel = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbDII_Label_It = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbToBeCheck = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbDeleteDII_ByLogis = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator4 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbReNameSupplier = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup5 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbSetItAccepted = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbSettleInWarehouse = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator3 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbClearPOI = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtOuterWork = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup2 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbQueryDII_ToBe_Out = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbDII_Out_Register = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryDII_OutIng = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbDII_Out_Done = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryDII_OutDone = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtReturn = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup3 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        Me.cdtDII = New C1.Win.C1Command.C1DockingTab()
        Me.tpOnway = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1SplitContainer1 = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.C1SplitterPanel1 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgOnWay = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1SplitterPanel2 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtRemark = New System.Windows.Forms.TextBox()
        Me.txtLogisTel = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtDSIM_No = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtLogisHours = New System.Windows.Forms.TextBox()
        Me.txtLogisContact = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtLogisNo = New System.Windows.Forms.TextBox()
        Me.dtpLogisSendTime = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtLogisCompany = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtCompany = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtRALDATECContactTel = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtRALDATECContact = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtDesAddress = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtSupplierContactTel = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtSupplierContact = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtSourceAddress = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSupplierName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.C1SplitterPanel3 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgPackage = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpProcess = New C1.Win.C1Command.C1DockingTabPage()
        Me.cscProcess = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.cspToBeIQC = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgDII_Step1 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cspIQC = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgDII_ToBeIQC = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cspAudit = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgDII_ToBeAudit = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cspToBeSend = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgDII_ToBeSent = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpDII = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgII = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.cbbItemIncome, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cdtDII, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cdtDII.SuspendLayout()
        Me.tpOnway.SuspendLayout()
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitContainer1.SuspendLayout()
        Me.C1SplitterPanel1.SuspendLayout()
        CType(Me.fgOnWay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitterPanel2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.C1SplitterPanel3.SuspendLayout()
        CType(Me.fgPackage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpProcess.SuspendLayout()
        CType(Me.cscProcess, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cscProcess.SuspendLayout()
        Me.cspToBeIQC.SuspendLayout()
        CType(Me.fgDII_Step1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cspIQC.SuspendLayout()
        CType(Me.fgDII_ToBeIQC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cspAudit.SuspendLayout()
        CType(Me.fgDII_ToBeAudit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cspToBeSend.SuspendLayout()
        CType(Me.fgDII_ToBeSent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpDII.SuspendLayout()
        CType(Me.fgII, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.cbbItemIncome.Size = New System.Drawing.Size(1177, 155)
        Me.cbbItemIncome.Tabs.Add(Me.rtOnway)
        Me.cbbItemIncome.Tabs.Add(Me.rtProcess)
        Me.cbbItemIncome.Tabs.Add(Me.rtItemIncome)
        Me.cbbItemIncome.Tabs.Add(Me.rtDII)
        Me.cbbItemIncome.Tabs.Add(Me.rtOuterWork)
        Me.cbbItemIncome.Tabs.Add(Me.rtReturn)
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
        'rtOnway
        '
        Me.rtOnway.Groups.Add(Me.RibbonGroup4)
        Me.rtOnway.Groups.Add(Me.RibbonGroup8)
        Me.rtOnway.Groups.Add(Me.RibbonGroup6)
        Me.rtOnway.Groups.Add(Me.RibbonGroup9)
        Me.rtOnway.Name = "rtOnway"
        Me.rtOnway.Text = "在途"
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Items.Add(Me.rbDII_Query_OnWay)
        Me.RibbonGroup4.Name = "RibbonGroup4"
        Me.RibbonGroup4.Text = "在途"
        '
        'rbDII_Query_OnWay
        '
        Me.rbDII_Query_OnWay.LargeImage = CType(resources.GetObject("rbDII_Query_OnWay.LargeImage"), System.Drawing.Image)
        Me.rbDII_Query_OnWay.Name = "rbDII_Query_OnWay"
        Me.rbDII_Query_OnWay.SmallImage = CType(resources.GetObject("rbDII_Query_OnWay.SmallImage"), System.Drawing.Image)
        Me.rbDII_Query_OnWay.Text = "检索在途"
        '
        'RibbonGroup8
        '
        Me.RibbonGroup8.Items.Add(Me.rbAcceptDIIOnWay1)
        Me.RibbonGroup8.Name = "RibbonGroup8"
        Me.RibbonGroup8.Text = "处理"
        '
        'rbAcceptDIIOnWay1
        '
        Me.rbAcceptDIIOnWay1.LargeImage = CType(resources.GetObject("rbAcceptDIIOnWay1.LargeImage"), System.Drawing.Image)
        Me.rbAcceptDIIOnWay1.Name = "rbAcceptDIIOnWay1"
        Me.rbAcceptDIIOnWay1.SmallImage = CType(resources.GetObject("rbAcceptDIIOnWay1.SmallImage"), System.Drawing.Image)
        Me.rbAcceptDIIOnWay1.Text = "接收在途物料"
        '
        'RibbonGroup6
        '
        Me.RibbonGroup6.Items.Add(Me.rbReprintLabelDIIOnWay)
        Me.RibbonGroup6.Name = "RibbonGroup6"
        Me.RibbonGroup6.Text = "打印"
        '
        'rbReprintLabelDIIOnWay
        '
        Me.rbReprintLabelDIIOnWay.LargeImage = CType(resources.GetObject("rbReprintLabelDIIOnWay.LargeImage"), System.Drawing.Image)
        Me.rbReprintLabelDIIOnWay.Name = "rbReprintLabelDIIOnWay"
        Me.rbReprintLabelDIIOnWay.SmallImage = CType(resources.GetObject("rbReprintLabelDIIOnWay.SmallImage"), System.Drawing.Image)
        Me.rbReprintLabelDIIOnWay.Text = "重打来料包装标签"
        '
        'RibbonGroup9
        '
        Me.RibbonGroup9.Items.Add(Me.rbSettleInWarehouse_DII)
        Me.RibbonGroup9.Name = "RibbonGroup9"
        Me.RibbonGroup9.Text = "旧数据处理"
        '
        'rbSettleInWarehouse_DII
        '
        Me.rbSettleInWarehouse_DII.LargeImage = CType(resources.GetObject("rbSettleInWarehouse_DII.LargeImage"), System.Drawing.Image)
        Me.rbSettleInWarehouse_DII.Name = "rbSettleInWarehouse_DII"
        Me.rbSettleInWarehouse_DII.SmallImage = CType(resources.GetObject("rbSettleInWarehouse_DII.SmallImage"), System.Drawing.Image)
        Me.rbSettleInWarehouse_DII.Text = "算为已入库"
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
        'rtItemIncome
        '
        Me.rtItemIncome.Groups.Add(Me.RibbonGroup11)
        Me.rtItemIncome.Groups.Add(Me.RibbonGroup10)
        Me.rtItemIncome.Image = CType(resources.GetObject("rtItemIncome.Image"), System.Drawing.Image)
        Me.rtItemIncome.Name = "rtItemIncome"
        Me.rtItemIncome.Text = "来料检索"
        '
        'RibbonGroup11
        '
        Me.RibbonGroup11.Items.Add(Me.rbDII_Refresh)
        Me.RibbonGroup11.Items.Add(Me.rbQueryWeek)
        Me.RibbonGroup11.Items.Add(Me.rbQueryMonth)
        Me.RibbonGroup11.Items.Add(Me.rbQueryMonthPre)
        Me.RibbonGroup11.Items.Add(Me.rbQueryMonthRecentThree)
        Me.RibbonGroup11.Items.Add(Me.RibbonSeparator5)
        Me.RibbonGroup11.Items.Add(Me.txtQueryFilter)
        Me.RibbonGroup11.Items.Add(Me.rbQuery)
        Me.RibbonGroup11.Name = "RibbonGroup11"
        Me.RibbonGroup11.Text = "来料记录查询"
        '
        'rbDII_Refresh
        '
        Me.rbDII_Refresh.LargeImage = CType(resources.GetObject("rbDII_Refresh.LargeImage"), System.Drawing.Image)
        Me.rbDII_Refresh.Name = "rbDII_Refresh"
        Me.rbDII_Refresh.SmallImage = CType(resources.GetObject("rbDII_Refresh.SmallImage"), System.Drawing.Image)
        Me.rbDII_Refresh.Text = "检索今日记录"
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
        'rbQueryMonthPre
        '
        Me.rbQueryMonthPre.LargeImage = CType(resources.GetObject("rbQueryMonthPre.LargeImage"), System.Drawing.Image)
        Me.rbQueryMonthPre.Name = "rbQueryMonthPre"
        Me.rbQueryMonthPre.SmallImage = CType(resources.GetObject("rbQueryMonthPre.SmallImage"), System.Drawing.Image)
        Me.rbQueryMonthPre.Text = "检索上月记录"
        '
        'rbQueryMonthRecentThree
        '
        Me.rbQueryMonthRecentThree.LargeImage = CType(resources.GetObject("rbQueryMonthRecentThree.LargeImage"), System.Drawing.Image)
        Me.rbQueryMonthRecentThree.Name = "rbQueryMonthRecentThree"
        Me.rbQueryMonthRecentThree.SmallImage = CType(resources.GetObject("rbQueryMonthRecentThree.SmallImage"), System.Drawing.Image)
        Me.rbQueryMonthRecentThree.Text = "检索近三月记录"
        '
        'RibbonSeparator5
        '
        Me.RibbonSeparator5.Name = "RibbonSeparator5"
        '
        'txtQueryFilter
        '
        Me.txtQueryFilter.CueBanner = "可扫描来料任意标签条码"
        Me.txtQueryFilter.Label = "关键字"
        Me.txtQueryFilter.Name = "txtQueryFilter"
        Me.txtQueryFilter.TextAreaWidth = 240
        '
        'rbQuery
        '
        Me.rbQuery.LargeImage = CType(resources.GetObject("rbQuery.LargeImage"), System.Drawing.Image)
        Me.rbQuery.Name = "rbQuery"
        Me.rbQuery.SmallImage = CType(resources.GetObject("rbQuery.SmallImage"), System.Drawing.Image)
        Me.rbQuery.Text = "条件筛选"
        '
        'RibbonGroup10
        '
        Me.RibbonGroup10.Items.Add(Me.rbSupplier)
        Me.RibbonGroup10.Items.Add(Me.rbInner)
        Me.RibbonGroup10.Items.Add(Me.rbManu)
        Me.RibbonGroup10.Items.Add(Me.rbOther)
        Me.RibbonGroup10.Name = "RibbonGroup10"
        Me.RibbonGroup10.Text = "类型"
        '
        'rbSupplier
        '
        Me.rbSupplier.LargeImage = CType(resources.GetObject("rbSupplier.LargeImage"), System.Drawing.Image)
        Me.rbSupplier.Name = "rbSupplier"
        Me.rbSupplier.Pressed = True
        Me.rbSupplier.SmallImage = CType(resources.GetObject("rbSupplier.SmallImage"), System.Drawing.Image)
        Me.rbSupplier.Text = "供应商来料"
        '
        'rbInner
        '
        Me.rbInner.Name = "rbInner"
        Me.rbInner.SmallImage = CType(resources.GetObject("rbInner.SmallImage"), System.Drawing.Image)
        Me.rbInner.Text = "自制车间"
        '
        'rbManu
        '
        Me.rbManu.Name = "rbManu"
        Me.rbManu.SmallImage = CType(resources.GetObject("rbManu.SmallImage"), System.Drawing.Image)
        Me.rbManu.Text = "生产部件"
        '
        'rbOther
        '
        Me.rbOther.Name = "rbOther"
        Me.rbOther.SmallImage = CType(resources.GetObject("rbOther.SmallImage"), System.Drawing.Image)
        Me.rbOther.Text = "其它"
        Me.rbOther.ToolTip = "返工,退料"
        '
        'rtDII
        '
        Me.rtDII.Groups.Add(Me.RibbonGroup13)
        Me.rtDII.Groups.Add(Me.RibbonGroup1)
        Me.rtDII.Groups.Add(Me.RibbonGroup5)
        Me.rtDII.Name = "rtDII"
        Me.rtDII.Text = "登记来料"
        '
        'RibbonGroup13
        '
        Me.RibbonGroup13.Items.Add(Me.rbAcceptSupplierIncome)
        Me.RibbonGroup13.Items.Add(Me.rbAcceptDIIOnWay)
        Me.RibbonGroup13.Items.Add(Me.rbReprintLabel)
        Me.RibbonGroup13.Name = "RibbonGroup13"
        Me.RibbonGroup13.Text = "接收供应商来料"
        '
        'rbAcceptSupplierIncome
        '
        Me.rbAcceptSupplierIncome.LargeImage = CType(resources.GetObject("rbAcceptSupplierIncome.LargeImage"), System.Drawing.Image)
        Me.rbAcceptSupplierIncome.Name = "rbAcceptSupplierIncome"
        Me.rbAcceptSupplierIncome.SmallImage = CType(resources.GetObject("rbAcceptSupplierIncome.SmallImage"), System.Drawing.Image)
        Me.rbAcceptSupplierIncome.Text = "扫描供应商送货单"
        '
        'rbAcceptDIIOnWay
        '
        Me.rbAcceptDIIOnWay.LargeImage = CType(resources.GetObject("rbAcceptDIIOnWay.LargeImage"), System.Drawing.Image)
        Me.rbAcceptDIIOnWay.Name = "rbAcceptDIIOnWay"
        Me.rbAcceptDIIOnWay.SmallImage = CType(resources.GetObject("rbAcceptDIIOnWay.SmallImage"), System.Drawing.Image)
        Me.rbAcceptDIIOnWay.Text = "接收在途物料"
        '
        'rbReprintLabel
        '
        Me.rbReprintLabel.LargeImage = CType(resources.GetObject("rbReprintLabel.LargeImage"), System.Drawing.Image)
        Me.rbReprintLabel.Name = "rbReprintLabel"
        Me.rbReprintLabel.SmallImage = CType(resources.GetObject("rbReprintLabel.SmallImage"), System.Drawing.Image)
        Me.rbReprintLabel.Text = "重打包装标签"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.rbAcceptSupplierIncomeAndLabel)
        Me.RibbonGroup1.Items.Add(Me.rbDII_Label_It)
        Me.RibbonGroup1.Items.Add(Me.rbToBeCheck)
        Me.RibbonGroup1.Items.Add(Me.RibbonSeparator1)
        Me.RibbonGroup1.Items.Add(Me.rbDeleteDII_ByLogis)
        Me.RibbonGroup1.Items.Add(Me.RibbonSeparator4)
        Me.RibbonGroup1.Items.Add(Me.rbReNameSupplier)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "无标识供应商来料"
        '
        'rbAcceptSupplierIncomeAndLabel
        '
        Me.rbAcceptSupplierIncomeAndLabel.LargeImage = CType(resources.GetObject("rbAcceptSupplierIncomeAndLabel.LargeImage"), System.Drawing.Image)
        Me.rbAcceptSupplierIncomeAndLabel.Name = "rbAcceptSupplierIncomeAndLabel"
        Me.rbAcceptSupplierIncomeAndLabel.SmallImage = CType(resources.GetObject("rbAcceptSupplierIncomeAndLabel.SmallImage"), System.Drawing.Image)
        Me.rbAcceptSupplierIncomeAndLabel.Text = "登记无标识来料"
        '
        'rbDII_Label_It
        '
        Me.rbDII_Label_It.LargeImage = CType(resources.GetObject("rbDII_Label_It.LargeImage"), System.Drawing.Image)
        Me.rbDII_Label_It.Name = "rbDII_Label_It"
        Me.rbDII_Label_It.SmallImage = CType(resources.GetObject("rbDII_Label_It.SmallImage"), System.Drawing.Image)
        Me.rbDII_Label_It.Text = "代打包装标签"
        '
        'rbToBeCheck
        '
        Me.rbToBeCheck.LargeImage = CType(resources.GetObject("rbToBeCheck.LargeImage"), System.Drawing.Image)
        Me.rbToBeCheck.Name = "rbToBeCheck"
        Me.rbToBeCheck.SmallImage = CType(resources.GetObject("rbToBeCheck.SmallImage"), System.Drawing.Image)
        Me.rbToBeCheck.Text = "报检"
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'rbDeleteDII_ByLogis
        '
        Me.rbDeleteDII_ByLogis.LargeImage = CType(resources.GetObject("rbDeleteDII_ByLogis.LargeImage"), System.Drawing.Image)
        Me.rbDeleteDII_ByLogis.Name = "rbDeleteDII_ByLogis"
        Me.rbDeleteDII_ByLogis.SmallImage = CType(resources.GetObject("rbDeleteDII_ByLogis.SmallImage"), System.Drawing.Image)
        Me.rbDeleteDII_ByLogis.Text = "删除物流登记的来料"
        '
        'RibbonSeparator4
        '
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        '
        'rbReNameSupplier
        '
        Me.rbReNameSupplier.Name = "rbReNameSupplier"
        Me.rbReNameSupplier.SmallImage = CType(resources.GetObject("rbReNameSupplier.SmallImage"), System.Drawing.Image)
        Me.rbReNameSupplier.Text = "更名"
        '
        'RibbonGroup5
        '
        Me.RibbonGroup5.Items.Add(Me.rbSetItAccepted)
        Me.RibbonGroup5.Items.Add(Me.rbSettleInWarehouse)
        Me.RibbonGroup5.Items.Add(Me.RibbonSeparator3)
        Me.RibbonGroup5.Items.Add(Me.rbClearPOI)
        Me.RibbonGroup5.Name = "RibbonGroup5"
        Me.RibbonGroup5.Text = "处理旧数据"
        '
        'rbSetItAccepted
        '
        Me.rbSetItAccepted.LargeImage = CType(resources.GetObject("rbSetItAccepted.LargeImage"), System.Drawing.Image)
        Me.rbSetItAccepted.Name = "rbSetItAccepted"
        Me.rbSetItAccepted.SmallImage = CType(resources.GetObject("rbSetItAccepted.SmallImage"), System.Drawing.Image)
        Me.rbSetItAccepted.Text = "算为已接收"
        '
        'rbSettleInWarehouse
        '
        Me.rbSettleInWarehouse.LargeImage = CType(resources.GetObject("rbSettleInWarehouse.LargeImage"), System.Drawing.Image)
        Me.rbSettleInWarehouse.Name = "rbSettleInWarehouse"
        Me.rbSettleInWarehouse.SmallImage = CType(resources.GetObject("rbSettleInWarehouse.SmallImage"), System.Drawing.Image)
        Me.rbSettleInWarehouse.Text = "算为已入库"
        '
        'RibbonSeparator3
        '
        Me.RibbonSeparator3.Name = "RibbonSeparator3"
        '
        'rbClearPOI
        '
        Me.rbClearPOI.LargeImage = CType(resources.GetObject("rbClearPOI.LargeImage"), System.Drawing.Image)
        Me.rbClearPOI.Name = "rbClearPOI"
        Me.rbClearPOI.SmallImage = CType(resources.GetObject("rbClearPOI.SmallImage"), System.Drawing.Image)
        Me.rbClearPOI.Text = "清理关联订单"
        '
        'rtOuterWork
        '
        Me.rtOuterWork.Groups.Add(Me.RibbonGroup2)
        Me.rtOuterWork.Name = "rtOuterWork"
        Me.rtOuterWork.Text = "外发加工"
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Items.Add(Me.rbQueryDII_ToBe_Out)
        Me.RibbonGroup2.Items.Add(Me.rbDII_Out_Register)
        Me.RibbonGroup2.Items.Add(Me.rbQueryDII_OutIng)
        Me.RibbonGroup2.Items.Add(Me.rbDII_Out_Done)
        Me.RibbonGroup2.Items.Add(Me.rbQueryDII_OutDone)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Text = "外发加工"
        '
        'rbQueryDII_ToBe_Out
        '
        Me.rbQueryDII_ToBe_Out.LargeImage = CType(resources.GetObject("rbQueryDII_ToBe_Out.LargeImage"), System.Drawing.Image)
        Me.rbQueryDII_ToBe_Out.Name = "rbQueryDII_ToBe_Out"
        Me.rbQueryDII_ToBe_Out.SmallImage = CType(resources.GetObject("rbQueryDII_ToBe_Out.SmallImage"), System.Drawing.Image)
        Me.rbQueryDII_ToBe_Out.Text = "检索待外发的来料"
        '
        'rbDII_Out_Register
        '
        Me.rbDII_Out_Register.LargeImage = CType(resources.GetObject("rbDII_Out_Register.LargeImage"), System.Drawing.Image)
        Me.rbDII_Out_Register.Name = "rbDII_Out_Register"
        Me.rbDII_Out_Register.SmallImage = CType(resources.GetObject("rbDII_Out_Register.SmallImage"), System.Drawing.Image)
        Me.rbDII_Out_Register.Text = "外发登记"
        '
        'rbQueryDII_OutIng
        '
        Me.rbQueryDII_OutIng.LargeImage = CType(resources.GetObject("rbQueryDII_OutIng.LargeImage"), System.Drawing.Image)
        Me.rbQueryDII_OutIng.Name = "rbQueryDII_OutIng"
        Me.rbQueryDII_OutIng.SmallImage = CType(resources.GetObject("rbQueryDII_OutIng.SmallImage"), System.Drawing.Image)
        Me.rbQueryDII_OutIng.Text = "检索外发处理的批次"
        '
        'rbDII_Out_Done
        '
        Me.rbDII_Out_Done.LargeImage = CType(resources.GetObject("rbDII_Out_Done.LargeImage"), System.Drawing.Image)
        Me.rbDII_Out_Done.Name = "rbDII_Out_Done"
        Me.rbDII_Out_Done.SmallImage = CType(resources.GetObject("rbDII_Out_Done.SmallImage"), System.Drawing.Image)
        Me.rbDII_Out_Done.Text = "外发完成登记"
        '
        'rbQueryDII_OutDone
        '
        Me.rbQueryDII_OutDone.LargeImage = CType(resources.GetObject("rbQueryDII_OutDone.LargeImage"), System.Drawing.Image)
        Me.rbQueryDII_OutDone.Name = "rbQueryDII_OutDone"
        Me.rbQueryDII_OutDone.SmallImage = CType(resources.GetObject("rbQueryDII_OutDone.SmallImage"), System.Drawing.Image)
        Me.rbQueryDII_OutDone.Text = "检索处理完毕的批次"
        '
        'rtReturn
        '
        Me.rtReturn.Groups.Add(Me.RibbonGroup3)
        Me.rtReturn.Name = "rtReturn"
        Me.rtReturn.Text = "退货"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.Name = "RibbonGroup3"
        Me.RibbonGroup3.Text = "待开发"
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'cdtDII
        '
        Me.cdtDII.Controls.Add(Me.tpOnway)
        Me.cdtDII.Controls.Add(Me.tpProcess)
        Me.cdtDII.Controls.Add(Me.tpDII)
        Me.cdtDII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cdtDII.Location = New System.Drawing.Point(0, 155)
        Me.cdtDII.Margin = New System.Windows.Forms.Padding(4)
        Me.cdtDII.Name = "cdtDII"
        Me.cdtDII.SelectedIndex = 2
        Me.cdtDII.Size = New System.Drawing.Size(1177, 581)
        Me.cdtDII.TabIndex = 1
        Me.cdtDII.TabsSpacing = 5
        Me.cdtDII.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2007
        Me.cdtDII.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2010Blue
        '
        'tpOnway
        '
        Me.tpOnway.Controls.Add(Me.C1SplitContainer1)
        Me.tpOnway.Location = New System.Drawing.Point(1, 30)
        Me.tpOnway.Name = "tpOnway"
        Me.tpOnway.Size = New System.Drawing.Size(1175, 550)
        Me.tpOnway.TabIndex = 1
        Me.tpOnway.Text = "在途"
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
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel3)
        Me.C1SplitContainer1.Size = New System.Drawing.Size(1175, 550)
        Me.C1SplitContainer1.SplitterColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.C1SplitContainer1.TabIndex = 0
        Me.C1SplitContainer1.ToolTipGradient = C1.Win.C1SplitContainer.ToolTipGradient.Office2007
        '
        'C1SplitterPanel1
        '
        Me.C1SplitterPanel1.Controls.Add(Me.fgOnWay)
        Me.C1SplitterPanel1.Dock = C1.Win.C1SplitContainer.PanelDockStyle.Left
        Me.C1SplitterPanel1.Location = New System.Drawing.Point(0, 21)
        Me.C1SplitterPanel1.Name = "C1SplitterPanel1"
        Me.C1SplitterPanel1.Size = New System.Drawing.Size(822, 529)
        Me.C1SplitterPanel1.SizeRatio = 70.196R
        Me.C1SplitterPanel1.TabIndex = 0
        Me.C1SplitterPanel1.Text = "在途记录"
        Me.C1SplitterPanel1.Width = 822
        '
        'fgOnWay
        '
        Me.fgOnWay.AllowEditing = False
        Me.fgOnWay.AllowFiltering = True
        Me.fgOnWay.AutoClipboard = True
        Me.fgOnWay.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgOnWay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgOnWay.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgOnWay.Location = New System.Drawing.Point(0, 0)
        Me.fgOnWay.Name = "fgOnWay"
        Me.fgOnWay.Rows.DefaultSize = 20
        Me.fgOnWay.Size = New System.Drawing.Size(822, 529)
        Me.fgOnWay.StyleInfo = resources.GetString("fgOnWay.StyleInfo")
        Me.fgOnWay.TabIndex = 2
        '
        'C1SplitterPanel2
        '
        Me.C1SplitterPanel2.Controls.Add(Me.GroupBox2)
        Me.C1SplitterPanel2.Controls.Add(Me.GroupBox3)
        Me.C1SplitterPanel2.Controls.Add(Me.GroupBox1)
        Me.C1SplitterPanel2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.C1SplitterPanel2.Height = 359
        Me.C1SplitterPanel2.Location = New System.Drawing.Point(826, 21)
        Me.C1SplitterPanel2.Name = "C1SplitterPanel2"
        Me.C1SplitterPanel2.Size = New System.Drawing.Size(349, 338)
        Me.C1SplitterPanel2.SizeRatio = 65.751R
        Me.C1SplitterPanel2.TabIndex = 3
        Me.C1SplitterPanel2.Text = "发货信息"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtRemark)
        Me.GroupBox2.Controls.Add(Me.txtLogisTel)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.txtDSIM_No)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.txtLogisHours)
        Me.GroupBox2.Controls.Add(Me.txtLogisContact)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.txtLogisNo)
        Me.GroupBox2.Controls.Add(Me.dtpLogisSendTime)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtLogisCompany)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 280)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(481, 240)
        Me.GroupBox2.TabIndex = 88
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "物流信息"
        '
        'txtRemark
        '
        Me.txtRemark.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRemark.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRemark.Location = New System.Drawing.Point(95, 208)
        Me.txtRemark.MaxLength = 200
        Me.txtRemark.Name = "txtRemark"
        Me.txtRemark.ReadOnly = True
        Me.txtRemark.Size = New System.Drawing.Size(380, 21)
        Me.txtRemark.TabIndex = 7
        '
        'txtLogisTel
        '
        Me.txtLogisTel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLogisTel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLogisTel.Location = New System.Drawing.Point(95, 126)
        Me.txtLogisTel.MaxLength = 100
        Me.txtLogisTel.Name = "txtLogisTel"
        Me.txtLogisTel.ReadOnly = True
        Me.txtLogisTel.Size = New System.Drawing.Size(380, 21)
        Me.txtLogisTel.TabIndex = 4
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(24, 211)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(29, 12)
        Me.Label15.TabIndex = 84
        Me.Label15.Text = "说明"
        '
        'txtDSIM_No
        '
        Me.txtDSIM_No.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDSIM_No.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDSIM_No.Location = New System.Drawing.Point(95, 20)
        Me.txtDSIM_No.MaxLength = 100
        Me.txtDSIM_No.Name = "txtDSIM_No"
        Me.txtDSIM_No.ReadOnly = True
        Me.txtDSIM_No.Size = New System.Drawing.Size(380, 21)
        Me.txtDSIM_No.TabIndex = 0
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(24, 23)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(53, 12)
        Me.Label11.TabIndex = 71
        Me.Label11.Text = "送货单号"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(24, 129)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 12)
        Me.Label6.TabIndex = 83
        Me.Label6.Text = "联系电话"
        '
        'txtLogisHours
        '
        Me.txtLogisHours.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLogisHours.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLogisHours.Location = New System.Drawing.Point(95, 181)
        Me.txtLogisHours.MaxLength = 3
        Me.txtLogisHours.Name = "txtLogisHours"
        Me.txtLogisHours.ReadOnly = True
        Me.txtLogisHours.Size = New System.Drawing.Size(380, 21)
        Me.txtLogisHours.TabIndex = 6
        Me.txtLogisHours.Text = "24"
        '
        'txtLogisContact
        '
        Me.txtLogisContact.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLogisContact.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLogisContact.Location = New System.Drawing.Point(95, 99)
        Me.txtLogisContact.MaxLength = 100
        Me.txtLogisContact.Name = "txtLogisContact"
        Me.txtLogisContact.ReadOnly = True
        Me.txtLogisContact.Size = New System.Drawing.Size(380, 21)
        Me.txtLogisContact.TabIndex = 3
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(24, 184)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(65, 12)
        Me.Label14.TabIndex = 82
        Me.Label14.Text = "运输小时数"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(24, 102)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 81
        Me.Label5.Text = "物流联系人"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(24, 160)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(53, 12)
        Me.Label12.TabIndex = 80
        Me.Label12.Text = "发货时间"
        '
        'txtLogisNo
        '
        Me.txtLogisNo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLogisNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLogisNo.Location = New System.Drawing.Point(95, 72)
        Me.txtLogisNo.MaxLength = 100
        Me.txtLogisNo.Name = "txtLogisNo"
        Me.txtLogisNo.ReadOnly = True
        Me.txtLogisNo.Size = New System.Drawing.Size(380, 21)
        Me.txtLogisNo.TabIndex = 2
        '
        'dtpLogisSendTime
        '
        Me.dtpLogisSendTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpLogisSendTime.CustomFormat = "yyyy 年 MM 月 dd 日  HH 时 mm 分"
        Me.dtpLogisSendTime.Enabled = False
        Me.dtpLogisSendTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpLogisSendTime.Location = New System.Drawing.Point(95, 154)
        Me.dtpLogisSendTime.Name = "dtpLogisSendTime"
        Me.dtpLogisSendTime.Size = New System.Drawing.Size(380, 21)
        Me.dtpLogisSendTime.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 79
        Me.Label3.Text = "物流跟踪号"
        '
        'txtLogisCompany
        '
        Me.txtLogisCompany.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLogisCompany.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLogisCompany.Location = New System.Drawing.Point(95, 45)
        Me.txtLogisCompany.MaxLength = 100
        Me.txtLogisCompany.Name = "txtLogisCompany"
        Me.txtLogisCompany.ReadOnly = True
        Me.txtLogisCompany.Size = New System.Drawing.Size(380, 21)
        Me.txtLogisCompany.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 77
        Me.Label4.Text = "物流公司"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtCompany)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.txtRALDATECContactTel)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.txtRALDATECContact)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.txtDesAddress)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 141)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(481, 137)
        Me.GroupBox3.TabIndex = 87
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "接收方"
        '
        'txtCompany
        '
        Me.txtCompany.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCompany.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCompany.Location = New System.Drawing.Point(93, 18)
        Me.txtCompany.MaxLength = 100
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.ReadOnly = True
        Me.txtCompany.Size = New System.Drawing.Size(382, 21)
        Me.txtCompany.TabIndex = 0
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(22, 21)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(29, 12)
        Me.Label16.TabIndex = 93
        Me.Label16.Text = "客户"
        '
        'txtRALDATECContactTel
        '
        Me.txtRALDATECContactTel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRALDATECContactTel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRALDATECContactTel.Location = New System.Drawing.Point(93, 99)
        Me.txtRALDATECContactTel.MaxLength = 100
        Me.txtRALDATECContactTel.Name = "txtRALDATECContactTel"
        Me.txtRALDATECContactTel.ReadOnly = True
        Me.txtRALDATECContactTel.Size = New System.Drawing.Size(382, 21)
        Me.txtRALDATECContactTel.TabIndex = 3
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(22, 102)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 12)
        Me.Label9.TabIndex = 91
        Me.Label9.Text = "联系电话"
        '
        'txtRALDATECContact
        '
        Me.txtRALDATECContact.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRALDATECContact.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRALDATECContact.Location = New System.Drawing.Point(93, 72)
        Me.txtRALDATECContact.MaxLength = 100
        Me.txtRALDATECContact.Name = "txtRALDATECContact"
        Me.txtRALDATECContact.ReadOnly = True
        Me.txtRALDATECContact.Size = New System.Drawing.Size(382, 21)
        Me.txtRALDATECContact.TabIndex = 2
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(22, 75)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(59, 12)
        Me.Label10.TabIndex = 89
        Me.Label10.Text = "SHB联系人"
        '
        'txtDesAddress
        '
        Me.txtDesAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDesAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDesAddress.Location = New System.Drawing.Point(93, 45)
        Me.txtDesAddress.MaxLength = 100
        Me.txtDesAddress.Name = "txtDesAddress"
        Me.txtDesAddress.ReadOnly = True
        Me.txtDesAddress.Size = New System.Drawing.Size(382, 21)
        Me.txtDesAddress.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(22, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 12)
        Me.Label13.TabIndex = 85
        Me.Label13.Text = "接收地址"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtSupplierContactTel)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtSupplierContact)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.txtSourceAddress)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtSupplierName)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(481, 137)
        Me.GroupBox1.TabIndex = 86
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "发出方"
        '
        'txtSupplierContactTel
        '
        Me.txtSupplierContactTel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSupplierContactTel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSupplierContactTel.Location = New System.Drawing.Point(93, 101)
        Me.txtSupplierContactTel.MaxLength = 200
        Me.txtSupplierContactTel.Name = "txtSupplierContactTel"
        Me.txtSupplierContactTel.ReadOnly = True
        Me.txtSupplierContactTel.Size = New System.Drawing.Size(382, 21)
        Me.txtSupplierContactTel.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(22, 104)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 12)
        Me.Label7.TabIndex = 79
        Me.Label7.Text = "联系电话"
        '
        'txtSupplierContact
        '
        Me.txtSupplierContact.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSupplierContact.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSupplierContact.Location = New System.Drawing.Point(93, 74)
        Me.txtSupplierContact.MaxLength = 100
        Me.txtSupplierContact.Name = "txtSupplierContact"
        Me.txtSupplierContact.ReadOnly = True
        Me.txtSupplierContact.Size = New System.Drawing.Size(382, 21)
        Me.txtSupplierContact.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(22, 77)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 12)
        Me.Label8.TabIndex = 77
        Me.Label8.Text = "供方联系人"
        '
        'txtSourceAddress
        '
        Me.txtSourceAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSourceAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSourceAddress.Location = New System.Drawing.Point(93, 47)
        Me.txtSourceAddress.MaxLength = 200
        Me.txtSourceAddress.Name = "txtSourceAddress"
        Me.txtSourceAddress.ReadOnly = True
        Me.txtSourceAddress.Size = New System.Drawing.Size(382, 21)
        Me.txtSourceAddress.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 75
        Me.Label2.Text = "发出地址"
        '
        'txtSupplierName
        '
        Me.txtSupplierName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSupplierName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSupplierName.Location = New System.Drawing.Point(93, 20)
        Me.txtSupplierName.Name = "txtSupplierName"
        Me.txtSupplierName.ReadOnly = True
        Me.txtSupplierName.Size = New System.Drawing.Size(382, 21)
        Me.txtSupplierName.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 73
        Me.Label1.Text = "供应商"
        '
        'C1SplitterPanel3
        '
        Me.C1SplitterPanel3.Controls.Add(Me.fgPackage)
        Me.C1SplitterPanel3.Height = 187
        Me.C1SplitterPanel3.Location = New System.Drawing.Point(826, 384)
        Me.C1SplitterPanel3.Name = "C1SplitterPanel3"
        Me.C1SplitterPanel3.Size = New System.Drawing.Size(349, 166)
        Me.C1SplitterPanel3.TabIndex = 2
        Me.C1SplitterPanel3.Text = "发货内容"
        '
        'fgPackage
        '
        Me.fgPackage.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgPackage.AllowEditing = False
        Me.fgPackage.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgPackage.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgPackage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgPackage.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.fgPackage.Location = New System.Drawing.Point(0, 0)
        Me.fgPackage.Name = "fgPackage"
        Me.fgPackage.Rows.DefaultSize = 20
        Me.fgPackage.Size = New System.Drawing.Size(349, 166)
        Me.fgPackage.TabIndex = 2
        '
        'tpProcess
        '
        Me.tpProcess.Controls.Add(Me.cscProcess)
        Me.tpProcess.Location = New System.Drawing.Point(1, 30)
        Me.tpProcess.Name = "tpProcess"
        Me.tpProcess.Size = New System.Drawing.Size(1175, 550)
        Me.tpProcess.TabIndex = 2
        Me.tpProcess.Text = "流转物料"
        '
        'cscProcess
        '
        Me.cscProcess.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.cscProcess.BackColor = System.Drawing.Color.FromArgb(CType(CType(164, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.cscProcess.CollapsingAreaColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cscProcess.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cscProcess.FixedLineColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.cscProcess.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.cscProcess.Location = New System.Drawing.Point(0, 0)
        Me.cscProcess.Name = "cscProcess"
        Me.cscProcess.Panels.Add(Me.cspToBeIQC)
        Me.cscProcess.Panels.Add(Me.cspIQC)
        Me.cscProcess.Panels.Add(Me.cspAudit)
        Me.cscProcess.Panels.Add(Me.cspToBeSend)
        Me.cscProcess.Size = New System.Drawing.Size(1175, 550)
        Me.cscProcess.SplitterColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.cscProcess.TabIndex = 0
        Me.cscProcess.ToolTipGradient = C1.Win.C1SplitContainer.ToolTipGradient.Office2007
        '
        'cspToBeIQC
        '
        Me.cspToBeIQC.Controls.Add(Me.fgDII_Step1)
        Me.cspToBeIQC.Height = 88
        Me.cspToBeIQC.Location = New System.Drawing.Point(0, 21)
        Me.cspToBeIQC.Name = "cspToBeIQC"
        Me.cspToBeIQC.Size = New System.Drawing.Size(1175, 67)
        Me.cspToBeIQC.SizeRatio = 16.117R
        Me.cspToBeIQC.TabIndex = 0
        Me.cspToBeIQC.Text = "来料 未报检"
        '
        'fgDII_Step1
        '
        Me.fgDII_Step1.AutoClipboard = True
        Me.fgDII_Step1.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgDII_Step1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgDII_Step1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.fgDII_Step1.Location = New System.Drawing.Point(0, 0)
        Me.fgDII_Step1.Name = "fgDII_Step1"
        Me.fgDII_Step1.Rows.DefaultSize = 20
        Me.fgDII_Step1.Size = New System.Drawing.Size(1175, 67)
        Me.fgDII_Step1.TabIndex = 0
        '
        'cspIQC
        '
        Me.cspIQC.Controls.Add(Me.fgDII_ToBeIQC)
        Me.cspIQC.Height = 194
        Me.cspIQC.Location = New System.Drawing.Point(0, 113)
        Me.cspIQC.Name = "cspIQC"
        Me.cspIQC.Size = New System.Drawing.Size(1175, 173)
        Me.cspIQC.SizeRatio = 42.731R
        Me.cspIQC.TabIndex = 1
        Me.cspIQC.Text = "待检验"
        '
        'fgDII_ToBeIQC
        '
        Me.fgDII_ToBeIQC.AutoClipboard = True
        Me.fgDII_ToBeIQC.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgDII_ToBeIQC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgDII_ToBeIQC.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.fgDII_ToBeIQC.Location = New System.Drawing.Point(0, 0)
        Me.fgDII_ToBeIQC.Name = "fgDII_ToBeIQC"
        Me.fgDII_ToBeIQC.Rows.DefaultSize = 20
        Me.fgDII_ToBeIQC.Size = New System.Drawing.Size(1175, 173)
        Me.fgDII_ToBeIQC.TabIndex = 1
        '
        'cspAudit
        '
        Me.cspAudit.Controls.Add(Me.fgDII_ToBeAudit)
        Me.cspAudit.Height = 103
        Me.cspAudit.Location = New System.Drawing.Point(0, 311)
        Me.cspAudit.Name = "cspAudit"
        Me.cspAudit.Size = New System.Drawing.Size(1175, 82)
        Me.cspAudit.SizeRatio = 40.234R
        Me.cspAudit.TabIndex = 2
        Me.cspAudit.Text = "待不合格审核"
        '
        'fgDII_ToBeAudit
        '
        Me.fgDII_ToBeAudit.AutoClipboard = True
        Me.fgDII_ToBeAudit.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgDII_ToBeAudit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgDII_ToBeAudit.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.fgDII_ToBeAudit.Location = New System.Drawing.Point(0, 0)
        Me.fgDII_ToBeAudit.Name = "fgDII_ToBeAudit"
        Me.fgDII_ToBeAudit.Rows.DefaultSize = 20
        Me.fgDII_ToBeAudit.Size = New System.Drawing.Size(1175, 82)
        Me.fgDII_ToBeAudit.TabIndex = 1
        '
        'cspToBeSend
        '
        Me.cspToBeSend.Controls.Add(Me.fgDII_ToBeSent)
        Me.cspToBeSend.Height = 153
        Me.cspToBeSend.Location = New System.Drawing.Point(0, 418)
        Me.cspToBeSend.Name = "cspToBeSend"
        Me.cspToBeSend.Size = New System.Drawing.Size(1175, 132)
        Me.cspToBeSend.TabIndex = 3
        Me.cspToBeSend.Text = "待入库"
        '
        'fgDII_ToBeSent
        '
        Me.fgDII_ToBeSent.AutoClipboard = True
        Me.fgDII_ToBeSent.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgDII_ToBeSent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgDII_ToBeSent.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.fgDII_ToBeSent.Location = New System.Drawing.Point(0, 0)
        Me.fgDII_ToBeSent.Name = "fgDII_ToBeSent"
        Me.fgDII_ToBeSent.Rows.DefaultSize = 20
        Me.fgDII_ToBeSent.Size = New System.Drawing.Size(1175, 132)
        Me.fgDII_ToBeSent.TabIndex = 1
        '
        'tpDII
        '
        Me.tpDII.Controls.Add(Me.fgII)
        Me.tpDII.Location = New System.Drawing.Point(1, 30)
        Me.tpDII.Name = "tpDII"
        Me.tpDII.Size = New System.Drawing.Size(1175, 550)
        Me.tpDII.TabIndex = 0
        Me.tpDII.Text = "来料记录"
        '
        'fgII
        '
        Me.fgII.AllowEditing = False
        Me.fgII.AllowFiltering = True
        Me.fgII.AutoClipboard = True
        Me.fgII.ColumnInfo = "10,1,0,0,0,125,Columns:"
        Me.fgII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgII.Font = New System.Drawing.Font("宋体", 12.0!)
        Me.fgII.Location = New System.Drawing.Point(0, 0)
        Me.fgII.Name = "fgII"
        Me.fgII.Rows.DefaultSize = 25
        Me.fgII.Size = New System.Drawing.Size(1175, 550)
        Me.fgII.StyleInfo = resources.GetString("fgII.StyleInfo")
        Me.fgII.TabIndex = 1
        '
        'frmExe_Logistics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1177, 736)
        Me.Controls.Add(Me.cdtDII)
        Me.Controls.Add(Me.cbbItemIncome)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmExe_Logistics"
        Me.Text = "大物流系统 -- 接收来料"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.cbbItemIncome, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cdtDII, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cdtDII.ResumeLayout(False)
        Me.tpOnway.ResumeLayout(False)
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitContainer1.ResumeLayout(False)
        Me.C1SplitterPanel1.ResumeLayout(False)
        CType(Me.fgOnWay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitterPanel2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.C1SplitterPanel3.ResumeLayout(False)
        CType(Me.fgPackage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpProcess.ResumeLayout(False)
        CType(Me.cscProcess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cscProcess.ResumeLayout(False)
        Me.cspToBeIQC.ResumeLayout(False)
        CType(Me.fgDII_Step1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cspIQC.ResumeLayout(False)
        CType(Me.fgDII_ToBeIQC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cspAudit.ResumeLayout(False)
        CType(Me.fgDII_ToBeAudit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cspToBeSend.ResumeLayout(False)
        CType(Me.fgDII_ToBeSent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpDII.ResumeLayout(False)
        CType(Me.fgII, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
