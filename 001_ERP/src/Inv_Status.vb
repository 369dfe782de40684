''' <summary>
''' Status_ID codes of stock rows as the sale-office stock reports group them: OK and Not_Delivery
''' are good stock not yet sent out, Delivery good stock sent out, NGInv and NotGood the bad stock.
''' </summary>
Public Enum Inv_Status
    OK = 101
    Not_Delivery = 101
    Delivery = 106
    NGInv = 115
    NotGood = 117
End Enum
