Imports DataControl

''' <summary>
''' Table: LC (t_LC). A logistics company that carries deliveries (Account_Delivery.LC_ID).
''' </summary>
Public Class t_LC
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_LC
        e_LC_ID
        e_LC_Name
        e_EasyTracking
        e_EasyTracking_Url
    End Enum

    Public Const c_LC_ID As String = "LC_ID"
    Public Const c_LC_Name As String = "LC_Name"

    Public Const cl_Field As String = "LC_ID,LC_Name,EasyTracking,EasyTracking_Url"
    Public Const cl_Field_C As String = "LC_ID,LC_Name,EasyTracking,EasyTracking_Url"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "LC"

    Private Shared ReadOnly mIDCol As String = c_LC_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "lc_id", "lc_name", "easytracking", "easytracking_url"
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
            Return cl_Field
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return cl_Field_C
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to LC.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "LC"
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

    Public Function GetColName(index As en_LC) As String
        Return Cols(index)
    End Function

    Public Property f_LC_ID() As Integer
        Get
            Return GetValue(c_LC_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_LC_ID, Value)
            NewDirtyCol(c_LC_ID)
        End Set
    End Property
    Public Property f_LC_Name() As String
        Get
            Return GetValue(c_LC_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_LC_Name, Value)
            NewDirtyCol(c_LC_Name)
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
    ''' Fills the combo box with every logistics company (LC_Name shown, LC_ID as value).
    ''' </summary>
    Public Shared Sub Bind_Combobox_Logistics_Company(ByVal cbo As ComboBox)
        cbo.DataSource = PTable("Select LC_ID, LC_Name From LC Order By LC_ID")
        cbo.DisplayMember = "LC_Name"
        cbo.ValueMember = "LC_ID"
    End Sub
    Public Const c_EasyTracking As String = "EasyTracking"
    Public Const c_EasyTracking_Url As String = "EasyTracking_Url"

    ''' <summary>
    ''' True when the carrier's shipments can be looked up on its tracking page from the waybill number (column
    ''' EasyTracking; a carrier row without it has no quick lookup).
    ''' </summary>
    Public Property f_EasyTracking() As Boolean
        Get
            Return CBool(DC.Isnull(GetValue(c_EasyTracking), False))
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_EasyTracking, Value)
            NewDirtyCol(c_EasyTracking)
        End Set
    End Property
    ''' <summary>
    ''' The carrier's tracking page (column EasyTracking_Url); {0} in it stands for the waybill number, which is
    ''' added at the end when there is no {0}.
    ''' </summary>
    Public Property f_EasyTracking_Url() As String
        Get
            Return DC.NotNull(GetValue(c_EasyTracking_Url))
        End Get
        Set(ByVal Value As String)
            SetValue(c_EasyTracking_Url, Value)
            NewDirtyCol(c_EasyTracking_Url)
        End Set
    End Property

    ''' <summary>
    ''' Opens the carrier's tracking page for waybill No in the default browser. Nothing happens for a carrier
    ''' without quick lookup or tracking page, or an empty number.
    ''' </summary>
    Public Sub EasyTracking(ByVal No As String)
        If Not f_EasyTracking Then Exit Sub
        Dim U As String = f_EasyTracking_Url.Trim
        Dim N As String = DC.NotNull(No).Trim
        If U = "" OrElse N = "" Then Exit Sub
        Dim E As String = Uri.EscapeDataString(N)
        If U.Contains("{0}") Then U = U.Replace("{0}", E) Else U &= E
        Process.Start(U)
    End Sub
End Class
