-- Put-away of a Logistics run (loaded once by 002_Logistics/start after incoming.sql): what
-- 运送托盘给仓库入库 (frmToWarehouse) needs to put DEMO-LOT-3 (inspected, waiting for stock) into
-- Bu 1's warehouse: Bu 1's parts book (Bu_Ac of Ac_Type 1, 零部件帐) with its ledger and stock
-- tables made by the code's scripts (Ac_Book.Ac_Part_Wujin_Create_Table and
-- Ac_Part_Wujin_Create_Inv_Table), its box and storage-area definitions (the plain tables of db/),
-- a storage place (label IST-<Ist_ID>) and the delivery's two packages of 100 (labels
-- SMLI-<SMLI_ID>, Supplier_Manu_Lot_Item) with their delivery lines, and the item type DEMO-001 names.
-- The parts-book titles the put-away books under come from db/06_reference.sql.
IF NOT EXISTS (SELECT 1 FROM Item_Type WHERE Item_Type_ID = 1)
BEGIN
    SET IDENTITY_INSERT Item_Type ON
    INSERT INTO Item_Type (Item_Type_ID, Item_Type_Name, Item_Type_Description, Is_Equip_Type, Is_WuJin_Type) VALUES (1, N'零部件', N'零部件', 0, 0)
    SET IDENTITY_INSERT Item_Type OFF
END
GO
IF OBJECT_ID('Ac_Part_1') IS NULL
BEGIN
 CREATE TABLE [dbo].[Ac_Part_1] (
    [Ac_Date] [datetime] NULL ,
    [Ac_IO] [int] NULL ,
    [Ac_Title_ID] [int] NULL ,
    [Ac_Quantity] [decimal](24, 4) NULL ,
    [Item_ID] [bigint] NULL ,
    [IV_ID] [int] NULL ,
    [LotID] [bigint] NULL ,
    [Ac_Entity] [bigint] NULL ,
    [Ac_Entity_Name] [nvarchar] (200) COLLATE Chinese_PRC_CI_AS NULL ,
    [Ac_RecordNo] [nvarchar] (20) COLLATE Chinese_PRC_CI_AS NULL ,
    [POI_ID] [bigint] NULL ,
    [Iss_ID] [bigint] NULL ,
    [Ac_Unit] [nvarchar] (3) COLLATE Chinese_PRC_CI_AS NULL ,
    [AcR_ID] [bigint] NULL ,
    [Planner] [int] NULL ,
    [Purchaser] [int] NULL ,
    [Recorder] [int] NULL ,
    [Doer] [int] NULL ,
    [RID] [bigint] NULL ,
    [NCR_No] [nvarchar] (20) COLLATE Chinese_PRC_CI_AS NULL ,
    [Ac_Remark] [ntext] COLLATE Chinese_PRC_CI_AS NULL ,
    [Description] [ntext] COLLATE Chinese_PRC_CI_AS NULL ,
    [SID] [bigint] NULL ,
    [COQ_ID] [bigint] NULL ,
    [Ac_Left] [decimal](24, 4) NULL ,
    [Ac_ID] [bigint] IDENTITY (1, 1) NOT NULL ,
    [Settled] [bit] NULL ,
    [MPI_ID] [bigint] NULL ,
    [MPIWC_ID] [bigint] NULL ,
    [op_Date] [datetime] NULL,
    [Ac_Price] [decimal](24,4) NULL,
    [Ac_Value] [decimal](24,2) Null,
    [Status_ID] smallint null,
    [AcLotNo] nvarchar(30) NULL,
    [Y] int null,
    [M] int null,
    [D] int null, 
    [SA_Des] nvarchar(100) null,
    DII_ID bigint null, 
    DIII_ID bigint null, 
    SMLI_ID bigint null, 
    SMM_ID bigint null, 
    SMT_ID bigint null, 
    DIIS_ID bigint null, 
    MPIWC_Iss bigint null, 
    TaxRate decimal(10,4),
    Ac_PriceNoTax decimal(19,4),
    Ac_ValueNoTax decimal(19,2),
    FAT_ID Int null, FAS_ID int null, 
    FAI_ID int null, FA_Bu_ID int null, 
    FA_Editor nvarchar(200) null, 
    FA_opTime datetime null, 
    FA_Description nvarchar(500) null, 
    FA_Marked bit null
) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY];

ALTER TABLE [dbo].[Ac_Part_1] WITH NOCHECK ADD 
    CONSTRAINT [PK_Ac_Part_1_01] PRIMARY KEY  CLUSTERED 
    (
        [Ac_ID]
    )  ON [PRIMARY] ;


ALTER TABLE [dbo].[Ac_Part_1] ADD 
    CONSTRAINT [DF_Ac_Part_1_Settled] DEFAULT (0) FOR [Settled],
    CONSTRAINT [DF_Ac_Part_1_op_Date] DEFAULT (getdate()) FOR [op_Date]; 
END
GO
IF OBJECT_ID('Inv_Part_1') IS NULL
BEGIN
CREATE TABLE [dbo].[Inv_Part_1] (
    [Item_ID] [int] NULL ,
    [IV_ID] [int] NULL ,
    [LotID] [bigint] NULL ,
    [Status_ID] smallint Null,
    AcLotNo nvarchar(30) Null,
    [Inv_Qty] [decimal](24, 4) NULL ,
              Inv_Price decimal(24,4) Null, TaxRate decimal(10,4) ,
              Inv_Value decimal(24,2) Null,
    [Inv_ID] [bigint] IDENTITY (1, 1) NOT NULL 
) ON [PRIMARY];
ALTER TABLE [dbo].[Inv_Part_1] WITH NOCHECK ADD 
    CONSTRAINT [PK_Inv_Part_1] PRIMARY KEY  CLUSTERED 
    (
        [Inv_ID]
    )  ON [PRIMARY] ;

ALTER TABLE [dbo].[Inv_Part_1] ADD 
    CONSTRAINT [CK_Inv_Part_1] CHECK ([Inv_Qty] >= 0);
END
GO
IF NOT EXISTS (SELECT 1 FROM Bu_Ac WHERE Bu_ID = 1 AND Ac_Type = 1)
    INSERT INTO Bu_Ac (Bu_ID, Company_ID, Name, Ac_Type, Ac_Table, Inv_Table, Active, wujin) VALUES (1, 1, N'零部件', 1, N'Ac_Part_1', N'Inv_Part_1', 1, 0)
GO
IF NOT EXISTS (SELECT 1 FROM Bu_Part_Box_Definition WHERE Bu_ID = 1)
    INSERT INTO Bu_Part_Box_Definition (Bu_ID, Bu_Part_Box_Basic, Bu_Part_Box_Middle, Bu_Part_Box_Top, Bu_Part_Box_Basic_IO,
        Bu_Part_Box_Middle_IO, Bu_Part_Box_Top_IO)
    VALUES (1, N'Bu_Part_Box_Basic', N'Bu_Part_Box_Middle', N'Bu_Part_Box_Top', N'Bu_Part_Box_Basic_IO', N'Bu_Part_Box_Middle_IO', N'Bu_Part_Box_Top_IO')
GO
IF NOT EXISTS (SELECT 1 FROM Account_Storage_Part2_Definition WHERE Bu_ID = 1)
    INSERT INTO Account_Storage_Part2_Definition (Bu_ID, Table_Storage_Inv, Table_Storage_Account)
    VALUES (1, N'Account_Storage_Part2_Inv', N'Account_Storage_Part2_IO')
GO
IF NOT EXISTS (SELECT 1 FROM Item_Storage WHERE Bu_ID = 1 AND Ist_No = N'A01')
    INSERT INTO Item_Storage (Ist_Name, Ist_No, Bu_ID, Ac_Type, Obsolete) VALUES (N'A区', N'A01', 1, 1, 0)
GO
IF NOT EXISTS (SELECT 1 FROM Supplier_Manu_Lot WHERE ManuLot = N'M-DEMO-3')
BEGIN
    DECLARE @D bigint, @S int, @I int, @V int, @L bigint
    SELECT @D = DII_ID, @S = Supplier_ID, @I = Item_ID, @V = IV_ID FROM DS_Item_Income WHERE DII_LotNo = N'DEMO-LOT-3'
    INSERT INTO Supplier_Manu_Lot (DII_ID, WSS_Case, Supplier_ID, Supplier_Name, Item_ID, IV_ID, ManuLot, ManuDate, Qty, Insert_Time)
    VALUES (@D, 3, @S, N'示例供应商', @I, @V, N'M-DEMO-3', GETDATE(), 200, GETDATE())
    SELECT @L = SML_ID FROM Supplier_Manu_Lot WHERE ManuLot = N'M-DEMO-3'
    INSERT INTO Supplier_Manu_Lot_Item (SML_ID, No, IQty, Supplier_ID, Item_ID, IV_ID, ManuLot, ManuDate, IsFull, SMM_ID, SMT_ID, DII_ID, Box_Name)
    VALUES (@L, 1, 100, @S, @I, @V, N'M-DEMO-3', GETDATE(), 1, 0, 0, @D, N'箱')
    INSERT INTO Supplier_Manu_Lot_Item (SML_ID, No, IQty, Supplier_ID, Item_ID, IV_ID, ManuLot, ManuDate, IsFull, SMM_ID, SMT_ID, DII_ID, Box_Name)
    VALUES (@L, 2, 100, @S, @I, @V, N'M-DEMO-3', GETDATE(), 1, 0, 0, @D, N'箱')
    UPDATE Supplier_Manu_Lot_Item SET Code = N'SMLI-' + CAST(SMLI_ID AS nvarchar(20)) WHERE SML_ID = @L
    INSERT INTO DS_Item_Income_Item (DII_ID, Bu_ID, Supplier_ID, SMT_ID, SMM_ID, SMLI_ID, Item_ID, IV_ID, No, Box_Name, Box_Qty, ManuLot, ManuDate, Code, WarehouseIn)
    SELECT @D, 1, @S, 0, 0, SMLI_ID, @I, @V, No, Box_Name, IQty, ManuLot, ManuDate, Code, 0 FROM Supplier_Manu_Lot_Item WHERE SML_ID = @L ORDER BY No
END
GO
