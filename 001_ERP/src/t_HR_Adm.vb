Imports DataControl

''' <summary>Table: HR_Adm (t_HR_Adm)
''' Posts a person holds: department and role; Prime marks the post the person signs in with,
''' and Prime_Bu_ID the business unit opened for it.
''' </summary>
Public Class t_HR_Adm
    Inherits BaseTable

    ''' <summary>
    ''' The c_ constants are the exact column names that the f_ properties pass to GetValue,
    ''' SetValue and NewDirtyCol, so each must match its database column.
    ''' </summary>
    Public Const c_HR_Adm_ID As String = "HR_Adm_ID"
    Public Const c_HR_ID As String = "HR_ID"
    Public Const c_Department_ID As String = "Department_ID"
    Public Const c_Role_ID As String = "Role_ID"
    Public Const c_Prime As String = "Prime"
    Public Const c_Prime_Bu_ID As String = "Prime_Bu_ID"

    ''' <summary>
    ''' These are the same six columns in the order of mCols and en_HR_Adm. s_F and s_F_C both
    ''' return this string, so adding a column means changing this list, the c_ constants, mCols,
    ''' the enum and an f_ property together.
    ''' </summary>
    Public Const cl_Field As String = "HR_Adm_ID,HR_ID,Department_ID,Role_ID,Prime,Prime_Bu_ID"

    ''' <summary>
    ''' The explicit values 0 to 5 are positions in mCols: GetColName(e_Prime) reads index 4 and
    ''' gives "prime".
    ''' </summary>
    Public Enum en_HR_Adm
        e_HR_Adm_ID = 0
        e_HR_ID = 1
        e_Department_ID = 2
        e_Role_ID = 3
        e_Prime = 4
        e_Prime_Bu_ID = 5
    End Enum

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "HR_Adm"

    Private Shared ReadOnly mIDCol As String = c_HR_Adm_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_HR_Adm.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "hr_adm_id", "hr_id", "department_id", "role_id", "prime", "prime_bu_id"
        })

    ''' <summary>
    ''' Each s_FDot and s_FSum list is empty, so no HR_Adm column is named in any of them; only s_F
    ''' and s_F_C carry columns.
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
    ''' Stored and returned as given, with no check or default.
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to HR_Adm.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "HR_Adm"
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
    ''' The enum converts to its integer value and indexes mCols, so the result is always lower
    ''' case: e_Role_ID (3) gives "role_id". An enum value cast from outside 0 to 5 makes the list
    ''' throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_HR_Adm) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Every setter stores the value and then passes the same constant to NewDirtyCol; a new f_
    ''' property has to do both.
    ''' </summary>
    Public Property f_HR_Adm_ID() As Long
        Get
            Return GetValue(c_HR_Adm_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_HR_Adm_ID, Value)
            NewDirtyCol(c_HR_Adm_ID)
        End Set
    End Property
    Public Property f_HR_ID() As Integer
        Get
            Return GetValue(c_HR_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_HR_ID, Value)
            NewDirtyCol(c_HR_ID)
        End Set
    End Property
    Public Property f_Department_ID() As Integer
        Get
            Return GetValue(c_Department_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Department_ID, Value)
            NewDirtyCol(c_Department_ID)
        End Set
    End Property
    Public Property f_Role_ID() As Long
        Get
            Return GetValue(c_Role_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Role_ID, Value)
            NewDirtyCol(c_Role_ID)
        End Set
    End Property
    ''' <summary>
    ''' Prime is a Boolean here, while Get_Prime_HR_Adm tests it in SQL as Prime=1.
    ''' </summary>
    Public Property f_Prime() As Boolean
        Get
            Return GetValue(c_Prime)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Prime, Value)
            NewDirtyCol(c_Prime)
        End Set
    End Property
    Public Property f_Prime_Bu_ID() As Integer
        Get
            Return GetValue(c_Prime_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Prime_Bu_ID, Value)
            NewDirtyCol(c_Prime_Bu_ID)
        End Set
    End Property

#Region "9.构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

    ''' <summary>
    ''' These fields cache the related rows behind objRole_ID and objHR_ID. Changing an ID field
    ''' does not clear them; the getters compare IDValue instead.
    ''' </summary>
    Private _objRole_ID As t_Role
    Private _objHR_ID As t_HR
    ''' <summary>
    ''' The role row, loaded on first read and again when f_Role_ID changes.
    ''' </summary>
    Public Property objRole_ID() As t_Role
        Get
            ' The getter reloads through the same Op when the cache is empty or holds another ID.
            ' For example, with f_Role_ID 7 and a cached role whose IDValue is 5, a new t_Role(Op,
            ' 7) replaces it. With f_Role_ID 0 or below nothing is loaded, and the cached object,
            ' or Nothing, is returned as it stands.
            If f_Role_ID > 0 AndAlso (_objRole_ID Is Nothing OrElse _objRole_ID.IDValue <> f_Role_ID) Then
                _objRole_ID = New t_Role(MyBase.Op, f_Role_ID)
            End If
            Return _objRole_ID
        End Get
        Set(value As t_Role)
            ' Any object may be assigned, but the next read keeps it only while its IDValue equals
            ' f_Role_ID.
            _objRole_ID = value
        End Set
    End Property
    ''' <summary>
    ''' The person, loaded on first read and again when f_HR_ID changes.
    ''' </summary>
    Public Property objHR_ID() As t_HR
        Get
            ' Same rule as objRole_ID, keyed on f_HR_ID and loading a t_HR.
            If f_HR_ID > 0 AndAlso (_objHR_ID Is Nothing OrElse _objHR_ID.IDValue <> f_HR_ID) Then
                _objHR_ID = New t_HR(MyBase.Op, f_HR_ID)
            End If
            Return _objHR_ID
        End Get
        Set(value As t_HR)
            _objHR_ID = value
        End Set
    End Property

#Region "Shared finders"
    ''' <summary>
    ''' People holding a post in the department, one row each (HR_ID, HR_Name), by name.
    ''' </summary>
    Public Shared Function Get_Dep_HR(ByVal Department_ID As Integer) As DataTable
        ' Distinct gives a person with several posts in the department only one row. The
        ' department ID goes in as @p0 rather than into the SQL text.
        Return PTable("Select Distinct HR.HR_ID, HR.HR_Name From HR_Adm Inner Join HR On HR.HR_ID=HR_Adm.HR_ID " &
                      "Where HR_Adm.Department_ID=@p0 Order By HR.HR_Name", Department_ID)
    End Function
    ''' <summary>
    ''' The post marked Prime for the person, or Nothing when none is marked.
    ''' </summary>
    Public Shared Function Get_Prime_HR_Adm(ByVal HR_ID As Integer) As t_HR_Adm
        ' Top 1 with Order By HR_Adm_ID picks the lowest HR_Adm_ID when more than one of the
        ' person's posts is marked Prime.
        Dim dr As DataRow = PRow("Select Top 1 * From HR_Adm Where HR_ID=@p0 And Prime=1 Order By HR_Adm_ID", HR_ID)
        If dr Is Nothing Then Return Nothing
        Return New t_HR_Adm(dr)
    End Function
    ''' <summary>
    ''' The person's first post (lowest HR_Adm_ID), or Nothing when the person holds none.
    ''' </summary>
    Public Shared Function Get_First_HR_Adm(ByVal HR_ID As Integer) As t_HR_Adm
        ' This is the same query without the Prime test, so a person who holds posts but has none
        ' marked Prime still gets one here.
        Dim dr As DataRow = PRow("Select Top 1 * From HR_Adm Where HR_ID=@p0 Order By HR_Adm_ID", HR_ID)
        If dr Is Nothing Then Return Nothing
        Return New t_HR_Adm(dr)
    End Function
#End Region
End Class
