<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProductBomEdit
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblBigProduct = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.dgvBOM = New System.Windows.Forms.DataGridView
        Me.txtPartNo = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtAbb = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtVer = New System.Windows.Forms.TextBox
        Me.btnSelectBigProduct = New System.Windows.Forms.Button
        Me.btnAddBom = New System.Windows.Forms.Button
        Me.btnDeleteBom = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        CType(Me.dgvBOM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Location = New System.Drawing.Point(41, 57)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(918, 10)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'lblBigProduct
        '
        Me.lblBigProduct.AutoSize = True
        Me.lblBigProduct.Location = New System.Drawing.Point(39, 39)
        Me.lblBigProduct.Name = "lblBigProduct"
        Me.lblBigProduct.Size = New System.Drawing.Size(77, 12)
        Me.lblBigProduct.TabIndex = 1
        Me.lblBigProduct.Text = "复合产品定义"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(97, 222)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "产品构成"
        '
        'dgvBOM
        '
        Me.dgvBOM.AllowUserToAddRows = False
        Me.dgvBOM.AllowUserToDeleteRows = False
        Me.dgvBOM.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvBOM.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvBOM.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvBOM.Location = New System.Drawing.Point(183, 222)
        Me.dgvBOM.Name = "dgvBOM"
        Me.dgvBOM.RowTemplate.Height = 23
        Me.dgvBOM.Size = New System.Drawing.Size(680, 187)
        Me.dgvBOM.TabIndex = 4
        '
        'txtPartNo
        '
        Me.txtPartNo.Location = New System.Drawing.Point(183, 82)
        Me.txtPartNo.Name = "txtPartNo"
        Me.txtPartNo.ReadOnly = True
        Me.txtPartNo.Size = New System.Drawing.Size(291, 21)
        Me.txtPartNo.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(97, 85)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "客户零件号"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(97, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "公司产品名称"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(183, 109)
        Me.txtName.Name = "txtName"
        Me.txtName.ReadOnly = True
        Me.txtName.Size = New System.Drawing.Size(291, 21)
        Me.txtName.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(97, 139)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 12)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "通称"
        '
        'txtAbb
        '
        Me.txtAbb.Location = New System.Drawing.Point(183, 136)
        Me.txtAbb.Name = "txtAbb"
        Me.txtAbb.ReadOnly = True
        Me.txtAbb.Size = New System.Drawing.Size(291, 21)
        Me.txtAbb.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(97, 166)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 12)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "版本"
        '
        'txtVer
        '
        Me.txtVer.Location = New System.Drawing.Point(183, 163)
        Me.txtVer.Name = "txtVer"
        Me.txtVer.ReadOnly = True
        Me.txtVer.Size = New System.Drawing.Size(291, 21)
        Me.txtVer.TabIndex = 11
        '
        'btnSelectBigProduct
        '
        Me.btnSelectBigProduct.Location = New System.Drawing.Point(497, 80)
        Me.btnSelectBigProduct.Name = "btnSelectBigProduct"
        Me.btnSelectBigProduct.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectBigProduct.TabIndex = 13
        Me.btnSelectBigProduct.Text = "选择"
        Me.btnSelectBigProduct.UseVisualStyleBackColor = True
        '
        'btnAddBom
        '
        Me.btnAddBom.Location = New System.Drawing.Point(183, 415)
        Me.btnAddBom.Name = "btnAddBom"
        Me.btnAddBom.Size = New System.Drawing.Size(101, 23)
        Me.btnAddBom.TabIndex = 14
        Me.btnAddBom.Text = "增加构成品"
        Me.btnAddBom.UseVisualStyleBackColor = True
        '
        'btnDeleteBom
        '
        Me.btnDeleteBom.Location = New System.Drawing.Point(299, 415)
        Me.btnDeleteBom.Name = "btnDeleteBom"
        Me.btnDeleteBom.Size = New System.Drawing.Size(101, 23)
        Me.btnDeleteBom.TabIndex = 15
        Me.btnDeleteBom.Text = "删除构成品"
        Me.btnDeleteBom.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.ImageKey = "Toolbar11.jpg"
        Me.btnCancel.Location = New System.Drawing.Point(896, 527)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 23)
        Me.btnCancel.TabIndex = 119
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.ImageKey = "smallSuccess.gif"
        Me.btnOK.Location = New System.Drawing.Point(782, 527)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(108, 23)
        Me.btnOK.TabIndex = 118
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Location = New System.Drawing.Point(41, 501)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(918, 10)
        Me.GroupBox2.TabIndex = 120
        Me.GroupBox2.TabStop = False
        '
        'frmProductBomEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(1008, 562)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnDeleteBom)
        Me.Controls.Add(Me.btnAddBom)
        Me.Controls.Add(Me.btnSelectBigProduct)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtVer)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtAbb)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtPartNo)
        Me.Controls.Add(Me.dgvBOM)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblBigProduct)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmProductBomEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "产品简单装配定义"
        CType(Me.dgvBOM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblBigProduct As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgvBOM As System.Windows.Forms.DataGridView
    Friend WithEvents txtPartNo As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtAbb As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtVer As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectBigProduct As System.Windows.Forms.Button
    Friend WithEvents btnAddBom As System.Windows.Forms.Button
    Friend WithEvents btnDeleteBom As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
End Class
