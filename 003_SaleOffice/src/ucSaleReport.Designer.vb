<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSaleReport
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucSaleReport))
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
        Me.SuspendLayout()
        '
        'scReport
        '
        Me.scReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scReport.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scReport.IsSplitterFixed = True
        Me.scReport.Location = New System.Drawing.Point(0, 0)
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
        Me.scReport.Size = New System.Drawing.Size(888, 461)
        Me.scReport.SplitterDistance = 30
        Me.scReport.TabIndex = 2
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
        Me.cbShowReportDetail.Location = New System.Drawing.Point(760, 8)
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
        Me.scReport_Detail.Size = New System.Drawing.Size(888, 427)
        Me.scReport_Detail.SplitterDistance = 631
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
        Me.C1SplitContainer1.Size = New System.Drawing.Size(631, 427)
        Me.C1SplitContainer1.SplitterColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.C1SplitContainer1.TabIndex = 2
        Me.C1SplitContainer1.ToolTipGradient = C1.Win.C1SplitContainer.ToolTipGradient.Silver
        Me.C1SplitContainer1.UpdateNestedContainers = False
        Me.C1SplitContainer1.UseParentVisualStyle = False
        '
        'C1SplitterPanel1
        '
        Me.C1SplitterPanel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.C1SplitterPanel1.BorderColor = System.Drawing.Color.White
        Me.C1SplitterPanel1.Controls.Add(Me.fgMR)
        Me.C1SplitterPanel1.Height = 202
        Me.C1SplitterPanel1.Location = New System.Drawing.Point(0, 21)
        Me.C1SplitterPanel1.Name = "C1SplitterPanel1"
        Me.C1SplitterPanel1.Size = New System.Drawing.Size(631, 181)
        Me.C1SplitterPanel1.SizeRatio = 47.758R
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
        Me.fgMR.Size = New System.Drawing.Size(631, 181)
        Me.fgMR.StyleInfo = resources.GetString("fgMR.StyleInfo")
        Me.fgMR.TabIndex = 3
        '
        'C1SplitterPanel2
        '
        Me.C1SplitterPanel2.Controls.Add(Me.fgMrP)
        Me.C1SplitterPanel2.Height = 221
        Me.C1SplitterPanel2.Location = New System.Drawing.Point(0, 227)
        Me.C1SplitterPanel2.Name = "C1SplitterPanel2"
        Me.C1SplitterPanel2.Size = New System.Drawing.Size(631, 200)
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
        Me.fgMrP.Size = New System.Drawing.Size(631, 200)
        Me.fgMrP.StyleInfo = resources.GetString("fgMrP.StyleInfo")
        Me.fgMrP.TabIndex = 2
        Me.fgMrP.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Silver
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
        Me.scDetail.Size = New System.Drawing.Size(253, 427)
        Me.scDetail.SplitterColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.scDetail.TabIndex = 3
        Me.scDetail.ToolTipGradient = C1.Win.C1SplitContainer.ToolTipGradient.Silver
        '
        'PanelShowDetail
        '
        Me.PanelShowDetail.Controls.Add(Me.fgDetail)
        Me.PanelShowDetail.Controls.Add(Me.lblDetailTitle)
        Me.PanelShowDetail.Height = 316
        Me.PanelShowDetail.Location = New System.Drawing.Point(0, 0)
        Me.PanelShowDetail.Name = "PanelShowDetail"
        Me.PanelShowDetail.Size = New System.Drawing.Size(253, 316)
        Me.PanelShowDetail.SizeRatio = 74.772R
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
        Me.fgDetail.Size = New System.Drawing.Size(253, 296)
        Me.fgDetail.StyleInfo = resources.GetString("fgDetail.StyleInfo")
        Me.fgDetail.TabIndex = 2
        '
        'lblDetailTitle
        '
        Me.lblDetailTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDetailTitle.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblDetailTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblDetailTitle.Name = "lblDetailTitle"
        Me.lblDetailTitle.Size = New System.Drawing.Size(253, 20)
        Me.lblDetailTitle.TabIndex = 1
        Me.lblDetailTitle.Text = "数据明细构成"
        Me.lblDetailTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelDetailDes
        '
        Me.PanelDetailDes.Controls.Add(Me.txtColDes)
        Me.PanelDetailDes.Height = 107
        Me.PanelDetailDes.Location = New System.Drawing.Point(0, 341)
        Me.PanelDetailDes.Name = "PanelDetailDes"
        Me.PanelDetailDes.Size = New System.Drawing.Size(253, 86)
        Me.PanelDetailDes.TabIndex = 1
        Me.PanelDetailDes.Text = "列注释"
        '
        'txtColDes
        '
        Me.txtColDes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtColDes.Location = New System.Drawing.Point(0, 0)
        Me.txtColDes.Multiline = True
        Me.txtColDes.Name = "txtColDes"
        Me.txtColDes.Size = New System.Drawing.Size(253, 86)
        Me.txtColDes.TabIndex = 0
        '
        'tssStatusBar
        '
        Me.tssStatusBar.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.tssStatusBar.LeftPaneItems.Add(Me.tssRole)
        Me.tssStatusBar.LeftPaneItems.Add(Me.tssServer)
        Me.tssStatusBar.LeftPaneItems.Add(Me.lblSum)
        Me.tssStatusBar.LeftPaneItems.Add(Me.tssCompareShowInfo)
        Me.tssStatusBar.Location = New System.Drawing.Point(0, 461)
        Me.tssStatusBar.Name = "tssStatusBar"
        Me.tssStatusBar.RightPaneItems.Add(Me.tssCompany)
        Me.tssStatusBar.Size = New System.Drawing.Size(888, 23)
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
        'ucSaleReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.scReport)
        Me.Controls.Add(Me.tssStatusBar)
        Me.Name = "ucSaleReport"
        Me.Size = New System.Drawing.Size(888, 484)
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
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents scReport As System.Windows.Forms.SplitContainer
    Friend WithEvents btnfgMR_Locate As System.Windows.Forms.Button
    Friend WithEvents txtfgMR_Locate As System.Windows.Forms.TextBox
    Friend WithEvents cbShowReportDetail As System.Windows.Forms.CheckBox
    Friend WithEvents lblReport As System.Windows.Forms.Label
    Friend WithEvents scReport_Detail As System.Windows.Forms.SplitContainer
    Friend WithEvents C1SplitContainer1 As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents C1SplitterPanel1 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents C1SplitterPanel2 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgMrP As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents scDetail As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents PanelShowDetail As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgDetail As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblDetailTitle As System.Windows.Forms.Label
    Friend WithEvents PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents txtColDes As System.Windows.Forms.TextBox
    Friend WithEvents tssStatusBar As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents tssRole As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents tssServer As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents lblSum As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents tssCompareShowInfo As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents tssCompany As C1.Win.C1Ribbon.RibbonLabel

End Class
