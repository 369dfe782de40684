<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHR_Password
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHR_Password))
        Me.PasswordTextBox = New System.Windows.Forms.TextBox
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.UsernameLabel = New System.Windows.Forms.Label
        Me.txtNewPAgain = New System.Windows.Forms.TextBox
        Me.txtNewP = New System.Windows.Forms.TextBox
        Me.lblNAgain = New System.Windows.Forms.Label
        Me.lblP = New System.Windows.Forms.Label
        Me.picRALDATECLogo = New System.Windows.Forms.PictureBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.picMyPic = New System.Windows.Forms.PictureBox
        Me.rbMing = New System.Windows.Forms.RadioButton
        CType(Me.picRALDATECLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMyPic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.BackColor = System.Drawing.Color.AliceBlue
        Me.PasswordTextBox.ForeColor = System.Drawing.Color.Black
        Me.PasswordTextBox.Location = New System.Drawing.Point(108, 96)
        Me.PasswordTextBox.MaxLength = 20
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.Size = New System.Drawing.Size(321, 21)
        Me.PasswordTextBox.TabIndex = 15
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.BackColor = System.Drawing.Color.Transparent
        Me.PasswordLabel.ForeColor = System.Drawing.Color.Black
        Me.PasswordLabel.Location = New System.Drawing.Point(35, 99)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(41, 12)
        Me.PasswordLabel.TabIndex = 13
        Me.PasswordLabel.Text = "原密码"
        Me.PasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UsernameLabel
        '
        Me.UsernameLabel.AutoSize = True
        Me.UsernameLabel.BackColor = System.Drawing.Color.Transparent
        Me.UsernameLabel.ForeColor = System.Drawing.Color.Black
        Me.UsernameLabel.Location = New System.Drawing.Point(35, 73)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(29, 12)
        Me.UsernameLabel.TabIndex = 12
        Me.UsernameLabel.Text = "名字"
        Me.UsernameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNewPAgain
        '
        Me.txtNewPAgain.BackColor = System.Drawing.Color.AliceBlue
        Me.txtNewPAgain.ForeColor = System.Drawing.Color.Black
        Me.txtNewPAgain.Location = New System.Drawing.Point(108, 150)
        Me.txtNewPAgain.MaxLength = 20
        Me.txtNewPAgain.Name = "txtNewPAgain"
        Me.txtNewPAgain.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewPAgain.Size = New System.Drawing.Size(321, 21)
        Me.txtNewPAgain.TabIndex = 17
        '
        'txtNewP
        '
        Me.txtNewP.BackColor = System.Drawing.Color.AliceBlue
        Me.txtNewP.ForeColor = System.Drawing.Color.Black
        Me.txtNewP.Location = New System.Drawing.Point(108, 123)
        Me.txtNewP.MaxLength = 20
        Me.txtNewP.Name = "txtNewP"
        Me.txtNewP.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewP.Size = New System.Drawing.Size(321, 21)
        Me.txtNewP.TabIndex = 16
        '
        'lblNAgain
        '
        Me.lblNAgain.AutoSize = True
        Me.lblNAgain.BackColor = System.Drawing.Color.Transparent
        Me.lblNAgain.ForeColor = System.Drawing.Color.Black
        Me.lblNAgain.Location = New System.Drawing.Point(35, 153)
        Me.lblNAgain.Name = "lblNAgain"
        Me.lblNAgain.Size = New System.Drawing.Size(53, 12)
        Me.lblNAgain.TabIndex = 19
        Me.lblNAgain.Text = "重输一遍"
        Me.lblNAgain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblP
        '
        Me.lblP.AutoSize = True
        Me.lblP.BackColor = System.Drawing.Color.Transparent
        Me.lblP.ForeColor = System.Drawing.Color.Black
        Me.lblP.Location = New System.Drawing.Point(35, 126)
        Me.lblP.Name = "lblP"
        Me.lblP.Size = New System.Drawing.Size(41, 12)
        Me.lblP.TabIndex = 18
        Me.lblP.Text = "新密码"
        Me.lblP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picRALDATECLogo
        '
        Me.picRALDATECLogo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picRALDATECLogo.BackColor = System.Drawing.Color.White
        Me.picRALDATECLogo.Image = CType(resources.GetObject("picRALDATECLogo.Image"), System.Drawing.Image)
        Me.picRALDATECLogo.Location = New System.Drawing.Point(316, -2)
        Me.picRALDATECLogo.Name = "picRALDATECLogo"
        Me.picRALDATECLogo.Size = New System.Drawing.Size(183, 66)
        Me.picRALDATECLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picRALDATECLogo.TabIndex = 24
        Me.picRALDATECLogo.TabStop = False
        '
        'txtName
        '
        Me.txtName.BackColor = System.Drawing.Color.AliceBlue
        Me.txtName.ForeColor = System.Drawing.Color.Black
        Me.txtName.Location = New System.Drawing.Point(108, 69)
        Me.txtName.MaxLength = 20
        Me.txtName.Name = "txtName"
        Me.txtName.ReadOnly = True
        Me.txtName.Size = New System.Drawing.Size(321, 21)
        Me.txtName.TabIndex = 25
        '
        'btnUpdate
        '
        Me.btnUpdate.BackColor = System.Drawing.Color.AliceBlue
        Me.btnUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUpdate.ForeColor = System.Drawing.Color.Black
        Me.btnUpdate.Location = New System.Drawing.Point(317, 184)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(112, 28)
        Me.btnUpdate.TabIndex = 26
        Me.btnUpdate.Text = "确认更改"
        Me.btnUpdate.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(35, 193)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 12)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "密码长度至少4位"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picMyPic
        '
        Me.picMyPic.Location = New System.Drawing.Point(37, 2)
        Me.picMyPic.Name = "picMyPic"
        Me.picMyPic.Size = New System.Drawing.Size(64, 64)
        Me.picMyPic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picMyPic.TabIndex = 27
        Me.picMyPic.TabStop = False
        '
        'rbMing
        '
        Me.rbMing.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbMing.AutoSize = True
        Me.rbMing.Image = CType(resources.GetObject("rbMing.Image"), System.Drawing.Image)
        Me.rbMing.Location = New System.Drawing.Point(435, 95)
        Me.rbMing.Name = "rbMing"
        Me.rbMing.Size = New System.Drawing.Size(22, 22)
        Me.rbMing.TabIndex = 28
        Me.rbMing.UseVisualStyleBackColor = True
        '
        'frmHR_Password
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(484, 221)
        Me.Controls.Add(Me.rbMing)
        Me.Controls.Add(Me.picMyPic)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.picRALDATECLogo)
        Me.Controls.Add(Me.PasswordTextBox)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.UsernameLabel)
        Me.Controls.Add(Me.txtNewPAgain)
        Me.Controls.Add(Me.txtNewP)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblNAgain)
        Me.Controls.Add(Me.lblP)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHR_Password"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "更改ERP登录密码"
        CType(Me.picRALDATECLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMyPic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents txtNewPAgain As System.Windows.Forms.TextBox
    Friend WithEvents txtNewP As System.Windows.Forms.TextBox
    Friend WithEvents lblNAgain As System.Windows.Forms.Label
    Friend WithEvents lblP As System.Windows.Forms.Label
    Friend WithEvents picRALDATECLogo As System.Windows.Forms.PictureBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents picMyPic As System.Windows.Forms.PictureBox
    Friend WithEvents rbMing As System.Windows.Forms.RadioButton
End Class
