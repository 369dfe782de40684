''' <summary>Table: P_WC (t_P_WC)
''' A work centre (production line or workshop station) of a business unit.
''' </summary>
Public Class t_P_WC
    Inherits BaseTable

    ''' <summary>
    ''' Every constant here has a typed property below, including the id column c_WC_ID.
    ''' </summary>
    Public Const c_WC_ID As String = "WC_ID"
    Public Const c_WC_Name As String = "WC_Name"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Company_ID As String = "Company_ID"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "WC_ID,WC_Name,Bu_ID,Company_ID"
    ''' <summary>
    ''' Returned by s_F_C, while cl_Field is returned by s_F; both must list the columns in the
    ''' order of mCols and en_P_WC.
    ''' </summary>
    Public Const cl_Field_C As String = "WC_ID,WC_Name,Bu_ID,Company_ID"
    ''' <summary>
    ''' All of these are empty, so the s_FSum and s_FDot properties of this table give the base
    ''' class empty strings.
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
    ''' Unset until a caller assigns Default_ConnectionString or Default_DataBase.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "P_WC"

    ''' <summary>
    ''' Holds the original case "WC_ID", whereas mCols holds "wc_id", so code that compares IDCol
    ''' with Cols must ignore case.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_WC_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_P_WC; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"wc_id", "wc_name", "bu_id", "company_id"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to P_WC.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' Visual Basic treats a Nothing string as equal to "", so a name the initialiser has
            ' not set yet also lands here.
            If mTable = "" Then
                mTable = "P_WC"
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
            ' The shared list itself is returned, so a caller that edits it changes the columns of
            ' every t_P_WC.
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' With no As clause the result is typed Object, so callers must convert it to String;
    ''' GetColName(en_P_WC.e_Bu_ID) converts the enum to index 2 and gives "bu_id".
    ''' </summary>
    Public Function GetColName(index As en_P_WC)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' The id column has a setter too, and setting it marks WC_ID dirty like any other column.
    ''' </summary>
    Public Property f_WC_ID() As Integer
        Get
            Return MyBase.GetValue(c_WC_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_WC_ID, Value)
            NewDirtyCol(c_WC_ID)
        End Set
    End Property
    Public Property f_WC_Name() As String
        Get
            Return MyBase.GetValue(c_WC_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_WC_Name, Value)
            NewDirtyCol(c_WC_Name)
        End Set
    End Property
    ''' <summary>
    ''' Bu_ID and Company_ID are Integer ids, stored and marked dirty the same way as WC_Name.
    ''' </summary>
    Public Property f_Bu_ID() As Integer
        Get
            Return MyBase.GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    Public Property f_Company_ID() As Integer
        Get
            Return MyBase.GetValue(c_Company_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Company_ID, Value)
            NewDirtyCol(c_Company_ID)
        End Set
    End Property
#End Region

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' New(ID) and New(mop, ID) pass their arguments straight to the base constructor, which
    ''' decides how the record is filled; New(Dr) takes a row that has already been read.
    ''' </summary>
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
    Public Enum en_P_WC
        ''' <summary>
        ''' Only the first member is numbered, and the others follow as 1, 2 and 3, so inserting a
        ''' member shifts every later value; mCols and cl_Field must change in step.
        ''' </summary>
        e_WC_ID = 0
        e_WC_Name
        e_Bu_ID
        e_Company_ID
    End Enum
#End Region
End Class
