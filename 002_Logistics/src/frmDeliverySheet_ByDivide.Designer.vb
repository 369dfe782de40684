<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDeliverySheet_ByDivide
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDeliverySheet_ByDivide))
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtTrackNo = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cfgAcs = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnWiseUpdate = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        CType(Me.cfgAcs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtpDate
        '
        Me.dtpDate.CustomFormat = "yyyy'年'MM'月'dd'日"
        Me.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDate.Location = New System.Drawing.Point(494, 28)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(123, 21)
        Me.dtpDate.TabIndex = 217
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(429, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 12)
        Me.Label1.TabIndex = 219
        Me.Label1.Text = "出厂日期:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtTrackNo
        '
        Me.txtTrackNo.Location = New System.Drawing.Point(118, 28)
        Me.txtTrackNo.MaxLength = 100
        Me.txtTrackNo.Name = "txtTrackNo"
        Me.txtTrackNo.Size = New System.Drawing.Size(191, 21)
        Me.txtTrackNo.TabIndex = 218
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(30, 31)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 12)
        Me.Label3.TabIndex = 220
        Me.Label3.Text = "内部跟踪号#"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.cfgAcs)
        Me.Panel1.Location = New System.Drawing.Point(32, 64)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(773, 312)
        Me.Panel1.TabIndex = 221
        '
        'cfgAcs
        '
        Me.cfgAcs.AllowEditing = False
        Me.cfgAcs.AllowFiltering = True
        Me.cfgAcs.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Me.cfgAcs.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.cfgAcs.AutoClipboard = True
        Me.cfgAcs.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.cfgAcs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgAcs.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.cfgAcs.Location = New System.Drawing.Point(0, 0)
        Me.cfgAcs.Name = "cfgAcs"
        Me.cfgAcs.Rows.DefaultSize = 20
        Me.cfgAcs.Size = New System.Drawing.Size(773, 312)
        Me.cfgAcs.StyleInfo = resources.GetString("cfgAcs.StyleInfo")
        Me.cfgAcs.TabIndex = 12
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(649, 397)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 222
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(730, 397)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 222
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnWiseUpdate
        '
        Me.btnWiseUpdate.Location = New System.Drawing.Point(315, 26)
        Me.btnWiseUpdate.Name = "btnWiseUpdate"
        Me.btnWiseUpdate.Size = New System.Drawing.Size(69, 23)
        Me.btnWiseUpdate.TabIndex = 223
        Me.btnWiseUpdate.Text = "智能更正"
        Me.btnWiseUpdate.UseVisualStyleBackColor = True
        '
        'frmDeliverySheet_ByDivide
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(826, 432)
        Me.Controls.Add(Me.btnWiseUpdate)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.dtpDate)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtTrackNo)
        Me.Controls.Add(Me.Label3)
        Me.Name = "frmDeliverySheet_ByDivide"
        Me.Text = "分离部分发货单据到新的物流服务"
        Me.Panel1.ResumeLayout(False)
        CType(Me.cfgAcs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtTrackNo As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cfgAcs As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnWiseUpdate As System.Windows.Forms.Button
End Class
