<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTouchSelectItem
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
        Dim PanelElement1 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement1 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim TextElement1 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement2 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement2 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim TextElement2 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement3 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement3 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim PanelElement4 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement3 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement5 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement4 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement6 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement5 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim PanelElement7 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim TextElement6 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Me.C1SplitContainer1 = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.C1SplitterPanel1 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.C1SplitterPanel2 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.C1TileControl1 = New C1.Win.C1Tile.C1TileControl()
        Me.Group1 = New C1.Win.C1Tile.Group()
        Me.Tile3 = New C1.Win.C1Tile.Tile()
        Me.tcSelectItem = New C1.Win.C1Tile.C1TileControl()
        Me.gpItems = New C1.Win.C1Tile.Group()
        Me.Tile1 = New C1.Win.C1Tile.Tile()
        Me.tempItem = New C1.Win.C1Tile.Template()
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitContainer1.SuspendLayout()
        Me.C1SplitterPanel1.SuspendLayout()
        Me.C1SplitterPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1SplitContainer1
        '
        Me.C1SplitContainer1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.C1SplitContainer1.CollapsingCueColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.C1SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1SplitContainer1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.C1SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.C1SplitContainer1.Name = "C1SplitContainer1"
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel1)
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel2)
        Me.C1SplitContainer1.Size = New System.Drawing.Size(1009, 698)
        Me.C1SplitContainer1.TabIndex = 0
        '
        'C1SplitterPanel1
        '
        Me.C1SplitterPanel1.Controls.Add(Me.C1TileControl1)
        Me.C1SplitterPanel1.Height = 231
        Me.C1SplitterPanel1.Location = New System.Drawing.Point(0, 21)
        Me.C1SplitterPanel1.Name = "C1SplitterPanel1"
        Me.C1SplitterPanel1.Size = New System.Drawing.Size(1009, 210)
        Me.C1SplitterPanel1.SizeRatio = 33.333R
        Me.C1SplitterPanel1.TabIndex = 0
        Me.C1SplitterPanel1.Text = "选项"
        '
        'C1SplitterPanel2
        '
        Me.C1SplitterPanel2.Controls.Add(Me.tcSelectItem)
        Me.C1SplitterPanel2.Height = 463
        Me.C1SplitterPanel2.Location = New System.Drawing.Point(0, 256)
        Me.C1SplitterPanel2.Name = "C1SplitterPanel2"
        Me.C1SplitterPanel2.Size = New System.Drawing.Size(1009, 442)
        Me.C1SplitterPanel2.TabIndex = 1
        Me.C1SplitterPanel2.Text = "待选物料"
        '
        'C1TileControl1
        '
        Me.C1TileControl1.AllowChecking = True
        PanelElement1.Alignment = System.Drawing.ContentAlignment.BottomLeft
        PanelElement1.Children.Add(ImageElement1)
        PanelElement1.Children.Add(TextElement1)
        PanelElement1.Margin = New System.Windows.Forms.Padding(10, 6, 10, 6)
        Me.C1TileControl1.DefaultTemplate.Elements.Add(PanelElement1)
        Me.C1TileControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1TileControl1.Groups.Add(Me.Group1)
        Me.C1TileControl1.Location = New System.Drawing.Point(0, 0)
        Me.C1TileControl1.Name = "C1TileControl1"
        Me.C1TileControl1.Size = New System.Drawing.Size(1009, 210)
        Me.C1TileControl1.TabIndex = 0
        Me.C1TileControl1.Text = "选项"
        '
        'Group1
        '
        Me.Group1.Name = "Group1"
        Me.Group1.Text = "日期?"
        Me.Group1.Tiles.Add(Me.Tile3)
        '
        'Tile3
        '
        Me.Tile3.BackColor = System.Drawing.Color.SteelBlue
        Me.Tile3.Name = "Tile3"
        Me.Tile3.Text = "今日"
        '
        'tcSelectItem
        '
        Me.tcSelectItem.AllowChecking = True
        Me.tcSelectItem.CellHeight = 80
        Me.tcSelectItem.CellWidth = 80
        PanelElement2.Alignment = System.Drawing.ContentAlignment.BottomLeft
        PanelElement2.Children.Add(ImageElement2)
        PanelElement2.Children.Add(TextElement2)
        PanelElement2.Margin = New System.Windows.Forms.Padding(10, 6, 10, 6)
        Me.tcSelectItem.DefaultTemplate.Elements.Add(PanelElement2)
        Me.tcSelectItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcSelectItem.Groups.Add(Me.gpItems)
        Me.tcSelectItem.Location = New System.Drawing.Point(0, 0)
        Me.tcSelectItem.Name = "tcSelectItem"
        Me.tcSelectItem.Size = New System.Drawing.Size(1009, 442)
        Me.tcSelectItem.TabIndex = 0
        Me.tcSelectItem.Templates.Add(Me.tempItem)
        Me.tcSelectItem.Text = "待选物料"
        '
        'gpItems
        '
        Me.gpItems.Name = "gpItems"
        Me.gpItems.Tiles.Add(Me.Tile1)
        '
        'Tile1
        '
        Me.Tile1.HorizontalSize = 2
        Me.Tile1.Name = "Tile1"
        Me.Tile1.Symbol = CType(56, C1.Win.C1Tile.TileSymbol)
        Me.Tile1.Template = Me.tempItem
        Me.Tile1.Text = "瓷片1"
        Me.Tile1.Text1 = "Item_ID"
        Me.Tile1.Text2 = "Item_Name"
        Me.Tile1.Text3 = "Item"
        Me.Tile1.Text4 = "Item_Spec2"
        '
        'tempItem
        '
        Me.tempItem.Description = "模板1"
        PanelElement3.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleCenter
        ImageElement3.ImageSelector = CType(2, C1.Win.C1Tile.ImageSelector)
        PanelElement3.Children.Add(ImageElement3)
        PanelElement3.Dock = System.Windows.Forms.DockStyle.Left
        PanelElement4.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement3.TextSelector = C1.Win.C1Tile.TextSelector.Text2
        PanelElement4.Children.Add(TextElement3)
        PanelElement4.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement4.FixedHeight = 20
        PanelElement5.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement4.TextSelector = C1.Win.C1Tile.TextSelector.Text3
        PanelElement5.Children.Add(TextElement4)
        PanelElement5.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement5.FixedHeight = 20
        PanelElement6.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement5.TextSelector = C1.Win.C1Tile.TextSelector.Text4
        PanelElement6.Children.Add(TextElement5)
        PanelElement6.Dock = System.Windows.Forms.DockStyle.Top
        PanelElement6.FixedHeight = 20
        PanelElement7.AlignmentOfContents = System.Drawing.ContentAlignment.MiddleLeft
        TextElement6.TextSelector = CType(5, C1.Win.C1Tile.TextSelector)
        PanelElement7.Children.Add(TextElement6)
        PanelElement7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tempItem.Elements.Add(PanelElement3)
        Me.tempItem.Elements.Add(PanelElement4)
        Me.tempItem.Elements.Add(PanelElement5)
        Me.tempItem.Elements.Add(PanelElement6)
        Me.tempItem.Elements.Add(PanelElement7)
        Me.tempItem.Name = "tempItem"
        '
        'frmTouchSelectItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1009, 698)
        Me.Controls.Add(Me.C1SplitContainer1)
        Me.Name = "frmTouchSelectItem"
        Me.Text = "选择物料"
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitContainer1.ResumeLayout(False)
        Me.C1SplitterPanel1.ResumeLayout(False)
        Me.C1SplitterPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1SplitContainer1 As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents C1SplitterPanel1 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents C1SplitterPanel2 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents C1TileControl1 As C1.Win.C1Tile.C1TileControl
    Friend WithEvents Group1 As C1.Win.C1Tile.Group
    Friend WithEvents Tile3 As C1.Win.C1Tile.Tile
    Friend WithEvents tcSelectItem As C1.Win.C1Tile.C1TileControl
    Friend WithEvents gpItems As C1.Win.C1Tile.Group
    Friend WithEvents Tile1 As C1.Win.C1Tile.Tile
    Friend WithEvents tempItem As C1.Win.C1Tile.Template
End Class
