<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSOLogin
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OK As System.Windows.Forms.Button

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSOLogin))
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.OK = New System.Windows.Forms.Button()
        Me.cboName = New System.Windows.Forms.ComboBox()
        Me.cbRemPass = New System.Windows.Forms.CheckBox()
        Me.picMyPic = New System.Windows.Forms.PictureBox()
        CType(Me.picMyPic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UsernameLabel
        '
        Me.UsernameLabel.AutoSize = True
        Me.UsernameLabel.BackColor = System.Drawing.Color.Transparent
        Me.UsernameLabel.ForeColor = System.Drawing.Color.Black
        Me.UsernameLabel.Location = New System.Drawing.Point(130, 67)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(40, 16)
        Me.UsernameLabel.TabIndex = 0
        Me.UsernameLabel.Text = "名字"
        Me.UsernameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.BackColor = System.Drawing.Color.Transparent
        Me.PasswordLabel.ForeColor = System.Drawing.Color.Black
        Me.PasswordLabel.Location = New System.Drawing.Point(130, 97)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(40, 16)
        Me.PasswordLabel.TabIndex = 2
        Me.PasswordLabel.Text = "密码"
        Me.PasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PasswordTextBox.BackColor = System.Drawing.Color.AliceBlue
        Me.PasswordTextBox.ForeColor = System.Drawing.Color.Black
        Me.PasswordTextBox.Location = New System.Drawing.Point(178, 94)
        Me.PasswordTextBox.MaxLength = 20
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.Size = New System.Drawing.Size(269, 26)
        Me.PasswordTextBox.TabIndex = 5
        '
        'OK
        '
        Me.OK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK.BackColor = System.Drawing.Color.AliceBlue
        Me.OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK.ForeColor = System.Drawing.Color.Black
        Me.OK.Location = New System.Drawing.Point(281, 166)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(166, 27)
        Me.OK.TabIndex = 11
        Me.OK.Text = "登录(&O)"
        Me.OK.UseVisualStyleBackColor = False
        '
        'cboName
        '
        Me.cboName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboName.BackColor = System.Drawing.Color.AliceBlue
        Me.cboName.ForeColor = System.Drawing.Color.Black
        Me.cboName.FormattingEnabled = True
        Me.cboName.Location = New System.Drawing.Point(178, 64)
        Me.cboName.Name = "cboName"
        Me.cboName.Size = New System.Drawing.Size(269, 24)
        Me.cboName.TabIndex = 4
        '
        'cbRemPass
        '
        Me.cbRemPass.AutoSize = True
        Me.cbRemPass.BackColor = System.Drawing.Color.Transparent
        Me.cbRemPass.ForeColor = System.Drawing.Color.Black
        Me.cbRemPass.Location = New System.Drawing.Point(17, 170)
        Me.cbRemPass.Name = "cbRemPass"
        Me.cbRemPass.Size = New System.Drawing.Size(91, 20)
        Me.cbRemPass.TabIndex = 12
        Me.cbRemPass.Text = "记住密码"
        Me.cbRemPass.UseVisualStyleBackColor = False
        Me.cbRemPass.Visible = False
        '
        'picMyPic
        '
        Me.picMyPic.Location = New System.Drawing.Point(17, 42)
        Me.picMyPic.Name = "picMyPic"
        Me.picMyPic.Size = New System.Drawing.Size(100, 100)
        Me.picMyPic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picMyPic.TabIndex = 28
        Me.picMyPic.TabStop = False
        '
        'frmSOLogin
        '
        Me.AcceptButton = Me.OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.MintCream
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(484, 221)
        Me.Controls.Add(Me.picMyPic)
        Me.Controls.Add(Me.cbRemPass)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.PasswordTextBox)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.UsernameLabel)
        Me.Controls.Add(Me.cboName)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSOLogin"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.picMyPic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboName As System.Windows.Forms.ComboBox
    Friend WithEvents cbRemPass As System.Windows.Forms.CheckBox
    Friend WithEvents picMyPic As System.Windows.Forms.PictureBox

End Class
