<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMaterial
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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMaterial))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cboProduct = New System.Windows.Forms.ComboBox()
        Me.cboStore = New System.Windows.Forms.ComboBox()
        Me.cboMB = New System.Windows.Forms.ComboBox()
        Me.cboClass1 = New System.Windows.Forms.ComboBox()
        Me.cboClass2 = New System.Windows.Forms.ComboBox()
        Me.cboClass3 = New System.Windows.Forms.ComboBox()
        Me.cboItemType = New System.Windows.Forms.ComboBox()
        Me.cboDrawer = New System.Windows.Forms.ComboBox()
        Me.txtQualityGuaranteeDays = New System.Windows.Forms.TextBox()
        Me.txtPackageWeight = New System.Windows.Forms.TextBox()
        Me.txtPackageUnit = New System.Windows.Forms.TextBox()
        Me.txtPackageNetWeight = New System.Windows.Forms.TextBox()
        Me.txtNetWeight = New System.Windows.Forms.TextBox()
        Me.txtUnitExchange = New System.Windows.Forms.TextBox()
        Me.txtSpec2 = New System.Windows.Forms.TextBox()
        Me.txtVersion = New System.Windows.Forms.TextBox()
        Me.txtMaterial = New System.Windows.Forms.TextBox()
        Me.txtRemark = New System.Windows.Forms.TextBox()
        Me.txtSpecification = New System.Windows.Forms.TextBox()
        Me.txtDrawNo = New System.Windows.Forms.TextBox()
        Me.txtItem = New System.Windows.Forms.TextBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblItemErr = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.btnModify = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtID = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cboUnit = New System.Windows.Forms.ComboBox()
        Me.lblExchange = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblMB = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.btnCheckItemInfo = New System.Windows.Forms.Button()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.cboPaper = New System.Windows.Forms.ComboBox()
        Me.btnAcceptAudit = New System.Windows.Forms.Button()
        Me.btnReportErr = New System.Windows.Forms.Button()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.btnSelectFirstProduct = New System.Windows.Forms.Button()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txtGrades = New System.Windows.Forms.TextBox()
        Me.txtStandard = New System.Windows.Forms.TextBox()
        Me.txtStrangeChar = New System.Windows.Forms.TextBox()
        Me.txtAlias = New System.Windows.Forms.TextBox()
        Me.UcPicView1 = New ERP.ucPicView()
        Me.txtUnit2 = New System.Windows.Forms.TextBox()
        Me.txtEnglishname = New System.Windows.Forms.TextBox()
        Me.txtColor = New System.Windows.Forms.TextBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.TextBoxValidator1 = New ERP.TextBoxValidator(Me.components)
        Me.cboUnitInteger = New System.Windows.Forms.CheckBox()
        Me.txtKisCode = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboProduct
        '
        Me.cboProduct.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cboProduct.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboProduct.FormattingEnabled = True
        Me.cboProduct.Location = New System.Drawing.Point(112, 113)
        Me.cboProduct.MaxDropDownItems = 16
        Me.cboProduct.Name = "cboProduct"
        Me.cboProduct.Size = New System.Drawing.Size(298, 20)
        Me.cboProduct.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.cboProduct, "该物料第一次出现在此产品中")
        '
        'cboStore
        '
        Me.cboStore.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStore.Location = New System.Drawing.Point(112, 582)
        Me.cboStore.Name = "cboStore"
        Me.cboStore.Size = New System.Drawing.Size(331, 20)
        Me.cboStore.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.cboStore, "该物件一般放置的仓库")
        '
        'cboMB
        '
        Me.cboMB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMB.Items.AddRange(New Object() {"自制", "购买"})
        Me.cboMB.Location = New System.Drawing.Point(112, 560)
        Me.cboMB.Name = "cboMB"
        Me.cboMB.Size = New System.Drawing.Size(331, 20)
        Me.cboMB.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.cboMB, "该物件为本公司制造或向外采购")
        '
        'cboClass1
        '
        Me.cboClass1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboClass1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboClass1.Location = New System.Drawing.Point(112, 604)
        Me.cboClass1.Name = "cboClass1"
        Me.cboClass1.Size = New System.Drawing.Size(331, 20)
        Me.cboClass1.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.cboClass1, "物料分子类1")
        '
        'cboClass2
        '
        Me.cboClass2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboClass2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboClass2.Location = New System.Drawing.Point(112, 626)
        Me.cboClass2.Name = "cboClass2"
        Me.cboClass2.Size = New System.Drawing.Size(331, 20)
        Me.cboClass2.TabIndex = 22
        Me.ToolTip1.SetToolTip(Me.cboClass2, "物料分子类2")
        '
        'cboClass3
        '
        Me.cboClass3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboClass3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboClass3.Location = New System.Drawing.Point(112, 648)
        Me.cboClass3.Name = "cboClass3"
        Me.cboClass3.Size = New System.Drawing.Size(331, 20)
        Me.cboClass3.TabIndex = 23
        Me.ToolTip1.SetToolTip(Me.cboClass3, "物料分子类3")
        '
        'cboItemType
        '
        Me.cboItemType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboItemType.FormattingEnabled = True
        Me.cboItemType.Location = New System.Drawing.Point(112, 349)
        Me.cboItemType.Name = "cboItemType"
        Me.cboItemType.Size = New System.Drawing.Size(331, 20)
        Me.cboItemType.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.cboItemType, "原材料：钢材，塑料等；五金：五金，工具等")
        '
        'cboDrawer
        '
        Me.cboDrawer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDrawer.FormattingEnabled = True
        Me.cboDrawer.Location = New System.Drawing.Point(112, 35)
        Me.cboDrawer.MaxDropDownItems = 16
        Me.cboDrawer.Name = "cboDrawer"
        Me.cboDrawer.Size = New System.Drawing.Size(331, 20)
        Me.cboDrawer.TabIndex = 132
        Me.ToolTip1.SetToolTip(Me.cboDrawer, "该物料第一次出现在此产品中")
        '
        'txtQualityGuaranteeDays
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtQualityGuaranteeDays, True)
        Me.TextBoxValidator1.SetDataType(Me.txtQualityGuaranteeDays, ERP.DataTypeConstants.Int16Type)
        Me.TextBoxValidator1.SetDisplayName(Me.txtQualityGuaranteeDays, "保质天数")
        Me.txtQualityGuaranteeDays.Location = New System.Drawing.Point(112, 693)
        Me.TextBoxValidator1.SetMaxValue(Me.txtQualityGuaranteeDays, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtQualityGuaranteeDays, "")
        Me.txtQualityGuaranteeDays.Multiline = True
        Me.txtQualityGuaranteeDays.Name = "txtQualityGuaranteeDays"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtQualityGuaranteeDays, "")
        Me.TextBoxValidator1.SetRequired(Me.txtQualityGuaranteeDays, False)
        Me.txtQualityGuaranteeDays.Size = New System.Drawing.Size(331, 21)
        Me.txtQualityGuaranteeDays.TabIndex = 140
        Me.ToolTip1.SetToolTip(Me.txtQualityGuaranteeDays, "其它信息")
        '
        'txtPackageWeight
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtPackageWeight, True)
        Me.TextBoxValidator1.SetDataType(Me.txtPackageWeight, ERP.DataTypeConstants.SingleType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtPackageWeight, "包装单件重量")
        Me.txtPackageWeight.Location = New System.Drawing.Point(112, 514)
        Me.txtPackageWeight.MaxLength = 15
        Me.TextBoxValidator1.SetMaxValue(Me.txtPackageWeight, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtPackageWeight, "")
        Me.txtPackageWeight.Name = "txtPackageWeight"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtPackageWeight, "")
        Me.TextBoxValidator1.SetRequired(Me.txtPackageWeight, False)
        Me.txtPackageWeight.Size = New System.Drawing.Size(331, 21)
        Me.txtPackageWeight.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.txtPackageWeight, "一件包装的重量")
        '
        'txtPackageUnit
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtPackageUnit, True)
        Me.TextBoxValidator1.SetDataType(Me.txtPackageUnit, ERP.DataTypeConstants.SingleType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtPackageUnit, "包装数量")
        Me.txtPackageUnit.Location = New System.Drawing.Point(112, 537)
        Me.txtPackageUnit.MaxLength = 15
        Me.TextBoxValidator1.SetMaxValue(Me.txtPackageUnit, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtPackageUnit, "")
        Me.txtPackageUnit.Name = "txtPackageUnit"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtPackageUnit, "")
        Me.TextBoxValidator1.SetRequired(Me.txtPackageUnit, False)
        Me.txtPackageUnit.Size = New System.Drawing.Size(331, 21)
        Me.txtPackageUnit.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.txtPackageUnit, "一件包装内包含此物件的个数")
        '
        'txtPackageNetWeight
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtPackageNetWeight, True)
        Me.TextBoxValidator1.SetDataType(Me.txtPackageNetWeight, ERP.DataTypeConstants.SingleType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtPackageNetWeight, "毛重")
        Me.txtPackageNetWeight.Location = New System.Drawing.Point(112, 491)
        Me.txtPackageNetWeight.MaxLength = 15
        Me.TextBoxValidator1.SetMaxValue(Me.txtPackageNetWeight, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtPackageNetWeight, "")
        Me.txtPackageNetWeight.Name = "txtPackageNetWeight"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtPackageNetWeight, "")
        Me.TextBoxValidator1.SetRequired(Me.txtPackageNetWeight, False)
        Me.txtPackageNetWeight.Size = New System.Drawing.Size(331, 21)
        Me.txtPackageNetWeight.TabIndex = 16
        Me.ToolTip1.SetToolTip(Me.txtPackageNetWeight, "一件包装的重量/包装内物品的个数")
        '
        'txtNetWeight
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtNetWeight, True)
        Me.TextBoxValidator1.SetDataType(Me.txtNetWeight, ERP.DataTypeConstants.SingleType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtNetWeight, "净重")
        Me.txtNetWeight.Location = New System.Drawing.Point(112, 467)
        Me.txtNetWeight.MaxLength = 15
        Me.TextBoxValidator1.SetMaxValue(Me.txtNetWeight, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtNetWeight, "")
        Me.txtNetWeight.Name = "txtNetWeight"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtNetWeight, "")
        Me.TextBoxValidator1.SetRequired(Me.txtNetWeight, False)
        Me.txtNetWeight.Size = New System.Drawing.Size(331, 21)
        Me.txtNetWeight.TabIndex = 15
        Me.ToolTip1.SetToolTip(Me.txtNetWeight, "一个单位物料的质量，单位为'克'")
        '
        'txtUnitExchange
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtUnitExchange, True)
        Me.TextBoxValidator1.SetDataType(Me.txtUnitExchange, ERP.DataTypeConstants.SingleType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtUnitExchange, "单位换算")
        Me.txtUnitExchange.Location = New System.Drawing.Point(112, 442)
        Me.txtUnitExchange.MaxLength = 8
        Me.TextBoxValidator1.SetMaxValue(Me.txtUnitExchange, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtUnitExchange, "")
        Me.txtUnitExchange.Name = "txtUnitExchange"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtUnitExchange, "")
        Me.TextBoxValidator1.SetRequired(Me.txtUnitExchange, False)
        Me.txtUnitExchange.Size = New System.Drawing.Size(105, 21)
        Me.txtUnitExchange.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.txtUnitExchange, "单位2＝N单位")
        '
        'txtSpec2
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtSpec2, True)
        Me.TextBoxValidator1.SetDataType(Me.txtSpec2, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtSpec2, "")
        Me.txtSpec2.Location = New System.Drawing.Point(112, 303)
        Me.txtSpec2.MaxLength = 50
        Me.TextBoxValidator1.SetMaxValue(Me.txtSpec2, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtSpec2, "")
        Me.txtSpec2.Name = "txtSpec2"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtSpec2, "")
        Me.TextBoxValidator1.SetRequired(Me.txtSpec2, False)
        Me.txtSpec2.Size = New System.Drawing.Size(331, 21)
        Me.txtSpec2.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.txtSpec2, "现场对同名的通俗称呼")
        '
        'txtVersion
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtVersion, True)
        Me.TextBoxValidator1.SetDataType(Me.txtVersion, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtVersion, "")
        Me.txtVersion.Location = New System.Drawing.Point(112, 326)
        Me.txtVersion.MaxLength = 10
        Me.TextBoxValidator1.SetMaxValue(Me.txtVersion, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtVersion, "")
        Me.txtVersion.Name = "txtVersion"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtVersion, "")
        Me.TextBoxValidator1.SetRequired(Me.txtVersion, False)
        Me.txtVersion.Size = New System.Drawing.Size(331, 21)
        Me.txtVersion.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.txtVersion, "设计版本号，可无")
        '
        'txtMaterial
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtMaterial, True)
        Me.TextBoxValidator1.SetDataType(Me.txtMaterial, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtMaterial, "")
        Me.txtMaterial.Location = New System.Drawing.Point(112, 371)
        Me.txtMaterial.MaxLength = 50
        Me.TextBoxValidator1.SetMaxValue(Me.txtMaterial, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtMaterial, "")
        Me.txtMaterial.Name = "txtMaterial"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtMaterial, "")
        Me.TextBoxValidator1.SetRequired(Me.txtMaterial, False)
        Me.txtMaterial.Size = New System.Drawing.Size(331, 21)
        Me.txtMaterial.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.txtMaterial, "物料的材质")
        '
        'txtRemark
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtRemark, True)
        Me.TextBoxValidator1.SetDataType(Me.txtRemark, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtRemark, "")
        Me.txtRemark.Location = New System.Drawing.Point(112, 717)
        Me.TextBoxValidator1.SetMaxValue(Me.txtRemark, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtRemark, "")
        Me.txtRemark.Multiline = True
        Me.txtRemark.Name = "txtRemark"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtRemark, "")
        Me.TextBoxValidator1.SetRequired(Me.txtRemark, False)
        Me.txtRemark.Size = New System.Drawing.Size(331, 21)
        Me.txtRemark.TabIndex = 25
        Me.ToolTip1.SetToolTip(Me.txtRemark, "其它信息")
        '
        'txtSpecification
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtSpecification, True)
        Me.TextBoxValidator1.SetDataType(Me.txtSpecification, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtSpecification, "")
        Me.txtSpecification.Location = New System.Drawing.Point(112, 280)
        Me.txtSpecification.MaxLength = 50
        Me.TextBoxValidator1.SetMaxValue(Me.txtSpecification, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtSpecification, "")
        Me.txtSpecification.Name = "txtSpecification"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtSpecification, "")
        Me.TextBoxValidator1.SetRequired(Me.txtSpecification, False)
        Me.txtSpecification.Size = New System.Drawing.Size(331, 21)
        Me.txtSpecification.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.txtSpecification, "设计规格")
        '
        'txtDrawNo
        '
        Me.txtDrawNo.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtDrawNo, True)
        Me.TextBoxValidator1.SetDataType(Me.txtDrawNo, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtDrawNo, "")
        Me.txtDrawNo.Location = New System.Drawing.Point(112, 135)
        Me.txtDrawNo.MaxLength = 50
        Me.TextBoxValidator1.SetMaxValue(Me.txtDrawNo, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtDrawNo, "")
        Me.txtDrawNo.Name = "txtDrawNo"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtDrawNo, "")
        Me.TextBoxValidator1.SetRequired(Me.txtDrawNo, False)
        Me.txtDrawNo.Size = New System.Drawing.Size(331, 21)
        Me.txtDrawNo.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.txtDrawNo, "设计图号")
        '
        'txtItem
        '
        Me.txtItem.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtItem, True)
        Me.TextBoxValidator1.SetDataType(Me.txtItem, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtItem, "物料编码")
        Me.txtItem.Location = New System.Drawing.Point(112, 90)
        Me.txtItem.MaxLength = 100
        Me.TextBoxValidator1.SetMaxValue(Me.txtItem, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtItem, "")
        Me.txtItem.Name = "txtItem"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtItem, "")
        Me.TextBoxValidator1.SetRequired(Me.txtItem, True)
        Me.txtItem.Size = New System.Drawing.Size(331, 21)
        Me.txtItem.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtItem, "参见物料编码方法。一般物料以‘P-'＋图号构成")
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'lblItemErr
        '
        Me.lblItemErr.AutoSize = True
        Me.lblItemErr.ForeColor = System.Drawing.Color.Red
        Me.lblItemErr.Location = New System.Drawing.Point(97, 92)
        Me.lblItemErr.Name = "lblItemErr"
        Me.lblItemErr.Size = New System.Drawing.Size(11, 12)
        Me.lblItemErr.TabIndex = 133
        Me.lblItemErr.Text = "X"
        Me.ToolTip2.SetToolTip(Me.lblItemErr, "物料编码错误")
        Me.lblItemErr.Visible = False
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(12, 207)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(29, 12)
        Me.Label23.TabIndex = 122
        Me.Label23.Text = "别名"
        '
        'btnModify
        '
        Me.btnModify.Location = New System.Drawing.Point(238, 443)
        Me.btnModify.Name = "btnModify"
        Me.btnModify.Size = New System.Drawing.Size(205, 23)
        Me.btnModify.TabIndex = 120
        Me.btnModify.Text = "更改相关应用表"
        Me.btnModify.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(12, 540)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(53, 12)
        Me.Label22.TabIndex = 119
        Me.Label22.Text = "包装数量"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(12, 517)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(89, 12)
        Me.Label21.TabIndex = 118
        Me.Label21.Text = "包装件重量(kg)"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(12, 494)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(53, 12)
        Me.Label15.TabIndex = 117
        Me.Label15.Text = "毛重(克)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 470)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(59, 12)
        Me.Label7.TabIndex = 116
        Me.Label7.Text = "净重(克) "
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(12, 305)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(65, 12)
        Me.Label20.TabIndex = 115
        Me.Label20.Text = "规格(现场)"
        '
        'txtID
        '
        Me.txtID.Location = New System.Drawing.Point(112, 12)
        Me.txtID.MaxLength = 20
        Me.txtID.Name = "txtID"
        Me.txtID.ReadOnly = True
        Me.txtID.Size = New System.Drawing.Size(106, 21)
        Me.txtID.TabIndex = 114
        Me.txtID.TabStop = False
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(12, 15)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(23, 12)
        Me.Label19.TabIndex = 113
        Me.Label19.Text = "ID#"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(12, 770)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(95, 12)
        Me.Label18.TabIndex = 112
        Me.Label18.Text = "(*为必须输入项)"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(12, 328)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(47, 12)
        Me.Label13.TabIndex = 111
        Me.Label13.Text = "版本号 "
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 352)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(59, 12)
        Me.Label12.TabIndex = 110
        Me.Label12.Text = "类别 Type"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(12, 375)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(83, 12)
        Me.Label17.TabIndex = 109
        Me.Label17.Text = "材料 Material"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(12, 116)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(65, 12)
        Me.Label16.TabIndex = 108
        Me.Label16.Text = "产品(首次)"
        '
        'cboUnit
        '
        Me.cboUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUnit.Items.AddRange(New Object() {"个", "千克", "米", "吨", "桶", "瓶", "盒", "升", "毫升", "克", "卷", "套", "副", "把", "根", "组", "张", "瓶", "包", "条", "捆", "批", "台", "只", "片", "支", "粒", "立方米", "本"})
        Me.cboUnit.Location = New System.Drawing.Point(112, 419)
        Me.cboUnit.Name = "cboUnit"
        Me.cboUnit.Size = New System.Drawing.Size(105, 20)
        Me.cboUnit.TabIndex = 12
        '
        'lblExchange
        '
        Me.lblExchange.AutoSize = True
        Me.lblExchange.Location = New System.Drawing.Point(12, 445)
        Me.lblExchange.Name = "lblExchange"
        Me.lblExchange.Size = New System.Drawing.Size(53, 12)
        Me.lblExchange.TabIndex = 107
        Me.lblExchange.Text = "单位换算"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(335, 425)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(35, 12)
        Me.Label14.TabIndex = 106
        Me.Label14.Text = "单位2"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 184)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(53, 12)
        Me.Label11.TabIndex = 105
        Me.Label11.Text = "英文名称"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 723)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 12)
        Me.Label9.TabIndex = 104
        Me.Label9.Text = "备注"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 585)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 12)
        Me.Label8.TabIndex = 103
        Me.Label8.Text = "优选库"
        '
        'lblMB
        '
        Me.lblMB.AutoSize = True
        Me.lblMB.Location = New System.Drawing.Point(12, 563)
        Me.lblMB.Name = "lblMB"
        Me.lblMB.Size = New System.Drawing.Size(29, 12)
        Me.lblMB.TabIndex = 102
        Me.lblMB.Text = "制购"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 423)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 101
        Me.Label6.Text = "单位* Unit"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 399)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 99
        Me.Label5.Text = "颜色 Color"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 282)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 96
        Me.Label1.Text = "规格(技术)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 161)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 94
        Me.Label3.Text = "名称* Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 138)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 12)
        Me.Label2.TabIndex = 92
        Me.Label2.Text = "图号 DrawNo"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 92)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(59, 12)
        Me.Label10.TabIndex = 90
        Me.Label10.Text = "物料编码*"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(1069, 773)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(60, 24)
        Me.btnCancel.TabIndex = 27
        Me.btnCancel.Text = "取消"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Enabled = False
        Me.btnOk.Location = New System.Drawing.Point(1003, 773)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(60, 24)
        Me.btnOk.TabIndex = 26
        Me.btnOk.Text = "确定"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(462, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 12)
        Me.Label4.TabIndex = 78
        Me.Label4.Text = "物料图片(可多图)"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(12, 607)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(35, 12)
        Me.Label24.TabIndex = 124
        Me.Label24.Text = "子类1"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(12, 629)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(35, 12)
        Me.Label25.TabIndex = 126
        Me.Label25.Text = "子类2"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(12, 651)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(35, 12)
        Me.Label26.TabIndex = 128
        Me.Label26.Text = "子类3"
        '
        'btnCheckItemInfo
        '
        Me.btnCheckItemInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCheckItemInfo.Location = New System.Drawing.Point(868, 773)
        Me.btnCheckItemInfo.Name = "btnCheckItemInfo"
        Me.btnCheckItemInfo.Size = New System.Drawing.Size(129, 24)
        Me.btnCheckItemInfo.TabIndex = 98
        Me.btnCheckItemInfo.Text = "类似物料信息核查"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(12, 673)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(53, 12)
        Me.Label27.TabIndex = 128
        Me.Label27.Text = "图纸纸张"
        '
        'cboPaper
        '
        Me.cboPaper.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboPaper.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboPaper.Items.AddRange(New Object() {"", "A4", "A3", "B5", "B4"})
        Me.cboPaper.Location = New System.Drawing.Point(112, 670)
        Me.cboPaper.MaxLength = 2
        Me.cboPaper.Name = "cboPaper"
        Me.cboPaper.Size = New System.Drawing.Size(331, 20)
        Me.cboPaper.TabIndex = 24
        '
        'btnAcceptAudit
        '
        Me.btnAcceptAudit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAcceptAudit.Location = New System.Drawing.Point(564, 773)
        Me.btnAcceptAudit.Name = "btnAcceptAudit"
        Me.btnAcceptAudit.Size = New System.Drawing.Size(162, 24)
        Me.btnAcceptAudit.TabIndex = 129
        Me.btnAcceptAudit.Text = "我确认输入物料信息无误"
        Me.btnAcceptAudit.Visible = False
        '
        'btnReportErr
        '
        Me.btnReportErr.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReportErr.Location = New System.Drawing.Point(732, 773)
        Me.btnReportErr.Name = "btnReportErr"
        Me.btnReportErr.Size = New System.Drawing.Size(112, 24)
        Me.btnReportErr.TabIndex = 130
        Me.btnReportErr.Text = "物料信息有误"
        Me.btnReportErr.Visible = False
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(12, 38)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(41, 12)
        Me.Label28.TabIndex = 131
        Me.Label28.Text = "出图者"
        '
        'btnSelectFirstProduct
        '
        Me.btnSelectFirstProduct.Location = New System.Drawing.Point(416, 113)
        Me.btnSelectFirstProduct.Name = "btnSelectFirstProduct"
        Me.btnSelectFirstProduct.Size = New System.Drawing.Size(26, 20)
        Me.btnSelectFirstProduct.TabIndex = 135
        Me.btnSelectFirstProduct.Text = "..."
        Me.btnSelectFirstProduct.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(12, 257)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(29, 12)
        Me.Label29.TabIndex = 139
        Me.Label29.Text = "牌号"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(12, 232)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(29, 12)
        Me.Label30.TabIndex = 138
        Me.Label30.Text = "标准"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(12, 699)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(53, 12)
        Me.Label31.TabIndex = 141
        Me.Label31.Text = "质保天数"
        '
        'txtGrades
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtGrades, True)
        Me.TextBoxValidator1.SetDataType(Me.txtGrades, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtGrades, "")
        Me.txtGrades.Location = New System.Drawing.Point(112, 254)
        Me.txtGrades.MaxLength = 50
        Me.TextBoxValidator1.SetMaxValue(Me.txtGrades, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtGrades, "")
        Me.txtGrades.Name = "txtGrades"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtGrades, "")
        Me.TextBoxValidator1.SetRequired(Me.txtGrades, False)
        Me.txtGrades.Size = New System.Drawing.Size(331, 21)
        Me.txtGrades.TabIndex = 137
        '
        'txtStandard
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtStandard, True)
        Me.TextBoxValidator1.SetDataType(Me.txtStandard, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtStandard, "")
        Me.txtStandard.Location = New System.Drawing.Point(112, 229)
        Me.txtStandard.MaxLength = 50
        Me.TextBoxValidator1.SetMaxValue(Me.txtStandard, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtStandard, "")
        Me.txtStandard.Name = "txtStandard"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtStandard, "")
        Me.TextBoxValidator1.SetRequired(Me.txtStandard, False)
        Me.txtStandard.Size = New System.Drawing.Size(331, 21)
        Me.txtStandard.TabIndex = 136
        '
        'txtStrangeChar
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtStrangeChar, True)
        Me.TextBoxValidator1.SetDataType(Me.txtStrangeChar, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtStrangeChar, "")
        Me.txtStrangeChar.Location = New System.Drawing.Point(112, 743)
        Me.TextBoxValidator1.SetMaxValue(Me.txtStrangeChar, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtStrangeChar, "")
        Me.txtStrangeChar.Name = "txtStrangeChar"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtStrangeChar, "")
        Me.TextBoxValidator1.SetRequired(Me.txtStrangeChar, False)
        Me.txtStrangeChar.Size = New System.Drawing.Size(330, 21)
        Me.txtStrangeChar.TabIndex = 134
        Me.txtStrangeChar.Text = "φ Φ ±"
        '
        'txtAlias
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtAlias, True)
        Me.TextBoxValidator1.SetDataType(Me.txtAlias, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtAlias, "")
        Me.txtAlias.Location = New System.Drawing.Point(112, 204)
        Me.txtAlias.MaxLength = 50
        Me.TextBoxValidator1.SetMaxValue(Me.txtAlias, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtAlias, "")
        Me.txtAlias.Name = "txtAlias"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtAlias, "")
        Me.TextBoxValidator1.SetRequired(Me.txtAlias, False)
        Me.txtAlias.Size = New System.Drawing.Size(331, 21)
        Me.txtAlias.TabIndex = 5
        '
        'UcPicView1
        '
        Me.UcPicView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UcPicView1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.UcPicView1.DataSource = Nothing
        Me.UcPicView1.Deleted_ID = CType(resources.GetObject("UcPicView1.Deleted_ID"), System.Collections.Generic.List(Of Long))
        Me.UcPicView1.Editable = True
        Me.UcPicView1.IDCol = Nothing
        Me.UcPicView1.IDValue = 0
        Me.UcPicView1.Location = New System.Drawing.Point(464, 27)
        Me.UcPicView1.Name = "UcPicView1"
        Me.UcPicView1.Size = New System.Drawing.Size(665, 739)
        Me.UcPicView1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.UcPicView1.TabIndex = 97
        Me.UcPicView1.TableName = Nothing
        '
        'txtUnit2
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtUnit2, True)
        Me.TextBoxValidator1.SetDataType(Me.txtUnit2, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtUnit2, "")
        Me.txtUnit2.Location = New System.Drawing.Point(376, 420)
        Me.txtUnit2.MaxLength = 3
        Me.TextBoxValidator1.SetMaxValue(Me.txtUnit2, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtUnit2, "")
        Me.txtUnit2.Name = "txtUnit2"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtUnit2, "")
        Me.TextBoxValidator1.SetRequired(Me.txtUnit2, False)
        Me.txtUnit2.Size = New System.Drawing.Size(66, 21)
        Me.txtUnit2.TabIndex = 13
        '
        'txtEnglishname
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtEnglishname, True)
        Me.TextBoxValidator1.SetDataType(Me.txtEnglishname, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtEnglishname, "")
        Me.txtEnglishname.Location = New System.Drawing.Point(112, 181)
        Me.txtEnglishname.MaxLength = 50
        Me.TextBoxValidator1.SetMaxValue(Me.txtEnglishname, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtEnglishname, "")
        Me.txtEnglishname.Name = "txtEnglishname"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtEnglishname, "")
        Me.TextBoxValidator1.SetRequired(Me.txtEnglishname, False)
        Me.txtEnglishname.Size = New System.Drawing.Size(331, 21)
        Me.txtEnglishname.TabIndex = 4
        '
        'txtColor
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtColor, True)
        Me.TextBoxValidator1.SetDataType(Me.txtColor, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtColor, "")
        Me.txtColor.Location = New System.Drawing.Point(112, 395)
        Me.txtColor.MaxLength = 15
        Me.TextBoxValidator1.SetMaxValue(Me.txtColor, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtColor, "")
        Me.txtColor.Name = "txtColor"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtColor, "")
        Me.TextBoxValidator1.SetRequired(Me.txtColor, False)
        Me.txtColor.Size = New System.Drawing.Size(331, 21)
        Me.txtColor.TabIndex = 11
        '
        'txtName
        '
        Me.txtName.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtName, True)
        Me.TextBoxValidator1.SetDataType(Me.txtName, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtName, "物料名称")
        Me.txtName.Location = New System.Drawing.Point(112, 158)
        Me.txtName.MaxLength = 50
        Me.TextBoxValidator1.SetMaxValue(Me.txtName, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtName, "")
        Me.txtName.Name = "txtName"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtName, "")
        Me.TextBoxValidator1.SetRequired(Me.txtName, True)
        Me.txtName.Size = New System.Drawing.Size(331, 21)
        Me.txtName.TabIndex = 3
        '
        'TextBoxValidator1
        '
        Me.TextBoxValidator1.DisplayControl = Nothing
        Me.TextBoxValidator1.ErrorProvider = Me.ErrorProvider1
        Me.TextBoxValidator1.InvalidBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TextBoxValidator1.TooltipProvider = Me.ToolTip2
        '
        'cboUnitInteger
        '
        Me.cboUnitInteger.AutoSize = True
        Me.cboUnitInteger.Checked = True
        Me.cboUnitInteger.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cboUnitInteger.Location = New System.Drawing.Point(238, 421)
        Me.cboUnitInteger.Name = "cboUnitInteger"
        Me.cboUnitInteger.Size = New System.Drawing.Size(72, 16)
        Me.cboUnitInteger.TabIndex = 142
        Me.cboUnitInteger.Text = "整数单位"
        Me.cboUnitInteger.UseVisualStyleBackColor = True
        '
        'txtKisCode
        '
        Me.TextBoxValidator1.SetCustomValidationEnabled(Me.txtKisCode, True)
        Me.TextBoxValidator1.SetDataType(Me.txtKisCode, ERP.DataTypeConstants.StringType)
        Me.TextBoxValidator1.SetDisplayName(Me.txtKisCode, "")
        Me.txtKisCode.Location = New System.Drawing.Point(112, 61)
        Me.txtKisCode.MaxLength = 50
        Me.TextBoxValidator1.SetMaxValue(Me.txtKisCode, "")
        Me.TextBoxValidator1.SetMinValue(Me.txtKisCode, "")
        Me.txtKisCode.Name = "txtKisCode"
        Me.TextBoxValidator1.SetRegularExpression(Me.txtKisCode, "")
        Me.TextBoxValidator1.SetRequired(Me.txtKisCode, False)
        Me.txtKisCode.Size = New System.Drawing.Size(331, 21)
        Me.txtKisCode.TabIndex = 143
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(12, 64)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(53, 12)
        Me.Label32.TabIndex = 144
        Me.Label32.Text = "金蝶编码"
        '
        'frmMaterial
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(1143, 808)
        Me.Controls.Add(Me.txtKisCode)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.cboUnitInteger)
        Me.Controls.Add(Me.txtQualityGuaranteeDays)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.txtGrades)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.txtStandard)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.btnSelectFirstProduct)
        Me.Controls.Add(Me.txtStrangeChar)
        Me.Controls.Add(Me.lblItemErr)
        Me.Controls.Add(Me.cboDrawer)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.btnReportErr)
        Me.Controls.Add(Me.btnAcceptAudit)
        Me.Controls.Add(Me.cboPaper)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.cboClass3)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.cboClass2)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.cboClass1)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.txtAlias)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.btnModify)
        Me.Controls.Add(Me.txtPackageWeight)
        Me.Controls.Add(Me.txtPackageUnit)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.txtPackageNetWeight)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.txtNetWeight)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtUnitExchange)
        Me.Controls.Add(Me.cboProduct)
        Me.Controls.Add(Me.txtSpec2)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.txtID)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.txtVersion)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.UcPicView1)
        Me.Controls.Add(Me.cboItemType)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtMaterial)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.cboStore)
        Me.Controls.Add(Me.cboMB)
        Me.Controls.Add(Me.cboUnit)
        Me.Controls.Add(Me.lblExchange)
        Me.Controls.Add(Me.txtUnit2)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtEnglishname)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtRemark)
        Me.Controls.Add(Me.txtColor)
        Me.Controls.Add(Me.txtSpecification)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.txtDrawNo)
        Me.Controls.Add(Me.txtItem)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblMB)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnCheckItemInfo)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Label4)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(974, 699)
        Me.Name = "frmMaterial"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "新的物料"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents TextBoxValidator1 As ERP.TextBoxValidator
    Friend WithEvents txtAlias As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents btnModify As System.Windows.Forms.Button
    Friend WithEvents txtPackageWeight As System.Windows.Forms.TextBox
    Friend WithEvents txtPackageUnit As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtPackageNetWeight As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtNetWeight As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtUnitExchange As System.Windows.Forms.TextBox
    Friend WithEvents cboProduct As System.Windows.Forms.ComboBox
    Friend WithEvents txtSpec2 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents UcPicView1 As ERP.ucPicView
    Friend WithEvents cboItemType As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtMaterial As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cboStore As System.Windows.Forms.ComboBox
    Friend WithEvents cboMB As System.Windows.Forms.ComboBox
    Friend WithEvents cboUnit As System.Windows.Forms.ComboBox
    Friend WithEvents lblExchange As System.Windows.Forms.Label
    Friend WithEvents txtUnit2 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtEnglishname As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtRemark As System.Windows.Forms.TextBox
    Friend WithEvents txtColor As System.Windows.Forms.TextBox
    Friend WithEvents txtSpecification As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtDrawNo As System.Windows.Forms.TextBox
    Friend WithEvents txtItem As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblMB As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboClass3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents cboClass2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents cboClass1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents btnCheckItemInfo As System.Windows.Forms.Button
    Friend WithEvents cboPaper As System.Windows.Forms.ComboBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents btnAcceptAudit As System.Windows.Forms.Button
    Friend WithEvents btnReportErr As System.Windows.Forms.Button
    Friend WithEvents cboDrawer As System.Windows.Forms.ComboBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents lblItemErr As System.Windows.Forms.Label
    Friend WithEvents txtStrangeChar As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectFirstProduct As System.Windows.Forms.Button
    Friend WithEvents txtGrades As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents txtStandard As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents txtQualityGuaranteeDays As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents cboUnitInteger As System.Windows.Forms.CheckBox
    Friend WithEvents txtKisCode As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
End Class
