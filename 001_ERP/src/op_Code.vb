''' <summary>
''' Operation codes of the sale jobs, the first argument of New Op(...): they name the job an operation
''' (and its log) belongs to. 706002 and 706003 are the codes the older sale code writes as numbers for the
''' same jobs (t_sale_value.op_Sale_EXW, op_Sale_AW).
''' </summary>
Public Enum op_Code
    销售价格 = 706001
    销售_发货生成 = 706002
    销售_从外部仓库 = 706003
    销售_出库转销售 = 706004
    销售_寄存仓转销售 = 706005
End Enum
