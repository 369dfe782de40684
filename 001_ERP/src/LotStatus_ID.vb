''' <summary>
''' Lot statuses of the parts and finished goods books, by the same LotStatus_ID codes as LotStatus:
''' the stock report sums 在库良品 as good stock, 零公里或退货合格品 as back-up stock, and names the
''' columns of 待处理, 零公里退货等待确认处理 and 三包退货等待确认处理 InvQty102, InvQty107 and InvQty108.
''' </summary>
Public Enum LotStatus_ID
    在库良品 = 101
    待处理 = 102
    零公里或退货合格品 = 106
    零公里退货等待确认处理 = 107
    三包退货等待确认处理 = 108
End Enum
