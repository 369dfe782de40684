Imports DataControl

''' <summary>Table: Role (t_Role)
''' A post in a department: name, description and whether it leads the department.
''' </summary>
Public Class t_Role
    Inherits BaseTable

    ''' <summary>
    ''' Column-name constants used by the f_ properties. Each must match an entry of cl_Field and,
    ''' lower-cased, an entry of mCols.
    ''' </summary>
    Public Const c_Role_ID As String = "Role_ID"
    Public Const c_Role As String = "Role"
    Public Const c_Description As String = "Description"
    Public Const c_Department_ID As String = "Department_ID"
    Public Const c_IsMaster As String = "IsMaster"

    ''' <summary>
    ''' Lists the five columns in enum order; both s_F and s_F_C return it.
    ''' </summary>
    Public Const cl_Field As String = "Role_ID,Role,Description,Department_ID,IsMaster"

    ''' <summary>
    ''' Values index Cols through GetColName. For example, e_IsMaster = 4 reads Cols(4), which is
    ''' "ismaster", so the member order must follow mCols.
    ''' </summary>
    Public Enum en_Role
        e_Role_ID = 0
        e_Role = 1
        e_Description = 2
        e_Department_ID = 3
        e_IsMaster = 4
    End Enum

    ''' <summary>
    ''' Backing store for Default_ConnectionString. It stays Nothing until a caller sets the
    ''' property.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' Read only through Table, whose fallback covers calls made before this initialiser runs.
    ''' </summary>
    Dim mTable As String = "Role"

    ''' <summary>
    ''' Shared by every instance; IDCol returns it, making Role_ID the key column.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Role_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Role.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "role_id", "role", "description", "department_id", "ismaster"
        })

    ''' <summary>
    ''' An empty list means no Role column is named for two-decimal formatting. The other s_FDot and
    ''' s_FSum lists below are empty too.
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
    ''' s_F and s_F_C return the same list, so both cover all five columns.
    ''' </summary>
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to Role.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' A Nothing string equals "" in VB, so a field not yet initialised also falls back to
            ' Role.
            If mTable = "" Then
                mTable = "Role"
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
    ''' Returns the lower-case name from mCols; for example, GetColName(e_Role) gives "role".
    ''' </summary>
    Public Function GetColName(index As en_Role) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Each setter stores the value and then calls NewDirtyCol unconditionally. The column counts
    ''' as changed even when the value is the same.
    ''' </summary>
    Public Property f_Role_ID() As Integer
        Get
            Return GetValue(c_Role_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Role_ID, Value)
            NewDirtyCol(c_Role_ID)
        End Set
    End Property
    Public Property f_Role() As String
        Get
            Return GetValue(c_Role)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Role, Value)
            NewDirtyCol(c_Role)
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
    Public Property f_IsMaster() As Boolean
        Get
            Return GetValue(c_IsMaster)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_IsMaster, Value)
            NewDirtyCol(c_IsMaster)
        End Set
    End Property

#Region "9.构造函数"
    ''' <summary>
    ''' Builds a record with no row loaded.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Wraps a row that has already been read.
    ''' </summary>
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    ''' <summary>
    ''' Hands the key to the base constructor.
    ''' </summary>
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    ''' <summary>
    ''' Passes mop to the base constructor together with the key. Elsewhere an Op groups several
    ''' writes that are committed together or undone through Op.AfterFail.
    ''' </summary>
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region
End Class
