''' <summary>
''' The rest of frmAdjustBoxBasic: opening it for a business unit (Bu).
''' </summary>
Partial Public Class frmAdjustBoxBasic
    ''' <summary>The window for package Li in the stock of unit B.</summary>
    Public Sub New(ByVal B As Bu, ByVal Li As t_Supplier_Manu_Lot_Item)
        Me.New(B.Part_Box_Definition, Li)
    End Sub
End Class
