''' <summary>
''' Packing level of a supplier box: Top (pallet, Supplier_Manu_Top_Box), Middle
''' (Supplier_Manu_Middle_Box) and Basic (lot package, Supplier_Manu_Lot_Item).
''' </summary>
Public Enum Box_Level
    Basic = 1
    Middle = 2
    Top = 3
End Enum
