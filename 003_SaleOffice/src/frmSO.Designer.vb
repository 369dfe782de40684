Partial Class frmSO
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSO))
        Me.C1RibbonMain = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.rbAcBooks = New C1.Win.C1Ribbon.RibbonGroup()
        Me.cboAcBook = New C1.Win.C1Ribbon.RibbonComboBox()
        Me.RibbonButton14 = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtAc_book = New C1.Win.C1Ribbon.RibbonTab()
        Me.rtAccount = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup3 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbTitle_Ini_800 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup2 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rb_Arrive_801 = New C1.Win.C1Ribbon.RibbonButton()
        Me.rb_Arrive_804 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup12 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rb_Assemble = New C1.Win.C1Ribbon.RibbonButton()
        Me.rb_Deassemble = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup4 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rb_Customer_Take_802 = New C1.Win.C1Ribbon.RibbonButton()
        Me.rb_Backup_811 = New C1.Win.C1Ribbon.RibbonButton()
        Me.rb_AfterMarket_810 = New C1.Win.C1Ribbon.RibbonButton()
        Me.rb_Replinish = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup23 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbNormalToBak = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbBakToNormal = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup5 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rb_EC_812 = New C1.Win.C1Ribbon.RibbonButton()
        Me.rb_ZeroIn_820 = New C1.Win.C1Ribbon.RibbonButton()
        Me.rb_Warrant_817 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup26 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbCustomerReturnGoodStatus = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup6 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rb_ReturnToFactory_830 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup7 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbChangeBelongCF = New C1.Win.C1Ribbon.RibbonButton()
        Me.rb_OtherIn_809 = New C1.Win.C1Ribbon.RibbonButton()
        Me.rb_OtherOut_825 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup24 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbExportGridExcel = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtEdit = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rb_Modify_Sheet = New C1.Win.C1Ribbon.RibbonButton()
        Me.rb_Delete_Sheet = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup11 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbView_Sheet = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup13 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rb_AssembleSetup = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup15 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbNewSheetTemplate = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbModifyTemplate = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup16 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbUpdate_AcSO_PS_Err = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbUpdate_AcSOVerERR = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbRemoveUsedAcIn = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbUpdateAcLeft = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup17 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbTitleChange_SetOut_2_BackOut = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbTitleChange_BackOut_2_SetOut = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup22 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbAcQueryOutDateErr = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbModifyDate = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtSale = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup8 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbInputPrice = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbcfgSaleValue_Editable = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbInputPriceByContract = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup10 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbSaleIni = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbSaleTooling = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbSaleOtherIn = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbSaleQualityFee = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbSaleOtherOut = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbSaleOtherCopy = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbSaleOtherModify = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbSaleOtherDelete = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup14 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbNewInvoice = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbUpdateInvoice = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbDeleteInvoice = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator3 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbInvoiceQueryDue = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator11 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbQueryInvoiceDateErr = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup28 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbRefreshInvoicedQty = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbSV_Invoice = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtReport = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup9 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.dpReport = New C1.Win.C1Ribbon.RibbonDatePicker()
        Me.rbPreMonth = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbNextMonth = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator7 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbStat = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbStat_CU_Group = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbMergeManySHB = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbMergeManySHB_Cu = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator8 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbExportExcel = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbExportExcelWan = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator5 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbMR_ByProduct = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator6 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbCheckReportWithDetailSum = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbCheckReportWithDetailSumStop = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup27 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbNewSaleReport = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbSR_WA_Bus = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbSR_Company = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbSR_Companys = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtInvTooMuch = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup25 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.dpInvTM = New C1.Win.C1Ribbon.RibbonDatePicker()
        Me.rbPreMonthInvTM = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbNextMonthInvTM = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator9 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbInvTM = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbInvTM_Combine = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator10 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbExportExcelInvTM = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtSOPlan = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup18 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.dpSOPlan_Month = New C1.Win.C1Ribbon.RibbonDatePicker()
        Me.rbSOPlan_NewMonth = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbSOPlan_ToDelete = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup19 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbSOPlan_InsertProduct = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbSOPlan_RemoveProduct = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator4 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbSOPlan_Recal = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup20 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbSOPlan_Release = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbSOPlan_RevokeRelease = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTab1 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup21 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        Me.tssStatusBar = New C1.Win.C1Ribbon.C1StatusBar()
        Me.tssRole = New C1.Win.C1Ribbon.RibbonLabel()
        Me.tssServer = New C1.Win.C1Ribbon.RibbonLabel()
        Me.lblSum = New C1.Win.C1Ribbon.RibbonLabel()
        Me.tssCompareShowInfo = New C1.Win.C1Ribbon.RibbonLabel()
        Me.tssCompany = New C1.Win.C1Ribbon.RibbonLabel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblAc_Book = New System.Windows.Forms.Label()
        Me.cdtSO = New System.Windows.Forms.TabControl()
        Me.tpAc = New System.Windows.Forms.TabPage()
        Me.scAc = New System.Windows.Forms.SplitContainer()
        Me.cbCopyHeader = New System.Windows.Forms.CheckBox()
        Me.btnRecent50 = New System.Windows.Forms.Button()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.cboAccount_Date = New System.Windows.Forms.ComboBox()
        Me.cboAc_Filter = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnAc_Filter = New System.Windows.Forms.Button()
        Me.lblAcInfo = New System.Windows.Forms.Label()
        Me.fgAc = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cmAcHeader = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tpNGAc = New System.Windows.Forms.TabPage()
        Me.scAcNG = New System.Windows.Forms.SplitContainer()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboAccount_Date_NG = New System.Windows.Forms.ComboBox()
        Me.cboAcNG_Filter = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnAcNG_Filter = New System.Windows.Forms.Button()
        Me.lblAcNGInfo = New System.Windows.Forms.Label()
        Me.fgAcNG = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpInv = New System.Windows.Forms.TabPage()
        Me.scInv = New System.Windows.Forms.SplitContainer()
        Me.fgInv = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel_Inv = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtInv_Filter = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.btnInv_Filter = New System.Windows.Forms.Button()
        Me.txtOverDueDays = New System.Windows.Forms.TextBox()
        Me.dgvLot = New System.Windows.Forms.DataGridView()
        Me.lblLot = New System.Windows.Forms.Label()
        Me.tpPro = New System.Windows.Forms.TabPage()
        Me.scMyPros = New System.Windows.Forms.SplitContainer()
        Me.fgPros = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnFormat_Delete = New System.Windows.Forms.Button()
        Me.cbFormat_Italic = New System.Windows.Forms.CheckBox()
        Me.cbFormat_Bold = New System.Windows.Forms.CheckBox()
        Me.btnFormat_ForeColor_Default = New System.Windows.Forms.Button()
        Me.btnFormat_ForeColor = New System.Windows.Forms.Button()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.btnFormat_BackColor_Default = New System.Windows.Forms.Button()
        Me.btnFormat_Apply = New System.Windows.Forms.Button()
        Me.btnFormat_BackColor = New System.Windows.Forms.Button()
        Me.lblMyPro_Format = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Panel_Pros = New System.Windows.Forms.Panel()
        Me.btnfgPros_Locate = New System.Windows.Forms.Button()
        Me.txtfgPros_Locate = New System.Windows.Forms.TextBox()
        Me.btnLoadMyPros = New System.Windows.Forms.Button()
        Me.tpCustomerTakeTemplate = New System.Windows.Forms.TabPage()
        Me.scOutTemplate = New System.Windows.Forms.SplitContainer()
        Me.dgvSheetTemplate = New System.Windows.Forms.DataGridView()
        Me.dgvTemplateItem = New System.Windows.Forms.DataGridView()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.tpDelivery = New System.Windows.Forms.TabPage()
        Me.scDelivery = New System.Windows.Forms.SplitContainer()
        Me.btnSetArriveDoneFalse = New System.Windows.Forms.Button()
        Me.btnSetArriveDone = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboDeliveryDoneOption = New System.Windows.Forms.ComboBox()
        Me.btnArrive = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboDeliveryDate = New System.Windows.Forms.ComboBox()
        Me.cboDeliveryFilter = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnQueryDelivery = New System.Windows.Forms.Button()
        Me.scDelivery2 = New System.Windows.Forms.SplitContainer()
        Me.dgvDelivery = New System.Windows.Forms.DataGridView()
        Me.scDelivery_Out_In = New System.Windows.Forms.SplitContainer()
        Me.UcDeliveryContent = New ERP.ucDeliveryContent()
        Me.cfgDeliveryReceive = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.tpOnWay = New System.Windows.Forms.TabPage()
        Me.fgOnWay = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cmfgOnWay = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmCurrentRow_ShowData = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmHide_Done_Delivery = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmShowAllHidenCols = New System.Windows.Forms.ToolStripMenuItem()
        Me.dgvInDetail = New System.Windows.Forms.DataGridView()
        Me.Panel_OnWay = New System.Windows.Forms.Panel()
        Me.btnfgOnway_locate = New System.Windows.Forms.Button()
        Me.txtfgOnway_Locate = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.dtpOnWaySD = New System.Windows.Forms.DateTimePicker()
        Me.dtpOnWayED = New System.Windows.Forms.DateTimePicker()
        Me.cboOnWayDesCF = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.btnOnWayArrive = New System.Windows.Forms.Button()
        Me.btnOnWayQuery = New System.Windows.Forms.Button()
        Me.tpCheckSHB = New System.Windows.Forms.TabPage()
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.dgvCheckDelivery = New System.Windows.Forms.DataGridView()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.dgvCD_Out = New System.Windows.Forms.DataGridView()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.dgvCD_In = New System.Windows.Forms.DataGridView()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Panel_CheckByDeliveryTop = New System.Windows.Forms.Panel()
        Me.btnCheckOutDelivery = New System.Windows.Forms.Button()
        Me.btnCheckDelivery = New System.Windows.Forms.Button()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.cboCheckDeliveryDate = New System.Windows.Forms.ComboBox()
        Me.tpNullDelivery = New C1.Win.C1Command.C1DockingTabPage()
        Me.dgvNullDelivery = New System.Windows.Forms.DataGridView()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnAcIn_Without_Real_Delivery = New System.Windows.Forms.Button()
        Me.tpDeliveryWrongDate = New C1.Win.C1Command.C1DockingTabPage()
        Me.scDeliveryDoneDateErr = New System.Windows.Forms.SplitContainer()
        Me.btnQueryDeliveryDoneDateErr = New System.Windows.Forms.Button()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.dgvDeliveryDoneDateErr = New System.Windows.Forms.DataGridView()
        Me.tpCheckReturnToFactory = New C1.Win.C1Command.C1DockingTabPage()
        Me.dgvReturnToFactory = New System.Windows.Forms.DataGridView()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.cboReFilter = New System.Windows.Forms.ComboBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.dtpReEnd = New System.Windows.Forms.DateTimePicker()
        Me.dtpReStart = New System.Windows.Forms.DateTimePicker()
        Me.btnQueryReturnToFactory = New System.Windows.Forms.Button()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.tpFastOut = New System.Windows.Forms.TabPage()
        Me.fgFastOut = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cmFastOut = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmFO_Show_CurrentRow_AC = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFO_HideCurrentCol = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFO_Hide_NO_AC = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFO_Show_All = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cboFastOut_CF_Base = New System.Windows.Forms.ComboBox()
        Me.btnfgFastOut_Locate = New System.Windows.Forms.Button()
        Me.txtfgFastOut_Locate = New System.Windows.Forms.TextBox()
        Me.cboOutTitle = New System.Windows.Forms.ComboBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.cboOutProgram = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.dtpOutSD = New System.Windows.Forms.DateTimePicker()
        Me.dtpOutED = New System.Windows.Forms.DateTimePicker()
        Me.cboOutCF = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.btnQueryOut = New System.Windows.Forms.Button()
        Me.tpChart = New System.Windows.Forms.TabPage()
        Me.scChart = New System.Windows.Forms.SplitContainer()
        Me.btnWeekUseChart = New System.Windows.Forms.Button()
        Me.ctUse = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.tpCheckCustomer = New System.Windows.Forms.TabPage()
        Me.scSale_Whole = New System.Windows.Forms.SplitContainer()
        Me.dgvCur_CF = New System.Windows.Forms.DataGridView()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.tcCustomer = New System.Windows.Forms.TabControl()
        Me.tpSalePrice = New System.Windows.Forms.TabPage()
        Me.scSalePrice = New System.Windows.Forms.SplitContainer()
        Me.txtPriceFilter = New System.Windows.Forms.TextBox()
        Me.btnQueryPrice = New System.Windows.Forms.Button()
        Me.cfgCP = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpSale = New System.Windows.Forms.TabPage()
        Me.btnQuery_Sale_Union = New System.Windows.Forms.Button()
        Me.cfgSale = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnQuery_Sale = New System.Windows.Forms.Button()
        Me.cboQuery_Sale_Date = New System.Windows.Forms.ComboBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.cboSale_Filter = New System.Windows.Forms.ComboBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.tpCheck = New System.Windows.Forms.TabPage()
        Me.scCheckSale = New System.Windows.Forms.SplitContainer()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cboCheckDate = New System.Windows.Forms.ComboBox()
        Me.cboCheckFilter = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnQueryToSale = New System.Windows.Forms.Button()
        Me.scChcekSale_Exe = New System.Windows.Forms.SplitContainer()
        Me.btnRegisterNotSV = New System.Windows.Forms.Button()
        Me.cfgChecked = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnRegisterSV = New System.Windows.Forms.Button()
        Me.cfgNotCheck = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.tpInvoice = New System.Windows.Forms.TabPage()
        Me.scInvoices = New System.Windows.Forms.SplitContainer()
        Me.btnInvoice_Customer_Union = New System.Windows.Forms.Button()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.cboInvoiceFilter = New System.Windows.Forms.ComboBox()
        Me.btnNewInvoice = New System.Windows.Forms.Button()
        Me.cfgInvoice = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnInvoice_Customer = New System.Windows.Forms.Button()
        Me.cboInvoiceDate = New System.Windows.Forms.ComboBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.scInvoice_Detail = New System.Windows.Forms.SplitContainer()
        Me.dgvCII = New System.Windows.Forms.DataGridView()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.scInvoice_Detail2 = New System.Windows.Forms.SplitContainer()
        Me.cfgSV_CII = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.cfgInvoicePay = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.lblCustomerPay = New System.Windows.Forms.Label()
        Me.tpReport = New System.Windows.Forms.TabPage()
        Me.scReport = New System.Windows.Forms.SplitContainer()
        Me.btnfgMR_Locate = New System.Windows.Forms.Button()
        Me.txtfgMR_Locate = New System.Windows.Forms.TextBox()
        Me.cbShowReportDetail = New System.Windows.Forms.CheckBox()
        Me.lblReport = New System.Windows.Forms.Label()
        Me.scReport_Detail = New System.Windows.Forms.SplitContainer()
        Me.fgMR = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.dgvRDetail = New System.Windows.Forms.DataGridView()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.tpSOPlan = New System.Windows.Forms.TabPage()
        Me.fgSOPlan = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpCustomerNeed = New System.Windows.Forms.TabPage()
        Me.tpInvTooMuch = New System.Windows.Forms.TabPage()
        Me.C1SplitContainer1 = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.C1SplitterPanel1 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.btnInvMTQuery = New System.Windows.Forms.Button()
        Me.txtInvMTQuery = New System.Windows.Forms.TextBox()
        Me.lblInvMTTitle = New System.Windows.Forms.Label()
        Me.C1SplitterPanel2 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgInvTM = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.img16 = New System.Windows.Forms.ImageList(Me.components)
        Me.RibbonGroup29 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbUpdateLot_Source_LotID = New C1.Win.C1Ribbon.RibbonButton()
        CType(Me.C1RibbonMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tssStatusBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.cdtSO.SuspendLayout()
        Me.tpAc.SuspendLayout()
        CType(Me.scAc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scAc.Panel1.SuspendLayout()
        Me.scAc.Panel2.SuspendLayout()
        Me.scAc.SuspendLayout()
        CType(Me.fgAc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpNGAc.SuspendLayout()
        CType(Me.scAcNG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scAcNG.Panel1.SuspendLayout()
        Me.scAcNG.Panel2.SuspendLayout()
        Me.scAcNG.SuspendLayout()
        CType(Me.fgAcNG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpInv.SuspendLayout()
        CType(Me.scInv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scInv.Panel1.SuspendLayout()
        Me.scInv.Panel2.SuspendLayout()
        Me.scInv.SuspendLayout()
        CType(Me.fgInv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Inv.SuspendLayout()
        CType(Me.dgvLot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpPro.SuspendLayout()
        CType(Me.scMyPros, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scMyPros.Panel1.SuspendLayout()
        Me.scMyPros.Panel2.SuspendLayout()
        Me.scMyPros.SuspendLayout()
        CType(Me.fgPros, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Pros.SuspendLayout()
        Me.tpCustomerTakeTemplate.SuspendLayout()
        CType(Me.scOutTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scOutTemplate.Panel1.SuspendLayout()
        Me.scOutTemplate.Panel2.SuspendLayout()
        Me.scOutTemplate.SuspendLayout()
        CType(Me.dgvSheetTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvTemplateItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpDelivery.SuspendLayout()
        CType(Me.scDelivery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDelivery.Panel1.SuspendLayout()
        Me.scDelivery.Panel2.SuspendLayout()
        Me.scDelivery.SuspendLayout()
        CType(Me.scDelivery2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDelivery2.Panel1.SuspendLayout()
        Me.scDelivery2.Panel2.SuspendLayout()
        Me.scDelivery2.SuspendLayout()
        CType(Me.dgvDelivery, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.scDelivery_Out_In, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDelivery_Out_In.Panel1.SuspendLayout()
        Me.scDelivery_Out_In.Panel2.SuspendLayout()
        Me.scDelivery_Out_In.SuspendLayout()
        CType(Me.cfgDeliveryReceive, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpOnWay.SuspendLayout()
        CType(Me.fgOnWay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmfgOnWay.SuspendLayout()
        CType(Me.dgvInDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_OnWay.SuspendLayout()
        Me.tpCheckSHB.SuspendLayout()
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
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgvCheckDelivery, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.dgvCD_Out, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvCD_In, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_CheckByDeliveryTop.SuspendLayout()
        Me.tpNullDelivery.SuspendLayout()
        CType(Me.dgvNullDelivery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.tpDeliveryWrongDate.SuspendLayout()
        CType(Me.scDeliveryDoneDateErr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDeliveryDoneDateErr.Panel1.SuspendLayout()
        Me.scDeliveryDoneDateErr.Panel2.SuspendLayout()
        Me.scDeliveryDoneDateErr.SuspendLayout()
        CType(Me.dgvDeliveryDoneDateErr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpCheckReturnToFactory.SuspendLayout()
        CType(Me.dgvReturnToFactory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel8.SuspendLayout()
        Me.tpFastOut.SuspendLayout()
        CType(Me.fgFastOut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmFastOut.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.tpChart.SuspendLayout()
        CType(Me.scChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scChart.Panel1.SuspendLayout()
        Me.scChart.Panel2.SuspendLayout()
        Me.scChart.SuspendLayout()
        CType(Me.ctUse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpCheckCustomer.SuspendLayout()
        CType(Me.scSale_Whole, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scSale_Whole.Panel1.SuspendLayout()
        Me.scSale_Whole.Panel2.SuspendLayout()
        Me.scSale_Whole.SuspendLayout()
        CType(Me.dgvCur_CF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tcCustomer.SuspendLayout()
        Me.tpSalePrice.SuspendLayout()
        CType(Me.scSalePrice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scSalePrice.Panel1.SuspendLayout()
        Me.scSalePrice.Panel2.SuspendLayout()
        Me.scSalePrice.SuspendLayout()
        CType(Me.cfgCP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpSale.SuspendLayout()
        CType(Me.cfgSale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpCheck.SuspendLayout()
        CType(Me.scCheckSale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scCheckSale.Panel1.SuspendLayout()
        Me.scCheckSale.Panel2.SuspendLayout()
        Me.scCheckSale.SuspendLayout()
        CType(Me.scChcekSale_Exe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scChcekSale_Exe.Panel1.SuspendLayout()
        Me.scChcekSale_Exe.Panel2.SuspendLayout()
        Me.scChcekSale_Exe.SuspendLayout()
        CType(Me.cfgChecked, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cfgNotCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpInvoice.SuspendLayout()
        CType(Me.scInvoices, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scInvoices.Panel1.SuspendLayout()
        Me.scInvoices.Panel2.SuspendLayout()
        Me.scInvoices.SuspendLayout()
        CType(Me.cfgInvoice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.scInvoice_Detail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scInvoice_Detail.Panel1.SuspendLayout()
        Me.scInvoice_Detail.Panel2.SuspendLayout()
        Me.scInvoice_Detail.SuspendLayout()
        CType(Me.dgvCII, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.scInvoice_Detail2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scInvoice_Detail2.Panel1.SuspendLayout()
        Me.scInvoice_Detail2.Panel2.SuspendLayout()
        Me.scInvoice_Detail2.SuspendLayout()
        CType(Me.cfgSV_CII, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cfgInvoicePay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpReport.SuspendLayout()
        CType(Me.scReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scReport.Panel1.SuspendLayout()
        Me.scReport.Panel2.SuspendLayout()
        Me.scReport.SuspendLayout()
        CType(Me.scReport_Detail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scReport_Detail.Panel1.SuspendLayout()
        Me.scReport_Detail.Panel2.SuspendLayout()
        Me.scReport_Detail.SuspendLayout()
        CType(Me.fgMR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvRDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpSOPlan.SuspendLayout()
        CType(Me.fgSOPlan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpInvTooMuch.SuspendLayout()
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitContainer1.SuspendLayout()
        Me.C1SplitterPanel1.SuspendLayout()
        Me.C1SplitterPanel2.SuspendLayout()
        CType(Me.fgInvTM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1RibbonMain
        '
        Me.C1RibbonMain.AllowMinimize = False
        Me.C1RibbonMain.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.C1RibbonMain.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.C1RibbonMain.BottomToolBarHolder = Me.RibbonBottomToolBar1
        Me.C1RibbonMain.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.C1RibbonMain.Location = New System.Drawing.Point(0, 30)
        Me.C1RibbonMain.Name = "C1RibbonMain"
        Me.C1RibbonMain.QatHolder = Me.RibbonQat1
        Me.C1RibbonMain.Size = New System.Drawing.Size(1276, 155)
        Me.C1RibbonMain.Tabs.Add(Me.rtAc_book)
        Me.C1RibbonMain.Tabs.Add(Me.rtAccount)
        Me.C1RibbonMain.Tabs.Add(Me.rtEdit)
        Me.C1RibbonMain.Tabs.Add(Me.rtSale)
        Me.C1RibbonMain.Tabs.Add(Me.rtReport)
        Me.C1RibbonMain.Tabs.Add(Me.rtInvTooMuch)
        Me.C1RibbonMain.Tabs.Add(Me.rtSOPlan)
        Me.C1RibbonMain.Tabs.Add(Me.RibbonTab1)
        Me.C1RibbonMain.TopToolBarHolder = Me.RibbonTopToolBar1
        Me.C1RibbonMain.VisualStyle = CType(7, C1.Win.C1Ribbon.VisualStyle)
        '
        'RibbonApplicationMenu1
        '
        Me.RibbonApplicationMenu1.Name = "RibbonApplicationMenu1"
        '
        'RibbonBottomToolBar1
        '
        Me.RibbonBottomToolBar1.Name = "RibbonBottomToolBar1"
        '
        'RibbonConfigToolBar1
        '
        Me.RibbonConfigToolBar1.Name = "RibbonConfigToolBar1"
        Me.RibbonConfigToolBar1.Visible = False
        '
        'RibbonQat1
        '
        Me.RibbonQat1.BelowRibbon = True
        Me.RibbonQat1.ItemLinks.Add(Me.rbAcBooks)
        Me.RibbonQat1.Name = "RibbonQat1"
        '
        'rbAcBooks
        '
        Me.rbAcBooks.Items.Add(Me.cboAcBook)
        Me.rbAcBooks.Name = "rbAcBooks"
        Me.rbAcBooks.Text = "帐本"
        '
        'cboAcBook
        '
        Me.cboAcBook.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList
        Me.cboAcBook.Label = "当前帐本"
        Me.cboAcBook.MenuItems.Add(Me.RibbonButton14)
        Me.cboAcBook.Name = "cboAcBook"
        Me.cboAcBook.TextAreaWidth = 400
        '
        'RibbonButton14
        '
        Me.RibbonButton14.Name = "RibbonButton14"
        Me.RibbonButton14.SmallImage = CType(resources.GetObject("RibbonButton14.SmallImage"), System.Drawing.Image)
        Me.RibbonButton14.Text = "Button"
        '
        'rtAc_book
        '
        Me.rtAc_book.Groups.Add(Me.rbAcBooks)
        Me.rtAc_book.Name = "rtAc_book"
        Me.rtAc_book.Text = "实物帐本"
        '
        'rtAccount
        '
        Me.rtAccount.Groups.Add(Me.RibbonGroup3)
        Me.rtAccount.Groups.Add(Me.RibbonGroup2)
        Me.rtAccount.Groups.Add(Me.RibbonGroup12)
        Me.rtAccount.Groups.Add(Me.RibbonGroup4)
        Me.rtAccount.Groups.Add(Me.RibbonGroup23)
        Me.rtAccount.Groups.Add(Me.RibbonGroup5)
        Me.rtAccount.Groups.Add(Me.RibbonGroup26)
        Me.rtAccount.Groups.Add(Me.RibbonGroup6)
        Me.rtAccount.Groups.Add(Me.RibbonGroup7)
        Me.rtAccount.Groups.Add(Me.RibbonGroup24)
        Me.rtAccount.Groups.Add(Me.RibbonGroup29)
        Me.rtAccount.Name = "rtAccount"
        Me.rtAccount.Text = "日常出入库"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.Items.Add(Me.rbTitle_Ini_800)
        Me.RibbonGroup3.Name = "RibbonGroup3"
        Me.RibbonGroup3.Text = "初始化"
        '
        'rbTitle_Ini_800
        '
        Me.rbTitle_Ini_800.LargeImage = CType(resources.GetObject("rbTitle_Ini_800.LargeImage"), System.Drawing.Image)
        Me.rbTitle_Ini_800.Name = "rbTitle_Ini_800"
        Me.rbTitle_Ini_800.SmallImage = CType(resources.GetObject("rbTitle_Ini_800.SmallImage"), System.Drawing.Image)
        Me.rbTitle_Ini_800.Text = "初始化库存"
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Items.Add(Me.rb_Arrive_801)
        Me.RibbonGroup2.Items.Add(Me.rb_Arrive_804)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Text = "正常入库"
        '
        'rb_Arrive_801
        '
        Me.rb_Arrive_801.LargeImage = My.Resources.Truck
        Me.rb_Arrive_801.Name = "rb_Arrive_801"
        Me.rb_Arrive_801.SmallImage = CType(resources.GetObject("rb_Arrive_801.SmallImage"), System.Drawing.Image)
        Me.rb_Arrive_801.Text = "接收工厂到货(按发货)"
        '
        'rb_Arrive_804
        '
        Me.rb_Arrive_804.LargeImage = CType(resources.GetObject("rb_Arrive_804.LargeImage"), System.Drawing.Image)
        Me.rb_Arrive_804.Name = "rb_Arrive_804"
        Me.rb_Arrive_804.SmallImage = CType(resources.GetObject("rb_Arrive_804.SmallImage"), System.Drawing.Image)
        Me.rb_Arrive_804.Text = "接收工厂到货(手工填)"
        '
        'RibbonGroup12
        '
        Me.RibbonGroup12.Image = CType(resources.GetObject("RibbonGroup12.Image"), System.Drawing.Image)
        Me.RibbonGroup12.Items.Add(Me.rb_Assemble)
        Me.RibbonGroup12.Items.Add(Me.rb_Deassemble)
        Me.RibbonGroup12.Name = "RibbonGroup12"
        Me.RibbonGroup12.Text = "组装分拆"
        '
        'rb_Assemble
        '
        Me.rb_Assemble.LargeImage = CType(resources.GetObject("rb_Assemble.LargeImage"), System.Drawing.Image)
        Me.rb_Assemble.Name = "rb_Assemble"
        Me.rb_Assemble.SmallImage = CType(resources.GetObject("rb_Assemble.SmallImage"), System.Drawing.Image)
        Me.rb_Assemble.Text = "简单组装"
        '
        'rb_Deassemble
        '
        Me.rb_Deassemble.LargeImage = CType(resources.GetObject("rb_Deassemble.LargeImage"), System.Drawing.Image)
        Me.rb_Deassemble.Name = "rb_Deassemble"
        Me.rb_Deassemble.SmallImage = CType(resources.GetObject("rb_Deassemble.SmallImage"), System.Drawing.Image)
        Me.rb_Deassemble.Text = "分拆"
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Items.Add(Me.rb_Customer_Take_802)
        Me.RibbonGroup4.Items.Add(Me.rb_Backup_811)
        Me.RibbonGroup4.Items.Add(Me.rb_AfterMarket_810)
        Me.RibbonGroup4.Items.Add(Me.rb_Replinish)
        Me.RibbonGroup4.Name = "RibbonGroup4"
        Me.RibbonGroup4.Text = "正常出库"
        '
        'rb_Customer_Take_802
        '
        Me.rb_Customer_Take_802.LargeImage = CType(resources.GetObject("rb_Customer_Take_802.LargeImage"), System.Drawing.Image)
        Me.rb_Customer_Take_802.Name = "rb_Customer_Take_802"
        Me.rb_Customer_Take_802.SmallImage = CType(resources.GetObject("rb_Customer_Take_802.SmallImage"), System.Drawing.Image)
        Me.rb_Customer_Take_802.Text = "配套出库"
        '
        'rb_Backup_811
        '
        Me.rb_Backup_811.LargeImage = CType(resources.GetObject("rb_Backup_811.LargeImage"), System.Drawing.Image)
        Me.rb_Backup_811.Name = "rb_Backup_811"
        Me.rb_Backup_811.SmallImage = CType(resources.GetObject("rb_Backup_811.SmallImage"), System.Drawing.Image)
        Me.rb_Backup_811.Text = "备品出库"
        '
        'rb_AfterMarket_810
        '
        Me.rb_AfterMarket_810.LargeImage = CType(resources.GetObject("rb_AfterMarket_810.LargeImage"), System.Drawing.Image)
        Me.rb_AfterMarket_810.Name = "rb_AfterMarket_810"
        Me.rb_AfterMarket_810.SmallImage = CType(resources.GetObject("rb_AfterMarket_810.SmallImage"), System.Drawing.Image)
        Me.rb_AfterMarket_810.Text = "卖售后市场"
        '
        'rb_Replinish
        '
        Me.rb_Replinish.LargeImage = CType(resources.GetObject("rb_Replinish.LargeImage"), System.Drawing.Image)
        Me.rb_Replinish.Name = "rb_Replinish"
        Me.rb_Replinish.SmallImage = CType(resources.GetObject("rb_Replinish.SmallImage"), System.Drawing.Image)
        Me.rb_Replinish.Text = "补货"
        '
        'RibbonGroup23
        '
        Me.RibbonGroup23.Items.Add(Me.rbNormalToBak)
        Me.RibbonGroup23.Items.Add(Me.rbBakToNormal)
        Me.RibbonGroup23.Name = "RibbonGroup23"
        Me.RibbonGroup23.Text = "配套件/备件"
        '
        'rbNormalToBak
        '
        Me.rbNormalToBak.Name = "rbNormalToBak"
        Me.rbNormalToBak.SmallImage = CType(resources.GetObject("rbNormalToBak.SmallImage"), System.Drawing.Image)
        Me.rbNormalToBak.Text = "配套件->备件"
        '
        'rbBakToNormal
        '
        Me.rbBakToNormal.Name = "rbBakToNormal"
        Me.rbBakToNormal.SmallImage = CType(resources.GetObject("rbBakToNormal.SmallImage"), System.Drawing.Image)
        Me.rbBakToNormal.Text = "备件->配套件"
        '
        'RibbonGroup5
        '
        Me.RibbonGroup5.Items.Add(Me.rb_EC_812)
        Me.RibbonGroup5.Items.Add(Me.rb_ZeroIn_820)
        Me.RibbonGroup5.Items.Add(Me.rb_Warrant_817)
        Me.RibbonGroup5.Name = "RibbonGroup5"
        Me.RibbonGroup5.Text = "不合格入库"
        '
        'rb_EC_812
        '
        Me.rb_EC_812.LargeImage = CType(resources.GetObject("rb_EC_812.LargeImage"), System.Drawing.Image)
        Me.rb_EC_812.Name = "rb_EC_812"
        Me.rb_EC_812.SmallImage = CType(resources.GetObject("rb_EC_812.SmallImage"), System.Drawing.Image)
        Me.rb_EC_812.Text = "不合格挑拣"
        '
        'rb_ZeroIn_820
        '
        Me.rb_ZeroIn_820.LargeImage = CType(resources.GetObject("rb_ZeroIn_820.LargeImage"), System.Drawing.Image)
        Me.rb_ZeroIn_820.Name = "rb_ZeroIn_820"
        Me.rb_ZeroIn_820.SmallImage = CType(resources.GetObject("rb_ZeroIn_820.SmallImage"), System.Drawing.Image)
        Me.rb_ZeroIn_820.Text = "客户零公里退件"
        '
        'rb_Warrant_817
        '
        Me.rb_Warrant_817.LargeImage = CType(resources.GetObject("rb_Warrant_817.LargeImage"), System.Drawing.Image)
        Me.rb_Warrant_817.Name = "rb_Warrant_817"
        Me.rb_Warrant_817.SmallImage = CType(resources.GetObject("rb_Warrant_817.SmallImage"), System.Drawing.Image)
        Me.rb_Warrant_817.Text = "三包退货"
        '
        'RibbonGroup26
        '
        Me.RibbonGroup26.Items.Add(Me.rbCustomerReturnGoodStatus)
        Me.RibbonGroup26.Name = "RibbonGroup26"
        Me.RibbonGroup26.Text = "客户退货"
        '
        'rbCustomerReturnGoodStatus
        '
        Me.rbCustomerReturnGoodStatus.LargeImage = CType(resources.GetObject("rbCustomerReturnGoodStatus.LargeImage"), System.Drawing.Image)
        Me.rbCustomerReturnGoodStatus.Name = "rbCustomerReturnGoodStatus"
        Me.rbCustomerReturnGoodStatus.SmallImage = CType(resources.GetObject("rbCustomerReturnGoodStatus.SmallImage"), System.Drawing.Image)
        Me.rbCustomerReturnGoodStatus.Text = "客户退回(合格)"
        '
        'RibbonGroup6
        '
        Me.RibbonGroup6.Items.Add(Me.rb_ReturnToFactory_830)
        Me.RibbonGroup6.Name = "RibbonGroup6"
        Me.RibbonGroup6.Text = "退回工厂"
        '
        'rb_ReturnToFactory_830
        '
        Me.rb_ReturnToFactory_830.LargeImage = CType(resources.GetObject("rb_ReturnToFactory_830.LargeImage"), System.Drawing.Image)
        Me.rb_ReturnToFactory_830.Name = "rb_ReturnToFactory_830"
        Me.rb_ReturnToFactory_830.SmallImage = CType(resources.GetObject("rb_ReturnToFactory_830.SmallImage"), System.Drawing.Image)
        Me.rb_ReturnToFactory_830.Text = "发回工厂"
        '
        'RibbonGroup7
        '
        Me.RibbonGroup7.Items.Add(Me.rbChangeBelongCF)
        Me.RibbonGroup7.Items.Add(Me.rb_OtherIn_809)
        Me.RibbonGroup7.Items.Add(Me.rb_OtherOut_825)
        Me.RibbonGroup7.Name = "RibbonGroup7"
        Me.RibbonGroup7.Text = "其它"
        '
        'rbChangeBelongCF
        '
        Me.rbChangeBelongCF.LargeImage = CType(resources.GetObject("rbChangeBelongCF.LargeImage"), System.Drawing.Image)
        Me.rbChangeBelongCF.Name = "rbChangeBelongCF"
        Me.rbChangeBelongCF.SmallImage = CType(resources.GetObject("rbChangeBelongCF.SmallImage"), System.Drawing.Image)
        Me.rbChangeBelongCF.Text = "更改所属客户"
        '
        'rb_OtherIn_809
        '
        Me.rb_OtherIn_809.LargeImage = CType(resources.GetObject("rb_OtherIn_809.LargeImage"), System.Drawing.Image)
        Me.rb_OtherIn_809.Name = "rb_OtherIn_809"
        Me.rb_OtherIn_809.SmallImage = CType(resources.GetObject("rb_OtherIn_809.SmallImage"), System.Drawing.Image)
        Me.rb_OtherIn_809.Text = "其它入库"
        '
        'rb_OtherOut_825
        '
        Me.rb_OtherOut_825.LargeImage = CType(resources.GetObject("rb_OtherOut_825.LargeImage"), System.Drawing.Image)
        Me.rb_OtherOut_825.Name = "rb_OtherOut_825"
        Me.rb_OtherOut_825.SmallImage = CType(resources.GetObject("rb_OtherOut_825.SmallImage"), System.Drawing.Image)
        Me.rb_OtherOut_825.Text = "其它出库"
        '
        'RibbonGroup24
        '
        Me.RibbonGroup24.Items.Add(Me.rbExportGridExcel)
        Me.RibbonGroup24.Name = "RibbonGroup24"
        Me.RibbonGroup24.Text = "表格"
        '
        'rbExportGridExcel
        '
        Me.rbExportGridExcel.LargeImage = CType(resources.GetObject("rbExportGridExcel.LargeImage"), System.Drawing.Image)
        Me.rbExportGridExcel.Name = "rbExportGridExcel"
        Me.rbExportGridExcel.SmallImage = CType(resources.GetObject("rbExportGridExcel.SmallImage"), System.Drawing.Image)
        Me.rbExportGridExcel.Text = "导出表格"
        '
        'rtEdit
        '
        Me.rtEdit.Groups.Add(Me.RibbonGroup1)
        Me.rtEdit.Groups.Add(Me.RibbonGroup11)
        Me.rtEdit.Groups.Add(Me.RibbonGroup13)
        Me.rtEdit.Groups.Add(Me.RibbonGroup15)
        Me.rtEdit.Groups.Add(Me.RibbonGroup16)
        Me.rtEdit.Groups.Add(Me.RibbonGroup17)
        Me.rtEdit.Groups.Add(Me.RibbonGroup22)
        Me.rtEdit.Name = "rtEdit"
        Me.rtEdit.Text = "编辑单据"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Image = CType(resources.GetObject("RibbonGroup1.Image"), System.Drawing.Image)
        Me.RibbonGroup1.Items.Add(Me.rb_Modify_Sheet)
        Me.RibbonGroup1.Items.Add(Me.rb_Delete_Sheet)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "编辑"
        '
        'rb_Modify_Sheet
        '
        Me.rb_Modify_Sheet.LargeImage = CType(resources.GetObject("rb_Modify_Sheet.LargeImage"), System.Drawing.Image)
        Me.rb_Modify_Sheet.Name = "rb_Modify_Sheet"
        Me.rb_Modify_Sheet.SmallImage = CType(resources.GetObject("rb_Modify_Sheet.SmallImage"), System.Drawing.Image)
        Me.rb_Modify_Sheet.Text = "修改单据"
        '
        'rb_Delete_Sheet
        '
        Me.rb_Delete_Sheet.LargeImage = CType(resources.GetObject("rb_Delete_Sheet.LargeImage"), System.Drawing.Image)
        Me.rb_Delete_Sheet.Name = "rb_Delete_Sheet"
        Me.rb_Delete_Sheet.SmallImage = CType(resources.GetObject("rb_Delete_Sheet.SmallImage"), System.Drawing.Image)
        Me.rb_Delete_Sheet.Text = "删除单据"
        '
        'RibbonGroup11
        '
        Me.RibbonGroup11.Items.Add(Me.rbView_Sheet)
        Me.RibbonGroup11.Name = "RibbonGroup11"
        Me.RibbonGroup11.Text = "分组"
        '
        'rbView_Sheet
        '
        Me.rbView_Sheet.LargeImage = CType(resources.GetObject("rbView_Sheet.LargeImage"), System.Drawing.Image)
        Me.rbView_Sheet.Name = "rbView_Sheet"
        Me.rbView_Sheet.SmallImage = CType(resources.GetObject("rbView_Sheet.SmallImage"), System.Drawing.Image)
        Me.rbView_Sheet.Text = "查看单据"
        '
        'RibbonGroup13
        '
        Me.RibbonGroup13.Items.Add(Me.rb_AssembleSetup)
        Me.RibbonGroup13.Name = "RibbonGroup13"
        Me.RibbonGroup13.Text = "设置"
        '
        'rb_AssembleSetup
        '
        Me.rb_AssembleSetup.LargeImage = CType(resources.GetObject("rb_AssembleSetup.LargeImage"), System.Drawing.Image)
        Me.rb_AssembleSetup.Name = "rb_AssembleSetup"
        Me.rb_AssembleSetup.SmallImage = CType(resources.GetObject("rb_AssembleSetup.SmallImage"), System.Drawing.Image)
        Me.rb_AssembleSetup.Text = "简单组装设置"
        '
        'RibbonGroup15
        '
        Me.RibbonGroup15.Items.Add(Me.rbNewSheetTemplate)
        Me.RibbonGroup15.Items.Add(Me.rbModifyTemplate)
        Me.RibbonGroup15.Name = "RibbonGroup15"
        Me.RibbonGroup15.Text = "客户提货单"
        '
        'rbNewSheetTemplate
        '
        Me.rbNewSheetTemplate.LargeImage = CType(resources.GetObject("rbNewSheetTemplate.LargeImage"), System.Drawing.Image)
        Me.rbNewSheetTemplate.Name = "rbNewSheetTemplate"
        Me.rbNewSheetTemplate.SmallImage = CType(resources.GetObject("rbNewSheetTemplate.SmallImage"), System.Drawing.Image)
        Me.rbNewSheetTemplate.Text = "新建出库模板"
        '
        'rbModifyTemplate
        '
        Me.rbModifyTemplate.LargeImage = CType(resources.GetObject("rbModifyTemplate.LargeImage"), System.Drawing.Image)
        Me.rbModifyTemplate.Name = "rbModifyTemplate"
        Me.rbModifyTemplate.SmallImage = CType(resources.GetObject("rbModifyTemplate.SmallImage"), System.Drawing.Image)
        Me.rbModifyTemplate.Text = "修改出库单模板"
        '
        'RibbonGroup16
        '
        Me.RibbonGroup16.Items.Add(Me.rbUpdate_AcSO_PS_Err)
        Me.RibbonGroup16.Items.Add(Me.rbUpdate_AcSOVerERR)
        Me.RibbonGroup16.Items.Add(Me.rbRemoveUsedAcIn)
        Me.RibbonGroup16.Items.Add(Me.rbUpdateAcLeft)
        Me.RibbonGroup16.Name = "RibbonGroup16"
        Me.RibbonGroup16.Text = "修改"
        '
        'rbUpdate_AcSO_PS_Err
        '
        Me.rbUpdate_AcSO_PS_Err.LargeImage = CType(resources.GetObject("rbUpdate_AcSO_PS_Err.LargeImage"), System.Drawing.Image)
        Me.rbUpdate_AcSO_PS_Err.Name = "rbUpdate_AcSO_PS_Err"
        Me.rbUpdate_AcSO_PS_Err.SmallImage = CType(resources.GetObject("rbUpdate_AcSO_PS_Err.SmallImage"), System.Drawing.Image)
        Me.rbUpdate_AcSO_PS_Err.Text = "入库产品错误"
        '
        'rbUpdate_AcSOVerERR
        '
        Me.rbUpdate_AcSOVerERR.LargeImage = CType(resources.GetObject("rbUpdate_AcSOVerERR.LargeImage"), System.Drawing.Image)
        Me.rbUpdate_AcSOVerERR.Name = "rbUpdate_AcSOVerERR"
        Me.rbUpdate_AcSOVerERR.SmallImage = CType(resources.GetObject("rbUpdate_AcSOVerERR.SmallImage"), System.Drawing.Image)
        Me.rbUpdate_AcSOVerERR.Text = "入库版本更正"
        '
        'rbRemoveUsedAcIn
        '
        Me.rbRemoveUsedAcIn.LargeImage = CType(resources.GetObject("rbRemoveUsedAcIn.LargeImage"), System.Drawing.Image)
        Me.rbRemoveUsedAcIn.Name = "rbRemoveUsedAcIn"
        Me.rbRemoveUsedAcIn.SmallImage = CType(resources.GetObject("rbRemoveUsedAcIn.SmallImage"), System.Drawing.Image)
        Me.rbRemoveUsedAcIn.Text = "删除已使用的入库"
        Me.rbRemoveUsedAcIn.ToolTip = "从未使用库存替代出库，删除同一批次的相关入库出库"
        '
        'rbUpdateAcLeft
        '
        Me.rbUpdateAcLeft.LargeImage = CType(resources.GetObject("rbUpdateAcLeft.LargeImage"), System.Drawing.Image)
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
    End Sub

    Friend WithEvents tssStatusBar As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents C1RibbonMain As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents RibbonApplicationMenu1 As C1.Win.C1Ribbon.RibbonApplicationMenu
    Friend WithEvents RibbonBottomToolBar1 As C1.Win.C1Ribbon.RibbonBottomToolBar
    Friend WithEvents RibbonConfigToolBar1 As C1.Win.C1Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Friend WithEvents rbAcBooks As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cboAcBook As C1.Win.C1Ribbon.RibbonComboBox
    Friend WithEvents RibbonButton14 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rtAc_book As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents rtAccount As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents rbTitle_Ini_800 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup2 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rb_Arrive_801 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rb_Arrive_804 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rb_Assemble As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rb_Customer_Take_802 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rb_Backup_811 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rb_AfterMarket_810 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rtEdit As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup1 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rb_Modify_Sheet As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rb_Delete_Sheet As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rtSale As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup8 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbInputPrice As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbInputPriceByContract As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup10 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbSaleIni As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbSaleTooling As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbSaleOtherIn As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbSaleOtherOut As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rtReport As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup9 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents dpReport As C1.Win.C1Ribbon.RibbonDatePicker
    Friend WithEvents rbPreMonth As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbNextMonth As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator7 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbStat As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbSaleQualityFee As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbSaleOtherCopy As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbNormalToBak As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbBakToNormal As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rb_EC_812 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rb_ZeroIn_820 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rb_Warrant_817 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup3 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rb_ReturnToFactory_830 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup4 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonGroup5 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonGroup6 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonGroup7 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rb_OtherIn_809 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rb_OtherOut_825 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rb_AssembleSetup As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup11 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbView_Sheet As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup13 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblAc_Book As System.Windows.Forms.Label
    Friend WithEvents cdtSO As System.Windows.Forms.TabControl
    Friend WithEvents tpAc As System.Windows.Forms.TabPage
    Friend WithEvents fgAc As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpInv As System.Windows.Forms.TabPage
    Friend WithEvents fgInv As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpCheck As System.Windows.Forms.TabPage
    Friend WithEvents tpChart As System.Windows.Forms.TabPage
    Friend WithEvents tpCheckCustomer As System.Windows.Forms.TabPage
    Friend WithEvents tpInvoice As System.Windows.Forms.TabPage
    Friend WithEvents tpOnWay As System.Windows.Forms.TabPage
    Friend WithEvents tssRole As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents tssServer As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents lblSum As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents tssCompareShowInfo As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents tssCompany As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents rbDeleteInvoice As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rb_Deassemble As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonTopToolBar1 As C1.Win.C1Ribbon.RibbonTopToolBar
    Friend WithEvents rbNewInvoice As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbStat_CU_Group As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbUpdateInvoice As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents tpCheckBySum As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents tpCheckByDelivery As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents cdCheckSHB As C1.Win.C1Command.C1DockingTab
    Friend WithEvents rbcfgSaleValue_Editable As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbSR_Company As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents tpNullDelivery As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents UcDeliveryContent As ERP.ucDeliveryContent
    Friend WithEvents cfgDeliveryReceive As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpSOPlan As System.Windows.Forms.TabPage
    Friend WithEvents fgSOPlan As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents rbSR_Companys As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup18 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents dpSOPlan_Month As C1.Win.C1Ribbon.RibbonDatePicker
    Friend WithEvents rbSOPlan_NewMonth As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbSOPlan_ToDelete As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup19 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbSOPlan_InsertProduct As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbSOPlan_RemoveProduct As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator4 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbSOPlan_Recal As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup20 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbSOPlan_Release As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbSOPlan_RevokeRelease As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents tpCustomerNeed As System.Windows.Forms.TabPage
    Friend WithEvents rbExportExcel As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbExportExcelWan As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbMergeManySHB As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbMergeManySHB_Cu As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator8 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents tpCheckSHB As System.Windows.Forms.TabPage
    Friend WithEvents RibbonSeparator3 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbSaleOtherDelete As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator6 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbCheckReportWithDetailSum As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbCheckReportWithDetailSumStop As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbSaleOtherModify As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbInvoiceQueryDue As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator11 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbQueryInvoiceDateErr As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents tcCustomer As System.Windows.Forms.TabControl
    Friend WithEvents tpSalePrice As System.Windows.Forms.TabPage
    Friend WithEvents scSalePrice As System.Windows.Forms.SplitContainer
    Friend WithEvents txtPriceFilter As System.Windows.Forms.TextBox
    Friend WithEvents btnQueryPrice As System.Windows.Forms.Button
    Friend WithEvents cfgCP As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpSale As System.Windows.Forms.TabPage
    Friend WithEvents cfgSale As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnQuery_Sale As System.Windows.Forms.Button
    Friend WithEvents cboQuery_Sale_Date As System.Windows.Forms.ComboBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents cboSale_Filter As System.Windows.Forms.ComboBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents scChart As System.Windows.Forms.SplitContainer
    Friend WithEvents ctUse As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents btnWeekUseChart As System.Windows.Forms.Button
    Friend WithEvents scAc As System.Windows.Forms.SplitContainer
    Friend WithEvents btnRecent50 As System.Windows.Forms.Button
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents cboAccount_Date As System.Windows.Forms.ComboBox
    Friend WithEvents cboAc_Filter As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnAc_Filter As System.Windows.Forms.Button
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
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvCheckDelivery As System.Windows.Forms.DataGridView
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel_CheckByDeliveryTop As System.Windows.Forms.Panel
    Friend WithEvents btnCheckDelivery As System.Windows.Forms.Button
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents cboCheckDeliveryDate As System.Windows.Forms.ComboBox
    Friend WithEvents dgvCD_Out As System.Windows.Forms.DataGridView
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents dgvCD_In As System.Windows.Forms.DataGridView
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents btnArrive As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboDeliveryDate As System.Windows.Forms.ComboBox
    Friend WithEvents cboDeliveryFilter As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents btnQueryDelivery As System.Windows.Forms.Button
    Friend WithEvents cboDeliveryDoneOption As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnSetArriveDone As System.Windows.Forms.Button
    Friend WithEvents btnSetArriveDoneFalse As System.Windows.Forms.Button
    Friend WithEvents tpNGAc As System.Windows.Forms.TabPage
    Friend WithEvents scAcNG As System.Windows.Forms.SplitContainer
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboAccount_Date_NG As System.Windows.Forms.ComboBox
    Friend WithEvents cboAcNG_Filter As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnAcNG_Filter As System.Windows.Forms.Button
    Friend WithEvents dgvNullDelivery As System.Windows.Forms.DataGridView
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnAcIn_Without_Real_Delivery As System.Windows.Forms.Button
    Private WithEvents rbAcQueryOutDateErr As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents tpDeliveryWrongDate As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents scDeliveryDoneDateErr As System.Windows.Forms.SplitContainer
    Friend WithEvents btnQueryDeliveryDoneDateErr As System.Windows.Forms.Button
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Private WithEvents dgvDeliveryDoneDateErr As System.Windows.Forms.DataGridView
    Friend WithEvents tpFastOut As System.Windows.Forms.TabPage
    Friend WithEvents fgFastOut As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpCheckReturnToFactory As C1.Win.C1Command.C1DockingTabPage
    Private WithEvents dgvReturnToFactory As System.Windows.Forms.DataGridView
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents cboReFilter As System.Windows.Forms.ComboBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents dtpReEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpReStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnQueryReturnToFactory As System.Windows.Forms.Button
    Private WithEvents rbUpdate_AcSO_PS_Err As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents rbUpdate_AcSOVerERR As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents rbRemoveUsedAcIn As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents rbInvTM As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents dpInvTM As C1.Win.C1Ribbon.RibbonDatePicker
    Private WithEvents rbPreMonthInvTM As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents rbNextMonthInvTM As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents rbInvTM_Combine As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparator9 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents rbExportExcelInvTM As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparator10 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonGroup17 As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents rbTitleChange_SetOut_2_BackOut As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents rbTitleChange_BackOut_2_SetOut As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents rbUpdateAcLeft As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents rbSV_Invoice As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents rbRefreshInvoicedQty As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonGroup28 As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents rbCustomerReturnGoodStatus As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonGroup26 As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonGroup24 As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents rbExportGridExcel As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents rbChangeBelongCF As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonGroup27 As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents rbNewSaleReport As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents rbSR_WA_Bus As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonGroup12 As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonGroup14 As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents rbModifyDate As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents tpReport As System.Windows.Forms.TabPage
    Private WithEvents scReport As System.Windows.Forms.SplitContainer
    Private WithEvents lblReport As System.Windows.Forms.Label
    Private WithEvents tpCustomerTakeTemplate As System.Windows.Forms.TabPage
    Private WithEvents scOutTemplate As System.Windows.Forms.SplitContainer
    Private WithEvents dgvTemplateItem As System.Windows.Forms.DataGridView
    Private WithEvents Label16 As System.Windows.Forms.Label
    Private WithEvents dgvSheetTemplate As System.Windows.Forms.DataGridView
    Private WithEvents rbNewSheetTemplate As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents rbModifyTemplate As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonGroup15 As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents dgvRDetail As System.Windows.Forms.DataGridView
    Private WithEvents Label15 As System.Windows.Forms.Label
    Private WithEvents scReport_Detail As System.Windows.Forms.SplitContainer
    Private WithEvents fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents scDelivery As System.Windows.Forms.SplitContainer
    Private WithEvents scDelivery2 As System.Windows.Forms.SplitContainer
    Private WithEvents dgvDelivery As System.Windows.Forms.DataGridView
    Private WithEvents scDelivery_Out_In As System.Windows.Forms.SplitContainer
    Private WithEvents fgOnWay As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents cmfgOnWay As System.Windows.Forms.ContextMenuStrip
    Private WithEvents tsmCurrentRow_ShowData As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmHide_Done_Delivery As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents dgvInDetail As System.Windows.Forms.DataGridView
    Private WithEvents Panel_OnWay As System.Windows.Forms.Panel
    Private WithEvents Label29 As System.Windows.Forms.Label
    Private WithEvents dtpOnWaySD As System.Windows.Forms.DateTimePicker
    Private WithEvents dtpOnWayED As System.Windows.Forms.DateTimePicker
    Private WithEvents cboOnWayDesCF As System.Windows.Forms.ComboBox
    Private WithEvents Label28 As System.Windows.Forms.Label
    Private WithEvents btnOnWayArrive As System.Windows.Forms.Button
    Private WithEvents btnOnWayQuery As System.Windows.Forms.Button
    Private WithEvents tsmShowAllHidenCols As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents scInv As System.Windows.Forms.SplitContainer
    Private WithEvents Panel_Inv As System.Windows.Forms.Panel
    Private WithEvents Label52 As System.Windows.Forms.Label
    Private WithEvents btnInv_Filter As System.Windows.Forms.Button
    Private WithEvents txtOverDueDays As System.Windows.Forms.TextBox
    Private WithEvents dgvLot As System.Windows.Forms.DataGridView
    Private WithEvents scMyPros As System.Windows.Forms.SplitContainer
    Private WithEvents fgPros As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents Panel_Pros As System.Windows.Forms.Panel
    Private WithEvents btnQueryOut As System.Windows.Forms.Button
    Private WithEvents dtpOutSD As System.Windows.Forms.DateTimePicker
    Private WithEvents dtpOutED As System.Windows.Forms.DateTimePicker
    Private WithEvents Label31 As System.Windows.Forms.Label
    Private WithEvents Label32 As System.Windows.Forms.Label
    Private WithEvents cboOutCF As System.Windows.Forms.ComboBox
    Private WithEvents Label33 As System.Windows.Forms.Label
    Private WithEvents Label34 As System.Windows.Forms.Label
    Private WithEvents cboOutProgram As System.Windows.Forms.ComboBox
    Private WithEvents cboOutTitle As System.Windows.Forms.ComboBox
    Friend WithEvents RibbonSeparator5 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents btnLoadMyPros As System.Windows.Forms.Button
    Private WithEvents tpPro As System.Windows.Forms.TabPage
    Private WithEvents txtfgPros_Locate As System.Windows.Forms.TextBox
    Private WithEvents dgvCur_CF As System.Windows.Forms.DataGridView
    Private WithEvents Label13 As System.Windows.Forms.Label
    Private WithEvents scSale_Whole As System.Windows.Forms.SplitContainer
    Private WithEvents dgvCII As System.Windows.Forms.DataGridView
    Private WithEvents cfgSV_CII As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents Label14 As System.Windows.Forms.Label
    Private WithEvents Label40 As System.Windows.Forms.Label
    Private WithEvents Label41 As System.Windows.Forms.Label
    Private WithEvents scInvoices As System.Windows.Forms.SplitContainer
    Private WithEvents cfgInvoice As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents cfgInvoicePay As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents Label46 As System.Windows.Forms.Label
    Private WithEvents scInvoice_Detail As System.Windows.Forms.SplitContainer
    Private WithEvents scInvoice_Detail2 As System.Windows.Forms.SplitContainer
    Private WithEvents Label43 As System.Windows.Forms.Label
    Private WithEvents Label42 As System.Windows.Forms.Label
    Private WithEvents cboInvoiceFilter As System.Windows.Forms.ComboBox
    Private WithEvents btnNewInvoice As System.Windows.Forms.Button
    Private WithEvents btnInvoice_Customer As System.Windows.Forms.Button
    Private WithEvents cboInvoiceDate As System.Windows.Forms.ComboBox
    Private WithEvents btnInvoice_Customer_Union As System.Windows.Forms.Button
    Private WithEvents scChcekSale_Exe As System.Windows.Forms.SplitContainer
    Private WithEvents btnRegisterNotSV As System.Windows.Forms.Button
    Private WithEvents cfgChecked As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents Label12 As System.Windows.Forms.Label
    Private WithEvents btnRegisterSV As System.Windows.Forms.Button
    Private WithEvents cfgNotCheck As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents Label10 As System.Windows.Forms.Label
    Private WithEvents Label9 As System.Windows.Forms.Label
    Private WithEvents btnQueryToSale As System.Windows.Forms.Button
    Private WithEvents scCheckSale As System.Windows.Forms.SplitContainer
    Private WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents cboCheckDate As System.Windows.Forms.ComboBox
    Private WithEvents cboCheckFilter As System.Windows.Forms.ComboBox
    Private WithEvents btnQuery_Sale_Union As System.Windows.Forms.Button
    Private WithEvents fgInvTM As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents btnInvMTQuery As System.Windows.Forms.Button
    Private WithEvents txtInvMTQuery As System.Windows.Forms.TextBox
    Private WithEvents lblInvMTTitle As System.Windows.Forms.Label
    Private WithEvents tpInvTooMuch As System.Windows.Forms.TabPage
    Private WithEvents C1SplitContainer1 As C1.Win.C1SplitContainer.C1SplitContainer
    Private WithEvents C1SplitterPanel1 As C1.Win.C1SplitContainer.C1SplitterPanel
    Private WithEvents C1SplitterPanel2 As C1.Win.C1SplitContainer.C1SplitterPanel
    Private WithEvents img16 As System.Windows.Forms.ImageList
    Friend WithEvents rbUpdateLot_Source_LotID As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonGroup29 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rb_Replinish As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup23 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonGroup16 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonGroup22 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbMR_ByProduct As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rtInvTooMuch As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup25 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rtSOPlan As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonTab1 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup21 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cbCopyHeader As System.Windows.Forms.CheckBox
    Friend WithEvents lblAcInfo As System.Windows.Forms.Label
    Friend WithEvents cmAcHeader As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents lblAcNGInfo As System.Windows.Forms.Label
    Friend WithEvents fgAcNG As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtInv_Filter As System.Windows.Forms.TextBox
    Friend WithEvents lblLot As System.Windows.Forms.Label
    Friend WithEvents btnFormat_Delete As System.Windows.Forms.Button
    Friend WithEvents cbFormat_Italic As System.Windows.Forms.CheckBox
    Friend WithEvents cbFormat_Bold As System.Windows.Forms.CheckBox
    Friend WithEvents btnFormat_ForeColor_Default As System.Windows.Forms.Button
    Friend WithEvents btnFormat_ForeColor As System.Windows.Forms.Button
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents btnFormat_BackColor_Default As System.Windows.Forms.Button
    Friend WithEvents btnFormat_Apply As System.Windows.Forms.Button
    Friend WithEvents btnFormat_BackColor As System.Windows.Forms.Button
    Friend WithEvents lblMyPro_Format As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents btnfgPros_Locate As System.Windows.Forms.Button
    Friend WithEvents tpDelivery As System.Windows.Forms.TabPage
    Friend WithEvents btnfgOnway_locate As System.Windows.Forms.Button
    Friend WithEvents txtfgOnway_Locate As System.Windows.Forms.TextBox
    Friend WithEvents btnCheckOutDelivery As System.Windows.Forms.Button
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents cmFastOut As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmFO_Show_CurrentRow_AC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmFO_HideCurrentCol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmFO_Hide_NO_AC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmFO_Show_All As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cboFastOut_CF_Base As System.Windows.Forms.ComboBox
    Friend WithEvents btnfgFastOut_Locate As System.Windows.Forms.Button
    Friend WithEvents txtfgFastOut_Locate As System.Windows.Forms.TextBox
    Friend WithEvents lblCustomerPay As System.Windows.Forms.Label
    Friend WithEvents btnfgMR_Locate As System.Windows.Forms.Button
    Friend WithEvents txtfgMR_Locate As System.Windows.Forms.TextBox
    Friend WithEvents cbShowReportDetail As System.Windows.Forms.CheckBox
End Class
