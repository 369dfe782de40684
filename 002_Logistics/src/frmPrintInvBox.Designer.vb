<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintInvBox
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
        Me.fgBox = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        CType(Me.fgBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblScan
        '
        Me.lblScan.Location = New System.Drawing.Point(12, 12)
        Me.lblScan.Name = "lblScan"
        Me.lblScan.Size = New System.Drawing.Size(100, 24)
        Me.lblScan.Text = "扫描包装标签："
        Me.lblScan.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtScan
        '
        Me.txtScan.Location = New System.Drawing.Point(118, 12)
        Me.txtScan.Name = "txtScan"
        Me.txtScan.Size = New System.Drawing.Size(400, 24)
        Me.txtScan.Font = New System.Drawing.Font("宋体", 12.0!)
        '
        'fgBox
        '
        Me.fgBox.AllowEditing = False
        Me.fgBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fgBox.Location = New System.Drawing.Point(12, 44)
        Me.fgBox.Name = "fgBox"
        Me.fgBox.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgBox.Size = New System.Drawing.Size(660, 330)
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(568, 382)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(104, 32)
        Me.btnPrint.Text = "打印标签"
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Location = New System.Drawing.Point(458, 382)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(104, 32)
        Me.btnRemove.Text = "移除所选"
        '
        'frmPrintInvBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 426)
        Me.Controls.Add(Me.lblScan)
        Me.Controls.Add(Me.txtScan)
        Me.Controls.Add(Me.fgBox)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnRemove)
        Me.Name = "frmPrintInvBox"
        Me.Text = "重打印标签"
        CType(Me.fgBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblScan As System.Windows.Forms.Label
    Friend WithEvents txtScan As System.Windows.Forms.TextBox
    Friend WithEvents fgBox As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button

End Class
