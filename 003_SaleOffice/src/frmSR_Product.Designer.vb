<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSR_Product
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSR_Product))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.cbShowReportDetail = New System.Windows.Forms.CheckBox
        Me.scReport_Detail = New System.Windows.Forms.SplitContainer
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.fgMR = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.c1Chart1 = New C1.Win.C1Chart.C1Chart
        Me.fgDetail = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.Label15 = New System.Windows.Forms.Label
        Me.C1Ribbon1 = New C1.Win.C1Ribbon.C1Ribbon
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat
        Me.RibbonTab1 = New C1.Win.C1Ribbon.RibbonTab
        Me.RibbonGroup2 = New C1.Win.C1Ribbon.RibbonGroup
        Me.lblCF = New C1.Win.C1Ribbon.RibbonLabel
        Me.lblProduct = New C1.Win.C1Ribbon.RibbonLabel
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator
        Me.txtPS_ID = New C1.Win.C1Ribbon.RibbonTextBox
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup
        Me.dtpFromMonth = New C1.Win.C1Ribbon.RibbonDatePicker
        Me.dtpToMonth = New C1.Win.C1Ribbon.RibbonDatePicker
        Me.rbQueryAgain = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonGroup3 = New C1.Win.C1Ribbon.RibbonGroup
        Me.rbCheck_PS = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.scReport_Detail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scReport_Detail.Panel1.SuspendLayout()
        Me.scReport_Detail.Panel2.SuspendLayout()
        Me.scReport_Detail.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.fgMR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.c1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 155)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.cbShowReportDetail)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.scReport_Detail)
        Me.SplitContainer1.Size = New System.Drawing.Size(1263, 634)
        Me.SplitContainer1.SplitterDistance = 25
        Me.SplitContainer1.TabIndex = 1
        '
        'cbShowReportDetail
        '
        Me.cbShowReportDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbShowReportDetail.AutoSize = True
        Me.cbShowReportDetail.Location = New System.Drawing.Point(1131, 4)
        Me.cbShowReportDetail.Name = "cbShowReportDetail"
        Me.cbShowReportDetail.Size = New System.Drawing.Size(120, 16)
        Me.cbShowReportDetail.TabIndex = 51
        Me.cbShowReportDetail.Text = "显示数据明细构成"
        Me.cbShowReportDetail.UseVisualStyleBackColor = True
        '
        'scReport_Detail
        '
        Me.scReport_Detail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scReport_Detail.Location = New System.Drawing.Point(0, 0)
        Me.scReport_Detail.Name = "scReport_Detail"
        '
        'scReport_Detail.Panel1
        '
        Me.scReport_Detail.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'scReport_Detail.Panel2
        '
        Me.scReport_Detail.Panel2.Controls.Add(Me.fgDetail)
        Me.scReport_Detail.Panel2.Controls.Add(Me.Label15)
        Me.scReport_Detail.Panel2Collapsed = True
        Me.scReport_Detail.Size = New System.Drawing.Size(1263, 605)
        Me.scReport_Detail.SplitterDistance = 975
        Me.scReport_Detail.TabIndex = 3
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
        Me.SplitContainer2.Panel1.Controls.Add(Me.fgMR)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.c1Chart1)
        Me.SplitContainer2.Panel2Collapsed = True
        Me.SplitContainer2.Size = New System.Drawing.Size(1263, 605)
        Me.SplitContainer2.SplitterDistance = 363
        Me.SplitContainer2.TabIndex = 2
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
        Me.fgMR.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.AlwaysVisible
        Me.fgMR.Size = New System.Drawing.Size(1263, 605)
        Me.fgMR.StyleInfo = resources.GetString("fgMR.StyleInfo")
        Me.fgMR.TabIndex = 4
        '
        'c1Chart1
        '
        Me.c1Chart1.BackColor = System.Drawing.Color.FromArgb(CType(CType(164, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.c1Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1Chart1.Location = New System.Drawing.Point(0, 0)
        Me.c1Chart1.Name = "c1Chart1"
        Me.c1Chart1.PropBag = resources.GetString("c1Chart1.PropBag")
        Me.c1Chart1.Size = New System.Drawing.Size(150, 46)
        Me.c1Chart1.TabIndex = 1
        '
        'fgDetail
        '
        Me.fgDetail.AllowEditing = False
        Me.fgDetail.AllowFiltering = True
        Me.fgDetail.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.fgDetail.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.fgDetail.AutoClipboard = True
        Me.fgDetail.AutoResize = True
        Me.fgDetail.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromTop
        Me.fgDetail.ClipboardCopyMode = C1.Win.C1FlexGrid.ClipboardCopyModeEnum.DataOnly
        Me.fgDetail.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgDetail.Location = New System.Drawing.Point(0, 20)
        Me.fgDetail.Name = "fgDetail"
        Me.fgDetail.Rows.DefaultSize = 20
        Me.fgDetail.Size = New System.Drawing.Size(96, 80)
        Me.fgDetail.StyleInfo = resources.GetString("fgDetail.StyleInfo")
        Me.fgDetail.TabIndex = 3
        '
        'Label15
        '
        Me.Label15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label15.Location = New System.Drawing.Point(0, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(96, 20)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "数据明细构成"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'C1Ribbon1
        '
        Me.C1Ribbon1.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.C1Ribbon1.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.C1Ribbon1.BottomToolBarHolder = Me.RibbonBottomToolBar1
        Me.C1Ribbon1.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.C1Ribbon1.Location = New System.Drawing.Point(0, 0)
        Me.C1Ribbon1.Name = "C1Ribbon1"
        Me.C1Ribbon1.QatHolder = Me.RibbonQat1
        Me.C1Ribbon1.Size = New System.Drawing.Size(1263, 155)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTab1)
        Me.C1Ribbon1.TopToolBarHolder = Me.RibbonTopToolBar1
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
        '
        'RibbonQat1
        '
        Me.RibbonQat1.Name = "RibbonQat1"
        '
        'RibbonTab1
        '
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup2)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup1)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup3)
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "销售报表"
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Items.Add(Me.lblCF)
        Me.RibbonGroup2.Items.Add(Me.lblProduct)
        Me.RibbonGroup2.Items.Add(Me.RibbonSeparator1)
        Me.RibbonGroup2.Items.Add(Me.txtPS_ID)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Text = "产品"
        '
        'lblCF
        '
        Me.lblCF.Name = "lblCF"
        Me.lblCF.Text = "客户"
        '
        'lblProduct
        '
        Me.lblProduct.Name = "lblProduct"
        Me.lblProduct.Text = "产品"
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'txtPS_ID
        '
        Me.txtPS_ID.Label = "PS_ID"
        Me.txtPS_ID.Name = "txtPS_ID"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.dtpFromMonth)
        Me.RibbonGroup1.Items.Add(Me.dtpToMonth)
        Me.RibbonGroup1.Items.Add(Me.rbQueryAgain)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "统计"
        '
        'dtpFromMonth
        '
        Me.dtpFromMonth.Format = "yyyy-MM"
        Me.dtpFromMonth.Label = "开始"
        Me.dtpFromMonth.Name = "dtpFromMonth"
        Me.dtpFromMonth.TextAreaWidth = 80
        '
        'dtpToMonth
        '
        Me.dtpToMonth.Format = "yyyy-MM"
        Me.dtpToMonth.Label = "结束"
        Me.dtpToMonth.Name = "dtpToMonth"
        Me.dtpToMonth.TextAreaWidth = 80
        '
        'rbQueryAgain
        '
        Me.rbQueryAgain.LargeImage = CType(resources.GetObject("rbQueryAgain.LargeImage"), System.Drawing.Image)
        Me.rbQueryAgain.Name = "rbQueryAgain"
        Me.rbQueryAgain.SmallImage = CType(resources.GetObject("rbQueryAgain.SmallImage"), System.Drawing.Image)
        Me.rbQueryAgain.Text = "统计报表"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.Items.Add(Me.rbCheck_PS)
        Me.RibbonGroup3.Name = "RibbonGroup3"
        Me.RibbonGroup3.Text = "检查"
        '
        'rbCheck_PS
        '
        Me.rbCheck_PS.LargeImage = CType(resources.GetObject("rbCheck_PS.LargeImage"), System.Drawing.Image)
        Me.rbCheck_PS.Name = "rbCheck_PS"
        Me.rbCheck_PS.SmallImage = CType(resources.GetObject("rbCheck_PS.SmallImage"), System.Drawing.Image)
        Me.rbCheck_PS.Text = "基本检查(产品)"
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'frmSR_Product
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1263, 789)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.C1Ribbon1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSR_Product"
        Me.Text = "销售报表 -- 单一产品统计"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.scReport_Detail.Panel1.ResumeLayout(False)
        Me.scReport_Detail.Panel2.ResumeLayout(False)
        CType(Me.scReport_Detail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scReport_Detail.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.fgMR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.c1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgDetail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents cbShowReportDetail As System.Windows.Forms.CheckBox
    Friend WithEvents scReport_Detail As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Private WithEvents c1Chart1 As C1.Win.C1Chart.C1Chart
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents C1Ribbon1 As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents RibbonApplicationMenu1 As C1.Win.C1Ribbon.RibbonApplicationMenu
    Friend WithEvents RibbonBottomToolBar1 As C1.Win.C1Ribbon.RibbonBottomToolBar
    Friend WithEvents RibbonConfigToolBar1 As C1.Win.C1Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Friend WithEvents RibbonTab1 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup1 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonTopToolBar1 As C1.Win.C1Ribbon.RibbonTopToolBar
    Friend WithEvents dtpFromMonth As C1.Win.C1Ribbon.RibbonDatePicker
    Friend WithEvents dtpToMonth As C1.Win.C1Ribbon.RibbonDatePicker
    Friend WithEvents rbQueryAgain As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup2 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents lblCF As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents lblProduct As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents txtPS_ID As C1.Win.C1Ribbon.RibbonTextBox
    Friend WithEvents fgDetail As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents RibbonGroup3 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbCheck_PS As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents fgMR As C1.Win.C1FlexGrid.C1FlexGrid
End Class
