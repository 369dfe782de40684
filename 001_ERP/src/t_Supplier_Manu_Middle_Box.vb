''' <summary>Table: Supplier_Manu_Middle_Box (t_Supplier_Manu_Middle_Box)
''' A middle box of a supplier delivery, holding lot packages; SMT_ID names the top box it was
''' packed in (0 when loose). The columns are those of t_Supplier_Manu_Box_Base, SMLI_ID stays 0 here.
''' </summary>
Public Class t_Supplier_Manu_Middle_Box
    Inherits t_Supplier_Manu_Box_Base

#Region "固定代码"
    Public Overrides ReadOnly Property Table As String
        Get
            Return "Supplier_Manu_Middle_Box"
        End Get
    End Property

    Public Overrides ReadOnly Property IDCol As String
        Get
            Return c_SMM_ID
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
        Return t_DS_Item_Income_Item.Get_DIII(0, f_SMM_ID, f_SMT_ID)
    End Function
#End Region
End Class
