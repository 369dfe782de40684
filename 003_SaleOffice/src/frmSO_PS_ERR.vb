''' <summary>
''' Lets a user pick an area warehouse, see the type-4 account books linked to its warehouse, list
''' entries in a chosen book whose PS_ID is no longer the product's current PS, and move selected
''' entries to the current PS. The constructor fills dgvAW, entering an AW row fills dgvAcBook,
''' btnQuery sets iBook and fills dgv, and btnUpdate writes the dgv selection into iBook, so Query
''' must run before Update.
''' </summary>
Public Class frmSO_PS_ERR

    Sub New()

        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        iBu = ERP.ERP_RALDATEC.theBu
        LoadAW()
    End Sub
    Dim iBu As ERP.Bu
    Dim iBook As ERP.Ac_Book
    Dim AW As ERP.t_Awarehouse
    Dim WA As ERP.WareHouse
    Private Sub LoadAW()

        dgvAW.DataSource = Nothing
        dgvAW.DataSource = ERP.t_cf_aw.aw_Get_List

        DataControl.AA.DV_Autosize_Columns(Me.dgvAW, "AW_ID", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
    End Sub

    Private Sub dgvAW_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvAW.RowEnter
        If dgvAW.CurrentRow Is Nothing Then Exit Sub
        Dim AW_ID As Integer = dgvAW.Rows(e.RowIndex).Cells("Aw_ID").Value

        AW = New ERP.t_Awarehouse(AW_ID)
        WA = ERP.ERP_RALDATEC.RALDATEC.GetWarehouse(AW.f_Warehouse_ID)

        Dim sSQL As String = "Select Bu_Ac.Ac_Book_ID, Name " &
                "From Bu_Ac  Inner Join Bu_W_Ac On Bu_Ac.Ac_Book_ID=Bu_W_Ac.Ac_Book_ID Where Bu_W_Ac.Warehouse_ID=" & AW.f_Warehouse_ID &
                " And bu_Ac.Ac_Type=" & 4 & " Order By Bu_Ac.Bu_ID "

        Dim D As DataTable = DataControl.DC.GetTable(sSQL, True)

        ' With no linked book, iBook and both grids are cleared so results from the previous
        ' warehouse can't be updated.
        If D.Rows.Count = 0 Then

            iBook = Nothing
            dgvAcBook.DataSource = Nothing
            dgv.DataSource = Nothing
            Exit Sub
        End If

        dgvAcBook.DataSource = D

    End Sub

    Private Sub btnQuery_Click(sender As System.Object, e As System.EventArgs) Handles btnQuery.Click
        If dgvAcBook.DataSource Is Nothing Then Exit Sub
        If dgvAcBook.CurrentRow Is Nothing Then Exit Sub
        Dim BookID As Integer


        BookID = dgvAcBook.CurrentRow.Cells("Ac_Book_ID").Value

        ' iBook is set only here, and btnUpdate writes into this book.
        iBook = iBu.Get_Ac_Book_ByID(BookID)

        Dim sSQL As String

        ' Ac_IO*Ac_Quantity>0 keeps rows whose direction and quantity share a sign, e.g. IO 1 with
        ' quantity 5, or IO -1 with quantity -5; zero quantities drop out.
        sSQL = "Select Ac.Ac_ID,Ac.LotID,Ac.Ac_Date,Ac.PS_ID, Ac.Ac_Quantity " &
               "From " & iBook.Ac_Table & " As Ac  Inner Join Product On Ac.Product_ID=Product.Product_ID " &
               " Where Ac_IO*Ac_Quantity>0  And Product.Current_PS<>Ac.PS_ID "

        dgv.DataSource = DataControl.DC.GetTable(sSQL, True)

    End Sub

    Private Sub btnUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdate.Click


        Dim lst As List(Of DataRow) = DataControl.AA.dgv_Get_Selected_DataRows_List(dgv)

        For inti As Integer = 0 To lst.Count - 1
            Dim LotID As Long = lst(inti).Item("LotID")
            Dim PS_ID As Integer = lst(inti).Item("PS_ID")
            ' The product comes from the entry's old PS version, then the new PS and its IV_ID
            ' from that product's Current_PS.
            Dim Product_ID As Integer = New ERP.t_Ps_Version(PS_ID).f_Product_ID
            Dim P As New ERP.t_Product(Product_ID)
            Dim Item_ID As Integer = P.f_Item_ID
            Dim PS_ID_New As Integer = P.f_Current_PS
            Dim IV_ID_New As Integer
            Dim IV As New ERP.t_Ps_Version(PS_ID_New)

            IV_ID_New = IV.f_IV_ID

            ERP.op_Ac.op_Ac_Book_SO_In_PS_Ver_Err_Update(iBook, LotID, Product_ID, PS_ID_New, Item_ID, IV_ID_New)
            ' Lets the form repaint between per-row updates.
            Application.DoEvents()
        Next

    End Sub
End Class
