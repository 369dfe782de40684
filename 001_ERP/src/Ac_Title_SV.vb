''' <summary>
''' Titles of the sale values (Sale_Value.Ac_Title_ID): the revenue titles a sale is booked under
''' (2302 is the line a shipment out of titles 657, 658 and 662 produces) and the titles of the
''' entries that are not goods, with the numbers frmSO's settlement buttons enter them under
''' (2300 opening balance, 2305 moulds, 2349 other receipts, 2351 penalties, 2399 deductions),
''' which frmCU_SVP shows by their enum name. Moulds are the other business income.
''' </summary>
Public Enum Ac_Title_SV
    主营业务收入 = 2302
    其他业务收入 = 2305
    模具费 = 2305
    质量罚金 = 2351
    其它扣款 = 2399
    其它收款 = 2349
    销售初始化 = 2300
End Enum
