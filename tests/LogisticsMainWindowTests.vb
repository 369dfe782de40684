Imports Logistics
Imports Tests.LogisticsTests

''' <summary>
''' Logistics: the jobs of the program's main window frmLogisIncomeManage (the list of
''' incoming goods per role, the lists of its tabs), on data each test makes (see LogisticsTests).
''' </summary>
Public Class LogisticsMainWindowTests

    <Fact>
    Public Sub A_role_button_lists_the_deliveries_at_that_roles_step()
        Dim B As Bu = NewSession()
        Dim ToCheck As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.待检验, True)
        Dim OnWay As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.waitIncomeN, False)

        Using F As New frmLogisIncomeManage(B, t_DS_Item_Income.Logis_Role.Logistics)
            Run(F, "rcbRole_SelectedIndexChanged", Member(F, "rbRoleIQC"), EventArgs.Empty)
            Dim Shown As List(Of Long) = IDs_In(Member(F, "fgII"))
            Assert.Contains(ToCheck.IDValue, Shown)
            Assert.DoesNotContain(OnWay.IDValue, Shown)
            Assert.Equal(CType(Member(F, "rbRoleIQC"), C1.Win.C1Ribbon.RibbonButton).Text, CType(Member(F, "rcbRole"), C1.Win.C1Ribbon.RibbonComboBox).Text)
        End Using
    End Sub

    ''' <summary>
    ''' The role combo's own SelectedIndexChanged (its sender the combo, not a role button) is taken
    ''' without an error and leaves the role and its list as they were.
    ''' </summary>
    <Fact>
    Public Sub The_role_combos_own_selection_change_leaves_the_role_as_it_was()
        Dim B As Bu = NewSession()
        Dim ToCheck As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.待检验, True)
        Using F As New frmLogisIncomeManage(B, t_DS_Item_Income.Logis_Role.Logistics)
            Run(F, "rcbRole_SelectedIndexChanged", Member(F, "rbRoleIQC"), EventArgs.Empty)
            Run(F, "rcbRole_SelectedIndexChanged", Member(F, "rcbRole"), EventArgs.Empty)
            Assert.Contains(ToCheck.IDValue, IDs_In(Member(F, "fgII")))
            Assert.Equal(CType(Member(F, "rbRoleIQC"), C1.Win.C1Ribbon.RibbonButton).Text, CType(Member(F, "rcbRole"), C1.Win.C1Ribbon.RibbonComboBox).Text)
        End Using
    End Sub

    ''' <summary>The rework, outsourcing and put-away tabs, opened in turn, each list the deliveries at their own step.</summary>
    <Fact>
    Public Sub The_rework_outsourcing_and_put_away_tabs_list_the_deliveries_at_their_step()
        Dim B As Bu = NewSession()
        Dim Rework As Long = NewDII(B, t_DS_Item_Income_Status.enDII_Status.DII_Rework, True).IDValue
        Dim Outer As Long = NewDII(B, t_DS_Item_Income_Status.enDII_Status.待检验, True, WSS:=t_DS_Item_Income_Case.enWSS_Case.Outer).IDValue
        Dim Store As Long = NewDII(B, t_DS_Item_Income_Status.enDII_Status.待入库, True).IDValue
        Dim Mine As Long() = {Rework, Outer, Store}
        Using F As New frmLogisIncomeManage(B, t_DS_Item_Income.Logis_Role.Logistics)
            Dim Ribbon As C1.Win.C1Ribbon.C1Ribbon = Member(F, "cbbItemIncome")
            Ribbon.SelectedTab = Member(F, "rtRework")
            Assert.Equal({Rework}, IDs_In(Member(F, "fgII_Rework")).Intersect(Mine))
            Ribbon.SelectedTab = Member(F, "rtOuterJob")
            Assert.Equal({Outer}, IDs_In(Member(F, "fgII_Outer")).Intersect(Mine))
            Ribbon.SelectedTab = Member(F, "rtTakeToWarehouse")
            Assert.Equal({Store}, IDs_In(Member(F, "fgII_Warehosue")).Intersect(Mine))
        End Using
    End Sub

    ''' <summary>
    ''' The delivery list (frmLogis_Main) shows the pallets of the delivery it enters, each with its own
    ''' product; a freight line changed for it is stored with its subtotal and the delivery's fee.
    ''' </summary>
    <Fact>
    Public Sub The_delivery_list_shows_the_pallets_of_the_delivery_it_enters_and_stores_its_freight()
        Dim B As Bu = NewSession(True)
        Dim Track As String = NewName()
        Dim DID As Long = DC.Insert("Account_Delivery", "TrackNo,Delivery_Date,Company_ID,Bu_ID,Done,Part_Done,Mass,Abroad",
                                    New Object() {Track, Today, B.Company.ID, B.ID, False, False, True, False}, "Delivery_ID")
        ' Two products of the unit, each on a pallet of the delivery: each row names its pallet's own product.
        Dim Pallet = Sub(No As Integer)
                         Dim PID As Long = DC.Insert("Product", "Product_Chinese_Name,Product_PartNo,Abb,Bu_ID", New Object() {NewName(), "PN-" & No & Track, "通称" & No & Track, B.ID}, "Product_ID")
                         Dim PS As Long = DC.Insert("PS_Version", "Product_ID,PS_Version,PS_Table,Active", New Object() {PID, "A", "PS_" & PID & "_A", True}, "PS_ID")
                         DC.Insert("Account_Pallet", "Bu_ID,Delivery_ID,PS_ID,Product_ID,Pallet_SerialNo,Pallet_Delivery_SerialNo,Pallet_Quantity",
                                   New Object() {B.ID, DID, PS, PID, "TP-" & No & Track, No, 10D + No}, "Pallet_ID")
                     End Sub
        Pallet(1)
        Pallet(2)

        Using F As New frmLogis_Main
            ' What Shown runs for the selected company; binding enters the first row's delivery.
            F.Bind_C1FlexGrid(Member(F, "cfgDelivery"), CInt(B.Company.ID), DateOption.所有, "")
            Dim P As DataGridView = Member(F, "dgvPallets")
            Assert.Equal(2, P.Rows.Count)
            For No As Integer = 1 To 2
                Dim R As DataGridViewRow = P.Rows(No - 1)
                Assert.Equal("TP-" & No & Track, CStr(R.Cells("托盘号").Value))
                Assert.Equal("通称" & No & Track, CStr(R.Cells("产品通称").Value))
                Assert.Equal(10D + No, CDec(R.Cells("数量").Value))
            Next

            ' 输入物流费用明细: the stored line's quantity changed from 2 to 3 at 12.5 is saved with its
            ' subtotal, and the lines' total is the delivery's fee.
            Dim PT As Long = DC.Insert("Logistics_Fee_Price_Type", "CLO_Price_Type", New Object() {"按趟"}, "CLO_PT_ID")
            Dim L As Long = DC.Insert("Logistics_Sheet_Item", "Delivery_ID,Title,CLO_PT_ID,Price,Qty,Item_Value", New Object() {DID, "运费", PT, 12.5D, 2, 25D}, "CLOD_ID")
            Using U As New Dialogs
                U.On(Of frmLogis_Sheet)(Sub(S)
                                            Member(Of DataGridView)(S, "dgvLogis_Detail").Rows(0).Cells("数量").Value = 3
                                            Press(S, "btnOk")
                                        End Sub)
                Run(F, "btnLogisFee_Detail_Click", Nothing, EventArgs.Empty)
                Assert.Empty(U.Messages)
            End Using
            Assert.Equal(37.5D, CDec(PRow("Select Item_Value From Logistics_Sheet_Item Where Qty=3 And CLOD_ID=@p0", L)("Item_Value")))
            Assert.Equal(37.5D, CDec(PRow("Select Fee From Account_Delivery Where Delivery_ID=@p0", DID)("Fee")))
        End Using
    End Sub
End Class
