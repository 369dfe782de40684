<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDII_Role_Exe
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim PanelElement1 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement
        Dim ImageElement1 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement
        Dim PanelElement2 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement
        Dim TextElement1 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement
        Dim PanelElement3 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement
        Dim ImageElement2 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement
        Dim PanelElement4 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement
        Dim TextElement2 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDII_Role_Exe))
        Dim PanelElement5 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement
        Dim ImageElement3 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement
        Dim TextElement3 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement
        Me.tempRole = New C1.Win.C1Tile.Template
        Me.tempDepartment = New C1.Win.C1Tile.Template
        Me.gpRole = New C1.Win.C1Tile.Group
        Me.Tile_Scan_DS_OnWay = New C1.Win.C1Tile.Tile
        Me.Tile_Accept = New C1.Win.C1Tile.Tile
        Me.Tile_IQC_Supplier = New C1.Win.C1Tile.Tile
        Me.Tile_Audit = New C1.Win.C1Tile.Tile
        Me.Tile_Out = New C1.Win.C1Tile.Tile
        Me.Tile_Rework = New C1.Win.C1Tile.Tile
        Me.Tile_Manu_QC = New C1.Win.C1Tile.Tile
        Me.gpDII_Admin = New C1.Win.C1Tile.Group
        Me.Tile_DII = New C1.Win.C1Tile.Tile
        Me.tcLogin = New C1.Win.C1Tile.C1TileControl
        Me.Tile_IQC_Inner = New C1.Win.C1Tile.Tile
        Me.SuspendLayout()
        '
        'tempRole
        '
        Me.tempRole.Description = "角色"
        PanelElement1.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement1.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement1.ImageSelector = C1.Win.C1Tile.ImageSelector.ActiveImage
        ImageElement1.SymbolSize = C1.Win.C1Tile.SymbolSize.Large
        PanelElement1.Children.Add(ImageElement1)
        PanelElement1.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement1.FixedHeight = 80
        PanelElement2.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        PanelElement2.Children.Add(TextElement1)
        PanelElement2.Dock = System.Windows.Forms.DockStyle.Fill
        PanelElement2.Orientation = C1.Win.C1Tile.LayoutOrientation.Vertical
        Me.tempRole.Elements.Add(PanelElement1)
        Me.tempRole.Elements.Add(PanelElement2)
        Me.tempRole.Name = "tempRole"
        '
        'tempDepartment
        '
        Me.tempDepartment.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.tempDepartment.Description = "部门"
        PanelElement3.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement2.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement2.FixedWidth = 50
        ImageElement2.ImageSelector = C1.Win.C1Tile.ImageSelector.ActiveImage
        PanelElement3.Children.Add(ImageElement2)
        PanelElement3.Dock = System.Windows.Forms.DockStyle.Left
        PanelElement3.FixedWidth = 64
        PanelElement4.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        PanelElement4.Children.Add(TextElement2)
        PanelElement4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tempDepartment.Elements.Add(PanelElement3)
        Me.tempDepartment.Elements.Add(PanelElement4)
        Me.tempDepartment.Name = "tempDepartment"
        '
        'gpRole
        '
        Me.gpRole.Name = "gpRole"
        Me.gpRole.Text = "流程"
        Me.gpRole.Tiles.Add(Me.Tile_Scan_DS_OnWay)
        Me.gpRole.Tiles.Add(Me.Tile_Accept)
        Me.gpRole.Tiles.Add(Me.Tile_IQC_Supplier)
        Me.gpRole.Tiles.Add(Me.Tile_IQC_Inner)
        Me.gpRole.Tiles.Add(Me.Tile_Audit)
        Me.gpRole.Tiles.Add(Me.Tile_Out)
        Me.gpRole.Tiles.Add(Me.Tile_Rework)
        Me.gpRole.Tiles.Add(Me.Tile_Manu_QC)
        '
        'Tile_Scan_DS_OnWay
        '
        Me.Tile_Scan_DS_OnWay.HorizontalSize = 2
        Me.Tile_Scan_DS_OnWay.Name = "Tile_Scan_DS_OnWay"
        Me.Tile_Scan_DS_OnWay.Symbol = C1.Win.C1Tile.TileSymbol.Quantity
        Me.Tile_Scan_DS_OnWay.Template = Me.tempRole
        Me.Tile_Scan_DS_OnWay.Text = "扫描接收供应商来料"
        Me.Tile_Scan_DS_OnWay.ToolTipText = "扫描供应商送货单以接收来料"
        '
        'Tile_Accept
        '
        Me.Tile_Accept.HorizontalSize = 2
        Me.Tile_Accept.Image = CType(resources.GetObject("Tile_Accept.Image"), System.Drawing.Image)
        Me.Tile_Accept.Name = "Tile_Accept"
        Me.Tile_Accept.Symbol = C1.Win.C1Tile.TileSymbol.Image
        Me.Tile_Accept.Template = Me.tempRole
        Me.Tile_Accept.Text = "物流接收"
        '
        'Tile_IQC_Supplier
        '
        Me.Tile_IQC_Supplier.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Tile_IQC_Supplier.HorizontalSize = 2
        Me.Tile_IQC_Supplier.Name = "Tile_IQC_Supplier"
        Me.Tile_IQC_Supplier.Symbol = C1.Win.C1Tile.TileSymbol.Save
        Me.Tile_IQC_Supplier.Template = Me.tempRole
        Me.Tile_IQC_Supplier.Text = "供应商来料检验"
        '
        'Tile_Audit
        '
        Me.Tile_Audit.BackColor = System.Drawing.Color.DarkGoldenrod
        Me.Tile_Audit.HorizontalSize = 2
        Me.Tile_Audit.Name = "Tile_Audit"
        Me.Tile_Audit.Symbol = C1.Win.C1Tile.TileSymbol.Case_1
        Me.Tile_Audit.Template = Me.tempRole
        Me.Tile_Audit.Text = "不合格评审"
        '
        'Tile_Out
        '
        Me.Tile_Out.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Tile_Out.HorizontalSize = 2
        Me.Tile_Out.Name = "Tile_Out"
        Me.Tile_Out.Symbol = C1.Win.C1Tile.TileSymbol.DeliveryToCustomer
        Me.Tile_Out.Template = Me.tempRole
        Me.Tile_Out.Text = "外加工"
        '
        'Tile_Rework
        '
        Me.Tile_Rework.BackColor = System.Drawing.Color.Maroon
        Me.Tile_Rework.HorizontalSize = 2
        Me.Tile_Rework.Name = "Tile_Rework"
        Me.Tile_Rework.Symbol = C1.Win.C1Tile.TileSymbol.RecurringTransactionsList
        Me.Tile_Rework.Template = Me.tempRole
        Me.Tile_Rework.Text = "返工"
        '
        'Tile_Manu_QC
        '
        Me.Tile_Manu_QC.BackColor = System.Drawing.Color.Olive
        Me.Tile_Manu_QC.HorizontalSize = 2
        Me.Tile_Manu_QC.Name = "Tile_Manu_QC"
        Me.Tile_Manu_QC.Symbol = C1.Win.C1Tile.TileSymbol.PayrollTax
        Me.Tile_Manu_QC.Template = Me.tempRole
        Me.Tile_Manu_QC.Text = "生产检验"
        '
        'gpDII_Admin
        '
        Me.gpDII_Admin.Name = "gpDII_Admin"
        Me.gpDII_Admin.Text = "来料管理"
        Me.gpDII_Admin.Tiles.Add(Me.Tile_DII)
        '
        'Tile_DII
        '
        Me.Tile_DII.BackColor = System.Drawing.Color.Brown
        Me.Tile_DII.Name = "Tile_DII"
        Me.Tile_DII.Symbol = C1.Win.C1Tile.TileSymbol.VectorSymbol
        Me.Tile_DII.Template = Me.tempRole
        Me.Tile_DII.Text = "来料管理"
        '
        'tcLogin
        '
        Me.tcLogin.AllowChecking = True
        Me.tcLogin.BackImageLayout = C1.Win.C1Tile.BackImageLayout.Fit
        PanelElement5.Alignment = System.Drawing.ContentAlignment.BottomLeft
        PanelElement5.Children.Add(ImageElement3)
        PanelElement5.Children.Add(TextElement3)
        PanelElement5.Margin = New System.Windows.Forms.Padding(10, 6, 10, 6)
        Me.tcLogin.DefaultTemplate.Elements.Add(PanelElement5)
        Me.tcLogin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcLogin.Groups.Add(Me.gpDII_Admin)
        Me.tcLogin.Groups.Add(Me.gpRole)
        Me.tcLogin.Location = New System.Drawing.Point(0, 0)
        Me.tcLogin.Name = "tcLogin"
        Me.tcLogin.Size = New System.Drawing.Size(1309, 599)
        Me.tcLogin.TabIndex = 1
        Me.tcLogin.Templates.Add(Me.tempDepartment)
        Me.tcLogin.Templates.Add(Me.tempRole)
        '
        'Tile_IQC_Inner
        '
        Me.Tile_IQC_Inner.HorizontalSize = 2
        Me.Tile_IQC_Inner.Name = "Tile_IQC_Inner"
        Me.Tile_IQC_Inner.Symbol = C1.Win.C1Tile.TileSymbol.Partition
        Me.Tile_IQC_Inner.Template = Me.tempRole
        Me.Tile_IQC_Inner.Text = "自制车间来料检验"
        '
        'frmDII_Role_Exe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1309, 599)
        Me.Controls.Add(Me.tcLogin)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDII_Role_Exe"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "大物流系统 - 来料管理"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tempRole As C1.Win.C1Tile.Template
    Friend WithEvents tempDepartment As C1.Win.C1Tile.Template
    Friend WithEvents gpRole As C1.Win.C1Tile.Group
    Friend WithEvents Tile_Accept As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_IQC_Supplier As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Audit As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Out As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Rework As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Manu_QC As C1.Win.C1Tile.Tile
    Friend WithEvents gpDII_Admin As C1.Win.C1Tile.Group
    Friend WithEvents Tile_DII As C1.Win.C1Tile.Tile
    Friend WithEvents tcLogin As C1.Win.C1Tile.C1TileControl
    Friend WithEvents Tile_Scan_DS_OnWay As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_IQC_Inner As C1.Win.C1Tile.Tile
End Class
