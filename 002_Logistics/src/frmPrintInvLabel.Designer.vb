<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintInvLabel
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintInvLabel))
        Me.C1Ribbon1 = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.RibbonTab1 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.txtQueryInvFilter = New C1.Win.C1Ribbon.RibbonTextBox()
        Me.rbQueryInv = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbPrintLotLabel = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup2 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbPrintWJLabel = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        Me.C1DockingTab1 = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1SplitContainer1 = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.C1SplitterPanel1 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgInv = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1SplitterPanel2 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgInvLot = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1SplitterPanel3 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgInvBox = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab1.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitContainer1.SuspendLayout()
        Me.C1SplitterPanel1.SuspendLayout()
        CType(Me.fgInv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitterPanel2.SuspendLayout()
        CType(Me.fgInvLot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitterPanel3.SuspendLayout()
        CType(Me.fgInvBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Ribbon1
        '
        Me.C1Ribbon1.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.C1Ribbon1.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.C1Ribbon1.BottomToolBarHolder = Me.RibbonBottomToolBar1
        Me.C1Ribbon1.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.C1Ribbon1.Location = New System.Drawing.Point(0, 0)
        Me.C1Ribbon1.Margin = New System.Windows.Forms.Padding(4)
        Me.C1Ribbon1.Name = "C1Ribbon1"
        Me.C1Ribbon1.QatHolder = Me.RibbonQat1
        Me.C1Ribbon1.Size = New System.Drawing.Size(1268, 155)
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
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup2)
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "库存"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.txtQueryInvFilter)
        Me.RibbonGroup1.Items.Add(Me.rbQueryInv)
        Me.RibbonGroup1.Items.Add(Me.RibbonSeparator1)
        Me.RibbonGroup1.Items.Add(Me.rbPrintLotLabel)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "库存"
        '
        'txtQueryInvFilter
        '
        Me.txtQueryInvFilter.Label = "关键字"
        Me.txtQueryInvFilter.Name = "txtQueryInvFilter"
        Me.txtQueryInvFilter.TextAreaWidth = 200
        '
        'rbQueryInv
        '
        Me.rbQueryInv.LargeImage = CType(resources.GetObject("rbQueryInv.LargeImage"), System.Drawing.Image)
        Me.rbQueryInv.Name = "rbQueryInv"
        Me.rbQueryInv.SmallImage = CType(resources.GetObject("rbQueryInv.SmallImage"), System.Drawing.Image)
        Me.rbQueryInv.Text = "检索库存"
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'rbPrintLotLabel
        '
        Me.rbPrintLotLabel.LargeImage = CType(resources.GetObject("rbPrintLotLabel.LargeImage"), System.Drawing.Image)
        Me.rbPrintLotLabel.Name = "rbPrintLotLabel"
        Me.rbPrintLotLabel.SmallImage = CType(resources.GetObject("rbPrintLotLabel.SmallImage"), System.Drawing.Image)
        Me.rbPrintLotLabel.Text = "打印原有批次标签"
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Items.Add(Me.rbPrintWJLabel)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Text = "打印五金标签"
        '
        'rbPrintWJLabel
        '
        Me.rbPrintWJLabel.LargeImage = CType(resources.GetObject("rbPrintWJLabel.LargeImage"), System.Drawing.Image)
        Me.rbPrintWJLabel.Name = "rbPrintWJLabel"
        Me.rbPrintWJLabel.SmallImage = CType(resources.GetObject("rbPrintWJLabel.SmallImage"), System.Drawing.Image)
        Me.rbPrintWJLabel.Text = "打印五金标签"
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'C1DockingTab1
        '
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage1)
        Me.C1DockingTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1DockingTab1.Location = New System.Drawing.Point(0, 155)
        Me.C1DockingTab1.Name = "C1DockingTab1"
        Me.C1DockingTab1.Size = New System.Drawing.Size(1268, 629)
        Me.C1DockingTab1.TabIndex = 1
        Me.C1DockingTab1.TabsSpacing = 5
        Me.C1DockingTab1.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2007
        Me.C1DockingTab1.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2010Blue
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Controls.Add(Me.C1SplitContainer1)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 30)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(1266, 598)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "库存"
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
        Me.C1SplitContainer1.Size = New System.Drawing.Size(1266, 598)
        Me.C1SplitContainer1.SplitterColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.C1SplitContainer1.TabIndex = 3
        Me.C1SplitContainer1.ToolTipGradient = C1.Win.C1SplitContainer.ToolTipGradient.Glass
        '
        'C1SplitterPanel1
        '
        Me.C1SplitterPanel1.Controls.Add(Me.fgInv)
        Me.C1SplitterPanel1.Dock = C1.Win.C1SplitContainer.PanelDockStyle.Left
        Me.C1SplitterPanel1.Location = New System.Drawing.Point(0, 21)
        Me.C1SplitterPanel1.Name = "C1SplitterPanel1"
        Me.C1SplitterPanel1.Size = New System.Drawing.Size(700, 577)
        Me.C1SplitterPanel1.SizeRatio = 55.457R
        Me.C1SplitterPanel1.TabIndex = 0
        Me.C1SplitterPanel1.Text = "库存"
        Me.C1SplitterPanel1.Width = 700
        '
        'fgInv
        '
        Me.fgInv.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgInv.AllowEditing = False
        Me.fgInv.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.fgInv.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgInv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgInv.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgInv.Location = New System.Drawing.Point(0, 0)
        Me.fgInv.Name = "fgInv"
        Me.fgInv.Rows.DefaultSize = 20
        Me.fgInv.Size = New System.Drawing.Size(700, 577)
        Me.fgInv.StyleInfo = resources.GetString("fgInv.StyleInfo")
        Me.fgInv.TabIndex = 1
        '
        'C1SplitterPanel2
        '
        Me.C1SplitterPanel2.Controls.Add(Me.fgInvLot)
        Me.C1SplitterPanel2.Height = 297
        Me.C1SplitterPanel2.Location = New System.Drawing.Point(704, 21)
        Me.C1SplitterPanel2.Name = "C1SplitterPanel2"
        Me.C1SplitterPanel2.Size = New System.Drawing.Size(562, 276)
        Me.C1SplitterPanel2.TabIndex = 1
        Me.C1SplitterPanel2.Text = "批次明细"
        '
        'fgInvLot
        '
        Me.fgInvLot.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgInvLot.AllowEditing = False
        Me.fgInvLot.ColumnInfo = "10,1,0,0,0,125,Columns:"
        Me.fgInvLot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgInvLot.Font = New System.Drawing.Font("宋体", 12.0!)
        Me.fgInvLot.Location = New System.Drawing.Point(0, 0)
        Me.fgInvLot.Name = "fgInvLot"
        Me.fgInvLot.Rows.DefaultSize = 25
        Me.fgInvLot.Size = New System.Drawing.Size(562, 276)
        Me.fgInvLot.StyleInfo = resources.GetString("fgInvLot.StyleInfo")
        Me.fgInvLot.TabIndex = 2
        '
        'C1SplitterPanel3
        '
        Me.C1SplitterPanel3.Controls.Add(Me.fgInvBox)
        Me.C1SplitterPanel3.Height = 297
        Me.C1SplitterPanel3.Location = New System.Drawing.Point(704, 322)
        Me.C1SplitterPanel3.Name = "C1SplitterPanel3"
        Me.C1SplitterPanel3.Size = New System.Drawing.Size(562, 276)
        Me.C1SplitterPanel3.TabIndex = 2
        Me.C1SplitterPanel3.Text = "包装明细"
        '
        'fgInvBox
        '
        Me.fgInvBox.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgInvBox.AllowEditing = False
        Me.fgInvBox.AutoResize = True
        Me.fgInvBox.ColumnInfo = "10,1,0,0,0,125,Columns:"
        Me.fgInvBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgInvBox.Font = New System.Drawing.Font("宋体", 12.0!)
        Me.fgInvBox.Location = New System.Drawing.Point(0, 0)
        Me.fgInvBox.Name = "fgInvBox"
        Me.fgInvBox.Rows.DefaultSize = 25
        Me.fgInvBox.Size = New System.Drawing.Size(562, 276)
        Me.fgInvBox.StyleInfo = resources.GetString("fgInvBox.StyleInfo")
        Me.fgInvBox.TabIndex = 3
        '
        'frmPrintInvLabel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1268, 784)
        Me.Controls.Add(Me.C1DockingTab1)
        Me.Controls.Add(Me.C1Ribbon1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmPrintInvLabel"
        Me.Text = "打印库存标签"
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab1.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitContainer1.ResumeLayout(False)
        Me.C1SplitterPanel1.ResumeLayout(False)
        CType(Me.fgInv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitterPanel2.ResumeLayout(False)
        CType(Me.fgInvLot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitterPanel3.ResumeLayout(False)
        CType(Me.fgInvBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents C1Ribbon1 As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents RibbonApplicationMenu1 As C1.Win.C1Ribbon.RibbonApplicationMenu
    Friend WithEvents RibbonConfigToolBar1 As C1.Win.C1Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Friend WithEvents RibbonTab1 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup1 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbQueryInv As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents txtQueryInvFilter As C1.Win.C1Ribbon.RibbonTextBox
    Friend WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbPrintLotLabel As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents C1DockingTab1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1SplitContainer1 As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents C1SplitterPanel1 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgInv As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents C1SplitterPanel2 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgInvLot As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents C1SplitterPanel3 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgInvBox As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents RibbonBottomToolBar1 As C1.Win.C1Ribbon.RibbonBottomToolBar
    Friend WithEvents RibbonGroup2 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbPrintWJLabel As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonTopToolBar1 As C1.Win.C1Ribbon.RibbonTopToolBar
End Class
