<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintDII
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
        Me.ucPrint = New ucBarcodePrint()
        Me.SuspendLayout()
        '
        'ucPrint
        '
        Me.ucPrint.DII = Nothing
        Me.ucPrint.DII_ID = 0
        Me.ucPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucPrint.Location = New System.Drawing.Point(0, 0)
        Me.ucPrint.Name = "ucPrint"
        Me.ucPrint.Size = New System.Drawing.Size(634, 310)
        Me.ucPrint.TabIndex = 0
        '
        'frmPrintDII
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(634, 310)
        Me.Controls.Add(Me.ucPrint)
        Me.Name = "frmPrintDII"
        Me.Text = "打印来料标签"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ucPrint As ucBarcodePrint
End Class
