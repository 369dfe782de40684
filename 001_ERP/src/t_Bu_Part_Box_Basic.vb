''' <summary>Table: Bu_Part_Box_Basic (t_Bu_Part_Box_Basic)
''' Stock of one lot package (the smallest package) in a business unit's box table; the columns after
''' SMLI_ID and SMM_ID are those of t_Bu_Part_Box_Base.
''' </summary>
Public Class t_Bu_Part_Box_Basic
    Inherits t_Bu_Part_Box_Base

    Public Const c_SMLI_ID As String = "SMLI_ID"
    Public Const c_SMM_ID As String = "SMM_ID"

    Private Shared ReadOnly mCols As New List(Of String)(New String() {"smli_id", "smt_id", "smm_id", "lotid", "item_id", "iv_id", "box_name", "no", "manulot", "box_qty", "left_qty", "ist_id", "sub_ist_id", "freezed", "empty"})

#Region "固定代码"
    Public Overrides ReadOnly Property IDCol As String
        Get
            Return c_SMLI_ID
        End Get
    End Property

    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property
#End Region

#Region "字段映射"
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
#End Region

#Region "构造函数"
    Public Sub New(UserDefineTableName As String, Dr As DataRow)
        MyBase.New(UserDefineTableName, Dr)
    End Sub
    Public Sub New(UserDefineTableName As String, ID As Long)
        MyBase.New(UserDefineTableName, ID)
    End Sub
    Public Sub New(mop As Op, UserDefineTableName As String, ID As Long)
        MyBase.New(mop, UserDefineTableName, ID)
    End Sub
#End Region

#Region "Functions"
    ''' <summary>A spare reference the caller may hang on the record (a grid row, a label).</summary>
    Public Property Tag As Object

    ''' <summary>
    ''' The package rows of dtOther (rows of the same box table, e.g. another lot's packages)
    ''' other than this one, as records of this table.
    ''' </summary>
    Public Function Get_Inv_From_Other(dtOther As DataTable) As List(Of t_Bu_Part_Box_Basic)
        Dim RTV As New List(Of t_Bu_Part_Box_Basic)
        If dtOther Is Nothing Then Return RTV
        For Each dr As DataRow In dtOther.Rows
            Dim B As New t_Bu_Part_Box_Basic(Table, dr)
            If B.f_SMLI_ID <> f_SMLI_ID Then RTV.Add(B)
        Next
        Return RTV
    End Function
#End Region
End Class
