''' <summary>
''' Lists.Plan_Type_ID: the kind of production plan list. A new-product launch list belongs to the
''' Bu that launches it (Lists.Bu_ID); a customer product moved to series production is planned for
''' the Bu in Lists.SubID.
''' </summary>
Public Enum en_Plan_Type
    新产导入 = 1
    客户产品转批量 = 2
End Enum
