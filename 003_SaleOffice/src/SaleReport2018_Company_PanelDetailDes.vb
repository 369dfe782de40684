''' <summary>
''' The field behind each company report's PanelDetailDes property (the panel that shows the
''' description of the detail column): SaleReport2018_Company, SaleReport2018_Company_Shanghai and
''' SaleReport2018_Company_ZenleVo keep the panel here.
''' </summary>
Partial Public Class SaleReport2018_Company
    Private _PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel
End Class

Partial Public Class SaleReport2018_Company_Shanghai
    Private _PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel
End Class

Partial Public Class SaleReport2018_Company_ZenleVo
    Private _PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel
End Class
