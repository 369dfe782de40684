''' <summary>
''' Status_ID codes of the stock tables as the stock reports name them: N_StandBy is the good stock
''' (GoodInv), KuCun the back-up stock (BakInv); every other status counts as bad (BadInv).
''' </summary>
Public Enum Status_Code
    N_StandBy = 101
    KuCun = 106
End Enum
