' Corrects the product and version recorded against inbound stock lots in one account book. Query
' looks up account and inventory rows by PS_ID and lot number. Select New picks the replacement
' product and stores its four IDs in form fields. Update passes those IDs, with each lot's LotID,
' to op_Ac_Book_SO_In_PS_Ver_Err_Update. Select New must run before Update, because zero IDs stop
' any update.
Imports DataControl

Public Class frmSO_Product_Err
    ''' <summary>
    ''' WA supplies the AW_ID that filters the product dialog; Bo is the book that is both queried
    ''' and updated.
    ''' </summary>
    Dim WA As ERP.WareHouse
    Dim Bo As ERP.Ac_Book

    ''' <summary>
    ''' These four IDs are set only by btnSelectNew_Click and stay 0 until a product is chosen.
    ''' </summary>
    Dim Item_ID As Integer
    Dim IV_ID As Integer
    Dim Product_ID As Integer
    Dim PS_ID As Integer

    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    ''' <summary>
    ''' Chains to the designer constructor so the controls exist before txtAc_Book is written.
    ''' </summary>
    Sub New(ByVal xW As ERP.WareHouse, ByVal Xb As ERP.Ac_Book)
        ' 此调用是设计器所必需的。
        MyClass.New()

        WA = xW
        Bo = Xb
        txtAc_Book.Text = Bo.Name
        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

#Region " Search "
    Private Sub btnQuery_Click(sender As System.Object, e As System.EventArgs) Handles btnQuery.Click
        If txtPS_ID.Text.Trim = "" OrElse Not IsNumeric(txtPS_ID.Text) Then
            MsgBox("请输入PS_ID。")
            Exit Sub
        End If
        Dim aPS_ID As Integer = txtPS_ID.Text
        Dim aLotNo As String = txtLotNo.Text.Trim
        If aLotNo = "" Then
            MsgBox("请输入入库批次号。")
            Exit Sub
        End If
        ' Query shows only the first lot of a comma list; for example, "A1,A2" displays lot A1,
        ' while Update handles every lot.
        If aLotNo.Split(",").Length > 1 Then
            aLotNo = aLotNo.Split(",")(0)
        End If

        ' datasource
        AA.DV_Set_DataSource(Me.dgvQuery, Get_dtAc(Bo, aPS_ID, aLotNo), "", "")
        AA.DV_Set_DataSource(Me.dgvInv, Get_dtInv(Bo, aPS_ID, aLotNo), "", "")
    End Sub


    ''' <summary>
    ''' Returns account rows joined to lot, title, product and version data, filtered on PS_ID and
    ''' lot number. They are ordered by Ac_ID, so row 0 has the lowest Ac_ID.
    ''' </summary>
    Private Function Get_dtAc(ByVal Book As ERP.Ac_Book _
                              , ByVal PS_ID As Integer _
                              , ByVal LotNo As String) As DataTable
        Dim tLot As New ERP.t_Lot(Book.Bu.Lot_Table)
        Dim ta As New ERP.t_Ac(Book.Ac_Table)
        Dim Q As New DataControl.Query(ta)
        Q.JoinTable = New BaseTable() {tLot, New ERP.t_Ac_Title, New ERP.t_Product, New ERP.t_Ps_Version}
        Q.s_SelectFields = "Ac_ID,Ac_RecordNo,Ac_Date,PS_ID,Ac_Title,Product_Chinese_Name,Abb,Ac_IO,LotID,LotNo,Ac_Quantity"
        Q.s_SelectFieldAlias = "Ac_ID,单据号,日期,PS_ID,科目,名称,通称,Ac_IO,LotID,批次号,数量"
        Q.s_WhereField = "PS_ID,LotNo"
        Q.WhereFieldValue = New Object() {PS_ID, LotNo}
        Q.s_OrderBy = "Ac_ID"

        Return Q.To_DataTable

    End Function

    ''' <summary>
    ''' Uses the same filter on the inventory table; the result is only displayed and is not read by
    ''' either update path.
    ''' </summary>
    Private Function Get_dtInv(ByVal Book As ERP.Ac_Book _
                              , ByVal PS_ID As Integer _
                              , ByVal LotNo As String) As DataTable
        Dim tLot As New ERP.t_Lot(Book.Bu.Lot_Table)
        Dim tInv As New ERP.t_Inv_Part(Book.Inv_Table)
        Dim Q As New DataControl.Query(tInv)
        Q.JoinTable = New BaseTable() {tLot, New ERP.t_Product, New ERP.t_Ps_Version}
        Q.s_SelectFields = "Inv_ID,PS_ID,Product_Chinese_Name,Abb,LotID,LotNo,Inv_Qty"
        Q.s_SelectFieldAlias = "Inv_ID,PS_ID,名称,通称,LotID,批次号,库存数量"
        Q.s_WhereField = "PS_ID,LotNo"
        Q.WhereFieldValue = New Object() {PS_ID, LotNo}

        Return Q.To_DataTable

    End Function
#End Region

#Region "SelectNew"
    Private Sub btnSelectNew_Click(sender As System.Object, e As System.EventArgs) Handles btnSelectNew.Click
        Dim f As New ERP.frmSelectProduct(Bo.Bu, ERP.en_Bu_Select_Product_Option.EUR_Only, {WA.AW_ID})
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' - IV_ID在输出后会需要
            PS_ID = f.dgv.CurrentRow.Cells("PS_ID").Value
            Product_ID = f.dgv.CurrentRow.Cells("Product_ID").Value
            ' Item_ID and IV_ID are read from the chosen product and version records rather than
            ' from the dialog grid.
            Item_ID = New ERP.t_Product(Product_ID).f_Item_ID
            IV_ID = New ERP.t_Ps_Version(PS_ID).f_IV_ID

            ' - fill
            txtNewItemInfo.Text = f.dgv.CurrentRow.Cells("产品通称").Value
            txtNewVer.Text = f.dgv.CurrentRow.Cells("版本").Value
        End If
    End Sub

#End Region

#Region " update "
    Private Sub btnUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdate.Click
        ' Text without a comma splits into one element, so "A1" takes the single path and "A1,A2"
        ' takes the multi path.
        If txtLotNo.Text.Trim.Split(",").Length = 1 Then
            Single_LotNo_Update()
        Else
            Multi_LotNo_Update()
        End If

    End Sub

    ''' <summary>
    ''' Acts only on OS books. It reads the LotID from the grid as last queried, so Query must run
    ''' first.
    ''' </summary>
    Private Sub Single_LotNo_Update()
        If Bo.Ac_Type <> ERP.Ac_Book_Type.OS Then
            Exit Sub
        End If

        If Bo Is Nothing _
            Or dgvQuery.DataSource Is Nothing _
            Or dgvQuery.Rows.Count = 0 _
            Or IV_ID = 0 _
            Or Item_ID = 0 _
            Or Product_ID = 0 _
            Or PS_ID = 0 Then
            ' - do nothing
            Exit Sub
        End If

        Dim LotID As Long = dgvQuery.Rows(0).Cells("LotID").Value
        ERP.op_Ac.op_Ac_Book_SO_In_PS_Ver_Err_Update(Bo, LotID, Product_ID, PS_ID, Item_ID, IV_ID)
    End Sub

    ''' <summary>
    ''' Re-queries each lot itself, so no prior Query is needed, and lots with no account rows are
    ''' skipped. A non-OS book or a missing selection leaves the routine before any lot is touched.
    ''' </summary>
    Private Sub Multi_LotNo_Update()
        If txtPS_ID.Text.Trim = "" OrElse Not IsNumeric(txtPS_ID.Text) Then
            MsgBox("请输入PS_ID。")
            Exit Sub
        End If
        Dim aPS_ID As Integer = txtPS_ID.Text
        Dim LotN As String() = txtLotNo.Text.Trim.Split(",")
        Dim i As Integer
        For i = 0 To LotN.Length - 1
            Dim aLotNo As String = LotN(i).Trim

            If Bo.Ac_Type <> ERP.Ac_Book_Type.OS Then
                Exit Sub
            End If

            If Bo Is Nothing _
                Or IV_ID = 0 _
                Or Item_ID = 0 _
                Or Product_ID = 0 _
                Or PS_ID = 0 Then
                ' - do nothing
                Exit Sub
            End If

            Dim dtAc As DataTable = Get_dtAc(Bo, aPS_ID, aLotNo)
            Dim dtInv As DataTable = Get_dtInv(Bo, aPS_ID, aLotNo)
            If dtAc.Rows.Count > 0 Then
                ' Each lot is updated through the LotID of its lowest-Ac_ID account row.
                Dim LotID As Long = dtAc.Rows(0)("LotID")
                ERP.op_Ac.op_Ac_Book_SO_In_PS_Ver_Err_Update(Bo, LotID, Product_ID, PS_ID, Item_ID, IV_ID)
            End If
        Next

    End Sub
#End Region

End Class
