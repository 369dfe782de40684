''' <summary>Table: Account_Storage_Part2_Inv (t_Account_Storage_Part2_Inv)
''' Part stock of one lot in one storage place (area and unit). The table is per business unit
''' (t_Account_Storage_Part2_Definition.f_Table_Storage_Inv); an old inventory label carries one
''' such line (RaldatecBarcode.Decode_Old_Inv_VC).
''' </summary>
Public Class t_Account_Storage_Part2_Inv
    Inherits BaseTable

    ''' <summary>
    ''' Column-name constants; the field properties below pass them to GetValue, SetValue and
    ''' NewDirtyCol, so each must match a name in cl_Field.
    ''' </summary>
    Public Const c_ASI_ID As String = "ASI_ID"
    Public Const c_IST_ID As String = "IST_ID"
    Public Const c_Sub_IST_ID As String = "Sub_IST_ID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_LotID As String = "LotID"
    Public Const c_Qty As String = "Qty"

    ''' <summary>
    ''' All seven columns in table order; both s_F and s_F_C return this list, while the sum and 2,
    ''' 4 and 10 decimal lists are empty, so no column is named in those roles.
    ''' </summary>
    Public Const cl_Field As String = "ASI_ID,IST_ID,Sub_IST_ID,Item_ID,IV_ID,LotID,Qty"
    Public Const cl_Field_C As String = "ASI_ID,IST_ID,Sub_IST_ID,Item_ID,IV_ID,LotID,Qty"
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    ''' <summary>
    ''' Held per instance and reached only through the Default_ConnectionString and Default_DataBase
    ''' overrides; nothing else in this class reads them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' The default name is kept by the parameterless and DataRow constructors; the constructors
    ''' that take UserDefineTableName overwrite it after MyBase.New returns, so the record keeps the
    ''' unit's own table name.
    ''' </summary>
    Dim mTable As String = "Account_Storage_Part2_Inv"

    ''' <summary>
    ''' ASI_ID is the key column that IDCol reports to the base class.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_ASI_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Account_Storage_Part2_Inv; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"asi_id", "ist_id", "sub_ist_id", "item_id", "iv_id", "lotid", "qty"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Account_Storage_Part2_Inv.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Account_Storage_Part2_Inv"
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

    ''' <summary>
    ''' The enum value is used as a list index, e.g. e_LotID = 5 gives Cols(5) = "lotid"; with no As
    ''' clause the name comes back typed as Object.
    ''' </summary>
    Public Function GetColName(index As en_Account_Storage_Part2_Inv)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' The getter converts the stored value to Long implicitly; the setter stores it first and then
    ''' passes the column to NewDirtyCol.
    ''' </summary>
    Public Property f_ASI_ID() As Long
        Get
            Return MyBase.GetValue(c_ASI_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_ASI_ID, Value)
            NewDirtyCol(c_ASI_ID)
        End Set
    End Property
    ''' <summary>
    ''' IST_ID and Sub_IST_ID are the storage area and unit that Get_Ist_Lot_Inv filters on.
    ''' </summary>
    Public Property f_IST_ID() As Integer
        Get
            Return MyBase.GetValue(c_IST_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_IST_ID, Value)
            NewDirtyCol(c_IST_ID)
        End Set
    End Property
    Public Property f_Sub_IST_ID() As Integer
        Get
            Return MyBase.GetValue(c_Sub_IST_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Sub_IST_ID, Value)
            NewDirtyCol(c_Sub_IST_ID)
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
    ''' <summary>
    ''' LotID is a Long like ASI_ID, while the place, item and version IDs are Integer.
    ''' </summary>
    Public Property f_LotID() As Long
        Get
            Return MyBase.GetValue(c_LotID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_LotID, Value)
            NewDirtyCol(c_LotID)
        End Set
    End Property
    ''' <summary>
    ''' Qty is the stock amount for this place and lot; Get_Ist_Lot_Inv adds these values up across
    ''' rows.
    ''' </summary>
    Public Property f_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_Qty, Value)
            NewDirtyCol(c_Qty)
        End Set
    End Property
#End Region

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The table name stays Account_Storage_Part2_Inv here even if Dr came from a unit's own stock
    ''' table.
    ''' </summary>
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    ''' <summary>
    ''' mTable is set after MyBase.New because the field initialiser runs only after the base
    ''' constructor and would otherwise replace the name.
    ''' </summary>
    Public Sub New(UserDefineTableName As String, Dr As DataRow)
        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName
    End Sub
    ''' <summary>
    ''' Loads the row with this ID from the unit's stock table UserDefineTableName through mop,
    ''' and keeps mop for its later reads and writes.
    ''' </summary>
    Public Sub New(mop As Op, UserDefineTableName As String, ID As Long)
        MyBase.New(mop, UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub
#End Region

#Region "Shared"
    ''' <summary>
    ''' The quantity now in stock for the place, item version and lot of V, in the unit's
    ''' storage-area stock table of Def.
    ''' </summary>
    Public Shared Function Get_Ist_Lot_Inv(Def As t_Account_Storage_Part2_Definition, V As t_Account_Storage_Part2_Inv) As Decimal
        ' Only the place, unit, item version and lot of V filter the rows; Item_ID and ASI_ID are
        ' ignored, so every matching row is summed. For example, two rows with Qty 5 and -2 give
        ' 3. The table name comes from Def and is placed in brackets in the text, while the four
        ' values are passed as @p0 to @p3 in order.
        Dim o = ERP_Sql.PRow("Select Sum(Qty) As Qty From [" & Def.f_Table_Storage_Inv & "] Where Ist_ID=@p0 And Sub_Ist_ID=@p1 And IV_ID=@p2 And LotID=@p3",
                             V.f_IST_ID, V.f_Sub_IST_ID, V.f_IV_ID, V.f_LotID)
        ' An aggregate with no Group By still returns one row, and Sum over no matching rows is
        ' NULL, so DC.Isnull on the next line turns that case into 0.
        If o Is Nothing Then Return 0
        Return DC.Isnull(o("Qty"), 0)
    End Function
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_Account_Storage_Part2_Inv
        ''' <summary>
        ''' The values run from 0 (e_ASI_ID) to 6 (e_Qty), one for each of the seven names in mCols.
        ''' </summary>
        e_ASI_ID = 0
        e_IST_ID
        e_Sub_IST_ID
        e_Item_ID
        e_IV_ID
        e_LotID
        e_Qty
    End Enum
#End Region
End Class
