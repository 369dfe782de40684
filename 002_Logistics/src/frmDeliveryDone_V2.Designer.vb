<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDeliveryDone_V2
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
        Me.lblDelivery = New System.Windows.Forms.Label()
        Me.lblArrive = New System.Windows.Forms.Label()
        Me.dtpArrive = New System.Windows.Forms.DateTimePicker()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblDelivery
        '
        Me.lblDelivery.Location = New System.Drawing.Point(12, 12)
        Me.lblDelivery.Name = "lblDelivery"
        Me.lblDelivery.Size = New System.Drawing.Size(360, 60)
        Me.lblDelivery.TabIndex = 0
        '
        'lblArrive
        '
        Me.lblArrive.AutoSize = True
        Me.lblArrive.Location = New System.Drawing.Point(12, 85)
        Me.lblArrive.Name = "lblArrive"
        Me.lblArrive.TabIndex = 1
        Me.lblArrive.Text = "到达日期："
        '
        'dtpArrive
        '
        Me.dtpArrive.Location = New System.Drawing.Point(90, 81)
        Me.dtpArrive.Name = "dtpArrive"
        Me.dtpArrive.Size = New System.Drawing.Size(150, 21)
        Me.dtpArrive.TabIndex = 2
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(186, 120)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 28)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "确认到达"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(282, 120)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 28)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "取消"
        '
        'frmDeliveryDone_V2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(384, 160)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.dtpArrive)
        Me.Controls.Add(Me.lblArrive)
        Me.Controls.Add(Me.lblDelivery)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDeliveryDone_V2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "到达"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDelivery As System.Windows.Forms.Label
    Friend WithEvents lblArrive As System.Windows.Forms.Label
    Friend WithEvents dtpArrive As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
