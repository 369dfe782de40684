Imports DataControl

''' <summary>
''' Table: Bu_Ac (t_Bu_ac). One account book of a business unit: its kind (Ac_Type, see Ac_Book_Type), the
''' ledger table (Ac_Table) and stock table (Inv_Table) named for it, and the period it is open for.
''' </summary>
Public Class t_Bu_ac
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Bu_Ac
        ''' <summary>
        ''' Members carry no explicit values, so they count from 0: e_Ac_Book_ID is 0 and e_Remark
        ''' is 15, matching the 16 entries of mCols. GetColName(en_Bu_Ac.e_Inv_Table) takes index 6
        ''' and returns "inv_table".
        ''' </summary>
        e_Ac_Book_ID
        e_Bu_ID
        e_Company_ID
        e_Name
        e_Ac_Type
        e_Ac_Table
        e_Inv_Table
        e_Active
        e_wujin
        e_StartDate
        e_EndDate
        e_op_StartDate
        e_op_EndDate
        e_Book_Year
        e_RID
        e_Remark
    End Enum
    ''' <summary>
    ''' Column names in the database's own case. Every f_ property reads, writes and marks dirty
    ''' through these, while mCols and GetColName give the lower-case forms.
    ''' </summary>
    Public Const c_Ac_Book_ID As String = "Ac_Book_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_Name As String = "Name"
    Public Const c_Ac_Type As String = "Ac_Type"
    Public Const c_Ac_Table As String = "Ac_Table"
    Public Const c_Inv_Table As String = "Inv_Table"
    Public Const c_Active As String = "Active"
    Public Const c_wujin As String = "wujin"
    Public Const c_StartDate As String = "StartDate"
    Public Const c_EndDate As String = "EndDate"
    Public Const c_op_StartDate As String = "op_StartDate"
    Public Const c_op_EndDate As String = "op_EndDate"
    Public Const c_Book_Year As String = "Book_Year"
    Public Const c_RID As String = "RID"
    Public Const c_Remark As String = "Remark"

    ''' <summary>
    ''' The same 16 columns in enum order. s_F and s_F_C below repeat this text as literals instead
    ''' of returning these constants, so a column added or renamed here must also change there, in
    ''' mCols, in the enum and in the c_ constants.
    ''' </summary>
    Public Const cl_Field As String = "Ac_Book_ID,Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,wujin,StartDate,EndDate,op_StartDate,op_EndDate,Book_Year,RID,Remark"
    Public Const cl_Field_C As String = "Ac_Book_ID,Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,wujin,StartDate,EndDate,op_StartDate,op_EndDate,Book_Year,RID,Remark"

    ''' <summary>
    ''' Per-instance storage behind the Default_ConnectionString and Default_DataBase overrides.
    ''' Nothing in this class gives them a value, so they stay Nothing until assigned through those
    ''' properties.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' Holds the fixed table name. Unlike the box classes, no constructor of Bu_Ac takes a
    ''' user-defined table name.
    ''' </summary>
    Dim mTable As String = "Bu_Ac"

    ''' <summary>
    ''' Shared by all instances; IDCol hands it to the base class as the key column.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Ac_Book_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "ac_book_id", "bu_id", "company_id", "name", "ac_type", "ac_table", "inv_table", "active", "wujin", "startdate", "enddate", "op_startdate", "op_enddate", "book_year", "rid", "remark"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' This table has no Dot2, Dot4, Dot10 or Sum columns, so all eight of these lists return an
    ''' empty string.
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
    ''' The full field list, identical to cl_Field; s_F_C returns the same text.
    ''' </summary>
    Public Overrides ReadOnly Property s_F As String
        Get
            Return "Ac_Book_ID,Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,wujin,StartDate,EndDate,op_StartDate,op_EndDate,Book_Year,RID,Remark"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "Ac_Book_ID,Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,wujin,StartDate,EndDate,op_StartDate,op_EndDate,Book_Year,RID,Remark"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Bu_Ac.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Bu_Ac"
            End If
            ' After the first read mTable holds the name, so the fallback is taken at most once
            ' per instance.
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
    ''' Cols(index) converts the enum to its underlying Integer. A value outside 0 to 15 makes the
    ''' List raise ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_Bu_Ac) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Every f_ property follows one pattern: the getter converts GetValue's result to the
    ''' property's type, and the setter stores the value and then calls NewDirtyCol so the column is
    ''' recorded as changed on this record.
    ''' </summary>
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
    Public Property f_Company_ID() As Integer
        Get
            Return GetValue(c_Company_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Company_ID, Value)
            NewDirtyCol(c_Company_ID)
        End Set
    End Property
    Public Property f_Name() As String
        Get
            Return GetValue(c_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Name, Value)
            NewDirtyCol(c_Name)
        End Set
    End Property
    Public Property f_Ac_Type() As Integer
        Get
            Return GetValue(c_Ac_Type)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ac_Type, Value)
            NewDirtyCol(c_Ac_Type)
        End Set
    End Property
    Public Property f_Ac_Table() As String
        Get
            Return GetValue(c_Ac_Table)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Ac_Table, Value)
            NewDirtyCol(c_Ac_Table)
        End Set
    End Property
    Public Property f_Inv_Table() As String
        Get
            Return GetValue(c_Inv_Table)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Inv_Table, Value)
            NewDirtyCol(c_Inv_Table)
        End Set
    End Property
    ''' <summary>
    ''' Active and wujin are read as Boolean, so the stored value must convert to True or False.
    ''' </summary>
    Public Property f_Active() As Boolean
        Get
            Return GetValue(c_Active)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Active, Value)
            NewDirtyCol(c_Active)
        End Set
    End Property
    Public Property f_wujin() As Boolean
        Get
            Return GetValue(c_wujin)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_wujin, Value)
            NewDirtyCol(c_wujin)
        End Set
    End Property
    ''' <summary>
    ''' The book has two date ranges, StartDate/EndDate and op_StartDate/op_EndDate, each read and
    ''' written on its own. Nothing in this class checks that a start comes before its end.
    ''' </summary>
    Public Property f_StartDate() As Date
        Get
            Return GetValue(c_StartDate)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_StartDate, Value)
            NewDirtyCol(c_StartDate)
        End Set
    End Property
    Public Property f_EndDate() As Date
        Get
            Return GetValue(c_EndDate)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_EndDate, Value)
            NewDirtyCol(c_EndDate)
        End Set
    End Property
    Public Property f_op_StartDate() As Date
        Get
            Return GetValue(c_op_StartDate)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_op_StartDate, Value)
            NewDirtyCol(c_op_StartDate)
        End Set
    End Property
    Public Property f_op_EndDate() As Date
        Get
            Return GetValue(c_op_EndDate)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_op_EndDate, Value)
            NewDirtyCol(c_op_EndDate)
        End Set
    End Property
    ''' <summary>
    ''' Book_Year is stored on its own; this class does not derive it from StartDate.
    ''' </summary>
    Public Property f_Book_Year() As Integer
        Get
            Return GetValue(c_Book_Year)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Book_Year, Value)
            NewDirtyCol(c_Book_Year)
        End Set
    End Property
    ''' <summary>
    ''' RID is read as Long, wider than the Integer IDs above.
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
    Public Property f_Remark() As String
        Get
            Return GetValue(c_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Remark, Value)
            NewDirtyCol(c_Remark)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' New() builds an empty record; New(Dr) wraps a row that has already been fetched.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub

    ''' <summary>
    ''' Loads the book whose Ac_Book_ID equals ID. The key is read back through f_Ac_Book_ID as an
    ''' Integer, so ID must fit in that range.
    ''' </summary>
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub

    ''' <summary>
    ''' Reads the book through the caller's Op, the same way Take_Out reads box records with mop, so
    ''' the read joins that transaction.
    ''' </summary>
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub

#End Region

End Class
