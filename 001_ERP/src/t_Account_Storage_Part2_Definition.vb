''' <summary>Table: Account_Storage_Part2_Definition (t_Account_Storage_Part2_Definition)
''' One row per business unit: the names of its part stock table by storage area and lot
''' (Table_Storage_Inv: Ist_ID, Sub_Ist_ID, Item_ID, IV_ID, LotID, Qty) and of the matching
''' movement table (Table_Storage_Account).
''' </summary>
Public Class t_Account_Storage_Part2_Definition
    Inherits BaseTable

    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Table_Storage_Inv As String = "Table_Storage_Inv"
    Public Const c_Table_Storage_Account As String = "Table_Storage_Account"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "Bu_ID,Table_Storage_Inv,Table_Storage_Account"
    Public Const cl_Field_C As String = "Bu_ID,Table_Storage_Inv,Table_Storage_Account"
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
    Dim mTable As String = "Account_Storage_Part2_Definition"

    Private Shared ReadOnly mIDCol As String = c_Bu_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Account_Storage_Part2_Definition; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"bu_id", "table_storage_inv", "table_storage_account"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Account_Storage_Part2_Definition.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Account_Storage_Part2_Definition"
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

    Public Function GetColName(index As en_Account_Storage_Part2_Definition)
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
    Public Property f_Table_Storage_Inv() As String
        Get
            Return MyBase.GetValue(c_Table_Storage_Inv)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Table_Storage_Inv, Value)
            NewDirtyCol(c_Table_Storage_Inv)
        End Set
    End Property
    Public Property f_Table_Storage_Account() As String
        Get
            Return MyBase.GetValue(c_Table_Storage_Account)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Table_Storage_Account, Value)
            NewDirtyCol(c_Table_Storage_Account)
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
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "Shared"
    ''' <summary>Every unit's definition, keyed by Bu_ID.</summary>
    Public Shared Function LoadAll() As Dictionary(Of Integer, t_Account_Storage_Part2_Definition)
        Dim RTV As New Dictionary(Of Integer, t_Account_Storage_Part2_Definition)
        For Each dr As DataRow In DC.GetTable("Select * From Account_Storage_Part2_Definition", True).Rows
            Dim D As New t_Account_Storage_Part2_Definition(dr)
            RTV(D.f_Bu_ID) = D
        Next
        Return RTV
    End Function
#End Region

#Region "Stock by place"
    ''' <summary>
    ''' Stock of an item version by storage place and lot, for lots in the given states: one row
    ''' per place and lot with a quantity not zero, oldest lot first.
    ''' </summary>
    Public Function dtGet_Item_Storage_Sub_Inv_ByIV(IV_ID As Integer, Status() As LotStatus) As DataTable
        Return ERP_Sql.PTable("Select V.Ist_ID, V.Sub_Ist_ID, V.LotID, V.IV_ID, Lot.LotStatus_ID, Item_Version.Item_Version As 物料版本, " &
            "Item_Storage.Ist_Name + '.' + IsNull(Item_Storage_Sub.Ist_Name,'') As 单元, Lot.LotDate As 入库日期, LotStatus.LotStatus As 状态, " &
            "Lot.LotNo As 批次号, DateDiff(day, Lot.LotDate, GetDate()) As 在库日期, Item.Quality_Guarantee_Days As 质保天数, Sum(V.Qty) As 库存 " &
            From_Inv() & " Where V.IV_ID=@p0" & Status_In(Status) &
            " Group By V.Ist_ID, V.Sub_Ist_ID, V.LotID, V.IV_ID, Lot.LotStatus_ID, Item_Version.Item_Version, Item_Storage.Ist_Name, Item_Storage_Sub.Ist_Name, " &
            "Lot.LotDate, LotStatus.LotStatus, Lot.LotNo, Item.Quality_Guarantee_Days Having Sum(V.Qty)<>0 Order By Lot.LotDate, V.LotID", Values(IV_ID, Status))
    End Function

    ''' <summary>
    ''' Stock of an item version by lot (all places together), for lots in the given states,
    ''' oldest lot first.
    ''' </summary>
    Public Function dtGet_Item_Storage_Sub_LotNo_More_ByIV(IV_ID As Integer, Status() As LotStatus) As DataTable
        Return ERP_Sql.PTable("Select Min(V.Ist_ID) As Ist_ID, Min(V.Sub_Ist_ID) As Sub_Ist_ID, V.LotID, V.IV_ID, Lot.LotStatus_ID, " &
            "Lot.LotDate As 入库日期, LotStatus.LotStatus As 状态, Lot.LotNo As 批次号, Sum(V.Qty) As 库存 " &
            From_Inv() & " Where V.IV_ID=@p0" & Status_In(Status) &
            " Group By V.LotID, V.IV_ID, Lot.LotStatus_ID, Lot.LotDate, LotStatus.LotStatus, Lot.LotNo Having Sum(V.Qty)<>0 Order By Lot.LotDate, V.LotID", Values(IV_ID, Status))
    End Function

    ''' <summary>
    ''' Good stock (LotStatus.良品) of an item version by lot and place, oldest lot first (first
    ''' in, first out), with 数量, 入库日期, 来料批次, 生产批次 and 区域 of each.
    ''' </summary>
    Public Function dtGet_Inv_Good_Lot(IV_ID As Integer) As DataTable
        Return ERP_Sql.PTable("Select V.LotID, V.Ist_ID, V.Sub_Ist_ID, V.IV_ID, Lot.LotDate As 入库日期, Lot.LotNo As 来料批次, Lot.ManuLotNo As 生产批次, " &
            "Item_Storage.Ist_Name + '.' + IsNull(Item_Storage_Sub.Ist_Name,'') As 区域, Sum(V.Qty) As 数量 " &
            From_Inv() & " Where V.IV_ID=@p0 And Lot.LotStatus_ID=@p1" &
            " Group By V.LotID, V.Ist_ID, V.Sub_Ist_ID, V.IV_ID, Lot.LotDate, Lot.LotNo, Lot.ManuLotNo, Item_Storage.Ist_Name, Item_Storage_Sub.Ist_Name " &
            "Having Sum(V.Qty)>0 Order By Lot.LotDate, V.LotID", IV_ID, CInt(LotStatus.良品))
    End Function

    Private Function From_Inv() As String
        Return " From [" & f_Table_Storage_Inv & "] As V Inner Join Lot On Lot.LotID=V.LotID " &
               "Left Join LotStatus On LotStatus.LotStatus_ID=Lot.LotStatus_ID " &
               "Left Join Item_Version On Item_Version.IV_ID=V.IV_ID Left Join Item On Item.Item_ID=V.Item_ID " &
               "Left Join Item_Storage On Item_Storage.Ist_ID=V.Ist_ID Left Join Item_Storage_Sub On Item_Storage_Sub.Sub_Ist_ID=V.Sub_Ist_ID "
    End Function
    ''' <summary>The lot state condition, its values being @p1, @p2, ... (after the IV_ID, @p0).</summary>
    Private Shared Function Status_In(Status() As LotStatus) As String
        If Status Is Nothing OrElse Status.Length = 0 Then Return ""
        Return " And Lot.LotStatus_ID In (" & String.Join(",", Enumerable.Range(1, Status.Length).Select(Function(i) "@p" & i)) & ")"
    End Function
    Private Shared Function Values(IV_ID As Integer, Status() As LotStatus) As Object()
        Dim L As New List(Of Object) From {IV_ID}
        If Status IsNot Nothing Then L.AddRange(Status.Select(Function(x) CObj(CInt(x))))
        Return L.ToArray
    End Function

    ''' <summary>
    ''' Books a movement: stores it in the unit's movement table (Def.f_Table_Storage_Account)
    ''' and adds Ac_IO times Qty to the matching stock row of Def.f_Table_Storage_Inv (place,
    ''' item version and lot), making the row when there is none; in one transaction.
    ''' </summary>
    Public Sub Adjust_Inv(Def As t_Account_Storage_Part2_Definition, IO As t_Account_Storage_Part2_IO)
        Dim mop As New Op(0, "Adjust_Inv", False, False, "")
        Try
            Book(mop, Def, IO)
            mop.Commit()
        Catch ex As Exception
            Op.AfterFail(mop)
            Throw
        End Try
    End Sub
    ''' <summary>The booking of Adjust_Inv, inside the caller's transaction mop.</summary>
    Friend Shared Sub Book(mop As Op, Def As t_Account_Storage_Part2_Definition, IO As t_Account_Storage_Part2_IO)
        IO.Insert(mop)
        Dim d As Decimal = IO.f_Ac_IO * IO.f_Qty
        Dim Probe As New t_Account_Storage_Part2_Inv(mop, Def.f_Table_Storage_Inv, 0)
        Dim dt As DataTable = Probe.SmartQuery("*", "Ist_ID,Sub_Ist_ID,IV_ID,LotID", New Object() {IO.f_Ist_ID, IO.f_Sub_Ist_ID, IO.f_IV_ID, IO.f_LotID})
        If dt.Rows.Count = 0 Then
            mop.Insert(Def.f_Table_Storage_Inv, "Ist_ID,Sub_Ist_ID,Item_ID,IV_ID,LotID,Qty",
                       New Object() {IO.f_Ist_ID, IO.f_Sub_Ist_ID, IO.f_Item_ID, IO.f_IV_ID, IO.f_LotID, d}, "ASI_ID")
        Else
            Dim V As New t_Account_Storage_Part2_Inv(Def.f_Table_Storage_Inv, dt.Rows(0))
            V.f_Qty = V.f_Qty + d
            V.Update(mop, t_Account_Storage_Part2_Inv.c_Qty)
        End If
    End Sub
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_Account_Storage_Part2_Definition
        e_Bu_ID = 0
        e_Table_Storage_Inv
        e_Table_Storage_Account
    End Enum
#End Region
End Class
