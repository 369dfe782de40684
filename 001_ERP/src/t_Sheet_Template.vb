''' <summary>
''' Table: Sheet_Template. A template of an outgoing sheet of a unit (Bu_ID) for a customer facility (CF_ID): its
''' name and the products it lists (Sheet_Template_Item, in their order No). Deleted templates stay, flagged.
''' </summary>
Public Class t_Sheet_Template
    Inherits BaseTable

    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_CF_ID As String = "CF_ID"
    Public Const c_Template_Name As String = "Template_Name"
    Public Const c_Editor As String = "Editor"
    Public Const c_Insert_Time As String = "Insert_Time"
    Public Const c_Deleted As String = "Deleted"

    ''' <summary>
    ''' The key column is named here in its declared case, while Cols below lists every column, the
    ''' key included, in lower case.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = "ST_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "st_id", "company_id", "bu_id", "cf_id", "template_name", "editor", "insert_time", "deleted"
        })
    Dim mTable As String = "Sheet_Template"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Sheet_Template.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' A String field that is still Nothing compares equal to "" in Visual Basic, so this
            ' also catches a call made from the base constructor before the field initialiser has
            ' run; the initialiser later sets the same name.
            If mTable = "" Then mTable = "Sheet_Template"
            Return mTable
        End Get
    End Property
    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property
    ''' <summary>
    ''' Returns the one shared list, so every instance sees the same object and any change made to
    ''' it through one instance shows in all of them.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    Public Property f_Company_ID() As Integer
        Get
            Return GetValue(c_Company_ID)
        End Get
        Set(ByVal Value As Integer)
            ' Each setter here stores the value with SetValue and then passes the column name to
            ' NewDirtyCol, in that order; a column set without the second call would not be named
            ' there.
            SetValue(c_Company_ID, Value)
            NewDirtyCol(c_Company_ID)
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
    Public Property f_CF_ID() As Integer
        Get
            Return GetValue(c_CF_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CF_ID, Value)
            NewDirtyCol(c_CF_ID)
        End Set
    End Property
    Public Property f_Template_Name() As String
        Get
            Return GetValue(c_Template_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Template_Name, Value)
            NewDirtyCol(c_Template_Name)
        End Set
    End Property
    Public Property f_Editor() As Integer
        Get
            Return GetValue(c_Editor)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Editor, Value)
            NewDirtyCol(c_Editor)
        End Set
    End Property
    Public Property f_Insert_Time() As Date
        Get
            Return GetValue(c_Insert_Time)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Insert_Time, Value)
            NewDirtyCol(c_Insert_Time)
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

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The ID is handed to the base constructor, which runs before this class's field initialisers;
    ''' that is why Table falls back when mTable is still unset.
    ''' </summary>
    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub

#End Region
End Class
