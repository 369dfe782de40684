Imports Cs = ERP.t_DS_Item_Income_Case.enWSS_Case
Imports St = ERP.t_DS_Item_Income_Status.enDII_Status
Imports LE = ERP.t_Bu_Part_Box_Definition.Label_Err
Imports Inc = ERP.t_DS_Item_Income

''' <summary>
''' Incoming goods: lots, deliveries, inspection, put-away, holds, moves, adjustments and
''' issues, through the Logistics forms where they build and otherwise through the ERP classes as the
''' forms call them, on a unit, item, places and boxes each test makes in the stand-in database.
''' </summary>
Public Class IncomingGoodsTests

    ''' <summary>
    ''' One shared generator gives each test's unit and person IDs, drawn from wide ranges (units
    ''' from 1,000,000 up to just under 2,000,000,000).
    ''' </summary>
    Private Shared ReadOnly Rnd As New Random()

    ''' <summary>
    ''' The state one test builds and passes around: unit ID, part item and version, the parts book
    ''' table name, the box and part-2 stock definitions, place A with its sub-place A1, and place
    ''' B.
    ''' </summary>
    Private Class Unit
        Public Bu As Integer, Item As Integer, IV As Integer, Ledger As String
        Public Def As t_Bu_Part_Box_Definition
        Public S2 As t_Account_Storage_Part2_Definition
        Public A As t_Item_Storage, A1 As t_Item_Storage_Sub, B As t_Item_Storage
    End Class

    ''' <summary>
    ''' Sets up a unit: a random person as role, definition rows naming the plain stock tables, a
    ''' part item with version "A", places A, A1 and B, and, unless WithBook is False, a parts book.
    ''' A Bu above 0 is used as the unit ID; otherwise a random one is drawn.
    ''' </summary>
    Private Shared Function NewUnit(Optional ByVal WithBook As Boolean = True, Optional ByVal Bu As Integer = 0) As Unit
        DC.Ini(True)
        Dim U As New Unit With {.Bu = If(Bu > 0, Bu, Rnd.Next(1000000, 2000000000))}
        ' The role is replaced for each unit. The "who" fields later asserted, such as
        ' Deleted_By_Who, are compared with this random HR_ID.
        ERP_RALDATEC.theRole = New Role With {.HR_ID = Rnd.Next(100000, 900000), .HR_Name = "测试" & U.Bu}
        ' The unit's definitions name the plain stock tables (columns and tables share their names).
        Dim Boxes As String = "Bu_Part_Box_Basic,Bu_Part_Box_Middle,Bu_Part_Box_Top,Bu_Part_Box_Basic_IO,Bu_Part_Box_Middle_IO,Bu_Part_Box_Top_IO"
        ' The column list and the values come from the same string: Bu_ID, then each box table
        ' named as the value of the column with its own name.
        DC.Insert("Bu_Part_Box_Definition", "Bu_ID," & Boxes, New Object() {U.Bu}.Concat(Boxes.Split(","c)).ToArray, "")
        DC.Insert("Account_Storage_Part2_Definition", "Bu_ID,Table_Storage_Inv,Table_Storage_Account", New Object() {U.Bu, "Account_Storage_Part2_Inv", "Account_Storage_Part2_IO"}, "")
        U.Def = New t_Bu_Part_Box_Definition(CLng(U.Bu))
        U.S2 = New t_Account_Storage_Part2_Definition(CLng(U.Bu))
        U.Item = CInt(DC.Insert("Item", "Item,Item_Name,Item_Spec2,Item_DrawNo,Item_Unit", New Object() {"P" & U.Bu, "垫片", "M8", "D" & U.Bu, "个"}, "Item_ID"))
        U.IV = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {U.Item, "A"}, "IV_ID"))
        ' A and B are both Ac_Type 1 places, and A1 is a sub-place of A. The pick list later shows
        ' them as "A01 A区.1层".
        U.A = New t_Item_Storage With {.f_Ist_Name = "A区", .f_Ist_No = "A01", .f_Bu_ID = U.Bu, .f_Ac_Type = 1}
        U.A.Insert()
        U.A1 = New t_Item_Storage_Sub With {.f_Ist_Name = "1层", .f_Ist_ID = CInt(U.A.IDValue), .f_Bu_ID = U.Bu}
        U.A1.Insert()
        U.B = New t_Item_Storage With {.f_Ist_Name = "B区", .f_Ist_No = "B01", .f_Bu_ID = U.Bu, .f_Ac_Type = 1}
        U.B.Insert()
        If WithBook Then AddBook(U)
        Return U
    End Function

    ''' <summary>
    ''' The ledger table is created from the book's create script under the name
    ''' Ac_Part_T&lt;Bu&gt;, and registered as the unit's active parts book. Without it put-away
    ''' books nothing, as the put-away test shows before calling this.
    ''' </summary>
    Private Shared Sub AddBook(ByVal U As Unit)
        U.Ledger = "Ac_Part_T" & U.Bu
        DC.ExecuteNonQuery(Ac_Book.Ac_Part_Wujin_Create_Table().Replace("#TableName", U.Ledger))
        DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Active", New Object() {U.Bu, 1, "零部件", CInt(Ac_Book_Type.零部件帐), U.Ledger, True}, "Ac_Book_ID")
    End Sub

    ''' <summary>
    ''' Makes a lot with one package per quantity, each of count 1. Total and count are the sum and
    ''' the number of the quantities, so the lot always adds up. Package IDs come back in label
    ''' order (No).
    ''' </summary>
    Private Shared Function NewLot(ByVal U As Unit, ByVal Way As Cs, ByVal WC As t_P_WC, ByVal ParamArray Qtys() As Decimal) As List(Of Long)
        Dim P As New List(Of Tuple(Of Integer, Decimal))
        For Each q In Qtys
            P.Add(New Tuple(Of Integer, Decimal)(1, q))
        Next
        Dim O As Op = t_Supplier_Manu_Lot.op_Insert_Supplier_Manu_Lot(Way, U.Item, U.IV, "M" & U.Bu, Today, t_Item_Box_Style.enBox_Style.标准箱, 0, 0, 0, 0, "箱",
                                                                     Qtys.Sum(), Qtys.Length, P, "", WC)
        Assert.NotNull(O)
        ' The lot's ID is read from the result of the operation and used to find its packages.
        Return DC.Column_To_ListOfLong(DC.GetTable("Select SMLI_ID From Supplier_Manu_Lot_Item Where SML_ID=" & CLng(O.OP_Result) & " Order By No", True), "SMLI_ID")
    End Function

    Private Class Delivery
        Public DII As Long, Top As t_Supplier_Manu_Top_Box, Pk As List(Of Long)
        ''' <summary>
        ''' Returns the first delivery line, by DIII_ID, whose column equals ID. A package ID picks
        ''' a loose package's line, while SMLI_ID 0 picks the box line, as the put-away test uses it
        ''' for the pallet.
        ''' </summary>
        Public Function Line(ByVal Col As String, ByVal ID As Long) As t_DS_Item_Income_Item
            Return New t_DS_Item_Income_Item(DC.GetRow("Select * From DS_Item_Income_Item Where DII_ID=" & DII & " And " & Col & "=" & ID & " Order By DIII_ID"))
        End Function
    End Class

    ''' <summary>
    ''' Makes a supplier lot from Qtys. If InPallet is above 0, the first InPallet packages are put
    ''' on one pallet whose quantity is their sum. Then the delivery is registered with the packages
    ''' and that pallet. For example, InPallet 2 with 10, 20 and 5 gives a 30 pallet and a loose
    ''' package of 5.
    ''' </summary>
    Private Shared Function NewDelivery(ByVal U As Unit, ByVal InPallet As Integer, ByVal ParamArray Qtys() As Decimal) As Delivery
        Dim D As New Delivery With {.Pk = NewLot(U, Cs.Supplier, Nothing, Qtys)}
        Dim Tops As New List(Of Long)
        If InPallet > 0 Then
            D.Top = New t_Supplier_Manu_Top_Box With {.f_Item_ID = U.Item, .f_IV_ID = U.IV, .f_No = 1, .f_Box_Name = "托盘", .f_IQty = Qtys.Take(InPallet).Sum()}
            D.Top.Insert()
            For i = 0 To InPallet - 1
                ' Each of the first InPallet packages is tied to the pallet through SMT_ID.
                DC.Update("Supplier_Manu_Lot_Item", "SMT_ID", New Object() {D.Top.IDValue}, "SMLI_ID", D.Pk(i))
            Next
            Tops.Add(D.Top.IDValue)
        End If
        D.DII = Inc.op_Insert_Supplier_Income_Box(1, U.Bu, 0, U.Item, U.IV, Today, "L" & U.Bu, "M" & U.Bu, "箱", "个", Qtys.Length, Qtys.Sum(),
                                                              D.Pk, New List(Of Long), Tops, "", Cs.Supplier, "供方" & U.Bu,
                                                              Nothing, Nothing, Nothing, Nothing)
        Assert.True(D.DII > 0)
        ' The pallet is loaded again by ID after the delivery is stored, so later box lookups use
        ' its row as it now stands.
        If D.Top IsNot Nothing Then D.Top = New t_Supplier_Manu_Top_Box(D.Top.IDValue)
        Return D
    End Function

    ''' <summary>
    ''' Puts every package on one pallet and puts that pallet line away in A, 1层, with no run.
    ''' Stocked(U, 10D, 20D) leaves a 30 pallet in stock.
    ''' </summary>
    Private Shared Function Stocked(ByVal U As Unit, ByVal ParamArray Qtys() As Decimal) As Delivery
        Dim D = NewDelivery(U, Qtys.Length, Qtys)
        Assert.NotNull(Inc.op_Logis_Send_To_Warehouse(Nothing, D.Line("SMLI_ID", 0), CInt(U.A.IDValue), CInt(U.A1.IDValue)))
        Return D
    End Function

    ''' <summary>
    ''' Loads the package afresh on each call, so an assertion sees its current row, not an older
    ''' object.
    ''' </summary>
    Private Shared Function Pkg(ByVal ID As Long) As t_Supplier_Manu_Lot_Item
        Return New t_Supplier_Manu_Lot_Item(ID)
    End Function

    ''' <summary>
    ''' The part-2 stock of U's current version at a place, sub-place (0 for none) and lot.
    ''' </summary>
    Private Shared Function Stock(ByVal U As Unit, ByVal Ist As Long, ByVal SubIst As Long, ByVal LotID As Long) As Decimal
        Dim P As New t_Account_Storage_Part2_Inv With {.f_IST_ID = CInt(Ist), .f_Sub_IST_ID = CInt(SubIst), .f_IV_ID = U.IV, .f_LotID = LotID}
        Return t_Account_Storage_Part2_Inv.Get_Ist_Lot_Inv(U.S2, P)
    End Function

    ''' <summary>
    ''' Sql is everything after From, conditions included.
    ''' </summary>
    Private Shared Function Count(ByVal Sql As String) As Integer
        Return CInt(DC.GetRow("Select Count(*) As N From " & Sql)("N"))
    End Function

    ''' <summary>
    ''' Builds a Bu from a one-row table holding the unit ID and the name "车间" &amp; ID, with every
    ''' loaded stock and box definition. The company is Nothing unless given.
    ''' </summary>
    Private Shared Function BuOf(ByVal U As Unit, Optional ByVal C As Company = Nothing) As Bu
        Dim dt As New DataTable
        dt.Columns.Add("Bu_ID", GetType(Integer))
        dt.Columns.Add("Bu_Name", GetType(String))
        dt.Rows.Add(U.Bu, "车间" & U.Bu)
        Return New Bu(C, dt.Rows(0), t_Account_Storage_Part_Definition.LoadAll(), t_Account_Storage_Part2_Definition.LoadAll(), t_Bu_Part_Box_Definition.LoadAll())
    End Function

    ''' <summary>
    ''' NonPublic is needed because the forms' controls and handlers are not public.
    ''' </summary>
    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic

    ''' <summary>
    ''' Reads a form member by name as a property. In VB, controls declared WithEvents are
    ''' properties, which is why this uses GetProperty and not GetField. The result is Object, so
    ''' callers use it late-bound.
    ''' </summary>
    Private Shared Function Ctl(ByVal F As Object, ByVal Name As String) As Object
        Return F.GetType().GetProperty(Name, Flags).GetValue(F)
    End Function

    ''' <summary>
    ''' Calls a handler by name with the form as sender and EventArgs.Empty unless E is given; the
    ''' control's own event is not raised.
    ''' </summary>
    Private Shared Sub Raise(ByVal F As Object, ByVal Name As String, Optional ByVal E As EventArgs = Nothing)
        F.GetType().GetMethod(Name, Flags).Invoke(F, New Object() {F, If(E, EventArgs.Empty)})
    End Sub

    ''' <summary>
    ''' Sends each character, then a carriage return, through the KeyPress handler, the way a
    ''' scanner types a label and ends with Enter.
    ''' </summary>
    Private Shared Sub Scan(ByVal F As Object, ByVal Name As String, ByVal Text As String)
        For Each c As Char In Text & ChrW(13)
            Raise(F, Name, New Windows.Forms.KeyPressEventArgs(c))
        Next
    End Sub

#Region "New lots and deliveries (frmInFromWc_PrintLabel)"

    <Fact>
    Public Sub a_line_return_lot_gets_numbered_labelled_packages_and_a_delivery_waiting_for_stock()
        Dim U = NewUnit()
        ' The work centre the lot returns from; its name becomes the delivery's supplier name.
        Dim WC As New t_P_WC With {.f_WC_Name = "线" & U.Bu, .f_Bu_ID = U.Bu}
        WC.Insert()
        ' A line-return lot of three packages: 5, 5 and 3.
        Dim Pk = NewLot(U, Cs.生产线退回, WC, 5D, 5D, 3D)

        Assert.Equal(New Decimal() {5D, 5D, 3D}, Pk.Select(Function(x) Pkg(x).f_IQty).ToArray)
        ' Each package's label names it again.
        Assert.Equal(Pk(2), RaldatecBarcode.DeCode_Supplier_Manu_Lot_Package(Pkg(Pk(2)).f_Code).f_SMLI_ID)

        ' The delivery lists all three packages, 13 in all, with case 生产线退回 and the work centre
        ' WC.
        Dim DII As Long = Inc.op_Insert_Supplier_Income_Box(1, U.Bu, 0, U.Item, U.IV, Today, "L" & U.Bu, "M" & U.Bu, "箱", "个", 3, 13D, Pk,
                                                                         New List(Of Long), New List(Of Long), "退回", Cs.生产线退回,
                                                                         Nothing, Nothing, Nothing, WC, Nothing)
        Dim D As New t_DS_Item_Income(DII)
        Assert.Equal(St.待入库, D.DII_Status)
        Assert.Equal("线" & U.Bu, D.f_Supplier_Name)
        ' Each of the three packages appears as a return box of this delivery.
        Assert.Equal(3, Inc.dtGetProcessingDII_ToWarehouse_Return_Boxes.Select("DII_ID=" & DII).Length)
        Assert.Equal(DII, Pkg(Pk(0)).f_DII_ID)
    End Sub

    <Fact>
    Public Sub A_lot_or_delivery_that_does_not_add_up_stores_nothing()
        Dim U = NewUnit()
        ' Packages 2 x 5 + 3 = 13, not 14: refused.
        Dim P As New List(Of Tuple(Of Integer, Decimal)) From {New Tuple(Of Integer, Decimal)(2, 5D), New Tuple(Of Integer, Decimal)(1, 3D)}
        Assert.Null(t_Supplier_Manu_Lot.op_Insert_Supplier_Manu_Lot(Cs.Supplier, U.Item, U.IV, "X" & U.Bu, Today,
                                                                    t_Item_Box_Style.enBox_Style.标准箱, 0, 0, 0, 0, "箱", 14D, 3, P, "", Nothing))
        Assert.Equal(0, Count("Supplier_Manu_Lot Where ManuLot='X" & U.Bu & "'"))

        ' A delivery naming a package that does not exist is not stored, nor are its other packages tied to it.
        Dim Pk = NewLot(U, Cs.Supplier, Nothing, 4D)
        ' The second ID is offset by 100000000, so no package with that ID exists.
        Dim Bad As New List(Of Long) From {Pk(0), Pk(0) + 100000000}
        Assert.Equal(0L, Inc.op_Insert_Supplier_Income_Box(1, U.Bu, 0, U.Item, U.IV, Today, "BAD" & U.Bu, "", "箱", "个", 2, 8D, Bad,
                                                                         Nothing, Nothing, "", Cs.Supplier, Nothing, Nothing, Nothing, Nothing, Nothing))
        Assert.Equal(0, Count("DS_Item_Income Where DII_LotNo='BAD" & U.Bu & "'"))
        ' The valid package in the refused list keeps DII_ID 0.
        Assert.Equal(0L, Pkg(Pk(0)).f_DII_ID)

        ' A supplier's delivery waits for the receiving point and is named after the supplier.
        Dim S As Long = DC.Insert("Supplier", "Name,BriefName,DeputyService,Hide", New Object() {"供方" & U.Bu, "供", 0, False}, "Supplier_ID")
        ' One package of 4, for a supplier that exists, with a total of 4D.
        Dim Ok As Long = Inc.op_Insert_Supplier_Income_Box(1, U.Bu, CInt(S), U.Item, U.IV, Today, "OK" & U.Bu, "", "箱", "个", 1, 4D, Pk,
                                                                        Nothing, Nothing, "", Cs.Supplier, Nothing, Nothing, Nothing, Nothing, Nothing)
        Dim D As New t_DS_Item_Income(Ok)
        Assert.Equal(St.waitIncomeN, D.DII_Status)
        Assert.Equal("供方" & U.Bu, D.f_Supplier_Name)
        ' The package count is the one passed, 1.
        Assert.Equal(1D, D.f_DII_Package_Qty)
    End Sub
#End Region

#Region "Delivery lists and steps"

    ''' <summary>
    ''' Makes a supplier delivery of 30 that is on the way. Its manifest has a carrier, 48 hours
    ''' needed and a send time Days ago, and the delivery is dated Days ago, committed by the
    ''' supplier and waiting for the receiving point.
    ''' </summary>
    Private Shared Function Sent(ByVal U As Unit, ByVal Days As Integer) As t_DS_Item_Income
        Dim M As New t_DS_Item_Income_Manifest With {.f_DSIM_No = "SN" & U.Bu, .f_Logis_Company = "快运" & U.Bu, .f_Logis_Hours = 48, .f_Logis_Send_Time = Now.AddDays(-Days)}
        M.Insert()
        Dim D As New t_DS_Item_Income With {.f_Bu_ID = U.Bu, .f_Company_ID = 1, .f_Supplier_Name = "供方" & U.Bu, .f_Item_ID = U.Item, .f_IV_ID = U.IV,
                                            .f_DII_Qty = 30, .f_DII_Date = Today.AddDays(-Days), .f_DII_LotNo = "L" & U.Bu, .f_DSIM_ID = M.IDValue,
                                            .f_DII_Commited_BySupplier = True}
        D.WSS_Case = Cs.Supplier
        D.DII_Status = St.waitIncomeN
        D.Insert()
        Return D
    End Function

    <Fact>
    Public Sub deliveries_on_the_way_are_listed_with_their_carrier_and_leave_the_list_once_handed_to_inspection()
        Dim U = NewUnit()
        ' One day and 70 days on the way; 70 exceeds the 60-day limit used below, and 1 does not.
        Dim Fresh = Sent(U, 1), Old = Sent(U, 70)

        Dim R = Inc.dtGetProcessingDII_SupplierOnWay.Select("DII_ID=" & Fresh.IDValue)
        Assert.Single(R)
        Assert.Equal("快运" & U.Bu, CStr(R(0)("物流公司")))
        Assert.Equal(48, CInt(R(0)("需用时")))
        ' frmExe_Logistics warns of what is more than 60 days on the way.
        Dim Late = DC.Column_To_ListOfLong(Inc.dtGetProcessingDII_SupplierOnWay_Expire(60), "DII_ID")
        Assert.Contains(Old.IDValue, Late)
        Assert.DoesNotContain(Fresh.IDValue, Late)

        ' 报检 (frmExe_Logistics): the selected deliveries go to inspection.
        Inc.op_Commit_To_Change_Next_ToDo(New List(Of Long) From {Fresh.IDValue}, St.待检验)
        Assert.Equal(1, Inc.dtGetProcessingDII_IQC(Fresh.IDValue).Rows.Count)
        Assert.Empty(Inc.dtGetProcessingDII_SupplierOnWay.Select("DII_ID=" & Fresh.IDValue))
        Assert.Equal(0, Inc.dtGetProcessingDII_IQC(Old.IDValue).Rows.Count)

        ' A delivery label names its delivery; other text names none.
        Assert.Equal(Fresh.IDValue, Inc.Get_DII_From_Barcode(RaldatecBarcode.Code_DII_Package_V1(Fresh, 2)))
        Assert.Equal(0L, Inc.Get_DII_From_Barcode("垫片"))
    End Sub

    <Fact>
    Public Sub a_filter_needs_every_word_and_a_number_also_finds_the_delivery_by_its_ID()
        Dim U = NewUnit()
        Dim D = Sent(U, 1)
        ' Returns the DII_IDs that the filter text finds.
        Dim Ids = Function(F As String) DC.Column_To_ListOfLong(Inc.dtGetProcessingDII_Supplier(F), "DII_ID")
        ' Both words must match: the item name 垫片 and the item code P<Bu>.
        Assert.Contains(D.IDValue, Ids("垫片 P" & U.Bu))
        ' One word that matches nothing is enough to leave the delivery out.
        Assert.DoesNotContain(D.IDValue, Ids("垫片 无此词"))
        ' The delivery's ID written as text finds it too.
        Assert.Contains(D.IDValue, Ids(CStr(D.IDValue)))
        ' By role and period (frmLogisIncomeManage / frmExe_Logistics): the receiving point sees it within the last week.
        Dim ByRole = Inc.dtLoadProcessingDII_ArriveDate(New List(Of Cs) From {Cs.Supplier}, Inc.Logis_Role.Logistics, DateOption.近一周, "P" & U.Bu)
        Assert.Contains(D.IDValue, DC.Column_To_ListOfLong(ByRole, "DII_ID"))
    End Sub

    <Fact>
    Public Sub deleting_a_logistics_registered_delivery_marks_it_deleted_by_the_user_and_drops_its_boxes()
        Dim U = NewUnit()
        Dim D = NewDelivery(U, 0, 4D, 6D)
        Dim X As New t_DS_Item_Income(D.DII)
        ' The delivery was registered by logistics with two loose packages, 4 and 6, and no
        ' pallet.
        X.op_DSII_Insert_Logis_Initiate_Delete()

        Dim Y As New t_DS_Item_Income(D.DII)
        ' The row is kept, marked deleted, by the signed-in person. Its lines are removed, and it
        ' leaves the processing list, but dtGetDII still returns it.
        Assert.True(Y.f_Deleted)
        Assert.Equal(ERP_RALDATEC.theRole.HR_ID, Y.f_Deleted_By_Who)
        Assert.Equal(0, Count("DS_Item_Income_Item Where DII_ID=" & D.DII))
        Assert.Equal(0, Inc.dtGetProcessingDII(D.DII).Rows.Count)
        Assert.Equal(1, Inc.dtGetDII(D.DII).Rows.Count)
    End Sub
#End Region

#Region "Inspection and NG review"

    ''' <summary>
    ''' A supplier delivery that is one day on the way and handed to inspection, loaded afresh with
    ''' its new status.
    ''' </summary>
    Private Shared Function ToInspect(ByVal U As Unit) As t_DS_Item_Income
        Dim D = Sent(U, 1)
        Inc.op_Commit_To_Change_Next_ToDo(New List(Of Long) From {D.IDValue}, St.待检验)
        Return New t_DS_Item_Income(D.IDValue)
    End Function

    ''' <summary>
    ''' Fills the inspection form with a sample of 5 and a pass or fail choice, then confirms it
    ''' through its OK handler.
    ''' </summary>
    Private Shared Sub Inspect(ByVal D As t_DS_Item_Income, ByVal Pass As Boolean)
        Using F As New Logistics.frmII_IQC(D)
            Ctl(F, "txtSampleQty").Text = "5"
            Ctl(F, If(Pass, "rbPass", "rbFail")).Checked = True
            Raise(F, "btnOk_Click")
            Assert.Equal(Windows.Forms.DialogResult.OK, F.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub an_inspection_and_the_NG_review_are_recorded_with_who_did_them()
        Dim U = NewUnit()
        Dim Good = ToInspect(U), Bad = ToInspect(U)
        Inspect(Good, True)
        Inspect(Bad, False)
        ' Both leave the inspection list (frmExe_IQC); the failed one waits for the NG review (frmExe_Audit_NG), the good one for put-away (frmToWarehouse).
        Assert.Equal(0, Inc.dtGetProcessingDII_IQC(Good.IDValue).Rows.Count + Inc.dtGetProcessingDII_IQC(Bad.IDValue).Rows.Count)
        Assert.Contains(Bad.IDValue, DC.Column_To_ListOfLong(Inc.dtLoadProcessingDII_State(St.enReview_Need, DateOption.enAll, "P" & U.Bu), "DII_ID"))
        Assert.Contains(Good.IDValue, DC.Column_To_ListOfLong(Inc.dtGetProcessingDII_ToWarehouse_Income, "DII_ID"))
        Dim G As New t_DS_Item_Income(Good.IDValue), B As New t_DS_Item_Income(Bad.IDValue)
        Assert.True(G.f_Income_Check_Report_Commited)
        Assert.Equal(ERP_RALDATEC.theRole.HR_ID, G.f_Income_Check_Report_Commited_By_Who)
        ' The pass records the standard degree and a good result; the fail records
        ' Unacceptable_NG_Outside_Order and asks for an NG review.
        Assert.Equal(CInt(enuDegree.Standard), G.f_DIS_ID)
        Assert.True(G.f_Income_Check_Result_Good)
        Assert.Equal(CInt(enuDegree.Unacceptable_NG_Outside_Order), B.f_DIS_ID)
        Assert.True(B.f_Tech_NGReview_Need)

        ' 不合格评审: rework.
        Using F As New Logistics.frmII_NG_Review(B)
            Ctl(F, "rbRework").Checked = True
            Raise(F, "btnOk_Click")
            Assert.Equal(Windows.Forms.DialogResult.OK, F.DialogResult)
        End Using
        Dim R As New t_DS_Item_Income(Bad.IDValue)
        Assert.True(R.f_Tech_NGReview_Done)
        Assert.Equal(ERP_RALDATEC.theRole.HR_ID, R.f_Tech_NGReview_Done_By_Who)
        ' The rework choice stores these values for the degree and the handle way, and it is
        ' recorded as done by the signed-in person.
        Assert.Equal(4, R.f_DIS_ID)
        Assert.True(R.f_DII_Rework_Require)
        Assert.Equal(2, R.f_Tech_NGReview_NG_Handle_Way)
    End Sub

    ''' <summary>
    ''' An inspection reopened in frmII_IQC shows the inspector, inspection time and remark it was saved
    ''' with, and OK again keeps them.
    ''' </summary>
    <Fact>
    Public Sub a_reopened_inspection_shows_and_keeps_its_inspector_time_and_remark()
        Dim U = NewUnit()
        Dim D = ToInspect(U)
        Dim Man As String = "检验员" & U.Bu
        ' A fixed time two days ago, so a save that stamped the current time would not match.
        Dim Done As Date = Today.AddDays(-2).AddHours(8)
        Using F As New Logistics.frmII_IQC(D)
            Ctl(F, "txtSampleQty").Text = "5"
            Ctl(F, "txtCheckMan").Text = Man
            Ctl(F, "txtRemark").Text = "外观良好"
            Ctl(F, "dtpCheckDoneTime").Value = Done
            Ctl(F, "rbPass").Checked = True
            Raise(F, "btnOk_Click")
        End Using
        ' The form is reopened on a delivery loaded again from the database, not on the object
        ' filled above.
        Using F As New Logistics.frmII_IQC(New t_DS_Item_Income(D.IDValue))
            Assert.Equal(Man, Ctl(F, "txtCheckMan").Text)
            Assert.Equal(Done, Ctl(F, "dtpCheckDoneTime").Value)
            Assert.Equal("外观良好", Ctl(F, "txtRemark").Text)
            Ctl(F, "txtSampleQty").Text = "5"
            Raise(F, "btnOk_Click")
            Assert.Equal(Windows.Forms.DialogResult.OK, F.DialogResult)
        End Using
        Dim Again As New t_DS_Item_Income(D.IDValue)
        Assert.Equal(Man, Again.f_Income_Check_Man_HR_Name)
        ' The saved inspector, time and remark survive the second OK.
        Assert.Equal(Done, Again.f_Income_Check_Report_Done_Time)
        Assert.Equal("外观良好", Again.f_Income_Check_Report_Commited_Remark)
    End Sub

    ''' <summary>
    ''' A hand-over to the warehouse reopened in frmII_SendToWarehouse shows the accept time it was
    ''' saved with, not when it was confirmed, and OK again keeps it.
    ''' </summary>
    <Fact>
    Public Sub A_reopened_hand_over_to_the_warehouse_shows_and_keeps_its_accept_time()
        Dim U = NewUnit()
        Dim D = ToInspect(U)
        Dim Man As String = "仓管" & U.Bu
        NewHR(Man)
        ' A fixed time two days ago, so the check can tell it apart from the moment of confirming.
        Dim Accepted As Date = Today.AddDays(-2).AddHours(8)
        ' The first pass types the man and the time and saves. The second pass, with Nothing, only
        ' reopens, checks the shown time and saves again. After each pass the stored time must
        ' still equal Accepted.
        For Each At As Date? In New Date?() {Accepted, Nothing}
            Using F As New Logistics.frmII_SendToWarehouse(New t_DS_Item_Income(D.IDValue))
                If At.HasValue Then
                    Ctl(F, "txtWarehosueAcceptMan").Text = Man
                    Ctl(F, "dtpAcceptTime").Value = At.Value
                Else
                    Assert.Equal(Accepted, Ctl(F, "dtpAcceptTime").Value)
                End If
                Assert.Empty(Answering(Windows.Forms.DialogResult.OK, Sub() Raise(F, "btnOk_Click")))
                Assert.Equal(Windows.Forms.DialogResult.OK, F.DialogResult)
            End Using
            Assert.Equal(Accepted, New t_DS_Item_Income(D.IDValue).f_Logis_Warehouse_Accept_Time)
        Next
    End Sub

#End Region

#Region "Sorting blacklist"

    <Fact>
    Public Sub an_item_enters_the_rework_list_once_and_leaves_it_when_removed()
        Dim U = NewUnit()
        ' The first insert returns the new entry; a second one for the same unit and item returns
        ' Nothing.
        Dim R = t_Item_Rework.Item_Rework_Insert(1, U.Bu, U.Item)
        Assert.NotNull(R)
        Assert.Null(t_Item_Rework.Item_Rework_Insert(1, U.Bu, U.Item))
        Assert.Single(t_Item_Rework.Query_Item_Rework.Select("RI_ID=" & R.IDValue))
        R.Delete()
        ' After Delete the query no longer lists it.
        Assert.Empty(t_Item_Rework.Query_Item_Rework.Select("RI_ID=" & R.IDValue))
    End Sub
#End Region

#Region "Put-away (frmToWarehouse)"

    <Fact>
    Public Sub a_run_puts_a_pallet_then_a_loose_package_into_stock_under_one_lot()
        ' The book is left out at first, to show that nothing is booked without it.
        Dim U = NewUnit(WithBook:=False)
        ' A pallet holding 10 and 20 (30 in all) and one loose package of 5.
        Dim D = NewDelivery(U, 2, 10D, 20D, 5D)
        Dim Run As New t_DS_Item_Income_Send
        Run.Fill_All(ERP_RALDATEC.theRole.HR_ID, ERP_RALDATEC.theRole.HR_Name, 1, Now, #1/1/1900#, False)
        ' The run carries the pallet and the loose third package.
        Run.SMT_List = New List(Of Long) From {D.Top.IDValue}
        Run.SMLI_List = New List(Of Long) From {D.Pk(2)}
        Assert.NotNull(Run.op_Save_New_Send())
        ' The saved run is the current person's last unfinished one.
        Assert.Equal(Run.IDValue, t_DS_Item_Income_Send.Get_My_Last_Unfinished_Send().IDValue)
        Dim Ist As Integer = CInt(U.A.IDValue), SubIst As Integer = CInt(U.A1.IDValue)

        ' Without a parts book of the unit nothing is booked.
        Assert.Null(Inc.op_Logis_Send_To_Warehouse(Run, D.Line("SMLI_ID", 0), Ist, SubIst))
        Assert.False(D.Line("SMLI_ID", 0).f_WarehouseIn)
        AddBook(U)

        ' The pallet: it and its two packages come into the box stock; the loose package is still out.
        Assert.NotNull(Inc.op_Logis_Send_To_Warehouse(Run, D.Line("SMLI_ID", 0), Ist, SubIst))
        Assert.Equal(St.部分入库, New t_DS_Item_Income(D.DII).DII_Status)
        Assert.False(New t_DS_Item_Income_Send(Run.IDValue).f_OP_Done)
        ' The pallet holds 10 + 20 = 30, and its second package 20. The package's box record
        ' agrees with its movements and has a lot.
        Assert.Equal(30D, U.Def.Get_Box_Inv_Info(D.Top).f_Left_Qty)
        Dim P2 = U.Def.Get_Box_Inv_Info(Pkg(D.Pk(1)))
        Assert.Equal(20D, P2.f_Left_Qty)
        Assert.True(Inc.Check_Box_Storage_Info_Oneness(P2))
        Dim Lot As Long = P2.f_LotID
        Assert.True(Lot > 0)

        ' The loose package: the delivery is all in, the run done, both entries under the delivery's one lot.
        Assert.NotNull(Inc.op_Logis_Send_To_Warehouse(Run, D.Line("SMLI_ID", D.Pk(2)), Ist, SubIst))
        Dim X As New t_DS_Item_Income(D.DII)
        Assert.True(X.f_Logis_Warehouse_All_Sent)
        ' 30 from the pallet plus 5 loose gives 35.
        Assert.Equal(35D, X.f_Logis_Warehouse_Accept_Qty)
        Assert.True(New t_DS_Item_Income_Send(Run.IDValue).f_OP_Done)
        ' Two incoming rows under title 1 and the same lot: one for the pallet line and one for
        ' the loose package.
        Assert.Equal(2, Count(U.Ledger & " Where DIIS_ID=" & Run.IDValue & " And Ac_IO=1 And Ac_Title_ID=1 And LotID=" & Lot))
        Assert.Equal(35D, Stock(U, Ist, SubIst, Lot))
        Assert.Empty(Inc.dtGetProcessingDII_ToWarehouse_Boxes.Select("DII_ID=" & D.DII))

        ' A box already in stock is not booked twice.
        Assert.Null(Inc.op_Logis_Send_To_Warehouse(Run, D.Line("SMLI_ID", D.Pk(2)), Ist, SubIst))
        Assert.Equal(2, Count(U.Ledger & " Where DII_ID=" & D.DII))
    End Sub

    <Fact>
    Public Sub each_put_away_screen_lists_the_deliveries_of_its_source_until_all_is_in()
        Dim U = NewUnit()
        ' Inserts a delivery of this unit with the given case, status and all-sent flag, and
        ' returns its ID.
        Dim Mk = Function(Way As Cs, S As St, AllSent As Boolean) As Long
                     Dim D As New t_DS_Item_Income With {.f_Bu_ID = U.Bu, .f_Item_ID = U.Item, .f_IV_ID = U.IV, .f_DII_Qty = 5, .f_DII_Date = Today,
                                                         .f_Logis_Warehouse_All_Sent = AllSent}
                     D.WSS_Case = Way
                     D.DII_Status = S
                     D.Insert()
                     Return D.IDValue
                 End Function
        Dim Bought = Mk(Cs.Supplier, St.待入库, False)
        Dim Partly = Mk(Cs.外部物品进货到库, St.部分入库, False)
        Dim Made = Mk(Cs.Inner, St.待入库, False)
        Dim Back = Mk(Cs.生产线退回, St.待入库, False)
        Dim Fixed = Mk(Cs.ReworkedDone, St.待入库, False)
        ' Partly in but already all sent, so no screen lists it.
        Dim Done = Mk(Cs.Supplier, St.部分入库, True)
        ' Still waiting for inspection, so no put-away screen lists it.
        Dim Checking = Mk(Cs.Supplier, St.待检验, False)
        ' Keeps only this unit's rows and orders them by DII_ID, which is creation order.
        Dim Mine = Function(dt As DataTable) dt.Select("Bu_ID=" & U.Bu, "DII_ID").Select(Function(r) CLng(r("DII_ID"))).ToList
        ' The incoming-goods screen takes both supplier-type cases, waiting or partly in; the
        ' other screens take one case each.
        Assert.Equal({Bought, Partly}, Mine(Inc.dtGetProcessingDII_ToWarehouse_Income))
        Assert.Equal({Made}, Mine(Inc.dtGetProcessingDII_ToWarehouse_ManuIn))
        Assert.Equal({Back}, Mine(Inc.dtGetProcessingDII_ToWarehouse_Return))
        Assert.Equal({Fixed}, Mine(Inc.dtGetProcessingDII_ToWarehouse_Rework))
        ' The combined list holds all five, still in ID order.
        Assert.Equal({Bought, Partly, Made, Back, Fixed}, Mine(Inc.dtGetProcessingDII_ToWarehouse))
    End Sub

    <Fact>
    Public Sub a_delivery_is_spread_over_its_order_lines_earliest_due_first()
        Dim U = NewUnit()
        Dim D As New t_DS_Item_Income With {.f_Bu_ID = U.Bu, .f_Item_ID = U.Item, .f_IV_ID = U.IV, .f_DII_Qty = 30, .f_DII_Date = Today}
        D.Insert()
        ' Links the delivery to an order line due Days from today with quantity Q; Days also
        ' serves as the line's POI_ID.
        Dim Link = Function(Days As Integer, Q As Decimal) DC.Insert("DS_Item_Income_POI", "DII_ID,POI_ID,POI_Due_Date,POI_Qty", New Object() {D.IDValue, Days, Today.AddDays(Days), Q}, "DIP_ID")
        ' The lines are created out of order: due in 20 days (20), in 5 days (18) and in 40 days
        ' (9).
        Dim Later = Link(20, 20D), First = Link(5, 18D), Last = Link(40, 9D)
        D.Adjust_POI()
        ' The 30 is spread earliest due first: 18 to the 5-day line, leaving 12 for the 20-day
        ' line and 0 for the 40-day line.
        Assert.Equal(New Decimal() {18D, 12D, 0D}, {First, Later, Last}.Select(Function(x) New t_DS_Item_Income_POI(x).f_Link_Qty).ToArray)
        ' Each link also keeps the delivery's whole quantity, 30.
        Assert.Equal(30D, New t_DS_Item_Income_POI(Last).f_DII_Qty)
    End Sub

    ''' <summary>
    ''' 建议仓库位置: a package scanned onto a run (frmToWarehouse), and the run opened again, show the places of the 主帐
    ''' that already hold its item.
    ''' </summary>
    <Fact>
    Public Sub a_package_on_a_run_is_offered_the_places_that_hold_its_item()
        Dim U = NewUnit(Bu:=CInt(LogisticsTests.NewSession().ID))
        ' A second version: the places are found by the item, whose ID is not this version's. The place is numbered after the
        ' item, so that no other unit's place reads the same.
        U.IV = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {U.Item, "B"}, "IV_ID"))
        DC.Update("Item_Storage", "Ist_No", New Object() {"P" & U.Item}, "Ist_ID", U.A.IDValue)
        ' Ten of the new version go into stock at A, 1层. This is the stock the offered place must
        ' report.
        Stocked(U, 10D)
        ' A second delivery with one package of 5 that is not yet stocked, made ready for
        ' put-away.
        Dim D = NewDelivery(U, 0, 5D)
        Inc.op_Commit_To_Change_Next_ToDo(New List(Of Long) From {D.DII}, St.待入库)
        Using F As New Logistics.frmToWarehouse
            Ctl(F, "txtBox").Text = Pkg(D.Pk(0)).f_Code
            Raise(F, "txtBox_KeyPress", New Windows.Forms.KeyPressEventArgs(ChrW(13)))
            Dim G As DataTable = Ctl(F, "fgBOX").DataSource
            ' The cell joins the place number, place.sub-place names and the quantity already
            ' held, with four decimals.
            Assert.Equal("P" & U.Item & " A区.1层 10.0000", CStr(G.Rows.Cast(Of DataRow).Single()("建议仓库位置")))
            ' Finishing the load saves the run; the form reopened with that run must offer the
            ' same place.
            Raise(F, "btnFinishLoad_Click")
            Using R As New Logistics.frmToWarehouse(CType(Member(F, "Send"), t_DS_Item_Income_Send))
                Assert.Equal("P" & U.Item & " A区.1层 10.0000", CStr(CType(Ctl(R, "fgBOX").DataSource, DataTable).Rows(0)("建议仓库位置")))
            End Using
        End Using
    End Sub
#End Region

#Region "Stock of boxes: hold, adjust, move"

    <Fact>
    Public Sub a_pallet_hold_freezes_everything_in_it_and_its_release_frees_it_again()
        Dim U = NewUnit()
        Dim D = Stocked(U, 10D, 20D)
        ' T is the pallet's box record; freezing it also freezes the packages on it.
        Dim T = U.Def.Get_Box_Inv_Info(D.Top)
        Assert.NotNull(Inc.op_Logis_Freeze(U.Def, T))
        Assert.True(U.Def.Get_Box_Inv_Info(D.Top).f_Freezed)
        Assert.True(U.Def.Get_Box_Inv_Info(Pkg(D.Pk(1))).f_Freezed)

        Inc.op_Logis_Freeze_Undo(U.Def, T)
        Assert.False(U.Def.Get_Box_Inv_Info(D.Top).f_Freezed)
        Assert.False(U.Def.Get_Box_Inv_Info(Pkg(D.Pk(1))).f_Freezed)

        ' A single package's hold leaves its neighbour free.
        Assert.NotNull(Inc.op_Logis_Freeze(U.Def, U.Def.Get_Box_Inv_Info(Pkg(D.Pk(0)))))
        Assert.True(U.Def.Get_Box_Inv_Info(Pkg(D.Pk(0))).f_Freezed)
        Assert.False(U.Def.Get_Box_Inv_Info(Pkg(D.Pk(1))).f_Freezed)
    End Sub

    ''' <summary>
    ''' A middle box in no pallet holding packages of 10 and 20, put into stock at A区 1层, of a unit of
    ''' the session's company (RALDATEC.GetBu finds it).
    ''' </summary>
    Private Shared Function StockedMiddle(ByRef U As Unit, ByRef Pk As List(Of Long)) As t_Supplier_Manu_Middle_Box
        ' The session's company ID is kept now. The company object is rebuilt from it only at the
        ' end, after the unit's rows and stock exist.
        Dim CID As Long = LogisticsTests.NewSession().Company.ID
        U = NewUnit(Bu:=CInt(ERP_RALDATEC.theBu.ID))
        Pk = NewLot(U, Cs.Supplier, Nothing, 10D, 20D)
        ' A middle box of 30 holding both packages, 10 and 20, on no pallet.
        Dim M As New t_Supplier_Manu_Middle_Box With {.f_Item_ID = U.Item, .f_IV_ID = U.IV, .f_No = 1, .f_Box_Name = "中箱", .f_IQty = 30D}
        M.Insert()
        For Each P In Pk
            DC.Update("Supplier_Manu_Lot_Item", "SMM_ID", New Object() {M.IDValue}, "SMLI_ID", P)
        Next
        ' The middle box goes into the middle-box list and the pallet list is empty, so its line
        ' has SMLI_ID 0 and the middle box's SMM_ID.
        Dim DII As Long = Inc.op_Insert_Supplier_Income_Box(1, U.Bu, 0, U.Item, U.IV, Today, "L" & U.Bu, "M" & U.Bu, "箱", "个", 2, 30D, Pk,
                                                            New List(Of Long) From {M.IDValue}, New List(Of Long), "", Cs.Supplier, "供方" & U.Bu,
                                                            Nothing, Nothing, Nothing, Nothing)
        Dim Line As New t_DS_Item_Income_Item(DC.GetRow("Select * From DS_Item_Income_Item Where DII_ID=" & DII & " And SMLI_ID=0 And SMM_ID=" & M.IDValue))
        Assert.NotNull(Inc.op_Logis_Send_To_Warehouse(Nothing, Line, CInt(U.A.IDValue), CInt(U.A1.IDValue)))
        ERP_RALDATEC.RALDATEC = New Company(New t_Company().SmartQuery("*", "Company_ID", CID).Rows(0))
        Return M
    End Function

    ''' <summary>
    ''' A middle box in no pallet, held through frmBox_Quality_Issue and released through
    ''' frmBox_Quality_Issue_Undo (封存 / 封存解除), freezes and frees the box and its packages.
    ''' </summary>
    <Fact>
    Public Sub a_middle_box_held_and_released_through_the_hold_screens_freezes_and_frees_it_and_its_packages()
        Dim U As Unit = Nothing, Pk As List(Of Long) = Nothing
        Dim M = StockedMiddle(U, Pk)
        ' A bare middle box that carries only its ID, enough to look up its box record.
        Dim MB As New t_Supplier_Manu_Middle_Box With {.f_SMM_ID = M.IDValue}
        ' Reads the freeze flags of the box and both packages afresh on each call.
        Dim Frozen = Function() New Boolean() {U.Def.Get_Box_Inv_Info(MB).f_Freezed, U.Def.Get_Box_Inv_Info(Pkg(Pk(0))).f_Freezed, U.Def.Get_Box_Inv_Info(Pkg(Pk(1))).f_Freezed}

        ' The hold screen runs first and the release screen second. The assertion after each
        ' expects all frozen, then all free, so the order matters.
        For Each F As Windows.Forms.Form In New Windows.Forms.Form() {New Logistics.frmBox_Quality_Issue, New Logistics.frmBox_Quality_Issue_Undo}
            Using F
                ' "SMM-" followed by the ID is the middle box's label text.
                CType(Ctl(F, "txtBox"), Windows.Forms.TextBox).Text = "SMM-" & M.IDValue
                Assert.Empty(Answering(Windows.Forms.DialogResult.OK, Sub() Raise(F, "txtBox_KeyPress", New Windows.Forms.KeyPressEventArgs(ChrW(13)))))
                ' The grid lists the one box.
                Assert.Equal(1, CType(CType(Ctl(F, "fgBOX"), C1.Win.C1FlexGrid.C1FlexGrid).DataSource, DataTable).Rows.Count)
                Answering(Windows.Forms.DialogResult.OK, Sub() Raise(F, "btnOK_Click"))
            End Using
            ' F is disposed by now, but its type still tells which screen this pass used.
            Dim Held As Boolean = TypeOf F Is Logistics.frmBox_Quality_Issue
            Assert.Equal(New Boolean() {Held, Held, Held}, Frozen())
        Next
    End Sub

    <Fact>
    Public Sub a_pallet_is_taken_out_in_label_order_and_its_outgoing_movements_can_be_undone()
        Dim U = NewUnit()
        Dim D = Stocked(U, 10D, 20D)
        ' 部分出库 of frmAdjustBoxTop: 15.
        U.Def.Box_AdjustOut(D.Top, 15D)
        Dim P1 = U.Def.Get_Box_Inv_Info(Pkg(D.Pk(0))), P2 = U.Def.Get_Box_Inv_Info(Pkg(D.Pk(1))), T = U.Def.Get_Box_Inv_Info(D.Top)
        Assert.Equal(New Decimal() {0D, 15D, 15D}, New Decimal() {P1.f_Left_Qty, P2.f_Left_Qty, T.f_Left_Qty})
        Assert.True(P1.f_Empty)
        ' The stock records agree with their movements; an empty package is reported out of stock.
        Assert.Equal(LE.Err_Box_Inv_Not_In_Stock, Inc.Check_Box_Storage_Info_Oneness_Status(P1))
        Assert.Equal(LE.资料正常, Inc.Check_Box_Storage_Info_Oneness_Status(P2))
        ' One stock row remains for the version.
        Assert.Single(U.Def.dtLoad_Inv_IV(U.IV).Rows)

        Using F As New Logistics.frmAdjustBoxTop(BuOf(U), D.Top)
            ' Taking everything out empties the pallet and leaves no stock rows.
            Raise(F, "rbAllOut_Click")
            Assert.True(U.Def.Get_Box_Inv_Info(D.Top).f_Empty)
            Assert.Empty(U.Def.dtLoad_Inv_IV(U.IV).Rows)
            ' 删除出库: the pallet and its packages are full again and agree with their movements.
            Raise(F, "rbDeleteOut_Click")
        End Using
        P2 = U.Def.Get_Box_Inv_Info(Pkg(D.Pk(1)))
        Assert.Equal(20D, P2.f_Left_Qty)
        Assert.True(Inc.Check_Box_Storage_Info_Oneness(P2))
        Assert.Equal(LE.资料正常, Inc.Check_Box_Storage_Info_Oneness_Status(U.Def.Get_Box_Inv_Info(D.Top)))
        ' A record changed by hand no longer agrees with its movements.
        DC.Update("Bu_Part_Box_Basic", "Left_Qty", New Object() {14D}, "SMLI_ID", D.Pk(1))
        Assert.Equal(LE.Inv_Info_Null, Inc.Check_Box_Storage_Info_Oneness_Status(U.Def.Get_Box_Inv_Info(Pkg(D.Pk(1)))))
    End Sub

    <Fact>
    Public Sub moving_a_pallet_moves_its_packages_and_their_stock_to_the_new_place()
        Dim U = NewUnit()
        Dim D = Stocked(U, 10D, 20D)
        Dim Lot As Long = U.Def.Get_Box_Inv_Info(Pkg(D.Pk(0))).f_LotID
        ' The pallet goes to place B with no sub-place (0).
        Assert.True(Inc.op_Logis_Move(U.Def, U.Def.Get_Box_Inv_Info(D.Top), CInt(U.B.IDValue), 0))
        Assert.Equal(CInt(U.B.IDValue), U.Def.Get_Box_Inv_Info(D.Top).f_Ist_ID)
        Assert.Equal(CInt(U.B.IDValue), U.Def.Get_Box_Inv_Info(Pkg(D.Pk(1))).f_Ist_ID)
        ' All 30 of the lot move from A, 1层 to B.
        Assert.Equal(0D, Stock(U, U.A.IDValue, U.A1.IDValue, Lot))
        Assert.Equal(30D, Stock(U, U.B.IDValue, 0, Lot))

        ' One package back: only its quantity moves.
        Assert.True(Inc.op_Logis_Move(U.Def, U.Def.Get_Box_Inv_Info(Pkg(D.Pk(0))), CInt(U.A.IDValue), CInt(U.A1.IDValue)))
        Assert.Equal(10D, Stock(U, U.A.IDValue, U.A1.IDValue, Lot))
        Assert.Equal(20D, Stock(U, U.B.IDValue, 0, Lot))
    End Sub

    ''' <summary>
    ''' A middle box in no pallet, moved through frmMoveLocation (loaded, given a place, 确定), moves
    ''' with its packages and their stock to the new place.
    ''' </summary>
    <Fact>
    Public Sub moving_a_middle_box_through_the_move_screen_moves_its_packages_and_their_stock()
        Dim U As Unit = Nothing, Pk As List(Of Long) = Nothing
        Dim M = StockedMiddle(U, Pk)
        Dim Lot As Long = U.Def.Get_Box_Inv_Info(Pkg(Pk(0))).f_LotID
        ' Types a label into the screen's box and ends with Enter.
        Dim Enter = Sub(F As Object, Text As String)
                        CType(Ctl(F, "txtBox"), Windows.Forms.TextBox).Text = Text
                        Assert.Empty(Answering(Windows.Forms.DialogResult.OK, Sub() Raise(F, "txtBox_KeyPress", New Windows.Forms.KeyPressEventArgs(ChrW(13)))))
                    End Sub
        Using F As New Logistics.frmMoveLocation
            ' The box label loads the middle box. Finishing the load, then the place label "IST-"
            ' followed by B's ID, chooses the new place before 确定.
            Enter(F, "SMM-" & M.IDValue)
            Raise(F, "btnFinishLoad_Click")
            Enter(F, "IST-" & U.B.IDValue)
            Assert.Empty(Answering(Windows.Forms.DialogResult.OK, Sub() Raise(F, "btnOK_Click")))
            Assert.Equal(Windows.Forms.DialogResult.OK, F.DialogResult)
        End Using
        Dim MB As New t_Supplier_Manu_Middle_Box With {.f_SMM_ID = M.IDValue}
        ' The box and its packages now lie in B, and all 30 of the lot moved there from A, 1层.
        Assert.Equal(CInt(U.B.IDValue), U.Def.Get_Box_Inv_Info(MB).f_Ist_ID)
        Assert.Equal(CInt(U.B.IDValue), U.Def.Get_Box_Inv_Info(Pkg(Pk(1))).f_Ist_ID)
        Assert.Equal(0D, Stock(U, U.A.IDValue, U.A1.IDValue, Lot))
        Assert.Equal(30D, Stock(U, U.B.IDValue, 0, Lot))
    End Sub
#End Region

#Region "Issue to production"

    ''' <summary>
    ''' Makes a plan for 5 products at a new work centre. The product is a version of item U.Item +
    ''' 1, whose active BOM needs 2 of U's part each, so the plan needs 10.
    ''' </summary>
    Private Shared Function NewPlan(ByVal U As Unit) As t_MPI_WC
        Dim WC As New t_P_WC With {.f_WC_Name = "线" & U.Bu, .f_Bu_ID = U.Bu}
        WC.Insert()
        Dim PIV As Integer = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {U.Item + 1, "P"}, "IV_ID"))
        ' The BOM head's ID is drawn at random and written explicitly.
        Dim Abv As Integer = Rnd.Next(1000000, 2000000000)
        DC.Insert("Abomv", "Abv_ID,Active,IV_ID", New Object() {Abv, True, PIV}, "")
        DC.Insert("Abom", "Abv_ID,Item_ID,IV_ID,Qty", New Object() {Abv, U.Item, U.IV, 2D}, "AB_ID")
        Dim MW As New t_MPI_WC With {.f_Bu_ID = U.Bu, .f_WC_ID = CInt(WC.IDValue), .f_IV_ID = PIV, .f_MPI_Quantity = 5, .f_MPI_Date = Today}
        MW.Insert()
        Return MW
    End Function

    ''' <summary>
    ''' An issue line that is not yet saved: the package's lot, place, sub-place, pallet and
    ''' package, with the quantity given, for the plan's work centre.
    ''' </summary>
    Private Shared Function IssueLine(ByVal U As Unit, ByVal MW As t_MPI_WC, ByVal P As t_Bu_Part_Box_Basic, ByVal Qty As Decimal) As t_MPIWC_ISS
        Return New t_MPIWC_ISS With {.f_Bu_ID = U.Bu, .f_WC_ID = MW.f_WC_ID, .f_MPIWC_ID = MW.IDValue, .f_Item_ID = U.Item, .f_IV_ID = U.IV, .f_LotID = P.f_LotID,
                                     .f_Ist_ID = P.f_Ist_ID, .f_Sub_Ist_ID = P.f_Sub_Ist_ID, .f_Qty = Qty, .f_Unit = "个", .f_SMT_ID = P.f_SMT_ID,
                                     .f_SMLI_ID = P.f_SMLI_ID, .f_ISS_Moment = Now}
    End Function

    <Fact>
    Public Sub an_issue_from_a_package_to_a_plan_is_booked_out_of_package_pallet_and_place()
        Dim U = NewUnit()
        Dim D = Stocked(U, 10D, 20D)
        Dim MW = NewPlan(U)
        Dim P2 = U.Def.Get_Box_Inv_Info(Pkg(D.Pk(1)))
        Dim SH As New t_MPIWC_ISS_Sheet With {.f_Bu_ID = U.Bu, .f_WC_ID = MW.f_WC_ID, .f_MPIWC_ID = MW.IDValue, .f_ISS_Moment = Now,
                                              .f_Issuer = ERP_RALDATEC.theRole.HR_ID, .f_Issuer_name = ERP_RALDATEC.theRole.HR_Name}
        ' 5 from the 20 package.
        Dim I = IssueLine(U, MW, P2, 5D)
        Assert.NotNull(t_MPI_WC.op_Warehouse_Iss_To_MPI_Wc(MW, SH, I, Pkg(D.Pk(1))))
        Assert.True(New t_MPIWC_ISS(I.IDValue).f_Accepted)
        Assert.True(New t_MPIWC_ISS_Sheet(SH.IDValue).f_Accepted)
        ' The package drops to 15 and its pallet from 30 to 25, while the other package keeps 10.
        ' The place's stock of the lot falls to 25.
        Assert.Equal(15D, U.Def.Get_Box_Inv_Info(Pkg(D.Pk(1))).f_Left_Qty)
        Assert.Equal(25D, U.Def.Get_Box_Inv_Info(D.Top).f_Left_Qty)
        Assert.Equal(10D, U.Def.Get_Box_Inv_Info(Pkg(D.Pk(0))).f_Left_Qty)
        Assert.Equal(25D, Stock(U, U.A.IDValue, U.A1.IDValue, P2.f_LotID))
        ' One outgoing row under title 54 for 5, tied to the issue line.
        Assert.Equal(1, Count(U.Ledger & " Where MPIWC_Iss=" & I.IDValue & " And Ac_IO=-1 And Ac_Title_ID=54 And Ac_Quantity=5"))

        ' The plan's BOM page: 2 a product for 5 products, 5 issued.
        Dim Bom = MW.Get_BOM_Iss
        Assert.Single(Bom.Rows)
        ' 2 per product times 5 products gives a need of 10; 5 has been issued.
        Assert.Equal(10D, CDec(Bom.Rows(0)("需求数")))
        Assert.Equal(5D, CDec(Bom.Rows(0)("已投数")))
        Assert.True(MW.Check_Bom_Have_Item(New t_Item(CLng(U.Item))))
    End Sub

    <Fact>
    Public Sub a_refused_issue_stores_nothing_and_the_sheet_still_serves_the_next_line()
        Dim U = NewUnit()
        Dim D = Stocked(U, 10D)
        Dim MW = NewPlan(U)
        Dim P = U.Def.Get_Box_Inv_Info(Pkg(D.Pk(0)))
        ' One sheet for the lines of a posting, as t_PartScanOut.Exe_WC_Out(MW, fg) keeps it.
        Dim SH As New t_MPIWC_ISS_Sheet With {.f_Bu_ID = U.Bu, .f_WC_ID = MW.f_WC_ID, .f_MPIWC_ID = MW.IDValue, .f_ISS_Moment = Now}
        ' 50 exceeds the package's 10, so the issue is refused.
        Assert.Null(t_MPI_WC.op_Warehouse_Iss_To_MPI_Wc(MW, SH, IssueLine(U, MW, P, 50D), Pkg(D.Pk(0))))
        ' The refusal leaves the package, the issue lines and the ledger as they were.
        Assert.Equal(10D, U.Def.Get_Box_Inv_Info(Pkg(D.Pk(0))).f_Left_Qty)
        Assert.Equal(0, Count("MPIWC_ISS Where MPIWC_ID=" & MW.IDValue))
        Assert.Equal(0, Count(U.Ledger & " Where Ac_IO=-1"))

        ' The same sheet serves the next line: 4 from 10 leaves 6.
        Dim I = IssueLine(U, MW, P, 4D)
        Assert.NotNull(t_MPI_WC.op_Warehouse_Iss_To_MPI_Wc(MW, SH, I, Pkg(D.Pk(0))))
        Assert.Equal(6D, U.Def.Get_Box_Inv_Info(Pkg(D.Pk(0))).f_Left_Qty)
        Assert.Equal(1, Count("MPIWC_ISS Where MPIWC_ID=" & MW.IDValue & " And Qty=4"))
        ' The line belongs to a stored sheet of the plan.
        Assert.Equal(1, Count("MPIWC_ISS_Sheet Where MPIWC_ID=" & MW.IDValue & " And MIS_ID=" & New t_MPIWC_ISS(I.IDValue).f_MIS_ID))
    End Sub

    <Fact>
    Public Sub picking_by_plan_issues_the_scanned_package_once_the_line_has_signed()
        Dim U = NewUnit()
        Dim D = Stocked(U, 10D, 20D)
        Dim MW = NewPlan(U)
        Dim Label As String = Pkg(D.Pk(1)).f_Code
        Using F As New Logistics.frmTouchSheet_OutForWC_ByMPIWC
            ' The plan is put straight into the form's private field MW.
            F.GetType().GetField("MW", Flags).SetValue(F, MW)
            ' The package of 20 is scanned onto the pick list.
            Scan(F, "frmMPI_Issuance_Scan_KeyPress", Label)
            Dim G As DataTable = Ctl(F, "fgIss").DataSource
            Assert.Single(G.Rows)
            Assert.Equal(20D, CDec(G.Rows(0)("数量")))
            ' The place shows as the place number followed by place.sub-place names.
            Assert.Equal("A01 A区.1层", CStr(G.Rows(0)("库位")))
            ' 发出走起, then at the line: the package, then the line's own label.
            Raise(F, "Tile_Go_Click")
            ' At the line the package is scanned again, then the line's label, "PWC-" followed by
            ' the work centre ID, before 确认出库.
            Scan(F, "frmMPI_Issuance_Scan_KeyPress", Label)
            Scan(F, "frmMPI_Issuance_Scan_KeyPress", "PWC-" & MW.f_WC_ID)
            Raise(F, "Tile_Exe_Click")
            Assert.Equal(Windows.Forms.DialogResult.OK, F.DialogResult)
            ' 确认出库 again books nothing more.
            Raise(F, "Tile_Exe_Click")
        End Using
        Dim P2 = U.Def.Get_Box_Inv_Info(Pkg(D.Pk(1)))
        ' All 20 went out: the package is empty, its pallet keeps 10, and the place holds 10 of
        ' the lot.
        Assert.True(P2.f_Empty)
        Assert.Equal(10D, U.Def.Get_Box_Inv_Info(D.Top).f_Left_Qty)
        Assert.Equal(10D, Stock(U, U.A.IDValue, U.A1.IDValue, P2.f_LotID))
        ' Exactly one issue line, one scan-out record and one ledger row, although 确认出库 was
        ' pressed twice.
        Assert.Equal(1, Count("MPIWC_ISS Where MPIWC_ID=" & MW.IDValue & " And Qty=20 And Accepted=1 And Issuer=" & ERP_RALDATEC.theRole.HR_ID))
        Assert.Equal(1, Count("PartScanOut Where Ac_Title_ID=54 And Entity_ID=" & MW.f_WC_ID & " And SMLI_ID=" & D.Pk(1)))
        Assert.Equal(1, Count(U.Ledger & " Where Ac_IO=-1 And MPIWC_ID=" & MW.IDValue))
    End Sub

    <Fact>
    Public Sub stock_without_boxes_is_issued_to_a_department_by_its_stock_label()
        Dim U = NewUnit()
        ' A lot of good status written directly, with no boxes.
        Dim Lot As Long = DC.Insert("Lot", "LotNo,LotDate,LotStatus_ID,IV_ID", New Object() {"K" & U.Bu, Today, CInt(LotStatus.良品), U.IV}, "LotID")
        Dim IO As New t_Account_Storage_Part2_IO(U.S2.f_Table_Storage_Account)
        IO.Fill_All(U.Item, U.IV, 0, Lot, 12D, U.A.IDValue, 0, 1, 1, U.Bu, 1)
        ' The adjustment puts 12 of the lot in place A with no sub-place.
        U.S2.Adjust_Inv(U.S2, IO)
        ERP_RALDATEC.theBu = BuOf(U)
        Dim Dep As Long = DC.Insert("Department", "Department_Name,Company_ID", New Object() {"部门" & U.Bu, 1}, "Department_ID")
        ' frmTouchSheet_OutForDep: department chosen, the label printed by frmPrintLotLabel scanned, 确认出库.
        Using F As New Logistics.frmTouchSheet_OutForDep
            ' The department is put straight into the form's private field Dep, and Load_Iss is
            ' called by reflection.
            F.GetType().GetField("Dep", Flags).SetValue(F, New t_Department(Dep))
            F.GetType().GetMethod("Load_Iss", Flags).Invoke(F, Nothing)
            ' The label's code for place A, no sub-place, the version, the lot and 12.
            Scan(F, "frmMPI_Issuance_Scan_KeyPress", RaldatecBarcode.Code_Old_Inv_VC(CInt(U.A.IDValue), 0, U.IV, Lot, 12D))
            Dim G As DataTable = Ctl(F, "fgIss").DataSource
            Assert.Equal(12D, CDec(G.Rows(0)("数量")))
            Assert.Equal("K" & U.Bu, CStr(G.Rows(0)("批次")))
            Raise(F, "Tile_Exe_Click")
            ' After 确认出库 the row is marked signed, and the form closes with OK.
            Assert.True(CBool(G.Rows(0)("签收")))
            Assert.Equal(Windows.Forms.DialogResult.OK, F.DialogResult)
        End Using
        ' All 12 left place A, under title 56 and the department as entity.
        Assert.Equal(0D, Stock(U, U.A.IDValue, 0, Lot))
        Assert.Equal(1, Count(U.Ledger & " Where Ac_IO=-1 And Ac_Title_ID=56 And Ac_Entity=" & Dep & " And LotID=" & Lot))
        Assert.Equal(1, Count("PartScanOut Where Ac_Title_ID=56 And Entity_ID=" & Dep & " And LotID=" & Lot))
    End Sub

    ''' <summary>
    ''' 投料出库 (frmRealIssuanceV2): two packages scanned into a plan's page, 发到生产线 books them into the line's ledger
    ''' (the table its P_WC_Ac row names, db/'s Ac_WC); in frmPartScanOut the line's label signs them, 确定出库 books them out
    ''' of the parts book and frmShowToWarehouseResult lists the two lines.
    ''' </summary>
    <Fact>
    Public Sub issuing_a_plans_packages_books_the_line_ledger_and_the_parts_book_and_lists_the_lines()
        ' The unit as a Bu of a company of its own: 确定出库 finds it there (RALDATEC.GetBu).
        Dim CID As Long = LogisticsTests.NewSession().Company.ID
        ' The unit takes the ID of the session's unit, so the company loaded below contains it.
        Dim U = NewUnit(Bu:=CInt(ERP_RALDATEC.theBu.ID))
        Dim D = Stocked(U, 10D, 20D)
        Dim Lot As Long = U.Def.Get_Box_Inv_Info(Pkg(D.Pk(0))).f_LotID
        Dim MW = NewPlan(U)
        ' P_WC_Ac names Ac_WC as the work centre's ledger table, the table the incoming rows are
        ' counted in below.
        DC.Insert("P_WC_Ac", "WC_ID,Ac_Table", New Object() {MW.f_WC_ID, "Ac_WC"}, "")
        ' The plan's item and shift objects are set before the plan's page is built.
        MW.objItem_ID = New t_Item(CLng(U.Item))
        MW.objPShift_ID = New t_PShift With {.f_Shift_Name = "白班"}
        ' The parts book is given its stock table name.
        DC.Update("Bu_Ac", "Inv_Table", New Object() {"Inv_" & U.Ledger}, "Ac_Table", U.Ledger)
        ' The result screen lists the book's rows with their item's type.
        DC.Update("Item", "Item_Type_ID", New Object() {DC.Insert("Item_Type", "Item_Type_Name,Is_Equip_Type,Is_WuJin_Type", New Object() {NewName(), False, False}, "Item_Type_ID")}, "Item_ID", U.Item)
        ' The company is loaded after all the rows above exist, and theBu is taken from it.
        ERP_RALDATEC.RALDATEC = New Company(New t_Company().SmartQuery("*", "Company_ID", CID).Rows(0))
        ERP_RALDATEC.theBu = ERP_RALDATEC.RALDATEC.GetBu(U.Bu)
        ' A scanner types into the page's box (or frmPartScanOut's) and ends with Enter.
        Dim Enter = Sub(O As Object, Handler As String, Text As String)
                        CType(Ctl(O, "txtBox"), Windows.Forms.TextBox).Text = Text
                        Raise(O, Handler, New Windows.Forms.KeyPressEventArgs(ChrW(13)))
                    End Sub
        Dim Listed As DataTable = Nothing
        Using F As New Logistics.frmRealIssuanceV2
            ' The plan's page is added, made the selected tab, and the tab change is raised as if
            ' clicked.
            Dim Page As Windows.Forms.Control = F.GetType().GetMethod("Append_New_MW", Flags).Invoke(F, New Object() {MW})
            CType(Ctl(F, "cdtMPIWC"), C1.Win.C1Command.C1DockingTab).SelectedTab = Page
            Raise(F, "cdtMPIWC_SelectedTabChanged")
            For Each P In D.Pk
                ' Each package label goes into the page's first child control and ends with Enter.
                Enter(Page.Controls(0), "txtScan_KeyPress", Pkg(P).f_Code)
            Next
            ' The forms opened by rbNewIss_Click are answered here: frmPartScanOut gets the second
            ' package and the line's label and is confirmed, and the result form's grid data is
            ' kept before it is closed.
            Using Dl As New Dialogs
                Dl.On(Of Logistics.frmPartScanOut)(
                    Sub(S)
                        ' At the line: a package, then the line's own label; 确定出库.
                        Enter(S, "txtBox_KeyPress", Pkg(D.Pk(1)).f_Code)
                        Enter(S, "txtBox_KeyPress", "PWC-" & MW.f_WC_ID)
                        Raise(S, "btnOK_Click")
                    End Sub).On(Of Logistics.frmShowToWarehouseResult)(
                    Sub(R)
                        Listed = CType(Member(R, "fgAc"), C1.Win.C1FlexGrid.C1FlexGrid).DataSource
                        Press(R, "btnOK")
                    End Sub)
                Raise(F, "rbNewIss_Click")
                Assert.Empty(Dl.Messages)
            End Using
        End Using
        ' Two incoming rows on the line's ledger and two outgoing rows on the parts book, one for
        ' each package, all under the stored lot.
        Assert.Equal(2, Count("Ac_WC Where Ac_IO=1 And Ac_Title_ID=3606 And MPIWC_ID=" & MW.IDValue & " And LotID=" & Lot))
        Assert.Equal(2, Count(U.Ledger & " Where Ac_IO=-1 And Ac_Title_ID=54 And MPIWC_ID=" & MW.IDValue & " And LotID=" & Lot))
        Assert.Equal(2, Count("MPIWC_ISS Where Accepted=1 And MPIWC_ID=" & MW.IDValue & " And LotID=" & Lot))
        Assert.Equal(0D, Stock(U, U.A.IDValue, U.A1.IDValue, Lot))
        ' The result lists both lines, 10 and 20.
        Assert.Equal({10D, 20D}, Listed.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("出库"))).OrderBy(Function(q) q))
    End Sub

    ''' <summary>
    ''' 投料 by scanning (frmMPI_Issuance_Scan) hands frmPartScanOut lines not saved before; the second package is emptied
    ''' elsewhere before the line signs. 确定出库 books the first, refuses the second, and the result lists the first alone.
    ''' </summary>
    <Fact>
    Public Sub unsaved_issue_lines_are_booked_and_listed_and_a_refused_one_is_not()
        Dim CID As Long = LogisticsTests.NewSession().Company.ID
        Dim U = NewUnit(Bu:=CInt(ERP_RALDATEC.theBu.ID))
        Dim D = Stocked(U, 10D, 20D)
        Dim MW = NewPlan(U)
        MW.objItem_ID = New t_Item(CLng(U.Item))
        MW.objPShift_ID = New t_PShift With {.f_Shift_Name = "白班"}
        DC.Update("Bu_Ac", "Inv_Table", New Object() {"Inv_" & U.Ledger}, "Ac_Table", U.Ledger)
        DC.Update("Item", "Item_Type_ID", New Object() {DC.Insert("Item_Type", "Item_Type_Name,Is_Equip_Type,Is_WuJin_Type", New Object() {NewName(), False, False}, "Item_Type_ID")}, "Item_ID", U.Item)
        ERP_RALDATEC.RALDATEC = New Company(New t_Company().SmartQuery("*", "Company_ID", CID).Rows(0))
        ERP_RALDATEC.theBu = ERP_RALDATEC.RALDATEC.GetBu(U.Bu)
        Dim Listed As DataTable = Nothing
        Using F As New Logistics.frmMPI_Issuance_Scan
            CType(Ctl(F, "cdtMPIWC"), C1.Win.C1Command.C1DockingTab).SelectedTab = F.GetType().GetMethod("Append_New_MW", Flags).Invoke(F, New Object() {MW})
            Raise(F, "cdtMPIWC_SelectedTabChanged")
            For Each P In D.Pk
                ' Both packages are scanned into the plan's page.
                Scan(F, "frmMPI_Issuance_Scan_KeyPress", Pkg(P).f_Code)
            Next
            Dim SH As New t_MPIWC_ISS_Sheet With {.f_Bu_ID = U.Bu, .f_WC_ID = MW.f_WC_ID, .f_MPIWC_ID = MW.IDValue, .f_ISS_Moment = Now}
            ' The second package is emptied by an issue of its whole 20 before the line signs.
            Assert.NotNull(t_MPI_WC.op_Warehouse_Iss_To_MPI_Wc(MW, SH, IssueLine(U, MW, U.Def.Get_Box_Inv_Info(Pkg(D.Pk(1))), 20D), Pkg(D.Pk(1))))
            Using Dl As New Dialogs
                Dl.On(Of Logistics.frmPartScanOut)(
                    Sub(S)
                        ' Only the line's label is scanned, then 确定出库.
                        CType(Ctl(S, "txtBox"), Windows.Forms.TextBox).Text = "PWC-" & MW.f_WC_ID
                        Raise(S, "txtBox_KeyPress", New Windows.Forms.KeyPressEventArgs(ChrW(13)))
                        Raise(S, "btnOK_Click")
                    End Sub).On(Of Logistics.frmShowToWarehouseResult)(
                    Sub(R)
                        Listed = CType(Member(R, "fgAc"), C1.Win.C1FlexGrid.C1FlexGrid).DataSource
                        Press(R, "btnOK")
                    End Sub)
                Raise(F, "rbNewIss_Click")
                Assert.Equal({"第2行，没有成功签收出库，请重新执行‘确认出库’"}, Dl.Messages)
            End Using
        End Using
        ' Only the first package's 10 is listed.
        Assert.Equal({10D}, Listed.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("出库"))))
    End Sub
#End Region

    ''' <summary>
    ''' After 确定入库, frmToWarehouse shows frmShowToWarehouseResult, which reads the run back from the unit's
    ''' 原材料与成品 book: the parts book (Ac_Type 1) that op_Logis_Send_To_Warehouse booked it in, under
    ''' title 1 采购零部件入库 (db/06_reference.sql).
    ''' </summary>
    <Fact>
    Public Sub the_put_away_result_screen_lists_the_boxes_the_run_booked()
        Dim B As Bu = LogisticsTests.NewSession()
        Dim Tag As String = NewName()
        Dim TypeID As Long = DC.Insert("Item_Type", "Item_Type_Name,Is_Equip_Type,Is_WuJin_Type", New Object() {Tag, False, False}, "Item_Type_ID")
        Dim Item As Integer = CInt(DC.Insert("Item", "Item,Item_Name,Item_Unit,Item_Type_ID", New Object() {Tag, "垫片", "个", TypeID}, "Item_ID"))
        Dim IV As Integer = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {Item, "A"}, "IV_ID"))
        ' The parts book table for this unit, registered below as a 零部件帐 with its stock table
        ' name.
        Dim Ledger As String = "Ac_Part_R" & B.ID
        DC.ExecuteNonQuery(Ac_Book.Ac_Part_Wujin_Create_Table().Replace("#TableName", Ledger))
        DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active", New Object() {B.ID, B.Company.ID, "零部件", CInt(Ac_Book_Type.零部件帐), Ledger, "Inv_" & Ledger, True}, "Ac_Book_ID")
        Dim Boxes As String = "Bu_Part_Box_Basic,Bu_Part_Box_Middle,Bu_Part_Box_Top,Bu_Part_Box_Basic_IO,Bu_Part_Box_Middle_IO,Bu_Part_Box_Top_IO"
        DC.Insert("Bu_Part_Box_Definition", "Bu_ID," & Boxes, New Object() {B.ID}.Concat(Boxes.Split(","c)).ToArray, "")
        DC.Insert("Account_Storage_Part2_Definition", "Bu_ID,Table_Storage_Inv,Table_Storage_Account", New Object() {B.ID, "Account_Storage_Part2_Inv", "Account_Storage_Part2_IO"}, "")
        Dim Place As New t_Item_Storage With {.f_Ist_Name = "A区", .f_Ist_No = "A01", .f_Bu_ID = CInt(B.ID), .f_Ac_Type = 1}
        Place.Insert()
        ' A lot with one package of 7.
        Dim Lot As Op = t_Supplier_Manu_Lot.op_Insert_Supplier_Manu_Lot(t_DS_Item_Income_Case.enWSS_Case.Supplier, Item, IV, Tag, Today, t_Item_Box_Style.enBox_Style.标准箱,
                                                                        0, 0, 0, 0, "箱", 7D, 1, New List(Of Tuple(Of Integer, Decimal)) From {New Tuple(Of Integer, Decimal)(1, 7D)}, "", Nothing)
        Dim Pk As List(Of Long) = DC.Column_To_ListOfLong(DC.GetTable("Select SMLI_ID From Supplier_Manu_Lot_Item Where SML_ID=" & CLng(Lot.OP_Result), True), "SMLI_ID")
        t_DS_Item_Income.op_Insert_Supplier_Income_Box(CInt(B.Company.ID), CInt(B.ID), 0, Item, IV, Today, Tag, Tag, "箱", "个", 1, 7D, Pk,
                                                       New List(Of Long), New List(Of Long), "", t_DS_Item_Income_Case.enWSS_Case.Supplier, "供方" & Tag,
                                                       Nothing, Nothing, Nothing, Nothing)
        ' The run as 装载完毕，走起 saves it, then 确定入库's booking of its one box.
        Dim S As New t_DS_Item_Income_Send
        S.Fill_All(ERP_RALDATEC.theRole.HR_ID, ERP_RALDATEC.theRole.HR_Name, CInt(B.Company.ID), Now, #1/1/1900#, False)
        S.f_OP_Done = False
        S.SMLI_List = Pk
        Assert.NotNull(S.op_Save_New_Send())
        ' The delivery line of the package.
        Dim Line As t_DS_Item_Income_Item = t_DS_Item_Income_Item.Get_DIII(Pk(0), 0, 0)
        ' Put away in Place, with no sub-place.
        Assert.NotNull(t_DS_Item_Income.op_Logis_Send_To_Warehouse(S, Line, CInt(Place.IDValue), 0))

        Using F As New Logistics.frmShowToWarehouseResult(B, S)
            Dim dt As DataTable = CType(Member(F, "fgAc"), C1.Win.C1FlexGrid.C1FlexGrid).DataSource
            Assert.Equal(1, dt.Rows.Count)
            ' The one row shows the 7 taken in and the place's full name.
            Assert.Equal(7D, CDec(dt.Rows(0)("入库")))
            Assert.Equal(Place.Get_Full_Name, CStr(dt.Rows(0)("区域")))
        End Using
    End Sub

    ''' <summary>领料 by plan (frmRealIssuanceV2): a package scanned for a plan's line queues under the lot it was put away with.</summary>
    <Fact>
    Public Sub a_package_scanned_for_a_plan_queues_under_its_stored_lot()
        Dim U = NewUnit()
        Dim D = Stocked(U, 10D)
        Dim MW = NewPlan(U)
        MW.objItem_ID = New t_Item(CLng(U.Item))
        MW.objPShift_ID = New t_PShift With {.f_Shift_Name = "白班"}
        ERP_RALDATEC.theBu = BuOf(U)
        Using F As New Logistics.frmRealIssuanceV2
            Dim Page = F.GetType().GetMethod("Append_New_MW", Flags).Invoke(F, New Object() {MW})
            CType(Ctl(F, "cdtMPIWC"), C1.Win.C1Command.C1DockingTab).SelectedTab = Page
            Raise(F, "cdtMPIWC_SelectedTabChanged")
            Scan(F, "frmRealIssuanceV2_KeyPress", Pkg(D.Pk(0)).f_Code)
            ' The queued scans sit in the form's private list NewIssList.
            Dim Queued As List(Of DataRow) = F.GetType().GetField("NewIssList", Flags).GetValue(F)
            Assert.Equal(U.Def.Get_Box_Inv_Info(Pkg(D.Pk(0))).f_LotID, CLng(Queued.Single()("LotID")))
        End Using
    End Sub

    ''' <summary>
    ''' The stock window (frmRealIssuanceV2 检索库存): a row's lots come from the parts book's stock table, which the book's
    ''' triggers (laid by Ac_Book.Update_WuJin_Trigger) keep from its ledger.
    ''' </summary>
    <Fact>
    Public Sub the_stock_window_lists_the_lots_the_parts_books_triggers_keep()
        Dim U = NewUnit(WithBook:=False)
        ' The unit as a 五金 Bu row of its own, whose books the triggers are laid for.
        Dim Real As Integer = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled,Is_Wujin", New Object() {"车间", 1, True, True}, "Bu_ID"))
        ' The unit's definitions and places are moved to the new ID.
        For Each T As String In {"Bu_Part_Box_Definition", "Account_Storage_Part2_Definition", "Item_Storage", "Item_Storage_Sub"}
            DC.Update(T, "Bu_ID", New Object() {Real}, "Bu_ID", U.Bu)
        Next
        U.Bu = Real
        U.Def = New t_Bu_Part_Box_Definition(CLng(Real))
        ' The book is added only now, so it is named and registered for the new ID.
        AddBook(U)
        DC.ExecuteNonQuery(Ac_Book.Ac_Part_Wujin_Create_Inv_Table().Replace("#InvName", "Inv_" & U.Ledger))
        DC.Update("Bu_Ac", "Inv_Table", New Object() {"Inv_" & U.Ledger}, "Ac_Table", U.Ledger)
        ' The triggers are laid before any stock is booked, so the put-away below reaches the
        ' stock table.
        Ac_Book.Update_WuJin_Trigger()
        Dim D = Stocked(U, 10D, 20D)
        ERP_RALDATEC.theBu = BuOf(U)
        Using F As New Logistics.frmRealIssuanceV2
            Raise(F, "rbQueryInv_Click")
            ' Row 1 is the first row below the grid's fixed header row.
            CType(Ctl(F, "fgInv"), C1.Win.C1FlexGrid.C1FlexGrid).Row = 1
            Raise(F, "fgInv_EnterCell")
            Dim Lots As DataTable = CType(Ctl(F, "fgInvBasic"), C1.Win.C1FlexGrid.C1FlexGrid).DataSource
            Assert.Equal(U.Def.Get_Box_Inv_Info(Pkg(D.Pk(0))).f_LotID, CLng(Lots.Rows.Cast(Of DataRow).Single()("LotID")))
            ' A single lot row holding the pallet's 10 + 20 = 30.
            Assert.Equal(30D, CDec(Lots.Rows(0)("库存")))
        End Using
    End Sub

    ''' <summary>
    ''' A unit the stock window (frmRealIssuanceV2) opens on, as ERP_RALDATEC.theBu: a unit of a company, its parts book with
    ''' a stock table, and its older storage-area stock (Storage_Part_Definition) in a table of its own as the run's data lays it.
    ''' </summary>
    Private Shared Function StockWindowUnit() As Unit
        Dim B As Bu = LogisticsTests.NewSession()
        Dim U = NewUnit(Bu:=CInt(B.ID))
        DC.ExecuteNonQuery(Ac_Book.Ac_Part_Wujin_Create_Inv_Table().Replace("#InvName", "Inv_" & U.Ledger))
        DC.Update("Bu_Ac", "Inv_Table", New Object() {"Inv_" & U.Ledger}, "Ac_Table", U.Ledger)
        ' A table of its own for the unit's older storage-area stock, registered with
        ' Account_Storage_Part_Definition.
        Dim T As String = "Account_Storage_Part_Inv_" & U.Bu
        DC.ExecuteNonQuery("Create Table [" & T & "] ([ASI_ID] bigint IDENTITY(1,1) NOT NULL PRIMARY KEY, [IST_ID] int NULL, [Item_ID] int NULL, " &
                           "[IV_ID] int NULL, [LotID] bigint NULL, [Qty] decimal(19,4) NULL)")
        DC.Insert("Account_Storage_Part_Definition", "Bu_ID,Table_Storage_Inv,Table_Storage_Account", New Object() {U.Bu, T, "Account_Storage_Part_IO"}, "")
        ERP_RALDATEC.theBu = BuOf(U, B.Company)
        Return U
    End Function

    ''' <summary>
    ''' 检索库存数据有误 (frmRealIssuanceV2) lists the versions whose box, place and older storage-area stock disagree, and
    ''' not one whose three agree.
    ''' </summary>
    <Fact>
    Public Sub the_stock_check_lists_a_version_whose_boxes_lie_elsewhere_than_its_stock()
        Dim U = StockWindowUnit()
        Dim Old As String = ERP_RALDATEC.theBu.Storage_Part_Definition.f_Table_Storage_Inv
        ' Ten of version A, then a new version B with one package of 5.
        Dim Good = Stocked(U, 10D)
        U.IV = CInt(DC.Insert("Item_Version", "Item_ID,Item_Version", New Object() {U.Item, "B"}, "IV_ID"))
        Dim Moved = Stocked(U, 5D)
        ' Each package's place, item, version, lot and quantity are copied into the older
        ' storage-area stock, so all three records agree at first.
        For Each D In {Good, Moved}
            Dim P = U.Def.Get_Box_Inv_Info(Pkg(D.Pk(0)))
            DC.Insert(Old, "IST_ID,Item_ID,IV_ID,LotID,Qty", New Object() {P.f_Ist_ID, P.f_Item_ID, P.f_IV_ID, P.f_LotID, P.f_Left_Qty}, "ASI_ID")
        Next
        ' The second version's package recorded in place B, as 设置托盘新位置 moves it: its stock stays in A.
        DC.Update("Bu_Part_Box_Basic", "Ist_ID", New Object() {U.B.IDValue}, "SMLI_ID", Moved.Pk(0))
        Using F As New Logistics.frmRealIssuanceV2
            Raise(F, "rbErrItem_Click")
            Dim Found = DC.Column_To_ListOfLong(CType(Ctl(F, "fgInv"), C1.Win.C1FlexGrid.C1FlexGrid).DataSource, "IV_ID")
            ' Only version B, whose package was moved, is listed.
            Assert.Contains(CLng(U.IV), Found)
            Assert.DoesNotContain(CLng(Pkg(Good.Pk(0)).f_IV_ID), Found)
        End Using
    End Sub

    ''' <summary>
    ''' 输入批次明细数量 (frmRealIssuanceV2, HR 249): the figure entered for a lot row becomes the place's stock of that lot.
    ''' </summary>
    <Fact>
    Public Sub a_lot_rows_stock_is_set_to_the_figure_entered()
        Dim U = StockWindowUnit()
        Dim D = Stocked(U, 10D, 20D)
        Dim Lot As Long = U.Def.Get_Box_Inv_Info(Pkg(D.Pk(0))).f_LotID
        ' The check and the entry are made as HR 249.
        ERP_RALDATEC.theRole.HR_ID = 249
        Using F As New Logistics.frmRealIssuanceV2
            ' The version as 检索库存数据有误 lists it (the older storage-area stock lacks it), then its lot row.
            Raise(F, "rbErrItem_Click")
            ' The version and then its lot row are selected in their grids.
            Assert.True(C1_Common.CCommon.cfg_Locate_Row(Ctl(F, "fgInv"), "IV_ID", U.IV))
            Assert.True(C1_Common.CCommon.cfg_Locate_Row(Ctl(F, "fgInvLot"), "LotID", Lot))
            ' The prompt opened by the button gets 25 in its one text box and is accepted.
            Answering(Windows.Forms.DialogResult.OK, Sub() Raise(F, "RibbonButton4_Click"),
                      Sub(W)
                          W.Controls.OfType(Of Windows.Forms.TextBox).Single().Text = "25"
                          W.AcceptButton.PerformClick()
                      End Sub)
        End Using
        ' The place's stock of the lot is set to 25, not raised by 25 from the 30 it held.
        Assert.Equal(25D, Stock(U, U.A.IDValue, U.A1.IDValue, Lot))
    End Sub
End Class
