<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmII_NG_Review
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmII_NG_Review))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.gbNG_Handle = New System.Windows.Forms.GroupBox()
        Me.rbNGAccept = New System.Windows.Forms.RadioButton()
        Me.rbScrap = New System.Windows.Forms.RadioButton()
        Me.rbReturn = New System.Windows.Forms.RadioButton()
        Me.rbRework = New System.Windows.Forms.RadioButton()
        Me.txtRemark = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtEditor = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dtpDoneTime = New System.Windows.Forms.DateTimePicker()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.UcII = New Logistics.ucII()
        Me.picScanner = New System.Windows.Forms.PictureBox()
        Me.txtDSII = New System.Windows.Forms.TextBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.lbl_Op = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2.SuspendLayout()
        Me.gbNG_Handle.SuspendLayout()
        CType(Me.picScanner, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(1021, 31)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 218
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(923, 31)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 217
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.gbNG_Handle)
        Me.GroupBox2.Controls.Add(Me.txtRemark)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.txtEditor)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.dtpDoneTime)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(569, 554)
        Me.GroupBox2.TabIndex = 216
        Me.GroupBox2.TabStop = False
        '
        'gbNG_Handle
        '
        Me.gbNG_Handle.Controls.Add(Me.Label2)
        Me.gbNG_Handle.Controls.Add(Me.Label1)
        Me.gbNG_Handle.Controls.Add(Me.rbNGAccept)
        Me.gbNG_Handle.Controls.Add(Me.rbScrap)
        Me.gbNG_Handle.Controls.Add(Me.rbReturn)
        Me.gbNG_Handle.Controls.Add(Me.rbRework)
        Me.gbNG_Handle.Location = New System.Drawing.Point(21, 138)
        Me.gbNG_Handle.Name = "gbNG_Handle"
        Me.gbNG_Handle.Size = New System.Drawing.Size(530, 287)
        Me.gbNG_Handle.TabIndex = 40
        Me.gbNG_Handle.TabStop = False
        Me.gbNG_Handle.Text = "不合格处理"
        '
        'rbNGAccept
        '
        Me.rbNGAccept.AutoSize = True
        Me.rbNGAccept.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.rbNGAccept.Location = New System.Drawing.Point(38, 31)
        Me.rbNGAccept.Name = "rbNGAccept"
        Me.rbNGAccept.Size = New System.Drawing.Size(71, 16)
        Me.rbNGAccept.TabIndex = 1
        Me.rbNGAccept.Text = "让步接收"
        Me.rbNGAccept.UseVisualStyleBackColor = False
        '
        'rbScrap
        '
        Me.rbScrap.AutoSize = True
        Me.rbScrap.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rbScrap.Location = New System.Drawing.Point(337, 31)
        Me.rbScrap.Name = "rbScrap"
        Me.rbScrap.Size = New System.Drawing.Size(47, 16)
        Me.rbScrap.TabIndex = 2
        Me.rbScrap.TabStop = True
        Me.rbScrap.Text = "报废"
        Me.rbScrap.UseVisualStyleBackColor = False
        '
        'rbReturn
        '
        Me.rbReturn.AutoSize = True
        Me.rbReturn.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rbReturn.Location = New System.Drawing.Point(257, 31)
        Me.rbReturn.Name = "rbReturn"
        Me.rbReturn.Size = New System.Drawing.Size(47, 16)
        Me.rbReturn.TabIndex = 1
        Me.rbReturn.TabStop = True
        Me.rbReturn.Text = "退货"
        Me.rbReturn.UseVisualStyleBackColor = False
        '
        'rbRework
        '
        Me.rbRework.AutoSize = True
        Me.rbRework.BackColor = System.Drawing.Color.Yellow
        Me.rbRework.Checked = True
        Me.rbRework.Location = New System.Drawing.Point(145, 31)
        Me.rbRework.Name = "rbRework"
        Me.rbRework.Size = New System.Drawing.Size(77, 16)
        Me.rbRework.TabIndex = 0
        Me.rbRework.TabStop = True
        Me.rbRework.Text = "返工/全检"
        Me.rbRework.UseVisualStyleBackColor = False
        '
        'txtRemark
        '
        Me.txtRemark.Location = New System.Drawing.Point(79, 82)
        Me.txtRemark.Name = "txtRemark"
        Me.txtRemark.Size = New System.Drawing.Size(391, 21)
        Me.txtRemark.TabIndex = 39
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(19, 85)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 12)
        Me.Label13.TabIndex = 43
        Me.Label13.Text = "评审备注"
        '
        'txtEditor
        '
        Me.txtEditor.Location = New System.Drawing.Point(79, 55)
        Me.txtEditor.Name = "txtEditor"
        Me.txtEditor.ReadOnly = True
        Me.txtEditor.Size = New System.Drawing.Size(140, 21)
        Me.txtEditor.TabIndex = 37
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 42
        Me.Label3.Text = "输入编辑"
        '
        'dtpDoneTime
        '
        Me.dtpDoneTime.CustomFormat = "yyyy年MM月dd日  HH时"
        Me.dtpDoneTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDoneTime.Location = New System.Drawing.Point(308, 55)
        Me.dtpDoneTime.Name = "dtpDoneTime"
        Me.dtpDoneTime.Size = New System.Drawing.Size(162, 21)
        Me.dtpDoneTime.TabIndex = 38
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(247, 58)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 12)
        Me.Label9.TabIndex = 41
        Me.Label9.Text = "完成时间"
        '
        'UcII
        '
        Me.UcII.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UcII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcII.II = Nothing
        Me.UcII.Location = New System.Drawing.Point(0, 0)
        Me.UcII.Name = "UcII"
        Me.UcII.Size = New System.Drawing.Size(541, 554)
        Me.UcII.TabIndex = 215
        '
        'picScanner
        '
        Me.picScanner.BackColor = System.Drawing.Color.Red
        Me.picScanner.Image = CType(resources.GetObject("picScanner.Image"), System.Drawing.Image)
        Me.picScanner.Location = New System.Drawing.Point(768, 9)
        Me.picScanner.Name = "picScanner"
        Me.picScanner.Size = New System.Drawing.Size(64, 64)
        Me.picScanner.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picScanner.TabIndex = 214
        Me.picScanner.TabStop = False
        '
        'txtDSII
        '
        Me.txtDSII.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDSII.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtDSII.Location = New System.Drawing.Point(840, 27)
        Me.txtDSII.Name = "txtDSII"
        Me.txtDSII.Size = New System.Drawing.Size(193, 21)
        Me.txtDSII.TabIndex = 213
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
        Me.SplitContainer1.Size = New System.Drawing.Size(1114, 723)
        Me.SplitContainer1.SplitterDistance = 80
        Me.SplitContainer1.TabIndex = 219
        '
        'lbl_Op
        '
        Me.lbl_Op.BackColor = System.Drawing.Color.Red
        Me.lbl_Op.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_Op.Font = New System.Drawing.Font("宋体", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lbl_Op.ForeColor = System.Drawing.Color.White
        Me.lbl_Op.Image = CType(resources.GetObject("lbl_Op.Image"), System.Drawing.Image)
        Me.lbl_Op.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl_Op.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Op.Margin = New System.Windows.Forms.Padding(0)
        Me.lbl_Op.Name = "lbl_Op"
        Me.lbl_Op.Size = New System.Drawing.Size(1114, 80)
        Me.lbl_Op.TabIndex = 1
        Me.lbl_Op.Text = "操作： 零件样件采购 -- 不合格评审"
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
        Me.SplitContainer2.Panel2.BackColor = System.Drawing.Color.Red
        Me.SplitContainer2.Panel2.Controls.Add(Me.btnCancel)
        Me.SplitContainer2.Panel2.Controls.Add(Me.btnOk)
        Me.SplitContainer2.Size = New System.Drawing.Size(1114, 639)
        Me.SplitContainer2.SplitterDistance = 554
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
        Me.SplitContainer3.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitContainer3.Size = New System.Drawing.Size(1114, 554)
        Me.SplitContainer3.SplitterDistance = 541
        Me.SplitContainer3.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(237, 90)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "知会"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(324, 90)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "进一步审核"
        '
        'frmII_NG_Review
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1114, 723)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmII_NG_Review"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "来料不合格评审"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.gbNG_Handle.ResumeLayout(False)
        Me.gbNG_Handle.PerformLayout()
        CType(Me.picScanner, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents UcII As Logistics.ucII
    Friend WithEvents picScanner As System.Windows.Forms.PictureBox
    Friend WithEvents txtDSII As System.Windows.Forms.TextBox
    Friend WithEvents gbNG_Handle As System.Windows.Forms.GroupBox
    Friend WithEvents rbNGAccept As System.Windows.Forms.RadioButton
    Friend WithEvents rbScrap As System.Windows.Forms.RadioButton
    Friend WithEvents rbReturn As System.Windows.Forms.RadioButton
    Friend WithEvents rbRework As System.Windows.Forms.RadioButton
    Friend WithEvents txtRemark As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtEditor As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dtpDoneTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents lbl_Op As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
