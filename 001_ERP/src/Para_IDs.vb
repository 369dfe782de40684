''' <summary>
''' Ac_Title_IDs of the parts and finished goods books that the slow-moving stock report (Ac_Book.18)
''' lists in its "Ac_Title_ID In (...)" filters: the first group are the titles that take material
''' out of stock (the report's comment names them 1, 4, 13, 2, 8 and 11 among others), the second
''' the titles that bring it in. Titles no literal shows get numbers of their own.
''' </summary>
Public Enum Para_IDs
    材料领用 = 1
    材料其他出库 = 2
    材料换货出库 = 4
    一般材收 = 8
    进料退回 = 11
    制令生产领料 = 13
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
    成品其它出库_记帐 = 25
    成品换货出库 = 26
    采购收货 = 31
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
