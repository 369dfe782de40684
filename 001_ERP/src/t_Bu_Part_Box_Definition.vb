''' <summary>Table: Bu_Part_Box_Definition (t_Bu_Part_Box_Definition)
''' One row per business unit: the names of the unit's box stock tables (basic, middle, top)
''' and of their movement (IO) tables. Bu.Part_Box_Definition holds the unit's row.
''' </summary>
Public Class t_Bu_Part_Box_Definition
    Inherits BaseTable

    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Bu_Part_Box_Basic As String = "Bu_Part_Box_Basic"
    Public Const c_Bu_Part_Box_Middle As String = "Bu_Part_Box_Middle"
    Public Const c_Bu_Part_Box_Top As String = "Bu_Part_Box_Top"
    Public Const c_Bu_Part_Box_Basic_IO As String = "Bu_Part_Box_Basic_IO"
    Public Const c_Bu_Part_Box_Middle_IO As String = "Bu_Part_Box_Middle_IO"
    Public Const c_Bu_Part_Box_Top_IO As String = "Bu_Part_Box_Top_IO"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "Bu_ID,Bu_Part_Box_Basic,Bu_Part_Box_Middle,Bu_Part_Box_Top,Bu_Part_Box_Basic_IO,Bu_Part_Box_Middle_IO,Bu_Part_Box_Top_IO"
    Public Const cl_Field_C As String = "Bu_ID,Bu_Part_Box_Basic,Bu_Part_Box_Middle,Bu_Part_Box_Top,Bu_Part_Box_Basic_IO,Bu_Part_Box_Middle_IO,Bu_Part_Box_Top_IO"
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
    Dim mTable As String = "Bu_Part_Box_Definition"

    Private Shared ReadOnly mIDCol As String = c_Bu_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Bu_Part_Box_Definition; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"bu_id", "bu_part_box_basic", "bu_part_box_middle", "bu_part_box_top", "bu_part_box_basic_io", "bu_part_box_middle_io", "bu_part_box_top_io"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Bu_Part_Box_Definition.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Bu_Part_Box_Definition"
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

    Public Function GetColName(index As en_Bu_Part_Box_Definition)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    Public Property f_Bu_ID() As Integer
        Get
            Return MyBase.GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    Public Property f_Bu_Part_Box_Basic() As String
        Get
            Return MyBase.GetValue(c_Bu_Part_Box_Basic)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Bu_Part_Box_Basic, Value)
            NewDirtyCol(c_Bu_Part_Box_Basic)
        End Set
    End Property
    Public Property f_Bu_Part_Box_Middle() As String
        Get
            Return MyBase.GetValue(c_Bu_Part_Box_Middle)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Bu_Part_Box_Middle, Value)
            NewDirtyCol(c_Bu_Part_Box_Middle)
        End Set
    End Property
    Public Property f_Bu_Part_Box_Top() As String
        Get
            Return MyBase.GetValue(c_Bu_Part_Box_Top)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Bu_Part_Box_Top, Value)
            NewDirtyCol(c_Bu_Part_Box_Top)
        End Set
    End Property
    Public Property f_Bu_Part_Box_Basic_IO() As String
        Get
            Return MyBase.GetValue(c_Bu_Part_Box_Basic_IO)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Bu_Part_Box_Basic_IO, Value)
            NewDirtyCol(c_Bu_Part_Box_Basic_IO)
        End Set
    End Property
    Public Property f_Bu_Part_Box_Middle_IO() As String
        Get
            Return MyBase.GetValue(c_Bu_Part_Box_Middle_IO)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Bu_Part_Box_Middle_IO, Value)
            NewDirtyCol(c_Bu_Part_Box_Middle_IO)
        End Set
    End Property
    Public Property f_Bu_Part_Box_Top_IO() As String
        Get
            Return MyBase.GetValue(c_Bu_Part_Box_Top_IO)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Bu_Part_Box_Top_IO, Value)
            NewDirtyCol(c_Bu_Part_Box_Top_IO)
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
    ''' <summary>
    ''' The first definition whose comma-listed fields equal the values, by position (empty when
    ''' there is none).
    ''' </summary>
    Public Sub New(WhereField As String, WhereFieldValue() As Object)
        MyBase.New(WhereField, WhereFieldValue)
    End Sub
#End Region

#Region "Shared"
    ''' <summary>
    ''' Every unit's definition, keyed by Bu_ID (Company.Load_Bus hands the dictionary to Bus).
    ''' </summary>
    Public Shared Function LoadAll() As Dictionary(Of Integer, t_Bu_Part_Box_Definition)
        Dim RTV As New Dictionary(Of Integer, t_Bu_Part_Box_Definition)
        Dim dt As DataTable = DC.GetTable("Select * From Bu_Part_Box_Definition", True)
        For Each dr As DataRow In dt.Rows
            Dim D As New t_Bu_Part_Box_Definition(dr)
            RTV(D.f_Bu_ID) = D
        Next
        Return RTV
    End Function

    ''' <summary>
    ''' The message shown to the user for a label check result. Members that name the same fault
    ''' (an English and a Chinese name, or an older name) give the same text.
    ''' </summary>
    Public Shared Function Get_Label_Err(Err As Label_Err) As String
        Select Case Err
            Case Label_Err.资料正常
                Return "标签资料正常。"
            Case Label_Err.Invalid_Label, Label_Err.非法标签, Label_Err.不是合法包装标签, Label_Err.Not_A_Legal_Label, Label_Err.Get_Label_Err_Box_Fake
                Return "不是合法的包装标签。"
            Case Label_Err.Not_Exist, Label_Err.未登记的包装标签, Label_Err.Get_Label_Err_Box_Non_Exist, Label_Err.Package_Not_Exist
                Return "包装标签未登记，系统中不存在此包装。"
            Case Label_Err.不是最小包装, Label_Err.Get_Masagara, Label_Err.Must_Pick_Up_As_LI
                Return "不是最小包装，请扫描最小包装标签。"
            Case Label_Err.无有效标签
                Return "没有有效的标签。"
            Case Label_Err.格式错误, Label_Err.Scan_NG
                Return "标签格式错误，扫描失败。"
            Case Label_Err.Err_Box_Inv_Not_In_Stock
                Return "此包装不在库存中。"
            Case Label_Err.Inv_Info_Null
                Return "此包装没有库存资料。"
            Case Label_Err.No_WH_At_All
                Return "此包装从未入库。"
            Case Label_Err.Already_In_Box
                Return "此包装已装入其他包装。"
        End Select
        Return Err.ToString
    End Function
#End Region

#Region "Box stock"
    ''' <summary>
    ''' The stock row of a lot package in this unit's basic box table (empty when the package
    ''' was never put into stock).
    ''' </summary>
    Public Function Get_Box_Inv_Info(Li As t_Supplier_Manu_Lot_Item) As t_Bu_Part_Box_Basic
        Return New t_Bu_Part_Box_Basic(f_Bu_Part_Box_Basic, Li.f_SMLI_ID)
    End Function
    ''' <summary>The stock row of a middle box in this unit's middle box table.</summary>
    Public Function Get_Box_Inv_Info(LM As t_Supplier_Manu_Middle_Box) As t_Bu_Part_Box_Middle
        Return New t_Bu_Part_Box_Middle(f_Bu_Part_Box_Middle, LM.f_SMM_ID)
    End Function
    ''' <summary>The stock row of a top box (pallet) in this unit's top box table.</summary>
    Public Function Get_Box_Inv_Info(LT As t_Supplier_Manu_Top_Box) As t_Bu_Part_Box_Top
        Return New t_Bu_Part_Box_Top(f_Bu_Part_Box_Top, LT.f_SMT_ID)
    End Function

    ''' <summary>
    ''' Packages of one item version still in stock (left quantity above zero), with their
    ''' original and left quantity.
    ''' </summary>
    Public Function dtLoad_Inv_IV(IV_ID As Integer) As DataTable
        Return ERP_Sql.PTable(Sql_Inv() & " And B.IV_ID=@p0 Order By B.LotID, B.No", IV_ID)
    End Function
    ''' <summary>
    ''' The packages of this unit still in stock, summed by storage place and item version: Ist_ID,
    ''' Sub_Ist_ID, IV_ID, Item_ID and 盒装库存 (their left quantity), as Bu.Get_Part_Inv_Old_New
    ''' gives 新包装库存 by place.
    ''' </summary>
    Public Function dtLoad_Inv_All() As DataTable
        Return ERP_Sql.PTable("Select IsNull(B.Ist_ID,0) As Ist_ID, IsNull(B.Sub_Ist_ID,0) As Sub_Ist_ID, B.IV_ID, B.Item_ID, Sum(B.Left_Qty) As 盒装库存 " &
                              "From [" & f_Bu_Part_Box_Basic & "] As B Where B.Left_Qty>0 " &
                              "Group By IsNull(B.Ist_ID,0), IsNull(B.Sub_Ist_ID,0), B.IV_ID, B.Item_ID Order By B.IV_ID")
    End Function
    Private Function Sql_Inv() As String
        Return "Select B.SMLI_ID, B.SMM_ID, B.SMT_ID, B.LotID, B.Item_ID, B.IV_ID, B.Box_Name As 包装, B.No As 序号, B.ManuLot As 生产批号, " &
               "S.Ist_Name As 区域, SS.Ist_Name As 单元, B.Box_Qty As 原始数, B.Left_Qty As 剩余数 " &
               "From [" & f_Bu_Part_Box_Basic & "] As B " &
               "Left Join Item_Storage As S On S.Ist_ID=B.Ist_ID " &
               "Left Join Item_Storage_Sub As SS On SS.Sub_Ist_ID=B.Sub_Ist_ID " &
               "Where B.Left_Qty>0 "
    End Function

    ''' <summary>
    ''' Takes a whole top box (pallet) out of stock: every basic, middle and top box under it
    ''' gets an outgoing movement of its left quantity and is left empty.
    ''' </summary>
    Public Sub Box_AdjustOut(SMT As t_Supplier_Manu_Top_Box)
        Dim Top As t_Bu_Part_Box_Top = Get_Box_Inv_Info(SMT)
        Box_AdjustOut(SMT, Top.f_Left_Qty)
    End Sub
    ''' <summary>
    ''' Takes Qty (at most what is left in it) out of a top box, in one transaction (see Take_Out).
    ''' </summary>
    Public Sub Box_AdjustOut(SMT As t_Supplier_Manu_Top_Box, Qty As Decimal)
        Qty = Math.Min(Qty, Get_Box_Inv_Info(SMT).f_Left_Qty)
        If Qty <= 0 Then Exit Sub
        Dim mop As New Op(0, "Box_AdjustOut", False, False, "")
        Try
            Take_Out(mop, SMT.f_SMT_ID, 0, 0, Qty, 0)
            mop.Commit()
        Catch ex As Exception
            Op.AfterFail(mop)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Takes a whole lot package out of stock: it gets an outgoing movement of its left quantity and is left empty;
    ''' the middle and top boxes it is in lose as much.
    ''' </summary>
    Public Sub Box_AdjustOut(SMLI As t_Supplier_Manu_Lot_Item)
        Box_AdjustOut(SMLI, Get_Box_Inv_Info(SMLI).f_Left_Qty)
    End Sub
    ''' <summary>
    ''' Takes Qty (at most what is left in it) out of a lot package, in one transaction (see Take_Out).
    ''' </summary>
    Public Sub Box_AdjustOut(SMLI As t_Supplier_Manu_Lot_Item, Qty As Decimal)
        Qty = Math.Min(Qty, Get_Box_Inv_Info(SMLI).f_Left_Qty)
        If Qty <= 0 Then Exit Sub
        Dim mop As New Op(0, "Box_AdjustOut", False, False, "")
        Try
            Take_Out(mop, 0, 0, SMLI.f_SMLI_ID, Qty, 0)
            mop.Commit()
        Catch ex As Exception
            Op.AfterFail(mop)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Takes Qty out of the box named by its top, middle and lot package IDs (the levels below
    ''' it 0), inside the caller's transaction. The quantity comes out of the lot packages in it
    ''' in label order (each up to what is left in it), or out of the package itself; every middle
    ''' and top box above a package loses what its packages gave. A box without package records
    ''' loses the quantity itself. Each change is an outgoing row (Ac_IO -1, linked to ledger entry
    ''' Ac_ID) in the matching IO table, and a box with nothing left is marked Empty. More than is
    ''' left is refused.
    ''' </summary>
    Friend Sub Take_Out(mop As Op, SMT_ID As Long, SMM_ID As Long, SMLI_ID As Long, Qty As Decimal, Ac_ID As Long)
        Dim Rest As Decimal = Qty
        Dim Basics As New List(Of Long)
        If SMLI_ID > 0 Then
            Basics.Add(SMLI_ID)
        Else
            Dim Probe As New t_Bu_Part_Box_Basic(mop, f_Bu_Part_Box_Basic, 0)
            Dim dt As DataTable = If(SMM_ID > 0, Probe.SmartQuery("SMLI_ID,No,Left_Qty", "SMM_ID", New Object() {SMM_ID}),
                                                 Probe.SmartQuery("SMLI_ID,No,Left_Qty", "SMT_ID", New Object() {SMT_ID}))
            For Each dr In dt.Select("Left_Qty>0", "No")
                Basics.Add(CLng(dr("SMLI_ID")))
            Next
        End If
        Dim MiddleOut As New Dictionary(Of Long, Decimal)
        Dim TopOut As New Dictionary(Of Long, Decimal)
        Dim Found As Boolean = False
        For Each ID In Basics
            If Rest <= 0 Then Exit For
            Dim B As New t_Bu_Part_Box_Basic(mop, f_Bu_Part_Box_Basic, ID)
            If B.IDValue <= 0 Then Continue For
            Found = True
            Dim q As Decimal = Math.Min(Rest, B.f_Left_Qty)
            If q <= 0 Then Continue For
            B.f_Left_Qty = B.f_Left_Qty - q
            B.f_Empty = (B.f_Left_Qty <= 0)
            B.Update(mop, t_Bu_Part_Box_Basic.c_Left_Qty & "," & t_Bu_Part_Box_Basic.c_Empty)
            Write_IO(mop, f_Bu_Part_Box_Basic_IO, B.f_SMLI_ID, B.f_SMM_ID, B.f_SMT_ID, B.f_LotID, q, Ac_ID)
            If B.f_SMM_ID > 0 Then MiddleOut(B.f_SMM_ID) = If(MiddleOut.ContainsKey(B.f_SMM_ID), MiddleOut(B.f_SMM_ID), 0) + q
            If B.f_SMT_ID > 0 Then TopOut(B.f_SMT_ID) = If(TopOut.ContainsKey(B.f_SMT_ID), TopOut(B.f_SMT_ID), 0) + q
            Rest -= q
        Next
        If Not Found Then
            ' A box kept as a whole, without records of its packages.
            If SMM_ID > 0 Then
                MiddleOut(SMM_ID) = Qty
            End If
            If SMT_ID > 0 Then TopOut(SMT_ID) = Qty
            Rest = 0
        End If
        If Rest > 0 Then Throw New Exception(Get_Label_Err(Label_Err.Err_Box_Inv_Not_In_Stock))
        For Each kv In MiddleOut
            Dim M As New t_Bu_Part_Box_Middle(mop, f_Bu_Part_Box_Middle, kv.Key)
            If M.IDValue <= 0 Then Continue For
            If kv.Value > M.f_Left_Qty Then Throw New Exception(Get_Label_Err(Label_Err.Err_Box_Inv_Not_In_Stock))
            M.f_Left_Qty = M.f_Left_Qty - kv.Value
            M.f_Empty = (M.f_Left_Qty <= 0)
            M.Update(mop, t_Bu_Part_Box_Middle.c_Left_Qty & "," & t_Bu_Part_Box_Middle.c_Empty)
            Write_IO(mop, f_Bu_Part_Box_Middle_IO, 0, kv.Key, M.f_SMT_ID, M.f_LotID, kv.Value, Ac_ID)
        Next
        For Each kv In TopOut
            Dim T As New t_Bu_Part_Box_Top(mop, f_Bu_Part_Box_Top, kv.Key)
            If T.IDValue <= 0 Then Continue For
            If kv.Value > T.f_Left_Qty Then Throw New Exception(Get_Label_Err(Label_Err.Err_Box_Inv_Not_In_Stock))
            T.f_Left_Qty = T.f_Left_Qty - kv.Value
            T.f_Empty = (T.f_Left_Qty <= 0)
            T.Update(mop, t_Bu_Part_Box_Top.c_Left_Qty & "," & t_Bu_Part_Box_Top.c_Empty)
            Write_IO(mop, f_Bu_Part_Box_Top_IO, 0, 0, kv.Key, T.f_LotID, kv.Value, Ac_ID)
        Next
    End Sub
    Private Shared Sub Write_IO(mop As Op, IO_Table As String, SMLI_ID As Long, SMM_ID As Long, SMT_ID As Long, LotID As Long, Qty As Decimal, Ac_ID As Long)
        mop.Insert(IO_Table, "SMLI_ID,SMM_ID,SMT_ID,LotID,Ac_ID,Ac_IO,Qty", New Object() {SMLI_ID, SMM_ID, SMT_ID, LotID, Ac_ID, -1, Qty}, "IO_ID")
    End Sub
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_Bu_Part_Box_Definition
        e_Bu_ID = 0
        e_Bu_Part_Box_Basic
        e_Bu_Part_Box_Middle
        e_Bu_Part_Box_Top
        e_Bu_Part_Box_Basic_IO
        e_Bu_Part_Box_Middle_IO
        e_Bu_Part_Box_Top_IO
    End Enum
#End Region

    ''' <summary>
    ''' Results of a label or box check; Get_Label_Err gives the message of each.
    ''' </summary>
    Public Enum Label_Err
        资料正常 = 0
        Invalid_Label
        非法标签
        不是合法包装标签
        Not_A_Legal_Label
        Get_Label_Err_Box_Fake
        Not_Exist
        未登记的包装标签
        Get_Label_Err_Box_Non_Exist
        Package_Not_Exist
        不是最小包装
        Get_Masagara
        Must_Pick_Up_As_LI
        无有效标签
        格式错误
        Scan_NG
        Err_Box_Inv_Not_In_Stock
        Inv_Info_Null
        No_WH_At_All
        Already_In_Box
    End Enum
End Class
