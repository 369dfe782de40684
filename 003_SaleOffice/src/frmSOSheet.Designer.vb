Partial Public Class frmSOSheet
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSOSheet))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblCF_Base = New System.Windows.Forms.Label
        Me.cboCF_Base = New System.Windows.Forms.ComboBox
        Me.btnSelectEntity2 = New System.Windows.Forms.Button
        Me.lblEntity2 = New System.Windows.Forms.Label
        Me.txtEntity2 = New System.Windows.Forms.TextBox
        Me.RemarkEditor = New C1.Win.C1Input.C1DropDownControl
        Me.LotEditor = New C1.Win.C1Input.C1DropDownControl
        Me.cbAutoLot = New System.Windows.Forms.CheckBox
        Me.btnFillNo = New System.Windows.Forms.Button
        Me.fg = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.txtRemark = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnEntity = New System.Windows.Forms.Button
        Me.txtRecord = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblBccNo = New System.Windows.Forms.Label
        Me.dtpDate = New System.Windows.Forms.DateTimePicker
        Me.lblEntity = New System.Windows.Forms.Label
        Me.lblRno = New System.Windows.Forms.Label
        Me.txtEntity = New System.Windows.Forms.TextBox
        Me.lblTitle = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnDeleteRow = New System.Windows.Forms.Button
        Me.btnAddRow = New System.Windows.Forms.Button
        Me.btnAddRow_ByProgram = New System.Windows.Forms.Button
        Me.btnPaste = New System.Windows.Forms.Button
        Me.btnSelectTemplate = New System.Windows.Forms.Button
        Me.cbAllowBadLot = New System.Windows.Forms.CheckBox
        Me.cbRed = New System.Windows.Forms.CheckBox
        Me.Panel1.SuspendLayout()
        CType(Me.RemarkEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LotEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.cbRed)
        Me.Panel1.Controls.Add(Me.lblCF_Base)
        Me.Panel1.Controls.Add(Me.cboCF_Base)
        Me.Panel1.Controls.Add(Me.btnSelectEntity2)
        Me.Panel1.Controls.Add(Me.lblEntity2)
        Me.Panel1.Controls.Add(Me.txtEntity2)
        Me.Panel1.Controls.Add(Me.RemarkEditor)
        Me.Panel1.Controls.Add(Me.LotEditor)
        Me.Panel1.Controls.Add(Me.cbAutoLot)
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
        Me.Panel1.Location = New System.Drawing.Point(11, 1)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(987, 520)
        Me.Panel1.TabIndex = 115
        '
        'lblCF_Base
        '
        Me.lblCF_Base.AutoSize = True
        Me.lblCF_Base.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblCF_Base.Location = New System.Drawing.Point(534, 59)
        Me.lblCF_Base.Name = "lblCF_Base"
        Me.lblCF_Base.Size = New System.Drawing.Size(29, 12)
        Me.lblCF_Base.TabIndex = 174
        Me.lblCF_Base.Text = "基地"
        Me.lblCF_Base.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCF_Base.Visible = False
        '
        'cboCF_Base
        '
        Me.cboCF_Base.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCF_Base.FormattingEnabled = True
        Me.cboCF_Base.Location = New System.Drawing.Point(567, 55)
        Me.cboCF_Base.Name = "cboCF_Base"
        Me.cboCF_Base.Size = New System.Drawing.Size(75, 20)
        Me.cboCF_Base.TabIndex = 173
        Me.cboCF_Base.Visible = False
        '
        'btnSelectEntity2
        '
        Me.btnSelectEntity2.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.btnSelectEntity2.Location = New System.Drawing.Point(468, 84)
        Me.btnSelectEntity2.Name = "btnSelectEntity2"
        Me.btnSelectEntity2.Size = New System.Drawing.Size(45, 21)
        Me.btnSelectEntity2.TabIndex = 170
        Me.btnSelectEntity2.Text = "选择"
        Me.btnSelectEntity2.UseVisualStyleBackColor = True
        Me.btnSelectEntity2.Visible = False
        '
        'lblEntity2
        '
        Me.lblEntity2.AutoSize = True
        Me.lblEntity2.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblEntity2.Location = New System.Drawing.Point(185, 87)
        Me.lblEntity2.Name = "lblEntity2"
        Me.lblEntity2.Size = New System.Drawing.Size(41, 12)
        Me.lblEntity2.TabIndex = 171
        Me.lblEntity2.Text = "新客户"
        Me.lblEntity2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblEntity2.Visible = False
        '
        'txtEntity2
        '
        Me.txtEntity2.BackColor = System.Drawing.SystemColors.Window
        Me.txtEntity2.Location = New System.Drawing.Point(233, 84)
        Me.txtEntity2.MaxLength = 200
        Me.txtEntity2.Name = "txtEntity2"
        Me.txtEntity2.ReadOnly = True
        Me.txtEntity2.Size = New System.Drawing.Size(231, 21)
        Me.txtEntity2.TabIndex = 172
        Me.txtEntity2.Visible = False
        '
        'RemarkEditor
        '
        Me.RemarkEditor.DropDownFormClassName = "SaleOffice.ucEditRemark"
        Me.RemarkEditor.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.RemarkEditor.Location = New System.Drawing.Point(752, 458)
        Me.RemarkEditor.Name = "RemarkEditor"
        Me.RemarkEditor.Size = New System.Drawing.Size(120, 19)
        Me.RemarkEditor.TabIndex = 169
        Me.RemarkEditor.Tag = Nothing
        Me.RemarkEditor.Visible = False
        Me.RemarkEditor.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.DropDown
        '
        'LotEditor
        '
        Me.LotEditor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.LotEditor.DateTimeInput = False
        Me.LotEditor.DropDownFormClassName = "SaleOffice.ucSelectLots"
        Me.LotEditor.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.LotEditor.Location = New System.Drawing.Point(892, 458)
        Me.LotEditor.Name = "LotEditor"
        Me.LotEditor.NumericInput = False
        Me.LotEditor.Size = New System.Drawing.Size(120, 19)
        Me.LotEditor.TabIndex = 159
        Me.LotEditor.Tag = Nothing
        Me.LotEditor.Visible = False
        Me.LotEditor.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.DropDown
        '
        'cbAutoLot
        '
        Me.cbAutoLot.AutoSize = True
        Me.cbAutoLot.Checked = True
        Me.cbAutoLot.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbAutoLot.Location = New System.Drawing.Point(662, 57)
        Me.cbAutoLot.Name = "cbAutoLot"
        Me.cbAutoLot.Size = New System.Drawing.Size(72, 16)
        Me.cbAutoLot.TabIndex = 158
        Me.cbAutoLot.Text = "自动批次"
        Me.cbAutoLot.UseVisualStyleBackColor = True
        Me.cbAutoLot.Visible = False
        '
        'btnFillNo
        '
        Me.btnFillNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFillNo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFillNo.ImageKey = "smallSuccess.gif"
        Me.btnFillNo.Location = New System.Drawing.Point(964, 53)
        Me.btnFillNo.Name = "btnFillNo"
        Me.btnFillNo.Size = New System.Drawing.Size(21, 23)
        Me.btnFillNo.TabIndex = 119
        Me.btnFillNo.UseVisualStyleBackColor = True
        '
        'fg
        '
        Me.fg.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fg.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.fg.AutoClipboard = True
        Me.fg.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.fg.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fg.ExtendLastCol = True
        Me.fg.Location = New System.Drawing.Point(1, 84)
        Me.fg.Name = "fg"
        Me.fg.Rows.DefaultSize = 20
        Me.fg.Size = New System.Drawing.Size(985, 406)
        Me.fg.TabIndex = 156
        '
        'txtRemark
        '
        Me.txtRemark.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRemark.Location = New System.Drawing.Point(53, 496)
        Me.txtRemark.MaxLength = 500
        Me.txtRemark.Name = "txtRemark"
        Me.txtRemark.Size = New System.Drawing.Size(919, 21)
        Me.txtRemark.TabIndex = 105
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 499)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 12)
        Me.Label3.TabIndex = 148
        Me.Label3.Text = "备注"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnEntity
        '
        Me.btnEntity.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.btnEntity.Location = New System.Drawing.Point(468, 55)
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
        Me.txtRecord.Location = New System.Drawing.Point(810, 55)
        Me.txtRecord.MaxLength = 50
        Me.txtRecord.Name = "txtRecord"
        Me.txtRecord.Size = New System.Drawing.Size(150, 21)
        Me.txtRecord.TabIndex = 123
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
        Me.lblBccNo.Location = New System.Drawing.Point(745, 1)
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
        Me.lblEntity.Location = New System.Drawing.Point(185, 58)
        Me.lblEntity.Name = "lblEntity"
        Me.lblEntity.Size = New System.Drawing.Size(29, 12)
        Me.lblEntity.TabIndex = 114
        Me.lblEntity.Text = "客户"
        Me.lblEntity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRno
        '
        Me.lblRno.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRno.AutoSize = True
        Me.lblRno.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblRno.Location = New System.Drawing.Point(758, 58)
        Me.lblRno.Name = "lblRno"
        Me.lblRno.Size = New System.Drawing.Size(47, 12)
        Me.lblRno.TabIndex = 122
        Me.lblRno.Text = "单据No."
        Me.lblRno.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtEntity
        '
        Me.txtEntity.BackColor = System.Drawing.SystemColors.Window
        Me.txtEntity.Location = New System.Drawing.Point(233, 55)
        Me.txtEntity.MaxLength = 200
        Me.txtEntity.Name = "txtEntity"
        Me.txtEntity.ReadOnly = True
        Me.txtEntity.Size = New System.Drawing.Size(231, 21)
        Me.txtEntity.TabIndex = 115
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblTitle.BackColor = System.Drawing.Color.Yellow
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.Black
        Me.lblTitle.Location = New System.Drawing.Point(3, 10)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(981, 34)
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
        Me.btnCancel.Location = New System.Drawing.Point(898, 527)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 23)
        Me.btnCancel.TabIndex = 117
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.ImageKey = "smallSuccess.gif"
        Me.btnOK.Location = New System.Drawing.Point(784, 527)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(108, 23)
        Me.btnOK.TabIndex = 116
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnDeleteRow
        '
        Me.btnDeleteRow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteRow.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDeleteRow.ImageKey = "smallSuccess.gif"
        Me.btnDeleteRow.Location = New System.Drawing.Point(352, 527)
        Me.btnDeleteRow.Name = "btnDeleteRow"
        Me.btnDeleteRow.Size = New System.Drawing.Size(108, 23)
        Me.btnDeleteRow.TabIndex = 118
        Me.btnDeleteRow.Text = "删除行"
        Me.btnDeleteRow.UseVisualStyleBackColor = True
        '
        'btnAddRow
        '
        Me.btnAddRow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddRow.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddRow.ImageKey = "smallSuccess.gif"
        Me.btnAddRow.Location = New System.Drawing.Point(11, 527)
        Me.btnAddRow.Name = "btnAddRow"
        Me.btnAddRow.Size = New System.Drawing.Size(108, 23)
        Me.btnAddRow.TabIndex = 118
        Me.btnAddRow.Text = "新增行"
        Me.btnAddRow.UseVisualStyleBackColor = True
        '
        'btnAddRow_ByProgram
        '
        Me.btnAddRow_ByProgram.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddRow_ByProgram.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddRow_ByProgram.ImageKey = "smallSuccess.gif"
        Me.btnAddRow_ByProgram.Location = New System.Drawing.Point(125, 527)
        Me.btnAddRow_ByProgram.Name = "btnAddRow_ByProgram"
        Me.btnAddRow_ByProgram.Size = New System.Drawing.Size(108, 23)
        Me.btnAddRow_ByProgram.TabIndex = 118
        Me.btnAddRow_ByProgram.Text = "新增多行"
        Me.btnAddRow_ByProgram.UseVisualStyleBackColor = True
        '
        'btnPaste
        '
        Me.btnPaste.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPaste.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPaste.ImageKey = "smallSuccess.gif"
        Me.btnPaste.Location = New System.Drawing.Point(466, 527)
        Me.btnPaste.Name = "btnPaste"
        Me.btnPaste.Size = New System.Drawing.Size(108, 23)
        Me.btnPaste.TabIndex = 119
        Me.btnPaste.Text = "粘贴"
        Me.btnPaste.UseVisualStyleBackColor = True
        '
        'btnSelectTemplate
        '
        Me.btnSelectTemplate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectTemplate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectTemplate.ImageKey = "smallSuccess.gif"
        Me.btnSelectTemplate.Location = New System.Drawing.Point(239, 527)
        Me.btnSelectTemplate.Name = "btnSelectTemplate"
        Me.btnSelectTemplate.Size = New System.Drawing.Size(108, 23)
        Me.btnSelectTemplate.TabIndex = 118
        Me.btnSelectTemplate.Text = "选择出库模板"
        Me.btnSelectTemplate.UseVisualStyleBackColor = True
        '
        'cbAllowBadLot
        '
        Me.cbAllowBadLot.AutoSize = True
        Me.cbAllowBadLot.Location = New System.Drawing.Point(580, 531)
        Me.cbAllowBadLot.Name = "cbAllowBadLot"
        Me.cbAllowBadLot.Size = New System.Drawing.Size(132, 16)
        Me.cbAllowBadLot.TabIndex = 159
        Me.cbAllowBadLot.Text = "允许使用不合格批次"
        Me.cbAllowBadLot.UseVisualStyleBackColor = True
        Me.cbAllowBadLot.Visible = False
        '
        'cbRed
        '
        Me.cbRed.AutoSize = True
        Me.cbRed.BackColor = System.Drawing.Color.White
        Me.cbRed.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cbRed.Location = New System.Drawing.Point(8, 20)
        Me.cbRed.Name = "cbRed"
        Me.cbRed.Size = New System.Drawing.Size(48, 16)
        Me.cbRed.TabIndex = 175
        Me.cbRed.Text = "红冲"
        Me.cbRed.UseVisualStyleBackColor = False
        '
        'frmSOSheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 562)
        Me.Controls.Add(Me.cbAllowBadLot)
        Me.Controls.Add(Me.btnPaste)
        Me.Controls.Add(Me.btnSelectTemplate)
        Me.Controls.Add(Me.btnAddRow_ByProgram)
        Me.Controls.Add(Me.btnAddRow)
        Me.Controls.Add(Me.btnDeleteRow)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSOSheet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "单据"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.RemarkEditor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LotEditor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtRemark As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnEntity As System.Windows.Forms.Button
    Friend WithEvents txtRecord As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblBccNo As System.Windows.Forms.Label
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblEntity As System.Windows.Forms.Label
    Friend WithEvents lblRno As System.Windows.Forms.Label
    Friend WithEvents txtEntity As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents fg As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnDeleteRow As System.Windows.Forms.Button
    Friend WithEvents btnAddRow As System.Windows.Forms.Button
    Friend WithEvents btnAddRow_ByProgram As System.Windows.Forms.Button
    Friend WithEvents btnFillNo As System.Windows.Forms.Button
    Friend WithEvents cbAutoLot As System.Windows.Forms.CheckBox
    Friend WithEvents LotEditor As C1.Win.C1Input.C1DropDownControl
    Friend WithEvents RemarkEditor As C1.Win.C1Input.C1DropDownControl
    Friend WithEvents btnPaste As System.Windows.Forms.Button
    Friend WithEvents btnSelectTemplate As System.Windows.Forms.Button
    Friend WithEvents btnSelectEntity2 As System.Windows.Forms.Button
    Friend WithEvents lblEntity2 As System.Windows.Forms.Label
    Friend WithEvents txtEntity2 As System.Windows.Forms.TextBox
    Friend WithEvents lblCF_Base As System.Windows.Forms.Label
    Friend WithEvents cboCF_Base As System.Windows.Forms.ComboBox
    Friend WithEvents cbAllowBadLot As System.Windows.Forms.CheckBox
    Friend WithEvents cbRed As System.Windows.Forms.CheckBox
End Class
