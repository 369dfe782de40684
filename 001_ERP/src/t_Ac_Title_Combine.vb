Imports DataControl

''' <summary>
''' Table: Ac_Title_Combine (t_Ac_Title_Combine). A combined title of the sale office: one operation that
''' writes two sheets at once (for example 简单装配, parts out and the assembled product in), with its name and
''' the Ac_Title_ID of each sheet (Title_ID_0 for the first, Title_ID_1 for the second).
''' </summary>
Public Class t_Ac_Title_Combine
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Ac_Title_Combine
        e_ATC_ID
        e_ATC_Name
        e_Title_ID_0
        e_Title_ID_1
    End Enum
    Public Const c_ATC_ID As String = "ATC_ID"
    Public Const c_ATC_Name As String = "ATC_Name"
    Public Const c_Title_ID_0 As String = "Title_ID_0"
    Public Const c_Title_ID_1 As String = "Title_ID_1"

    Public Const cl_Field As String = "ATC_ID,ATC_Name,Title_ID_0,Title_ID_1"
    Public Const cl_Field_C As String = "ATC_ID,ATC_Name,Title_ID_0,Title_ID_1"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Ac_Title_Combine"

    Private Shared ReadOnly mIDCol As String = c_ATC_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "atc_id", "atc_name", "title_id_0", "title_id_1"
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
            Return "ATC_ID,ATC_Name,Title_ID_0,Title_ID_1"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "ATC_ID,ATC_Name,Title_ID_0,Title_ID_1"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Ac_Title_Combine.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Ac_Title_Combine"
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

    Public Function GetColName(index As en_Ac_Title_Combine) As String
        Return Cols(index)
    End Function

    Public Property f_ATC_ID() As Integer
        Get
            Return GetValue(c_ATC_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_ATC_ID, Value)
            NewDirtyCol(c_ATC_ID)
        End Set
    End Property
    Public Property f_ATC_Name() As String
        Get
            Return GetValue(c_ATC_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_ATC_Name, Value)
            NewDirtyCol(c_ATC_Name)
        End Set
    End Property
    Public Property f_Title_ID_0() As Integer
        Get
            Return GetValue(c_Title_ID_0)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Title_ID_0, Value)
            NewDirtyCol(c_Title_ID_0)
        End Set
    End Property
    Public Property f_Title_ID_1() As Integer
        Get
            Return GetValue(c_Title_ID_1)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Title_ID_1, Value)
            NewDirtyCol(c_Title_ID_1)
        End Set
    End Property

#Region "9.Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub

#End Region

    ''' <summary>
    ''' ATC_IDs of the combined titles. The numbers come from the sheet code, which fills combination
    ''' N in Fill_ASC_N (出库_返回入库 16, 简单装配 17, 销售产品出库 18, 消耗_返回入库 19, 出库_寄售发出 22,
    ''' 出库_寄售回存 23) and names 812, 819, 827 and 828. A stored combination is edited by the form of
    ''' its kind, so each *_Update member is the number of the combination that form edits.
    ''' frmSO opens the assembly and disassembly forms with Assemble and Disassemble, and the forms
    ''' handle 简单装配 and 销售产品出库: the same combinations. Combinations no literal shows get
    ''' numbers of their own.
    ''' </summary>
    Public Enum Title_Combine
        Assemble = 17
        Disassemble = 18
        Inventory_Out_WH_Deompose_Update = 2
        出库_出库 = 3
        出库_一般销售 = 4
        出库_取货 = 5
        出库_销售 = 6
        退库_一般销售 = 7
        退库_出库 = 8
        正常品转日常领用 = 9
        日常领用转正常品 = 10
        _Change_CF_Rollback = 11
        消耗_代客加工回存 = 12
        消耗_寄售回存 = 13
        出库_返回入库 = 16
        SaleOffice_Update = 16
        简单装配 = 17
        SO_ProductCombine_Update = 17
        销售产品出库 = 18
        SO_ProductDesembly_Update = 18
        消耗_返回入库 = 19
        出库_寄售发出 = 22
        出库_寄售回存 = 23
        Title_812_For_ER = 812
        Title_819_For_Move = 819
        Title_827_For_StockLose = 827
        Title_828_For_StockOver = 828
    End Enum

    ''' <summary>
    ''' Loads the combination with that number.
    ''' </summary>
    Public Sub New(ByVal ID As Title_Combine)
        MyBase.New(CLng(ID))
    End Sub

    ''' <summary>
    ''' The combination's number as the enum.
    ''' </summary>
    Public ReadOnly Property Title As Title_Combine
        Get
            Return CType(f_ATC_ID, Title_Combine)
        End Get
    End Property

    ''' <summary>
    ''' The Ac_Title_IDs of the sheets the combination writes, in sheet order (Title_ID_0, then
    ''' Title_ID_1 when it is set).
    ''' </summary>
    Public ReadOnly Property Sheet_Title_IDs As List(Of Integer)
        Get
            Dim L As New List(Of Integer)
            If f_Title_ID_0 <> 0 Then L.Add(f_Title_ID_0)
            If f_Title_ID_1 <> 0 Then L.Add(f_Title_ID_1)
            Return L
        End Get
    End Property

End Class
