''' <summary>
''' Outside warehouses: how the sale office's start finds the warehouses a department
''' manages, and which customer facilities an outside warehouse serves, on warehouses, departments
''' and facilities each test makes in the stand-in database.
''' </summary>
Public Class WarehouseTests

    Private Shared ReadOnly Rnd As New Random()

    Private Shared Function NewAW(ByVal Name As String) As Integer
        Return CInt(DC.Insert("Awarehouse", "Warehouse_ID,Company_ID,AW_Name", New Object() {0, 1, Name}, "AW_ID"))
    End Function

    <Fact>
    Public Sub Sale_office_start_counts_and_picks_the_departments_outside_warehouses()
        Dim Dep As Integer = Rnd.Next(100000, 900000)
        Dim AW1 As Integer = NewAW("外库" & Dep & "A")
        Dim AW2 As Integer = NewAW("外库" & Dep & "B")

        ' Start_Specific_Program: no warehouse registered, then one, then two.
        Assert.Equal(0, t_AWarehouse_Dep.Get_AW_Count(Dep))
        Assert.Equal(0, t_AWarehouse_Dep.Get_AW(Dep))

        DC.Insert("Awarehouse_Dep", "AW_ID,Department_ID", New Object() {AW2, Dep}, "AW_ID")
        Assert.Equal(1, t_AWarehouse_Dep.Get_AW_Count(Dep))
        Assert.Equal(AW2, t_AWarehouse_Dep.Get_AW(Dep))

        DC.Insert("Awarehouse_Dep", "AW_ID,Department_ID", New Object() {AW1, Dep}, "AW_ID")
        ' A registration of a warehouse that no longer exists is not counted.
        DC.Insert("Awarehouse_Dep", "AW_ID,Department_ID", New Object() {AW2 + 100000, Dep}, "AW_ID")
        Assert.Equal(2, t_AWarehouse_Dep.Get_AW_Count(Dep))
        Assert.Equal(AW1, t_AWarehouse_Dep.Get_AW(Dep))
        Assert.Equal(0, t_AWarehouse_Dep.Get_AW_Count(Dep + 1))

        ' The chosen warehouse is then opened by its ID, as the start does.
        Dim AW As New t_Awarehouse(AW1)
        Assert.Equal("外库" & Dep & "A", AW.f_AW_Name)
        Assert.Equal(CLng(AW1), AW.IDValue)
    End Sub

    <Fact>
    Public Sub An_outside_warehouse_lists_only_the_facilities_it_serves_of_a_customer()
        Dim Cu As Integer = Rnd.Next(100000, 900000)
        Dim AW As New t_Awarehouse(NewAW("外库" & Cu))
        Dim Other As Integer = NewAW("外库" & Cu & "X")
        Dim CF1 As Integer = Rnd.Next(1000000, 1900000)
        Dim CF2 As Integer = CF1 + 1, CF3 As Integer = CF1 + 2, CF4 As Integer = CF1 + 3
        DC.Insert("Customer_Facility", "CF_ID,Customer_ID,CF_Chinese_Name", New Object() {CF2, Cu, "二厂"}, "CF_ID")
        DC.Insert("Customer_Facility", "CF_ID,Customer_ID,CF_Chinese_Name", New Object() {CF1, Cu, "一厂"}, "CF_ID")
        DC.Insert("Customer_Facility", "CF_ID,Customer_ID,CF_Chinese_Name", New Object() {CF3, Cu + 1, "别家"}, "CF_ID")
        DC.Insert("Customer_Facility", "CF_ID,Customer_ID,CF_Chinese_Name", New Object() {CF4, Cu, "外地厂"}, "CF_ID")
        DC.Insert("CF_AW", "CF_ID,AW_ID", New Object() {CF2, AW.f_AW_ID}, "CF_ID")
        DC.Insert("CF_AW", "CF_ID,AW_ID", New Object() {CF1, AW.f_AW_ID}, "CF_ID")
        DC.Insert("CF_AW", "CF_ID,AW_ID", New Object() {CF3, AW.f_AW_ID}, "CF_ID")
        ' The customer's fourth facility is served by another warehouse.
        DC.Insert("CF_AW", "CF_ID,AW_ID", New Object() {CF4, Other}, "CF_ID")

        Assert.Equal(New List(Of Long) From {CF1, CF2}, AW.Get_CFList_By_Customer_ID(Cu))
        Assert.Equal("一厂,二厂", AW.Get_CF_Names(Cu))
        Assert.Empty(AW.Get_CFList_By_Customer_ID(Cu + 2))
        Assert.Equal("", AW.Get_CF_Names(Cu + 2))

        ' The facility list as the sale reports use it, inside "CF_ID In (...)".
        Dim dt As DataTable = DC.GetTable("Select CF_ID From Customer_Facility Where CF_ID In (" & AW.SQL_Get_CF() & ") Order By CF_ID", True)
        Assert.Equal(New List(Of Long) From {CF1, CF2, CF3}, DC.Column_To_ListOfLong(dt, "CF_ID"))

        Dim Served As DataTable = t_cf_aw.aw_Get_Service_List(AW.f_AW_ID)
        Assert.Equal(3, Served.Rows.Count)
        Assert.Equal(CLng(CF1), CLng(Served.Rows(0)("CF_ID")))
    End Sub
    <Fact>
    Public Sub Stock_report_of_a_month_is_found_by_unit_book_type_and_month_and_lists_a_products_months()
        Dim Bu As Integer = Rnd.Next(100000, 900000)
        Dim PS As Integer = Rnd.Next(100000, 900000)
        Dim Old As Long = DC.Insert("WMRi", "Bu_ID,Ac_Type,Year,Month,Deleted", New Object() {Bu, CInt(Ac_Book_Type.成品帐), 2026, 3, True}, "MR_ID")
        Dim Mar As Long = DC.Insert("WMRi", "Bu_ID,Ac_Type,Year,Month,Deleted", New Object() {Bu, CInt(Ac_Book_Type.成品帐), 2026, 3, False}, "MR_ID")
        Dim Feb As Long = DC.Insert("WMRi", "Bu_ID,Ac_Type,Year,Month,Deleted", New Object() {Bu, CInt(Ac_Book_Type.成品帐), 2026, 2, False}, "MR_ID")
        Dim Parts As Long = DC.Insert("WMRi", "Bu_ID,Ac_Type,Year,Month,Deleted", New Object() {Bu, CInt(Ac_Book_Type.零部件帐), 2026, 4, False}, "MR_ID")

        ' The deleted report of March and the parts report of April are not taken.
        Dim M As t_WMRi = t_WMRi.Get_WMR(Bu, Ac_Book_Type.成品帐, 2026, 3)
        Assert.Equal(Mar, M.IDValue)
        Assert.Equal(3, M.f_Month)
        Assert.Null(t_WMRi.Get_WMR(Bu, Ac_Book_Type.成品帐, 2026, 4))
        Assert.Equal(Parts, t_WMRi.Get_WMR(Bu, Ac_Book_Type.零部件帐, 2026, 4).IDValue)

        ' frmMR_Editor's "insert the missing month": a line of the product in each report.
        For Each MR As Long In New Long() {Mar, Old, Feb}
            Dim I As New t_WMRi_Item
            I.f_MR_ID = CInt(MR) : I.f_PS_ID = PS : I.f_Product_ID = PS : I.f_Item_ID = 1 : I.f_IV_ID = 2
            I.Insert()
        Next
        DC.Update("WMRi_Item", "Inv_Qty", New Object() {12.5D}, "MR_ID", Mar)

        ' The product across months, oldest first, in the column order the editor logs edits by.
        Dim dt As DataTable = t_WMRi.WMRi_Get_ByPs_Only_Qty_Edit(Bu, PS)
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal(New Object() {2, 3}, New Object() {CInt(dt.Rows(0)("月")), CInt(dt.Rows(1)("月"))})
        Assert.Equal(12.5D, CDec(dt.Rows(1)("Inv_Qty")))
        Assert.Equal(21, dt.Columns.Count)
        Assert.Equal("RowID", dt.Columns(0).ColumnName)
        Assert.Equal("State", dt.Columns(20).ColumnName)

        ' A new grid line gets 0 in its quantity columns, not empty cells.
        Dim R As DataRow = dt.NewRow
        Call New t_WMRi_Item().Ini_Dr(R)
        Assert.Equal(0D, CDec(R("Inv_Qty")))
        Assert.True(IsDBNull(R("Remark")))
    End Sub

    <Fact>
    Public Sub Outside_warehouse_monthly_report_is_saved_replaced_and_the_latest_found()
        Dim AW As Integer = NewAW("外库MR")
        Dim Bu As Integer = Rnd.Next(100000, 900000)
        Assert.Null(t_WMR_SO.Get_Lastest_MR(AW, Bu))

        ' frmGenerateSOMR.btnSave_Click: header, then one line per product.
        For Each Mo As Integer In New Integer() {2, 3}
            Dim H As New t_WMR_SO
            H.Fill_All("", 2026, Mo, DC.Get_Db_Now, "127.0.0.1", "", "测试", "", 4, AW, Bu, 0)
            H.Insert()
            Dim L As New t_WMR_SO_Item
            L.f_MR_ID = CInt(H.IDValue) : L.f_PS_ID = 5 : L.f_Inv_Qty = 7 * Mo : L.f_InvNG_Qty = 1
            L.Insert()
        Next
        Dim Last As t_WMR_SO = t_WMR_SO.Get_Lastest_MR(AW, Bu)
        Assert.Equal(3, Last.f_Month)
        Dim Items As DataTable = Last.Load_MR_Item()
        Assert.Equal(1, Items.Rows.Count)
        Assert.Equal(21D, CDec(Items.Rows(0)("本月合格结余")))
        Assert.Equal(22D, CDec(Items.Rows(0)("本月结余")))

        ' Saving March again: the existing report is found and removed with its lines.
        Dim Again As New t_WMR_SO
        Assert.True(Again.ExistAndFill("AW_ID=" & AW & " And Bu_ID=" & Bu & " And Year=2026 And Month=3"))
        Dim OldID As Long = Again.IDValue
        Again.Delete_WMR()
        Assert.Equal(0, DC.GetTable("Select * From WMR_SO_Item Where MR_ID=" & OldID, True).Rows.Count)
        Assert.Equal(2, t_WMR_SO.Get_Lastest_MR(AW, Bu).f_Month)
    End Sub
End Class
