Imports DataControl

''' <summary>
''' Table: Account_Sheet, or the sheet table of a business unit (Account_Sheet_<Bu_ID>, Bu.Account_Sheet_Table)
''' (t_Account_Sheet). One sheet (voucher) header: direction, date, title, counterparty (Entity) and its base
''' (Sub_Entity_ID), record number, warehouse, book, and the combined sheet and delivery it belongs to. Its
''' ledger entries carry its SID.
''' </summary>
Public Class t_Account_Sheet
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Account_Sheet
        ''' <summary>
        ''' Values are numbered from 0, so e_SID is 0 and e_Delete_Time is 37, the last index of the
        ''' 38 names in mCols. A new column has to be added at the same position here, in mCols, in
        ''' cl_Field, cl_Field_C, s_F and s_F_C, and as a c_ constant.
        ''' </summary>
        e_SID
        e_IO
        e_Date
        e_Entity
        e_Entity_Name
        e_Title
        e_RNo
        e_Warehouse
        e_Doer
        e_Recorder
        e_Quality
        e_Remark
        e_Account
        e_WID
        e_Ac_Book_ID
        e_Bu_ID
        e_RID
        e_Audit
        e_OutItem_ID
        e_OutIV_ID
        e_OutBu_ID
        e_Out_Program_ID
        e_OutFPT_ID
        ''' <summary>
        ''' e_ASC_ID is 23, so GetColName(e_ASC_ID) returns Cols(23), which is "asc_id".
        ''' </summary>
        e_ASC_ID
        e_Fi_Product_Type_ID
        e_Fi_Product_Status_ID
        e_Y
        e_M
        e_D
        e_Sub_Entity_ID
        e_Sub_Entity_Name
        e_Delivery_ID
        e_IsRed
        e_NeedToSpecifyProgram
        e_Deleted
        e_DeletedBy
        e_DeletedByName
        e_Delete_Time
    End Enum
    ''' <summary>
    ''' These mixed-case names are the keys that the f_ properties pass to GetValue, SetValue and
    ''' NewDirtyCol. mCols holds the same names in lower case.
    ''' </summary>
    Public Const c_SID As String = "SID"
    Public Const c_IO As String = "IO"
    Public Const c_Date As String = "Date"
    Public Const c_Entity As String = "Entity"
    Public Const c_Entity_Name As String = "Entity_Name"
    Public Const c_Title As String = "Title"
    Public Const c_RNo As String = "RNo"
    Public Const c_Warehouse As String = "Warehouse"
    Public Const c_Doer As String = "Doer"
    Public Const c_Recorder As String = "Recorder"
    Public Const c_Quality As String = "Quality"
    Public Const c_Remark As String = "Remark"
    Public Const c_Account As String = "Account"
    Public Const c_WID As String = "WID"
    Public Const c_Ac_Book_ID As String = "Ac_Book_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_RID As String = "RID"
    Public Const c_Audit As String = "Audit"
    Public Const c_OutItem_ID As String = "OutItem_ID"
    Public Const c_OutIV_ID As String = "OutIV_ID"
    Public Const c_OutBu_ID As String = "OutBu_ID"
    Public Const c_Out_Program_ID As String = "Out_Program_ID"
    Public Const c_OutFPT_ID As String = "OutFPT_ID"
    Public Const c_ASC_ID As String = "ASC_ID"
    Public Const c_Fi_Product_Type_ID As String = "Fi_Product_Type_ID"
    Public Const c_Fi_Product_Status_ID As String = "Fi_Product_Status_ID"
    ''' <summary>
    ''' Y, M and D repeat the parts of Date in separate columns. Only Fill_SO_Sheet fills them from
    ''' the same Date, so setting f_Date alone leaves them unchanged.
    ''' </summary>
    Public Const c_Y As String = "Y"
    Public Const c_M As String = "M"
    Public Const c_D As String = "D"
    Public Const c_Sub_Entity_ID As String = "Sub_Entity_ID"
    Public Const c_Sub_Entity_Name As String = "Sub_Entity_Name"
    Public Const c_Delivery_ID As String = "Delivery_ID"
    Public Const c_IsRed As String = "IsRed"
    Public Const c_NeedToSpecifyProgram As String = "NeedToSpecifyProgram"
    Public Const c_Deleted As String = "Deleted"
    Public Const c_DeletedBy As String = "DeletedBy"
    Public Const c_DeletedByName As String = "DeletedByName"
    Public Const c_Delete_Time As String = "Delete_Time"

    ''' <summary>
    ''' cl_Field and cl_Field_C hold the same 38 names. s_F and s_F_C return their own copies of
    ''' this literal rather than these constants, so a change to the column list must be made in all
    ''' four strings.
    ''' </summary>
    Public Const cl_Field As String = "SID,IO,Date,Entity,Entity_Name,Title,RNo,Warehouse,Doer,Recorder,Quality,Remark,Account,WID,Ac_Book_ID,Bu_ID,RID,Audit,OutItem_ID,OutIV_ID,OutBu_ID,Out_Program_ID,OutFPT_ID,ASC_ID,Fi_Product_Type_ID,Fi_Product_Status_ID,Y,M,D,Sub_Entity_ID,Sub_Entity_Name,Delivery_ID,IsRed,NeedToSpecifyProgram,Deleted,DeletedBy,DeletedByName,Delete_Time"
    Public Const cl_Field_C As String = "SID,IO,Date,Entity,Entity_Name,Title,RNo,Warehouse,Doer,Recorder,Quality,Remark,Account,WID,Ac_Book_ID,Bu_ID,RID,Audit,OutItem_ID,OutIV_ID,OutBu_ID,Out_Program_ID,OutFPT_ID,ASC_ID,Fi_Product_Type_ID,Fi_Product_Status_ID,Y,M,D,Sub_Entity_ID,Sub_Entity_Name,Delivery_ID,IsRed,NeedToSpecifyProgram,Deleted,DeletedBy,DeletedByName,Delete_Time"

    ''' <summary>
    ''' These are per-instance connection settings. No member of this class sets them; they are only
    ''' read and written through the overrides below.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' This is the default table name. The constructors that take UserDefineTableName overwrite it
    ''' after the base constructor returns.
    ''' </summary>
    Dim mTable As String = "Account_Sheet"

    ''' <summary>
    ''' This is shared by every instance, so SID is the key column both for the default table and
    ''' for any user-named table of the same layout.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_SID
    ''' <summary>
    ''' The Cols property returns this shared list object itself. Code that changes the list through
    ''' Cols changes it for every t_Account_Sheet.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "sid", "io", "date", "entity", "entity_name", "title", "rno", "warehouse", "doer", "recorder", "quality", "remark", "account", "wid", "ac_book_id", "bu_id", "rid", "audit", "outitem_id", "outiv_id", "outbu_id", "out_program_id", "outfpt_id", "asc_id", "fi_product_type_id", "fi_product_status_id", "y", "m", "d", "sub_entity_id", "sub_entity_name", "delivery_id", "isred", "needtospecifyprogram", "deleted", "deletedby", "deletedbyname", "delete_time"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' This table has no columns listed for 2-, 4- or 10-decimal formatting or for summing, so each
    ''' of these eight properties returns an empty string.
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
    ''' This is the same list as cl_Field, in the same order as mCols.
    ''' </summary>
    Public Overrides ReadOnly Property s_F As String
        Get
            Return "SID,IO,Date,Entity,Entity_Name,Title,RNo,Warehouse,Doer,Recorder,Quality,Remark,Account,WID,Ac_Book_ID,Bu_ID,RID,Audit,OutItem_ID,OutIV_ID,OutBu_ID,Out_Program_ID,OutFPT_ID,ASC_ID,Fi_Product_Type_ID,Fi_Product_Status_ID,Y,M,D,Sub_Entity_ID,Sub_Entity_Name,Delivery_ID,IsRed,NeedToSpecifyProgram,Deleted,DeletedBy,DeletedByName,Delete_Time"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "SID,IO,Date,Entity,Entity_Name,Title,RNo,Warehouse,Doer,Recorder,Quality,Remark,Account,WID,Ac_Book_ID,Bu_ID,RID,Audit,OutItem_ID,OutIV_ID,OutBu_ID,Out_Program_ID,OutFPT_ID,ASC_ID,Fi_Product_Type_ID,Fi_Product_Status_ID,Y,M,D,Sub_Entity_ID,Sub_Entity_Name,Delivery_ID,IsRed,NeedToSpecifyProgram,Deleted,DeletedBy,DeletedByName,Delete_Time"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Account_Sheet.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' In VB a Nothing string compares equal to "", so this also covers the state inside
            ' the base constructor, before mTable's initialiser has run. It also covers New("")
            ' with an empty user table name; both cases yield Account_Sheet.
            If mTable = "" Then
                mTable = "Account_Sheet"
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
    ''' The enum value is used directly as the list index. A value outside 0 to 37, for example one
    ''' cast from an integer, makes the List indexer throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_Account_Sheet) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Every f_ property follows the same pattern. The getter returns GetValue(column), implicitly
    ''' converted to the declared type. The setter first stores the value with SetValue and then
    ''' records the column with NewDirtyCol.
    ''' </summary>
    Public Property f_SID() As Long
        Get
            Return GetValue(c_SID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_SID, Value)
            NewDirtyCol(c_SID)
        End Set
    End Property
    Public Property f_IO() As Integer
        Get
            Return GetValue(c_IO)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_IO, Value)
            NewDirtyCol(c_IO)
        End Set
    End Property
    ''' <summary>
    ''' The setter writes only the Date column; Y, M and D are not derived from it here.
    ''' </summary>
    Public Property f_Date() As Date
        Get
            Return GetValue(c_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Date, Value)
            NewDirtyCol(c_Date)
        End Set
    End Property
    Public Property f_Entity() As Integer
        Get
            Return GetValue(c_Entity)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Entity, Value)
            NewDirtyCol(c_Entity)
        End Set
    End Property
    Public Property f_Entity_Name() As String
        Get
            Return GetValue(c_Entity_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Entity_Name, Value)
            NewDirtyCol(c_Entity_Name)
        End Set
    End Property
    ''' <summary>
    ''' Title is held as an Integer. Fill_SO_Sheet assigns an Ac_Title.Title_No_SaleOffice enum
    ''' value, which is stored as its underlying number.
    ''' </summary>
    Public Property f_Title() As Integer
        Get
            Return GetValue(c_Title)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Title, Value)
            NewDirtyCol(c_Title)
        End Set
    End Property
    Public Property f_RNo() As String
        Get
            Return GetValue(c_RNo)
        End Get
        Set(ByVal Value As String)
            SetValue(c_RNo, Value)
            NewDirtyCol(c_RNo)
        End Set
    End Property
    ''' <summary>
    ''' Fill_SO_Sheet writes the same warehouse ID into both Warehouse and WID.
    ''' </summary>
    Public Property f_Warehouse() As Integer
        Get
            Return GetValue(c_Warehouse)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Warehouse, Value)
            NewDirtyCol(c_Warehouse)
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
    Public Property f_Recorder() As Integer
        Get
            Return GetValue(c_Recorder)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Recorder, Value)
            NewDirtyCol(c_Recorder)
        End Set
    End Property
    Public Property f_Quality() As Integer
        Get
            Return GetValue(c_Quality)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Quality, Value)
            NewDirtyCol(c_Quality)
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
    Public Property f_Account() As String
        Get
            Return GetValue(c_Account)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Account, Value)
            NewDirtyCol(c_Account)
        End Set
    End Property
    Public Property f_WID() As Integer
        Get
            Return GetValue(c_WID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_WID, Value)
            NewDirtyCol(c_WID)
        End Set
    End Property
    Public Property f_Ac_Book_ID() As Integer
        Get
            Return GetValue(c_Ac_Book_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ac_Book_ID, Value)
            NewDirtyCol(c_Ac_Book_ID)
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
    ''' RID, Out_Program_ID, OutFPT_ID, ASC_ID and Delivery_ID are declared Long, while the other ID
    ''' columns here are Integer.
    ''' </summary>
    Public Property f_RID() As Long
        Get
            Return GetValue(c_RID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_RID, Value)
            NewDirtyCol(c_RID)
        End Set
    End Property
    ''' <summary>
    ''' Fill_SO_Sheet starts a new sheet with Audit set to False.
    ''' </summary>
    Public Property f_Audit() As Boolean
        Get
            Return GetValue(c_Audit)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Audit, Value)
            NewDirtyCol(c_Audit)
        End Set
    End Property
    Public Property f_OutItem_ID() As Integer
        Get
            Return GetValue(c_OutItem_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_OutItem_ID, Value)
            NewDirtyCol(c_OutItem_ID)
        End Set
    End Property
    Public Property f_OutIV_ID() As Integer
        Get
            Return GetValue(c_OutIV_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_OutIV_ID, Value)
            NewDirtyCol(c_OutIV_ID)
        End Set
    End Property
    Public Property f_OutBu_ID() As Integer
        Get
            Return GetValue(c_OutBu_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_OutBu_ID, Value)
            NewDirtyCol(c_OutBu_ID)
        End Set
    End Property
    Public Property f_Out_Program_ID() As Long
        Get
            Return GetValue(c_Out_Program_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Out_Program_ID, Value)
            NewDirtyCol(c_Out_Program_ID)
        End Set
    End Property
    Public Property f_OutFPT_ID() As Long
        Get
            Return GetValue(c_OutFPT_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_OutFPT_ID, Value)
            NewDirtyCol(c_OutFPT_ID)
        End Set
    End Property
    ''' <summary>
    ''' Fill_SO_Sheet copies its ASC_ID argument into this column unchanged.
    ''' </summary>
    Public Property f_ASC_ID() As Long
        Get
            Return GetValue(c_ASC_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_ASC_ID, Value)
            NewDirtyCol(c_ASC_ID)
        End Set
    End Property
    Public Property f_Fi_Product_Type_ID() As Integer
        Get
            Return GetValue(c_Fi_Product_Type_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Fi_Product_Type_ID, Value)
            NewDirtyCol(c_Fi_Product_Type_ID)
        End Set
    End Property
    Public Property f_Fi_Product_Status_ID() As Integer
        Get
            Return GetValue(c_Fi_Product_Status_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Fi_Product_Status_ID, Value)
            NewDirtyCol(c_Fi_Product_Status_ID)
        End Set
    End Property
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
    Public Property f_Delivery_ID() As Long
        Get
            Return GetValue(c_Delivery_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Delivery_ID, Value)
            NewDirtyCol(c_Delivery_ID)
        End Set
    End Property
    Public Property f_IsRed() As Boolean
        Get
            Return GetValue(c_IsRed)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_IsRed, Value)
            NewDirtyCol(c_IsRed)
        End Set
    End Property
    Public Property f_NeedToSpecifyProgram() As Boolean
        Get
            Return GetValue(c_NeedToSpecifyProgram)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_NeedToSpecifyProgram, Value)
            NewDirtyCol(c_NeedToSpecifyProgram)
        End Set
    End Property
    ''' <summary>
    ''' Fill_SO_Sheet sets Deleted to False. DeletedBy, DeletedByName and Delete_Time are plain
    ''' columns that no member of this class writes.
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
    Public Property f_DeletedBy() As Integer
        Get
            Return GetValue(c_DeletedBy)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_DeletedBy, Value)
            NewDirtyCol(c_DeletedBy)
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
    Public Property f_Delete_Time() As Date
        Get
            Return GetValue(c_Delete_Time)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Delete_Time, Value)
            NewDirtyCol(c_Delete_Time)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' This constructor and New(Dr) leave mTable at "Account_Sheet", so the object works on the
    ''' default table.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub

    ''' <summary>
    ''' An empty object over another table of the same layout.
    ''' </summary>
    Public Sub New(UserDefineTableName As String)
        ' mTable is assigned only after MyBase.New() returns. While the base constructor runs,
        ' Table still yields "Account_Sheet".
        MyBase.New()
        mTable = UserDefineTableName
    End Sub

    Public Sub New(UserDefineTableName As String, ID As Long)
        ' The name is passed to the base constructor as an argument, because Table would still
        ' report "Account_Sheet" until the next line runs.
        MyBase.New(UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub

    Public Sub New(UserDefineTableName As String, Dr As DataRow)
        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName
    End Sub

    ''' <summary>
    ''' This overload takes no table name, so the ID is read against the default Account_Sheet table
    ''' through mop.
    ''' </summary>
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub

    Public Sub New(mop As Op, UserDefineTableName As String, ID As Long)
        ' As in the overloads above, the base constructor gets the table name directly, and mTable
        ' is set afterwards so that later calls to Table return it.
        MyBase.New(mop, UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub

#End Region

    ''' <summary>
    ''' This caches the book. It is filled either on first read of Ac_Book or directly by
    ''' Fill_SO_Sheet.
    ''' </summary>
    Private _Ac_Book As Ac_Book

    ''' <summary>
    ''' The book the sheet was written in (Ac_Book_ID), read on first use.
    ''' </summary>
    Public ReadOnly Property Ac_Book As Ac_Book
        Get
            ' If Ac_Book_ID is 0 or negative, no book is loaded and the property returns Nothing.
            ' Once a book is cached, changing f_Ac_Book_ID later does not replace it.
            If _Ac_Book Is Nothing AndAlso f_Ac_Book_ID > 0 Then
                _Ac_Book = New Ac_Book(CLng(f_Ac_Book_ID))
            End If
            Return _Ac_Book
        End Get
    End Property

    ''' <summary>
    ''' Fills a new sale-office sheet header: business unit, book, the external warehouse it is
    ''' written in (Warehouse and WID hold the warehouse's Warehouse_ID), direction (1 in, -1 out),
    ''' title, date (also split into Y, M and D), record number, the counterparty and its base, and the
    ''' combined sheet it belongs to (0 for none). The sheet is not written; Insert does that.
    ''' </summary>
    Public Sub Fill_SO_Sheet(ByVal iBu As Bu, ByVal AW As t_Awarehouse, ByVal Book As Ac_Book, ByVal IO As Integer, ByVal Title As Ac_Title.Title_No_SaleOffice,
                             ByVal D As Date, ByVal RNo As String, ByVal Entity As Int32, ByVal Entity_Name As String,
                             ByVal Sub_Entity_ID As Integer, ByVal Sub_Entity_Name As String, ByVal ASC_ID As Long)
        ' iBu, AW and Book are dereferenced at once, so each must be non-null.
        f_Bu_ID = iBu.ID
        f_Ac_Book_ID = Book.ID
        ' Caching the caller's Book means the later Ac_Book reads in Get_Sheet_Ac_Pro_List use
        ' this same object instead of loading the book again by ID.
        _Ac_Book = Book
        ' The external warehouse's Warehouse_ID goes into both columns, so WID and Warehouse match
        ' for sheets filled here.
        f_Warehouse = AW.f_Warehouse_ID
        f_WID = AW.f_Warehouse_ID
        f_IO = IO
        f_Title = Title
        f_Date = D
        ' The date is split by its calendar fields. A date on the fifth day of the third month
        ' gives M = 3 and D = 5. Any time of day stays only in f_Date.
        f_Y = D.Year
        f_M = D.Month
        f_D = D.Day
        f_RNo = RNo
        f_Entity = Entity
        f_Entity_Name = Entity_Name
        f_Sub_Entity_ID = Sub_Entity_ID
        f_Sub_Entity_Name = Sub_Entity_Name
        f_ASC_ID = ASC_ID
        ' These two flags are reset explicitly, so an object being reused still starts as
        ' unaudited and not deleted.
        f_Audit = False
        f_Deleted = False
        ' Doer is set only when a current role exists. Otherwise it keeps whatever value the
        ' object already had. Recorder is never set here.
        If ERP_RALDATEC.theRole IsNot Nothing Then f_Doer = ERP_RALDATEC.theRole.HR_ID
    End Sub

    ''' <summary>
    ''' The product ledger entries of this sheet (those of the book's ledger table with its SID),
    ''' read through mop when one is given.
    ''' </summary>
    Public Function Get_Sheet_Ac_Pro_List(ByVal mop As Op) As List(Of t_AcPro)
        ' The ledger table depends on the book (Ac_Table), so t_AcPro is built over that table
        ' name. If no book is cached and Ac_Book_ID is not positive, Ac_Book is Nothing and this
        ' line throws a NullReferenceException.
        Dim AP As New t_AcPro(mop, Ac_Book.Ac_Table)
        ' ListMe filters the ledger table on its SID column, matching it against this sheet's key
        ' value.
        Return AP.ListMe(t_AcPro.c_SID, IDValue)
    End Function

End Class
