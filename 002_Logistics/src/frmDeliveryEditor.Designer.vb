<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDeliveryEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDeliveryEditor))
        Me.txtContract_No = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cboDT = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cboLC = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.rbAWF = New System.Windows.Forms.RadioButton()
        Me.rbAWT = New System.Windows.Forms.RadioButton()
        Me.cboAW = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtETA = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtDCNo = New System.Windows.Forms.TextBox()
        Me.txtCheckNo = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cboCompany = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtDeliveryRemark = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtTrackNo = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbMixedCompanyService = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboBu = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtSenderRemark = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnSelectCF = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtCF = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtCF_Address = New System.Windows.Forms.TextBox()
        Me.txtReceiverRemark = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.cbMixedCustomer = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.rbAbroadF = New System.Windows.Forms.RadioButton()
        Me.rbAbroadT = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cbTruckLeft = New System.Windows.Forms.CheckBox()
        Me.txtLicencePlateNo = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.rbReplenishT = New System.Windows.Forms.RadioButton()
        Me.rbReplenishF = New System.Windows.Forms.RadioButton()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rbBackUp = New System.Windows.Forms.RadioButton()
        Me.rbMassT = New System.Windows.Forms.RadioButton()
        Me.rbMassF = New System.Windows.Forms.RadioButton()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtDriverTel = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtDriver = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.dtpLoadTime = New System.Windows.Forms.DateTimePicker()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtEditor = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.dtpShipingDate = New System.Windows.Forms.DateTimePicker()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.cboFeeMethod = New System.Windows.Forms.ComboBox()
        Me.txtFee = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.dtpArrive = New System.Windows.Forms.DateTimePicker()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.btnWiseUpdate = New System.Windows.Forms.Button()
        Me.Panel3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtContract_No
        '
        Me.txtContract_No.Location = New System.Drawing.Point(124, 293)
        Me.txtContract_No.MaxLength = 50
        Me.txtContract_No.Name = "txtContract_No"
        Me.txtContract_No.Size = New System.Drawing.Size(232, 21)
        Me.txtContract_No.TabIndex = 245
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(36, 292)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(83, 42)
        Me.Label21.TabIndex = 246
        Me.Label21.Text = "客户合同" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "客户运单号" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "客户退货单"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(32, 393)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(77, 12)
        Me.Label17.TabIndex = 240
        Me.Label17.Text = "外部仓库接收"
        '
        'cboDT
        '
        Me.cboDT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDT.FormattingEnabled = True
        Me.cboDT.Location = New System.Drawing.Point(123, 135)
        Me.cboDT.Name = "cboDT"
        Me.cboDT.Size = New System.Drawing.Size(232, 20)
        Me.cboDT.TabIndex = 238
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(35, 141)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(53, 12)
        Me.Label18.TabIndex = 239
        Me.Label18.Text = "运输方式"
        '
        'cboLC
        '
        Me.cboLC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLC.FormattingEnabled = True
        Me.cboLC.Location = New System.Drawing.Point(123, 165)
        Me.cboLC.Name = "cboLC"
        Me.cboLC.Size = New System.Drawing.Size(232, 20)
        Me.cboLC.TabIndex = 236
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(35, 168)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 237
        Me.Label5.Text = "物流公司"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.rbAWF)
        Me.Panel3.Controls.Add(Me.rbAWT)
        Me.Panel3.Location = New System.Drawing.Point(132, 388)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(200, 22)
        Me.Panel3.TabIndex = 231
        '
        'rbAWF
        '
        Me.rbAWF.AutoSize = True
        Me.rbAWF.Checked = True
        Me.rbAWF.Location = New System.Drawing.Point(135, 3)
        Me.rbAWF.Name = "rbAWF"
        Me.rbAWF.Size = New System.Drawing.Size(35, 16)
        Me.rbAWF.TabIndex = 1
        Me.rbAWF.TabStop = True
        Me.rbAWF.Text = "否"
        Me.rbAWF.UseVisualStyleBackColor = True
        '
        'rbAWT
        '
        Me.rbAWT.AutoSize = True
        Me.rbAWT.Location = New System.Drawing.Point(17, 3)
        Me.rbAWT.Name = "rbAWT"
        Me.rbAWT.Size = New System.Drawing.Size(35, 16)
        Me.rbAWT.TabIndex = 0
        Me.rbAWT.Text = "是"
        Me.rbAWT.UseVisualStyleBackColor = True
        '
        'cboAW
        '
        Me.cboAW.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAW.FormattingEnabled = True
        Me.cboAW.Location = New System.Drawing.Point(131, 420)
        Me.cboAW.Name = "cboAW"
        Me.cboAW.Size = New System.Drawing.Size(232, 20)
        Me.cboAW.TabIndex = 227
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(32, 423)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(53, 12)
        Me.Label11.TabIndex = 228
        Me.Label11.Text = "外部仓库"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(36, 221)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(53, 12)
        Me.Label12.TabIndex = 226
        Me.Label12.Text = "运输天数"
        '
        'txtETA
        '
        Me.txtETA.Location = New System.Drawing.Point(124, 218)
        Me.txtETA.MaxLength = 100
        Me.txtETA.Name = "txtETA"
        Me.txtETA.Size = New System.Drawing.Size(232, 21)
        Me.txtETA.TabIndex = 222
        Me.txtETA.Text = "0"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(36, 195)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(89, 12)
        Me.Label13.TabIndex = 225
        Me.Label13.Text = "物流公司追踪号"
        '
        'txtDCNo
        '
        Me.txtDCNo.Location = New System.Drawing.Point(124, 191)
        Me.txtDCNo.MaxLength = 100
        Me.txtDCNo.Name = "txtDCNo"
        Me.txtDCNo.Size = New System.Drawing.Size(232, 21)
        Me.txtDCNo.TabIndex = 221
        '
        'txtCheckNo
        '
        Me.txtCheckNo.Location = New System.Drawing.Point(124, 266)
        Me.txtCheckNo.MaxLength = 100
        Me.txtCheckNo.Name = "txtCheckNo"
        Me.txtCheckNo.Size = New System.Drawing.Size(232, 21)
        Me.txtCheckNo.TabIndex = 223
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(36, 269)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(41, 12)
        Me.Label15.TabIndex = 224
        Me.Label15.Text = "商检号"
        '
        'cboCompany
        '
        Me.cboCompany.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCompany.FormattingEnabled = True
        Me.cboCompany.Location = New System.Drawing.Point(121, 31)
        Me.cboCompany.Name = "cboCompany"
        Me.cboCompany.Size = New System.Drawing.Size(250, 20)
        Me.cboCompany.TabIndex = 219
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(33, 34)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(29, 12)
        Me.Label8.TabIndex = 220
        Me.Label8.Text = "公司"
        '
        'txtDeliveryRemark
        '
        Me.txtDeliveryRemark.Location = New System.Drawing.Point(124, 446)
        Me.txtDeliveryRemark.MaxLength = 2000
        Me.txtDeliveryRemark.Multiline = True
        Me.txtDeliveryRemark.Name = "txtDeliveryRemark"
        Me.txtDeliveryRemark.Size = New System.Drawing.Size(232, 36)
        Me.txtDeliveryRemark.TabIndex = 214
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(36, 446)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 12)
        Me.Label9.TabIndex = 217
        Me.Label9.Text = "备注"
        '
        'dtpDate
        '
        Me.dtpDate.CustomFormat = "yyyy'年'MM'月'dd'日"
        Me.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDate.Location = New System.Drawing.Point(453, 30)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(123, 21)
        Me.dtpDate.TabIndex = 211
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(388, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 12)
        Me.Label1.TabIndex = 215
        Me.Label1.Text = "出厂日期:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtTrackNo
        '
        Me.txtTrackNo.Location = New System.Drawing.Point(113, 30)
        Me.txtTrackNo.MaxLength = 100
        Me.txtTrackNo.Name = "txtTrackNo"
        Me.txtTrackNo.Size = New System.Drawing.Size(232, 21)
        Me.txtTrackNo.TabIndex = 212
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(25, 33)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 12)
        Me.Label3.TabIndex = 216
        Me.Label3.Text = "内部跟踪号#"
        '
        'cbMixedCompanyService
        '
        Me.cbMixedCompanyService.AutoSize = True
        Me.cbMixedCompanyService.Location = New System.Drawing.Point(35, 118)
        Me.cbMixedCompanyService.Name = "cbMixedCompanyService"
        Me.cbMixedCompanyService.Size = New System.Drawing.Size(84, 16)
        Me.cbMixedCompanyService.TabIndex = 2
        Me.cbMixedCompanyService.Text = "多公司共用"
        Me.cbMixedCompanyService.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.cboCompany)
        Me.GroupBox1.Controls.Add(Me.cboBu)
        Me.GroupBox1.Controls.Add(Me.cbMixedCompanyService)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtSenderRemark)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Location = New System.Drawing.Point(27, 93)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(420, 498)
        Me.GroupBox1.TabIndex = 251
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "发货方"
        '
        'cboBu
        '
        Me.cboBu.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBu.FormattingEnabled = True
        Me.cboBu.Location = New System.Drawing.Point(122, 61)
        Me.cboBu.Name = "cboBu"
        Me.cboBu.Size = New System.Drawing.Size(250, 20)
        Me.cboBu.TabIndex = 249
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(34, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(29, 12)
        Me.Label6.TabIndex = 250
        Me.Label6.Text = "车间"
        '
        'txtSenderRemark
        '
        Me.txtSenderRemark.Location = New System.Drawing.Point(122, 324)
        Me.txtSenderRemark.MaxLength = 100
        Me.txtSenderRemark.Multiline = True
        Me.txtSenderRemark.Name = "txtSenderRemark"
        Me.txtSenderRemark.Size = New System.Drawing.Size(249, 55)
        Me.txtSenderRemark.TabIndex = 212
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(34, 327)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(65, 12)
        Me.Label14.TabIndex = 216
        Me.Label14.Text = "发货方备注"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnSelectCF)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.txtCF)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.txtCF_Address)
        Me.GroupBox2.Controls.Add(Me.Panel3)
        Me.GroupBox2.Controls.Add(Me.txtReceiverRemark)
        Me.GroupBox2.Controls.Add(Me.cboAW)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.cbMixedCustomer)
        Me.GroupBox2.Location = New System.Drawing.Point(987, 93)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(429, 498)
        Me.GroupBox2.TabIndex = 251
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "收货方"
        '
        'btnSelectCF
        '
        Me.btnSelectCF.Location = New System.Drawing.Point(369, 29)
        Me.btnSelectCF.Name = "btnSelectCF"
        Me.btnSelectCF.Size = New System.Drawing.Size(33, 23)
        Me.btnSelectCF.TabIndex = 256
        Me.btnSelectCF.Text = "..."
        Me.btnSelectCF.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(32, 34)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(53, 12)
        Me.Label16.TabIndex = 232
        Me.Label16.Text = "客户工厂"
        '
        'txtCF
        '
        Me.txtCF.Location = New System.Drawing.Point(103, 31)
        Me.txtCF.Name = "txtCF"
        Me.txtCF.ReadOnly = True
        Me.txtCF.Size = New System.Drawing.Size(260, 21)
        Me.txtCF.TabIndex = 231
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(32, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 12)
        Me.Label4.TabIndex = 218
        Me.Label4.Text = "地址"
        '
        'txtCF_Address
        '
        Me.txtCF_Address.Location = New System.Drawing.Point(103, 58)
        Me.txtCF_Address.Multiline = True
        Me.txtCF_Address.Name = "txtCF_Address"
        Me.txtCF_Address.Size = New System.Drawing.Size(260, 85)
        Me.txtCF_Address.TabIndex = 213
        '
        'txtReceiverRemark
        '
        Me.txtReceiverRemark.Location = New System.Drawing.Point(103, 241)
        Me.txtReceiverRemark.MaxLength = 100
        Me.txtReceiverRemark.Multiline = True
        Me.txtReceiverRemark.Name = "txtReceiverRemark"
        Me.txtReceiverRemark.Size = New System.Drawing.Size(261, 88)
        Me.txtReceiverRemark.TabIndex = 212
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(32, 244)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(65, 12)
        Me.Label22.TabIndex = 216
        Me.Label22.Text = "收货方备注"
        '
        'cbMixedCustomer
        '
        Me.cbMixedCustomer.AutoSize = True
        Me.cbMixedCustomer.Location = New System.Drawing.Point(33, 161)
        Me.cbMixedCustomer.Name = "cbMixedCustomer"
        Me.cbMixedCustomer.Size = New System.Drawing.Size(96, 16)
        Me.cbMixedCustomer.TabIndex = 2
        Me.cbMixedCustomer.Text = "多个客户共用"
        Me.cbMixedCustomer.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(36, 31)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 12)
        Me.Label7.TabIndex = 230
        Me.Label7.Text = "发往国内/外"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rbAbroadF)
        Me.Panel2.Controls.Add(Me.rbAbroadT)
        Me.Panel2.Location = New System.Drawing.Point(125, 26)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(200, 22)
        Me.Panel2.TabIndex = 229
        '
        'rbAbroadF
        '
        Me.rbAbroadF.AutoSize = True
        Me.rbAbroadF.Checked = True
        Me.rbAbroadF.Location = New System.Drawing.Point(80, 3)
        Me.rbAbroadF.Name = "rbAbroadF"
        Me.rbAbroadF.Size = New System.Drawing.Size(47, 16)
        Me.rbAbroadF.TabIndex = 1
        Me.rbAbroadF.TabStop = True
        Me.rbAbroadF.Text = "国内"
        Me.rbAbroadF.UseVisualStyleBackColor = True
        '
        'rbAbroadT
        '
        Me.rbAbroadT.AutoSize = True
        Me.rbAbroadT.Location = New System.Drawing.Point(3, 3)
        Me.rbAbroadT.Name = "rbAbroadT"
        Me.rbAbroadT.Size = New System.Drawing.Size(47, 16)
        Me.rbAbroadT.TabIndex = 0
        Me.rbAbroadT.Text = "国外"
        Me.rbAbroadT.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cbTruckLeft)
        Me.GroupBox3.Controls.Add(Me.txtLicencePlateNo)
        Me.GroupBox3.Controls.Add(Me.Label26)
        Me.GroupBox3.Controls.Add(Me.Panel5)
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.Panel1)
        Me.GroupBox3.Controls.Add(Me.Label24)
        Me.GroupBox3.Controls.Add(Me.txtDriverTel)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.txtDriver)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Panel2)
        Me.GroupBox3.Controls.Add(Me.cboDT)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.txtContract_No)
        Me.GroupBox3.Controls.Add(Me.txtDCNo)
        Me.GroupBox3.Controls.Add(Me.txtDeliveryRemark)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.cboLC)
        Me.GroupBox3.Controls.Add(Me.txtCheckNo)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.txtETA)
        Me.GroupBox3.Location = New System.Drawing.Point(507, 93)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(420, 498)
        Me.GroupBox3.TabIndex = 252
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "物流公司/物流"
        '
        'cbTruckLeft
        '
        Me.cbTruckLeft.AutoSize = True
        Me.cbTruckLeft.Location = New System.Drawing.Point(123, 416)
        Me.cbTruckLeft.Name = "cbTruckLeft"
        Me.cbTruckLeft.Size = New System.Drawing.Size(108, 16)
        Me.cbTruckLeft.TabIndex = 259
        Me.cbTruckLeft.Text = "货车已离开工厂"
        Me.cbTruckLeft.UseVisualStyleBackColor = True
        '
        'txtLicencePlateNo
        '
        Me.txtLicencePlateNo.Location = New System.Drawing.Point(123, 389)
        Me.txtLicencePlateNo.MaxLength = 50
        Me.txtLicencePlateNo.Name = "txtLicencePlateNo"
        Me.txtLicencePlateNo.Size = New System.Drawing.Size(232, 21)
        Me.txtLicencePlateNo.TabIndex = 257
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(37, 392)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(29, 12)
        Me.Label26.TabIndex = 258
        Me.Label26.Text = "车牌"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.rbReplenishT)
        Me.Panel5.Controls.Add(Me.rbReplenishF)
        Me.Panel5.Location = New System.Drawing.Point(123, 84)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(200, 24)
        Me.Panel5.TabIndex = 256
        '
        'rbReplenishT
        '
        Me.rbReplenishT.AutoSize = True
        Me.rbReplenishT.Location = New System.Drawing.Point(80, 4)
        Me.rbReplenishT.Name = "rbReplenishT"
        Me.rbReplenishT.Size = New System.Drawing.Size(71, 16)
        Me.rbReplenishT.TabIndex = 1
        Me.rbReplenishT.Text = "退货补货"
        Me.rbReplenishT.UseVisualStyleBackColor = True
        '
        'rbReplenishF
        '
        Me.rbReplenishF.AutoSize = True
        Me.rbReplenishF.Checked = True
        Me.rbReplenishF.Location = New System.Drawing.Point(3, 4)
        Me.rbReplenishF.Name = "rbReplenishF"
        Me.rbReplenishF.Size = New System.Drawing.Size(71, 16)
        Me.rbReplenishF.TabIndex = 0
        Me.rbReplenishF.TabStop = True
        Me.rbReplenishF.Text = "正常发货"
        Me.rbReplenishF.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(37, 90)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(59, 12)
        Me.Label23.TabIndex = 255
        Me.Label23.Text = "发货/补货"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rbBackUp)
        Me.Panel1.Controls.Add(Me.rbMassT)
        Me.Panel1.Controls.Add(Me.rbMassF)
        Me.Panel1.Location = New System.Drawing.Point(125, 54)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(230, 24)
        Me.Panel1.TabIndex = 254
        '
        'rbBackUp
        '
        Me.rbBackUp.AutoSize = True
        Me.rbBackUp.Location = New System.Drawing.Point(153, 3)
        Me.rbBackUp.Name = "rbBackUp"
        Me.rbBackUp.Size = New System.Drawing.Size(47, 16)
        Me.rbBackUp.TabIndex = 1
        Me.rbBackUp.Text = "备品"
        Me.rbBackUp.UseVisualStyleBackColor = True
        '
        'rbMassT
        '
        Me.rbMassT.AutoSize = True
        Me.rbMassT.Checked = True
        Me.rbMassT.Location = New System.Drawing.Point(80, 4)
        Me.rbMassT.Name = "rbMassT"
        Me.rbMassT.Size = New System.Drawing.Size(47, 16)
        Me.rbMassT.TabIndex = 1
        Me.rbMassT.TabStop = True
        Me.rbMassT.Text = "批量"
        Me.rbMassT.UseVisualStyleBackColor = True
        '
        'rbMassF
        '
        Me.rbMassF.AutoSize = True
        Me.rbMassF.Location = New System.Drawing.Point(3, 4)
        Me.rbMassF.Name = "rbMassF"
        Me.rbMassF.Size = New System.Drawing.Size(47, 16)
        Me.rbMassF.TabIndex = 0
        Me.rbMassF.Text = "样品"
        Me.rbMassF.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(36, 61)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(59, 12)
        Me.Label24.TabIndex = 253
        Me.Label24.Text = "样品/批量"
        '
        'txtDriverTel
        '
        Me.txtDriverTel.Location = New System.Drawing.Point(124, 362)
        Me.txtDriverTel.MaxLength = 50
        Me.txtDriverTel.Name = "txtDriverTel"
        Me.txtDriverTel.Size = New System.Drawing.Size(232, 21)
        Me.txtDriverTel.TabIndex = 249
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(36, 365)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(29, 12)
        Me.Label10.TabIndex = 250
        Me.Label10.Text = "电话"
        '
        'txtDriver
        '
        Me.txtDriver.Location = New System.Drawing.Point(124, 335)
        Me.txtDriver.MaxLength = 50
        Me.txtDriver.Name = "txtDriver"
        Me.txtDriver.Size = New System.Drawing.Size(232, 21)
        Me.txtDriver.TabIndex = 247
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(36, 338)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 12)
        Me.Label2.TabIndex = 248
        Me.Label2.Text = "司机/联系人"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(608, 33)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(53, 12)
        Me.Label19.TabIndex = 215
        Me.Label19.Text = "装车时间"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtpLoadTime
        '
        Me.dtpLoadTime.CustomFormat = "MM'月'dd'日 'HH '时' mm '分'"
        Me.dtpLoadTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpLoadTime.Location = New System.Drawing.Point(673, 30)
        Me.dtpLoadTime.Name = "dtpLoadTime"
        Me.dtpLoadTime.Size = New System.Drawing.Size(262, 21)
        Me.dtpLoadTime.TabIndex = 211
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(1290, 33)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(29, 12)
        Me.Label20.TabIndex = 216
        Me.Label20.Text = "编辑"
        '
        'txtEditor
        '
        Me.txtEditor.Location = New System.Drawing.Point(1326, 30)
        Me.txtEditor.MaxLength = 100
        Me.txtEditor.Name = "txtEditor"
        Me.txtEditor.ReadOnly = True
        Me.txtEditor.Size = New System.Drawing.Size(90, 21)
        Me.txtEditor.TabIndex = 212
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(1225, 612)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 255
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(1341, 612)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 255
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'dtpShipingDate
        '
        Me.dtpShipingDate.CustomFormat = "yyyy'年'MM'月'dd'日"
        Me.dtpShipingDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpShipingDate.Location = New System.Drawing.Point(1048, 30)
        Me.dtpShipingDate.Name = "dtpShipingDate"
        Me.dtpShipingDate.Size = New System.Drawing.Size(123, 21)
        Me.dtpShipingDate.TabIndex = 256
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(983, 33)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(29, 12)
        Me.Label25.TabIndex = 257
        Me.Label25.Text = "船期"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(933, 100)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 254
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(453, 100)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 251
        Me.PictureBox1.TabStop = False
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(25, 603)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(41, 12)
        Me.Label27.TabIndex = 259
        Me.Label27.Text = "付费方"
        '
        'cboFeeMethod
        '
        Me.cboFeeMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFeeMethod.FormattingEnabled = True
        Me.cboFeeMethod.Items.AddRange(New Object() {"我方付费", "客户付费"})
        Me.cboFeeMethod.Location = New System.Drawing.Point(72, 600)
        Me.cboFeeMethod.Name = "cboFeeMethod"
        Me.cboFeeMethod.Size = New System.Drawing.Size(112, 20)
        Me.cboFeeMethod.TabIndex = 258
        '
        'txtFee
        '
        Me.txtFee.Location = New System.Drawing.Point(296, 599)
        Me.txtFee.MaxLength = 50
        Me.txtFee.Name = "txtFee"
        Me.txtFee.Size = New System.Drawing.Size(113, 21)
        Me.txtFee.TabIndex = 260
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(226, 603)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(53, 12)
        Me.Label28.TabIndex = 261
        Me.Label28.Text = "物流费用"
        '
        'dtpArrive
        '
        Me.dtpArrive.CustomFormat = "yyyy'年'MM'月'dd'日"
        Me.dtpArrive.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpArrive.Location = New System.Drawing.Point(572, 603)
        Me.dtpArrive.Name = "dtpArrive"
        Me.dtpArrive.Size = New System.Drawing.Size(123, 21)
        Me.dtpArrive.TabIndex = 262
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(507, 606)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(53, 12)
        Me.Label29.TabIndex = 263
        Me.Label29.Text = "到货日期"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnWiseUpdate
        '
        Me.btnWiseUpdate.Location = New System.Drawing.Point(113, 57)
        Me.btnWiseUpdate.Name = "btnWiseUpdate"
        Me.btnWiseUpdate.Size = New System.Drawing.Size(69, 23)
        Me.btnWiseUpdate.TabIndex = 264
        Me.btnWiseUpdate.Text = "智能更正"
        Me.btnWiseUpdate.UseVisualStyleBackColor = True
        '
        'frmDeliveryEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1449, 647)
        Me.Controls.Add(Me.btnWiseUpdate)
        Me.Controls.Add(Me.dtpArrive)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.txtFee)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.cboFeeMethod)
        Me.Controls.Add(Me.dtpShipingDate)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.dtpLoadTime)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.dtpDate)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtEditor)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.txtTrackNo)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDeliveryEditor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "发货物流信息编辑 "
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtContract_No As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label17 As Label
    Friend WithEvents cboDT As ComboBox
    Friend WithEvents Label18 As Label
    Friend WithEvents cboLC As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents rbAWF As RadioButton
    Friend WithEvents rbAWT As RadioButton
    Friend WithEvents cboAW As ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents txtETA As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents txtDCNo As TextBox
    Friend WithEvents txtCheckNo As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents cboCompany As ComboBox
    Friend WithEvents Label8 As Label
    Friend WithEvents txtDeliveryRemark As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents dtpDate As DateTimePicker
    Friend WithEvents Label1 As Label
    Friend WithEvents txtTrackNo As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cbMixedCompanyService As CheckBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtCF_Address As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents cbMixedCustomer As CheckBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents rbAbroadF As RadioButton
    Friend WithEvents rbAbroadT As RadioButton
    Friend WithEvents txtSenderRemark As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents txtCF As TextBox
    Friend WithEvents txtReceiverRemark As TextBox
    Friend WithEvents Label22 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents txtDriver As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtDriverTel As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents Label19 As Label
    Friend WithEvents dtpLoadTime As DateTimePicker
    Friend WithEvents Label20 As Label
    Friend WithEvents txtEditor As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnSelectCF As Button
    Friend WithEvents Panel5 As Panel
    Friend WithEvents rbReplenishT As RadioButton
    Friend WithEvents rbReplenishF As RadioButton
    Friend WithEvents Label23 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents rbMassT As RadioButton
    Friend WithEvents rbMassF As RadioButton
    Friend WithEvents Label24 As Label
    Friend WithEvents dtpShipingDate As DateTimePicker
    Friend WithEvents Label25 As Label
    Friend WithEvents cboBu As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents txtLicencePlateNo As TextBox
    Friend WithEvents Label26 As Label
    Friend WithEvents cbTruckLeft As CheckBox
    Friend WithEvents Label27 As Label
    Friend WithEvents cboFeeMethod As ComboBox
    Friend WithEvents txtFee As TextBox
    Friend WithEvents Label28 As Label
    Friend WithEvents rbBackUp As RadioButton
    Friend WithEvents dtpArrive As DateTimePicker
    Friend WithEvents Label29 As Label
    Friend WithEvents btnWiseUpdate As Button
End Class
