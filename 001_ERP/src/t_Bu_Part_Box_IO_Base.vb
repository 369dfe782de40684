''' <summary>
''' Base of the box IO tables of a business unit (t_Bu_Part_Box_Basic_IO, _Middle_IO, _Top_IO): one stock
''' movement of a box. The three tables share this layout; their names are per unit
''' (t_Bu_Part_Box_Definition.f_Bu_Part_Box_Basic_IO ...), so the record keeps the name it was read from.
''' Ac_IO is the direction (1 in, -1 out), Qty the quantity; Ac_ID links the movement to its ledger entry.
''' </summary>
Public MustInherit Class t_Bu_Part_Box_IO_Base
    Inherits BaseTable

    Public Const c_IO_ID As String = "IO_ID"
    Public Const c_Ac_IO As String = "Ac_IO"
    Public Const c_Qty As String = "Qty"

    Dim mTable As String

    Private Shared ReadOnly mCols As New List(Of String)(New String() {"io_id", "smli_id", "smm_id", "smt_id", "lotid", "ac_id", "ac_io", "qty"})

#Region "固定代码"
    Public Overrides ReadOnly Property Table As String
        Get
            Return mTable
        End Get
    End Property

    Public Overrides ReadOnly Property IDCol As String
        Get
            Return c_IO_ID
        End Get
    End Property

    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property
#End Region

#Region "字段映射"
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
    ''' <summary>
    ''' A row of the unit's IO table named UserDefineTableName; Delete removes it from that table.
    ''' </summary>
    Protected Sub New(UserDefineTableName As String, Dr As DataRow)
        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName
    End Sub
#End Region
End Class
