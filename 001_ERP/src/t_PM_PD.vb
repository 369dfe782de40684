Imports DataControl

''' <summary>Table: PM_PD (t_PM_PD)
''' A product of a program (Program_ID, Product_ID). No orders the products of a program in the
''' sale-office lists; Plan_Include marks the products taken into the sale plan.
''' </summary>
Public Class t_PM_PD
    Inherits BaseTable

    ''' <summary>
    ''' Column-name keys passed to GetValue, SetValue and NewDirtyCol; c_PM_PD_ID is used here only
    ''' to set mIDCol.
    ''' </summary>
    Public Const c_PM_PD_ID As String = "PM_PD_ID"
    Public Const c_No As String = "No"
    Public Const c_Plan_Include As String = "Plan_Include"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "PM_PD_ID,Program_ID,Product_ID,No,Plan_Include"
    ''' <summary>
    ''' Identical to cl_Field. s_F returns cl_Field and s_F_C returns this one, so a column added to
    ''' the table goes into both strings and into mCols at the same position.
    ''' </summary>
    Public Const cl_Field_C As String = "PM_PD_ID,Program_ID,Product_ID,No,Plan_Include"
    ''' <summary>
    ''' All eight lists below are empty, so every s_FSum and s_FDot property of this table hands the
    ''' base class an empty string.
    ''' </summary>
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    ''' <summary>
    ''' These are per-instance and unset at construction; they stay Nothing until a caller assigns
    ''' Default_ConnectionString or Default_DataBase.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "PM_PD"

    ''' <summary>
    ''' Keeps the original case, while mCols is lower-case: IDCol gives "PM_PD_ID" but Cols(0) is
    ''' "pm_pd_id", so an ordinal comparison of the two does not match.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_PM_PD_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"pm_pd_id", "program_id", "product_id", "no", "plan_include"})

#Region "固定代码"
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return cl_Dot2
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return cl_Dot2_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return cl_Dot4
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return cl_Dot4_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10 As String
        Get
            Return cl_Dot10
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return cl_Dot10_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return cl_Sum
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return cl_Sum_C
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
    ''' The base constructors run before the field initialisers, so an empty name falls back to PM_PD.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' In Visual Basic a Nothing string equals "", so this branch also restores the name
            ' when mTable was never initialised.
            If mTable = "" Then
                mTable = "PM_PD"
            End If
            Return mTable
        End Get
    End Property

    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property

    ''' <summary>
    ''' Hands out the shared list itself, so a caller that adds to or removes from it changes Cols
    ''' for every t_PM_PD instance.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

#End Region

#Region "字段映射"
    ''' <summary>
    ''' Getter and setter both use c_No. The setter stores the value first and then passes the same
    ''' key to NewDirtyCol, a pair that each typed property here repeats.
    ''' </summary>
    Public Property f_No() As Integer
        Get
            Return MyBase.GetValue(c_No)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_No, Value)
            NewDirtyCol(c_No)
        End Set
    End Property
    Public Property f_Plan_Include() As Boolean
        Get
            Return MyBase.GetValue(c_Plan_Include)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Plan_Include, Value)
            NewDirtyCol(c_Plan_Include)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' Parameterless, so the fields come only from the base constructor and the field initialisers;
    ''' records for ListMe come through New(Dr) instead.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Wraps a row that has already been read; ListMe uses this for every row it gets back.
    ''' </summary>
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region

#Region "列表加载"
    ''' <summary>
    ''' The rows where WhereField equals WhereFieldValue, each as its own record.
    ''' </summary>
    Public Function ListMe(WhereField As String, WhereFieldValue As Object) As List(Of t_PM_PD)
        Dim L As New List(Of t_PM_PD)
        ' "*" asks for all columns, so each record sees the whole row; for example,
        ' ListMe("Program_ID", 7) with three matching rows returns three t_PM_PD objects.
        Dim DT As DataTable = SmartQuery("*", WhereField, WhereFieldValue)
        ' With no matching rows the loop body never runs, and the empty list, not Nothing, is
        ' returned.
        For i = 0 To DT.Rows.Count - 1
            L.Add(New t_PM_PD(DT.Rows(i)))
        Next
        Return L
    End Function
#End Region

End Class
