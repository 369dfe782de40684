<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogis_Sheet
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
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtContractNo = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cboFeeMethod = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtFee = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtDCNo = New System.Windows.Forms.TextBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.dgvLogis_Detail = New System.Windows.Forms.DataGridView()
        Me.txtCF = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtLogisCompany = New System.Windows.Forms.TextBox()
        Me.txtDT = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDeliveryDate = New System.Windows.Forms.TextBox()
        Me.txtTrackNo = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        CType(Me.dgvLogis_Detail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(26, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "发货日期"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(727, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "合同/运单编号"
        '
        'txtContractNo
        '
        Me.txtContractNo.Location = New System.Drawing.Point(811, 41)
        Me.txtContractNo.Name = "txtContractNo"
        Me.txtContractNo.ReadOnly = True
        Me.txtContractNo.Size = New System.Drawing.Size(232, 21)
        Me.txtContractNo.TabIndex = 9
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(26, 98)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(53, 12)
        Me.Label14.TabIndex = 170
        Me.Label14.Text = "物流公司"
        '
        'cboFeeMethod
        '
        Me.cboFeeMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFeeMethod.FormattingEnabled = True
        Me.cboFeeMethod.Items.AddRange(New Object() {"我方付费", "客户付费"})
        Me.cboFeeMethod.Location = New System.Drawing.Point(469, 401)
        Me.cboFeeMethod.Name = "cboFeeMethod"
        Me.cboFeeMethod.Size = New System.Drawing.Size(232, 20)
        Me.cboFeeMethod.TabIndex = 172
        '
        'Label20
        '
        Me.Label20.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(727, 405)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(77, 12)
        Me.Label20.TabIndex = 175
        Me.Label20.Text = "物流费用合计"
        '
        'txtFee
        '
        Me.txtFee.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFee.Location = New System.Drawing.Point(811, 401)
        Me.txtFee.MaxLength = 100
        Me.txtFee.Name = "txtFee"
        Me.txtFee.Size = New System.Drawing.Size(232, 21)
        Me.txtFee.TabIndex = 173
        Me.txtFee.Text = "0"
        Me.txtFee.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(384, 405)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(65, 12)
        Me.Label19.TabIndex = 174
        Me.Label19.Text = "运费付费方"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(727, 72)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 12)
        Me.Label8.TabIndex = 177
        Me.Label8.Text = "物流追踪号"
        '
        'txtDCNo
        '
        Me.txtDCNo.Location = New System.Drawing.Point(811, 68)
        Me.txtDCNo.MaxLength = 100
        Me.txtDCNo.Name = "txtDCNo"
        Me.txtDCNo.ReadOnly = True
        Me.txtDCNo.Size = New System.Drawing.Size(232, 21)
        Me.txtDCNo.TabIndex = 176
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(887, 468)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 208
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(968, 468)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 209
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label9.Font = New System.Drawing.Font("宋体", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label9.Location = New System.Drawing.Point(370, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(314, 43)
        Me.Label9.TabIndex = 211
        Me.Label9.Text = "物流结算单据"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.dgvLogis_Detail)
        Me.Panel1.Location = New System.Drawing.Point(29, 121)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1014, 263)
        Me.Panel1.TabIndex = 212
        '
        'dgvLogis_Detail
        '
        Me.dgvLogis_Detail.AllowUserToDeleteRows = False
        Me.dgvLogis_Detail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvLogis_Detail.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvLogis_Detail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLogis_Detail.Location = New System.Drawing.Point(0, 0)
        Me.dgvLogis_Detail.Name = "dgvLogis_Detail"
        Me.dgvLogis_Detail.RowTemplate.Height = 23
        Me.dgvLogis_Detail.Size = New System.Drawing.Size(1014, 263)
        Me.dgvLogis_Detail.TabIndex = 0
        '
        'txtCF
        '
        Me.txtCF.Location = New System.Drawing.Point(104, 69)
        Me.txtCF.Name = "txtCF"
        Me.txtCF.ReadOnly = True
        Me.txtCF.Size = New System.Drawing.Size(232, 21)
        Me.txtCF.TabIndex = 214
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(27, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 213
        Me.Label2.Text = "客户工厂"
        '
        'txtLogisCompany
        '
        Me.txtLogisCompany.Location = New System.Drawing.Point(104, 95)
        Me.txtLogisCompany.Name = "txtLogisCompany"
        Me.txtLogisCompany.ReadOnly = True
        Me.txtLogisCompany.Size = New System.Drawing.Size(232, 21)
        Me.txtLogisCompany.TabIndex = 214
        '
        'txtDT
        '
        Me.txtDT.Location = New System.Drawing.Point(811, 95)
        Me.txtDT.MaxLength = 100
        Me.txtDT.Name = "txtDT"
        Me.txtDT.ReadOnly = True
        Me.txtDT.Size = New System.Drawing.Size(232, 21)
        Me.txtDT.TabIndex = 176
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(727, 99)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 177
        Me.Label3.Text = "运输方式"
        '
        'txtDeliveryDate
        '
        Me.txtDeliveryDate.Location = New System.Drawing.Point(104, 45)
        Me.txtDeliveryDate.Name = "txtDeliveryDate"
        Me.txtDeliveryDate.ReadOnly = True
        Me.txtDeliveryDate.Size = New System.Drawing.Size(232, 21)
        Me.txtDeliveryDate.TabIndex = 214
        '
        'txtTrackNo
        '
        Me.txtTrackNo.Location = New System.Drawing.Point(104, 18)
        Me.txtTrackNo.MaxLength = 100
        Me.txtTrackNo.Name = "txtTrackNo"
        Me.txtTrackNo.ReadOnly = True
        Me.txtTrackNo.Size = New System.Drawing.Size(232, 21)
        Me.txtTrackNo.TabIndex = 176
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(27, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 177
        Me.Label5.Text = "内部追踪号"
        '
        'frmLogis_Sheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(1067, 503)
        Me.Controls.Add(Me.txtLogisCompany)
        Me.Controls.Add(Me.txtDeliveryDate)
        Me.Controls.Add(Me.txtCF)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtContractNo)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtDT)
        Me.Controls.Add(Me.txtTrackNo)
        Me.Controls.Add(Me.txtDCNo)
        Me.Controls.Add(Me.cboFeeMethod)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.txtFee)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogis_Sheet"
        Me.Text = "物流单据"
        Me.Panel1.ResumeLayout(False)
        CType(Me.dgvLogis_Detail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtContractNo As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cboFeeMethod As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtFee As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtDCNo As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents dgvLogis_Detail As System.Windows.Forms.DataGridView
    Friend WithEvents txtCF As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtLogisCompany As System.Windows.Forms.TextBox
    Friend WithEvents txtDT As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDeliveryDate As System.Windows.Forms.TextBox
    Friend WithEvents txtTrackNo As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
