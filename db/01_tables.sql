-- The RALDATEC database: the tables the programs read and write, in SQL Server's own dialect.
-- Tables named at run time (Account_Sheet_<Bu_ID>, Lot_<Bu_ID>, the book ledgers of Bu_Ac, ...) are
-- created by the programs' own scripts, not here.

CREATE TABLE [dbo].[Abom](
	[AB_ID] [int] IDENTITY(1,1) NOT NULL,
	[IV_ID] [int] NULL,
	[Item_ID] [int] NULL,
	[Abv_ID] [int] NULL,
	[Qty] [decimal](19, 4) NULL,
	CONSTRAINT [PK_Abom] PRIMARY KEY CLUSTERED ([AB_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Abomv](
	[Abv_ID] [int] IDENTITY(1,1) NOT NULL,
	[Active] [bit] NULL,
	[IV_ID] [int] NULL,
	CONSTRAINT [PK_Abomv] PRIMARY KEY CLUSTERED ([Abv_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Ac_Title](
	[Ac_Title_ID] [int] IDENTITY(1,1) NOT NULL,
	[Ac_Title] [nvarchar](200) NULL,
	[Ac_IO] [int] NULL,
	[Entity] [int] NULL,
	[Entity_Name] [nvarchar](50) NULL,
	[Positive] [bit] NULL DEFAULT 1,
	[Real_IO] [bit] NULL,
	CONSTRAINT [PK_Ac_Title] PRIMARY KEY CLUSTERED ([Ac_Title_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Ac_Title_Combine](
	[ATC_ID] [int] IDENTITY(1,1) NOT NULL,
	[ATC_Name] [nvarchar](200) NULL,
	[Title_ID_0] [int] NULL,
	[Title_ID_1] [int] NULL,
	CONSTRAINT [PK_Ac_Title_Combine] PRIMARY KEY CLUSTERED ([ATC_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Access](
	[Access_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[File_Lib_ID] [int] NULL,
	[FI_ID] [bigint] NULL,
	[HR_ID] [int] NULL,
	[Access] [int] NULL,
	[LocalPath] [nvarchar](1000) NULL,
	[PC] [nvarchar](200) NULL,
	[Access_Time] [datetime] NULL,
	CONSTRAINT [PK_Access] PRIMARY KEY CLUSTERED ([Access_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Account_Delivery](
	[Delivery_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[TrackNo] [nvarchar](50) NULL,
	[Delivery_Date] [datetime] NULL,
	[Shiping_Date] [datetime] NULL,
	[LoadTime] [datetime] NULL,
	[Company_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[MixedCompany] [bit] NULL,
	[Sender_Remark] [nvarchar](500) NULL,
	[Abroad] [bit] NULL,
	[Mass] [bit] NULL,
	[IsReplenishment] [bit] NULL,
	[DT_ID] [int] NULL,
	[LC_ID] [int] NULL,
	[Dc_No] [nvarchar](200) NULL,
	[ETA] [int] NULL,
	[CheckNo] [nvarchar](100) NULL,
	[Contract_No] [nvarchar](200) NULL,
	[Driver] [nvarchar](50) NULL,
	[DriverTel] [nvarchar](50) NULL,
	[LicencePlateNo] [nvarchar](50) NULL,
	[TruckLeft] [bit] NULL,
	[Delivery_Remark] [nvarchar](500) NULL,
	[CF_Address] [nvarchar](200) NULL,
	[MixedCF] [bit] NULL,
	[Receiver_Remark] [nvarchar](500) NULL,
	[AWarehouse] [bit] NULL,
	[AW_ID] [int] NULL,
	[Editor] [int] NULL,
	[FeeMethod] [nvarchar](50) NULL,
	[Fee] [decimal](18, 4) NULL,
	[Arrive_Date] [datetime] NULL,
	[CF_ID] [int] NULL,
	[Done] [bit] NULL,
	[Part_Done] [bit] NULL,
	[Ac_Book_ID] [int] NULL,
	[Ac_Title_ID] [int] NULL,
	[SID] [bigint] NULL,
	[IsReturn] [bit] NULL,
	[IsBackUp] [bit] NULL,
	[EditorName] [nvarchar](50) NULL,
	[Insert_Time] [datetime] NULL,
	[Arrive_Ac_Book_ID] [int] NULL,
	[Arrive_Inventory_Type] [int] NULL,
	CONSTRAINT [PK_Account_Delivery] PRIMARY KEY CLUSTERED ([Delivery_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Account_Delivery_Sheet](
	[ADS_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Delivery_ID] [bigint] NULL,
	[CF_ID] [int] NULL,
	[Ac_Book_ID] [int] NULL,
	[Ac_Title_ID] [int] NULL,
	[SID] [bigint] NULL,
	[Done] [bit] NULL,
	[Arrive_Date] [datetime] NULL,
	[Arrive_Inventory_Type] [int] NULL,
	[Arrive_AW_ID] [int] NULL,
	[Arrive_Ac_Book_ID] [int] NULL,
	[Arrive_SID] [bigint] NULL,
	[op_Done_By] [int] NULL,
	[op_Done_Time] [datetime] NULL,
	CONSTRAINT [PK_Account_Delivery_Sheet] PRIMARY KEY CLUSTERED ([ADS_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Account_Pallet](
	[Pallet_ID] [int] IDENTITY(1,1) NOT NULL,
	[Bu_ID] [int] NULL,
	[Status_ID] [int] NULL,
	[Delivery_ID] [bigint] NULL,
	[PS_ID] [int] NULL,
	[Product_ID] [int] NULL,
	[Pallet_SerialNo] [nvarchar](100) NULL,
	[Pallet_Delivery_SerialNo] [int] NULL,
	[Pallet_Quantity] [decimal](19, 4) NULL,
	CONSTRAINT [PK_Account_Pallet] PRIMARY KEY CLUSTERED ([Pallet_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Account_Pallet_Inv](
	[LotID] [bigint] NULL,
	[PS_ID] [int] NULL,
	[Product_ID] [int] NULL,
	[Pallet_ID] [nvarchar](1000) NULL,
	[Qty] [decimal](19, 4) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Account_Sheet](
	[SID] [bigint] IDENTITY(1,1) NOT NULL,
	[IO] [int] NULL,
	[Date] [datetime] NULL,
	[Entity] [int] NULL,
	[Entity_Name] [nvarchar](200) NULL,
	[Title] [int] NULL,
	[RNo] [nvarchar](200) NULL,
	[Warehouse] [int] NULL,
	[Doer] [int] NULL,
	[Recorder] [int] NULL,
	[Quality] [int] NULL,
	[Remark] [nvarchar](200) NULL,
	[Account] [nvarchar](200) NULL,
	[WID] [int] NULL,
	[Ac_Book_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[RID] [bigint] NULL,
	[Audit] [bit] NULL,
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
	[Sub_Entity_ID] [int] NULL,
	[Sub_Entity_Name] [nvarchar](200) NULL,
	[Delivery_ID] [bigint] NULL,
	[IsRed] [bit] NULL,
	[NeedToSpecifyProgram] [bit] NULL,
	[Deleted] [bit] NULL,
	[DeletedBy] [int] NULL,
	[DeletedByName] [nvarchar](200) NULL,
	[Delete_Time] [datetime] NULL,
	[WM_ApplicationID] [int] NULL,
	[DSP_ID] [int] NULL,
	[MPIWC_ID] [bigint] NULL,
	CONSTRAINT [PK_Account_Sheet] PRIMARY KEY CLUSTERED ([SID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Account_Sheet_Combine](
	[ASC_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[ATC_ID] [int] NULL,
	[Ac_Book_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[WID] [int] NULL,
	[Remark] [nvarchar](200) NULL,
	CONSTRAINT [PK_Account_Sheet_Combine] PRIMARY KEY CLUSTERED ([ASC_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Account_Sheet_Combine_SID](
	[ASCS_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[ASC_ID] [bigint] NULL,
	[Seq] [int] NULL,
	[SID] [bigint] NULL,
	[Remark] [nvarchar](200) NULL,
	CONSTRAINT [PK_Account_Sheet_Combine_SID] PRIMARY KEY CLUSTERED ([ASCS_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Account_Storage_Inv](
	[IST_ID] [int] NULL,
	[LotID] [bigint] NULL,
	[Product_ID] [int] NULL,
	[PS_ID] [int] NULL,
	[Ac_Type] [int] NULL,
	[Bu_ID] [int] NULL,
	[Qty] [decimal](19, 4) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Account_Storage_Pallet_Inv](
	[IST_ID] [int] NULL,
	[Pallet_ID] [nvarchar](1000) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Account_Storage_Part2_Definition](
	[Bu_ID] [int] NOT NULL,
	[Table_Storage_Inv] [nvarchar](200) NULL,
	[Table_Storage_Account] [nvarchar](200) NULL,
	[IST_ID] [int] NULL,
	[Qty] [decimal](19, 4) NULL,
	[Sub_IST_ID] [int] NULL,
	CONSTRAINT [PK_Account_Storage_Part2_Definition] PRIMARY KEY CLUSTERED ([Bu_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Account_Storage_Part2_Inv](
	[ASI_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[IST_ID] [int] NULL,
	[Sub_IST_ID] [int] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[LotID] [bigint] NULL,
	[Qty] [decimal](19, 4) NULL,
	CONSTRAINT [PK_Account_Storage_Part2_Inv] PRIMARY KEY CLUSTERED ([ASI_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Account_Storage_Part2_IO](
	[ASA_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Ac_Date] [datetime] NULL,
	[Item_ID] [bigint] NULL,
	[IV_ID] [bigint] NULL,
	[Ac_ID] [bigint] NULL,
	[LotID] [bigint] NULL,
	[Qty] [decimal](19, 4) NULL,
	[Ist_ID] [bigint] NULL,
	[Sub_Ist_ID] [bigint] NULL,
	[Ac_IO] [int] NULL,
	[Company_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[Recorder] [int] NULL,
	[Source] [int] NULL,
	CONSTRAINT [PK_Account_Storage_Part2_IO] PRIMARY KEY CLUSTERED ([ASA_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Account_Storage_Part_Definition](
	[Bu_ID] [int] NOT NULL,
	[Table_Storage_Inv] [nvarchar](200) NULL,
	[Table_Storage_Account] [nvarchar](200) NULL,
	CONSTRAINT [PK_Account_Storage_Part_Definition] PRIMARY KEY CLUSTERED ([Bu_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Account_Storage_Part_IO](
	[ASA_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Ac_Date] [datetime] NULL,
	[Item_ID] [bigint] NULL,
	[IV_ID] [bigint] NULL,
	[Ac_ID] [bigint] NULL,
	[LotID] [bigint] NULL,
	[Qty] [decimal](19, 4) NULL,
	[Ist_ID] [bigint] NULL,
	[Ac_IO] [int] NULL,
	[Company_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[Recorder] [int] NULL,
	[Source] [int] NULL,
	CONSTRAINT [PK_Account_Storage_Part_IO] PRIMARY KEY CLUSTERED ([ASA_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Assembly_Line_Design](
	[Assembly_Line_Design_ID] [int] IDENTITY(1,1) NOT NULL,
	[Assembly_Line_Design_Name] [nvarchar](200) NULL,
	CONSTRAINT [PK_Assembly_Line_Design] PRIMARY KEY CLUSTERED ([Assembly_Line_Design_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Au_File](
	[FI_ID] [int] NULL,
	[File_Lib_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Audit](
	[Audit_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[File_Lib_ID] [int] NULL,
	[FI_ID] [bigint] NULL,
	[HR_ID] [int] NULL,
	CONSTRAINT [PK_Audit] PRIMARY KEY CLUSTERED ([Audit_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Auto_Bu_Account](
	[ABA_ID] [int] IDENTITY(1,1) NOT NULL,
	[Supplier_Bu_ID] [int] NULL,
	[Customer_Bu_ID] [int] NULL,
	CONSTRAINT [PK_Auto_Bu_Account] PRIMARY KEY CLUSTERED ([ABA_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[AW_Product_BOM](
	[WPS_ID] [int] IDENTITY(1,1) NOT NULL,
	[AW_ID] [int] NULL,
	[P_PS_ID] [int] NULL,
	[C_PS_ID] [int] NULL,
	[C_Qty] [decimal](19, 4) NULL,
	[Remark] [nvarchar](200) NULL,
	CONSTRAINT [PK_AW_Product_BOM] PRIMARY KEY CLUSTERED ([WPS_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[AW_Product_Format](
	[APF_ID] [int] IDENTITY(1,1) NOT NULL,
	[AW_ID] [int] NULL,
	[Product_ID] [int] NULL,
	[BackColor] [nvarchar](200) NULL,
	[ForeColor] [nvarchar](200) NULL,
	[FontBold] [bit] NULL,
	[FontItalic] [bit] NULL,
	[FontSize] [real] NULL,
	CONSTRAINT [PK_AW_Product_Format] PRIMARY KEY CLUSTERED ([APF_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Awarehouse](
	[AW_ID] [int] IDENTITY(1,1) NOT NULL,
	[Warehouse_ID] [int] NULL,
	[Company_ID] [int] NULL,
	[AW_Name] [nvarchar](200) NULL,
	CONSTRAINT [PK_Awarehouse] PRIMARY KEY CLUSTERED ([AW_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Awarehouse_Dep](
	[AW_ID] [int] NULL,
	[Department_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Bu](
	[Bu_ID] [int] IDENTITY(1,1) NOT NULL,
	[IO] [int] NULL,
	[Bu_Name] [nvarchar](200) NULL,
	[Company_ID] [int] NULL,
	[CC_ID] [int] NULL,
	[ID_Supplier] [int] NULL,
	[ID_Customer] [int] NULL,
	[ID_CF] [int] NULL,
	[Share_Bu_ID] [int] NULL,
	[Old_Bu_ID] [int] NULL,
	[Enabled] [bit] NULL,
	[Delegate_Bu_ID] [int] NULL,
	[Is_Wujin] [bit] NULL,
	CONSTRAINT [PK_Bu] PRIMARY KEY CLUSTERED ([Bu_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Bu_Ac](
	[Ac_Book_ID] [int] IDENTITY(1,1) NOT NULL,
	[Bu_ID] [int] NULL,
	[Company_ID] [int] NULL,
	[Name] [nvarchar](200) NULL,
	[Ac_Type] [int] NULL,
	[Ac_Table] [nvarchar](200) NULL,
	[Inv_Table] [nvarchar](200) NULL,
	[Active] [bit] NULL,
	[wujin] [bit] NULL,
	[StartDate] [datetime] NULL,
	[EndDate] [datetime] NULL,
	[op_StartDate] [datetime] NULL,
	[op_EndDate] [datetime] NULL,
	[Book_Year] [int] NULL,
	[RID] [bigint] NULL,
	[Remark] [nvarchar](200) NULL,
	CONSTRAINT [PK_Bu_Ac] PRIMARY KEY CLUSTERED ([Ac_Book_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Bu_Customer](
	[Customer_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[BigCustomer] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Bu_Dep](
	[Bu_Dep_ID] [int] IDENTITY(1,1) NOT NULL,
	[Bu_ID] [int] NULL,
	[Department_ID] [int] NULL,
	CONSTRAINT [PK_Bu_Dep] PRIMARY KEY CLUSTERED ([Bu_Dep_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Bu_Half](
	[Bu_ID] [int] NULL,
	[Item_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Bu_Part_Box_Basic](
	[SMLI_ID] [bigint] NOT NULL,
	[SMT_ID] [bigint] NULL,
	[SMM_ID] [bigint] NULL,
	[LotID] [bigint] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[Box_Name] [nvarchar](200) NULL,
	[No] [int] NULL,
	[ManuLot] [nvarchar](200) NULL,
	[Box_Qty] [decimal](19, 4) NULL,
	[Left_Qty] [decimal](19, 4) NULL,
	[Ist_ID] [int] NULL,
	[Sub_Ist_ID] [int] NULL,
	[Freezed] [bit] NULL,
	[Empty] [bit] NULL,
	CONSTRAINT [PK_Bu_Part_Box_Basic] PRIMARY KEY CLUSTERED ([SMLI_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Bu_Part_Box_Basic_IO](
	[IO_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[SMLI_ID] [bigint] NULL,
	[SMM_ID] [bigint] NULL,
	[SMT_ID] [bigint] NULL,
	[LotID] [bigint] NULL,
	[Ac_ID] [bigint] NULL,
	[Ac_IO] [int] NULL,
	[Qty] [decimal](19, 4) NULL,
	CONSTRAINT [PK_Bu_Part_Box_Basic_IO] PRIMARY KEY CLUSTERED ([IO_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Bu_Part_Box_Definition](
	[Bu_ID] [int] NOT NULL,
	[Bu_Part_Box_Basic] [nvarchar](200) NULL,
	[Bu_Part_Box_Middle] [nvarchar](200) NULL,
	[Bu_Part_Box_Top] [nvarchar](200) NULL,
	[Bu_Part_Box_Basic_IO] [nvarchar](200) NULL,
	[Bu_Part_Box_Middle_IO] [nvarchar](200) NULL,
	[Bu_Part_Box_Top_IO] [nvarchar](200) NULL,
	CONSTRAINT [PK_Bu_Part_Box_Definition] PRIMARY KEY CLUSTERED ([Bu_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Bu_Part_Box_Middle](
	[SMM_ID] [bigint] NOT NULL,
	[SMT_ID] [bigint] NULL,
	[LotID] [bigint] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[Box_Name] [nvarchar](200) NULL,
	[No] [int] NULL,
	[ManuLot] [nvarchar](200) NULL,
	[Box_Qty] [decimal](19, 4) NULL,
	[Left_Qty] [decimal](19, 4) NULL,
	[Ist_ID] [int] NULL,
	[Sub_Ist_ID] [int] NULL,
	[Freezed] [bit] NULL,
	[Empty] [bit] NULL,
	CONSTRAINT [PK_Bu_Part_Box_Middle] PRIMARY KEY CLUSTERED ([SMM_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Bu_Part_Box_Middle_IO](
	[IO_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[SMLI_ID] [bigint] NULL,
	[SMM_ID] [bigint] NULL,
	[SMT_ID] [bigint] NULL,
	[LotID] [bigint] NULL,
	[Ac_ID] [bigint] NULL,
	[Ac_IO] [int] NULL,
	[Qty] [decimal](19, 4) NULL,
	CONSTRAINT [PK_Bu_Part_Box_Middle_IO] PRIMARY KEY CLUSTERED ([IO_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Bu_Part_Box_Top](
	[SMT_ID] [bigint] NOT NULL,
	[LotID] [bigint] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[Box_Name] [nvarchar](200) NULL,
	[No] [int] NULL,
	[ManuLot] [nvarchar](200) NULL,
	[Box_Qty] [decimal](19, 4) NULL,
	[Left_Qty] [decimal](19, 4) NULL,
	[Ist_ID] [int] NULL,
	[Sub_Ist_ID] [int] NULL,
	[Freezed] [bit] NULL,
	[Empty] [bit] NULL,
	CONSTRAINT [PK_Bu_Part_Box_Top] PRIMARY KEY CLUSTERED ([SMT_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Bu_Part_Box_Top_IO](
	[IO_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[SMLI_ID] [bigint] NULL,
	[SMM_ID] [bigint] NULL,
	[SMT_ID] [bigint] NULL,
	[LotID] [bigint] NULL,
	[Ac_ID] [bigint] NULL,
	[Ac_IO] [int] NULL,
	[Qty] [decimal](19, 4) NULL,
	CONSTRAINT [PK_Bu_Part_Box_Top_IO] PRIMARY KEY CLUSTERED ([IO_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Bu_W_Ac](
	[Ac_Book_ID] [int] NULL,
	[Warehouse_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[CB](
	[BU_ID] [int] NULL,
	[CC_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[CC](
	[CC_ID] [int] IDENTITY(1,1) NOT NULL,
	[CC_Name] [nvarchar](200) NULL,
	[Company_ID] [int] NULL,
	[CC_Enabled] [int] NULL,
	[Pay_Union] [int] NULL,
	CONSTRAINT [PK_CC] PRIMARY KEY CLUSTERED ([CC_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[CF_AW](
	[CF_ID] [int] NOT NULL,
	[AW_ID] [int] NULL,
	[StartMonth] [datetime] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[CF_Base](
	[CFB_ID] [int] IDENTITY(1,1) NOT NULL,
	[CF_Base_Name] [nvarchar](200) NULL,
	[CF_ID] [int] NULL,
	CONSTRAINT [PK_CF_Base] PRIMARY KEY CLUSTERED ([CFB_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[CF_Base_Program](
	[CFBP_ID] [int] IDENTITY(1,1) NOT NULL,
	[CFB_ID] [int] NULL,
	[Program_ID] [int] NULL,
	CONSTRAINT [PK_CF_Base_Program] PRIMARY KEY CLUSTERED ([CFBP_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[CheckInventory](
	[CI_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[CI_Name] [nvarchar](100) NULL,
	[Ac_Type] [int] NULL,
	[Bu_ID] [int] NULL,
	[Warehouse_ID] [int] NULL,
	[WC_ID] [int] NULL,
	[CheckDate] [datetime] NULL,
	[Editor] [int] NULL,
	[Editor_name] [nvarchar](50) NULL,
	[Insert_Time] [datetime] NULL,
	[Selected] [bit] NULL,
	[InLine] [bit] NULL,
	[Frozen] [bit] NULL,
	[FronzenBy] [int] NULL,
	[FrozenTime] [datetime] NULL,
	CONSTRAINT [PK_CheckInventory] PRIMARY KEY CLUSTERED ([CI_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[CheckInventoryItem](
	[CII_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[CI_ID] [bigint] NULL,
	[No] [int] NULL,
	[Ist_ID] [int] NULL,
	[Sub_Ist_ID] [int] NULL,
	[StoreArea] [nvarchar](100) NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[Product_ID] [int] NULL,
	[PS_ID] [int] NULL,
	[Item_Version] [nvarchar](50) NULL,
	[PS_Version] [nvarchar](50) NULL,
	[Item_ID_PS] [int] NULL,
	[Item_PS] [nvarchar](100) NULL,
	[Status_ID] [smallint] NULL,
	[LotID] [bigint] NULL,
	[ManuLotNo] [nvarchar](100) NULL,
	[PackageN] [decimal](18, 4) NULL,
	[SinglePackageQty] [decimal](18, 4) NULL,
	[DiscreteQty] [decimal](18, 4) NULL,
	[SingleWeight] [decimal](18, 4) NULL,
	[Qty] [decimal](18, 4) NULL,
	[IsCounting] [bit] NULL,
	[IsSame] [bit] NULL,
	[CheckerName] [nvarchar](50) NULL,
	[Insert_Time] [datetime] NULL,
	[Remark] [ntext] NULL,
	[Deleted] [bit] NULL,
	[DeletedByName] [nvarchar](50) NULL,
	[DeletedTime] [datetime] NULL,
	CONSTRAINT [PK_CheckInventoryItem] PRIMARY KEY CLUSTERED ([CII_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[CheckInventoryLot](
	[CIL_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[CI_ID] [bigint] NULL,
	[CII_ID] [bigint] NULL,
	[LotID] [bigint] NULL,
	[Bu_ID] [int] NULL,
	[Ac_Type] [int] NULL,
	[IV_ID] [int] NULL,
	[Ist_ID] [int] NULL,
	[LotStatus_ID] [int] NULL,
	[LotDate] [datetime] NULL,
	[LotNo] [nvarchar](50) NULL,
	[Qty] [decimal](18, 4) NULL,
	CONSTRAINT [PK_CheckInventoryLot] PRIMARY KEY CLUSTERED ([CIL_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Cii](
	[CII_ID] [int] IDENTITY(1,1) NOT NULL,
	[CI_ID] [int] NULL,
	[PS_ID] [int] NULL,
	[TaxRate] [decimal](10, 4) NULL,
	[Price] [decimal](19, 4) NULL,
	[MoneyPlusTax] [decimal](19, 4) NULL,
	[Qty] [decimal](19, 4) NULL,
	[Product_ID] [int] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[Money] [decimal](19, 4) NULL,
	[Remark] [ntext] NULL,
	[Tax] [decimal](18, 4) NULL,
	[Abstract] [nvarchar](max) NULL,
	[Invoice_Item_Name] [nvarchar](200) NULL,
	[Invoice_Item_No] [nvarchar](200) NULL,
	[Invoice_Item_Spec] [nvarchar](200) NULL,
	[Item_Unit] [nvarchar](200) NULL,
	[Currency] [int] NULL,
	CONSTRAINT [PK_Cii] PRIMARY KEY CLUSTERED ([CII_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Company](
	[Company_ID] [int] IDENTITY(1,1) NOT NULL,
	[Company_Chinese_Name] [nvarchar](200) NULL,
	[Company_English_Name] [nvarchar](200) NULL,
	[Brief] [nvarchar](200) NULL,
	[Company_Enabled] [bit] NULL,
	[Company_Address] [nvarchar](200) NULL,
	[Company_Fax] [nvarchar](200) NULL,
	[Company_PostNo] [nvarchar](50) NULL,
	[Company_Telephone] [nvarchar](200) NULL,
	[FileDB] [nvarchar](50) NULL,
	[FileHostIP] [nvarchar](200) NULL,
	[FileHostPort] [nvarchar](50) NULL,
	[FileHostPW] [nvarchar](50) NULL,
	[PV_Table] [nvarchar](200) NULL,
	[Share_Company] [int] NULL,
	CONSTRAINT [PK_Company] PRIMARY KEY CLUSTERED ([Company_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Cu_Invoice](
	[CI_ID] [int] IDENTITY(1,1) NOT NULL,
	[Invoice_Limit] [bigint] NULL,
	[Pay_Status] [int] NULL DEFAULT 0,
	[CI_Date] [datetime] NULL,
	[CF_ID] [int] NULL,
	[Company_ID] [int] NULL,
	[CI_Type] [int] NULL,
	[CI_MoneyPlusTax] [decimal](19, 4) NULL,
	[CI_No] [nvarchar](200) NULL,
	[Bu_ID] [int] NULL,
	[SubjectCompany_ID] [int] NULL,
	[Customer_ID] [int] NULL,
	[Ci_Remark] [nvarchar](max) NULL,
	[SubjectCC_ID] [int] NULL,
	[Expect_Pay_Date] [datetime] NULL,
	[CI_Money] [decimal](19, 4) NULL,
	[CI_Tax] [decimal](18, 4) NULL,
	[op_Date] [datetime] NULL,
	[CF_Name] [nvarchar](200) NULL,
	[CFB_ID] [int] NULL,
	[CI_Name] [nvarchar](200) NULL,
	[Editor] [int] NULL,
	[Editor_Name] [nvarchar](200) NULL,
	[Insert_Time] [datetime] NULL,
	[Payed_Money] [decimal](19, 4) NULL,
	[Program_ID] [int] NULL,
	CONSTRAINT [PK_Cu_Invoice] PRIMARY KEY CLUSTERED ([CI_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Cu_Pay](
	[CP_ID] [int] IDENTITY(1,1) NOT NULL,
	[Pay_Date] [datetime] NULL,
	[CF_ID] [int] NULL,
	[Company_ID] [int] NULL,
	[Pay_Money] [decimal](19, 4) NULL,
	[Is_Acceptance] [bit] NULL,
	[Acceptance_Due_Date] [datetime] NULL,
	[Acceptance_No] [nvarchar](200) NULL,
	[Associated_Invoice_Sum] [decimal](18, 4) NULL,
	[Bu_ID] [int] NULL,
	[Currency] [int] NULL,
	[Customer_ID] [int] NULL,
	[Remark] [ntext] NULL,
	CONSTRAINT [PK_Cu_Pay] PRIMARY KEY CLUSTERED ([CP_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Cu_Pay_Status](
	[cps_ID] [int] NOT NULL,
	[cp_status] [nvarchar](50) NULL,
	CONSTRAINT [PK_Cu_Pay_Status] PRIMARY KEY CLUSTERED ([cps_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Cu_Pay_Invoice](
	[CP_CI_ID] [int] IDENTITY(1,1) NOT NULL,
	[PI_Money] [decimal](19, 4) NULL,
	[CI_ID] [int] NULL,
	[CP_ID] [int] NULL,
	[CC_Remark] [nvarchar](max) NULL,
	CONSTRAINT [PK_Cu_Pay_Invoice] PRIMARY KEY CLUSTERED ([CP_CI_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Cu_Pm](
	[Cu_PM_ID] [int] IDENTITY(1,1) NOT NULL,
	[CF_PM_NO] [int] NULL,
	[CF_ID] [int] NULL,
	[Program_ID] [int] NULL,
	CONSTRAINT [PK_Cu_Pm] PRIMARY KEY CLUSTERED ([Cu_PM_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Cu_Pr](
	[CPR_ID] [int] IDENTITY(1,1) NOT NULL,
	[ContractPriceIncludeTax] [int] NULL,
	[MaxPayDays_Invoiced] [int] NULL,
	[PricePlusTax] [decimal](19, 4) NULL,
	[CF_ID] [int] NULL,
	[BackupPlusTax] [decimal](18, 4) NULL,
	[Product_ID] [int] NULL,
	[Price] [decimal](19, 4) NULL,
	[TaxRate] [decimal](10, 4) NULL,
	[PS_ID] [int] NULL,
	[EffectiveDate] [datetime] NULL,
	[ExpireDate] [datetime] NULL,
	[SamplePrice] [decimal](19, 4) NULL,
	[SamplePricePlusTax] [decimal](19, 4) NULL,
	[Program_ID] [int] NULL,
	[Currency] [int] NULL,
	[Bu_ID] [int] NULL,
	CONSTRAINT [PK_Cu_Pr] PRIMARY KEY CLUSTERED ([CPR_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[cu_pr_his](
	[PricePlusTax] [decimal](19, 4) NULL,
	[BackUpPlusTax] [decimal](18, 4) NULL,
	[CF_ID] [int] NULL,
	[Price] [decimal](19, 4) NULL,
	[TaxRate] [decimal](10, 4) NULL,
	[EffectiveDate] [datetime] NULL,
	[ExpireDate] [datetime] NULL,
	[ContractPriceIncludeTax] [decimal](19, 4) NULL,
	[PS_ID] [int] NULL,
	[Product_ID] [int] NULL,
	[SamplePrice] [decimal](19, 4) NULL,
	[SamplePricePlusTax] [decimal](19, 4) NULL,
	[Program_ID] [int] NULL,
	[Bu_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Currency](
	[CID] [int] IDENTITY(1,1) NOT NULL,
	[Currency] [nvarchar](200) NULL,
	[Symbol] [nvarchar](200) NULL,
	[RMB_Rate] [decimal](19, 4) NULL,
	CONSTRAINT [PK_Currency] PRIMARY KEY CLUSTERED ([CID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Customer](
	[Customer_ID] [int] IDENTITY(1,1) NOT NULL,
	[Customer_Chinese_Name] [nvarchar](200) NULL,
	[Customer_English_Name] [nvarchar](200) NULL,
	[Company_ID] [int] NULL,
	[Customer_Logo] [image] NULL,
	[Customer_Remark] [nvarchar](max) NULL,
	[Customer_WebSite] [nvarchar](200) NULL,
	CONSTRAINT [PK_Customer] PRIMARY KEY CLUSTERED ([Customer_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Customer_Facility](
	[CF_ID] [int] IDENTITY(1,1) NOT NULL,
	[OutInvDays] [int] NULL,
	[BelongToRaldatec] [bit] NULL,
	[CF_Currency] [int] NULL,
	[Customer_ID] [int] NULL,
	[CF_Chinese_Name] [nvarchar](200) NULL,
	[CF_English_Name] [nvarchar](200) NULL,
	[CF_Country] [int] NULL,
	[CF_Address] [nvarchar](200) NULL,
	[Invoice_Pay_Days] [int] NULL,
	[NameHelperPY] [nvarchar](200) NULL,
	CONSTRAINT [PK_Customer_Facility] PRIMARY KEY CLUSTERED ([CF_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Dep_Service_Company](
	[DSC_ID] [int] IDENTITY(1,1) NOT NULL,
	[Department_ID] [int] NULL,
	[Company_ID] [int] NULL,
	CONSTRAINT [PK_Dep_Service_Company] PRIMARY KEY CLUSTERED ([DSC_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Department](
	[Department_ID] [int] IDENTITY(1,1) NOT NULL,
	[Department_Name] [nvarchar](200) NULL,
	[Company_ID] [int] NULL,
	[Hide] [bit] NULL,
	[Department_Description] [nvarchar](max) NULL,
	[Department_English_Name] [nvarchar](200) NULL,
	[IsVirtual] [bit] NULL,
	[Subgroup] [int] NULL,
	[Dep_Level] [int] NULL,
	[Settle_Bu_ID] [int] NULL,
	[Dep_Level_No] [nvarchar](200) NULL,
	[Dep_Order] [int] NULL,
	[File_Lib_ID] [int] NULL,
	[Personal_Documents] [int] NULL,
	[Root] [int] NULL,
	CONSTRAINT [PK_Department] PRIMARY KEY CLUSTERED ([Department_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[DS_Item_Income](
	[DII_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Bu_ID] [int] NULL,
	[Company_ID] [int] NULL,
	[Supplier_ID] [int] NULL,
	[Supplier_Name] [nvarchar](200) NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[SML_ID] [bigint] NULL,
	[DSIM_ID] [bigint] NULL,
	[WSS_Case] [int] NULL,
	[DII_Status] [int] NULL,
	[DIS_ID] [int] NULL,
	[DII_Date] [datetime] NULL,
	[DII_LotNo] [nvarchar](200) NULL,
	[DII_Unit] [nvarchar](200) NULL,
	[DII_Qty] [decimal](19, 4) NULL,
	[DII_SingleQty] [decimal](19, 4) NULL,
	[DII_Package_Qty] [decimal](19, 4) NULL,
	[Discrete_Qty] [decimal](19, 4) NULL,
	[DII_Remark] [nvarchar](max) NULL,
	[IBS_ID] [int] NULL,
	[IBS_N1] [decimal](19, 4) NULL,
	[IBS_N2] [decimal](19, 4) NULL,
	[IBS_N3] [decimal](19, 4) NULL,
	[IBS_Total_Qty] [decimal](19, 4) NULL,
	[DII_Commited_BySupplier] [bit] NULL,
	[DII_Commited_By_Who] [int] NULL,
	[DII_Warehouse_Manager] [int] NULL,
	[DII_Logis_Accept] [bit] NULL,
	[DII_Logis_Accept_By_Who] [int] NULL,
	[DII_Logis_Accept_By_Who_Name] [nvarchar](200) NULL,
	[DII_Logis_Accept_Date] [datetime] NULL,
	[DII_Logis_Accept_Time] [datetime] NULL,
	[Income_Check_Man_HR_ID] [int] NULL,
	[Income_Check_Man_HR_Name] [nvarchar](200) NULL,
	[Income_Check_Report_Commited] [bit] NULL,
	[Income_Check_Report_Commited_By_Who] [int] NULL,
	[Income_Check_Report_Commited_By_Who_Name] [nvarchar](200) NULL,
	[Income_Check_Report_Commited_Time] [datetime] NULL,
	[Income_Check_Report_Commited_Remark] [nvarchar](max) NULL,
	[Income_Check_Report_Done_Time] [datetime] NULL,
	[Income_Check_Report_Sample_Qty] [decimal](19, 4) NULL,
	[Income_Check_Result_Good] [bit] NULL,
	[Income_Check_Result_Good_Description] [nvarchar](200) NULL,
	[Tech_NGReview_Need] [bit] NULL,
	[Tech_NGReview_Done] [bit] NULL,
	[Tech_NGReview_Done_By_Who] [int] NULL,
	[Tech_NGReview_Done_By_Who_Name] [nvarchar](200) NULL,
	[Tech_NGReview_Done_Time] [datetime] NULL,
	[Tech_NGReview_Done_OP_Time] [datetime] NULL,
	[Tech_NGReview_NG_Handle_Way] [int] NULL,
	[Tech_NGReview_NG_Handle_Way_Description] [nvarchar](200) NULL,
	[Tech_NGReview_Remark] [nvarchar](max) NULL,
	[DII_Rework_Require] [bit] NULL,
	[DII_Reworked] [bit] NULL,
	[DII_Reworked_Done_Time] [datetime] NULL,
	[Outer_Done] [bit] NULL,
	[Outer_Done_Time] [datetime] NULL,
	[Logis_Warehouse_Accept_Commited] [bit] NULL,
	[Logis_Warehouse_Accept_Commited_By_Who] [int] NULL,
	[Logis_Warehouse_Accept_Commited_By_Who_Name] [nvarchar](200) NULL,
	[Logis_Warehouse_Accept_Commited_Time] [datetime] NULL,
	[Logis_Warehouse_Accept_Qty] [decimal](19, 4) NULL,
	[Logis_Warehouse_Accept_Remark] [nvarchar](max) NULL,
	[Logis_Warehouse_Accept_Time] [datetime] NULL,
	[Logis_Warehouse_Accept_W_Man_HR_ID] [int] NULL,
	[Logis_Warehouse_Accept_W_Man_HR_Name] [nvarchar](200) NULL,
	[Logis_Warehouse_All_Sent] [bit] NULL,
	[Warehouse_Accounted] [bit] NULL,
	[Deleted] [bit] NULL,
	[Deleted_By_Who] [int] NULL,
	[Deleted_Time] [datetime] NULL,
	CONSTRAINT [PK_DS_Item_Income] PRIMARY KEY CLUSTERED ([DII_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[DS_Item_Income_Item](
	[DIII_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[DII_ID] [bigint] NULL,
	[Bu_ID] [int] NULL,
	[Supplier_ID] [int] NULL,
	[SMT_ID] [bigint] NULL,
	[SMM_ID] [bigint] NULL,
	[SMLI_ID] [bigint] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[No] [int] NULL,
	[Box_Name] [nvarchar](200) NULL,
	[Box_Qty] [decimal](19, 4) NULL,
	[ManuLot] [nvarchar](200) NULL,
	[ManuDate] [datetime] NULL,
	[LotID] [bigint] NULL,
	[Code] [nvarchar](200) NULL,
	[DIIS] [bigint] NULL,
	[WarehouseIn] [bit] NULL,
	CONSTRAINT [PK_DS_Item_Income_Item] PRIMARY KEY CLUSTERED ([DIII_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[DS_Item_Income_List](
	[DSII_ID] [int] IDENTITY(1,1) NOT NULL,
	[No] [int] NULL,
	CONSTRAINT [PK_DS_Item_Income_List] PRIMARY KEY CLUSTERED ([DSII_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[DS_Item_Income_Manifest](
	[DSIM_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[DSIM_No] [nvarchar](200) NULL,
	[Supplier_ID] [int] NULL,
	[Supplier_Name] [nvarchar](200) NULL,
	[Supplier_Contact] [nvarchar](200) NULL,
	[Supplier_Contact_Tel] [nvarchar](200) NULL,
	[Source_Address] [nvarchar](200) NULL,
	[Des_Address] [nvarchar](200) NULL,
	[Logis_Company] [nvarchar](200) NULL,
	[Logis_Contact] [nvarchar](200) NULL,
	[Logis_Tel] [nvarchar](200) NULL,
	[Logis_No] [nvarchar](200) NULL,
	[Logis_Send_Time] [datetime] NULL,
	[Logis_Hours] [decimal](19, 4) NULL,
	[RALDATEC_Contact] [nvarchar](200) NULL,
	[RALDATEC_Contact_Tel] [nvarchar](200) NULL,
	[Remark] [nvarchar](max) NULL,
	CONSTRAINT [PK_DS_Item_Income_Manifest] PRIMARY KEY CLUSTERED ([DSIM_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[DS_Item_Income_POI](
	[DIP_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[DII_ID] [bigint] NULL,
	[POI_ID] [bigint] NULL,
	[POI_Due_Date] [datetime] NULL,
	[POI_Qty] [decimal](19, 4) NULL,
	[DII_Date] [datetime] NULL,
	[DII_Qty] [decimal](19, 4) NULL,
	[Link_Qty] [decimal](19, 4) NULL,
	CONSTRAINT [PK_DS_Item_Income_POI] PRIMARY KEY CLUSTERED ([DIP_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[DS_Item_Income_Send](
	[DIIS_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Sender] [int] NULL,
	[Sender_Name] [nvarchar](200) NULL,
	[Company_ID] [int] NULL,
	[Send_Time] [datetime] NULL,
	[Done_Time] [datetime] NULL,
	[OP_Done] [bit] NULL,
	CONSTRAINT [PK_DS_Item_Income_Send] PRIMARY KEY CLUSTERED ([DIIS_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[DT](
	[DT_ID] [int] IDENTITY(1,1) NOT NULL,
	[Delivery] [nvarchar](200) NULL,
	CONSTRAINT [PK_DT] PRIMARY KEY CLUSTERED ([DT_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[EditMsg](
	[EM_ID] [int] IDENTITY(1,1) NOT NULL,
	[ObID] [int] NULL,
	[ContentID] [bigint] NULL,
	[IDCol] [nvarchar](200) NULL,
	[IDVal] [bigint] NULL,
	[SubIDCol] [nvarchar](200) NULL,
	[SubIDVal] [bigint] NULL,
	[Field] [nvarchar](200) NULL,
	[FieldAlias] [nvarchar](200) NULL,
	[OLDValue] [nvarchar](200) NULL,
	[DML] [nvarchar](200) NULL,
	[OPer] [int] NULL,
	[OPIP] [nvarchar](200) NULL,
	[OPPC] [nvarchar](200) NULL,
	[DT] [nvarchar](200) NULL,
	[OP_Time] [datetime] NULL,
	CONSTRAINT [PK_EditMsg] PRIMARY KEY CLUSTERED ([EM_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ERP_Adm](
	[Adm_ID] [int] IDENTITY(1,1) NOT NULL,
	[Adm_PW] [nvarchar](200) NULL,
	CONSTRAINT [PK_ERP_Adm] PRIMARY KEY CLUSTERED ([Adm_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[ERP_Module](
	[EM_ID] [int] IDENTITY(1,1) NOT NULL,
	[EM_Name] [nvarchar](200) NULL,
	[Min_EMV_ID] [int] NULL,
	CONSTRAINT [PK_ERP_Module] PRIMARY KEY CLUSTERED ([EM_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[FA_IO](
	[FAT_ID] [int] NULL,
	[FA_IO] [nvarchar](200) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[FA_Source](
	[FAI_ID] [int] NULL,
	[Item_Source] [nvarchar](200) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Facility_Type](
	[Facility_Type_ID] [int] IDENTITY(1,1) NOT NULL,
	[Facility_Type] [nvarchar](200) NULL,
	CONSTRAINT [PK_Facility_Type] PRIMARY KEY CLUSTERED ([Facility_Type_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[FacilityDefinition](
	[ID] [int] IDENTITY(1,1) NOT NULL,
	[Facility_Definition] [nvarchar](200) NULL,
	[Facility_Definition_No] [nvarchar](200) NULL,
	[Facility_Supplier] [nvarchar](200) NULL,
	[Facility_Type] [int] NULL,
	[Facility_Usage] [nvarchar](200) NULL,
	[Remark] [ntext] NULL,
	CONSTRAINT [PK_FacilityDefinition] PRIMARY KEY CLUSTERED ([ID] ASC)
) ON [PRIMARY]
GO

-- Company.LoadFacilityDefinition reads the definitions FacilityDefinition.Save writes under this name.
CREATE VIEW [dbo].[Facility_Definition] AS SELECT * FROM [dbo].[FacilityDefinition]
GO

CREATE TABLE [dbo].[FAS_Title](
	[FAS_ID] [int] IDENTITY(1,1) NOT NULL,
	[FAS_Title] [nvarchar](200) NULL,
	CONSTRAINT [PK_FAS_Title] PRIMARY KEY CLUSTERED ([FAS_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[FC_Company](
	[FCC_ID] [int] IDENTITY(1,1) NOT NULL,
	[FC_ID] [int] NULL,
	[Company_ID] [int] NULL,
	CONSTRAINT [PK_FC_Company] PRIMARY KEY CLUSTERED ([FCC_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Fi_Program_Type](
	[FPT_ID] [int] IDENTITY(1,1) NOT NULL,
	[FPT_Name] [nvarchar](200) NULL,
	CONSTRAINT [PK_Fi_Program_Type] PRIMARY KEY CLUSTERED ([FPT_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Fi_Standard_Product](
	[Fi_Standard_Product_Developing_Status] [int] NULL,
	[Fi_Standard_Product_Type] [int] NULL,
	[Product_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Fi_Standard_Product_Developing_Status](
	[FSPD_ID] [int] IDENTITY(1,1) NOT NULL,
	[Fi_Standard_Product_Developing_Status] [int] NULL,
	CONSTRAINT [PK_Fi_Standard_Product_Developing_Status] PRIMARY KEY CLUSTERED ([FSPD_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Fi_Standard_Product_Type](
	[FiPT_ID] [int] IDENTITY(1,1) NOT NULL,
	[TypeName] [nvarchar](200) NULL,
	[Obsolete] [int] NULL,
	CONSTRAINT [PK_Fi_Standard_Product_Type] PRIMARY KEY CLUSTERED ([FiPT_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[File_Lib](
	[File_Lib_ID] [int] IDENTITY(1,1) NOT NULL,
	[Deleted] [bit] NULL,
	[Db_Name] [nvarchar](200) NULL,
	[File_Lib_Type_ID] [int] NULL,
	[Owner_ID] [int] NULL,
	[Lib_Name] [nvarchar](200) NULL,
	[Root_FI_ID] [int] NULL,
	CONSTRAINT [PK_File_Lib] PRIMARY KEY CLUSTERED ([File_Lib_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[File_lib_Storage](
	[FLS_ID] [int] IDENTITY(1,1) NOT NULL,
	[File_Lib_ID] [int] NULL,
	[FileHost_ID] [int] NULL,
	[FileDB] [nvarchar](200) NULL,
	CONSTRAINT [PK_File_lib_Storage] PRIMARY KEY CLUSTERED ([FLS_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[File_Limit_Folder](
	[FLF_ID] [int] IDENTITY(1,1) NOT NULL,
	[FI_ID] [int] NULL,
	[File_Lib_ID] [int] NULL,
	[HR_ID] [int] NULL,
	[Access] [int] NULL,
	CONSTRAINT [PK_File_Limit_Folder] PRIMARY KEY CLUSTERED ([FLF_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[File_Share_Folder](
	[FSF_ID] [int] IDENTITY(1,1) NOT NULL,
	[FI_ID] [int] NULL,
	[File_Lib_ID] [int] NULL,
	[HR_ID] [int] NULL,
	[Access] [int] NULL,
	CONSTRAINT [PK_File_Share_Folder] PRIMARY KEY CLUSTERED ([FSF_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[FileData](
	[FD_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[FV_ID] [bigint] NULL,
	[Data] [varbinary](max) NULL,
	CONSTRAINT [PK_FileData] PRIMARY KEY CLUSTERED ([FD_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[FileHost](
	[FileHost_ID] [int] IDENTITY(1,1) NOT NULL,
	[FileHostIP] [nvarchar](200) NULL,
	[FileHostPort] [nvarchar](50) NULL,
	[FileHostPW] [nvarchar](50) NULL,
	CONSTRAINT [PK_FileHost] PRIMARY KEY CLUSTERED ([FileHost_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Financial_Center](
	[FC_ID] [int] IDENTITY(1,1) NOT NULL,
	[FC_Name] [nvarchar](200) NULL,
	CONSTRAINT [PK_Financial_Center] PRIMARY KEY CLUSTERED ([FC_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[FM_Fun](
	[Fun_ID] [int] IDENTITY(1,1) NOT NULL,
	[Fun_Name] [nvarchar](200) NULL,
	[FM_ID] [int] NULL,
	CONSTRAINT [PK_FM_Fun] PRIMARY KEY CLUSTERED ([Fun_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[FM_Module](
	[FM_ID] [int] IDENTITY(1,1) NOT NULL,
	[Fun_Module] [nvarchar](200) NULL,
	CONSTRAINT [PK_FM_Module] PRIMARY KEY CLUSTERED ([FM_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[FM_Permit](
	[FP_ID] [int] IDENTITY(1,1) NOT NULL,
	[HR_ID] [int] NULL,
	[Fun_ID] [int] NULL,
	[FA_Scope_ID] [int] NULL,
	[XID] [int] NULL,
	[xIDCol] [nvarchar](200) NULL,
	[xIDValue] [decimal](19, 4) NULL,
	[Enabled] [bit] NULL,
	[Permit] [bit] NULL,
	CONSTRAINT [PK_FM_Permit] PRIMARY KEY CLUSTERED ([FP_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[FM_xScope](
	[Fun_ID] [int] NULL,
	[xIDCol] [nvarchar](200) NULL,
	[ExQueryIDCol] [nvarchar](200) NULL,
	[ExQueryString] [nvarchar](max) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[FV](
	[FV_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Length] [bigint] NULL,
	[FileDB] [nvarchar](200) NULL,
	[OriginalPath] [nvarchar](200) NULL,
	[FI_ID] [bigint] NULL,
	[FileHostIP] [nvarchar](200) NULL,
	[FLS_ID] [bigint] NULL,
	[FV] [int] NULL,
	[FV_Remark] [nvarchar](max) NULL,
	[LastAccessTime] [datetime] NULL,
	[OriAccessTime] [datetime] NULL,
	[OriAttribArchive] [bit] NULL,
	[OriAttribHide] [bit] NULL,
	[OriAttribReadonly] [bit] NULL,
	[OriCreateTime] [datetime] NULL,
	[OriginalPC] [nvarchar](200) NULL,
	[OriIP] [nvarchar](200) NULL,
	[OriMac] [nvarchar](200) NULL,
	[OriModifyTime] [datetime] NULL,
	[Small] [bit] NULL,
	[UpdateTime] [datetime] NULL,
	[UploaderName] [nvarchar](200) NULL,
	[Abstract] [nvarchar](max) NULL,
	[File_Lib_ID] [int] NULL,
	[Old_FV] [bigint] NULL,
	CONSTRAINT [PK_FV] PRIMARY KEY CLUSTERED ([FV_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[General_Structure](
	[CIV_ID] [int] NULL,
	[GS_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Group_Company](
	[Group_Company_Name] [nvarchar](200) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[GS_PS](
	[GS_ID] [int] IDENTITY(1,1) NOT NULL,
	[PS_ID] [int] NULL,
	CONSTRAINT [PK_GS_PS] PRIMARY KEY CLUSTERED ([GS_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[HR](
	[HR_ID] [int] IDENTITY(1,1) NOT NULL,
	[HR_Name] [nvarchar](200) NULL,
	[HR_Telephone] [nvarchar](200) NULL,
	[HR_Cellphone] [nvarchar](200) NULL,
	[HR_Email] [nvarchar](200) NULL,
	[HR_Photo] [image] NULL,
	CONSTRAINT [PK_HR] PRIMARY KEY CLUSTERED ([HR_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[HR_Adm](
	[HR_Adm_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[HR_ID] [int] NULL,
	[Department_ID] [int] NULL,
	[Role_ID] [bigint] NULL,
	[Prime] [bit] NULL,
	[Prime_Bu_ID] [int] NULL,
	CONSTRAINT [PK_HR_Adm] PRIMARY KEY CLUSTERED ([HR_Adm_ID] ASC)
) ON [PRIMARY]
GO

-- The invoicing states of a sale by quantity (Sale_Value.S_Invoice / S_Qty_Invoice 0 none, 1 part, 2 all, 3 over),
-- named as the open-sales lists show them (开票: 未开票, 部分开票, 已开票, 过量开票).
CREATE TABLE [dbo].[Invoice_Status](
	[IS_ID] [int] NOT NULL,
	[Is_status] [nvarchar](50) NULL,
	CONSTRAINT [PK_Invoice_Status] PRIMARY KEY CLUSTERED ([IS_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Item](
	[Item_ID] [int] IDENTITY(1,1) NOT NULL,
	[Item] [nvarchar](200) NULL,
	[Item_Name] [nvarchar](200) NULL,
	[Item_English_Name] [nvarchar](200) NULL,
	[Item_DrawNo] [nvarchar](200) NULL,
	[Item_Specification] [nvarchar](200) NULL,
	[Item_Spec2] [nvarchar](200) NULL,
	[Item_Version] [nvarchar](50) NULL,
	[IV_ID] [int] NULL,
	[Item_Type_ID] [int] NULL,
	[Item_Color] [nvarchar](50) NULL,
	[Item_Material] [nvarchar](50) NULL,
	[Item_Unit] [nvarchar](200) NULL,
	[Item_Unit2] [nvarchar](200) NULL,
	[Item_Unit_Exchange] [float] NULL,
	[Item_Unit_Integer] [bit] NULL,
	[Item_Make_Buy] [nvarchar](50) NULL,
	[Warehouse_ID] [int] NULL,
	[Item_Remark] [nvarchar](max) NULL,
	[Company_ID] [int] NULL,
	[Item_Product_ID] [int] NULL,
	[KisCode] [nvarchar](50) NULL,
	[Item_Net_Weight] [decimal](18, 4) NULL,
	[Item_Package_Weight] [decimal](18, 4) NULL,
	[Item_Package_Net_Weight] [decimal](18, 4) NULL,
	[Item_Package_Unit] [decimal](18, 4) NULL,
	[Quality_Guarantee_Days] [int] NULL,
	[Item_Alias] [nvarchar](200) NULL,
	[Class1] [nvarchar](200) NULL,
	[Class2] [nvarchar](200) NULL,
	[Class3] [nvarchar](200) NULL,
	[Paper] [nvarchar](200) NULL,
	[Drawer] [int] NULL,
	[Standard] [nvarchar](200) NULL,
	[Grades] [nvarchar](200) NULL,
	[Title] [int] NULL,
	CONSTRAINT [PK_Item] PRIMARY KEY CLUSTERED ([Item_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Item_Assist](
	[Item_ID] [int] NULL,
	[PItem_ID] [int] NULL,
	[Qty] [decimal](19, 4) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Item_Box_Style](
	[IBS_ID] [int] NOT NULL,
	[IBS_Name] [nvarchar](200) NULL,
	[IBS_Layer] [int] NULL,
	[Layer1] [nvarchar](200) NULL,
	[Layer2] [nvarchar](200) NULL,
	[Layer3] [nvarchar](200) NULL,
	CONSTRAINT [PK_Item_Box_Style] PRIMARY KEY CLUSTERED ([IBS_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Item_Image](
	[Exist] [int] NULL,
	[Image] [nvarchar](200) NULL,
	[Img_Description] [nvarchar](max) NULL,
	[Img_ID] [int] NULL,
	[Img_Name] [nvarchar](200) NULL,
	[Item_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Item_Info_Audit](
	[IA_ID] [int] IDENTITY(1,1) NOT NULL,
	[Item_ID] [int] NULL,
	[Initor] [int] NULL,
	[Init_Time] [datetime] NULL,
	[Audit_Done] [bit] NULL,
	[Done_Time] [datetime] NULL,
	CONSTRAINT [PK_Item_Info_Audit] PRIMARY KEY CLUSTERED ([IA_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Item_Info_Audit_HR](
	[IAH_ID] [int] IDENTITY(1,1) NOT NULL,
	[IA_ID] [int] NULL,
	[HR_ID] [int] NULL,
	[Accepted] [bit] NULL,
	[Accept_Time] [datetime] NULL,
	CONSTRAINT [PK_Item_Info_Audit_HR] PRIMARY KEY CLUSTERED ([IAH_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Item_Rework](
	[RI_ID] [int] IDENTITY(1,1) NOT NULL,
	[Company_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[Item_ID] [int] NULL,
	[Insert_Time] [datetime] NULL,
	CONSTRAINT [PK_Item_Rework] PRIMARY KEY CLUSTERED ([RI_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Item_Storage](
	[Ist_ID] [int] IDENTITY(1,1) NOT NULL,
	[Ist_Name] [nvarchar](200) NULL,
	[Ist_No] [nvarchar](200) NULL,
	[Bu_ID] [int] NULL,
	[Ac_Type] [int] NULL,
	[Obsolete] [bit] NULL,
	[Mark] [int] NULL,
	[Sub_Ist_ID] [int] NULL,
	CONSTRAINT [PK_Item_Storage] PRIMARY KEY CLUSTERED ([Ist_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Item_Storage_Layout](
	[ISL_ID] [int] IDENTITY(1,1) NOT NULL,
	[Layout_Name] [nvarchar](200) NULL,
	CONSTRAINT [PK_Item_Storage_Layout] PRIMARY KEY CLUSTERED ([ISL_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Item_Storage_Layout_Item](
	[ISL_ID] [int] NULL,
	[IST_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Item_Storage_Sub](
	[Sub_Ist_ID] [int] IDENTITY(1,1) NOT NULL,
	[Ist_ID] [int] NULL,
	[Ist_Name] [nvarchar](200) NULL,
	[Bu_ID] [int] NULL,
	[Ist_Deleted] [bit] NULL,
	CONSTRAINT [PK_Item_Storage_Sub] PRIMARY KEY CLUSTERED ([Sub_Ist_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Item_Type](
	[Item_Type_ID] [int] IDENTITY(1,1) NOT NULL,
	[Item_Type_Name] [nvarchar](200) NULL,
	[Item_Type_Description] [nvarchar](200) NULL,
	[Is_Equip_Type] [bit] NULL,
	[Is_WuJin_Type] [bit] NULL,
	CONSTRAINT [PK_Item_Type] PRIMARY KEY CLUSTERED ([Item_Type_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Item_Version](
	[IV_ID] [int] IDENTITY(1,1) NOT NULL,
	[Item_ID] [int] NULL,
	[Item_Version] [nvarchar](200) NULL,
	[IV_EffectiveDate] [datetime] NULL,
	CONSTRAINT [PK_Item_Version] PRIMARY KEY CLUSTERED ([IV_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[LC](
	[LC_ID] [int] IDENTITY(1,1) NOT NULL,
	[LC_Name] [nvarchar](200) NULL,
	[EasyTracking] [bit] NULL,
	[EasyTracking_Url] [nvarchar](500) NULL,
	CONSTRAINT [PK_LC] PRIMARY KEY CLUSTERED ([LC_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Listp](
	[LID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Lists](
	[Plan_Type_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[LID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Login](
	[Login_ID] [int] IDENTITY(1,1) NOT NULL,
	[HR_ID] [int] NULL,
	[Role_ID] [int] NULL,
	[Department_ID] [int] NULL,
	[Password] [nvarchar](200) NULL,
	[Initial_PW] [bit] NULL,
	[RemLoginPassword] [bit] NULL,
	[Date_Limit] [int] NULL,
	[DL_Unit] [nvarchar](200) NULL,
	[RecordInsert] [bit] NULL,
	[RecordUpdate] [bit] NULL,
	[RecordDelete] [bit] NULL,
	[FileReadScope] [int] NULL,
	[FileModifyScope] [int] NULL,
	[FileDeleteScope] [int] NULL,
	[FolderReadScope] [int] NULL,
	[MyDoc] [bigint] NULL,
	[MySent] [bigint] NULL,
	[PageShowEnabled] [bit] NULL,
	[PageNumber] [int] NULL,
	[ShowExt] [bit] NULL,
	[PPP_Accum_Start_Date] [datetime] NULL,
	[CCC_Default_Only_Public] [bit] NULL,
	[BindIP] [nvarchar](200) NULL,
	[BindMac] [nvarchar](200) NULL,
	[File_ShowHide] [bit] NULL,
	CONSTRAINT [PK_Login] PRIMARY KEY CLUSTERED ([Login_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[LoginActive](
	[ActiveID] [int] IDENTITY(1,1) NOT NULL,
	[Active] [bit] NULL,
	[IP] [nvarchar](200) NULL,
	[Login_ID] [int] NULL,
	[HR_ID] [int] NULL,
	[Mac] [nvarchar](200) NULL,
	[PC] [nvarchar](200) NULL,
	[LoginTime] [datetime] NULL,
	CONSTRAINT [PK_LoginActive] PRIMARY KEY CLUSTERED ([ActiveID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[LoginLog](
	[LID] [int] IDENTITY(1,1) NOT NULL,
	[Company_ID] [int] NULL,
	[Department_ID] [int] NULL,
	[HR_ID] [int] NULL,
	[IO] [int] NULL,
	[IP] [nvarchar](200) NULL,
	[Login_ID] [int] NULL,
	[Mac] [nvarchar](200) NULL,
	[PC] [nvarchar](200) NULL,
	[Role_ID] [int] NULL,
	CONSTRAINT [PK_LoginLog] PRIMARY KEY CLUSTERED ([LID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[LoginPC](
	[LPID] [int] IDENTITY(1,1) NOT NULL,
	[IP] [nvarchar](200) NULL,
	[PC] [nvarchar](200) NULL,
	[Active] [bit] NULL,
	[LoginTime] [datetime] NULL,
	[User_Name] [nvarchar](200) NULL,
	[Program_PC] [bit] NULL,
	CONSTRAINT [PK_LoginPC] PRIMARY KEY CLUSTERED ([LPID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Logistics_Fee_Price_Type](
	[CLO_PT_ID] [int] IDENTITY(1,1) NOT NULL,
	[CLO_Price_Type] [nvarchar](50) NULL,
	CONSTRAINT [PK_Logistics_Fee_Price_Type] PRIMARY KEY CLUSTERED ([CLO_PT_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Logistics_Sheet_Item](
	[CLOD_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Delivery_ID] [bigint] NULL,
	[Title] [nvarchar](100) NULL,
	[CLO_PT_ID] [int] NULL,
	[Price] [decimal](18, 4) NULL,
	[Qty] [int] NULL,
	[Item_Value] [decimal](18, 4) NULL,
	[Remark] [nvarchar](500) NULL,
	[Fee_Date] [datetime] NULL,
	CONSTRAINT [PK_Logistics_Sheet_Item] PRIMARY KEY CLUSTERED ([CLOD_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Lot](
	[LotID] [bigint] IDENTITY(1,1) NOT NULL,
	[LotNo] [nvarchar](200) NULL,
	[LotDate] [datetime] NULL,
	[LotStatus_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[LotEndDate] [datetime] NULL,
	[LotQty] [decimal](19, 4) NULL,
	[LotBu_ID] [int] NULL,
	[LotAc_Book_ID] [int] NULL,
	[LotSID] [bigint] NULL,
	[Source_ID] [bigint] NULL,
	[Des_ID] [bigint] NULL,
	[LotDescription] [nvarchar](200) NULL,
	[Source_Name] [nvarchar](200) NULL,
	[In_Title_ID] [int] NULL,
	[ManuLotNo] [nvarchar](200) NULL,
	[Source_LotID] [int] NULL,
	CONSTRAINT [PK_Lot] PRIMARY KEY CLUSTERED ([LotID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[LotPrint](
	[LP_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[LotID] [bigint] NULL,
	[Printer_Name] [nvarchar](200) NULL,
	[PrintTime] [datetime] NULL,
	CONSTRAINT [PK_LotPrint] PRIMARY KEY CLUSTERED ([LP_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[LotStatus](
	[LotStatus_ID] [int] IDENTITY(1,1) NOT NULL,
	[LotStatus] [nvarchar](200) NULL,
	[Outside] [int] NULL,
	CONSTRAINT [PK_LotStatus] PRIMARY KEY CLUSTERED ([LotStatus_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[MPI](
	[Bu_ID] [int] NULL,
	[MPI_Date] [datetime] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[MPI_Quantity] [decimal](19, 4) NULL,
	[Product_ID] [int] NULL,
	[PS_ID] [int] NULL,
	[Deleted] [bit] NULL DEFAULT 0
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[MPI_FollowUpDefine](
	[Bu_ID] [int] NULL,
	[MPI_FUD_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[MPI_FollowUpDefine_Product](
	[MPI_FUD_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[MPI_WC](
	[MPIWC_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Bu_ID] [int] NULL,
	[WC_ID] [int] NULL,
	[PShift_ID] [int] NULL,
	[Shift_No] [nvarchar](200) NULL,
	[MPI_Date] [datetime] NULL,
	[Product_ID] [int] NULL,
	[PS_ID] [int] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[MPI_Quantity] [decimal](19, 4) NULL,
	[MPI_Remark] [nvarchar](max) NULL,
	[Deleted] [bit] NULL,
	CONSTRAINT [PK_MPI_WC] PRIMARY KEY CLUSTERED ([MPIWC_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[MPI_WC_Option](
	[Bu_ID] [int] NOT NULL,
	[Select_PS_Name] [int] NULL,
	CONSTRAINT [PK_MPI_WC_Option] PRIMARY KEY CLUSTERED ([Bu_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[MPIWC_ISS](
	[MI_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[MIS_ID] [bigint] NULL,
	[Bu_ID] [int] NULL,
	[WC_ID] [int] NULL,
	[MPIWC_ID] [bigint] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[LotID] [bigint] NULL,
	[LotNo] [nvarchar](200) NULL,
	[Ist_ID] [int] NULL,
	[Sub_Ist_ID] [int] NULL,
	[Qty] [decimal](19, 4) NULL,
	[Unit] [nvarchar](200) NULL,
	[SMT_ID] [bigint] NULL,
	[SMM_ID] [bigint] NULL,
	[SMLI_ID] [bigint] NULL,
	[No] [int] NULL,
	[Box_Name] [nvarchar](200) NULL,
	[ISS_Moment] [datetime] NULL,
	[Issuer] [int] NULL,
	[Issuer_name] [nvarchar](200) NULL,
	[Accepted] [bit] NULL,
	[Accepted_Moment] [datetime] NULL,
	CONSTRAINT [PK_MPIWC_ISS] PRIMARY KEY CLUSTERED ([MI_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[MPIWC_ISS_Sheet](
	[MIS_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Bu_ID] [int] NULL,
	[WC_ID] [int] NULL,
	[MPIWC_ID] [bigint] NULL,
	[ISS_Moment] [datetime] NULL,
	[Issuer] [int] NULL,
	[Issuer_name] [nvarchar](200) NULL,
	[Accepted] [bit] NULL,
	[Accepted_Moment] [datetime] NULL,
	CONSTRAINT [PK_MPIWC_ISS_Sheet] PRIMARY KEY CLUSTERED ([MIS_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Msg](
	[Msg_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Msg_Type] [int] NULL,
	[Sender] [bigint] NULL,
	[Sender_IP] [nvarchar](50) NULL,
	[Sender_Name] [nvarchar](50) NULL,
	[Title] [nvarchar](200) NULL,
	[Important] [bit] NULL,
	[Receipt] [bit] NULL,
	[Msg_Text] [nvarchar](max) NULL,
	[Msg] [nvarchar](max) NULL,
	[Compressed] [bit] NULL,
	[Compress_Msg] [varbinary](max) NULL,
	[Send_Time] [datetime] NULL,
	CONSTRAINT [PK_Msg] PRIMARY KEY CLUSTERED ([Msg_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[MsgReader](
	[MR_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Msg_ID] [bigint] NOT NULL,
	[Receiver] [bigint] NULL,
	[ReceiverName] [nvarchar](50) NULL,
	CONSTRAINT [PK_MsgReader] PRIMARY KEY CLUSTERED ([MR_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[NR](
	[NR_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[File_Lib_ID] [int] NULL,
	[FI_ID] [bigint] NULL,
	[HR_ID] [int] NULL,
	CONSTRAINT [PK_NR] PRIMARY KEY CLUSTERED ([NR_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[NR_File](
	[FI_ID] [int] NULL,
	[File_Lib_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Org](
	[ID] [int] IDENTITY(1,1) NOT NULL,
	[PID] [int] NULL,
	[CID] [int] NULL,
	[Company_ID] [int] NULL,
	[OrderID] [int] NULL,
	CONSTRAINT [PK_Org] PRIMARY KEY CLUSTERED ([ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[P_Equip_Prototype](
	[PEP_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Bu_ID] [int] NULL,
	[Facility_Type_ID] [int] NULL,
	[Company_ID] [int] NULL,
	[PEP_Capability] [nvarchar](200) NULL,
	[PEP_Name] [nvarchar](200) NULL,
	[PEP_Remark] [nvarchar](max) NULL,
	[PEP_ShowName] [nvarchar](200) NULL,
	[PEP_Spec] [nvarchar](200) NULL,
	CONSTRAINT [PK_P_Equip_Prototype] PRIMARY KEY CLUSTERED ([PEP_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[P_PWC](
	[Item_ID] [int] NULL,
	[PID] [int] NULL,
	[WC_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[P_WC](
	[WC_ID] [int] IDENTITY(1,1) NOT NULL,
	[WC_Name] [nvarchar](200) NULL,
	[Bu_ID] [int] NULL,
	[Company_ID] [int] NULL,
	CONSTRAINT [PK_P_WC] PRIMARY KEY CLUSTERED ([WC_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[P_WC_Ac](
	[WC_ID] [int] NOT NULL,
	[Ac_Table] [nvarchar](200) NULL,
	CONSTRAINT [PK_P_WC_Ac] PRIMARY KEY CLUSTERED ([WC_ID] ASC)
) ON [PRIMARY]
GO

-- The production lines' ledger a line's P_WC_Ac row names (Ac_Table): frmRealIssuanceV2.Save_Iss books each issue into it.
CREATE TABLE [dbo].[Ac_WC](
	[Ac_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Ac_Date] [datetime] NULL,
	[Ac_IO] [int] NULL,
	[Ac_Title_ID] [int] NULL,
	[Ac_Quantity] [decimal](19, 4) NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[LotID] [bigint] NULL,
	[ACLotNo] [nvarchar](200) NULL,
	[Ac_Entity] [bigint] NULL,
	[Ac_Entity_Name] [nvarchar](200) NULL,
	[Ac_Unit] [nvarchar](200) NULL,
	[Recorder] [int] NULL,
	[Description] [nvarchar](max) NULL,
	[MPIWC_ID] [bigint] NULL,
	[WC_ID] [int] NULL,
	CONSTRAINT [PK_Ac_WC] PRIMARY KEY CLUSTERED ([Ac_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Package](
	[Package_ID] [int] IDENTITY(1,1) NOT NULL,
	[Package_Quantity] [decimal](19, 4) NULL,
	CONSTRAINT [PK_Package] PRIMARY KEY CLUSTERED ([Package_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Package_Bom](
	[Package_ID] [int] NULL,
	[Item_ID] [int] NULL,
	[PBOM_Quantity] [decimal](19, 4) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[PartScanOut](
	[PSO_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Ac_Title_ID] [int] NULL,
	[Entity_ID] [int] NULL,
	[Entity_Name] [nvarchar](200) NULL,
	[Bu_ID] [int] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[LotID] [bigint] NULL,
	[Qty] [decimal](19, 4) NULL,
	[Ist_ID] [int] NULL,
	[Sub_Ist_ID] [int] NULL,
	[SMT_ID] [bigint] NULL,
	[SMM_ID] [bigint] NULL,
	[SMLI_ID] [bigint] NULL,
	[Ac_ID] [bigint] NULL,
	[Iss_Moment] [datetime] NULL,
	CONSTRAINT [PK_PartScanOut] PRIMARY KEY CLUSTERED ([PSO_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[PFT](
	[FI_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Company_ID] [smallint] NULL,
	[Department_ID] [smallint] NULL,
	[Program_ID] [int] NULL,
	[Folder] [bigint] NULL,
	[FF] [bit] NULL,
	[ShortCut] [bit] NULL,
	[Des_Lib_ID] [bigint] NULL,
	[Des_File] [bigint] NULL,
	[Name] [nvarchar](200) NULL,
	[Ext] [nvarchar](200) NULL,
	[Active_FV] [bigint] NULL,
	[Creater] [int] NULL,
	[CreationTime] [datetime] NULL,
	[ReadScope] [smallint] NULL,
	[ModifyScope] [smallint] NULL,
	[DeleteScope] [smallint] NULL,
	[AccessPassword] [nvarchar](200) NULL,
	[Ref_Count] [smallint] NULL,
	[KeyWord] [nvarchar](200) NULL,
	[Deleted] [bit] NULL,
	[Deleter] [int] NULL,
	[DeleteTime] [datetime] NULL,
	[File_Remark] [nvarchar](200) NULL,
	[Hide] [bit] NULL,
	[NetPath] [nvarchar](200) NULL,
	[F_Hide] [bit] NULL,
	[Old_FI] [bigint] NULL,
	[File_Lib_ID] [int] NULL,
	[NodeID] [hierarchyid] NULL,
	[New_ID] [bigint] NULL,
	[Old_ID] [bigint] NULL,
	[File_Data_Missed] [bit] NULL,
	[Real_Deleted] [bit] NULL,
	[CreaterName] [nvarchar](200) NULL,
	[Shared] [bit] NULL,
	[Limited] [bit] NULL,
	CONSTRAINT [PK_PFT] PRIMARY KEY CLUSTERED ([FI_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Phrase](
	[Phrase_ID] [int] IDENTITY(1,1) NOT NULL,
	[Phrase_Name] [nvarchar](200) NULL,
	CONSTRAINT [PK_Phrase] PRIMARY KEY CLUSTERED ([Phrase_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[PM_PD](
	[PM_PD_ID] [int] IDENTITY(1,1) NOT NULL,
	[Program_ID] [int] NULL,
	[Product_ID] [int] NULL,
	[No] [int] NULL,
	[Plan_Include] [bit] NULL,
	[CF_PM_No] [nvarchar](200) NULL,
	CONSTRAINT [PK_PM_PD] PRIMARY KEY CLUSTERED ([PM_PD_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[PPP](
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[PPP_Date] [datetime] NULL,
	[PPP_Quantity] [decimal](19, 4) NULL,
	[Deleted] [bit] NULL DEFAULT 0
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[PPP_Supplier](
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[PPP_Date] [datetime] NULL,
	[PPP_Quantity] [decimal](19, 4) NULL,
	[Deleted] [bit] NULL DEFAULT 0
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Product](
	[Product_ID] [int] IDENTITY(1,1) NOT NULL,
	[Program_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[Product_Chinese_Name] [nvarchar](200) NULL,
	[Product_English_Name] [nvarchar](200) NULL,
	[Product_PartNo] [nvarchar](200) NULL,
	[Product_Description] [nvarchar](max) NULL,
	[Product_DrawNo] [nvarchar](50) NULL,
	[Product_Customer_DrawNo] [nvarchar](200) NULL,
	[Product_Version] [nvarchar](200) NULL,
	[Product_status] [int] NULL,
	[Item_ID] [int] NULL,
	[Package_ID] [int] NULL,
	[MPT_ID] [int] NULL,
	[Use_Exist_Product] [bit] NULL,
	[PID] [int] NULL,
	[Phrase_ID] [int] NULL,
	[Designer] [int] NULL,
	[editor] [int] NULL,
	[Abb] [nvarchar](200) NULL,
	[Product_Remark] [nvarchar](max) NULL,
	[Share] [bit] NULL,
	[Audit] [bit] NULL,
	[Current_PS] [int] NULL,
	[Paper_Storage_Position] [nvarchar](200) NULL,
	[RALDATEC_PartNo] [nvarchar](200) NULL,
	[Car_Code] [nvarchar](200) NULL,
	[CF_PName] [nvarchar](200) NULL,
	[Certificate_Product_Name] [nvarchar](200) NULL,
	[Certificate_Product_Name_Remark] [nvarchar](max) NULL,
	[stp_id] [int] NULL,
	[P_KIsCODE] [nvarchar](50) NULL,
	[Assembly_Line_Design_ID] [int] NULL,
	[ID] [int] NULL,
	[Product_Name] [nvarchar](200) NULL,
	CONSTRAINT [PK_Product] PRIMARY KEY CLUSTERED ([Product_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Product_BBP](
	[BBP] [nvarchar](200) NULL,
	[Company_ID] [int] NULL,
	[PS_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Program](
	[Program_ID] [int] IDENTITY(1,1) NOT NULL,
	[Company_ID] [int] NULL,
	[Program_Name] [nvarchar](200) NULL,
	[Customer_ID] [int] NULL,
	[CD_ID] [int] NULL,
	[Program_Status] [int] NULL,
	[Start_Date] [datetime] NULL,
	[Manager] [int] NULL,
	[Program_Phrase] [int] NULL,
	[Bu_ID] [int] NULL,
	[CF_ID] [int] NULL,
	[Pm_Code] [nvarchar](50) NULL,
	[Program_Contact_Person] [nvarchar](200) NULL,
	[Program_Delivery_Plant] [nvarchar](200) NULL,
	[Program_BillTo] [nvarchar](200) NULL,
	[Root] [int] NULL,
	[Remark] [ntext] NULL,
	[ZenleVo] [int] NULL,
	[CarType] [nvarchar](200) NULL,
	CONSTRAINT [PK_Program] PRIMARY KEY CLUSTERED ([Program_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[PS_Version](
	[PS_ID] [int] IDENTITY(1,1) NOT NULL,
	[Product_ID] [int] NULL,
	[PS_Version] [nvarchar](200) NULL,
	[IV_ID] [int] NULL,
	[PS_Table] [nvarchar](200) NULL,
	[PS_EffectiveDate] [datetime] NULL,
	[Version_Description] [nvarchar](max) NULL,
	[Active] [bit] NULL,
	[Dirty] [bit] NULL,
	CONSTRAINT [PK_PS_Version] PRIMARY KEY CLUSTERED ([PS_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[PShift](
	[PShift_ID] [int] IDENTITY(1,1) NOT NULL,
	[Shift_Name] [nvarchar](200) NULL,
	CONSTRAINT [PK_PShift] PRIMARY KEY CLUSTERED ([PShift_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Purchase_Value](
	[PV_ID] [int] IDENTITY(1,1) NOT NULL,
	[Supplier_ID] [int] NULL,
	[P_Qty] [decimal](19, 4) NULL,
	[RecDate] [datetime] NULL,
	[Item_ID] [int] NULL,
	[P_Price] [decimal](19, 4) NULL,
	[P_Date] [datetime] NULL,
	[P_Value] [decimal](19, 4) NULL,
	[Ac_IO] [smallint] NULL,
	[Bu_ID] [int] NULL,
	[Company_ID] [int] NULL,
	[LotID] [bigint] NULL,
	[Ac_Book_ID] [int] NULL,
	[Ac_ID] [bigint] NULL,
	[P_Invoice] [nvarchar](200) NULL,
	[P_PriceNoTax] [decimal](19, 4) NULL,
	[P_ValueNoTax] [decimal](19, 4) NULL,
	CONSTRAINT [PK_Purchase_Value] PRIMARY KEY CLUSTERED ([PV_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[QRQC_Org](
	[QO_ID] [int] IDENTITY(1,1) NOT NULL,
	[QO_Name] [nvarchar](200) NULL,
	[Group_Type] [int] NULL,
	[Department_ID] [int] NULL,
	[Leader_HR_ID] [int] NULL,
	CONSTRAINT [PK_QRQC_Org] PRIMARY KEY CLUSTERED ([QO_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[QRQC_Org_Line_Warehouser](
	[HR_ID] [int] NULL,
	[QO_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Role](
	[Role_ID] [int] IDENTITY(1,1) NOT NULL,
	[Role] [nvarchar](200) NULL,
	[Description] [nvarchar](200) NULL,
	[Department_ID] [int] NULL,
	[IsMaster] [bit] NULL,
	[Telephone] [nvarchar](200) NULL,
	[Cellphone] [nvarchar](200) NULL,
	[Email] [nvarchar](200) NULL,
	CONSTRAINT [PK_Role] PRIMARY KEY CLUSTERED ([Role_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[SafeInv](
	[Cal_Type] [int] NULL,
	[Bu_ID] [int] NULL,
	[Deleted] [bit] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[Safe_Abso_Max] [decimal](19, 4) NULL,
	[Safe_Abso_Min] [decimal](19, 4) NULL,
	[Safe_Days_Max] [int] NULL,
	[Safe_Days_Min] [int] NULL,
	[Deleted_Time] [datetime] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Sale_Need_Plan](
	[SP_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[SPM_ID] [bigint] NULL,
	[Product_ID] [int] NULL,
	[PS_ID] [int] NULL,
	[InvBy20] [bigint] NULL,
	[OnWayBy20] [bigint] NULL,
	[FutureInBy20] [bigint] NULL,
	[FutureOutBy20] [bigint] NULL,
	[InvEnd] [bigint] NULL,
	[PlanQty] [bigint] NULL,
	[InsertTime] [datetime] NULL,
	[LastUpdateTime] [datetime] NULL,
	[Deleted] [bit] NULL,
	[DeletedTime] [datetime] NULL,
	[SP_Remark] [nvarchar](200) NULL,
	CONSTRAINT [PK_Sale_Need_Plan] PRIMARY KEY CLUSTERED ([SP_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Sale_Need_Plan_Month](
	[SPM_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Company_ID] [int] NULL,
	[Plan_Year] [int] NULL,
	[Plan_Month] [int] NULL,
	[Bu_ID] [int] NULL,
	[Editor] [int] NULL,
	[Editor_Name] [nvarchar](200) NULL,
	[Create_Time] [datetime] NULL,
	[LastUpdateTime] [datetime] NULL,
	[Released] [bit] NULL,
	[ReleasedTime] [datetime] NULL,
	[Deleted] [bit] NULL,
	[DeletedTime] [datetime] NULL,
	[Product_ID] [int] NULL,
	[PS_ID] [int] NULL,
	[Ac_Date] [datetime] NULL,
	[Ac_IO] [smallint] NULL,
	[Ac_Quantity] [decimal](24, 4) NULL,
	[LotStatus_ID] [smallint] NULL,
	CONSTRAINT [PK_Sale_Need_Plan_Month] PRIMARY KEY CLUSTERED ([SPM_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Sale_Report](
	[SR_ID] [int] IDENTITY(1,1) NOT NULL,
	[Company_ID] [int] NULL,
	[AW_ID] [int] NULL,
	[CC_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[Ac_Book_ID] [int] NULL,
	[SR_Year] [int] NULL,
	[SR_Month] [int] NULL,
	[SR_Type] [int] NULL,
	[Product_Data] [nvarchar](max) NULL,
	[Currency_List] [nvarchar](200) NULL,
	[Editor] [int] NULL,
	[Editor_Name] [nvarchar](50) NULL,
	[Insert_Time] [datetime] NULL,
	CONSTRAINT [PK_Sale_Report] PRIMARY KEY CLUSTERED ([SR_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Sale_Report_Col_Des](
	[ID] [int] IDENTITY(1,1) NOT NULL,
	[Col_Name] [nvarchar](200) NULL,
	[Col_Des] [nvarchar](max) NULL,
	CONSTRAINT [PK_Sale_Report_Col_Des] PRIMARY KEY CLUSTERED ([ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Sale_Report_Sub](
	[SRS_ID] [int] IDENTITY(1,1) NOT NULL,
	[SR_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[CC_ID] [int] NULL,
	[Company_ID] [int] NULL,
	CONSTRAINT [PK_Sale_Report_Sub] PRIMARY KEY CLUSTERED ([SRS_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Sale_Value](
	[SV_ID] [int] IDENTITY(1,1) NOT NULL,
	[S_Date] [datetime] NULL,
	[CF_ID] [int] NULL,
	[PS_ID] [int] NULL,
	[Ac_Title_ID] [bigint] NULL,
	[Ac_IO] [smallint] NULL,
	[S_Qty] [int] NULL,
	[Program_ID] [int] NULL,
	[S_Invoice] [tinyint] NULL,
	[Bu_ID] [int] NULL,
	[Product_ID] [int] NULL,
	[Ac_Book_ID] [int] NULL,
	[Delivery_ID] [bigint] NULL,
	[S_ValuePlusTax] [decimal](18, 4) NULL,
	[Sub_Entity_Name] [nvarchar](200) NULL,
	[S_Value] [decimal](18, 4) NULL,
	[Item_ID] [int] NULL,
	[S_Real_Invoiced_Qty] [int] NULL,
	[Invoice_Item_Spec] [nvarchar](200) NULL,
	[Ac_ID] [bigint] NULL,
	[S_Price] [decimal](18, 4) NULL,
	[Customer_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[S_TaxRate] [decimal](18, 4) NULL,
	[Currency] [int] NULL,
	[Checked] [bit] NULL,
	[Invoice_Item_Name] [nvarchar](200) NULL,
	[Company_ID] [int] NULL,
	[CF_Name] [nvarchar](200) NULL,
	[SID] [bigint] NULL,
	[Payed] [tinyint] NULL,
	[Invoice_Item_No] [nvarchar](200) NULL,
	[opDate] [datetime] NULL,
	[S_PriceTax] [decimal](18, 4) NULL,
	[PayDate] [datetime] NULL,
	[S_ValueTax] [decimal](18, 4) NULL,
	[Editor] [int] NULL,
	[Editor_Name] [nvarchar](200) NULL,
	[IsTemp] [bit] NULL,
	[S_PricePlusTax] [decimal](18, 4) NULL,
	[SV_LotID] [bigint] NULL,
	[SV_LotTable] [nvarchar](200) NULL,
	[Account_Sheet_Table] [nvarchar](200) NULL,
	[RecDate] [datetime] NULL,
	[Sub_Entity_ID] [int] NULL,
	[Check_OP_Editor] [int] NULL,
	[Check_OP_Editor_Name] [nvarchar](200) NULL,
	[Check_OP_Time] [datetime] NULL,
	[SV_Remark] [nvarchar](max) NULL,
	[AW_ID] [int] NULL,
	[CPO_ID] [int] NULL,
	[CPOI_ID] [int] NULL,
	[CPOI_Qty] [decimal](18, 4) NULL,
	[Delivery_Qty] [decimal](18, 4) NULL,
	[Left_Qty] [decimal](18, 4) NULL,
	[Pallet_ID] [int] NULL,
	[RID] [int] NULL,
	[S_Qty_Invoice] [tinyint] NULL,
	CONSTRAINT [PK_Sale_Value] PRIMARY KEY CLUSTERED ([SV_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Sheet_Template](
	[ST_ID] [int] IDENTITY(1,1) NOT NULL,
	[CF_ID] [int] NULL,
	[Template_Name] [nvarchar](200) NULL,
	[Bu_ID] [int] NULL,
	[Company_ID] [int] NULL,
	[Deleted] [bit] NULL,
	[Editor] [int] NULL,
	[Insert_Time] [datetime] NULL,
	CONSTRAINT [PK_Sheet_Template] PRIMARY KEY CLUSTERED ([ST_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Sheet_Template_Item](
	[STI_ID] [int] IDENTITY(1,1) NOT NULL,
	[ST_ID] [int] NULL,
	[No] [int] NULL,
	[PS_ID] [int] NULL,
	CONSTRAINT [PK_Sheet_Template_Item] PRIMARY KEY CLUSTERED ([STI_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[SMR](
	[MR_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Company_ID] [int] NULL,
	[Year] [int] NULL,
	[Month] [int] NULL,
	[Title] [nvarchar](200) NULL,
	CONSTRAINT [PK_SMR] PRIMARY KEY CLUSTERED ([MR_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[SMR_CC](
	[MR_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[CC_ID] [int] NULL,
	[Company_ID] [int] NULL,
	[Year] [int] NULL,
	[Month] [int] NULL,
	[Title] [nvarchar](200) NULL,
	CONSTRAINT [PK_SMR_CC] PRIMARY KEY CLUSTERED ([MR_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[SMR_CC_Item](
	[MRI_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[MR_ID] [int] NULL,
	[Supplier_ID] [int] NULL,
	[LNotPay] [decimal](19, 4) NULL,
	[LNotInvoice] [decimal](19, 4) NULL,
	[LNotP_I] [decimal](19, 4) NULL,
	[MPQ] [decimal](19, 4) NULL,
	[MPV] [decimal](19, 4) NULL,
	[MPayable] [decimal](19, 4) NULL,
	[MInvoice] [decimal](19, 4) NULL,
	[MPay] [decimal](19, 4) NULL,
	[MNotPay] [decimal](19, 4) NULL,
	[MNotInvoice] [decimal](19, 4) NULL,
	[MNotP_I] [decimal](19, 4) NULL,
	[YPV] [decimal](19, 4) NULL,
	[YInvoice] [decimal](19, 4) NULL,
	[YPay] [decimal](19, 4) NULL,
	[Remark] [ntext] NULL,
	CONSTRAINT [PK_SMR_CC_Item] PRIMARY KEY CLUSTERED ([MRI_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[SMR_Item](
	[MRI_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[MR_ID] [int] NULL,
	[Supplier_ID] [int] NULL,
	[LNotPay] [decimal](19, 4) NULL,
	[LNotInvoice] [decimal](19, 4) NULL,
	[LNotP_I] [decimal](19, 4) NULL,
	[MPQ] [decimal](19, 4) NULL,
	[MPV] [decimal](19, 4) NULL,
	[MPayable] [decimal](19, 4) NULL,
	[MInvoice] [decimal](19, 4) NULL,
	[MPay] [decimal](19, 4) NULL,
	[MNotPay] [decimal](19, 4) NULL,
	[MNotInvoice] [decimal](19, 4) NULL,
	[MNotP_I] [decimal](19, 4) NULL,
	[YPV] [decimal](19, 4) NULL,
	[YInvoice] [decimal](19, 4) NULL,
	[YPay] [decimal](19, 4) NULL,
	[Remark] [ntext] NULL,
	CONSTRAINT [PK_SMR_Item] PRIMARY KEY CLUSTERED ([MRI_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[SO_Need_Plan](
	[SOP_ID] [int] IDENTITY(1,1) NOT NULL,
	[SOPM_ID] [int] NULL,
	[CF_ID] [int] NULL,
	[Program_ID] [int] NULL,
	[CF_PM_NO] [int] NULL,
	[Product_ID] [int] NULL,
	[PS_ID] [int] NULL,
	[No] [int] NULL,
	[InvQty] [decimal](18, 4) NULL,
	[ThisMonthUse] [decimal](18, 4) NULL,
	[FutureUse] [decimal](18, 4) NULL,
	[NextMonthPredict] [decimal](18, 4) NULL,
	[NextMonthSuggest] [decimal](18, 4) NULL,
	[Remark] [nvarchar](max) NULL,
	[Deleted] [bit] NULL,
	[LastUpdateTime] [datetime] NULL,
	CONSTRAINT [PK_SO_Need_Plan] PRIMARY KEY CLUSTERED ([SOP_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[SO_Need_Plan_Month](
	[SOPM_ID] [int] IDENTITY(1,1) NOT NULL,
	[Company_ID] [int] NULL,
	[AW_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[Plan_Year] [int] NULL,
	[Plan_Month] [int] NULL,
	[Released] [bit] NULL,
	[Deleted] [bit] NULL,
	[Editor] [int] NULL,
	[Editor_Name] [nvarchar](50) NULL,
	[Create_Time] [datetime] NULL,
	CONSTRAINT [PK_SO_Need_Plan_Month] PRIMARY KEY CLUSTERED ([SOPM_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[SPW](
	[ID] [int] NULL,
	[SPW] [nvarchar](50) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[StandardName](
	[ST_Name] [nvarchar](200) NULL,
	[stp_id] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Supplier](
	[Supplier_ID] [int] IDENTITY(1,1) NOT NULL,
	[Name] [nvarchar](200) NULL,
	[BriefName] [nvarchar](200) NULL,
	[DeputyService] [bit] NULL,
	[Hide] [bit] NULL,
	[Si_Type] [int] NULL,
	CONSTRAINT [PK_Supplier] PRIMARY KEY CLUSTERED ([Supplier_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Supplier_Invoice](
	[Si_RecDate] [datetime] NULL,
	[Company_ID] [int] NULL,
	[Si_Date] [datetime] NULL,
	[SI_MoneyPlusTax] [decimal](19, 4) NULL,
	[Si_No] [nvarchar](200) NULL,
	[Supplier_ID] [int] NULL,
	[Bu_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Supplier_Manu_Lot](
	[SML_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[DII_ID] [bigint] NULL,
	[WSS_Case] [int] NULL,
	[Supplier_ID] [int] NULL,
	[Supplier_Name] [nvarchar](200) NULL,
	[PWC_ID] [int] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[ManuLot] [nvarchar](200) NULL,
	[ManuDate] [datetime] NULL,
	[IBS_ID] [int] NULL,
	[IBS_N1] [int] NULL,
	[IBS_N2] [int] NULL,
	[IBS_N3] [int] NULL,
	[IBS_Total_Qty] [decimal](19, 4) NULL,
	[Package_Description] [nvarchar](max) NULL,
	[Qty] [decimal](19, 4) NULL,
	[Remark] [nvarchar](max) NULL,
	[Insert_Time] [datetime] NULL,
	CONSTRAINT [PK_Supplier_Manu_Lot] PRIMARY KEY CLUSTERED ([SML_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Supplier_Manu_Lot_Item](
	[SMLI_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[SML_ID] [bigint] NULL,
	[No] [int] NULL,
	[IQty] [decimal](19, 4) NULL,
	[Code] [nvarchar](200) NULL,
	[Supplier_ID] [int] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[ManuLot] [nvarchar](200) NULL,
	[ManuDate] [datetime] NULL,
	[IsFull] [bit] NULL,
	[Used] [bit] NULL,
	[UsedDate] [datetime] NULL,
	[SMM_ID] [bigint] NULL,
	[SMT_ID] [bigint] NULL,
	[LotID] [bigint] NULL,
	[DII_ID] [bigint] NULL,
	[DII_Date] [datetime] NULL,
	[Freezed] [bit] NULL,
	[Box_Name] [nvarchar](200) NULL,
	[PWC_ID] [int] NULL,
	[MPIWC_ID] [bigint] NULL,
	[Code2] [nvarchar](200) NULL,
	[IsReworked] [bit] NULL,
	[MI_ID] [int] NULL,
	[MIS_ID] [int] NULL,
	CONSTRAINT [PK_Supplier_Manu_Lot_Item] PRIMARY KEY CLUSTERED ([SMLI_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Supplier_Manu_Middle_Box](
	[SMLI_ID] [bigint] NULL,
	[SML_ID] [bigint] NULL,
	[No] [int] NULL,
	[IQty] [decimal](19, 4) NULL,
	[Code] [nvarchar](200) NULL,
	[Supplier_ID] [int] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[ManuLot] [nvarchar](200) NULL,
	[ManuDate] [datetime] NULL,
	[IsFull] [bit] NULL,
	[Used] [bit] NULL,
	[UsedDate] [datetime] NULL,
	[SMM_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[SMT_ID] [bigint] NULL,
	[LotID] [bigint] NULL,
	[DII_ID] [bigint] NULL,
	[DII_Date] [datetime] NULL,
	[Freezed] [bit] NULL,
	[Box_Name] [nvarchar](200) NULL,
	[PWC_ID] [int] NULL,
	[MPIWC_ID] [bigint] NULL,
	[Code2] [nvarchar](200) NULL,
	[IsReworked] [bit] NULL,
	CONSTRAINT [PK_Supplier_Manu_Middle_Box] PRIMARY KEY CLUSTERED ([SMM_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Supplier_Manu_Top_Box](
	[SMLI_ID] [bigint] NULL,
	[SML_ID] [bigint] NULL,
	[No] [int] NULL,
	[IQty] [decimal](19, 4) NULL,
	[Code] [nvarchar](200) NULL,
	[Supplier_ID] [int] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[ManuLot] [nvarchar](200) NULL,
	[ManuDate] [datetime] NULL,
	[IsFull] [bit] NULL,
	[Used] [bit] NULL,
	[UsedDate] [datetime] NULL,
	[SMM_ID] [bigint] NULL,
	[SMT_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[LotID] [bigint] NULL,
	[DII_ID] [bigint] NULL,
	[DII_Date] [datetime] NULL,
	[Freezed] [bit] NULL,
	[Box_Name] [nvarchar](200) NULL,
	[PWC_ID] [int] NULL,
	[MPIWC_ID] [bigint] NULL,
	[Code2] [nvarchar](200) NULL,
	[IsReworked] [bit] NULL,
	CONSTRAINT [PK_Supplier_Manu_Top_Box] PRIMARY KEY CLUSTERED ([SMT_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Supplier_Material](
	[SMR] [int] NULL,
	[Company_ID] [int] NULL,
	[Supplier_ID] [int] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Supplier_Pay](
	[SP_Pay] [decimal](19, 4) NULL,
	[SP_Date] [datetime] NULL,
	[Company_ID] [int] NULL,
	[Supplier_ID] [int] NULL,
	[Bu_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[SV_CII](
	[SV_CII_ID] [int] IDENTITY(1,1) NOT NULL,
	[SV_ID] [bigint] NULL,
	[CII_ID] [int] NULL,
	[Qty] [decimal](19, 4) NULL,
	[Money] [decimal](19, 4) NULL,
	[TaxRate] [decimal](10, 4) NULL,
	[Price] [decimal](19, 4) NULL,
	CONSTRAINT [PK_SV_CII] PRIMARY KEY CLUSTERED ([SV_CII_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[SV_Pay](
	[SV_ID] [bigint] NULL,
	[CP_ID] [int] NULL,
	[Money] [decimal](19, 4) NULL,
	[SVP_ID] [int] IDENTITY(1,1) NOT NULL,
	CONSTRAINT [PK_SV_Pay] PRIMARY KEY CLUSTERED ([SVP_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Team](
	[Hr_ID] [int] NULL,
	[Program_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Thumbnail](
	[FV_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[W_Item](
	[Item_ID] [int] NULL,
	[Warehouse_ID] [int] NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[Warehouse](
	[Warehouse_ID] [int] IDENTITY(1,1) NOT NULL,
	[company_ID] [int] NULL,
	[Warehouse_Name] [nvarchar](200) NULL,
	[AW_ID] [int] NULL,
	[Is_Wujin] [bit] NULL,
	[Ac_Table] [nvarchar](100) NULL,
	CONSTRAINT [PK_Warehouse] PRIMARY KEY CLUSTERED ([Warehouse_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[WC_List](
	[LID] [int] IDENTITY(1,1) NOT NULL,
	[Bu_ID] [int] NULL,
	[Ac_Type] [int] NULL,
	[ListName] [nvarchar](200) NULL,
	CONSTRAINT [PK_WC_List] PRIMARY KEY CLUSTERED ([LID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[WC_List_Item](
	[LIID] [int] IDENTITY(1,1) NOT NULL,
	[LID] [int] NULL,
	[WC_ID] [int] NULL,
	[List_No] [nvarchar](200) NULL,
	CONSTRAINT [PK_WC_List_Item] PRIMARY KEY CLUSTERED ([LIID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[WM_Application](
	[ApplicationNo] [nvarchar](200) NULL,
	[ApplicationContentName] [nvarchar](200) NULL,
	[ApplicationNature] [nvarchar](200) NULL,
	[ProjectName] [nvarchar](200) NULL
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[WMR](
	[WR_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Bu_ID] [int] NULL,
	[Year] [int] NULL,
	[Month] [int] NULL,
	[Title] [nvarchar](200) NULL,
	[Deleted] [bit] NULL,
	CONSTRAINT [PK_WMR] PRIMARY KEY CLUSTERED ([WR_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[WMR_Item](
	[WRI_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[WR_ID] [bigint] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[Inv_lm] [decimal](19, 4) NULL,
	[PurIn_Qty] [decimal](19, 4) NULL,
	[ManuIn_Qty] [decimal](19, 4) NULL,
	[OtherIn_Qty] [decimal](19, 4) NULL,
	[In_Qty] [decimal](19, 4) NULL,
	[Out_Inside] [decimal](19, 4) NULL,
	[Out_Outside] [decimal](19, 4) NULL,
	[Out_Sample] [decimal](19, 4) NULL,
	[Out_Other] [decimal](19, 4) NULL,
	[Out_Qty] [decimal](19, 4) NULL,
	[Inv_Qty] [decimal](19, 4) NULL,
	[Y_ManuIn_Qty] [decimal](19, 4) NULL,
	[Y_OtherIn_Qty] [decimal](19, 4) NULL,
	[Y_IN] [decimal](19, 4) NULL,
	[Y_Out] [decimal](19, 4) NULL,
	[P_LM] [decimal](19, 4) NULL,
	[V_LM] [decimal](19, 4) NULL,
	[ManuIn_V] [decimal](19, 4) NULL,
	[OtherIn_V] [decimal](19, 4) NULL,
	[In_P] [decimal](19, 4) NULL,
	[In_V] [decimal](19, 4) NULL,
	[Out_Inside_V] [decimal](19, 4) NULL,
	[Out_Outside_V] [decimal](19, 4) NULL,
	[Out_Sample_V] [decimal](19, 4) NULL,
	[Out_Other_V] [decimal](19, 4) NULL,
	[Out_V] [decimal](19, 4) NULL,
	[P] [decimal](19, 4) NULL,
	[Inv_V] [decimal](19, 4) NULL,
	[P2] [decimal](19, 4) NULL,
	[Inv_V2] [decimal](19, 4) NULL,
	[Y_ManuIn_V] [decimal](19, 4) NULL,
	[Y_OtherIn_V] [decimal](19, 4) NULL,
	[Y_In_V] [decimal](19, 4) NULL,
	[Y_Out_V] [decimal](19, 4) NULL,
	[Ave_Use] [decimal](19, 4) NULL,
	[Remark] [ntext] NULL,
	CONSTRAINT [PK_WMR_Item] PRIMARY KEY CLUSTERED ([WRI_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[WMR_SO](
	[MR_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Title] [nvarchar](200) NULL,
	[Year] [int] NULL,
	[Month] [int] NULL,
	[Insert_Time] [datetime] NULL,
	[IP] [nvarchar](50) NULL,
	[Mac] [nvarchar](50) NULL,
	[EditorName] [nvarchar](50) NULL,
	[Remark] [nvarchar](500) NULL,
	[Ac_Type] [int] NULL,
	[AW_ID] [int] NULL,
	[Bu_ID] [int] NULL,
	[Deleted] [bit] NULL,
	CONSTRAINT [PK_WMR_SO] PRIMARY KEY CLUSTERED ([MR_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[WMR_SO_Item](
	[MRI_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[MR_ID] [int] NULL,
	[Program_ID] [int] NULL,
	[Product_ID] [int] NULL,
	[PS_ID] [int] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[Inv_LM] [decimal](19, 4) NULL,
	[InvNG_LM] [decimal](19, 4) NULL,
	[In_Qty] [decimal](19, 4) NULL,
	[InNG_Qty] [decimal](19, 4) NULL,
	[OtherIn_Qty] [decimal](19, 4) NULL,
	[Customer_Take_Qty] [decimal](19, 4) NULL,
	[Customer_Backup_Qty] [decimal](19, 4) NULL,
	[AfterMarket_Qty] [decimal](19, 4) NULL,
	[ECR_Back_Qty] [decimal](19, 4) NULL,
	[Zero_Back_Qty] [decimal](19, 4) NULL,
	[Warranty_Back_Qty] [decimal](19, 4) NULL,
	[OtherOut_Qty] [decimal](19, 4) NULL,
	[Inv_Qty] [decimal](19, 4) NULL,
	[InvNG_Qty] [decimal](19, 4) NULL,
	CONSTRAINT [PK_WMR_SO_Item] PRIMARY KEY CLUSTERED ([MRI_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[WMRi](
	[MR_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Bu_ID] [int] NULL,
	[Ac_Type] [int] NULL,
	[Year] [int] NULL,
	[Month] [int] NULL,
	[Title] [nvarchar](200) NULL,
	[Deleted] [bit] NULL,
	CONSTRAINT [PK_WMRi] PRIMARY KEY CLUSTERED ([MR_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[WMRi_Item](
	[MRI_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[MR_ID] [int] NULL,
	[Item_ID] [int] NULL,
	[IV_ID] [int] NULL,
	[Product_ID] [int] NULL,
	[PS_ID] [int] NULL,
	[Inv_lm] [decimal](19, 4) NULL,
	[Inv_Lm_Re] [decimal](19, 4) NULL,
	[InvNG_LM] [decimal](19, 4) NULL,
	[PurIn_Qty] [decimal](19, 4) NULL,
	[PurBuIn_Qty] [decimal](19, 4) NULL,
	[SelfIn_Qty] [decimal](19, 4) NULL,
	[ManuIn_Qty] [decimal](19, 4) NULL,
	[WWIn_Qty] [decimal](19, 4) NULL,
	[OtherIn_Qty] [decimal](19, 4) NULL,
	[In_Qty] [decimal](19, 4) NULL,
	[ManuOut_Qty] [decimal](19, 4) NULL,
	[SellBuOut_Qty] [decimal](19, 4) NULL,
	[WWOut_Qty] [decimal](19, 4) NULL,
	[OtherOut_Qty] [decimal](19, 4) NULL,
	[Out_Inside] [decimal](19, 4) NULL,
	[Out_Outside] [decimal](19, 4) NULL,
	[Out_Sample] [decimal](19, 4) NULL,
	[Out_Other] [decimal](19, 4) NULL,
	[Out_Qty] [decimal](19, 4) NULL,
	[Inv_Qty] [decimal](19, 4) NULL,
	[InvNG_Qty] [decimal](19, 4) NULL,
	[Y_ManuIn_Qty] [decimal](19, 4) NULL,
	[Y_OtherIn_Qty] [decimal](19, 4) NULL,
	[Y_IN] [decimal](19, 4) NULL,
	[Y_Out] [decimal](19, 4) NULL,
	[InvWWK_Lm] [decimal](19, 4) NULL,
	[InvWWK_Qty] [decimal](19, 4) NULL,
	[Remark] [ntext] NULL,
	CONSTRAINT [PK_WMRi_Item] PRIMARY KEY CLUSTERED ([MRI_ID] ASC)
) ON [PRIMARY]
GO

CREATE TABLE [dbo].[WMRO](
	[Ac_Book_Type_ID] [int] IDENTITY(1,1) NOT NULL,
	[No] [int] NULL,
	[Bu_ID] [int] NULL,
	[Item_ID] [int] NULL,
	[PS_ID] [int] NULL,
	CONSTRAINT [PK_WMRO] PRIMARY KEY CLUSTERED ([Ac_Book_Type_ID] ASC)
) ON [PRIMARY]
GO
