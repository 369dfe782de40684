''' <summary>
''' The older name of the SafeInv.Cal_Type codes used by the stock lists: 当前时间 is the row with
''' fixed present-day limits (Safe_Abso_Min/Max), the same code as SafeInvCalType.Make; the stock
''' lists that spell the number write Cal_Type=1 for it.
''' </summary>
Public Enum SafeInv_Cal_Type
    当前时间 = 1
End Enum
