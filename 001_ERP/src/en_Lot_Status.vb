''' <summary>
''' Status_ID codes of the sale-office stock as frmSelectProgram sums them: good stock, the two bad
''' statuses, and the goods in transit that are left out of the stock.
''' </summary>
Public Enum en_Lot_Status
    Good_Status = 101
    NG_Status = 115
    Ini_NG_ID = 117
    In_Transit = 125
End Enum
