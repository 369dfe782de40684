''' <summary>
''' The ways goods come in (DS_Item_Income.WSS_Case). Only the enum is used: a delivery keeps its
''' case as a number.
''' </summary>
Public Class t_DS_Item_Income_Case
    ''' <summary>
    ''' Members that name the same way (an English and a Chinese name, or an older name) share
    ''' one number.
    ''' </summary>
    Public Enum enWSS_Case
        Supplier = 1
        供应商 = 1
        Inner = 2
        自制车间 = 2
        Outer = 7
        外部物品进货到库 = 3
        供应商直接送货到车间配件站 = 4
        供应商未发货至接货处 = 5
        Invoice = 6
        Rework = 7
        RW_Rework = 7
        外部返修物品出厂维修 = 7
        ReworkedDone = 8
        发出自制配件到加工暂存 = 9
        员工工装物品 = 10
        物品内部调拨_发起车间 = 11
        物品内部调拨到货 = 12
        物流其他来料 = 13
        生产线退回 = 14
        维修配件自行采购入库 = 15
        装配线返回未用完数量 = 16
        转厂 = 17
        辅料返回数量 = 18
        采购_非订单物料_ = 19
        领料仓库发起 = 20
    End Enum
End Class
