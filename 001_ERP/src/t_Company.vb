Imports DataControl

''' <summary>Table: Company (t_Company)
''' Companies of the group (the record; Company is the loaded object).
''' </summary>
Public Class t_Company
    Inherits BaseTable

    ''' <summary>
    ''' Column-name constants used as the keys of GetValue, SetValue and NewDirtyCol; mCols holds
    ''' the same names in lower case.
    ''' </summary>
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_Company_Chinese_Name As String = "Company_Chinese_Name"
    Public Const c_Company_English_Name As String = "Company_English_Name"
    Public Const c_Brief As String = "Brief"
    Public Const c_Company_Enabled As String = "Company_Enabled"

    ''' <summary>
    ''' All five columns joined by commas; s_F and s_F_C both return it, so the plain and the _C
    ''' select lists are the same.
    ''' </summary>
    Public Const cl_Field As String = "Company_ID,Company_Chinese_Name,Company_English_Name,Brief,Company_Enabled"

    ''' <summary>
    ''' Each value is a position in mCols, so the order of mCols must follow this enum for
    ''' GetColName to work.
    ''' </summary>
    Public Enum en_Company
        e_Company_ID = 0
        e_Company_Chinese_Name = 1
        e_Company_English_Name = 2
        e_Brief = 3
        e_Company_Enabled = 4
    End Enum

    ''' <summary>
    ''' Backing fields of the two overridable connection properties; nothing here assigns them, so
    ''' they stay Nothing until a caller sets them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Company"

    Private Shared ReadOnly mIDCol As String = c_Company_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Company.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "company_id", "company_chinese_name", "company_english_name", "brief", "company_enabled"
        })

    ''' <summary>
    ''' This and the next seven overrides return an empty string; only s_F and s_F_C name any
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to Company.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' The fallback is written back into mTable, so later reads return the stored name
            ' directly.
            If mTable = "" Then
                mTable = "Company"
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
    ''' The index is the enum's integer value, for example e_Company_English_Name (2) gives
    ''' "company_english_name", which is the lower-case form, not c_Company_English_Name.
    ''' </summary>
    Public Function GetColName(index As en_Company) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' The setter stores the value and then records Brief as a dirty column, so a later save of the
    ''' changed columns includes it.
    ''' </summary>
    Public Property f_Brief() As String
        Get
            Return GetValue(c_Brief)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Brief, Value)
            NewDirtyCol(c_Brief)
        End Set
    End Property

#Region "9.构造函数"
    ''' <summary>
    ''' Each overload only forwards to BaseTable, and the field initialisers run after that call.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

    ''' <summary>
    ''' Fills the combo box with every company (Brief shown, Company_ID as value), the enabled ones
    ''' first.
    ''' </summary>
    Public Shared Sub Bind_Combobox_All_Company(ByVal cbo As ComboBox)
        ' Rows whose Company_Enabled is Null or 1 sort as 0 and rows with any other value sort as
        ' 1, with Company_ID deciding within each group, so enabled 0 on ID 1, Null on ID 2 and 1
        ' on ID 3 list as 2, 3, 1.
        cbo.DataSource = PTable("Select Company_ID, Brief, Company_Chinese_Name From Company " &
                                "Order By Case When Company_Enabled Is Null Or Company_Enabled=1 Then 0 Else 1 End, Company_ID")
        ' The list shows Brief, while SelectedValue gives Company_ID; Company_Chinese_Name is in
        ' the rows but is not shown.
        cbo.DisplayMember = "Brief"
        cbo.ValueMember = "Company_ID"
    End Sub
End Class
