Imports DataControl

''' <summary>
''' Table: the parts ledger of an account book (t_AcPart), named by the book (Bu_Ac.Ac_Table, created by
''' Ac_Book.Ac_Part_Wujin_Create_Table). One entry: a quantity of one item version and lot booked in
''' (Ac_IO 1) or out (Ac_IO -1) under a title; Ac_Left is the balance after it.
''' </summary>
Public Class t_AcPart
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Ac_Part
        ''' <summary>
        ''' The enum starts at 0, so e_Ac_ID is 0 and e_Ac_ValueNoTax is 47, one value for each of
        ''' the 48 names in mCols. For example, e_Ac_Left is 25 and GetColName(e_Ac_Left) returns
        ''' "ac_left", the 26th entry. A member inserted or removed here shifts every later index,
        ''' so the two lists must change together.
        ''' </summary>
        e_Ac_ID
        e_Ac_Date
        e_Ac_IO
        e_Ac_Title_ID
        e_Ac_Quantity
        e_Item_ID
        e_IV_ID
        e_LotID
        e_Ac_Entity
        e_Ac_Entity_Name
        e_Ac_RecordNo
        e_POI_ID
        e_Iss_ID
        e_Ac_Unit
        e_AcR_ID
        e_Planner
        e_Purchaser
        e_Recorder
        e_Doer
        e_RID
        e_NCR_No
        e_Ac_Remark
        e_Description
        e_SID
        e_COQ_ID
        e_Ac_Left
        e_Settled
        e_MPI_ID
        e_MPIWC_ID
        e_op_Date
        e_Ac_Price
        e_Ac_Value
        e_Status_ID
        e_AcLotNo
        e_Y
        e_M
        e_D
        e_SA_Des
        e_DII_ID
        e_DIII_ID
        e_SMLI_ID
        e_SMM_ID
        e_SMT_ID
        e_DIIS_ID
        e_MPIWC_Iss
        e_TaxRate
        e_Ac_PriceNoTax
        e_Ac_ValueNoTax
    End Enum
    ''' <summary>
    ''' These mixed-case names spell the same columns as the lower-case entries of mCols. Every f_
    ''' property below and Box_Out use these constants, never the lower-case names.
    ''' </summary>
    Public Const c_Ac_ID As String = "Ac_ID"
    Public Const c_Ac_Date As String = "Ac_Date"
    Public Const c_Ac_IO As String = "Ac_IO"
    Public Const c_Ac_Title_ID As String = "Ac_Title_ID"
    Public Const c_Ac_Quantity As String = "Ac_Quantity"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_LotID As String = "LotID"
    Public Const c_Ac_Entity As String = "Ac_Entity"
    Public Const c_Ac_Entity_Name As String = "Ac_Entity_Name"
    Public Const c_Ac_RecordNo As String = "Ac_RecordNo"
    Public Const c_POI_ID As String = "POI_ID"
    Public Const c_Iss_ID As String = "Iss_ID"
    Public Const c_Ac_Unit As String = "Ac_Unit"
    Public Const c_AcR_ID As String = "AcR_ID"
    Public Const c_Planner As String = "Planner"
    Public Const c_Purchaser As String = "Purchaser"
    Public Const c_Recorder As String = "Recorder"
    Public Const c_Doer As String = "Doer"
    Public Const c_RID As String = "RID"
    Public Const c_NCR_No As String = "NCR_No"
    Public Const c_Ac_Remark As String = "Ac_Remark"
    Public Const c_Description As String = "Description"
    Public Const c_SID As String = "SID"
    Public Const c_COQ_ID As String = "COQ_ID"
    Public Const c_Ac_Left As String = "Ac_Left"
    Public Const c_Settled As String = "Settled"
    Public Const c_MPI_ID As String = "MPI_ID"
    Public Const c_MPIWC_ID As String = "MPIWC_ID"
    Public Const c_op_Date As String = "op_Date"
    Public Const c_Ac_Price As String = "Ac_Price"
    Public Const c_Ac_Value As String = "Ac_Value"
    Public Const c_Status_ID As String = "Status_ID"
    Public Const c_AcLotNo As String = "AcLotNo"
    Public Const c_Y As String = "Y"
    Public Const c_M As String = "M"
    Public Const c_D As String = "D"
    Public Const c_SA_Des As String = "SA_Des"
    Public Const c_DII_ID As String = "DII_ID"
    Public Const c_DIII_ID As String = "DIII_ID"
    Public Const c_SMLI_ID As String = "SMLI_ID"
    Public Const c_SMM_ID As String = "SMM_ID"
    Public Const c_SMT_ID As String = "SMT_ID"
    Public Const c_DIIS_ID As String = "DIIS_ID"
    Public Const c_MPIWC_Iss As String = "MPIWC_Iss"
    Public Const c_TaxRate As String = "TaxRate"
    Public Const c_Ac_PriceNoTax As String = "Ac_PriceNoTax"
    Public Const c_Ac_ValueNoTax As String = "Ac_ValueNoTax"

    ''' <summary>
    ''' cl_Field and cl_Field_C are the same string, and s_F and s_F_C below return it again: the 48
    ''' columns in enum order. A new column has to be added here, in both properties, in the enum,
    ''' in mCols, as a c_ constant and as an f_ property.
    ''' </summary>
    Public Const cl_Field As String = "Ac_ID,Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity,Item_ID,IV_ID,LotID,Ac_Entity,Ac_Entity_Name,Ac_RecordNo,POI_ID,Iss_ID,Ac_Unit,AcR_ID,Planner,Purchaser,Recorder,Doer,RID,NCR_No,Ac_Remark,Description,SID,COQ_ID,Ac_Left,Settled,MPI_ID,MPIWC_ID,op_Date,Ac_Price,Ac_Value,Status_ID,AcLotNo,Y,M,D,SA_Des,DII_ID,DIII_ID,SMLI_ID,SMM_ID,SMT_ID,DIIS_ID,MPIWC_Iss,TaxRate,Ac_PriceNoTax,Ac_ValueNoTax"
    Public Const cl_Field_C As String = "Ac_ID,Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity,Item_ID,IV_ID,LotID,Ac_Entity,Ac_Entity_Name,Ac_RecordNo,POI_ID,Iss_ID,Ac_Unit,AcR_ID,Planner,Purchaser,Recorder,Doer,RID,NCR_No,Ac_Remark,Description,SID,COQ_ID,Ac_Left,Settled,MPI_ID,MPIWC_ID,op_Date,Ac_Price,Ac_Value,Status_ID,AcLotNo,Y,M,D,SA_Des,DII_ID,DIII_ID,SMLI_ID,SMM_ID,SMT_ID,DIIS_ID,MPIWC_Iss,TaxRate,Ac_PriceNoTax,Ac_ValueNoTax"

    ''' <summary>
    ''' Both start as Nothing. Only the two property setters below assign them, and none of the
    ''' constructors in this class does.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' The constructors that take UserDefineTableName overwrite this initial value only after
    ''' MyBase.New has returned. Until then the instance reports Ac_Part, or the fallback in Table.
    ''' </summary>
    Dim mTable As String = "Ac_Part"

    ''' <summary>
    ''' The ID column is Ac_ID for every instance, including those pointed at a user-named table of
    ''' the same layout.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Ac_ID
    ''' <summary>
    ''' This one list is shared by all t_AcPart instances. Cols hands it out directly, so a caller
    ''' that changes it changes it for every instance.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "ac_id", "ac_date", "ac_io", "ac_title_id", "ac_quantity", "item_id", "iv_id", "lotid", "ac_entity", "ac_entity_name", "ac_recordno", "poi_id", "iss_id", "ac_unit", "acr_id", "planner", "purchaser", "recorder", "doer", "rid", "ncr_no", "ac_remark", "description", "sid", "coq_id", "ac_left", "settled", "mpi_id", "mpiwc_id", "op_date", "ac_price", "ac_value", "status_id", "aclotno", "y", "m", "d", "sa_des", "dii_id", "diii_id", "smli_id", "smm_id", "smt_id", "diis_id", "mpiwc_iss", "taxrate", "ac_pricenotax", "ac_valuenotax"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' The eight overrides from s_FDot2 through s_FSum_C all return an empty string, so this table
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
    ''' s_F and s_F_C return the same text as cl_Field, in the column order of the enum.
    ''' </summary>
    Public Overrides ReadOnly Property s_F As String
        Get
            Return "Ac_ID,Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity,Item_ID,IV_ID,LotID,Ac_Entity,Ac_Entity_Name,Ac_RecordNo,POI_ID,Iss_ID,Ac_Unit,AcR_ID,Planner,Purchaser,Recorder,Doer,RID,NCR_No,Ac_Remark,Description,SID,COQ_ID,Ac_Left,Settled,MPI_ID,MPIWC_ID,op_Date,Ac_Price,Ac_Value,Status_ID,AcLotNo,Y,M,D,SA_Des,DII_ID,DIII_ID,SMLI_ID,SMM_ID,SMT_ID,DIIS_ID,MPIWC_Iss,TaxRate,Ac_PriceNoTax,Ac_ValueNoTax"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "Ac_ID,Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity,Item_ID,IV_ID,LotID,Ac_Entity,Ac_Entity_Name,Ac_RecordNo,POI_ID,Iss_ID,Ac_Unit,AcR_ID,Planner,Purchaser,Recorder,Doer,RID,NCR_No,Ac_Remark,Description,SID,COQ_ID,Ac_Left,Settled,MPI_ID,MPIWC_ID,op_Date,Ac_Price,Ac_Value,Status_ID,AcLotNo,Y,M,D,SA_Des,DII_ID,DIII_ID,SMLI_ID,SMM_ID,SMT_ID,DIIS_ID,MPIWC_Iss,TaxRate,Ac_PriceNoTax,Ac_ValueNoTax"
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The value is stored on this instance only. The getter has no fallback, so it returns Nothing
    ''' until something sets it.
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Ac_Part.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                ' The fallback is written back into mTable, so later reads skip the test. An
                ' instance built with UserDefineTableName "" therefore also ends up on Ac_Part.
                mTable = "Ac_Part"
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
    ''' The enum value is used directly as a list index. For example, en_Ac_Part.e_IV_ID is 6, and
    ''' Cols(6) is "iv_id". The lower-case entry of mCols is returned, not the matching c_ constant.
    ''' </summary>
    Public Function GetColName(index As en_Ac_Part) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Every f_ property follows one pattern: the getter returns GetValue for its c_ column as the
    ''' declared type, and the setter calls SetValue and then NewDirtyCol with the same name. A new
    ''' property needs both calls in its setter.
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
    ''' Box_Out below writes the literal -1 under the same column name into the box IO tables,
    ''' keeping the sign convention of this ledger.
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
    Public Property f_Ac_Title_ID() As Integer
        Get
            Return GetValue(c_Ac_Title_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ac_Title_ID, Value)
            NewDirtyCol(c_Ac_Title_ID)
        End Set
    End Property
    ''' <summary>
    ''' A Decimal, so fractional quantities are kept. Box_Out skips any part whose quantity here is
    ''' exactly 0.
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
    Public Property f_Item_ID() As Long
        Get
            Return GetValue(c_Item_ID)
        End Get
        Set(ByVal Value As Long)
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
    Public Property f_LotID() As Long
        Get
            Return GetValue(c_LotID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_LotID, Value)
            NewDirtyCol(c_LotID)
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
    Public Property f_Ac_RecordNo() As String
        Get
            Return GetValue(c_Ac_RecordNo)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Ac_RecordNo, Value)
            NewDirtyCol(c_Ac_RecordNo)
        End Set
    End Property
    Public Property f_POI_ID() As Long
        Get
            Return GetValue(c_POI_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_POI_ID, Value)
            NewDirtyCol(c_POI_ID)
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
    Public Property f_Ac_Unit() As String
        Get
            Return GetValue(c_Ac_Unit)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Ac_Unit, Value)
            NewDirtyCol(c_Ac_Unit)
        End Set
    End Property
    Public Property f_AcR_ID() As Long
        Get
            Return GetValue(c_AcR_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_AcR_ID, Value)
            NewDirtyCol(c_AcR_ID)
        End Set
    End Property
    Public Property f_Planner() As Integer
        Get
            Return GetValue(c_Planner)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Planner, Value)
            NewDirtyCol(c_Planner)
        End Set
    End Property
    Public Property f_Purchaser() As Integer
        Get
            Return GetValue(c_Purchaser)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Purchaser, Value)
            NewDirtyCol(c_Purchaser)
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
    Public Property f_Doer() As Integer
        Get
            Return GetValue(c_Doer)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Doer, Value)
            NewDirtyCol(c_Doer)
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
    Public Property f_NCR_No() As String
        Get
            Return GetValue(c_NCR_No)
        End Get
        Set(ByVal Value As String)
            SetValue(c_NCR_No, Value)
            NewDirtyCol(c_NCR_No)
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
    Public Property f_Description() As String
        Get
            Return GetValue(c_Description)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Description, Value)
            NewDirtyCol(c_Description)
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
    Public Property f_COQ_ID() As Long
        Get
            Return GetValue(c_COQ_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_COQ_ID, Value)
            NewDirtyCol(c_COQ_ID)
        End Set
    End Property
    ''' <summary>
    ''' Its type matches Ac_Quantity, so a balance can be carried in the same Decimal precision as
    ''' the entries that change it.
    ''' </summary>
    Public Property f_Ac_Left() As Decimal
        Get
            Return GetValue(c_Ac_Left)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Ac_Left, Value)
            NewDirtyCol(c_Ac_Left)
        End Set
    End Property
    Public Property f_Settled() As Boolean
        Get
            Return GetValue(c_Settled)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Settled, Value)
            NewDirtyCol(c_Settled)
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
    Public Property f_op_Date() As Date
        Get
            Return GetValue(c_op_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_op_Date, Value)
            NewDirtyCol(c_op_Date)
        End Set
    End Property
    ''' <summary>
    ''' Nothing in this class derives Ac_Value from Ac_Price and Ac_Quantity. Each setter stores
    ''' only its own column, so callers must keep them consistent.
    ''' </summary>
    Public Property f_Ac_Price() As Decimal
        Get
            Return GetValue(c_Ac_Price)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Ac_Price, Value)
            NewDirtyCol(c_Ac_Price)
        End Set
    End Property
    Public Property f_Ac_Value() As Decimal
        Get
            Return GetValue(c_Ac_Value)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Ac_Value, Value)
            NewDirtyCol(c_Ac_Value)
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
    ''' Y, M and D are stored apart from Ac_Date. Setting f_Ac_Date does not change them, and
    ''' setting them does not change it.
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
    Public Property f_DII_ID() As Long
        Get
            Return GetValue(c_DII_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_DII_ID, Value)
            NewDirtyCol(c_DII_ID)
        End Set
    End Property
    Public Property f_DIII_ID() As Long
        Get
            Return GetValue(c_DIII_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_DIII_ID, Value)
            NewDirtyCol(c_DIII_ID)
        End Set
    End Property
    ''' <summary>
    ''' In Box_Out these three IDs choose the box levels: a value above 0 produces a row in the
    ''' basic, middle or top IO table, and 0 or below produces none for that level.
    ''' </summary>
    Public Property f_SMLI_ID() As Long
        Get
            Return GetValue(c_SMLI_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_SMLI_ID, Value)
            NewDirtyCol(c_SMLI_ID)
        End Set
    End Property
    Public Property f_SMM_ID() As Long
        Get
            Return GetValue(c_SMM_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_SMM_ID, Value)
            NewDirtyCol(c_SMM_ID)
        End Set
    End Property
    Public Property f_SMT_ID() As Long
        Get
            Return GetValue(c_SMT_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_SMT_ID, Value)
            NewDirtyCol(c_SMT_ID)
        End Set
    End Property
    Public Property f_DIIS_ID() As Long
        Get
            Return GetValue(c_DIIS_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_DIIS_ID, Value)
            NewDirtyCol(c_DIIS_ID)
        End Set
    End Property
    Public Property f_MPIWC_Iss() As Long
        Get
            Return GetValue(c_MPIWC_Iss)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_MPIWC_Iss, Value)
            NewDirtyCol(c_MPIWC_Iss)
        End Set
    End Property
    ''' <summary>
    ''' TaxRate, Ac_PriceNoTax and Ac_ValueNoTax are independent columns here; no setter computes
    ''' one from another or from Ac_Price and Ac_Value.
    ''' </summary>
    Public Property f_TaxRate() As Decimal
        Get
            Return GetValue(c_TaxRate)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_TaxRate, Value)
            NewDirtyCol(c_TaxRate)
        End Set
    End Property
    Public Property f_Ac_PriceNoTax() As Decimal
        Get
            Return GetValue(c_Ac_PriceNoTax)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Ac_PriceNoTax, Value)
            NewDirtyCol(c_Ac_PriceNoTax)
        End Set
    End Property
    Public Property f_Ac_ValueNoTax() As Decimal
        Get
            Return GetValue(c_Ac_ValueNoTax)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Ac_ValueNoTax, Value)
            NewDirtyCol(c_Ac_ValueNoTax)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' The table name is left to the Table fallback, so this object works on Ac_Part.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The row is handed to the base class, and the table name stays Ac_Part.
    ''' </summary>
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub

    ''' <summary>
    ''' An empty object over another table of the same layout.
    ''' </summary>
    Public Sub New(UserDefineTableName As String)
        ' The base constructor runs first with no name, so the custom table applies only from the
        ' assignment after it.
        MyBase.New()
        mTable = UserDefineTableName
    End Sub

    Public Sub New(UserDefineTableName As String, Dr As DataRow)
        ' If the base constructor reads Table while it runs, it still gets Ac_Part, so the custom
        ' name is also passed to MyBase.New directly.
        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName
    End Sub

    Public Sub New(mop As Op, UserDefineTableName As String)
        MyBase.New()
        ' Op is set before the table name, and no row is loaded, so the object starts empty.
        MyBase.Op = mop
        mTable = UserDefineTableName
    End Sub

#End Region

    ''' <summary>
    ''' Books BoxOut of the lot out of the boxes (new packaging) of business unit iBu, where the old
    ''' packaging stock shows it has left already: the quantity is matched against the lot's issue
    ''' entries in the unit's parts books (Ac_Book.Lot_Out_Ac), and for each part an outgoing row
    ''' (Ac_IO -1) is written to the unit's basic, middle and top box IO tables, for the boxes that
    ''' issue entry was taken from (SMLI_ID, SMM_ID, SMT_ID) and linked to it by Ac_ID.
    ''' </summary>
    Public Shared Sub Box_Out(ByVal iBu As Bu, ByVal LotID As Int64, ByVal BoxOut As Decimal)
        ' A zero or negative BoxOut returns at once, before any book is read or any row is
        ' written.
        If BoxOut <= 0 Then Exit Sub
        ' Only the books of type Ac_Book_Type.零部件帐 that iBu returns are searched. With none,
        ' Lot_Out_Ac gets an empty list.
        Dim Books As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.零部件帐)
        ' The quantities written below come from these parts, not from BoxOut itself. The box rows
        ' therefore add up to whatever Lot_Out_Ac assigned to the returned entries.
        Dim Parts As List(Of t_AcPart) = Ac_Book.Lot_Out_Ac(Books, LotID, BoxOut)
        ' One definition supplies the three IO table names (basic, middle, top) used for every
        ' part in the loop.
        Dim Def As t_Bu_Part_Box_Definition = iBu.Part_Box_Definition
        For Each P As t_AcPart In Parts
            ' Only an exact 0 is skipped; a negative part quantity is still written to the box
            ' tables.
            If P.f_Ac_Quantity = 0 Then Continue For
            ' The seven field names and the seven values below are matched by position, so their
            ' order must change together.
            Dim Fields As String = "SMLI_ID,SMM_ID,SMT_ID,LotID,Ac_ID,Ac_IO,Qty"
            ' Worked example: a part with SMLI_ID 5, SMM_ID 0, SMT_ID 9 and quantity 30 gives the
            ' values (5, 0, 9, LotID, its ID, -1, 30). That row goes into the basic and top IO
            ' tables and not into the middle one.
            Dim Values As Object() = New Object() {P.f_SMLI_ID, P.f_SMM_ID, P.f_SMT_ID, LotID, P.IDValue, -1, P.f_Ac_Quantity}
            ' Each level is tested on its own and the same Values array is reused, so one part can
            ' produce one to three identical rows, or none when all three IDs are 0 or below.
            If P.f_SMLI_ID > 0 Then DC.Insert(Def.f_Bu_Part_Box_Basic_IO, Fields, Values, "")
            If P.f_SMM_ID > 0 Then DC.Insert(Def.f_Bu_Part_Box_Middle_IO, Fields, Values, "")
            If P.f_SMT_ID > 0 Then DC.Insert(Def.f_Bu_Part_Box_Top_IO, Fields, Values, "")
        Next
    End Sub

End Class
