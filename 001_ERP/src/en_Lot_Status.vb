''' <summary>
''' Status_ID codes of the sale-office stock as frmSelectProgram sums them: good stock, the two bad
''' statuses, and the goods in transit that are left out of the stock. The bad ones are those the
''' sale reports count as 不合格 stock (NGQty: Status_ID 107 Or 102): lots held as 暂停待处理 and
''' 零公里退货, the returns found bad at first fitting.
''' </summary>
Public Enum en_Lot_Status
    Good_Status = 101
    NG_Status = 102
    Ini_NG_ID = 107
    In_Transit = 125
End Enum
