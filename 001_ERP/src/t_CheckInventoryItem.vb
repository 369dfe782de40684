Imports DataControl

''' <summary>
''' Table: CheckInventoryItem (t_CheckInventoryItem). One counted line of a stock count: the goods
''' (item version, or product version with its item), place, lot status, packages and quantity,
''' counted (IsCounting) or weighed; deleted lines are only flagged.
''' </summary>
Public Class t_CheckInventoryItem
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_CheckInventoryItem
        ''' <summary>
        ''' VB numbers these members from 0 in declaration order, so e_CII_ID is 0, e_Qty is 21 and
        ''' e_DeletedTime is 29, one for each of the 30 entries of mCols. Adding, removing or moving
        ''' a column means changing this enum, the c_ constants, cl_Field, cl_Field_C, mCols, s_F
        ''' and s_F_C together, or GetColName starts returning the wrong name.
        ''' </summary>
        e_CII_ID
        e_CI_ID
        e_No
        e_Ist_ID
        e_Sub_Ist_ID
        e_StoreArea
        e_Item_ID
        e_IV_ID
        e_Product_ID
        e_PS_ID
        e_Item_Version
        e_PS_Version
        e_Item_ID_PS
        e_Item_PS
        e_Status_ID
        e_LotID
        e_ManuLotNo
        e_PackageN
        e_SinglePackageQty
        e_DiscreteQty
        e_SingleWeight
        e_Qty
        e_IsCounting
        e_IsSame
        e_CheckerName
        e_Insert_Time
        e_Remark
        e_Deleted
        e_DeletedByName
        e_DeletedTime
    End Enum

    ''' <summary>
    ''' These are the mixed-case column names the f_ properties pass to GetValue, SetValue and
    ''' NewDirtyCol. Lower-cased, each one equals the mCols entry at its enum index.
    ''' </summary>
    Public Const c_CII_ID As String = "CII_ID"
    Public Const c_CI_ID As String = "CI_ID"
    Public Const c_No As String = "No"
    Public Const c_Ist_ID As String = "Ist_ID"
    Public Const c_Sub_Ist_ID As String = "Sub_Ist_ID"
    Public Const c_StoreArea As String = "StoreArea"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_Product_ID As String = "Product_ID"
    Public Const c_PS_ID As String = "PS_ID"
    Public Const c_Item_Version As String = "Item_Version"
    Public Const c_PS_Version As String = "PS_Version"
    Public Const c_Item_ID_PS As String = "Item_ID_PS"
    Public Const c_Item_PS As String = "Item_PS"
    Public Const c_Status_ID As String = "Status_ID"
    Public Const c_LotID As String = "LotID"
    Public Const c_ManuLotNo As String = "ManuLotNo"
    Public Const c_PackageN As String = "PackageN"
    Public Const c_SinglePackageQty As String = "SinglePackageQty"
    Public Const c_DiscreteQty As String = "DiscreteQty"
    Public Const c_SingleWeight As String = "SingleWeight"
    Public Const c_Qty As String = "Qty"
    Public Const c_IsCounting As String = "IsCounting"
    Public Const c_IsSame As String = "IsSame"
    Public Const c_CheckerName As String = "CheckerName"
    Public Const c_Insert_Time As String = "Insert_Time"
    Public Const c_Remark As String = "Remark"
    Public Const c_Deleted As String = "Deleted"
    Public Const c_DeletedByName As String = "DeletedByName"
    Public Const c_DeletedTime As String = "DeletedTime"

    ''' <summary>
    ''' Both lists hold the same 30 names in the enum's order. They are the same text that s_F and
    ''' s_F_C return.
    ''' </summary>
    Public Const cl_Field As String = "CII_ID,CI_ID,No,Ist_ID,Sub_Ist_ID,StoreArea,Item_ID,IV_ID,Product_ID,PS_ID,Item_Version,PS_Version,Item_ID_PS,Item_PS,Status_ID,LotID,ManuLotNo,PackageN,SinglePackageQty,DiscreteQty,SingleWeight,Qty,IsCounting,IsSame,CheckerName,Insert_Time,Remark,Deleted,DeletedByName,DeletedTime"
    Public Const cl_Field_C As String = "CII_ID,CI_ID,No,Ist_ID,Sub_Ist_ID,StoreArea,Item_ID,IV_ID,Product_ID,PS_ID,Item_Version,PS_Version,Item_ID_PS,Item_PS,Status_ID,LotID,ManuLotNo,PackageN,SinglePackageQty,DiscreteQty,SingleWeight,Qty,IsCounting,IsSame,CheckerName,Insert_Time,Remark,Deleted,DeletedByName,DeletedTime"

    ''' <summary>
    ''' These are per-instance settings with no initial value in this class. Until a caller sets
    ''' them, they read back as Nothing through Default_ConnectionString and Default_DataBase.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "CheckInventoryItem"

    ''' <summary>
    ''' The key column is CII_ID, in the mixed case of c_CII_ID, while the names in mCols are all
    ''' lower case.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_CII_ID
    ''' <summary>
    ''' Every instance shares this one list, and Cols hands out this same List object. Callers must
    ''' only read it: adding, removing or reordering entries would shift the positions that the enum
    ''' indexes, for all records at once.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "cii_id", "ci_id", "no", "ist_id", "sub_ist_id", "storearea", "item_id", "iv_id", "product_id", "ps_id", "item_version", "ps_version", "item_id_ps", "item_ps", "status_id", "lotid", "manulotno", "packagen", "singlepackageqty", "discreteqty", "singleweight", "qty", "iscounting", "issame", "checkername", "insert_time", "remark", "deleted", "deletedbyname", "deletedtime"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' Of the FDot groups, only s_FDot4 names any columns for this table. Each _C property returns
    ''' the same text as its plain counterpart.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' These are the four Decimal columns other than PackageN. PackageN is also Decimal but appears
    ''' in none of the groups.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return "Qty,DiscreteQty,SinglePackageQty,SingleWeight"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return "Qty,DiscreteQty,SinglePackageQty,SingleWeight"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Only Qty and DiscreteQty are named here. PackageN, SinglePackageQty and SingleWeight are
    ''' left out, even though they are Decimal too.
    ''' </summary>
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return "Qty,DiscreteQty"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return "Qty,DiscreteQty"
        End Get
    End Property
    ''' <summary>
    ''' This is the full column list, with the same text and order as cl_Field.
    ''' </summary>
    Public Overrides ReadOnly Property s_F As String
        Get
            Return "CII_ID,CI_ID,No,Ist_ID,Sub_Ist_ID,StoreArea,Item_ID,IV_ID,Product_ID,PS_ID,Item_Version,PS_Version,Item_ID_PS,Item_PS,Status_ID,LotID,ManuLotNo,PackageN,SinglePackageQty,DiscreteQty,SingleWeight,Qty,IsCounting,IsSame,CheckerName,Insert_Time,Remark,Deleted,DeletedByName,DeletedTime"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "CII_ID,CI_ID,No,Ist_ID,Sub_Ist_ID,StoreArea,Item_ID,IV_ID,Product_ID,PS_ID,Item_Version,PS_Version,Item_ID_PS,Item_PS,Status_ID,LotID,ManuLotNo,PackageN,SinglePackageQty,DiscreteQty,SingleWeight,Qty,IsCounting,IsSame,CheckerName,Insert_Time,Remark,Deleted,DeletedByName,DeletedTime"
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The getter returns the stored value as it is, with no fallback to a default when it is
    ''' Nothing.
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to CheckInventoryItem.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' The fallback name is written back to mTable, so later reads return it without taking
            ' this branch again.
            If mTable = "" Then
                mTable = "CheckInventoryItem"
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
    ''' Looks up the shared list by the enum's integer value. For example, GetColName(e_IsCounting)
    ''' gives Cols(22), which is "iscounting", in lower case unlike c_IsCounting. An enum value cast
    ''' from a number outside 0 to 29 makes the List indexer throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_CheckInventoryItem) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Each getter returns GetValue for its column. Each setter passes the value to SetValue and
    ''' then gives the same column to NewDirtyCol. Because both calls in a setter use one c_
    ''' constant, they always name the same column.
    ''' </summary>
    Public Property f_CII_ID() As Long
        Get
            Return GetValue(c_CII_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_CII_ID, Value)
            NewDirtyCol(c_CII_ID)
        End Set
    End Property
    Public Property f_CI_ID() As Long
        Get
            Return GetValue(c_CI_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_CI_ID, Value)
            NewDirtyCol(c_CI_ID)
        End Set
    End Property
    Public Property f_No() As Integer
        Get
            Return GetValue(c_No)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_No, Value)
            NewDirtyCol(c_No)
        End Set
    End Property
    Public Property f_Ist_ID() As Integer
        Get
            Return GetValue(c_Ist_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ist_ID, Value)
            NewDirtyCol(c_Ist_ID)
        End Set
    End Property
    Public Property f_Sub_Ist_ID() As Integer
        Get
            Return GetValue(c_Sub_Ist_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Sub_Ist_ID, Value)
            NewDirtyCol(c_Sub_Ist_ID)
        End Set
    End Property
    Public Property f_StoreArea() As String
        Get
            Return GetValue(c_StoreArea)
        End Get
        Set(ByVal Value As String)
            SetValue(c_StoreArea, Value)
            NewDirtyCol(c_StoreArea)
        End Set
    End Property
    Public Property f_Item_ID() As Integer
        Get
            Return GetValue(c_Item_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Item_ID, Value)
            NewDirtyCol(c_Item_ID)
        End Set
    End Property
    Public Property f_IV_ID() As Integer
        Get
            Return GetValue(c_IV_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_IV_ID, Value)
            NewDirtyCol(c_IV_ID)
        End Set
    End Property
    Public Property f_Product_ID() As Integer
        Get
            Return GetValue(c_Product_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Product_ID, Value)
            NewDirtyCol(c_Product_ID)
        End Set
    End Property
    Public Property f_PS_ID() As Integer
        Get
            Return GetValue(c_PS_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_PS_ID, Value)
            NewDirtyCol(c_PS_ID)
        End Set
    End Property
    ''' <summary>
    ''' Item_Version and PS_Version are strings, while IV_ID and PS_ID are Integer. This class does
    ''' not check that a version string matches the ID stored beside it.
    ''' </summary>
    Public Property f_Item_Version() As String
        Get
            Return GetValue(c_Item_Version)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Item_Version, Value)
            NewDirtyCol(c_Item_Version)
        End Set
    End Property
    Public Property f_PS_Version() As String
        Get
            Return GetValue(c_PS_Version)
        End Get
        Set(ByVal Value As String)
            SetValue(c_PS_Version, Value)
            NewDirtyCol(c_PS_Version)
        End Set
    End Property
    ''' <summary>
    ''' Item_ID_PS and Item_PS are written independently of Item_ID and PS_ID, and no setter here
    ''' fills one from the other.
    ''' </summary>
    Public Property f_Item_ID_PS() As Integer
        Get
            Return GetValue(c_Item_ID_PS)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Item_ID_PS, Value)
            NewDirtyCol(c_Item_ID_PS)
        End Set
    End Property
    Public Property f_Item_PS() As String
        Get
            Return GetValue(c_Item_PS)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Item_PS, Value)
            NewDirtyCol(c_Item_PS)
        End Set
    End Property
    Public Property f_Status_ID() As Integer
        Get
            Return GetValue(c_Status_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Status_ID, Value)
            NewDirtyCol(c_Status_ID)
        End Set
    End Property
    ''' <summary>
    ''' LotID is Long, like CII_ID and CI_ID, and matches the Long f_LotID that t_CheckInventoryLot
    ''' records. The other ID properties of this class are Integer.
    ''' </summary>
    Public Property f_LotID() As Long
        Get
            Return GetValue(c_LotID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_LotID, Value)
            NewDirtyCol(c_LotID)
        End Set
    End Property
    Public Property f_ManuLotNo() As String
        Get
            Return GetValue(c_ManuLotNo)
        End Get
        Set(ByVal Value As String)
            SetValue(c_ManuLotNo, Value)
            NewDirtyCol(c_ManuLotNo)
        End Set
    End Property
    ''' <summary>
    ''' PackageN is Decimal, so a fractional package count is accepted. This class computes none of
    ''' PackageN, SinglePackageQty, DiscreteQty, SingleWeight or Qty from the others, so a caller
    ''' that changes one must keep the rest consistent itself.
    ''' </summary>
    Public Property f_PackageN() As Decimal
        Get
            Return GetValue(c_PackageN)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_PackageN, Value)
            NewDirtyCol(c_PackageN)
        End Set
    End Property
    Public Property f_SinglePackageQty() As Decimal
        Get
            Return GetValue(c_SinglePackageQty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_SinglePackageQty, Value)
            NewDirtyCol(c_SinglePackageQty)
        End Set
    End Property
    Public Property f_DiscreteQty() As Decimal
        Get
            Return GetValue(c_DiscreteQty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_DiscreteQty, Value)
            NewDirtyCol(c_DiscreteQty)
        End Set
    End Property
    Public Property f_SingleWeight() As Decimal
        Get
            Return GetValue(c_SingleWeight)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_SingleWeight, Value)
            NewDirtyCol(c_SingleWeight)
        End Set
    End Property
    Public Property f_Qty() As Decimal
        Get
            Return GetValue(c_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Qty, Value)
            NewDirtyCol(c_Qty)
        End Set
    End Property
    ''' <summary>
    ''' Each setter writes only its own column. Switching IsCounting therefore leaves the weight and
    ''' quantity columns as they were.
    ''' </summary>
    Public Property f_IsCounting() As Boolean
        Get
            Return GetValue(c_IsCounting)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_IsCounting, Value)
            NewDirtyCol(c_IsCounting)
        End Set
    End Property
    Public Property f_IsSame() As Boolean
        Get
            Return GetValue(c_IsSame)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_IsSame, Value)
            NewDirtyCol(c_IsSame)
        End Set
    End Property
    Public Property f_CheckerName() As String
        Get
            Return GetValue(c_CheckerName)
        End Get
        Set(ByVal Value As String)
            SetValue(c_CheckerName, Value)
            NewDirtyCol(c_CheckerName)
        End Set
    End Property
    ''' <summary>
    ''' Insert_Time gets no value from this class. It holds whatever the caller sets or the row
    ''' already contains.
    ''' </summary>
    Public Property f_Insert_Time() As Date
        Get
            Return GetValue(c_Insert_Time)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Insert_Time, Value)
            NewDirtyCol(c_Insert_Time)
        End Set
    End Property
    Public Property f_Remark() As String
        Get
            Return GetValue(c_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Remark, Value)
            NewDirtyCol(c_Remark)
        End Set
    End Property
    ''' <summary>
    ''' Setting f_Deleted does not fill DeletedByName or DeletedTime; callers must set those
    ''' alongside it. None of these properties removes a row.
    ''' </summary>
    Public Property f_Deleted() As Boolean
        Get
            Return GetValue(c_Deleted)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Deleted, Value)
            NewDirtyCol(c_Deleted)
        End Set
    End Property
    Public Property f_DeletedByName() As String
        Get
            Return GetValue(c_DeletedByName)
        End Get
        Set(ByVal Value As String)
            SetValue(c_DeletedByName, Value)
            NewDirtyCol(c_DeletedByName)
        End Set
    End Property
    Public Property f_DeletedTime() As Date
        Get
            Return GetValue(c_DeletedTime)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_DeletedTime, Value)
            NewDirtyCol(c_DeletedTime)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' Each constructor forwards its arguments unchanged to the matching BaseTable constructor.
    ''' Only New(mop) adds a step of its own.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(ByVal mop As Op, ByVal ID As Long)
        MyBase.New(mop, ID)
    End Sub
    Public Sub New(ByVal T As SqlClient.SqlTransaction, ByVal ID As Long)
        MyBase.New(T, ID)
    End Sub
    ''' <summary>
    ''' A new record whose SQL runs through mop; no row is loaded.
    ''' </summary>
    Public Sub New(ByVal mop As Op)
        MyBase.New()
        ' Op is assigned only after the parameterless base constructor has finished, so whatever
        ' that constructor does runs before mop is set.
        MyBase.Op = mop
    End Sub
#End Region
End Class
