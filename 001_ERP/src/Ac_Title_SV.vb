''' <summary>
''' Titles of the sale values (Sale_Value.Ac_Title_ID): the revenue titles a sale is booked under
''' (2302 is the line a shipment out of titles 657, 658 and 662 produces) and the titles of the
''' entries that are not goods (moulds, penalties, other receipts and deductions, the opening
''' balance), which frmCU_SVP shows by their enum name.
''' </summary>
Public Enum Ac_Title_SV
    主营业务收入 = 2302
    其他业务收入 = 2305
    模具费 = 2352
    质量罚金 = 2353
    其它扣款 = 2354
    其它收款 = 2355
    销售初始化 = 2399
End Enum
