''' <summary>
''' Base of the box stock tables of a business unit (t_Bu_Part_Box_Basic, _Middle, _Top): the stock of one
''' box. The table name is per unit (t_Bu_Part_Box_Definition.f_Bu_Part_Box_Basic ...), so the record keeps
''' the name it was read from. Box_Qty is the quantity the box came with, Left_Qty what is left; Empty marks
''' a used-up box. Each table adds the ID columns of its level in front of the columns here (Cols, IDCol).
''' </summary>
Public MustInherit Class t_Bu_Part_Box_Base
    Inherits BaseTable

    Public Const c_SMT_ID As String = "SMT_ID"
    Public Const c_LotID As String = "LotID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_Box_Name As String = "Box_Name"
    Public Const c_No As String = "No"
    Public Const c_ManuLot As String = "ManuLot"
    Public Const c_Box_Qty As String = "Box_Qty"
    Public Const c_Left_Qty As String = "Left_Qty"
    Public Const c_Ist_ID As String = "Ist_ID"
    Public Const c_Sub_Ist_ID As String = "Sub_Ist_ID"
    Public Const c_Freezed As String = "Freezed"
    Public Const c_Empty As String = "Empty"

    Dim mTable As String

#Region "固定代码"
    Public Overrides ReadOnly Property Table As String
        Get
            Return mTable
        End Get
    End Property
#End Region

#Region "字段映射"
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
    Public Property f_Item_ID() As Integer
        Get
            Return MyBase.GetValue(c_Item_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Item_ID, Value)
            NewDirtyCol(c_Item_ID)
        End Set
    End Property
    Public Property f_IV_ID() As Integer
        Get
            Return MyBase.GetValue(c_IV_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_IV_ID, Value)
            NewDirtyCol(c_IV_ID)
        End Set
    End Property
    Public Property f_Box_Name() As String
        Get
            Return MyBase.GetValue(c_Box_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Box_Name, Value)
            NewDirtyCol(c_Box_Name)
        End Set
    End Property
    Public Property f_No() As Integer
        Get
            Return MyBase.GetValue(c_No)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_No, Value)
            NewDirtyCol(c_No)
        End Set
    End Property
    Public Property f_ManuLot() As String
        Get
            Return MyBase.GetValue(c_ManuLot)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_ManuLot, Value)
            NewDirtyCol(c_ManuLot)
        End Set
    End Property
    Public Property f_Box_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_Box_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_Box_Qty, Value)
            NewDirtyCol(c_Box_Qty)
        End Set
    End Property
    Public Property f_Left_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_Left_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_Left_Qty, Value)
            NewDirtyCol(c_Left_Qty)
        End Set
    End Property
    Public Property f_Ist_ID() As Integer
        Get
            Return MyBase.GetValue(c_Ist_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Ist_ID, Value)
            NewDirtyCol(c_Ist_ID)
        End Set
    End Property
    Public Property f_Sub_Ist_ID() As Integer
        Get
            Return MyBase.GetValue(c_Sub_Ist_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Sub_Ist_ID, Value)
            NewDirtyCol(c_Sub_Ist_ID)
        End Set
    End Property
    Public Property f_Freezed() As Boolean
        Get
            Return MyBase.GetValue(c_Freezed)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Freezed, Value)
            NewDirtyCol(c_Freezed)
        End Set
    End Property
    Public Property f_Empty() As Boolean
        Get
            Return MyBase.GetValue(c_Empty)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Empty, Value)
            NewDirtyCol(c_Empty)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' A row of the unit's box table named UserDefineTableName; later writes go to that table.
    ''' </summary>
    Protected Sub New(UserDefineTableName As String, Dr As DataRow)
        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName
    End Sub
    ''' <summary>
    ''' Loads the box by its ID from the unit's box table (empty when the box is not in it).
    ''' </summary>
    Protected Sub New(UserDefineTableName As String, ID As Long)
        MyBase.New(UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub
    Protected Sub New(mop As Op, UserDefineTableName As String, ID As Long)
        MyBase.New(mop, UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub
#End Region

#Region "Functions"
    ''' <summary>Storage area and unit of the box, as "area.unit" (empty when not stored).</summary>
    Public Function Get_Storage_Area() As String
        If f_Ist_ID <= 0 Then Return ""
        Dim S As New t_Item_Storage(f_Ist_ID)
        If f_Sub_Ist_ID > 0 Then
            Dim SS As New t_Item_Storage_Sub(f_Sub_Ist_ID)
            Return S.Get_Full_Name & "." & SS.f_Ist_Name
        End If
        Return S.Get_Full_Name
    End Function
#End Region
End Class
