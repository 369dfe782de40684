<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExe_Warehouse_ManuIn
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExe_Warehouse_ManuIn))
        Me.cbbItemIncome = New C1.Win.C1Ribbon.C1Ribbon
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat
        Me.rtTakeToWarehouse = New C1.Win.C1Ribbon.RibbonTab
        Me.RibbonGroup6 = New C1.Win.C1Ribbon.RibbonGroup
        Me.rbQueryToWarehouse = New C1.Win.C1Ribbon.RibbonButton
        Me.rbQueryToWarehouse_Box = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonSeparator4 = New C1.Win.C1Ribbon.RibbonSeparator
        Me.rbToWarehouse_Take = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonSeparator11 = New C1.Win.C1Ribbon.RibbonSeparator
        Me.rbToWarehouse_Take_Resume = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup
        Me.rbClose = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar
        Me.csToWarehouse = New C1.Win.C1SplitContainer.C1SplitContainer
        Me.csDII = New C1.Win.C1SplitContainer.C1SplitterPanel
        Me.fgII_Warehosue = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.csDII_Box = New C1.Win.C1SplitContainer.C1SplitterPanel
        Me.fgBox_Warehouse = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.RibbonGroup2 = New C1.Win.C1Ribbon.RibbonGroup
        Me.rbReprintLabel = New C1.Win.C1Ribbon.RibbonButton
        CType(Me.cbbItemIncome, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.csToWarehouse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.csToWarehouse.SuspendLayout()
        Me.csDII.SuspendLayout()
        CType(Me.fgII_Warehosue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.csDII_Box.SuspendLayout()
        CType(Me.fgBox_Warehouse, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.cbbItemIncome.Margin = New System.Windows.Forms.Padding(5)
        Me.cbbItemIncome.Name = "cbbItemIncome"
        Me.cbbItemIncome.QatHolder = Me.RibbonQat1
        Me.cbbItemIncome.Size = New System.Drawing.Size(1352, 155)
        Me.cbbItemIncome.Tabs.Add(Me.rtTakeToWarehouse)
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
        'rtTakeToWarehouse
        '
        Me.rtTakeToWarehouse.Groups.Add(Me.RibbonGroup6)
        Me.rtTakeToWarehouse.Groups.Add(Me.RibbonGroup2)
        Me.rtTakeToWarehouse.Groups.Add(Me.RibbonGroup1)
        Me.rtTakeToWarehouse.Name = "rtTakeToWarehouse"
        Me.rtTakeToWarehouse.Text = "部件/半成品生产入库"
        '
        'RibbonGroup6
        '
        Me.RibbonGroup6.Image = CType(resources.GetObject("RibbonGroup6.Image"), System.Drawing.Image)
        Me.RibbonGroup6.Items.Add(Me.rbQueryToWarehouse)
        Me.RibbonGroup6.Items.Add(Me.rbQueryToWarehouse_Box)
        Me.RibbonGroup6.Items.Add(Me.RibbonSeparator4)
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
        'rbQueryToWarehouse_Box
        '
        Me.rbQueryToWarehouse_Box.LargeImage = CType(resources.GetObject("rbQueryToWarehouse_Box.LargeImage"), System.Drawing.Image)
        Me.rbQueryToWarehouse_Box.Name = "rbQueryToWarehouse_Box"
        Me.rbQueryToWarehouse_Box.Text = "检索待入库包装清单"
        '
        'RibbonSeparator4
        '
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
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
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.rbClose)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "退出"
        '
        'rbClose
        '
        Me.rbClose.LargeImage = CType(resources.GetObject("rbClose.LargeImage"), System.Drawing.Image)
        Me.rbClose.Name = "rbClose"
        Me.rbClose.SmallImage = CType(resources.GetObject("rbClose.SmallImage"), System.Drawing.Image)
        Me.rbClose.Text = "退出程序"
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'csToWarehouse
        '
        Me.csToWarehouse.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.csToWarehouse.BackColor = System.Drawing.Color.FromArgb(CType(CType(164, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.csToWarehouse.CollapsingAreaColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.csToWarehouse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.csToWarehouse.FixedLineColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.csToWarehouse.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.csToWarehouse.HeaderHeight = 28
        Me.csToWarehouse.Location = New System.Drawing.Point(0, 155)
        Me.csToWarehouse.Margin = New System.Windows.Forms.Padding(4)
        Me.csToWarehouse.Name = "csToWarehouse"
        Me.csToWarehouse.Panels.Add(Me.csDII)
        Me.csToWarehouse.Panels.Add(Me.csDII_Box)
        Me.csToWarehouse.Size = New System.Drawing.Size(1352, 626)
        Me.csToWarehouse.SplitterColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.csToWarehouse.SplitterWidth = 5
        Me.csToWarehouse.TabIndex = 2
        Me.csToWarehouse.ToolTipGradient = C1.Win.C1SplitContainer.ToolTipGradient.Sunken
        '
        'csDII
        '
        Me.csDII.Controls.Add(Me.fgII_Warehosue)
        Me.csDII.Dock = C1.Win.C1SplitContainer.PanelDockStyle.Left
        Me.csDII.Height = 626
        Me.csDII.Location = New System.Drawing.Point(0, 28)
        Me.csDII.MinHeight = 53
        Me.csDII.MinWidth = 53
        Me.csDII.Name = "csDII"
        Me.csDII.Size = New System.Drawing.Size(898, 598)
        Me.csDII.SizeRatio = 66.691R
        Me.csDII.TabIndex = 0
        Me.csDII.Text = "来料记录"
        Me.csDII.Width = 898
        '
        'fgII_Warehosue
        '
        Me.fgII_Warehosue.AllowEditing = False
        Me.fgII_Warehosue.AllowFiltering = True
        Me.fgII_Warehosue.AutoClipboard = True
        Me.fgII_Warehosue.ColumnInfo = "10,1,0,0,0,125,Columns:"
        Me.fgII_Warehosue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgII_Warehosue.Font = New System.Drawing.Font("宋体", 12.0!)
        Me.fgII_Warehosue.Location = New System.Drawing.Point(0, 0)
        Me.fgII_Warehosue.Margin = New System.Windows.Forms.Padding(4)
        Me.fgII_Warehosue.Name = "fgII_Warehosue"
        Me.fgII_Warehosue.Rows.DefaultSize = 25
        Me.fgII_Warehosue.Size = New System.Drawing.Size(898, 598)
        Me.fgII_Warehosue.StyleInfo = resources.GetString("fgII_Warehosue.StyleInfo")
        Me.fgII_Warehosue.TabIndex = 3
        '
        'csDII_Box
        '
        Me.csDII_Box.Controls.Add(Me.fgBox_Warehouse)
        Me.csDII_Box.Height = 626
        Me.csDII_Box.Location = New System.Drawing.Point(903, 28)
        Me.csDII_Box.MinHeight = 53
        Me.csDII_Box.MinWidth = 53
        Me.csDII_Box.Name = "csDII_Box"
        Me.csDII_Box.Size = New System.Drawing.Size(449, 598)
        Me.csDII_Box.TabIndex = 1
        Me.csDII_Box.Text = "包装清单"
        Me.csDII_Box.Width = 449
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
        Me.fgBox_Warehouse.Margin = New System.Windows.Forms.Padding(4)
        Me.fgBox_Warehouse.Name = "fgBox_Warehouse"
        Me.fgBox_Warehouse.Rows.DefaultSize = 20
        Me.fgBox_Warehouse.Size = New System.Drawing.Size(449, 598)
        Me.fgBox_Warehouse.StyleInfo = resources.GetString("fgBox_Warehouse.StyleInfo")
        Me.fgBox_Warehouse.TabIndex = 4
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Items.Add(Me.rbReprintLabel)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Text = "标签"
        '
        'rbReprintLabel
        '
        Me.rbReprintLabel.LargeImage = CType(resources.GetObject("rbReprintLabel.LargeImage"), System.Drawing.Image)
        Me.rbReprintLabel.Name = "rbReprintLabel"
        Me.rbReprintLabel.SmallImage = CType(resources.GetObject("rbReprintLabel.SmallImage"), System.Drawing.Image)
        Me.rbReprintLabel.Text = "补打标签"
        '
        'frmExe_Warehouse_ManuIn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1352, 781)
        Me.Controls.Add(Me.csToWarehouse)
        Me.Controls.Add(Me.cbbItemIncome)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmExe_Warehouse_ManuIn"
        Me.Text = "生产入库"
        CType(Me.cbbItemIncome, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.csToWarehouse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.csToWarehouse.ResumeLayout(False)
        Me.csDII.ResumeLayout(False)
        CType(Me.fgII_Warehosue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.csDII_Box.ResumeLayout(False)
        CType(Me.fgBox_Warehouse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbbItemIncome As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents RibbonApplicationMenu1 As C1.Win.C1Ribbon.RibbonApplicationMenu
    Friend WithEvents RibbonBottomToolBar1 As C1.Win.C1Ribbon.RibbonBottomToolBar
    Friend WithEvents RibbonConfigToolBar1 As C1.Win.C1Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Friend WithEvents rtTakeToWarehouse As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonTopToolBar1 As C1.Win.C1Ribbon.RibbonTopToolBar
    Friend WithEvents csToWarehouse As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents csDII As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgII_Warehosue As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents csDII_Box As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgBox_Warehouse As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents RibbonGroup6 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbQueryToWarehouse As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbQueryToWarehouse_Box As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator4 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbToWarehouse_Take As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator11 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbToWarehouse_Take_Resume As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup1 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbClose As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup2 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbReprintLabel As C1.Win.C1Ribbon.RibbonButton

End Class
