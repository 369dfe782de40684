<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTouchSheet_OutForDep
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
        Dim PanelElement1 As C1.Win.C1Tile.PanelElement = New C1.Win.C1Tile.PanelElement()
        Dim ImageElement1 As C1.Win.C1Tile.ImageElement = New C1.Win.C1Tile.ImageElement()
        Dim TextElement1 As C1.Win.C1Tile.TextElement = New C1.Win.C1Tile.TextElement()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTouchSheet_OutForDep))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.C1TileControl1 = New C1.Win.C1Tile.C1TileControl()
        Me.Group1 = New C1.Win.C1Tile.Group()
        Me.Tile_Select_Dep = New C1.Win.C1Tile.Tile()
        Me.Tile_Change_Qty = New C1.Win.C1Tile.Tile()
        Me.Tile_Delete = New C1.Win.C1Tile.Tile()
        Me.Tile_Exe = New C1.Win.C1Tile.Tile()
        Me.Group2 = New C1.Win.C1Tile.Group()
        Me.Tile_Close = New C1.Win.C1Tile.Tile()
        Me.fgIss = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.fgIss, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.C1TileControl1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.fgIss)
        Me.SplitContainer1.Size = New System.Drawing.Size(1069, 567)
        Me.SplitContainer1.SplitterDistance = 265
        Me.SplitContainer1.TabIndex = 0
        '
        'C1TileControl1
        '
        Me.C1TileControl1.AllowChecking = True
        PanelElement1.Children.Add(ImageElement1)
        PanelElement1.Children.Add(TextElement1)
        PanelElement1.Margin = New System.Windows.Forms.Padding(10, 6, 10, 6)
        Me.C1TileControl1.DefaultTemplate.Elements.Add(PanelElement1)
        Me.C1TileControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1TileControl1.Groups.Add(Me.Group1)
        Me.C1TileControl1.Groups.Add(Me.Group2)
        Me.C1TileControl1.Location = New System.Drawing.Point(0, 0)
        Me.C1TileControl1.Name = "C1TileControl1"
        Me.C1TileControl1.Size = New System.Drawing.Size(1069, 265)
        Me.C1TileControl1.TabIndex = 0
        Me.C1TileControl1.TabStop = False
        Me.C1TileControl1.Text = "部门领料"
        '
        'Group1
        '
        Me.Group1.Name = "Group1"
        Me.Group1.Text = "操作"
        Me.Group1.Tiles.Add(Me.Tile_Select_Dep)
        Me.Group1.Tiles.Add(Me.Tile_Change_Qty)
        Me.Group1.Tiles.Add(Me.Tile_Delete)
        Me.Group1.Tiles.Add(Me.Tile_Exe)
        '
        'Tile_Select_Dep
        '
        Me.Tile_Select_Dep.BackColor = System.Drawing.Color.LightCoral
        Me.Tile_Select_Dep.HorizontalSize = 2
        Me.Tile_Select_Dep.Name = "Tile_Select_Dep"
        Me.Tile_Select_Dep.Text = "选择部门"
        '
        'Tile_Change_Qty
        '
        Me.Tile_Change_Qty.BackColor = System.Drawing.Color.Teal
        Me.Tile_Change_Qty.Name = "Tile_Change_Qty"
        Me.Tile_Change_Qty.Text = "修改数量"
        '
        'Tile_Delete
        '
        Me.Tile_Delete.Name = "Tile_Delete"
        Me.Tile_Delete.Text = "删除"
        '
        'Tile_Exe
        '
        Me.Tile_Exe.HorizontalSize = 2
        Me.Tile_Exe.Name = "Tile_Exe"
        Me.Tile_Exe.Text = "确认出库"
        '
        'Group2
        '
        Me.Group2.Name = "Group2"
        Me.Group2.Text = "关闭"
        Me.Group2.Tiles.Add(Me.Tile_Close)
        '
        'Tile_Close
        '
        Me.Tile_Close.Name = "Tile_Close"
        Me.Tile_Close.Text = "完成关闭"
        '
        'fgIss
        '
        Me.fgIss.AllowEditing = False
        Me.fgIss.ColumnInfo = "10,1,0,0,0,155,Columns:"
        Me.fgIss.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgIss.Font = New System.Drawing.Font("宋体", 16.0!)
        Me.fgIss.Location = New System.Drawing.Point(0, 0)
        Me.fgIss.Name = "fgIss"
        Me.fgIss.Rows.DefaultSize = 31
        Me.fgIss.Size = New System.Drawing.Size(1069, 298)
        Me.fgIss.StyleInfo = resources.GetString("fgIss.StyleInfo")
        Me.fgIss.TabIndex = 1
        Me.fgIss.TabStop = False
        '
        'frmTouchSheet_OutForDep
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1069, 567)
        Me.Controls.Add(Me.SplitContainer1)
        Me.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.KeyPreview = True
        Me.Name = "frmTouchSheet_OutForDep"
        Me.Text = "部门领料"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.fgIss, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents C1TileControl1 As C1.Win.C1Tile.C1TileControl
    Friend WithEvents Group1 As C1.Win.C1Tile.Group
    Friend WithEvents Tile_Select_Dep As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Change_Qty As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Exe As C1.Win.C1Tile.Tile
    Friend WithEvents Group2 As C1.Win.C1Tile.Group
    Friend WithEvents Tile_Close As C1.Win.C1Tile.Tile
    Friend WithEvents Tile_Delete As C1.Win.C1Tile.Tile
    Friend WithEvents fgIss As C1.Win.C1FlexGrid.C1FlexGrid
End Class
