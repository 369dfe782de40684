Imports DataControl

''' <summary>
''' Table: the ledger of an account book (t_Ac), named by the book (Bu_Ac.Ac_Table): the columns every
''' ledger has, whether of parts or of products. Joined in queries to the lot (LotID), the title (Ac_Title_ID),
''' the product (Product_ID) and the product version (PS_ID).
''' </summary>
Public Class t_Ac
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Ac
        ''' <summary>
        ''' Enum values run 0 to 24 in declaration order, so e_Ac_Left is 14 and
        ''' GetColName(e_Ac_Left) gives Cols(14), "ac_left".
        ''' </summary>
        e_Ac_ID
        e_Ac_Date
        e_Ac_IO
        e_Ac_Title_ID
        e_Ac_Entity
        e_Ac_Entity_Name
        e_LotID
        e_Ac_RecordNo
        e_Ac_Unit
        e_Ac_Quantity
        e_Ac_Remark
        e_Item_ID
        e_IV_ID
        e_SID
        e_Ac_Left
        e_Product_ID
        e_PS_ID
        e_op_Date
        e_RID
        e_Status_ID
        e_AcLotNo
        e_Y
        e_M
        e_D
        ''' <summary>
        ''' e_SA_Des is 24, the last index of the 25-name mCols; a member added after it needs a
        ''' matching name appended to mCols.
        ''' </summary>
        e_SA_Des
    End Enum
    ''' <summary>
    ''' Column-name constants in their stored case, passed by the f_ properties to GetValue,
    ''' SetValue and NewDirtyCol.
    ''' </summary>
    Public Const c_Ac_ID As String = "Ac_ID"
    Public Const c_Ac_Date As String = "Ac_Date"
    Public Const c_Ac_IO As String = "Ac_IO"
    Public Const c_Ac_Title_ID As String = "Ac_Title_ID"
    Public Const c_Ac_Entity As String = "Ac_Entity"
    Public Const c_Ac_Entity_Name As String = "Ac_Entity_Name"
    Public Const c_LotID As String = "LotID"
    Public Const c_Ac_RecordNo As String = "Ac_RecordNo"
    Public Const c_Ac_Unit As String = "Ac_Unit"
    Public Const c_Ac_Quantity As String = "Ac_Quantity"
    Public Const c_Ac_Remark As String = "Ac_Remark"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_SID As String = "SID"
    Public Const c_Ac_Left As String = "Ac_Left"
    Public Const c_Product_ID As String = "Product_ID"
    Public Const c_PS_ID As String = "PS_ID"
    Public Const c_op_Date As String = "op_Date"
    Public Const c_RID As String = "RID"
    Public Const c_Status_ID As String = "Status_ID"
    Public Const c_AcLotNo As String = "AcLotNo"
    Public Const c_Y As String = "Y"
    Public Const c_M As String = "M"
    Public Const c_D As String = "D"
    Public Const c_SA_Des As String = "SA_Des"

    ''' <summary>
    ''' The same 25 names in the same order as mCols and en_Ac; cl_Field_C repeats it, and s_F and
    ''' s_F_C return the same text again as literals, so all four lists and the enum change
    ''' together.
    ''' </summary>
    Public Const cl_Field As String = "Ac_ID,Ac_Date,Ac_IO,Ac_Title_ID,Ac_Entity,Ac_Entity_Name,LotID,Ac_RecordNo,Ac_Unit,Ac_Quantity,Ac_Remark,Item_ID,IV_ID,SID,Ac_Left,Product_ID,PS_ID,op_Date,RID,Status_ID,AcLotNo,Y,M,D,SA_Des"
    Public Const cl_Field_C As String = "Ac_ID,Ac_Date,Ac_IO,Ac_Title_ID,Ac_Entity,Ac_Entity_Name,LotID,Ac_RecordNo,Ac_Unit,Ac_Quantity,Ac_Remark,Item_ID,IV_ID,SID,Ac_Left,Product_ID,PS_ID,op_Date,RID,Status_ID,AcLotNo,Y,M,D,SA_Des"

    ''' <summary>
    ''' Left Nothing until a caller sets Default_ConnectionString or Default_DataBase; nothing in
    ''' this class fills them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' Per instance, unlike mIDCol and mCols: the constructors that take a table name overwrite it,
    ''' so objects can point at different ledger tables while sharing one column list and key.
    ''' </summary>
    Dim mTable As String = "Ac"

    ''' <summary>
    ''' Shared: every ledger table reached through this class is treated as keyed by Ac_ID, whatever
    ''' mTable names.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Ac_ID
    ''' <summary>
    ''' Lower-case names read through Cols and GetColName; the list is Shared, so it has to fit
    ''' every table the name constructors point at.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "ac_id", "ac_date", "ac_io", "ac_title_id", "ac_entity", "ac_entity_name", "lotid", "ac_recordno", "ac_unit", "ac_quantity", "ac_remark", "item_id", "iv_id", "sid", "ac_left", "product_id", "ps_id", "op_date", "rid", "status_id", "aclotno", "y", "m", "d", "sa_des"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' No column is in the two-, four- or ten-decimal lists or the sum list; Ac_Quantity and
    ''' Ac_Left are Decimal yet appear in none of them.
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
    Public Overrides ReadOnly Property s_F As String
        Get
            ' Returns a literal rather than cl_Field, so editing cl_Field alone leaves this list
            ' unchanged.
            Return "Ac_ID,Ac_Date,Ac_IO,Ac_Title_ID,Ac_Entity,Ac_Entity_Name,LotID,Ac_RecordNo,Ac_Unit,Ac_Quantity,Ac_Remark,Item_ID,IV_ID,SID,Ac_Left,Product_ID,PS_ID,op_Date,RID,Status_ID,AcLotNo,Y,M,D,SA_Des"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "Ac_ID,Ac_Date,Ac_IO,Ac_Title_ID,Ac_Entity,Ac_Entity_Name,LotID,Ac_RecordNo,Ac_Unit,Ac_Quantity,Ac_Remark,Item_ID,IV_ID,SID,Ac_Left,Product_ID,PS_ID,op_Date,RID,Status_ID,AcLotNo,Y,M,D,SA_Des"
        End Get
    End Property
#End Region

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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Ac.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' Reached with an empty or Nothing name (Nothing equals "" in Visual Basic), including
            ' when a name constructor is passed "", which then reads the Ac table.
            If mTable = "" Then
                mTable = "Ac"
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
            ' The Shared list itself, not a copy: a change made through Cols affects every t_Ac,
            ' whatever its table.
            Return mCols
        End Get
    End Property

    Public Function GetColName(index As en_Ac) As String
        ' The enum converts to its index into the list; the name returned is the lower-case one,
        ' "ac_title_id" for e_Ac_Title_ID (3), not the case of the c_ constant.
        Return Cols(index)
    End Function

    Public Property f_Ac_ID() As Long
        Get
            ' Converted to Long on return; a Nothing value reads as 0.
            Return GetValue(c_Ac_ID)
        End Get
        Set(ByVal Value As Long)
            ' Each setter stores the value, then records the column with NewDirtyCol; this file
            ' keeps that order in every property.
            SetValue(c_Ac_ID, Value)
            NewDirtyCol(c_Ac_ID)
        End Set
    End Property
    Public Property f_Ac_Date() As Date
        Get
            ' Converted to Date on return, so a Nothing value reads as Date.MinValue rather than
            ' raising an error.
            Return GetValue(c_Ac_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Ac_Date, Value)
            NewDirtyCol(c_Ac_Date)
        End Set
    End Property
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
    ''' Long, where f_Ac_Title_ID, f_IV_ID, f_Product_ID and f_PS_ID are Integer; assigning a value
    ''' beyond the Integer range to those raises OverflowException.
    ''' </summary>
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
            ' A Nothing value stays Nothing for the String properties, unlike the numeric ones,
            ' which read as 0.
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
    ''' Decimal, so quantities keep their fractional digits; a Nothing value reads as 0.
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
    Public Property f_IV_ID() As Integer
        Get
            Return GetValue(c_IV_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_IV_ID, Value)
            NewDirtyCol(c_IV_ID)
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
    ''' <summary>
    ''' Decimal like Ac_Quantity; both read as 0 when GetValue gives Nothing.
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
    Public Property f_op_Date() As Date
        Get
            Return GetValue(c_op_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_op_Date, Value)
            NewDirtyCol(c_op_Date)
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
    ''' Y, M and D are Integer columns of their own, separate from Ac_Date; nothing in this class
    ''' keeps them consistent with it.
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

#Region "9.Constructors"
    ''' <summary>
    ''' Field initialisers run right after MyBase.New, so mTable holds "Ac" when this constructor
    ''' ends.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' An empty object over another table of the same layout.
    ''' </summary>
    Public Sub New(UserDefineTableName As String)
        ' mTable can only be assigned after this call, because MyBase.New must come first; the
        ' initialiser sets "Ac" in between and the next line replaces it.
        MyBase.New()
        ' Only the table name changes; columns, key and field lists stay those of Ac, so the named
        ' table needs the same layout.
        mTable = UserDefineTableName
    End Sub

    Public Sub New(mop As Op, UserDefineTableName As String)
        MyBase.New()
        ' Assigns mop to the base Op property after the base constructor has run, so that
        ' constructor sees no Op; the table name is set after that.
        MyBase.Op = mop
        ' Same override as the single-argument constructor: "" or Nothing here falls back to "Ac"
        ' when Table is read.
        mTable = UserDefineTableName
    End Sub

#End Region

End Class
