''' <summary>Table: MPI_WC_Option (t_MPI_WC_Option)
''' A business unit's options for production plans: Select_PS_Name, which product name the plan
''' tiles show (t_MPI_WC_Option.enSelect_PS_Name).
''' </summary>
Public Class t_MPI_WC_Option
    Inherits BaseTable

    ''' <summary>
    ''' Bu_ID is also the ID column (mIDCol), so a business unit has at most one option row, loaded
    ''' by passing the unit's number as the record ID.
    ''' </summary>
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Select_PS_Name As String = "Select_PS_Name"

    ''' <summary>
    ''' s_F and s_F_C both return this list of the two columns, in the same order as mCols.
    ''' </summary>
    Public Const cl_Field As String = "Bu_ID,Select_PS_Name"
    Public Const cl_Field_C As String = "Bu_ID,Select_PS_Name"
    ''' <summary>
    ''' The sum and decimal-place lists are empty: no column of this table is totalled or rounded to
    ''' 2, 4 or 10 places.
    ''' </summary>
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "MPI_WC_Option"

    ''' <summary>
    ''' Because the key is Bu_ID, New t_MPI_WC_Option(CLng(Bu_ID)) reads the unit's own options row.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Bu_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_MPI_WC_Option; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"bu_id", "select_ps_name"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to MPI_WC_Option.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "MPI_WC_Option"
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
    ''' The enum value is used directly as a list index, so e_Select_PS_Name (1) gives
    ''' "select_ps_name". The function declares no return type and so returns Object.
    ''' </summary>
    Public Function GetColName(index As en_MPI_WC_Option)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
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
    ''' Holds the Integer value of enSelect_PS_Name; Get_Bu_Select_PS_Name treats 0 or less as no
    ''' choice made.
    ''' </summary>
    Public Property f_Select_PS_Name() As Integer
        Get
            Return MyBase.GetValue(c_Select_PS_Name)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Select_PS_Name, Value)
            NewDirtyCol(c_Select_PS_Name)
        End Set
    End Property
#End Region

#Region "构造函数"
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

#Region "Shared"
    ''' <summary>The unit's choice of product name; Ver_Drawing_No when the unit has none.</summary>
    Public Shared Function Get_Bu_Select_PS_Name(Bu_ID As Integer) As enSelect_PS_Name
        ' Loads by key; the fallback below also covers a unit whose row yields 0 here.
        Dim O As New t_MPI_WC_Option(CLng(Bu_ID))
        ' Example: a stored 0 returns Ver_Drawing_No (2), while a stored 3 skips this line and
        ' returns Version_PartNo.
        If O.f_Select_PS_Name <= 0 Then Return enSelect_PS_Name.Ver_Drawing_No
        ' Positive values are converted to the enum with CType as stored, without a range check.
        Return CType(O.f_Select_PS_Name, enSelect_PS_Name)
    End Function
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_MPI_WC_Option
        ''' <summary>
        ''' Starts at 0 so each member matches its position in mCols: e_Bu_ID is "bu_id" and
        ''' e_Select_PS_Name is "select_ps_name".
        ''' </summary>
        e_Bu_ID = 0
        e_Select_PS_Name
    End Enum
#End Region

    ''' <summary>The product name on a plan: abbreviation, drawing number or customer part number, each with the version.</summary>
    Public Enum enSelect_PS_Name
        ''' <summary>
        ''' The numbering starts at 1, leaving 0 free to mean that the unit has made no choice.
        ''' </summary>
        Abb_customer_part_no = 1
        ''' <summary>
        ''' Get_Bu_Select_PS_Name also returns this value for a unit with no choice stored.
        ''' </summary>
        Ver_Drawing_No = 2
        ''' <summary>
        ''' The highest defined value; the stored Integer is read as this member when it equals 3.
        ''' </summary>
        Version_PartNo = 3
    End Enum
End Class
