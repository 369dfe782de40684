<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSR
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSR))
        Me.scReport = New System.Windows.Forms.SplitContainer()
        Me.btnfgMR_Locate = New System.Windows.Forms.Button()
        Me.txtfgMR_Locate = New System.Windows.Forms.TextBox()
        Me.cbShowReportDetail = New System.Windows.Forms.CheckBox()
        Me.lblReport = New System.Windows.Forms.Label()
        Me.scReport_Detail = New System.Windows.Forms.SplitContainer()
        Me.C1SplitContainer1 = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.C1SplitterPanel1 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgMR = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1SplitterPanel2 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgMrP = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.scDetail = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.PanelShowDetail = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgDetail = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblDetailTitle = New System.Windows.Forms.Label()
        Me.PanelDetailDes = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.txtColDes = New System.Windows.Forms.TextBox()
        Me.tssStatusBar = New C1.Win.C1Ribbon.C1StatusBar()
        Me.tssRole = New C1.Win.C1Ribbon.RibbonLabel()
        Me.tssServer = New C1.Win.C1Ribbon.RibbonLabel()
        Me.lblSum = New C1.Win.C1Ribbon.RibbonLabel()
        Me.tssCompareShowInfo = New C1.Win.C1Ribbon.RibbonLabel()
        Me.tssCompany = New C1.Win.C1Ribbon.RibbonLabel()
        Me.crSR = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.RibbonTab1 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup9 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.dpReport = New C1.Win.C1Ribbon.RibbonDatePicker()
        Me.rbPreMonth = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbNextMonth = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbQueryAgain = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator4 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbQueryShangHai = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryZenleVo = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator7 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.cboMoneyKind = New C1.Win.C1Ribbon.RibbonComboBox()
        Me.txtMoneyExchange = New C1.Win.C1Ribbon.RibbonTextBox()
        Me.rbUpdateRMBExchange = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator8 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbExportExcel = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbExportExcelProductOneCF = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbExportExcelProductPage = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbExportExcelProduct = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator5 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbMR_ByProduct = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator6 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbCheckReportWithDetailSum = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbCheckReportWithDetailSumStop = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator3 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbCheck_CF = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbCheck_PS = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbLoadSR = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbSaveSR = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTab2 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup3 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbShowCustomer = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbShowCF_ID = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonGroup4 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbShowCF = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbShowProgram = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbShowNO = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbShowItem_ID = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbShowProduct_ID = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbShowPS_ID = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbShowAbb = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbShowPartNo = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbShowVer = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbHideProCols = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup5 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbShowIO = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbShowInvoice = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbShowPay = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbShowCum = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        CType(Me.scReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scReport.Panel1.SuspendLayout()
        Me.scReport.Panel2.SuspendLayout()
        Me.scReport.SuspendLayout()
        CType(Me.scReport_Detail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scReport_Detail.Panel1.SuspendLayout()
        Me.scReport_Detail.Panel2.SuspendLayout()
        Me.scReport_Detail.SuspendLayout()
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitContainer1.SuspendLayout()
        Me.C1SplitterPanel1.SuspendLayout()
        CType(Me.fgMR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitterPanel2.SuspendLayout()
        CType(Me.fgMrP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.scDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDetail.SuspendLayout()
        Me.PanelShowDetail.SuspendLayout()
        CType(Me.fgDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelDetailDes.SuspendLayout()
        CType(Me.tssStatusBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.crSR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'scReport
        '
        Me.scReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scReport.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scReport.IsSplitterFixed = True
        Me.scReport.Location = New System.Drawing.Point(0, 155)
        Me.scReport.Name = "scReport"
        Me.scReport.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scReport.Panel1
        '
        Me.scReport.Panel1.Controls.Add(Me.btnfgMR_Locate)
        Me.scReport.Panel1.Controls.Add(Me.txtfgMR_Locate)
        Me.scReport.Panel1.Controls.Add(Me.cbShowReportDetail)
        Me.scReport.Panel1.Controls.Add(Me.lblReport)
        '
        'scReport.Panel2
        '
        Me.scReport.Panel2.Controls.Add(Me.scReport_Detail)
        Me.scReport.Size = New System.Drawing.Size(1320, 551)
        Me.scReport.SplitterDistance = 30
        Me.scReport.TabIndex = 1
        '
        'btnfgMR_Locate
        '
        Me.btnfgMR_Locate.Location = New System.Drawing.Point(425, 4)
        Me.btnfgMR_Locate.Name = "btnfgMR_Locate"
        Me.btnfgMR_Locate.Size = New System.Drawing.Size(60, 23)
        Me.btnfgMR_Locate.TabIndex = 44
        Me.btnfgMR_Locate.Text = "定位"
        Me.btnfgMR_Locate.UseVisualStyleBackColor = True
        '
        'txtfgMR_Locate
        '
        Me.txtfgMR_Locate.Location = New System.Drawing.Point(237, 4)
        Me.txtfgMR_Locate.Name = "txtfgMR_Locate"
        Me.txtfgMR_Locate.Size = New System.Drawing.Size(185, 21)
        Me.txtfgMR_Locate.TabIndex = 43
        '
        'cbShowReportDetail
        '
        Me.cbShowReportDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbShowReportDetail.AutoSize = True
        Me.cbShowReportDetail.Location = New System.Drawing.Point(1192, 8)
        Me.cbShowReportDetail.Name = "cbShowReportDetail"
        Me.cbShowReportDetail.Size = New System.Drawing.Size(120, 16)
        Me.cbShowReportDetail.TabIndex = 1
        Me.cbShowReportDetail.Text = "显示数据明细构成"
        Me.cbShowReportDetail.UseVisualStyleBackColor = True
        '
        'lblReport
        '
        Me.lblReport.AutoSize = True
        Me.lblReport.Location = New System.Drawing.Point(8, 8)
        Me.lblReport.Name = "lblReport"
        Me.lblReport.Size = New System.Drawing.Size(53, 12)
        Me.lblReport.TabIndex = 0
        Me.lblReport.Text = "统计报表"
        '
        'scReport_Detail
        '
        Me.scReport_Detail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scReport_Detail.Location = New System.Drawing.Point(0, 0)
        Me.scReport_Detail.Name = "scReport_Detail"
        '
        'scReport_Detail.Panel1
        '
        Me.scReport_Detail.Panel1.Controls.Add(Me.C1SplitContainer1)
        '
        'scReport_Detail.Panel2
        '
        Me.scReport_Detail.Panel2.Controls.Add(Me.scDetail)
        Me.scReport_Detail.Size = New System.Drawing.Size(1320, 517)
        Me.scReport_Detail.SplitterDistance = 939
        Me.scReport_Detail.TabIndex = 2
        '
        'C1SplitContainer1
        '
        Me.C1SplitContainer1.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.C1SplitContainer1.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.C1SplitContainer1.CollapsingAreaColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.C1SplitContainer1.CollapsingCueColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(164, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.C1SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1SplitContainer1.FixedLineColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.C1SplitContainer1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(59, Byte), Integer), CType(CType(59, Byte), Integer))
        Me.C1SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.C1SplitContainer1.Name = "C1SplitContainer1"
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel1)
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel2)
        Me.C1SplitContainer1.Size = New System.Drawing.Size(939, 517)
        Me.C1SplitContainer1.SplitterColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.C1SplitContainer1.TabIndex = 2
        Me.C1SplitContainer1.ToolTipGradient = CType(2, C1.Win.C1SplitContainer.ToolTipGradient)
        Me.C1SplitContainer1.UpdateNestedContainers = False
        Me.C1SplitContainer1.UseParentVisualStyle = False
        '
        'C1SplitterPanel1
        '
        Me.C1SplitterPanel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.C1SplitterPanel1.BorderColor = System.Drawing.Color.White
        Me.C1SplitterPanel1.Controls.Add(Me.fgMR)
        Me.C1SplitterPanel1.Height = 245
        Me.C1SplitterPanel1.Location = New System.Drawing.Point(0, 21)
        Me.C1SplitterPanel1.Name = "C1SplitterPanel1"
        Me.C1SplitterPanel1.Size = New System.Drawing.Size(939, 224)
        Me.C1SplitterPanel1.SizeRatio = 47.758!
        Me.C1SplitterPanel1.TabIndex = 0
        Me.C1SplitterPanel1.Text = "客户销售报表"
        '
        'fgMR
        '
        Me.fgMR.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgMR.AllowEditing = False
        Me.fgMR.AllowFiltering = True
        Me.fgMR.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.RestrictCols
        Me.fgMR.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.fgMR.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.fgMR.AutoClipboard = True
        Me.fgMR.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgMR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgMR.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgMR.Location = New System.Drawing.Point(0, 0)
        Me.fgMR.Name = "fgMR"
        Me.fgMR.Rows.DefaultSize = 20
        Me.fgMR.Rows.Fixed = 3
        Me.fgMR.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.DelayedScroll
        Me.fgMR.Size = New System.Drawing.Size(939, 224)
        Me.fgMR.StyleInfo = resources.GetString("fgMR.StyleInfo")
        Me.fgMR.TabIndex = 3
        '
        'C1SplitterPanel2
        '
        Me.C1SplitterPanel2.Controls.Add(Me.fgMrP)
        Me.C1SplitterPanel2.Height = 268
        Me.C1SplitterPanel2.Location = New System.Drawing.Point(0, 270)
        Me.C1SplitterPanel2.Name = "C1SplitterPanel2"
        Me.C1SplitterPanel2.Size = New System.Drawing.Size(939, 247)
        Me.C1SplitterPanel2.TabIndex = 1
        Me.C1SplitterPanel2.Text = "产品销售明细"
        '
        'fgMrP
        '
        Me.fgMrP.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgMrP.AllowEditing = False
        Me.fgMrP.AllowFiltering = True
        Me.fgMrP.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.RestrictCols
        Me.fgMrP.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.fgMrP.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.fgMrP.AutoClipboard = True
        Me.fgMrP.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgMrP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgMrP.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgMrP.Location = New System.Drawing.Point(0, 0)
        Me.fgMrP.Name = "fgMrP"
        Me.fgMrP.Rows.DefaultSize = 20
        Me.fgMrP.Rows.Fixed = 3
        Me.fgMrP.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.DelayedScroll
        Me.fgMrP.Size = New System.Drawing.Size(939, 247)
        Me.fgMrP.StyleInfo = resources.GetString("fgMrP.StyleInfo")
        Me.fgMrP.TabIndex = 4
        '
        'scDetail
        '
        Me.scDetail.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.scDetail.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.scDetail.CollapsingAreaColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.scDetail.CollapsingCueColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(164, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.scDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDetail.FixedLineColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.scDetail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(59, Byte), Integer), CType(CType(59, Byte), Integer))
        Me.scDetail.Location = New System.Drawing.Point(0, 0)
        Me.scDetail.Name = "scDetail"
        Me.scDetail.Panels.Add(Me.PanelShowDetail)
        Me.scDetail.Panels.Add(Me.PanelDetailDes)
        Me.scDetail.Size = New System.Drawing.Size(377, 517)
        Me.scDetail.SplitterColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.scDetail.TabIndex = 3
        Me.scDetail.ToolTipGradient = CType(2, C1.Win.C1SplitContainer.ToolTipGradient)
        '
        'PanelShowDetail
        '
        Me.PanelShowDetail.Controls.Add(Me.fgDetail)
        Me.PanelShowDetail.Controls.Add(Me.lblDetailTitle)
        Me.PanelShowDetail.Height = 384
        Me.PanelShowDetail.Location = New System.Drawing.Point(0, 0)
        Me.PanelShowDetail.Name = "PanelShowDetail"
        Me.PanelShowDetail.Size = New System.Drawing.Size(377, 384)
        Me.PanelShowDetail.SizeRatio = 74.772!
        Me.PanelShowDetail.TabIndex = 0
        '
        'fgDetail
        '
        Me.fgDetail.AllowEditing = False
        Me.fgDetail.AllowFiltering = True
        Me.fgDetail.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.fgDetail.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.fgDetail.AutoClipboard = True
        Me.fgDetail.AutoResize = True
        Me.fgDetail.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.fgDetail.ClipboardCopyMode = C1.Win.C1FlexGrid.ClipboardCopyModeEnum.DataOnly
        Me.fgDetail.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgDetail.Location = New System.Drawing.Point(0, 20)
        Me.fgDetail.Name = "fgDetail"
        Me.fgDetail.Rows.DefaultSize = 20
        Me.fgDetail.Size = New System.Drawing.Size(377, 364)
        Me.fgDetail.StyleInfo = resources.GetString("fgDetail.StyleInfo")
        Me.fgDetail.TabIndex = 2
        '
        'lblDetailTitle
        '
        Me.lblDetailTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDetailTitle.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblDetailTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblDetailTitle.Name = "lblDetailTitle"
        Me.lblDetailTitle.Size = New System.Drawing.Size(377, 20)
        Me.lblDetailTitle.TabIndex = 1
        Me.lblDetailTitle.Text = "数据明细构成"
        Me.lblDetailTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelDetailDes
        '
        Me.PanelDetailDes.Controls.Add(Me.txtColDes)
        Me.PanelDetailDes.Height = 129
        Me.PanelDetailDes.Location = New System.Drawing.Point(0, 409)
        Me.PanelDetailDes.Name = "PanelDetailDes"
        Me.PanelDetailDes.Size = New System.Drawing.Size(377, 108)
        Me.PanelDetailDes.TabIndex = 1
        Me.PanelDetailDes.Text = "列注释"
        '
        'txtColDes
        '
        Me.txtColDes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtColDes.Location = New System.Drawing.Point(0, 0)
        Me.txtColDes.Multiline = True
        Me.txtColDes.Name = "txtColDes"
        Me.txtColDes.Size = New System.Drawing.Size(377, 108)
        Me.txtColDes.TabIndex = 0
        '
        'tssStatusBar
        '
        Me.tssStatusBar.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.tssStatusBar.LeftPaneItems.Add(Me.tssRole)
        Me.tssStatusBar.LeftPaneItems.Add(Me.tssServer)
        Me.tssStatusBar.LeftPaneItems.Add(Me.lblSum)
        Me.tssStatusBar.LeftPaneItems.Add(Me.tssCompareShowInfo)
        Me.tssStatusBar.Location = New System.Drawing.Point(0, 706)
        Me.tssStatusBar.Name = "tssStatusBar"
        Me.tssStatusBar.RightPaneItems.Add(Me.tssCompany)
        Me.tssStatusBar.Size = New System.Drawing.Size(1320, 23)
        '
        'tssRole
        '
        Me.tssRole.Name = "tssRole"
        Me.tssRole.Text = "标签"
        '
        'tssServer
        '
        Me.tssServer.Name = "tssServer"
        Me.tssServer.Text = "标签"
        '
        'lblSum
        '
        Me.lblSum.Name = "lblSum"
        Me.lblSum.Text = "标签"
        '
        'tssCompareShowInfo
        '
        Me.tssCompareShowInfo.Name = "tssCompareShowInfo"
        Me.tssCompareShowInfo.Text = "标签"
        '
        'tssCompany
        '
        Me.tssCompany.Name = "tssCompany"
        Me.tssCompany.Text = "标签"
        '
        'crSR
        '
        Me.crSR.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.crSR.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.crSR.BottomToolBarHolder = Me.RibbonBottomToolBar1
        Me.crSR.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.crSR.Location = New System.Drawing.Point(0, 0)
        Me.crSR.Name = "crSR"
        Me.crSR.QatHolder = Me.RibbonQat1
        Me.crSR.Size = New System.Drawing.Size(1320, 155)
        Me.crSR.Tabs.Add(Me.RibbonTab1)
        Me.crSR.Tabs.Add(Me.RibbonTab2)
        Me.crSR.TopToolBarHolder = Me.RibbonTopToolBar1
        '
        'RibbonApplicationMenu1
        '
        Me.RibbonApplicationMenu1.LargeImage = My.Resources.Resources.Diamond_Orange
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
        'RibbonTab1
        '
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup9)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup1)
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "销售报表"
        '
        'RibbonGroup9
        '
        Me.RibbonGroup9.Items.Add(Me.dpReport)
        Me.RibbonGroup9.Items.Add(Me.rbPreMonth)
        Me.RibbonGroup9.Items.Add(Me.rbNextMonth)
        Me.RibbonGroup9.Items.Add(Me.RibbonSeparator1)
        Me.RibbonGroup9.Items.Add(Me.rbQueryAgain)
        Me.RibbonGroup9.Items.Add(Me.RibbonSeparator4)
        Me.RibbonGroup9.Items.Add(Me.rbQueryShangHai)
        Me.RibbonGroup9.Items.Add(Me.rbQueryZenleVo)
        Me.RibbonGroup9.Items.Add(Me.RibbonSeparator7)
        Me.RibbonGroup9.Items.Add(Me.cboMoneyKind)
        Me.RibbonGroup9.Items.Add(Me.txtMoneyExchange)
        Me.RibbonGroup9.Items.Add(Me.rbUpdateRMBExchange)
        Me.RibbonGroup9.Items.Add(Me.RibbonSeparator8)
        Me.RibbonGroup9.Items.Add(Me.rbExportExcel)
        Me.RibbonGroup9.Items.Add(Me.rbExportExcelProductOneCF)
        Me.RibbonGroup9.Items.Add(Me.rbExportExcelProductPage)
        Me.RibbonGroup9.Items.Add(Me.rbExportExcelProduct)
        Me.RibbonGroup9.Items.Add(Me.RibbonSeparator5)
        Me.RibbonGroup9.Items.Add(Me.rbMR_ByProduct)
        Me.RibbonGroup9.Items.Add(Me.RibbonSeparator6)
        Me.RibbonGroup9.Items.Add(Me.rbCheckReportWithDetailSum)
        Me.RibbonGroup9.Items.Add(Me.rbCheckReportWithDetailSumStop)
        Me.RibbonGroup9.Items.Add(Me.RibbonSeparator3)
        Me.RibbonGroup9.Items.Add(Me.rbCheck_CF)
        Me.RibbonGroup9.Items.Add(Me.rbCheck_PS)
        Me.RibbonGroup9.Name = "RibbonGroup9"
        Me.RibbonGroup9.Text = "销售报表"
        '
        'dpReport
        '
        Me.dpReport.Format = "yyyy-MM"
        Me.dpReport.Label = "指定月份"
        Me.dpReport.Name = "dpReport"
        Me.dpReport.TextAreaWidth = 80
        '
        'rbPreMonth
        '
        Me.rbPreMonth.LargeImage = CType(resources.GetObject("rbPreMonth.LargeImage"), System.Drawing.Image)
        Me.rbPreMonth.Name = "rbPreMonth"
        Me.rbPreMonth.SmallImage = CType(resources.GetObject("rbPreMonth.SmallImage"), System.Drawing.Image)
        Me.rbPreMonth.Text = "上一个月"
        '
        'rbNextMonth
        '
        Me.rbNextMonth.LargeImage = CType(resources.GetObject("rbNextMonth.LargeImage"), System.Drawing.Image)
        Me.rbNextMonth.Name = "rbNextMonth"
        Me.rbNextMonth.SmallImage = CType(resources.GetObject("rbNextMonth.SmallImage"), System.Drawing.Image)
        Me.rbNextMonth.Text = "下一个月"
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'rbQueryAgain
        '
        Me.rbQueryAgain.LargeImage = CType(resources.GetObject("rbQueryAgain.LargeImage"), System.Drawing.Image)
        Me.rbQueryAgain.Name = "rbQueryAgain"
        Me.rbQueryAgain.SmallImage = CType(resources.GetObject("rbQueryAgain.SmallImage"), System.Drawing.Image)
        Me.rbQueryAgain.Text = "统计报表"
        '
        'RibbonSeparator4
        '
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        '
        'rbQueryShangHai
        '
        Me.rbQueryShangHai.LargeImage = CType(resources.GetObject("rbQueryShangHai.LargeImage"), System.Drawing.Image)
        Me.rbQueryShangHai.Name = "rbQueryShangHai"
        Me.rbQueryShangHai.SmallImage = CType(resources.GetObject("rbQueryShangHai.SmallImage"), System.Drawing.Image)
        Me.rbQueryShangHai.Text = "雨刮上海安徽结算"
        '
        'rbQueryZenleVo
        '
        Me.rbQueryZenleVo.LargeImage = CType(resources.GetObject("rbQueryZenleVo.LargeImage"), System.Drawing.Image)
        Me.rbQueryZenleVo.Name = "rbQueryZenleVo"
        Me.rbQueryZenleVo.SmallImage = CType(resources.GetObject("rbQueryZenleVo.SmallImage"), System.Drawing.Image)
        Me.rbQueryZenleVo.Text = "雨刮瑞安结算"
        '
        'RibbonSeparator7
        '
        Me.RibbonSeparator7.Name = "RibbonSeparator7"
        '
        'cboMoneyKind
        '
        Me.cboMoneyKind.Label = "币种"
        Me.cboMoneyKind.Name = "cboMoneyKind"
        '
        'txtMoneyExchange
        '
        Me.txtMoneyExchange.Label = "汇率"
        Me.txtMoneyExchange.Name = "txtMoneyExchange"
        Me.txtMoneyExchange.TextAreaWidth = 92
        '
        'rbUpdateRMBExchange
        '
        Me.rbUpdateRMBExchange.LargeImage = CType(resources.GetObject("rbUpdateRMBExchange.LargeImage"), System.Drawing.Image)
        Me.rbUpdateRMBExchange.Name = "rbUpdateRMBExchange"
        Me.rbUpdateRMBExchange.SmallImage = CType(resources.GetObject("rbUpdateRMBExchange.SmallImage"), System.Drawing.Image)
        Me.rbUpdateRMBExchange.Text = "更新汇率"
        '
        'RibbonSeparator8
        '
        Me.RibbonSeparator8.Name = "RibbonSeparator8"
        '
        'rbExportExcel
        '
        Me.rbExportExcel.LargeImage = CType(resources.GetObject("rbExportExcel.LargeImage"), System.Drawing.Image)
        Me.rbExportExcel.Name = "rbExportExcel"
        Me.rbExportExcel.SmallImage = CType(resources.GetObject("rbExportExcel.SmallImage"), System.Drawing.Image)
        Me.rbExportExcel.Text = "客户销售报表另存为Excel"
        '
        'rbExportExcelProductOneCF
        '
        Me.rbExportExcelProductOneCF.LargeImage = CType(resources.GetObject("rbExportExcelProductOneCF.LargeImage"), System.Drawing.Image)
        Me.rbExportExcelProductOneCF.Name = "rbExportExcelProductOneCF"
        Me.rbExportExcelProductOneCF.SmallImage = CType(resources.GetObject("rbExportExcelProductOneCF.SmallImage"), System.Drawing.Image)
        Me.rbExportExcelProductOneCF.Text = "单客户产品销售明细另存为Excel"
        '
        'rbExportExcelProductPage
        '
        Me.rbExportExcelProductPage.LargeImage = CType(resources.GetObject("rbExportExcelProductPage.LargeImage"), System.Drawing.Image)
        Me.rbExportExcelProductPage.Name = "rbExportExcelProductPage"
        Me.rbExportExcelProductPage.SmallImage = CType(resources.GetObject("rbExportExcelProductPage.SmallImage"), System.Drawing.Image)
        Me.rbExportExcelProductPage.Text = "分页产品销售明细另存为Excel"
        '
        'rbExportExcelProduct
        '
        Me.rbExportExcelProduct.LargeImage = CType(resources.GetObject("rbExportExcelProduct.LargeImage"), System.Drawing.Image)
        Me.rbExportExcelProduct.Name = "rbExportExcelProduct"
        Me.rbExportExcelProduct.SmallImage = CType(resources.GetObject("rbExportExcelProduct.SmallImage"), System.Drawing.Image)
        Me.rbExportExcelProduct.Text = "联合产品销售明细另存为Excel"
        '
        'RibbonSeparator5
        '
        Me.RibbonSeparator5.Name = "RibbonSeparator5"
        '
        'rbMR_ByProduct
        '
        Me.rbMR_ByProduct.LargeImage = CType(resources.GetObject("rbMR_ByProduct.LargeImage"), System.Drawing.Image)
        Me.rbMR_ByProduct.Name = "rbMR_ByProduct"
        Me.rbMR_ByProduct.SmallImage = CType(resources.GetObject("rbMR_ByProduct.SmallImage"), System.Drawing.Image)
        Me.rbMR_ByProduct.Text = "按产品统计"
        '
        'RibbonSeparator6
        '
        Me.RibbonSeparator6.Name = "RibbonSeparator6"
        '
        'rbCheckReportWithDetailSum
        '
        Me.rbCheckReportWithDetailSum.LargeImage = CType(resources.GetObject("rbCheckReportWithDetailSum.LargeImage"), System.Drawing.Image)
        Me.rbCheckReportWithDetailSum.Name = "rbCheckReportWithDetailSum"
        Me.rbCheckReportWithDetailSum.SmallImage = CType(resources.GetObject("rbCheckReportWithDetailSum.SmallImage"), System.Drawing.Image)
        Me.rbCheckReportWithDetailSum.Text = "报表与明细核对"
        '
        'rbCheckReportWithDetailSumStop
        '
        Me.rbCheckReportWithDetailSumStop.LargeImage = CType(resources.GetObject("rbCheckReportWithDetailSumStop.LargeImage"), System.Drawing.Image)
        Me.rbCheckReportWithDetailSumStop.Name = "rbCheckReportWithDetailSumStop"
        Me.rbCheckReportWithDetailSumStop.SmallImage = CType(resources.GetObject("rbCheckReportWithDetailSumStop.SmallImage"), System.Drawing.Image)
        Me.rbCheckReportWithDetailSumStop.Text = "停止核对"
        '
        'RibbonSeparator3
        '
        Me.RibbonSeparator3.Name = "RibbonSeparator3"
        '
        'rbCheck_CF
        '
        Me.rbCheck_CF.LargeImage = CType(resources.GetObject("rbCheck_CF.LargeImage"), System.Drawing.Image)
        Me.rbCheck_CF.Name = "rbCheck_CF"
        Me.rbCheck_CF.SmallImage = CType(resources.GetObject("rbCheck_CF.SmallImage"), System.Drawing.Image)
        Me.rbCheck_CF.Text = "基本检查(客户)"
        '
        'rbCheck_PS
        '
        Me.rbCheck_PS.LargeImage = CType(resources.GetObject("rbCheck_PS.LargeImage"), System.Drawing.Image)
        Me.rbCheck_PS.Name = "rbCheck_PS"
        Me.rbCheck_PS.SmallImage = CType(resources.GetObject("rbCheck_PS.SmallImage"), System.Drawing.Image)
        Me.rbCheck_PS.Text = "基本检查(产品)"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.rbLoadSR)
        Me.RibbonGroup1.Items.Add(Me.rbSaveSR)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "已保存销售报表"
        '
        'rbLoadSR
        '
        Me.rbLoadSR.LargeImage = CType(resources.GetObject("rbLoadSR.LargeImage"), System.Drawing.Image)
        Me.rbLoadSR.Name = "rbLoadSR"
        Me.rbLoadSR.SmallImage = CType(resources.GetObject("rbLoadSR.SmallImage"), System.Drawing.Image)
        Me.rbLoadSR.Text = "加载报表"
        '
        'rbSaveSR
        '
        Me.rbSaveSR.LargeImage = CType(resources.GetObject("rbSaveSR.LargeImage"), System.Drawing.Image)
        Me.rbSaveSR.Name = "rbSaveSR"
        Me.rbSaveSR.SmallImage = CType(resources.GetObject("rbSaveSR.SmallImage"), System.Drawing.Image)
        Me.rbSaveSR.Text = "保存报表"
        '
        'RibbonTab2
        '
        Me.RibbonTab2.Groups.Add(Me.RibbonGroup3)
        Me.RibbonTab2.Groups.Add(Me.RibbonGroup4)
        Me.RibbonTab2.Groups.Add(Me.RibbonGroup5)
        Me.RibbonTab2.Name = "RibbonTab2"
        Me.RibbonTab2.Text = "显示选项"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.Items.Add(Me.rbShowCustomer)
        Me.RibbonGroup3.Items.Add(Me.rbShowCF_ID)
        Me.RibbonGroup3.Name = "RibbonGroup3"
        Me.RibbonGroup3.Text = "客户表"
        '
        'rbShowCustomer
        '
        Me.rbShowCustomer.Name = "rbShowCustomer"
        Me.rbShowCustomer.Pressed = True
        Me.rbShowCustomer.SmallImage = CType(resources.GetObject("rbShowCustomer.SmallImage"), System.Drawing.Image)
        Me.rbShowCustomer.Text = "客户集团"
        '
        'rbShowCF_ID
        '
        Me.rbShowCF_ID.Name = "rbShowCF_ID"
        Me.rbShowCF_ID.Pressed = True
        Me.rbShowCF_ID.SmallImage = CType(resources.GetObject("rbShowCF_ID.SmallImage"), System.Drawing.Image)
        Me.rbShowCF_ID.Text = "CF_ID"
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Items.Add(Me.rbShowCF)
        Me.RibbonGroup4.Items.Add(Me.rbShowProgram)
        Me.RibbonGroup4.Items.Add(Me.rbShowNO)
        Me.RibbonGroup4.Items.Add(Me.rbShowItem_ID)
        Me.RibbonGroup4.Items.Add(Me.rbShowProduct_ID)
        Me.RibbonGroup4.Items.Add(Me.rbShowPS_ID)
        Me.RibbonGroup4.Items.Add(Me.rbShowAbb)
        Me.RibbonGroup4.Items.Add(Me.rbShowPartNo)
        Me.RibbonGroup4.Items.Add(Me.rbShowVer)
        Me.RibbonGroup4.Items.Add(Me.RibbonSeparator2)
        Me.RibbonGroup4.Items.Add(Me.rbHideProCols)
        Me.RibbonGroup4.Name = "RibbonGroup4"
        Me.RibbonGroup4.Text = "产品表"
        '
        'rbShowCF
        '
        Me.rbShowCF.Name = "rbShowCF"
        Me.rbShowCF.Pressed = True
        Me.rbShowCF.SmallImage = CType(resources.GetObject("rbShowCF.SmallImage"), System.Drawing.Image)
        Me.rbShowCF.Text = "客户"
        '
        'rbShowProgram
        '
        Me.rbShowProgram.Name = "rbShowProgram"
        Me.rbShowProgram.Pressed = True
        Me.rbShowProgram.SmallImage = CType(resources.GetObject("rbShowProgram.SmallImage"), System.Drawing.Image)
        Me.rbShowProgram.Text = "项目"
        '
        'rbShowNO
        '
        Me.rbShowNO.Name = "rbShowNO"
        Me.rbShowNO.Pressed = True
        Me.rbShowNO.SmallImage = CType(resources.GetObject("rbShowNO.SmallImage"), System.Drawing.Image)
        Me.rbShowNO.Text = "No"
        '
        'rbShowItem_ID
        '
        Me.rbShowItem_ID.Name = "rbShowItem_ID"
        Me.rbShowItem_ID.Pressed = True
        Me.rbShowItem_ID.SmallImage = CType(resources.GetObject("rbShowItem_ID.SmallImage"), System.Drawing.Image)
        Me.rbShowItem_ID.Text = "Item_ID"
        '
        'rbShowProduct_ID
        '
        Me.rbShowProduct_ID.Name = "rbShowProduct_ID"
        Me.rbShowProduct_ID.Pressed = True
        Me.rbShowProduct_ID.SmallImage = CType(resources.GetObject("rbShowProduct_ID.SmallImage"), System.Drawing.Image)
        Me.rbShowProduct_ID.Text = "Product_ID"
        '
        'rbShowPS_ID
        '
        Me.rbShowPS_ID.Name = "rbShowPS_ID"
        Me.rbShowPS_ID.Pressed = True
        Me.rbShowPS_ID.SmallImage = CType(resources.GetObject("rbShowPS_ID.SmallImage"), System.Drawing.Image)
        Me.rbShowPS_ID.Text = "PS_ID"
        '
        'rbShowAbb
        '
        Me.rbShowAbb.Name = "rbShowAbb"
        Me.rbShowAbb.Pressed = True
        Me.rbShowAbb.SmallImage = CType(resources.GetObject("rbShowAbb.SmallImage"), System.Drawing.Image)
        Me.rbShowAbb.Text = "编码"
        '
        'rbShowPartNo
        '
        Me.rbShowPartNo.Name = "rbShowPartNo"
        Me.rbShowPartNo.Pressed = True
        Me.rbShowPartNo.SmallImage = CType(resources.GetObject("rbShowPartNo.SmallImage"), System.Drawing.Image)
        Me.rbShowPartNo.Text = "客户图号"
        '
        'rbShowVer
        '
        Me.rbShowVer.Name = "rbShowVer"
        Me.rbShowVer.Pressed = True
        Me.rbShowVer.SmallImage = CType(resources.GetObject("rbShowVer.SmallImage"), System.Drawing.Image)
        Me.rbShowVer.Text = "版本"
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'rbHideProCols
        '
        Me.rbHideProCols.LargeImage = CType(resources.GetObject("rbHideProCols.LargeImage"), System.Drawing.Image)
        Me.rbHideProCols.Name = "rbHideProCols"
        Me.rbHideProCols.SmallImage = CType(resources.GetObject("rbHideProCols.SmallImage"), System.Drawing.Image)
        Me.rbHideProCols.Text = "精简产品显示"
        '
        'RibbonGroup5
        '
        Me.RibbonGroup5.Items.Add(Me.rbShowIO)
        Me.RibbonGroup5.Items.Add(Me.rbShowInvoice)
        Me.RibbonGroup5.Items.Add(Me.rbShowPay)
        Me.RibbonGroup5.Items.Add(Me.rbShowCum)
        Me.RibbonGroup5.Name = "RibbonGroup5"
        Me.RibbonGroup5.Text = "公共"
        '
        'rbShowIO
        '
        Me.rbShowIO.LargeImage = CType(resources.GetObject("rbShowIO.LargeImage"), System.Drawing.Image)
        Me.rbShowIO.Name = "rbShowIO"
        Me.rbShowIO.Pressed = True
        Me.rbShowIO.SmallImage = CType(resources.GetObject("rbShowIO.SmallImage"), System.Drawing.Image)
        Me.rbShowIO.Text = "出入库"
        '
        'rbShowInvoice
        '
        Me.rbShowInvoice.LargeImage = CType(resources.GetObject("rbShowInvoice.LargeImage"), System.Drawing.Image)
        Me.rbShowInvoice.Name = "rbShowInvoice"
        Me.rbShowInvoice.Pressed = True
        Me.rbShowInvoice.SmallImage = CType(resources.GetObject("rbShowInvoice.SmallImage"), System.Drawing.Image)
        Me.rbShowInvoice.Text = "结算开票"
        '
        'rbShowPay
        '
        Me.rbShowPay.LargeImage = CType(resources.GetObject("rbShowPay.LargeImage"), System.Drawing.Image)
        Me.rbShowPay.Name = "rbShowPay"
        Me.rbShowPay.Pressed = True
        Me.rbShowPay.SmallImage = CType(resources.GetObject("rbShowPay.SmallImage"), System.Drawing.Image)
        Me.rbShowPay.Text = "应收款"
        '
        'rbShowCum
        '
        Me.rbShowCum.LargeImage = CType(resources.GetObject("rbShowCum.LargeImage"), System.Drawing.Image)
        Me.rbShowCum.Name = "rbShowCum"
        Me.rbShowCum.Pressed = True
        Me.rbShowCum.SmallImage = CType(resources.GetObject("rbShowCum.SmallImage"), System.Drawing.Image)
        Me.rbShowCum.Text = "年度累计"
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'frmSR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1320, 729)
        Me.Controls.Add(Me.scReport)
        Me.Controls.Add(Me.tssStatusBar)
        Me.Controls.Add(Me.crSR)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSR"
        Me.Text = "销售月报表"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.scReport.Panel1.ResumeLayout(False)
        Me.scReport.Panel1.PerformLayout()
        Me.scReport.Panel2.ResumeLayout(False)
        CType(Me.scReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scReport.ResumeLayout(False)
        Me.scReport_Detail.Panel1.ResumeLayout(False)
        Me.scReport_Detail.Panel2.ResumeLayout(False)
        CType(Me.scReport_Detail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scReport_Detail.ResumeLayout(False)
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitContainer1.ResumeLayout(False)
        Me.C1SplitterPanel1.ResumeLayout(False)
        CType(Me.fgMR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitterPanel2.ResumeLayout(False)
        CType(Me.fgMrP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.scDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDetail.ResumeLayout(False)
        Me.PanelShowDetail.ResumeLayout(False)
        CType(Me.fgDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelDetailDes.ResumeLayout(False)
        Me.PanelDetailDes.PerformLayout()
        CType(Me.tssStatusBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.crSR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents scReport As System.Windows.Forms.SplitContainer
    Friend WithEvents btnfgMR_Locate As System.Windows.Forms.Button
    Friend WithEvents txtfgMR_Locate As System.Windows.Forms.TextBox
    Friend WithEvents cbShowReportDetail As System.Windows.Forms.CheckBox
    Friend WithEvents lblReport As System.Windows.Forms.Label
    Friend WithEvents scReport_Detail As System.Windows.Forms.SplitContainer
    Friend WithEvents lblDetailTitle As System.Windows.Forms.Label
    Friend WithEvents tssStatusBar As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents tssRole As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents tssServer As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents lblSum As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents tssCompareShowInfo As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents tssCompany As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents C1SplitContainer1 As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents C1SplitterPanel1 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents C1SplitterPanel2 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgDetail As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents scDetail As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents PanelShowDetail As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents txtColDes As System.Windows.Forms.TextBox
    Friend WithEvents crSR As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents RibbonApplicationMenu1 As C1.Win.C1Ribbon.RibbonApplicationMenu
    Friend WithEvents RibbonBottomToolBar1 As C1.Win.C1Ribbon.RibbonBottomToolBar
    Friend WithEvents RibbonConfigToolBar1 As C1.Win.C1Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Friend WithEvents RibbonTab1 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup1 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonTopToolBar1 As C1.Win.C1Ribbon.RibbonTopToolBar
    Friend WithEvents rbLoadSR As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbSaveSR As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup9 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents dpReport As C1.Win.C1Ribbon.RibbonDatePicker
    Friend WithEvents rbPreMonth As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbNextMonth As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator7 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonSeparator8 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbExportExcel As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbExportExcelProduct As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator5 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbMR_ByProduct As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator6 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbCheckReportWithDetailSum As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbCheckReportWithDetailSumStop As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cboMoneyKind As C1.Win.C1Ribbon.RibbonComboBox
    Friend WithEvents txtMoneyExchange As C1.Win.C1Ribbon.RibbonTextBox
    Friend WithEvents RibbonTab2 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup3 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonGroup4 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonGroup5 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbShowCustomer As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbShowCF_ID As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbShowItem_ID As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbShowProduct_ID As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbShowPS_ID As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbShowAbb As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbShowPartNo As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbShowVer As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbShowCF As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbShowProgram As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbShowNO As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbExportExcelProductPage As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbExportExcelProductOneCF As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbQueryAgain As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbUpdateRMBExchange As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbShowIO As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbShowInvoice As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbShowPay As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbShowCum As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbCheck_CF As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbCheck_PS As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbHideProCols As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator3 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbQueryZenleVo As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator4 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbQueryShangHai As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents fgMrP As C1.Win.C1FlexGrid.C1FlexGrid
End Class
