''' <summary>Table: WC_List (t_WC_List)
''' A named list of work centres of a business unit, for one kind of book (Ac_Type), offered on
''' the touch screens.
''' </summary>
Public Class t_WC_List
    Inherits BaseTable

    ''' <summary>
    ''' Column names under which the f_ properties below read and write their values.
    ''' </summary>
    Public Const c_LID As String = "LID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Ac_Type As String = "Ac_Type"
    Public Const c_ListName As String = "ListName"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "LID,Bu_ID,Ac_Type,ListName"
    ''' <summary>
    ''' Identical to cl_Field; s_F returns cl_Field and s_F_C returns this one.
    ''' </summary>
    Public Const cl_Field_C As String = "LID,Bu_ID,Ac_Type,ListName"
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    ''' <summary>
    ''' Backing fields set only through the Default_ConnectionString and Default_DataBase overrides.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "WC_List"

    ''' <summary>
    ''' LID is the key column reported by IDCol, and t_WC_List_Item rows carry a column of the same
    ''' name to point at their list.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_LID
    ''' <summary>
    ''' Lower-case column names in the order of en_WC_List; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"lid", "bu_id", "ac_type", "listname"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to WC_List.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' Once filled here, mTable keeps the name, so this check only matters on calls made
            ' while the field is still empty.
            If mTable = "" Then
                mTable = "WC_List"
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
    ''' Uses the enum value as a list index: e_ListName is 3, which gives "listname", in lower case
    ''' unlike c_ListName.
    ''' </summary>
    Public Function GetColName(index As en_WC_List)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' Each setter stores through SetValue and then records the column with NewDirtyCol; each
    ''' getter converts the stored value to the property type.
    ''' </summary>
    Public Property f_LID() As Integer
        Get
            Return MyBase.GetValue(c_LID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_LID, Value)
            NewDirtyCol(c_LID)
        End Set
    End Property
    Public Property f_Bu_ID() As Integer
        Get
            Return MyBase.GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    ''' <summary>
    ''' Kept as a plain Integer; nothing in this class maps it to an enum.
    ''' </summary>
    Public Property f_Ac_Type() As Integer
        Get
            Return MyBase.GetValue(c_Ac_Type)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Ac_Type, Value)
            NewDirtyCol(c_Ac_Type)
        End Set
    End Property
    Public Property f_ListName() As String
        Get
            Return MyBase.GetValue(c_ListName)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_ListName, Value)
            NewDirtyCol(c_ListName)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' The constructors only forward to BaseTable; unlike t_Supplier_Manu_Lot, this class has no
    ''' constructor that takes an Op.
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
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_WC_List
        ''' <summary>
        ''' e_LID = 0 keeps members 0 to 3 in step with mCols and cl_Field, so a new column must go
        ''' in the same place in all three.
        ''' </summary>
        e_LID = 0
        e_Bu_ID
        e_Ac_Type
        e_ListName
    End Enum
#End Region
End Class
