''' <summary>Table: Bu_Part_Box_Basic_IO (t_Bu_Part_Box_Basic_IO)
''' A stock movement of a lot package (the smallest package) in a business unit's box IO table (name per unit,
''' t_Bu_Part_Box_Definition.f_Bu_Part_Box_Basic_IO). Ac_IO is the direction (1 in, -1 out), Qty the
''' quantity; Ac_ID links the movement to its ledger entry.
''' </summary>
Public Class t_Bu_Part_Box_Basic_IO
    Inherits BaseTable

    Public Const c_IO_ID As String = "IO_ID"
    Public Const c_SMLI_ID As String = "SMLI_ID"
    Public Const c_SMM_ID As String = "SMM_ID"
    Public Const c_SMT_ID As String = "SMT_ID"
    Public Const c_LotID As String = "LotID"
    Public Const c_Ac_ID As String = "Ac_ID"
    Public Const c_Ac_IO As String = "Ac_IO"
    Public Const c_Qty As String = "Qty"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "IO_ID,SMLI_ID,SMM_ID,SMT_ID,LotID,Ac_ID,Ac_IO,Qty"
    Public Const cl_Field_C As String = "IO_ID,SMLI_ID,SMM_ID,SMT_ID,LotID,Ac_ID,Ac_IO,Qty"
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
    Dim mTable As String = "Bu_Part_Box_Basic_IO"

    Private Shared ReadOnly mIDCol As String = c_IO_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Bu_Part_Box_Basic_IO; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"io_id", "smli_id", "smm_id", "smt_id", "lotid", "ac_id", "ac_io", "qty"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Bu_Part_Box_Basic_IO.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Bu_Part_Box_Basic_IO"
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

    Public Function GetColName(index As en_Bu_Part_Box_Basic_IO)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    Public Property f_IO_ID() As Long
        Get
            Return MyBase.GetValue(c_IO_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_IO_ID, Value)
            NewDirtyCol(c_IO_ID)
        End Set
    End Property
    Public Property f_SMLI_ID() As Long
        Get
            Return MyBase.GetValue(c_SMLI_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_SMLI_ID, Value)
            NewDirtyCol(c_SMLI_ID)
        End Set
    End Property
    Public Property f_SMM_ID() As Long
        Get
            Return MyBase.GetValue(c_SMM_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_SMM_ID, Value)
            NewDirtyCol(c_SMM_ID)
        End Set
    End Property
    Public Property f_SMT_ID() As Long
        Get
            Return MyBase.GetValue(c_SMT_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_SMT_ID, Value)
            NewDirtyCol(c_SMT_ID)
        End Set
    End Property
    Public Property f_LotID() As Long
        Get
            Return MyBase.GetValue(c_LotID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_LotID, Value)
            NewDirtyCol(c_LotID)
        End Set
    End Property
    Public Property f_Ac_ID() As Long
        Get
            Return MyBase.GetValue(c_Ac_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_Ac_ID, Value)
            NewDirtyCol(c_Ac_ID)
        End Set
    End Property
    Public Property f_Ac_IO() As Integer
        Get
            Return MyBase.GetValue(c_Ac_IO)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Ac_IO, Value)
            NewDirtyCol(c_Ac_IO)
        End Set
    End Property
    Public Property f_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_Qty, Value)
            NewDirtyCol(c_Qty)
        End Set
    End Property
#End Region

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' A row of the unit's IO table named UserDefineTableName; Delete removes it from that table.
    ''' </summary>
    Public Sub New(UserDefineTableName As String, Dr As DataRow)
        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName
    End Sub
    Public Sub New(UserDefineTableName As String, ID As Long)
        MyBase.New(UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_Bu_Part_Box_Basic_IO
        e_IO_ID = 0
        e_SMLI_ID
        e_SMM_ID
        e_SMT_ID
        e_LotID
        e_Ac_ID
        e_Ac_IO
        e_Qty
    End Enum
#End Region
End Class
