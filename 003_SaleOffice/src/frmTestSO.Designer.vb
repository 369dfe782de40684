<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTestSO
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.scInv = New System.Windows.Forms.SplitContainer()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.txtOverDueDays = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tssInvSum = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnInv_Filter = New System.Windows.Forms.Button()
        Me.txtInv_Filter = New System.Windows.Forms.TextBox()
        Me.dgvLot = New System.Windows.Forms.DataGridView()
        Me.lblLot = New System.Windows.Forms.Label()
        Me.fg = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.scInv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scInv.Panel1.SuspendLayout()
        Me.scInv.Panel2.SuspendLayout()
        Me.scInv.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.dgvLot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'scInv
        '
        Me.scInv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scInv.Location = New System.Drawing.Point(0, 0)
        Me.scInv.Name = "scInv"
        '
        'scInv.Panel1
        '
        Me.scInv.Panel1.Controls.Add(Me.fg)
        Me.scInv.Panel1.Controls.Add(Me.Label52)
        Me.scInv.Panel1.Controls.Add(Me.txtOverDueDays)
        Me.scInv.Panel1.Controls.Add(Me.StatusStrip1)
        Me.scInv.Panel1.Controls.Add(Me.Label1)
        Me.scInv.Panel1.Controls.Add(Me.btnInv_Filter)
        Me.scInv.Panel1.Controls.Add(Me.txtInv_Filter)
        '
        'scInv.Panel2
        '
        Me.scInv.Panel2.Controls.Add(Me.dgvLot)
        Me.scInv.Panel2.Controls.Add(Me.lblLot)
        Me.scInv.Size = New System.Drawing.Size(1175, 657)
        Me.scInv.SplitterDistance = 724
        Me.scInv.TabIndex = 16
        '
        'Label52
        '
        Me.Label52.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(411, 12)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(77, 12)
        Me.Label52.TabIndex = 18
        Me.Label52.Text = "默认超期天数"
        '
        'txtOverDueDays
        '
        Me.txtOverDueDays.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOverDueDays.Location = New System.Drawing.Point(493, 9)
        Me.txtOverDueDays.Name = "txtOverDueDays"
        Me.txtOverDueDays.Size = New System.Drawing.Size(46, 21)
        Me.txtOverDueDays.TabIndex = 17
        Me.txtOverDueDays.Text = "365"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssInvSum})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 635)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(724, 22)
        Me.StatusStrip1.TabIndex = 16
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tssInvSum
        '
        Me.tssInvSum.Name = "tssInvSum"
        Me.tssInvSum.Size = New System.Drawing.Size(20, 17)
        Me.tssInvSum.Text = "和"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "关键字"
        '
        'btnInv_Filter
        '
        Me.btnInv_Filter.Location = New System.Drawing.Point(263, 7)
        Me.btnInv_Filter.Name = "btnInv_Filter"
        Me.btnInv_Filter.Size = New System.Drawing.Size(65, 23)
        Me.btnInv_Filter.TabIndex = 14
        Me.btnInv_Filter.Text = "查询"
        Me.btnInv_Filter.UseVisualStyleBackColor = True
        '
        'txtInv_Filter
        '
        Me.txtInv_Filter.Location = New System.Drawing.Point(59, 9)
        Me.txtInv_Filter.Name = "txtInv_Filter"
        Me.txtInv_Filter.Size = New System.Drawing.Size(198, 21)
        Me.txtInv_Filter.TabIndex = 12
        '
        'dgvLot
        '
        Me.dgvLot.AllowUserToAddRows = False
        Me.dgvLot.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.dgvLot.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvLot.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvLot.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.dgvLot.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvLot.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvLot.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvLot.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgvLot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvLot.Location = New System.Drawing.Point(0, 22)
        Me.dgvLot.Name = "dgvLot"
        Me.dgvLot.ReadOnly = True
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvLot.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvLot.RowTemplate.Height = 23
        Me.dgvLot.Size = New System.Drawing.Size(447, 635)
        Me.dgvLot.TabIndex = 14
        '
        'lblLot
        '
        Me.lblLot.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblLot.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLot.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLot.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblLot.Location = New System.Drawing.Point(0, 0)
        Me.lblLot.Name = "lblLot"
        Me.lblLot.Size = New System.Drawing.Size(447, 22)
        Me.lblLot.TabIndex = 15
        Me.lblLot.Text = "批次"
        Me.lblLot.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'fg
        '
        Me.fg.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fg.Location = New System.Drawing.Point(23, 50)
        Me.fg.Name = "fg"
        Me.fg.Rows.DefaultSize = 20
        Me.fg.Size = New System.Drawing.Size(698, 435)
        Me.fg.TabIndex = 19
        '
        'frmTestSO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1175, 657)
        Me.Controls.Add(Me.scInv)
        Me.Name = "frmTestSO"
        Me.Text = "frmTestSO"
        Me.scInv.Panel1.ResumeLayout(False)
        Me.scInv.Panel1.PerformLayout()
        Me.scInv.Panel2.ResumeLayout(False)
        CType(Me.scInv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scInv.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.dgvLot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents scInv As System.Windows.Forms.SplitContainer
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents txtOverDueDays As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tssInvSum As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnInv_Filter As System.Windows.Forms.Button
    Friend WithEvents txtInv_Filter As System.Windows.Forms.TextBox
    Friend WithEvents dgvLot As System.Windows.Forms.DataGridView
    Friend WithEvents lblLot As System.Windows.Forms.Label
    Friend WithEvents fg As C1.Win.C1FlexGrid.C1FlexGrid
End Class
