Imports System.Data
Imports DataControl
Imports ERP
Imports Xunit

''' <summary>
''' Items, products, versions, programs and BOM (issue 10): the jobs of Company, Product and the
''' product picker, on programs, warehouses, items and products each test makes in the stand-in
''' database.
''' </summary>
Public Class ProductBomTests

    Private Shared Function NewName(ByVal Prefix As String) As String
        Return Prefix & Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    Private Shared Function NewProgram() As Program
        Dim ID As Long = DC.Insert("Program", "Program_Name,Program_Phrase,Start_Date,Manager,Company_ID,Bu_ID",
                                   New Object() {NewName("项目"), CInt(ProgramPhrase.意向阶段), Today, 1, 1, 1}, "Program_ID")
        Return New Program(ID)
    End Function

    Private Shared Function NewWareHouse() As WareHouse
        Dim ID As Long = DC.Insert("Warehouse", "Warehouse_Name,Company_ID", New Object() {NewName("仓库"), 1}, "Warehouse_ID")
        Return New WareHouse(Nothing, DC.GetRow("Select * From Warehouse Where Warehouse_ID=" & ID))
    End Function

    ''' <summary>
    ''' Saves a new product of a new program in version A, with its material, through
    ''' Company.Product_New.
    ''' </summary>
    Private Shared Function NewProduct() As Product
        Dim P As New Product
        P.Program = NewProgram()
        P.Name = NewName("支架")
        P.EnglishName = "Bracket"
        P.PartNo = NewName("PN")
        P.DrawNo = NewName("DW")
        P.CurrentVersion = New PS_Version With {.Version = "A", .EffectiveDate = Today, .Description = "首版"}
        Dim M As New Material
        M.Item = NewName("10-")
        M.Name = P.Name
        M.Spec2 = "2mm"
        M.Version = "A"
        M.Type = Item_Type.生产物料
        M.Unit = "pc"
        M.UnitExchange = 1
        M.MB = "M"
        M.WareHouse = NewWareHouse()
        M.Company_ID = 1
        Assert.True(Company.Product_New(P, M, 0))
        Return P
    End Function

    ''' <summary>
    ''' A material of its own (item and current version), for BOM lines.
    ''' </summary>
    Private Shared Function NewPart(ByVal Name As String) As Integer
        Dim Item_ID As Long = DC.Insert("Item", "Item,Item_Name,Item_Spec2,Item_Unit,Item_Type_ID,Company_ID",
                                        New Object() {NewName("20-"), Name, "M6", "pc", CInt(Item_Type.生产物料), 1}, "Item_ID")
        Dim IV_ID As Long = DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {Item_ID, "A"}, "IV_ID")
        DC.Update("Item", "IV_ID,Item_Version", New Object() {IV_ID, "A"}, "Item_ID", Item_ID)
        Return CInt(IV_ID)
    End Function

    Private Shared Function NewBomLine(ByVal PS_Table As String, ByVal ParentRowID As Long, ByVal PIV_ID As Integer, ByVal CIV_ID As Integer, ByVal Qty As Single, ByVal OrderID As Integer) As Long
        Return DC.Insert("[" & PS_Table & "]", "ParentRowID,PIV_ID,CIV_ID,Quantity,OrderID", New Object() {ParentRowID, PIV_ID, CIV_ID, Qty, OrderID}, "ID")
    End Function

    ' B2
    <Fact>
    Public Sub Program_Update_writes_the_program_and_the_object()
        Dim ComID As Long = DC.Insert("Company", "Company_Chinese_Name,Company_English_Name,Company_Address", New Object() {NewName("公司"), "Co", "Addr"}, "Company_ID")
        Dim Com As New Company(DC.GetRow("Select * From Company Where Company_ID=" & ComID))
        Dim P As Program = NewProgram()
        Com.Program_Update(P, "新项目名", ProgramPhrase.废止del, #3/1/2026#, 7, "备注")
        Assert.Equal("新项目名", P.Name)
        Dim Again As New Program(P.ID)
        Assert.Equal("新项目名", Again.Name)
        Assert.Equal(ProgramPhrase.废止del, Again.Phrase)
        Assert.Equal(#3/1/2026#, Again.StartDate)
        Assert.Equal(7, Again.Manager)
        Assert.Equal("备注", Again.Remark)
    End Sub

    ' B3
    <Fact>
    Public Sub Product_New_saves_product_item_and_version_and_makes_a_parts_list_table_that_marks_changes()
        Dim P As Product = NewProduct()
        Dim M As Material = P.Material
        Assert.True(P.ID > 0 AndAlso M.ID > 0 AndAlso M.IV_ID > 0)
        Dim I As New t_Item(M.ID)
        Assert.Equal(M.IV_ID, I.f_IV_ID)
        Assert.Equal(M.Item, I.f_Item)
        Dim tP As New t_Product(P.ID)
        Assert.Equal(CInt(M.ID), tP.f_Item_ID)
        Dim V As DataRow = DC.GetRow("Select PS_ID,IV_ID,PS_Table From PS_Version Where Product_ID=" & P.ID)
        Assert.Equal(CLng(M.IV_ID), CLng(V("IV_ID")))
        Assert.Equal("PS_" & P.ID & "_A", CStr(V("PS_Table")))
        Assert.True(DC.Check_Table_Exist(CStr(V("PS_Table"))))
        ' A new BOM line marks the version as needing its BOM updated.
        NewBomLine(CStr(V("PS_Table")), 0, M.IV_ID, NewPart("螺栓"), 2, 1)
        Assert.True(CBool(DC.GetRow("Select Dirty From PS_Version Where PS_ID=" & V("PS_ID"))("Dirty")))
    End Sub

    ' B4, B6
    <Fact>
    Public Sub A_loaded_product_has_its_versions_material_and_BOM_tree()
        Dim P As Product = NewProduct()
        Dim Bolt As Integer = NewPart("螺栓")
        Dim Nut As Integer = NewPart("螺母")
        Dim Line1 As Long = NewBomLine(P.CurrentVersion.PS_Table, 0, P.CurrentVersion.IV_ID, Bolt, 2, 1)
        NewBomLine(P.CurrentVersion.PS_Table, Line1, Bolt, Nut, 1, 2)

        Dim L As New Product(P.ID)
        Assert.Equal(P.Name, L.Name)
        Assert.Equal(P.Program.ID, L.Program.ID)
        Assert.Equal(1, L.PS_Versions.Count)
        Assert.Equal("A", L.CurrentVersion.Version)
        Assert.Equal(P.Material.Item, L.Material.Item)
        L.LoadBom(L.CurrentVersion)
        Assert.Equal(3, L.Materials.Count)
        Assert.Equal("螺母", L.GetMaterial(CLng(Nut)).Name)
    End Sub

    ' B5
    <Fact>
    Public Sub UpdateVersion_makes_a_new_version_with_a_copy_of_the_BOM()
        Dim P As Product = NewProduct()
        Dim Bolt As Integer = NewPart("螺栓")
        NewBomLine(P.CurrentVersion.PS_Table, 0, P.CurrentVersion.IV_ID, Bolt, 4, 1)
        Dim L As New Product(P.ID)

        Assert.True(L.UpdateVersion("B", Today, "改版", "B"))
        Assert.Equal("B", L.Version)
        Assert.Equal("B", L.CurrentVersion.Version)
        Dim NewIV As Long = L.CurrentVersion.IV_ID
        Assert.NotEqual(CLng(P.CurrentVersion.IV_ID), NewIV)
        Assert.Equal(CInt(NewIV), New t_Item(L.ItemID).f_IV_ID)
        Assert.Equal("B", New t_Product(P.ID).f_Product_Version)
        Dim Lines As DataTable = DC.GetTable("Select PIV_ID,CIV_ID,Quantity From [" & L.CurrentVersion.PS_Table & "]")
        Assert.Equal(1, Lines.Rows.Count)
        Assert.Equal(NewIV, CLng(Lines.Rows(0)("PIV_ID")))
        Assert.Equal(CLng(Bolt), CLng(Lines.Rows(0)("CIV_ID")))
    End Sub

    ' B7
    <Fact>
    Public Sub Ids_convert_to_items_and_names()
        Dim P As Product = NewProduct()
        DC.Update("Product", "Abb", New Object() {"小支架"}, "Product_ID", P.ID)
        Dim PS_ID As Integer = CInt(DC.GetRow("Select PS_ID From PS_Version Where Product_ID=" & P.ID)("PS_ID"))
        Assert.Equal(CInt(P.Material.ID), Product.Convert_PS_2_Item(PS_ID))
        Assert.Equal(P.Material.Item & " " & P.Material.Name & " 2mm", Company.Item_Convert_ID_To_Name(P.Material.ID))
        Assert.Equal("小支架 A", Company.PS_Convert_ID_To_Name(PS_ID))
        Assert.Equal("", Company.PS_Convert_ID_To_Name(0))
    End Sub

    ' I1
    <Fact>
    Public Sub The_picker_lists_the_current_versions_of_a_customers_programs_and_filters_them()
        Dim CF_ID As Long = DC.Insert("Customer_Facility", "CF_Chinese_Name", New Object() {NewName("客户")}, "CF_ID")
        Dim P1 As Product = NewProduct()
        Dim P2 As Product = NewProduct()
        For Each P In New Product() {P1, P2}
            DC.Insert("Cu_PM", "CF_ID,Program_ID", New Object() {CF_ID, P.Program.ID}, "Cu_PM_ID")
        Next
        Dim f As New frmSelectProduct(Nothing, en_Bu_Select_Product_Option.SheetTemplate, CF_ID)
        f.ShowItemPic = False
        f.Show()
        Try
            Assert.Equal(2, f.dgv.Rows.Count)
            f.Filter = P2.PartNo
            Assert.Equal(1, f.dgv.Rows.Count)
            Assert.Equal(CInt(P2.ID), CInt(f.dgv.Rows(0).Cells("Product_ID").Value))
        Finally
            f.Close()
        End Try
    End Sub
End Class
