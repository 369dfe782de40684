Imports DataControl

''' <summary>Table: Bu_Dep (t_Bu_Dep)
''' Business units a department works for.
''' </summary>
Public Class t_Bu_Dep
    Inherits BaseTable

    ''' <summary>
    ''' This class has no typed f_ properties, so column values are reached only through these names
    ''' or the enum.
    ''' </summary>
    Public Const c_Bu_Dep_ID As String = "Bu_Dep_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Department_ID As String = "Department_ID"

    ''' <summary>
    ''' The columns are in the same order as en_Bu_Dep and mCols, and both s_F and s_F_C return this
    ''' list.
    ''' </summary>
    Public Const cl_Field As String = "Bu_Dep_ID,Bu_ID,Department_ID"

    ''' <summary>
    ''' The values 0 to 2 are positions in mCols, so GetColName(e_Department_ID) reads index 2 and
    ''' returns "department_id".
    ''' </summary>
    Public Enum en_Bu_Dep
        e_Bu_Dep_ID = 0
        e_Bu_ID = 1
        e_Department_ID = 2
    End Enum

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Bu_Dep"

    Private Shared ReadOnly mIDCol As String = c_Bu_Dep_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Bu_Dep.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "bu_dep_id", "bu_id", "department_id"
        })

    ''' <summary>
    ''' Every grouped field list for this table is empty.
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
    ''' The value is held per instance and is Nothing until a caller sets it.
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to Bu_Dep.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' VB compares Nothing equal to "", so an unassigned field also gets the fallback,
            ' which is then stored.
            If mTable = "" Then
                mTable = "Bu_Dep"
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
    ''' This returns the lower-case name from mCols, so compare it to the c_ constants without
    ''' regard to case.
    ''' </summary>
    Public Function GetColName(index As en_Bu_Dep) As String
        Return Cols(index)
    End Function


#Region "9.构造函数"
    ''' <summary>
    ''' Only two constructors exist: one for an empty record and one that wraps a row already read.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region

    ''' <summary>
    ''' Bu_IDs the department works for, in the order they were linked. Empty when none.
    ''' </summary>
    Public Shared Function Get_Bu_List(ByVal Department_ID As Integer) As List(Of Long)
        ' Each call builds a new list, so a caller may change the result without affecting other
        ' callers.
        Dim L As New List(Of Long)
        ' Rows are ordered by the link's own key, Bu_Dep_ID, not by Bu_ID. A unit linked twice to
        ' the department appears twice, because nothing removes duplicates.
        Dim dt As DataTable = PTable("Select Bu_ID From Bu_Dep Where Department_ID=@p0 Order By Bu_Dep_ID", Department_ID)
        For Each r As DataRow In dt.Rows
            ' CLng converts the database value to Long to match the List(Of Long) return type,
            ' even though the parameter is an Integer.
            L.Add(CLng(r("Bu_ID")))
        Next
        Return L
    End Function
End Class
