Imports DataControl

''' <summary>Table: FC_Company (t_FC_Company)
''' Which financial centre each company books under.
''' </summary>
Public Class t_FC_Company
    Inherits BaseTable

    ''' <summary>
    ''' Column names used as keys for GetValue, SetValue and NewDirtyCol; they keep the database's
    ''' capitals, while mCols holds the same names in lower case.
    ''' </summary>
    Public Const c_FCC_ID As String = "FCC_ID"
    Public Const c_FC_ID As String = "FC_ID"
    Public Const c_Company_ID As String = "Company_ID"

    ''' <summary>
    ''' All three columns in en_FC_Company order, returned by both s_F and s_F_C.
    ''' </summary>
    Public Const cl_Field As String = "FCC_ID,FC_ID,Company_ID"

    ''' <summary>
    ''' Each value is an index into mCols, so this order must stay in step with that list:
    ''' e_Company_ID = 2 gives mCols(2) = "company_id".
    ''' </summary>
    Public Enum en_FC_Company
        e_FCC_ID = 0
        e_FC_ID = 1
        e_Company_ID = 2
    End Enum

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "FC_Company"

    ''' <summary>
    ''' Shared by every instance; IDCol reports FCC_ID as the key column.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_FCC_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_FC_Company.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "fcc_id", "fc_id", "company_id"
        })

    ''' <summary>
    ''' Every decimal-place and sum column list in this class is empty; only s_F and s_F_C name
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

    ''' <summary>
    ''' Kept per instance, not shared, so two records of this table can point at different
    ''' connections.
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to FC_Company.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' The fallback writes the name back into mTable, so the test passes at most once per
            ' instance.
            If mTable = "" Then
                mTable = "FC_Company"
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
    ''' The enum converts to its integer index and the lower-case name comes back, not the c_
    ''' constant; a value outside 0 to 2 makes the List indexer throw.
    ''' </summary>
    Public Function GetColName(index As en_FC_Company) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' FC_ID is the only column with a typed property here; the others are reached through GetValue
    ''' and SetValue with their c_ constants.
    ''' </summary>
    Public Property f_FC_ID() As Integer
        Get
            Return GetValue(c_FC_ID)
        End Get
        Set(ByVal Value As Integer)
            ' SetValue stores the value, then NewDirtyCol is called with the same column; calling
            ' SetValue alone skips that second call.
            SetValue(c_FC_ID, Value)
            NewDirtyCol(c_FC_ID)
        End Set
    End Property

#Region "9.构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' This class has only these two constructors, with no overload that takes an ID, unlike
    ''' t_FM_Fun and t_FM_Module.
    ''' </summary>
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region
End Class
