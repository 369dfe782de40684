''' <summary>
''' Items, products, versions, programs and BOM: the jobs of Company, Product and the
''' product picker, on programs, warehouses, items and products each test makes in the stand-in
''' database.
''' </summary>
Public Class ProductBomTests

    ''' <summary>
    ''' Every name made here carries Tag()'s suffix. The Filter, Single and Select lookups below
    ''' rely on these names being told apart.
    ''' </summary>
    Private Shared Function NewName(ByVal Prefix As String) As String
        Return Prefix & Tag()
    End Function

    Private Shared Function NewProgram() As Program
        ' The program goes in at phrase 意向阶段 with manager, company and unit 1. A product row needs
        ' it first.
        Dim ID As Long = DC.Insert("Program", "Program_Name,Program_Phrase,Start_Date,Manager,Company_ID,Bu_ID",
                                   New Object() {NewName("项目"), CInt(ProgramPhrase.意向阶段), Today, 1, 1, 1}, "Program_ID")
        Return New Program(ID)
    End Function

    Private Shared Function NewWareHouse() As WareHouse
        Dim ID As Long = DC.Insert("Warehouse", "Warehouse_Name,Company_ID", New Object() {NewName("仓库"), 1}, "Warehouse_ID")
        ' The warehouse object is built from its fresh row, with Nothing as the first argument.
        Return New WareHouse(Nothing, DC.GetRow("Select * From Warehouse Where Warehouse_ID=" & ID))
    End Function

    ''' <summary>
    ''' P and M are filled first and handed together to Company.Product_New. The test of Product_New
    ''' checks that this saves the product, item and version and makes the parts-list table.
    ''' </summary>
    Private Shared Function NewProduct_ByCompany() As Product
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
        ' The assert sits in the helper, so any test using it fails here when Product_New answers
        ' False.
        Assert.True(Company.Product_New(P, M, 0))
        Return P
    End Function

    ''' <summary>
    ''' Builds the rows by hand in the order their keys need: item, its version, product,
    ''' PS_Version, then the product pointed at that version. Product(PID) is loaded only after
    ''' Current_PS is set, so its CurrentVersion is this one.
    ''' </summary>
    Private Shared Function NewProduct() As Product
        Dim Name As String = NewName("支架")
        Dim Item_ID As Long = DC.Insert("Item", "Item,Item_Name,Item_Spec2,Item_Unit,Item_Type_ID,Company_ID",
                                        New Object() {NewName("10-"), Name, "2mm", "pc", CInt(Item_Type.生产物料), 1}, "Item_ID")
        Dim IV_ID As Long = DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {Item_ID, "A"}, "IV_ID")
        ' Item_Version needs Item_ID and Item needs IV_ID, so the item row is written twice.
        DC.Update("Item", "IV_ID,Item_Version", New Object() {IV_ID, "A"}, "Item_ID", Item_ID)
        Dim PID As Long = DC.Insert("Product", "Program_ID,Product_Chinese_Name,Product_PartNo,Product_Version,Item_ID,Use_Exist_Product,Abb",
                                    New Object() {NewProgram().ID, Name, NewName("PN"), "A", Item_ID, False, "小" & Name}, "Product_ID")
        ' The table name comes from product and version: product 42 gets "PS_42_A", the same shape
        ' Product_New gives.
        Dim PS_ID As Long = DC.Insert("PS_Version", "Product_ID,PS_Version,IV_ID,PS_Table,PS_EffectiveDate,Active",
                                      New Object() {PID, "A", IV_ID, "PS_" & PID & "_A", Today, True}, "PS_ID")
        DC.Update("Product", "Current_PS", New Object() {PS_ID}, "Product_ID", PID)
        Dim P As New Product(PID)
        ' CreatePS_Table takes a transaction, so the connection is opened here. Commit runs only
        ' on success, and Finally closes the connection even when the call throws.
        DC.Connection.Open()
        Dim T As SqlClient.SqlTransaction = DC.Connection.BeginTransaction
        Try
            P.CreatePS_Table(T, P.CurrentVersion)
            T.Commit()
        Finally
            DC.Connection.Close()
        End Try
        Return P
    End Function

    ''' <summary>
    ''' Returns the IV_ID, not the Item_ID, because BOM lines link item versions through PIV_ID and
    ''' CIV_ID.
    ''' </summary>
    Private Shared Function NewPart(ByVal Name As String) As Integer
        Dim Item_ID As Long = DC.Insert("Item", "Item,Item_Name,Item_Spec2,Item_Unit,Item_Type_ID,Company_ID",
                                        New Object() {NewName("20-"), Name, "M6", "pc", CInt(Item_Type.生产物料), 1}, "Item_ID")
        Dim IV_ID As Long = DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {Item_ID, "A"}, "IV_ID")
        DC.Update("Item", "IV_ID,Item_Version", New Object() {IV_ID, "A"}, "Item_ID", Item_ID)
        Return CInt(IV_ID)
    End Function

    Private Shared Function NewBomLine(ByVal PS_Table As String, ByVal ParentRowID As Long, ByVal PIV_ID As Integer, ByVal CIV_ID As Integer, ByVal Qty As Single, ByVal OrderID As Integer) As Long
        ' The table name is bracketed because it is built at run time. ParentRowID 0 makes a
        ' top-level line, and the returned ID can be the parent of a nested one.
        Return DC.Insert("[" & PS_Table & "]", "ParentRowID,PIV_ID,CIV_ID,Quantity,OrderID", New Object() {ParentRowID, PIV_ID, CIV_ID, Qty, OrderID}, "ID")
    End Function

    <Fact>
    Public Sub Program_Update_writes_the_program_and_the_object()
        Dim ComID As Long = DC.Insert("Company", "Company_Chinese_Name,Company_English_Name,Company_Address", New Object() {NewName("公司"), "Co", "Addr"}, "Company_ID")
        Dim Com As New Company(DC.GetRow("Select * From Company Where Company_ID=" & ComID))
        Dim P As Program = NewProgram()
        ' Reading the program back by ID below proves each of the five values reached the row, not
        ' just the object.
        Com.Program_Update(P, "新项目名", ProgramPhrase.废止del, #3/1/2026#, 7, "备注")
        Assert.Equal("新项目名", P.Name)
        Dim Again As New Program(P.ID)
        Assert.Equal("新项目名", Again.Name)
        Assert.Equal(ProgramPhrase.废止del, Again.Phrase)
        Assert.Equal(#3/1/2026#, Again.StartDate)
        Assert.Equal(7, Again.Manager)
        Assert.Equal("备注", Again.Remark)
    End Sub

    <Fact>
    Public Sub Product_New_saves_product_item_and_version_and_makes_its_parts_list_table()
        Dim P As Product = NewProduct_ByCompany()
        Dim M As Material = P.Material
        ' All three IDs are set only once Product_New has saved the rows.
        Assert.True(P.ID > 0 AndAlso M.ID > 0 AndAlso M.IV_ID > 0)
        Dim I As New t_Item(M.ID)
        Assert.Equal(M.IV_ID, I.f_IV_ID)
        Assert.Equal(M.Item, I.f_Item)
        Assert.Equal(CInt(M.ID), New t_Product(P.ID).f_Item_ID)
        ' The version row ties the product to the item's version and names its table after the
        ' product ID and version "A".
        Dim V As DataRow = DC.GetRow("Select PS_ID,IV_ID,PS_Table From PS_Version Where Product_ID=" & P.ID)
        Assert.Equal(CLng(M.IV_ID), CLng(V("IV_ID")))
        Assert.Equal("PS_" & P.ID & "_A", CStr(V("PS_Table")))
        Assert.True(DC.Check_Table_Exist(CStr(V("PS_Table"))))
    End Sub

    ' The parts-list table of a version
    <Fact>
    Public Sub A_versions_parts_list_table_marks_the_version_when_its_lines_change()
        Dim P As Product = NewProduct()
        Dim V As PS_Version = P.CurrentVersion
        Assert.True(DC.Check_Table_Exist(V.PS_Table))
        ' Dirty is cleared first, so only the change to the lines can set it again.
        DC.Update("PS_Version", "Dirty", New Object() {False}, "PS_ID", V.ID)
        Dim Line As Long = NewBomLine(V.PS_Table, 0, CInt(V.IV_ID), NewPart("螺栓"), 2, 1)
        ' Nothing in this test writes Dirty after clearing it, so inserting into the version's
        ' table is what set it.
        Assert.True(CBool(DC.GetRow("Select Dirty From PS_Version Where PS_ID=" & V.ID)("Dirty")))
        DC.Update("PS_Version", "Dirty", New Object() {False}, "PS_ID", V.ID)
        ' Clearing again and deleting the line shows that a removal sets the flag too.
        DC.ExecuteNonQuery("Delete From [" & V.PS_Table & "] Where ID=" & Line)
        Assert.True(CBool(DC.GetRow("Select Dirty From PS_Version Where PS_ID=" & V.ID)("Dirty")))
    End Sub

    <Fact>
    Public Sub A_loaded_product_has_its_versions_material_and_BOM_tree()
        Dim P As Product = NewProduct()
        Dim Bolt As Integer = NewPart("螺栓")
        Dim Nut As Integer = NewPart("螺母")
        ' Bolt hangs under the product's own version and Nut under the bolt's line, making a
        ' two-level tree.
        Dim Line1 As Long = NewBomLine(P.CurrentVersion.PS_Table, 0, P.CurrentVersion.IV_ID, Bolt, 2, 1)
        NewBomLine(P.CurrentVersion.PS_Table, Line1, Bolt, Nut, 1, 2)

        Dim L As New Product(P.ID)
        Assert.Equal(P.Name, L.Name)
        Assert.Equal(P.Program.ID, L.Program.ID)
        Assert.True(L.Program.Name.StartsWith("项目"))
        ' LoadProduct_Versions reads the versions; the BOM is read only by LoadBom.
        L.LoadProduct_Versions()
        Assert.Equal(1, L.PS_Versions.Count)
        Assert.Equal("A", L.CurrentVersion.Version)
        Assert.Equal(P.Material.Item, L.Material.Item)
        L.LoadBom(L.CurrentVersion)
        ' There are three materials: the product's own item, the bolt and the nut. The count shows
        ' the nested line is read too.
        Assert.Equal(3, L.Materials.Count)
        Assert.Equal("螺母", L.GetMaterial(CLng(Nut)).Name)
    End Sub

    <Fact>
    Public Sub UpdateVersion_makes_a_new_version_with_a_copy_of_the_BOM()
        Dim P As Product = NewProduct()
        Dim Bolt As Integer = NewPart("螺栓")
        NewBomLine(P.CurrentVersion.PS_Table, 0, P.CurrentVersion.IV_ID, Bolt, 4, 1)
        Dim L As New Product(P.ID)

        ' Version "B" gets a new item version. Item and product now point at it, and in the new
        ' table the top line's parent becomes that IV while its child stays the bolt.
        Assert.True(L.UpdateVersion("B", Today, "改版", "B"))
        Assert.Equal("B", L.Version)
        Assert.Equal("B", L.CurrentVersion.Version)
        Dim NewIV As Long = L.CurrentVersion.IV_ID
        Assert.NotEqual(CLng(P.CurrentVersion.IV_ID), NewIV)
        Assert.Equal(CInt(NewIV), New t_Item(L.ItemID).f_IV_ID)
        Assert.Equal("B", New t_Product(P.ID).f_Product_Version)
        ' Only top-level lines are read, and the one copied line must be the only one.
        Dim Lines As DataTable = DC.GetTable("Select PIV_ID,CIV_ID,Quantity From [" & L.CurrentVersion.PS_Table & "] Where ParentRowID=0")
        Assert.Equal(1, Lines.Rows.Count)
        Assert.Equal(NewIV, CLng(Lines.Rows(0)("PIV_ID")))
        Assert.Equal(CLng(Bolt), CLng(Lines.Rows(0)("CIV_ID")))
    End Sub

    <Fact>
    Public Sub A_new_versions_BOM_keeps_the_lines_units_and_second_quantity_and_loads()
        Dim P As Product = NewProduct()
        Dim Bolt As Integer = NewPart("螺栓")
        Dim Line As Long = NewBomLine(P.CurrentVersion.PS_Table, 0, P.CurrentVersion.IV_ID, Bolt, 4, 1)
        ' The line gets units, an exchange of 0.5 and a second quantity of 2, all of which the
        ' copy must keep.
        DC.Update("[" & P.CurrentVersion.PS_Table & "]", "Unit,Unit2,UnitExchange,Qty2", New Object() {"pc", "kg", 0.5, 2}, "ID", Line)
        Dim L As New Product(P.ID)

        Assert.True(L.UpdateVersion("B", Today, "改版", "B"))
        ' The line is looked up in the new table by its old ID, so the copy keeps the line IDs.
        Dim R As DataRow = DC.GetRow("Select Unit,Unit2,UnitExchange,Qty2 From [" & L.CurrentVersion.PS_Table & "] Where ID=" & Line)
        Assert.Equal("kg", CStr(R("Unit2")))
        Assert.Equal(2.0, CDbl(R("Qty2")))
        ' ReLoadBom reads the new table, where the copied line loads as the bolt.
        L.ReLoadBom(L.CurrentVersion)
        Assert.Equal("螺栓", L.GetMaterial(CLng(Bolt)).Name)
    End Sub

    <Fact>
    Public Sub A_version_is_made_for_a_product_without_one_and_for_one_whose_version_has_no_parts_list_table()
        Dim None As Product = NewProduct()
        ' None loses every version and has Current_PS set to 0. NoTable keeps its version but with
        ' PS_Table blanked.
        DC.ExecuteNonQuery("Delete From PS_Version Where Product_ID=" & None.ID)
        DC.Update("Product", "Current_PS", New Object() {0}, "Product_ID", None.ID)
        Dim NoTable As Product = NewProduct()
        DC.Update("PS_Version", "PS_Table", New Object() {""}, "PS_ID", NoTable.CurrentVersion.ID)
        For Each P As Product In New Product() {None, NoTable}
            Dim L As New Product(P.ID)
            Dim Made As Boolean
            ' Answering's list must be empty, so the update shows no message. It still returns
            ' True, sets the product to "B" and writes exactly one version "B".
            Assert.Empty(Answering(DialogResult.OK, Sub() Made = L.UpdateVersion("B", Today, "改版", "B")))
            Assert.True(Made)
            Assert.Equal("B", New t_Product(P.ID).f_Product_Version)
            Assert.Equal(1, DC.GetTable("Select PS_ID From PS_Version Where PS_Version='B' And Product_ID=" & P.ID).Rows.Count)
        Next
        ' Versions without a table leave dbo.PS (Company.Update_PS_Function) to the others: a product is still made.
        Assert.Empty(Answering(DialogResult.OK, Sub() NewProduct_ByCompany()))
    End Sub

    <Fact>
    Public Sub A_BOM_table_made_for_a_version_takes_fractional_lines_and_loads()
        Dim P As Product = NewProduct()
        ' Version "C" is made and CreatBOM gives it a table. The line below takes the current
        ' version's IV_ID as its parent.
        Dim V As PS_Version = P.NewPS_Version("C")
        P.CreatBOM(V)
        NewBomLine(V.PS_Table, 0, CInt(P.CurrentVersion.IV_ID), NewPart("螺栓"), 1.5, 1)
        P.LoadBom(V)
        ' Two materials load: the product's item and the bolt.
        Assert.Equal(2, P.Materials.Count)
        ' 1.5 is exact as a Single, so the Double compare needs no tolerance.
        Assert.Equal(1.5, CDbl(DC.GetRow("Select Quantity From [" & V.PS_Table & "]")("Quantity")))
    End Sub

    <Fact>
    Public Sub Ids_convert_to_items_and_names()
        Dim P As Product = NewProduct()
        Dim PS_ID As Integer = CInt(P.CurrentVersion.ID)
        ' Convert_PS_2_Item goes from a version ID to its product's item ID.
        Assert.Equal(CInt(P.ItemID), Product.Convert_PS_2_Item(PS_ID))
        ' An item reads as code, name and Spec2 joined by single spaces.
        Assert.Equal(P.Material.Item & " " & P.Name & " 2mm", Company.Item_Convert_ID_To_Name(P.ItemID))
        ' A version reads as the product's Abb and its version. An ID of 0 gives an empty string
        ' rather than failing.
        Assert.Equal(P.Abb & " A", Company.PS_Convert_ID_To_Name(PS_ID))
        Assert.Equal("", Company.PS_Convert_ID_To_Name(0))
    End Sub

    <Fact>
    Public Sub The_material_form_shows_a_material_and_gives_it_back_with_the_edits()
        Dim Com_ID As Long = DC.Insert("Company", "Company_Chinese_Name,Company_English_Name,Company_Address", New Object() {NewName("公司"), "Co", "Addr"}, "Company_ID")
        Dim W_ID As Long = 0
        ' Nine warehouses of the new company are made and the item is put in the first. The form
        ' must give back that one, not another of the company's.
        For i As Integer = 1 To 9
            Dim id As Long = DC.Insert("Warehouse", "Warehouse_Name,Company_ID", New Object() {NewName("仓库"), Com_ID}, "Warehouse_ID")
            If i = 1 Then W_ID = id
        Next
        Dim Bu_ID As Long = DC.Insert("Bu", "Bu_Name,Company_ID", New Object() {NewName("车间"), Com_ID}, "Bu_ID")
        Dim Item_ID As Long = DC.Insert("Item", "Item,Item_Name,Item_Spec2,Item_Unit,Item_Remark,Warehouse_ID,Company_ID,Quality_Guarantee_Days",
                                        New Object() {NewName("30-"), "垫片", "Φ8", "pc", "旧备注", W_ID, Com_ID, 90}, "Item_ID")
        Dim IV_ID As Long = DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {Item_ID, "C"}, "IV_ID")
        DC.Update("Item", "IV_ID", New Object() {IV_ID}, "Item_ID", Item_ID)

        ' RALDATEC and theBu are shared globals. They are swapped for the new company and unit
        ' while the form runs, and Finally puts them back even when an assert fails.
        Dim OldCom As Company = ERP_RALDATEC.RALDATEC, OldBu As Bu = ERP_RALDATEC.theBu
        Try
            ERP_RALDATEC.RALDATEC = New Company(DC.GetRow("Select * From Company Where Company_ID=" & Com_ID))
            ERP_RALDATEC.theBu = New Bu(ERP_RALDATEC.RALDATEC, DC.GetRow("Select * From Bu Where Bu_ID=" & Bu_ID), Nothing, Nothing, Nothing)
            Dim M As New Material(IV_ID)
            Dim f As New frmMaterial
            ' With JustModify set and Editing_Material given, ToMaterial builds a new Material
            ' that must carry every loaded value back.
            f.JustModify = True
            f.Editing_Material = M
            Dim N As Material = f.ToMaterial()
            Assert.Equal(M.Item, N.Item)
            Assert.Equal("垫片", N.Name)
            Assert.Equal("Φ8", N.Spec2)
            Assert.Equal("C", N.Version)
            Assert.Equal("旧备注", N.Remark)
            Assert.Equal(90, N.QualityGuaranteeDays)
            Assert.Equal(CInt(W_ID), N.WareHouse.ID)
            Assert.Equal(CInt(Com_ID), N.Company_ID)
            ' The code is the material's own: editing it is no repeat, a new material with it is.
            Assert.False(M.CheckRepeat(M.Item))
            Assert.True(Material.CheckExisted(M.Item))
            f.Dispose()
        Finally
            ERP_RALDATEC.RALDATEC = OldCom
            ERP_RALDATEC.theBu = OldBu
        End Try
    End Sub

    <Fact>
    Public Sub A_workshops_equipment_prototypes_are_listed_with_workshop_and_type()
        Dim Bu_ID As Long = DC.Insert("Bu", "Bu_Name,Company_ID", New Object() {NewName("车间"), 1}, "Bu_ID")
        Dim FT As Long = DC.Insert("Facility_Type", "Facility_Type", New Object() {"冲床"}, "Facility_Type_ID")
        Dim E As New t_P_Equip_Prototype
        ' The prototype gets the new workshop's ID and the new facility type's ID; after Insert,
        ' IDValue holds its key.
        E.Fill_All(1, CInt(Bu_ID), "200T冲床", "闭式冲床", "JH21-200", "200吨", "", CInt(FT))
        E.Insert()
        Assert.True(E.IDValue > 0)
        Dim B As New Bu(Nothing, DC.GetRow("Select * From Bu Where Bu_ID=" & Bu_ID), Nothing, Nothing, Nothing)
        ' The list has one row, with prototype, type and workshop names under 设备通称, 类型 and 车间.
        Dim dt As DataTable = t_P_Equip_Prototype.Get_Bu_Equip_ProtoType(B)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("200T冲床", CStr(dt.Rows(0)("设备通称")))
        Assert.Equal("冲床", CStr(dt.Rows(0)("类型")))
        Assert.Equal(B.Name, CStr(dt.Rows(0)("车间")))
    End Sub

    <Fact>
    Public Sub An_equipment_prototype_kept_in_another_table_leaves_the_next_prototypes_in_their_own()
        Dim Other As String = "P_Equip_Prototype_" & Tag()
        ' Select Into with Where 1=0 copies P_Equip_Prototype's columns into a new table with no
        ' rows.
        DC.ExecuteNonQuery("Select * Into [" & Other & "] From P_Equip_Prototype Where 1=0")
        ' Making O on the other table must not change where E, made the default way, writes. The
        ' other table stays empty and the row lands in P_Equip_Prototype.
        Dim O As New t_P_Equip_Prototype(Other)
        Dim E As New t_P_Equip_Prototype
        E.Fill_All(1, 0, "100T冲床", "开式冲床", "JB23-100", "100吨", "", 0)
        E.Insert()
        Assert.Equal(0, CInt(DC.GetRow("Select Count(*) As N From [" & Other & "]")("N")))
        Assert.Equal("100T冲床", CStr(DC.GetRow("Select PEP_ShowName From P_Equip_Prototype Where PEP_ID=" & E.IDValue)("PEP_ShowName")))
    End Sub

    <Fact>
    Public Sub The_picker_lists_the_current_versions_of_a_customers_programs_and_filters_them()
        Dim CF_ID As Long = DC.Insert("Customer_Facility", "CF_Chinese_Name", New Object() {NewName("客户")}, "CF_ID")
        Dim P1 As Product = NewProduct()
        Dim P2 As Product = NewProduct()
        For Each P In New Product() {P1, P2}
            ' Cu_PM links the customer to each product's program, the link the picker is given
            ' CF_ID for.
            DC.Insert("Cu_PM", "CF_ID,Program_ID", New Object() {CF_ID, P.Program.ID}, "Cu_PM_ID")
        Next
        Dim f As New frmSelectProduct(Nothing, en_Bu_Select_Product_Option.SheetTemplate, CF_ID)
        ' ShowItemPic is turned off before Show.
        f.ShowItemPic = False
        f.Show()
        Try
            Assert.Equal(2, f.dgv.Rows.Count)
            ' Setting Filter to P2's part number narrows the grid at once to P2's row.
            f.Filter = P2.PartNo
            Assert.Equal(1, f.dgv.Rows.Count)
            Assert.Equal(CInt(P2.ID), CInt(f.dgv.Rows(0).Cells("Product_ID").Value))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub The_stock_of_a_products_BOM_parts_gives_good_and_overdue_stock_of_the_parts_book()
        Dim T As String = Tag()
        Dim Inv As String = "Inv_PartBom_" & T
        ' PartsBook gives the unit whose book is read, with Inv as the table the stock rows below
        ' go into.
        Dim Unit As Bu = PartsBook(T, "Ac_PartBom_" & T, Inv)
        Dim P As Product = NewProduct()
        Dim A As Integer = NewPart("螺栓"), B As Integer = NewPart("垫片")
        ' An active Abomv on the product's current IV_ID, with two Abom lines of quantity 2, makes
        ' up the parts whose stock is asked for.
        Dim Abv As Integer = CInt(DC.Insert("Abomv", "Active,IV_ID", New Object() {True, P.CurrentVersion.IV_ID}, "Abv_ID"))
        For Each IV As Integer In New Integer() {A, B}
            DC.Insert("Abom", "IV_ID,Abv_ID,Qty", New Object() {IV, Abv, 2D}, "AB_ID")
        Next
        ' A fresh good lot of A, an old good lot of B and a lot of B held as not good.
        For Each R As Object() In New Object()() {New Object() {A, 0, 101, 30D}, New Object() {B, -400, 101, 8D}, New Object() {B, 0, 102, 5D}}
            Dim Lot As Long = DC.Insert("Lot", "LotNo,LotDate,LotStatus_ID,IV_ID", New Object() {"L" & T, Today.AddDays(R(1)), R(2), R(0)}, "LotID")
            ' Each stock row takes the Item_ID of its IV_ID from Item_Version.
            DC.Insert(Inv, "Item_ID,IV_ID,LotID,Status_ID,Inv_Qty", New Object() {DC.GetRow("Select Item_ID From Item_Version Where IV_ID=" & R(0))("Item_ID"), R(0), Lot, R(2), R(3)}, "Inv_ID")
        Next

        ' With a limit of 180, B's good lot from 400 days back counts as overdue. B shows 8 good
        ' and 8 overdue with its held 5 left out, while A shows 30 and no overdue value.
        Dim dt As DataTable = Ac_Book.Get_Inv_By_Product_Bom(Unit, P, 180)
        ' The report gives one row per BOM part.
        Assert.Equal(2, dt.Rows.Count)
        Dim RA As DataRow = dt.Select("IV_ID=" & A)(0), RB As DataRow = dt.Select("IV_ID=" & B)(0)
        Assert.Equal(New Decimal() {30D, 8D, 8D}, New Decimal() {CDec(RA("数量")), CDec(RB("数量")), CDec(RB("过期库存"))})
        Assert.True(IsDBNull(RA("过期库存")))
    End Sub

    <Fact>
    Public Sub The_company_loads_the_saved_facility_definitions()
        Dim Name As String = NewName("冲床")
        Dim Saved As New FacilityDefinition With {.FacilityDifinition = Name, .FacilityDefinitionNo = "", .Usage = "", .Supplier = "", .Remark = "三号线"}
        Saved.Save()
        Dim Co As New Company(DC.GetRow("Select * From Company Where Company_ID=" & AddCompany("", Tag())))

        Co.LoadFacilityDefinition()
        ' Member reads the company's private field mFacilityDefinitions, a set indexed from 1 to
        ' Count.
        Dim S As FacilityDefinitionSet = Member(Co, "mFacilityDefinitions")
        ' Single fails unless exactly one loaded definition has this run's name.
        Dim FD As FacilityDefinition = Enumerable.Range(1, S.Count).Select(Function(i) S(i)).Single(Function(x) x.FacilityDifinition = Name)
        Assert.Equal("三号线", FD.Remark)
        ' The loaded ID must equal the stored row's, found by a parameter query on the name.
        Assert.Equal(CLng(PRow("Select ID From FacilityDefinition Where Facility_Definition=@p0", Name)("ID")), FD.ID)
    End Sub

    <Fact>
    Public Sub The_parts_stock_report_gives_each_versions_good_stock_and_the_parts_of_the_books_with_no_stock_left()
        Dim T As String = Tag()
        Dim Ac As String = "Ac_PartInv_" & T, Inv As String = "Inv_PartInv_" & T
        ' PartsBook gives a unit over the tables Ac and Inv, both named with this run's tag.
        Dim Unit As Bu = PartsBook(T, Ac, Inv)
        Dim A As Integer = NewPart("螺栓"), Z As Integer = NewPart("垫片")
        Dim ItemOf = Function(IV As Integer) CInt(DC.GetRow("Select Item_ID From Item_Version Where IV_ID=" & IV)("Item_ID"))
        ' A has 30 good and 7 held; Z went through the book and has none left.
        For Each R As Object() In New Object()() {New Object() {101, 30D}, New Object() {102, 7D}}
            DC.Insert(Inv, "Item_ID,IV_ID,Status_ID,Inv_Qty", New Object() {ItemOf(A), A, R(0), R(1)}, "Inv_ID")
        Next
        For Each IV As Integer In New Integer() {A, Z}
            ' Both parts get a row in Ac, but only A has stock in Inv.
            DC.Insert(Ac, "Item_ID", New Object() {ItemOf(IV)}, "Ac_ID")
        Next

        ' The report takes book type 零部件帐, a new TextBox and a limit of 180. A shows 30, with its
        ' held 7 left out, and Z, with no stock, still gets a row whose 数量 is DBNull.
        Dim dt As DataTable = Ac_Book.Get_Inv(Unit, Ac_Book_Type.零部件帐, New Windows.Forms.TextBox, 180)
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal(30D, CDec(dt.Select("IV_ID=" & A)(0)("数量")))
        Assert.True(IsDBNull(dt.Select("IV_ID=" & Z)(0)("数量")))
    End Sub

    <Fact>
    Public Sub Reloading_the_BOM_keeps_one_entry_per_material()
        Dim P As Product = NewProduct()
        Dim Bolt As Integer = NewPart("螺栓")
        Dim Nut As Integer = NewPart("螺母")
        Dim Line1 As Long = NewBomLine(P.CurrentVersion.PS_Table, 0, P.CurrentVersion.IV_ID, Bolt, 2, 1)
        NewBomLine(P.CurrentVersion.PS_Table, Line1, Bolt, Nut, 1, 2)
        Dim L As New Product(P.ID)
        L.LoadProduct_Versions()
        L.LoadBom(L.CurrentVersion)
        ' Two more ReLoadBom calls must not add the materials again: the count stays 3 and the nut
        ' is still found.
        L.ReLoadBom(L.CurrentVersion)
        L.ReLoadBom(L.CurrentVersion)
        Assert.Equal(3, L.Materials.Count)
        Assert.Equal("螺母", L.GetMaterial(CLng(Nut)).Name)
    End Sub

    ''' <summary>A unit of a new company, loaded as the programs load it.</summary>
    Private Shared Function NewUnit() As Bu
        Dim C As Integer = AddCompany("", "月报" & Tag())
        ' The unit is made Enabled and built with its Company, so U.Company can be put into the
        ' globals later.
        Dim Bu_ID As Long = DC.Insert("Bu", "Bu_Name,Company_ID,Enabled", New Object() {NewName("车间"), C, True}, "Bu_ID")
        Return New Bu(New Company(DC.GetRow("Select * From Company Where Company_ID=" & C)), DC.GetRow("Select * From Bu Where Bu_ID=" & Bu_ID), Nothing, Nothing, Nothing)
    End Function

    ''' <summary>Unit U's finished-goods stock report of a month, with a line of version PS_ID when Line.</summary>
    Private Shared Function NewStockReport(ByVal U As Bu, ByVal Mo As Integer, ByVal PS_ID As Long, ByVal Line As Boolean) As Long
        ' Each call makes one finished-goods report for 2026 and month Mo, not deleted. A
        ' WMRi_Item line ties it to the version only when Line is True.
        Dim MR As Long = DC.Insert("WMRi", "Bu_ID,Ac_Type,Year,Month,Deleted", New Object() {U.ID, CInt(Ac_Book_Type.成品帐), 2026, Mo, False}, "MR_ID")
        If Line Then DC.Insert("WMRi_Item", "MR_ID,PS_ID", New Object() {MR, PS_ID}, "MRI_ID")
        Return MR
    End Function

    ''' <summary>
    ''' frmMR_Editor on one product version across months lists the months of the unit it is opened
    ''' for, not those of the unit signed in.
    ''' </summary>
    <Fact>
    Public Sub The_months_of_a_product_are_listed_for_the_unit_the_editor_is_opened_for()
        Dim P As Product = NewProduct()
        Dim U As Bu = NewUnit(), Other As Bu = NewUnit()
        Dim Mine As Long = NewStockReport(U, 3, P.CurrentVersion.ID, True)
        NewStockReport(Other, 3, P.CurrentVersion.ID, True)
        NewStockReport(Other, 4, P.CurrentVersion.ID, True)
        Dim OldCom As Company = ERP_RALDATEC.RALDATEC, OldBu As Bu = ERP_RALDATEC.theBu
        ' The signed-in company is U's, but the signed-in unit is Other, which has reports on the
        ' same version in months 3 and 4.
        ERP_RALDATEC.RALDATEC = U.Company
        ERP_RALDATEC.theBu = Other
        Try
            Using F As New frmMR_Editor(MR_Type.仓库库存月报_成品_仅数量_限定成品, U, P.CurrentVersion.ID)
                ' Member reads the form's private grid, whose source must hold only U's March
                ' report.
                Dim dt As DataTable = Member(F, "dgv").DataSource
                Assert.Equal(New Long() {Mine}, dt.Rows.Cast(Of DataRow).Select(Function(x) CLng(x("MR_ID"))).ToArray)
            End Using
        Finally
            ERP_RALDATEC.RALDATEC = OldCom
            ERP_RALDATEC.theBu = OldBu
        End Try
    End Sub

    ''' <summary>
    ''' "Insert the missing month" on a product's months fills a gap between its first and last month,
    ''' and with a single month it has no gap to fill: no line goes into a later month's report.
    ''' </summary>
    <Fact>
    Public Sub Inserting_the_missing_month_fills_only_a_gap_between_the_products_months()
        Dim P As Product = NewProduct()
        Dim U As Bu = NewUnit()
        Dim PS As Long = P.CurrentVersion.ID
        ' March has a line for the version; April has a report without one.
        NewStockReport(U, 3, PS, True)
        Dim Apr As Long = NewStockReport(U, 4, PS, False)
        Dim Lines = Function(MR As Long) CInt(DC.GetRow("Select Count(*) As N From WMRi_Item Where MR_ID=" & MR & " And PS_ID=" & PS)("N"))
        Dim OldCom As Company = ERP_RALDATEC.RALDATEC, OldBu As Bu = ERP_RALDATEC.theBu
        ERP_RALDATEC.RALDATEC = U.Company
        ERP_RALDATEC.theBu = U
        Try
            Using F As New frmMR_Editor(MR_Type.仓库库存月报_成品_仅数量_限定成品, U, PS)
                F.Show()
                ' Run calls the private handler by name. With one month holding the version there
                ' is no gap, so April stays without a line.
                Run(F, "tsmInsertMissedMonth_Click", Nothing, EventArgs.Empty)
                Assert.Equal(0, Lines(Apr))

                ' January with a line and February without open a gap between the first and last
                ' months.
                NewStockReport(U, 1, PS, True)
                Dim Feb As Long = NewStockReport(U, 2, PS, False)
                ' The form's months are loaded again so January and February are seen.
                Run(F, "LoadNewMR_Inv_Product_PS")
                Run(F, "tsmInsertMissedMonth_Click", Nothing, EventArgs.Empty)
                ' February, between January and March, gets one line; April, after the last month,
                ' still has none.
                Assert.Equal(1, Lines(Feb))
                Assert.Equal(0, Lines(Apr))
            End Using
        Finally
            ERP_RALDATEC.RALDATEC = OldCom
            ERP_RALDATEC.theBu = OldBu
        End Try
    End Sub

    ''' <summary>
    ''' The picker of products for a unit's new stock report: with "more" ticked, the filter narrows the
    ''' unit's own products too, and a term with an apostrophe finds the product whose name has it.
    ''' </summary>
    <Fact>
    Public Sub The_new_stock_report_pickers_more_list_is_filtered_also_by_a_term_with_an_apostrophe()
        Dim U As Bu = NewUnit()
        Dim P1 As Product = NewProduct(), P2 As Product = NewProduct()
        Dim Name As String = "O'Ring " & Tag()
        DC.Update("Product", "Product_Chinese_Name", New Object() {Name}, "Product_ID", P2.ID)
        For Each P In New Product() {P1, P2}
            ' Both programs move to U's company and unit, so both are the unit's own products.
            DC.Update("Program", "Company_ID,Bu_ID", New Object() {U.Company.ID, U.ID}, "Program_ID", P.Program.ID)
        Next
        Dim f As New frmSelectProduct(U, en_Bu_Select_Product_Option.Bu_WMRi_New_Product)
        f.ShowItemPic = False
        f.Show()
        Try
            ' Find gets the form's cbMore; ticking it lists both products.
            Find(Of CheckBox)(f, "cbMore").Checked = True
            Assert.Equal(2, f.dgv.Rows.Count)
            f.Filter = Name
            ' The apostrophe in the term must not break the filter, and only P2's name matches it.
            Assert.Equal(New Integer() {CInt(P2.ID)}, f.dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("Product_ID").Value)).ToArray)
        Finally
            f.Close()
        End Try
    End Sub
End Class
