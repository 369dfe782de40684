''' <summary>
''' Parts-ledger titles (Ac_Title_ID of a parts book and of PartScanOut rows) named by the
''' logistics screens. 生产线返回 is the goods a production line sends back to the parts warehouse,
''' the title the parts books list among their inputs as 供应仓库退回 (4).
''' </summary>
Public Enum enTitle
    生产线返回 = 4
End Enum
