''' <summary>
''' What ucDeliveryContent shows once Load_Delivery runs: every sheet of the delivery
''' (ShowDeliveryAllContent, and 单据 as the sale office names it), only the sheets still on the
''' way, or those to choose from for a factory or an outside warehouse's facility; None (the
''' designer's value) shows nothing.
''' </summary>
Public Enum ucDeliveryContent_Usage
    ShowDeliveryAllContent
    ShowDeliveryOnWay
    ShowDeliveryOnWay_For_Selection
    ShowDeliveryOnWay_For_Selection_AW
    None
    单据
End Enum
