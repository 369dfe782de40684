<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmII_IQC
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmII_IQC))
        Me.txtDSII = New System.Windows.Forms.TextBox
        Me.picScanner = New System.Windows.Forms.PictureBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbFail = New System.Windows.Forms.RadioButton
        Me.rbPass = New System.Windows.Forms.RadioButton
        Me.txtRemark = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtCheckMan = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.dtpCheckDoneTime = New System.Windows.Forms.DateTimePicker
        Me.Label9 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.UcII = New Logistics.ucII
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.lbl_Op = New System.Windows.Forms.Label
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.txtSampleQty = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.picScanner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtDSII
        '
        Me.txtDSII.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDSII.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtDSII.Location = New System.Drawing.Point(783, 26)
        Me.txtDSII.Name = "txtDSII"
        Me.txtDSII.Size = New System.Drawing.Size(237, 21)
        Me.txtDSII.TabIndex = 200
        '
        'picScanner
        '
        Me.picScanner.BackColor = System.Drawing.Color.DarkGreen
        Me.picScanner.Image = CType(resources.GetObject("picScanner.Image"), System.Drawing.Image)
        Me.picScanner.Location = New System.Drawing.Point(711, 8)
        Me.picScanner.Name = "picScanner"
        Me.picScanner.Size = New System.Drawing.Size(64, 64)
        Me.picScanner.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picScanner.TabIndex = 201
        Me.picScanner.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbFail)
        Me.GroupBox1.Controls.Add(Me.rbPass)
        Me.GroupBox1.Location = New System.Drawing.Point(36, 183)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(421, 65)
        Me.GroupBox1.TabIndex = 206
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "检验判定"
        '
        'rbFail
        '
        Me.rbFail.AutoSize = True
        Me.rbFail.Location = New System.Drawing.Point(155, 31)
        Me.rbFail.Name = "rbFail"
        Me.rbFail.Size = New System.Drawing.Size(59, 16)
        Me.rbFail.TabIndex = 2
        Me.rbFail.Text = "不合格"
        Me.rbFail.UseVisualStyleBackColor = True
        '
        'rbPass
        '
        Me.rbPass.AutoSize = True
        Me.rbPass.Checked = True
        Me.rbPass.Location = New System.Drawing.Point(58, 31)
        Me.rbPass.Name = "rbPass"
        Me.rbPass.Size = New System.Drawing.Size(47, 16)
        Me.rbPass.TabIndex = 0
        Me.rbPass.TabStop = True
        Me.rbPass.Text = "合格"
        Me.rbPass.UseVisualStyleBackColor = True
        '
        'txtRemark
        '
        Me.txtRemark.Location = New System.Drawing.Point(94, 63)
        Me.txtRemark.Name = "txtRemark"
        Me.txtRemark.Size = New System.Drawing.Size(363, 21)
        Me.txtRemark.TabIndex = 205
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(34, 66)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 12)
        Me.Label13.TabIndex = 209
        Me.Label13.Text = "质检备注"
        '
        'txtCheckMan
        '
        Me.txtCheckMan.Location = New System.Drawing.Point(94, 36)
        Me.txtCheckMan.Name = "txtCheckMan"
        Me.txtCheckMan.Size = New System.Drawing.Size(140, 21)
        Me.txtCheckMan.TabIndex = 203
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(34, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 208
        Me.Label3.Text = "质检员"
        '
        'dtpCheckDoneTime
        '
        Me.dtpCheckDoneTime.CustomFormat = "yyyy年MM月dd日  HH时"
        Me.dtpCheckDoneTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpCheckDoneTime.Location = New System.Drawing.Point(300, 36)
        Me.dtpCheckDoneTime.Name = "dtpCheckDoneTime"
        Me.dtpCheckDoneTime.Size = New System.Drawing.Size(157, 21)
        Me.dtpCheckDoneTime.TabIndex = 204
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(246, 39)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 12)
        Me.Label9.TabIndex = 207
        Me.Label9.Text = "完成时间"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.GroupBox1)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.txtRemark)
        Me.GroupBox2.Controls.Add(Me.dtpCheckDoneTime)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.txtSampleQty)
        Me.GroupBox2.Controls.Add(Me.txtCheckMan)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(576, 530)
        Me.GroupBox2.TabIndex = 210
        Me.GroupBox2.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(36, 282)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(421, 170)
        Me.GroupBox3.TabIndex = 210
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "检验报告（...）"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(990, 34)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 212
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(892, 34)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 211
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'UcII
        '
        Me.UcII.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UcII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcII.II = Nothing
        Me.UcII.Location = New System.Drawing.Point(0, 0)
        Me.UcII.Name = "UcII"
        Me.UcII.Size = New System.Drawing.Size(537, 530)
        Me.UcII.TabIndex = 202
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
        Me.SplitContainer1.Size = New System.Drawing.Size(1117, 703)
        Me.SplitContainer1.SplitterDistance = 80
        Me.SplitContainer1.TabIndex = 213
        '
        'lbl_Op
        '
        Me.lbl_Op.BackColor = System.Drawing.Color.DarkGreen
        Me.lbl_Op.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_Op.Font = New System.Drawing.Font("宋体", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lbl_Op.ForeColor = System.Drawing.Color.White
        Me.lbl_Op.Image = CType(resources.GetObject("lbl_Op.Image"), System.Drawing.Image)
        Me.lbl_Op.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl_Op.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Op.Margin = New System.Windows.Forms.Padding(0)
        Me.lbl_Op.Name = "lbl_Op"
        Me.lbl_Op.Size = New System.Drawing.Size(1117, 80)
        Me.lbl_Op.TabIndex = 202
        Me.lbl_Op.Text = "操作： 来料检验 -- 检验结论"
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
        Me.SplitContainer2.Panel2.BackColor = System.Drawing.Color.DarkGreen
        Me.SplitContainer2.Panel2.Controls.Add(Me.btnOk)
        Me.SplitContainer2.Panel2.Controls.Add(Me.btnCancel)
        Me.SplitContainer2.Size = New System.Drawing.Size(1117, 619)
        Me.SplitContainer2.SplitterDistance = 530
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
        Me.SplitContainer3.Size = New System.Drawing.Size(1117, 530)
        Me.SplitContainer3.SplitterDistance = 537
        Me.SplitContainer3.TabIndex = 0
        '
        'txtSampleQty
        '
        Me.txtSampleQty.Location = New System.Drawing.Point(94, 111)
        Me.txtSampleQty.Name = "txtSampleQty"
        Me.txtSampleQty.Size = New System.Drawing.Size(140, 21)
        Me.txtSampleQty.TabIndex = 203
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(34, 114)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 208
        Me.Label1.Text = "抽样数量"
        '
        'frmII_IQC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1117, 703)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmII_IQC"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "来料检验结果"
        CType(Me.picScanner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picScanner As System.Windows.Forms.PictureBox
    Friend WithEvents txtDSII As System.Windows.Forms.TextBox
    Friend WithEvents UcII As Logistics.ucII
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbFail As System.Windows.Forms.RadioButton
    Friend WithEvents rbPass As System.Windows.Forms.RadioButton
    Friend WithEvents txtRemark As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtCheckMan As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dtpCheckDoneTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents lbl_Op As System.Windows.Forms.Label
    Friend WithEvents Label1 As Label
    Friend WithEvents txtSampleQty As TextBox
End Class
