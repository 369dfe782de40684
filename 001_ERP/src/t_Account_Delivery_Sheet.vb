Imports DataControl

''' <summary>
''' Table: Account_Delivery_Sheet (t_Account_Delivery_Sheet). One out sheet (SID of book
''' Ac_Book_ID) carried by a delivery to facility CF_ID; Done and the Arrive_ fields tell where and
''' when its goods were taken in.
''' </summary>
Public Class t_Account_Delivery_Sheet
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Account_Delivery_Sheet
        ''' <summary>
        ''' Values run from 0 for e_ADS_ID to 13 for e_op_Done_Time, one for each entry of mCols.
        ''' Inserting or reordering a member here without the same change in mCols makes GetColName
        ''' return the wrong column.
        ''' </summary>
        e_ADS_ID
        e_Delivery_ID
        e_CF_ID
        e_Ac_Book_ID
        e_Ac_Title_ID
        e_SID
        e_Done
        e_Arrive_Date
        e_Arrive_Inventory_Type
        e_Arrive_AW_ID
        e_Arrive_Ac_Book_ID
        e_Arrive_SID
        e_op_Done_By
        e_op_Done_Time
    End Enum

    ''' <summary>
    ''' Each c_ constant is the key that its f_ property passes to GetValue, SetValue and
    ''' NewDirtyCol. It keeps the mixed case, while mCols and GetColName use lowercase names.
    ''' </summary>
    Public Const c_ADS_ID As String = "ADS_ID"
    Public Const c_Delivery_ID As String = "Delivery_ID"
    Public Const c_CF_ID As String = "CF_ID"
    Public Const c_Ac_Book_ID As String = "Ac_Book_ID"
    Public Const c_Ac_Title_ID As String = "Ac_Title_ID"
    Public Const c_SID As String = "SID"
    Public Const c_Done As String = "Done"
    Public Const c_Arrive_Date As String = "Arrive_Date"
    Public Const c_Arrive_Inventory_Type As String = "Arrive_Inventory_Type"
    Public Const c_Arrive_AW_ID As String = "Arrive_AW_ID"
    Public Const c_Arrive_Ac_Book_ID As String = "Arrive_Ac_Book_ID"
    Public Const c_Arrive_SID As String = "Arrive_SID"
    Public Const c_op_Done_By As String = "op_Done_By"
    Public Const c_op_Done_Time As String = "op_Done_Time"

    ''' <summary>
    ''' Lists the same fourteen columns in the same order as the enum and mCols. s_F and s_F_C
    ''' return this same text.
    ''' </summary>
    Public Const cl_Field As String = "ADS_ID,Delivery_ID,CF_ID,Ac_Book_ID,Ac_Title_ID,SID,Done,Arrive_Date,Arrive_Inventory_Type,Arrive_AW_ID,Arrive_Ac_Book_ID,Arrive_SID,op_Done_By,op_Done_Time"
    ''' <summary>
    ''' Identical to cl_Field for this table.
    ''' </summary>
    Public Const cl_Field_C As String = "ADS_ID,Delivery_ID,CF_ID,Ac_Book_ID,Ac_Title_ID,SID,Done,Arrive_Date,Arrive_Inventory_Type,Arrive_AW_ID,Arrive_Ac_Book_ID,Arrive_SID,op_Done_By,op_Done_Time"

    ''' <summary>
    ''' Starts as Nothing and changes only through the Default_ConnectionString setter.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' Field initialisers run only after MyBase.New returns, so during the base constructor this is
    ''' still Nothing. That case is what the Table getter handles.
    ''' </summary>
    Dim mTable As String = "Account_Delivery_Sheet"

    ''' <summary>
    ''' Shared by every instance and holds "ADS_ID", the primary key reported by IDCol.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_ADS_ID
    ''' <summary>
    ''' A single shared list for all instances. Position i must name the column of enum value i, so
    ''' Cols(5) is "sid" for e_SID.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "ads_id", "delivery_id", "cf_id", "ac_book_id", "ac_title_id", "sid", "done", "arrive_date", "arrive_inventory_type", "arrive_aw_id", "arrive_ac_book_id", "arrive_sid", "op_done_by", "op_done_time"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' Every FDot and FSum list is empty for this table; only s_F and s_F_C list columns.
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
    ''' Returns the full column list, the same text as cl_Field.
    ''' </summary>
    Public Overrides ReadOnly Property s_F As String
        Get
            Return "ADS_ID,Delivery_ID,CF_ID,Ac_Book_ID,Ac_Title_ID,SID,Done,Arrive_Date,Arrive_Inventory_Type,Arrive_AW_ID,Arrive_Ac_Book_ID,Arrive_SID,op_Done_By,op_Done_Time"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "ADS_ID,Delivery_ID,CF_ID,Ac_Book_ID,Ac_Title_ID,SID,Done,Arrive_Date,Arrive_Inventory_Type,Arrive_AW_ID,Arrive_Ac_Book_ID,Arrive_SID,op_Done_By,op_Done_Time"
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Nothing sets a default here, so it returns Nothing until a caller assigns a value.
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Account_Delivery_Sheet.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' In Visual Basic, a Nothing string equals "", so this also catches the uninitialised
            ' field. The name is then stored and later calls skip the check.
            If mTable = "" Then
                mTable = "Account_Delivery_Sheet"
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
    ''' Returns the shared list itself, not a copy, so a change made through one instance is seen by
    ''' every instance and by GetColName.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    Public Function GetColName(index As en_Account_Delivery_Sheet) As String
        ' The enum value is used as the list index, e.g. e_Arrive_AW_ID is 9 and gives
        ' "arrive_aw_id". A value outside 0 to 13, such as a cast integer, makes the List indexer
        ' throw ArgumentOutOfRangeException.
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Every f_ setter stores the value before marking the column with NewDirtyCol, so the two
    ''' calls must stay together and in this order.
    ''' </summary>
    Public Property f_ADS_ID() As Long
        Get
            Return GetValue(c_ADS_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_ADS_ID, Value)
            NewDirtyCol(c_ADS_ID)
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
    Public Property f_CF_ID() As Integer
        Get
            Return GetValue(c_CF_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CF_ID, Value)
            NewDirtyCol(c_CF_ID)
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
    ''' SID is a Long while Ac_Book_ID is an Integer; the Arrive_SID and Arrive_Ac_Book_ID pair
    ''' keeps the same types.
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
    ''' <summary>
    ''' Done, Arrive_Date and the Arrive_ IDs are set together with op_Done_By and op_Done_Time when
    ''' the goods are taken in, as the class summary describes.
    ''' </summary>
    Public Property f_Done() As Boolean
        Get
            Return GetValue(c_Done)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Done, Value)
            NewDirtyCol(c_Done)
        End Set
    End Property
    Public Property f_Arrive_Date() As Date
        Get
            Return GetValue(c_Arrive_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Arrive_Date, Value)
            NewDirtyCol(c_Arrive_Date)
        End Set
    End Property
    Public Property f_Arrive_Inventory_Type() As Integer
        Get
            Return GetValue(c_Arrive_Inventory_Type)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Arrive_Inventory_Type, Value)
            NewDirtyCol(c_Arrive_Inventory_Type)
        End Set
    End Property
    Public Property f_Arrive_AW_ID() As Integer
        Get
            Return GetValue(c_Arrive_AW_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Arrive_AW_ID, Value)
            NewDirtyCol(c_Arrive_AW_ID)
        End Set
    End Property
    Public Property f_Arrive_Ac_Book_ID() As Integer
        Get
            Return GetValue(c_Arrive_Ac_Book_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Arrive_Ac_Book_ID, Value)
            NewDirtyCol(c_Arrive_Ac_Book_ID)
        End Set
    End Property
    ''' <summary>
    ''' Together with Arrive_Ac_Book_ID, identifies the sheet on the arriving side, just as SID and
    ''' Ac_Book_ID identify the out sheet.
    ''' </summary>
    Public Property f_Arrive_SID() As Long
        Get
            Return GetValue(c_Arrive_SID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Arrive_SID, Value)
            NewDirtyCol(c_Arrive_SID)
        End Set
    End Property
    Public Property f_op_Done_By() As Integer
        Get
            Return GetValue(c_op_Done_By)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_op_Done_By, Value)
            NewDirtyCol(c_op_Done_By)
        End Set
    End Property
    Public Property f_op_Done_Time() As Date
        Get
            Return GetValue(c_op_Done_Time)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_op_Done_Time, Value)
            NewDirtyCol(c_op_Done_Time)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' Each constructor passes its arguments straight to the matching BaseTable constructor and
    ''' adds no work of its own.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub
    ''' <summary>
    ''' ListMe uses this overload to wrap each row that the query returns.
    ''' </summary>
    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(ByVal mop As Op, ByVal ID As Long)
        MyBase.New(mop, ID)
    End Sub
    Public Sub New(ByVal mop As Op, ByVal Dr As DataRow)
        MyBase.New(mop, Dr)
    End Sub
    Public Sub New(ByVal T As SqlClient.SqlTransaction, ByVal ID As Long)
        MyBase.New(T, ID)
    End Sub
    ''' <summary>
    ''' A new record whose SQL runs through mop; no row is loaded.
    ''' </summary>
    Public Sub New(ByVal mop As Op)
        ' Unlike New(mop, ID), mop is not passed to the base constructor. Op is assigned only
        ' after the parameterless base constructor has returned.
        MyBase.New()
        MyBase.Op = mop
    End Sub
#End Region

    ''' <summary>
    ''' The sheets with those ADS_IDs, in ADS_ID order; an empty list for an empty list of IDs.
    ''' </summary>
    Public Overloads Function ListMe(ByVal IDList As List(Of Long)) As List(Of t_Account_Delivery_Sheet)
        Dim L As New List(Of t_Account_Delivery_Sheet)
        ' Returns before any query is built, so Nothing and an empty list both give a new empty
        ' list.
        If IDList Is Nothing OrElse IDList.Count = 0 Then Return L
        ' Every column is requested, so each row carries all the values the f_ properties read.
        Dim DT As DataTable = SmartQuery("*", IDList)
        For i = 0 To DT.Rows.Count - 1
            ' The result holds one object per returned row, each built from that row.
            L.Add(New t_Account_Delivery_Sheet(DT.Rows(i)))
        Next
        ' The sort does not rely on the row order the query returns. For IDs {7, 3} the list comes
        ' back as 3 then 7, whatever order the rows arrive in.
        L.Sort(Function(a, b) a.IDValue.CompareTo(b.IDValue))
        Return L
    End Function
End Class
