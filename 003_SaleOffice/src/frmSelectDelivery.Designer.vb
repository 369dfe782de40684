<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectDelivery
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectDelivery))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.cbIncludeDone = New System.Windows.Forms.CheckBox()
        Me.dgv = New System.Windows.Forms.DataGridView()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.scDelivery = New System.Windows.Forms.SplitContainer()
        Me.cfgSheet = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblSheets = New System.Windows.Forms.Label()
        Me.cfgContent = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblContent = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.scDelivery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDelivery.Panel1.SuspendLayout()
        Me.scDelivery.Panel2.SuspendLayout()
        Me.scDelivery.SuspendLayout()
        CType(Me.cfgSheet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cfgContent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnCancel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOK)
        Me.SplitContainer1.Size = New System.Drawing.Size(784, 562)
        Me.SplitContainer1.SplitterDistance = 515
        Me.SplitContainer1.TabIndex = 1
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.cbIncludeDone)
        Me.SplitContainer2.Panel1.Controls.Add(Me.dgv)
        Me.SplitContainer2.Panel1.Controls.Add(Me.txtFilter)
        Me.SplitContainer2.Panel1.Controls.Add(Me.lblInfo)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.scDelivery)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer2.Size = New System.Drawing.Size(784, 515)
        Me.SplitContainer2.SplitterDistance = 164
        Me.SplitContainer2.TabIndex = 0
        '
        'cbIncludeDone
        '
        Me.cbIncludeDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbIncludeDone.AutoSize = True
        Me.cbIncludeDone.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbIncludeDone.Location = New System.Drawing.Point(665, 5)
        Me.cbIncludeDone.Name = "cbIncludeDone"
        Me.cbIncludeDone.Size = New System.Drawing.Size(108, 16)
        Me.cbIncludeDone.TabIndex = 70
        Me.cbIncludeDone.Text = "包含已交付物流"
        Me.cbIncludeDone.UseVisualStyleBackColor = False
        '
        'dgv
        '
        Me.dgv.AllowUserToAddRows = False
        Me.dgv.AllowUserToDeleteRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.dgv.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgv.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.dgv.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgv.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgv.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv.Location = New System.Drawing.Point(0, 24)
        Me.dgv.MultiSelect = False
        Me.dgv.Name = "dgv"
        Me.dgv.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgv.RowTemplate.Height = 23
        Me.dgv.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv.Size = New System.Drawing.Size(784, 140)
        Me.dgv.TabIndex = 66
        '
        'txtFilter
        '
        Me.txtFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilter.Location = New System.Drawing.Point(88, 2)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(571, 21)
        Me.txtFilter.TabIndex = 69
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblInfo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblInfo.ImageKey = "My Favourites.ico"
        Me.lblInfo.Location = New System.Drawing.Point(0, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(784, 24)
        Me.lblInfo.TabIndex = 68
        Me.lblInfo.Text = "发货记录"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scDelivery
        '
        Me.scDelivery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDelivery.Location = New System.Drawing.Point(0, 24)
        Me.scDelivery.Name = "scDelivery"
        Me.scDelivery.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scDelivery.Panel1
        '
        Me.scDelivery.Panel1.Controls.Add(Me.cfgSheet)
        Me.scDelivery.Panel1.Controls.Add(Me.lblSheets)
        '
        'scDelivery.Panel2
        '
        Me.scDelivery.Panel2.Controls.Add(Me.cfgContent)
        Me.scDelivery.Panel2.Controls.Add(Me.lblContent)
        Me.scDelivery.Size = New System.Drawing.Size(784, 323)
        Me.scDelivery.SplitterDistance = 105
        Me.scDelivery.TabIndex = 70
        '
        'cfgSheet
        '
        Me.cfgSheet.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgSheet.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.[Free]
        Me.cfgSheet.AutoClipboard = True
        Me.cfgSheet.BackColor = System.Drawing.Color.GhostWhite
        Me.cfgSheet.ColumnInfo = "10,1,0,0,0,100,Columns:0{Width:9;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.cfgSheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgSheet.ExtendLastCol = True
        Me.cfgSheet.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cfgSheet.ForeColor = System.Drawing.Color.MidnightBlue
        Me.cfgSheet.Location = New System.Drawing.Point(0, 20)
        Me.cfgSheet.Name = "cfgSheet"
        Me.cfgSheet.Rows.DefaultSize = 20
        Me.cfgSheet.Size = New System.Drawing.Size(784, 85)
        Me.cfgSheet.StyleInfo = resources.GetString("cfgSheet.StyleInfo")
        Me.cfgSheet.TabIndex = 1
        '
        'lblSheets
        '
        Me.lblSheets.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSheets.Location = New System.Drawing.Point(0, 0)
        Me.lblSheets.Name = "lblSheets"
        Me.lblSheets.Size = New System.Drawing.Size(784, 20)
        Me.lblSheets.TabIndex = 0
        Me.lblSheets.Text = "原始出库单据清单"
        Me.lblSheets.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cfgContent
        '
        Me.cfgContent.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgContent.AllowEditing = False
        Me.cfgContent.AutoClipboard = True
        Me.cfgContent.BackColor = System.Drawing.Color.White
        Me.cfgContent.ColumnInfo = "10,1,0,0,0,100,Columns:0{Width:9;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.cfgContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgContent.ExtendLastCol = True
        Me.cfgContent.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cfgContent.ForeColor = System.Drawing.Color.DarkSlateGray
        Me.cfgContent.Location = New System.Drawing.Point(0, 20)
        Me.cfgContent.Name = "cfgContent"
        Me.cfgContent.Rows.DefaultSize = 20
        Me.cfgContent.Size = New System.Drawing.Size(784, 194)
        Me.cfgContent.StyleInfo = resources.GetString("cfgContent.StyleInfo")
        Me.cfgContent.TabIndex = 3
        '
        'lblContent
        '
        Me.lblContent.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblContent.Location = New System.Drawing.Point(0, 0)
        Me.lblContent.Name = "lblContent"
        Me.lblContent.Size = New System.Drawing.Size(784, 20)
        Me.lblContent.TabIndex = 2
        Me.lblContent.Text = "内容"
        Me.lblContent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.ImageKey = "My Favourites.ico"
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(784, 24)
        Me.Label1.TabIndex = 69
        Me.Label1.Text = "发货产品内容"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(697, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 71
        Me.btnCancel.Text = "取消"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(605, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 70
        Me.btnOK.Text = "确定"
        '
        'frmSelectDelivery
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSelectDelivery"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "选择发货"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDelivery.Panel1.ResumeLayout(False)
        Me.scDelivery.Panel2.ResumeLayout(False)
        CType(Me.scDelivery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDelivery.ResumeLayout(False)
        CType(Me.cfgSheet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cfgContent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Public WithEvents dgv As System.Windows.Forms.DataGridView
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents scDelivery As System.Windows.Forms.SplitContainer
    Friend WithEvents cfgSheet As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblSheets As System.Windows.Forms.Label
    Friend WithEvents cfgContent As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblContent As System.Windows.Forms.Label
    Friend WithEvents cbIncludeDone As System.Windows.Forms.CheckBox
End Class
