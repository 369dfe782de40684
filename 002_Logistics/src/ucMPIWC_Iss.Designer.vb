<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucMPIWC_Iss
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucMPIWC_Iss))
        Me.csIss = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.cspMPIWC = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.txtMPI_Qty = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtProduct = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtShift = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtWC = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cspScan = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.cscScan = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.cspScan_Pic = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cspScan_Text = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.txtBox = New System.Windows.Forms.TextBox()
        Me.cspIss = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgIss = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cspBom = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgBOM = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.fgBomItems = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.csIss, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.csIss.SuspendLayout()
        Me.cspMPIWC.SuspendLayout()
        Me.cspScan.SuspendLayout()
        CType(Me.cscScan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cscScan.SuspendLayout()
        Me.cspScan_Pic.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cspScan_Text.SuspendLayout()
        Me.cspIss.SuspendLayout()
        CType(Me.fgIss, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cspBom.SuspendLayout()
        CType(Me.fgBOM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.fgBomItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'csIss
        '
        Me.csIss.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.csIss.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.csIss.CollapsingCueColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.csIss.Dock = System.Windows.Forms.DockStyle.Fill
        Me.csIss.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.csIss.Location = New System.Drawing.Point(0, 0)
        Me.csIss.Name = "csIss"
        Me.csIss.Panels.Add(Me.cspMPIWC)
        Me.csIss.Panels.Add(Me.cspScan)
        Me.csIss.Panels.Add(Me.cspIss)
        Me.csIss.Panels.Add(Me.cspBom)
        Me.csIss.Size = New System.Drawing.Size(1146, 674)
        Me.csIss.TabIndex = 0
        '
        'cspMPIWC
        '
        Me.cspMPIWC.Controls.Add(Me.txtMPI_Qty)
        Me.cspMPIWC.Controls.Add(Me.Label5)
        Me.cspMPIWC.Controls.Add(Me.txtProduct)
        Me.cspMPIWC.Controls.Add(Me.Label4)
        Me.cspMPIWC.Controls.Add(Me.txtShift)
        Me.cspMPIWC.Controls.Add(Me.Label3)
        Me.cspMPIWC.Controls.Add(Me.txtWC)
        Me.cspMPIWC.Controls.Add(Me.Label2)
        Me.cspMPIWC.Controls.Add(Me.txtDate)
        Me.cspMPIWC.Controls.Add(Me.Label1)
        Me.cspMPIWC.Height = 48
        Me.cspMPIWC.KeepRelativeSize = False
        Me.cspMPIWC.Location = New System.Drawing.Point(0, 21)
        Me.cspMPIWC.Name = "cspMPIWC"
        Me.cspMPIWC.Resizable = False
        Me.cspMPIWC.Size = New System.Drawing.Size(1146, 27)
        Me.cspMPIWC.SizeRatio = 7.132R
        Me.cspMPIWC.TabIndex = 0
        Me.cspMPIWC.Text = "生产情况"
        '
        'txtMPI_Qty
        '
        Me.txtMPI_Qty.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMPI_Qty.Location = New System.Drawing.Point(823, 8)
        Me.txtMPI_Qty.Name = "txtMPI_Qty"
        Me.txtMPI_Qty.ReadOnly = True
        Me.txtMPI_Qty.Size = New System.Drawing.Size(100, 14)
        Me.txtMPI_Qty.TabIndex = 19
        Me.txtMPI_Qty.TabStop = False
        Me.txtMPI_Qty.Text = "."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(780, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 12)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "计划数"
        '
        'txtProduct
        '
        Me.txtProduct.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtProduct.Location = New System.Drawing.Point(576, 8)
        Me.txtProduct.Name = "txtProduct"
        Me.txtProduct.ReadOnly = True
        Me.txtProduct.Size = New System.Drawing.Size(200, 14)
        Me.txtProduct.TabIndex = 17
        Me.txtProduct.TabStop = False
        Me.txtProduct.Text = "."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(546, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 12)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "产品"
        '
        'txtShift
        '
        Me.txtShift.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtShift.Location = New System.Drawing.Point(193, 8)
        Me.txtShift.Name = "txtShift"
        Me.txtShift.ReadOnly = True
        Me.txtShift.Size = New System.Drawing.Size(100, 14)
        Me.txtShift.TabIndex = 15
        Me.txtShift.TabStop = False
        Me.txtShift.Text = "."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(161, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 12)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "班次"
        '
        'txtWC
        '
        Me.txtWC.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtWC.Location = New System.Drawing.Point(337, 8)
        Me.txtWC.Name = "txtWC"
        Me.txtWC.ReadOnly = True
        Me.txtWC.Size = New System.Drawing.Size(200, 14)
        Me.txtWC.TabIndex = 13
        Me.txtWC.TabStop = False
        Me.txtWC.Text = "."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(292, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "生产线"
        '
        'txtDate
        '
        Me.txtDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDate.Location = New System.Drawing.Point(55, 8)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.ReadOnly = True
        Me.txtDate.Size = New System.Drawing.Size(100, 14)
        Me.txtDate.TabIndex = 11
        Me.txtDate.TabStop = False
        Me.txtDate.Text = "."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "日期"
        '
        'cspScan
        '
        Me.cspScan.Controls.Add(Me.cscScan)
        Me.cspScan.Height = 56
        Me.cspScan.KeepRelativeSize = False
        Me.cspScan.Location = New System.Drawing.Point(0, 49)
        Me.cspScan.Name = "cspScan"
        Me.cspScan.Size = New System.Drawing.Size(1146, 56)
        Me.cspScan.SizeRatio = 9.018R
        Me.cspScan.TabIndex = 3
        '
        'cscScan
        '
        Me.cscScan.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.cscScan.CollapsingCueColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cscScan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cscScan.FixedLineWidth = 0
        Me.cscScan.Location = New System.Drawing.Point(0, 0)
        Me.cscScan.Name = "cscScan"
        Me.cscScan.Panels.Add(Me.cspScan_Pic)
        Me.cscScan.Panels.Add(Me.cspScan_Text)
        Me.cscScan.Size = New System.Drawing.Size(1146, 56)
        Me.cscScan.SplitterColor = System.Drawing.Color.White
        Me.cscScan.TabIndex = 0
        Me.cscScan.UseParentVisualStyle = False
        '
        'cspScan_Pic
        '
        Me.cspScan_Pic.Controls.Add(Me.PictureBox1)
        Me.cspScan_Pic.Dock = C1.Win.C1SplitContainer.PanelDockStyle.Left
        Me.cspScan_Pic.KeepRelativeSize = False
        Me.cspScan_Pic.Location = New System.Drawing.Point(0, 0)
        Me.cspScan_Pic.MinHeight = 56
        Me.cspScan_Pic.MinWidth = 56
        Me.cspScan_Pic.Name = "cspScan_Pic"
        Me.cspScan_Pic.Resizable = False
        Me.cspScan_Pic.Size = New System.Drawing.Size(56, 56)
        Me.cspScan_Pic.SizeRatio = 4.887R
        Me.cspScan_Pic.TabIndex = 0
        Me.cspScan_Pic.Width = 56
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(56, 56)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 169
        Me.PictureBox1.TabStop = False
        '
        'cspScan_Text
        '
        Me.cspScan_Text.Controls.Add(Me.txtBox)
        Me.cspScan_Text.Height = 56
        Me.cspScan_Text.Location = New System.Drawing.Point(56, 0)
        Me.cspScan_Text.Name = "cspScan_Text"
        Me.cspScan_Text.Size = New System.Drawing.Size(1090, 56)
        Me.cspScan_Text.TabIndex = 1
        '
        'txtBox
        '
        Me.txtBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBox.Font = New System.Drawing.Font("宋体", 32.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtBox.Location = New System.Drawing.Point(0, 0)
        Me.txtBox.Multiline = True
        Me.txtBox.Name = "txtBox"
        Me.txtBox.Size = New System.Drawing.Size(1090, 56)
        Me.txtBox.TabIndex = 0
        '
        'cspIss
        '
        Me.cspIss.Controls.Add(Me.SplitContainer1)
        Me.cspIss.Height = 272
        Me.cspIss.Location = New System.Drawing.Point(0, 130)
        Me.cspIss.Name = "cspIss"
        Me.cspIss.Size = New System.Drawing.Size(1146, 251)
        Me.cspIss.SizeRatio = 48.485R
        Me.cspIss.TabIndex = 1
        Me.cspIss.Text = "投料表"
        '
        'fgIss
        '
        Me.fgIss.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgIss.AllowEditing = False
        Me.fgIss.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Fixed3D
        Me.fgIss.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgIss.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgIss.Location = New System.Drawing.Point(0, 0)
        Me.fgIss.Name = "fgIss"
        Me.fgIss.Rows.DefaultSize = 20
        Me.fgIss.Rows.MinSize = 24
        Me.fgIss.Size = New System.Drawing.Size(991, 251)
        Me.fgIss.TabIndex = 16
        Me.fgIss.TabStop = False
        '
        'cspBom
        '
        Me.cspBom.Controls.Add(Me.fgBOM)
        Me.cspBom.Height = 289
        Me.cspBom.Location = New System.Drawing.Point(0, 406)
        Me.cspBom.Name = "cspBom"
        Me.cspBom.Size = New System.Drawing.Size(1146, 268)
        Me.cspBom.TabIndex = 2
        Me.cspBom.Text = "BOM"
        '
        'fgBOM
        '
        Me.fgBOM.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgBOM.AllowEditing = False
        Me.fgBOM.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.fgBOM.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Fixed3D
        Me.fgBOM.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgBOM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgBOM.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgBOM.Location = New System.Drawing.Point(0, 0)
        Me.fgBOM.Name = "fgBOM"
        Me.fgBOM.Rows.DefaultSize = 20
        Me.fgBOM.Rows.MinSize = 24
        Me.fgBOM.Size = New System.Drawing.Size(1146, 268)
        Me.fgBOM.StyleInfo = resources.GetString("fgBOM.StyleInfo")
        Me.fgBOM.TabIndex = 15
        Me.fgBOM.TabStop = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.fgIss)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.fgBomItems)
        Me.SplitContainer1.Size = New System.Drawing.Size(1146, 251)
        Me.SplitContainer1.SplitterDistance = 991
        Me.SplitContainer1.TabIndex = 17
        '
        'fgBomItems
        '
        Me.fgBomItems.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgBomItems.AllowEditing = False
        Me.fgBomItems.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.fgBomItems.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Fixed3D
        Me.fgBomItems.ColumnInfo = "10,1,0,0,0,100,Columns:0{Width:7;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.fgBomItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgBomItems.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgBomItems.Location = New System.Drawing.Point(0, 0)
        Me.fgBomItems.Name = "fgBomItems"
        Me.fgBomItems.Rows.DefaultSize = 20
        Me.fgBomItems.Rows.MinSize = 24
        Me.fgBomItems.Size = New System.Drawing.Size(151, 251)
        Me.fgBomItems.StyleInfo = resources.GetString("fgBomItems.StyleInfo")
        Me.fgBomItems.TabIndex = 16
        Me.fgBomItems.TabStop = False
        '
        'ucMPIWC_Iss
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.csIss)
        Me.Name = "ucMPIWC_Iss"
        Me.Size = New System.Drawing.Size(1146, 674)
        CType(Me.csIss, System.ComponentModel.ISupportInitialize).EndInit()
        Me.csIss.ResumeLayout(False)
        Me.cspMPIWC.ResumeLayout(False)
        Me.cspMPIWC.PerformLayout()
        Me.cspScan.ResumeLayout(False)
        CType(Me.cscScan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cscScan.ResumeLayout(False)
        Me.cspScan_Pic.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cspScan_Text.ResumeLayout(False)
        Me.cspScan_Text.PerformLayout()
        Me.cspIss.ResumeLayout(False)
        CType(Me.fgIss, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cspBom.ResumeLayout(False)
        CType(Me.fgBOM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.fgBomItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents csIss As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents cspMPIWC As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents cspIss As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents txtMPI_Qty As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtProduct As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtShift As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtWC As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents fgIss As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cspBom As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgBOM As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cspScan As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents cscScan As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents cspScan_Pic As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents cspScan_Text As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtBox As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents fgBomItems As C1.Win.C1FlexGrid.C1FlexGrid

End Class
