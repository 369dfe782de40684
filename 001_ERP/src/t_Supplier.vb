''' <summary>Table: Supplier (t_Supplier)
''' A supplier. DeputyService marks a supplier logistics runs the proxy service for (代理供应商).
''' </summary>
Public Class t_Supplier
    Inherits BaseTable

    Public Const c_Supplier_ID As String = "Supplier_ID"
    Public Const c_Name As String = "Name"
    Public Const c_BriefName As String = "BriefName"
    Public Const c_DeputyService As String = "DeputyService"
    Public Const c_Hide As String = "Hide"
    Public Const c_Si_Type As String = "Si_Type"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "Supplier_ID,Name,BriefName,DeputyService,Hide,Si_Type"
    ''' <summary>
    ''' cl_Field_C repeats cl_Field exactly; s_F and s_F_C below hand these two strings to the base
    ''' class.
    ''' </summary>
    Public Const cl_Field_C As String = "Supplier_ID,Name,BriefName,DeputyService,Hide,Si_Type"
    ''' <summary>
    ''' No Supplier column is named in the Sum or Dot lists, so all eight overrides that return them
    ''' yield empty strings.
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
    ''' These are per-instance settings with no initialiser: they stay Nothing until a caller sets
    ''' them through the two overrides below, and they are not shared between instances.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Supplier"

    ''' <summary>
    ''' Uses the constant, so IDCol returns "Supplier_ID" in its declared case while Cols holds the
    ''' same name as "supplier_id".
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Supplier_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Supplier; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"supplier_id", "name", "briefname", "deputyservice", "hide", "si_type"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Supplier.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' An unset String field is Nothing, which the = operator in Visual Basic treats as
            ' equal to "", so a call from the base constructor gets the name too.
            If mTable = "" Then
                mTable = "Supplier"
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
    ''' The list is shared by all instances and returned itself, so a change made through one
    ''' instance shows in every other.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' No return type is declared, so the result comes back as Object; the enum value is the list
    ''' index, e.g. e_Si_Type is 5 and Cols(5) is "si_type". A value outside 0 to 5 makes the List
    ''' indexer throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_Supplier)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' f_Supplier_ID is Integer while the ID constructors take a Long; the box tables widen it with
    ''' CLng before calling New(ID).
    ''' </summary>
    Public Property f_Supplier_ID() As Integer
        Get
            Return MyBase.GetValue(c_Supplier_ID)
        End Get
        Set(ByVal Value As Integer)
            ' Every setter stores through MyBase.SetValue and then passes the column name to
            ' NewDirtyCol.
            MyBase.SetValue(c_Supplier_ID, Value)
            NewDirtyCol(c_Supplier_ID)
        End Set
    End Property
    Public Property f_Name() As String
        Get
            Return MyBase.GetValue(c_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Name, Value)
            NewDirtyCol(c_Name)
        End Set
    End Property
    Public Property f_BriefName() As String
        Get
            Return MyBase.GetValue(c_BriefName)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_BriefName, Value)
            NewDirtyCol(c_BriefName)
        End Set
    End Property
    Public Property f_DeputyService() As Boolean
        Get
            Return MyBase.GetValue(c_DeputyService)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_DeputyService, Value)
            NewDirtyCol(c_DeputyService)
        End Set
    End Property
    Public Property f_Hide() As Boolean
        Get
            Return MyBase.GetValue(c_Hide)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Hide, Value)
            NewDirtyCol(c_Hide)
        End Set
    End Property
    Public Property f_Si_Type() As Integer
        Get
            Return MyBase.GetValue(c_Si_Type)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Si_Type, Value)
            NewDirtyCol(c_Si_Type)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' There are four constructors, and each passes its arguments unchanged to the matching base
    ''' constructor; New(Dr) takes a DataRow, and the others take an ID, with or without an Op.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_Supplier
        ''' <summary>
        ''' The implicit values count on from 0 (e_Name is 1 through e_Si_Type at 5); a new column
        ''' has to be added here and to mCols at the same position, or GetColName returns the wrong
        ''' name.
        ''' </summary>
        e_Supplier_ID = 0
        e_Name
        e_BriefName
        e_DeputyService
        e_Hide
        e_Si_Type
    End Enum
#End Region
End Class
