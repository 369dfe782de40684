''' <summary>
''' The kinds of monthly report frmMR_Editor edits: the warehouse financial report (WMR), the
''' warehouse quantity reports of parts and of finished goods (WMRi) for one month or for one
''' item/product across months, and the supplier reports (SMR, and SMR_CC for one cost centre)
''' of one supplier across months. The first five carry the numbers of DataControl.en_Ob, the
''' object code the edit log (t_EditMsg.ObID) files each report under.
''' </summary>
Public Enum MR_Type
    仓库库存月报_零件_仅数量 = 1
    仓库库存月报_成品_仅数量 = 2
    仓库财务月报 = 3
    供应商月报_限定供应商 = 4
    供应商月报_主体_限定供应商 = 5
    仓库库存月报_零件_仅数量_限定物料 = 6
    仓库库存月报_成品_仅数量_限定成品 = 7
End Enum
