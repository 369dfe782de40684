''' <summary>
''' Status_ID codes of the stock tables: 好 is the good stock and 备 the back-up stock of the stock
''' reports (every other status is bad), the others are the statuses goods are received under.
''' </summary>
Public Enum Status_ID
    好 = 101
    合格品入库 = 101
    产成品入库 = 101
    备 = 106
    查验入库 = 106
    不合格品入库 = 115
End Enum
