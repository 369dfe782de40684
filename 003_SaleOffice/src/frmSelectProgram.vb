' Dialog that lets the user pick a program and then check product versions of that program,
' returning the checked versions to the caller. The option constructor stores its arguments and
' fills the program grid through ShowTable. Entering a program row fills the product grid with
' version rows and inventory totals. OK collects the checked rows into Select_PS_List and closes
' with DialogResult.OK. Para must hold AW_ID at index 0 and CF_ID at index 1, since the loaders
' and dgv_RowEnter read both.
Imports ERP

Public Class frmSelectProgram
    Private B As Bu
    Private Ac_Book As Ac_Book
    Private BSPO As en_Bu_Select_Product_Option
    Private Para() As Long
    Private SQL, S1, S2 As String
    Private mProgram_ID As Integer
    Public Property Select_Program_ID() As Integer
        Get
            Return mProgram_ID
        End Get
        Set(ByVal value As Integer)
            mProgram_ID = value
        End Set
    End Property
    Private mSelectedPSList As List(Of t_Ps_Version)
    Public ReadOnly Property Select_PS_List() As List(Of t_Ps_Version)
        Get
            Return mSelectedPSList
        End Get
    End Property
    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    ''' <summary>
    ''' Para keeps the ParamArray values. With fewer than two values, Para(1) is out of range in the
    ''' loaders and in dgv_RowEnter. Both option cases run the same program query.
    ''' </summary>
    Public Sub New(ByVal xB As Bu, ByVal xAb As Ac_Book, ByVal xBSPO As SO_Select_Program_Option, ByVal ParamArray xPara() As Long)
        Me.New()
        B = xB
        Ac_Book = xAb
        BSPO = xBSPO
        Para = xPara
        Select Case xBSPO
            Case SO_Select_Program_Option.Ini_SO_Warehouse_Inventory
                Call Ini_Ini_SO_Warehouse_Inventory()
            Case SO_Select_Program_Option.Arrive_SO_Warehouse_Without_Delivery_Record
                Call Ini_Arrive_SO_Warehouse_Without_Delivery_Record()
        End Select
    End Sub
    ''' <summary>
    ''' Lists programs of the current Bu that are linked through CU_Pm to the CF_ID, restricted by
    ''' CF_Aw to the AW_ID warehouse.
    ''' </summary>
    Private Sub Ini_Ini_SO_Warehouse_Inventory()

        Dim AW_ID, CF_ID As Integer
        AW_ID = Para(0)
        CF_ID = Para(1)

        SQL = " Select Program.Program_ID, Program_Name As 项目名称, PM_Code As 项目代码 " & _
                   " From Program " & _
                   " Inner Join CU_Pm On Program.Program_ID=CU_Pm.Program_ID " & _
                   " Inner Join CF_Aw On CF_AW.CF_ID=CU_PM.CF_ID " & _
                   " Where Program.Bu_ID=" & B.ID & " And CF_AW.AW_ID=" & AW_ID & " And CF_AW.CF_ID=" & CF_ID
        ShowTable(SQL)
    End Sub
    Private Sub Ini_Arrive_SO_Warehouse_Without_Delivery_Record()

        Dim AW_ID, CF_ID As Integer
        AW_ID = Para(0)
        CF_ID = Para(1)

        SQL = " Select Program.Program_ID, Program_Name As 项目名称, PM_Code As 项目代码 " & _
                   " From Program " & _
                   " Inner Join CU_Pm On Program.Program_ID=CU_Pm.Program_ID " & _
                   " Inner Join CF_Aw On CF_AW.CF_ID=CU_PM.CF_ID " & _
                   " Where Program.Bu_ID=" & B.ID & " And CF_AW.AW_ID=" & AW_ID & " And CF_AW.CF_ID=" & CF_ID
        ShowTable(SQL)
    End Sub

    ''' <summary>
    ''' If GetTable throws, the message is shown and RT1 stays Nothing, so the grid is unbound. The
    ''' outer Try ignores binding errors. The label then reports 0 rows.
    ''' </summary>
    Public Sub ShowTable(ByVal TSQL As String)
        Try
            Dim RT1 As DataTable = Nothing
            Try
                RT1 = DataControl.DC.GetTable(TSQL, True)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            dgv.DataSource = RT1
        Catch ex As Exception

        End Try

        Call Format_Table()
        Me.lblInfo.Text = "项目列表 (" & Me.dgv.RowCount & ")"

    End Sub

    Private Sub Format_Table()

    End Sub

    ''' <summary>
    ''' Passes dgv_RowEnter to DV_ReEnterCurrentRow so the products of the row already selected when
    ''' the form opens can be loaded. With no program rows, the product grid is left unchanged.
    ''' </summary>
    Private Sub frmSelectProgram_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If dgv.RowCount > 0 Then
            DataControl.AA.DV_ReEnterCurrentRow(dgv, AddressOf dgv_RowEnter)
        End If
    End Sub

    Private Sub dgv_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv.RowEnter
        If dgv.CurrentRow Is Nothing Then Exit Sub
        Dim S As String
        Dim Program_ID, CF_ID As Integer
        ' The program comes from e.RowIndex, not CurrentRow, so the row being entered decides what
        ' is loaded.
        Program_ID = dgv.Rows(e.RowIndex).Cells("Program_ID").Value
        CF_ID = Para(1)
        Dim INVT As String = Ac_Book.Inv_Table
        Dim LT As String = B.Lot_Table

        ' Sums inventory per PS_ID, counting only lots whose Des_ID is the CF_ID and skipping
        ' in-transit stock. For example, PS 5 with Good 10, NG 3 and Ini_NG 2 gives GoodInv 10 and
        ' NGInv 5.
        S = "Select PS_ID, Sum(Case When Inv.Status_ID=" & en_Lot_Status.Good_Status & " Then Inv_Qty Else 0 End) As GoodInv, " & _
             " Sum(Case When Inv.Status_ID=" & en_Lot_Status.NG_Status & " Or Inv.Status_ID=" & en_Lot_Status.Ini_NG_ID & " Then Inv_Qty Else 0 End) As NGInv " & _
                            " From " & INVT & " As Inv " & _
                            " Inner Join " & LT & " As Lot On Inv.LotID = Lot.LotID " & _
                            " Where Inv.Status_ID<>" & en_Lot_Status.In_Transit & " And Lot.Des_ID=" & CF_ID & _
                            " Group By Inv.PS_ID "

        ' The Left Join keeps versions without matching inventory, and their quantities come back
        ' null. Both branches of the Case give 0, so the 选择 column starts unchecked on every row.
        SQL = "Select Product.Product_ID,PS_Version.PS_ID, Product.Product_Chinese_Name As 产品名称, Product.Product_PartNo As 客户零件号, Product.Abb As 产品通称, PS_Version.PS_Version As 版本, " & _
               " Q.GoodInv As 合格结存, Q.NGInv As 不合格结存, " & _
                   " Convert(bit, Case When Product.Current_PS=PS_Version.PS_ID Then 0 Else 0 End) As 选择 " & _
                          " From Pm_PD " & _
                          " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " & _
                          " Inner Join PS_Version On Product.Product_ID= PS_Version.Product_ID " & _
                          " Left Join (" & S & ") As Q On Q.PS_ID=PS_Version.PS_ID " & _
                          " Where Pm_PD.Program_ID=" & Program_ID & _
                          " Order By Product.Product_ID "

        Dim RT1 As DataTable = DataControl.DC.GetTable(SQL, True)
        dgvProducts.DataSource = RT1

        Call DataControl.AA.DV_Autosize_Columns(dgvProducts, "Product_ID,PS_ID,版本,选择", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
        Call DataControl.AA.DV_Hide_Columns(dgvProducts, "Product_ID", False)
        Call DataControl.AA.DV_WriteOnly_Columns(dgvProducts, "选择")

    End Sub

    Private Sub dgvProducts_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvProducts.CellContentClick
        ' Commits the checkbox edit at once so the bound DataTable holds the new value before
        ' btnOK_Click filters it.
        dgvProducts.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If dgvProducts.RowCount = 0 Then
            MsgBox("尚未选择任何产品。")
            Exit Sub
        End If
        ' Filters the bound DataTable, not the grid, so only committed checks count. Rows are
        ' sorted by Product_ID: checked products 7 and 3 produce the list in the order 3 then 7.
        Dim DRows() As DataRow = CType(dgvProducts.DataSource, DataTable).Select("选择=1", "Product_ID")
        If DRows.Length = 0 Then
            MsgBox("尚未选择任何产品。")
            Exit Sub
        End If
        mSelectedPSList = New List(Of t_Ps_Version)
        For i As Integer = 0 To DRows.Length - 1
            Dim xPS_ID As Long = DRows(i)("PS_ID")
            mSelectedPSList.Add(New t_Ps_Version(xPS_ID))
        Next i
        ' Setting DialogResult closes a modally shown form, after which the caller reads
        ' Select_PS_List.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
