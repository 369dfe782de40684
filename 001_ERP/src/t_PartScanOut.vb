''' <summary>Table: PartScanOut (t_PartScanOut)
''' Parts issued by scanning (the touch screens): one record per booked line, to a production line
''' or a department (Entity_ID) under parts-book title Ac_Title_ID (54 to a line, 56 to a department),
''' with the lot, place, box and ledger entry (Ac_ID). An instance also keeps the scan-out list of a
''' screen in its grid (BindToFg) and books it (Exe_WC_Out, Exe_Dep_Out).
''' </summary>
Public Partial Class t_PartScanOut
    Inherits BaseTable

    Public Const c_PSO_ID As String = "PSO_ID"
    Public Const c_Ac_Title_ID As String = "Ac_Title_ID"
    Public Const c_Entity_ID As String = "Entity_ID"
    Public Const c_Entity_Name As String = "Entity_Name"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_LotID As String = "LotID"
    Public Const c_Qty As String = "Qty"
    Public Const c_Ist_ID As String = "Ist_ID"
    Public Const c_Sub_Ist_ID As String = "Sub_Ist_ID"
    Public Const c_SMT_ID As String = "SMT_ID"
    Public Const c_SMM_ID As String = "SMM_ID"
    Public Const c_SMLI_ID As String = "SMLI_ID"
    Public Const c_Ac_ID As String = "Ac_ID"
    Public Const c_Iss_Moment As String = "Iss_Moment"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "PSO_ID,Ac_Title_ID,Entity_ID,Entity_Name,Bu_ID,Item_ID,IV_ID,LotID,Qty,Ist_ID,Sub_Ist_ID,SMT_ID,SMM_ID,SMLI_ID,Ac_ID,Iss_Moment"
    Public Const cl_Field_C As String = "PSO_ID,Ac_Title_ID,Entity_ID,Entity_Name,Bu_ID,Item_ID,IV_ID,LotID,Qty,Ist_ID,Sub_Ist_ID,SMT_ID,SMM_ID,SMLI_ID,Ac_ID,Iss_Moment"
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "PartScanOut"

    Private Shared ReadOnly mIDCol As String = c_PSO_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_PartScanOut; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"pso_id", "ac_title_id", "entity_id", "entity_name", "bu_id", "item_id", "iv_id", "lotid", "qty", "ist_id", "sub_ist_id", "smt_id", "smm_id", "smli_id", "ac_id", "iss_moment"})

#Region "固定代码"
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return cl_Dot2
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return cl_Dot2_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return cl_Dot4
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return cl_Dot4_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10 As String
        Get
            Return cl_Dot10
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return cl_Dot10_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return cl_Sum
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return cl_Sum_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            Return cl_Field
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return cl_Field_C
        End Get
    End Property

    Public Overrides Property Default_ConnectionString() As String
        Get
            Return mDefault_ConnectionString
        End Get
        Set(ByVal Value As String)
            mDefault_ConnectionString = Value
        End Set
    End Property

    Public Overrides Property Default_DataBase() As String
        Get
            Return mDefault_DataBase
        End Get
        Set(ByVal Value As String)
            mDefault_DataBase = Value
        End Set
    End Property

    ''' <summary>
    ''' The base constructors run before the field initialisers, so an empty name falls back to PartScanOut.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "PartScanOut"
            End If
            Return mTable
        End Get
    End Property

    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property

    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    Public Function GetColName(index As en_PartScanOut)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    Public Property f_PSO_ID() As Long
        Get
            Return MyBase.GetValue(c_PSO_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_PSO_ID, Value)
            NewDirtyCol(c_PSO_ID)
        End Set
    End Property
    Public Property f_Ac_Title_ID() As Integer
        Get
            Return MyBase.GetValue(c_Ac_Title_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Ac_Title_ID, Value)
            NewDirtyCol(c_Ac_Title_ID)
        End Set
    End Property
    Public Property f_Entity_ID() As Integer
        Get
            Return MyBase.GetValue(c_Entity_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Entity_ID, Value)
            NewDirtyCol(c_Entity_ID)
        End Set
    End Property
    Public Property f_Entity_Name() As String
        Get
            Return MyBase.GetValue(c_Entity_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Entity_Name, Value)
            NewDirtyCol(c_Entity_Name)
        End Set
    End Property
    Public Property f_Bu_ID() As Integer
        Get
            Return MyBase.GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    Public Property f_Item_ID() As Integer
        Get
            Return MyBase.GetValue(c_Item_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Item_ID, Value)
            NewDirtyCol(c_Item_ID)
        End Set
    End Property
    Public Property f_IV_ID() As Integer
        Get
            Return MyBase.GetValue(c_IV_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_IV_ID, Value)
            NewDirtyCol(c_IV_ID)
        End Set
    End Property
    Public Property f_LotID() As Long
        Get
            Return MyBase.GetValue(c_LotID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_LotID, Value)
            NewDirtyCol(c_LotID)
        End Set
    End Property
    Public Property f_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_Qty, Value)
            NewDirtyCol(c_Qty)
        End Set
    End Property
    Public Property f_Ist_ID() As Integer
        Get
            Return MyBase.GetValue(c_Ist_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Ist_ID, Value)
            NewDirtyCol(c_Ist_ID)
        End Set
    End Property
    Public Property f_Sub_Ist_ID() As Integer
        Get
            Return MyBase.GetValue(c_Sub_Ist_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Sub_Ist_ID, Value)
            NewDirtyCol(c_Sub_Ist_ID)
        End Set
    End Property
    Public Property f_SMT_ID() As Long
        Get
            Return MyBase.GetValue(c_SMT_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_SMT_ID, Value)
            NewDirtyCol(c_SMT_ID)
        End Set
    End Property
    Public Property f_SMM_ID() As Long
        Get
            Return MyBase.GetValue(c_SMM_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_SMM_ID, Value)
            NewDirtyCol(c_SMM_ID)
        End Set
    End Property
    Public Property f_SMLI_ID() As Long
        Get
            Return MyBase.GetValue(c_SMLI_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_SMLI_ID, Value)
            NewDirtyCol(c_SMLI_ID)
        End Set
    End Property
    Public Property f_Ac_ID() As Long
        Get
            Return MyBase.GetValue(c_Ac_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_Ac_ID, Value)
            NewDirtyCol(c_Ac_ID)
        End Set
    End Property
    Public Property f_Iss_Moment() As Date
        Get
            Return MyBase.GetValue(c_Iss_Moment)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Iss_Moment, Value)
            NewDirtyCol(c_Iss_Moment)
        End Set
    End Property
#End Region

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region

#Region "Booking"
    ''' <summary>Parts-book title of parts issued to a production line (as PartScanOut records them).</summary>
    Friend Const Title_To_Line As Integer = 54
    ''' <summary>Parts-book title of parts issued to a department (56 其它出).</summary>
    Friend Const Title_To_Department As Integer = 56

    ''' <summary>
    ''' The unit's parts book (Ac_Book_ID, Ac_Table of its active parts book); Nothing when the unit
    ''' has none.
    ''' </summary>
    Friend Shared Function Parts_Book(Bu_ID As Integer) As DataRow
        Return ERP_Sql.PRow("Select Top 1 Ac_Book_ID, Ac_Table From Bu_Ac Where Bu_ID=@p0 And Ac_Type=@p1 And IsNull(Active,1)=1 Order By Ac_Book_ID Desc",
                            Bu_ID, CInt(Ac_Book_Type.零部件帐))
    End Function

    ''' <summary>
    ''' Books Qty of a lot out of the unit's stock inside mop: an account sheet and an outgoing
    ''' entry in the parts book (under Title, to Entity; with the plan and issue line when given,
    ''' and the box), the quantity out of storage place Ist_ID / Sub_Ist_ID in the storage-area
    ''' stock, and out of the box and the boxes above it when a box is named. Returns the entry's Ac_ID.
    ''' </summary>
    Friend Shared Function Book_Out(mop As Op, Book As DataRow, Bu_ID As Integer, Title As Integer, Entity_ID As Integer, Entity_Name As String,
                                    Item_ID As Integer, IV_ID As Integer, LotID As Long, LotNo As String, Qty As Decimal, Unit As String,
                                    Ist_ID As Integer, Sub_Ist_ID As Integer, SMT_ID As Long, SMM_ID As Long, SMLI_ID As Long, Recorder As Integer,
                                    MPIWC_ID As Long, MPIWC_Iss As Long, Place As String) As Long
        Dim Now_ As Date = DC.Get_Db_Now()
        Dim SID As Long = mop.Insert("Account_Sheet", "IO,Date,Entity,Entity_Name,Title,Warehouse,Recorder,Account,Ac_Book_ID,Bu_ID,MPIWC_ID,Y,M,D",
                                     New Object() {-1, Now_, Entity_ID, Entity_Name, Title, Recorder, Recorder, Book("Ac_Table"), Book("Ac_Book_ID"),
                                                   Bu_ID, MPIWC_ID, Now_.Year, Now_.Month, Now_.Day}, "SID")
        Dim Ac_ID As Long = mop.Insert(CStr(Book("Ac_Table")),
            "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity,Item_ID,IV_ID,LotID,AcLotNo,Ac_Entity,Ac_Entity_Name,Ac_Unit,Recorder,SID,Status_ID,SA_Des,Y,M,D,MPIWC_ID,MPIWC_Iss,SMLI_ID,SMM_ID,SMT_ID",
            New Object() {Now_, -1, Title, Qty, Item_ID, IV_ID, LotID, LotNo, Entity_ID, Entity_Name, Unit, Recorder, SID, CInt(LotStatus.良品), Place,
                          Now_.Year, Now_.Month, Now_.Day, MPIWC_ID, MPIWC_Iss, SMLI_ID, SMM_ID, SMT_ID}, "Ac_ID")
        Dim S2 As New t_Account_Storage_Part2_Definition(mop, CLng(Bu_ID))
        If DC.NotNull(S2.f_Table_Storage_Inv) <> "" Then
            Dim IO As New t_Account_Storage_Part2_IO(S2.f_Table_Storage_Account)
            IO.Fill_All(Item_ID, IV_ID, Ac_ID, LotID, Qty, Ist_ID, Sub_Ist_ID, -1, 0, Bu_ID, 4)
            t_Account_Storage_Part2_Definition.Book(mop, S2, IO)
        End If
        If SMT_ID > 0 OrElse SMM_ID > 0 OrElse SMLI_ID > 0 Then
            Dim Def As New t_Bu_Part_Box_Definition(CLng(Bu_ID))
            If Def.f_Bu_ID > 0 Then Def.Take_Out(mop, SMT_ID, SMM_ID, SMLI_ID, Qty, Ac_ID)
        End If
        Return Ac_ID
    End Function
#End Region

#Region "Scan-out list"
    ''' <summary>
    ''' Binds fg to an empty scan-out list: one row per scanned box or stock label, with the
    ''' receiver (Entity_ID, 领用方), the item, lot, place, quantity (数量, at most MaxInv), and
    ''' 签收时间 / 签收 once the receiver has confirmed it and it is booked.
    ''' </summary>
    Public Sub BindToFg(fg As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim dt As New DataTable
        For Each C In New String() {"包装形式", "领用方", "图号", "名称", "规格", "版本", "批次", "库位", "单位"}
            dt.Columns.Add(C, GetType(String))
        Next
        For Each C In New String() {"SMT_ID", "SMM_ID", "SMLI_ID", "LotID"}
            dt.Columns.Add(C, GetType(Long))
        Next
        For Each C In New String() {"Bu_ID", "Entity_ID", "Item_ID", "IV_ID", "Ist_ID", "Sub_Ist_ID", "No"}
            dt.Columns.Add(C, GetType(Integer))
        Next
        dt.Columns.Add("数量", GetType(Decimal))
        dt.Columns.Add("MaxInv", GetType(Decimal))
        dt.Columns.Add("签收时间", GetType(Date))
        dt.Columns.Add("签收", GetType(Boolean)).DefaultValue = False
        fg.DataSource = dt
        fg.AllowEditing = False
        For Each C In New String() {"SMT_ID", "SMM_ID", "SMLI_ID", "LotID", "Bu_ID", "Entity_ID", "Item_ID", "IV_ID", "Ist_ID", "Sub_Ist_ID", "MaxInv"}
            If fg.Cols(C) IsNot Nothing Then fg.Cols(C).Visible = False
        Next
    End Sub

    ''' <summary>
    ''' Adds the box or stock line a scanned label names (lot package, middle box, top box or a
    ''' stock label of frmPrintLotLabel) for receiver Entity_ID of unit Bu_ID, with all that is
    ''' left in it. A label of another kind, a box not in the unit's stock, frozen, empty or
    ''' already listed, is refused with a message.
    ''' </summary>
    Public Sub Warehouse_Process_Input_Load(fg As C1.Win.C1FlexGrid.C1FlexGrid, Bu_ID As Integer, Entity_ID As Integer, Entity_Name As String, X As String)
        Dim dt As DataTable = fg.DataSource
        If dt Is Nothing Then Exit Sub
        Dim Def As New t_Bu_Part_Box_Definition(CLng(Bu_ID))
        Dim SMT As Long, SMM As Long, SMLI As Long, Box_Name As String = "", No As Integer
        Dim Item_ID As Integer, IV_ID As Integer, LotID As Long, Ist As Integer, SubIst As Integer, Qty As Decimal, Freezed As Boolean
        Dim Li = RaldatecBarcode.DeCode_Supplier_Manu_Lot_Package(X)
        Dim LM = RaldatecBarcode.DeCode_Supplier_Manu_Middle_Box(X)
        Dim LT = RaldatecBarcode.DeCode_Supplier_Manu_Top_Box(X)
        Dim V = RaldatecBarcode.Decode_Old_Inv_VC(X)
        If Li IsNot Nothing AndAlso Def.f_Bu_ID > 0 Then
            Dim B = Def.Get_Box_Inv_Info(Li)
            If B.IDValue <= 0 Then MsgBox(Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Err_Box_Inv_Not_In_Stock), , "扫描出库") : Exit Sub
            SMT = B.f_SMT_ID : SMM = B.f_SMM_ID : SMLI = B.f_SMLI_ID : Box_Name = B.f_Box_Name : No = B.f_No
            Item_ID = B.f_Item_ID : IV_ID = B.f_IV_ID : LotID = B.f_LotID : Ist = B.f_Ist_ID : SubIst = B.f_Sub_Ist_ID : Qty = B.f_Left_Qty : Freezed = B.f_Freezed
        ElseIf LM IsNot Nothing AndAlso Def.f_Bu_ID > 0 Then
            Dim B = Def.Get_Box_Inv_Info(LM)
            If B.IDValue <= 0 Then MsgBox(Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Err_Box_Inv_Not_In_Stock), , "扫描出库") : Exit Sub
            SMT = B.f_SMT_ID : SMM = B.f_SMM_ID : Box_Name = B.f_Box_Name : No = B.f_No
            Item_ID = B.f_Item_ID : IV_ID = B.f_IV_ID : LotID = B.f_LotID : Ist = B.f_Ist_ID : SubIst = B.f_Sub_Ist_ID : Qty = B.f_Left_Qty : Freezed = B.f_Freezed
        ElseIf LT IsNot Nothing AndAlso Def.f_Bu_ID > 0 Then
            Dim B = Def.Get_Box_Inv_Info(LT)
            If B.IDValue <= 0 Then MsgBox(Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Err_Box_Inv_Not_In_Stock), , "扫描出库") : Exit Sub
            SMT = B.f_SMT_ID : Box_Name = B.f_Box_Name : No = B.f_No
            Item_ID = B.f_Item_ID : IV_ID = B.f_IV_ID : LotID = B.f_LotID : Ist = B.f_Ist_ID : SubIst = B.f_Sub_Ist_ID : Qty = B.f_Left_Qty : Freezed = B.f_Freezed
        ElseIf V IsNot Nothing Then
            Dim S2 As New t_Account_Storage_Part2_Definition(CLng(Bu_ID))
            If DC.NotNull(S2.f_Table_Storage_Inv) = "" Then Exit Sub
            Box_Name = "库存标签"
            IV_ID = V.f_IV_ID : LotID = V.f_LotID : Ist = V.f_IST_ID : SubIst = V.f_Sub_IST_ID
            Item_ID = New t_Item_Version(CLng(IV_ID)).f_Item_ID
            Qty = t_Account_Storage_Part2_Inv.Get_Ist_Lot_Inv(S2, V)
        Else
            MsgBox(Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.格式错误), , "扫描出库")
            Exit Sub
        End If
        If Freezed Then MsgBox("此包装已经封存，不可出库。", , "扫描出库") : Exit Sub
        If Qty <= 0 Then MsgBox(Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Err_Box_Inv_Not_In_Stock), , "扫描出库") : Exit Sub
        For Each r As DataRow In dt.Rows
            If r.RowState <> DataRowState.Deleted AndAlso CLng(r("SMT_ID")) = SMT AndAlso CLng(r("SMM_ID")) = SMM AndAlso CLng(r("SMLI_ID")) = SMLI AndAlso
               CLng(r("LotID")) = LotID AndAlso CInt(r("Ist_ID")) = Ist AndAlso CInt(r("Sub_Ist_ID")) = SubIst Then
                MsgBox("此包装已在清单中。", , "扫描出库") : Exit Sub
            End If
        Next
        Dim I As New t_Item(CLng(Item_ID))
        Dim IVx As New t_Item_Version(CLng(IV_ID))
        Dim L As New t_Lot(LotID)
        Dim Row As DataRow = dt.NewRow
        Row("包装形式") = Box_Name : Row("领用方") = Entity_Name
        Row("图号") = I.f_Item_DrawNo : Row("名称") = I.f_Item_Name : Row("规格") = I.f_Item_Spec2 : Row("版本") = IVx.f_Item_Version
        Row("批次") = L.f_LotNo : Row("单位") = I.f_Item_Unit
        Row("库位") = If(SubIst > 0, New t_Item_Storage_Sub(CLng(SubIst)).Get_Full_Name, If(Ist > 0, New t_Item_Storage(CLng(Ist)).Get_Full_Name, ""))
        Row("SMT_ID") = SMT : Row("SMM_ID") = SMM : Row("SMLI_ID") = SMLI : Row("LotID") = LotID
        Row("Bu_ID") = Bu_ID : Row("Entity_ID") = Entity_ID : Row("Item_ID") = Item_ID : Row("IV_ID") = IV_ID
        Row("Ist_ID") = Ist : Row("Sub_Ist_ID") = SubIst : Row("No") = No
        Row("数量") = Qty : Row("MaxInv") = Qty : Row("签收") = False
        dt.Rows.Add(Row)
        fg.Row = fg.Rows.Count - 1
    End Sub

    ''' <summary>
    ''' Lets the user lower the quantity of the current row (at most what is left in the box); a
    ''' booked row keeps its quantity.
    ''' </summary>
    Public Sub Change_Qty(fg As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim R As DataRow = Current(fg)
        If R Is Nothing Then Exit Sub
        If CBool(R("签收")) Then MsgBox("已发物料不可修改数量。") : Exit Sub
        Dim f As New frmInputNumberBig(CStr(R("数量")))
        f.StartPosition = FormStartPosition.CenterScreen
        If f.ShowDialog() = DialogResult.OK AndAlso IsNumeric(f.Get_Input_Text) Then
            Dim q As Decimal = CDec(f.Get_Input_Text)
            If q > 0 AndAlso q <= CDec(R("MaxInv")) Then
                R("数量") = q
            Else
                MsgBox("输入数量(" & f.Get_Input_Text & ")超出库存值(" & R("MaxInv") & ")。", MsgBoxStyle.Critical, "扫描出库")
            End If
        End If
    End Sub
    Private Shared Function Current(fg As C1.Win.C1FlexGrid.C1FlexGrid) As DataRow
        If fg.Row < fg.Rows.Fixed OrElse fg.Row >= fg.Rows.Count Then Return Nothing
        Dim V = fg.Rows(fg.Row).DataSource
        If TypeOf V Is DataRowView Then Return DirectCast(V, DataRowView).Row
        Return Nothing
    End Function

    ''' <summary>Makes the row of the box a scanned label names the current row (when it is listed).</summary>
    Public Sub Warehouse_Process_Input_Locate(fg As C1.Win.C1FlexGrid.C1FlexGrid, X As String)
        Dim Li = RaldatecBarcode.DeCode_Supplier_Manu_Lot_Package(X)
        Dim LM = RaldatecBarcode.DeCode_Supplier_Manu_Middle_Box(X)
        Dim LT = RaldatecBarcode.DeCode_Supplier_Manu_Top_Box(X)
        For i As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            Dim V = fg.Rows(i).DataSource
            If Not TypeOf V Is DataRowView Then Continue For
            Dim R As DataRow = DirectCast(V, DataRowView).Row
            If (Li IsNot Nothing AndAlso CLng(R("SMLI_ID")) = Li.f_SMLI_ID) OrElse
               (LM IsNot Nothing AndAlso CLng(R("SMLI_ID")) = 0 AndAlso CLng(R("SMM_ID")) = LM.f_SMM_ID) OrElse
               (LT IsNot Nothing AndAlso CLng(R("SMLI_ID")) = 0 AndAlso CLng(R("SMM_ID")) = 0 AndAlso CLng(R("SMT_ID")) = LT.f_SMT_ID) Then
                fg.Row = i
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' The receiver confirms (by scanning its own label) the rows listed for it: each one not
    ''' confirmed yet gets 签收时间 now.
    ''' </summary>
    Public Sub Process_Entity_Confirm(fg As C1.Win.C1FlexGrid.C1FlexGrid, Entity_ID As Integer)
        Dim dt As DataTable = fg.DataSource
        If dt Is Nothing Then Exit Sub
        Dim N As Date = DC.Get_Db_Now()
        For Each R As DataRow In dt.Rows
            If R.RowState <> DataRowState.Deleted AndAlso CInt(R("Entity_ID")) = Entity_ID AndAlso IsDBNull(R("签收时间")) Then R("签收时间") = N
        Next
        fg.Refresh()
    End Sub

    ''' <summary>Books every confirmed row to the production line it is listed for (title 54).</summary>
    Public Sub Exe_WC_Out(fg As C1.Win.C1FlexGrid.C1FlexGrid)
        Exe_Out(fg, Title_To_Line, Nothing)
    End Sub
    ''' <summary>
    ''' Books every confirmed row to the line of plan MW, as issue lines of one signed issue sheet
    ''' of the plan (t_MPI_WC.op_Warehouse_Iss_To_MPI_Wc).
    ''' </summary>
    Public Sub Exe_WC_Out(MW As t_MPI_WC, fg As C1.Win.C1FlexGrid.C1FlexGrid)
        Exe_Out(fg, Title_To_Line, MW)
    End Sub
    ''' <summary>
    ''' Books every row not booked yet to the department it is listed for (title 56). The department
    ''' screen (frmTouchSheet_OutForDep) has no signing step: the department chosen there and its
    ''' 确认出库 stand for it, so a row without 签收时间 is signed now.
    ''' </summary>
    Public Sub Exe_Dep_Out(fg As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim dt As DataTable = fg.DataSource
        If dt Is Nothing Then Exit Sub
        Dim N As Date = DC.Get_Db_Now()
        For Each R As DataRow In dt.Rows
            If R.RowState <> DataRowState.Deleted AndAlso IsDBNull(R("签收时间")) Then R("签收时间") = N
        Next
        Exe_Out(fg, Title_To_Department, Nothing)
    End Sub

    ''' <summary>
    ''' Books each row that is confirmed (签收时间) and not booked yet, each in its own
    ''' transaction, records it in PartScanOut and sets 签收; a row that fails stays unbooked and
    ''' is named in a message.
    ''' </summary>
    Private Sub Exe_Out(fg As C1.Win.C1FlexGrid.C1FlexGrid, Title As Integer, MW As t_MPI_WC)
        Dim dt As DataTable = fg.DataSource
        If dt Is Nothing Then Exit Sub
        Dim Issuer As Integer = 0, Issuer_Name As String = ""
        Get_Issuer(Issuer, Issuer_Name)
        Dim SH As t_MPIWC_ISS_Sheet = Nothing
        Dim n As Integer = 0
        For Each R As DataRow In dt.Rows
            n += 1
            If R.RowState = DataRowState.Deleted OrElse IsDBNull(R("签收时间")) OrElse CBool(R("签收")) Then Continue For
            Dim Ok As Boolean
            If MW IsNot Nothing Then
                If SH Is Nothing Then SH = New t_MPIWC_ISS_Sheet With {.f_Bu_ID = MW.f_Bu_ID, .f_WC_ID = MW.f_WC_ID, .f_MPIWC_ID = MW.IDValue, .f_ISS_Moment = CDate(R("签收时间")),
                                                                        .f_Issuer = Issuer, .f_Issuer_name = Issuer_Name}
                Dim I As New t_MPIWC_ISS With {.f_Bu_ID = MW.f_Bu_ID, .f_WC_ID = MW.f_WC_ID, .f_MPIWC_ID = MW.IDValue, .f_Item_ID = CInt(R("Item_ID")), .f_IV_ID = CInt(R("IV_ID")),
                                               .f_LotID = CLng(R("LotID")), .f_LotNo = DC.NotNull(R("批次")), .f_Ist_ID = CInt(R("Ist_ID")), .f_Sub_Ist_ID = CInt(R("Sub_Ist_ID")),
                                               .f_Qty = CDec(R("数量")), .f_Unit = DC.NotNull(R("单位")), .f_SMT_ID = CLng(R("SMT_ID")), .f_SMM_ID = CLng(R("SMM_ID")),
                                               .f_SMLI_ID = CLng(R("SMLI_ID")), .f_No = CInt(R("No")), .f_Box_Name = DC.NotNull(R("包装形式")), .f_ISS_Moment = CDate(R("签收时间")),
                                               .f_Accepted_Moment = CDate(R("签收时间")), .f_Issuer = Issuer, .f_Issuer_name = Issuer_Name}
                Dim O As Op = t_MPI_WC.Issue(MW, SH, I, CLng(R("SMT_ID")), CLng(R("SMM_ID")), CLng(R("SMLI_ID")))
                Ok = O IsNot Nothing AndAlso Record(R, Title, CLng(O.OP_Result))
            Else
                Ok = Book_Row(R, Title, Issuer)
            End If
            If Ok Then
                R("签收") = True
            Else
                MsgBox("第" & n & "行，没有成功出库，请重新执行。", , "扫描出库")
            End If
        Next
        fg.Refresh()
    End Sub
    Private Function Book_Row(R As DataRow, Title As Integer, Issuer As Integer) As Boolean
        Dim Bu_ID As Integer = CInt(R("Bu_ID"))
        Dim Book As DataRow = Parts_Book(Bu_ID)
        If Book Is Nothing Then Return False
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "t_PartScanOut", False, False, "")
            Dim Ac_ID As Long = Book_Out(mop, Book, Bu_ID, Title, CInt(R("Entity_ID")), DC.NotNull(R("领用方")), CInt(R("Item_ID")), CInt(R("IV_ID")), CLng(R("LotID")),
                                         DC.NotNull(R("批次")), CDec(R("数量")), DC.NotNull(R("单位")), CInt(R("Ist_ID")), CInt(R("Sub_Ist_ID")),
                                         CLng(R("SMT_ID")), CLng(R("SMM_ID")), CLng(R("SMLI_ID")), Issuer, 0, 0, DC.NotNull(R("库位")))
            Insert_Record(mop, R, Title, Ac_ID)
            mop.Commit()
            Return True
        Catch ex As Exception
            Op.AfterFail(mop)
            Return False
        End Try
    End Function
    ''' <summary>The PartScanOut record of a row booked through a plan (its own small transaction).</summary>
    Private Function Record(R As DataRow, Title As Integer, Ac_ID As Long) As Boolean
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "t_PartScanOut", False, False, "")
            Insert_Record(mop, R, Title, Ac_ID)
            mop.Commit()
            Return True
        Catch ex As Exception
            Op.AfterFail(mop)
            Return False
        End Try
    End Function
    Private Shared Sub Insert_Record(mop As Op, R As DataRow, Title As Integer, Ac_ID As Long)
        Dim P As New t_PartScanOut
        P.f_Ac_Title_ID = Title
        P.f_Entity_ID = CInt(R("Entity_ID"))
        P.f_Entity_Name = DC.NotNull(R("领用方"))
        P.f_Bu_ID = CInt(R("Bu_ID"))
        P.f_Item_ID = CInt(R("Item_ID"))
        P.f_IV_ID = CInt(R("IV_ID"))
        P.f_LotID = CLng(R("LotID"))
        P.f_Qty = CDec(R("数量"))
        P.f_Ist_ID = CInt(R("Ist_ID"))
        P.f_Sub_Ist_ID = CInt(R("Sub_Ist_ID"))
        P.f_SMT_ID = CLng(R("SMT_ID"))
        P.f_SMM_ID = CLng(R("SMM_ID"))
        P.f_SMLI_ID = CLng(R("SMLI_ID"))
        P.f_Ac_ID = Ac_ID
        P.f_Iss_Moment = CDate(R("签收时间"))
        P.Insert(mop)
    End Sub
    ''' <summary>
    ''' The signed-in user who issues; given by t_PartScanOut.Issuer.vb, which knows the session
    ''' (ERP_RALDATEC.theRole). Without it the issuer stays 0.
    ''' </summary>
    Partial Private Sub Get_Issuer(ByRef HR_ID As Integer, ByRef HR_Name As String)
    End Sub
    Private Shared Function Get_Label_Err(E As t_Bu_Part_Box_Definition.Label_Err) As String
        Return t_Bu_Part_Box_Definition.Get_Label_Err(E)
    End Function
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_PartScanOut
        e_PSO_ID = 0
        e_Ac_Title_ID
        e_Entity_ID
        e_Entity_Name
        e_Bu_ID
        e_Item_ID
        e_IV_ID
        e_LotID
        e_Qty
        e_Ist_ID
        e_Sub_Ist_ID
        e_SMT_ID
        e_SMM_ID
        e_SMLI_ID
        e_Ac_ID
        e_Iss_Moment
    End Enum
#End Region
End Class
