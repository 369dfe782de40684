' Creates or edits a sheet template, which is a named, numbered list of product versions tied to
' one customer facility of the given AW. The two-argument constructor sets up an empty grid with
' the item columns. The three-argument constructor loads an existing template, locks the facility
' and fills the grid ordered by No. The add and delete buttons change only the grid's DataTable
' and the DeletedSTI list. Nothing is written to the database until btnOk saves the header and
' items, choosing insert or update by whether ST is 0.
Imports DataControl
Imports ERP
Imports ERP.ERP_RALDATEC

Public Class frmSheetTemplate

    Dim AW As Integer
    Dim Bu As Integer

    ''' <summary>
    ''' Zero means a new template is being created; any other value is the ID of the template being
    ''' edited, set only by the three-argument constructor.
    ''' </summary>
    Dim ST As Long = 0

    ''' <summary>
    ''' STI_ID values of grid rows removed by the user that already exist in the database; btnOk
    ''' deletes them only in edit mode.
    ''' </summary>
    Dim DeletedSTI As New List(Of Long)

    Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    'insert
    Sub New(ByVal AW_ID As Integer, ByVal Bu_ID As Integer)
        MyClass.New()

        AW = AW_ID
        Bu = Bu_ID

        Dim dt As DataTable = DC.GetTable("select cf_aw.CF_ID, Customer_Facility.CF_Chinese_Name " & _
        " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW_ID, True)

        cboCF.DataSource = dt
        cboCF.DisplayMember = "CF_Chinese_Name"
        cboCF.ValueMember = "CF_ID"

        ' Top 0 returns no rows but the full column schema, so btnAddPS can add rows with No,
        ' PS_ID and the product columns before anything is saved.
        Dim Sql As String = "Select Top 0 STI_ID, STI.No, STI.PS_ID, " _
                        & "Product.Product_Chinese_Name As 产品名称, " _
                        & "Product.Abb As 编码, " _
                        & "Product.Product_PartNo as 客户零件号, " _
                        & "PS_Version.PS_Version As 版本 From Sheet_Template_Item As STI " _
                        & " Inner Join PS_Version On STI.PS_ID=PS_Version.PS_ID " _
                        & " Inner Join Product On Product.Product_ID=PS_Version.Product_ID "

        dgvItems.DataSource = DC.GetTable(Sql, True)
        ' STI_ID stays in the table while hidden; a DBNull value there marks a row that has not
        ' been saved yet.
        AA.DV_Hide_Columns(dgvItems, "STI_ID", False)
        AA.DV_WriteOnly_Columns(dgvItems, "No")

    End Sub

    'update
    Sub New(ByVal AW_ID As Integer, ByVal Bu_ID As Integer, ByVal ST_ID As Long)
        MyClass.New()

        AW = AW_ID
        Bu = Bu_ID
        ST = ST_ID
        Dim WH As New t_Sheet_Template(ST_ID)

        Dim dt As DataTable = DC.GetTable("select cf_aw.CF_ID, Customer_Facility.CF_Chinese_Name " & _
        " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW_ID, True)

        cboCF.DataSource = dt
        cboCF.DisplayMember = "CF_Chinese_Name"
        cboCF.ValueMember = "CF_ID"
        cboCF.SelectedValue = WH.f_CF_ID
        ' In edit mode the facility cannot change, and btnOk's update path never writes f_CF_ID.
        cboCF.Enabled = False
        txtTemplateName.Text = WH.f_Template_Name

        Dim Sql As String = "Select STI_ID, STI.No, STI.PS_ID, " _
                        & "Product.Product_Chinese_Name As 产品名称, " _
                        & "Product.Abb As 编码, " _
                        & "Product.Product_PartNo as 客户零件号, " _
                        & "PS_Version.PS_Version As 版本 From Sheet_Template_Item As STI " _
                        & " Inner Join PS_Version On STI.PS_ID=PS_Version.PS_ID " _
                        & " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " _
                        & " Where STI.ST_ID=" & ST_ID _
                        & " Order By No "

        dgvItems.DataSource = DC.GetTable(Sql, True)
        AA.DV_Hide_Columns(dgvItems, "STI_ID", False)
        AA.DV_WriteOnly_Columns(dgvItems, "No")

    End Sub

    Private Sub btnAddPS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddPS.Click
        ' The selected facility is passed to the product picker as its only filter ID.
        Dim CF As Integer = cboCF.SelectedValue
        Dim frmS As New frmSelectProduct(RALDATEC.GetBu(Bu), en_Bu_Select_Product_Option.SheetTemplate, New Long() {CF})
        frmS.ShowItemCol = False
        frmS.ShowItemPic = False
        frmS.dgv.MultiSelect = True

        Dim Res As DialogResult = frmS.ShowDialog
        If Res = Windows.Forms.DialogResult.OK Then
            Dim IDs As List(Of Long) = AA.dgv_Get_Selected_ID_List(frmS.dgv, "PS_ID")

            Dim dt As DataTable = dgvItems.DataSource
            For i As Integer = 0 To IDs.Count - 1
                Dim PS_ID As Long = IDs(i)
                ' A PS_ID already in the grid is skipped, so each product version appears once per
                ' template.
                If Not DC.Find_In_Table_Exist(dt, "PS_ID", PS_ID) Then
                    Dim PS As New t_Ps_Version(PS_ID)
                    Dim dr As DataRow = dt.NewRow
                    ' The new No is the current maximum plus one; on an empty table Max gives
                    ' DBNull, which Isnull turns into 0, so the first row gets 1. With existing
                    ' Nos 1, 2 and 5, the next row gets 6, and gaps left by deletions are not
                    ' renumbered.
                    dr("No") = DC.Isnull(dt.Compute("Max(No)", ""), 0) + 1
                    dr("PS_ID") = PS_ID
                    dr("产品名称") = PS.Product.f_Product_Chinese_Name
                    dr("编码") = PS.Product.f_Abb
                    dr("客户零件号") = PS.Product.f_Product_PartNo
                    dr("版本") = PS.f_PS_Version

                    dt.Rows.Add(dr)
                End If
            Next

        End If
    End Sub

    Private Sub btnDeletePS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeletePS.Click
        If dgvItems.CurrentRow IsNot Nothing Then
            Dim dgvr As DataGridViewRow = dgvItems.CurrentRow
            ' Only rows loaded from the database carry an STI_ID; unsaved rows added in this
            ' session are simply dropped.
            If Not IsDBNull(dgvr.Cells("STI_ID").Value) Then
                DeletedSTI.Add(dgvr.Cells("STI_ID").Value)
            End If
            AA.dgv_Remove_CurrentRow(dgvItems)
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If txtTemplateName.Text.Trim = "" Then
            MsgBox("请输入出库单模板名称。")
            Exit Sub
        End If
        Dim dt As DataTable = dgvItems.DataSource

        If ST = 0 Then
            Dim ST_NEW As New t_Sheet_Template
            ST_NEW.f_Bu_ID = Bu
            ST_NEW.f_Company_ID = RALDATEC.GetBu(Bu).Company.ID
            ST_NEW.f_CF_ID = cboCF.SelectedValue
            ST_NEW.f_Template_Name = txtTemplateName.Text.Trim
            ST_NEW.f_Editor = theRole.HR_ID
            ST_NEW.f_Insert_Time = DC.Get_Db_Now_ByLocal
            ST_NEW.f_Deleted = False
            ' The header is inserted first so that its IDValue exists to link each item row.
            ST_NEW.Insert()

            For i As Integer = 0 To dt.Rows.Count - 1
                Dim dr As DataRow = dt.Rows(i)
                Dim STI_NEW As New t_Sheet_Template_Item
                STI_NEW.f_ST_ID = ST_NEW.IDValue
                STI_NEW.f_No = DC.Isnull(dr("No"), 0)
                STI_NEW.f_PS_ID = dr("PS_ID")
                STI_NEW.Insert()
            Next
        Else
            Dim ST_NEW As t_Sheet_Template = New t_Sheet_Template(ST)
            ST_NEW.f_Template_Name = txtTemplateName.Text.Trim
            ST_NEW.Update_DirtyCols()

            ' Recorded deletions run before the remaining rows are inserted or updated.
            For i As Integer = 0 To DeletedSTI.Count - 1
                Dim STI_ID As Long = DeletedSTI(i)
                Dim STI_NEW As New t_Sheet_Template_Item(STI_ID)
                STI_NEW.Delete()
            Next

            For i As Integer = 0 To dt.Rows.Count - 1
                Dim dr As DataRow = dt.Rows(i)
                ' A null STI_ID means the row was added in this dialog and needs an insert.
                ' Existing rows get only their No updated, because their PS_ID is never changed in
                ' the grid.
                If IsDBNull(dr("STI_ID")) Then
                    Dim STI_NEW As New t_Sheet_Template_Item
                    STI_NEW.f_ST_ID = ST_NEW.IDValue
                    STI_NEW.f_No = DC.Isnull(dr("No"), 0)
                    STI_NEW.f_PS_ID = dr("PS_ID")
                    STI_NEW.Insert()
                Else
                    Dim STI_ID As Long = dr("STI_ID")
                    Dim STI_NEW As New t_Sheet_Template_Item(STI_ID)
                    STI_NEW.f_No = DC.Isnull(dr("No"), 0)
                    STI_NEW.Update_DirtyCols()
                End If
            Next

        End If

        ' Setting DialogResult closes the modal dialog and reports success to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
