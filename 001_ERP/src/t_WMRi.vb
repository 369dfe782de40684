Imports DataControl

''' <summary>
''' Table: WMRi (t_WMRi). A unit's warehouse stock monthly report in quantities (仓库库存月报) of one
''' book type (parts or finished goods) and month; its lines are WMRi_Item rows.
''' </summary>
Public Class t_WMRi
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_WMRi
        e_MR_ID
        e_Bu_ID
        e_Ac_Type
        e_Year
        e_Month
        e_Title
        e_Deleted
    End Enum

    Public Const c_MR_ID As String = "MR_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Ac_Type As String = "Ac_Type"
    Public Const c_Year As String = "Year"
    Public Const c_Month As String = "Month"
    Public Const c_Title As String = "Title"
    Public Const c_Deleted As String = "Deleted"

    Public Const cl_Field As String = "MR_ID,Bu_ID,Ac_Type,Year,Month,Title,Deleted"
    Public Const cl_Field_C As String = "MR_ID,Bu_ID,Ac_Type,Year,Month,Title,Deleted"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "WMRi"

    Private Shared ReadOnly mIDCol As String = c_MR_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "mr_id", "bu_id", "ac_type", "year", "month", "title", "deleted"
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
            Return "MR_ID,Bu_ID,Ac_Type,Year,Month,Title,Deleted"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "MR_ID,Bu_ID,Ac_Type,Year,Month,Title,Deleted"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to WMRi.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "WMRi"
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

    Public Function GetColName(index As en_WMRi) As String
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
    Public Property f_Bu_ID() As Integer
        Get
            Return GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    Public Property f_Ac_Type() As Integer
        Get
            Return GetValue(c_Ac_Type)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ac_Type, Value)
            NewDirtyCol(c_Ac_Type)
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
    Public Property f_Deleted() As Boolean
        Get
            Return GetValue(c_Deleted)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Deleted, Value)
            NewDirtyCol(c_Deleted)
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

    ''' <summary>
    ''' The (not deleted) stock monthly report of unit Bu_ID's books of type BT for that year and
    ''' month, or Nothing when there is none.
    ''' </summary>
    Public Shared Function Get_WMR(ByVal Bu_ID As Integer, ByVal BT As Ac_Book_Type, ByVal Ye As Integer, ByVal Mo As Integer) As t_WMRi
        Dim R As DataRow = PRow("Select Top 1 * From WMRi Where Bu_ID=@p0 And Ac_Type=@p1 And [Year]=@p2 And [Month]=@p3 And Isnull(Deleted,0)=0 Order By MR_ID Desc",
                                Bu_ID, CInt(BT), Ye, Mo)
        If R Is Nothing Then Return Nothing
        Return New t_WMRi(R)
    End Function

    ''' <summary>
    ''' The quantity lines of one product version in unit Bu_ID's finished-goods stock reports
    ''' (not deleted), one per month in year and month order, for editing: RowID (MRI_ID), MR_ID,
    ''' 年, 月, then the quantity columns in the order the editor logs them, Remark and State.
    ''' </summary>
    Public Shared Function WMRi_Get_ByPs_Only_Qty_Edit(ByVal Bu_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Return PTable("Select I.MRI_ID As RowID, I.MR_ID, R.[Year] As 年, R.[Month] As 月, I.Inv_lm, I.Inv_Lm_Re, I.ManuIn_Qty, I.OtherIn_Qty, I.In_Qty, " &
                      "I.Out_Inside, I.Out_Outside, I.Out_Sample, I.Out_Other, I.Out_Qty, I.Inv_Qty, I.Y_ManuIn_Qty, I.Y_OtherIn_Qty, I.Y_IN, I.Y_Out, " &
                      "I.Remark, '' As State From WMRi_Item As I Inner Join WMRi As R On R.MR_ID=I.MR_ID " &
                      "Where R.Bu_ID=@p0 And R.Ac_Type=@p1 And I.PS_ID=@p2 And Isnull(R.Deleted,0)=0 Order By R.[Year], R.[Month], I.MRI_ID",
                      Bu_ID, CInt(Ac_Book_Type.成品帐), PS_ID)
    End Function
End Class
