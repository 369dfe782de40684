' Provides a dialog for editing the bill of materials of one composite product version within the
' scope given by AW_ID, kept in the AW_Product_Bom table. The one-argument constructor starts ADD
' mode with an empty grid and lets the user pick the parent product. The two-argument constructor
' starts EDIT mode with the parent fixed and its existing child rows loaded. Add and delete
' buttons change only the grid's DataTable, and EDIT mode also records removed child PS_IDs. btnOK
' writes everything to the database: inserts in ADD mode, or deletes, inserts and updates in EDIT
' mode.
Imports DataControl.AA
Imports DataControl.DC
Imports DataControl.Constant
Imports ERP.ERP_RALDATEC

Public Class frmProductBomEdit
    ''' <summary>
    ''' Mode starts as ADD and is switched to EDIT only by the two-argument constructor; every
    ''' button handler branches on it.
    ''' </summary>
    Dim fm As DataControl.OP_Mode = DataControl.OP_Mode.ADD
    Dim AW_ID As Integer
    Property P_PS As ERP.t_Ps_Version
    ''' <summary>
    ''' Created only in the EDIT constructor, so it is Nothing in ADD mode; every use is inside an
    ''' EDIT branch.
    ''' </summary>
    Property Deleted_CPS As List(Of Integer)


    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    Public Sub New(ByVal xAW_ID As Integer)
        Me.New()
        AW_ID = xAW_ID

        dgvBOM.DataSource = Nothing
        ' Top 0 loads only the column schema, so the grid starts empty but has the same columns as
        ' the EDIT query, except that WPS_ID is absent.
        Dim tbS As DataTable = DataControl.DC.GetTable("Select Top 0  Product.Product_ID,PS_Version.PS_ID,Product.Product_PartNo As 客户零件号, Product.Product_Chinese_Name As 产品名称, Product.ABB As 通称, Ps_Version.PS_Version As 版本, C_Qty As 每套个数, WPS.Remark As 备注  From Product " + DataControl.DC.Join("Product", "PS_Version", "Product_ID") + " Inner Join AW_Product_Bom As WPS On WPS.C_PS_ID=PS_Version.PS_ID ", True)
        dgvBOM.DataSource = tbS
        ' Rows built with NewRow in btnAddBom never set 每套个数, so each added child starts with a
        ' quantity of 1.
        tbS.Columns("每套个数").DefaultValue = 1
        DV_Hide_Columns(dgvBOM, "Product_ID", False)
        DV_Autosize_Columns(dgvBOM, "Ps_ID,版本", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
        DV_WriteOnly_Columns(dgvBOM, "每套个数,备注")

    End Sub
    Public Sub New(ByVal xAW_ID As Integer, ByVal xP_PS As ERP.t_Ps_Version)
        Me.New()
        fm = DataControl.OP_Mode.EDIT
        AW_ID = xAW_ID
        P_PS = xP_PS


        txtPartNo.Text = P_PS.Product.f_Product_Customer_DrawNo
        txtName.Text = P_PS.Product.f_Product_Chinese_Name
        txtAbb.Text = P_PS.Product.f_Abb
        txtVer.Text = P_PS.f_PS_Version
        btnSelectBigProduct.Enabled = False

        ' WPS_ID is selected here so that btnOK can tell rows already stored (WPS_ID set) from
        ' rows added in this session (WPS_ID DBNull).
        Dim tbS As DataTable = DataControl.DC.GetTable("Select WPS_ID,Product.Product_ID,PS_Version.PS_ID,Product.Product_PartNo As 客户零件号, Product.Product_Chinese_Name As 产品名称, Product.ABB As 通称, Ps_Version.PS_Version As 版本, C_Qty As 每套个数, WPS.Remark As 备注  From Product " + DataControl.DC.Join("Product", "PS_Version", "Product_ID") + " Inner Join AW_Product_Bom As WPS On WPS.C_PS_ID=PS_Version.PS_ID  Where AW_ID=" & xAW_ID & " And P_PS_ID=" & P_PS.IDValue, True)
        dgvBOM.DataSource = tbS
        tbS.Columns("每套个数").DefaultValue = 1
        DV_Hide_Columns(dgvBOM, "WPS_ID,Product_ID", False)
        DV_Autosize_Columns(dgvBOM, "Ps_ID,版本", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
        DV_WriteOnly_Columns(dgvBOM, "每套个数,备注")

        Deleted_CPS = New List(Of Integer)
    End Sub
    Private Sub btnSelectBigProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectBigProduct.Click
        ' The parent can be chosen only in ADD mode; the EDIT constructor also disables the
        ' button.
        If fm = DataControl.OP_Mode.ADD Then
            Dim R As New ERP.frmSelectProduct(ERP.ERP_RALDATEC.theBu, ERP.en_Bu_Select_Product_Option.Bu_Select_None_Container_Product, New Long() {AW_ID})
            If R.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim xPS_ID As Integer = R.Selected_PS_ID
                P_PS = New ERP.t_Ps_Version(xPS_ID)

                txtPartNo.Text = P_PS.Product.f_Product_Customer_DrawNo
                txtName.Text = P_PS.Product.f_Product_Chinese_Name
                txtAbb.Text = P_PS.Product.f_Abb
                txtVer.Text = P_PS.f_PS_Version
            End If
        End If
    End Sub
    Private Sub btnAddBom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddBom.Click
        If P_PS Is Nothing Then MsgBox("先选择复合产品。", MsgBoxStyle.Information) : Return
        ' The selector receives AW_ID and the parent's PS_ID along with the option for
        ' non-container products.
        Dim R As New ERP.frmSelectProduct(ERP.ERP_RALDATEC.theBu, ERP.en_Bu_Select_Product_Option.Bu_Select_Product_Not_Container_Product, New Long() {AW_ID, P_PS.f_PS_ID})
        If R.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim tbC As DataTable = dgvBOM.DataSource
            ' Each child PS_ID may appear only once in the grid, so selecting the same version
            ' twice shows a message and adds nothing.
            If DataControl.DC.Find_In_Table_Exist(tbC, "PS_ID", R.Selected_PS_ID) Then
                MsgBox("已存在。")
                Return
            End If

            Dim R_C_PS As New ERP.t_Ps_Version(R.Selected_PS_ID)
            Dim drNew As DataRow = tbC.NewRow
            drNew("Product_ID") = R_C_PS.f_Product_ID
            drNew("PS_ID") = R_C_PS.f_PS_ID
            drNew("客户零件号") = R_C_PS.Product.f_Product_Customer_DrawNo
            drNew("产品名称") = R_C_PS.Product.f_Product_Chinese_Name
            drNew("通称") = R_C_PS.Product.f_Abb
            drNew("版本") = R_C_PS.f_PS_Version
            tbC.Rows.Add(drNew)
        End If
    End Sub
    Private Sub btnDeleteBom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteBom.Click
        If P_PS Is Nothing Then MsgBox("先选择复合产品。", MsgBoxStyle.Information) : Return

        If dgvBOM.CurrentRow IsNot Nothing Then
            If fm = DataControl.OP_Mode.ADD Then
                dgv_Remove_CurrentRow(dgvBOM)
            Else
                ' PS_ID is read before the row is removed, because CurrentRow points to another
                ' row afterwards.
                Dim PS_ID As Integer = dgvBOM.CurrentRow.Cells("PS_ID").Value
                dgv_Remove_CurrentRow(dgvBOM)
                Deleted_CPS.Add(PS_ID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' With this empty handler attached, the grid does not show its default error dialog for
    ''' invalid cell input.
    ''' </summary>
    Private Sub dgvBOM_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvBOM.DataError

    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If P_PS Is Nothing Then Return
        If fm = DataControl.OP_Mode.ADD AndAlso dgvBOM.RowCount = 0 Then Return

        For ir As Integer = 0 To dgvBOM.RowCount - 1
            Dim objC_Qty = dgvBOM.Rows(ir).Cells("每套个数").Value
            ' A single empty quantity ends the save before anything is written, and the dialog
            ' stays open.
            If IsDBNull(objC_Qty) Then Return
        Next

        ' ADD mode inserts one AW_Product_Bom record per grid row, all under the same AW_ID and
        ' parent PS_ID.
        If fm = DataControl.OP_Mode.ADD Then
            Dim tb As DataTable = dgvBOM.DataSource
            For ir As Integer = 0 To tb.Rows.Count - 1
                Dim C_PS_ID As Integer = tb.Rows(ir)("PS_ID")
                Dim C_Qty As Decimal = tb.Rows(ir)("每套个数")
                Dim Remark As String = DataControl.DC.Isnull(tb.Rows(ir)("备注"), "")

                Dim newRS As New ERP.t_AW_Product_BOM()
                newRS.f_AW_ID = AW_ID
                newRS.f_P_PS_ID = P_PS.IDValue
                newRS.f_C_PS_ID = C_PS_ID
                newRS.f_C_Qty = C_Qty
                newRS.f_Remark = Remark
                newRS.Insert()
            Next
        End If
        If fm = DataControl.OP_Mode.EDIT Then
            ' Deletions run before the insert loop. For example, if child 42 is deleted and then
            ' added again, its old record is removed first and the new grid row (WPS_ID DBNull) is
            ' then inserted. A child that was added and then deleted in the same session is not
            ' found by ExistAndFill, so nothing is deleted for it.
            If Deleted_CPS.Count > 0 Then
                For idc As Integer = 0 To Deleted_CPS.Count - 1
                    Dim C_PS_ID As Integer = Deleted_CPS(idc)
                    Dim rs As New ERP.t_AW_Product_BOM()
                    If rs.ExistAndFill("AW_ID", AW_ID, "P_PS_ID", P_PS.IDValue, "C_PS_ID", C_PS_ID) Then
                        rs.Delete()
                    End If
                Next
            End If

            Dim tb As DataTable = dgvBOM.DataSource
            For ir As Integer = 0 To tb.Rows.Count - 1
                Dim C_PS_ID As Integer = tb.Rows(ir)("PS_ID")
                Dim C_Qty As Decimal = tb.Rows(ir)("每套个数")
                Dim Remark As String = DataControl.DC.Isnull(tb.Rows(ir)("备注"), "")

                Dim rs As New ERP.t_AW_Product_BOM()

                If IsDBNull(tb.Rows(ir)("WPS_ID")) Then
                    rs.f_AW_ID = AW_ID
                    rs.f_P_PS_ID = P_PS.IDValue
                    rs.f_C_PS_ID = C_PS_ID
                    rs.f_C_Qty = C_Qty
                    rs.f_Remark = Remark
                    rs.Insert()
                Else
                    ' Existing records are reloaded by WPS_ID, and only quantity and remark
                    ' change; the parent and child IDs stay as stored.
                    Dim WPS_ID As Long = tb.Rows(ir)("WPS_ID")
                    rs = New ERP.t_AW_Product_BOM(WPS_ID)

                    rs.f_C_Qty = C_Qty
                    rs.f_Remark = Remark
                    rs.Update()
                End If

            Next
        End If
        ' Setting DialogResult on the modal form closes it and reports OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
