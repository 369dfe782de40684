''' <summary>
''' The steps an incoming delivery waits for (DS_Item_Income.DII_Status). Only the enum is used.
''' </summary>
Public Class t_DS_Item_Income_Status
    ''' <summary>
    ''' In processing order. Members that name the same step share one number.
    ''' </summary>
    Public Enum enDII_Status
        waitIncomeN = 1
        waitIQ = 2
        待检验 = 2
        waitReview = 3
        enReview_Need = 3
        DII_Rework = 4
        DII_ReworkDone = 5
        待入库 = 6
        部分入库 = 7
        待发运完毕 = 8
        外车间领料开始 = 9
        外车间领料完毕 = 10
    End Enum
End Class
