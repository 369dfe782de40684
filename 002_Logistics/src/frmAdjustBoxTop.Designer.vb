<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdjustBoxTop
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdjustBoxTop))
        Me.C1Ribbon1 = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.RibbonTab1 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbAllOut = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbPartOut = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbDeleteOut = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        Me.C1DockingTab1 = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1SplitContainer1 = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.C1SplitterPanel1 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgTop = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1SplitterPanel2 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgMiddle = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1SplitterPanel3 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgBasic = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1DockingTabPage2 = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1SplitContainer2 = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.C1SplitterPanel4 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgTopIO = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1SplitterPanel5 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgMiddleIO = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1SplitterPanel6 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgBasicIO = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab1.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitContainer1.SuspendLayout()
        Me.C1SplitterPanel1.SuspendLayout()
        CType(Me.fgTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitterPanel2.SuspendLayout()
        CType(Me.fgMiddle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitterPanel3.SuspendLayout()
        CType(Me.fgBasic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTabPage2.SuspendLayout()
        CType(Me.C1SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitContainer2.SuspendLayout()
        Me.C1SplitterPanel4.SuspendLayout()
        CType(Me.fgTopIO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitterPanel5.SuspendLayout()
        CType(Me.fgMiddleIO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitterPanel6.SuspendLayout()
        CType(Me.fgBasicIO, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.C1Ribbon1.Size = New System.Drawing.Size(1024, 155)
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
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup1)
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "托盘"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.rbAllOut)
        Me.RibbonGroup1.Items.Add(Me.RibbonSeparator1)
        Me.RibbonGroup1.Items.Add(Me.rbPartOut)
        Me.RibbonGroup1.Items.Add(Me.RibbonSeparator2)
        Me.RibbonGroup1.Items.Add(Me.rbDeleteOut)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "调整托盘"
        '
        'rbAllOut
        '
        Me.rbAllOut.LargeImage = CType(resources.GetObject("rbAllOut.LargeImage"), System.Drawing.Image)
        Me.rbAllOut.Name = "rbAllOut"
        Me.rbAllOut.SmallImage = CType(resources.GetObject("rbAllOut.SmallImage"), System.Drawing.Image)
        Me.rbAllOut.Text = "全部出库"
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'rbPartOut
        '
        Me.rbPartOut.LargeImage = CType(resources.GetObject("rbPartOut.LargeImage"), System.Drawing.Image)
        Me.rbPartOut.Name = "rbPartOut"
        Me.rbPartOut.SmallImage = CType(resources.GetObject("rbPartOut.SmallImage"), System.Drawing.Image)
        Me.rbPartOut.Text = "部分出库"
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'rbDeleteOut
        '
        Me.rbDeleteOut.LargeImage = CType(resources.GetObject("rbDeleteOut.LargeImage"), System.Drawing.Image)
        Me.rbDeleteOut.Name = "rbDeleteOut"
        Me.rbDeleteOut.SmallImage = CType(resources.GetObject("rbDeleteOut.SmallImage"), System.Drawing.Image)
        Me.rbDeleteOut.Text = "删除出库"
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'C1DockingTab1
        '
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage1)
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage2)
        Me.C1DockingTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1DockingTab1.Location = New System.Drawing.Point(0, 155)
        Me.C1DockingTab1.Name = "C1DockingTab1"
        Me.C1DockingTab1.Size = New System.Drawing.Size(1024, 577)
        Me.C1DockingTab1.TabIndex = 1
        Me.C1DockingTab1.TabsSpacing = 5
        Me.C1DockingTab1.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2007
        Me.C1DockingTab1.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2010Blue
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Controls.Add(Me.C1SplitContainer1)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 25)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(1022, 551)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "托盘内容"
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
        Me.C1SplitContainer1.Size = New System.Drawing.Size(1022, 551)
        Me.C1SplitContainer1.SplitterColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.C1SplitContainer1.TabIndex = 0
        Me.C1SplitContainer1.ToolTipGradient = C1.Win.C1SplitContainer.ToolTipGradient.Office2007
        '
        'C1SplitterPanel1
        '
        Me.C1SplitterPanel1.Controls.Add(Me.fgTop)
        Me.C1SplitterPanel1.Height = 153
        Me.C1SplitterPanel1.Location = New System.Drawing.Point(0, 21)
        Me.C1SplitterPanel1.Name = "C1SplitterPanel1"
        Me.C1SplitterPanel1.Size = New System.Drawing.Size(1022, 132)
        Me.C1SplitterPanel1.SizeRatio = 27.893R
        Me.C1SplitterPanel1.TabIndex = 0
        Me.C1SplitterPanel1.Text = "Top"
        '
        'fgTop
        '
        Me.fgTop.AutoClipboard = True
        Me.fgTop.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgTop.Location = New System.Drawing.Point(0, 0)
        Me.fgTop.Name = "fgTop"
        Me.fgTop.Rows.DefaultSize = 20
        Me.fgTop.Size = New System.Drawing.Size(1022, 132)
        Me.fgTop.TabIndex = 0
        '
        'C1SplitterPanel2
        '
        Me.C1SplitterPanel2.Controls.Add(Me.fgMiddle)
        Me.C1SplitterPanel2.Height = 166
        Me.C1SplitterPanel2.Location = New System.Drawing.Point(0, 178)
        Me.C1SplitterPanel2.Name = "C1SplitterPanel2"
        Me.C1SplitterPanel2.Size = New System.Drawing.Size(1022, 145)
        Me.C1SplitterPanel2.SizeRatio = 42.678R
        Me.C1SplitterPanel2.TabIndex = 1
        Me.C1SplitterPanel2.Text = "Middle"
        '
        'fgMiddle
        '
        Me.fgMiddle.AutoClipboard = True
        Me.fgMiddle.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgMiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgMiddle.Location = New System.Drawing.Point(0, 0)
        Me.fgMiddle.Name = "fgMiddle"
        Me.fgMiddle.Rows.DefaultSize = 20
        Me.fgMiddle.Size = New System.Drawing.Size(1022, 145)
        Me.fgMiddle.TabIndex = 1
        '
        'C1SplitterPanel3
        '
        Me.C1SplitterPanel3.Controls.Add(Me.fgBasic)
        Me.C1SplitterPanel3.Height = 224
        Me.C1SplitterPanel3.Location = New System.Drawing.Point(0, 348)
        Me.C1SplitterPanel3.Name = "C1SplitterPanel3"
        Me.C1SplitterPanel3.Size = New System.Drawing.Size(1022, 203)
        Me.C1SplitterPanel3.TabIndex = 2
        Me.C1SplitterPanel3.Text = "Basic"
        '
        'fgBasic
        '
        Me.fgBasic.AutoClipboard = True
        Me.fgBasic.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgBasic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgBasic.Location = New System.Drawing.Point(0, 0)
        Me.fgBasic.Name = "fgBasic"
        Me.fgBasic.Rows.DefaultSize = 20
        Me.fgBasic.Size = New System.Drawing.Size(1022, 203)
        Me.fgBasic.TabIndex = 1
        '
        'C1DockingTabPage2
        '
        Me.C1DockingTabPage2.Controls.Add(Me.C1SplitContainer2)
        Me.C1DockingTabPage2.Location = New System.Drawing.Point(1, 25)
        Me.C1DockingTabPage2.Name = "C1DockingTabPage2"
        Me.C1DockingTabPage2.Size = New System.Drawing.Size(1022, 551)
        Me.C1DockingTabPage2.TabIndex = 1
        Me.C1DockingTabPage2.Text = "出入库记录"
        '
        'C1SplitContainer2
        '
        Me.C1SplitContainer2.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.C1SplitContainer2.BackColor = System.Drawing.Color.FromArgb(CType(CType(164, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.C1SplitContainer2.CollapsingAreaColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.C1SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1SplitContainer2.FixedLineColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.C1SplitContainer2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.C1SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.C1SplitContainer2.Name = "C1SplitContainer2"
        Me.C1SplitContainer2.Panels.Add(Me.C1SplitterPanel4)
        Me.C1SplitContainer2.Panels.Add(Me.C1SplitterPanel5)
        Me.C1SplitContainer2.Panels.Add(Me.C1SplitterPanel6)
        Me.C1SplitContainer2.Size = New System.Drawing.Size(1022, 551)
        Me.C1SplitContainer2.SplitterColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.C1SplitContainer2.TabIndex = 1
        Me.C1SplitContainer2.ToolTipGradient = C1.Win.C1SplitContainer.ToolTipGradient.Office2007
        '
        'C1SplitterPanel4
        '
        Me.C1SplitterPanel4.Controls.Add(Me.fgTopIO)
        Me.C1SplitterPanel4.Height = 153
        Me.C1SplitterPanel4.Location = New System.Drawing.Point(0, 21)
        Me.C1SplitterPanel4.Name = "C1SplitterPanel4"
        Me.C1SplitterPanel4.Size = New System.Drawing.Size(1022, 132)
        Me.C1SplitterPanel4.SizeRatio = 27.893R
        Me.C1SplitterPanel4.TabIndex = 0
        Me.C1SplitterPanel4.Text = "Top"
        '
        'fgTopIO
        '
        Me.fgTopIO.AutoClipboard = True
        Me.fgTopIO.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgTopIO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgTopIO.Location = New System.Drawing.Point(0, 0)
        Me.fgTopIO.Name = "fgTopIO"
        Me.fgTopIO.Rows.DefaultSize = 20
        Me.fgTopIO.Size = New System.Drawing.Size(1022, 132)
        Me.fgTopIO.TabIndex = 0
        '
        'C1SplitterPanel5
        '
        Me.C1SplitterPanel5.Controls.Add(Me.fgMiddleIO)
        Me.C1SplitterPanel5.Height = 166
        Me.C1SplitterPanel5.Location = New System.Drawing.Point(0, 178)
        Me.C1SplitterPanel5.Name = "C1SplitterPanel5"
        Me.C1SplitterPanel5.Size = New System.Drawing.Size(1022, 145)
        Me.C1SplitterPanel5.SizeRatio = 42.678R
        Me.C1SplitterPanel5.TabIndex = 1
        Me.C1SplitterPanel5.Text = "Middle"
        '
        'fgMiddleIO
        '
        Me.fgMiddleIO.AutoClipboard = True
        Me.fgMiddleIO.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgMiddleIO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgMiddleIO.Location = New System.Drawing.Point(0, 0)
        Me.fgMiddleIO.Name = "fgMiddleIO"
        Me.fgMiddleIO.Rows.DefaultSize = 20
        Me.fgMiddleIO.Size = New System.Drawing.Size(1022, 145)
        Me.fgMiddleIO.TabIndex = 1
        '
        'C1SplitterPanel6
        '
        Me.C1SplitterPanel6.Controls.Add(Me.fgBasicIO)
        Me.C1SplitterPanel6.Height = 224
        Me.C1SplitterPanel6.Location = New System.Drawing.Point(0, 348)
        Me.C1SplitterPanel6.Name = "C1SplitterPanel6"
        Me.C1SplitterPanel6.Size = New System.Drawing.Size(1022, 203)
        Me.C1SplitterPanel6.TabIndex = 2
        Me.C1SplitterPanel6.Text = "Basic"
        '
        'fgBasicIO
        '
        Me.fgBasicIO.AutoClipboard = True
        Me.fgBasicIO.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgBasicIO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgBasicIO.Location = New System.Drawing.Point(0, 0)
        Me.fgBasicIO.Name = "fgBasicIO"
        Me.fgBasicIO.Rows.DefaultSize = 20
        Me.fgBasicIO.Size = New System.Drawing.Size(1022, 203)
        Me.fgBasicIO.TabIndex = 1
        '
        'frmAdjustBoxTop
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1024, 732)
        Me.Controls.Add(Me.C1DockingTab1)
        Me.Controls.Add(Me.C1Ribbon1)
        Me.Name = "frmAdjustBoxTop"
        Me.Text = "调整托盘内容"
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab1.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitContainer1.ResumeLayout(False)
        Me.C1SplitterPanel1.ResumeLayout(False)
        CType(Me.fgTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitterPanel2.ResumeLayout(False)
        CType(Me.fgMiddle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitterPanel3.ResumeLayout(False)
        CType(Me.fgBasic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTabPage2.ResumeLayout(False)
        CType(Me.C1SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitContainer2.ResumeLayout(False)
        Me.C1SplitterPanel4.ResumeLayout(False)
        CType(Me.fgTopIO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitterPanel5.ResumeLayout(False)
        CType(Me.fgMiddleIO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitterPanel6.ResumeLayout(False)
        CType(Me.fgBasicIO, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents C1DockingTab1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents rbAllOut As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents C1SplitContainer1 As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents C1SplitterPanel1 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents C1SplitterPanel2 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents C1SplitterPanel3 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents C1DockingTabPage2 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents fgTop As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgMiddle As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgBasic As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents C1SplitContainer2 As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents C1SplitterPanel4 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgTopIO As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents C1SplitterPanel5 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgMiddleIO As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents C1SplitterPanel6 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgBasicIO As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbPartOut As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbDeleteOut As C1.Win.C1Ribbon.RibbonButton
End Class
