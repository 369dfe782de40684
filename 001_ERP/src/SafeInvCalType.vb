''' <summary>
''' How a safety-stock row (SafeInv.Cal_Type) sets its limits: Make holds fixed quantities
''' (Safe_Abso_Min/Max, shown as 绝对数值), Auto works them out from the coming demand times the
''' day counts Safe_Days_Min/Max (需求天数). The numbers are stored in SafeInv.Cal_Type.
''' </summary>
Public Enum SafeInvCalType
    Make = 1
    Auto = 2
End Enum
