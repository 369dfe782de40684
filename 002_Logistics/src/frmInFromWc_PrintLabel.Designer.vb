<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInFromWc_PrintLabel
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
    '不要使用代码编辑器零件这样做。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.C1SplitContainer1 = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.C1SplitterPanel1 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.txtQty = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtLotDate = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtLotNO = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnGenerateSMLI = New C1.Win.C1Input.C1Button()
        Me.SelectLotID = New C1.Win.C1Input.C1Button()
        Me.btnSelectItem = New C1.Win.C1Input.C1Button()
        Me.btnSelectWC = New C1.Win.C1Input.C1Button()
        Me.txtWC = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtItemSpec = New System.Windows.Forms.TextBox()
        Me.txtDrawNo = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtVer = New System.Windows.Forms.TextBox()
        Me.txtItem_Name = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtItem_ID = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtIV_ID = New System.Windows.Forms.TextBox()
        Me.C1SplitterPanel2 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.UcPrintSmliLabel1 = New Logistics.ucPrintSmliLabel()
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitContainer1.SuspendLayout()
        Me.C1SplitterPanel1.SuspendLayout()
        Me.C1SplitterPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1SplitContainer1
        '
        Me.C1SplitContainer1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.C1SplitContainer1.CollapsingCueColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.C1SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1SplitContainer1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.C1SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.C1SplitContainer1.Name = "C1SplitContainer1"
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel1)
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel2)
        Me.C1SplitContainer1.Size = New System.Drawing.Size(825, 693)
        Me.C1SplitContainer1.TabIndex = 0
        '
        'C1SplitterPanel1
        '
        Me.C1SplitterPanel1.Controls.Add(Me.txtQty)
        Me.C1SplitterPanel1.Controls.Add(Me.Label9)
        Me.C1SplitterPanel1.Controls.Add(Me.txtLotDate)
        Me.C1SplitterPanel1.Controls.Add(Me.Label8)
        Me.C1SplitterPanel1.Controls.Add(Me.txtLotNO)
        Me.C1SplitterPanel1.Controls.Add(Me.Label7)
        Me.C1SplitterPanel1.Controls.Add(Me.btnGenerateSMLI)
        Me.C1SplitterPanel1.Controls.Add(Me.SelectLotID)
        Me.C1SplitterPanel1.Controls.Add(Me.btnSelectItem)
        Me.C1SplitterPanel1.Controls.Add(Me.btnSelectWC)
        Me.C1SplitterPanel1.Controls.Add(Me.txtWC)
        Me.C1SplitterPanel1.Controls.Add(Me.Label2)
        Me.C1SplitterPanel1.Controls.Add(Me.Label1)
        Me.C1SplitterPanel1.Controls.Add(Me.Label5)
        Me.C1SplitterPanel1.Controls.Add(Me.txtItemSpec)
        Me.C1SplitterPanel1.Controls.Add(Me.txtDrawNo)
        Me.C1SplitterPanel1.Controls.Add(Me.Label6)
        Me.C1SplitterPanel1.Controls.Add(Me.Label4)
        Me.C1SplitterPanel1.Controls.Add(Me.txtVer)
        Me.C1SplitterPanel1.Controls.Add(Me.txtItem_Name)
        Me.C1SplitterPanel1.Controls.Add(Me.Label15)
        Me.C1SplitterPanel1.Controls.Add(Me.txtItem_ID)
        Me.C1SplitterPanel1.Controls.Add(Me.Label3)
        Me.C1SplitterPanel1.Controls.Add(Me.txtIV_ID)
        Me.C1SplitterPanel1.Height = 478
        Me.C1SplitterPanel1.Location = New System.Drawing.Point(0, 21)
        Me.C1SplitterPanel1.Name = "C1SplitterPanel1"
        Me.C1SplitterPanel1.Size = New System.Drawing.Size(825, 457)
        Me.C1SplitterPanel1.SizeRatio = 69.436R
        Me.C1SplitterPanel1.TabIndex = 0
        Me.C1SplitterPanel1.Text = "生产线退回 物料及批次"
        '
        'txtQty
        '
        Me.txtQty.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtQty.Location = New System.Drawing.Point(128, 327)
        Me.txtQty.Name = "txtQty"
        Me.txtQty.Size = New System.Drawing.Size(336, 21)
        Me.txtQty.TabIndex = 152
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(57, 330)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 12)
        Me.Label9.TabIndex = 151
        Me.Label9.Text = "返回数量"
        '
        'txtLotDate
        '
        Me.txtLotDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLotDate.Location = New System.Drawing.Point(128, 281)
        Me.txtLotDate.Name = "txtLotDate"
        Me.txtLotDate.ReadOnly = True
        Me.txtLotDate.Size = New System.Drawing.Size(336, 21)
        Me.txtLotDate.TabIndex = 150
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(57, 284)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 12)
        Me.Label8.TabIndex = 149
        Me.Label8.Text = "批次日期"
        '
        'txtLotNO
        '
        Me.txtLotNO.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLotNO.Location = New System.Drawing.Point(128, 254)
        Me.txtLotNO.Name = "txtLotNO"
        Me.txtLotNO.ReadOnly = True
        Me.txtLotNO.Size = New System.Drawing.Size(336, 21)
        Me.txtLotNO.TabIndex = 148
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(57, 257)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 12)
        Me.Label7.TabIndex = 147
        Me.Label7.Text = "批次号"
        '
        'btnGenerateSMLI
        '
        Me.btnGenerateSMLI.Location = New System.Drawing.Point(128, 369)
        Me.btnGenerateSMLI.Name = "btnGenerateSMLI"
        Me.btnGenerateSMLI.Size = New System.Drawing.Size(479, 33)
        Me.btnGenerateSMLI.TabIndex = 146
        Me.btnGenerateSMLI.Text = "生成包装标识"
        Me.btnGenerateSMLI.UseVisualStyleBackColor = True
        '
        'SelectLotID
        '
        Me.SelectLotID.Location = New System.Drawing.Point(496, 254)
        Me.SelectLotID.Name = "SelectLotID"
        Me.SelectLotID.Size = New System.Drawing.Size(111, 48)
        Me.SelectLotID.TabIndex = 146
        Me.SelectLotID.Text = "选择批次"
        Me.SelectLotID.UseVisualStyleBackColor = True
        '
        'btnSelectItem
        '
        Me.btnSelectItem.Location = New System.Drawing.Point(496, 93)
        Me.btnSelectItem.Name = "btnSelectItem"
        Me.btnSelectItem.Size = New System.Drawing.Size(111, 129)
        Me.btnSelectItem.TabIndex = 146
        Me.btnSelectItem.Text = "选择物料"
        Me.btnSelectItem.UseVisualStyleBackColor = True
        '
        'btnSelectWC
        '
        Me.btnSelectWC.Location = New System.Drawing.Point(496, 24)
        Me.btnSelectWC.Name = "btnSelectWC"
        Me.btnSelectWC.Size = New System.Drawing.Size(111, 37)
        Me.btnSelectWC.TabIndex = 146
        Me.btnSelectWC.Text = "选择生产线"
        Me.btnSelectWC.UseVisualStyleBackColor = True
        '
        'txtWC
        '
        Me.txtWC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWC.Location = New System.Drawing.Point(128, 34)
        Me.txtWC.Name = "txtWC"
        Me.txtWC.ReadOnly = True
        Me.txtWC.Size = New System.Drawing.Size(336, 21)
        Me.txtWC.TabIndex = 139
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(57, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 138
        Me.Label2.Text = "生产线"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(57, 96)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 12)
        Me.Label1.TabIndex = 134
        Me.Label1.Text = "Item_ID"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(57, 177)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 12)
        Me.Label5.TabIndex = 140
        Me.Label5.Text = "规格"
        '
        'txtItemSpec
        '
        Me.txtItemSpec.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtItemSpec.Location = New System.Drawing.Point(128, 174)
        Me.txtItemSpec.Name = "txtItemSpec"
        Me.txtItemSpec.ReadOnly = True
        Me.txtItemSpec.Size = New System.Drawing.Size(336, 21)
        Me.txtItemSpec.TabIndex = 141
        '
        'txtDrawNo
        '
        Me.txtDrawNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDrawNo.Location = New System.Drawing.Point(128, 147)
        Me.txtDrawNo.Name = "txtDrawNo"
        Me.txtDrawNo.ReadOnly = True
        Me.txtDrawNo.Size = New System.Drawing.Size(336, 21)
        Me.txtDrawNo.TabIndex = 139
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(57, 204)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(29, 12)
        Me.Label6.TabIndex = 142
        Me.Label6.Text = "版本"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(57, 150)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 12)
        Me.Label4.TabIndex = 138
        Me.Label4.Text = "图号"
        '
        'txtVer
        '
        Me.txtVer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtVer.Location = New System.Drawing.Point(128, 201)
        Me.txtVer.Name = "txtVer"
        Me.txtVer.ReadOnly = True
        Me.txtVer.Size = New System.Drawing.Size(336, 21)
        Me.txtVer.TabIndex = 143
        '
        'txtItem_Name
        '
        Me.txtItem_Name.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtItem_Name.Location = New System.Drawing.Point(128, 120)
        Me.txtItem_Name.Name = "txtItem_Name"
        Me.txtItem_Name.ReadOnly = True
        Me.txtItem_Name.Size = New System.Drawing.Size(336, 21)
        Me.txtItem_Name.TabIndex = 137
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(196, 96)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(35, 12)
        Me.Label15.TabIndex = 144
        Me.Label15.Text = "IV_ID"
        '
        'txtItem_ID
        '
        Me.txtItem_ID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtItem_ID.Location = New System.Drawing.Point(128, 93)
        Me.txtItem_ID.Name = "txtItem_ID"
        Me.txtItem_ID.ReadOnly = True
        Me.txtItem_ID.Size = New System.Drawing.Size(47, 21)
        Me.txtItem_ID.TabIndex = 135
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(57, 123)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 12)
        Me.Label3.TabIndex = 136
        Me.Label3.Text = "名称"
        '
        'txtIV_ID
        '
        Me.txtIV_ID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIV_ID.Location = New System.Drawing.Point(255, 93)
        Me.txtIV_ID.Name = "txtIV_ID"
        Me.txtIV_ID.ReadOnly = True
        Me.txtIV_ID.Size = New System.Drawing.Size(47, 21)
        Me.txtIV_ID.TabIndex = 145
        '
        'C1SplitterPanel2
        '
        Me.C1SplitterPanel2.Controls.Add(Me.UcPrintSmliLabel1)
        Me.C1SplitterPanel2.Height = 211
        Me.C1SplitterPanel2.Location = New System.Drawing.Point(0, 503)
        Me.C1SplitterPanel2.Name = "C1SplitterPanel2"
        Me.C1SplitterPanel2.Size = New System.Drawing.Size(825, 190)
        Me.C1SplitterPanel2.TabIndex = 1
        Me.C1SplitterPanel2.Text = "包装标识"
        '
        'UcPrintSmliLabel1
        '
        Me.UcPrintSmliLabel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcPrintSmliLabel1.IV = Nothing
        Me.UcPrintSmliLabel1.LabelQty = New Decimal(New Integer() {0, 0, 0, 0})
        Me.UcPrintSmliLabel1.Location = New System.Drawing.Point(0, 0)
        Me.UcPrintSmliLabel1.Lot = Nothing
        Me.UcPrintSmliLabel1.Name = "UcPrintSmliLabel1"
        Me.UcPrintSmliLabel1.Size = New System.Drawing.Size(825, 190)
        Me.UcPrintSmliLabel1.TabIndex = 0
        '
        'frmInFromWc_PrintLabel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(825, 693)
        Me.Controls.Add(Me.C1SplitContainer1)
        Me.Name = "frmInFromWc_PrintLabel"
        Me.Text = "生产线退回 - 物料标签打印"
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitContainer1.ResumeLayout(False)
        Me.C1SplitterPanel1.ResumeLayout(False)
        Me.C1SplitterPanel1.PerformLayout()
        Me.C1SplitterPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1SplitContainer1 As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents C1SplitterPanel1 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents C1SplitterPanel2 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtItemSpec As System.Windows.Forms.TextBox
    Friend WithEvents txtDrawNo As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtVer As System.Windows.Forms.TextBox
    Friend WithEvents txtItem_Name As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtItem_ID As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtIV_ID As System.Windows.Forms.TextBox
    Friend WithEvents txtWC As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnSelectWC As C1.Win.C1Input.C1Button
    Friend WithEvents btnSelectItem As C1.Win.C1Input.C1Button
    Friend WithEvents txtLotNO As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtLotDate As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents SelectLotID As C1.Win.C1Input.C1Button
    Friend WithEvents txtQty As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnGenerateSMLI As C1.Win.C1Input.C1Button
    Friend WithEvents UcPrintSmliLabel1 As Logistics.ucPrintSmliLabel
End Class
