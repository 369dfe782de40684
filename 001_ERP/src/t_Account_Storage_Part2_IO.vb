''' <summary>Table: Account_Storage_Part2_IO (t_Account_Storage_Part2_IO)
''' A stock movement by storage place and unit: Ac_IO (1 in, -1 out) times Qty of a lot of an
''' item version. The table is per business unit (t_Account_Storage_Part2_Definition.f_Table_Storage_Account),
''' so the record keeps the name it was made for.
''' </summary>
Public Class t_Account_Storage_Part2_IO
    Inherits BaseTable

    ''' <summary>
    ''' Each c_ constant spells a column name exactly as it appears in cl_Field. The f_ properties
    ''' pass these names to GetValue, SetValue and NewDirtyCol.
    ''' </summary>
    Public Const c_ASA_ID As String = "ASA_ID"
    Public Const c_Ac_Date As String = "Ac_Date"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_Ac_ID As String = "Ac_ID"
    Public Const c_LotID As String = "LotID"
    ''' <summary>
    ''' The quantity itself carries no direction, which lives in Ac_IO. For example, taking 5 out of
    ''' a place is stored as Qty 5 with Ac_IO -1, a signed change of -5.
    ''' </summary>
    Public Const c_Qty As String = "Qty"
    Public Const c_Ist_ID As String = "Ist_ID"
    Public Const c_Sub_Ist_ID As String = "Sub_Ist_ID"
    ''' <summary>
    ''' Fill_All copies its Ac_IO argument into this column unchanged. No sign check is made on it.
    ''' </summary>
    Public Const c_Ac_IO As String = "Ac_IO"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Recorder As String = "Recorder"
    ''' <summary>
    ''' Filled from the Source argument of Fill_All.
    ''' </summary>
    Public Const c_Source As String = "Source"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "ASA_ID,Ac_Date,Item_ID,IV_ID,Ac_ID,LotID,Qty,Ist_ID,Sub_Ist_ID,Ac_IO,Company_ID,Bu_ID,Recorder,Source"
    ''' <summary>
    ''' Holds the same list as cl_Field, so s_F and s_F_C return equal strings.
    ''' </summary>
    Public Const cl_Field_C As String = "ASA_ID,Ac_Date,Item_ID,IV_ID,Ac_ID,LotID,Qty,Ist_ID,Sub_Ist_ID,Ac_IO,Company_ID,Bu_ID,Recorder,Source"
    ''' <summary>
    ''' All the Sum and Dot lists are empty, so the matching s_FSum, s_FDot2, s_FDot4 and s_FDot10
    ''' overrides, and their _C forms, name no columns for this table.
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
    ''' Both are per-instance settings with no initial value. They stay Nothing until something sets
    ''' them through Default_ConnectionString or Default_DataBase.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' This initialiser runs right after MyBase.New in every constructor. Any constructor that
    ''' takes a table name must therefore assign mTable after that call. The value here is what a
    ''' plain New() keeps.
    ''' </summary>
    Dim mTable As String = "Account_Storage_Part2_IO"

    ''' <summary>
    ''' Shared by all instances and returned by IDCol, so ASA_ID is the key column for every table
    ''' name this class is used with.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_ASA_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Account_Storage_Part2_IO; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"asa_id", "ac_date", "item_id", "iv_id", "ac_id", "lotid", "qty", "ist_id", "sub_ist_id", "ac_io", "company_id", "bu_id", "recorder", "source"})

#Region "固定代码"
    ''' <summary>
    ''' These read-only overrides each return one constant from above unchanged; nothing is computed
    ''' per instance.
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

    ''' <summary>
    ''' The value is kept per instance, and the getter returns Nothing until a value has been set.
    ''' </summary>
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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Account_Storage_Part2_IO.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' In VB a Nothing string compares equal to "". This test therefore also covers a read
            ' made inside a base constructor before the initialiser has run, as well as an empty
            ' name passed to a constructor.
            If mTable = "" Then
                mTable = "Account_Storage_Part2_IO"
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
    ''' Returns the shared list itself, not a copy. A change made through it is seen by every
    ''' instance and by GetColName.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' No return type is declared, so the result is typed Object. The enum value indexes the list
    ''' directly: e_Ac_IO (9) gives "ac_io", and a value outside 0 to 13 throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_Account_Storage_Part2_IO)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' Every getter converts the Object from GetValue to the property's type implicitly. Every
    ''' setter first stores the value, then passes the same column name to NewDirtyCol.
    ''' </summary>
    Public Property f_ASA_ID() As Long
        Get
            Return MyBase.GetValue(c_ASA_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_ASA_ID, Value)
            NewDirtyCol(c_ASA_ID)
        End Set
    End Property
    ''' <summary>
    ''' Fill_All sets this from DC.Get_Db_Now(), not from any argument.
    ''' </summary>
    Public Property f_Ac_Date() As Date
        Get
            Return MyBase.GetValue(c_Ac_Date)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Ac_Date, Value)
            NewDirtyCol(c_Ac_Date)
        End Set
    End Property
    Public Property f_Item_ID() As Long
        Get
            Return MyBase.GetValue(c_Item_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_Item_ID, Value)
            NewDirtyCol(c_Item_ID)
        End Set
    End Property
    Public Property f_IV_ID() As Long
        Get
            Return MyBase.GetValue(c_IV_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_IV_ID, Value)
            NewDirtyCol(c_IV_ID)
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
    Public Property f_Ist_ID() As Long
        Get
            Return MyBase.GetValue(c_Ist_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_Ist_ID, Value)
            NewDirtyCol(c_Ist_ID)
        End Set
    End Property
    Public Property f_Sub_Ist_ID() As Long
        Get
            Return MyBase.GetValue(c_Sub_Ist_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_Sub_Ist_ID, Value)
            NewDirtyCol(c_Sub_Ist_ID)
        End Set
    End Property
    ''' <summary>
    ''' Declared Integer with no range check. The setter stores whatever value it is given,
    ''' including anything other than 1 or -1.
    ''' </summary>
    Public Property f_Ac_IO() As Integer
        Get
            Return MyBase.GetValue(c_Ac_IO)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Ac_IO, Value)
            NewDirtyCol(c_Ac_IO)
        End Set
    End Property
    Public Property f_Company_ID() As Integer
        Get
            Return MyBase.GetValue(c_Company_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Company_ID, Value)
            NewDirtyCol(c_Company_ID)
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
    ''' Recorder is one of the two fields that Fill_All leaves untouched, the other being ASA_ID.
    ''' </summary>
    Public Property f_Recorder() As Integer
        Get
            Return MyBase.GetValue(c_Recorder)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Recorder, Value)
            NewDirtyCol(c_Recorder)
        End Set
    End Property
    Public Property f_Source() As Integer
        Get
            Return MyBase.GetValue(c_Source)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Source, Value)
            NewDirtyCol(c_Source)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' mTable keeps its initialiser value, so Table returns Account_Storage_Part2_IO.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The base constructor receives the name and the row first. mTable is overwritten only after
    ''' its initialiser has run, so Table returns UserDefineTableName, or the default when the name
    ''' is empty.
    ''' </summary>
    Public Sub New(UserDefineTableName As String, Dr As DataRow)
        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName
    End Sub
#End Region

#Region "Functions"
    ''' <summary>A new movement for the business unit's movement table UserDefineTableName.</summary>
    Public Sub New(UserDefineTableName As String)
        ' The assignment follows MyBase.New and the field initialiser, so the given table name
        ' replaces the default rather than being reset by it.
        MyBase.New()
        mTable = UserDefineTableName
    End Sub

    ''' <summary>
    ''' Sets every field of the movement; Source tells where it came from (1 a manual stock
    ''' correction). The date is the database's now.
    ''' </summary>
    Public Sub Fill_All(Item_ID As Long, IV_ID As Long, Ac_ID As Long, LotID As Long, Qty As Decimal, Ist_ID As Long, Sub_Ist_ID As Long, Ac_IO As Integer, Company_ID As Integer, Bu_ID As Integer, Source As Integer)
        ' Every value goes through its f_ setter, so each of these columns is also passed to
        ' NewDirtyCol.
        f_Item_ID = Item_ID
        f_IV_ID = IV_ID
        f_Ac_ID = Ac_ID
        f_LotID = LotID
        f_Qty = Qty
        f_Ist_ID = Ist_ID
        f_Sub_Ist_ID = Sub_Ist_ID
        f_Ac_IO = Ac_IO
        f_Company_ID = Company_ID
        f_Bu_ID = Bu_ID
        f_Source = Source
        ' Set last, so if DC.Get_Db_Now() throws, the fields above have already been assigned.
        f_Ac_Date = DC.Get_Db_Now()
    End Sub
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_Account_Storage_Part2_IO
        ''' <summary>
        ''' The values must stay equal to the positions in mCols, from e_ASA_ID = 0 to e_Source =
        ''' 13. A new column has to go in at the same place in mCols, cl_Field and this enum.
        ''' </summary>
        e_ASA_ID = 0
        e_Ac_Date
        e_Item_ID
        e_IV_ID
        e_Ac_ID
        e_LotID
        e_Qty
        e_Ist_ID
        e_Sub_Ist_ID
        e_Ac_IO
        e_Company_ID
        e_Bu_ID
        e_Recorder
        e_Source
    End Enum
#End Region
End Class
