''' <summary>
''' Lists four print cases, numbered 0 to 3 in declaration order.
''' </summary>
Public Enum BarcodePrintCase
    来料记录打印_DII
    来料记录打印_DII_批量
    来料包装标签打印
    来料包装标签打印_V2
End Enum
Public Enum enTouchSelectItem
    生产线退回
    ''' <summary>
    ''' Alias that shares value 0 with the preceding member.
    ''' </summary>
    ETS_WC_Return = 生产线退回
End Enum
