''' <summary>Table: Bu_Part_Box_Middle (t_Bu_Part_Box_Middle)
''' Stock of one middle box in a business unit's box table; the columns after SMM_ID are those of
''' t_Bu_Part_Box_Base.
''' </summary>
Public Class t_Bu_Part_Box_Middle
    Inherits t_Bu_Part_Box_Base

    ''' <summary>
    ''' Key column of the middle box table. IDCol returns it, and Take_Out in
    ''' t_Bu_Part_Box_Definition loads a middle box by this ID before lowering its left quantity.
    ''' </summary>
    Public Const c_SMM_ID As String = "SMM_ID"

    ''' <summary>
    ''' Lower-case column names with smm_id first. Unlike the basic table there is no smli_id, so a
    ''' middle box row has no column pointing at a single lot package.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"smm_id", "smt_id", "lotid", "item_id", "iv_id", "box_name", "no", "manulot", "box_qty", "left_qty", "ist_id", "sub_ist_id", "freezed", "empty"})

#Region "固定代码"
    Public Overrides ReadOnly Property IDCol As String
        Get
            Return c_SMM_ID
        End Get
    End Property

    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property
#End Region

#Region "字段映射"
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
    ''' <summary>
    ''' Reads through the caller's Op. Take_Out uses this to check and lower a middle box's Left_Qty
    ''' in the same transaction, and skips the box when IDValue comes back 0 or less.
    ''' </summary>
    Public Sub New(mop As Op, UserDefineTableName As String, ID As Long)
        MyBase.New(mop, UserDefineTableName, ID)
    End Sub
#End Region
End Class
