''' <summary>
''' What frmSelectItem3 lists. All: the items of the Bu's company. All_WithPro: the current
''' versions of the Bu's products as well as the items. WMR_Edit_To_Add_Part: the items not yet in
''' the warehouse financial month report Para(0) (WMR_Item.WR_ID). WMRi_Edit_To_Add_Part: the items
''' not yet in the stock month report Para(0) (WMRi_Item.MR_ID).
''' </summary>
Public Enum en_Bu_Select_Item_Option
    All = 1
    All_WithPro = 2
    WMR_Edit_To_Add_Part = 3
    WMRi_Edit_To_Add_Part = 4
End Enum
