''' <summary>Table: Supplier_Manu_Top_Box (t_Supplier_Manu_Top_Box)
''' A top box (pallet) of a supplier delivery, holding middle boxes or lot packages; the columns are
''' those of t_Supplier_Manu_Box_Base, SMLI_ID and SMM_ID stay 0 here.
''' </summary>
Public Class t_Supplier_Manu_Top_Box
    Inherits t_Supplier_Manu_Box_Base

#Region "固定代码"
    Public Overrides ReadOnly Property Table As String
        Get
            Return "Supplier_Manu_Top_Box"
        End Get
    End Property

    Public Overrides ReadOnly Property IDCol As String
        Get
            Return c_SMT_ID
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
    ''' The incoming-goods line (DS_Item_Income_Item) this top box was registered under;
    ''' Nothing when it has none.
    ''' </summary>
    Public Function Get_DIII() As t_DS_Item_Income_Item
        Return t_DS_Item_Income_Item.Get_DIII(0, 0, f_SMT_ID)
    End Function
#End Region
End Class
