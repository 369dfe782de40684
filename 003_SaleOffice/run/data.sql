-- Data of a SaleOffice run (003_SaleOffice/start loads it once per stand-in data folder): one company with
-- one business unit, a sale-office department whose person signs in as 驻外测试员 / 1234, the outside
-- warehouse of that department with its book, and one customer factory served from it.
SET IDENTITY_INSERT Company ON;
GO
INSERT INTO Company (Company_ID, Company_Chinese_Name, Company_English_Name, Brief, Company_Enabled, Company_Address, Share_Company)
VALUES (9001, N'驻外办测试公司', N'Sale Office Test Co.', N'驻外办', 1, N'测试路1号', 0);
GO
SET IDENTITY_INSERT Company OFF;
GO

SET IDENTITY_INSERT Bu ON;
GO
INSERT INTO Bu (Bu_ID, Bu_Name, Company_ID, Enabled, IO) VALUES (9001, N'驻外办车间', 9001, 1, -1);
GO
SET IDENTITY_INSERT Bu OFF;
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

-- The sale-office titles frmSO offers (Ac_IO 1 in, -1 out; Entity: 1 a customer facility, 2 a delivery).
SET IDENTITY_INSERT Ac_Title ON;
GO
INSERT INTO Ac_Title (Ac_Title_ID, Ac_Title, Ac_IO, Entity, Real_IO) VALUES
 (800, N'初始化库存', 1, 0, 1), (801, N'接收工厂到货', 1, 2, 1), (802, N'配套出库', -1, 1, 1), (804, N'接收工厂到货(手工填)', 1, 0, 1),
 (805, N'补货', -1, 1, 1), (809, N'其它入库', 1, 0, 1), (810, N'卖售后市场', -1, 1, 1), (811, N'备品出库', -1, 1, 1),
 (812, N'不合格挑拣', -1, 0, 1), (817, N'三包退货', 1, 1, 1), (820, N'客户零公里退件', 1, 1, 1), (821, N'客户退回(合格)', 1, 1, 1),
 (825, N'其它出库', -1, 0, 1), (830, N'发回工厂', -1, 0, 1);
GO
SET IDENTITY_INSERT Ac_Title OFF;
GO
