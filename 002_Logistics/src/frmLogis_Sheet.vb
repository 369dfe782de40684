' Lets the user edit the logistics fee lines of one delivery and save them. The id-taking
' constructor loads the delivery record, fills the read-only header fields and builds the detail
' grid, adding a pricing-method combo column that is backed by the hidden CLO_PT_ID column.
' Editing a quantity or unit price recomputes that row's subtotal and the fee total. On OK, each
' grid row is updated or inserted, and then the delivery's fee method and fee are written back.
Imports DataControl
Public Class frmLogis_Sheet

    Public Property Delivery_ID As Long

    Public Property Delivery As ERP.t_Account_Delivery

    ''' <summary>
    ''' Selects the first fee-method item as the default; the id-taking constructor chains here and
    ''' then replaces it with the stored value.
    ''' </summary>
    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        cboFeeMethod.SelectedIndex = 0
    End Sub

    Public Sub New(ByVal mDelivery_ID As Long)
        Me.New()

        ' Delivery_ID must be set before NewSheetTable runs, because the grid query filters on it.
        Me.Delivery_ID = mDelivery_ID
        Me.Delivery = New ERP.t_Account_Delivery(mDelivery_ID)

        ' Shows only the date part, with the time dropped.
        Me.txtDeliveryDate.Text = Me.Delivery.f_Delivery_Date.Date
        Me.txtTrackNo.Text = Me.Delivery.f_TrackNo
        Me.txtContractNo.Text = Me.Delivery.f_Contract_No
        ' The related lookups may be Nothing, in which case these boxes stay blank.
        If Me.Delivery.objCF_ID Is Nothing = False Then Me.txtCF.Text = Me.Delivery.objCF_ID.f_CF_Chinese_Name
        Me.txtDCNo.Text = Me.Delivery.f_DC_No
        If Me.Delivery.objLC_ID Is Nothing = False Then Me.txtLogisCompany.Text = Me.Delivery.objLC_ID.f_LC_Name
        If Me.Delivery.objDT_ID Is Nothing = False Then Me.txtDT.Text = Me.Delivery.objDT_ID.f_Delivery
        Me.cboFeeMethod.Text = Me.Delivery.f_FeeMethod
        Me.txtFee.Text = Me.Delivery.f_Fee
        Call NewSheetTable()
    End Sub

    Private Sub NewSheetTable()
        Dim tSheetItem As New ERP.t_Logistics_Sheet_Item
        Dim tQuery As New Query(tSheetItem)
        tQuery.JoinTable = New BaseTable() {New ERP.t_Logistics_Fee_Price_Type}
        ' The trailing empty literal yields an empty state column, which is hidden below.
        tQuery.s_SelectFields = "CLOD_ID,Title,Clo_PT_ID,Price,Qty,Item_Value,Remark,''"
        tQuery.s_SelectFieldAlias = "CLOD_ID,科目,CLO_PT_ID,单价,数量,小计,备注,state"
        tQuery.s_WhereField = "Delivery_ID"
        tQuery.s_WhereFieldOP = "="
        tQuery.WhereFieldValue = New Object() {Delivery_ID}

        Me.dgvLogis_Detail.DataSource = DC.GetTable(tQuery.ToSQL, True)
        AA.DV_Hide_Columns(dgvLogis_Detail, "CLOD_ID,CLO_PT_ID,State")

        Dim tDvCol As New DataGridViewComboBoxColumn
        tDvCol.Name = "计价方式"
        ' The combo column is added after the DataSource is set, so it is unbound, and its values
        ' are filled in the Shown handler.
        Me.dgvLogis_Detail.Columns.Insert(2, tDvCol)
        tDvCol.HeaderText = "计价方式"
        tDvCol.DataSource = DC.GetTable("Select * From Logistics_Fee_Price_Type", True)
        tDvCol.DisplayMember = "CLO_Price_Type"
        tDvCol.ValueMember = "CLO_PT_ID"

        AA.DV_Set_SortMode(dgvLogis_Detail, "科目,计价方式,单价,数量,小计,备注")
        AA.DV_ReadOnly_Columns(dgvLogis_Detail, "小计")
        AA.DV_Format_Columns(dgvLogis_Detail, "单价,数量,小计")

    End Sub

    Private Sub LoadSheetTable()

    End Sub

    ''' <summary>
    ''' Example: quantity 3 and unit price 12.5 give a subtotal of 37.5. The total then adds every
    ''' row's subtotal, counting DBNull as 0, so 37.5 plus 1200 shows as 1,237.5 (thousands
    ''' grouping, at most four decimals).
    ''' </summary>
    Private Sub dgvLogis_Detail_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvLogis_Detail.CellValueChanged
        Dim sColName As String
        Dim tDr As DataGridViewRow
        sColName = dgvLogis_Detail.Columns(e.ColumnIndex).Name
        tDr = dgvLogis_Detail.Rows(e.RowIndex)
        ' Copies the chosen price type into the hidden id column, which is what gets saved.
        If sColName = "计价方式" Then tDr.Cells("Clo_PT_ID").Value = tDr.Cells(e.ColumnIndex).Value
        If sColName = "数量" Or sColName = "单价" Then
            If IsDBNull(tDr.Cells("数量").Value) Or IsDBNull(tDr.Cells("单价").Value) Then
                tDr.Cells("小计").Value = Convert.DBNull
            Else
                tDr.Cells("小计").Value = tDr.Cells("数量").Value * tDr.Cells("单价").Value
            End If

            Dim stotal As Decimal = 0
            For i = 0 To dgvLogis_Detail.RowCount - 1
                stotal += DC.Isnull(dgvLogis_Detail.Rows(i).Cells("小计").Value, 0)
            Next
            txtFee.Text = Format(stotal, "###,###,###,###,###,##0.####")
        End If
    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        Dim iCLO_PT_ID As Integer
        Dim gCLOD_ID As Long
        Dim gCLO_ID As Long
        Dim sLPriceType As String
        Dim iQty As Integer
        Dim dPrice As Decimal
        Dim dLPTotal As Decimal
        Dim sRemark As String

        ' RowCount includes the blank new-row placeholder, so a grid holding only that row counts
        ' as empty.
        If dgvLogis_Detail.RowCount = 0 OrElse (dgvLogis_Detail.RowCount = 1 AndAlso dgvLogis_Detail.Rows(0).IsNewRow) Then
            MsgBox("请输入费用明细内容。") : Exit Sub
        End If
        ' Every row is checked before any write, so a missing pricing method stops the save before
        ' anything is stored.
        For Each tChkRow As DataGridViewRow In dgvLogis_Detail.Rows
            If Not tChkRow.IsNewRow AndAlso (tChkRow.Cells("CLO_PT_ID").Value Is Nothing OrElse IsDBNull(tChkRow.Cells("CLO_PT_ID").Value)) Then
                MsgBox("请选择计价方式。") : Exit Sub
            End If
        Next
        For i As Integer = 0 To dgvLogis_Detail.RowCount - 1
            If dgvLogis_Detail.Rows(i).IsNewRow Then Continue For
            Dim dr As DataGridViewRow = dgvLogis_Detail.Rows(i)
            gCLOD_ID = DC.Isnull(dr.Cells("CLOD_ID").Value, 0)
            ' This direct assignment relies on the check above having rejected empty ids.
            iCLO_PT_ID = dr.Cells("CLO_PT_ID").Value
            sLPriceType = DC.Isnull(dr.Cells("科目").Value, "")
            iQty = DC.Isnull(dr.Cells("数量").Value, 0)
            dPrice = DC.Isnull(dr.Cells("单价").Value, 0)
            dLPTotal = DC.Isnull(dr.Cells("小计").Value, 0)
            sRemark = DC.Isnull(dr.Cells("备注").Value, "")
            ' Rows loaded from the database carry a CLOD_ID; rows the user added have DBNull,
            ' which becomes 0 and leads to an insert.
            If gCLOD_ID > 0 Then
                Dim tSheetItem As New ERP.t_Logistics_Sheet_Item(gCLOD_ID)
                tSheetItem.Fill_All(Delivery_ID, sLPriceType, iCLO_PT_ID, iQty, dPrice, dLPTotal, sRemark, #1/1/1900#)
                tSheetItem.Update()
            Else
                Dim tSheetItem As New ERP.t_Logistics_Sheet_Item
                tSheetItem.Fill_All(Delivery_ID, sLPriceType, iCLO_PT_ID, iQty, dPrice, dLPTotal, sRemark, #1/1/1900#)
                tSheetItem.Insert()
            End If
        Next

        Me.Delivery.f_FeeMethod = Me.cboFeeMethod.Text
        ' A blank or non-numeric fee is saved as 0.
        If IsNumeric(Me.txtFee.Text) Then
            Me.Delivery.f_Fee = Me.txtFee.Text
        Else
            Me.Delivery.f_Fee = 0
        End If
        ' Only the FeeMethod and Fee columns of the delivery are written.
        Me.Delivery.Update("FeeMethod,Fee")
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Sets each row's combo from the stored id once the form is shown, since the unbound column
    ''' has no value of its own.
    ''' </summary>
    Private Sub frmLogis_Sheet_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        For i As Integer = 0 To dgvLogis_Detail.RowCount - 1
            If dgvLogis_Detail.Rows(i).IsNewRow Then Continue For
            dgvLogis_Detail.Rows(i).Cells("计价方式").Value = dgvLogis_Detail.Rows(i).Cells("CLO_PT_ID").Value
        Next
    End Sub
End Class
