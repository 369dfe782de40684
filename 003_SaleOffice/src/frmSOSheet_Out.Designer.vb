<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSOSheet_Out
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnAddRow_ByProgram = New System.Windows.Forms.Button()
        Me.btnFillNo = New System.Windows.Forms.Button()
        Me.fg = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.txtRemark = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnEntity = New System.Windows.Forms.Button()
        Me.txtRecord = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnDeleteRow = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblBccNo = New System.Windows.Forms.Label()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.lblEntity = New System.Windows.Forms.Label()
        Me.txtEntity = New System.Windows.Forms.TextBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.btnAddRow = New System.Windows.Forms.Button()
        Me.lblRno = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.fg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAddRow_ByProgram
        '
        Me.btnAddRow_ByProgram.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddRow_ByProgram.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddRow_ByProgram.ImageKey = "smallSuccess.gif"
        Me.btnAddRow_ByProgram.Location = New System.Drawing.Point(120, 527)
        Me.btnAddRow_ByProgram.Name = "btnAddRow_ByProgram"
        Me.btnAddRow_ByProgram.Size = New System.Drawing.Size(108, 23)
        Me.btnAddRow_ByProgram.TabIndex = 122
        Me.btnAddRow_ByProgram.Text = "新增多行"
        Me.btnAddRow_ByProgram.UseVisualStyleBackColor = True
        '
        'btnFillNo
        '
        Me.btnFillNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFillNo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFillNo.ImageKey = "smallSuccess.gif"
        Me.btnFillNo.Location = New System.Drawing.Point(1004, 54)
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
        Me.fg.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Fixed3D
        Me.fg.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fg.ExtendLastCol = True
        Me.fg.Location = New System.Drawing.Point(0, 84)
        Me.fg.Name = "fg"
        Me.fg.Rows.DefaultSize = 20
        Me.fg.Size = New System.Drawing.Size(1025, 408)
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
        'btnDeleteRow
        '
        Me.btnDeleteRow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteRow.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDeleteRow.ImageKey = "smallSuccess.gif"
        Me.btnDeleteRow.Location = New System.Drawing.Point(234, 527)
        Me.btnDeleteRow.Name = "btnDeleteRow"
        Me.btnDeleteRow.Size = New System.Drawing.Size(108, 23)
        Me.btnDeleteRow.TabIndex = 123
        Me.btnDeleteRow.Text = "删除行"
        Me.btnDeleteRow.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.ImageKey = "Toolbar11.jpg"
        Me.btnCancel.Location = New System.Drawing.Point(918, 527)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 23)
        Me.btnCancel.TabIndex = 121
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.ImageKey = "smallSuccess.gif"
        Me.btnOK.Location = New System.Drawing.Point(804, 527)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(108, 23)
        Me.btnOK.TabIndex = 120
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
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
        'btnAddRow
        '
        Me.btnAddRow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddRow.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddRow.ImageKey = "smallSuccess.gif"
        Me.btnAddRow.Location = New System.Drawing.Point(6, 527)
        Me.btnAddRow.Name = "btnAddRow"
        Me.btnAddRow.Size = New System.Drawing.Size(108, 23)
        Me.btnAddRow.TabIndex = 124
        Me.btnAddRow.Text = "新增行"
        Me.btnAddRow.UseVisualStyleBackColor = True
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
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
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
        Me.Panel1.Location = New System.Drawing.Point(1, -1)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1028, 522)
        Me.Panel1.TabIndex = 119
        '
        'frmSOSheet_Out
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1030, 562)
        Me.Controls.Add(Me.btnAddRow_ByProgram)
        Me.Controls.Add(Me.btnDeleteRow)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnAddRow)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmSOSheet_Out"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "出库单据"
        CType(Me.fg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAddRow_ByProgram As System.Windows.Forms.Button
    Friend WithEvents btnFillNo As System.Windows.Forms.Button
    Friend WithEvents fg As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents txtRemark As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnEntity As System.Windows.Forms.Button
    Friend WithEvents txtRecord As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnDeleteRow As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblBccNo As System.Windows.Forms.Label
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblEntity As System.Windows.Forms.Label
    Friend WithEvents txtEntity As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnAddRow As System.Windows.Forms.Button
    Friend WithEvents lblRno As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
