Imports DataControl

''' <summary>Table: FM_Fun (t_FM_Fun)
''' Functions whose use is granted per person in FM_Permit. en_Fun gives the Fun_ID of each.
''' </summary>
Public Class t_FM_Fun
    Inherits BaseTable

    ''' <summary>
    ''' Column names with the database's capitals, used as keys for GetValue, SetValue and
    ''' NewDirtyCol.
    ''' </summary>
    Public Const c_Fun_ID As String = "Fun_ID"
    Public Const c_Fun_Name As String = "Fun_Name"
    Public Const c_FM_ID As String = "FM_ID"

    Public Const cl_Field As String = "Fun_ID,Fun_Name,FM_ID"

    ''' <summary>
    ''' The values index mCols, so this order must match that list: e_FM_ID = 2 gives "fm_id".
    ''' </summary>
    Public Enum en_FM_Fun
        e_Fun_ID = 0
        e_Fun_Name = 1
        e_FM_ID = 2
    End Enum

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "FM_Fun"

    ''' <summary>
    ''' Shared key column; the numbers in en_Fun are values of this column.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Fun_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_FM_Fun.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "fun_id", "fun_name", "fm_id"
        })

    ''' <summary>
    ''' None of the decimal-place or sum column lists holds a column for this table.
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
            Return cl_Field
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return cl_Field
        End Get
    End Property

    ''' <summary>
    ''' Kept per instance, so each record carries its own connection string.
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to FM_Fun.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' The name is written back, so the fallback runs at most once per instance.
            If mTable = "" Then
                mTable = "FM_Fun"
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
    ''' Converts the enum to its list index; any value outside 0 to 2 makes the List indexer throw.
    ''' </summary>
    Public Function GetColName(index As en_FM_Fun) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Each setter here first stores the value, then passes the same column to NewDirtyCol.
    ''' </summary>
    Public Property f_Fun_ID() As Integer
        Get
            Return GetValue(c_Fun_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Fun_ID, Value)
            NewDirtyCol(c_Fun_ID)
        End Set
    End Property
    Public Property f_Fun_Name() As String
        Get
            Return GetValue(c_Fun_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Fun_Name, Value)
            NewDirtyCol(c_Fun_Name)
        End Set
    End Property
    ''' <summary>
    ''' FM_Module compares this value with its cached module's IDValue, so setting it here makes the
    ''' next FM_Module read load the new module.
    ''' </summary>
    Public Property f_FM_ID() As Integer
        Get
            Return GetValue(c_FM_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_FM_ID, Value)
            NewDirtyCol(c_FM_ID)
        End Set
    End Property

#Region "9.构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    ''' <summary>
    ''' Passes the Fun_ID straight to the base constructor that takes a Long.
    ''' </summary>
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    ''' <summary>
    ''' Takes an Op as well as the ID; FM_Module uses this overload with this record's own
    ''' MyBase.Op.
    ''' </summary>
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

    ''' <summary>
    ''' Fun_ID of the functions the programs check.
    ''' </summary>
    Public Enum en_Fun
        月报表 = 1
        销售办公室 = 2
        查看销售价格 = 3
        ''' <summary>
        ''' Each number must equal the Fun_ID of a row in FM_Fun, because New(en_Fun) passes the
        ''' number on unchanged as the key.
        ''' </summary>
        FUN_Prod_Check = 4
        SO_Invoice_View = 5
        SO_Invoice_Query_Auto = 6
        SO_Invoice_Mark_AsKT = 7
    End Enum
    ''' <summary>
    ''' Loads the function with Fun_ID = FunID.
    ''' </summary>
    Public Sub New(ByVal FunID As en_Fun)
        ' CLng selects the base constructor that takes a Long: SO_Invoice_View becomes 5, which
        ' then goes to the ID-taking base constructor.
        MyBase.New(CLng(FunID))
    End Sub
    ''' <summary>
    ''' Cache for FM_Module; it is rebuilt whenever its ID no longer matches f_FM_ID.
    ''' </summary>
    Private _FM_Module As t_FM_Module
    ''' <summary>
    ''' The module of the function; an empty record when the function has none, so its name reads "".
    ''' </summary>
    Public ReadOnly Property FM_Module() As t_FM_Module
        Get
            ' A reload happens on the first read or when f_FM_ID has changed since: if the cached
            ' module has ID 2 and f_FM_ID is now 3, then 2 <> 3, so the module is fetched again.
            If _FM_Module Is Nothing OrElse _FM_Module.IDValue <> f_FM_ID Then
                ' A positive FM_ID loads the module with this record's Op; 0 or a negative value
                ' gives a new empty t_FM_Module with nothing loaded.
                If f_FM_ID > 0 Then
                    _FM_Module = New t_FM_Module(MyBase.Op, f_FM_ID)
                Else
                    _FM_Module = New t_FM_Module
                End If
            End If
            Return _FM_Module
        End Get
    End Property
End Class
