Imports DataControl

''' <summary>
''' Table: Awarehouse_Dep (t_AWarehouse_Dep). Registers a department to an outside warehouse it
''' manages; a sale office's staff pick among their department's warehouses at start.
''' </summary>
Public Class t_AWarehouse_Dep
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_AWarehouse_Dep
        e_AW_ID
        e_Department_ID
    End Enum

    Public Const c_AW_ID As String = "AW_ID"
    Public Const c_Department_ID As String = "Department_ID"

    Public Const cl_Field As String = "AW_ID,Department_ID"
    Public Const cl_Field_C As String = "AW_ID,Department_ID"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Awarehouse_Dep"

    Private Shared ReadOnly mIDCol As String = ""
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "aw_id", "department_id"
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
            Return "AW_ID,Department_ID"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "AW_ID,Department_ID"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Awarehouse_Dep.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Awarehouse_Dep"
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

    Public Function GetColName(index As en_AWarehouse_Dep) As String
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
    Public Property f_Department_ID() As Integer
        Get
            Return GetValue(c_Department_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Department_ID, Value)
            NewDirtyCol(c_Department_ID)
        End Set
    End Property

#Region "9.Constructors"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region

    ''' <summary>
    ''' How many outside warehouses the department is registered to (rows of Awarehouse_Dep whose
    ''' warehouse exists).
    ''' </summary>
    Public Shared Function Get_AW_Count(ByVal Department_ID As Integer) As Integer
        Dim R As DataRow = PRow("Select Count(*) As N From Awarehouse_Dep As AD Inner Join Awarehouse On AD.AW_ID=Awarehouse.AW_ID " &
                                "Where AD.Department_ID=@p0", Department_ID)
        If R Is Nothing Then Return 0
        Return CInt(DC.Isnull(R("N"), 0))
    End Function

    ''' <summary>
    ''' The outside warehouse the department is registered to (the lowest AW_ID when there are
    ''' several), or 0 when there is none.
    ''' </summary>
    Public Shared Function Get_AW(ByVal Department_ID As Integer) As Integer
        Dim R As DataRow = PRow("Select Top 1 AD.AW_ID From Awarehouse_Dep As AD Inner Join Awarehouse On AD.AW_ID=Awarehouse.AW_ID " &
                                "Where AD.Department_ID=@p0 Order By AD.AW_ID", Department_ID)
        If R Is Nothing Then Return 0
        Return CInt(DC.Isnull(R("AW_ID"), 0))
    End Function
End Class
