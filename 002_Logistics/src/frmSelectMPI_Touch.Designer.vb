<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectMPI_Touch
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
        Dim PanelElement1 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement1 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim TextElement1 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement2 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement2 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim PanelElement3 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement10 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectMPI_Touch))
        Dim PanelElement4 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement3 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim PanelElement5 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement2 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement6 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement3 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement7 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement4 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement8 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement5 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement9 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement6 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement10 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement4 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim PanelElement11 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement1_1 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement12 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement12 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement13 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement13 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement14 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement14 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement15 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement15 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement16 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement5 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim PanelElement17 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement11 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement18 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement6 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim TextElement16 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement19 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement7 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim PanelElement20 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement20 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Me.tcMPI = New C1.Win.C1Tile.C1TileControl()
        Me.gpWC_Group = New C1.Win.C1Tile.Group()
        Me.Tile_DII = New C1.Win.C1Tile.Tile()
        Me.tempRole = New C1.Win.C1Tile.Template()
        Me.gpWC = New C1.Win.C1Tile.Group()
        Me.Tile_Accept = New C1.Win.C1Tile.Tile()
        Me.gpDate = New C1.Win.C1Tile.Group()
        Me.Tile1 = New C1.Win.C1Tile.Tile()
        Me.gpMPI = New C1.Win.C1Tile.Group()
        Me.Tile_Warehous_In = New C1.Win.C1Tile.Tile()
        Me.tempProduct = New C1.Win.C1Tile.Template()
        Me.Tile_Warehouse_Out = New C1.Win.C1Tile.Tile()
        Me.tempPart = New C1.Win.C1Tile.Template()
        Me.tempDepartment = New C1.Win.C1Tile.Template()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tcSelect = New C1.Win.C1Tile.C1TileControl()
        Me.Group1 = New C1.Win.C1Tile.Group()
        Me.TileSelect_WC_List = New C1.Win.C1Tile.Tile()
        Me.Template1 = New C1.Win.C1Tile.Template()
        Me.Group2 = New C1.Win.C1Tile.Group()
        Me.TileSelect_WC = New C1.Win.C1Tile.Tile()
        Me.Group4 = New C1.Win.C1Tile.Group()
        Me.TileSelectDate = New C1.Win.C1Tile.Tile()
        Me.cbToday = New System.Windows.Forms.CheckBox()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcMPI
        '
        Me.tcMPI.AllowChecking = True
        Me.tcMPI.BackImageLayout = C1.Win.C1Tile.BackImageLayout.Normal
        PanelElement1.Alignment = System.Drawing.ContentAlignment.BottomLeft
        PanelElement1.Children.Add(ImageElement1)
        PanelElement1.Children.Add(TextElement1)
        PanelElement1.Margin = New System.Windows.Forms.Padding(10, 6, 10, 6)
        Me.tcMPI.DefaultTemplate.Elements.Add(PanelElement1)
        Me.tcMPI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcMPI.Groups.Add(Me.gpWC_Group)
        Me.tcMPI.Groups.Add(Me.gpWC)
        Me.tcMPI.Groups.Add(Me.gpDate)
        Me.tcMPI.Groups.Add(Me.gpMPI)
        Me.tcMPI.Location = New System.Drawing.Point(0, 0)
        Me.tcMPI.Name = "tcMPI"
        Me.tcMPI.Orientation = C1.Win.C1Tile.LayoutOrientation.Vertical
        Me.tcMPI.Padding = New System.Windows.Forms.Padding(0)
        Me.tcMPI.Size = New System.Drawing.Size(1003, 342)
        Me.tcMPI.TabIndex = 2
        Me.tcMPI.Templates.Add(Me.tempDepartment)
        Me.tcMPI.Templates.Add(Me.tempRole)
        Me.tcMPI.Templates.Add(Me.tempProduct)
        Me.tcMPI.Templates.Add(Me.tempPart)
        Me.tcMPI.TextSize = 18.0!
        '
        'gpWC_Group
        '
        Me.gpWC_Group.Name = "gpWC_Group"
        Me.gpWC_Group.Text = "生产线分组"
        Me.gpWC_Group.Tiles.Add(Me.Tile_DII)
        '
        'Tile_DII
        '
        Me.Tile_DII.BackColor = System.Drawing.Color.Brown
        Me.Tile_DII.Name = "Tile_DII"
        Me.Tile_DII.Symbol = C1.Win.C1Tile.TileSymbol.DefinitionUpdate
        Me.Tile_DII.Template = Me.tempRole
        Me.Tile_DII.Text = "生产线分组"
        '
        'tempRole
        '
        Me.tempRole.Description = "角色"
        PanelElement2.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement2.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement2.ImageSelector = C1.Win.C1Tile.ImageSelector.Image1
        ImageElement2.SymbolSize = C1.Win.C1Tile.SymbolSize.Large
        PanelElement2.Children.Add(ImageElement2)
        PanelElement2.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement2.FixedHeight = 48
        PanelElement3.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        TextElement10.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        PanelElement3.Children.Add(TextElement10)
        PanelElement3.Dock = System.Windows.Forms.DockStyle.Fill
        PanelElement3.Orientation = C1.Win.C1Tile.LayoutOrientation.Vertical
        Me.tempRole.Elements.Add(PanelElement2)
        Me.tempRole.Elements.Add(PanelElement3)
        Me.tempRole.Name = "tempRole"
        '
        'gpWC
        '
        Me.gpWC.Name = "gpWC"
        Me.gpWC.Text = "生产线"
        Me.gpWC.Tiles.Add(Me.Tile_Accept)
        '
        'Tile_Accept
        '
        Me.Tile_Accept.HorizontalSize = 2
        Me.Tile_Accept.Image = CType(resources.GetObject("Tile_Accept.Image"), System.Drawing.Image)
        Me.Tile_Accept.Name = "Tile_Accept"
        Me.Tile_Accept.Symbol = C1.Win.C1Tile.TileSymbol.Subscribe
        Me.Tile_Accept.Template = Me.tempRole
        Me.Tile_Accept.Text = "生产线1"
        '
        'gpDate
        '
        Me.gpDate.Name = "gpDate"
        Me.gpDate.Text = "生产日期"
        Me.gpDate.Tiles.Add(Me.Tile1)
        '
        'Tile1
        '
        Me.Tile1.Name = "Tile1"
        Me.Tile1.Text = "瓷片1"
        '
        'gpMPI
        '
        Me.gpMPI.Name = "gpMPI"
        Me.gpMPI.Text = "生产计划"
        Me.gpMPI.Tiles.Add(Me.Tile_Warehous_In)
        Me.gpMPI.Tiles.Add(Me.Tile_Warehouse_Out)
        '
        'Tile_Warehous_In
        '
        Me.Tile_Warehous_In.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Tile_Warehous_In.HorizontalSize = 2
        Me.Tile_Warehous_In.Name = "Tile_Warehous_In"
        Me.Tile_Warehous_In.Symbol = C1.Win.C1Tile.TileSymbol.Send
        Me.Tile_Warehous_In.Template = Me.tempProduct
        Me.Tile_Warehous_In.Text = "白班 - 1"
        Me.Tile_Warehous_In.Text1 = "PS_ID = 100"
        Me.Tile_Warehous_In.Text2 = "客户图号 版本"
        Me.Tile_Warehous_In.Text3 = "Qty"
        '
        'tempProduct
        '
        Me.tempProduct.Description = "成品计划"
        PanelElement4.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement3.ImageSelector = C1.Win.C1Tile.ImageSelector.Image1
        PanelElement4.Children.Add(ImageElement3)
        PanelElement4.Dock = System.Windows.Forms.DockStyle.Left
        PanelElement4.FixedWidth = 60
        PanelElement5.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        PanelElement5.Children.Add(TextElement2)
        PanelElement5.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement5.FixedHeight = 20
        PanelElement6.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement3.TextSelector = C1.Win.C1Tile.TextSelector.Attribute2
        PanelElement6.Children.Add(TextElement3)
        PanelElement6.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement6.FixedHeight = 20
        PanelElement7.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement4.TextSelector = C1.Win.C1Tile.TextSelector.Attribute3
        TextElement4.TextTrimming = C1.Win.C1Tile.TextTrimming.None
        PanelElement7.Children.Add(TextElement4)
        PanelElement7.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement7.FixedHeight = 20
        PanelElement8.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement5.TextSelector = C1.Win.C1Tile.TextSelector.Attribute4
        PanelElement8.Children.Add(TextElement5)
        PanelElement8.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement8.FixedHeight = 20
        PanelElement9.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement6.TextSelector = C1.Win.C1Tile.TextSelector.Attribute5
        PanelElement9.Children.Add(TextElement6)
        PanelElement9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tempProduct.Elements.Add(PanelElement4)
        Me.tempProduct.Elements.Add(PanelElement5)
        Me.tempProduct.Elements.Add(PanelElement6)
        Me.tempProduct.Elements.Add(PanelElement7)
        Me.tempProduct.Elements.Add(PanelElement8)
        Me.tempProduct.Elements.Add(PanelElement9)
        Me.tempProduct.Name = "tempProduct"
        '
        'Tile_Warehouse_Out
        '
        Me.Tile_Warehouse_Out.BackColor = System.Drawing.Color.Green
        Me.Tile_Warehouse_Out.HorizontalSize = 2
        Me.Tile_Warehouse_Out.Name = "Tile_Warehouse_Out"
        Me.Tile_Warehouse_Out.Symbol = C1.Win.C1Tile.TileSymbol.Checkbox3
        Me.Tile_Warehouse_Out.Template = Me.tempPart
        Me.Tile_Warehouse_Out.Text = "班次 - 2"
        Me.Tile_Warehouse_Out.Text1 = "Item_ID ="
        Me.Tile_Warehouse_Out.Text2 = "物料编码 版本"
        Me.Tile_Warehouse_Out.Text3 = "数量"
        '
        'tempPart
        '
        Me.tempPart.Description = "部件计划"
        PanelElement10.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement4.ImageSelector = C1.Win.C1Tile.ImageSelector.Image1
        PanelElement10.Children.Add(ImageElement4)
        PanelElement10.Dock = System.Windows.Forms.DockStyle.Left
        PanelElement10.FixedWidth = 60
        PanelElement11.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement1_1.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement1_1.FixedHeight = 25
        PanelElement11.Children.Add(TextElement1_1)
        PanelElement11.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement11.FixedHeight = 20
        PanelElement12.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement12.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement12.FixedHeight = 25
        TextElement12.TextSelector = C1.Win.C1Tile.TextSelector.Attribute2
        PanelElement12.Children.Add(TextElement12)
        PanelElement12.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement12.FixedHeight = 20
        PanelElement13.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement13.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement13.FixedHeight = 25
        TextElement13.TextSelector = C1.Win.C1Tile.TextSelector.Attribute3
        PanelElement13.Children.Add(TextElement13)
        PanelElement13.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement13.FixedHeight = 20
        PanelElement14.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement14.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement14.FixedHeight = 25
        TextElement14.TextSelector = C1.Win.C1Tile.TextSelector.Attribute4
        PanelElement14.Children.Add(TextElement14)
        PanelElement14.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement14.FixedHeight = 20
        PanelElement15.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement15.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement15.FixedHeight = 25
        TextElement15.TextSelector = C1.Win.C1Tile.TextSelector.Attribute5
        PanelElement15.Children.Add(TextElement15)
        PanelElement15.Dock = System.Windows.Forms.DockStyle.Fill
        PanelElement15.FixedHeight = 25
        Me.tempPart.Elements.Add(PanelElement10)
        Me.tempPart.Elements.Add(PanelElement11)
        Me.tempPart.Elements.Add(PanelElement12)
        Me.tempPart.Elements.Add(PanelElement13)
        Me.tempPart.Elements.Add(PanelElement14)
        Me.tempPart.Elements.Add(PanelElement15)
        Me.tempPart.Name = "tempPart"
        '
        'tempDepartment
        '
        Me.tempDepartment.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.tempDepartment.Description = "部门"
        PanelElement16.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement5.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement5.FixedWidth = 50
        ImageElement5.ImageSelector = C1.Win.C1Tile.ImageSelector.Image1
        PanelElement16.Children.Add(ImageElement5)
        PanelElement16.Dock = System.Windows.Forms.DockStyle.Left
        PanelElement16.FixedWidth = 64
        PanelElement17.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        PanelElement17.Children.Add(TextElement11)
        PanelElement17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tempDepartment.Elements.Add(PanelElement16)
        Me.tempDepartment.Elements.Add(PanelElement17)
        Me.tempDepartment.Name = "tempDepartment"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.cbToday)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tcSelect)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.tcMPI)
        Me.SplitContainer1.Size = New System.Drawing.Size(1003, 526)
        Me.SplitContainer1.SplitterDistance = 180
        Me.SplitContainer1.TabIndex = 3
        '
        'tcSelect
        '
        Me.tcSelect.AllowChecking = True
        Me.tcSelect.BackImageLayout = C1.Win.C1Tile.BackImageLayout.Normal
        Me.tcSelect.CellHeight = 60
        PanelElement18.Alignment = System.Drawing.ContentAlignment.BottomLeft
        PanelElement18.Children.Add(ImageElement6)
        PanelElement18.Children.Add(TextElement16)
        PanelElement18.Margin = New System.Windows.Forms.Padding(10, 6, 10, 6)
        Me.tcSelect.DefaultTemplate.Elements.Add(PanelElement18)
        Me.tcSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcSelect.Groups.Add(Me.Group1)
        Me.tcSelect.Groups.Add(Me.Group2)
        Me.tcSelect.Groups.Add(Me.Group4)
        Me.tcSelect.Location = New System.Drawing.Point(0, 0)
        Me.tcSelect.Name = "tcSelect"
        Me.tcSelect.Size = New System.Drawing.Size(1003, 180)
        Me.tcSelect.TabIndex = 3
        Me.tcSelect.Templates.Add(Me.Template1)
        Me.tcSelect.Text = "选择生产计划项"
        '
        'Group1
        '
        Me.Group1.Name = "Group1"
        Me.Group1.Text = "生产线分组"
        Me.Group1.Tiles.Add(Me.TileSelect_WC_List)
        '
        'TileSelect_WC_List
        '
        Me.TileSelect_WC_List.BackColor = System.Drawing.Color.Brown
        Me.TileSelect_WC_List.Name = "TileSelect_WC_List"
        Me.TileSelect_WC_List.Symbol = C1.Win.C1Tile.TileSymbol.DefinitionUpdate
        Me.TileSelect_WC_List.Template = Me.Template1
        Me.TileSelect_WC_List.Text = "..."
        '
        'Template1
        '
        Me.Template1.Description = "选择"
        PanelElement19.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement7.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement7.ImageSelector = C1.Win.C1Tile.ImageSelector.Image1
        ImageElement7.SymbolSize = C1.Win.C1Tile.SymbolSize.Large
        PanelElement19.Children.Add(ImageElement7)
        PanelElement19.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement19.FixedHeight = 30
        PanelElement20.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        TextElement20.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        PanelElement20.Children.Add(TextElement20)
        PanelElement20.Dock = System.Windows.Forms.DockStyle.Fill
        PanelElement20.Orientation = C1.Win.C1Tile.LayoutOrientation.Vertical
        Me.Template1.Elements.Add(PanelElement19)
        Me.Template1.Elements.Add(PanelElement20)
        Me.Template1.Name = "Template1"
        '
        'Group2
        '
        Me.Group2.Name = "Group2"
        Me.Group2.Text = "生产线"
        Me.Group2.Tiles.Add(Me.TileSelect_WC)
        '
        'TileSelect_WC
        '
        Me.TileSelect_WC.Image = CType(resources.GetObject("TileSelect_WC.Image"), System.Drawing.Image)
        Me.TileSelect_WC.Name = "TileSelect_WC"
        Me.TileSelect_WC.Symbol = C1.Win.C1Tile.TileSymbol.Subscribe
        Me.TileSelect_WC.Template = Me.Template1
        Me.TileSelect_WC.Text = "..."
        '
        'Group4
        '
        Me.Group4.Name = "Group4"
        Me.Group4.Text = "生产日期"
        Me.Group4.Tiles.Add(Me.TileSelectDate)
        '
        'TileSelectDate
        '
        Me.TileSelectDate.Name = "TileSelectDate"
        Me.TileSelectDate.Symbol = C1.Win.C1Tile.TileSymbol.Checkmark
        Me.TileSelectDate.Template = Me.Template1
        Me.TileSelectDate.Text = "..."
        '
        'cbToday
        '
        Me.cbToday.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbToday.AutoSize = True
        Me.cbToday.Checked = True
        Me.cbToday.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbToday.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cbToday.Location = New System.Drawing.Point(742, 25)
        Me.cbToday.Name = "cbToday"
        Me.cbToday.Size = New System.Drawing.Size(227, 26)
        Me.cbToday.TabIndex = 4
        Me.cbToday.Text = "生产日期默认为今日"
        Me.cbToday.UseVisualStyleBackColor = True
        '
        'frmSelectMPI_Touch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1003, 526)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSelectMPI_Touch"
        Me.Text = "选择生产计划"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tcMPI As C1.Win.C1Tile.C1TileControl
    Friend WithEvents gpWC_Group As C1.Win.C1Tile.Group
    Friend WithEvents Tile_DII As C1.Win.C1Tile.Tile
    Friend WithEvents tempRole As C1.Win.C1Tile.Template
    Friend WithEvents gpWC As C1.Win.C1Tile.Group
    Friend WithEvents Tile_Accept As C1.Win.C1Tile.Tile
    Friend WithEvents gpMPI As C1.Win.C1Tile.Group
    Friend WithEvents Tile_Warehous_In As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Warehouse_Out As C1.Win.C1Tile.Tile
    Friend WithEvents tempDepartment As C1.Win.C1Tile.Template
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tcSelect As C1.Win.C1Tile.C1TileControl
    Friend WithEvents Group1 As C1.Win.C1Tile.Group
    Friend WithEvents TileSelect_WC_List As C1.Win.C1Tile.Tile
    Friend WithEvents Template1 As C1.Win.C1Tile.Template
    Friend WithEvents Group2 As C1.Win.C1Tile.Group
    Friend WithEvents TileSelect_WC As C1.Win.C1Tile.Tile
    Friend WithEvents Group4 As C1.Win.C1Tile.Group
    Friend WithEvents TileSelectDate As C1.Win.C1Tile.Tile
    Friend WithEvents tempProduct As C1.Win.C1Tile.Template
    Friend WithEvents tempPart As C1.Win.C1Tile.Template
    Friend WithEvents gpDate As C1.Win.C1Tile.Group
    Friend WithEvents Tile1 As C1.Win.C1Tile.Tile
    Friend WithEvents cbToday As System.Windows.Forms.CheckBox
End Class
