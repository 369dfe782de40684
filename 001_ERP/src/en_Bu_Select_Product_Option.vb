''' <summary>
''' What frmSelectProduct lists, and what its ParamArray holds for each choice (see the Ini_
''' routines of frmSelectProduct). The sale-office forms name several lists by names of their own;
''' each of those names is the same value as the list whose parameters it passes, so the picker's
''' Select Case gives it that list:
''' AllCustomer and EUR_Only {AW_ID} - the active versions of every product of the warehouse's
''' customers (SO_Warehouse_Ini_Inventory); SOInvPS {AW_ID, CF_ID} - the same list, receipts need no
''' stock; SOInvPSByCustomer {AW_ID, CF_ID, Ac_Book_ID} - the customer's stock with good and bad
''' balances (SO_Warehouse_Inv_Customer_Take_Out); SOInvPSWithCustomer {AW_ID, Ac_Book_ID} - the
''' stock with its customer, CF_ID and 客户 (SO_Warehouse_Inv_Return_To_Factory);
''' SOInvPSWithoutEntity {AW_ID, Ac_Book_ID} - the stock of all owners (SO_Warehouse_Inv_Out);
''' Bu_Select_None_Container_Product {AW_ID} - versions not yet an assembly of the warehouse
''' (SO_Warehouse_Assembly_Product_BOM); Bu_Select_Product_Not_Container_Product {AW_ID, P_PS_ID} -
''' the candidate parts of assembly P_PS_ID (SO_Warehouse_Assembly_Product_BOM_Item); 内装总成
''' {AW_ID} - the assemblies of the warehouse (SO_Warehouse_Assembly_Product); sop_Combined_SuOC
''' {AW_ID, Ac_Book_ID, CF_ID} - the customer's stocked assemblies to take apart
''' (SO_Warehouse_Desembly_Product); 选择库存产品 {AW_ID} - the warehouse's products with customer,
''' program and No (SO_Warehouse_Possible_Product); SheetTemplate {CF_ID} - the current versions of
''' the customer's programs (SO_CF_Possible_PS_ID).
''' </summary>
Public Enum en_Bu_Select_Product_Option
    Bu_All = 1
    Bu_WMRi_New_Product = 2
    Bu_Warehouse_Ini_Inventory = 3
    Bu_Warehouse_Inv_Out = 4
    Bu_Warehouse_Customer_Back = 5
    Bu_Warehouse_Customer_Take = 6
    Bu_From_Other_Program = 7
    Bu_MPI_Product_Lists = 8
    Bu_WMRO_New = 9
    Consign_In_Product = 10
    Bu_WC_Can_Product = 11
    MPI_FUD_Define = 12
    SO_Warehouse_Ini_Inventory = 13
    SO_Warehouse_Inv_Customer_Take_Out = 14
    SO_Warehouse_Inv_Out = 15
    SO_Warehouse_Inv_Return_To_Factory = 16
    SO_Warehouse_Assembly_Product_BOM = 17
    SO_Warehouse_Assembly_Product_BOM_Item = 18
    SO_Warehouse_Assembly_Product = 19
    SO_Warehouse_Desembly_Product = 20
    SO_CF_Possible_PS_ID = 21
    For_Product_Tech_Type_Status = 22
    For_Product_Tech_Type_Status2 = 23
    SO_Warehouse_Possible_Product = 24
    So_Warehouse_CF_Return_AW_Has_NotInvoicedSale = 25

    AllCustomer = SO_Warehouse_Ini_Inventory
    EUR_Only = SO_Warehouse_Ini_Inventory
    SOInvPS = SO_Warehouse_Ini_Inventory
    SOInvPSByCustomer = SO_Warehouse_Inv_Customer_Take_Out
    SOInvPSWithCustomer = SO_Warehouse_Inv_Return_To_Factory
    SOInvPSWithoutEntity = SO_Warehouse_Inv_Out
    Bu_Select_None_Container_Product = SO_Warehouse_Assembly_Product_BOM
    Bu_Select_Product_Not_Container_Product = SO_Warehouse_Assembly_Product_BOM_Item
    内装总成 = SO_Warehouse_Assembly_Product
    sop_Combined_SuOC = SO_Warehouse_Desembly_Product
    选择库存产品 = SO_Warehouse_Possible_Product
    SheetTemplate = SO_CF_Possible_PS_ID
End Enum
