Imports DataControl

''' <summary>
''' Table: Logistics_Fee_Price_Type (t_Logistics_Fee_Price_Type). How a logistics fee line is
''' priced (per trip, per case, per kilogram ...), chosen on each Logistics_Sheet_Item.
''' </summary>
Public Class t_Logistics_Fee_Price_Type
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Logistics_Fee_Price_Type
        ''' <summary>
        ''' Without explicit values the members number from 0, so e_CLO_PT_ID is 0 and
        ''' e_CLO_Price_Type is 1. GetColName(e_CLO_Price_Type) therefore returns Cols(1),
        ''' "clo_price_type".
        ''' </summary>
        e_CLO_PT_ID
        e_CLO_Price_Type
    End Enum

    ''' <summary>
    ''' Column names in the database's casing, used by the two f_ properties for GetValue, SetValue
    ''' and NewDirtyCol.
    ''' </summary>
    Public Const c_CLO_PT_ID As String = "CLO_PT_ID"
    Public Const c_CLO_Price_Type As String = "CLO_Price_Type"

    ''' <summary>
    ''' cl_Field and cl_Field_C hold the same two names. s_F and s_F_C repeat them as literals
    ''' instead of returning these constants, so a renamed column has to change in all four places
    ''' and in mCols.
    ''' </summary>
    Public Const cl_Field As String = "CLO_PT_ID,CLO_Price_Type"
    Public Const cl_Field_C As String = "CLO_PT_ID,CLO_Price_Type"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Logistics_Fee_Price_Type"

    ''' <summary>
    ''' The key column CLO_PT_ID has the same name and Integer type as the CLO_PT_ID column that
    ''' t_Logistics_Sheet_Item carries.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_CLO_PT_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "clo_pt_id", "clo_price_type"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' Only s_F and s_F_C name columns for this table; the other eight lists are empty strings.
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
            Return "CLO_PT_ID,CLO_Price_Type"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "CLO_PT_ID,CLO_Price_Type"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Logistics_Fee_Price_Type.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' Nothing also compares equal to "" in VB, so the fallback covers the field before its
            ' initialiser has run. The name is written back, so the assignment happens at most
            ' once.
            If mTable = "" Then
                mTable = "Logistics_Fee_Price_Type"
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

    Public Function GetColName(index As en_Logistics_Fee_Price_Type) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Setting the key goes through SetValue and NewDirtyCol like any other column, so it is marked
    ''' dirty too.
    ''' </summary>
    Public Property f_CLO_PT_ID() As Integer
        Get
            Return GetValue(c_CLO_PT_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CLO_PT_ID, Value)
            NewDirtyCol(c_CLO_PT_ID)
        End Set
    End Property
    Public Property f_CLO_Price_Type() As String
        Get
            Return GetValue(c_CLO_Price_Type)
        End Get
        Set(ByVal Value As String)
            SetValue(c_CLO_Price_Type, Value)
            NewDirtyCol(c_CLO_Price_Type)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' The first five constructors forward their arguments unchanged to BaseTable.
    ''' </summary>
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
        ' Op is assigned only after the base constructor has returned, so anything that
        ' constructor did ran without mop; only later calls on this object use it.
        MyBase.Op = mop
    End Sub
#End Region
End Class
