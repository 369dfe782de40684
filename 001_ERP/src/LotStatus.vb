''' <summary>
''' Status of a lot: the LotStatus_ID of table LotStatus, stored in Lot.LotStatus_ID and in the
''' Status_ID column of the ledger and stock tables. 101 is the normal, good status
''' ("Isnull(Status_ID,101) = " &amp; LotStatus.正常), and the form that shows a status pairs the text
''' 正常使用 with _101正常使用. 102 and 106 are the statuses the sale office counts as stock beside it
''' (an external warehouse book shows Status_ID 101 or 106 as good), 107 and 108 are the two kinds of
''' returns the member names carry. The fast take-out reads the stock of 802 and 811 under 101 and
''' 106 (frmSO.Sub_FastOut_Ex), so the members its other two forms name for them (良品在库/不良在库,
''' OutSource_In/Machining_In) are those; 106 is the spare stock too (成品备货), which 备品出库 811 takes
''' and the 库存 tab lists as 备品库存. Statuses no literal shows get numbers of their own from 109 up.
''' </summary>
Public Enum LotStatus
    正常使用 = 101
    _101正常使用 = 101
    正常 = 101
    合格 = 101
    良品 = 101
    库存良品 = 101
    良品在库 = 101
    Good = 101
    暂停待处理 = 102
    客户库存 = 106
    零公里退货 = 107
    _107零公里退货 = 107
    三包退货 = 108
    _108三包退货 = 108
    新进暂收 = 109
    良品入库放行 = 110
    暂停使用 = 111
    待返修 = 112
    待报废 = 113
    待退货 = 114
    不良在库 = 106
    整车正品 = 116
    整车残次 = 117
    NG沙拉 = 118
    备品备件 = 119
    成品备货 = 106
    含税抄本 = 121
    在外仓库存 = 122
    Machining_In = 106
    OutSource_In = 101
End Enum
