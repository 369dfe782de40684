Imports DataControl

''' <summary>
''' Table: the product ledger of an account book (t_AcPro), named by the book (Bu_Ac.Ac_Table, created by
''' Ac_Book.Ac_Pro_Create_Ac_Table). One entry: a quantity of one product version and lot booked in (Ac_IO 1)
''' or out (Ac_IO -1) under a title, for a counterparty, on a sheet (SID); SV_ID links the sale it made.
''' </summary>
Public Class t_AcPro
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Ac_Pro
        ''' <summary>
        ''' The enum starts at 0, so e_Ac_ID is 0 and e_Sub_Entity_Name is 41, one value for each of
        ''' the 42 names in mCols. For example, e_Ac_Quantity is 10 and GetColName returns
        ''' "ac_quantity". In t_AcPart the same column sits at index 4, so enum values of the two
        ''' ledgers are not interchangeable.
        ''' </summary>
        e_Ac_ID
        e_Ac_Date
        e_Ac_IO
        e_Ac_PO
        e_Ac_Title_ID
        e_Ac_Entity
        e_Ac_Entity_Name
        e_LotID
        e_Ac_RecordNo
        e_Ac_Unit
        e_Ac_Quantity
        e_Ac_Remark
        e_Item_ID
        e_Iss_ID
        e_IV_ID
        e_Delivery_ID
        e_DPI_ID
        e_Ac_By
        e_Operator
        e_Recorder
        e_SID
        e_Ac_Left
        e_Product_ID
        e_PS_ID
        e_Pro_LotNo
        e_Pass18
        e_MPI_ID
        e_MPIWC_ID
        e_Bu_ID
        e_In_Pallet_Qty
        e_Pallet_Max_No
        e_op_Date
        e_SV_ID
        e_RID
        e_Status_ID
        e_AcLotNo
        e_Y
        e_M
        e_D
        e_SA_Des
        e_Sub_Entity_ID
        e_Sub_Entity_Name
    End Enum
    ''' <summary>
    ''' These mixed-case names spell the same columns as the lower-case entries of mCols. The f_
    ''' properties, Get_Earliest_Date and ListMe callers use them.
    ''' </summary>
    Public Const c_Ac_ID As String = "Ac_ID"
    Public Const c_Ac_Date As String = "Ac_Date"
    Public Const c_Ac_IO As String = "Ac_IO"
    Public Const c_Ac_PO As String = "Ac_PO"
    Public Const c_Ac_Title_ID As String = "Ac_Title_ID"
    Public Const c_Ac_Entity As String = "Ac_Entity"
    Public Const c_Ac_Entity_Name As String = "Ac_Entity_Name"
    Public Const c_LotID As String = "LotID"
    Public Const c_Ac_RecordNo As String = "Ac_RecordNo"
    Public Const c_Ac_Unit As String = "Ac_Unit"
    Public Const c_Ac_Quantity As String = "Ac_Quantity"
    Public Const c_Ac_Remark As String = "Ac_Remark"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_Iss_ID As String = "Iss_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_Delivery_ID As String = "Delivery_ID"
    Public Const c_DPI_ID As String = "DPI_ID"
    Public Const c_Ac_By As String = "Ac_By"
    Public Const c_Operator As String = "Operator"
    Public Const c_Recorder As String = "Recorder"
    Public Const c_SID As String = "SID"
    Public Const c_Ac_Left As String = "Ac_Left"
    Public Const c_Product_ID As String = "Product_ID"
    Public Const c_PS_ID As String = "PS_ID"
    Public Const c_Pro_LotNo As String = "Pro_LotNo"
    Public Const c_Pass18 As String = "Pass18"
    Public Const c_MPI_ID As String = "MPI_ID"
    Public Const c_MPIWC_ID As String = "MPIWC_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_In_Pallet_Qty As String = "In_Pallet_Qty"
    Public Const c_Pallet_Max_No As String = "Pallet_Max_No"
    Public Const c_op_Date As String = "op_Date"
    Public Const c_SV_ID As String = "SV_ID"
    Public Const c_RID As String = "RID"
    Public Const c_Status_ID As String = "Status_ID"
    Public Const c_AcLotNo As String = "AcLotNo"
    Public Const c_Y As String = "Y"
    Public Const c_M As String = "M"
    Public Const c_D As String = "D"
    Public Const c_SA_Des As String = "SA_Des"
    Public Const c_Sub_Entity_ID As String = "Sub_Entity_ID"
    Public Const c_Sub_Entity_Name As String = "Sub_Entity_Name"

    ''' <summary>
    ''' cl_Field and cl_Field_C are the same string, and s_F and s_F_C return it again: the 42
    ''' columns in enum order. A new column has to be added here, in both properties, in the enum,
    ''' in mCols, as a c_ constant and as an f_ property.
    ''' </summary>
    Public Const cl_Field As String = "Ac_ID,Ac_Date,Ac_IO,Ac_PO,Ac_Title_ID,Ac_Entity,Ac_Entity_Name,LotID,Ac_RecordNo,Ac_Unit,Ac_Quantity,Ac_Remark,Item_ID,Iss_ID,IV_ID,Delivery_ID,DPI_ID,Ac_By,Operator,Recorder,SID,Ac_Left,Product_ID,PS_ID,Pro_LotNo,Pass18,MPI_ID,MPIWC_ID,Bu_ID,In_Pallet_Qty,Pallet_Max_No,op_Date,SV_ID,RID,Status_ID,AcLotNo,Y,M,D,SA_Des,Sub_Entity_ID,Sub_Entity_Name"
    Public Const cl_Field_C As String = "Ac_ID,Ac_Date,Ac_IO,Ac_PO,Ac_Title_ID,Ac_Entity,Ac_Entity_Name,LotID,Ac_RecordNo,Ac_Unit,Ac_Quantity,Ac_Remark,Item_ID,Iss_ID,IV_ID,Delivery_ID,DPI_ID,Ac_By,Operator,Recorder,SID,Ac_Left,Product_ID,PS_ID,Pro_LotNo,Pass18,MPI_ID,MPIWC_ID,Bu_ID,In_Pallet_Qty,Pallet_Max_No,op_Date,SV_ID,RID,Status_ID,AcLotNo,Y,M,D,SA_Des,Sub_Entity_ID,Sub_Entity_Name"

    ''' <summary>
    ''' Both start as Nothing and are assigned only through the two property setters below.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' Constructors with UserDefineTableName replace this only after MyBase.New returns. The
    ''' instances that ListMe creates carry the caller's Table value instead.
    ''' </summary>
    Dim mTable As String = "Ac_Pro"

    ''' <summary>
    ''' The ID column is Ac_ID for every instance, whatever table name it was built with.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Ac_ID
    ''' <summary>
    ''' This one list is shared by all t_AcPro instances and handed out directly by Cols, so
    ''' changing it affects every instance.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "ac_id", "ac_date", "ac_io", "ac_po", "ac_title_id", "ac_entity", "ac_entity_name", "lotid", "ac_recordno", "ac_unit", "ac_quantity", "ac_remark", "item_id", "iss_id", "iv_id", "delivery_id", "dpi_id", "ac_by", "operator", "recorder", "sid", "ac_left", "product_id", "ps_id", "pro_lotno", "pass18", "mpi_id", "mpiwc_id", "bu_id", "in_pallet_qty", "pallet_max_no", "op_date", "sv_id", "rid", "status_id", "aclotno", "y", "m", "d", "sa_des", "sub_entity_id", "sub_entity_name"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' The eight overrides from s_FDot2 through s_FSum_C all return an empty string, so this ledger
    ''' names no columns in any of those lists.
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
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return ""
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
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' s_F and s_F_C return the same text as cl_Field.
    ''' </summary>
    Public Overrides ReadOnly Property s_F As String
        Get
            Return "Ac_ID,Ac_Date,Ac_IO,Ac_PO,Ac_Title_ID,Ac_Entity,Ac_Entity_Name,LotID,Ac_RecordNo,Ac_Unit,Ac_Quantity,Ac_Remark,Item_ID,Iss_ID,IV_ID,Delivery_ID,DPI_ID,Ac_By,Operator,Recorder,SID,Ac_Left,Product_ID,PS_ID,Pro_LotNo,Pass18,MPI_ID,MPIWC_ID,Bu_ID,In_Pallet_Qty,Pallet_Max_No,op_Date,SV_ID,RID,Status_ID,AcLotNo,Y,M,D,SA_Des,Sub_Entity_ID,Sub_Entity_Name"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "Ac_ID,Ac_Date,Ac_IO,Ac_PO,Ac_Title_ID,Ac_Entity,Ac_Entity_Name,LotID,Ac_RecordNo,Ac_Unit,Ac_Quantity,Ac_Remark,Item_ID,Iss_ID,IV_ID,Delivery_ID,DPI_ID,Ac_By,Operator,Recorder,SID,Ac_Left,Product_ID,PS_ID,Pro_LotNo,Pass18,MPI_ID,MPIWC_ID,Bu_ID,In_Pallet_Qty,Pallet_Max_No,op_Date,SV_ID,RID,Status_ID,AcLotNo,Y,M,D,SA_Des,Sub_Entity_ID,Sub_Entity_Name"
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The value is stored on this instance only, and is Nothing until set. ListMe copies Op to the
    ''' entries it builds, but not this value.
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Ac_Pro.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                ' The fallback is written back into mTable. A name of "" passed to a constructor
                ' therefore also resolves to Ac_Pro.
                mTable = "Ac_Pro"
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
    ''' The enum value indexes the shared list directly. For example, en_Ac_Pro.e_LotID is 7, and
    ''' Cols(7) is "lotid".
    ''' </summary>
    Public Function GetColName(index As en_Ac_Pro) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Every f_ property follows one pattern: the getter returns GetValue for its c_ column as the
    ''' declared type, and the setter calls SetValue and then NewDirtyCol with that same name.
    ''' </summary>
    Public Property f_Ac_ID() As Long
        Get
            Return GetValue(c_Ac_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Ac_ID, Value)
            NewDirtyCol(c_Ac_ID)
        End Set
    End Property
    Public Property f_Ac_Date() As Date
        Get
            Return GetValue(c_Ac_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Ac_Date, Value)
            NewDirtyCol(c_Ac_Date)
        End Set
    End Property
    ''' <summary>
    ''' Get_Earliest_Date works on the sign of Ac_IO times Ac_Quantity. An entry with Ac_IO -1 and a
    ''' negative quantity therefore counts as coming in, not going out.
    ''' </summary>
    Public Property f_Ac_IO() As Integer
        Get
            Return GetValue(c_Ac_IO)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ac_IO, Value)
            NewDirtyCol(c_Ac_IO)
        End Set
    End Property
    Public Property f_Ac_PO() As String
        Get
            Return GetValue(c_Ac_PO)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Ac_PO, Value)
            NewDirtyCol(c_Ac_PO)
        End Set
    End Property
    Public Property f_Ac_Title_ID() As Integer
        Get
            Return GetValue(c_Ac_Title_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ac_Title_ID, Value)
            NewDirtyCol(c_Ac_Title_ID)
        End Set
    End Property
    Public Property f_Ac_Entity() As Long
        Get
            Return GetValue(c_Ac_Entity)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Ac_Entity, Value)
            NewDirtyCol(c_Ac_Entity)
        End Set
    End Property
    Public Property f_Ac_Entity_Name() As String
        Get
            Return GetValue(c_Ac_Entity_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Ac_Entity_Name, Value)
            NewDirtyCol(c_Ac_Entity_Name)
        End Set
    End Property
    Public Property f_LotID() As Long
        Get
            Return GetValue(c_LotID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_LotID, Value)
            NewDirtyCol(c_LotID)
        End Set
    End Property
    Public Property f_Ac_RecordNo() As String
        Get
            Return GetValue(c_Ac_RecordNo)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Ac_RecordNo, Value)
            NewDirtyCol(c_Ac_RecordNo)
        End Set
    End Property
    Public Property f_Ac_Unit() As String
        Get
            Return GetValue(c_Ac_Unit)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Ac_Unit, Value)
            NewDirtyCol(c_Ac_Unit)
        End Set
    End Property
    ''' <summary>
    ''' A Decimal, and the second factor of the in/out test in Get_Earliest_Date. A quantity of 0
    ''' makes an entry count as neither in nor out.
    ''' </summary>
    Public Property f_Ac_Quantity() As Decimal
        Get
            Return GetValue(c_Ac_Quantity)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Ac_Quantity, Value)
            NewDirtyCol(c_Ac_Quantity)
        End Set
    End Property
    Public Property f_Ac_Remark() As String
        Get
            Return GetValue(c_Ac_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Ac_Remark, Value)
            NewDirtyCol(c_Ac_Remark)
        End Set
    End Property
    Public Property f_Item_ID() As Long
        Get
            Return GetValue(c_Item_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Item_ID, Value)
            NewDirtyCol(c_Item_ID)
        End Set
    End Property
    Public Property f_Iss_ID() As Long
        Get
            Return GetValue(c_Iss_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Iss_ID, Value)
            NewDirtyCol(c_Iss_ID)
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
    Public Property f_Delivery_ID() As Integer
        Get
            Return GetValue(c_Delivery_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Delivery_ID, Value)
            NewDirtyCol(c_Delivery_ID)
        End Set
    End Property
    Public Property f_DPI_ID() As Long
        Get
            Return GetValue(c_DPI_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_DPI_ID, Value)
            NewDirtyCol(c_DPI_ID)
        End Set
    End Property
    Public Property f_Ac_By() As String
        Get
            Return GetValue(c_Ac_By)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Ac_By, Value)
            NewDirtyCol(c_Ac_By)
        End Set
    End Property
    Public Property f_Operator() As Integer
        Get
            Return GetValue(c_Operator)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Operator, Value)
            NewDirtyCol(c_Operator)
        End Set
    End Property
    Public Property f_Recorder() As Integer
        Get
            Return GetValue(c_Recorder)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Recorder, Value)
            NewDirtyCol(c_Recorder)
        End Set
    End Property
    Public Property f_SID() As Long
        Get
            Return GetValue(c_SID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_SID, Value)
            NewDirtyCol(c_SID)
        End Set
    End Property
    Public Property f_Ac_Left() As Decimal
        Get
            Return GetValue(c_Ac_Left)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Ac_Left, Value)
            NewDirtyCol(c_Ac_Left)
        End Set
    End Property
    ''' <summary>
    ''' Product_ID is an Integer, while Item_ID above is a Long, so the two IDs do not share one
    ''' range.
    ''' </summary>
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
    Public Property f_Pro_LotNo() As String
        Get
            Return GetValue(c_Pro_LotNo)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Pro_LotNo, Value)
            NewDirtyCol(c_Pro_LotNo)
        End Set
    End Property
    Public Property f_Pass18() As Boolean
        Get
            Return GetValue(c_Pass18)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Pass18, Value)
            NewDirtyCol(c_Pass18)
        End Set
    End Property
    Public Property f_MPI_ID() As Long
        Get
            Return GetValue(c_MPI_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_MPI_ID, Value)
            NewDirtyCol(c_MPI_ID)
        End Set
    End Property
    Public Property f_MPIWC_ID() As Long
        Get
            Return GetValue(c_MPIWC_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_MPIWC_ID, Value)
            NewDirtyCol(c_MPIWC_ID)
        End Set
    End Property
    Public Property f_Bu_ID() As Integer
        Get
            Return GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    ''' <summary>
    ''' In_Pallet_Qty is a whole-number Integer, while Pallet_Max_No is kept as a String.
    ''' </summary>
    Public Property f_In_Pallet_Qty() As Integer
        Get
            Return GetValue(c_In_Pallet_Qty)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_In_Pallet_Qty, Value)
            NewDirtyCol(c_In_Pallet_Qty)
        End Set
    End Property
    Public Property f_Pallet_Max_No() As String
        Get
            Return GetValue(c_Pallet_Max_No)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Pallet_Max_No, Value)
            NewDirtyCol(c_Pallet_Max_No)
        End Set
    End Property
    Public Property f_op_Date() As Date
        Get
            Return GetValue(c_op_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_op_Date, Value)
            NewDirtyCol(c_op_Date)
        End Set
    End Property
    Public Property f_SV_ID() As Long
        Get
            Return GetValue(c_SV_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_SV_ID, Value)
            NewDirtyCol(c_SV_ID)
        End Set
    End Property
    Public Property f_RID() As Long
        Get
            Return GetValue(c_RID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_RID, Value)
            NewDirtyCol(c_RID)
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
    Public Property f_AcLotNo() As String
        Get
            Return GetValue(c_AcLotNo)
        End Get
        Set(ByVal Value As String)
            SetValue(c_AcLotNo, Value)
            NewDirtyCol(c_AcLotNo)
        End Set
    End Property
    ''' <summary>
    ''' Y, M and D are separate columns. Nothing in this class fills them from Ac_Date or keeps them
    ''' in step with it.
    ''' </summary>
    Public Property f_Y() As Integer
        Get
            Return GetValue(c_Y)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Y, Value)
            NewDirtyCol(c_Y)
        End Set
    End Property
    Public Property f_M() As Integer
        Get
            Return GetValue(c_M)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_M, Value)
            NewDirtyCol(c_M)
        End Set
    End Property
    Public Property f_D() As Integer
        Get
            Return GetValue(c_D)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_D, Value)
            NewDirtyCol(c_D)
        End Set
    End Property
    Public Property f_SA_Des() As String
        Get
            Return GetValue(c_SA_Des)
        End Get
        Set(ByVal Value As String)
            SetValue(c_SA_Des, Value)
            NewDirtyCol(c_SA_Des)
        End Set
    End Property
    Public Property f_Sub_Entity_ID() As Integer
        Get
            Return GetValue(c_Sub_Entity_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Sub_Entity_ID, Value)
            NewDirtyCol(c_Sub_Entity_ID)
        End Set
    End Property
    Public Property f_Sub_Entity_Name() As String
        Get
            Return GetValue(c_Sub_Entity_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Sub_Entity_Name, Value)
            NewDirtyCol(c_Sub_Entity_Name)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' No table name is given, so Table falls back to Ac_Pro.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Dr As DataRow)
        ' The row goes to the base class, and the table name stays Ac_Pro.
        MyBase.New(Dr)
    End Sub

    ''' <summary>
    ''' An empty object over another table of the same layout.
    ''' </summary>
    Public Sub New(UserDefineTableName As String)
        ' The base constructor runs without the name, and the custom table applies from the next
        ' line on.
        MyBase.New()
        mTable = UserDefineTableName
    End Sub

    Public Sub New(UserDefineTableName As String, Dr As DataRow)
        ' While the base constructor runs, Table would still give Ac_Pro, so the custom name is
        ' passed to MyBase.New as well.
        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName
    End Sub

    Public Sub New(mop As Op)
        ' The Op is attached with the default Ac_Pro table and no row.
        MyBase.New()
        MyBase.Op = mop
    End Sub

    Public Sub New(mop As Op, UserDefineTableName As String)
        MyBase.New()
        ' The Op is set before the custom table name, and the object starts without a row.
        MyBase.Op = mop
        mTable = UserDefineTableName
    End Sub

#End Region

    ''' <summary>
    ''' Earliest Ac_Date on which the lot came into this ledger (an entry with Ac_IO*Ac_Quantity
    ''' above 0), or Nothing when it never did.
    ''' </summary>
    Public Function Get_Earliest_In_Date(ByVal LotID As Long) As Date
        ' This passes ">" to Get_Earliest_Date. Worked example: entries (Ac_IO 1, qty 50, day 1),
        ' (Ac_IO -1, qty 20, day 2) and (Ac_IO 1, qty -5, day 3) give products 50, -20 and -5, so
        ' only day 1 qualifies.
        Return Get_Earliest_Date(LotID, ">")
    End Function

    ''' <summary>
    ''' Earliest Ac_Date on which the lot left this ledger (an entry with Ac_IO*Ac_Quantity below 0),
    ''' or Nothing when it never did.
    ''' </summary>
    Public Function Get_Earliest_Out_Date(ByVal LotID As Long) As Date
        ' This passes "<". With the entries in the example above, day 2 and day 3 qualify, and the
        ' earlier of them, day 2, is returned.
        Return Get_Earliest_Date(LotID, "<")
    End Function

    Private Function Get_Earliest_Date(ByVal LotID As Long, ByVal Compare As String) As Date
        ' Compare is joined into the SQL text, giving for example "Min(Case When
        ' Ac_IO*Ac_Quantity>0 Then Ac_Date End) As D". The two callers pass only ">" or "<". The
        ' CASE has no ELSE, so non-matching rows give NULL, and MIN ignores them.
        Dim dt As DataTable = SmartQuery("Min(Case When Ac_IO*Ac_Quantity" & Compare & "0 Then Ac_Date End) As D", c_LotID, LotID)
        ' With no row, or when no entry matched so that D comes back NULL, the function returns
        ' Nothing. For a Date result that is the type's default value, so callers must compare
        ' against Nothing, not test for null.
        If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)("D")) Then Return Nothing
        ' D holds the earliest qualifying Ac_Date of the lot, converted from the database value
        ' with CDate.
        Return CDate(dt.Rows(0)("D"))
    End Function

    ''' <summary>
    ''' The entries of this ledger whose WhereField equals the value, read through Op when it is set.
    ''' </summary>
    Public Function ListMe(WhereField As String, WhereFieldValue As Object) As List(Of t_AcPro)
        ' An empty list, not Nothing, is returned when the query finds no rows.
        Dim LI As New List(Of t_AcPro)
        ' "*" selects every column, so each entry built below carries the full row.
        Dim dt = SmartQuery("*", WhereField, WhereFieldValue)
        For i = 0 To dt.Rows.Count - 1
            ' Table is passed rather than mTable, so the fallback has already been applied.
            ' Entries of a ledger built over a book's own table keep that table name instead of
            ' Ac_Pro.
            Dim n As New t_AcPro(Table, dt.Rows(i))
            ' Each entry gets the same Op as this object. When this object has none, the entries
            ' have none either.
            n.Op = Op
            LI.Add(n)
        Next
        Return LI
    End Function

End Class
