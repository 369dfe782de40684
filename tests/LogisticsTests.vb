Imports System.Windows.Forms
Imports DataControl
Imports ERP
Imports Logistics
Imports Xunit

''' <summary>
''' Logistics (issue 15): the incoming-goods jobs of the dialogs the program's main window opens,
''' through the program's own forms, on a company, business unit, user and deliveries each
''' test makes in the stand-in database. The session (ERP_RALDATEC.SHB, theBu, theRole) is set the
''' way Module1.Main sets it.
''' </summary>
Public Class LogisticsTests

    ''' <summary>A company with one business unit, and a signed-in user of it (theRole).</summary>
    Friend Shared Function NewSession() As Bu
        DC.Ini(True)
        Dim CID As Long = DC.Insert("Company", "Company_Chinese_Name,Company_English_Name,Company_Address,Company_Enabled",
                                    New Object() {NewName(), "Test", "本地", True}, "Company_ID")
        Dim BID As Long = DC.Insert("Bu", "Bu_Name,Company_ID,Enabled", New Object() {NewName(), CID, True}, "Bu_ID")
        Dim HR As Long = DC.Insert("HR", "HR_Name", New Object() {NewName()}, "HR_ID")
        Dim DID As Long = DC.Insert("Department", "Department_Name,Company_ID", New Object() {NewName(), CID}, "Department_ID")
        Dim RID As Long = DC.Insert("Role", "Role,Description,Department_ID,IsMaster", New Object() {"物流", "物流", DID, False}, "Role_ID")
        DC.Insert("Login", "HR_ID,Role_ID,Department_ID,Date_Limit,RecordInsert,RecordUpdate,RecordDelete,FileReadScope,FileModifyScope,FileDeleteScope",
                  New Object() {HR, RID, DID, 0, True, True, True, 0, 0, 0}, "Login_ID")
        Dim C As New Company(New t_Company().SmartQuery("*", "Company_ID", CID).Rows(0))
        ERP_RALDATEC.SHB = C
        ERP_RALDATEC.theBu = C.GetBu(CInt(BID))
        ERP_RALDATEC.theRole = New Role(RID, HR)
        Return ERP_RALDATEC.theBu
    End Function

    ''' <summary>A delivery of the business unit B at status St (accepted by logistics when Accepted).</summary>
    Friend Shared Function NewDII(ByVal B As Bu, ByVal St As t_DS_Item_Income_Status.enDII_Status, ByVal Accepted As Boolean,
                                   Optional ByVal DSIM_ID As Long = 0, Optional ByVal WSS As Integer = 1) As t_DS_Item_Income
        Dim D As New t_DS_Item_Income
        D.f_Bu_ID = B.ID
        D.f_Company_ID = B.Company.ID
        D.f_Supplier_Name = NewName()
        D.f_DII_LotNo = NewName()
        D.f_DII_Qty = 100
        D.f_DII_Package_Qty = 2
        D.f_DII_Date = Now
        D.f_WSS_Case = WSS
        D.DII_Status = St
        D.f_DSIM_ID = DSIM_ID
        D.f_DII_Logis_Accept = Accepted
        If Accepted Then
            D.f_DII_Logis_Accept_Date = Today
            D.f_DII_Logis_Accept_Time = Now
        End If
        D.f_Deleted = False
        D.Insert()
        Return D
    End Function

    ''' <summary>Runs the form's event handler Name as its control would.</summary>
    Friend Shared Function IDs_In(ByVal Grid As Object) As List(Of Long)
        Dim L As New List(Of Long)
        Dim dt As DataTable = TryCast(CType(Grid, C1.Win.C1FlexGrid.C1FlexGrid).DataSource, DataTable)
        If dt Is Nothing Then Return L
        For Each dr As DataRow In dt.Rows
            L.Add(CLng(dr("DII_ID")))
        Next
        Return L
    End Function

    <Fact>
    Public Sub Scanning_a_delivery_label_accepts_every_delivery_of_its_manifest()
        Dim B As Bu = NewSession()
        Dim DSIM As Long = New Random().Next(100000000, 900000000)
        Dim D1 As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.waitIncomeN, False, DSIM)
        Dim D2 As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.waitIncomeN, False, DSIM)
        Dim Gone As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.waitIncomeN, False, DSIM)
        Gone.f_Deleted = True
        Gone.Update()

        Using F As New frmScanManifest
            Dim Scan As TextBox = Member(F, "txtScan")
            Scan.Text = RaldatecBarcode.Code_DII(D2)
            Run(F, "txtScan_KeyPress", Scan, New KeyPressEventArgs(ControlChars.Cr))
            Run(F, "btnAccept_Click", Member(F, "btnAccept"), EventArgs.Empty)
            Assert.Equal(DialogResult.OK, F.DialogResult)
        End Using

        For Each D As t_DS_Item_Income In {New t_DS_Item_Income(D1.IDValue), New t_DS_Item_Income(D2.IDValue)}
            Assert.True(D.f_DII_Logis_Accept)
            Assert.Equal(t_DS_Item_Income_Status.enDII_Status.待检验, D.DII_Status)
            Assert.Equal(ERP_RALDATEC.theRole.HR_ID, D.f_DII_Logis_Accept_By_Who)
        Next
        Assert.False(New t_DS_Item_Income(Gone.IDValue).f_DII_Logis_Accept)
    End Sub

    <Fact>
    Public Sub Registering_returned_rework_saves_a_record_waiting_at_the_receiving_point()
        Dim B As Bu = NewSession()
        Dim Item_ID As Long = DC.Insert("Item", "Item,Item_Name,Item_Unit", New Object() {NewName(), "零件", "个"}, "Item_ID")
        DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {Item_ID, "A"}, "IV_ID")
        Dim IV_B As Long = DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {Item_ID, "B"}, "IV_ID")
        Dim Lot As String = NewName()

        Using F As New frmItemIncoming(t_DS_Item_Income.Logis_Role.Logistics, t_DS_Item_Income_Case.enWSS_Case.RW_Rework)
            CType(Member(F, "txtItem"), TextBox).Text = Item_ID
            CType(Member(F, "txtLotNo"), TextBox).Text = Lot
            CType(Member(F, "txtQty"), TextBox).Text = "10"
            CType(Member(F, "txtPackageQty"), TextBox).Text = "4"
            Run(F, "btnOk_Click", Member(F, "btnOk"), EventArgs.Empty)
            Assert.Equal(DialogResult.OK, F.DialogResult)
        End Using

        Dim dt As DataTable = New t_DS_Item_Income().SmartQuery("*", t_DS_Item_Income.c_DII_LotNo, Lot)
        Assert.Equal(1, dt.Rows.Count)
        Dim D As New t_DS_Item_Income(dt.Rows(0))
        Assert.Equal(t_DS_Item_Income_Case.enWSS_Case.RW_Rework, D.WSS_Case)
        Assert.Equal(t_DS_Item_Income_Status.enDII_Status.waitIncomeN, D.DII_Status)
        Assert.Equal(B.ID, D.f_Bu_ID)
        Assert.Equal(CInt(IV_B), D.f_IV_ID)
        Assert.Equal("个", D.f_DII_Unit)
        Assert.Equal(3D, D.f_DII_SingleQty)
        Assert.Equal(ERP_RALDATEC.theRole.HR_ID, D.f_DII_Commited_By_Who)
        Assert.False(D.f_DII_Commited_BySupplier)
    End Sub

    ''' <summary>frmExe_IQC's list of supplier goods to inspect holds goods bought from outside (way 3), not goods made inside.</summary>
    <Fact>
    Public Sub The_supplier_inspection_list_holds_goods_bought_from_outside()
        Dim B As Bu = NewSession()
        Dim Bought As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.待检验, True, 0, CInt(t_DS_Item_Income_Case.enWSS_Case.外部物品进货到库))
        Dim Inner As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.待检验, True, 0, CInt(t_DS_Item_Income_Case.enWSS_Case.自制车间))

        Using F As New frmExe_IQC
            Run(F, "rbQueryDII_ToBeIQC_Click", F, EventArgs.Empty)
            Dim Shown As List(Of Long) = IDs_In(Member(F, "fgII"))
            Assert.Contains(Bought.IDValue, Shown)
            Assert.DoesNotContain(Inner.IDValue, Shown)
        End Using
    End Sub
End Class
