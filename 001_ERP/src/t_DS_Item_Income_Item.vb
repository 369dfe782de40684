''' <summary>Table: DS_Item_Income_Item (t_DS_Item_Income_Item)
''' One labelled box of an incoming delivery (DII): a top box, a middle box or a lot package,
''' named by SMT_ID / SMM_ID / SMLI_ID (the levels above it filled, the levels below 0).
''' WarehouseIn marks a box received into the unit's stock.
''' </summary>
Public Class t_DS_Item_Income_Item
    Inherits BaseTable

    ''' <summary>
    ''' Each constant is a column name of DS_Item_Income_Item. The f_ properties read and write
    ''' through these, so a value must match the database column exactly.
    ''' </summary>
    Public Const c_DIII_ID As String = "DIII_ID"
    Public Const c_DII_ID As String = "DII_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Supplier_ID As String = "Supplier_ID"
    Public Const c_SMT_ID As String = "SMT_ID"
    Public Const c_SMM_ID As String = "SMM_ID"
    Public Const c_SMLI_ID As String = "SMLI_ID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_No As String = "No"
    Public Const c_Box_Name As String = "Box_Name"
    Public Const c_Box_Qty As String = "Box_Qty"
    Public Const c_ManuLot As String = "ManuLot"
    Public Const c_ManuDate As String = "ManuDate"
    Public Const c_LotID As String = "LotID"
    Public Const c_Code As String = "Code"
    Public Const c_DIIS As String = "DIIS"
    Public Const c_WarehouseIn As String = "WarehouseIn"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "DIII_ID,DII_ID,Bu_ID,Supplier_ID,SMT_ID,SMM_ID,SMLI_ID,Item_ID,IV_ID,No,Box_Name,Box_Qty,ManuLot,ManuDate,LotID,Code,DIIS,WarehouseIn"
    ''' <summary>
    ''' This is identical to cl_Field. s_F returns cl_Field and s_F_C returns cl_Field_C, so both
    ''' properties hand back the same 18 names.
    ''' </summary>
    Public Const cl_Field_C As String = "DIII_ID,DII_ID,Bu_ID,Supplier_ID,SMT_ID,SMM_ID,SMLI_ID,Item_ID,IV_ID,No,Box_Name,Box_Qty,ManuLot,ManuDate,LotID,Code,DIIS,WarehouseIn"
    ''' <summary>
    ''' These are all empty, so the s_FSum and s_FDot overrides below return empty strings for this
    ''' table: no column is listed in any of those groups.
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
    ''' Each instance keeps its own connection string and database name. They stay Nothing until the
    ''' Default_ConnectionString or Default_DataBase setter assigns them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' This is an instance field. If it is still empty when Table is read, the getter refills it.
    ''' </summary>
    Dim mTable As String = "DS_Item_Income_Item"

    ''' <summary>
    ''' mIDCol is shared by all instances. IDCol hands it back, so the DIII_ID column is this
    ''' table's key.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_DIII_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_DS_Item_Income_Item; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"diii_id", "dii_id", "bu_id", "supplier_id", "smt_id", "smm_id", "smli_id", "item_id", "iv_id", "no", "box_name", "box_qty", "manulot", "manudate", "lotid", "code", "diis", "warehousein"})

#Region "固定代码"
    ''' <summary>
    ''' This and the nine read-only properties after it return the class constants unchanged. They
    ''' give BaseTable this table's column-list strings.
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
    ''' This property and Default_DataBase only store and return the instance fields. Nothing here
    ''' checks or combines the values.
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
    ''' The base constructors run before the field initialisers, so an empty name falls back to DS_Item_Income_Item.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' In Visual Basic, Nothing = "" is True, so this test also catches a field that was
            ' never initialised, not just one set to an empty string.
            If mTable = "" Then
                mTable = "DS_Item_Income_Item"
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
    ''' The enum value is used directly as the list index. For example, e_SMT_ID is 4, which gives
    ''' "smt_id", in lower case. No return type is declared, so callers receive the string as an
    ''' Object. A value outside 0–17 makes the List indexer throw.
    ''' </summary>
    Public Function GetColName(index As en_DS_Item_Income_Item)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' Each getter implicitly converts whatever MyBase.GetValue returns into the property's type:
    ''' Long here, and Integer, String, Decimal, Date or Boolean further down.
    ''' </summary>
    Public Property f_DIII_ID() As Long
        Get
            Return MyBase.GetValue(c_DIII_ID)
        End Get
        Set(ByVal Value As Long)
            ' The value is stored first, and then NewDirtyCol is called with the same column name.
            ' Every setter below follows this same two-step order.
            MyBase.SetValue(c_DIII_ID, Value)
            NewDirtyCol(c_DIII_ID)
        End Set
    End Property
    Public Property f_DII_ID() As Long
        Get
            Return MyBase.GetValue(c_DII_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_DII_ID, Value)
            NewDirtyCol(c_DII_ID)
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
    Public Property f_Supplier_ID() As Integer
        Get
            Return MyBase.GetValue(c_Supplier_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Supplier_ID, Value)
            NewDirtyCol(c_Supplier_ID)
        End Set
    End Property
    ''' <summary>
    ''' SMT_ID, SMM_ID and SMLI_ID together name the box. Get_DIII looks a line up by all three of
    ''' them.
    ''' </summary>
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
    Public Property f_No() As Integer
        Get
            Return MyBase.GetValue(c_No)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_No, Value)
            NewDirtyCol(c_No)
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
    ''' <summary>
    ''' Box_Qty is a Decimal, so fractional quantities are kept.
    ''' </summary>
    Public Property f_Box_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_Box_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_Box_Qty, Value)
            NewDirtyCol(c_Box_Qty)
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
    Public Property f_ManuDate() As Date
        Get
            Return MyBase.GetValue(c_ManuDate)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_ManuDate, Value)
            NewDirtyCol(c_ManuDate)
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
    Public Property f_Code() As String
        Get
            Return MyBase.GetValue(c_Code)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Code, Value)
            NewDirtyCol(c_Code)
        End Set
    End Property
    Public Property f_DIIS() As Long
        Get
            Return MyBase.GetValue(c_DIIS)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_DIIS, Value)
            NewDirtyCol(c_DIIS)
        End Set
    End Property
    ''' <summary>
    ''' WarehouseIn is a Boolean flag.
    ''' </summary>
    Public Property f_WarehouseIn() As Boolean
        Get
            Return MyBase.GetValue(c_WarehouseIn)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_WarehouseIn, Value)
            NewDirtyCol(c_WarehouseIn)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' All four constructors pass straight through to BaseTable. The DataRow form is the one
    ''' Get_DIII uses to wrap a row it has fetched.
    ''' </summary>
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
    ''' This overload takes an Op. The objItem_ID, objIV_ID and objBu_ID getters pass MyBase.Op to
    ''' related records through this kind of constructor.
    ''' </summary>
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "关联对象"
    Private _objItem_ID As t_Item
    ''' <summary>
    ''' 对象:t_Item;外键:f_Item_ID. Loaded once, through the same Op as this record.
    ''' </summary>
    Public Property objItem_ID As t_Item
        Get
            ' A load happens only when nothing is cached and the key is above 0. A key of 0 or
            ' less returns Nothing and is checked again on every read. Once loaded, the object is
            ' kept, and a later change to f_Item_ID does not reset it. Assigning through the
            ' setter replaces the cache directly.
            If _objItem_ID Is Nothing AndAlso f_Item_ID > 0 Then
                _objItem_ID = New t_Item(MyBase.Op, f_Item_ID)
            End If
            Return _objItem_ID
        End Get
        Set(value As t_Item)
            _objItem_ID = value
        End Set
    End Property
    Private _objIV_ID As t_Item_Version
    ''' <summary>
    ''' 对象:t_Item_Version;外键:f_IV_ID. Loaded once, through the same Op as this record.
    ''' </summary>
    Public Property objIV_ID As t_Item_Version
        Get
            ' This follows the same rule as objItem_ID, keyed on f_IV_ID: no load while f_IV_ID is
            ' 0.
            If _objIV_ID Is Nothing AndAlso f_IV_ID > 0 Then
                _objIV_ID = New t_Item_Version(MyBase.Op, f_IV_ID)
            End If
            Return _objIV_ID
        End Get
        Set(value As t_Item_Version)
            _objIV_ID = value
        End Set
    End Property
    Private _objBu_ID As t_Bu
    ''' <summary>
    ''' 对象:t_Bu;外键:f_Bu_ID. Loaded once, through the same Op as this record.
    ''' </summary>
    Public Property objBu_ID As t_Bu
        Get
            ' This follows the same lazy load, keyed on f_Bu_ID. f_Bu_ID is an Integer that is
            ' passed together with this record's Op.
            If _objBu_ID Is Nothing AndAlso f_Bu_ID > 0 Then
                _objBu_ID = New t_Bu(MyBase.Op, f_Bu_ID)
            End If
            Return _objBu_ID
        End Get
        Set(value As t_Bu)
            _objBu_ID = value
        End Set
    End Property
    Private _objDII_ID As t_DS_Item_Income
    ''' <summary>
    ''' 对象:t_DS_Item_Income;外键:f_DII_ID. Loaded once.
    ''' </summary>
    Public Property objDII_ID As t_DS_Item_Income
        Get
            ' Unlike the three getters above, this one builds the delivery from the ID alone,
            ' without MyBase.Op. The CLng has no effect, because f_DII_ID is already a Long.
            If _objDII_ID Is Nothing AndAlso f_DII_ID > 0 Then
                _objDII_ID = New t_DS_Item_Income(CLng(f_DII_ID))
            End If
            Return _objDII_ID
        End Get
        Set(value As t_DS_Item_Income)
            _objDII_ID = value
        End Set
    End Property
    Private _objLotID As t_Lot
    ''' <summary>
    ''' 对象:t_Lot;外键:f_LotID. Loaded once.
    ''' </summary>
    Public Property objLotID As t_Lot
        Get
            ' The lot is built from its ID only, with no Op. A box whose f_LotID is 0 has no lot
            ' object.
            If _objLotID Is Nothing AndAlso f_LotID > 0 Then
                _objLotID = New t_Lot(CLng(f_LotID))
            End If
            Return _objLotID
        End Get
        Set(value As t_Lot)
            _objLotID = value
        End Set
    End Property
    Private _objSupplier_ID As t_Supplier
    ''' <summary>
    ''' 对象:t_Supplier;外键:f_Supplier_ID. Loaded once.
    ''' </summary>
    Public Property objSupplier_ID As t_Supplier
        Get
            ' f_Supplier_ID is an Integer. CLng converts it to Long before it is passed to the
            ' t_Supplier constructor, and no Op is passed.
            If _objSupplier_ID Is Nothing AndAlso f_Supplier_ID > 0 Then
                _objSupplier_ID = New t_Supplier(CLng(f_Supplier_ID))
            End If
            Return _objSupplier_ID
        End Get
        Set(value As t_Supplier)
            _objSupplier_ID = value
        End Set
    End Property
#End Region

#Region "Shared"
    ''' <summary>
    ''' The line of the box named by its lot package, middle box and top box IDs (a missing level
    ''' is 0); Nothing when no line
    ''' was registered for it.
    ''' </summary>
    Public Shared Function Get_DIII(SMLI_ID As Long, SMM_ID As Long, SMT_ID As Long) As t_DS_Item_Income_Item
        ' IsNull turns a stored NULL into 0, so passing 0 for a missing level matches rows where
        ' that column is either NULL or 0. For example, with SMLI_ID 0, SMM_ID 5021 and SMT_ID
        ' 300, a middle-box row with a NULL SMLI_ID is found. When several rows match, Order By
        ' DIII_ID Desc with Top 1 returns the one with the highest ID. The arguments follow in the
        ' order @p0, @p1, @p2.
        Dim dr As DataRow = ERP_Sql.PRow("Select Top 1 * From DS_Item_Income_Item Where IsNull(SMLI_ID,0)=@p0 And IsNull(SMM_ID,0)=@p1 And IsNull(SMT_ID,0)=@p2 Order By DIII_ID Desc",
                                         SMLI_ID, SMM_ID, SMT_ID)
        ' When no row matches, the function returns Nothing rather than an empty record, so
        ' callers must test for Nothing before reading any fields.
        If dr Is Nothing Then Return Nothing
        Return New t_DS_Item_Income_Item(dr)
    End Function
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_DS_Item_Income_Item
        ''' <summary>
        ''' Numbering starts at 0 and each following member counts up by one, so e_WarehouseIn is
        ''' 17, the last of the 18 entries. To add a column, insert it at the same position here, in
        ''' mCols and in cl_Field; otherwise GetColName returns the wrong name.
        ''' </summary>
        e_DIII_ID = 0
        e_DII_ID
        e_Bu_ID
        e_Supplier_ID
        e_SMT_ID
        e_SMM_ID
        e_SMLI_ID
        e_Item_ID
        e_IV_ID
        e_No
        e_Box_Name
        e_Box_Qty
        e_ManuLot
        e_ManuDate
        e_LotID
        e_Code
        e_DIIS
        e_WarehouseIn
    End Enum
#End Region
End Class
