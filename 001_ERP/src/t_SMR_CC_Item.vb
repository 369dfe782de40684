''' <summary>
''' Table: SMR_CC_Item (t_SMR_CC_Item). One supplier's line of a supplier monthly report (SMR_CC); the columns are those of
''' t_SMR_Item_Base.
''' </summary>
Public Class t_SMR_CC_Item
    Inherits t_SMR_Item_Base

    ''' <summary>
    ''' Named by the figure each column holds (e_截止上月应付款 is LNotP_I, e_本月采购数量 is MPQ, ...);
    ''' each value is an index into Cols, so the order must stay that of the columns.
    ''' </summary>
    Public Enum en_SMR_CC_Item
        e_MRI_ID
        e_MR_ID
        e_Supplier_ID
        e_截止上月已开票未付款
        e_截止上月已到货未开票
        e_截止上月应付款
        e_本月采购数量
        e_本月采购金额
        e_本月应付款
        e_本月登记发票
        e_本月付款
        e_截止本月已开票未付款
        e_截止本月已到货未开票
        e_截止本月应付款
        e_本年采购金额
        e_本年登记发票
        e_本年付款
        e_Remark
    End Enum

    Public Overrides ReadOnly Property Table As String
        Get
            Return "SMR_CC_Item"
        End Get
    End Property

    Public Function GetColName(index As en_SMR_CC_Item) As String
        Return Cols(index)
    End Function

#Region "9.Constructors"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region
End Class
