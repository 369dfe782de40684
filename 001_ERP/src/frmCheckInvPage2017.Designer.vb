<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCheckInvPage2017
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
        Me.C1SplitContainer1 = New C1.Win.C1SplitContainer.C1SplitContainer()
        Me.C1SplitterPanel1 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.txtBu = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtExer = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtAcType = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtWarehouse = New System.Windows.Forms.TextBox()
        Me.lblWarehouse = New System.Windows.Forms.Label()
        Me.C1SplitterPanel2 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.txtManuLotno = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.cbLotNo = New System.Windows.Forms.CheckBox()
        Me.fgLotNo = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cboSubIst = New System.Windows.Forms.ComboBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.cboIst = New System.Windows.Forms.ComboBox()
        Me.btnPrintCheckTag = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.fgInv = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cbSame = New System.Windows.Forms.CheckBox()
        Me.txtNo = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtStorageArea = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtSumRemark = New System.Windows.Forms.TextBox()
        Me.btnSumRemark = New System.Windows.Forms.Button()
        Me.txtPS_ID = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cbSameItemWarning = New System.Windows.Forms.CheckBox()
        Me.cnDiscreteQty = New C1.Win.C1Input.C1NumericEdit()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cnQtyPerContainer = New C1.Win.C1Input.C1NumericEdit()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cnSingleWeight = New C1.Win.C1Input.C1NumericEdit()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.rbCount = New System.Windows.Forms.RadioButton()
        Me.rbWeight = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rbGoodStatus = New System.Windows.Forms.RadioButton()
        Me.rbNGStatus = New System.Windows.Forms.RadioButton()
        Me.rbBackStatus = New System.Windows.Forms.RadioButton()
        Me.txtItem_ID = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtRemark = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cneQty = New C1.Win.C1Input.C1NumericEdit()
        Me.cnePackageN = New C1.Win.C1Input.C1NumericEdit()
        Me.btnSaveRec = New System.Windows.Forms.Button()
        Me.btnSelectIV = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtUnitExchange = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtUnit = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtVer = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtSpec = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtItem = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtDrawNo = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtScan = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtItem_Name = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.C1SplitterPanel3 = New C1.Win.C1SplitContainer.C1SplitterPanel()
        Me.fgCI = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitContainer1.SuspendLayout()
        Me.C1SplitterPanel1.SuspendLayout()
        Me.C1SplitterPanel2.SuspendLayout()
        CType(Me.fgLotNo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgInv, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cnDiscreteQty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cnQtyPerContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.cnSingleWeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.cneQty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cnePackageN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitterPanel3.SuspendLayout()
        CType(Me.fgCI, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1SplitContainer1
        '
        Me.C1SplitContainer1.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.C1SplitContainer1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.C1SplitContainer1.CollapsingCueColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.C1SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1SplitContainer1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.C1SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.C1SplitContainer1.Name = "C1SplitContainer1"
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel1)
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel2)
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel3)
        Me.C1SplitContainer1.Size = New System.Drawing.Size(1370, 749)
        Me.C1SplitContainer1.TabIndex = 1
        '
        'C1SplitterPanel1
        '
        Me.C1SplitterPanel1.Controls.Add(Me.txtBu)
        Me.C1SplitterPanel1.Controls.Add(Me.Label14)
        Me.C1SplitterPanel1.Controls.Add(Me.txtExer)
        Me.C1SplitterPanel1.Controls.Add(Me.Label2)
        Me.C1SplitterPanel1.Controls.Add(Me.txtAcType)
        Me.C1SplitterPanel1.Controls.Add(Me.Label1)
        Me.C1SplitterPanel1.Controls.Add(Me.txtWarehouse)
        Me.C1SplitterPanel1.Controls.Add(Me.lblWarehouse)
        Me.C1SplitterPanel1.Height = 63
        Me.C1SplitterPanel1.Location = New System.Drawing.Point(0, 0)
        Me.C1SplitterPanel1.Name = "C1SplitterPanel1"
        Me.C1SplitterPanel1.Size = New System.Drawing.Size(1370, 63)
        Me.C1SplitterPanel1.SizeRatio = 8.396R
        Me.C1SplitterPanel1.TabIndex = 0
        '
        'txtBu
        '
        Me.txtBu.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtBu.Location = New System.Drawing.Point(407, 13)
        Me.txtBu.Name = "txtBu"
        Me.txtBu.ReadOnly = True
        Me.txtBu.Size = New System.Drawing.Size(164, 32)
        Me.txtBu.TabIndex = 7
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(360, 21)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(29, 12)
        Me.Label14.TabIndex = 6
        Me.Label14.Text = "业务"
        '
        'txtExer
        '
        Me.txtExer.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtExer.Location = New System.Drawing.Point(906, 13)
        Me.txtExer.Name = "txtExer"
        Me.txtExer.Size = New System.Drawing.Size(131, 32)
        Me.txtExer.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(859, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "盘存员"
        '
        'txtAcType
        '
        Me.txtAcType.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtAcType.Location = New System.Drawing.Point(675, 13)
        Me.txtAcType.Name = "txtAcType"
        Me.txtAcType.ReadOnly = True
        Me.txtAcType.Size = New System.Drawing.Size(164, 32)
        Me.txtAcType.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(616, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "库存类型"
        '
        'txtWarehouse
        '
        Me.txtWarehouse.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtWarehouse.Location = New System.Drawing.Point(71, 13)
        Me.txtWarehouse.Name = "txtWarehouse"
        Me.txtWarehouse.ReadOnly = True
        Me.txtWarehouse.Size = New System.Drawing.Size(262, 32)
        Me.txtWarehouse.TabIndex = 1
        '
        'lblWarehouse
        '
        Me.lblWarehouse.AutoSize = True
        Me.lblWarehouse.Location = New System.Drawing.Point(24, 21)
        Me.lblWarehouse.Name = "lblWarehouse"
        Me.lblWarehouse.Size = New System.Drawing.Size(29, 12)
        Me.lblWarehouse.TabIndex = 0
        Me.lblWarehouse.Text = "仓库"
        '
        'C1SplitterPanel2
        '
        Me.C1SplitterPanel2.Controls.Add(Me.TextBox2)
        Me.C1SplitterPanel2.Controls.Add(Me.TextBox1)
        Me.C1SplitterPanel2.Controls.Add(Me.Label24)
        Me.C1SplitterPanel2.Controls.Add(Me.Button1)
        Me.C1SplitterPanel2.Controls.Add(Me.txtManuLotno)
        Me.C1SplitterPanel2.Controls.Add(Me.Label23)
        Me.C1SplitterPanel2.Controls.Add(Me.cbLotNo)
        Me.C1SplitterPanel2.Controls.Add(Me.fgLotNo)
        Me.C1SplitterPanel2.Controls.Add(Me.cboSubIst)
        Me.C1SplitterPanel2.Controls.Add(Me.btnDelete)
        Me.C1SplitterPanel2.Controls.Add(Me.cboIst)
        Me.C1SplitterPanel2.Controls.Add(Me.btnPrintCheckTag)
        Me.C1SplitterPanel2.Controls.Add(Me.Label17)
        Me.C1SplitterPanel2.Controls.Add(Me.fgInv)
        Me.C1SplitterPanel2.Controls.Add(Me.cbSame)
        Me.C1SplitterPanel2.Controls.Add(Me.txtNo)
        Me.C1SplitterPanel2.Controls.Add(Me.Label13)
        Me.C1SplitterPanel2.Controls.Add(Me.txtStorageArea)
        Me.C1SplitterPanel2.Controls.Add(Me.Label22)
        Me.C1SplitterPanel2.Controls.Add(Me.txtSumRemark)
        Me.C1SplitterPanel2.Controls.Add(Me.btnSumRemark)
        Me.C1SplitterPanel2.Controls.Add(Me.txtPS_ID)
        Me.C1SplitterPanel2.Controls.Add(Me.Label21)
        Me.C1SplitterPanel2.Controls.Add(Me.cbSameItemWarning)
        Me.C1SplitterPanel2.Controls.Add(Me.cnDiscreteQty)
        Me.C1SplitterPanel2.Controls.Add(Me.Label20)
        Me.C1SplitterPanel2.Controls.Add(Me.cnQtyPerContainer)
        Me.C1SplitterPanel2.Controls.Add(Me.Label19)
        Me.C1SplitterPanel2.Controls.Add(Me.Panel2)
        Me.C1SplitterPanel2.Controls.Add(Me.Panel1)
        Me.C1SplitterPanel2.Controls.Add(Me.txtItem_ID)
        Me.C1SplitterPanel2.Controls.Add(Me.Label16)
        Me.C1SplitterPanel2.Controls.Add(Me.txtRemark)
        Me.C1SplitterPanel2.Controls.Add(Me.Label15)
        Me.C1SplitterPanel2.Controls.Add(Me.cneQty)
        Me.C1SplitterPanel2.Controls.Add(Me.cnePackageN)
        Me.C1SplitterPanel2.Controls.Add(Me.btnSaveRec)
        Me.C1SplitterPanel2.Controls.Add(Me.btnSelectIV)
        Me.C1SplitterPanel2.Controls.Add(Me.Label12)
        Me.C1SplitterPanel2.Controls.Add(Me.Label11)
        Me.C1SplitterPanel2.Controls.Add(Me.txtUnitExchange)
        Me.C1SplitterPanel2.Controls.Add(Me.Label10)
        Me.C1SplitterPanel2.Controls.Add(Me.txtUnit)
        Me.C1SplitterPanel2.Controls.Add(Me.Label9)
        Me.C1SplitterPanel2.Controls.Add(Me.txtVer)
        Me.C1SplitterPanel2.Controls.Add(Me.Label8)
        Me.C1SplitterPanel2.Controls.Add(Me.txtSpec)
        Me.C1SplitterPanel2.Controls.Add(Me.Label7)
        Me.C1SplitterPanel2.Controls.Add(Me.txtItem)
        Me.C1SplitterPanel2.Controls.Add(Me.Label6)
        Me.C1SplitterPanel2.Controls.Add(Me.txtDrawNo)
        Me.C1SplitterPanel2.Controls.Add(Me.Label5)
        Me.C1SplitterPanel2.Controls.Add(Me.txtScan)
        Me.C1SplitterPanel2.Controls.Add(Me.Label4)
        Me.C1SplitterPanel2.Controls.Add(Me.txtItem_Name)
        Me.C1SplitterPanel2.Controls.Add(Me.Label3)
        Me.C1SplitterPanel2.Height = 512
        Me.C1SplitterPanel2.KeepRelativeSize = False
        Me.C1SplitterPanel2.Location = New System.Drawing.Point(0, 88)
        Me.C1SplitterPanel2.Name = "C1SplitterPanel2"
        Me.C1SplitterPanel2.Resizable = False
        Me.C1SplitterPanel2.Size = New System.Drawing.Size(1370, 491)
        Me.C1SplitterPanel2.SizeRatio = 66.768R
        Me.C1SplitterPanel2.TabIndex = 1
        Me.C1SplitterPanel2.Text = "盘存输入"
        '
        'TextBox2
        '
        Me.TextBox2.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox2.Location = New System.Drawing.Point(802, 310)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(133, 32)
        Me.TextBox2.TabIndex = 68
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(726, 310)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(70, 32)
        Me.TextBox1.TabIndex = 67
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(655, 326)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(65, 12)
        Me.Label24.TabIndex = 66
        Me.Label24.Text = "对应产成品"
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button1.Location = New System.Drawing.Point(941, 310)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(81, 34)
        Me.Button1.TabIndex = 65
        Me.Button1.Text = "手工输入"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtManuLotno
        '
        Me.txtManuLotno.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtManuLotno.Location = New System.Drawing.Point(397, 315)
        Me.txtManuLotno.Name = "txtManuLotno"
        Me.txtManuLotno.Size = New System.Drawing.Size(242, 32)
        Me.txtManuLotno.TabIndex = 64
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(323, 326)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(53, 12)
        Me.Label23.TabIndex = 63
        Me.Label23.Text = "生产批次"
        '
        'cbLotNo
        '
        Me.cbLotNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbLotNo.AutoSize = True
        Me.cbLotNo.Checked = True
        Me.cbLotNo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbLotNo.Location = New System.Drawing.Point(832, 3)
        Me.cbLotNo.Name = "cbLotNo"
        Me.cbLotNo.Size = New System.Drawing.Size(84, 16)
        Me.cbLotNo.TabIndex = 62
        Me.cbLotNo.Text = "选择批次号"
        Me.cbLotNo.UseVisualStyleBackColor = True
        '
        'fgLotNo
        '
        Me.fgLotNo.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgLotNo.AllowEditing = False
        Me.fgLotNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fgLotNo.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgLotNo.Location = New System.Drawing.Point(922, 3)
        Me.fgLotNo.Name = "fgLotNo"
        Me.fgLotNo.Rows.DefaultSize = 20
        Me.fgLotNo.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgLotNo.Size = New System.Drawing.Size(436, 182)
        Me.fgLotNo.TabIndex = 61
        '
        'cboSubIst
        '
        Me.cboSubIst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubIst.FormattingEnabled = True
        Me.cboSubIst.Location = New System.Drawing.Point(787, 212)
        Me.cboSubIst.Name = "cboSubIst"
        Me.cboSubIst.Size = New System.Drawing.Size(130, 20)
        Me.cboSubIst.TabIndex = 59
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnDelete.Location = New System.Drawing.Point(1204, 451)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(88, 32)
        Me.btnDelete.TabIndex = 58
        Me.btnDelete.Text = "删除"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'cboIst
        '
        Me.cboIst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboIst.FormattingEnabled = True
        Me.cboIst.Location = New System.Drawing.Point(614, 212)
        Me.cboIst.Name = "cboIst"
        Me.cboIst.Size = New System.Drawing.Size(167, 20)
        Me.cboIst.TabIndex = 57
        '
        'btnPrintCheckTag
        '
        Me.btnPrintCheckTag.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrintCheckTag.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrintCheckTag.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnPrintCheckTag.Location = New System.Drawing.Point(997, 447)
        Me.btnPrintCheckTag.Name = "btnPrintCheckTag"
        Me.btnPrintCheckTag.Size = New System.Drawing.Size(201, 41)
        Me.btnPrintCheckTag.TabIndex = 47
        Me.btnPrintCheckTag.Text = "打印盘点标签"
        Me.btnPrintCheckTag.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(365, 3)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(47, 12)
        Me.Label17.TabIndex = 56
        Me.Label17.Text = "ERP库存"
        '
        'fgInv
        '
        Me.fgInv.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgInv.AllowEditing = False
        Me.fgInv.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fgInv.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgInv.Location = New System.Drawing.Point(422, 3)
        Me.fgInv.Name = "fgInv"
        Me.fgInv.Rows.DefaultSize = 20
        Me.fgInv.Size = New System.Drawing.Size(379, 107)
        Me.fgInv.TabIndex = 55
        '
        'cbSame
        '
        Me.cbSame.AutoSize = True
        Me.cbSame.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cbSame.Location = New System.Drawing.Point(297, 84)
        Me.cbSame.Name = "cbSame"
        Me.cbSame.Size = New System.Drawing.Size(117, 26)
        Me.cbSame.TabIndex = 54
        Me.cbSame.Text = "库存吻合"
        Me.cbSame.UseVisualStyleBackColor = True
        Me.cbSame.Visible = False
        '
        'txtNo
        '
        Me.txtNo.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtNo.Location = New System.Drawing.Point(423, 207)
        Me.txtNo.Name = "txtNo"
        Me.txtNo.Size = New System.Drawing.Size(111, 32)
        Me.txtNo.TabIndex = 53
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(376, 218)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(41, 12)
        Me.Label13.TabIndex = 52
        Me.Label13.Text = "序号No"
        '
        'txtStorageArea
        '
        Me.txtStorageArea.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStorageArea.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtStorageArea.Location = New System.Drawing.Point(931, 207)
        Me.txtStorageArea.Name = "txtStorageArea"
        Me.txtStorageArea.Size = New System.Drawing.Size(0, 32)
        Me.txtStorageArea.TabIndex = 51
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(545, 218)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(59, 12)
        Me.Label22.TabIndex = 50
        Me.Label22.Text = "区域/库位"
        '
        'txtSumRemark
        '
        Me.txtSumRemark.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSumRemark.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtSumRemark.Location = New System.Drawing.Point(746, 380)
        Me.txtSumRemark.Name = "txtSumRemark"
        Me.txtSumRemark.Size = New System.Drawing.Size(128, 32)
        Me.txtSumRemark.TabIndex = 49
        '
        'btnSumRemark
        '
        Me.btnSumRemark.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSumRemark.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSumRemark.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSumRemark.Location = New System.Drawing.Point(746, 348)
        Me.btnSumRemark.Name = "btnSumRemark"
        Me.btnSumRemark.Size = New System.Drawing.Size(128, 32)
        Me.btnSumRemark.TabIndex = 48
        Me.btnSumRemark.Text = "备注求和"
        Me.btnSumRemark.UseVisualStyleBackColor = True
        '
        'txtPS_ID
        '
        Me.txtPS_ID.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtPS_ID.Location = New System.Drawing.Point(83, 64)
        Me.txtPS_ID.Name = "txtPS_ID"
        Me.txtPS_ID.ReadOnly = True
        Me.txtPS_ID.Size = New System.Drawing.Size(187, 32)
        Me.txtPS_ID.TabIndex = 47
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(24, 72)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(35, 12)
        Me.Label21.TabIndex = 46
        Me.Label21.Text = "PS_ID"
        '
        'cbSameItemWarning
        '
        Me.cbSameItemWarning.AutoSize = True
        Me.cbSameItemWarning.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cbSameItemWarning.Location = New System.Drawing.Point(26, 430)
        Me.cbSameItemWarning.Name = "cbSameItemWarning"
        Me.cbSameItemWarning.Size = New System.Drawing.Size(271, 26)
        Me.cbSameItemWarning.TabIndex = 43
        Me.cbSameItemWarning.Text = "保存选项：重复物料警告"
        Me.cbSameItemWarning.UseVisualStyleBackColor = True
        '
        'cnDiscreteQty
        '
        Me.cnDiscreteQty.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cnDiscreteQty.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.cnDiscreteQty.Location = New System.Drawing.Point(769, 255)
        Me.cnDiscreteQty.Name = "cnDiscreteQty"
        Me.cnDiscreteQty.Size = New System.Drawing.Size(94, 30)
        Me.cnDiscreteQty.TabIndex = 2
        Me.cnDiscreteQty.Tag = Nothing
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(716, 266)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(47, 12)
        Me.Label20.TabIndex = 41
        Me.Label20.Text = "+  散件"
        '
        'cnQtyPerContainer
        '
        Me.cnQtyPerContainer.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cnQtyPerContainer.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.cnQtyPerContainer.Location = New System.Drawing.Point(614, 255)
        Me.cnQtyPerContainer.Name = "cnQtyPerContainer"
        Me.cnQtyPerContainer.Size = New System.Drawing.Size(94, 30)
        Me.cnQtyPerContainer.TabIndex = 1
        Me.cnQtyPerContainer.Tag = Nothing
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(531, 266)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(77, 12)
        Me.Label19.TabIndex = 39
        Me.Label19.Text = "* 每容器数量"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.cnSingleWeight)
        Me.Panel2.Controls.Add(Me.Label18)
        Me.Panel2.Controls.Add(Me.rbCount)
        Me.Panel2.Controls.Add(Me.rbWeight)
        Me.Panel2.Location = New System.Drawing.Point(422, 154)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(388, 31)
        Me.Panel2.TabIndex = 38
        '
        'cnSingleWeight
        '
        Me.cnSingleWeight.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cnSingleWeight.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.cnSingleWeight.Location = New System.Drawing.Point(271, 2)
        Me.cnSingleWeight.Name = "cnSingleWeight"
        Me.cnSingleWeight.Size = New System.Drawing.Size(88, 30)
        Me.cnSingleWeight.TabIndex = 41
        Me.cnSingleWeight.Tag = Nothing
        Me.cnSingleWeight.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.DropDown
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(215, 11)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(53, 12)
        Me.Label18.TabIndex = 32
        Me.Label18.Text = "单重(克)"
        '
        'rbCount
        '
        Me.rbCount.AutoSize = True
        Me.rbCount.Checked = True
        Me.rbCount.Location = New System.Drawing.Point(124, 9)
        Me.rbCount.Name = "rbCount"
        Me.rbCount.Size = New System.Drawing.Size(47, 16)
        Me.rbCount.TabIndex = 0
        Me.rbCount.TabStop = True
        Me.rbCount.Text = "点数"
        Me.rbCount.UseVisualStyleBackColor = True
        '
        'rbWeight
        '
        Me.rbWeight.AutoSize = True
        Me.rbWeight.Location = New System.Drawing.Point(29, 9)
        Me.rbWeight.Name = "rbWeight"
        Me.rbWeight.Size = New System.Drawing.Size(47, 16)
        Me.rbWeight.TabIndex = 0
        Me.rbWeight.Text = "称重"
        Me.rbWeight.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rbGoodStatus)
        Me.Panel1.Controls.Add(Me.rbNGStatus)
        Me.Panel1.Controls.Add(Me.rbBackStatus)
        Me.Panel1.Location = New System.Drawing.Point(423, 117)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(401, 31)
        Me.Panel1.TabIndex = 37
        '
        'rbGoodStatus
        '
        Me.rbGoodStatus.AutoSize = True
        Me.rbGoodStatus.Checked = True
        Me.rbGoodStatus.Location = New System.Drawing.Point(28, 8)
        Me.rbGoodStatus.Name = "rbGoodStatus"
        Me.rbGoodStatus.Size = New System.Drawing.Size(71, 16)
        Me.rbGoodStatus.TabIndex = 33
        Me.rbGoodStatus.TabStop = True
        Me.rbGoodStatus.Text = "合格批次"
        Me.rbGoodStatus.UseVisualStyleBackColor = True
        '
        'rbNGStatus
        '
        Me.rbNGStatus.AutoSize = True
        Me.rbNGStatus.Location = New System.Drawing.Point(258, 8)
        Me.rbNGStatus.Name = "rbNGStatus"
        Me.rbNGStatus.Size = New System.Drawing.Size(83, 16)
        Me.rbNGStatus.TabIndex = 34
        Me.rbNGStatus.Text = "不合格批次"
        Me.rbNGStatus.UseVisualStyleBackColor = True
        '
        'rbBackStatus
        '
        Me.rbBackStatus.AutoSize = True
        Me.rbBackStatus.Location = New System.Drawing.Point(145, 8)
        Me.rbBackStatus.Name = "rbBackStatus"
        Me.rbBackStatus.Size = New System.Drawing.Size(71, 16)
        Me.rbBackStatus.TabIndex = 35
        Me.rbBackStatus.Text = "备品批次"
        Me.rbBackStatus.UseVisualStyleBackColor = True
        '
        'txtItem_ID
        '
        Me.txtItem_ID.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtItem_ID.Location = New System.Drawing.Point(83, 102)
        Me.txtItem_ID.Name = "txtItem_ID"
        Me.txtItem_ID.ReadOnly = True
        Me.txtItem_ID.Size = New System.Drawing.Size(187, 32)
        Me.txtItem_ID.TabIndex = 32
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(24, 110)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(47, 12)
        Me.Label16.TabIndex = 31
        Me.Label16.Text = "Item_ID"
        '
        'txtRemark
        '
        Me.txtRemark.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRemark.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtRemark.Location = New System.Drawing.Point(397, 353)
        Me.txtRemark.Multiline = True
        Me.txtRemark.Name = "txtRemark"
        Me.txtRemark.Size = New System.Drawing.Size(332, 59)
        Me.txtRemark.TabIndex = 4
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(345, 364)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(29, 12)
        Me.Label15.TabIndex = 29
        Me.Label15.Text = "备注"
        '
        'cneQty
        '
        Me.cneQty.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cneQty.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.cneQty.Location = New System.Drawing.Point(953, 255)
        Me.cneQty.Name = "cneQty"
        Me.cneQty.ReadOnly = True
        Me.cneQty.Size = New System.Drawing.Size(97, 30)
        Me.cneQty.TabIndex = 3
        Me.cneQty.Tag = Nothing
        Me.cneQty.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.DropDown
        '
        'cnePackageN
        '
        Me.cnePackageN.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cnePackageN.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.cnePackageN.Location = New System.Drawing.Point(431, 255)
        Me.cnePackageN.Name = "cnePackageN"
        Me.cnePackageN.Size = New System.Drawing.Size(95, 30)
        Me.cnePackageN.TabIndex = 0
        Me.cnePackageN.Tag = Nothing
        '
        'btnSaveRec
        '
        Me.btnSaveRec.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveRec.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveRec.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSaveRec.Location = New System.Drawing.Point(422, 447)
        Me.btnSaveRec.Name = "btnSaveRec"
        Me.btnSaveRec.Size = New System.Drawing.Size(568, 41)
        Me.btnSaveRec.TabIndex = 5
        Me.btnSaveRec.Text = "保存"
        Me.btnSaveRec.UseVisualStyleBackColor = True
        '
        'btnSelectIV
        '
        Me.btnSelectIV.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSelectIV.Location = New System.Drawing.Point(276, 14)
        Me.btnSelectIV.Name = "btnSelectIV"
        Me.btnSelectIV.Size = New System.Drawing.Size(81, 34)
        Me.btnSelectIV.TabIndex = 22
        Me.btnSelectIV.Text = "手工输入"
        Me.btnSelectIV.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(874, 267)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(71, 12)
        Me.Label12.TabIndex = 20
        Me.Label12.Text = "=  合计数量"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(345, 266)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(83, 12)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "完整件数/箱数"
        '
        'txtUnitExchange
        '
        Me.txtUnitExchange.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtUnitExchange.Location = New System.Drawing.Point(83, 368)
        Me.txtUnitExchange.Name = "txtUnitExchange"
        Me.txtUnitExchange.ReadOnly = True
        Me.txtUnitExchange.Size = New System.Drawing.Size(187, 32)
        Me.txtUnitExchange.TabIndex = 17
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(24, 379)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(53, 12)
        Me.Label10.TabIndex = 16
        Me.Label10.Text = "包装标准"
        '
        'txtUnit
        '
        Me.txtUnit.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtUnit.Location = New System.Drawing.Point(83, 330)
        Me.txtUnit.Name = "txtUnit"
        Me.txtUnit.ReadOnly = True
        Me.txtUnit.Size = New System.Drawing.Size(187, 32)
        Me.txtUnit.TabIndex = 15
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(24, 341)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 12)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "单位"
        '
        'txtVer
        '
        Me.txtVer.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtVer.Location = New System.Drawing.Point(83, 292)
        Me.txtVer.Name = "txtVer"
        Me.txtVer.ReadOnly = True
        Me.txtVer.Size = New System.Drawing.Size(187, 32)
        Me.txtVer.TabIndex = 13
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(24, 303)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(29, 12)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "版本"
        '
        'txtSpec
        '
        Me.txtSpec.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtSpec.Location = New System.Drawing.Point(83, 254)
        Me.txtSpec.Name = "txtSpec"
        Me.txtSpec.ReadOnly = True
        Me.txtSpec.Size = New System.Drawing.Size(187, 32)
        Me.txtSpec.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(24, 265)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 12)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "规格"
        '
        'txtItem
        '
        Me.txtItem.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtItem.Location = New System.Drawing.Point(83, 216)
        Me.txtItem.Name = "txtItem"
        Me.txtItem.ReadOnly = True
        Me.txtItem.Size = New System.Drawing.Size(187, 32)
        Me.txtItem.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(24, 227)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 12)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "物料编码"
        '
        'txtDrawNo
        '
        Me.txtDrawNo.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtDrawNo.Location = New System.Drawing.Point(83, 178)
        Me.txtDrawNo.Name = "txtDrawNo"
        Me.txtDrawNo.ReadOnly = True
        Me.txtDrawNo.Size = New System.Drawing.Size(187, 32)
        Me.txtDrawNo.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(24, 189)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 12)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "图号"
        '
        'txtScan
        '
        Me.txtScan.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtScan.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtScan.Location = New System.Drawing.Point(83, 16)
        Me.txtScan.Name = "txtScan"
        Me.txtScan.Size = New System.Drawing.Size(187, 32)
        Me.txtScan.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "物料扫描"
        '
        'txtItem_Name
        '
        Me.txtItem_Name.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtItem_Name.Location = New System.Drawing.Point(83, 140)
        Me.txtItem_Name.Name = "txtItem_Name"
        Me.txtItem_Name.ReadOnly = True
        Me.txtItem_Name.Size = New System.Drawing.Size(187, 32)
        Me.txtItem_Name.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 148)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "物料名称"
        '
        'C1SplitterPanel3
        '
        Me.C1SplitterPanel3.Controls.Add(Me.fgCI)
        Me.C1SplitterPanel3.Height = 169
        Me.C1SplitterPanel3.Location = New System.Drawing.Point(0, 601)
        Me.C1SplitterPanel3.Name = "C1SplitterPanel3"
        Me.C1SplitterPanel3.Size = New System.Drawing.Size(1370, 148)
        Me.C1SplitterPanel3.TabIndex = 2
        Me.C1SplitterPanel3.Text = "盘点记录"
        '
        'fgCI
        '
        Me.fgCI.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgCI.AllowEditing = False
        Me.fgCI.AllowFiltering = True
        Me.fgCI.AutoClipboard = True
        Me.fgCI.ClipboardCopyMode = C1.Win.C1FlexGrid.ClipboardCopyModeEnum.DataAndColumnHeaders
        Me.fgCI.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgCI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgCI.Location = New System.Drawing.Point(0, 0)
        Me.fgCI.Name = "fgCI"
        Me.fgCI.Rows.DefaultSize = 20
        Me.fgCI.Size = New System.Drawing.Size(1370, 148)
        Me.fgCI.TabIndex = 2
        '
        'frmCheckInvPage2017
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1370, 749)
        Me.Controls.Add(Me.C1SplitContainer1)
        Me.Name = "frmCheckInvPage2017"
        Me.Text = "盘存记录2017"
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitContainer1.ResumeLayout(False)
        Me.C1SplitterPanel1.ResumeLayout(False)
        Me.C1SplitterPanel1.PerformLayout()
        Me.C1SplitterPanel2.ResumeLayout(False)
        Me.C1SplitterPanel2.PerformLayout()
        CType(Me.fgLotNo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgInv, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cnDiscreteQty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cnQtyPerContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.cnSingleWeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.cneQty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cnePackageN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitterPanel3.ResumeLayout(False)
        CType(Me.fgCI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1SplitContainer1 As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents C1SplitterPanel1 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents txtBu As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtExer As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtAcType As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtWarehouse As System.Windows.Forms.TextBox
    Friend WithEvents lblWarehouse As System.Windows.Forms.Label
    Friend WithEvents C1SplitterPanel2 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents txtStorageArea As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtSumRemark As System.Windows.Forms.TextBox
    Friend WithEvents btnSumRemark As System.Windows.Forms.Button
    Friend WithEvents txtPS_ID As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cnDiscreteQty As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents cnQtyPerContainer As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cnSingleWeight As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents rbCount As System.Windows.Forms.RadioButton
    Friend WithEvents rbWeight As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rbGoodStatus As System.Windows.Forms.RadioButton
    Friend WithEvents rbNGStatus As System.Windows.Forms.RadioButton
    Friend WithEvents rbBackStatus As System.Windows.Forms.RadioButton
    Friend WithEvents txtItem_ID As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtRemark As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cneQty As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents cnePackageN As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents btnSaveRec As System.Windows.Forms.Button
    Friend WithEvents btnSelectIV As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtUnitExchange As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtUnit As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtVer As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtSpec As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtItem As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtDrawNo As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtScan As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtItem_Name As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbSameItemWarning As System.Windows.Forms.CheckBox
    Friend WithEvents txtNo As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cbSame As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents fgInv As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents C1SplitterPanel3 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents btnPrintCheckTag As System.Windows.Forms.Button
    Friend WithEvents fgCI As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cboIst As System.Windows.Forms.ComboBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents cboSubIst As System.Windows.Forms.ComboBox
    Friend WithEvents fgLotNo As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cbLotNo As System.Windows.Forms.CheckBox
    Friend WithEvents txtManuLotno As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
