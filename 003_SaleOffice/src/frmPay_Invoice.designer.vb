<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPay_Invoice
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPay_Invoice))
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblPayDate = New System.Windows.Forms.Label
        Me.txtPayDay = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtCU = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtFacility = New System.Windows.Forms.TextBox
        Me.lblMoney = New System.Windows.Forms.Label
        Me.txtMoney = New System.Windows.Forms.TextBox
        Me.txtType = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtRemark = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cfgInvoice = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnAutoFill = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnAddExtraInvocie = New System.Windows.Forms.Button
        Me.txtSum = New System.Windows.Forms.TextBox
        Me.GroupBox1.SuspendLayout()
        CType(Me.cfgInvoice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label3.Font = New System.Drawing.Font("宋体", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(21, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(1050, 43)
        Me.Label3.TabIndex = 126
        Me.Label3.Text = "关联客户支付与发票"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPayDate
        '
        Me.lblPayDate.AutoSize = True
        Me.lblPayDate.Location = New System.Drawing.Point(23, 75)
        Me.lblPayDate.Name = "lblPayDate"
        Me.lblPayDate.Size = New System.Drawing.Size(53, 12)
        Me.lblPayDate.TabIndex = 128
        Me.lblPayDate.Text = "支付日期"
        '
        'txtPayDay
        '
        Me.txtPayDay.Location = New System.Drawing.Point(106, 72)
        Me.txtPayDay.Name = "txtPayDay"
        Me.txtPayDay.ReadOnly = True
        Me.txtPayDay.Size = New System.Drawing.Size(331, 21)
        Me.txtPayDay.TabIndex = 127
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 102)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 130
        Me.Label1.Text = "集团客户"
        '
        'txtCU
        '
        Me.txtCU.Location = New System.Drawing.Point(106, 99)
        Me.txtCU.Name = "txtCU"
        Me.txtCU.ReadOnly = True
        Me.txtCU.Size = New System.Drawing.Size(331, 21)
        Me.txtCU.TabIndex = 129
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 129)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 12)
        Me.Label2.TabIndex = 132
        Me.Label2.Text = "公司/工厂"
        '
        'txtFacility
        '
        Me.txtFacility.Location = New System.Drawing.Point(106, 126)
        Me.txtFacility.Name = "txtFacility"
        Me.txtFacility.ReadOnly = True
        Me.txtFacility.Size = New System.Drawing.Size(331, 21)
        Me.txtFacility.TabIndex = 131
        '
        'lblMoney
        '
        Me.lblMoney.AutoSize = True
        Me.lblMoney.Location = New System.Drawing.Point(23, 156)
        Me.lblMoney.Name = "lblMoney"
        Me.lblMoney.Size = New System.Drawing.Size(29, 12)
        Me.lblMoney.TabIndex = 134
        Me.lblMoney.Text = "金额"
        '
        'txtMoney
        '
        Me.txtMoney.Location = New System.Drawing.Point(106, 153)
        Me.txtMoney.Name = "txtMoney"
        Me.txtMoney.ReadOnly = True
        Me.txtMoney.Size = New System.Drawing.Size(151, 21)
        Me.txtMoney.TabIndex = 133
        '
        'txtType
        '
        Me.txtType.Location = New System.Drawing.Point(285, 153)
        Me.txtType.Name = "txtType"
        Me.txtType.ReadOnly = True
        Me.txtType.Size = New System.Drawing.Size(151, 21)
        Me.txtType.TabIndex = 135
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(23, 183)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 12)
        Me.Label5.TabIndex = 138
        Me.Label5.Text = "备注"
        '
        'txtRemark
        '
        Me.txtRemark.Location = New System.Drawing.Point(106, 180)
        Me.txtRemark.Name = "txtRemark"
        Me.txtRemark.ReadOnly = True
        Me.txtRemark.Size = New System.Drawing.Size(331, 21)
        Me.txtRemark.TabIndex = 137
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.cfgInvoice)
        Me.GroupBox1.Location = New System.Drawing.Point(25, 220)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1032, 283)
        Me.GroupBox1.TabIndex = 139
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "关联发票"
        '
        'cfgInvoice
        '
        Me.cfgInvoice.AllowFiltering = True
        Me.cfgInvoice.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.cfgInvoice.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.None
        Me.cfgInvoice.AutoClipboard = True
        Me.cfgInvoice.AutoResize = True
        Me.cfgInvoice.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.cfgInvoice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgInvoice.ExtendLastCol = True
        Me.cfgInvoice.Location = New System.Drawing.Point(3, 17)
        Me.cfgInvoice.Name = "cfgInvoice"
        Me.cfgInvoice.Rows.DefaultSize = 20
        Me.cfgInvoice.Size = New System.Drawing.Size(1026, 263)
        Me.cfgInvoice.StyleInfo = resources.GetString("cfgInvoice.StyleInfo")
        Me.cfgInvoice.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
        Me.cfgInvoice.TabIndex = 106
        Me.cfgInvoice.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'btnAutoFill
        '
        Me.btnAutoFill.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAutoFill.Location = New System.Drawing.Point(730, 191)
        Me.btnAutoFill.Name = "btnAutoFill"
        Me.btnAutoFill.Size = New System.Drawing.Size(152, 23)
        Me.btnAutoFill.TabIndex = 140
        Me.btnAutoFill.Text = "自动填充"
        Me.btnAutoFill.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(894, 523)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 141
        Me.btnSave.Text = "保存(&S)"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(982, 523)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 142
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnAddExtraInvocie
        '
        Me.btnAddExtraInvocie.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddExtraInvocie.Location = New System.Drawing.Point(905, 191)
        Me.btnAddExtraInvocie.Name = "btnAddExtraInvocie"
        Me.btnAddExtraInvocie.Size = New System.Drawing.Size(152, 23)
        Me.btnAddExtraInvocie.TabIndex = 143
        Me.btnAddExtraInvocie.Text = "额外增加关联发票"
        Me.btnAddExtraInvocie.UseVisualStyleBackColor = True
        '
        'txtSum
        '
        Me.txtSum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSum.Location = New System.Drawing.Point(27, 518)
        Me.txtSum.Name = "txtSum"
        Me.txtSum.Size = New System.Drawing.Size(258, 21)
        Me.txtSum.TabIndex = 144
        '
        'frmPay_Invoice
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1083, 558)
        Me.Controls.Add(Me.txtSum)
        Me.Controls.Add(Me.btnAddExtraInvocie)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAutoFill)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtRemark)
        Me.Controls.Add(Me.txtType)
        Me.Controls.Add(Me.lblMoney)
        Me.Controls.Add(Me.txtMoney)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFacility)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCU)
        Me.Controls.Add(Me.lblPayDate)
        Me.Controls.Add(Me.txtPayDay)
        Me.Controls.Add(Me.Label3)
        Me.Name = "frmPay_Invoice"
        Me.Text = "关联客户支付与发票"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.cfgInvoice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblPayDate As System.Windows.Forms.Label
    Friend WithEvents txtPayDay As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCU As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFacility As System.Windows.Forms.TextBox
    Friend WithEvents lblMoney As System.Windows.Forms.Label
    Friend WithEvents txtMoney As System.Windows.Forms.TextBox
    Friend WithEvents txtType As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtRemark As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnAutoFill As System.Windows.Forms.Button
    Friend WithEvents cfgInvoice As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnAddExtraInvocie As System.Windows.Forms.Button
    Friend WithEvents txtSum As System.Windows.Forms.TextBox
End Class
