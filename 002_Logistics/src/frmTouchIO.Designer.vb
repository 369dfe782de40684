<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTouchIO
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
        Dim PanelElement1 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement1 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim TextElement1 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTouchIO))
        Dim PanelElement2 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement2 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim PanelElement3 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement2 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement4 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement3 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim PanelElement5 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement3 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Me.tcLogin = New C1.Win.C1Tile.C1TileControl()
        Me.gpRole = New C1.Win.C1Tile.Group()
        Me.Tile_Accept = New C1.Win.C1Tile.Tile()
        Me.tempRole = New C1.Win.C1Tile.Template()
        Me.Tile_Out = New C1.Win.C1Tile.Tile()
        Me.Tile_Manu_In = New C1.Win.C1Tile.Tile()
        Me.Tile_ReworkIn = New C1.Win.C1Tile.Tile()
        Me.Tile_WC_Return = New C1.Win.C1Tile.Tile()
        Me.gpIO = New C1.Win.C1Tile.Group()
        Me.Tile_Warehouse_IssOut = New C1.Win.C1Tile.Tile()
        Me.Tile_Warehous_In = New C1.Win.C1Tile.Tile()
        Me.Tile_Department_Out = New C1.Win.C1Tile.Tile()
        Me.TileOutRework = New C1.Win.C1Tile.Tile()
        Me.Tile_Return = New C1.Win.C1Tile.Tile()
        Me.Gp_MOVE = New C1.Win.C1Tile.Group()
        Me.Tile_MOVE = New C1.Win.C1Tile.Tile()
        Me.Group1 = New C1.Win.C1Tile.Group()
        Me.Tile_Check_Inv = New C1.Win.C1Tile.Tile()
        Me.Tile_Check_Label = New C1.Win.C1Tile.Tile()
        Me.Group2 = New C1.Win.C1Tile.Group()
        Me.Tile_Contain = New C1.Win.C1Tile.Tile()
        Me.Tile_Contain_Not = New C1.Win.C1Tile.Tile()
        Me.Tile_Verify_Code = New C1.Win.C1Tile.Tile()
        Me.Tile_Print = New C1.Win.C1Tile.Tile()
        Me.Tile_No_FIFO = New C1.Win.C1Tile.Tile()
        Me.Group3 = New C1.Win.C1Tile.Group()
        Me.Tile1 = New C1.Win.C1Tile.Tile()
        Me.Tile2 = New C1.Win.C1Tile.Tile()
        Me.Tile3 = New C1.Win.C1Tile.Tile()
        Me.tempDepartment = New C1.Win.C1Tile.Template()
        Me.Tile_Print_Inv_Label = New C1.Win.C1Tile.Tile()
        Me.SuspendLayout()
        '
        'tcLogin
        '
        Me.tcLogin.AllowChecking = True
        Me.tcLogin.BackImageLayout = C1.Win.C1Tile.BackImageLayout.Default
        PanelElement1.Alignment = System.Drawing.ContentAlignment.BottomLeft
        PanelElement1.Children.Add(ImageElement1)
        PanelElement1.Children.Add(TextElement1)
        PanelElement1.Margin = New System.Windows.Forms.Padding(10, 6, 10, 6)
        Me.tcLogin.DefaultTemplate.Elements.Add(PanelElement1)
        Me.tcLogin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcLogin.Groups.Add(Me.gpRole)
        Me.tcLogin.Groups.Add(Me.gpIO)
        Me.tcLogin.Groups.Add(Me.Gp_MOVE)
        Me.tcLogin.Groups.Add(Me.Group1)
        Me.tcLogin.Groups.Add(Me.Group2)
        Me.tcLogin.Groups.Add(Me.Group3)
        Me.tcLogin.Location = New System.Drawing.Point(0, 0)
        Me.tcLogin.Name = "tcLogin"
        Me.tcLogin.Size = New System.Drawing.Size(1400, 756)
        Me.tcLogin.TabIndex = 2
        Me.tcLogin.Templates.Add(Me.tempDepartment)
        Me.tcLogin.Templates.Add(Me.tempRole)
        '
        'gpRole
        '
        Me.gpRole.Name = "gpRole"
        Me.gpRole.Text = "入库"
        Me.gpRole.Tiles.Add(Me.Tile_Accept)
        Me.gpRole.Tiles.Add(Me.Tile_Out)
        Me.gpRole.Tiles.Add(Me.Tile_Manu_In)
        Me.gpRole.Tiles.Add(Me.Tile_ReworkIn)
        Me.gpRole.Tiles.Add(Me.Tile_WC_Return)
        '
        'Tile_Accept
        '
        Me.Tile_Accept.HorizontalSize = 2
        Me.Tile_Accept.Image = CType(resources.GetObject("Tile_Accept.Image"), System.Drawing.Image)
        Me.Tile_Accept.Name = "Tile_Accept"
        Me.Tile_Accept.Symbol = C1.Win.C1Tile.TileSymbol.Cube_2
        Me.Tile_Accept.Template = Me.tempRole
        Me.Tile_Accept.Text = "来料接收入库"
        '
        'tempRole
        '
        Me.tempRole.Description = "角色"
        PanelElement2.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement2.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement2.ImageSelector = C1.Win.C1Tile.ImageSelector.Separated
        ImageElement2.SymbolSize = C1.Win.C1Tile.SymbolSize.Standard
        PanelElement2.Children.Add(ImageElement2)
        PanelElement2.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement2.FixedHeight = 80
        PanelElement3.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        PanelElement3.Children.Add(TextElement2)
        PanelElement3.Dock = System.Windows.Forms.DockStyle.Fill
        PanelElement3.Orientation = C1.Win.C1Tile.LayoutOrientation.Vertical
        Me.tempRole.Elements.Add(PanelElement2)
        Me.tempRole.Elements.Add(PanelElement3)
        Me.tempRole.Name = "tempRole"
        '
        'Tile_Out
        '
        Me.Tile_Out.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Tile_Out.HorizontalSize = 2
        Me.Tile_Out.Name = "Tile_Out"
        Me.Tile_Out.Symbol = C1.Win.C1Tile.TileSymbol.Account
        Me.Tile_Out.Template = Me.tempRole
        Me.Tile_Out.Text = "外加工"
        '
        'Tile_Manu_In
        '
        Me.Tile_Manu_In.HorizontalSize = 2
        Me.Tile_Manu_In.Name = "Tile_Manu_In"
        Me.Tile_Manu_In.Symbol = C1.Win.C1Tile.TileSymbol.Cube_5
        Me.Tile_Manu_In.Template = Me.tempRole
        Me.Tile_Manu_In.Text = "生产入库"
        '
        'Tile_ReworkIn
        '
        Me.Tile_ReworkIn.HorizontalSize = 2
        Me.Tile_ReworkIn.Name = "Tile_ReworkIn"
        Me.Tile_ReworkIn.Symbol = C1.Win.C1Tile.TileSymbol.Safety
        Me.Tile_ReworkIn.Template = Me.tempRole
        Me.Tile_ReworkIn.Text = "拆解/返修入库"
        '
        'Tile_WC_Return
        '
        Me.Tile_WC_Return.HorizontalSize = 2
        Me.Tile_WC_Return.Name = "Tile_WC_Return"
        Me.Tile_WC_Return.Symbol = C1.Win.C1Tile.TileSymbol.Home
        Me.Tile_WC_Return.Template = Me.tempRole
        Me.Tile_WC_Return.Text = "生产线返回"
        '
        'gpIO
        '
        Me.gpIO.Name = "gpIO"
        Me.gpIO.Text = "出库"
        Me.gpIO.Tiles.Add(Me.Tile_Warehouse_IssOut)
        Me.gpIO.Tiles.Add(Me.Tile_Warehous_In)
        Me.gpIO.Tiles.Add(Me.Tile_Department_Out)
        Me.gpIO.Tiles.Add(Me.TileOutRework)
        Me.gpIO.Tiles.Add(Me.Tile_Return)
        '
        'Tile_Warehouse_IssOut
        '
        Me.Tile_Warehouse_IssOut.BackColor = System.Drawing.Color.Green
        Me.Tile_Warehouse_IssOut.HorizontalSize = 2
        Me.Tile_Warehouse_IssOut.Name = "Tile_Warehouse_IssOut"
        Me.Tile_Warehouse_IssOut.Symbol = C1.Win.C1Tile.TileSymbol.Rotate
        Me.Tile_Warehouse_IssOut.Template = Me.tempRole
        Me.Tile_Warehouse_IssOut.Text = "投料出库"
        '
        'Tile_Warehous_In
        '
        Me.Tile_Warehous_In.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Tile_Warehous_In.HorizontalSize = 2
        Me.Tile_Warehous_In.Name = "Tile_Warehous_In"
        Me.Tile_Warehous_In.Symbol = C1.Win.C1Tile.TileSymbol.Slideshow
        Me.Tile_Warehous_In.Template = Me.tempRole
        Me.Tile_Warehous_In.Text = "领料出库"
        '
        'Tile_Department_Out
        '
        Me.Tile_Department_Out.HorizontalSize = 2
        Me.Tile_Department_Out.Name = "Tile_Department_Out"
        Me.Tile_Department_Out.Symbol = C1.Win.C1Tile.TileSymbol.TabKey
        Me.Tile_Department_Out.Template = Me.tempRole
        Me.Tile_Department_Out.Text = "部门领料"
        '
        'TileOutRework
        '
        Me.TileOutRework.Name = "TileOutRework"
        Me.TileOutRework.Text = "返工出库"
        '
        'Tile_Return
        '
        Me.Tile_Return.Name = "Tile_Return"
        Me.Tile_Return.Symbol = C1.Win.C1Tile.TileSymbol.Accept
        Me.Tile_Return.Template = Me.tempRole
        Me.Tile_Return.Text = "退货"
        '
        'Gp_MOVE
        '
        Me.Gp_MOVE.Name = "Gp_MOVE"
        Me.Gp_MOVE.Text = "移动"
        Me.Gp_MOVE.Tiles.Add(Me.Tile_MOVE)
        '
        'Tile_MOVE
        '
        Me.Tile_MOVE.Name = "Tile_MOVE"
        Me.Tile_MOVE.Symbol = C1.Win.C1Tile.TileSymbol.MoveWithArrow
        Me.Tile_MOVE.Template = Me.tempRole
        Me.Tile_MOVE.Text = "移动托盘"
        '
        'Group1
        '
        Me.Group1.Name = "Group1"
        Me.Group1.Text = "盘点"
        Me.Group1.Tiles.Add(Me.Tile_Check_Inv)
        Me.Group1.Tiles.Add(Me.Tile_Check_Label)
        '
        'Tile_Check_Inv
        '
        Me.Tile_Check_Inv.Name = "Tile_Check_Inv"
        Me.Tile_Check_Inv.Template = Me.tempRole
        Me.Tile_Check_Inv.Text = "盘点"
        '
        'Tile_Check_Label
        '
        Me.Tile_Check_Label.Name = "Tile_Check_Label"
        Me.Tile_Check_Label.Symbol = C1.Win.C1Tile.TileSymbol.Email
        Me.Tile_Check_Label.Template = Me.tempRole
        Me.Tile_Check_Label.Text = "检查包装标签"
        '
        'Group2
        '
        Me.Group2.Name = "Group2"
        Me.Group2.Text = "质量问题"
        Me.Group2.Tiles.Add(Me.Tile_Contain)
        Me.Group2.Tiles.Add(Me.Tile_Contain_Not)
        Me.Group2.Tiles.Add(Me.Tile_Verify_Code)
        Me.Group2.Tiles.Add(Me.Tile_Print)
        Me.Group2.Tiles.Add(Me.Tile_No_FIFO)
        Me.Group2.Tiles.Add(Me.Tile_Print_Inv_Label)
        '
        'Tile_Contain
        '
        Me.Tile_Contain.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Tile_Contain.Name = "Tile_Contain"
        Me.Tile_Contain.Symbol = C1.Win.C1Tile.TileSymbol.Block
        Me.Tile_Contain.Template = Me.tempRole
        Me.Tile_Contain.Text = "封存"
        '
        'Tile_Contain_Not
        '
        Me.Tile_Contain_Not.Name = "Tile_Contain_Not"
        Me.Tile_Contain_Not.Symbol = C1.Win.C1Tile.TileSymbol.Minus
        Me.Tile_Contain_Not.Template = Me.tempRole
        Me.Tile_Contain_Not.Text = "解除封存"
        '
        'Tile_Verify_Code
        '
        Me.Tile_Verify_Code.Name = "Tile_Verify_Code"
        Me.Tile_Verify_Code.Symbol = C1.Win.C1Tile.TileSymbol.Leaf
        Me.Tile_Verify_Code.Template = Me.tempRole
        Me.Tile_Verify_Code.Text = "条码验证"
        '
        'Tile_Print
        '
        Me.Tile_Print.Name = "Tile_Print"
        Me.Tile_Print.Symbol = C1.Win.C1Tile.TileSymbol.Print
        Me.Tile_Print.Template = Me.tempRole
        Me.Tile_Print.Text = "重打印标签"
        '
        'Tile_No_FIFO
        '
        Me.Tile_No_FIFO.Name = "Tile_No_FIFO"
        Me.Tile_No_FIFO.Template = Me.tempRole
        Me.Tile_No_FIFO.Text = "解除FIFO限制"
        '
        'Group3
        '
        Me.Group3.Name = "Group3"
        Me.Group3.Text = "自制车间"
        Me.Group3.Tiles.Add(Me.Tile1)
        Me.Group3.Tiles.Add(Me.Tile2)
        Me.Group3.Tiles.Add(Me.Tile3)
        '
        'Tile1
        '
        Me.Tile1.Name = "Tile1"
        Me.Tile1.Template = Me.tempRole
        Me.Tile1.Text = "自制车间成品入库"
        '
        'Tile2
        '
        Me.Tile2.Name = "Tile2"
        Me.Tile2.Template = Me.tempRole
        Me.Tile2.Text = "自制车间成品出库"
        '
        'Tile3
        '
        Me.Tile3.Name = "Tile3"
        Me.Tile3.Template = Me.tempRole
        Me.Tile3.Text = "急件成品出库"
        '
        'tempDepartment
        '
        Me.tempDepartment.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.tempDepartment.Description = "部门"
        PanelElement4.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement3.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement3.FixedWidth = 50
        ImageElement3.ImageSelector = C1.Win.C1Tile.ImageSelector.Separated
        PanelElement4.Children.Add(ImageElement3)
        PanelElement4.Dock = System.Windows.Forms.DockStyle.Left
        PanelElement4.FixedWidth = 64
        PanelElement5.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        PanelElement5.Children.Add(TextElement3)
        PanelElement5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tempDepartment.Elements.Add(PanelElement4)
        Me.tempDepartment.Elements.Add(PanelElement5)
        Me.tempDepartment.Name = "tempDepartment"
        '
        'Tile_Print_Inv_Label
        '
        Me.Tile_Print_Inv_Label.Name = "Tile_Print_Inv_Label"
        Me.Tile_Print_Inv_Label.Symbol = C1.Win.C1Tile.TileSymbol.ProgressBar
        Me.Tile_Print_Inv_Label.Template = Me.tempRole
        Me.Tile_Print_Inv_Label.Text = "打印库存托盘标签"
        '
        'frmTouchIO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1400, 756)
        Me.Controls.Add(Me.tcLogin)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTouchIO"
        Me.Text = "大物流系统 - 零部件库/来料库 出入库"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tcLogin As C1.Win.C1Tile.C1TileControl
    Friend WithEvents gpRole As C1.Win.C1Tile.Group
    Friend WithEvents Tile_Accept As C1.Win.C1Tile.Tile
    Friend WithEvents tempRole As C1.Win.C1Tile.Template
    Friend WithEvents Tile_Out As C1.Win.C1Tile.Tile
    Friend WithEvents gpIO As C1.Win.C1Tile.Group
    Friend WithEvents Tile_Warehouse_IssOut As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Warehous_In As C1.Win.C1Tile.Tile
    Friend WithEvents tempDepartment As C1.Win.C1Tile.Template
    Friend WithEvents Tile_WC_Return As C1.Win.C1Tile.Tile
    Friend WithEvents Group1 As C1.Win.C1Tile.Group
    Friend WithEvents Tile_Check_Inv As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Manu_In As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Department_Out As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_ReworkIn As C1.Win.C1Tile.Tile
    Friend WithEvents Group2 As C1.Win.C1Tile.Group
    Friend WithEvents Tile_Contain As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Contain_Not As C1.Win.C1Tile.Tile
    Friend WithEvents Gp_MOVE As C1.Win.C1Tile.Group
    Friend WithEvents Tile_MOVE As C1.Win.C1Tile.Tile
    Friend WithEvents TileOutRework As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Verify_Code As C1.Win.C1Tile.Tile
    Friend WithEvents Group3 As C1.Win.C1Tile.Group
    Friend WithEvents Tile1 As C1.Win.C1Tile.Tile
    Friend WithEvents Tile2 As C1.Win.C1Tile.Tile
    Friend WithEvents Tile3 As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Return As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Print As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_No_FIFO As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Check_Label As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Print_Inv_Label As C1.Win.C1Tile.Tile

End Class
