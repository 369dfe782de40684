<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRealIssuanceV2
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRealIssuanceV2))
        Me.crRealIss = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.rtIss = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbOpenWMPI = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton1 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonButton2 = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbOpenWMPIToday = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbOpenWMPITodayNight = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbOpenWMPITomorrow = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbCloseWMPIAll = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup2 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbRemoveToIss = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbEditQty = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator4 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbNewIss = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtInv = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup4 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbQueryInv = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryInvInHand = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryInvInHand_MPI = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbPrintLabelLot = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator3 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbExportLotToExcel = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator5 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbReprintLabel = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup3 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbAdjustNewPackageInv = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbAdjustNewPackageInv_All = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator6 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbAdjustStop = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbAdjustNewPackageInvIst = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbAdjustBox = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator7 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbErrItem = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup5 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbBoxNewIst = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbBoxNewIstCopy = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator8 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonButton3 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton4 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        Me.cdtMPIWC = New C1.Win.C1Command.C1DockingTab()
        Me.cdpNeed = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgNeedItem = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cdpOldInv = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1SplitContainer1 = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.Panel_Items_Inv = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgInv = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1SplitterPanel1 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgInvBasic = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel_Item_Inv = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgInvLot = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel_Item_Inv_New = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgInvBox = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1StatusBar1 = New C1.Win.C1Ribbon.C1StatusBar()
        Me.tssStatus = New C1.Win.C1Ribbon.RibbonLabel()
        Me.tssSum = New C1.Win.C1Ribbon.RibbonLabel()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.rbScanMPIWC = New C1.Win.C1Ribbon.RibbonButton()
        CType(Me.crRealIss, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cdtMPIWC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cdtMPIWC.SuspendLayout()
        Me.cdpNeed.SuspendLayout()
        CType(Me.fgNeedItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cdpOldInv.SuspendLayout()
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitContainer1.SuspendLayout()
        Me.Panel_Items_Inv.SuspendLayout()
        CType(Me.fgInv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitterPanel1.SuspendLayout()
        CType(Me.fgInvBasic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Item_Inv.SuspendLayout()
        CType(Me.fgInvLot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Item_Inv_New.SuspendLayout()
        CType(Me.fgInvBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'crRealIss
        '
        Me.crRealIss.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.crRealIss.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.crRealIss.BottomToolBarHolder = Me.RibbonBottomToolBar1
        Me.crRealIss.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.crRealIss.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.crRealIss.Location = New System.Drawing.Point(0, 0)
        Me.crRealIss.Name = "crRealIss"
        Me.crRealIss.QatHolder = Me.RibbonQat1
        Me.crRealIss.Size = New System.Drawing.Size(1240, 155)
        Me.crRealIss.Tabs.Add(Me.rtIss)
        Me.crRealIss.Tabs.Add(Me.rtInv)
        Me.crRealIss.TopToolBarHolder = Me.RibbonTopToolBar1
        '
        'RibbonApplicationMenu1
        '
        Me.RibbonApplicationMenu1.LargeImage = CType(resources.GetObject("RibbonApplicationMenu1.LargeImage"), System.Drawing.Image)
        Me.RibbonApplicationMenu1.Name = "RibbonApplicationMenu1"
        Me.RibbonApplicationMenu1.SmallImage = CType(resources.GetObject("RibbonApplicationMenu1.SmallImage"), System.Drawing.Image)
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
        'rtIss
        '
        Me.rtIss.Groups.Add(Me.RibbonGroup1)
        Me.rtIss.Groups.Add(Me.RibbonGroup2)
        Me.rtIss.Name = "rtIss"
        Me.rtIss.Text = "生产投料"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.rbOpenWMPI)
        Me.RibbonGroup1.Items.Add(Me.RibbonButton1)
        Me.RibbonGroup1.Items.Add(Me.rbScanMPIWC)
        Me.RibbonGroup1.Items.Add(Me.RibbonSeparator1)
        Me.RibbonGroup1.Items.Add(Me.RibbonButton2)
        Me.RibbonGroup1.Items.Add(Me.rbOpenWMPIToday)
        Me.RibbonGroup1.Items.Add(Me.rbOpenWMPITodayNight)
        Me.RibbonGroup1.Items.Add(Me.rbOpenWMPITomorrow)
        Me.RibbonGroup1.Items.Add(Me.rbCloseWMPIAll)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "生产看板"
        '
        'rbOpenWMPI
        '
        Me.rbOpenWMPI.LargeImage = CType(resources.GetObject("rbOpenWMPI.LargeImage"), System.Drawing.Image)
        Me.rbOpenWMPI.Name = "rbOpenWMPI"
        Me.rbOpenWMPI.SmallImage = CType(resources.GetObject("rbOpenWMPI.SmallImage"), System.Drawing.Image)
        Me.rbOpenWMPI.Text = "打开生产计划"
        '
        'RibbonButton1
        '
        Me.RibbonButton1.LargeImage = CType(resources.GetObject("RibbonButton1.LargeImage"), System.Drawing.Image)
        Me.RibbonButton1.Name = "RibbonButton1"
        Me.RibbonButton1.SmallImage = CType(resources.GetObject("RibbonButton1.SmallImage"), System.Drawing.Image)
        Me.RibbonButton1.Text = "打开数据"
        Me.RibbonButton1.Visible = False
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'RibbonButton2
        '
        Me.RibbonButton2.LargeImage = CType(resources.GetObject("RibbonButton2.LargeImage"), System.Drawing.Image)
        Me.RibbonButton2.Name = "RibbonButton2"
        Me.RibbonButton2.SmallImage = CType(resources.GetObject("RibbonButton2.SmallImage"), System.Drawing.Image)
        Me.RibbonButton2.Text = "保存数据"
        Me.RibbonButton2.Visible = False
        '
        'rbOpenWMPIToday
        '
        Me.rbOpenWMPIToday.LargeImage = CType(resources.GetObject("rbOpenWMPIToday.LargeImage"), System.Drawing.Image)
        Me.rbOpenWMPIToday.Name = "rbOpenWMPIToday"
        Me.rbOpenWMPIToday.SmallImage = CType(resources.GetObject("rbOpenWMPIToday.SmallImage"), System.Drawing.Image)
        Me.rbOpenWMPIToday.Text = "打开今日白班生产计划"
        '
        'rbOpenWMPITodayNight
        '
        Me.rbOpenWMPITodayNight.LargeImage = CType(resources.GetObject("rbOpenWMPITodayNight.LargeImage"), System.Drawing.Image)
        Me.rbOpenWMPITodayNight.Name = "rbOpenWMPITodayNight"
        Me.rbOpenWMPITodayNight.SmallImage = CType(resources.GetObject("rbOpenWMPITodayNight.SmallImage"), System.Drawing.Image)
        Me.rbOpenWMPITodayNight.Text = "打开今日晚班生产计划"
        '
        'rbOpenWMPITomorrow
        '
        Me.rbOpenWMPITomorrow.LargeImage = CType(resources.GetObject("rbOpenWMPITomorrow.LargeImage"), System.Drawing.Image)
        Me.rbOpenWMPITomorrow.Name = "rbOpenWMPITomorrow"
        Me.rbOpenWMPITomorrow.SmallImage = CType(resources.GetObject("rbOpenWMPITomorrow.SmallImage"), System.Drawing.Image)
        Me.rbOpenWMPITomorrow.Text = "打开明日白班生产计划"
        '
        'rbCloseWMPIAll
        '
        Me.rbCloseWMPIAll.LargeImage = CType(resources.GetObject("rbCloseWMPIAll.LargeImage"), System.Drawing.Image)
        Me.rbCloseWMPIAll.Name = "rbCloseWMPIAll"
        Me.rbCloseWMPIAll.SmallImage = CType(resources.GetObject("rbCloseWMPIAll.SmallImage"), System.Drawing.Image)
        Me.rbCloseWMPIAll.Text = "全部关闭"
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Items.Add(Me.rbRemoveToIss)
        Me.RibbonGroup2.Items.Add(Me.rbEditQty)
        Me.RibbonGroup2.Items.Add(Me.RibbonSeparator4)
        Me.RibbonGroup2.Items.Add(Me.rbNewIss)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Text = "扫描投料"
        '
        'rbRemoveToIss
        '
        Me.rbRemoveToIss.LargeImage = CType(resources.GetObject("rbRemoveToIss.LargeImage"), System.Drawing.Image)
        Me.rbRemoveToIss.Name = "rbRemoveToIss"
        Me.rbRemoveToIss.SmallImage = CType(resources.GetObject("rbRemoveToIss.SmallImage"), System.Drawing.Image)
        Me.rbRemoveToIss.Text = "移除待投料"
        '
        'rbEditQty
        '
        Me.rbEditQty.LargeImage = CType(resources.GetObject("rbEditQty.LargeImage"), System.Drawing.Image)
        Me.rbEditQty.Name = "rbEditQty"
        Me.rbEditQty.SmallImage = CType(resources.GetObject("rbEditQty.SmallImage"), System.Drawing.Image)
        Me.rbEditQty.Text = "修改数量"
        '
        'RibbonSeparator4
        '
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        '
        'rbNewIss
        '
        Me.rbNewIss.LargeImage = CType(resources.GetObject("rbNewIss.LargeImage"), System.Drawing.Image)
        Me.rbNewIss.Name = "rbNewIss"
        Me.rbNewIss.SmallImage = CType(resources.GetObject("rbNewIss.SmallImage"), System.Drawing.Image)
        Me.rbNewIss.Text = "发到生产线"
        '
        'rtInv
        '
        Me.rtInv.Groups.Add(Me.RibbonGroup4)
        Me.rtInv.Groups.Add(Me.RibbonGroup3)
        Me.rtInv.Groups.Add(Me.RibbonGroup5)
        Me.rtInv.Name = "rtInv"
        Me.rtInv.Text = "库存"
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Items.Add(Me.rbQueryInv)
        Me.RibbonGroup4.Items.Add(Me.rbQueryInvInHand)
        Me.RibbonGroup4.Items.Add(Me.rbQueryInvInHand_MPI)
        Me.RibbonGroup4.Items.Add(Me.RibbonSeparator2)
        Me.RibbonGroup4.Items.Add(Me.rbPrintLabelLot)
        Me.RibbonGroup4.Items.Add(Me.RibbonSeparator3)
        Me.RibbonGroup4.Items.Add(Me.rbExportLotToExcel)
        Me.RibbonGroup4.Items.Add(Me.RibbonSeparator5)
        Me.RibbonGroup4.Items.Add(Me.rbReprintLabel)
        Me.RibbonGroup4.Name = "RibbonGroup4"
        Me.RibbonGroup4.Text = "库存与标识"
        '
        'rbQueryInv
        '
        Me.rbQueryInv.LargeImage = CType(resources.GetObject("rbQueryInv.LargeImage"), System.Drawing.Image)
        Me.rbQueryInv.Name = "rbQueryInv"
        Me.rbQueryInv.SmallImage = CType(resources.GetObject("rbQueryInv.SmallImage"), System.Drawing.Image)
        Me.rbQueryInv.Text = "检索库存"
        '
        'rbQueryInvInHand
        '
        Me.rbQueryInvInHand.LargeImage = CType(resources.GetObject("rbQueryInvInHand.LargeImage"), System.Drawing.Image)
        Me.rbQueryInvInHand.Name = "rbQueryInvInHand"
        Me.rbQueryInvInHand.SmallImage = CType(resources.GetObject("rbQueryInvInHand.SmallImage"), System.Drawing.Image)
        Me.rbQueryInvInHand.Text = "检索今明所需物料"
        '
        'rbQueryInvInHand_MPI
        '
        Me.rbQueryInvInHand_MPI.LargeImage = CType(resources.GetObject("rbQueryInvInHand_MPI.LargeImage"), System.Drawing.Image)
        Me.rbQueryInvInHand_MPI.Name = "rbQueryInvInHand_MPI"
        Me.rbQueryInvInHand_MPI.SmallImage = CType(resources.GetObject("rbQueryInvInHand_MPI.SmallImage"), System.Drawing.Image)
        Me.rbQueryInvInHand_MPI.Text = "检索所需物料"
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'rbPrintLabelLot
        '
        Me.rbPrintLabelLot.LargeImage = CType(resources.GetObject("rbPrintLabelLot.LargeImage"), System.Drawing.Image)
        Me.rbPrintLabelLot.Name = "rbPrintLabelLot"
        Me.rbPrintLabelLot.SmallImage = CType(resources.GetObject("rbPrintLabelLot.SmallImage"), System.Drawing.Image)
        Me.rbPrintLabelLot.Text = "打印物品批次数量标识"
        '
        'RibbonSeparator3
        '
        Me.RibbonSeparator3.Name = "RibbonSeparator3"
        '
        'rbExportLotToExcel
        '
        Me.rbExportLotToExcel.LargeImage = CType(resources.GetObject("rbExportLotToExcel.LargeImage"), System.Drawing.Image)
        Me.rbExportLotToExcel.Name = "rbExportLotToExcel"
        Me.rbExportLotToExcel.SmallImage = CType(resources.GetObject("rbExportLotToExcel.SmallImage"), System.Drawing.Image)
        Me.rbExportLotToExcel.Text = "导出明细批次核对单"
        '
        'RibbonSeparator5
        '
        Me.RibbonSeparator5.Name = "RibbonSeparator5"
        '
        'rbReprintLabel
        '
        Me.rbReprintLabel.LargeImage = CType(resources.GetObject("rbReprintLabel.LargeImage"), System.Drawing.Image)
        Me.rbReprintLabel.Name = "rbReprintLabel"
        Me.rbReprintLabel.SmallImage = CType(resources.GetObject("rbReprintLabel.SmallImage"), System.Drawing.Image)
        Me.rbReprintLabel.Text = "补打包装标签"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.Items.Add(Me.rbAdjustNewPackageInv)
        Me.RibbonGroup3.Items.Add(Me.rbAdjustNewPackageInv_All)
        Me.RibbonGroup3.Items.Add(Me.RibbonSeparator6)
        Me.RibbonGroup3.Items.Add(Me.rbAdjustStop)
        Me.RibbonGroup3.Items.Add(Me.rbAdjustNewPackageInvIst)
        Me.RibbonGroup3.Items.Add(Me.rbAdjustBox)
        Me.RibbonGroup3.Items.Add(Me.RibbonSeparator7)
        Me.RibbonGroup3.Items.Add(Me.rbErrItem)
        Me.RibbonGroup3.Name = "RibbonGroup3"
        Me.RibbonGroup3.Text = "新旧库存调整"
        '
        'rbAdjustNewPackageInv
        '
        Me.rbAdjustNewPackageInv.LargeImage = CType(resources.GetObject("rbAdjustNewPackageInv.LargeImage"), System.Drawing.Image)
        Me.rbAdjustNewPackageInv.Name = "rbAdjustNewPackageInv"
        Me.rbAdjustNewPackageInv.SmallImage = CType(resources.GetObject("rbAdjustNewPackageInv.SmallImage"), System.Drawing.Image)
        Me.rbAdjustNewPackageInv.Text = "调整新包装库存"
        '
        'rbAdjustNewPackageInv_All
        '
        Me.rbAdjustNewPackageInv_All.LargeImage = CType(resources.GetObject("rbAdjustNewPackageInv_All.LargeImage"), System.Drawing.Image)
        Me.rbAdjustNewPackageInv_All.Name = "rbAdjustNewPackageInv_All"
        Me.rbAdjustNewPackageInv_All.SmallImage = CType(resources.GetObject("rbAdjustNewPackageInv_All.SmallImage"), System.Drawing.Image)
        Me.rbAdjustNewPackageInv_All.Text = "调整新包装库存 (全部)"
        '
        'RibbonSeparator6
        '
        Me.RibbonSeparator6.Name = "RibbonSeparator6"
        '
        'rbAdjustStop
        '
        Me.rbAdjustStop.LargeImage = CType(resources.GetObject("rbAdjustStop.LargeImage"), System.Drawing.Image)
        Me.rbAdjustStop.Name = "rbAdjustStop"
        Me.rbAdjustStop.SmallImage = CType(resources.GetObject("rbAdjustStop.SmallImage"), System.Drawing.Image)
        Me.rbAdjustStop.Text = "停止"
        Me.rbAdjustStop.Visible = False
        '
        'rbAdjustNewPackageInvIst
        '
        Me.rbAdjustNewPackageInvIst.Enabled = False
        Me.rbAdjustNewPackageInvIst.LargeImage = CType(resources.GetObject("rbAdjustNewPackageInvIst.LargeImage"), System.Drawing.Image)
        Me.rbAdjustNewPackageInvIst.Name = "rbAdjustNewPackageInvIst"
        Me.rbAdjustNewPackageInvIst.SmallImage = CType(resources.GetObject("rbAdjustNewPackageInvIst.SmallImage"), System.Drawing.Image)
        Me.rbAdjustNewPackageInvIst.Text = "新包装单元批次对齐"
        '
        'rbAdjustBox
        '
        Me.rbAdjustBox.LargeImage = CType(resources.GetObject("rbAdjustBox.LargeImage"), System.Drawing.Image)
        Me.rbAdjustBox.Name = "rbAdjustBox"
        Me.rbAdjustBox.SmallImage = CType(resources.GetObject("rbAdjustBox.SmallImage"), System.Drawing.Image)
        Me.rbAdjustBox.Text = "调整新包装"
        '
        'RibbonSeparator7
        '
        Me.RibbonSeparator7.Name = "RibbonSeparator7"
        '
        'rbErrItem
        '
        Me.rbErrItem.LargeImage = CType(resources.GetObject("rbErrItem.LargeImage"), System.Drawing.Image)
        Me.rbErrItem.Name = "rbErrItem"
        Me.rbErrItem.SmallImage = CType(resources.GetObject("rbErrItem.SmallImage"), System.Drawing.Image)
        Me.rbErrItem.Text = "检索库存数据有误"
        '
        'RibbonGroup5
        '
        Me.RibbonGroup5.Items.Add(Me.rbBoxNewIst)
        Me.RibbonGroup5.Items.Add(Me.rbBoxNewIstCopy)
        Me.RibbonGroup5.Items.Add(Me.RibbonSeparator8)
        Me.RibbonGroup5.Items.Add(Me.RibbonButton3)
        Me.RibbonGroup5.Items.Add(Me.RibbonButton4)
        Me.RibbonGroup5.Name = "RibbonGroup5"
        Me.RibbonGroup5.Text = "纠正"
        '
        'rbBoxNewIst
        '
        Me.rbBoxNewIst.Name = "rbBoxNewIst"
        Me.rbBoxNewIst.SmallImage = CType(resources.GetObject("rbBoxNewIst.SmallImage"), System.Drawing.Image)
        Me.rbBoxNewIst.Text = "设置托盘新位置"
        '
        'rbBoxNewIstCopy
        '
        Me.rbBoxNewIstCopy.Name = "rbBoxNewIstCopy"
        Me.rbBoxNewIstCopy.SmallImage = CType(resources.GetObject("rbBoxNewIstCopy.SmallImage"), System.Drawing.Image)
        Me.rbBoxNewIstCopy.Text = "复制托盘位置"
        '
        'RibbonSeparator8
        '
        Me.RibbonSeparator8.Name = "RibbonSeparator8"
        '
        'RibbonButton3
        '
        Me.RibbonButton3.LargeImage = CType(resources.GetObject("RibbonButton3.LargeImage"), System.Drawing.Image)
        Me.RibbonButton3.Name = "RibbonButton3"
        Me.RibbonButton3.SmallImage = CType(resources.GetObject("RibbonButton3.SmallImage"), System.Drawing.Image)
        Me.RibbonButton3.Text = "删除批次明细"
        '
        'RibbonButton4
        '
        Me.RibbonButton4.LargeImage = CType(resources.GetObject("RibbonButton4.LargeImage"), System.Drawing.Image)
        Me.RibbonButton4.Name = "RibbonButton4"
        Me.RibbonButton4.SmallImage = CType(resources.GetObject("RibbonButton4.SmallImage"), System.Drawing.Image)
        Me.RibbonButton4.Text = "输入批次明细数量"
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'cdtMPIWC
        '
        Me.cdtMPIWC.CanAutoHide = True
        Me.cdtMPIWC.CanCloseTabs = True
        Me.cdtMPIWC.Controls.Add(Me.cdpNeed)
        Me.cdtMPIWC.Controls.Add(Me.cdpOldInv)
        Me.cdtMPIWC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cdtMPIWC.ImageList = Me.ImageList1
        Me.cdtMPIWC.Location = New System.Drawing.Point(0, 155)
        Me.cdtMPIWC.MultiLine = True
        Me.cdtMPIWC.Name = "cdtMPIWC"
        Me.cdtMPIWC.SelectedIndex = 3
        Me.cdtMPIWC.SelectedTabBold = True
        Me.cdtMPIWC.ShowTabList = True
        Me.cdtMPIWC.Size = New System.Drawing.Size(1240, 425)
        Me.cdtMPIWC.TabIndex = 1
        Me.cdtMPIWC.TabsSpacing = 5
        Me.cdtMPIWC.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2003
        Me.cdtMPIWC.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Black
        Me.cdtMPIWC.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Blue
        '
        'cdpNeed
        '
        Me.cdpNeed.CloseTabBehavior = C1.Win.C1Command.CloseTabBehavior.HideCurrentTabOnly
        Me.cdpNeed.Controls.Add(Me.fgNeedItem)
        Me.cdpNeed.ImageIndex = 1
        Me.cdpNeed.Location = New System.Drawing.Point(1, 41)
        Me.cdpNeed.Name = "cdpNeed"
        Me.cdpNeed.Size = New System.Drawing.Size(1238, 383)
        Me.cdpNeed.TabIndex = 1
        Me.cdpNeed.Text = "物料报警"
        '
        'fgNeedItem
        '
        Me.fgNeedItem.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgNeedItem.AllowEditing = False
        Me.fgNeedItem.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgNeedItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgNeedItem.Location = New System.Drawing.Point(0, 0)
        Me.fgNeedItem.Name = "fgNeedItem"
        Me.fgNeedItem.Rows.DefaultSize = 20
        Me.fgNeedItem.Size = New System.Drawing.Size(1238, 383)
        Me.fgNeedItem.StyleInfo = resources.GetString("fgNeedItem.StyleInfo")
        Me.fgNeedItem.TabIndex = 1
        '
        'cdpOldInv
        '
        Me.cdpOldInv.CloseTabBehavior = C1.Win.C1Command.CloseTabBehavior.HideCurrentTabOnly
        Me.cdpOldInv.Controls.Add(Me.C1SplitContainer1)
        Me.cdpOldInv.Controls.Add(Me.C1StatusBar1)
        Me.cdpOldInv.ImageIndex = 2
        Me.cdpOldInv.Location = New System.Drawing.Point(1, 41)
        Me.cdpOldInv.Name = "cdpOldInv"
        Me.cdpOldInv.Size = New System.Drawing.Size(1238, 383)
        Me.cdpOldInv.TabIndex = 2
        Me.cdpOldInv.Text = "库存"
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
        Me.C1SplitContainer1.Panels.Add(Me.Panel_Items_Inv)
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel1)
        Me.C1SplitContainer1.Panels.Add(Me.Panel_Item_Inv)
        Me.C1SplitContainer1.Panels.Add(Me.Panel_Item_Inv_New)
        Me.C1SplitContainer1.Size = New System.Drawing.Size(1238, 360)
        Me.C1SplitContainer1.SplitterColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.C1SplitContainer1.TabIndex = 2
        Me.C1SplitContainer1.ToolTipGradient = C1.Win.C1SplitContainer.ToolTipGradient.System
        '
        'Panel_Items_Inv
        '
        Me.Panel_Items_Inv.Controls.Add(Me.fgInv)
        Me.Panel_Items_Inv.Dock = C1.Win.C1SplitContainer.PanelDockStyle.Left
        Me.Panel_Items_Inv.Height = 360
        Me.Panel_Items_Inv.Location = New System.Drawing.Point(0, 21)
        Me.Panel_Items_Inv.Name = "Panel_Items_Inv"
        Me.Panel_Items_Inv.Size = New System.Drawing.Size(684, 339)
        Me.Panel_Items_Inv.SizeRatio = 55.447
        Me.Panel_Items_Inv.TabIndex = 0
        Me.Panel_Items_Inv.Text = "库存"
        Me.Panel_Items_Inv.Width = 684
        '
        'fgInv
        '
        Me.fgInv.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgInv.AllowEditing = False
        Me.fgInv.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.fgInv.AutoClipboard = True
        Me.fgInv.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgInv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgInv.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgInv.Location = New System.Drawing.Point(0, 0)
        Me.fgInv.Name = "fgInv"
        Me.fgInv.Rows.DefaultSize = 20
        Me.fgInv.Size = New System.Drawing.Size(684, 339)
        Me.fgInv.StyleInfo = resources.GetString("fgInv.StyleInfo")
        Me.fgInv.TabIndex = 1
        '
        'C1SplitterPanel1
        '
        Me.C1SplitterPanel1.Controls.Add(Me.fgInvBasic)
        Me.C1SplitterPanel1.Height = 91
        Me.C1SplitterPanel1.Location = New System.Drawing.Point(688, 21)
        Me.C1SplitterPanel1.Name = "C1SplitterPanel1"
        Me.C1SplitterPanel1.Size = New System.Drawing.Size(550, 70)
        Me.C1SplitterPanel1.SizeRatio = 25.562
        Me.C1SplitterPanel1.TabIndex = 3
        Me.C1SplitterPanel1.Text = "基本库存"
        '
        'fgInvBasic
        '
        Me.fgInvBasic.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgInvBasic.AllowEditing = False
        Me.fgInvBasic.AutoClipboard = True
        Me.fgInvBasic.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgInvBasic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgInvBasic.Location = New System.Drawing.Point(0, 0)
        Me.fgInvBasic.Name = "fgInvBasic"
        Me.fgInvBasic.Rows.DefaultSize = 20
        Me.fgInvBasic.Size = New System.Drawing.Size(550, 70)
        Me.fgInvBasic.StyleInfo = resources.GetString("fgInvBasic.StyleInfo")
        Me.fgInvBasic.TabIndex = 3
        '
        'Panel_Item_Inv
        '
        Me.Panel_Item_Inv.Controls.Add(Me.fgInvLot)
        Me.Panel_Item_Inv.Height = 174
        Me.Panel_Item_Inv.Location = New System.Drawing.Point(688, 116)
        Me.Panel_Item_Inv.Name = "Panel_Item_Inv"
        Me.Panel_Item_Inv.Size = New System.Drawing.Size(550, 153)
        Me.Panel_Item_Inv.SizeRatio = 66.667
        Me.Panel_Item_Inv.TabIndex = 1
        Me.Panel_Item_Inv.Text = "批次明细"
        Me.Panel_Item_Inv.Width = 550
        '
        'fgInvLot
        '
        Me.fgInvLot.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgInvLot.AllowEditing = False
        Me.fgInvLot.AutoClipboard = True
        Me.fgInvLot.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgInvLot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgInvLot.Location = New System.Drawing.Point(0, 0)
        Me.fgInvLot.Name = "fgInvLot"
        Me.fgInvLot.Rows.DefaultSize = 20
        Me.fgInvLot.Size = New System.Drawing.Size(550, 153)
        Me.fgInvLot.StyleInfo = resources.GetString("fgInvLot.StyleInfo")
        Me.fgInvLot.TabIndex = 2
        '
        'Panel_Item_Inv_New
        '
        Me.Panel_Item_Inv_New.Controls.Add(Me.fgInvBox)
        Me.Panel_Item_Inv_New.Height = 87
        Me.Panel_Item_Inv_New.Location = New System.Drawing.Point(688, 294)
        Me.Panel_Item_Inv_New.Name = "Panel_Item_Inv_New"
        Me.Panel_Item_Inv_New.Size = New System.Drawing.Size(550, 66)
        Me.Panel_Item_Inv_New.TabIndex = 2
        Me.Panel_Item_Inv_New.Text = "包装明细"
        Me.Panel_Item_Inv_New.Width = 550
        '
        'fgInvBox
        '
        Me.fgInvBox.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgInvBox.AllowEditing = False
        Me.fgInvBox.AutoClipboard = True
        Me.fgInvBox.AutoResize = True
        Me.fgInvBox.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgInvBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgInvBox.Location = New System.Drawing.Point(0, 0)
        Me.fgInvBox.Name = "fgInvBox"
        Me.fgInvBox.Rows.DefaultSize = 20
        Me.fgInvBox.Size = New System.Drawing.Size(550, 66)
        Me.fgInvBox.StyleInfo = resources.GetString("fgInvBox.StyleInfo")
        Me.fgInvBox.TabIndex = 3
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.C1StatusBar1.LeftPaneItems.Add(Me.tssStatus)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.tssSum)
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 360)
        Me.C1StatusBar1.Name = "C1StatusBar1"
        Me.C1StatusBar1.Size = New System.Drawing.Size(1238, 23)
        '
        'tssStatus
        '
        Me.tssStatus.Name = "tssStatus"
        Me.tssStatus.Text = "标签"
        '
        'tssSum
        '
        Me.tssSum.Name = "tssSum"
        Me.tssSum.Text = "标签"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "OpenBox")
        Me.ImageList1.Images.SetKeyName(1, "Warning")
        Me.ImageList1.Images.SetKeyName(2, "Inv")
        '
        'rbScanMPIWC
        '
        Me.rbScanMPIWC.LargeImage = CType(resources.GetObject("rbScanMPIWC.LargeImage"), System.Drawing.Image)
        Me.rbScanMPIWC.Name = "rbScanMPIWC"
        Me.rbScanMPIWC.SmallImage = CType(resources.GetObject("rbScanMPIWC.SmallImage"), System.Drawing.Image)
        Me.rbScanMPIWC.Text = "扫描选择"
        '
        'frmRealIssuanceV2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1240, 580)
        Me.Controls.Add(Me.cdtMPIWC)
        Me.Controls.Add(Me.crRealIss)
        Me.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Name = "frmRealIssuanceV2"
        Me.Text = "仓库实时投料系统"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.crRealIss, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cdtMPIWC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cdtMPIWC.ResumeLayout(False)
        Me.cdpNeed.ResumeLayout(False)
        CType(Me.fgNeedItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cdpOldInv.ResumeLayout(False)
        Me.cdpOldInv.PerformLayout()
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitContainer1.ResumeLayout(False)
        Me.Panel_Items_Inv.ResumeLayout(False)
        CType(Me.fgInv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitterPanel1.ResumeLayout(False)
        CType(Me.fgInvBasic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Item_Inv.ResumeLayout(False)
        CType(Me.fgInvLot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Item_Inv_New.ResumeLayout(False)
        CType(Me.fgInvBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents crRealIss As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents RibbonApplicationMenu1 As C1.Win.C1Ribbon.RibbonApplicationMenu
    Friend WithEvents RibbonConfigToolBar1 As C1.Win.C1Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Friend WithEvents rtIss As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup1 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbOpenWMPI As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButton1 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonButton2 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cdtMPIWC As C1.Win.C1Command.C1DockingTab
    Friend WithEvents rbOpenWMPIToday As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbOpenWMPITodayNight As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbOpenWMPITomorrow As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbCloseWMPIAll As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup2 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbNewIss As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents cdpNeed As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents rtInv As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup4 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbQueryInv As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cdpOldInv As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents fgNeedItem As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgInv As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents rbQueryInvInHand As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbPrintLabelLot As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents C1SplitContainer1 As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents Panel_Items_Inv As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents Panel_Item_Inv As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgInvLot As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents rbQueryInvInHand_MPI As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents Panel_Item_Inv_New As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgInvBox As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents rbExportLotToExcel As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator3 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbEditQty As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbRemoveToIss As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator4 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonBottomToolBar1 As C1.Win.C1Ribbon.RibbonBottomToolBar
    Friend WithEvents RibbonTopToolBar1 As C1.Win.C1Ribbon.RibbonTopToolBar
    Friend WithEvents RibbonSeparator5 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbReprintLabel As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup3 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbAdjustNewPackageInv As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbAdjustNewPackageInv_All As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents C1StatusBar1 As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents tssStatus As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents tssSum As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents RibbonSeparator6 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbAdjustStop As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbAdjustNewPackageInvIst As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator7 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbErrItem As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup5 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbBoxNewIst As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbBoxNewIstCopy As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator8 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonButton3 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButton4 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents C1SplitterPanel1 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgInvBasic As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents rbAdjustBox As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbScanMPIWC As C1.Win.C1Ribbon.RibbonButton
End Class
