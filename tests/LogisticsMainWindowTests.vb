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

End Class
