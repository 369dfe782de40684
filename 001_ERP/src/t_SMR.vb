Imports DataControl

''' <summary>
''' Table: SMR (t_SMR). A company's supplier monthly report (供应商月报) of one month; its lines
''' (one per supplier) are SMR_Item rows.
''' </summary>
Public Class t_SMR
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_SMR
        e_MR_ID
        e_Company_ID
        e_Year
        e_Month
        e_Title
    End Enum

    Public Const c_MR_ID As String = "MR_ID"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_Year As String = "Year"
    Public Const c_Month As String = "Month"
    Public Const c_Title As String = "Title"

    Public Const cl_Field As String = "MR_ID,Company_ID,Year,Month,Title"
    Public Const cl_Field_C As String = "MR_ID,Company_ID,Year,Month,Title"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "SMR"

    Private Shared ReadOnly mIDCol As String = c_MR_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "mr_id", "company_id", "year", "month", "title"
        })

#Region "3.Field lists"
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
            Return "MR_ID,Company_ID,Year,Month,Title"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "MR_ID,Company_ID,Year,Month,Title"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to SMR.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "SMR"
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

    Public Function GetColName(index As en_SMR) As String
        Return Cols(index)
    End Function

    Public Property f_MR_ID() As Long
        Get
            Return GetValue(c_MR_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_MR_ID, Value)
            NewDirtyCol(c_MR_ID)
        End Set
    End Property
    Public Property f_Company_ID() As Integer
        Get
            Return GetValue(c_Company_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Company_ID, Value)
            NewDirtyCol(c_Company_ID)
        End Set
    End Property
    Public Property f_Year() As Integer
        Get
            Return GetValue(c_Year)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Year, Value)
            NewDirtyCol(c_Year)
        End Set
    End Property
    Public Property f_Month() As Integer
        Get
            Return GetValue(c_Month)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Month, Value)
            NewDirtyCol(c_Month)
        End Set
    End Property
    Public Property f_Title() As String
        Get
            Return GetValue(c_Title)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Title, Value)
            NewDirtyCol(c_Title)
        End Set
    End Property

#Region "9.Constructors"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(ByVal mop As Op, ByVal ID As Long)
        MyBase.New(mop, ID)
    End Sub
    Public Sub New(ByVal T As SqlClient.SqlTransaction, ByVal ID As Long)
        MyBase.New(T, ID)
    End Sub
    ''' <summary>
    ''' A new record whose SQL runs through mop; no row is loaded.
    ''' </summary>
    Public Sub New(ByVal mop As Op)
        MyBase.New()
        MyBase.Op = mop
    End Sub
#End Region
End Class
