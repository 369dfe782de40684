<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSelectLots
    Inherits C1.Win.C1Input.DropDownForm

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
        Me.fgLots = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.scLotSelect = New System.Windows.Forms.SplitContainer()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnLotOut = New System.Windows.Forms.Button()
        Me.btnAllLotOut = New System.Windows.Forms.Button()
        CType(Me.fgLots, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.scLotSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scLotSelect.Panel1.SuspendLayout()
        Me.scLotSelect.Panel2.SuspendLayout()
        Me.scLotSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'fgLots
        '
        Me.fgLots.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgLots.AutoResize = True
        Me.fgLots.ColumnInfo = "10,1,0,0,0,100,Columns:0{Width:5;Visible:False;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.fgLots.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgLots.Location = New System.Drawing.Point(0, 0)
        Me.fgLots.Name = "fgLots"
        Me.fgLots.Rows.DefaultSize = 20
        Me.fgLots.Size = New System.Drawing.Size(454, 178)
        Me.fgLots.TabIndex = 0
        '
        'scLotSelect
        '
        Me.scLotSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scLotSelect.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.scLotSelect.IsSplitterFixed = True
        Me.scLotSelect.Location = New System.Drawing.Point(0, 0)
        Me.scLotSelect.Name = "scLotSelect"
        Me.scLotSelect.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scLotSelect.Panel1
        '
        Me.scLotSelect.Panel1.Controls.Add(Me.fgLots)
        '
        'scLotSelect.Panel2
        '
        Me.scLotSelect.Panel2.Controls.Add(Me.btnAllLotOut)
        Me.scLotSelect.Panel2.Controls.Add(Me.btnLotOut)
        Me.scLotSelect.Panel2.Controls.Add(Me.btnCancel)
        Me.scLotSelect.Panel2.Controls.Add(Me.btnOk)
        Me.scLotSelect.Size = New System.Drawing.Size(454, 205)
        Me.scLotSelect.SplitterDistance = 178
        Me.scLotSelect.SplitterWidth = 2
        Me.scLotSelect.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(412, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(40, 23)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(372, 0)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(40, 23)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnLotOut
        '
        Me.btnLotOut.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLotOut.Location = New System.Drawing.Point(0, 0)
        Me.btnLotOut.Name = "btnLotOut"
        Me.btnLotOut.Size = New System.Drawing.Size(69, 23)
        Me.btnLotOut.TabIndex = 1
        Me.btnLotOut.Text = "批次出库"
        Me.btnLotOut.UseVisualStyleBackColor = True
        '
        'btnAllLotOut
        '
        Me.btnAllLotOut.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAllLotOut.Location = New System.Drawing.Point(70, 0)
        Me.btnAllLotOut.Name = "btnAllLotOut"
        Me.btnAllLotOut.Size = New System.Drawing.Size(69, 23)
        Me.btnAllLotOut.TabIndex = 2
        Me.btnAllLotOut.Text = "库存全出"
        Me.btnAllLotOut.UseVisualStyleBackColor = True
        '
        'ucSelectLots
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(454, 205)
        Me.Controls.Add(Me.scLotSelect)
        Me.Name = "ucSelectLots"
        CType(Me.fgLots, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scLotSelect.Panel1.ResumeLayout(False)
        Me.scLotSelect.Panel2.ResumeLayout(False)
        CType(Me.scLotSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scLotSelect.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fgLots As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents scLotSelect As System.Windows.Forms.SplitContainer
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnLotOut As System.Windows.Forms.Button
    Friend WithEvents btnAllLotOut As System.Windows.Forms.Button
End Class
