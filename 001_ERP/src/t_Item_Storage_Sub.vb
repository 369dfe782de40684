''' <summary>Table: Item_Storage_Sub (t_Item_Storage_Sub)
''' A unit (shelf place) inside a storage area. Ist_ID 0 means a unit every area shares.
''' </summary>
Public Class t_Item_Storage_Sub
    Inherits BaseTable

    ''' <summary>
    ''' These are the column names that the f_ properties below use with GetValue, SetValue and
    ''' NewDirtyCol.
    ''' </summary>
    Public Const c_Sub_Ist_ID As String = "Sub_Ist_ID"
    ''' <summary>
    ''' This is the storage area the unit belongs to; Get_Full_Name treats a value that is not
    ''' positive as having no area.
    ''' </summary>
    Public Const c_Ist_ID As String = "Ist_ID"
    Public Const c_Ist_Name As String = "Ist_Name"
    Public Const c_Bu_ID As String = "Bu_ID"
    ''' <summary>
    ''' This is kept as a Boolean by f_Ist_Deleted; nothing in this class reads it.
    ''' </summary>
    Public Const c_Ist_Deleted As String = "Ist_Deleted"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "Sub_Ist_ID,Ist_ID,Ist_Name,Bu_ID,Ist_Deleted"
    ''' <summary>
    ''' cl_Field_C holds exactly the same list as cl_Field, and s_F and s_F_C return them.
    ''' </summary>
    Public Const cl_Field_C As String = "Sub_Ist_ID,Ist_ID,Ist_Name,Bu_ID,Ist_Deleted"
    ''' <summary>
    ''' The sum and decimal-place lists are all empty, so each of their s_ properties returns "".
    ''' </summary>
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    ''' <summary>
    ''' These are per-instance stores read and written only through the Default_ properties, and
    ''' they stay Nothing until set.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' The Table getter still guards against this value being empty while the base constructors
    ''' run.
    ''' </summary>
    Dim mTable As String = "Item_Storage_Sub"

    ''' <summary>
    ''' The key column is Sub_Ist_ID, not Ist_ID, because Ist_ID here points to the parent area.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Sub_Ist_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Item_Storage_Sub; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"sub_ist_id", "ist_id", "ist_name", "bu_id", "ist_deleted"})

#Region "固定代码"
    ''' <summary>
    ''' Each property in this region simply returns the constant with the matching suffix.
    ''' </summary>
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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Item_Storage_Sub.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' The name is written back, so the fallback runs at most once for each instance.
            If mTable = "" Then
                mTable = "Item_Storage_Sub"
            End If
            Return mTable
        End Get
    End Property

    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property

    ''' <summary>
    ''' This returns the shared list itself, so a change to it is seen by every instance.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' This returns Object and indexes mCols by the enum value; for example e_Bu_ID = 3 gives
    ''' "bu_id".
    ''' </summary>
    Public Function GetColName(index As en_Item_Storage_Sub)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' Each getter converts the value from GetValue implicitly to the type of the property.
    ''' </summary>
    Public Property f_Sub_Ist_ID() As Integer
        Get
            Return MyBase.GetValue(c_Sub_Ist_ID)
        End Get
        Set(ByVal Value As Integer)
            ' The value is stored before NewDirtyCol is told about the column, and both calls use
            ' the same constant.
            MyBase.SetValue(c_Sub_Ist_ID, Value)
            NewDirtyCol(c_Sub_Ist_ID)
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
    Public Property f_Ist_Name() As String
        Get
            Return MyBase.GetValue(c_Ist_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Ist_Name, Value)
            NewDirtyCol(c_Ist_Name)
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
    ''' <summary>
    ''' A Boolean view of the Ist_Deleted column; the class itself never checks it.
    ''' </summary>
    Public Property f_Ist_Deleted() As Boolean
        Get
            Return MyBase.GetValue(c_Ist_Deleted)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Ist_Deleted, Value)
            NewDirtyCol(c_Ist_Deleted)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' This makes an empty record without an ID.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' This passes the row ID to the base constructor, just as Get_Full_Name does for the parent
    ''' area.
    ''' </summary>
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    ''' <summary>
    ''' This builds the record from a DataRow that the caller already has.
    ''' </summary>
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    ''' <summary>
    ''' This passes an Op to the base along with the ID.
    ''' </summary>
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "Functions"
    ''' <summary>"area.unit" as shown to the user (the unit's own name when it has no area).</summary>
    Public Function Get_Full_Name() As String
        ' Only a positive area ID leads to a lookup; an Ist_ID of 0, a unit every area shares,
        ' goes straight to the name on its own.
        If f_Ist_ID > 0 Then
            ' A new t_Item_Storage is built by ID on every call; nothing is cached between calls.
            Dim S As New t_Item_Storage(f_Ist_ID)
            ' IDValue greater than 0 is taken to mean the area was found; for example area "A1
            ' Raw" and unit "03" give "A1 Raw.03".
            If S.IDValue > 0 Then Return S.Get_Full_Name & "." & DC.NotNull(f_Ist_Name)
        End If
        ' This is reached when there is no area or the lookup gave no positive IDValue, for
        ' example "03"; DC.NotNull is applied to f_Ist_Name here as well.
        Return DC.NotNull(f_Ist_Name)
    End Function
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_Item_Storage_Sub
        ''' <summary>
        ''' Counting starts at 0 in the order of mCols, so a new column must take the same position
        ''' in mCols, cl_Field and this enum.
        ''' </summary>
        e_Sub_Ist_ID = 0
        e_Ist_ID
        e_Ist_Name
        e_Bu_ID
        e_Ist_Deleted
    End Enum
#End Region
End Class
