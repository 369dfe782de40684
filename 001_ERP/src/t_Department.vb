Imports DataControl

''' <summary>Table: Department (t_Department)
''' Departments of the companies.
''' </summary>
Public Class t_Department
    Inherits BaseTable

    ''' <summary>
    ''' Only Department_ID and Department_Name have typed f_ properties. Company_ID and Hide are
    ''' read and written through these names alone.
    ''' </summary>
    Public Const c_Department_ID As String = "Department_ID"
    Public Const c_Department_Name As String = "Department_Name"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_Hide As String = "Hide"

    ''' <summary>
    ''' This string serves as both s_F and s_F_C. Its four names keep the order of en_Department and
    ''' mCols.
    ''' </summary>
    Public Const cl_Field As String = "Department_ID,Department_Name,Company_ID,Hide"

    ''' <summary>
    ''' The explicit values are positions in mCols, so e_Company_ID (2) maps to "company_id".
    ''' </summary>
    Public Enum en_Department
        e_Department_ID = 0
        e_Department_Name = 1
        e_Company_ID = 2
        e_Hide = 3
    End Enum

    ''' <summary>
    ''' These connection settings are held per instance and stay Nothing until they are assigned
    ''' through the properties below.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Department"

    Private Shared ReadOnly mIDCol As String = c_Department_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Department.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "department_id", "department_name", "company_id", "hide"
        })

    ''' <summary>
    ''' No column here is summed or shown with fixed decimals, so these eight properties all return
    ''' empty strings.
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to Department.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' Nothing also equals an empty string in Visual Basic, so an unset field takes the
            ' fallback too. The name is written back, so later reads skip the check.
            If mTable = "" Then
                mTable = "Department"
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
    ''' The shared list itself is returned, so changing it through Cols changes it for every
    ''' t_Department instance.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property
    ''' <summary>
    ''' GetColName(e_Hide) reads position 3 of mCols and returns "hide". A value outside 0 to 3
    ''' raises ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_Department) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' The getter converts the value from GetValue to Integer. The setter stores the value and then
    ''' passes the same column name to NewDirtyCol.
    ''' </summary>
    Public Property f_Department_ID() As Integer
        Get
            Return GetValue(c_Department_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Department_ID, Value)
            NewDirtyCol(c_Department_ID)
        End Set
    End Property
    ''' <summary>
    ''' This follows the same store-then-NewDirtyCol order as f_Department_ID, using the
    ''' Department_Name column.
    ''' </summary>
    Public Property f_Department_Name() As String
        Get
            Return GetValue(c_Department_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Department_Name, Value)
            NewDirtyCol(c_Department_Name)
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
    ''' The ID is handed unchanged to the base constructor; this class does no lookup of its own.
    ''' </summary>
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    ''' <summary>
    ''' Both arguments, mop and ID, are passed on unchanged to the matching base constructor.
    ''' </summary>
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region
End Class
