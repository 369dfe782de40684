''' <summary>
''' A single option, New_Arrival_For_SaleOffice, whose default underlying Integer value is 0.
''' </summary>
Public Enum en_Bu_Delivery_Option
    New_Arrival_For_SaleOffice
End Enum
