''' <summary>
''' The counterparty a title asks for on a sale-office sheet (Ac_Title.Entity): none (the entity
''' field is hidden), a customer facility picked from a list, or a delivery. Any other value (-1)
''' lets the user type the counterparty's name. The sheet forms name the same kinds differently.
''' </summary>
Public Enum EntityType
    None = 0
    no = 0
    NoOption = 0
    Customer_Facility = 1
    Customer = 1
    Customer_笨鸟中心2 = 1
    Delivery = 2
End Enum
