<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScanManifest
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
        Me.lblScan = New System.Windows.Forms.Label()
        Me.txtScan = New System.Windows.Forms.TextBox()
        Me.lblManifest = New System.Windows.Forms.Label()
        Me.fgDII = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnAcceptNext = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.fgDII, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblScan
        '
        Me.lblScan.AutoSize = True
        Me.lblScan.Location = New System.Drawing.Point(12, 15)
        Me.lblScan.Name = "lblScan"
        Me.lblScan.Size = New System.Drawing.Size(113, 12)
        Me.lblScan.TabIndex = 0
        Me.lblScan.Text = "扫描来料/包装标签："
        '
        'txtScan
        '
        Me.txtScan.Font = New System.Drawing.Font("宋体", 12.0!)
        Me.txtScan.Location = New System.Drawing.Point(131, 10)
        Me.txtScan.Name = "txtScan"
        Me.txtScan.Size = New System.Drawing.Size(441, 26)
        Me.txtScan.TabIndex = 1
        '
        'lblManifest
        '
        Me.lblManifest.AutoSize = True
        Me.lblManifest.Location = New System.Drawing.Point(12, 45)
        Me.lblManifest.Name = "lblManifest"
        Me.lblManifest.Size = New System.Drawing.Size(65, 12)
        Me.lblManifest.TabIndex = 2
        Me.lblManifest.Text = "送货单：无"
        '
        'fgDII
        '
        Me.fgDII.AllowEditing = False
        Me.fgDII.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fgDII.Location = New System.Drawing.Point(12, 65)
        Me.fgDII.Name = "fgDII"
        Me.fgDII.Size = New System.Drawing.Size(560, 250)
        Me.fgDII.TabIndex = 3
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.Location = New System.Drawing.Point(246, 325)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(100, 30)
        Me.btnAccept.TabIndex = 4
        Me.btnAccept.Text = "接收"
        '
        'btnAcceptNext
        '
        Me.btnAcceptNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAcceptNext.Location = New System.Drawing.Point(352, 325)
        Me.btnAcceptNext.Name = "btnAcceptNext"
        Me.btnAcceptNext.Size = New System.Drawing.Size(120, 30)
        Me.btnAcceptNext.TabIndex = 5
        Me.btnAcceptNext.Text = "接收并扫描下一单"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(478, 325)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(94, 30)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "取消"
        '
        'frmScanManifest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(584, 366)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAcceptNext)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.fgDII)
        Me.Controls.Add(Me.lblManifest)
        Me.Controls.Add(Me.txtScan)
        Me.Controls.Add(Me.lblScan)
        Me.Name = "frmScanManifest"
        Me.Text = "扫描接收供应商来料"
        CType(Me.fgDII, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblScan As System.Windows.Forms.Label
    Friend WithEvents txtScan As System.Windows.Forms.TextBox
    Friend WithEvents lblManifest As System.Windows.Forms.Label
    Friend WithEvents fgDII As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnAcceptNext As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
