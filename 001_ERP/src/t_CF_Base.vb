''' <summary>
''' Table: CF_Base. A production base (site) of a customer facility (CF_ID); the programs made at a base are
''' listed in CF_Base_Program.
''' </summary>
Public Class t_CF_Base
    Inherits BaseTable

    Public Const c_CFB_ID As String = "CFB_ID"
    Public Const c_CF_Base_Name As String = "CF_Base_Name"
    Public Const c_CF_ID As String = "CF_ID"

    Private Shared ReadOnly mIDCol As String = "CFB_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "cfb_id", "cf_base_name", "cf_id"
        })
    Dim mTable As String = "CF_Base"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to CF_Base.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then mTable = "CF_Base"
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

    Public Property f_CF_Base_Name() As String
        Get
            Return GetValue(c_CF_Base_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_CF_Base_Name, Value)
            NewDirtyCol(c_CF_Base_Name)
        End Set
    End Property
    Public Property f_CF_ID() As Integer
        Get
            Return GetValue(c_CF_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CF_ID, Value)
            NewDirtyCol(c_CF_ID)
        End Set
    End Property

#Region "Constructors"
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
    ''' The bases whose WhereField equals Value, in CFB_ID order.
    ''' </summary>
    Public Function ListMe(ByVal WhereField As String, ByVal Value As Object) As List(Of t_CF_Base)
        Dim L As New List(Of t_CF_Base)
        Dim dt As DataTable = SmartQuery("*", WhereField, Value)
        For Each r As DataRow In dt.Select("", c_CFB_ID)
            L.Add(New t_CF_Base(r))
        Next
        Return L
    End Function

    ''' <summary>
    ''' Fills the combo box with the bases of facility CF_ID: the name shown, the CFB_ID as SelectedValue.
    ''' </summary>
    Public Sub BindComboBox(ByVal CF_ID As Integer, ByVal cbo As ComboBox)
        Dim dt As DataTable = ERP_Sql.PTable("Select CFB_ID, CF_Base_Name From CF_Base Where CF_ID=@p0 Order By CFB_ID", CF_ID)
        cbo.DataSource = Nothing
        cbo.DisplayMember = c_CF_Base_Name
        cbo.ValueMember = c_CFB_ID
        cbo.DataSource = dt
    End Sub
End Class
