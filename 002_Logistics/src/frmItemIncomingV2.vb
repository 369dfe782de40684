Imports ERP

''' <summary>
''' Registers a supplier's delivery that came without labels (way of coming in: supplier), in the
''' role given, so that the receiving point can label it; Get_DII gives the saved record.
''' </summary>
Public Class frmItemIncomingV2
    Inherits frmItemIncoming

    Public Sub New(ByVal xRole As t_DS_Item_Income.Logis_Role)
        MyBase.New(xRole, t_DS_Item_Income_Case.enWSS_Case.供应商)
    End Sub

    ''' <summary>The record registered; Nothing until OK has saved it.</summary>
    Public Function Get_DII() As t_DS_Item_Income
        If DII Is Nothing OrElse DII.IDValue <= 0 Then Return Nothing
        Return DII
    End Function

End Class
