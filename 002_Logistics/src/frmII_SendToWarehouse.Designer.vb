<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmII_SendToWarehouse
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmII_SendToWarehouse))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.picScanner = New System.Windows.Forms.PictureBox()
        Me.txtDSII = New System.Windows.Forms.TextBox()
        Me.lbl_Op = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.UcII = New Logistics.ucII()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbAllSent = New System.Windows.Forms.CheckBox()
        Me.txtWarehosueAcceptMan = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtRemark = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtLogisQty = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.dtpAcceptTime = New System.Windows.Forms.DateTimePicker()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.picScanner, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.picScanner)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtDSII)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lbl_Op)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1062, 676)
        Me.SplitContainer1.SplitterDistance = 80
        Me.SplitContainer1.TabIndex = 214
        '
        'picScanner
        '
        Me.picScanner.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.picScanner.Image = CType(resources.GetObject("picScanner.Image"), System.Drawing.Image)
        Me.picScanner.Location = New System.Drawing.Point(711, 8)
        Me.picScanner.Name = "picScanner"
        Me.picScanner.Size = New System.Drawing.Size(64, 64)
        Me.picScanner.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picScanner.TabIndex = 201
        Me.picScanner.TabStop = False
        '
        'txtDSII
        '
        Me.txtDSII.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDSII.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtDSII.Location = New System.Drawing.Point(783, 26)
        Me.txtDSII.Name = "txtDSII"
        Me.txtDSII.Size = New System.Drawing.Size(182, 21)
        Me.txtDSII.TabIndex = 200
        '
        'lbl_Op
        '
        Me.lbl_Op.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lbl_Op.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_Op.Font = New System.Drawing.Font("宋体", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lbl_Op.ForeColor = System.Drawing.Color.White
        Me.lbl_Op.Image = CType(resources.GetObject("lbl_Op.Image"), System.Drawing.Image)
        Me.lbl_Op.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl_Op.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Op.Margin = New System.Windows.Forms.Padding(0)
        Me.lbl_Op.Name = "lbl_Op"
        Me.lbl_Op.Size = New System.Drawing.Size(1062, 80)
        Me.lbl_Op.TabIndex = 202
        Me.lbl_Op.Text = "操作： 来料管理 -- 合格物料交付仓库"
        Me.lbl_Op.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer3)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SplitContainer2.Panel2.Controls.Add(Me.btnOk)
        Me.SplitContainer2.Panel2.Controls.Add(Me.btnCancel)
        Me.SplitContainer2.Size = New System.Drawing.Size(1062, 592)
        Me.SplitContainer2.SplitterDistance = 503
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.UcII)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.BackColor = System.Drawing.Color.White
        Me.SplitContainer3.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitContainer3.Size = New System.Drawing.Size(1062, 503)
        Me.SplitContainer3.SplitterDistance = 509
        Me.SplitContainer3.TabIndex = 0
        '
        'UcII
        '
        Me.UcII.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UcII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcII.II = Nothing
        Me.UcII.Location = New System.Drawing.Point(0, 0)
        Me.UcII.Name = "UcII"
        Me.UcII.Size = New System.Drawing.Size(509, 503)
        Me.UcII.TabIndex = 202
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.cbAllSent)
        Me.GroupBox2.Controls.Add(Me.txtWarehosueAcceptMan)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.txtRemark)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.txtLogisQty)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.dtpAcceptTime)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(549, 503)
        Me.GroupBox2.TabIndex = 210
        Me.GroupBox2.TabStop = False
        '
        'cbAllSent
        '
        Me.cbAllSent.AutoSize = True
        Me.cbAllSent.Checked = True
        Me.cbAllSent.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbAllSent.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cbAllSent.Location = New System.Drawing.Point(36, 249)
        Me.cbAllSent.Name = "cbAllSent"
        Me.cbAllSent.Size = New System.Drawing.Size(293, 26)
        Me.cbAllSent.TabIndex = 48
        Me.cbAllSent.Text = "该批来料已经全部发给仓库"
        Me.cbAllSent.UseVisualStyleBackColor = True
        '
        'txtWarehosueAcceptMan
        '
        Me.txtWarehosueAcceptMan.Location = New System.Drawing.Point(94, 61)
        Me.txtWarehosueAcceptMan.Name = "txtWarehosueAcceptMan"
        Me.txtWarehosueAcceptMan.Size = New System.Drawing.Size(179, 21)
        Me.txtWarehosueAcceptMan.TabIndex = 47
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(34, 64)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(41, 12)
        Me.Label14.TabIndex = 46
        Me.Label14.Text = "接收人"
        '
        'txtRemark
        '
        Me.txtRemark.Location = New System.Drawing.Point(94, 132)
        Me.txtRemark.Multiline = True
        Me.txtRemark.Name = "txtRemark"
        Me.txtRemark.Size = New System.Drawing.Size(386, 59)
        Me.txtRemark.TabIndex = 45
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(34, 135)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 12)
        Me.Label13.TabIndex = 44
        Me.Label13.Text = "备注"
        '
        'txtLogisQty
        '
        Me.txtLogisQty.Location = New System.Drawing.Point(94, 35)
        Me.txtLogisQty.Name = "txtLogisQty"
        Me.txtLogisQty.Size = New System.Drawing.Size(179, 21)
        Me.txtLogisQty.TabIndex = 43
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(34, 37)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(53, 12)
        Me.Label12.TabIndex = 42
        Me.Label12.Text = "交付数量"
        '
        'dtpAcceptTime
        '
        Me.dtpAcceptTime.CustomFormat = "yyyy年MM月dd日  HH时"
        Me.dtpAcceptTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpAcceptTime.Location = New System.Drawing.Point(94, 88)
        Me.dtpAcceptTime.Name = "dtpAcceptTime"
        Me.dtpAcceptTime.Size = New System.Drawing.Size(179, 21)
        Me.dtpAcceptTime.TabIndex = 41
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(34, 91)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 12)
        Me.Label9.TabIndex = 40
        Me.Label9.Text = "交付时间"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(837, 34)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 211
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(935, 34)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 212
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmII_SendToWarehouse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1062, 676)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "frmII_SendToWarehouse"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "来料管理 -- 合格物料交付仓库"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.picScanner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents picScanner As System.Windows.Forms.PictureBox
    Friend WithEvents txtDSII As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents UcII As Logistics.ucII
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lbl_Op As System.Windows.Forms.Label
    Friend WithEvents txtWarehosueAcceptMan As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtRemark As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtLogisQty As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents dtpAcceptTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cbAllSent As System.Windows.Forms.CheckBox
End Class
