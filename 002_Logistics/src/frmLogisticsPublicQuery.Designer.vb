<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogisticsPublicQuery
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogisticsPublicQuery))
        Me.C1Ribbon1 = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.RibbonTab1 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbQueryIncomeOnWay = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbIncomeAreaInv = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbIncomeAreaInv_Self = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryNeedIQC = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryToReview = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbNeedToRework = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryIncomeNeedToSend = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup2 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbQueryAssemblyNeedToSend = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbQueryItemReturnNeedToSend = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup4 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonGroup3 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.txtFilter = New C1.Win.C1Ribbon.RibbonTextBox()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        Me.C1StatusBar1 = New C1.Win.C1Ribbon.C1StatusBar()
        Me.csQuery = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.csQueryPanel = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fg = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.csBoxes = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.csQuery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.csQuery.SuspendLayout()
        Me.csQueryPanel.SuspendLayout()
        CType(Me.fg, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.C1Ribbon1.Size = New System.Drawing.Size(969, 155)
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
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup2)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup4)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup3)
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "物流部公共查询"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Image = CType(resources.GetObject("RibbonGroup1.Image"), System.Drawing.Image)
        Me.RibbonGroup1.Items.Add(Me.rbQueryIncomeOnWay)
        Me.RibbonGroup1.Items.Add(Me.RibbonSeparator1)
        Me.RibbonGroup1.Items.Add(Me.rbIncomeAreaInv)
        Me.RibbonGroup1.Items.Add(Me.rbIncomeAreaInv_Self)
        Me.RibbonGroup1.Items.Add(Me.RibbonSeparator2)
        Me.RibbonGroup1.Items.Add(Me.rbQueryNeedIQC)
        Me.RibbonGroup1.Items.Add(Me.rbQueryToReview)
        Me.RibbonGroup1.Items.Add(Me.rbNeedToRework)
        Me.RibbonGroup1.Items.Add(Me.rbQueryIncomeNeedToSend)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "来料查询"
        '
        'rbQueryIncomeOnWay
        '
        Me.rbQueryIncomeOnWay.LargeImage = CType(resources.GetObject("rbQueryIncomeOnWay.LargeImage"), System.Drawing.Image)
        Me.rbQueryIncomeOnWay.Name = "rbQueryIncomeOnWay"
        Me.rbQueryIncomeOnWay.SmallImage = CType(resources.GetObject("rbQueryIncomeOnWay.SmallImage"), System.Drawing.Image)
        Me.rbQueryIncomeOnWay.Text = "查询外部供应商在途"
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'rbIncomeAreaInv
        '
        Me.rbIncomeAreaInv.LargeImage = CType(resources.GetObject("rbIncomeAreaInv.LargeImage"), System.Drawing.Image)
        Me.rbIncomeAreaInv.Name = "rbIncomeAreaInv"
        Me.rbIncomeAreaInv.SmallImage = CType(resources.GetObject("rbIncomeAreaInv.SmallImage"), System.Drawing.Image)
        Me.rbIncomeAreaInv.Text = "查询来料区库存(外协)"
        '
        'rbIncomeAreaInv_Self
        '
        Me.rbIncomeAreaInv_Self.LargeImage = CType(resources.GetObject("rbIncomeAreaInv_Self.LargeImage"), System.Drawing.Image)
        Me.rbIncomeAreaInv_Self.Name = "rbIncomeAreaInv_Self"
        Me.rbIncomeAreaInv_Self.SmallImage = CType(resources.GetObject("rbIncomeAreaInv_Self.SmallImage"), System.Drawing.Image)
        Me.rbIncomeAreaInv_Self.Text = "查询来料区库存(自制)"
        '
        'rbQueryNeedIQC
        '
        Me.rbQueryNeedIQC.LargeImage = CType(resources.GetObject("rbQueryNeedIQC.LargeImage"), System.Drawing.Image)
        Me.rbQueryNeedIQC.Name = "rbQueryNeedIQC"
        Me.rbQueryNeedIQC.SmallImage = CType(resources.GetObject("rbQueryNeedIQC.SmallImage"), System.Drawing.Image)
        Me.rbQueryNeedIQC.Text = "查询待检验物料"
        '
        'rbQueryToReview
        '
        Me.rbQueryToReview.LargeImage = CType(resources.GetObject("rbQueryToReview.LargeImage"), System.Drawing.Image)
        Me.rbQueryToReview.Name = "rbQueryToReview"
        Me.rbQueryToReview.SmallImage = CType(resources.GetObject("rbQueryToReview.SmallImage"), System.Drawing.Image)
        Me.rbQueryToReview.Text = "查询待评审物料"
        '
        'rbNeedToRework
        '
        Me.rbNeedToRework.LargeImage = CType(resources.GetObject("rbNeedToRework.LargeImage"), System.Drawing.Image)
        Me.rbNeedToRework.Name = "rbNeedToRework"
        Me.rbNeedToRework.SmallImage = CType(resources.GetObject("rbNeedToRework.SmallImage"), System.Drawing.Image)
        Me.rbNeedToRework.Text = "查询待返工物料"
        '
        'rbQueryIncomeNeedToSend
        '
        Me.rbQueryIncomeNeedToSend.LargeImage = CType(resources.GetObject("rbQueryIncomeNeedToSend.LargeImage"), System.Drawing.Image)
        Me.rbQueryIncomeNeedToSend.Name = "rbQueryIncomeNeedToSend"
        Me.rbQueryIncomeNeedToSend.SmallImage = CType(resources.GetObject("rbQueryIncomeNeedToSend.SmallImage"), System.Drawing.Image)
        Me.rbQueryIncomeNeedToSend.Text = "查询待入库来料"
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Items.Add(Me.rbQueryAssemblyNeedToSend)
        Me.RibbonGroup2.Items.Add(Me.rbQueryItemReturnNeedToSend)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Text = "产线查询"
        '
        'rbQueryAssemblyNeedToSend
        '
        Me.rbQueryAssemblyNeedToSend.LargeImage = CType(resources.GetObject("rbQueryAssemblyNeedToSend.LargeImage"), System.Drawing.Image)
        Me.rbQueryAssemblyNeedToSend.Name = "rbQueryAssemblyNeedToSend"
        Me.rbQueryAssemblyNeedToSend.SmallImage = CType(resources.GetObject("rbQueryAssemblyNeedToSend.SmallImage"), System.Drawing.Image)
        Me.rbQueryAssemblyNeedToSend.Text = "查询产线完工待入库物料"
        '
        'rbQueryItemReturnNeedToSend
        '
        Me.rbQueryItemReturnNeedToSend.LargeImage = CType(resources.GetObject("rbQueryItemReturnNeedToSend.LargeImage"), System.Drawing.Image)
        Me.rbQueryItemReturnNeedToSend.Name = "rbQueryItemReturnNeedToSend"
        Me.rbQueryItemReturnNeedToSend.SmallImage = CType(resources.GetObject("rbQueryItemReturnNeedToSend.SmallImage"), System.Drawing.Image)
        Me.rbQueryItemReturnNeedToSend.Text = "查询产线待退回物料"
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Name = "RibbonGroup4"
        Me.RibbonGroup4.Text = "成品查询"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.Items.Add(Me.txtFilter)
        Me.RibbonGroup3.Name = "RibbonGroup3"
        Me.RibbonGroup3.Text = "筛选"
        '
        'txtFilter
        '
        Me.txtFilter.Label = "关键字"
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.TextAreaWidth = 150
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 524)
        Me.C1StatusBar1.Name = "C1StatusBar1"
        Me.C1StatusBar1.Size = New System.Drawing.Size(969, 23)
        '
        'csQuery
        '
        Me.csQuery.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.csQuery.BackColor = System.Drawing.Color.FromArgb(CType(CType(164, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.csQuery.CollapsingAreaColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.csQuery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.csQuery.FixedLineColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.csQuery.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.csQuery.Location = New System.Drawing.Point(0, 155)
        Me.csQuery.Name = "csQuery"
        Me.csQuery.Panels.Add(Me.csQueryPanel)
        Me.csQuery.Panels.Add(Me.csBoxes)
        Me.csQuery.Size = New System.Drawing.Size(969, 369)
        Me.csQuery.SplitterColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.csQuery.TabIndex = 2
        Me.csQuery.ToolTipGradient = C1.Win.C1SplitContainer.ToolTipGradient.Beveled
        '
        'csQueryPanel
        '
        Me.csQueryPanel.Controls.Add(Me.fg)
        Me.csQueryPanel.Dock = C1.Win.C1SplitContainer.PanelDockStyle.Left
        Me.csQueryPanel.Height = 369
        Me.csQueryPanel.Location = New System.Drawing.Point(0, 21)
        Me.csQueryPanel.Name = "csQueryPanel"
        Me.csQueryPanel.Size = New System.Drawing.Size(703, 348)
        Me.csQueryPanel.SizeRatio = 72.85R
        Me.csQueryPanel.TabIndex = 0
        Me.csQueryPanel.Text = "查询"
        Me.csQueryPanel.Width = 703
        '
        'fg
        '
        Me.fg.AllowEditing = False
        Me.fg.AllowFiltering = True
        Me.fg.AutoClipboard = True
        Me.fg.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fg.Location = New System.Drawing.Point(0, 0)
        Me.fg.Name = "fg"
        Me.fg.Rows.DefaultSize = 20
        Me.fg.Size = New System.Drawing.Size(703, 348)
        Me.fg.StyleInfo = resources.GetString("fg.StyleInfo")
        Me.fg.TabIndex = 0
        '
        'csBoxes
        '
        Me.csBoxes.Height = 369
        Me.csBoxes.Location = New System.Drawing.Point(707, 21)
        Me.csBoxes.Name = "csBoxes"
        Me.csBoxes.Size = New System.Drawing.Size(262, 348)
        Me.csBoxes.TabIndex = 1
        Me.csBoxes.Text = "包装明细"
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'frmLogisticsPublicQuery
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(969, 547)
        Me.Controls.Add(Me.csQuery)
        Me.Controls.Add(Me.C1StatusBar1)
        Me.Controls.Add(Me.C1Ribbon1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLogisticsPublicQuery"
        Me.Text = "物流部公共查询 - 流转过程物料"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.csQuery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.csQuery.ResumeLayout(False)
        Me.csQueryPanel.ResumeLayout(False)
        CType(Me.fg, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents rbQueryIncomeOnWay As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbIncomeAreaInv As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbQueryNeedIQC As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbQueryToReview As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbNeedToRework As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbQueryIncomeNeedToSend As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup2 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbQueryAssemblyNeedToSend As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbQueryItemReturnNeedToSend As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup3 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents txtFilter As C1.Win.C1Ribbon.RibbonTextBox
    Friend WithEvents RibbonGroup4 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents C1StatusBar1 As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents csQuery As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents csQueryPanel As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fg As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents csBoxes As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents rbIncomeAreaInv_Self As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
End Class
