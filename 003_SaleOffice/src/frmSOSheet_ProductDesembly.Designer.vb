<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSOSheet_ProductDesembly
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
        Me.lblRno = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblBccNo = New System.Windows.Forms.Label()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.lblEntity = New System.Windows.Forms.Label()
        Me.txtEntity = New System.Windows.Forms.TextBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnFillNo = New System.Windows.Forms.Button()
        Me.fg = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.txtRemark = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnEntity = New System.Windows.Forms.Button()
        Me.txtRecord = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cboLot = New System.Windows.Forms.ComboBox()
        Me.btnCalItems = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtQty = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnSelectCombined = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtNewProduct = New System.Windows.Forms.TextBox()
        Me.lblSum = New System.Windows.Forms.Label()
        CType(Me.fg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblRno
        '
        Me.lblRno.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRno.AutoSize = True
        Me.lblRno.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblRno.Location = New System.Drawing.Point(799, 58)
        Me.lblRno.Name = "lblRno"
        Me.lblRno.Size = New System.Drawing.Size(47, 12)
        Me.lblRno.TabIndex = 122
        Me.lblRno.Text = "单据No."
        Me.lblRno.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label1.Location = New System.Drawing.Point(3, 58)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 108
        Me.Label1.Text = "日期"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBccNo
        '
        Me.lblBccNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBccNo.AutoSize = True
        Me.lblBccNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBccNo.Location = New System.Drawing.Point(786, 1)
        Me.lblBccNo.Name = "lblBccNo"
        Me.lblBccNo.Size = New System.Drawing.Size(0, 37)
        Me.lblBccNo.TabIndex = 126
        Me.lblBccNo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblBccNo.Visible = False
        '
        'dtpDate
        '
        Me.dtpDate.CustomFormat = "yyyy'年'MM'月'dd'日"
        Me.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDate.Location = New System.Drawing.Point(37, 55)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(128, 21)
        Me.dtpDate.TabIndex = 109
        '
        'lblEntity
        '
        Me.lblEntity.AutoSize = True
        Me.lblEntity.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblEntity.Location = New System.Drawing.Point(199, 58)
        Me.lblEntity.Name = "lblEntity"
        Me.lblEntity.Size = New System.Drawing.Size(29, 12)
        Me.lblEntity.TabIndex = 114
        Me.lblEntity.Text = "客户"
        Me.lblEntity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtEntity
        '
        Me.txtEntity.BackColor = System.Drawing.SystemColors.Window
        Me.txtEntity.Location = New System.Drawing.Point(247, 55)
        Me.txtEntity.Name = "txtEntity"
        Me.txtEntity.ReadOnly = True
        Me.txtEntity.Size = New System.Drawing.Size(231, 21)
        Me.txtEntity.TabIndex = 115
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.Black
        Me.lblTitle.Location = New System.Drawing.Point(8, 10)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(1008, 34)
        Me.lblTitle.TabIndex = 125
        Me.lblTitle.Text = "科目"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.ImageKey = "Toolbar11.jpg"
        Me.btnCancel.Location = New System.Drawing.Point(918, 534)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 23)
        Me.btnCancel.TabIndex = 127
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.ImageKey = "smallSuccess.gif"
        Me.btnOK.Location = New System.Drawing.Point(804, 534)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(108, 23)
        Me.btnOK.TabIndex = 126
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnFillNo
        '
        Me.btnFillNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFillNo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFillNo.ImageKey = "smallSuccess.gif"
        Me.btnFillNo.Location = New System.Drawing.Point(1002, 54)
        Me.btnFillNo.Name = "btnFillNo"
        Me.btnFillNo.Size = New System.Drawing.Size(21, 23)
        Me.btnFillNo.TabIndex = 119
        Me.btnFillNo.UseVisualStyleBackColor = True
        '
        'fg
        '
        Me.fg.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fg.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fg.AutoClipboard = True
        Me.fg.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.fg.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fg.ExtendLastCol = True
        Me.fg.Location = New System.Drawing.Point(0, 164)
        Me.fg.Name = "fg"
        Me.fg.Rows.DefaultSize = 20
        Me.fg.Size = New System.Drawing.Size(1025, 328)
        Me.fg.TabIndex = 156
        '
        'txtRemark
        '
        Me.txtRemark.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRemark.Location = New System.Drawing.Point(53, 498)
        Me.txtRemark.MaxLength = 500
        Me.txtRemark.Name = "txtRemark"
        Me.txtRemark.Size = New System.Drawing.Size(960, 21)
        Me.txtRemark.TabIndex = 105
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 501)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 12)
        Me.Label3.TabIndex = 148
        Me.Label3.Text = "备注"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnEntity
        '
        Me.btnEntity.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.btnEntity.Location = New System.Drawing.Point(482, 55)
        Me.btnEntity.Name = "btnEntity"
        Me.btnEntity.Size = New System.Drawing.Size(45, 21)
        Me.btnEntity.TabIndex = 113
        Me.btnEntity.Text = "选择"
        Me.btnEntity.UseVisualStyleBackColor = True
        '
        'txtRecord
        '
        Me.txtRecord.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRecord.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtRecord.ForeColor = System.Drawing.Color.Red
        Me.txtRecord.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtRecord.Location = New System.Drawing.Point(851, 55)
        Me.txtRecord.MaxLength = 50
        Me.txtRecord.Name = "txtRecord"
        Me.txtRecord.Size = New System.Drawing.Size(150, 21)
        Me.txtRecord.TabIndex = 123
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.cboLot)
        Me.Panel1.Controls.Add(Me.btnCalItems)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.txtQty)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.btnSelectCombined)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtNewProduct)
        Me.Panel1.Controls.Add(Me.btnFillNo)
        Me.Panel1.Controls.Add(Me.fg)
        Me.Panel1.Controls.Add(Me.txtRemark)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.btnEntity)
        Me.Panel1.Controls.Add(Me.txtRecord)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.lblBccNo)
        Me.Panel1.Controls.Add(Me.dtpDate)
        Me.Panel1.Controls.Add(Me.lblEntity)
        Me.Panel1.Controls.Add(Me.lblRno)
        Me.Panel1.Controls.Add(Me.txtEntity)
        Me.Panel1.Controls.Add(Me.lblTitle)
        Me.Panel1.Location = New System.Drawing.Point(1, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1028, 522)
        Me.Panel1.TabIndex = 125
        '
        'cboLot
        '
        Me.cboLot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLot.FormattingEnabled = True
        Me.cboLot.Location = New System.Drawing.Point(406, 126)
        Me.cboLot.Name = "cboLot"
        Me.cboLot.Size = New System.Drawing.Size(213, 20)
        Me.cboLot.TabIndex = 168
        '
        'btnCalItems
        '
        Me.btnCalItems.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCalItems.ImageKey = "smallSuccess.gif"
        Me.btnCalItems.Location = New System.Drawing.Point(819, 125)
        Me.btnCalItems.Name = "btnCalItems"
        Me.btnCalItems.Size = New System.Drawing.Size(108, 23)
        Me.btnCalItems.TabIndex = 165
        Me.btnCalItems.Text = "计算分解物料"
        Me.btnCalItems.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label5.Location = New System.Drawing.Point(646, 130)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 163
        Me.Label5.Text = "分解数量"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtQty
        '
        Me.txtQty.BackColor = System.Drawing.SystemColors.Window
        Me.txtQty.Location = New System.Drawing.Point(705, 127)
        Me.txtQty.Name = "txtQty"
        Me.txtQty.Size = New System.Drawing.Size(108, 21)
        Me.txtQty.TabIndex = 164
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label4.Location = New System.Drawing.Point(371, 131)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 12)
        Me.Label4.TabIndex = 160
        Me.Label4.Text = "批次"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSelectCombined
        '
        Me.btnSelectCombined.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.btnSelectCombined.Location = New System.Drawing.Point(283, 127)
        Me.btnSelectCombined.Name = "btnSelectCombined"
        Me.btnSelectCombined.Size = New System.Drawing.Size(45, 21)
        Me.btnSelectCombined.TabIndex = 157
        Me.btnSelectCombined.Text = "选择"
        Me.btnSelectCombined.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label2.Location = New System.Drawing.Point(3, 130)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 158
        Me.Label2.Text = "分解产品"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNewProduct
        '
        Me.txtNewProduct.BackColor = System.Drawing.SystemColors.Window
        Me.txtNewProduct.Location = New System.Drawing.Point(62, 127)
        Me.txtNewProduct.Name = "txtNewProduct"
        Me.txtNewProduct.ReadOnly = True
        Me.txtNewProduct.Size = New System.Drawing.Size(215, 21)
        Me.txtNewProduct.TabIndex = 159
        '
        'lblSum
        '
        Me.lblSum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSum.AutoSize = True
        Me.lblSum.Location = New System.Drawing.Point(7, 539)
        Me.lblSum.Name = "lblSum"
        Me.lblSum.Size = New System.Drawing.Size(29, 12)
        Me.lblSum.TabIndex = 129
        Me.lblSum.Text = "合计"
        '
        'frmSOSheet_ProductDesembly
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1030, 562)
        Me.Controls.Add(Me.lblSum)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmSOSheet_ProductDesembly"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "产品分解"
        CType(Me.fg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblRno As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblBccNo As System.Windows.Forms.Label
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblEntity As System.Windows.Forms.Label
    Friend WithEvents txtEntity As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnFillNo As System.Windows.Forms.Button
    Friend WithEvents fg As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents txtRemark As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnEntity As System.Windows.Forms.Button
    Friend WithEvents txtRecord As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnSelectCombined As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNewProduct As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtQty As System.Windows.Forms.TextBox
    Friend WithEvents btnCalItems As System.Windows.Forms.Button
    Friend WithEvents cboLot As System.Windows.Forms.ComboBox
    Friend WithEvents lblSum As System.Windows.Forms.Label
End Class
