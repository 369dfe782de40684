''' <summary>Table: Bu_Part_Box_Top (t_Bu_Part_Box_Top)
''' Stock of one top box (pallet) in a business unit's box table. The table name is per unit
''' (t_Bu_Part_Box_Definition.f_Bu_Part_Box_Top), so the record keeps the name it was read from.
''' Box_Qty is the quantity the box came with, Left_Qty what is left; Empty marks a used-up box.
''' </summary>
Public Class t_Bu_Part_Box_Top
    Inherits BaseTable

    Public Const c_SMT_ID As String = "SMT_ID"
    Public Const c_LotID As String = "LotID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_Box_Name As String = "Box_Name"
    Public Const c_No As String = "No"
    Public Const c_ManuLot As String = "ManuLot"
    Public Const c_Box_Qty As String = "Box_Qty"
    Public Const c_Left_Qty As String = "Left_Qty"
    Public Const c_Ist_ID As String = "Ist_ID"
    Public Const c_Sub_Ist_ID As String = "Sub_Ist_ID"
    Public Const c_Freezed As String = "Freezed"
    Public Const c_Empty As String = "Empty"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "SMT_ID,LotID,Item_ID,IV_ID,Box_Name,No,ManuLot,Box_Qty,Left_Qty,Ist_ID,Sub_Ist_ID,Freezed,Empty"
    Public Const cl_Field_C As String = "SMT_ID,LotID,Item_ID,IV_ID,Box_Name,No,ManuLot,Box_Qty,Left_Qty,Ist_ID,Sub_Ist_ID,Freezed,Empty"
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
    Dim mTable As String = "Bu_Part_Box_Top"

    Private Shared ReadOnly mIDCol As String = c_SMT_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Bu_Part_Box_Top; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"smt_id", "lotid", "item_id", "iv_id", "box_name", "no", "manulot", "box_qty", "left_qty", "ist_id", "sub_ist_id", "freezed", "empty"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Bu_Part_Box_Top.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Bu_Part_Box_Top"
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

    Public Function GetColName(index As en_Bu_Part_Box_Top)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    Public Property f_SMT_ID() As Long
        Get
            Return MyBase.GetValue(c_SMT_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_SMT_ID, Value)
            NewDirtyCol(c_SMT_ID)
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
    Public Property f_Box_Name() As String
        Get
            Return MyBase.GetValue(c_Box_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Box_Name, Value)
            NewDirtyCol(c_Box_Name)
        End Set
    End Property
    Public Property f_No() As Integer
        Get
            Return MyBase.GetValue(c_No)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_No, Value)
            NewDirtyCol(c_No)
        End Set
    End Property
    Public Property f_ManuLot() As String
        Get
            Return MyBase.GetValue(c_ManuLot)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_ManuLot, Value)
            NewDirtyCol(c_ManuLot)
        End Set
    End Property
    Public Property f_Box_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_Box_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_Box_Qty, Value)
            NewDirtyCol(c_Box_Qty)
        End Set
    End Property
    Public Property f_Left_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_Left_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_Left_Qty, Value)
            NewDirtyCol(c_Left_Qty)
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
    Public Property f_Freezed() As Boolean
        Get
            Return MyBase.GetValue(c_Freezed)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Freezed, Value)
            NewDirtyCol(c_Freezed)
        End Set
    End Property
    Public Property f_Empty() As Boolean
        Get
            Return MyBase.GetValue(c_Empty)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Empty, Value)
            NewDirtyCol(c_Empty)
        End Set
    End Property
#End Region

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' A row of the unit's box table named UserDefineTableName; later writes go to that table.
    ''' </summary>
    Public Sub New(UserDefineTableName As String, Dr As DataRow)
        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName
    End Sub
    ''' <summary>
    ''' Loads the box by its ID from the unit's box table (empty when the box is not in it).
    ''' </summary>
    Public Sub New(UserDefineTableName As String, ID As Long)
        MyBase.New(UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub
    Public Sub New(mop As Op, UserDefineTableName As String, ID As Long)
        MyBase.New(mop, UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub
#End Region

#Region "Functions"
    ''' <summary>Storage area and unit of the top box (pallet), as "area.unit" (empty when not stored).</summary>
    Public Function Get_Storage_Area() As String
        If f_Ist_ID <= 0 Then Return ""
        Dim S As New t_Item_Storage(f_Ist_ID)
        If f_Sub_Ist_ID > 0 Then
            Dim SS As New t_Item_Storage_Sub(f_Sub_Ist_ID)
            Return S.Get_Full_Name & "." & SS.f_Ist_Name
        End If
        Return S.Get_Full_Name
    End Function
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_Bu_Part_Box_Top
        e_SMT_ID = 0
        e_LotID
        e_Item_ID
        e_IV_ID
        e_Box_Name
        e_No
        e_ManuLot
        e_Box_Qty
        e_Left_Qty
        e_Ist_ID
        e_Sub_Ist_ID
        e_Freezed
        e_Empty
    End Enum
#End Region
End Class
