''' <summary>
''' Grade given to an incoming delivery by incoming inspection (stored in DS_Item_Income.DIS_ID).
''' </summary>
Public Enum enuDegree
    Standard = 1
    Unacceptable_NG_Outside_Order = 2
End Enum
