Imports ERP
Imports ERP.ERP_RALDATEC
Imports DataControl

''' <summary>
''' A dialog for picking an item and inserting a rework record for it under a chosen company and
''' business unit. The constructor fills the company list from the current role's department, then
''' fills the business-unit list for the first company returned. Search fills the item grid from a
''' keyword. OK inserts a record for the grid's current row and closes the dialog with OK only when
''' the insert returns a record.
''' </summary>
Public Class frmReworkItem

    Public Sub New()
        InitializeComponent()

        Load_Serve_Com_Bu()
    End Sub

    Private Sub Load_Serve_Com_Bu()

        cboCompany.DropDownStyle = ComboBoxStyle.DropDownList


        Dim dt As DataTable = t_Dep_Service_Company.dtGetServiceCompany(theRole.Department_ID)

        ' With no rows both lists stay empty, so OK later exits without inserting.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Exit Sub
        End If

        ' The first row's company is both preselected and used to bind the business units.
        Dim theCompany_ID As Integer = dt.Rows(0)("Company_ID")

        cboCompany.DataSource = dt
        cboCompany.DisplayMember = "Company_Chinese_Name"
        cboCompany.ValueMember = "Company_ID"

        cboCompany.SelectedValue = theCompany_ID


        Bu.Bind_Company_Bus_Combobox_Enabled(RALDATECGroup.Get_Company(theCompany_ID), Me.cboBu)


        ' Index 0 is selected first, then the selection switches to theBu.ID.
        cboBu.SelectedIndex = 0
        cboBu.SelectedValue = theBu.ID
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click

        Dim theKeyWord As String = txtItemFilter.Text

        If theKeyWord = "" Then
            MsgBox("请输入物料检索关键字")
            Exit Sub
        End If

        ' The keyword is split on single spaces, so "bolt M8" passes two terms to the filter
        ' builder over the five listed columns.
        Dim theSQL As String = "Select Item.Item_ID, " & _
                " Item_Name As 名称, Item_Spec2 As 规格, Item As 物料编码,Item_DrawNo As 图号, Item.Item_Version As 最新版本, Item.Item_Unit As 单位, " & _
                " Item.Item_Material As 材料 " & _
                "  From Item  Where Item.Item_Type_ID In (1,2,3,4) And " & DC.SQL_MakeUp_Multi_Filter("Item.Item_ID,Item.Item,Item.Item_Name,Item_DrawNo,Item.Item_Spec2", theKeyWord.Split(" "))

        Dim dt As DataTable = DC.GetTable(theSQL, True)
        dgvItem.DataSource = dt

        AA.DV_Autosize_Columns(dgvItem, "Item_ID,版本,最新版本,单位", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        If Not dgvItem.DataSource Is Nothing Then

            If cboCompany.Items.Count = 0 Or cboBu.Items.Count = 0 Then
                Exit Sub
            End If

            If Not dgvItem.CurrentRow Is Nothing Then
                Dim theCompany_ID As Integer = cboCompany.SelectedValue
                Dim theBU_ID As Integer = cboBu.SelectedValue
                ' Item_ID stays in the query results so this lookup can read it.
                Dim theItem_ID As Integer = dgvItem.CurrentRow.Cells("Item_ID").Value
                Dim theItemRework As t_Item_Rework = t_Item_Rework.Item_Rework_Insert(theCompany_ID, theBU_ID, theItem_ID)

                ' A Nothing result is treated as an existing entry and shows a message instead of
                ' closing.
                If Not theItemRework Is Nothing Then

                    DialogResult = Windows.Forms.DialogResult.OK
                Else
                    MsgBox("已存在。")
                End If
            End If

        End If
    End Sub

End Class
