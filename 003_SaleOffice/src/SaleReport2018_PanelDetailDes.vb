''' <summary>
''' The field behind SaleReport2018_AW's PanelDetailDes property (the panel that shows the description
''' of the detail column). The company reports keep theirs in SaleReport2018_Company_PanelDetailDes.vb.
''' </summary>
Partial Public Class SaleReport2018_AW
    Private _PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel
End Class
