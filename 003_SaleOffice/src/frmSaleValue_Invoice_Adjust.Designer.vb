<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaleValue_Invoice_Adjust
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSaleValue_Invoice_Adjust))
        Me.C1Ribbon1 = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.RibbonTab1 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbAdjustSV_CII = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        Me.cdtSale = New C1.Win.C1Command.C1DockingTab()
        Me.tpSale = New C1.Win.C1Command.C1DockingTabPage()
        Me.cfgSale = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpSV_CII = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgCII_SV = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1StatusBar1 = New C1.Win.C1Ribbon.C1StatusBar()
        Me.tssSum = New C1.Win.C1Ribbon.RibbonLabel()
        Me.RibbonButton1 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton2 = New C1.Win.C1Ribbon.RibbonButton()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cdtSale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cdtSale.SuspendLayout()
        Me.tpSale.SuspendLayout()
        CType(Me.cfgSale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpSV_CII.SuspendLayout()
        CType(Me.fgCII_SV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.C1Ribbon1.Size = New System.Drawing.Size(918, 156)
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
        Me.RibbonTab1.Text = "销售与发票"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.rbAdjustSV_CII)
        Me.RibbonGroup1.Items.Add(Me.RibbonButton1)
        Me.RibbonGroup1.Items.Add(Me.RibbonButton2)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "分组"
        '
        'rbAdjustSV_CII
        '
        Me.rbAdjustSV_CII.LargeImage = CType(resources.GetObject("rbAdjustSV_CII.LargeImage"), System.Drawing.Image)
        Me.rbAdjustSV_CII.Name = "rbAdjustSV_CII"
        Me.rbAdjustSV_CII.SmallImage = CType(resources.GetObject("rbAdjustSV_CII.SmallImage"), System.Drawing.Image)
        Me.rbAdjustSV_CII.Text = "按日期顺序整理开票对应的销售"
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'cdtSale
        '
        Me.cdtSale.Controls.Add(Me.tpSale)
        Me.cdtSale.Controls.Add(Me.tpSV_CII)
        Me.cdtSale.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cdtSale.Location = New System.Drawing.Point(0, 156)
        Me.cdtSale.Name = "cdtSale"
        Me.cdtSale.SelectedIndex = 1
        Me.cdtSale.Size = New System.Drawing.Size(918, 419)
        Me.cdtSale.TabIndex = 1
        Me.cdtSale.TabsSpacing = 5
        Me.cdtSale.TabStyle = CType(6, C1.Win.C1Command.TabStyleEnum)
        Me.cdtSale.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Blue
        Me.cdtSale.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Blue
        '
        'tpSale
        '
        Me.tpSale.Controls.Add(Me.cfgSale)
        Me.tpSale.Location = New System.Drawing.Point(1, 25)
        Me.tpSale.Name = "tpSale"
        Me.tpSale.Size = New System.Drawing.Size(916, 393)
        Me.tpSale.TabIndex = 0
        Me.tpSale.Text = "销售"
        '
        'cfgSale
        '
        Me.cfgSale.AllowEditing = False
        Me.cfgSale.AllowFiltering = True
        Me.cfgSale.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.cfgSale.AutoClipboard = True
        Me.cfgSale.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.cfgSale.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgSale.ExtendLastCol = True
        Me.cfgSale.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.cfgSale.Location = New System.Drawing.Point(0, 0)
        Me.cfgSale.Name = "cfgSale"
        Me.cfgSale.Rows.DefaultSize = 20
        Me.cfgSale.Size = New System.Drawing.Size(916, 393)
        Me.cfgSale.StyleInfo = resources.GetString("cfgSale.StyleInfo")
        Me.cfgSale.TabIndex = 20
        Me.cfgSale.Tree.Indent = 18
        Me.cfgSale.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
        '
        'tpSV_CII
        '
        Me.tpSV_CII.Controls.Add(Me.fgCII_SV)
        Me.tpSV_CII.Location = New System.Drawing.Point(1, 25)
        Me.tpSV_CII.Name = "tpSV_CII"
        Me.tpSV_CII.Size = New System.Drawing.Size(916, 393)
        Me.tpSV_CII.TabIndex = 1
        Me.tpSV_CII.Text = "发票关联销售"
        '
        'fgCII_SV
        '
        Me.fgCII_SV.AllowEditing = False
        Me.fgCII_SV.AllowFiltering = True
        Me.fgCII_SV.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.fgCII_SV.AutoClipboard = True
        Me.fgCII_SV.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgCII_SV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgCII_SV.ExtendLastCol = True
        Me.fgCII_SV.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgCII_SV.Location = New System.Drawing.Point(0, 0)
        Me.fgCII_SV.Name = "fgCII_SV"
        Me.fgCII_SV.Rows.DefaultSize = 20
        Me.fgCII_SV.Size = New System.Drawing.Size(916, 393)
        Me.fgCII_SV.StyleInfo = resources.GetString("fgCII_SV.StyleInfo")
        Me.fgCII_SV.TabIndex = 21
        Me.fgCII_SV.Tree.Indent = 18
        Me.fgCII_SV.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.C1StatusBar1.LeftPaneItems.Add(Me.tssSum)
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 575)
        Me.C1StatusBar1.Name = "C1StatusBar1"
        Me.C1StatusBar1.Size = New System.Drawing.Size(918, 23)
        '
        'tssSum
        '
        Me.tssSum.Name = "tssSum"
        Me.tssSum.Text = "标签"
        '
        'RibbonButton1
        '
        Me.RibbonButton1.Name = "RibbonButton1"
        Me.RibbonButton1.SmallImage = CType(resources.GetObject("RibbonButton1.SmallImage"), System.Drawing.Image)
        Me.RibbonButton1.Text = "设置过量开票调整.不调整标识"
        '
        'RibbonButton2
        '
        Me.RibbonButton2.Name = "RibbonButton2"
        Me.RibbonButton2.SmallImage = CType(resources.GetObject("RibbonButton2.SmallImage"), System.Drawing.Image)
        Me.RibbonButton2.Text = "取消不调整标识"
        '
        'frmSaleValue_Invoice_Adjust
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(918, 598)
        Me.Controls.Add(Me.cdtSale)
        Me.Controls.Add(Me.C1StatusBar1)
        Me.Controls.Add(Me.C1Ribbon1)
        Me.Name = "frmSaleValue_Invoice_Adjust"
        Me.Text = "调整开票关联销售"
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cdtSale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cdtSale.ResumeLayout(False)
        Me.tpSale.ResumeLayout(False)
        CType(Me.cfgSale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpSV_CII.ResumeLayout(False)
        CType(Me.fgCII_SV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents cdtSale As C1.Win.C1Command.C1DockingTab
    Friend WithEvents tpSale As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents rbAdjustSV_CII As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cfgSale As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpSV_CII As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents fgCII_SV As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents C1StatusBar1 As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents tssSum As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents RibbonButton1 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButton2 As C1.Win.C1Ribbon.RibbonButton
End Class
