<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSO_Product_Err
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgvInv = New System.Windows.Forms.DataGridView
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.txtNewVer = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnSelectNew = New System.Windows.Forms.Button
        Me.txtNewItemInfo = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.dgvQuery = New System.Windows.Forms.DataGridView
        Me.btnQuery = New System.Windows.Forms.Button
        Me.txtLotNo = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtPS_ID = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtAc_Book = New System.Windows.Forms.TextBox
        Me.lblAc_Book = New System.Windows.Forms.Label
        CType(Me.dgvInv, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvQuery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvInv
        '
        Me.dgvInv.AllowUserToAddRows = False
        Me.dgvInv.AllowUserToDeleteRows = False
        Me.dgvInv.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvInv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvInv.Location = New System.Drawing.Point(15, 266)
        Me.dgvInv.Name = "dgvInv"
        Me.dgvInv.ReadOnly = True
        Me.dgvInv.RowTemplate.Height = 23
        Me.dgvInv.Size = New System.Drawing.Size(1193, 80)
        Me.dgvInv.TabIndex = 29
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.Location = New System.Drawing.Point(15, 469)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(1197, 63)
        Me.btnUpdate.TabIndex = 28
        Me.btnUpdate.Text = "更新出入库数据"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'txtNewVer
        '
        Me.txtNewVer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtNewVer.Location = New System.Drawing.Point(671, 421)
        Me.txtNewVer.Name = "txtNewVer"
        Me.txtNewVer.Size = New System.Drawing.Size(107, 21)
        Me.txtNewVer.TabIndex = 27
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(633, 425)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 12)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "版本"
        '
        'btnSelectNew
        '
        Me.btnSelectNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectNew.Location = New System.Drawing.Point(793, 420)
        Me.btnSelectNew.Name = "btnSelectNew"
        Me.btnSelectNew.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectNew.TabIndex = 25
        Me.btnSelectNew.Text = "选择"
        Me.btnSelectNew.UseVisualStyleBackColor = True
        '
        'txtNewItemInfo
        '
        Me.txtNewItemInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtNewItemInfo.Location = New System.Drawing.Point(92, 421)
        Me.txtNewItemInfo.Name = "txtNewItemInfo"
        Me.txtNewItemInfo.Size = New System.Drawing.Size(525, 21)
        Me.txtNewItemInfo.TabIndex = 24
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(21, 425)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "新产品信息"
        '
        'dgvQuery
        '
        Me.dgvQuery.AllowUserToAddRows = False
        Me.dgvQuery.AllowUserToDeleteRows = False
        Me.dgvQuery.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvQuery.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvQuery.Location = New System.Drawing.Point(15, 95)
        Me.dgvQuery.Name = "dgvQuery"
        Me.dgvQuery.ReadOnly = True
        Me.dgvQuery.RowTemplate.Height = 23
        Me.dgvQuery.Size = New System.Drawing.Size(1193, 137)
        Me.dgvQuery.TabIndex = 22
        '
        'btnQuery
        '
        Me.btnQuery.Location = New System.Drawing.Point(726, 66)
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(75, 23)
        Me.btnQuery.TabIndex = 21
        Me.btnQuery.Text = "检索"
        Me.btnQuery.UseVisualStyleBackColor = True
        '
        'txtLotNo
        '
        Me.txtLotNo.Location = New System.Drawing.Point(302, 68)
        Me.txtLotNo.Name = "txtLotNo"
        Me.txtLotNo.Size = New System.Drawing.Size(418, 21)
        Me.txtLotNo.TabIndex = 20
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(255, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "批次号"
        '
        'txtPS_ID
        '
        Me.txtPS_ID.Location = New System.Drawing.Point(84, 68)
        Me.txtPS_ID.Name = "txtPS_ID"
        Me.txtPS_ID.Size = New System.Drawing.Size(159, 21)
        Me.txtPS_ID.TabIndex = 18
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 12)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "产品PS_ID"
        '
        'txtAc_Book
        '
        Me.txtAc_Book.Location = New System.Drawing.Point(84, 15)
        Me.txtAc_Book.Name = "txtAc_Book"
        Me.txtAc_Book.Size = New System.Drawing.Size(353, 21)
        Me.txtAc_Book.TabIndex = 31
        '
        'lblAc_Book
        '
        Me.lblAc_Book.AutoSize = True
        Me.lblAc_Book.Location = New System.Drawing.Point(13, 19)
        Me.lblAc_Book.Name = "lblAc_Book"
        Me.lblAc_Book.Size = New System.Drawing.Size(29, 12)
        Me.lblAc_Book.TabIndex = 30
        Me.lblAc_Book.Text = "帐本"
        '
        'frmSO_Product_Err
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1219, 544)
        Me.Controls.Add(Me.txtAc_Book)
        Me.Controls.Add(Me.lblAc_Book)
        Me.Controls.Add(Me.dgvInv)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.txtNewVer)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnSelectNew)
        Me.Controls.Add(Me.txtNewItemInfo)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.dgvQuery)
        Me.Controls.Add(Me.btnQuery)
        Me.Controls.Add(Me.txtLotNo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtPS_ID)
        Me.Controls.Add(Me.Label2)
        Me.Name = "frmSO_Product_Err"
        Me.Text = "驻外办入库产品选择错误更正"
        CType(Me.dgvInv, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvQuery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvInv As System.Windows.Forms.DataGridView
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents txtNewVer As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnSelectNew As System.Windows.Forms.Button
    Friend WithEvents txtNewItemInfo As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dgvQuery As System.Windows.Forms.DataGridView
    Friend WithEvents btnQuery As System.Windows.Forms.Button
    Friend WithEvents txtLotNo As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtPS_ID As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtAc_Book As System.Windows.Forms.TextBox
    Friend WithEvents lblAc_Book As System.Windows.Forms.Label
End Class
