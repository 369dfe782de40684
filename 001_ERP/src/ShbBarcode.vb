''' <summary>
''' The older name of RaldatecBarcode, which the screens of the first label generation still use:
''' each member is the RaldatecBarcode member of the same name (one decoder under two names).
''' </summary>
Public NotInheritable Class ShbBarcode
    Private Sub New()
    End Sub

    Public Shared Function DeCode_Supplier_Manu_Lot_Package(Text As String) As t_Supplier_Manu_Lot_Item
        Return RaldatecBarcode.DeCode_Supplier_Manu_Lot_Package(Text)
    End Function
    Public Shared Function DeCode_Supplier_Manu_Middle_Box(Text As String) As t_Supplier_Manu_Middle_Box
        Return RaldatecBarcode.DeCode_Supplier_Manu_Middle_Box(Text)
    End Function
    Public Shared Function DeCode_Supplier_Manu_Top_Box(Text As String) As t_Supplier_Manu_Top_Box
        Return RaldatecBarcode.DeCode_Supplier_Manu_Top_Box(Text)
    End Function
    Public Shared Function Decode_Old_Inv_VC(Text As String) As t_Account_Storage_Part2_Inv
        Return RaldatecBarcode.Decode_Old_Inv_VC(Text)
    End Function
    Public Shared Function Decode_Item_Storage(Text As String) As t_Item_Storage
        Return RaldatecBarcode.Decode_Item_Storage(Text)
    End Function
    Public Shared Function Decode_Item_Storage_Sub(Text As String) As t_Item_Storage_Sub
        Return RaldatecBarcode.Decode_Item_Storage_Sub(Text)
    End Function
End Class
