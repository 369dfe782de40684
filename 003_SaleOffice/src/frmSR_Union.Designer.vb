<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSR_Union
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSR_Union))
        Me.C1Ribbon1 = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.RibbonTab1 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.dtpFromMonth = New C1.Win.C1Ribbon.RibbonDatePicker()
        Me.dtpToMonth = New C1.Win.C1Ribbon.RibbonDatePicker()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbQueryAgain = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryShangHai = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryZenleVo = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.cboMoneyKind = New C1.Win.C1Ribbon.RibbonComboBox()
        Me.RibbonSeparator3 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbCheck_CF = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        Me.dtSR = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgSRS = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tssStatusBar = New C1.Win.C1Ribbon.C1StatusBar()
        Me.tssRole = New C1.Win.C1Ribbon.RibbonLabel()
        Me.tssServer = New C1.Win.C1Ribbon.RibbonLabel()
        Me.lblSum = New C1.Win.C1Ribbon.RibbonLabel()
        Me.tssCompareShowInfo = New C1.Win.C1Ribbon.RibbonLabel()
        Me.tssCompany = New C1.Win.C1Ribbon.RibbonLabel()
        Me.RibbonSeparator4 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbExportExcel = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator5 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbCFSaleMonth = New C1.Win.C1Ribbon.RibbonButton()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtSR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtSR.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        CType(Me.fgSRS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tssStatusBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.C1Ribbon1.Size = New System.Drawing.Size(1452, 155)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTab1)
        Me.C1Ribbon1.TopToolBarHolder = Me.RibbonTopToolBar1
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
        'RibbonTab1
        '
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup1)
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "销售报表"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.dtpFromMonth)
        Me.RibbonGroup1.Items.Add(Me.dtpToMonth)
        Me.RibbonGroup1.Items.Add(Me.RibbonSeparator1)
        Me.RibbonGroup1.Items.Add(Me.rbQueryAgain)
        Me.RibbonGroup1.Items.Add(Me.rbQueryShangHai)
        Me.RibbonGroup1.Items.Add(Me.rbQueryZenleVo)
        Me.RibbonGroup1.Items.Add(Me.RibbonSeparator2)
        Me.RibbonGroup1.Items.Add(Me.cboMoneyKind)
        Me.RibbonGroup1.Items.Add(Me.RibbonSeparator3)
        Me.RibbonGroup1.Items.Add(Me.rbCheck_CF)
        Me.RibbonGroup1.Items.Add(Me.RibbonSeparator4)
        Me.RibbonGroup1.Items.Add(Me.rbCFSaleMonth)
        Me.RibbonGroup1.Items.Add(Me.RibbonSeparator5)
        Me.RibbonGroup1.Items.Add(Me.rbExportExcel)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "销售报表"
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
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'cboMoneyKind
        '
        Me.cboMoneyKind.Label = "币种"
        Me.cboMoneyKind.Name = "cboMoneyKind"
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
        Me.rbCheck_CF.Text = "基本检查"
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'dtSR
        '
        Me.dtSR.Controls.Add(Me.C1DockingTabPage1)
        Me.dtSR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtSR.Location = New System.Drawing.Point(0, 155)
        Me.dtSR.Name = "dtSR"
        Me.dtSR.Size = New System.Drawing.Size(1452, 683)
        Me.dtSR.TabIndex = 1
        Me.dtSR.TabsSpacing = 5
        Me.dtSR.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2010
        Me.dtSR.VisualStyle = C1.Win.C1Command.VisualStyle.Office2010Black
        Me.dtSR.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2010Blue
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Controls.Add(Me.fgSRS)
        Me.C1DockingTabPage1.Controls.Add(Me.tssStatusBar)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 25)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(1450, 657)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "销售月报表"
        '
        'fgSRS
        '
        Me.fgSRS.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgSRS.AllowEditing = False
        Me.fgSRS.AllowFiltering = True
        Me.fgSRS.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.RestrictCols
        Me.fgSRS.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.fgSRS.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.fgSRS.AutoClipboard = True
        Me.fgSRS.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgSRS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgSRS.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgSRS.Location = New System.Drawing.Point(0, 0)
        Me.fgSRS.Name = "fgSRS"
        Me.fgSRS.Rows.DefaultSize = 20
        Me.fgSRS.Rows.Fixed = 3
        Me.fgSRS.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.AlwaysVisible
        Me.fgSRS.Size = New System.Drawing.Size(1450, 634)
        Me.fgSRS.StyleInfo = resources.GetString("fgSRS.StyleInfo")
        Me.fgSRS.TabIndex = 6
        '
        'tssStatusBar
        '
        Me.tssStatusBar.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.tssStatusBar.LeftPaneItems.Add(Me.tssRole)
        Me.tssStatusBar.LeftPaneItems.Add(Me.tssServer)
        Me.tssStatusBar.LeftPaneItems.Add(Me.lblSum)
        Me.tssStatusBar.LeftPaneItems.Add(Me.tssCompareShowInfo)
        Me.tssStatusBar.Location = New System.Drawing.Point(0, 634)
        Me.tssStatusBar.Name = "tssStatusBar"
        Me.tssStatusBar.RightPaneItems.Add(Me.tssCompany)
        Me.tssStatusBar.Size = New System.Drawing.Size(1450, 23)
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
        'RibbonSeparator4
        '
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        '
        'rbExportExcel
        '
        Me.rbExportExcel.LargeImage = CType(resources.GetObject("rbExportExcel.LargeImage"), System.Drawing.Image)
        Me.rbExportExcel.Name = "rbExportExcel"
        Me.rbExportExcel.SmallImage = CType(resources.GetObject("rbExportExcel.SmallImage"), System.Drawing.Image)
        Me.rbExportExcel.Text = "总表导出Excel"
        '
        'RibbonSeparator5
        '
        Me.RibbonSeparator5.Name = "RibbonSeparator5"
        '
        'rbCFSaleMonth
        '
        Me.rbCFSaleMonth.LargeImage = CType(resources.GetObject("rbCFSaleMonth.LargeImage"), System.Drawing.Image)
        Me.rbCFSaleMonth.Name = "rbCFSaleMonth"
        Me.rbCFSaleMonth.SmallImage = CType(resources.GetObject("rbCFSaleMonth.SmallImage"), System.Drawing.Image)
        Me.rbCFSaleMonth.Text = "客户历月销售"
        '
        'frmSR_Union
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1452, 838)
        Me.Controls.Add(Me.dtSR)
        Me.Controls.Add(Me.C1Ribbon1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSR_Union"
        Me.Text = "超级销售月报表"
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtSR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtSR.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        Me.C1DockingTabPage1.PerformLayout()
        CType(Me.fgSRS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tssStatusBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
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
    Friend WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbQueryAgain As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbQueryShangHai As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbQueryZenleVo As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cboMoneyKind As C1.Win.C1Ribbon.RibbonComboBox
    Friend WithEvents RibbonSeparator3 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbCheck_CF As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents dtSR As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents tssStatusBar As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents tssRole As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents tssServer As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents lblSum As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents tssCompareShowInfo As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents tssCompany As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents fgSRS As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents RibbonSeparator4 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbExportExcel As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbCFSaleMonth As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator5 As C1.Win.C1Ribbon.RibbonSeparator
End Class
