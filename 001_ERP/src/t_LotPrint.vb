Imports DataControl

''' <summary>
''' Table: LotPrint (t_LotPrint). The first printing of a lot's label: who printed it and when.
''' </summary>
Public Class t_LotPrint
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_LotPrint
        ''' <summary>
        ''' GetColName turns each member into its integer position in mCols. For example, e_LP_ID is
        ''' 0 and gives "lp_id", and e_PrintTime is 3 and gives "printtime".
        ''' </summary>
        e_LP_ID
        e_LotID
        e_Printer_Name
        e_PrintTime
    End Enum
    ''' <summary>
    ''' These mixed-case names are the keys that the f_ properties below pass to GetValue, SetValue
    ''' and NewDirtyCol.
    ''' </summary>
    Public Const c_LP_ID As String = "LP_ID"
    Public Const c_LotID As String = "LotID"
    Public Const c_Printer_Name As String = "Printer_Name"
    Public Const c_PrintTime As String = "PrintTime"

    ''' <summary>
    ''' The same text appears again as literals in s_F and s_F_C, which do not read these constants.
    ''' A new column must be added to both places, and to mCols and the enum in the same position.
    ''' </summary>
    Public Const cl_Field As String = "LP_ID,LotID,Printer_Name,PrintTime"
    Public Const cl_Field_C As String = "LP_ID,LotID,Printer_Name,PrintTime"

    ''' <summary>
    ''' These are per-instance stores behind the overridden Default_ConnectionString and
    ''' Default_DataBase. Within this class, only those property setters assign them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "LotPrint"

    ''' <summary>
    ''' This is shared, so every t_LotPrint reports LP_ID as its key column through IDCol.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_LP_ID
    ''' <summary>
    ''' All instances share one list, and Cols hands out this same object. A caller that adds or
    ''' removes entries changes it for every instance and shifts what GetColName returns.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "lp_id", "lotid", "printer_name", "printtime"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' All eight decimal and sum lists are empty for this table, so s_F and s_F_C are the only
    ''' lists here that name any columns.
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
            Return "LP_ID,LotID,Printer_Name,PrintTime"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "LP_ID,LotID,Printer_Name,PrintTime"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to LotPrint.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "LotPrint"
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
    ''' The enum is used directly as a list index. A value outside 0..3 makes the List indexer throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_LotPrint) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Each setter first stores the value under the column constant and then passes the same name
    ''' to NewDirtyCol. Keep that pair together when adding a column.
    ''' </summary>
    Public Property f_LP_ID() As Long
        Get
            Return GetValue(c_LP_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_LP_ID, Value)
            NewDirtyCol(c_LP_ID)
        End Set
    End Property
    Public Property f_LotID() As Long
        Get
            Return GetValue(c_LotID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_LotID, Value)
            NewDirtyCol(c_LotID)
        End Set
    End Property
    Public Property f_Printer_Name() As String
        Get
            Return GetValue(c_Printer_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Printer_Name, Value)
            NewDirtyCol(c_Printer_Name)
        End Set
    End Property
    Public Property f_PrintTime() As Date
        Get
            Return GetValue(c_PrintTime)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_PrintTime, Value)
            NewDirtyCol(c_PrintTime)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' The parameterless constructor leaves the row to the base class. The DataRow overload below
    ''' hands an existing row to the base instead.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub

#End Region

End Class
