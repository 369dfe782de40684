Imports DataControl

''' <summary>
''' Table: P_WC_Ac (t_p_wc_ac). The ledger table (Ac_Table) that a work centre's line-side stock is booked
''' in.
''' </summary>
Public Class t_p_wc_ac
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_P_WC_Ac
        ''' <summary>
        ''' e_WC_ID is 0 and e_Ac_Table is 1, matching "wc_id" and "ac_table" in mCols.
        ''' </summary>
        e_WC_ID
        e_Ac_Table
    End Enum
    Public Const c_WC_ID As String = "WC_ID"
    Public Const c_Ac_Table As String = "Ac_Table"

    ''' <summary>
    ''' This is the same text that s_F and s_F_C return, so keep all of them in step when a column
    ''' changes.
    ''' </summary>
    Public Const cl_Field As String = "WC_ID,Ac_Table"
    Public Const cl_Field_C As String = "WC_ID,Ac_Table"

    ''' <summary>
    ''' These are only held per instance through the overriding properties below, and nothing in
    ''' this class assigns them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "P_WC_Ac"

    ''' <summary>
    ''' IDCol reports WC_ID as the key column for every instance.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_WC_ID
    ''' <summary>
    ''' Cols returns this shared list itself, not a copy. A change made through one instance is seen
    ''' by all of them and alters what GetColName returns.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "wc_id", "ac_table"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' The s_FDot and s_FSum variants all return an empty string, so s_F and s_F_C are the only
    ''' non-empty lists.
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
            Return "WC_ID,Ac_Table"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "WC_ID,Ac_Table"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to P_WC_Ac.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "P_WC_Ac"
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
    ''' The enum value indexes Cols directly, so GetColName(en_P_WC_Ac.e_Ac_Table) returns
    ''' "ac_table".
    ''' </summary>
    Public Function GetColName(index As en_P_WC_Ac) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' The setter stores the value first and then hands the column to NewDirtyCol.
    ''' </summary>
    Public Property f_WC_ID() As Integer
        Get
            Return GetValue(c_WC_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_WC_ID, Value)
            NewDirtyCol(c_WC_ID)
        End Set
    End Property
    ''' <summary>
    ''' Unlike f_WC_ID, this column holds text. The getter converts whatever GetValue returns to
    ''' String, and the setter marks the column through NewDirtyCol after storing it.
    ''' </summary>
    Public Property f_Ac_Table() As String
        Get
            Return GetValue(c_Ac_Table)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Ac_Table, Value)
            NewDirtyCol(c_Ac_Table)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' The three constructors only forward to BaseTable. The ID overload takes a Long, while
    ''' f_WC_ID is an Integer.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub

    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub

#End Region

End Class
