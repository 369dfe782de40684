<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintItemInvTopLabel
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
        Me.btnQuery = New System.Windows.Forms.Button()
        Me.fgTop = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnPrint = New System.Windows.Forms.Button()
        CType(Me.fgTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblItem
        '
        Me.lblItem.Location = New System.Drawing.Point(12, 12)
        Me.lblItem.Name = "lblItem"
        Me.lblItem.Size = New System.Drawing.Size(70, 24)
        Me.lblItem.Text = "Item_ID："
        Me.lblItem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtItem
        '
        Me.txtItem.Location = New System.Drawing.Point(88, 12)
        Me.txtItem.Name = "txtItem"
        Me.txtItem.Size = New System.Drawing.Size(160, 24)
        Me.txtItem.Font = New System.Drawing.Font("宋体", 12.0!)
        '
        'btnQuery
        '
        Me.btnQuery.Location = New System.Drawing.Point(254, 12)
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(90, 24)
        Me.btnQuery.Text = "检索托盘"
        '
        'fgTop
        '
        Me.fgTop.AllowEditing = False
        Me.fgTop.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fgTop.Location = New System.Drawing.Point(12, 44)
        Me.fgTop.Name = "fgTop"
        Me.fgTop.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgTop.Size = New System.Drawing.Size(660, 330)
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(568, 382)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(104, 32)
        Me.btnPrint.Text = "打印所选托盘"
        '
        'frmPrintItemInvTopLabel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 426)
        Me.Controls.Add(Me.lblItem)
        Me.Controls.Add(Me.txtItem)
        Me.Controls.Add(Me.btnQuery)
        Me.Controls.Add(Me.fgTop)
        Me.Controls.Add(Me.btnPrint)
        Me.Name = "frmPrintItemInvTopLabel"
        Me.Text = "打印库存托盘标签"
        CType(Me.fgTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblItem As System.Windows.Forms.Label
    Friend WithEvents txtItem As System.Windows.Forms.TextBox
    Friend WithEvents btnQuery As System.Windows.Forms.Button
    Friend WithEvents fgTop As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnPrint As System.Windows.Forms.Button

End Class
