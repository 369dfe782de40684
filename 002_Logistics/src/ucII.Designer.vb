<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucII
    Inherits System.Windows.Forms.UserControl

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
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.fgII = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.fgII, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTitle.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(400, 30)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "来料记录"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'fgII
        '
        Me.fgII.AllowEditing = False
        Me.fgII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgII.Location = New System.Drawing.Point(0, 30)
        Me.fgII.Name = "fgII"
        Me.fgII.Size = New System.Drawing.Size(400, 370)
        Me.fgII.TabIndex = 1
        '
        'ucII
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.fgII)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "ucII"
        Me.Size = New System.Drawing.Size(400, 400)
        CType(Me.fgII, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents fgII As C1.Win.C1FlexGrid.C1FlexGrid

End Class
