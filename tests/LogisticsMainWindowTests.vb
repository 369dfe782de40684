Imports System.Windows.Forms
Imports DataControl
Imports ERP
Imports Logistics
Imports Xunit
Imports Tests.LogisticsTests

''' <summary>
''' Logistics (issue 15): the jobs of the program's main window frmLogisIncomeManage (the list of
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

    <Fact>
    Public Sub The_outsourcing_and_put_away_tabs_load_their_own_lists_after_the_rework_tab()
        Dim B As Bu = NewSession()
        Using F As New frmLogisIncomeManage(B, t_DS_Item_Income.Logis_Role.Logistics)
            Dim Ribbon As C1.Win.C1Ribbon.C1Ribbon = Member(F, "cbbItemIncome")
            Ribbon.SelectedTab = Member(F, "rtRework")
            Assert.NotNull(CType(Member(F, "fgII_Rework"), C1.Win.C1FlexGrid.C1FlexGrid).DataSource)
            Ribbon.SelectedTab = Member(F, "rtOuterJob")
            Assert.NotNull(CType(Member(F, "fgII_Outer"), C1.Win.C1FlexGrid.C1FlexGrid).DataSource)
            Ribbon.SelectedTab = Member(F, "rtTakeToWarehouse")
            Assert.NotNull(CType(Member(F, "fgII_Warehosue"), C1.Win.C1FlexGrid.C1FlexGrid).DataSource)
        End Using
    End Sub

    ''' <summary>The delivery list (frmLogis_Main) shows the pallets of the delivery it enters, each with its own product.</summary>
    <Fact>
    Public Sub The_delivery_list_shows_the_pallets_of_the_delivery_it_enters()
        Dim B As Bu = NewSession()
        LoadGroup(CInt(B.Company.ID))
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
        End Using
    End Sub
End Class
