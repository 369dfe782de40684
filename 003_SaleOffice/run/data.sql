-- Data of a SaleOffice run (003_SaleOffice/start loads it once per stand-in data folder): one company with
-- one business unit, a sale-office department whose person signs in as 驻外测试员 / 1234, the outside
-- warehouse of that department with its book, and one customer factory served from it; the factory's wiper
-- program with two products, two factory deliveries (one received, one on its way), the received lots, the
-- plant's take-outs and a zero-kilometre return in the book's ledger, and the stock they leave (dates are
-- counted back from the day the data is loaded, so the default date filters of the main window show them).
SET IDENTITY_INSERT Company ON;
GO
INSERT INTO Company (Company_ID, Company_Chinese_Name, Company_English_Name, Brief, Company_Enabled, Company_Address, Share_Company)
VALUES (9001, N'驻外办测试公司', N'Sale Office Test Co.', N'驻外办', 1, N'测试路1号', 0);
GO
SET IDENTITY_INSERT Company OFF;
GO

-- The unit belongs to the company's division (CC), which a customer invoice names as its 开票方事业部.
SET IDENTITY_INSERT CC ON;
GO
INSERT INTO CC (CC_ID, CC_Name, Company_ID, CC_Enabled) VALUES (9001, N'驻外办事业部', 9001, 1);
GO
SET IDENTITY_INSERT CC OFF;
GO
SET IDENTITY_INSERT Bu ON;
GO
INSERT INTO Bu (Bu_ID, Bu_Name, Company_ID, CC_ID, Enabled, IO) VALUES (9001, N'驻外办车间', 9001, 9001, 1, -1);
GO
SET IDENTITY_INSERT Bu OFF;
GO
INSERT INTO CB (BU_ID, CC_ID) VALUES (9001, 9001);
GO

SET IDENTITY_INSERT Department ON;
GO
INSERT INTO Department (Department_ID, Department_Name, Company_ID, Hide, IsVirtual) VALUES (9001, N'驻外办', 9001, 0, 0);
GO
SET IDENTITY_INSERT Department OFF;
GO

SET IDENTITY_INSERT Role ON;
GO
INSERT INTO Role (Role_ID, Role, Description, Department_ID, IsMaster) VALUES (9001, N'驻外办主管', N'', 9001, 1);
GO
SET IDENTITY_INSERT Role OFF;
GO

SET IDENTITY_INSERT HR ON;
GO
INSERT INTO HR (HR_ID, HR_Name) VALUES (9001, N'驻外测试员');
GO
SET IDENTITY_INSERT HR OFF;
GO

-- Password 1234 as Simple3Des stores it.
INSERT INTO [Login] (HR_ID, Role_ID, Department_ID, Password, Initial_PW, RemLoginPassword)
VALUES (9001, 9001, 9001, N'wADJA4LiQ2e55NCav4HiYw==', 0, 0);
GO

INSERT INTO HR_Adm (HR_ID, Department_ID, Role_ID, Prime, Prime_Bu_ID) VALUES (9001, 9001, 9001, 1, 9001);
GO
INSERT INTO Bu_Dep (Bu_ID, Department_ID) VALUES (9001, 9001);
GO

SET IDENTITY_INSERT Warehouse ON;
GO
INSERT INTO Warehouse (Warehouse_ID, company_ID, Warehouse_Name, AW_ID, Is_Wujin, Ac_Table) VALUES (9001, 9001, N'测试外库', 9001, 0, N'Ac_SO_9001');
GO
SET IDENTITY_INSERT Warehouse OFF;
GO

SET IDENTITY_INSERT Awarehouse ON;
GO
INSERT INTO Awarehouse (AW_ID, Warehouse_ID, Company_ID, AW_Name) VALUES (9001, 9001, 9001, N'测试外库');
GO
SET IDENTITY_INSERT Awarehouse OFF;
GO
INSERT INTO Awarehouse_Dep (AW_ID, Department_ID) VALUES (9001, 9001);
GO

SET IDENTITY_INSERT Bu_Ac ON;
GO
INSERT INTO Bu_Ac (Ac_Book_ID, Bu_ID, Company_ID, Name, Ac_Type, Ac_Table, Inv_Table, Active, StartDate)
VALUES (9001, 9001, 9001, N'测试外库帐', 4, N'Ac_SO_9001', N'Inv_SO_9001', 1, '2026-01-01');
GO
SET IDENTITY_INSERT Bu_Ac OFF;
GO
INSERT INTO Bu_W_Ac (Ac_Book_ID, Warehouse_ID) VALUES (9001, 9001);
GO

SET IDENTITY_INSERT Customer ON;
GO
INSERT INTO Customer (Customer_ID, Customer_Chinese_Name, Customer_English_Name, Company_ID) VALUES (9001, N'测试主机厂', N'Test OEM', 9001);
GO
SET IDENTITY_INSERT Customer OFF;
GO
SET IDENTITY_INSERT Customer_Facility ON;
GO
INSERT INTO Customer_Facility (CF_ID, OutInvDays, Customer_ID, CF_Chinese_Name, CF_English_Name, CF_Address)
VALUES (9001, 30, 9001, N'测试主机厂一厂', N'Test OEM Plant 1', N'测试路2号');
GO
SET IDENTITY_INSERT Customer_Facility OFF;
GO
INSERT INTO CF_AW (CF_ID, AW_ID) VALUES (9001, 9001);
GO
INSERT INTO Bu_Customer (Customer_ID, Bu_ID, BigCustomer) VALUES (9001, 9001, 0);
GO

-- The book ledger Ac_SO_9001 (Ac_Book.Ac_Pro_Create_Ac_Table), its stock table Inv_SO_9001
-- (Ac_Book.Ac_Part_Wujin_Create_Inv_Table), Account_Sheet_9001 and Lot_9001 (modSaleOffice.Create_Account_Table,
-- Create_Lot_Table, Update_Lot_Table and the later columns of the Account_Sheet table).
-- The project's code holds stock triggers only for parts books (Ac_Book.Ac_Part_Wujin_Create_Trigger_*, laid by
-- Update_WuJin_Trigger on Ac_Type 1 books of Is_Wujin units); they read Ac_Price, Ac_Value and TaxRate, which this
-- product ledger does not have. The code reads an outside-warehouse book's stock table and writes it nowhere, so the
-- database keeps it: the triggers at the end of this file add each ledger row's Ac_IO x Ac_Quantity to its lot's row.
CREATE TABLE [dbo].[Ac_SO_9001] (
	[Ac_ID] [bigint] IDENTITY (1, 1) NOT NULL ,
	[Ac_Date] [datetime] NULL ,
	[Ac_IO] [smallint] NULL ,
	[Ac_PO] [nvarchar] (50) COLLATE Chinese_PRC_CI_AS NULL ,
	[Ac_Title_ID] [smallint] NULL ,
	[Ac_Entity] [bigint] NULL ,
	[Ac_Entity_Name] [nvarchar] (200) COLLATE Chinese_PRC_CI_AS NULL ,
	[LotID] [bigint] NULL ,
	[Ac_RecordNo] [nvarchar] (50) COLLATE Chinese_PRC_CI_AS NULL ,
	[Ac_Unit] [nvarchar] (3) COLLATE Chinese_PRC_CI_AS NULL ,
	[Ac_Quantity] [decimal](24, 4) NULL ,
	[Ac_Remark] [ntext] COLLATE Chinese_PRC_CI_AS NULL ,
	[Item_ID] [bigint] NULL ,
	[Iss_ID] [bigint] NULL ,
	[IV_ID] [int] NULL ,
	[Delivery_ID] [int] NULL ,
	[DPI_ID] [bigint] NULL ,
	[Ac_By] [nvarchar] (100) COLLATE Chinese_PRC_CI_AS NULL ,
	[Operator] [int] NULL ,
	[Recorder] [int] NULL ,
	[SID] [bigint] NULL ,
	[Ac_Left] [decimal](24, 4) NULL ,
	[Product_ID] [int] NULL ,
	[PS_ID] [int] NULL ,
	[Pro_LotNo] [nvarchar] (30) COLLATE Chinese_PRC_CI_AS NULL ,
	[Pass18] [bit] NULL ,
	[MPI_ID] [bigint] NULL ,
	[MPIWC_ID] [bigint] NULL ,
	[Bu_ID] [int] NULL ,
	[In_Pallet_Qty] [int] NULL ,
	[Pallet_Max_No] [nvarchar] (50) COLLATE Chinese_PRC_CI_AS NULL ,
	[op_Date] [datetime] NULL, 
	[SV_ID] [bigint] NULL,
	[RID] bigint Null,
	[Status_ID] smallint Null,
	[AcLotNo] nvarchar(30) NULL,
	[Y] int null,
	[M] int null,
	[D] int null,
              [SA_Des] nvarchar(100) Null,
              Sub_Entity_ID int null, 
              Sub_Entity_Name nvarchar(100) null,
    FAT_ID Int null, FAS_ID int null, 
    FAI_ID int null, FA_Bu_ID int null, 
    FA_Editor nvarchar(200) null, 
    FA_opTime datetime null, 
    FA_Description nvarchar(500) null, 
    FA_Marked bit null,
    Manu_SV_Price decimal(24,8) null, 
    Manu_SV_PricePlusTax decimaL(24,8) null, 
    Manu_SV_TaxRate decimal(18,2) null, 
    Manu_SV_Value decimal(24,8) null, 
    Manu_SV_ValuePlusTax decimal(24,8) null, 
    Manu_SV_OPTime datetime null, 
    Manu_SV_Editor nvarchar(200) null, 
    Manu_SV_ByQuery bit null, 
    Manu_SV_Current int null, 
    Manu_SV_Current_ToRMB decimal(24,4) null
) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY];


ALTER TABLE [dbo].[Ac_SO_9001] ADD 
		CONSTRAINT [DF__Ac_SO_9001__op_Date__6CD1FFDC] DEFAULT (getdate()) FOR [op_Date];
GO
CREATE TABLE [dbo].[Inv_SO_9001] (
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
ALTER TABLE [dbo].[Inv_SO_9001] WITH NOCHECK ADD 
	CONSTRAINT [PK_Inv_SO_9001] PRIMARY KEY  CLUSTERED 
	(
		[Inv_ID]
	)  ON [PRIMARY] ;

ALTER TABLE [dbo].[Inv_SO_9001] ADD 
	CONSTRAINT [CK_Inv_SO_9001] CHECK ([Inv_Qty] >= 0);
GO
IF  OBJECT_ID('Account_Sheet_9001') is null 
CREATE TABLE [dbo].[Account_Sheet_9001](
[SID] [bigint] IDENTITY(1,1) NOT NULL,
	[IO] [int] NULL,
	[Date] [datetime] NULL,
	[Entity] [int] NULL,
	[Entity_Name] [nvarchar](200) NULL,
	[Title] [int] NULL,
	[RNo] [nvarchar](50) NULL,
	[Warehouse] [int] NULL,
	[Doer] [int] NULL,
	[Recorder] [int] NULL,
	[Quality] [int] NULL,
	[Remark] [ntext] NULL,
	[Account] [nvarchar](20) NULL,
	[WID] [int] NULL,
	[Ac_Book_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[RID] [bigint] NULL,
	[Audit] [bit] NOT NULL,
	[OutItem_ID] [int] NULL,
	[OutIV_ID] [int] NULL,
	[OutBu_ID] [int] NULL,
	[Out_Program_ID] [bigint] NULL,
	[OutFPT_ID] [bigint] NULL,
	[ASC_ID] [bigint] NULL,
	[Fi_Product_Type_ID] [int] NULL,
	[Fi_Product_Status_ID] [int] NULL,
	[Y] [int] NULL,
	[M] [int] NULL,
	[D] [int] NULL,
 CONSTRAINT [PK_Account_Sheet_9001] PRIMARY KEY CLUSTERED 
(
	[SID] DESC
)WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON, FILLFACTOR = 90) ON [PRIMARY]
) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY];


ALTER TABLE [dbo].[Account_Sheet_9001] ADD  CONSTRAINT [DF_Account_Sheet_Audit_9001]  DEFAULT ((0)) FOR [Audit];



GO

IF  OBJECT_ID('Lot_9001') is null 
CREATE TABLE [dbo].[Lot_9001](
	[LotDate] [datetime] NULL,
	[IV_ID] [int] NULL,
	[LotNo] [nvarchar](50) NULL,
	[LotStatus_ID] [smallint] NULL,
	[LotID] [bigint] IDENTITY(1,1) NOT NULL,
	[LotEndDate] [datetime] NULL,
	[LotQty] [decimal](18, 4) NULL,
	[LotBu_ID] [int] NULL,
	[LotAc_Book_ID] [int] NULL,
	[LotSID] [bigint] NULL,
	[Source_ID] [bigint] NULL,
	[Des_ID] [bigint] NULL,
 CONSTRAINT [PK_Lot_9001] PRIMARY KEY CLUSTERED 
(
	[LotID] DESC
)WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]
) ON [PRIMARY];



ALTER TABLE [dbo].[Lot_9001] ADD  CONSTRAINT [DF_Lot_LotStatus_ID_9001]  DEFAULT ((101)) FOR [LotStatus_ID]



GO
Alter Table Lot_9001 Add LotDescription nvarchar(1000) null
GO
-- The source lot in the plant's finished-goods book, which 批次溯源 (Ac_Book.SO_Lot_Update_Source_LotID) fills.
Alter Table Lot_9001 Add Source_LotID bigint null
GO
Alter Table Account_Sheet_9001 Add Delivery_ID bigint null
GO
Alter Table Account_Sheet_9001 Add [Sub_Entity_ID] [int] NULL
GO
Alter Table Account_Sheet_9001 Add [Sub_Entity_Name] [nvarchar](200) NULL
GO
Alter Table Account_Sheet_9001 Add [IsRed] [bit] NULL
GO
Alter Table Account_Sheet_9001 Add [NeedToSpecifyProgram] [bit] NULL
GO
Alter Table Account_Sheet_9001 Add [Deleted] [bit] NULL
GO
Alter Table Account_Sheet_9001 Add [DeletedBy] [int] NULL
GO
Alter Table Account_Sheet_9001 Add [DeletedByName] [nvarchar](200) NULL
GO
Alter Table Account_Sheet_9001 Add [Delete_Time] [datetime] NULL
GO
Alter Table Account_Sheet_9001 Add [WM_ApplicationID] [int] NULL
GO
Alter Table Account_Sheet_9001 Add [DSP_ID] [int] NULL
GO
Alter Table Account_Sheet_9001 Add [MPIWC_ID] [bigint] NULL
GO

-- The sale-office titles, lot statuses, base currency and invoice states are in db/06_reference.sql.

-- The SO book's stock table holds the product and version of each lot (Ac_Book.DB_Get_Inv_Good reads them).
Alter Table Inv_SO_9001 Add [Product_ID] [int] NULL
GO
Alter Table Inv_SO_9001 Add [PS_ID] [int] NULL
GO

-- The customer's wiper program and its two products (left and right wiper assemblies), one version each,
-- with their items; the program is the plant's (CF_Base_Program) and priced for it (Cu_Pr).
SET IDENTITY_INSERT Program ON;
GO
INSERT INTO Program (Program_ID, Company_ID, Program_Name, Customer_ID, Start_Date, Bu_ID, CF_ID, Pm_Code, Program_Status)
VALUES (9001, 9001, N'测试车型雨刮', 9001, '2025-06-01', 9001, 9001, N'P9001', 1);
GO
SET IDENTITY_INSERT Program OFF;
GO
SET IDENTITY_INSERT Item ON;
GO
INSERT INTO Item (Item_ID, Item, Item_Name, Item_Spec2, Item_Unit, Company_ID, KisCode, Quality_Guarantee_Days) VALUES
 (9001, N'YG-9001-L', N'雨刮总成(左)', N'650mm', N'PCS', 9001, N'K9001L', 720),
 (9002, N'YG-9001-R', N'雨刮总成(右)', N'450mm', N'PCS', 9001, N'K9001R', 720);
GO
SET IDENTITY_INSERT Item OFF;
GO
SET IDENTITY_INSERT Item_Version ON;
GO
INSERT INTO Item_Version (IV_ID, Item_ID, Item_Version, IV_EffectiveDate) VALUES (9001, 9001, N'A', '2025-06-01'), (9002, 9002, N'A', '2025-06-01');
GO
SET IDENTITY_INSERT Item_Version OFF;
GO
SET IDENTITY_INSERT Product ON;
GO
INSERT INTO Product (Product_ID, Program_ID, Bu_ID, Product_Chinese_Name, Product_English_Name, Product_PartNo, Product_Version, Item_ID, Abb, Share, Audit) VALUES
 (9001, 9001, 9001, N'雨刮总成(左)', N'Wiper assy LH', N'5205001-L', N'A', 9001, N'左雨刮', 0, 1),
 (9002, 9001, 9001, N'雨刮总成(右)', N'Wiper assy RH', N'5205001-R', N'A', 9002, N'右雨刮', 0, 1);
GO
SET IDENTITY_INSERT Product OFF;
GO
SET IDENTITY_INSERT PS_Version ON;
GO
INSERT INTO PS_Version (PS_ID, Product_ID, PS_Version, IV_ID, PS_Table, PS_EffectiveDate, Active) VALUES
 (9001, 9001, N'A', 9001, N'PS_9001_A', '2025-06-01', 1),
 (9002, 9002, N'A', 9002, N'PS_9002_A', '2025-06-01', 1);
GO
SET IDENTITY_INSERT PS_Version OFF;
GO
INSERT INTO PM_PD (Program_ID, Product_ID, No, Plan_Include, CF_PM_No) VALUES (9001, 9001, 1, 1, N'1'), (9001, 9002, 2, 1, N'1');
GO
INSERT INTO Cu_Pm (CF_PM_NO, CF_ID, Program_ID) VALUES (1, 9001, 9001);
GO
SET IDENTITY_INSERT CF_Base ON;
GO
INSERT INTO CF_Base (CFB_ID, CF_Base_Name, CF_ID) VALUES (9001, N'一厂总装车间', 9001);
GO
SET IDENTITY_INSERT CF_Base OFF;
GO
INSERT INTO CF_Base_Program (CFB_ID, Program_ID) VALUES (9001, 9001);
GO
INSERT INTO Cu_Pr (CF_ID, Product_ID, PS_ID, Program_ID, Bu_ID, Price, PricePlusTax, BackupPlusTax, TaxRate, EffectiveDate, ExpireDate, Currency) VALUES
 (9001, 9001, 9001, 9001, 9001, 48.6726, 55, 60, 0.13, '2025-06-01', '2099-12-31', 1),
 (9001, 9002, 9002, 9001, 9001, 40.7080, 46, 50, 0.13, '2025-06-01', '2099-12-31', 1);
GO

-- Two factory deliveries to the plant by road: one that arrived about two months ago and was received into
-- the warehouse, and one sent last month that is still on its way.
SET IDENTITY_INSERT LC ON;
GO
INSERT INTO LC (LC_ID, LC_Name, EasyTracking) VALUES (9001, N'测试物流公司', 0);
GO
SET IDENTITY_INSERT LC OFF;
GO
SET IDENTITY_INSERT DT ON;
GO
INSERT INTO DT (DT_ID, Delivery) VALUES (9001, N'汽运');
GO
SET IDENTITY_INSERT DT OFF;
GO
SET IDENTITY_INSERT Account_Delivery ON;
GO
INSERT INTO Account_Delivery (Delivery_ID, TrackNo, Delivery_Date, Shiping_Date, Company_ID, Bu_ID, Abroad, Mass, DT_ID, LC_ID, Dc_No, ETA,
    CF_Address, AWarehouse, AW_ID, Editor, Arrive_Date, CF_ID, Done, Part_Done, Ac_Book_ID, Ac_Title_ID, SID, EditorName, Insert_Time)
VALUES (9001, N'WL9001', DATEADD(day, -60, GETDATE()), DATEADD(day, -60, GETDATE()), 9001, 9001, 1, 1, 9001, 9001, N'DC9001', 3,
    N'测试路2号', 1, 9001, 9001, DATEADD(day, -57, GETDATE()), 9001, 1, 0, 9002, 657, 9001, N'驻外测试员', DATEADD(day, -60, GETDATE()));
GO
INSERT INTO Account_Delivery (Delivery_ID, TrackNo, Delivery_Date, Shiping_Date, Company_ID, Bu_ID, Abroad, Mass, DT_ID, LC_ID, Dc_No, ETA,
    CF_Address, AWarehouse, AW_ID, Editor, CF_ID, Done, Part_Done, Ac_Book_ID, Ac_Title_ID, SID, EditorName, Insert_Time)
VALUES (9002, N'WL9002', DATEADD(month, -1, GETDATE()), DATEADD(month, -1, GETDATE()), 9001, 9001, 1, 1, 9001, 9001, N'DC9002', 3,
    N'测试路2号', 1, 9001, 9001, 9001, 0, 0, 9002, 657, 9002, N'驻外测试员', DATEADD(month, -1, GETDATE()));
GO
SET IDENTITY_INSERT Account_Delivery OFF;
GO
-- What the deliveries carry: the plant's finished-goods book (成品帐, a ledger like the warehouse's) sent each one on
-- an out sheet (title 657) that Account_Delivery_Sheet hands to the facility; 接收工厂到货 lists the open ones and
-- receives what was sent less what arrived. The first was received on sheet 1; the second (100 left, 50 right) not yet.
SET IDENTITY_INSERT Bu_Ac ON;
GO
INSERT INTO Bu_Ac (Ac_Book_ID, Bu_ID, Company_ID, Name, Ac_Type, Ac_Table, Inv_Table, Active, StartDate)
VALUES (9002, 9001, 9001, N'测试成品帐', 2, N'Ac_Pro_9001', N'Inv_Pro_9001', 1, '2026-01-01');
GO
SET IDENTITY_INSERT Bu_Ac OFF;
GO
Select * Into Ac_Pro_9001 From Ac_SO_9001 Where 1=0
GO
SET IDENTITY_INSERT Account_Sheet ON;
GO
INSERT INTO Account_Sheet (SID, IO, Date, Entity, Entity_Name, Title, RNo, Ac_Book_ID, Bu_ID, Audit, Delivery_ID) VALUES
 (9001, -1, DATEADD(day, -60, GETDATE()), 9001, N'测试主机厂一厂', 657, N'FH9001', 9002, 9001, 0, 9001),
 (9002, -1, DATEADD(month, -1, GETDATE()), 9001, N'测试主机厂一厂', 657, N'FH9002', 9002, 9001, 0, 9002);
GO
SET IDENTITY_INSERT Account_Sheet OFF;
GO
INSERT INTO Ac_Pro_9001 (Ac_ID, Ac_Date, Ac_IO, Ac_Title_ID, Ac_Entity, Ac_Entity_Name, Ac_RecordNo, Ac_Unit, Ac_Quantity, Item_ID, IV_ID, Delivery_ID, SID, Product_ID, PS_ID, Bu_ID, Status_ID) VALUES
 (1, DATEADD(day, -60, GETDATE()), -1, 657, 9001, N'测试主机厂一厂', N'FH9001', N'PCS', 200, 9001, 9001, 9001, 9001, 9001, 9001, 9001, 101),
 (2, DATEADD(day, -60, GETDATE()), -1, 657, 9001, N'测试主机厂一厂', N'FH9001', N'PCS', 100, 9002, 9002, 9001, 9001, 9002, 9002, 9001, 101),
 (3, DATEADD(month, -1, GETDATE()), -1, 657, 9001, N'测试主机厂一厂', N'FH9002', N'PCS', 100, 9001, 9001, 9002, 9002, 9001, 9001, 9001, 101),
 (4, DATEADD(month, -1, GETDATE()), -1, 657, 9001, N'测试主机厂一厂', N'FH9002', N'PCS', 50, 9002, 9002, 9002, 9002, 9002, 9002, 9001, 101);
GO
INSERT INTO Account_Delivery_Sheet (Delivery_ID, CF_ID, Ac_Book_ID, Ac_Title_ID, SID, Done, Arrive_Date, Arrive_Inventory_Type, Arrive_AW_ID, Arrive_Ac_Book_ID, Arrive_SID) VALUES
 (9001, 9001, 9002, 657, 9001, 1, DATEADD(day, -57, GETDATE()), 1, 9001, 9001, 1),
 (9002, 9001, 9002, 657, 9002, 0, NULL, NULL, NULL, NULL, NULL);
GO

-- The warehouse's sheets (WID: the warehouse, as the sheet form writes it and Ac_Sheet reads it back when a sheet is
-- modified): the first delivery received (801), three take-outs by the plant (802) and a spare-part
-- issue (811), and a zero-kilometre return (820, held as not good).
SET IDENTITY_INSERT Account_Sheet_9001 ON;
GO
INSERT INTO Account_Sheet_9001 (SID, IO, Date, Entity, Entity_Name, Title, RNo, Warehouse, Doer, Recorder, Remark, Ac_Book_ID, Bu_ID, Audit, Delivery_ID, Deleted, IsRed, Y, M, D, WID) VALUES
 (1, 1, DATEADD(day, -57, GETDATE()), 9001, N'WL9001', 801, N'RK9001', 9001, 9001, 9001, N'', 9001, 9001, 0, 9001, 0, 0, YEAR(DATEADD(day, -57, GETDATE())), MONTH(DATEADD(day, -57, GETDATE())), DAY(DATEADD(day, -57, GETDATE())), 9001),
 (2, -1, DATEADD(day, -40, GETDATE()), 9001, N'测试主机厂一厂', 802, N'CK9001', 9001, 9001, 9001, N'', 9001, 9001, 0, NULL, 0, 0, YEAR(DATEADD(day, -40, GETDATE())), MONTH(DATEADD(day, -40, GETDATE())), DAY(DATEADD(day, -40, GETDATE())), 9001),
 (3, -1, DATEADD(day, -30, GETDATE()), 9001, N'测试主机厂一厂', 802, N'CK9002', 9001, 9001, 9001, N'', 9001, 9001, 0, NULL, 0, 0, YEAR(DATEADD(day, -30, GETDATE())), MONTH(DATEADD(day, -30, GETDATE())), DAY(DATEADD(day, -30, GETDATE())), 9001),
 (4, -1, DATEADD(day, -20, GETDATE()), 9001, N'测试主机厂一厂', 802, N'CK9003', 9001, 9001, 9001, N'', 9001, 9001, 0, NULL, 0, 0, YEAR(DATEADD(day, -20, GETDATE())), MONTH(DATEADD(day, -20, GETDATE())), DAY(DATEADD(day, -20, GETDATE())), 9001),
 (5, -1, DATEADD(day, -10, GETDATE()), 9001, N'测试主机厂一厂', 811, N'BP9001', 9001, 9001, 9001, N'', 9001, 9001, 0, NULL, 0, 0, YEAR(DATEADD(day, -10, GETDATE())), MONTH(DATEADD(day, -10, GETDATE())), DAY(DATEADD(day, -10, GETDATE())), 9001),
 (6, 1, DATEADD(day, -5, GETDATE()), 9001, N'测试主机厂一厂', 820, N'TH9001', 9001, 9001, 9001, N'装车前发现刮片变形', 9001, 9001, 0, NULL, 0, 0, YEAR(DATEADD(day, -5, GETDATE())), MONTH(DATEADD(day, -5, GETDATE())), DAY(DATEADD(day, -5, GETDATE())), 9001);
GO
SET IDENTITY_INSERT Account_Sheet_9001 OFF;
GO
SET IDENTITY_INSERT Lot_9001 ON;
GO
INSERT INTO Lot_9001 (LotID, LotDate, IV_ID, LotNo, LotStatus_ID, LotQty, LotBu_ID, LotAc_Book_ID, LotSID, Des_ID, LotDescription) VALUES
 (1, DATEADD(day, -57, GETDATE()), 9001, N'YG9001-L01', 101, 200, 9001, 9001, 1, 9001, NULL),
 (2, DATEADD(day, -57, GETDATE()), 9002, N'YG9001-R01', 101, 100, 9001, 9001, 1, 9001, NULL),
 (3, DATEADD(day, -5, GETDATE()), 9001, N'YG9001-L01-TH', 107, 2, 9001, 9001, 6, 9001, N'刮片变形');
GO
SET IDENTITY_INSERT Lot_9001 OFF;
GO
INSERT INTO Ac_SO_9001 (Ac_Date, Ac_IO, Ac_PO, Ac_Title_ID, Ac_Entity, Ac_Entity_Name, LotID, AcLotNo, Ac_RecordNo, Ac_Unit, Ac_Quantity, Ac_Remark,
    Item_ID, IV_ID, Delivery_ID, Operator, Recorder, SID, Ac_Left, Product_ID, PS_ID, Bu_ID, Status_ID, Sub_Entity_ID, Sub_Entity_Name, Y, M, D) VALUES
 (DATEADD(day, -57, GETDATE()), 1, N'', 801, 9001, N'WL9001', 1, N'YG9001-L01', N'RK9001', N'PCS', 200, N'', 9001, 9001, 9001, 9001, 9001, 1, 200, 9001, 9001, 9001, 101, NULL, NULL, YEAR(DATEADD(day, -57, GETDATE())), MONTH(DATEADD(day, -57, GETDATE())), DAY(DATEADD(day, -57, GETDATE()))),
 (DATEADD(day, -57, GETDATE()), 1, N'', 801, 9001, N'WL9001', 2, N'YG9001-R01', N'RK9001', N'PCS', 100, N'', 9002, 9002, 9001, 9001, 9001, 1, 100, 9002, 9002, 9001, 101, NULL, NULL, YEAR(DATEADD(day, -57, GETDATE())), MONTH(DATEADD(day, -57, GETDATE())), DAY(DATEADD(day, -57, GETDATE()))),
 (DATEADD(day, -40, GETDATE()), -1, N'', 802, 9001, N'测试主机厂一厂', 1, N'YG9001-L01', N'CK9001', N'PCS', 60, N'', 9001, 9001, NULL, 9001, 9001, 2, 140, 9001, 9001, 9001, 101, 9001, N'一厂总装车间', YEAR(DATEADD(day, -40, GETDATE())), MONTH(DATEADD(day, -40, GETDATE())), DAY(DATEADD(day, -40, GETDATE()))),
 (DATEADD(day, -30, GETDATE()), -1, N'', 802, 9001, N'测试主机厂一厂', 2, N'YG9001-R01', N'CK9002', N'PCS', 30, N'', 9002, 9002, NULL, 9001, 9001, 3, 70, 9002, 9002, 9001, 101, 9001, N'一厂总装车间', YEAR(DATEADD(day, -30, GETDATE())), MONTH(DATEADD(day, -30, GETDATE())), DAY(DATEADD(day, -30, GETDATE()))),
 (DATEADD(day, -20, GETDATE()), -1, N'', 802, 9001, N'测试主机厂一厂', 1, N'YG9001-L01', N'CK9003', N'PCS', 40, N'', 9001, 9001, NULL, 9001, 9001, 4, 100, 9001, 9001, 9001, 101, 9001, N'一厂总装车间', YEAR(DATEADD(day, -20, GETDATE())), MONTH(DATEADD(day, -20, GETDATE())), DAY(DATEADD(day, -20, GETDATE()))),
 (DATEADD(day, -10, GETDATE()), -1, N'', 811, 9001, N'测试主机厂一厂', 1, N'YG9001-L01', N'BP9001', N'PCS', 10, N'', 9001, 9001, NULL, 9001, 9001, 5, 90, 9001, 9001, 9001, 101, NULL, NULL, YEAR(DATEADD(day, -10, GETDATE())), MONTH(DATEADD(day, -10, GETDATE())), DAY(DATEADD(day, -10, GETDATE()))),
 (DATEADD(day, -5, GETDATE()), 1, N'', 820, 9001, N'测试主机厂一厂', 3, N'YG9001-L01-TH', N'TH9001', N'PCS', 2, N'装车前发现刮片变形', 9001, 9001, NULL, 9001, 9001, 6, 2, 9001, 9001, 9001, 107, NULL, NULL, YEAR(DATEADD(day, -5, GETDATE())), MONTH(DATEADD(day, -5, GETDATE())), DAY(DATEADD(day, -5, GETDATE())));
GO
-- Stock on hand: what the ledger leaves on each lot.
INSERT INTO Inv_SO_9001 (Item_ID, IV_ID, LotID, Status_ID, AcLotNo, Inv_Qty, Product_ID, PS_ID) VALUES
 (9001, 9001, 1, 101, N'YG9001-L01', 90, 9001, 9001),
 (9002, 9002, 2, 101, N'YG9001-R01', 70, 9002, 9002),
 (9001, 9001, 3, 107, N'YG9001-L01-TH', 2, 9001, 9001);
GO
-- From here on the stock follows the ledger: one row per lot and version, gone when it reaches 0.
CREATE TRIGGER [dbo].[TR_Ac_SO_9001_I] ON [dbo].[Ac_SO_9001] FOR INSERT AS
BEGIN
	SET NOCOUNT ON
	UPDATE I SET Inv_Qty = I.Inv_Qty + X.Q FROM [Inv_SO_9001] AS I
	INNER JOIN (SELECT LotID, PS_ID, SUM(Ac_IO * Ac_Quantity) AS Q FROM inserted GROUP BY LotID, PS_ID) AS X ON X.LotID = I.LotID AND X.PS_ID = I.PS_ID;
	INSERT INTO [Inv_SO_9001] (Item_ID, IV_ID, LotID, Status_ID, AcLotNo, Product_ID, PS_ID, Inv_Qty)
	SELECT MAX(Item_ID), MAX(IV_ID), LotID, MAX(Status_ID), MAX(AcLotNo), MAX(Product_ID), PS_ID, SUM(Ac_IO * Ac_Quantity) FROM inserted
	WHERE NOT EXISTS (SELECT 1 FROM [Inv_SO_9001] AS J WHERE J.LotID = inserted.LotID AND J.PS_ID = inserted.PS_ID) GROUP BY LotID, PS_ID;
	DELETE FROM [Inv_SO_9001] WHERE Inv_Qty = 0
END
GO
CREATE TRIGGER [dbo].[TR_Ac_SO_9001_D] ON [dbo].[Ac_SO_9001] FOR DELETE AS
BEGIN
	SET NOCOUNT ON
	UPDATE I SET Inv_Qty = I.Inv_Qty - X.Q FROM [Inv_SO_9001] AS I
	INNER JOIN (SELECT LotID, PS_ID, SUM(Ac_IO * Ac_Quantity) AS Q FROM deleted GROUP BY LotID, PS_ID) AS X ON X.LotID = I.LotID AND X.PS_ID = I.PS_ID;
	INSERT INTO [Inv_SO_9001] (Item_ID, IV_ID, LotID, Status_ID, AcLotNo, Product_ID, PS_ID, Inv_Qty)
	SELECT MAX(Item_ID), MAX(IV_ID), LotID, MAX(Status_ID), MAX(AcLotNo), MAX(Product_ID), PS_ID, -SUM(Ac_IO * Ac_Quantity) FROM deleted
	WHERE NOT EXISTS (SELECT 1 FROM [Inv_SO_9001] AS J WHERE J.LotID = deleted.LotID AND J.PS_ID = deleted.PS_ID) GROUP BY LotID, PS_ID;
	DELETE FROM [Inv_SO_9001] WHERE Inv_Qty = 0
END
GO

-- The sales the plant's take-outs and its return make (Sale_Value, as t_sale_value.op_Sale_AW_sub writes them: 802 under
-- 2303, 811 under 2306, the zero-kilometre return 820 under 2350 going back, at the contract prices of Cu_Pr), which the settlement tab, the invoice window and the sale report read;
-- the two older ones reconciled with the customer (Checked), so that an invoice can take them.
SET IDENTITY_INSERT Sale_Value ON;
GO
INSERT INTO Sale_Value (SV_ID, S_Date, CF_ID, CF_Name, Customer_ID, Company_ID, Bu_ID, Ac_Book_ID, Ac_ID, SID, Ac_Title_ID, Ac_IO, Program_ID, Product_ID, PS_ID, Item_ID, IV_ID,
    S_Qty, S_Price, S_PricePlusTax, S_TaxRate, S_Value, S_ValueTax, S_ValuePlusTax, Currency, S_Invoice, S_Qty_Invoice, S_Real_Invoiced_Qty, Payed, Checked,
    Sub_Entity_ID, Sub_Entity_Name, SV_LotID, SV_LotTable, Account_Sheet_Table, opDate)
SELECT V.SV_ID, Ac.Ac_Date, 9001, N'测试主机厂一厂', 9001, 9001, 9001, 9001, Ac.Ac_ID, Ac.SID, V.Title, V.IO, 9001, Ac.Product_ID, Ac.PS_ID, Ac.Item_ID, Ac.IV_ID,
    Ac.Ac_Quantity, V.Price, V.PlusTax, 0.13, Ac.Ac_Quantity * V.Price, Ac.Ac_Quantity * (V.PlusTax - V.Price), Ac.Ac_Quantity * V.PlusTax, 1, 0, 0, 0, 0, V.Checked,
    Ac.Sub_Entity_ID, Ac.Sub_Entity_Name, Ac.LotID, N'Lot_9001', N'Account_Sheet_9001', Ac.Ac_Date
FROM (VALUES (9001, 3, 2303, 1, 48.6726, 55, 1), (9002, 4, 2303, 1, 40.7080, 46, 1), (9003, 5, 2303, 1, 48.6726, 55, 0), (9004, 6, 2306, 1, 53.0973, 60, 0),
    (9005, 7, 2350, -1, 48.6726, 55, 0)) AS V (SV_ID, Ac_ID, Title, IO, Price, PlusTax, Checked)
INNER JOIN Ac_SO_9001 AS Ac ON Ac.Ac_ID = V.Ac_ID;
GO
SET IDENTITY_INSERT Sale_Value OFF;
GO
UPDATE Ac_SO_9001 SET SV_ID = Sale_Value.SV_ID FROM Sale_Value WHERE Sale_Value.Ac_Book_ID = 9001 AND Sale_Value.Ac_ID = Ac_SO_9001.Ac_ID;
GO

-- The person's permits (FM_Permit, scope 1: everywhere) for the functions frmSO checks before the settlement, invoice and
-- report jobs (t_FM_Fun.en_Fun: 月报表 1, 查看销售价格 3, FUN_Prod_Check 4, SO_Invoice_View 5, SO_Invoice_Query_Auto 6,
-- SO_Invoice_Mark_AsKT 7), which db/06_reference.sql names.
INSERT INTO FM_Permit (HR_ID, Fun_ID, FA_Scope_ID, Enabled, Permit) VALUES (9001, 1, 1, 1, 1), (9001, 3, 1, 1, 1), (9001, 4, 1, 1, 1), (9001, 5, 1, 1, 1), (9001, 6, 1, 1, 1), (9001, 7, 1, 1, 1);
GO
