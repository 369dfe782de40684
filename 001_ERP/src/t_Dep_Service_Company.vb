Imports DataControl

''' <summary>Table: Dep_Service_Company (t_Dep_Service_Company)
''' Companies a department serves besides its own.
''' </summary>
Public Class t_Dep_Service_Company
    Inherits BaseTable

    ''' <summary>
    ''' These are the column names as written in Dep_Service_Company. The class has no typed f_
    ''' property for any of them, so values are reached only through these names.
    ''' </summary>
    Public Const c_DSC_ID As String = "DSC_ID"
    Public Const c_Department_ID As String = "Department_ID"
    Public Const c_Company_ID As String = "Company_ID"

    ''' <summary>
    ''' This one string serves as both s_F and s_F_C, so the two property lists are identical. Its
    ''' order matches mCols and en_Dep_Service_Company.
    ''' </summary>
    Public Const cl_Field As String = "DSC_ID,Department_ID,Company_ID"

    ''' <summary>
    ''' The explicit values 0 to 2 are positions in mCols. For example, e_Company_ID (2) yields
    ''' "company_id" through GetColName.
    ''' </summary>
    Public Enum en_Dep_Service_Company
        e_DSC_ID = 0
        e_Department_ID = 1
        e_Company_ID = 2
    End Enum

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Dep_Service_Company"

    Private Shared ReadOnly mIDCol As String = c_DSC_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Dep_Service_Company.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "dsc_id", "department_id", "company_id"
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to Dep_Service_Company.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' Nothing also equals an empty string in Visual Basic, so an unset field takes this
            ' fallback as well.
            If mTable = "" Then
                mTable = "Dep_Service_Company"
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
    ''' The shared list itself is returned, so a change made through Cols affects every instance.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property
    ''' <summary>
    ''' The enum value is read as an index into mCols, and a value outside 0 to 2 raises
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_Dep_Service_Company) As String
        Return Cols(index)
    End Function


#Region "9.构造函数"
    ''' <summary>
    ''' Only a parameterless constructor and a DataRow constructor exist here, so a record is built
    ''' either empty or from a row already fetched.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region

    ''' <summary>
    ''' Companies (Company_ID, Company_Chinese_Name) the department serves.
    ''' </summary>
    Public Shared Function dtGetServiceCompany(ByVal Department_ID As Integer) As DataTable
        ' Department_ID goes in as parameter @p0 rather than being written into the SQL text. The
        ' left join keeps a service row even when its Company_ID has no Company row, giving a null
        ' name. Rows come back ordered by DSC_ID.
        Return PTable("Select D.Company_ID, C.Company_Chinese_Name From Dep_Service_Company As D Left Join Company As C On C.Company_ID=D.Company_ID " &
                      "Where D.Department_ID=@p0 Order By D.DSC_ID", Department_ID)
    End Function
    ''' <summary>
    ''' Companies (Company_ID) of the departments where the signed-in person holds a post.
    ''' </summary>
    Public Shared Function dtGetMyCompany() As DataTable
        ' The inner join drops posts whose department has no Department row. Distinct returns each
        ' company once even when the person holds posts in several of its departments; for
        ' example, posts in two departments of company 5 give a single row with 5.
        Return PTable("Select Distinct Department.Company_ID From HR_Adm Inner Join Department " &
                      "On Department.Department_ID=HR_Adm.Department_ID Where HR_Adm.HR_ID=@p0", ERP_RALDATEC.theRole.HR_ID)
    End Function
End Class
