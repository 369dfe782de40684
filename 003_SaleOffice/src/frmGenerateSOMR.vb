''' <summary>
''' Builds a monthly stock report for one warehouse and business unit, shows it in a grid, and saves
''' it as one header record plus one item record per grid row. The parameterised constructor
''' supplies the warehouse, book, unit and book type used by generation and saving. Get must run
''' before Save, because Save reads the grid's table and the month stored at generation time.
''' </summary>
Public Class frmGenerateSOMR
    Dim WA As ERP.WareHouse
    ''' <summary>
    ''' Month chosen at the last Get; Save uses its year and month rather than the picker's current
    ''' value, so the saved period matches the grid.
    ''' </summary>
    Dim mydate As DateTime
    Dim Bu As ERP.Bu
    Dim Bo As ERP.Ac_Book
    Dim BT As ERP.Ac_Book_Type

    Sub New
        InitializeComponent()
        
    End Sub
    Public Sub New(ByVal xWa As ERP.WareHouse, ByVal xAc_Book As ERP.Ac_Book, ByVal xBu As ERP.Bu, ByVal xBT As ERP.Ac_Book_Type)
        Me.New()
        Me.WA = xWa
        Me.Bo = xAc_Book
        Me.Bu = xBu
        Me.BT = xBT
    End Sub


    Private Sub btnGet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGet.Click
        mydate = dtpMonth.Value
        Dim table As DataTable = Bu.Generate_SO_WR(WA.AW_ID, Bo, Bu, mydate)
        dgvMR.DataSource = table
        DataControl.AA.DV_Hide_Columns(dgvMR, "Program_ID,Item_ID,IV_ID,Product_ID", False)
        ' Shows thousands separators and at most two decimals, e.g. 1234567.5 displays as
        ' 1,234,567.5.
        dgvMR.DefaultCellStyle.Format = "###,###,###,###,###,##0.##"
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If dgvMR.DataSource Is Nothing Then Exit Sub
        Dim tWMR = New ERP.t_WMR_SO
        ' Looks for a report with the same warehouse, unit, year and month; the user can cancel
        ' (No is the default button) or overwrite, which deletes the old report first.
        If tWMR.ExistAndFill("AW_ID=" & Me.WA.AW_ID & " And Bu_ID=" & Me.Bu.ID & " And Year=" & mydate.Year & " And Month=" & mydate.Month) Then
            Dim res As Integer = MsgBox("报表已经存在，要覆盖吗？", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2)
            If res = MsgBoxResult.No Then
                Exit Sub
            End If
            tWMR.Delete_WMR()
        End If
        tWMR.Fill_All("", mydate.Year, mydate.Month, DataControl.DC.Get_Db_Now, ERP.ERP_SHB.theRole.IP, ERP.ERP_SHB.theRole.Mac, ERP.ERP_SHB.theRole.HR_Name, "", 4, Me.WA.AW_ID, Me.Bu.ID, 0)
        ' The header must be inserted before the loop, since each item takes its report key from
        ' tWMR.IDValue.
        tWMR.Insert()

        Dim dtMR As DataTable = CType(dgvMR.DataSource, DataTable)
        For i As Integer = 0 To dtMR.Rows.Count - 1
            Dim rowMR As DataRow = dtMR.Rows(i)

            Dim tWMRItem As New ERP.t_WMR_SO_Item
            tWMRItem.FillObject_ByDataRow(rowMR)
            tWMRItem.f_MR_ID = CType(tWMR.IDValue, Integer)

            ' Quantities are read by the generated table's column captions, so these names must
            ' match the columns Generate_SO_WR returns.
            tWMRItem.f_Inv_LM = rowMR.Item("上月库存")
            tWMRItem.f_InvNG_LM = rowMR.Item("上月不合格库存")

            tWMRItem.f_In_Qty = rowMR.Item("本月合格入库")
            tWMRItem.f_InNG_Qty = rowMR.Item("本月不合格入库")
            tWMRItem.f_OtherIn_Qty = rowMR.Item("其它入库")

            tWMRItem.f_Customer_Take_Qty = rowMR.Item("配套出库")
            tWMRItem.f_Customer_Backup_Qty = rowMR.Item("备品出库")

            tWMRItem.f_AfterMarket_Qty = rowMR.Item("卖售后")
            tWMRItem.f_ECR_Back_Qty = rowMR.Item("退工程变更")
            tWMRItem.f_Zero_Back_Qty = rowMR.Item("退零公里退货")
            tWMRItem.f_Warranty_Back_Qty = rowMR.Item("退三包索赔")

            tWMRItem.f_OtherOut_Qty = rowMR.Item("其它出库")

            tWMRItem.f_Inv_Qty = rowMR.Item("本月合格结余")
            tWMRItem.f_InvNG_Qty = rowMR.Item("本月不合格结余")

            tWMRItem.Insert()
        Next
        MsgBox("已保存.")
    End Sub
End Class
