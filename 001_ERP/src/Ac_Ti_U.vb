''' <summary>
''' Sale value titles of the reports by customer facility: SetOut_PR_Minus is the negative line
''' (Ac_IO -1, title 2350) that a stock write-off out of titles 606 and 820 produces.
''' </summary>
Public Enum Ac_Ti_U
    SetOut_PR_Minus = 2350
End Enum
