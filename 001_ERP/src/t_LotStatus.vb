Imports DataControl

''' <summary>
''' Table: LotStatus (t_LotStatus). One status a lot can have (see the enum LotStatus for the codes), its
''' name, and whether external warehouses keep lots of it (Outside=1).
''' </summary>
Public Class t_LotStatus
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_LotStatus
        e_LotStatus_ID
        e_LotStatus
        e_Outside
    End Enum
    Public Const c_LotStatus_ID As String = "LotStatus_ID"
    Public Const c_LotStatus As String = "LotStatus"
    Public Const c_Outside As String = "Outside"

    Public Const cl_Field As String = "LotStatus_ID,LotStatus,Outside"
    Public Const cl_Field_C As String = "LotStatus_ID,LotStatus,Outside"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "LotStatus"

    Private Shared ReadOnly mIDCol As String = c_LotStatus_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "lotstatus_id", "lotstatus", "outside"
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
            Return "LotStatus_ID,LotStatus,Outside"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "LotStatus_ID,LotStatus,Outside"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to LotStatus.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "LotStatus"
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

    Public Function GetColName(index As en_LotStatus) As String
        Return Cols(index)
    End Function

    Public Property f_LotStatus_ID() As Integer
        Get
            Return GetValue(c_LotStatus_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_LotStatus_ID, Value)
            NewDirtyCol(c_LotStatus_ID)
        End Set
    End Property
    Public Property f_LotStatus() As String
        Get
            Return GetValue(c_LotStatus)
        End Get
        Set(ByVal Value As String)
            SetValue(c_LotStatus, Value)
            NewDirtyCol(c_LotStatus)
        End Set
    End Property
    Public Property f_Outside() As Integer
        Get
            Return GetValue(c_Outside)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Outside, Value)
            NewDirtyCol(c_Outside)
        End Set
    End Property

#Region "9.Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub

#End Region

    ''' <summary>
    ''' Loads the status with that code.
    ''' </summary>
    Public Sub New(ByVal ID As LotStatus)
        MyBase.New(CLng(ID))
    End Sub

    ''' <summary>
    ''' The statuses the sale office counts as good stock: 正常使用 (101) and 客户库存 (106), the two
    ''' an external warehouse book shows as good (Ac_Book.DB_Get_Recent_50_With_SA).
    ''' </summary>
    Private Shared ReadOnly SO_Good As String = CInt(LotStatus.正常使用) & "," & CInt(LotStatus.客户库存)

    ''' <summary>
    ''' Condition on a status column: the lot is in good stock at a sale office.
    ''' </summary>
    Public Shared Function SQL_SO_Lot_Good(ByVal Col As String) As String
        Return "(" & Col & " In (" & SO_Good & "))"
    End Function

    ''' <summary>
    ''' Condition on a status column: the lot is counted in a sale office's stock, i.e. its status is
    ''' one that external warehouses keep (LotStatus.Outside=1).
    ''' </summary>
    Public Shared Function SQL_SO_Lot_Countable(ByVal Col As String) As String
        Return "(" & Col & " In (Select LotStatus_ID From LotStatus Where Outside=1))"
    End Function

    ''' <summary>
    ''' Condition on a status column: the lot is counted in a sale office's stock but not as good.
    ''' </summary>
    Public Shared Function SQL_SO_Lot_Bad(ByVal Col As String) As String
        Return "(" & SQL_SO_Lot_Countable(Col) & " And " & Col & " Not In (" & SO_Good & "))"
    End Function

End Class
