Imports DataControl

''' <summary>
''' An account title (table Ac_Title, keyed by Ac_Title_ID): the kind of entry a ledger row is booked
''' under. The row gives its name (Act), its direction (IO: 1 in, -1 out) and, for the sale office,
''' the counterparty it asks for (Entity, an EntityType code; EntityName is the label shown for it),
''' whether its quantities are entered as positive numbers (Positive) and whether it moves goods
''' physically (Real_IO, read as Is_Real_In and Is_Real_Out). A title is built from its number,
''' New Ac_Title(Title_No), and can be bound to the book it is used in (Ac_Book).
''' </summary>
Public Class Ac_Title

    ''' <summary>
    ''' Ac_Title_IDs the code names. The Title_8xx members carry the numbers of the outside
    ''' warehouse titles (800 opening stock ... 830 material return); _OnPass and 盘点收货 open the
    ''' receipt of a delivery, which the sheet form handles as 801, and 物料出海外仓提货 is the
    ''' customer's pick-up, 802. 657 is the finished-goods sale out of the product books and
    ''' 2301/2349/2351 titles of the sale values (Sale_Value.Ac_Title_ID). Titles no literal of the
    ''' tree shows get numbers of their own (6xx, 9xx, 10xx), the same as the member of the same name
    ''' in Title_No_SaleOffice.
    ''' </summary>
    Public Enum Title_No
        Title_800_Stock_Init = 800
        Title_801_Material_Arrive = 801
        Title_802_Customer_Take = 802
        Title_804_Material_Arrive_Manual = 804
        Title_805_Replinish = 805
        Title_809_其它出入库 = 809
        Title_810_After_Market = 810
        Title_811_Customer_Backup = 811
        Title_817_Warrant = 817
        Title_820_Stock_ZeroIn = 820
        Title_821_Customer_Return_Good = 821
        Title_825_Material_Sale = 825
        Title_830_Material_ReturnBack = 830
        出库 = 657
        库存帐重估增加 = 670
        减少 = 671
        货物退回_退钱 = 672
        返修_再销售_正常收费 = 673
        销售折让_赔偿 = 674
        收货 = 2301
        库存帐重估减少 = 2349
        销售折让 = 2351
        _OnPass = 801
        盘点收货 = 801
        物料出海外仓提货 = 802
        内部收入出库发票 = 904
        销售自提 = 1002
        借货 = 1003
        客户收现金 = 1010
        客户POS刷卡 = 1011
        客户支票 = 1012
        客户退款 = 1013
        客户现金划账 = 1014
        客户借贷 = 1016
        客户借贷归还 = 1017
        客户借贷利息支出 = 1018
        供应商借贷 = 1021
        供应商借贷归还 = 1022
        供应商借贷利息收入 = 1023
    End Enum

    ''' <summary>
    ''' Ac_Title_IDs of the titles a sale-office sheet (Account_Sheet_&lt;Bu_ID&gt;.Title) is written
    ''' under. _811_客户退货入 and _830_领用入 carry their numbers in their names; the members that
    ''' Title_No also has keep its numbers, since the sheet code compares the same title with both
    ''' enums (Ac_Title.ID against Title_No, Ac_Title.ID_SO against this one). 销售产品出库 and 分解零件入库
    ''' are the out and in titles of 分拆 (840, 841), and 产成品入库 the title of the assembly's sheet
    ''' its form works on, the parts out (807).
    ''' </summary>
    Public Enum Title_No_SaleOffice
        _811_客户退货入 = 811
        _830_领用入 = 830
        内部收入出库发票 = 904
        出口自提 = 1002
        借货 = 1003
        出口退回 = 1004
        客户收现金 = 1010
        客户POS刷卡 = 1011
        客户支票 = 1012
        客户退款 = 1013
        客户现金划账 = 1014
        客户现金支出 = 1015
        客户借贷 = 1016
        客户借贷归还 = 1017
        客户借贷利息支出 = 1018
        客户退票 = 1019
        客户退货 = 1020
        供应商借贷 = 1021
        供应商借贷归还 = 1022
        供应商借贷利息收入 = 1023
        供应商现金退回 = 1024
        采购收入 = 1030
        采购暂估 = 1031
        采购退回入库 = 1032
        采购退回出库 = 1033
        费用收入 = 1034
        服务费 = 1035
        换货收入 = 1036
        换货支出 = 1037
        其他往来入库 = 1038
        其他往来出库 = 1039
        外部仓库分解 = 1040
        外部仓库组合 = 1041
        销售离岸 = 1042
        销售成本 = 1043
        销售发票 = 1044
        一般销售发票 = 1045
        厂内销售发票 = 1046
        计提发票 = 1047
        计提折扣发票 = 1048
        红冲计提发票 = 1049
        红冲计提折扣发票 = 1050
        销售产品出库 = 840
        销售领用单 = 1052
        产成品入库 = 807
        分解零件入库 = 841
        代加工收货 = 1055
        代加工退货 = 1056
        代工入库 = 1057
        客供产品入库 = 1058
        客供产品出库 = 1059
        对外出货 = 1060
        手工装车 = 1061
        退库 = 1062
        盘盈 = 1063
        盘亏 = 1064
        损耗入库 = 1065
        拆开销毁 = 1066
        清出不要 = 1067
        拆盒 = 1068
        组盒 = 1069
        内部调拨换产品 = 1070
        MC内部调拨 = 1071
        MC返品入库 = 1072
        MC代工转自有调拨_转入 = 1073
        MC代工转自有调拨_转出 = 1074
        所有者借入产品外发 = 1075
        所有者借入退货 = 1076
        所有者借出归还 = 1077
        所有者借出退货 = 1078
        入库_发出商品 = 1080
        入库_寄售发出 = 1081
        入库_寄售回存 = 1082
        入库_暂估产占 = 1083
        入库_暂估报废 = 1084
        入库_暂估消耗 = 1085
        出库_寄售拒收 = 1086
        出库_暂估入库 = 1087
        出库_暂估出库 = 1088
        出库_返回入库 = 1089
    End Enum

    ''' <summary>
    ''' Titles of the finished-goods deliveries: 销售发货 is the sale out of a delivery (657);
    ''' 不计收发 (0) stands for a delivery that booked nothing.
    ''' </summary>
    Public Enum Title_No_Pro
        不计收发 = 0
        销售发货 = 657
    End Enum

    Private mID As Integer
    Private mAct As String = ""
    Private mIO As Integer
    Private mEntity As Integer
    Private mEntityName As String = ""
    Private mPositive As Boolean = True
    Private mReal_IO As Boolean
    Private mAc_Book As Ac_Book

    ''' <summary>
    ''' Reads the title's row. A number without a row keeps the enum name as its text, direction 0,
    ''' no counterparty, positive quantities and no movement of goods.
    ''' </summary>
    Public Sub New(ByVal TitleNo As Title_No)
        mID = CInt(TitleNo)
        mAct = [Enum].GetName(GetType(Title_No), TitleNo)
        If mAct Is Nothing Then mAct = [Enum].GetName(GetType(Title_No_SaleOffice), mID)
        If mAct Is Nothing Then mAct = CStr(mID)
        Dim T As New t_Ac_Title
        If T.IDExistAndFill(CLng(mID)) Then
            Fill(T.BoundDataRow)
        End If
    End Sub

    ''' <summary>
    ''' Builds the title from its Ac_Title row, so a book can load all its titles with one query.
    ''' </summary>
    Friend Sub New(ByVal R As DataRow)
        mID = CInt(R("Ac_Title_ID"))
        mAct = CStr(mID)
        Fill(R)
    End Sub

    ''' <summary>
    ''' Takes the columns the row has; columns the Ac_Title table of a database lacks keep their
    ''' defaults.
    ''' </summary>
    Private Sub Fill(ByVal R As DataRow)
        If R Is Nothing Then Exit Sub
        Dim C As DataColumnCollection = R.Table.Columns
        If C.Contains("Ac_Title") Then mAct = DC.Isnull(R("Ac_Title"), mAct)
        If C.Contains("Ac_IO") Then mIO = CInt(DC.Isnull(R("Ac_IO"), 0))
        If C.Contains("Entity") Then mEntity = CInt(DC.Isnull(R("Entity"), 0))
        If C.Contains("Entity_Name") Then mEntityName = DC.Isnull(R("Entity_Name"), "")
        If C.Contains("Positive") Then mPositive = CBool(DC.Isnull(R("Positive"), True))
        If C.Contains("Real_IO") Then mReal_IO = CBool(DC.Isnull(R("Real_IO"), False))
    End Sub

    Public ReadOnly Property ID As Integer
        Get
            Return mID
        End Get
    End Property

    ''' <summary>
    ''' The same number as a sale-office title.
    ''' </summary>
    Public ReadOnly Property ID_SO As Title_No_SaleOffice
        Get
            Return CType(mID, Title_No_SaleOffice)
        End Get
    End Property

    ''' <summary>
    ''' The title's name (Ac_Title.Ac_Title).
    ''' </summary>
    Public ReadOnly Property Act As String
        Get
            Return mAct
        End Get
    End Property

    Public ReadOnly Property IO As Integer
        Get
            Return mIO
        End Get
    End Property

    Public ReadOnly Property Entity As Integer
        Get
            Return mEntity
        End Get
    End Property

    Public ReadOnly Property EntityName As String
        Get
            Return mEntityName
        End Get
    End Property

    Public ReadOnly Property Positive As Boolean
        Get
            Return mPositive
        End Get
    End Property

    ''' <summary>
    ''' Goods really come into stock under this title.
    ''' </summary>
    Public ReadOnly Property Is_Real_In As Boolean
        Get
            Return mReal_IO AndAlso mIO = 1
        End Get
    End Property

    ''' <summary>
    ''' Goods really leave stock under this title.
    ''' </summary>
    Public ReadOnly Property Is_Real_Out As Boolean
        Get
            Return mReal_IO AndAlso mIO = -1
        End Get
    End Property

    Public Property Ac_Book As Ac_Book
        Get
            Return mAc_Book
        End Get
        Set(ByVal value As Ac_Book)
            mAc_Book = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return mAct
    End Function

#Region "Sale-office sheet rows"

    ''' <summary>
    ''' Books one row of a sale-office sheet into the book's ledger (Sheet.Ac_Book.Ac_Table) and
    ''' returns it. The row's quantity is stored as entered, with the title's direction in Ac_IO.
    ''' A row that brings goods in without a lot of its own (LotID 0 or empty) gets a new lot in the
    ''' business unit's lot table, numbered by the row's 批次 or t_Lot.NewLotNo, held for the
    ''' counterparty and with the row's status (101 when none). A row that names its lot books
    ''' against it, with that lot's status; an outgoing row without a lot (money titles) books none. The counterparty is OtherCF_ID when the caller has one,
    ''' else the sheet's. A row of a sheet without a delivery keeps Delivery_ID null. Ac_Left is the
    ''' counterparty's stock of the product version in that status after the row (the stock table's
    ''' triggers have applied it by then).
    ''' </summary>
    Public Function Inv_Pro_SO_Insert_Row(ByVal mop As Op, ByVal Sheet As Ac_Sheet, ByVal Dr As DataRow, ByVal Bu_ID As Integer, ByVal OtherCF_ID As Integer) As Ac_Row
        Dim Book As Ac_Book = Sheet.Ac_Book
        Dim Entity As Integer = If(OtherCF_ID <> 0, OtherCF_ID, Sheet.Entity)
        Dim Qty As Decimal = CDec(DC.Isnull(Dr("数量"), 0))
        Dim PS_ID As Integer = CInt(DC.Isnull(Dr("PS_ID"), 0))
        Dim IV_ID As Integer = CInt(DC.Isnull(Row_Value(Dr, "IV_ID"), 0))
        Dim LotID As Long = CLng(DC.Isnull(Row_Value(Dr, "LotID"), 0))
        Dim Status As Integer = CInt(DC.Isnull(Row_Value(Dr, "LotStatus_ID"), 0))
        Dim LotNo As String = CStr(DC.Isnull(Row_Value(Dr, "批次"), ""))
        Dim Lot_Table As String = Sheet.Bu.Lot_Table

        If LotID <= 0 AndAlso mIO = -1 Then
            If Status = 0 Then Status = CInt(LotStatus.正常使用)
        ElseIf LotID <= 0 Then
            If Status = 0 Then Status = CInt(LotStatus.正常使用)
            If LotNo = "" Then LotNo = t_Lot.NewLotNo(Lot_Table, Bu_ID, Book.ID, IV_ID, Sheet.Ac_Day)
            Dim L As New t_Lot(Lot_Table)
            L.f_LotNo = LotNo
            L.f_LotDate = Sheet.Ac_Day
            L.f_LotStatus_ID = Status
            L.f_IV_ID = IV_ID
            L.f_LotQty = Qty
            L.f_LotBu_ID = Bu_ID
            L.f_LotAc_Book_ID = CInt(Book.ID)
            L.f_LotSID = Sheet.SID
            L.f_Des_ID = Entity
            L.Insert(mop, Lot_Table)
            LotID = L.IDValue
        Else
            Dim L As New t_Lot(mop, Lot_Table, LotID)
            Status = L.f_LotStatus_ID
            LotNo = L.f_LotNo
        End If

        Dim Remark As String = CStr(DC.Isnull(Row_Value(Dr, "备注"), ""))
        Dim Unit As String = CStr(DC.Isnull(Row_Value(Dr, "单位"), ""))
        Dim Ac_ID As Long = mop.Insert(Book.Ac_Table,
            "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Entity,Ac_Entity_Name,LotID,Ac_RecordNo,Ac_Unit,Ac_Quantity,Ac_Remark,Item_ID,IV_ID,Product_ID,PS_ID,SID,Bu_ID,Status_ID,AcLotNo,Y,M,D,Sub_Entity_ID,Sub_Entity_Name,Delivery_ID",
            New Object() {Sheet.Ac_Day, mIO, mID, Entity, Sheet.EntityName, LotID, Sheet.Rno, Unit, Qty, Remark,
                          DC.Isnull(Row_Value(Dr, "Item_ID"), 0), IV_ID, DC.Isnull(Row_Value(Dr, "Product_ID"), 0), PS_ID, Sheet.SID, Bu_ID, Status, LotNo,
                          Sheet.Ac_Day.Year, Sheet.Ac_Day.Month, Sheet.Ac_Day.Day, Sheet.Sub_Entity_ID, Sheet.Sub_Entity_Name, If(Sheet.Delivery_ID > 0, CObj(Sheet.Delivery_ID), DBNull.Value)}, "Ac_ID", "")

        Update_Ac_Left(mop, Sheet, Ac_ID, Entity, PS_ID, Status)
        Return New Ac_Row(Ac_ID)
    End Function

    ''' <summary>
    ''' Removes an inbound row of the sheet. The lot it created goes with it once no other ledger row
    ''' uses the lot; the stock table's triggers refuse the delete when the lot has already left in
    ''' part, which aborts the whole operation.
    ''' </summary>
    Public Sub Inv_In_Delete_Row(ByVal mop As Op, ByVal Sheet As Ac_Sheet, ByVal Ac_ID As Long)
        Dim Book As Ac_Book = Sheet.Ac_Book
        Dim Ac As New t_Ac(mop, Book.Ac_Table)
        Dim dt As DataTable = Ac.SmartQuery(t_Ac.c_LotID, t_Ac.c_Ac_ID, Ac_ID)
        If dt.Rows.Count = 0 Then Exit Sub
        Dim LotID As Long = CLng(DC.Isnull(dt.Rows(0)(t_Ac.c_LotID), 0))
        mop.Delete(Book.Ac_Table, t_Ac.c_Ac_ID, Ac_ID, "")
        If LotID > 0 AndAlso Ac.SmartQuery(t_Ac.c_Ac_ID, t_Ac.c_LotID, LotID).Rows.Count = 0 Then
            mop.Delete(Sheet.Bu.Lot_Table, t_Lot.c_LotID, LotID, "")
        End If
    End Sub

    ''' <summary>
    ''' Removes an outbound row of the sheet; the stock table's triggers give the quantity back to
    ''' its lot.
    ''' </summary>
    Public Sub Inv_Out_Delete_Row(ByVal mop As Op, ByVal Sheet As Ac_Sheet, ByVal Ac_ID As Long)
        mop.Delete(Sheet.Ac_Book.Ac_Table, "Ac_ID", Ac_ID, "")
    End Sub

    ''' <summary>
    ''' Carries the sheet's header (date, record number, counterparty and its base) and the row's
    ''' remark onto an unchanged row of the sheet, whose quantity and lot stay as they are.
    ''' </summary>
    Public Sub Simple_Update_Row(ByVal mop As Op, ByVal Sheet As Ac_Sheet, ByVal Dr As DataRow)
        Dim Ac_ID As Long = CLng(DC.Isnull(Dr("Ac_ID"), 0))
        If Ac_ID <= 0 Then Exit Sub
        mop.Update(Sheet.Ac_Book.Ac_Table, "Ac_Date,Y,M,D,Ac_RecordNo,Ac_Entity_Name,Sub_Entity_ID,Sub_Entity_Name,Ac_Remark",
                   New Object() {Sheet.Ac_Day, Sheet.Ac_Day.Year, Sheet.Ac_Day.Month, Sheet.Ac_Day.Day, Sheet.Rno, Sheet.EntityName,
                                 Sheet.Sub_Entity_ID, Sheet.Sub_Entity_Name, DC.Isnull(Row_Value(Dr, "备注"), "")},
                   "Ac_ID", Ac_ID, "")
    End Sub

    ''' <summary>
    ''' Writes into the row the counterparty's stock of the product version in that status: the
    ''' stock rows of that version and status whose lots are held for the counterparty, summed.
    ''' </summary>
    Private Sub Update_Ac_Left(ByVal mop As Op, ByVal Sheet As Ac_Sheet, ByVal Ac_ID As Long, ByVal Entity As Integer, ByVal PS_ID As Integer, ByVal Status As Integer)
        Dim Held As New HashSet(Of Long)
        Dim dtLot As DataTable = (New t_Lot(mop, Sheet.Bu.Lot_Table)).SmartQuery(t_Lot.c_LotID, t_Lot.c_Des_ID, Entity)
        For i As Integer = 0 To dtLot.Rows.Count - 1
            Held.Add(CLng(dtLot.Rows(i)(t_Lot.c_LotID)))
        Next
        Dim dtInv As DataTable = (New t_Inv_Pro(mop, Sheet.Ac_Book.Inv_Table)).SmartQuery(t_Inv_Pro.c_LotID & "," & t_Inv_Pro.c_Inv_Qty, t_Inv_Pro.c_PS_ID & "," & t_Inv_Pro.c_Status_ID, New Object() {PS_ID, Status})
        Dim S As Decimal = 0
        For i As Integer = 0 To dtInv.Rows.Count - 1
            If Held.Contains(CLng(DC.Isnull(dtInv.Rows(i)(t_Inv_Pro.c_LotID), 0))) Then S += CDec(DC.Isnull(dtInv.Rows(i)(t_Inv_Pro.c_Inv_Qty), 0))
        Next
        mop.Update(Sheet.Ac_Book.Ac_Table, "Ac_Left", S, t_Ac.c_Ac_ID, Ac_ID, "")
    End Sub

    ''' <summary>
    ''' The row's value of a column the sheet's table may not have; Nothing when it has not.
    ''' </summary>
    Private Shared Function Row_Value(ByVal Dr As DataRow, ByVal Col As String) As Object
        If Dr.Table.Columns.Contains(Col) Then Return Dr(Col)
        Return Nothing
    End Function

#End Region

#Region "Title groups of the parts and finished goods books"

    ''' <summary>
    ''' "Ac_Title_ID In (...)" over the titles given, qualified with table T when T is not "".
    ''' </summary>
    Private Shared Function Title_In(ByVal T As String, ByVal ParamArray IDs() As Para_IDs) As String
        Dim L As New List(Of String)
        For Each i As Para_IDs In IDs
            L.Add(CStr(CInt(i)))
        Next
        Return If(T = "", "", T & ".") & "Ac_Title_ID In (" & String.Join(",", L) & ")"
    End Function

    ''' <summary>
    ''' Condition for the purchase receipts of a parts book.
    ''' </summary>
    Public Shared Function Get_Title_Purchase(ByVal T As String) As String
        Return Title_In(T, Para_IDs.采购收货, Para_IDs.挂帐采购, Para_IDs.进料非加工物料入库)
    End Function

    ''' <summary>
    ''' Condition for the receipts of processed (half-finished) parts.
    ''' </summary>
    Public Shared Function Get_Title_Half_Part_In() As String
        Return Title_In("", Para_IDs.加工件入库, Para_IDs.加工件车间作业入库)
    End Function

    ''' <summary>
    ''' Condition for the receipts of parts made in the own workshops.
    ''' </summary>
    Public Shared Function Get_Title_Self_Made(ByVal T As String) As String
        Return Title_In(T, Para_IDs.材料产品车间作业完成入库)
    End Function

    ''' <summary>
    ''' Condition for the other receipts of a parts book.
    ''' </summary>
    Public Shared Function Get_Title_Other_In() As String
        Return Title_In("", Para_IDs.其他入库, Para_IDs.其他入库至非定制仓, Para_IDs.材料非定置仓返回, Para_IDs.汇入仓库入库, Para_IDs.盘盈, Para_IDs.补偿贸易退回)
    End Function

    ''' <summary>
    ''' Condition for the issues of material to production.
    ''' </summary>
    Public Shared Function Get_Title_Manufacture_Out() As String
        Return Title_In("", Para_IDs.材料领用, Para_IDs.制令生产领料, Para_IDs.材料生产领用计件, Para_IDs.材料生产领用计件__记帐)
    End Function

    ''' <summary>
    ''' Condition for the issues of material to experiments.
    ''' </summary>
    Public Shared Function Get_Title_Experiment_Out() As String
        Return Title_In("", Para_IDs.材料试验领用)
    End Function

    ''' <summary>
    ''' Condition for the other issues of a parts book.
    ''' </summary>
    Public Shared Function Get_Title_Other_Out() As String
        Return Title_In("", Para_IDs.材料其他出库, Para_IDs.材料其他出库_记帐, Para_IDs.材料其它出库_直接送货, Para_IDs.材料换货出库, Para_IDs.材料换货出库_直接送货, Para_IDs.一般材收, Para_IDs.进料退回, Para_IDs.加工运输返回, Para_IDs.补偿贸易收回, Para_IDs.补偿贸易收回_记帐)
    End Function

    ''' <summary>
    ''' Condition for the finished goods received from production.
    ''' </summary>
    Public Shared Function Get_Title_Pro_ManuIn() As String
        Return Title_In("", Para_IDs.制令完工收货, Para_IDs.制令超量完工收货, Para_IDs.委外完工收货)
    End Function

    ''' <summary>
    ''' Condition for the other receipts of a finished goods book.
    ''' </summary>
    Public Shared Function Get_Title_Pro_OtherIn() As String
        Return Title_In("", Para_IDs.成品其它入库_记帐, Para_IDs.成品出货返回)
    End Function

    ''' <summary>
    ''' Condition for the other issues of a finished goods book.
    ''' </summary>
    Public Shared Function Get_Title_Pro_OtherOut() As String
        Return Title_In("", Para_IDs.成品其它出库_记帐, Para_IDs.成品出库_特殊, Para_IDs.成品出库_补偿贸易, Para_IDs.成品换货出库)
    End Function

#End Region

End Class
