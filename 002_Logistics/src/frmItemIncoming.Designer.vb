<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmItemIncoming
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblItem = New System.Windows.Forms.Label()
        Me.txtItem = New System.Windows.Forms.TextBox()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.cbVersion = New System.Windows.Forms.ComboBox()
        Me.lblSupplier = New System.Windows.Forms.Label()
        Me.txtSupplier = New System.Windows.Forms.TextBox()
        Me.lblLotNo = New System.Windows.Forms.Label()
        Me.txtLotNo = New System.Windows.Forms.TextBox()
        Me.lblQty = New System.Windows.Forms.Label()
        Me.txtQty = New System.Windows.Forms.TextBox()
        Me.lblUnit = New System.Windows.Forms.Label()
        Me.txtUnit = New System.Windows.Forms.TextBox()
        Me.lblPackageQty = New System.Windows.Forms.Label()
        Me.txtPackageQty = New System.Windows.Forms.TextBox()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.lblItemName = New System.Windows.Forms.Label()
        Me.lblSupplierName = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblItem
        '
        Me.lblItem.AutoSize = True
        Me.lblItem.Location = New System.Drawing.Point(15, 19)
        Me.lblItem.Name = "lblItem"
        Me.lblItem.TabIndex = 0
        Me.lblItem.Text = "Item_ID："
        '
        'txtItem
        '
        Me.txtItem.Location = New System.Drawing.Point(100, 15)
        Me.txtItem.Name = "txtItem"
        Me.txtItem.Size = New System.Drawing.Size(150, 21)
        Me.txtItem.TabIndex = 1
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(15, 49)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.TabIndex = 2
        Me.lblVersion.Text = "版本："
        '
        'cbVersion
        '
        Me.cbVersion.Location = New System.Drawing.Point(100, 45)
        Me.cbVersion.Name = "cbVersion"
        Me.cbVersion.Size = New System.Drawing.Size(150, 21)
        Me.cbVersion.TabIndex = 3
        Me.cbVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblSupplier
        '
        Me.lblSupplier.AutoSize = True
        Me.lblSupplier.Location = New System.Drawing.Point(15, 79)
        Me.lblSupplier.Name = "lblSupplier"
        Me.lblSupplier.TabIndex = 4
        Me.lblSupplier.Text = "供应商ID："
        '
        'txtSupplier
        '
        Me.txtSupplier.Location = New System.Drawing.Point(100, 75)
        Me.txtSupplier.Name = "txtSupplier"
        Me.txtSupplier.Size = New System.Drawing.Size(150, 21)
        Me.txtSupplier.TabIndex = 5
        '
        'lblLotNo
        '
        Me.lblLotNo.AutoSize = True
        Me.lblLotNo.Location = New System.Drawing.Point(15, 109)
        Me.lblLotNo.Name = "lblLotNo"
        Me.lblLotNo.TabIndex = 6
        Me.lblLotNo.Text = "批号："
        '
        'txtLotNo
        '
        Me.txtLotNo.Location = New System.Drawing.Point(100, 105)
        Me.txtLotNo.Name = "txtLotNo"
        Me.txtLotNo.Size = New System.Drawing.Size(150, 21)
        Me.txtLotNo.TabIndex = 7
        '
        'lblQty
        '
        Me.lblQty.AutoSize = True
        Me.lblQty.Location = New System.Drawing.Point(15, 139)
        Me.lblQty.Name = "lblQty"
        Me.lblQty.TabIndex = 8
        Me.lblQty.Text = "数量："
        '
        'txtQty
        '
        Me.txtQty.Location = New System.Drawing.Point(100, 135)
        Me.txtQty.Name = "txtQty"
        Me.txtQty.Size = New System.Drawing.Size(150, 21)
        Me.txtQty.TabIndex = 9
        '
        'lblUnit
        '
        Me.lblUnit.AutoSize = True
        Me.lblUnit.Location = New System.Drawing.Point(15, 169)
        Me.lblUnit.Name = "lblUnit"
        Me.lblUnit.TabIndex = 10
        Me.lblUnit.Text = "单位："
        '
        'txtUnit
        '
        Me.txtUnit.Location = New System.Drawing.Point(100, 165)
        Me.txtUnit.Name = "txtUnit"
        Me.txtUnit.Size = New System.Drawing.Size(150, 21)
        Me.txtUnit.TabIndex = 11
        '
        'lblPackageQty
        '
        Me.lblPackageQty.AutoSize = True
        Me.lblPackageQty.Location = New System.Drawing.Point(15, 199)
        Me.lblPackageQty.Name = "lblPackageQty"
        Me.lblPackageQty.TabIndex = 12
        Me.lblPackageQty.Text = "件数："
        '
        'txtPackageQty
        '
        Me.txtPackageQty.Location = New System.Drawing.Point(100, 195)
        Me.txtPackageQty.Name = "txtPackageQty"
        Me.txtPackageQty.Size = New System.Drawing.Size(150, 21)
        Me.txtPackageQty.TabIndex = 13
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.Location = New System.Drawing.Point(15, 229)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.TabIndex = 14
        Me.lblDate.Text = "日期："
        '
        'dtpDate
        '
        Me.dtpDate.Location = New System.Drawing.Point(100, 225)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(150, 21)
        Me.dtpDate.TabIndex = 15
        '
        'lblItemName
        '
        Me.lblItemName.AutoSize = True
        Me.lblItemName.Location = New System.Drawing.Point(260, 19)
        Me.lblItemName.Name = "lblItemName"
        Me.lblItemName.Text = ""
        '
        'lblSupplierName
        '
        Me.lblSupplierName.AutoSize = True
        Me.lblSupplierName.Location = New System.Drawing.Point(260, 79)
        Me.lblSupplierName.Name = "lblSupplierName"
        Me.lblSupplierName.Text = ""
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(260, 265)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 28)
        Me.btnOk.Text = "确定"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(360, 265)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 28)
        Me.btnCancel.Text = "取消"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'frmItemIncoming
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(480, 305)
        Me.Controls.Add(Me.lblItem)
        Me.Controls.Add(Me.txtItem)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.cbVersion)
        Me.Controls.Add(Me.lblSupplier)
        Me.Controls.Add(Me.txtSupplier)
        Me.Controls.Add(Me.lblLotNo)
        Me.Controls.Add(Me.txtLotNo)
        Me.Controls.Add(Me.lblQty)
        Me.Controls.Add(Me.txtQty)
        Me.Controls.Add(Me.lblUnit)
        Me.Controls.Add(Me.txtUnit)
        Me.Controls.Add(Me.lblPackageQty)
        Me.Controls.Add(Me.txtPackageQty)
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.dtpDate)
        Me.Controls.Add(Me.lblItemName)
        Me.Controls.Add(Me.lblSupplierName)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmItemIncoming"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "登记来料"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblItem As System.Windows.Forms.Label
    Friend WithEvents txtItem As System.Windows.Forms.TextBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents cbVersion As System.Windows.Forms.ComboBox
    Friend WithEvents lblSupplier As System.Windows.Forms.Label
    Friend WithEvents txtSupplier As System.Windows.Forms.TextBox
    Friend WithEvents lblLotNo As System.Windows.Forms.Label
    Friend WithEvents txtLotNo As System.Windows.Forms.TextBox
    Friend WithEvents lblQty As System.Windows.Forms.Label
    Friend WithEvents txtQty As System.Windows.Forms.TextBox
    Friend WithEvents lblUnit As System.Windows.Forms.Label
    Friend WithEvents txtUnit As System.Windows.Forms.TextBox
    Friend WithEvents lblPackageQty As System.Windows.Forms.Label
    Friend WithEvents txtPackageQty As System.Windows.Forms.TextBox
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblItemName As System.Windows.Forms.Label
    Friend WithEvents lblSupplierName As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
