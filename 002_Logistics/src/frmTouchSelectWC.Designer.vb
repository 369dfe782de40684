<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTouchSelectWC
    Inherits System.Windows.Forms.Form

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
        Dim PanelElement7 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement7 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim TextElement7 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement8 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement8 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim PanelElement9 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement8 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement11 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement11 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim TextElement9 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement12 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement12 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim PanelElement13 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement11 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTouchSelectWC))
        Dim PanelElement20 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement15 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim PanelElement16 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement15 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement19 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement19 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim PanelElement24 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement24 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement14 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement12 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement15 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement13 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement25 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement14 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement17 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement16 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement18 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement18 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim PanelElement21 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement20 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement22 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement21 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement23 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement22 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement26 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement17 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement27 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement18 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tcSelect = New C1.Win.C1Tile.C1TileControl()
        Me.Group1 = New C1.Win.C1Tile.Group()
        Me.TileSelect_WC_List = New C1.Win.C1Tile.Tile()
        Me.Template1 = New C1.Win.C1Tile.Template()
        Me.tcMPI = New C1.Win.C1Tile.C1TileControl()
        Me.gpWC_Group = New C1.Win.C1Tile.Group()
        Me.Tile_DII = New C1.Win.C1Tile.Tile()
        Me.tempRole = New C1.Win.C1Tile.Template()
        Me.gpWC = New C1.Win.C1Tile.Group()
        Me.Tile_Accept = New C1.Win.C1Tile.Tile()
        Me.tempDepartment = New C1.Win.C1Tile.Template()
        Me.tempProduct = New C1.Win.C1Tile.Template()
        Me.tempPart = New C1.Win.C1Tile.Template()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.tcSelect)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.tcMPI)
        Me.SplitContainer1.Size = New System.Drawing.Size(1290, 630)
        Me.SplitContainer1.SplitterDistance = 180
        Me.SplitContainer1.TabIndex = 4
        '
        'tcSelect
        '
        Me.tcSelect.AllowChecking = True
        Me.tcSelect.BackImageLayout = C1.Win.C1Tile.BackImageLayout.Stretch
        Me.tcSelect.CellHeight = 60
        '
        '
        '
        PanelElement7.Alignment = System.Drawing.ContentAlignment.BottomLeft
        PanelElement7.Children.Add(ImageElement7)
        PanelElement7.Children.Add(TextElement7)
        PanelElement7.Margin = New System.Windows.Forms.Padding(10, 6, 10, 6)
        Me.tcSelect.DefaultTemplate.Elements.Add(PanelElement7)
        Me.tcSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcSelect.Groups.Add(Me.Group1)
        Me.tcSelect.Location = New System.Drawing.Point(0, 0)
        Me.tcSelect.Name = "tcSelect"
        Me.tcSelect.Size = New System.Drawing.Size(1290, 180)
        Me.tcSelect.TabIndex = 3
        Me.tcSelect.Templates.Add(Me.Template1)
        Me.tcSelect.Text = "选择生产线/工作中心"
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
        Me.TileSelect_WC_List.Symbol = C1.Win.C1Tile.TileSymbol.Dot3Horizontal
        Me.TileSelect_WC_List.Template = Me.Template1
        Me.TileSelect_WC_List.Text = "..."
        '
        'Template1
        '
        Me.Template1.Description = "选择"
        '
        '
        '
        PanelElement8.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        '
        '
        '
        ImageElement8.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement8.ImageSelector = C1.Win.C1Tile.ImageSelector.Image
        ImageElement8.SymbolSize = C1.Win.C1Tile.SymbolSize.Medium
        PanelElement8.Children.Add(ImageElement8)
        PanelElement8.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement8.FixedHeight = 30
        '
        '
        '
        PanelElement9.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        '
        '
        '
        TextElement8.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        PanelElement9.Children.Add(TextElement8)
        PanelElement9.Dock = System.Windows.Forms.DockStyle.Fill
        PanelElement9.Orientation = C1.Win.C1Tile.LayoutOrientation.Vertical
        Me.Template1.Elements.Add(PanelElement8)
        Me.Template1.Elements.Add(PanelElement9)
        Me.Template1.Name = "Template1"
        '
        'tcMPI
        '
        Me.tcMPI.AllowChecking = True
        Me.tcMPI.BackImageLayout = C1.Win.C1Tile.BackImageLayout.Stretch
        '
        '
        '
        PanelElement11.Alignment = System.Drawing.ContentAlignment.BottomLeft
        PanelElement11.Children.Add(ImageElement11)
        PanelElement11.Children.Add(TextElement9)
        PanelElement11.Margin = New System.Windows.Forms.Padding(10, 6, 10, 6)
        Me.tcMPI.DefaultTemplate.Elements.Add(PanelElement11)
        Me.tcMPI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcMPI.Groups.Add(Me.gpWC_Group)
        Me.tcMPI.Groups.Add(Me.gpWC)
        Me.tcMPI.Location = New System.Drawing.Point(0, 0)
        Me.tcMPI.Name = "tcMPI"
        Me.tcMPI.Orientation = C1.Win.C1Tile.LayoutOrientation.Vertical
        Me.tcMPI.Padding = New System.Windows.Forms.Padding(0)
        Me.tcMPI.Size = New System.Drawing.Size(1290, 446)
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
        Me.Tile_DII.Symbol = C1.Win.C1Tile.TileSymbol.Dot3Horizontal
        Me.Tile_DII.Template = Me.tempRole
        Me.Tile_DII.Text = "生产线分组"
        '
        'tempRole
        '
        Me.tempRole.Description = "角色"
        '
        '
        '
        PanelElement12.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        '
        '
        '
        ImageElement12.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement12.ImageSelector = C1.Win.C1Tile.ImageSelector.Image
        ImageElement12.SymbolSize = C1.Win.C1Tile.SymbolSize.Medium
        PanelElement12.Children.Add(ImageElement12)
        PanelElement12.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement12.FixedHeight = 48
        '
        '
        '
        PanelElement13.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        '
        '
        '
        TextElement11.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        PanelElement13.Children.Add(TextElement11)
        PanelElement13.Dock = System.Windows.Forms.DockStyle.Fill
        PanelElement13.Orientation = C1.Win.C1Tile.LayoutOrientation.Vertical
        Me.tempRole.Elements.Add(PanelElement12)
        Me.tempRole.Elements.Add(PanelElement13)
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
        Me.Tile_Accept.Symbol = C1.Win.C1Tile.TileSymbol.Accept
        Me.Tile_Accept.Template = Me.tempRole
        Me.Tile_Accept.Text = "生产线1"
        '
        'tempDepartment
        '
        Me.tempDepartment.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.tempDepartment.Description = "部门"
        '
        '
        '
        PanelElement20.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        '
        '
        '
        ImageElement15.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement15.FixedWidth = 50
        ImageElement15.ImageSelector = C1.Win.C1Tile.ImageSelector.Image
        PanelElement20.Children.Add(ImageElement15)
        PanelElement20.Dock = System.Windows.Forms.DockStyle.Left
        PanelElement20.FixedWidth = 64
        '
        '
        '
        PanelElement16.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        PanelElement16.Children.Add(TextElement15)
        PanelElement16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tempDepartment.Elements.Add(PanelElement20)
        Me.tempDepartment.Elements.Add(PanelElement16)
        Me.tempDepartment.Name = "tempDepartment"
        '
        'tempProduct
        '
        Me.tempProduct.Description = "成品计划"
        '
        '
        '
        PanelElement19.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        '
        '
        '
        ImageElement19.ImageSelector = C1.Win.C1Tile.ImageSelector.Image
        PanelElement19.Children.Add(ImageElement19)
        PanelElement19.Dock = System.Windows.Forms.DockStyle.Left
        PanelElement19.FixedWidth = 60
        '
        '
        '
        PanelElement24.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        PanelElement24.Children.Add(TextElement24)
        PanelElement24.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement24.FixedHeight = 20
        '
        '
        '
        PanelElement14.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        '
        '
        '
        TextElement12.TextSelector = C1.Win.C1Tile.TextSelector.Text2
        PanelElement14.Children.Add(TextElement12)
        PanelElement14.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement14.FixedHeight = 20
        '
        '
        '
        PanelElement15.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        '
        '
        '
        TextElement13.TextSelector = C1.Win.C1Tile.TextSelector.Text3
        TextElement13.TextTrimming = C1.Win.C1Tile.TextTrimming.None
        PanelElement15.Children.Add(TextElement13)
        PanelElement15.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement15.FixedHeight = 20
        '
        '
        '
        PanelElement25.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        '
        '
        '
        TextElement14.TextSelector = C1.Win.C1Tile.TextSelector.Text4
        PanelElement25.Children.Add(TextElement14)
        PanelElement25.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement25.FixedHeight = 20
        '
        '
        '
        PanelElement17.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        '
        '
        '
        TextElement16.TextSelector = C1.Win.C1Tile.TextSelector.Text5
        PanelElement17.Children.Add(TextElement16)
        PanelElement17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tempProduct.Elements.Add(PanelElement19)
        Me.tempProduct.Elements.Add(PanelElement24)
        Me.tempProduct.Elements.Add(PanelElement14)
        Me.tempProduct.Elements.Add(PanelElement15)
        Me.tempProduct.Elements.Add(PanelElement25)
        Me.tempProduct.Elements.Add(PanelElement17)
        Me.tempProduct.Name = "tempProduct"
        '
        'tempPart
        '
        Me.tempPart.Description = "部件计划"
        '
        '
        '
        PanelElement18.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        '
        '
        '
        ImageElement18.ImageSelector = C1.Win.C1Tile.ImageSelector.Image
        PanelElement18.Children.Add(ImageElement18)
        PanelElement18.Dock = System.Windows.Forms.DockStyle.Left
        PanelElement18.FixedWidth = 60
        '
        '
        '
        PanelElement21.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        '
        '
        '
        TextElement20.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement20.FixedHeight = 25
        PanelElement21.Children.Add(TextElement20)
        PanelElement21.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement21.FixedHeight = 20
        '
        '
        '
        PanelElement22.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        '
        '
        '
        TextElement21.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement21.FixedHeight = 25
        TextElement21.TextSelector = C1.Win.C1Tile.TextSelector.Text2
        PanelElement22.Children.Add(TextElement21)
        PanelElement22.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement22.FixedHeight = 20
        '
        '
        '
        PanelElement23.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        '
        '
        '
        TextElement22.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement22.FixedHeight = 25
        TextElement22.TextSelector = C1.Win.C1Tile.TextSelector.Text3
        PanelElement23.Children.Add(TextElement22)
        PanelElement23.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement23.FixedHeight = 20
        '
        '
        '
        PanelElement26.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        '
        '
        '
        TextElement17.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement17.FixedHeight = 25
        TextElement17.TextSelector = C1.Win.C1Tile.TextSelector.Text4
        PanelElement26.Children.Add(TextElement17)
        PanelElement26.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement26.FixedHeight = 20
        '
        '
        '
        PanelElement27.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        '
        '
        '
        TextElement18.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement18.FixedHeight = 25
        TextElement18.TextSelector = C1.Win.C1Tile.TextSelector.Text5
        PanelElement27.Children.Add(TextElement18)
        PanelElement27.Dock = System.Windows.Forms.DockStyle.Fill
        PanelElement27.FixedHeight = 25
        Me.tempPart.Elements.Add(PanelElement18)
        Me.tempPart.Elements.Add(PanelElement21)
        Me.tempPart.Elements.Add(PanelElement22)
        Me.tempPart.Elements.Add(PanelElement23)
        Me.tempPart.Elements.Add(PanelElement26)
        Me.tempPart.Elements.Add(PanelElement27)
        Me.tempPart.Name = "tempPart"
        '
        'frmTouchSelectWC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1290, 630)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "frmTouchSelectWC"
        Me.Text = "选择生产线"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tcSelect As C1.Win.C1Tile.C1TileControl
    Friend WithEvents Group1 As C1.Win.C1Tile.Group
    Friend WithEvents TileSelect_WC_List As C1.Win.C1Tile.Tile
    Friend WithEvents Template1 As C1.Win.C1Tile.Template
    Friend WithEvents tcMPI As C1.Win.C1Tile.C1TileControl
    Friend WithEvents gpWC_Group As C1.Win.C1Tile.Group
    Friend WithEvents Tile_DII As C1.Win.C1Tile.Tile
    Friend WithEvents tempRole As C1.Win.C1Tile.Template
    Friend WithEvents gpWC As C1.Win.C1Tile.Group
    Friend WithEvents Tile_Accept As C1.Win.C1Tile.Tile
    Friend WithEvents tempProduct As C1.Win.C1Tile.Template
    Friend WithEvents tempPart As C1.Win.C1Tile.Template
    Friend WithEvents tempDepartment As C1.Win.C1Tile.Template
End Class
