Imports DataControl

''' <summary>
''' Table: Lot, or the lot table of a business unit (Lot_<Bu_ID>, Bu.Lot_Table) (t_Lot). One lot: its
''' number, date and status (LotStatus), the item version, the book and sheet it came in by, and the customer
''' facility it is held for (Des_ID).
''' </summary>
Public Class t_Lot
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Lot
        ''' <summary>
        ''' Implicit numbering runs from 0 to 12 in this order. For example, GetColName(e_Des_ID)
        ''' returns Cols(11), "des_id".
        ''' </summary>
        e_LotID
        e_LotNo
        e_LotDate
        e_LotStatus_ID
        e_IV_ID
        e_LotEndDate
        e_LotQty
        e_LotBu_ID
        e_LotAc_Book_ID
        e_LotSID
        e_Source_ID
        e_Des_ID
        e_LotDescription
    End Enum
    ''' <summary>
    ''' Column names in the database's casing, used by the f_ properties and by NewLotNo.
    ''' </summary>
    Public Const c_LotID As String = "LotID"
    Public Const c_LotNo As String = "LotNo"
    Public Const c_LotDate As String = "LotDate"
    Public Const c_LotStatus_ID As String = "LotStatus_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_LotEndDate As String = "LotEndDate"
    Public Const c_LotQty As String = "LotQty"
    Public Const c_LotBu_ID As String = "LotBu_ID"
    Public Const c_LotAc_Book_ID As String = "LotAc_Book_ID"
    Public Const c_LotSID As String = "LotSID"
    Public Const c_Source_ID As String = "Source_ID"
    Public Const c_Des_ID As String = "Des_ID"
    Public Const c_LotDescription As String = "LotDescription"

    ''' <summary>
    ''' cl_Field and cl_Field_C name the same 13 columns. s_F and s_F_C repeat them as literals, so
    ''' the lists, the enum and mCols must change together.
    ''' </summary>
    Public Const cl_Field As String = "LotID,LotNo,LotDate,LotStatus_ID,IV_ID,LotEndDate,LotQty,LotBu_ID,LotAc_Book_ID,LotSID,Source_ID,Des_ID,LotDescription"
    Public Const cl_Field_C As String = "LotID,LotNo,LotDate,LotStatus_ID,IV_ID,LotEndDate,LotQty,LotBu_ID,LotAc_Book_ID,LotSID,Source_ID,Des_ID,LotDescription"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' This initialiser runs after the base constructor returns. Constructors that take
    ''' UserDefineTableName overwrite the value afterwards, and the others keep "Lot".
    ''' </summary>
    Dim mTable As String = "Lot"

    ''' <summary>
    ''' The key column LotID is read and written as Long through f_LotID.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_LotID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "lotid", "lotno", "lotdate", "lotstatus_id", "iv_id", "lotenddate", "lotqty", "lotbu_id", "lotac_book_id", "lotsid", "source_id", "des_id", "lotdescription"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' All eight s_FDot and s_FSum lists of this table are empty strings; only s_F and s_F_C name
    ''' columns.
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
            Return "LotID,LotNo,LotDate,LotStatus_ID,IV_ID,LotEndDate,LotQty,LotBu_ID,LotAc_Book_ID,LotSID,Source_ID,Des_ID,LotDescription"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "LotID,LotNo,LotDate,LotStatus_ID,IV_ID,LotEndDate,LotQty,LotBu_ID,LotAc_Book_ID,LotSID,Source_ID,Des_ID,LotDescription"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Lot.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' A UserDefineTableName of "" or Nothing also ends up here, so such an object works on
            ' Lot.
            If mTable = "" Then
                mTable = "Lot"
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

    Public Function GetColName(index As en_Lot) As String
        Return Cols(index)
    End Function

    Public Property f_LotID() As Long
        Get
            Return GetValue(c_LotID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_LotID, Value)
            NewDirtyCol(c_LotID)
        End Set
    End Property
    Public Property f_LotNo() As String
        Get
            Return GetValue(c_LotNo)
        End Get
        Set(ByVal Value As String)
            SetValue(c_LotNo, Value)
            NewDirtyCol(c_LotNo)
        End Set
    End Property
    Public Property f_LotDate() As Date
        Get
            Return GetValue(c_LotDate)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_LotDate, Value)
            NewDirtyCol(c_LotDate)
        End Set
    End Property
    Public Property f_LotStatus_ID() As Integer
        Get
            Return GetValue(c_LotStatus_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_LotStatus_ID, Value)
            NewDirtyCol(c_LotStatus_ID)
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
    Public Property f_LotEndDate() As Date
        Get
            Return GetValue(c_LotEndDate)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_LotEndDate, Value)
            NewDirtyCol(c_LotEndDate)
        End Set
    End Property
    Public Property f_LotQty() As Decimal
        Get
            Return GetValue(c_LotQty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_LotQty, Value)
            NewDirtyCol(c_LotQty)
        End Set
    End Property
    Public Property f_LotBu_ID() As Integer
        Get
            Return GetValue(c_LotBu_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_LotBu_ID, Value)
            NewDirtyCol(c_LotBu_ID)
        End Set
    End Property
    Public Property f_LotAc_Book_ID() As Integer
        Get
            Return GetValue(c_LotAc_Book_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_LotAc_Book_ID, Value)
            NewDirtyCol(c_LotAc_Book_ID)
        End Set
    End Property
    Public Property f_LotSID() As Long
        Get
            Return GetValue(c_LotSID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_LotSID, Value)
            NewDirtyCol(c_LotSID)
        End Set
    End Property
    Public Property f_Source_ID() As Long
        Get
            Return GetValue(c_Source_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Source_ID, Value)
            NewDirtyCol(c_Source_ID)
        End Set
    End Property
    Public Property f_Des_ID() As Long
        Get
            Return GetValue(c_Des_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Des_ID, Value)
            NewDirtyCol(c_Des_ID)
        End Set
    End Property
    Public Property f_LotDescription() As String
        Get
            Return GetValue(c_LotDescription)
        End Get
        Set(ByVal Value As String)
            SetValue(c_LotDescription, Value)
            NewDirtyCol(c_LotDescription)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' These three constructors forward to BaseTable and leave mTable at its initial "Lot".
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub

    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub

    ''' <summary>
    ''' An empty object over another table of the same layout.
    ''' </summary>
    Public Sub New(UserDefineTableName As String)
        MyBase.New()
        ' Assigned after MyBase.New() and after the field initialiser, so the custom name
        ' survives; without this assignment Table would give "Lot".
        mTable = UserDefineTableName
    End Sub

    Public Sub New(UserDefineTableName As String, ID As Long)
        ' The base constructor receives the name directly. mTable is still assigned afterwards
        ' because the field initialiser, which runs after the base call, has reset it to "Lot".
        MyBase.New(UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub

    Public Sub New(UserDefineTableName As String, Dr As DataRow)
        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName
    End Sub

    Public Sub New(mop As Op, UserDefineTableName As String)
        ' Op and mTable are both set after the base constructor, so that constructor ran with
        ' neither mop nor the custom name.
        MyBase.New()
        MyBase.Op = mop
        mTable = UserDefineTableName
    End Sub

    Public Sub New(mop As Op, UserDefineTableName As String, ID As Long)
        ' As in the other overloads, the name is passed to the base constructor and then assigned
        ' again after the field initialiser has reset mTable.
        MyBase.New(mop, UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub

#End Region

    ''' <summary>
    ''' A new lot number for goods of IV_ID coming into a book of the business unit on D: the date as
    ''' yyyyMMdd, a dash and a running number of three digits, one above the highest number the item
    ''' already has for that day in the lot table. Example: after "20261214-001" and "20261214-002"
    ''' the next lot of the item that day is "20261214-003".
    ''' </summary>
    Public Shared Function NewLotNo(ByVal Lot_Table As String, ByVal Bu_ID As Integer, ByVal Ac_Book_ID As Long, ByVal IV_ID As Integer, ByVal D As Date) As String
        ' The prefix is the date as yyyyMMdd followed by a dash, nine characters in all. Only lot
        ' numbers that begin with it count toward the running number.
        Dim Prefix As String = D.ToString("yyyyMMdd") & "-"
        ' The t_Lot is built on Lot_Table, so its Table is that lot table rather than Lot; an
        ' empty Lot_Table falls back to Lot. SmartQuery receives the LotNo column, the IV_ID
        ' column and the item's ID.
        Dim dt As DataTable = (New t_Lot(Lot_Table)).SmartQuery(c_LotNo, c_IV_ID, IV_ID)
        ' n starts at 0, so an item with no numbers for that day gets "001".
        Dim n As Integer = 0
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim No As String = CStr(DC.Isnull(dt.Rows(i)(c_LotNo), ""))
            Dim k As Integer
            ' For example, a number made of the prefix plus "007" gives k = 7. A number from
            ' another day fails StartsWith, and one whose tail is not a whole number, such as
            ' "002A", fails TryParse; both are skipped. Keeping only k > n yields the maximum
            ' whatever the row order.
            If No.StartsWith(Prefix) AndAlso Integer.TryParse(No.Substring(Prefix.Length), k) AndAlso k > n Then n = k
        Next
        ' The "000" format pads to at least three digits, so n = 2 gives "003". Past 999 the
        ' number grows to four digits: n = 999 gives "1000", which a later call still parses.
        Return Prefix & (n + 1).ToString("000")
    End Function

End Class
