''' <summary>
''' Two named options with default Integer values: Ini_SO_Warehouse_Inventory is 0,
''' Arrive_SO_Warehouse_Without_Delivery_Record is 1.
''' </summary>
Public Enum SO_Select_Program_Option
    Ini_SO_Warehouse_Inventory
    Arrive_SO_Warehouse_Without_Delivery_Record
End Enum
