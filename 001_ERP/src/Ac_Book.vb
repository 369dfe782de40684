' Describes one account book, loaded from its row in the Bu_Ac table, and supplies SQL Server
' script templates for the tables and triggers behind such a book. The shared functions return
' text holding the placeholders #TableName and #InvName, which have to be replaced with real table
' names before the script is run. The ledger table records stock movements, and its insert, update
' and delete triggers keep the inventory table's quantity for each IV_ID and LotID pair in step
' with those rows, so the ledger and inventory column names have to match what the triggers read
' and write. An instance is filled in the ID constructor, and its title list and related book are
' loaded on first read.
Imports DataControl

Partial Public Class Ac_Book
    Private mBu As Bu
    Private mID As Long
    Private mName As String
    Private mAc_Type As Ac_Book_Type
    Private mActive As Boolean
    Private mAc_Table As String
    Private mInv_Table As String
    ''' <summary>
    ''' Filled lazily by the Ac_Titles getter.
    ''' </summary>
    Private mAc_Titles As Ac_Titles
    Private mWujin As Boolean
    Private mStartDate As Date
    Private mEndDate As Date
    Private mOP_StartDate As Date
    Private mOP_EndDate As Date
    Private mRemark As String
    Private mBook_Year As Integer
    ''' <summary>
    ''' ID of another row in Bu_Ac. Zero, which the constructor also stores when the column is null,
    ''' means there is none, and R_Ac_Book then stays Nothing.
    ''' </summary>
    Private _RID As Integer
    ''' <summary>
    ''' Cache for R_Ac_Book, filled on its first read.
    ''' </summary>
    Private _R_Ac_Book As Ac_Book

    ''' <summary>
    ''' Returns the script for a ledger table. Ac_ID is an identity column and the clustered primary
    ''' key, and the update trigger pairs old and new rows by it. Settled defaults to 0 and op_Date
    ''' to the insert time. The triggers read Ac_IO, Item_ID, IV_ID, LotID, Status_ID, AcLotNo,
    ''' Ac_Quantity, Ac_Price, Ac_Value and TaxRate, so renaming or retyping any of these means
    ''' changing the trigger scripts too. The placeholder also sits inside constraint names such as
    ''' PK_#TableName_01, so one text replacement gives each table its own constraint names.
    ''' </summary>
    Public Shared Function Ac_Part_Wujin_Create_Table() As String
        ' Y, M and D are plain integer columns beside Ac_Date, and no default or trigger in these
        ' scripts fills them.
        Return " CREATE TABLE [dbo].[#TableName] (" & vbCrLf & _
                vbTab & "[Ac_Date] [datetime] NULL ," & vbCrLf & _
                vbTab & "[Ac_IO] [int] NULL ," & vbCrLf & _
                vbTab & "[Ac_Title_ID] [int] NULL ," & vbCrLf & _
                vbTab & "[Ac_Quantity] [decimal](24, 4) NULL ," & vbCrLf & _
                vbTab & "[Item_ID] [bigint] NULL ," & vbCrLf & _
                vbTab & "[IV_ID] [int] NULL ," & vbCrLf & _
                vbTab & "[LotID] [bigint] NULL ," & vbCrLf & _
                vbTab & "[Ac_Entity] [bigint] NULL ," & vbCrLf & _
                vbTab & "[Ac_Entity_Name] [nvarchar] (200) COLLATE Chinese_PRC_CI_AS NULL ," & vbCrLf & _
                vbTab & "[Ac_RecordNo] [nvarchar] (20) COLLATE Chinese_PRC_CI_AS NULL ," & vbCrLf & _
                vbTab & "[POI_ID] [bigint] NULL ," & vbCrLf & _
                vbTab & "[Iss_ID] [bigint] NULL ," & vbCrLf & _
                vbTab & "[Ac_Unit] [nvarchar] (3) COLLATE Chinese_PRC_CI_AS NULL ," & vbCrLf & _
                vbTab & "[AcR_ID] [bigint] NULL ," & vbCrLf & _
                vbTab & "[Planner] [int] NULL ," & vbCrLf & _
                vbTab & "[Purchaser] [int] NULL ," & vbCrLf & _
                vbTab & "[Recorder] [int] NULL ," & vbCrLf & _
                vbTab & "[Doer] [int] NULL ," & vbCrLf & _
                vbTab & "[RID] [bigint] NULL ," & vbCrLf & _
                vbTab & "[NCR_No] [nvarchar] (20) COLLATE Chinese_PRC_CI_AS NULL ," & vbCrLf & _
                vbTab & "[Ac_Remark] [ntext] COLLATE Chinese_PRC_CI_AS NULL ," & vbCrLf & _
                vbTab & "[Description] [ntext] COLLATE Chinese_PRC_CI_AS NULL ," & vbCrLf & _
                vbTab & "[SID] [bigint] NULL ," & vbCrLf & _
                vbTab & "[COQ_ID] [bigint] NULL ," & vbCrLf & _
                vbTab & "[Ac_Left] [decimal](24, 4) NULL ," & vbCrLf & _
                vbTab & "[Ac_ID] [bigint] IDENTITY (1, 1) NOT NULL ," & vbCrLf & _
                vbTab & "[Settled] [bit] NULL ," & vbCrLf & _
                vbTab & "[MPI_ID] [bigint] NULL ," & vbCrLf & _
                "    [MPIWC_ID] [bigint] NULL ," & vbCrLf & _
                vbTab & "[op_Date] [datetime] NULL," & vbCrLf & _
                vbTab & "[Ac_Price] [decimal](24,4) NULL," & vbCrLf & _
                vbTab & "[Ac_Value] [decimal](24,2) Null," & vbCrLf & _
                vbTab & "[Status_ID] smallint null," & vbCrLf & _
                vbTab & "[AcLotNo] nvarchar(30) NULL," & vbCrLf & _
                "    [Y] int null," & vbCrLf & _
                "    [M] int null," & vbCrLf & _
                "    [D] int null, " & vbCrLf & _
                "    [SA_Des] nvarchar(100) null," & vbCrLf & _
                "    DII_ID bigint null, " & vbCrLf & _
                "    DIII_ID bigint null, " & vbCrLf & _
                "    SMLI_ID bigint null, " & vbCrLf & _
                "    SMM_ID bigint null, " & vbCrLf & _
                "    SMT_ID bigint null, " & vbCrLf & _
                "    DIIS_ID bigint null, " & vbCrLf & _
                "    MPIWC_Iss bigint null, " & vbCrLf & _
                "    TaxRate decimal(10,4)," & vbCrLf & _
                "    Ac_PriceNoTax decimal(19,4)," & vbCrLf & _
                "    Ac_ValueNoTax decimal(19,2)," & vbCrLf & _
                "    FAT_ID Int null, FAS_ID int null, " & vbCrLf & _
                "    FAI_ID int null, FA_Bu_ID int null, " & vbCrLf & _
                "    FA_Editor nvarchar(200) null, " & vbCrLf & _
                "    FA_opTime datetime null, " & vbCrLf & _
                "    FA_Description nvarchar(500) null, " & vbCrLf & _
                "    FA_Marked bit null" & vbCrLf & _
                ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY];" & vbCrLf & vbCrLf & _
                "ALTER TABLE [dbo].[#TableName] WITH NOCHECK ADD " & vbCrLf & _
                vbTab & "CONSTRAINT [PK_#TableName_01] PRIMARY KEY  CLUSTERED " & vbCrLf & _
                vbTab & "(" & vbCrLf & _
                vbTab & vbTab & "[Ac_ID]" & vbCrLf & _
                vbTab & ")  ON [PRIMARY] ;" & vbCrLf & vbCrLf & vbCrLf & _
                "ALTER TABLE [dbo].[#TableName] ADD " & vbCrLf & _
                vbTab & "CONSTRAINT [DF_#TableName_Settled] DEFAULT (0) FOR [Settled]," & vbCrLf & _
                vbTab & "CONSTRAINT [DF_#TableName_op_Date] DEFAULT (getdate()) FOR [op_Date]; "

    End Function

    ''' <summary>
    ''' Returns the script for the inventory table that the ledger triggers maintain, one row per
    ''' IV_ID and LotID pair. No key enforces that pairing: Inv_ID is the identity primary key, and
    ''' the triggers look a pair up before choosing between insert and update. The check constraint
    ''' keeps Inv_Qty at zero or above, so a trigger step that would take a lot below zero raises an
    ''' error and the ledger statement that fired it fails. For example, 3 in stock and a row with
    ''' Ac_IO -1 and quantity 5 gives -2 and is rejected.
    ''' </summary>
    Public Shared Function Ac_Part_Wujin_Create_Inv_Table() As String
        ' Inv_Price and TaxRate are set only when a lot's row is created, so later movements keep
        ' the first price. Inv_Qty and Inv_Value are the only columns that later movements change.
        Return "CREATE TABLE [dbo].[#InvName] (" & vbCrLf & _
                    vbTab & "[Item_ID] [int] NULL ," & vbCrLf & _
                    vbTab & "[IV_ID] [int] NULL ," & vbCrLf & _
                    vbTab & "[LotID] [bigint] NULL ," & vbCrLf & _
                    vbTab & "[Status_ID] smallint Null," & vbCrLf & _
                    vbTab & "AcLotNo nvarchar(30) Null," & vbCrLf & _
                    vbTab & "[Inv_Qty] [decimal](24, 4) NULL ," & vbCrLf & _
                    "              Inv_Price decimal(24,4) Null, TaxRate decimal(10,4) ," & vbCrLf & _
                    "              Inv_Value decimal(24,2) Null," & vbCrLf & _
                    vbTab & "[Inv_ID] [bigint] IDENTITY (1, 1) NOT NULL " & vbCrLf & _
                    ") ON [PRIMARY];" & vbCrLf & _
                    "ALTER TABLE [dbo].[#InvName] WITH NOCHECK ADD " & vbCrLf & _
                    vbTab & "CONSTRAINT [PK_#InvName] PRIMARY KEY  CLUSTERED " & vbCrLf & _
                    vbTab & "(" & vbCrLf & _
                    vbTab & vbTab & "[Inv_ID]" & vbCrLf & _
                    vbTab & ")  ON [PRIMARY] ;" & vbCrLf & vbCrLf & _
                    "ALTER TABLE [dbo].[#InvName] ADD " & vbCrLf & _
                    vbTab & "CONSTRAINT [CK_#InvName] CHECK ([Inv_Qty] >= 0);"

    End Function

    ''' <summary>
    ''' Returns the insert trigger. It adds Ac_IO times Ac_Quantity of each new ledger row to the
    ''' inventory row for its IV_ID and LotID, and creates that row when none exists. A single-row
    ''' insert is read straight from inserted. With several rows, they are first copied into a
    ''' temporary table and then walked one at a time with a cursor.
    ''' </summary>
    Public Shared Function Ac_Part_Wujin_Create_Trigger_Insert() As String
        ' In the single-row branch a new inventory row takes Ac_Value as Inv_Value, while an
        ' existing row has Inv_Value recomputed from its stored Inv_Price. SQL Server evaluates
        ' both SET expressions against the old Inv_Qty, so Inv_Qty 5, Inv_Price 2, Ac_IO 1 and
        ' quantity 3 give 8 and 16. In the multi-row branch, rows with a null quantity are
        ' skipped. A new lot's value there is quantity times Ac_IO times Ac_Price, and an update
        ' prices the new quantity at the incoming Ac_Price. Rows that reach zero are deleted after
        ' each update.
        Return "Create TRIGGER [dbo].[Insert_#TableName]" & vbCrLf & _
                    "ON [dbo].[#TableName] " & vbCrLf & _
                    "FOR INSERT " & vbCrLf & _
                    "AS" & vbCrLf & _
                    "DECLARE @IO int," & vbCrLf & vbTab & _
                        "@Item_ID int," & vbCrLf & vbTab & _
                        "@IV_ID int," & vbCrLf & vbTab & _
                        "@LotID bigint," & vbCrLf & vbTab & _
                        "@Status_ID smallint," & vbCrLf & vbTab & _
                        "@AcLotNo nvarchar(30), " & vbCrLf & vbTab & _
                        "@Price decimal(19,4)," & vbCrLf & vbTab & _
                        "@Value decimal(19,2)," & vbCrLf & vbTab & _
                        "@Qty decimal(19,4)," & vbCrLf & _
                        "    @TaxRate decimal(10,4)" & vbCrLf & vbCrLf & _
                        "declare @c int --@c inserted 插入行数" & vbCrLf & _
                        "select @c=count(*) from inserted " & vbCrLf & _
                        "if @c=1 --插入一行" & vbCrLf & _
                        "begin" & vbCrLf & vbTab & _
                            "select @io=Ac_IO,@item_id=Item_ID,@lotid=LotID,@Status_ID=Status_ID,@AcLotNo=AcLotNo,@iv_id=IV_ID,@Price=Ac_Price,@Value=Ac_Value,@qty=Ac_Quantity,@TaxRate=TaxRate from inserted" & vbCrLf & vbTab & _
                        "select * from [#InvName] Where IV_ID=@IV_ID And LotID=@LotID" & vbCrLf & vbTab & vbTab & _
                            "if @@ROWCOUNT=0 " & vbCrLf & vbTab & vbTab & vbTab & _
                                "Insert Into [#InvName] (Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Price,Inv_Qty,Inv_Value,TaxRate) " & vbCrLf & _
                                "            Values (@Item_ID,@IV_ID,@LotID,@Status_ID,@AcLotNo,@Price,@Qty*@IO,@Value,@TaxRate)" & vbCrLf & vbTab & vbTab & _
                                "else" & vbCrLf & vbTab & vbTab & _
                                "begin" & vbCrLf & vbTab & vbTab & vbTab & _
                                    "Update [#InvName] Set Inv_Qty=Inv_Qty+@IO*@Qty,Inv_Value=Inv_Price*(Inv_Qty+@IO*@Qty) Where IV_ID=@IV_ID And LotID=@LotID" & vbCrLf & vbTab & vbTab & vbTab & _
                                    "Delete from [#InvName] Where Inv_Qty=0" & vbCrLf & vbTab & vbTab & _
                                "end" & vbCrLf & _
                "end" & vbCrLf & _
                "else --插入多行" & vbCrLf & _
                "begin" & vbCrLf & vbCrLf & vbTab & _
                    "Select Ac_IO,Item_ID,LotID,Status_ID,AcLotNo,IV_ID,Ac_Quantity,Ac_Price,Ac_Value,TaxRate Into [#Ac_#TableName] From Inserted -- 将插入数据暂存于临时表" & vbCrLf & vbCrLf & vbTab & _
                    "declare inserted_cusor CURSOR FOR select Ac_IO,Item_ID,LotID,Status_ID,AcLotNo,IV_ID,Ac_Quantity,Ac_Price,Ac_Value,TaxRate  from  [#Ac_#TableName]  --将临时表读入游标" & vbCrLf & vbTab & _
                    "open inserted_cusor " & vbCrLf & vbTab & _
                    "fetch next From inserted_cusor into @IO,@Item_ID,@LotID,@Status_ID,@AcLotNo,@IV_ID,@Qty,@Price,@Value,@TaxRate" & vbCrLf & vbTab & _
                    "While @@fetch_status =0 " & vbCrLf & vbTab & _
                    "begin" & vbCrLf & vbCrLf & vbTab & vbTab & _
                        "if  @Qty is not null " & vbCrLf & vbTab & vbTab & vbTab & _
                            "begin" & vbCrLf & vbTab & vbTab & vbTab & _
                            "select * from [#InvName] Where IV_ID=@IV_ID And LotID=@LotID" & vbCrLf & vbTab & vbTab & vbTab & _
                            "if @@ROWCOUNT=0 " & vbCrLf & vbTab & vbTab & vbTab & vbTab & _
                                "Insert Into [#InvName] (Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,Inv_Value,TaxRate) Values (@Item_ID,@IV_ID,@LotID,@Status_ID,@AcLotNo,@Qty*@IO,@Price,@Qty*@IO*@Price,@TaxRate)" & vbCrLf & vbTab & vbTab & vbTab & _
                            "else" & vbCrLf & vbTab & vbTab & vbTab & _
                            "begin" & vbCrLf & vbTab & vbTab & vbTab & vbTab & _
                            "Update [#InvName] Set Inv_Qty=Inv_Qty+@IO*@Qty,Inv_Value=@Price*(Inv_Qty+@IO*@Qty) Where IV_ID=@IV_ID And LotID=@LotID" & vbCrLf & vbTab & vbTab & vbTab & vbTab & _
                                    "Delete from [#InvName] Where Inv_Qty=0" & vbCrLf & vbTab & vbTab & vbTab & _
                            "end" & vbCrLf & vbTab & vbTab & _
                        "end" & vbCrLf & vbCrLf & vbTab & vbTab & _
                        "/* 打开下一行*/" & vbCrLf & vbTab & _
                    "fetch next from inserted_cusor into @IO,@Item_ID,@LotID,@Status_ID,@AcLotNo,@IV_ID,@Qty,@Price,@Value,@TaxRate" & vbCrLf & vbTab & _
                    "end" & vbCrLf & vbCrLf & vbTab & _
                    "CLOSE inserted_cusor" & vbCrLf & vbTab & _
                    "DEALLOCATE  inserted_cusor --关闭游标" & vbCrLf & vbCrLf & _
                "end"
    End Function
    ''' <summary>
    ''' Returns the update trigger. A cursor pairs each row of deleted with its row of inserted by
    ''' Ac_ID, so the change of every row of one update reaches the stock. Ac_IO and Item_ID are
    ''' taken from the old row only, which relies on the rule in the script's own comment that an
    ''' update never changes them.
    ''' </summary>
    Public Shared Function Ac_Part_Wujin_Create_Trigger_Update() As String
        ' When LotID is unchanged, only the difference is applied: old quantity 10, new 12 and
        ' Ac_IO 1 add 2 to the lot, and if the lot row is gone a row holding just that difference
        ' is created. When LotID changes and the new quantity is not null, the old quantity times
        ' Ac_IO comes off the old lot and the new quantity times Ac_IO goes onto the new lot,
        ' creating either row if needed. Moving 4 from lot A to lot B with Ac_IO 1 gives A minus 4
        ' and B plus 4. After the cursor, zero rows are deleted and Inv_Value is recomputed for
        ' every inventory row, not only the touched ones.
        Return "Create  TRIGGER [dbo].[Update_#TableName]" & vbCrLf & _
                    "ON [dbo].[#TableName]" & vbCrLf & _
                    "FOR UPDATE" & vbCrLf & _
                    "AS" & vbCrLf & _
                    "declare @Item_ID bigint," & vbCrLf & vbTab & _
                    "@IV_ID int," & vbCrLf & vbTab & _
                    "@OldLotID bigint," & vbCrLf & vbTab & _
                    "@NewLotID bigint," & vbCrLf & vbTab & _
                    "@OldStatus_ID smallint," & vbCrLf & vbTab & _
                    "@NewStatus_ID smallint," & vbCrLf & vbTab & _
                    "@OldAcLotNo nvarchar(30)," & vbCrLf & vbTab & _
                    "@NewAcLotNo nvarchar(30)," & vbCrLf & vbTab & _
                    "@IO int," & vbCrLf & vbTab & _
                    "@OldQty decimal(19,4)," & vbCrLf & vbTab & _
                    "@OldPrice decimal(24,4)," & vbCrLf & vbTab & _
                    "@OldValue decimal(24,4)," & vbCrLf & vbTab & _
                    "@NewPrice decimal(24,4)," & vbCrLf & vbTab & _
                    "@NewQty decimal(19,4)," & vbCrLf & vbTab & _
                    "@NewValue decimal(24,4)," & vbCrLf & vbTab & _
                    "@OldD datetime," & vbCrLf & vbTab & _
                    "@NewD datetime," & vbCrLf & _
                    "    @OldTaxRate decimal(10,4)," & vbCrLf & _
                    "    @NewTaxRate decimal(10,4)" & vbCrLf & vbCrLf & _
                    "declare updated_cusor CURSOR FOR select d.Ac_Date,d.Item_ID,d.IV_ID,d.LotID,d.Status_ID,d.AcLotNo,d.Ac_IO,d.Ac_Quantity,d.Ac_Price,d.Ac_Value,d.TaxRate," & vbCrLf & _
                    "    i.Ac_Date,i.LotID,i.Status_ID,i.AcLotNo,i.Ac_Quantity,i.Ac_Price,i.Ac_Value,i.TaxRate From deleted As d Inner Join inserted As i On i.Ac_ID=d.Ac_ID" & vbCrLf & _
                    "open updated_cusor" & vbCrLf & _
                    "fetch next from updated_cusor into @OldD,@Item_ID,@IV_ID,@OldLotID,@OldStatus_ID,@OldAcLotNo,@IO,@OldQty,@OldPrice,@OldValue,@OldTaxRate,@NewD,@NewLotID,@NewStatus_ID,@NewAcLotNo,@newqty,@NewPrice,@NewValue,@NewTaxRate" & vbCrLf & _
                    "While @@fetch_status=0" & vbCrLf & _
                    "begin" & vbCrLf & vbCrLf & _
                    "/*Update 可以分为两种情形，一种Update变更了批次号（同时还有其它字段），另一种没有改变批次号*/" & vbCrLf & _
                    "/*Update 不会改变Ac_Title_ID,Ac_IO,Item_ID*/" & vbCrLf & vbCrLf & _
                    "--更新#InvName" & vbCrLf & _
                    "if @OldLotID=@newLotID " & vbCrLf & _
                    "Begin" & vbCrLf & vbTab & _
                        "select * from #InvName Where IV_ID=@IV_ID and LotID=@OldLotID" & vbCrLf & vbTab & _
                        "if @@rowcount=0  /*批次已经没有了*/" & vbCrLf & vbTab & vbTab & _
                            "Insert into #InvName (Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,TaxRate) Values (@item_id,@iv_ID,@OldLotID,@OldStatus_ID,@OldAcLotNo, (@newqty-@oldqty)*@IO,@NewPrice,@NewTaxRate)" & vbTab & vbCrLf & vbTab & _
                        "else" & vbCrLf & vbTab & vbTab & _
                            "Update #InvName Set Inv_Qty=Inv_Qty + (@newqty-@oldqty)*@IO Where IV_ID=@IV_ID and LotID=@OldLotID " & vbCrLf & vbTab & vbTab & vbTab & vbCrLf & _
                    "End" & vbCrLf & _
                    "Else" & vbCrLf & _
                    "Begin" & vbCrLf & vbTab & _
                        "if @NewQty is not null  /*有一次调试，居然莫名其妙出现nul，推广到所有Account_xxl，保险起见*/" & vbCrLf & vbTab & _
                        "Begin" & vbCrLf & vbTab & vbTab & _
                            "select * from #InvName Where IV_ID=@IV_ID and LotID=@OldLotID" & vbCrLf & vbTab & vbTab & _
                            "if @@rowcount=0  /*旧批次已经没有了*/" & vbCrLf & vbTab & vbTab & vbTab & _
                                "Insert into #InvName (Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,TaxRate) " & vbCrLf & _
                                "            Values (@item_id,@iv_ID,@OldLotID,@OldStatus_ID,@OldAcLotNo,-@oldqty*@IO,@OldPrice,@OldTaxRate)" & vbTab & vbCrLf & vbTab & vbTab & _
                                "else" & vbCrLf & vbTab & vbTab & vbTab & _
                                    "Update #InvName Set Inv_Qty=Inv_Qty - @oldqty*@IO Where IV_ID=@IV_ID and LotID=@OldLotID /* 更正错的批次的数量,更正后可能是0 */" & vbCrLf & vbCrLf & vbCrLf & vbTab & vbTab & _
                            "select * from #InvName Where IV_ID=@iv_id and LotID=@NewLotID" & vbCrLf & vbTab & vbTab & _
                            "if @@rowcount =0 /*新批次不存在*/" & vbCrLf & vbTab & vbTab & vbTab & _
                                "Insert into #InvName (Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,TaxRate) " & vbCrLf & _
                                "            Values (@item_id,@IV_ID,@NewLotID,@NewStatus_ID,@NewAcLotNo,@newqty*@IO,@NewPrice,@NewTaxRate)" & vbCrLf & vbTab & vbTab & _
                                "else /*新批次已存在*/" & vbCrLf & vbTab & vbTab & vbTab & _
                                    "Update #InvName Set Inv_Qty=Inv_Qty + @newqty*@IO Where IV_ID=@IV_ID and LotID=@NewLotID /* 将Update施加于新的批次号上，更正后可能是0 */" & vbCrLf & vbCrLf & vbTab & _
                        "end" & vbCrLf & _
                    "End" & vbCrLf & _
                    "fetch next from updated_cusor into @OldD,@Item_ID,@IV_ID,@OldLotID,@OldStatus_ID,@OldAcLotNo,@IO,@OldQty,@OldPrice,@OldValue,@OldTaxRate,@NewD,@NewLotID,@NewStatus_ID,@NewAcLotNo,@newqty,@NewPrice,@NewValue,@NewTaxRate" & vbCrLf & _
                    "end" & vbCrLf & _
                    "CLOSE updated_cusor" & vbCrLf & _
                    "DEALLOCATE updated_cusor" & vbCrLf & _
                    "/*去掉数量＝0的行*/" & vbCrLf & _
                    "Delete from #InvName Where INv_Qty=0" & vbCrLf & _
                    "--更新当前库存价值信息" & vbCrLf & _
                    "Update #InvName Set Inv_Value=Inv_price*Inv_Qty" & vbCrLf & _
                    "--End 更新Inv_13" & vbCrLf & vbCrLf & _
                    "--更新Ac_left"
    End Function
    ''' <summary>
    ''' Returns the delete trigger. It undoes each removed ledger row by taking Ac_IO times
    ''' Ac_Quantity off its lot, reading one row straight from deleted or several through a
    ''' temporary table and cursor. The insert and update triggers delete lots that reach zero, so
    ''' the lot may be missing; it is then recreated holding the negated movement. For example, 10
    ''' received with Ac_IO 1 and 10 issued with Ac_IO -1 leave no row. Deleting the issue row
    ''' recreates it as -10 times -1, that is 10, valued at that row's Ac_Price. Zero rows are
    ''' removed once at the end, after either branch.
    ''' </summary>
    Public Shared Function Ac_Part_Wujin_Create_Trigger_Delete() As String
        Return "Create TRIGGER [dbo].[Delete_#TableName] ON [dbo].[#TableName]" & vbCrLf & _
                    "FOR DELETE " & vbCrLf & _
                    "AS" & vbCrLf & _
                    "/* 删除可能多行 */" & vbCrLf & _
                    "DECLARE @IO int," & vbCrLf & vbTab & _
                    "@Item_ID int," & vbCrLf & vbTab & _
                    "@IV_ID int," & vbCrLf & vbTab & _
                    "@LotID bigint," & vbCrLf & vbTab & _
                    "@Price decimal(24,4)," & vbCrLf & vbTab & _
                    "@Value Decimal(24,4)," & vbCrLf & vbTab & _
                    "@Status_ID smallint," & vbCrLf & vbTab & _
                    "@AcLotNo nvarchar(30)," & vbCrLf & vbTab & _
                    "@Qty decimal(19,4)," & vbCrLf & vbTab & _
                    "@D datetime," & vbCrLf & _
                    "    @TaxRate decimal(10,4)" & vbCrLf & vbCrLf & vbCrLf & _
                    "declare @c int" & vbCrLf & _
                    "select @c=count(*) from deleted" & vbCrLf & _
                    "if @c=1" & vbCrLf & _
                    "begin" & vbCrLf & vbTab & _
                        "select @io=Ac_IO,@item_id=Item_ID,@lotid=LotID,@Status_ID=Status_ID,@AcLotNo=AcLotNo,@iv_id=IV_ID,@qty=Ac_Quantity,@Price=Ac_Price,@Value=Ac_Value,@TaxRate=TaxRate from deleted" & vbCrLf & vbTab & _
                        "select * from #InvName Where IV_ID=@IV_ID And LotID=@LotID" & vbCrLf & vbTab & _
                        "if @@ROWCOUNT=0 /*刚好把这个批次用完了，delete后，再生成*/" & vbCrLf & vbTab & vbTab & _
                            "Insert Into #InvName (Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,Inv_Value,TaxRate) Values (@Item_ID,@IV_ID,@LotID,@Status_ID,@AcLotNo,-@Qty*@IO,@Price,-@Qty*@IO*@Price,@TaxRate)" & vbCrLf & vbTab & _
                        "else" & vbCrLf & vbTab & vbTab & _
                            "Update #InvName Set Inv_Qty=Inv_Qty-@IO*@Qty,Inv_Value=Inv_Price* (Inv_Qty-@IO*@Qty) Where IV_ID=@IV_ID And LotID=@LotID" & vbCrLf & _
                    "end" & vbCrLf & _
                    "else --多行处理" & vbCrLf & _
                    "begin" & vbCrLf & vbTab & _
                        "Select Ac_IO,Item_ID,IV_ID,LotID,Status_ID,AcLotNo, Ac_Quantity,Ac_Price,Ac_Value,TaxRate Into [#TD#TableName] From Deleted" & vbCrLf & vbTab & _
                        "declare Deleted_cusor CURSOR FOR select Ac_IO,Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Ac_Quantity,Ac_Price,Ac_Value,TaxRate from [#TD#TableName]" & vbCrLf & vbTab & _
                        "open Deleted_cusor " & vbCrLf & vbTab & _
                        "fetch next From Deleted_cusor into @IO,@Item_ID,@IV_ID,@LotID,@Status_ID,@AcLotNo,@Qty,@Price,@Value,@TaxRate" & vbCrLf & vbTab & _
                        "While @@fetch_status =0 " & vbCrLf & vbTab & _
                        "begin" & vbCrLf & vbTab & vbTab & _
                            "--更新Inv" & vbCrLf & vbTab & vbTab & _
                            "select * from #InvName Where IV_ID=@IV_ID And LotID=@LotID" & vbCrLf & vbTab & vbTab & _
                            "if @@ROWCOUNT=0 /*刚好把这个批次用完了，delete后，再生成*/" & vbCrLf & vbTab & vbTab & vbTab & _
                                "Insert Into #InvName (Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,Inv_Value,TaxRate) " & vbCrLf & _
                                "            Values (@Item_ID,@IV_ID,@LotID,@Status_ID,@AcLotNo,-@Qty*@IO,@Price,-@Qty*@IO*@Price,@TaxRate)" & vbCrLf & vbTab & vbTab & _
                                "else" & vbCrLf & vbTab & vbTab & vbTab & _
                                "Update #InvName Set Inv_Qty=Inv_Qty-@IO*@Qty,Inv_Value=Inv_Price* (Inv_Qty-@IO*@Qty) Where IV_ID=@IV_ID And LotID=@LotID" & vbCrLf & vbCrLf & vbTab & vbTab & _
                            "--结束 更新Inv" & vbCrLf & vbTab & vbTab & _
                            "fetch next from Deleted_cusor into  @IO,@Item_ID,@IV_ID,@LotID,@Status_ID,@AcLotNo,@Qty,@Price,@Value,@TaxRate" & vbCrLf & vbTab & _
                        "end" & vbCrLf & vbCrLf & vbTab & _
                        "CLOSE Deleted_cusor" & vbCrLf & vbTab & _
                        "DEALLOCATE  Deleted_cusor" & vbCrLf & _
                    "end" & vbCrLf & vbCrLf & _
                    "--清理Inv" & vbCrLf & _
                    "Delete from #InvName Where Inv_Qty=0"


    End Function

    ''' <summary>
    ''' Returns the script for a second kind of ledger table, with Ac_ID as an identity column and
    ''' extra columns for products, pallets and a priced value. The result is assigned through the
    ''' function name rather than returned, which yields the same value. The only constraint the
    ''' script adds is the op_Date default of the insert time.
    ''' </summary>
    Public Shared Function Ac_Pro_Create_Ac_Table() As String
        ' Ac_IO and Ac_Title_ID are smallint here but int in the Wujin ledger table, so code that
        ' reads both kinds must allow for the narrower type.
        Ac_Pro_Create_Ac_Table = "CREATE TABLE [dbo].[#TableName] (" & vbCrLf & vbTab & _
                "[Ac_ID] [bigint] IDENTITY (1, 1) NOT NULL ," & vbCrLf & vbTab & _
                "[Ac_Date] [datetime] NULL ," & vbCrLf & vbTab & _
                "[Ac_IO] [smallint] NULL ," & vbCrLf & vbTab & _
                "[Ac_PO] [nvarchar] (50) COLLATE Chinese_PRC_CI_AS NULL ," & vbCrLf & vbTab & _
                "[Ac_Title_ID] [smallint] NULL ," & vbCrLf & vbTab & _
                "[Ac_Entity] [bigint] NULL ," & vbCrLf & vbTab & _
                "[Ac_Entity_Name] [nvarchar] (200) COLLATE Chinese_PRC_CI_AS NULL ," & vbCrLf & vbTab & _
                "[LotID] [bigint] NULL ," & vbCrLf & vbTab & _
                "[Ac_RecordNo] [nvarchar] (50) COLLATE Chinese_PRC_CI_AS NULL ," & vbCrLf & vbTab & _
                "[Ac_Unit] [nvarchar] (3) COLLATE Chinese_PRC_CI_AS NULL ," & vbCrLf & vbTab & _
                "[Ac_Quantity] [decimal](24, 4) NULL ," & vbCrLf & vbTab & _
                "[Ac_Remark] [ntext] COLLATE Chinese_PRC_CI_AS NULL ," & vbCrLf & vbTab & _
                "[Item_ID] [bigint] NULL ," & vbCrLf & vbTab & _
                "[Iss_ID] [bigint] NULL ," & vbCrLf & vbTab & _
                "[IV_ID] [int] NULL ," & vbCrLf & vbTab & _
                "[Delivery_ID] [int] NULL ," & vbCrLf & vbTab & _
                "[DPI_ID] [bigint] NULL ," & vbCrLf & vbTab & _
                "[Ac_By] [nvarchar] (100) COLLATE Chinese_PRC_CI_AS NULL ," & vbCrLf & vbTab & _
                "[Operator] [int] NULL ," & vbCrLf & vbTab & _
                "[Recorder] [int] NULL ," & vbCrLf & vbTab & _
                "[SID] [bigint] NULL ," & vbCrLf & vbTab & _
                "[Ac_Left] [decimal](24, 4) NULL ," & vbCrLf & vbTab & _
                "[Product_ID] [int] NULL ," & vbCrLf & vbTab & _
                "[PS_ID] [int] NULL ," & vbCrLf & vbTab & _
                "[Pro_LotNo] [nvarchar] (30) COLLATE Chinese_PRC_CI_AS NULL ," & vbCrLf & vbTab & _
                "[Pass18] [bit] NULL ," & vbCrLf & vbTab & _
                "[MPI_ID] [bigint] NULL ," & vbCrLf & vbTab & _
                "[MPIWC_ID] [bigint] NULL ," & vbCrLf & vbTab & _
                "[Bu_ID] [int] NULL ," & vbCrLf & vbTab & _
                "[In_Pallet_Qty] [int] NULL ," & vbCrLf & vbTab & _
                "[Pallet_Max_No] [nvarchar] (50) COLLATE Chinese_PRC_CI_AS NULL ," & vbCrLf & vbTab & _
                "[op_Date] [datetime] NULL, " & vbCrLf & vbTab & _
                "[SV_ID] [bigint] NULL," & vbCrLf & vbTab & _
                "[RID] bigint Null," & vbCrLf & vbTab & _
                "[Status_ID] smallint Null," & vbCrLf & vbTab & _
                "[AcLotNo] nvarchar(30) NULL," & vbCrLf & vbTab & _
                "[Y] int null," & vbCrLf & vbTab & _
                "[M] int null," & vbCrLf & vbTab & _
                "[D] int null," & vbCrLf & _
                "              [SA_Des] nvarchar(100) Null," & vbCrLf & _
                "              Sub_Entity_ID int null, " & vbCrLf & _
                "              Sub_Entity_Name nvarchar(100) null," & vbCrLf & _
                "    FAT_ID Int null, FAS_ID int null, " & vbCrLf & _
                "    FAI_ID int null, FA_Bu_ID int null, " & vbCrLf & _
                "    FA_Editor nvarchar(200) null, " & vbCrLf & _
                "    FA_opTime datetime null, " & vbCrLf & _
                "    FA_Description nvarchar(500) null, " & vbCrLf & _
                "    FA_Marked bit null," & vbCrLf & _
                "    Manu_SV_Price decimal(24,8) null, " & vbCrLf & _
                "    Manu_SV_PricePlusTax decimaL(24,8) null, " & vbCrLf & _
                "    Manu_SV_TaxRate decimal(18,2) null, " & vbCrLf & _
                "    Manu_SV_Value decimal(24,8) null, " & vbCrLf & _
                "    Manu_SV_ValuePlusTax decimal(24,8) null, " & vbCrLf & _
                "    Manu_SV_OPTime datetime null, " & vbCrLf & _
                "    Manu_SV_Editor nvarchar(200) null, " & vbCrLf & _
                "    Manu_SV_ByQuery bit null, " & vbCrLf & _
                "    Manu_SV_Current int null, " & vbCrLf & _
                "    Manu_SV_Current_ToRMB decimal(24,4) null" & vbCrLf & _
                ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY];" & vbCrLf & vbCrLf & vbCrLf & _
                "ALTER TABLE [dbo].[#TableName] ADD " & vbCrLf & vbTab & vbTab & _
                "CONSTRAINT [DF__#TableName__op_Date__6CD1FFDC] DEFAULT (getdate()) FOR [op_Date];" & vbCrLf

    End Function

    Public Property Bu() As Bu
        Get
            Return mBu
        End Get
        Set(ByVal value As Bu)
            mBu = value
        End Set
    End Property

    Public Property ID() As Long
        Get
            Return mID
        End Get
        Set(ByVal value As Long)
            mID = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    Public Property Ac_Type() As Ac_Book_Type
        Get
            Return mAc_Type
        End Get
        Set(ByVal value As Ac_Book_Type)
            mAc_Type = value
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return mActive
        End Get
        Set(ByVal value As Boolean)
            mActive = value
        End Set
    End Property

    Public Property Ac_Table() As String
        Get
            Return mAc_Table
        End Get
        Set(ByVal value As String)
            mAc_Table = value
        End Set
    End Property

    Public Property Inv_Table() As String
        Get
            Return mInv_Table
        End Get
        Set(ByVal value As String)
            mInv_Table = value
        End Set
    End Property

    Public Property Ac_Titles() As Ac_Titles
        Get
            ' When no titles are held, Load_Ac_Titles is called before returning. If mAc_Titles is
            ' still Nothing afterwards, the next read calls it again, and assigning Nothing
            ' through the setter also makes the next read reload.
            If mAc_Titles Is Nothing Then
                Call Load_Ac_Titles()
            End If

            Return mAc_Titles
        End Get
        Set(ByVal value As Ac_Titles)
            mAc_Titles = value
        End Set
    End Property

    Public Property Wujin() As Boolean
        Get
            Return mWujin
        End Get
        Set(ByVal value As Boolean)
            mWujin = value
        End Set
    End Property

    Public Property StartDate() As Date
        Get
            Return mStartDate
        End Get
        Set(ByVal value As Date)
            mStartDate = value
        End Set
    End Property

    Public Property EndDate() As Date
        Get
            Return mEndDate
        End Get
        Set(ByVal value As Date)
            mEndDate = value
        End Set
    End Property

    Public Property OP_StartDate() As Date
        Get
            Return mOP_StartDate
        End Get
        Set(ByVal value As Date)
            mOP_StartDate = value
        End Set
    End Property

    Public Property OP_EndDate() As Date
        Get
            Return mOP_EndDate
        End Get
        Set(ByVal value As Date)
            mOP_EndDate = value
        End Set
    End Property

    Public Property Remark() As String
        Get
            Return mRemark
        End Get
        Set(ByVal value As String)
            mRemark = value
        End Set
    End Property

    Public Property Book_Year() As Integer
        Get
            Return mBook_Year
        End Get
        Set(ByVal value As Integer)
            mBook_Year = value
        End Set
    End Property

    Public Property RID() As Integer
        Get
            Return _RID
        End Get

        Set(ByVal value As Integer)
            _RID = value
        End Set

    End Property

    Public Property R_Ac_Book() As Ac_Book
        Get
            ' The related book is built from RID on first read and then cached; with RID 0 or less
            ' it stays Nothing unless one is assigned. Changing RID later does not replace a book
            ' already cached. And evaluates both sides, which only costs a field read here.
            If _R_Ac_Book Is Nothing And RID > 0 Then
                _R_Ac_Book = New Ac_Book(RID)
            End If
            Return _R_Ac_Book
        End Get
        Set(ByVal value As Ac_Book)
            _R_Ac_Book = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves every field at its default. RID is 0, so R_Ac_Book yields Nothing until a book or a
    ''' positive RID is set, and the first read of Ac_Titles triggers a load.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Loads the book from its Bu_Ac row; the query text is built by concatenating the numeric ID.
    ''' </summary>
    Public Sub New(ByVal Ac_Book_ID As Long)
        Dim R As DataRow
        ' Every later line reads from R, so a row for this ID has to exist.
        R = DC.GetRow("Select * From Bu_Ac Where ac_book_ID=" & Ac_Book_ID, Nothing)

        ' mBu comes from the shared group lookup by the row's Bu_ID rather than being built here.
        mBu = ERP_RALDATEC.RALDATECGroup.GetBu(R.Item("Bu_ID"))

        mID = R.Item("Ac_Book_ID")

        ' These five columns are converted straight from the row, so a null in any of them makes
        ' the conversion fail.
        mActive = R.Item("Active")
        mName = R.Item("Name")
        mAc_Type = R.Item("Ac_Type")
        mAc_Table = R.Item("Ac_Table")
        mInv_Table = R.Item("Inv_Table")

        ' The remaining columns are passed through DC.Isnull together with a value of the field's
        ' own type, such as False, an empty string or 0.
        mWujin = DC.Isnull(R.Item("wujin"), False)
        mStartDate = DC.Isnull(R.Item("StartDate"), #9/30/2007#)
        mEndDate = DC.Isnull(R.Item("EndDate"), #12/30/2050#)
        mRemark = DC.Isnull(R.Item("Remark"), "")
        mBook_Year = DC.Isnull(R.Item("Book_Year"), 0)
        ' RID is set through its property rather than the field; the setter only stores it, and
        ' R_Ac_Book uses it on first read to load the related book.
        RID = DC.Isnull(R.Item("RID"), 0)

        mOP_StartDate = DC.Isnull(R.Item("op_StartDate"), #9/30/2007#)
        mOP_EndDate = DC.Isnull(R.Item("op_EndDate"), #12/30/2050#)


    End Sub

End Class
