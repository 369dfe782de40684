Imports DataControl

''' <summary>Table: QRQC_Org (t_QRQC_Org)
''' Quick-response quality groups; Group_Type tells the kind of group (3 = warehouse group).
''' </summary>
Public Class t_QRQC_Org
    Inherits BaseTable

    ''' <summary>
    ''' Column-name constants that the f_ properties pass to GetValue, SetValue and NewDirtyCol.
    ''' Renaming a column means changing the constant and the matching entries of cl_Field and mCols
    ''' together.
    ''' </summary>
    Public Const c_QO_ID As String = "QO_ID"
    Public Const c_QO_Name As String = "QO_Name"
    Public Const c_Group_Type As String = "Group_Type"
    Public Const c_Department_ID As String = "Department_ID"
    Public Const c_Leader_HR_ID As String = "Leader_HR_ID"

    ''' <summary>
    ''' Holds the same five columns in the same order as the constants. Both s_F and s_F_C return
    ''' this list.
    ''' </summary>
    Public Const cl_Field As String = "QO_ID,QO_Name,Group_Type,Department_ID,Leader_HR_ID"

    ''' <summary>
    ''' Each value is an index into Cols. GetColName(e_Group_Type) reads Cols(2) and returns
    ''' "group_type", so reordering the members without reordering mCols yields wrong names.
    ''' </summary>
    Public Enum en_QRQC_Org
        e_QO_ID = 0
        e_QO_Name = 1
        e_Group_Type = 2
        e_Department_ID = 3
        e_Leader_HR_ID = 4
    End Enum

    ''' <summary>
    ''' Backing store for Default_ConnectionString. Nothing here assigns it, so it stays Nothing
    ''' until a caller sets the property.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "QRQC_Org"

    ''' <summary>
    ''' Shared by every instance, and IDCol returns it, which makes QO_ID the key column.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_QO_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_QRQC_Org.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "qo_id", "qo_name", "group_type", "department_id", "leader_hr_id"
        })

    ''' <summary>
    ''' An empty list puts no column of this table under two-decimal formatting. The other empty
    ''' s_FDot and s_FSum lists below likewise name no columns.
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to QRQC_Org.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' In VB a Nothing string compares equal to "", so this test also catches the field
            ' before its initialiser has run.
            If mTable = "" Then
                mTable = "QRQC_Org"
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
    ''' Returns the lower-case name as stored in mCols, not the mixed-case c_ constant.
    ''' </summary>
    Public Function GetColName(index As en_QRQC_Org) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Each setter stores the value and then calls NewDirtyCol unconditionally. The column is
    ''' therefore marked changed even when the new value equals the old one.
    ''' </summary>
    Public Property f_QO_ID() As Integer
        Get
            Return GetValue(c_QO_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_QO_ID, Value)
            NewDirtyCol(c_QO_ID)
        End Set
    End Property
    Public Property f_QO_Name() As String
        Get
            Return GetValue(c_QO_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_QO_Name, Value)
            NewDirtyCol(c_QO_Name)
        End Set
    End Property
    Public Property f_Group_Type() As Integer
        Get
            Return GetValue(c_Group_Type)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Group_Type, Value)
            NewDirtyCol(c_Group_Type)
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
    Public Property f_Leader_HR_ID() As Integer
        Get
            Return GetValue(c_Leader_HR_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Leader_HR_ID, Value)
            NewDirtyCol(c_Leader_HR_ID)
        End Set
    End Property

#Region "9.构造函数"
    ''' <summary>
    ''' Builds a record with no row loaded, ready for the f_ setters.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Wraps a row already read, as the two finders below do with the row PRow returns.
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
#End Region

    ''' <summary>
    ''' The group of the signed-in person's department, or Nothing when the department has none.
    ''' </summary>
    Public Shared Function Get_My_Org_As_Dep_Member() As t_QRQC_Org
        ' Without a signed-in role there is no department to look up, so the query is skipped and
        ' Nothing is returned.
        If ERP_RALDATEC.theRole Is Nothing Then Return Nothing
        ' When several groups share a department, Top 1 with Order By QO_ID picks the lowest key.
        ' For example, groups 7 and 12 both on Department_ID 5 give group 7.
        Dim dr As DataRow = PRow("Select Top 1 * From QRQC_Org Where Department_ID=@p0 Order By QO_ID", ERP_RALDATEC.theRole.Department_ID)
        ' No matching row leaves dr as Nothing, and the caller gets Nothing rather than an empty
        ' record.
        If dr Is Nothing Then Return Nothing
        Return New t_QRQC_Org(dr)
    End Function
    ''' <summary>
    ''' The group the signed-in person leads, or Nothing.
    ''' </summary>
    Public Shared Function Get_My_Major_Org() As t_QRQC_Org
        ' The same guard as above: with no signed-in role there is no HR_ID to match.
        If ERP_RALDATEC.theRole Is Nothing Then Return Nothing
        ' Matches the role's HR_ID against Leader_HR_ID. A person leading two groups gets the one
        ' with the lower QO_ID.
        Dim dr As DataRow = PRow("Select Top 1 * From QRQC_Org Where Leader_HR_ID=@p0 Order By QO_ID", ERP_RALDATEC.theRole.HR_ID)
        If dr Is Nothing Then Return Nothing
        Return New t_QRQC_Org(dr)
    End Function
End Class
