''' <summary>
''' Status of finished-goods stock, the Status_ID of the product stock tables (the same codes as
''' LotStatus). The sale-office stock reports count 101 as good stock and 102 or 107 as bad stock;
''' 108 marks stock that is used up and is left out of the stock lists.
''' </summary>
Public Enum en_Product_Status
    合格 = 101
    待处理 = 102
    已报废 = 107
    完全消耗 = 108
End Enum
