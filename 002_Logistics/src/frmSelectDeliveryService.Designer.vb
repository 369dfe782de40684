<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectDeliveryService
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
        Me.cfgDelivery = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.txtFilter = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cbIncludeLeft = New System.Windows.Forms.CheckBox
        Me.btnQuery = New System.Windows.Forms.Button
        Me.btnNew = New System.Windows.Forms.Button
        Me.btnModify = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip
        Me.btnCopyCreate = New System.Windows.Forms.Button
        CType(Me.cfgDelivery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cfgDelivery
        '
        Me.cfgDelivery.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgDelivery.AllowEditing = False
        Me.cfgDelivery.AllowFiltering = True
        Me.cfgDelivery.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.cfgDelivery.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cfgDelivery.AutoClipboard = True
        Me.cfgDelivery.AutoResize = True
        Me.cfgDelivery.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.cfgDelivery.ExtendLastCol = True
        Me.cfgDelivery.Location = New System.Drawing.Point(12, 33)
        Me.cfgDelivery.Name = "cfgDelivery"
        Me.cfgDelivery.Rows.DefaultSize = 20
        Me.cfgDelivery.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.cfgDelivery.Size = New System.Drawing.Size(1206, 620)
        Me.cfgDelivery.TabIndex = 0
        '
        'txtFilter
        '
        Me.txtFilter.Location = New System.Drawing.Point(71, 6)
        Me.txtFilter.MaxLength = 100
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(393, 21)
        Me.txtFilter.TabIndex = 217
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 218
        Me.Label3.Text = "查询输入"
        '
        'cbIncludeLeft
        '
        Me.cbIncludeLeft.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbIncludeLeft.AutoSize = True
        Me.cbIncludeLeft.Location = New System.Drawing.Point(12, 663)
        Me.cbIncludeLeft.Name = "cbIncludeLeft"
        Me.cbIncludeLeft.Size = New System.Drawing.Size(222, 16)
        Me.cbIncludeLeft.TabIndex = 219
        Me.cbIncludeLeft.Text = "显示货物已离开工厂/更早的物流信息"
        Me.cbIncludeLeft.UseVisualStyleBackColor = True
        '
        'btnQuery
        '
        Me.btnQuery.Location = New System.Drawing.Point(470, 4)
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(75, 23)
        Me.btnQuery.TabIndex = 220
        Me.btnQuery.Text = "查询"
        Me.btnQuery.UseVisualStyleBackColor = True
        '
        'btnNew
        '
        Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNew.Location = New System.Drawing.Point(1062, 4)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(75, 23)
        Me.btnNew.TabIndex = 220
        Me.btnNew.Text = "新建"
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'btnModify
        '
        Me.btnModify.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnModify.Location = New System.Drawing.Point(1143, 4)
        Me.btnModify.Name = "btnModify"
        Me.btnModify.Size = New System.Drawing.Size(75, 23)
        Me.btnModify.TabIndex = 220
        Me.btnModify.Text = "更正"
        Me.btnModify.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(1062, 659)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 220
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(1143, 659)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 220
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnCopyCreate
        '
        Me.btnCopyCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopyCreate.Location = New System.Drawing.Point(904, 4)
        Me.btnCopyCreate.Name = "btnCopyCreate"
        Me.btnCopyCreate.Size = New System.Drawing.Size(152, 23)
        Me.btnCopyCreate.TabIndex = 221
        Me.btnCopyCreate.Text = "新建(复制上一次物流)"
        Me.btnCopyCreate.UseVisualStyleBackColor = True
        '
        'frmSelectDeliveryService
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1230, 694)
        Me.Controls.Add(Me.btnCopyCreate)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnModify)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnQuery)
        Me.Controls.Add(Me.cbIncludeLeft)
        Me.Controls.Add(Me.txtFilter)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cfgDelivery)
        Me.Name = "frmSelectDeliveryService"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "为发货选择物流服务"
        CType(Me.cfgDelivery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cfgDelivery As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbIncludeLeft As System.Windows.Forms.CheckBox
    Friend WithEvents btnQuery As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnModify As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnCopyCreate As System.Windows.Forms.Button
End Class
