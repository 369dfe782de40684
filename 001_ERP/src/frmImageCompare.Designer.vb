<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImageCompare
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.src = New System.Windows.Forms.PictureBox()
        Me.src2 = New System.Windows.Forms.PictureBox()
        Me.btnCompare = New System.Windows.Forms.Button()
        Me.dest = New System.Windows.Forms.PictureBox()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.src, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.src2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dest, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 12)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.src)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.src2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1384, 435)
        Me.SplitContainer1.SplitterDistance = 718
        Me.SplitContainer1.TabIndex = 0
        '
        'src
        '
        Me.src.Dock = System.Windows.Forms.DockStyle.Fill
        Me.src.Image = My.Resources.Resources.金迦勒身份证_背面
        Me.src.Location = New System.Drawing.Point(0, 0)
        Me.src.Name = "src"
        Me.src.Size = New System.Drawing.Size(718, 435)
        Me.src.TabIndex = 0
        Me.src.TabStop = False
        '
        'src2
        '
        Me.src2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.src2.Image = My.Resources.Resources.金迦勒身份证_背面_1
        Me.src2.Location = New System.Drawing.Point(0, 0)
        Me.src2.Name = "src2"
        Me.src2.Size = New System.Drawing.Size(662, 435)
        Me.src2.TabIndex = 1
        Me.src2.TabStop = False
        '
        'btnCompare
        '
        Me.btnCompare.Location = New System.Drawing.Point(1139, 565)
        Me.btnCompare.Name = "btnCompare"
        Me.btnCompare.Size = New System.Drawing.Size(75, 23)
        Me.btnCompare.TabIndex = 1
        Me.btnCompare.Text = "对比"
        Me.btnCompare.UseVisualStyleBackColor = True
        '
        'dest
        '
        Me.dest.Location = New System.Drawing.Point(350, 441)
        Me.dest.Name = "dest"
        Me.dest.Size = New System.Drawing.Size(699, 412)
        Me.dest.TabIndex = 2
        Me.dest.TabStop = False
        '
        'frmImageCompare
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1462, 842)
        Me.Controls.Add(Me.dest)
        Me.Controls.Add(Me.btnCompare)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "frmImageCompare"
        Me.Text = "frmImageCompare"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.src, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.src2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dest, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents src As System.Windows.Forms.PictureBox
    Friend WithEvents src2 As System.Windows.Forms.PictureBox
    Friend WithEvents btnCompare As System.Windows.Forms.Button
    Friend WithEvents dest As System.Windows.Forms.PictureBox
End Class
