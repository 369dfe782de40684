Imports DataControl

''' <summary>
''' Table: AWarehouse (t_Awarehouse). An outside warehouse (a sale office's stock), kept in the
''' company's Warehouse row Warehouse_ID; CF_AW lists the customer facilities it serves.
''' </summary>
Public Class t_Awarehouse
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Awarehouse
        e_AW_ID
        e_Warehouse_ID
        e_Company_ID
        e_AW_Name
    End Enum

    Public Const c_AW_ID As String = "AW_ID"
    Public Const c_Warehouse_ID As String = "Warehouse_ID"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_AW_Name As String = "AW_Name"

    Public Const cl_Field As String = "AW_ID,Warehouse_ID,Company_ID,AW_Name"
    Public Const cl_Field_C As String = "AW_ID,Warehouse_ID,Company_ID,AW_Name"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "AWarehouse"

    Private Shared ReadOnly mIDCol As String = c_AW_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "aw_id", "warehouse_id", "company_id", "aw_name"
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
            Return "AW_ID,Warehouse_ID,Company_ID,AW_Name"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "AW_ID,Warehouse_ID,Company_ID,AW_Name"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to AWarehouse.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "AWarehouse"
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

    Public Function GetColName(index As en_Awarehouse) As String
        Return Cols(index)
    End Function

    Public Property f_AW_ID() As Integer
        Get
            Return GetValue(c_AW_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_AW_ID, Value)
            NewDirtyCol(c_AW_ID)
        End Set
    End Property
    Public Property f_Warehouse_ID() As Integer
        Get
            Return GetValue(c_Warehouse_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Warehouse_ID, Value)
            NewDirtyCol(c_Warehouse_ID)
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
    Public Property f_AW_Name() As String
        Get
            Return GetValue(c_AW_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_AW_Name, Value)
            NewDirtyCol(c_AW_Name)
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
    ''' SQL text selecting the CF_ID of every facility this warehouse serves (rows of CF_AW), for use
    ''' as "CF_ID In (...)" or as a derived table joined on CF_ID.
    ''' </summary>
    Public Function SQL_Get_CF() As String
        Return "Select CF_AW.CF_ID From CF_AW Where CF_AW.AW_ID=" & CInt(f_AW_ID)
    End Function

    ''' <summary>
    ''' The CF_ID of the facilities of that customer that this warehouse serves, in CF_ID order.
    ''' </summary>
    Public Function Get_CFList_By_Customer_ID(ByVal Customer_ID As Integer) As List(Of Long)
        Dim dt As DataTable = PTable("Select CF_AW.CF_ID From CF_AW Inner Join Customer_Facility On Customer_Facility.CF_ID=CF_AW.CF_ID " &
                                     "Where CF_AW.AW_ID=@p0 And Customer_Facility.Customer_ID=@p1 Order By CF_AW.CF_ID", f_AW_ID, Customer_ID)
        Return DC.Column_To_ListOfLong(dt, "CF_ID")
    End Function

    ''' <summary>
    ''' The Chinese names of that customer's facilities served by this warehouse, joined with ","
    ''' in CF_ID order; "" when there are none.
    ''' </summary>
    Public Function Get_CF_Names(ByVal Customer_ID As Long) As String
        Dim dt As DataTable = PTable("Select Customer_Facility.CF_Chinese_Name From CF_AW Inner Join Customer_Facility On Customer_Facility.CF_ID=CF_AW.CF_ID " &
                                     "Where CF_AW.AW_ID=@p0 And Customer_Facility.Customer_ID=@p1 Order By CF_AW.CF_ID", f_AW_ID, Customer_ID)
        Dim Names As New List(Of String)
        For Each R As DataRow In dt.Rows
            Names.Add(DC.NotNull(R("CF_Chinese_Name")))
        Next
        Return String.Join(",", Names)
    End Function

    ''' <summary>
    ''' Fills the combo box with every outside warehouse (AW_Name shown, AW_ID as value).
    ''' </summary>
    Public Shared Sub Bind_ComboBox_AWarehouse(ByVal cbo As ComboBox)
        cbo.DataSource = PTable("Select AW_ID, AW_Name From AWarehouse Order By AW_ID")
        cbo.DisplayMember = "AW_Name"
        cbo.ValueMember = "AW_ID"
    End Sub
End Class
