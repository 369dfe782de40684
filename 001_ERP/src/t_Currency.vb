Imports DataControl

''' <summary>
''' Table: Currency (t_Currency). One currency, with its name, symbol and the rate that turns an amount
''' in it into RMB. CID 1 is the basic currency (RMB): the sale reports convert nothing when the shown
''' currency's CID is 1.
''' </summary>
Public Class t_Currency
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Currency
        e_CID
        e_Currency
        e_Symbol
        e_RMB_Rate
    End Enum
    Public Const c_CID As String = "CID"
    Public Const c_Currency As String = "Currency"
    Public Const c_Symbol As String = "Symbol"
    Public Const c_RMB_Rate As String = "RMB_Rate"

    Public Const cl_Field As String = "CID,Currency,Symbol,RMB_Rate"
    Public Const cl_Field_C As String = "CID,Currency,Symbol,RMB_Rate"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Currency"

    Private Shared ReadOnly mIDCol As String = c_CID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "cid", "currency", "symbol", "rmb_rate"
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
            Return "CID,Currency,Symbol,RMB_Rate"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "CID,Currency,Symbol,RMB_Rate"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Currency.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Currency"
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

    Public Function GetColName(index As en_Currency) As String
        Return Cols(index)
    End Function

    Public Property f_CID() As Integer
        Get
            Return GetValue(c_CID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CID, Value)
            NewDirtyCol(c_CID)
        End Set
    End Property
    Public Property f_Currency() As String
        Get
            Return GetValue(c_Currency)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Currency, Value)
            NewDirtyCol(c_Currency)
        End Set
    End Property
    Public Property f_Symbol() As String
        Get
            Return GetValue(c_Symbol)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Symbol, Value)
            NewDirtyCol(c_Symbol)
        End Set
    End Property
    Public Property f_RMB_Rate() As Decimal
        Get
            Return GetValue(c_RMB_Rate)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_RMB_Rate, Value)
            NewDirtyCol(c_RMB_Rate)
        End Set
    End Property

#Region "9.Constructors"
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
    ''' CID of the basic currency, the one every amount is converted into.
    ''' </summary>
    Private Const Basic_CID As Integer = 1

    ''' <summary>
    ''' The basic currency (RMB, CID 1), read from the Currency table.
    ''' </summary>
    Public Shared Function Get_Basic_Currency() As t_Currency
        Return New t_Currency(CLng(Basic_CID))
    End Function

    ''' <summary>
    ''' Adds the currency with this CID to the list unless the list already holds it, so a report
    ''' collects each currency of its customers once. A CID of 0 (no currency set) adds nothing.
    ''' </summary>
    Public Shared Sub Currency_List_Add_New(ByVal List As List(Of t_Currency), ByVal CID As Integer)
        If CID = 0 Then Exit Sub
        For Each C As t_Currency In List
            If C.f_CID = CID Then Exit Sub
        Next
        Dim NC As New t_Currency(CLng(CID))
        If NC.f_CID = CID Then List.Add(NC)
    End Sub

End Class
