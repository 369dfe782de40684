-- Put-away of a Logistics run (loaded once by 002_Logistics/start after incoming.sql): what
-- 运送托盘给仓库入库 (frmToWarehouse) needs to put DEMO-LOT-3 (inspected, waiting for stock) into
-- Bu 1's warehouse: Bu 1's parts book (Bu_Ac of Ac_Type 1, 零部件帐) with its ledger and stock
-- tables made by the code's scripts (Ac_Book.Ac_Part_Wujin_Create_Table and
-- Ac_Part_Wujin_Create_Inv_Table) and stock triggers, its box and storage-area definitions (the
-- plain tables of db/; the older storage-area stock, Storage_Part_Definition, in a table of its own),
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
-- The parts book's stock (Inv_Part_1) follows its ledger by the book's triggers, laid as
-- Ac_Book.Update_WuJin_Trigger lays them: Ac_Part_Wujin_Create_Trigger_Insert, _Update and _Delete
-- with #TableName = Ac_Part_1 and #InvName = Inv_Part_1, each dropped before its create.
IF OBJECT_ID('Insert_Ac_Part_1', 'TR') IS NOT NULL DROP TRIGGER Insert_Ac_Part_1
GO
Create TRIGGER [dbo].[Insert_Ac_Part_1]
ON [dbo].[Ac_Part_1] 
FOR INSERT 
AS
DECLARE @IO int,
	@Item_ID int,
	@IV_ID int,
	@LotID bigint,
	@Status_ID smallint,
	@AcLotNo nvarchar(30), 
	@Price decimal(19,4),
	@Value decimal(19,2),
	@Qty decimal(19,4),
    @TaxRate decimal(10,4)

declare @c int --@c inserted 插入行数
select @c=count(*) from inserted 
if @c=1 --插入一行
begin
	select @io=Ac_IO,@item_id=Item_ID,@lotid=LotID,@Status_ID=Status_ID,@AcLotNo=AcLotNo,@iv_id=IV_ID,@Price=Ac_Price,@Value=Ac_Value,@qty=Ac_Quantity,@TaxRate=TaxRate from inserted
	select * from [Inv_Part_1] Where IV_ID=@IV_ID And LotID=@LotID
		if @@ROWCOUNT=0 
			Insert Into [Inv_Part_1] (Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Price,Inv_Qty,Inv_Value,TaxRate) 
            Values (@Item_ID,@IV_ID,@LotID,@Status_ID,@AcLotNo,@Price,@Qty*@IO,@Value,@TaxRate)
		else
		begin
			Update [Inv_Part_1] Set Inv_Qty=Inv_Qty+@IO*@Qty,Inv_Value=Inv_Price*(Inv_Qty+@IO*@Qty) Where IV_ID=@IV_ID And LotID=@LotID
			Delete from [Inv_Part_1] Where Inv_Qty=0
		end
end
else --插入多行
begin

	Select Ac_IO,Item_ID,LotID,Status_ID,AcLotNo,IV_ID,Ac_Quantity,Ac_Price,Ac_Value,TaxRate Into [#Ac_Ac_Part_1] From Inserted -- 将插入数据暂存于临时表

	declare inserted_cusor CURSOR FOR select Ac_IO,Item_ID,LotID,Status_ID,AcLotNo,IV_ID,Ac_Quantity,Ac_Price,Ac_Value,TaxRate  from  [#Ac_Ac_Part_1]  --将临时表读入游标
	open inserted_cusor 
	fetch next From inserted_cusor into @IO,@Item_ID,@LotID,@Status_ID,@AcLotNo,@IV_ID,@Qty,@Price,@Value,@TaxRate
	While @@fetch_status =0 
	begin

		if  @Qty is not null 
			begin
			select * from [Inv_Part_1] Where IV_ID=@IV_ID And LotID=@LotID
			if @@ROWCOUNT=0 
				Insert Into [Inv_Part_1] (Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,Inv_Value,TaxRate) Values (@Item_ID,@IV_ID,@LotID,@Status_ID,@AcLotNo,@Qty*@IO,@Price,@Qty*@IO*@Price,@TaxRate)
			else
			begin
				Update [Inv_Part_1] Set Inv_Qty=Inv_Qty+@IO*@Qty,Inv_Value=@Price*(Inv_Qty+@IO*@Qty) Where IV_ID=@IV_ID And LotID=@LotID
				Delete from [Inv_Part_1] Where Inv_Qty=0
			end
		end

		/* 打开下一行*/
	fetch next from inserted_cusor into @IO,@Item_ID,@LotID,@Status_ID,@AcLotNo,@IV_ID,@Qty,@Price,@Value,@TaxRate
	end

	CLOSE inserted_cusor
	DEALLOCATE  inserted_cusor --关闭游标

end
GO
IF OBJECT_ID('Update_Ac_Part_1', 'TR') IS NOT NULL DROP TRIGGER Update_Ac_Part_1
GO
Create  TRIGGER [dbo].[Update_Ac_Part_1]
ON [dbo].[Ac_Part_1]
FOR UPDATE
AS
declare @Item_ID bigint,
	@IV_ID int,
	@OldLotID bigint,
	@NewLotID bigint,
	@OldStatus_ID smallint,
	@NewStatus_ID smallint,
	@OldAcLotNo nvarchar(30),
	@NewAcLotNo nvarchar(30),
	@IO int,
	@OldQty decimal(19,4),
	@OldPrice decimal(24,4),
	@OldValue decimal(24,4),
	@NewPrice decimal(24,4),
	@NewQty decimal(19,4),
	@NewValue decimal(24,4),
	@OldD datetime,
	@NewD datetime,
    @OldTaxRate decimal(10,4),
    @NewTaxRate decimal(10,4)

select @OldD=Ac_Date,@Item_ID=Item_ID,@IV_ID=IV_ID,@OldLotID=LotID,@OldStatus_ID=Status_ID,@OldAcLotNo=AcLotNo,@IO=Ac_IO,@OldQty=Ac_Quantity,@OldPrice=Ac_Price,@OldValue=Ac_Value,@OldTaxRate=TaxRate From deleted
select @NewD=Ac_Date,@NewLotID = LotID,@NewStatus_ID=Status_ID,@NewAcLotNo=AcLotNo,@newqty=Ac_Quantity,@NewPrice=Ac_Price,@NewValue=Ac_Value,@NewTaxRate=TaxRate From inserted

/*Update 可以分为两种情形，一种Update变更了批次号（同时还有其它字段），另一种没有改变批次号*/
/*Update 不会改变Ac_Title_ID,Ac_IO,Item_ID*/

--更新Inv_Part_1
if @OldLotID=@newLotID 
Begin
	select * from Inv_Part_1 Where IV_ID=@IV_ID and LotID=@OldLotID
	if @@rowcount=0  /*批次已经没有了*/
		Insert into Inv_Part_1 (Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,TaxRate) Values (@item_id,@iv_ID,@OldLotID,@OldStatus_ID,@OldAcLotNo, (@newqty-@oldqty)*@IO,@NewPrice,@NewTaxRate)	
	else
		Update Inv_Part_1 Set Inv_Qty=Inv_Qty + (@newqty-@oldqty)*@IO Where IV_ID=@IV_ID and LotID=@OldLotID 
			
End
Else
Begin
	if @NewQty is not null  /*有一次调试，居然莫名其妙出现nul，推广到所有Account_xxl，保险起见*/
	Begin
		select * from Inv_Part_1 Where IV_ID=@IV_ID and LotID=@OldLotID
		if @@rowcount=0  /*旧批次已经没有了*/
			Insert into Inv_Part_1 (Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,TaxRate) 
            Values (@item_id,@iv_ID,@OldLotID,@OldStatus_ID,@OldAcLotNo,-@oldqty*@IO,@OldPrice,@OldTaxRate)	
		else
			Update Inv_Part_1 Set Inv_Qty=Inv_Qty - @oldqty*@IO Where IV_ID=@IV_ID and LotID=@OldLotID /* 更正错的批次的数量,更正后可能是0 */


		select * from Inv_Part_1 Where IV_ID=@iv_id and LotID=@NewLotID
		if @@rowcount =0 /*新批次不存在*/
			Insert into Inv_Part_1 (Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,TaxRate) 
            Values (@item_id,@IV_ID,@NewLotID,@NewStatus_ID,@NewAcLotNo,@newqty*@IO,@NewPrice,@NewTaxRate)
		else /*新批次已存在*/
			Update Inv_Part_1 Set Inv_Qty=Inv_Qty + @newqty*@IO Where IV_ID=@IV_ID and LotID=@NewLotID /* 将Update施加于新的批次号上，更正后可能是0 */

	end
End
/*去掉数量＝0的行*/
Delete from Inv_Part_1 Where INv_Qty=0
--更新当前库存价值信息
Update Inv_Part_1 Set Inv_Value=Inv_price*Inv_Qty
--End 更新Inv_13

--更新Ac_left
GO
IF OBJECT_ID('Delete_Ac_Part_1', 'TR') IS NOT NULL DROP TRIGGER Delete_Ac_Part_1
GO
Create TRIGGER [dbo].[Delete_Ac_Part_1] ON [dbo].[Ac_Part_1]
FOR DELETE 
AS
/* 删除可能多行 */
DECLARE @IO int,
	@Item_ID int,
	@IV_ID int,
	@LotID bigint,
	@Price decimal(24,4),
	@Value Decimal(24,4),
	@Status_ID smallint,
	@AcLotNo nvarchar(30),
	@Qty decimal(19,4),
	@D datetime,
    @TaxRate decimal(10,4)


declare @c int
select @c=count(*) from deleted
if @c=1
begin
	select @io=Ac_IO,@item_id=Item_ID,@lotid=LotID,@Status_ID=Status_ID,@AcLotNo=AcLotNo,@iv_id=IV_ID,@qty=Ac_Quantity,@Price=Ac_Price,@Value=Ac_Value,@TaxRate=TaxRate from deleted
	select * from Inv_Part_1 Where IV_ID=@IV_ID And LotID=@LotID
	if @@ROWCOUNT=0 /*刚好把这个批次用完了，delete后，再生成*/
		Insert Into Inv_Part_1 (Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,Inv_Value,TaxRate) Values (@Item_ID,@IV_ID,@LotID,@Status_ID,@AcLotNo,-@Qty*@IO,@Price,-@Qty*@IO*@Price,@TaxRate)
	else
		Update Inv_Part_1 Set Inv_Qty=Inv_Qty-@IO*@Qty,Inv_Value=Inv_Price* (Inv_Qty-@IO*@Qty) Where IV_ID=@IV_ID And LotID=@LotID
end
else --多行处理
begin
	Select Ac_IO,Item_ID,IV_ID,LotID,Status_ID,AcLotNo, Ac_Quantity,Ac_Price,Ac_Value,TaxRate Into [#TDAc_Part_1] From Deleted
	declare Deleted_cusor CURSOR FOR select Ac_IO,Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Ac_Quantity,Ac_Price,Ac_Value,TaxRate from [#TDAc_Part_1]
	open Deleted_cusor 
	fetch next From Deleted_cusor into @IO,@Item_ID,@IV_ID,@LotID,@Status_ID,@AcLotNo,@Qty,@Price,@Value,@TaxRate
	While @@fetch_status =0 
	begin
		--更新Inv
		select * from Inv_Part_1 Where IV_ID=@IV_ID And LotID=@LotID
		if @@ROWCOUNT=0 /*刚好把这个批次用完了，delete后，再生成*/
			Insert Into Inv_Part_1 (Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,Inv_Value,TaxRate) 
            Values (@Item_ID,@IV_ID,@LotID,@Status_ID,@AcLotNo,-@Qty*@IO,@Price,-@Qty*@IO*@Price,@TaxRate)
		else
			Update Inv_Part_1 Set Inv_Qty=Inv_Qty-@IO*@Qty,Inv_Value=Inv_Price* (Inv_Qty-@IO*@Qty) Where IV_ID=@IV_ID And LotID=@LotID

		--结束 更新Inv
		fetch next from Deleted_cusor into  @IO,@Item_ID,@IV_ID,@LotID,@Status_ID,@AcLotNo,@Qty,@Price,@Value,@TaxRate
	end

	CLOSE Deleted_cusor
	DEALLOCATE  Deleted_cusor
end

--清理Inv
Delete from Inv_Part_1 Where Inv_Qty=0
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
IF OBJECT_ID('Account_Storage_Part_Inv') IS NULL
    CREATE TABLE [dbo].[Account_Storage_Part_Inv](
        [ASI_ID] [bigint] IDENTITY(1,1) NOT NULL PRIMARY KEY,
        [IST_ID] [int] NULL,
        [Item_ID] [int] NULL,
        [IV_ID] [int] NULL,
        [LotID] [bigint] NULL,
        [Qty] [decimal](19, 4) NULL)
GO
IF NOT EXISTS (SELECT 1 FROM Account_Storage_Part_Definition WHERE Bu_ID = 1)
    INSERT INTO Account_Storage_Part_Definition (Bu_ID, Table_Storage_Inv, Table_Storage_Account)
    VALUES (1, N'Account_Storage_Part_Inv', N'Account_Storage_Part_IO')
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
