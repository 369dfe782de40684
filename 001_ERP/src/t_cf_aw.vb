Imports DataControl

''' <summary>
''' Table: CF_AW (t_cf_aw). Which outside warehouse serves a customer facility: one row per
''' facility (CF_ID), naming its warehouse AW_ID.
''' </summary>
Public Class t_cf_aw
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_cf_aw
        ''' <summary>
        ''' Values start at 0, so e_CF_ID selects "cf_id" and e_AW_ID selects "aw_id" from mCols.
        ''' </summary>
        e_CF_ID
        e_AW_ID
    End Enum

    ''' <summary>
    ''' These upper-case names are the ones the f_ properties pass to GetValue, SetValue and
    ''' NewDirtyCol, while mCols holds the same names in lower case.
    ''' </summary>
    Public Const c_CF_ID As String = "CF_ID"
    Public Const c_AW_ID As String = "AW_ID"

    ''' <summary>
    ''' Both lists repeat the text that s_F and s_F_C return, so a column change has to be made here
    ''' and in those properties.
    ''' </summary>
    Public Const cl_Field As String = "CF_ID,AW_ID"
    Public Const cl_Field_C As String = "CF_ID,AW_ID"

    ''' <summary>
    ''' The connection string and database name are only held per instance, and nothing in this
    ''' class assigns them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "CF_AW"

    ''' <summary>
    ''' Shared and read-only, so IDCol reports CF_ID as the key column for every instance.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_CF_ID
    ''' <summary>
    ''' Cols hands out this one shared list rather than a copy. Adding to it or reordering it
    ''' through any instance changes it for every instance and shifts what GetColName returns.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "cf_id", "aw_id"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' The s_FDot and s_FSum variants all return an empty string, so this table names no columns in
    ''' those groups. Only s_F and s_F_C list columns.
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
            Return "CF_ID,AW_ID"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "CF_ID,AW_ID"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to CF_AW.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "CF_AW"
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
    ''' The enum value is used directly as a list index, so GetColName(en_cf_aw.e_AW_ID) reads
    ''' Cols(1) and returns "aw_id".
    ''' </summary>
    Public Function GetColName(index As en_cf_aw) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Each write first stores the value and then passes the column to NewDirtyCol. Calling
    ''' SetValue directly would leave out that second call.
    ''' </summary>
    Public Property f_CF_ID() As Integer
        Get
            Return GetValue(c_CF_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CF_ID, Value)
            NewDirtyCol(c_CF_ID)
        End Set
    End Property
    Public Property f_AW_ID() As Integer
        Get
            Return GetValue(c_AW_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_AW_ID, Value)
            NewDirtyCol(c_AW_ID)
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
#End Region

    ''' <summary>
    ''' Every outside warehouse with the number of customer facilities it serves.
    ''' </summary>
    Public Shared Function aw_Get_List() As DataTable
        ' The correlated Count counts the CF_AW rows for each warehouse. A warehouse serving no
        ' facility still appears, with 0 in 服务点数, and one serving facilities 3 and 7 shows 2.
        Return PTable("Select AWarehouse.AW_ID, AWarehouse.AW_Name As 外库名称, " &
                      "(Select Count(*) From CF_AW Where CF_AW.AW_ID=AWarehouse.AW_ID) As 服务点数 " &
                      "From AWarehouse Order By AWarehouse.AW_ID")
    End Function

    ''' <summary>
    ''' The customer facilities the outside warehouse serves (its CF_AW rows), with customer and
    ''' facility names.
    ''' </summary>
    Public Shared Function aw_Get_Service_List(ByVal AW_ID As Integer) As DataTable
        ' The inner join leaves out any CF_AW row whose CF_ID has no Customer_Facility row, so the
        ' count from aw_Get_List can be higher than the number of rows returned here. AW_ID
        ' reaches the query as the value for @p0, not as text in the SQL.
        Return PTable("Select CF_AW.CF_ID, Customer_Facility.CF_Chinese_Name As 服务点, Customer_Facility.Customer_ID " &
                      "From CF_AW Inner Join Customer_Facility On Customer_Facility.CF_ID=CF_AW.CF_ID " &
                      "Where CF_AW.AW_ID=@p0 Order By CF_AW.CF_ID", AW_ID)
    End Function
End Class
