''' <summary>
''' Kind of an account book: the Bu_Ac.Ac_Type code of the book (Ac_Book reads it with
''' CInt(drAC.Item("Ac_Type"))). The numbers are those the SQL of the tree writes as literals:
''' 1 = parts book (WMRO.Ac_Book_Type_ID=1 beside 零部件帐), 2 = finished goods book, 4 = books of
''' the external (sale office) warehouses (bu_Ac.Ac_Type=4 joined to AWarehouse), 5 = the sale book
''' of a Bu (GetiBookSale asks for Get_Active_Book(5)). Several names are kept for one kind where
''' the code of one part calls a kind by another name (SO, OS and 在外仓库帐 are the same book; the
''' sale-office program's WExe_SO names it 进销存管理 and 销售管理; the logistics put-away result screen
''' reads back as 原材料与成品 the parts book that t_DS_Item_Income's put-away books into; the stock window asks for
''' Inv_Good_Item_Lot, which Ac_Book.DB_Get_Inv_Good_Item_Lot serves from the parts book; the put-away's suggested
''' place looks in the 主帐, the parts book it books into).
''' Kinds no literal shows get numbers of their own from 6 up.
''' </summary>
Public Enum Ac_Book_Type
    None = 0
    零部件帐 = 1
    原材料与成品 = 1
    成品帐 = 2
    Product = 2
    成品库 = 2
    在途货物帐 = 3
    在外仓库帐 = 4
    SO = 4
    OS = 4
    进销存管理 = 4
    销售管理 = 4
    成品寄存客户帐 = 5
    Sale = 5
    内部成品帐 = 6
    原材料委外加工客户寄存帐 = 7
    线边仓账 = 8
    完工区帐 = 9
    原材料委外库存帐 = 10
    代销出库 = 11
    五金仓库帐 = 12
    业务出库帐 = 13
    销售部业务帐 = 14
    出货确认单 = 15
    主帐 = 1
    General_Book_Of_Account = 20
    ZhangWuBook = 21
    Local = 22
    LocalOut = 23
    Local_Out = 23
    Local_Transfering = 24
    Pay_Tranfer = 25
    Inventory = 26
    Inv = 26
    Stock = 26
    Inv_Good_Item_Lot = 1
    InvestAndAsset = 28
    Out = 29
    Sale_Out = 30
    Ot = 31
    PD = 32
    Repair = 33
    Warehouse = 34
    Internal_Warehouse = 35
    Kho_Hang = 36
    Bu_IO = 37
    Bu_Adjust = 38
    Afactory_Delivery_History = 39
    Ac_Book_Type_Month_Plan = 40
    Ac_SetOut = 41
    Logistics = 42
    Saoma = 43
    Supply = 44
    ZC_Class = 45
End Enum
