''' <summary>Table: Supplier_Manu_Lot_Item (t_Supplier_Manu_Lot_Item)
''' One lot package of a supplier delivery (the smallest labelled package). SMM_ID and SMT_ID
''' name the middle and top box it was packed in (0 when loose); the columns are those of t_Supplier_Manu_Box_Base.
''' </summary>
Public Class t_Supplier_Manu_Lot_Item
    Inherits t_Supplier_Manu_Box_Base

#Region "固定代码"
    Public Overrides ReadOnly Property Table As String
        Get
            Return "Supplier_Manu_Lot_Item"
        End Get
    End Property

    Public Overrides ReadOnly Property IDCol As String
        Get
            Return c_SMLI_ID
        End Get
    End Property
#End Region

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "Functions"
    Protected Overrides Function Get_Bu_Box_Inv(Def As t_Bu_Part_Box_Definition) As t_Bu_Part_Box_Base
        Return Def.Get_Box_Inv_Info(Me)
    End Function

    ''' <summary>
    ''' The incoming-goods line (DS_Item_Income_Item) this box was registered under, with its
    ''' related records reachable through its obj* properties; Nothing when it has none.
    ''' </summary>
    Public Function Get_DIII_And_Everything() As t_DS_Item_Income_Item
        Return t_DS_Item_Income_Item.Get_DIII(f_SMLI_ID, f_SMM_ID, f_SMT_ID)
    End Function
#End Region
End Class
