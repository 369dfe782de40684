' Shows, for one AW_ID, the parent product versions listed in AW_Product_Bom and the child
' components of the selected parent, with quantity per set and remark. Reloading the parents
' clears both grids, and entering a parent row queries its children, so every reload ends by
' re-entering the current row to refill the lower grid. Add and edit open frmProductBomEdit as a
' dialog and reload only when it returns OK. AW_ID is set once by the constructor and filters
' every query.
Imports ERP
Imports DataControl

Public Class frmProductBOM

    ''' <summary>
    ''' Stays 0 when the parameterless constructor is used, and in that case nothing is loaded.
    ''' </summary>
    Dim AW_ID As Integer
    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    ''' <summary>
    ''' Chains to New() so that the designer controls exist before Load_AW_Product_Parent binds the
    ''' grids.
    ''' </summary>
    Sub New(ByVal xAW_ID As Integer)

        ' 此调用是设计器所必需的。
        Me.New()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        AW_ID = xAW_ID
        Load_AW_Product_Parent()

    End Sub

    Private Sub Load_AW_Product_Parent()
        ' DISTINCT means a parent with several children yields one row, so the inner join below
        ' lists each parent version once.
        Dim subS As String = "Select Distinct P_PS_ID From AW_Product_Bom Where AW_ID=" & AW_ID
        Dim T As DataTable = DC.GetTable("Select Product.Product_ID,PS_Version.PS_ID," & _
                                     "Product.Product_PartNo As 客户零件号, " & _
                                     "Product.Product_Chinese_Name As 产品名称, " & _
                                     "Product.ABB As 通称, " & _
                                     "Ps_Version.PS_Version As 版本 " & _
                                     " From Product " & _
                                     DC.Join("Product", "PS_Version", "Product_ID") & _
                                     " Inner Join (" & subS & ") As WPS On WPS.P_PS_ID=PS_Version.PS_ID" & _
                                     " Where 1=1 ", True)
        ' The child grid is cleared as well, so it never shows the children of a parent that is no
        ' longer current.
        dgvProducts.DataSource = Nothing
        dgvBOM.DataSource = Nothing
        dgvProducts.DataSource = T


        ' Only Product_ID is hidden; PS_ID stays in the grid because the handlers read it from the
        ' current row.
        AA.DV_Hide_Columns(dgvProducts, "Product_ID", False)
        AA.DV_Autosize_Columns(dgvProducts, "Ps_ID,版本", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)

    End Sub



    Private Sub tsbNewBigProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNewBigProduct.Click
        Dim theForm As New frmProductBomEdit(AW_ID)
        If theForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Refresh_Products()
        End If
    End Sub


    Private Sub tsbUpdateBigProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbUpdateBigProduct.Click
        If dgvProducts.CurrentRow Is Nothing Then Exit Sub
        Dim ps_id As Integer = CType(dgvProducts.CurrentRow.Cells("PS_ID").Value, Integer)

        Dim thePs As New t_Ps_Version(ps_id)

        ' Passing the existing version opens the dialog in edit mode, while the add handler passes
        ' only AW_ID.
        Dim theForm As New frmProductBomEdit(AW_ID, thePs)
        If theForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Refresh_Products()
        End If
    End Sub

    Private Sub tsbDeleteBigProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDeleteBigProduct.Click
        If dgvProducts.CurrentRow Is Nothing Then Exit Sub
        ' Any answer other than No goes ahead with the delete.
        If MsgBox("确定要删除吗？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        Dim ps_id As Integer = CType(dgvProducts.CurrentRow.Cells("PS_ID").Value, Integer)

        Dim BI As New t_AW_Product_BOM
        ' Matches on both P_PS_ID and AW_ID, so the same parent under another AW_ID keeps its
        ' rows; a parent with three children gives three deletes here.
        Dim theList As List(Of t_AW_Product_BOM) = BI.ListMe("P_PS_ID,AW_ID", New Object() {ps_id, AW_ID})

        For i As Integer = 0 To theList.Count - 1
            theList(i).Delete()
        Next


        ' Cleared before the reload so the deleted parent's children do not stay on screen.
        dgvBOM.DataSource = Nothing
        Refresh_Products()
    End Sub

    Private Sub dgvProducts_RowEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvProducts.RowEnter
        If dgvProducts.CurrentRow Is Nothing Then Exit Sub
        ' Reads the row being entered from e.RowIndex rather than from CurrentRow.
        Dim ps_id As Long = CType(dgvProducts.Rows(e.RowIndex).Cells("Ps_ID").Value, Long)
        Dim thePs As New t_Ps_Version(ps_id)
        lbltheProduct.Text = thePs.Show_Name

        ' Joins on C_PS_ID to list the children, filtered by the parent and by AW_ID.
        Dim T As DataTable = DC.GetTable("Select Product.Product_ID,PS_Version.PS_ID," & _
                                     "Product.Product_PartNo As 客户零件号, " & _
                                     "Product.Product_Chinese_Name As 产品名称, " & _
                                     "Product.ABB As 通称, " & _
                                     "Ps_Version.PS_Version As 版本, " & _
                                     "C_Qty As 每套个数, " & _
                                     "WPS.Remark As 备注 " & _
                                     " From Product " & _
                                     DC.Join("Product", "PS_Version", "Product_ID") & _
                                     " Inner Join AW_Product_Bom As WPS On WPS.C_PS_ID=PS_Version.PS_ID" & _
                                     " Where WPS.P_PS_ID=" & ps_id & _
                                     " And WPS.AW_ID=" & AW_ID, True)
        dgvBOM.DataSource = Nothing
        dgvBOM.DataSource = T
        AA.DV_Hide_Columns(dgvBOM, "Product_ID", False)
    End Sub

    ''' <summary>
    ''' The constructor has already loaded the parents, so once the form is visible this fills the
    ''' child grid for the starting row.
    ''' </summary>
    Private Sub frmProductBOM_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If dgvProducts.RowCount > 0 Then
            AA.DV_ReEnterCurrentRow(dgvProducts, AddressOf dgvProducts_RowEnter)
        End If
    End Sub

    Private Sub Refresh_Products()
        tsbRefresh_Click(Nothing, Nothing)
    End Sub

    Private Sub tsbRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRefresh.Click
        Load_AW_Product_Parent()

        ' When the reload leaves no current cell, selecting the first row gives the re-enter below
        ' a row to work on.
        If dgvProducts.CurrentRow Is Nothing And dgvProducts.RowCount > 0 Then
            dgvProducts.CurrentCell = dgvProducts.Rows(0).Cells("PS_ID")
        End If
        ' Needed because Load_AW_Product_Parent cleared dgvBOM.
        AA.DV_ReEnterCurrentRow(dgvProducts, AddressOf dgvProducts_RowEnter)

    End Sub
End Class
