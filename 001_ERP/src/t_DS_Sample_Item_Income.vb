''' <summary>
''' Inspection of a sample of an incoming delivery. Only its enum is used: how rejected goods are
''' handled, as stored in DS_Item_Income.Tech_NGReview_NG_Handle_Way (the numbers that
''' t_DS_Item_Income.Get_NG_Handle_Way gives).
''' </summary>
Public Class t_DS_Sample_Item_Income
    Public Enum NG_Handle
        NG_Accept = 1
        Rework = 2
        [Return] = 3
        Scrap = 4
    End Enum
End Class
