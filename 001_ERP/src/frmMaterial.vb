' Serves as the dialog for entering a new item (material) record, editing an existing one, or
' displaying one read-only for audit. The constructor fills the lookup combo boxes from the
' database, and LoadDrawer binds the drawer list for the current business unit. A caller then sets
' Editing_Material to copy a Material into the controls and IsShow to switch between read-only and
' editable mode; the Shown handler narrows the type and warehouse lists when IsWuJinItem or
' IsEquipItem is set. btnOk_Click runs field validation, the drawer rule and both duplicate checks
' before setting DialogResult.OK, after which the caller reads the values back through one of the
' two ToMaterial overloads. JustModify decides whether the duplicate checks compare against the
' edited record or against every existing item, so Editing_Material must be set before OK is
' pressed in modify mode.
Imports RALDATEC_Communication
Imports DataControl
Public Class frmMaterial

    ''' <summary>
    ''' Backing field for IsShow. Assigning it directly would skip the lock and unlock of controls
    ''' done in the property setter.
    ''' </summary>
    Dim mIsShow As Boolean = False
    ''' <summary>
    ''' When True, both duplicate checks and the live code check go through Editing_Material, and
    ''' Shown reselects its type and warehouse, so a Material must be assigned first or those paths
    ''' hit a null reference.
    ''' </summary>
    Public JustModify As Boolean = False '只需更改物件
    ''' <summary>
    ''' Written only by the Editing_Material setter; ToMaterial(M) writes into the caller's object,
    ''' not into this field.
    ''' </summary>
    Private mMaterial As Material

    ''' <summary>
    ''' Both IDs are passed to Material.Audit_Accept by btnAcceptAudit; IA_ID also loads the audit
    ''' record whose initiator receives the error report.
    ''' </summary>
    Public IA_ID As Long
    Public IAH_ID As Long
    ''' <summary>
    ''' IsWuJinItem makes Spec2 mandatory in Check_Validation and narrows the lists in Shown;
    ''' IsEquipItem only narrows the lists. Both must be set before the form is shown, and if both
    ''' are True the equipment type list, bound last, wins.
    ''' </summary>
    Public IsWuJinItem As Boolean = False, IsEquipItem As Boolean = False

    Public Sub New()

        Me.InitializeComponent()
        ''传入值。
        Me.cboMB.SelectedIndex = 0
        ' cboUnit_SelectedIndexChanged fires here, so the integer checkbox is already looked up
        ' from the database during construction.
        Me.cboUnit.SelectedIndex = 0 'pc
        ''仓库
        Dim DtWH As DataTable = DC.GetTable("Select * from warehouse order by warehouse_id", True)
        Me.cboStore.DataSource = DtWH
        Me.cboStore.DisplayMember = "WareHouse_Name"
        Me.cboStore.ValueMember = "WareHouse_ID"
        ' The default warehouse is picked by position in the list ordered by warehouse_id, so the
        ' table must hold at least 2 rows for company 1 and at least 9 otherwise, or SelectedIndex
        ' throws.
        If RALDATEC.ID = 1 Then
            Me.cboStore.SelectedIndex = 1
        Else
            Me.cboStore.SelectedIndex = 8
        End If

        Dim DtType As DataTable = DC.GetTable("Select * From Item_Type", True)
        Me.cboItemType.DataSource = DtType
        Me.cboItemType.ValueMember = "Item_Type_ID"
        Me.cboItemType.DisplayMember = "Item_Type_Name"

        ' Products are limited to programs of the current company and business unit, and ordered
        ' by customer and then by program.
        Dim DtProduct As DataTable = DC.GetTable("Select Product_ID,dbo.Get_Product_Info(Product_ID) As Product From Product Inner Join Program On Product.Program_ID=Program.Program_ID  Where Program.Company_ID=" & RALDATEC.ID & " And Program.Bu_ID=" & theBu.ID & " Order By Customer_ID,Program.Program_ID", True)
        ' Adds a placeholder row with ID 0 so "(无)" can be chosen; ToMaterial then stores
        ' Product_ID 0, and the Editing_Material setter leaves this selection alone for materials
        ' whose Product_ID is 0.
        DtProduct.Rows.Add(New Object() {0, "(无)"})
        Me.cboProduct.DataSource = DtProduct
        Me.cboProduct.DisplayMember = "Product"
        Me.cboProduct.ValueMember = "Product_ID"
        Me.cboProduct.SelectedValue = 0

        ' Each class list is built from the distinct values already used on items, and ToMaterial
        ' reads the combo Text rather than SelectedValue.
        Dim DtClass1 As DataTable = DC.GetTable("Select Distinct Class1 From Item", True)
        Me.cboClass1.DataSource = DtClass1
        Me.cboClass1.DisplayMember = "Class1"
        Me.cboClass1.ValueMember = "Class1"

        Dim DtClass2 As DataTable = DC.GetTable("Select Distinct Class2 From Item", True)
        Me.cboClass2.DataSource = DtClass2
        Me.cboClass2.DisplayMember = "Class2"
        Me.cboClass2.ValueMember = "Class2"

        Dim DtClass3 As DataTable = DC.GetTable("Select Distinct Class3 From Item", True)

        Me.cboClass3.DataSource = DtClass3
        Me.cboClass3.DisplayMember = "Class3"
        Me.cboClass3.ValueMember = "Class3"

        Me.ToolTip1.SetToolTip(Me.cboItemType, "选择物料类别")

        ' Runs last because it depends on theBu and theRole rather than on the lists above.
        Me.LoadDrawer()
    End Sub

    ''' <summary>
    ''' Binds the staff of a department chosen by business unit; a unit matched by no Case falls
    ''' back to the current role's department. A "(无)" row with HR_ID 0 is then appended and
    ''' selected. btnOk_Click rejects that value for production and packaging types, and the
    ''' Editing_Material setter also uses it when Drawer is 0. Any exception is swallowed, so the
    ''' combo may stay unbound or without the placeholder row.
    ''' </summary>
    Private Sub LoadDrawer()

        Select Case theBu.ID
            Case en_Bu.座椅电机, en_Bu.注塑车间, en_Bu.冲制车间_有限公司, en_Bu.VDM, en_Bu.TRACK, en_Bu.工模车间
                Me.cboDrawer.DataSource = t_HR_Adm.Get_Dep_HR(18) '座椅
                Me.cboDrawer.DisplayMember = "HR_Name"
                Me.cboDrawer.ValueMember = "HR_ID"
            Case en_Bu.弯管, en_Bu.外贸件
                Me.cboDrawer.DataSource = t_HR_Adm.Get_Dep_HR(80) '电镀
                Me.cboDrawer.DisplayMember = "HR_Name"
                Me.cboDrawer.ValueMember = "HR_ID"
            Case en_Bu.上海雨刮, en_Bu.压铸车间, en_Bu.金工车间, en_Bu.冲制车间_分公司, en_Bu.胶条车间, en_Bu.分公司_其它, en_Bu.天窗
                Me.cboDrawer.DataSource = t_HR_Adm.Get_Dep_HR(54) '技术部
                Me.cboDrawer.DisplayMember = "HR_Name"
                Me.cboDrawer.ValueMember = "HR_ID"
            Case en_Bu.亨豪冲制
                Me.cboDrawer.DataSource = t_HR_Adm.Get_Dep_HR(100) '技术部
                Me.cboDrawer.DisplayMember = "HR_Name"
                Me.cboDrawer.ValueMember = "HR_ID"
            Case en_Bu.车窗电机
                Me.cboDrawer.DataSource = t_HR_Adm.Get_Dep_HR(147) '班长
                Me.cboDrawer.DisplayMember = "HR_Name"
                Me.cboDrawer.ValueMember = "HR_ID"
            Case en_Bu.摇窗电机
                Me.cboDrawer.DataSource = t_HR_Adm.Get_Dep_HR(54)
                Me.cboDrawer.DisplayMember = "HR_Name"
                Me.cboDrawer.ValueMember = "HR_ID"
            Case en_Bu.安徽胜华波雨刮
                Me.cboDrawer.DataSource = t_HR_Adm.Get_Dep_HR(247) '品质部
                Me.cboDrawer.DisplayMember = "HR_Name"
                Me.cboDrawer.ValueMember = "HR_ID"

        End Select

        Try
            ' DataSource is still Nothing here only when no Case above matched.
            Dim dt As DataTable = Me.cboDrawer.DataSource
            If dt Is Nothing Then
                Me.cboDrawer.DataSource = t_HR_Adm.Get_Dep_HR(theRole.Department_ID)
                Me.cboDrawer.DisplayMember = "HR_Name"
                Me.cboDrawer.ValueMember = "HR_ID"
                dt = Me.cboDrawer.DataSource
            End If
            If dt IsNot Nothing Then
                Dim row As DataRow = dt.NewRow
                row("HR_ID") = 0
                row("HR_Name") = "(无)"
                dt.Rows.Add(row)
                Me.cboDrawer.SelectedValue = 0
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Appends the suffixes to whatever code and name are present, so calling it twice doubles
    ''' them. The product lookup needs Editing_Material to be set; a failure there is swallowed
    ''' after the text and drawer have already changed.
    ''' </summary>
    Public Sub Code_For_CZ()

        txtItem.Text &= "-CZ"
        txtName.Text &= "-冲制"
        Me.cboDrawer.SelectedValue = 249 '冲压车间
        Try
            ' Finds the product whose Item_ID is the edited material within the current business
            ' unit and selects it when such a row exists.
            Dim dr = DC.GetRow("Select Product_ID From Product Where Item_ID=" & Me.Editing_Material.ID & " And Bu_ID=" & theBu.ID, Nothing)
            If dr IsNot Nothing Then
                Me.cboProduct.SelectedValue = dr.Item("Product_ID")
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same steps as Code_For_CZ, but with the DY suffixes.
    ''' </summary>
    Public Sub Code_For_DY()

        txtItem.Text &= "-DY"
        txtName.Text &= "-电泳"
        Me.cboDrawer.SelectedValue = 249 '冲压车间
        Try
            Dim dr = DC.GetRow("Select Product_ID From Product Where Item_ID=" & Me.Editing_Material.ID & " And Bu_ID=" & theBu.ID, Nothing)
            If dr IsNot Nothing Then
                Me.cboProduct.SelectedValue = dr.Item("Product_ID")
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Order of checks: field validation, drawer required for production and packaging types (edit
    ''' mode only), duplicate code, then duplicate name and spec. DialogResult is set to OK only
    ''' when all of them pass, so a modal dialog stays open on any failure. In show mode the form is
    ''' hidden in every case.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim iCheck As Boolean
        iCheck = Me.Check_Validation()
        If iCheck = True Then
            If Not Me.IsShow Then
                ' SelectedValue is converted to the Item_Type enum, so the bound Item_Type_ID
                ' values must match the enum members.
                Dim MType As Item_Type = cboItemType.SelectedValue
                If MType = Item_Type.生产物料 Or MType = Item_Type.包装材料 Then
                    If cboDrawer.SelectedValue = 0 Then
                        MsgBox("请明确出图者，或者选择这个物料的技术主管。")
                        Exit Sub
                    End If
                End If
            End If

            ' The duplicate checks also run in show mode; a hit there hides the form without
            ' setting OK.
            If Me.Check_Item_Repeat() Then
                If Me.IsShow Then Me.Hide()
                Exit Sub
            End If
            If Me.Check_Name_Spec_Repeat() Then
                If Me.IsShow Then Me.Hide()
                Exit Sub
            End If

            Me.DialogResult = System.Windows.Forms.DialogResult.OK

        End If

        If Me.IsShow Then
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Returns True and shows a message on a duplicate code. In modify mode it uses the edited
    ''' Material's CheckRepeat; otherwise it tests the code against all items with
    ''' Material.CheckExisted. The final Return False is never reached.
    ''' </summary>
    Private Function Check_Item_Repeat() As Boolean
        If JustModify Then

            Dim M As Material = Editing_Material
            If M.CheckRepeat(Trim(txtItem.Text)) Then
                MsgBox("物料编码重复！")
                Return True
            Else
                Return False
            End If

        Else
            If Material.CheckExisted(Trim(txtItem.Text)) Then
                MsgBox("物料编码重复！")
                Return True
            Else
                Return False
            End If

        End If
        Return False
    End Function

    ''' <summary>
    ''' Applies only to types that t_Item_Type flags as WuJin; for other types the function falls
    ''' through and returns False. It counts items with the same trimmed name and Spec2, and in
    ''' modify mode excludes the edited Item_ID. Example: name "Bolt", spec "M6" and one matching
    ''' row gives a count of 1, so it returns True and OK is blocked.
    ''' </summary>
    Private Function Check_Name_Spec_Repeat() As Boolean
        ' CInt turns a Nothing selection into type 0.
        Dim type As Int32 = CInt(Me.cboItemType.SelectedValue)
        Dim tItemType As New t_Item_Type(type)
        If tItemType.f_Is_WuJin_Type Then


            Dim sName As String = Me.txtName.Text.Trim
            Dim sSpec As String = Me.txtSpec2.Text.Trim
            If Not JustModify Then
                ' Both values pass through DC.Y before being embedded in the SQL literal.
                Dim dr = DC.GetRow("Select Count(*) AS C From Item  Where Item_Name ='" & DC.Y(sName) & "' And Item_Spec2='" & DC.Y(sSpec) & "' ", Nothing)
                If CInt(dr.Item("C")) >= 1 Then
                    MsgBox("现有物料表已经存在[物料名称+规格(现场)]:" + sName + " " + sSpec)
                    Return True
                Else
                    Return False
                End If

            Else
                Dim dr = DC.GetRow("Select Count(*) AS C From Item  Where Item_Name ='" & DC.Y(sName) & "' And Item_Spec2='" & DC.Y(sSpec) & "'  And Item_ID<>" & Editing_Material.ID, Nothing)
                If CInt(dr.Item("C")) >= 1 Then
                    MsgBox("现有物料表已经存在[物料名称+规格(现场)]:" + sName + " " + sSpec)
                    Return True
                Else
                    Return False
                End If
            End If

        End If

    End Function

    ''' <summary>
    ''' Gives live feedback on the code: red plus the error label for a duplicate, light blue
    ''' otherwise. It is skipped in show mode and while the form is hidden, so filling txtItem from
    ''' the Editing_Material setter before Show runs no query.
    ''' </summary>
    Private Sub txtItem_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtItem.TextChanged
        If Me.IsShow Then
            Exit Sub
        End If
        If Me.Visible = False Then
            Exit Sub
        End If
        If JustModify Then
            Dim M As Material = Editing_Material
            If M.CheckRepeat(Trim(txtItem.Text)) Then
                txtItem.BackColor = Color.Red
                lblItemErr.Visible = True
            Else
                txtItem.BackColor = Color.FromArgb(192, 192, 255)
                lblItemErr.Visible = False
            End If

        Else
            If Material.CheckExisted(Trim(txtItem.Text)) Then
                txtItem.BackColor = Color.Red
                lblItemErr.Visible = True
            Else
                txtItem.BackColor = Color.FromArgb(192, 192, 255)
                lblItemErr.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False at the first failing rule, after focusing the field and showing a message. The
    ''' existence test runs only for new items in edit mode, and it runs before the empty-code test.
    ''' </summary>
    Private Function Check_Validation() As Boolean
        If Material.CheckExisted(Trim(txtItem.Text)) And JustModify = False And IsShow = False Then
            MsgBox("此物料编码已使用！")
            Return False
        End If

        If txtItem.Text.Trim = "" Then
            txtItem.Focus()
            MsgBox("请输入物料编码")
            Return False
        End If

        If txtName.Text.Trim = "" Then
            txtName.Focus()
            MsgBox("请输入物料名称！")
            Return False
        End If

        If IsWuJinItem Then
            If txtSpec2.Text.Trim = "" Then
                txtSpec2.Focus()
                MsgBox("请输入物料的规格(现场)!")
                Return False
            End If
        End If

        ' An exchange rate is required only when a second unit is entered; with Unit2 empty, a
        ' blank rate becomes 1 in ToMaterial.
        If txtUnit2.Text.Trim <> "" Then
            If txtUnitExchange.Text.Trim = "" OrElse Not IsNumeric(txtUnitExchange.Text.Trim) Then
                MsgBox("请输入适当单位换算！")
                txtUnitExchange.Focus()
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Binding can raise this event while SelectedValue is not yet an Int16, for example while it
    ''' is still a DataRowView; the type test skips those events. As a result the tooltip updates
    ''' only if the bound Item_Type_ID values are Int16.
    ''' </summary>
    Private Sub cboItemType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboItemType.SelectedIndexChanged

        If TypeOf cboItemType.SelectedValue Is Int16 Then
            Dim sDescription As String = Material.Get_Type_Description(CShort(Me.cboItemType.SelectedValue))
            ToolTip1.SetToolTip(Me.cboItemType, sDescription)
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        If Me.IsShow Then
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' The Editing_Material setter loads the images, so it must run before Load for the zoom mode
    ''' to be applied.
    ''' </summary>
    Private Sub NewMaterial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.ImeMode = Windows.Forms.ImeMode.OnHalf
        If UcPicView1.ImgDt IsNot Nothing AndAlso UcPicView1.ImgDt.Rows.Count > 0 Then
            Me.UcPicView1.UcPic1.pbPic.SizeMode = Windows.Forms.PictureBoxSizeMode.Zoom
        End If
    End Sub

    ''' <summary>
    ''' The ratio means 1 new unit = n old units; for example, switching from g to kg means n =
    ''' 1000. Non-numeric input aborts. txtID must hold an integer, so CInt fails for an item that
    ''' has not been saved yet.
    ''' </summary>
    Private Sub btnModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModify.Click
        '更改相关应用
        Dim i As String = InputBox("新的单位和老单位的换算率，1新单位=n老单位，" & vbCrLf & "n=")
        If Not IsNumeric(i) Then
            MsgBox("请输入换算率（数值）。", MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        op_Ac.op_Change_Item_Unit(CInt(Me.txtID.Text),
                                  CType(i, Single), Me.cboUnit.Text)


    End Sub

    ''' <summary>
    ''' Opens a lookup of existing items whose draw number or name contains the entered text; a grid
    ''' stays unbound when its field is empty. In edit mode it also re-enables OK.
    ''' </summary>
    Private Sub btnCheckItemInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckItemInfo.Click
        Dim f As New frmCheckItemInfo

        If Me.txtDrawNo.Text.Trim <> "" Then
            Dim sSql = "Select Item_ID,Item,Item_DrawNo,Item_Name,Item_Spec2,Item_Material,Item_Remark From Item Where Item_DrawNo Like '%" + DC.Y(Me.txtDrawNo.Text.Trim) + "%'"
            Dim dt As DataTable = DC.GetTable(sSql, True)
            f.dgvDrawNO.DataSource = dt
        End If

        If Me.txtName.Text.Trim <> "" Then
            Dim sSql2 = "Select Item_ID,Item,Item_DrawNo,Item_Name,Item_Spec2,Item_Material,Item_Remark From Item Where Item_Name Like '%" + DC.Y(Me.txtName.Text.Trim) + "%'"
            Dim dt As DataTable = DC.GetTable(sSql2, True)
            f.dgvName.DataSource = dt
        End If
        f.Show()
        If Me.IsShow = False Then
            btnOk.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' txtID is converted implicitly to Int64, so it fails when the box is empty.
    ''' </summary>
    Private Sub btnAcceptAudit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcceptAudit.Click
        Dim mID As Int64 = txtID.Text
        Material.Audit_Accept(mID, Me.IA_ID, Me.IAH_ID)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Opens a message addressed to the initiator of audit record IA_ID, with the item ID already
    ''' in the text.
    ''' </summary>
    Private Sub btnReportErr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportErr.Click
        Dim mID As Int64 = txtID.Text
        Dim IA As New t_Item_Info_Audit(IA_ID)
        '发现错误
        RALDATEC_Communication.Msg.ComposeMsg(IA.f_Initor, "Item_ID=" & mID & "错误报告：" & vbCrLf)

    End Sub

    ''' <summary>
    ''' Builds a fresh Material from the controls, without KisCode or ID. An empty numeric box
    ''' leaves that property at its default, while non-numeric text throws an InvalidCastException.
    ''' Unit comes from SelectedItem, so typed text that is not a list item is not picked up.
    ''' </summary>
    Public Function ToMaterial() As Material
        Dim M As New Material()
        M.Item = Trim(txtItem.Text)
        M.Product_ID = CInt(Me.cboProduct.SelectedValue)
        M.DrawNo = Trim(txtDrawNo.Text)
        M.Name = Trim(txtName.Text)
        M.EnglishName = Trim(txtEnglishname.Text)
        M.Specification = Trim(txtSpecification.Text)
        M.Spec2 = Trim(txtSpec2.Text)
        M.Version = Trim(txtVersion.Text)
        M.Color = Trim(txtColor.Text)
        M.Material = Trim(txtMaterial.Text)

        M.Unit = cboUnit.SelectedItem
        M.UnitInteger = Me.cboUnitInteger.Checked

        M.Unit2 = Trim(txtUnit2.Text)
        If Trim(txtUnitExchange.Text) = "" Then
            M.UnitExchange = 1
        Else
            M.UnitExchange = CType(txtUnitExchange.Text, Double)
        End If

        ' Index 0 gives "M"; any other index gives "B".
        M.MB = IIf(cboMB.SelectedIndex = 0, "M", "B")
        M.Type = cboItemType.SelectedValue

        ' Looks the warehouse up in the in-memory collection by the selected ID.
        M.WareHouse = RALDATEC.WareHouses.ItemByID(cboStore.SelectedValue)
        M.Remark = Trim(Me.txtRemark.Text)

        M.Company_ID = RALDATEC.ID


        If Me.txtNetWeight.Text <> "" Then M.NetWeight = CType(Me.txtNetWeight.Text, Single)
        If Me.txtPackageNetWeight.Text <> "" Then M.Package_Net_Weight = CType(Me.txtPackageNetWeight.Text, Single)
        If Me.txtPackageUnit.Text <> "" Then M.Package_Unit = CType(Me.txtPackageUnit.Text, Single)
        If Me.txtPackageWeight.Text <> "" Then M.Package_Weight = CType(Me.txtPackageWeight.Text, Single)
        M.Alias_ = Me.txtAlias.Text.Trim
        M.Class1 = Me.cboClass1.Text.Trim
        M.Class2 = Me.cboClass2.Text.Trim
        M.Class3 = Me.cboClass3.Text.Trim
        M.Paper = Me.cboPaper.Text

        ' The drawer assignment is wrapped because SelectedValue may be Nothing or not
        ' convertible; on failure M.Drawer keeps its default.
        Try
            M.Drawer = Me.cboDrawer.SelectedValue
        Catch ex As Exception

        End Try
        M.Standard = Me.txtStandard.Text.Trim
        M.Grades = Me.txtGrades.Text.Trim
        ' An empty box stores 0 days; non-numeric text throws.
        If Me.txtQualityGuaranteeDays.Text <> "" Then M.QualityGuaranteeDays = CInt(Me.txtQualityGuaranteeDays.Text) Else M.QualityGuaranteeDays = 0

        Return M
    End Function

    ''' <summary>
    ''' Overwrites an existing Material in place, including KisCode, and leaves its ID untouched.
    ''' Weight fields whose boxes are empty keep the values the object already had.
    ''' </summary>
    Public Sub ToMaterial(ByVal M As Material)
        M.KisCode = Me.txtKisCode.Text.Trim
        M.Item = Trim(txtItem.Text)
        M.Product_ID = CInt(Me.cboProduct.SelectedValue)
        M.DrawNo = Trim(txtDrawNo.Text)
        M.Name = Trim(txtName.Text)
        M.EnglishName = Trim(txtEnglishname.Text)
        M.Specification = Trim(txtSpecification.Text)
        M.Spec2 = Trim(txtSpec2.Text)
        M.Version = Trim(txtVersion.Text)
        M.Color = Trim(txtColor.Text)
        M.Material = Trim(txtMaterial.Text)

        M.Unit = cboUnit.SelectedItem
        M.UnitInteger = Me.cboUnitInteger.Checked

        M.Unit2 = Trim(txtUnit2.Text)
        If Trim(txtUnitExchange.Text) = "" Then
            M.UnitExchange = 1
        Else
            M.UnitExchange = CType(txtUnitExchange.Text, Double)
        End If

        M.MB = IIf(cboMB.SelectedIndex = 0, "M", "B")
        M.Type = cboItemType.SelectedValue

        M.WareHouse = RALDATEC.WareHouses.ItemByID(cboStore.SelectedValue)
        M.Remark = Trim(Me.txtRemark.Text)

        M.Company_ID = RALDATEC.ID

        If Me.txtNetWeight.Text <> "" Then M.NetWeight = CType(Me.txtNetWeight.Text, Single)
        If Me.txtPackageNetWeight.Text <> "" Then M.Package_Net_Weight = CType(Me.txtPackageNetWeight.Text, Single)
        If Me.txtPackageUnit.Text <> "" Then M.Package_Unit = CType(Me.txtPackageUnit.Text, Single)
        If Me.txtPackageWeight.Text <> "" Then M.Package_Weight = CType(Me.txtPackageWeight.Text, Single)

        M.Alias_ = Me.txtAlias.Text.Trim
        M.Class1 = Me.cboClass1.Text.Trim
        M.Class2 = Me.cboClass2.Text.Trim
        M.Class3 = Me.cboClass3.Text.Trim
        M.Paper = Me.cboPaper.Text

        Try
            M.Drawer = Me.cboDrawer.SelectedValue
        Catch ex As Exception

        End Try

        M.Standard = Me.txtStandard.Text.Trim
        M.Grades = Me.txtGrades.Text.Trim
        If Me.txtQualityGuaranteeDays.Text <> "" Then M.QualityGuaranteeDays = CInt(Me.txtQualityGuaranteeDays.Text) Else M.QualityGuaranteeDays = 0

    End Sub

    ''' <summary>
    ''' The setter stores M and copies its fields into the controls, loads its images and selects
    ''' its drawer. Passing Nothing throws at the first field access.
    ''' </summary>
    Public Property Editing_Material() As Material
        Get
            Return mMaterial
        End Get
        Set(ByVal M As Material)
            mMaterial = M
            '-------传入值。
            Me.txtKisCode.Text = mMaterial.KisCode
            Me.txtID.Text = mMaterial.ID
            Me.txtItem.Text = mMaterial.Item
            Me.txtDrawNo.Text = mMaterial.DrawNo
            Me.txtName.Text = mMaterial.Name
            Me.txtEnglishname.Text = mMaterial.EnglishName
            Me.txtSpecification.Text = mMaterial.Specification
            Me.txtSpec2.Text = mMaterial.Spec2
            Me.txtVersion.Text = mMaterial.Version
            ' Selects the type by display text equal to the enum member name, so the
            ' Item_Type_Name values must match the enum names.
            Me.cboItemType.Text = System.Enum.GetName(GetType(Item_Type), mMaterial.Type)

            Me.cboUnit.Text = mMaterial.Unit
            Me.cboUnitInteger.Checked = mMaterial.UnitInteger
            Me.txtUnit2.Text = mMaterial.Unit2
            Me.txtUnitExchange.Text = mMaterial.UnitExchange
            ' "M" maps to index 0; any other value maps to 1.
            Me.cboMB.SelectedIndex = IIf(mMaterial.MB = "M", 0, 1)
            Me.txtMaterial.Text = mMaterial.Material

            ' The warehouse is selected by name text, not by ID.
            Me.cboStore.Text = mMaterial.WareHouse.Name

            Me.txtRemark.Text = mMaterial.Remark

            Me.txtNetWeight.Text = mMaterial.NetWeight
            Me.txtPackageNetWeight.Text = mMaterial.Package_Net_Weight
            Me.txtPackageWeight.Text = mMaterial.Package_Weight
            Me.txtPackageUnit.Text = mMaterial.Package_Unit
            Me.txtAlias.Text = mMaterial.Alias_
            Me.cboClass1.Text = mMaterial.Class1
            Me.cboClass2.Text = mMaterial.Class2
            Me.cboClass3.Text = mMaterial.Class3
            Me.cboPaper.Text = mMaterial.Paper
            ' When Product_ID is 0 or the owner product cannot be resolved, the "(无)" selection
            ' from the constructor stays.
            If mMaterial.Product_ID > 0 AndAlso mMaterial.OwnerProduct IsNot Nothing Then
                Me.cboProduct.Text = mMaterial.OwnerProduct.ShowName

            End If
            ' Only images with Exist=1 are loaded.
            Dim dtImg As DataTable = DataControl.DC.GetTable("Select Img_ID As ID,Img_Name As Name,Img_Description As Description,[Image],'' As DML  From Item_Image Where Item_ID=" & mMaterial.ID & " And Exist=1", True)
            UcPicView1.DataSource = dtImg


            Try
                ' Drawer 0 selects the "(无)" row that LoadDrawer appended.
                If Me.mMaterial.Drawer = 0 Then
                    Me.cboDrawer.SelectedValue = Me.mMaterial.Drawer
                Else
                    Dim dt As DataTable = Me.cboDrawer.DataSource

                    ' A drawer missing from the bound list is appended with a name from
                    ' t_HR.ID2Name, so it can still be selected and shown. Any failure here is
                    ' swallowed.
                    Dim b As Boolean = DC.Find_In_Table_Exist(dt, "HR_ID", Me.mMaterial.Drawer)
                    If Not b Then
                        Dim row As DataRow = dt.NewRow
                        row("HR_ID") = Me.mMaterial.Drawer
                        row("HR_Name") = t_HR.ID2Name(Me.mMaterial.Drawer, Nothing)
                        dt.Rows.Add(row)
                    End If
                    Me.cboDrawer.SelectedValue = Me.mMaterial.Drawer
                End If

            Catch ex As Exception

            End Try

            Me.txtStandard.Text = Me.mMaterial.Standard
            Me.txtGrades.Text = Me.mMaterial.Grades
            Me.txtQualityGuaranteeDays.Text = Me.mMaterial.QualityGuaranteeDays
        End Set
    End Property


    ''' <summary>
    ''' True switches to display mode: the validator is off, most fields are locked, the M/B
    ''' selector is hidden, cboPaper becomes editable, btnModify is hidden, and the drawer name is
    ''' shown as text. False unlocks the fields, but cboStore and cboDrawer stay disabled in both
    ''' modes.
    ''' </summary>
    Public Property IsShow() As Boolean
        Get
            Return mIsShow
        End Get
        Set(ByVal value As Boolean)
            mIsShow = value
            If value = True Then
                Me.TextBoxValidator1.Enabled = False
                '-------传入值。
                Me.txtKisCode.ReadOnly = True
                Me.txtItem.ReadOnly = True
                Me.txtDrawNo.ReadOnly = True
                Me.txtName.ReadOnly = True
                Me.txtEnglishname.ReadOnly = True
                Me.txtSpecification.ReadOnly = True
                Me.txtSpec2.ReadOnly = True
                Me.txtVersion.ReadOnly = True
                Me.cboItemType.Enabled = False

                Me.cboUnit.Enabled = False
                Me.txtUnit2.Enabled = False
                Me.txtUnitExchange.Enabled = False
                Me.txtMaterial.ReadOnly = True
                Me.cboStore.Enabled = False

                Me.txtRemark.ReadOnly = True
                Me.cboMB.Enabled = False
                Me.cboMB.Visible = False
                Me.lblMB.Visible = False
                Me.txtNetWeight.ReadOnly = True
                Me.txtPackageNetWeight.ReadOnly = True
                Me.txtPackageWeight.ReadOnly = True
                Me.txtPackageUnit.ReadOnly = True
                Me.txtAlias.ReadOnly = True
                Me.cboClass1.Enabled = False
                Me.cboClass2.Enabled = False
                Me.cboClass3.Enabled = False
                Me.txtColor.ReadOnly = True
                Me.cboProduct.Enabled = False
                Me.UcPicView1.Editable = False
                Me.cboDrawer.Enabled = False
                Me.cboPaper.Enabled = True
                Me.btnModify.Visible = False

                ' The DropDown style lets Text hold a name that may not be a list item.
                ' Editing_Material must be set before IsShow for the name to appear.
                Me.cboDrawer.DropDownStyle = ComboBoxStyle.DropDown
                If mMaterial IsNot Nothing AndAlso mMaterial.Drawer <> 0 Then
                    Me.cboDrawer.Text = DataControl.AA.HR_Convert_ID_To_Name(mMaterial.Drawer)
                End If

            Else
                Me.TextBoxValidator1.Enabled = True
                '-------传入值。
                Me.txtKisCode.ReadOnly = False
                Me.txtItem.ReadOnly = False
                Me.txtDrawNo.ReadOnly = False
                Me.txtName.ReadOnly = False
                Me.txtEnglishname.ReadOnly = False
                Me.txtSpecification.ReadOnly = False
                Me.txtSpec2.ReadOnly = False
                Me.txtVersion.ReadOnly = False
                Me.cboItemType.Enabled = True

                Me.cboUnit.Enabled = True

                Me.txtUnit2.Enabled = True
                Me.txtUnitExchange.Enabled = True
                Me.txtMaterial.ReadOnly = False
                Me.cboStore.Enabled = False


                Me.txtRemark.ReadOnly = False
                Me.cboMB.Enabled = True
                Me.cboMB.Visible = True
                Me.lblMB.Visible = True
                Me.txtNetWeight.ReadOnly = False
                Me.txtPackageNetWeight.ReadOnly = False
                Me.txtPackageWeight.ReadOnly = False
                Me.txtPackageUnit.ReadOnly = False
                Me.txtAlias.ReadOnly = False
                Me.cboClass1.Enabled = True
                Me.cboClass2.Enabled = True
                Me.cboClass3.Enabled = True
                Me.txtColor.ReadOnly = False
                Me.cboProduct.Enabled = True
                Me.UcPicView1.Editable = True
                Me.cboDrawer.Enabled = False
                Me.cboPaper.Enabled = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rebinding the type and warehouse lists resets their selections, so JustModify reselects the
    ''' type and warehouse afterwards. The earlier type selection applies only when neither flag
    ''' rebinds. The WuJin and Equip branches both load the warehouses flagged Is_Wujin=1 for the
    ''' current company.
    ''' </summary>
    Private Sub frmMaterial_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown

        If Me.Editing_Material IsNot Nothing AndAlso Me.Editing_Material.Product_ID > 0 Then
            ' Shows the owner product abbreviation in place of the display name set by
            ' Editing_Material.
            Me.cboProduct.Text = Me.Editing_Material.OwnerProduct_Abb

        End If

        If JustModify Then
            Me.cboItemType.SelectedValue = Me.Editing_Material.Type
        End If

        If Me.IsWuJinItem Then
            Dim DtType As DataTable = DC.GetTable("Select * From Item_Type Where Is_WuJin_Type=1 ", True)
            Me.cboItemType.DataSource = DtType
            Me.cboItemType.ValueMember = "Item_Type_ID"
            Me.cboItemType.DisplayMember = "Item_Type_Name"

            Me.cboStore.DataSource = DC.GetTable("Select * From Warehouse Where Company_ID=" & RALDATEC.ID & " And Is_Wujin=1 ", True)
            Me.cboStore.DisplayMember = "WareHouse_Name"
            Me.cboStore.ValueMember = "WareHouse_ID"
        End If
        If Me.IsEquipItem Then
            Dim DtType As DataTable = DC.GetTable("Select * From Item_Type Where Is_Equip_Type=1 ", True)
            Me.cboItemType.DataSource = DtType
            Me.cboItemType.ValueMember = "Item_Type_ID"
            Me.cboItemType.DisplayMember = "Item_Type_Name"

            Me.cboStore.DataSource = DC.GetTable("Select * From Warehouse Where Company_ID=" & RALDATEC.ID & " And Is_Wujin=1 ", True)
            Me.cboStore.DisplayMember = "WareHouse_Name"
            Me.cboStore.ValueMember = "WareHouse_ID"
        End If
        ' Reapplies the edited material's type and warehouse after any rebinding above.
        If JustModify Then
            Me.cboItemType.SelectedValue = Me.Editing_Material.Type
            Me.cboStore.Text = Me.Editing_Material.WareHouse.Name
        End If

    End Sub
    ''' <summary>
    ''' Builds "name &lt;version&gt;" from the picked row and assigns it to Text; the bound
    ''' selection changes only if that text matches a list entry.
    ''' </summary>
    Private Sub btnSelectFirstProduct_Click(sender As System.Object, e As System.EventArgs) Handles btnSelectFirstProduct.Click
        Dim f As New frmSelectProduct(theBu, en_Bu_Select_Product_Option.Bu_All, New Long() {})
        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim sName As String = f.dgv.CurrentRow.Cells("产品通称").Value
            Dim sVersion As String = f.dgv.CurrentRow.Cells("版本").Value
            Me.cboProduct.Text = sName + " <" + sVersion + ">"
        End If
    End Sub

    Private Sub txtMaterial_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMaterial.TextChanged

    End Sub

    ''' <summary>
    ''' Copies the Item_Unit_Integer flag from the first item found using the selected unit into the
    ''' checkbox. Any exception, such as one from a lookup that finds no row, is swallowed and the
    ''' checkbox keeps its state.
    ''' </summary>
    Private Sub cboUnit_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboUnit.SelectedIndexChanged
        Try
            If Me.cboUnit.Text <> "" Then
                Dim sUnit As String = ""
                sUnit = Me.cboUnit.Text
                Dim dr = DC.GetRow("Select Item_Unit_Integer From Item Where Item_Unit='" & DC.Y(sUnit) & "'", Nothing)
                cboUnitInteger.Checked = dr!Item_Unit_Integer
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
