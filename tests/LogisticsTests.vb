Imports Logistics

''' <summary>
''' Logistics: the incoming-goods jobs of the dialogs the program's main window opens,
''' through the program's own forms, on a company, business unit, user and deliveries each
''' test makes in the stand-in database. The session (ERP_RALDATEC.SHB, theBu, theRole) is set the
''' way Module1.Main sets it.
''' </summary>
Public Class LogisticsTests

    ''' <summary>
    ''' Sets up a fresh company, business unit, person, department, role and login, then fills the
    ''' session globals from them. Every test calls this first, so each test works only on rows it
    ''' has just made, and later code reads the session through theBu and theRole. Group loads the
    ''' company's group as well, for forms that list or pick the group's companies.
    ''' </summary>
    Friend Shared Function NewSession(Optional ByVal Group As Boolean = False) As Bu
        DC.Ini(True)
        ' Names come from NewName, the same helper the tests use for lot numbers they later look
        ' up. This keeps one run's rows apart from rows left by earlier runs.
        Dim CID As Long = DC.Insert("Company", "Company_Chinese_Name,Company_English_Name,Company_Address,Company_Enabled",
                                    New Object() {NewName(), "Test", "本地", True}, "Company_ID")
        Dim BID As Long = DC.Insert("Bu", "Bu_Name,Company_ID,Enabled", New Object() {NewName(), CID, True}, "Bu_ID")
        Dim HR As Long = DC.Insert("HR", "HR_Name", New Object() {NewName()}, "HR_ID")
        Dim DID As Long = DC.Insert("Department", "Department_Name,Company_ID", New Object() {NewName(), CID}, "Department_ID")
        Dim RID As Long = DC.Insert("Role", "Role,Description,Department_ID,IsMaster", New Object() {"物流", "物流", DID, False}, "Role_ID")
        ' The login row links the person to the role and department and grants all three record
        ' rights.
        DC.Insert("Login", "HR_ID,Role_ID,Department_ID,Date_Limit,RecordInsert,RecordUpdate,RecordDelete,FileReadScope,FileModifyScope,FileDeleteScope",
                  New Object() {HR, RID, DID, 0, True, True, True, 0, 0, 0}, "Login_ID")
        ' The Company is built from the row read back by its ID. It therefore carries every column
        ' the table holds, not only the four inserted above.
        Dim C As New Company(New t_Company().SmartQuery("*", "Company_ID", CID).Rows(0))
        ERP_RALDATEC.SHB = C
        ' SHB must be set before this line, because the unit comes from that same company's GetBu.
        ' theRole uses both the role ID and the person ID, and the tests later compare against its
        ' HR_ID.
        ERP_RALDATEC.theBu = C.GetBu(CInt(BID))
        ERP_RALDATEC.theRole = New Role(RID, HR)
        ' Only the tests that open frmLogis_Main, frmReworkItem or frmLogis_Sheet pass True.
        If Group Then LoadGroup(CInt(CID))
        ' Returns the global itself, so the caller's Bu and the session's unit are one object
        ' until StockLabel replaces theBu.
        Return ERP_RALDATEC.theBu
    End Function

    ''' <summary>
    ''' Inserts one incoming-goods record of unit B at status St and returns it after Insert; tests
    ''' use its IDValue. DSIM_ID joins records into one manifest, and 0 puts the record in none. WSS
    ''' is the record's case and defaults to 1. Item and version are not set here; a test that needs
    ''' them writes them afterwards with DC.Update.
    ''' </summary>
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
        ' Acceptance date and time are filled only for accepted records; records not yet accepted
        ' leave both unset.
        If Accepted Then
            D.f_DII_Logis_Accept_Date = Today
            D.f_DII_Logis_Accept_Time = Now
        End If
        ' Written explicitly so the record starts as live; the scan test flips it to True after
        ' the insert.
        D.f_Deleted = False
        D.Insert()
        Return D
    End Function

    ''' <summary>
    ''' Returns the DII_ID of each row of the grid's DataTable, in row order. A grid whose source is
    ''' not a DataTable, for example one not yet bound, gives an empty list, so Contains fails
    ''' instead of throwing. Passing an object that is not a C1FlexGrid throws InvalidCastException,
    ''' and a DBNull DII_ID fails in CLng.
    ''' </summary>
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
        ' Next excludes its upper bound, so the manifest number falls between 100000000 and
        ' 899999999. This keeps it away from the 0 that other tests' records carry.
        Dim DSIM As Long = New Random().Next(100000000, 900000000)
        Dim D1 As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.waitIncomeN, False, DSIM)
        Dim D2 As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.waitIncomeN, False, DSIM)
        ' Gone belongs to the same manifest but is marked deleted after the insert, so it must
        ' stay unaccepted even though its siblings are accepted.
        Dim Gone As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.waitIncomeN, False, DSIM)
        Gone.f_Deleted = True
        Gone.Update()

        Using F As New frmScanManifest
            Dim Scan As TextBox = Member(F, "txtScan")
            ' The label is built from D2 alone. D1 being accepted therefore shows that the scan
            ' reaches the whole manifest, not just the labelled record.
            Scan.Text = RaldatecBarcode.Code_DII(D2)
            ' The carriage return stands for the Enter a scanner sends after the code.
            Run(F, "txtScan_KeyPress", Scan, New KeyPressEventArgs(ControlChars.Cr))
            Run(F, "btnAccept_Click", Member(F, "btnAccept"), EventArgs.Empty)
            Assert.Equal(DialogResult.OK, F.DialogResult)
        End Using

        ' Each record is reloaded by ID, so the checks read stored values rather than the objects
        ' the test built.
        For Each D As t_DS_Item_Income In {New t_DS_Item_Income(D1.IDValue), New t_DS_Item_Income(D2.IDValue)}
            Assert.True(D.f_DII_Logis_Accept)
            Assert.Equal(t_DS_Item_Income_Status.enDII_Status.待检验, D.DII_Status)
            ' The acceptor must be the person NewSession logged in.
            Assert.Equal(ERP_RALDATEC.theRole.HR_ID, D.f_DII_Logis_Accept_By_Who)
        Next
        Assert.False(New t_DS_Item_Income(Gone.IDValue).f_DII_Logis_Accept)
    End Sub

    <Fact>
    Public Sub Registering_returned_rework_saves_a_record_waiting_at_the_receiving_point()
        Dim B As Bu = NewSession()
        Dim Item_ID As Long = DC.Insert("Item", "Item,Item_Name,Item_Unit", New Object() {NewName(), "零件", "个"}, "Item_ID")
        DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {Item_ID, "A"}, "IV_ID")
        ' The item gets two versions, A and then B. The saved record is expected to point at B,
        ' the second one inserted.
        Dim IV_B As Long = DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {Item_ID, "B"}, "IV_ID")
        Dim Lot As String = NewName()

        Using F As New frmItemIncoming(t_DS_Item_Income.Logis_Role.Logistics, t_DS_Item_Income_Case.enWSS_Case.RW_Rework)
            ' The item is entered by its numeric ID, converted to text.
            CType(Member(F, "txtItem"), TextBox).Text = Item_ID
            CType(Member(F, "txtLotNo"), TextBox).Text = Lot
            CType(Member(F, "txtQty"), TextBox).Text = "10"
            ' With quantity 10 in 4 packages, the single quantity is expected to be stored as 3.
            CType(Member(F, "txtPackageQty"), TextBox).Text = "4"
            Run(F, "btnOk_Click", Member(F, "btnOk"), EventArgs.Empty)
            Assert.Equal(DialogResult.OK, F.DialogResult)
        End Using

        ' The lot came from NewName, so exactly one row should match it.
        Dim dt As DataTable = New t_DS_Item_Income().SmartQuery("*", t_DS_Item_Income.c_DII_LotNo, Lot)
        Assert.Equal(1, dt.Rows.Count)
        Dim D As New t_DS_Item_Income(dt.Rows(0))
        Assert.Equal(t_DS_Item_Income_Case.enWSS_Case.RW_Rework, D.WSS_Case)
        Assert.Equal(t_DS_Item_Income_Status.enDII_Status.waitIncomeN, D.DII_Status)
        Assert.Equal(B.ID, D.f_Bu_ID)
        ' The stored version is an Integer, so the Long key is narrowed before comparing.
        Assert.Equal(CInt(IV_B), D.f_IV_ID)
        Assert.Equal("个", D.f_DII_Unit)
        Assert.Equal(3D, D.f_DII_SingleQty)
        Assert.Equal(ERP_RALDATEC.theRole.HR_ID, D.f_DII_Commited_By_Who)
        ' Registered through the form by the logged-in person, the record is marked as committed
        ' by that person and not by a supplier.
        Assert.False(D.f_DII_Commited_BySupplier)
    End Sub

    ''' <summary>frmExe_IQC's list of supplier goods to inspect holds goods bought from outside (way 3), not goods made inside.</summary>
    <Fact>
    Public Sub The_supplier_inspection_list_holds_goods_bought_from_outside()
        Dim B As Bu = NewSession()
        ' The two records differ only in their case: one bought from outside, one made in an inner
        ' workshop.
        Dim Bought As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.待检验, True, 0, CInt(t_DS_Item_Income_Case.enWSS_Case.外部物品进货到库))
        Dim Inner As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.待检验, True, 0, CInt(t_DS_Item_Income_Case.enWSS_Case.自制车间))

        Using F As New frmExe_IQC
            ' The handler is run directly, with the form as sender.
            Run(F, "rbQueryDII_ToBeIQC_Click", F, EventArgs.Empty)
            Dim Shown As List(Of Long) = IDs_In(Member(F, "fgII"))
            Assert.Contains(Bought.IDValue, Shown)
            Assert.DoesNotContain(Inner.IDValue, Shown)
        End Using
    End Sub

    ''' <summary>frmLogisticsPublicQuery's 待返工 button lists the deliveries waiting for rework, not those waiting for review.</summary>
    <Fact>
    Public Sub The_public_query_rework_button_lists_the_deliveries_to_rework()
        Dim B As Bu = NewSession()
        Dim Rework As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.DII_Rework, True)
        ' A record waiting for review must not appear in the rework list.
        Dim Review As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.waitReview, True)

        Using F As New frmLogisticsPublicQuery
            Run(F, "rbNeedToRework_Click", F, EventArgs.Empty)
            Dim Shown As List(Of Long) = IDs_In(Member(F, "fg"))
            Assert.Contains(Rework.IDValue, Shown)
            Assert.DoesNotContain(Review.IDValue, Shown)
        End Using
    End Sub

    ''' <summary>Printing a delivery's label (frmPrintDII) hands one not yet accepted to inspection; an accepted one keeps its step.</summary>
    <Fact>
    Public Sub Printing_a_label_sends_only_a_delivery_not_yet_accepted_to_inspection()
        Dim B As Bu = NewSession()
        Dim Item_ID As Long = DC.Insert("Item", "Item,Item_Name,Item_Unit", New Object() {NewName(), "零件", "个"}, "Item_ID")
        Dim IV As Long = DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {Item_ID, "A"}, "IV_ID")
        Dim OnWay As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.waitIncomeN, False)
        Dim Stored As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.部分入库, True)
        For Each D As t_DS_Item_Income In {OnWay, Stored}
            ' NewDII sets no item, so both records get the new item and version before the label
            ' form loads them.
            DC.Update("DS_Item_Income", "Item_ID,IV_ID", New Object() {Item_ID, IV}, "DII_ID", D.IDValue)
            ' The form is only constructed and disposed, never shown. Constructing it is all the
            ' status checks below depend on.
            Using F As New frmPrintDII(New t_DS_Item_Income(D.IDValue))
            End Using
        Next
        Assert.Equal(t_DS_Item_Income_Status.enDII_Status.待检验, New t_DS_Item_Income(OnWay.IDValue).DII_Status)
        ' An already accepted record at 部分入库 keeps that status.
        Assert.Equal(t_DS_Item_Income_Status.enDII_Status.部分入库, New t_DS_Item_Income(Stored.IDValue).DII_Status)
    End Sub

    ''' <summary>The 外加工 tab deletes the record its registrar picks.</summary>
    <Fact>
    Public Sub The_outsourcing_tab_deletes_its_own_record()
        Dim B As Bu = NewSession()
        Dim Outer As t_DS_Item_Income = NewDII(B, t_DS_Item_Income_Status.enDII_Status.waitIncomeN, False, 0, CInt(t_DS_Item_Income_Case.enWSS_Case.Outer))
        ' The current person is made the record's registrar, which the delete on this tab is tied
        ' to.
        DC.Update("DS_Item_Income", "DII_Commited_By_Who", New Object() {ERP_RALDATEC.theRole.HR_ID}, "DII_ID", Outer.IDValue)
        Using F As New frmLogisIncomeManage(B, t_DS_Item_Income.Logis_Role.Logistics)
            CType(Member(F, "cbbItemIncome"), C1.Win.C1Ribbon.C1Ribbon).SelectedTab = Member(F, "rtOuterJob")
            Dim Shown As List(Of Long) = IDs_In(Member(F, "fgII_Outer"))
            ' Grid rows start below one fixed row, so data row n sits at grid row n+1. If the
            ' record were missing, IndexOf gives -1 and the selection lands on row 0.
            CType(Member(F, "fgII_Outer"), C1.Win.C1FlexGrid.C1FlexGrid).Row = Shown.IndexOf(Outer.IDValue) + 1
            ' Answering answers Yes to the boxes shown while the delete runs and returns them;
            ' exactly one is expected.
            Assert.Single(Answering(DialogResult.Yes, Sub() Run(F, "rbItemIncomeDelete_Outer_Click", F, EventArgs.Empty)))
        End Using
        Assert.True(New t_DS_Item_Income(Outer.IDValue).f_Deleted)
    End Sub

    ''' <summary>增加供应商 of the proxy service flags the supplier named, and the list shows it.</summary>
    <Fact>
    Public Sub A_supplier_added_to_the_proxy_service_is_listed()
        Dim B As Bu = NewSession()
        Dim Name As String = NewName()
        ' Hide is False so the supplier is one the form can find by name.
        Dim S As Long = DC.Insert("Supplier", "Name,BriefName,Hide", New Object() {Name, "代", False}, "Supplier_ID")
        Using F As New frmLogisIncomeManage(B, t_DS_Item_Income.Logis_Role.Logistics)
            Answering(DialogResult.OK, Sub() Run(F, "rbDeputySupplierNew_Click", F, EventArgs.Empty),
                      Sub(Box As Form)
                          ' The input box's first TextBox gets the supplier's full name before OK
                          ' closes it.
                          Box.Controls.OfType(Of TextBox).First.Text = Name
                          Box.DialogResult = DialogResult.OK
                      End Sub)
            Dim dt As DataTable = CType(Member(F, "fgDeputySupplier"), C1.Win.C1FlexGrid.C1FlexGrid).DataSource
            ' The grid's source is read as a DataTable, and exactly one of its rows must be the
            ' new supplier.
            Assert.Single(dt.Select("Supplier_ID=" & S))
        End Using
    End Sub

    ''' <summary>frmReworkItem shows the company the user's department serves, by name.</summary>
    <Fact>
    Public Sub The_rework_item_dialog_shows_the_company_the_department_serves()
        Dim B As Bu = NewSession(True)
        ' This links the role's department to the session's company, which is the company the
        ' combo should show.
        DC.Insert("Dep_Service_Company", "Department_ID,Company_ID", New Object() {ERP_RALDATEC.theRole.Department_ID, B.Company.ID}, "DSC_ID")
        Using F As New frmReworkItem
            Assert.Equal(B.Company.ChineseName, CType(Member(F, "cboCompany"), ComboBox).Text)
        End Using
    End Sub

    ''' <summary>部门领料's company picker (frmTouchSelectDepartment) has a tile for the group's last company too.</summary>
    <Fact>
    Public Sub The_department_picker_has_a_tile_for_the_last_company()
        NewSession()
        ' A second company is added and the group is loaded with it, so the group holds more than
        ' the session's own company.
        LoadGroup(AddCompany("公司", NewName()))
        ' Companys is indexed by its Count to take the last entry.
        Dim Last As Company = ERP_RALDATEC.SHBGroup.Companys(ERP_RALDATEC.SHBGroup.Companys.Count)
        Using F As New frmTouchSelectDepartment
            Dim G As C1.Win.C1Tile.Group = Member(F, "gpCompanys")
            ' Each tile's Tag is cast to Company; a tile tagged with anything else would throw
            ' here.
            Assert.Contains(Last.ID, G.Tiles.Cast(Of C1.Win.C1Tile.Tile).Select(Function(t) CType(t.Tag, Company).ID))
        End Using
    End Sub

    ''' <summary>Carrier tracking (frmLogis_Main) is not refused for a delivery whose carrier has tracking on.</summary>
    <Fact>
    Public Sub Tracking_a_delivery_of_a_carrier_with_tracking_is_not_refused()
        Dim B As Bu = NewSession(True)
        ' The carrier has tracking switched on and an empty tracking URL.
        Dim LC As Long = DC.Insert("LC", "LC_Name,EasyTracking,EasyTracking_Url", New Object() {NewName(), True, ""}, "LC_ID")
        Dim DID As Long = DC.Insert("Account_Delivery", "TrackNo,Delivery_Date,Company_ID,Bu_ID,Done,Part_Done,Mass,Abroad,LC_ID",
                                    New Object() {NewName(), Today, B.Company.ID, B.ID, False, False, True, False, LC}, "Delivery_ID")
        Using F As New frmLogis_Main
            Dim G As C1.Win.C1FlexGrid.C1FlexGrid = Member(F, "cfgDelivery")
            F.Bind_C1FlexGrid(G, CInt(B.Company.ID), DateOption.所有, "")
            ' The new company has only this delivery, so binding must leave the current row on it.
            Assert.Equal(DID, CLng(G(G.Row, "Delivery_ID")))
            ' No box may appear while tracking runs; Answering's returned list must be empty.
            Assert.Empty(Answering(DialogResult.OK, Sub() Run(F, "btnQueryStatus_Click", F, EventArgs.Empty)))
        End Using
    End Sub
    ''' <summary>部门领料 (frmTouchSheet_OutForDep): 确认出库 with nothing scanned issues nothing and does not close the window as done.</summary>
    <Fact>
    Public Sub Confirming_a_department_issue_with_nothing_scanned_does_not_close_it_as_done()
        NewSession()
        Using F As New frmTouchSheet_OutForDep
            ' Load_Iss runs first so the window is in its loaded state before 确认出库, with nothing
            ' scanned.
            Run(F, "Load_Iss")
            Run(F, "Tile_Exe_Click", F, EventArgs.Empty)
            Assert.NotEqual(DialogResult.OK, F.DialogResult)
        End Using
    End Sub

    ''' <summary>The item label window (frmPrintLabelWJ) counts and steps over the items it found, not the IDs it was given.</summary>
    <Fact>
    Public Sub The_item_label_window_steps_over_the_items_found()
        NewSession()
        Dim Item As Long = DC.Insert("Item", "Item,Item_Name,Item_Spec2,Item_Unit", New Object() {NewName(), "垫片", "M8", "个"}, "Item_ID")
        ' Two IDs are passed, but -1 matches no item, so only one item is found.
        Using F As New frmPrintLabelWJ(New List(Of Long) From {Item, -1})
            Run(F, "tsbLast_Click", F, EventArgs.Empty)
            ' After stepping to the last item the label reads 1/1, counting items found (1) rather
            ' than IDs given (2).
            Assert.Equal("1/1", Member(Of ToolStripLabel)(F, "lblIndex").Text)
        End Using
    End Sub

    ''' <summary>物流费用明细 (frmLogis_Sheet): OK with no fee line asks for one and saves nothing.</summary>
    <Fact>
    Public Sub The_fee_sheet_asks_for_a_fee_line_and_saves_nothing_without_one()
        Dim B As Bu = NewSession(True)
        ' The delivery starts with Fee 5, so any save would show up as a different stored fee.
        Dim DID As Long = DC.Insert("Account_Delivery", "TrackNo,Delivery_Date,Company_ID,Bu_ID,Done,Part_Done,Mass,Abroad,Fee",
                                    New Object() {NewName(), Today, B.Company.ID, B.ID, False, False, True, False, 5D}, "Delivery_ID")
        Using F As New frmLogis_Sheet(DID)
            ' The form is shown and messages pumped so its load code runs before its fields are
            ' used.
            F.Show()
            Application.DoEvents()
            Member(Of TextBox)(F, "txtFee").Text = "9"
            ' The fee box says 9, but with no detail line OK must stop at this single message.
            Assert.Equal({"请输入费用明细内容。"}, Answering(DialogResult.OK, Sub() Press(F, "btnOk")))
            Assert.NotEqual(DialogResult.OK, F.DialogResult)
        End Using
        ' The stored fee is still 5, not the 9 typed in.
        Assert.Equal(5D, CDec(PRow("Select Fee From Account_Delivery Where Delivery_ID=@p0", DID)("Fee")))
    End Sub

    ''' <summary>A plan of unit B on a line of its own, with a stored issue sheet not yet signed of two lines (two parts).</summary>
    Private Shared Function PlanWithSheet(ByVal B As Bu, ByRef Sheet As Long) As t_MPI_WC
        ' Builds the work center, the plan of quantity 5 for today, one unsigned issue sheet and
        ' two unsigned lines of 3 each, for two new parts with version A. The sheet's ID is
        ' returned through Sheet.
        Dim WC As New t_P_WC With {.f_WC_Name = NewName(), .f_Bu_ID = CInt(B.ID)}
        WC.Insert()
        Dim MW As New t_MPI_WC With {.f_Bu_ID = CInt(B.ID), .f_WC_ID = CInt(WC.IDValue), .f_MPI_Quantity = 5, .f_MPI_Date = Today}
        MW.Insert()
        ' These two are set after MW.Insert, so they fill only the plan object the forms are
        ' given.
        MW.objItem_ID = New t_Item
        MW.objPShift_ID = New t_PShift With {.f_Shift_Name = "白班"}
        Dim SH As New t_MPIWC_ISS_Sheet With {.f_Bu_ID = CInt(B.ID), .f_WC_ID = MW.f_WC_ID, .f_MPIWC_ID = MW.IDValue, .f_ISS_Moment = Now, .f_Accepted = False}
        SH.Insert()
        Sheet = SH.IDValue
        For Each Name As String In {"垫片", "螺栓"}
            Dim Item As Integer = CInt(DC.Insert("Item", "Item,Item_Name,Item_DrawNo,Item_Unit", New Object() {NewName(), Name, NewName(), "个"}, "Item_ID"))
            Dim IV As Integer = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {Item, "A"}, "IV_ID"))
            Dim I As New t_MPIWC_ISS With {.f_MIS_ID = Sheet, .f_Bu_ID = CInt(B.ID), .f_WC_ID = MW.f_WC_ID, .f_MPIWC_ID = MW.IDValue, .f_Item_ID = Item, .f_IV_ID = IV,
                                           .f_Qty = 3D, .f_Unit = "个", .f_ISS_Moment = Now, .f_Accepted = False}
            I.Insert()
        Next
        Return MW
    End Function

    ''' <summary>投料出库 (frmRealIssuanceV2): a plan opened through the plan picker queues its unsigned lines once.</summary>
    <Fact>
    Public Sub A_plan_opened_for_issue_queues_its_unsigned_lines_once()
        Dim B As Bu = NewSession()
        Dim Sheet As Long
        Dim MW As t_MPI_WC = PlanWithSheet(B, Sheet)
        Using F As New frmRealIssuanceV2
            Using D As New Dialogs
                D.On(Of frmSelectMPI_Touch)(Sub(S)
                                                 ' The picker is answered with the plan built above
                                                 ' and closed with OK.
                                                 S.theMPI = MW
                                                 S.DialogResult = DialogResult.OK
                                             End Sub)
                Run(F, "rbOpenWMPI_Click", F, EventArgs.Empty)
                Assert.Empty(D.Messages)
            End Using
            ' Exactly two queued lines means the sheet's two unsigned lines were each queued once.
            Assert.Equal(2, Member(Of List(Of DataRow))(F, "NewIssList").Count)
        End Using
    End Sub

    ''' <summary>Taking one line off an unsigned issue sheet (ucMPIWC_Iss) keeps the sheet for its other line.</summary>
    <Fact>
    Public Sub Taking_one_line_off_an_unsigned_issue_sheet_keeps_the_sheet_for_the_other()
        Dim B As Bu = NewSession()
        Dim Sheet As Long
        Dim MW As t_MPI_WC = PlanWithSheet(B, Sheet)
        Using U As New ucMPIWC_Iss With {.MW = MW}
            U.Ini()
            ' Rows.Fixed is the first data row, so the first of the two lines is the one taken
            ' off.
            U.theFG.Row = U.theFG.Rows.Fixed
            Assert.NotNull(U.Remove_Current_Row())
        End Using
        ' Both the sheet and one of its lines must still be stored after the removal.
        Assert.NotNull(PRow("Select MIS_ID From MPIWC_ISS_Sheet Where MIS_ID=@p0", Sheet))
        Assert.NotNull(PRow("Select MI_ID From MPIWC_ISS Where MIS_ID=@p0", Sheet))
    End Sub
    ''' <summary>
    ''' 10 of a lot of a new part in stock at a new place of unit B's storage book (the plain stock tables, the unit
    ''' reloaded with that book); returns the stock label of 4 of it, as frmPrintLotLabel prints it.
    ''' </summary>
    Private Shared Function StockLabel(ByVal B As Bu, ByRef Lot As Long) As String
        ' Points unit B's storage book at the Account_Storage_Part2 tables.
        DC.Insert("Account_Storage_Part2_Definition", "Bu_ID,Table_Storage_Inv,Table_Storage_Account", New Object() {B.ID, "Account_Storage_Part2_Inv", "Account_Storage_Part2_IO"}, "")
        ' The company and unit are reloaded from the database, so theBu sees the definition just
        ' inserted. From here on theBu is no longer the object NewSession returned.
        ERP_RALDATEC.RALDATEC = New Company(New t_Company().SmartQuery("*", "Company_ID", B.Company.ID).Rows(0))
        ERP_RALDATEC.theBu = ERP_RALDATEC.RALDATEC.GetBu(B.ID)
        Dim Item As Integer = CInt(DC.Insert("Item", "Item,Item_Name,Item_DrawNo,Item_Unit", New Object() {NewName(), "垫片", NewName(), "个"}, "Item_ID"))
        Dim IV As Integer = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {Item, "A"}, "IV_ID"))
        Dim Place As New t_Item_Storage With {.f_Ist_Name = "A区", .f_Ist_No = "A01", .f_Bu_ID = CInt(B.ID), .f_Ac_Type = 1}
        Place.Insert()
        ' The lot is created with status 良品.
        Lot = DC.Insert("Lot", "LotNo,LotDate,LotStatus_ID,IV_ID", New Object() {NewName(), Today, CInt(LotStatus.良品), IV}, "LotID")
        Dim S2 As t_Account_Storage_Part2_Definition = ERP_RALDATEC.theBu.Storage_Part2_Definition
        Dim IO As New t_Account_Storage_Part2_IO(S2.f_Table_Storage_Account)
        IO.Fill_All(Item, IV, 0, Lot, 10D, Place.IDValue, 0, 1, CInt(B.Company.ID), CInt(B.ID), 1)
        ' Adjust_Inv applies the IO line of 10 to stock at the new place.
        S2.Adjust_Inv(S2, IO)
        ' The label asks for 4 of the lot at the new place, less than the 10 in stock.
        Return RaldatecBarcode.Code_Old_Inv_VC(CInt(Place.IDValue), 0, IV, Lot, 4D)
    End Function

    ''' <summary>投料 by plan (ucMPIWC_Iss): a stock label scanned twice queues its lot once; the queued line may take the whole lot.</summary>
    <Fact>
    Public Sub A_stock_label_scanned_twice_for_a_plan_queues_its_lot_once()
        Dim B As Bu = NewSession()
        Dim Sheet As Long, Lot As Long
        Dim MW As t_MPI_WC = PlanWithSheet(B, Sheet)
        Dim Label As String = StockLabel(B, Lot)
        Using U As New ucMPIWC_Iss With {.MW = MW}
            U.Ini()
            For i As Integer = 1 To 2
                Member(Of TextBox)(U, "txtBox").Text = Label
                ' ChrW(13) is the Enter that ends one scan.
                Run(U, "txtScan_KeyPress", U, New KeyPressEventArgs(ChrW(13)))
            Next
            Dim Queued() As DataRow = U.dtISS.Select("LotID=" & Lot)
            Assert.Single(Queued)
            ' MaxInv is 10, the whole lot in stock, not the 4 the label names.
            Assert.Equal(10D, CDec(Queued(0)("MaxInv")))
        End Using
    End Sub

    ''' <summary>
    ''' 投料 by scanning (frmMPI_Issuance_Scan): a stock label scanned twice queues its lot once, and once that line is
    ''' signed the label takes the rest of the lot again.
    ''' </summary>
    <Fact>
    Public Sub A_stock_label_queues_once_while_pending_and_again_once_signed()
        Dim B As Bu = NewSession()
        Dim Sheet As Long, Lot As Long
        Dim MW As t_MPI_WC = PlanWithSheet(B, Sheet)
        Dim Label As String = StockLabel(B, Lot)
        Using F As New frmMPI_Issuance_Scan
            ' Append_New_MW adds a tab for the plan and returns it. The tab is then selected, and
            ' its change handler is run by hand so the window works on that plan.
            Dim Page As Control = Run(F, "Append_New_MW", MW)
            Member(Of C1.Win.C1Command.C1DockingTab)(F, "cdtMPIWC").SelectedTab = Page
            Run(F, "cdtMPIWC_SelectedTabChanged", F, EventArgs.Empty)
            Dim Scan = Sub()
                           ' Each character of the label and the final Enter go through the form's
                           ' own KeyPress, the way a scanner types them.
                           For Each c As Char In Label & ChrW(13)
                               Run(F, "frmMPI_Issuance_Scan_KeyPress", F, New KeyPressEventArgs(c))
                           Next
                       End Sub
            Scan()
            Scan()
            ' The tab's first control is the plan's ucMPIWC_Iss, whose table holds the queued
            ' lines.
            Dim G As DataTable = CType(Page.Controls(0), ucMPIWC_Iss).dtISS
            Assert.Single(G.Select("LotID=" & Lot))
            ' Once the queued line is marked 签收, it no longer blocks the same label, so a third
            ' scan adds a second line for the lot.
            G.Select("LotID=" & Lot)(0)("签收") = True
            Scan()
            Assert.Equal(2, G.Select("LotID=" & Lot).Length)
        End Using
    End Sub
End Class
