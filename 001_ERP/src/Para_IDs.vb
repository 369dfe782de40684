''' <summary>
''' Ac_Title_IDs of the parts and finished goods books that the slow-moving stock report (Ac_Book.Get_Inv_Of_LongTimeNoUse_ByEndDate)
''' lists in its "Ac_Title_ID In (...)" filters: the first group are the titles that take material
''' out of stock, the second the titles that bring it in. Title 1 is the parts book's purchase receipt
''' (采购零部件入库), which Ac_Book.Get_Inv_Of_LongTimeNoUse counts among the receipts (1, 2, 4, 5, 8, 11, 13, 25, 27, 28) and a put-away
''' books its entry under, so 采购收货 is 1. Titles no literal shows get numbers of their own.
''' </summary>
Public Enum Para_IDs
    材料领用 = 3
    材料其他出库 = 6
    材料换货出库 = 7
    一般材收 = 9
    进料退回 = 10
    制令生产领料 = 12
    材料其他出库_记帐 = 14
    材料其它出库_直接送货 = 15
    材料换货出库_直接送货 = 16
    加工运输返回 = 17
    补偿贸易收回 = 18
    补偿贸易收回_记帐 = 19
    材料生产领用计件 = 20
    材料生产领用计件__记帐 = 21
    成品出库_销售 = 22
    成品出库_特殊 = 23
    成品出库_补偿贸易 = 24
    成品其它出库_记帐 = 29
    成品换货出库 = 26
    采购收货 = 1
    挂帐采购 = 32
    加工件入库 = 33
    进料非加工物料入库 = 34
    材料非定置仓返回 = 35
    材料产品车间作业完成入库 = 36
    汇入仓库入库 = 37
    其他入库至非定制仓 = 38
    其他入库 = 39
    加工件车间作业入库 = 40
    盘盈 = 41
    制令完工收货 = 42
    制令超量完工收货 = 43
    委外完工收货 = 44
    成品其它入库_记帐 = 45
    成品出货返回 = 46
    补偿贸易退回 = 47
    材料试验领用 = 48
End Enum
