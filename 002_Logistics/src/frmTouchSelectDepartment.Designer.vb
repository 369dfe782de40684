<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTouchSelectDepartment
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
        Dim PanelElement1 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement
        Dim ImageElement1 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement
        Dim TextElement1 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement
        Dim PanelElement2 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement
        Dim ImageElement2 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement
        Dim PanelElement3 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement
        Dim TextElement2 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement
        Dim PanelElement4 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement
        Dim ImageElement3 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement
        Dim TextElement3 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement
        Dim PanelElement5 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement
        Dim ImageElement4 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement
        Dim PanelElement6 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement
        Dim TextElement4 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement
        Dim Resources_frmTouchSelectDepartment As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTouchSelectDepartment))
        Dim PanelElement7 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement
        Dim ImageElement5 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement
        Dim PanelElement8 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement
        Dim TextElement5 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement
        Dim PanelElement9 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement
        Dim ImageElement6 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement
        Dim PanelElement10 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement
        Dim TextElement6 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.tcSelect = New C1.Win.C1Tile.C1TileControl
        Me.Group1 = New C1.Win.C1Tile.Group
        Me.TileSelect_Company = New C1.Win.C1Tile.Tile
        Me.Template1 = New C1.Win.C1Tile.Template
        Me.tcMPI = New C1.Win.C1Tile.C1TileControl
        Me.gpCompanys = New C1.Win.C1Tile.Group
        Me.Tile_DII = New C1.Win.C1Tile.Tile
        Me.tempCompany = New C1.Win.C1Tile.Template
        Me.gpDepartments = New C1.Win.C1Tile.Group
        Me.Tile_Accept = New C1.Win.C1Tile.Tile
        Me.tempDepartment = New C1.Win.C1Tile.Template
        Me.tempRole = New C1.Win.C1Tile.Template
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
        Me.SplitContainer1.Size = New System.Drawing.Size(1018, 705)
        Me.SplitContainer1.SplitterDistance = 180
        Me.SplitContainer1.TabIndex = 5
        '
        'tcSelect
        '
        Me.tcSelect.AllowChecking = True
        Me.tcSelect.BackImageLayout = C1.Win.C1Tile.BackImageLayout.Tiled
        Me.tcSelect.CellHeight = 60
        PanelElement1.Alignment = System.Drawing.ContentAlignment.BottomLeft
        PanelElement1.Children.Add(ImageElement1)
        PanelElement1.Children.Add(TextElement1)
        PanelElement1.Margin = New System.Windows.Forms.Padding(10, 6, 10, 6)
        Me.tcSelect.DefaultTemplate.Elements.Add(PanelElement1)
        Me.tcSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcSelect.Groups.Add(Me.Group1)
        Me.tcSelect.Location = New System.Drawing.Point(0, 0)
        Me.tcSelect.Name = "tcSelect"
        Me.tcSelect.Size = New System.Drawing.Size(1018, 180)
        Me.tcSelect.TabIndex = 3
        Me.tcSelect.Templates.Add(Me.Template1)
        Me.tcSelect.Text = "选择部门"
        '
        'Group1
        '
        Me.Group1.Name = "Group1"
        Me.Group1.Text = "公司"
        Me.Group1.Tiles.Add(Me.TileSelect_Company)
        '
        'TileSelect_Company
        '
        Me.TileSelect_Company.BackColor = System.Drawing.Color.Brown
        Me.TileSelect_Company.Name = "TileSelect_Company"
        Me.TileSelect_Company.Symbol = CType(260, C1.Win.C1Tile.TileSymbol)
        Me.TileSelect_Company.Template = Me.Template1
        Me.TileSelect_Company.Text = "..."
        '
        'Template1
        '
        Me.Template1.Description = "选择"
        PanelElement2.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement2.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement2.ImageSelector = C1.Win.C1Tile.ImageSelector.Auto
        ImageElement2.SymbolSize = CType(6, C1.Win.C1Tile.SymbolSize)
        PanelElement2.Children.Add(ImageElement2)
        PanelElement2.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement2.FixedHeight = 30
        PanelElement3.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        TextElement2.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        PanelElement3.Children.Add(TextElement2)
        PanelElement3.Dock = System.Windows.Forms.DockStyle.Fill
        PanelElement3.Orientation = C1.Win.C1Tile.LayoutOrientation.Vertical
        Me.Template1.Elements.Add(PanelElement2)
        Me.Template1.Elements.Add(PanelElement3)
        Me.Template1.Name = "Template1"
        '
        'tcMPI
        '
        Me.tcMPI.AllowChecking = True
        Me.tcMPI.BackImageLayout = C1.Win.C1Tile.BackImageLayout.Tiled
        PanelElement4.Alignment = System.Drawing.ContentAlignment.BottomLeft
        PanelElement4.Children.Add(ImageElement3)
        PanelElement4.Children.Add(TextElement3)
        PanelElement4.Margin = New System.Windows.Forms.Padding(10, 6, 10, 6)
        Me.tcMPI.DefaultTemplate.Elements.Add(PanelElement4)
        Me.tcMPI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcMPI.Groups.Add(Me.gpCompanys)
        Me.tcMPI.Groups.Add(Me.gpDepartments)
        Me.tcMPI.Location = New System.Drawing.Point(0, 0)
        Me.tcMPI.Name = "tcMPI"
        Me.tcMPI.Orientation = C1.Win.C1Tile.LayoutOrientation.Vertical
        Me.tcMPI.Padding = New System.Windows.Forms.Padding(0)
        Me.tcMPI.Size = New System.Drawing.Size(1018, 521)
        Me.tcMPI.TabIndex = 3
        Me.tcMPI.Templates.Add(Me.tempCompany)
        Me.tcMPI.Templates.Add(Me.tempDepartment)
        Me.tcMPI.Templates.Add(Me.tempRole)
        Me.tcMPI.TextSize = 18.0!
        '
        'gpCompanys
        '
        Me.gpCompanys.Name = "gpCompanys"
        Me.gpCompanys.Text = "公司"
        Me.gpCompanys.Tiles.Add(Me.Tile_DII)
        '
        'Tile_DII
        '
        Me.Tile_DII.BackColor = System.Drawing.Color.Brown
        Me.Tile_DII.Name = "Tile_DII"
        Me.Tile_DII.Symbol = CType(260, C1.Win.C1Tile.TileSymbol)
        Me.Tile_DII.Template = Me.tempCompany
        Me.Tile_DII.Text = "生产线分组"
        '
        'tempCompany
        '
        Me.tempCompany.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.tempCompany.Description = "公司"
        PanelElement5.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement4.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement4.FixedWidth = 50
        ImageElement4.ImageSelector = C1.Win.C1Tile.ImageSelector.Auto
        PanelElement5.Children.Add(ImageElement4)
        PanelElement5.Dock = System.Windows.Forms.DockStyle.Left
        PanelElement5.FixedWidth = 64
        PanelElement6.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        PanelElement6.Children.Add(TextElement4)
        PanelElement6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tempCompany.Elements.Add(PanelElement5)
        Me.tempCompany.Elements.Add(PanelElement6)
        Me.tempCompany.Name = "tempCompany"
        '
        'gpDepartments
        '
        Me.gpDepartments.Name = "gpDepartments"
        Me.gpDepartments.Text = "部门"
        Me.gpDepartments.Tiles.Add(Me.Tile_Accept)
        '
        'Tile_Accept
        '
        Me.Tile_Accept.Image = CType(Resources_frmTouchSelectDepartment.GetObject("Tile_Accept.Image"), System.Drawing.Image)
        Me.Tile_Accept.Name = "Tile_Accept"
        Me.Tile_Accept.Symbol = CType(224, C1.Win.C1Tile.TileSymbol)
        Me.Tile_Accept.Template = Me.tempDepartment
        Me.Tile_Accept.Text = "生产线1"
        '
        'tempDepartment
        '
        Me.tempDepartment.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.tempDepartment.Description = "部门"
        PanelElement7.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement5.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement5.FixedWidth = 50
        ImageElement5.ImageSelector = C1.Win.C1Tile.ImageSelector.Auto
        PanelElement7.Children.Add(ImageElement5)
        PanelElement7.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement7.FixedHeight = 60
        PanelElement8.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        TextElement5.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        PanelElement8.Children.Add(TextElement5)
        PanelElement8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tempDepartment.Elements.Add(PanelElement7)
        Me.tempDepartment.Elements.Add(PanelElement8)
        Me.tempDepartment.Name = "tempDepartment"
        '
        'tempRole
        '
        Me.tempRole.Description = "角色"
        PanelElement9.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement6.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement6.ImageLayout = C1.Win.C1Tile.ForeImageLayout.Tiled
        PanelElement9.Children.Add(ImageElement6)
        PanelElement9.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement9.FixedHeight = 80
        PanelElement10.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        TextElement6.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        PanelElement10.Children.Add(TextElement6)
        PanelElement10.Dock = System.Windows.Forms.DockStyle.Fill
        PanelElement10.Orientation = C1.Win.C1Tile.LayoutOrientation.Vertical
        Me.tempRole.Elements.Add(PanelElement9)
        Me.tempRole.Elements.Add(PanelElement10)
        Me.tempRole.Name = "tempRole"
        '
        'frmTouchSelectDepartment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1018, 705)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "frmTouchSelectDepartment"
        Me.Text = "选择部门"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tcSelect As C1.Win.C1Tile.C1TileControl
    Friend WithEvents Group1 As C1.Win.C1Tile.Group
    Friend WithEvents TileSelect_Company As C1.Win.C1Tile.Tile
    Friend WithEvents Template1 As C1.Win.C1Tile.Template
    Friend WithEvents tcMPI As C1.Win.C1Tile.C1TileControl
    Friend WithEvents gpCompanys As C1.Win.C1Tile.Group
    Friend WithEvents Tile_DII As C1.Win.C1Tile.Tile
    Friend WithEvents tempCompany As C1.Win.C1Tile.Template
    Friend WithEvents gpDepartments As C1.Win.C1Tile.Group
    Friend WithEvents Tile_Accept As C1.Win.C1Tile.Tile
    Friend WithEvents tempDepartment As C1.Win.C1Tile.Template
    Friend WithEvents tempRole As C1.Win.C1Tile.Template
End Class
