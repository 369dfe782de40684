''' <summary>Table: Bu_Part_Box_Top (t_Bu_Part_Box_Top)
''' Stock of one top box (pallet) in a business unit's box table; its columns are those of
''' t_Bu_Part_Box_Base, SMT_ID first.
''' </summary>
Public Class t_Bu_Part_Box_Top
    Inherits t_Bu_Part_Box_Base

    Private Shared ReadOnly mCols As New List(Of String)(New String() {"smt_id", "lotid", "item_id", "iv_id", "box_name", "no", "manulot", "box_qty", "left_qty", "ist_id", "sub_ist_id", "freezed", "empty"})

#Region "固定代码"
    Public Overrides ReadOnly Property IDCol As String
        Get
            Return c_SMT_ID
        End Get
    End Property

    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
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
End Class
