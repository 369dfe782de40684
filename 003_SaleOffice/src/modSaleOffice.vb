' Starts the sale-office application and holds one-off database maintenance routines. main runs
' the start-up initialisation, loads RALDATECGroup and then hands control to the modal login form.
' Most other routines come in pairs: a driver reads every row of the Bu table, and a worker builds
' and runs the SQL for one Bu_ID. Table names get the Bu_ID as a suffix, so Bu_ID 3 gives
' Account_Sheet_3, Lot_3 and Sale_Value_3. Debug_Run sets the RALDATEC and theBu globals before it
' logs in and opens forms directly.
Imports ERP
Imports DataControl
Imports System.Windows.Forms
Imports System.Data.SqlClient


Module modSaleOffice

    ''' <summary>
    ''' The initialisation calls run in this order before the login form opens. main returns only
    ''' when the modal login dialog is closed.
    ''' </summary>
    Sub main()
        DC.Ini(True)
        EU.Ini_EU()
        t_Manage_PC.Ini_thePC()
        RALDATECGroup = New Group
        RALDATECGroup.Load_V2()
        Dim f As New frmSOLogin
        f.ShowDialog()
    End Sub

    ''' <summary>
    ''' The company and its Bu 1 are chosen first, so theBu is set even when the workstation check
    ''' below fails and nothing else runs.
    ''' </summary>
    Private Sub Debug_Run()
        RALDATEC = RALDATECGroup.Get_Company_By_Brief("有限公司")

        theBu = RALDATEC.GetBu(1)

        ' This block runs only on one workstation, identified by its local IP. There it passes Bu
        ' 1 and Bu 3 to DC.LinkUpString and logs in with fixed arguments. It then shows
        ' frmSR_Union and frmSO modally, one after the other, and stops the process with End.
        If Op.MyIP.ToString = "172.16.2.218" Then
            DC.LinkUpString(New List(Of Bu) From {RALDATEC.GetBu(1), RALDATEC.GetBu(3)}, "ID")
            Application.EnableVisualStyles()
            Company.Login(45, 29, 249, "<password>")
            AA.Debug_ShowTime("Login Done")

            Dim f5 As New SaleReport2018_Company
            f5.theBu = theBu
            Dim f_ As New frmSR_Union
            f_.IniType(t_Sale_Report.SaleReportType.Price)
            f_.ShowDialog()
            Dim f As New frmSO(New t_Awarehouse(40), RALDATEC.GetWarehouse(109))
            f.ShowDialog()
            Application.Exit()
            End
        End If
    End Sub


    ''' <summary>
    ''' Runs once per Bu row, and does nothing if the Bu table is empty. Bu_ID is narrowed to Short
    ''' when it is passed on, so a value above 32767 raises an overflow.
    ''' </summary>
    Private Sub Create_Account_Tables()
        Dim Table As DataTable = DC.GetTable("select * from bu", True)

        For i As Integer = 0 To Table.Rows.Count - 1
            Call Create_Account_Table(Table.Rows(i)("Bu_ID"))
        Next

    End Sub

    ''' <summary>
    ''' Builds a single T-SQL script and runs it in one DC.ExecuteNonQuery call. For Bu_ID 3 it
    ''' targets dbo.Account_Sheet_3 with primary key PK_Account_Sheet_3. Re-running it for a Bu
    ''' whose table and default already exist leaves both as they are.
    ''' </summary>
    Private Sub Create_Account_Table(ByVal Bu_ID As Short)
        Dim str As String = ""
        ' USE makes the batch run in the RALDATEC database. The unqualified OBJECT_ID lookups and
        ' the dbo names therefore resolve there, whatever database the connection started in.
        str &= "USE [RALDATEC];" & vbCrLf
        str &= "" & vbCrLf
        ' This OBJECT_ID test guards the CREATE. The ALTER that adds the Audit default below
        ' has its own test on the constraint name.
        str &= "IF  OBJECT_ID('Account_Sheet_" & Bu_ID & "') is null "
        str &= "CREATE TABLE [dbo].[Account_Sheet_" & Bu_ID & "](" & vbCrLf
        ' SID is the identity column, and the clustered primary key below orders it descending.
        str &= "[SID] [bigint] IDENTITY(1,1) NOT NULL," & vbCrLf
        str &= "	[IO] [int] NULL," & vbCrLf
        str &= "	[Date] [datetime] NULL," & vbCrLf
        str &= "	[Entity] [int] NULL," & vbCrLf
        str &= "	[Entity_Name] [nvarchar](200) NULL," & vbCrLf
        str &= "	[Title] [int] NULL," & vbCrLf
        str &= "	[RNo] [nvarchar](50) NULL," & vbCrLf
        str &= "	[Warehouse] [int] NULL," & vbCrLf
        str &= "	[Doer] [int] NULL," & vbCrLf
        str &= "	[Recorder] [int] NULL," & vbCrLf
        str &= "	[Quality] [int] NULL," & vbCrLf
        str &= "	[Remark] [ntext] NULL," & vbCrLf
        str &= "	[Account] [nvarchar](20) NULL," & vbCrLf
        str &= "	[WID] [int] NULL," & vbCrLf
        str &= "	[Ac_Book_ID] [int] NULL," & vbCrLf
        str &= "	[Bu_ID] [int] NULL," & vbCrLf
        str &= "	[RID] [bigint] NULL," & vbCrLf
        ' Audit is NOT NULL, so inserts that leave it out rely on the default constraint added
        ' after the CREATE.
        str &= "	[Audit] [bit] NOT NULL," & vbCrLf
        str &= "	[OutItem_ID] [int] NULL," & vbCrLf
        str &= "	[OutIV_ID] [int] NULL," & vbCrLf
        str &= "	[OutBu_ID] [int] NULL," & vbCrLf
        str &= "	[Out_Program_ID] [bigint] NULL," & vbCrLf
        str &= "	[OutFPT_ID] [bigint] NULL," & vbCrLf
        str &= "	[ASC_ID] [bigint] NULL," & vbCrLf
        str &= "	[Fi_Product_Type_ID] [int] NULL," & vbCrLf
        str &= "	[Fi_Product_Status_ID] [int] NULL," & vbCrLf
        str &= "	[Y] [int] NULL," & vbCrLf
        str &= "	[M] [int] NULL," & vbCrLf
        str &= "	[D] [int] NULL," & vbCrLf
        str &= " CONSTRAINT [PK_Account_Sheet_" & Bu_ID & "] PRIMARY KEY CLUSTERED " & vbCrLf
        str &= "(" & vbCrLf
        str &= "	[SID] DESC" & vbCrLf
        ' FILLFACTOR 90 leaves 10% free space on each leaf page when the index is built.
        str &= ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON, FILLFACTOR = 90) ON [PRIMARY]" & vbCrLf
        str &= ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY];" & vbCrLf
        str &= "" & vbCrLf
        str &= "" & vbCrLf
        ' SQL Server needs constraint names to be unique within a schema, so each Bu gets its own
        ' suffix. Bu 3 gets DF_Account_Sheet_Audit_3.
        str &= "IF  OBJECT_ID('DF_Account_Sheet_Audit_" & Bu_ID & "') is null "
        str &= "ALTER TABLE [dbo].[Account_Sheet_" & Bu_ID & "] ADD  CONSTRAINT [DF_Account_Sheet_Audit_" & Bu_ID & "]  DEFAULT ((0)) FOR [Audit];" & vbCrLf
        str &= "" & vbCrLf
        str &= "" & vbCrLf
        str &= "" & vbCrLf
        DC.ExecuteNonQuery(str)

    End Sub

    ''' <summary>
    ''' Driver for the lot tables. It follows the Create_Account_Tables pattern but passes Bu_ID on
    ''' as an Integer.
    ''' </summary>
    Private Sub Create_Lot_Tables()
        Dim Table As DataTable = DC.GetTable("select * from bu", True)

        For i As Integer = 0 To Table.Rows.Count - 1
            Call Create_Lot_Table(Table.Rows(i)("Bu_ID"))
        Next

    End Sub

    ''' <summary>
    ''' Creates Lot_&lt;Bu_ID&gt; if it is absent, keyed by the descending identity LotID. It then
    ''' adds a default of 101 for LotStatus_ID if that constraint is absent. The script has no USE,
    ''' so the table is created in the connection's current database.
    ''' </summary>
    Private Sub Create_Lot_Table(ByVal Bu_ID As Integer)
        Dim str As String = ""
        str &= "" & vbCrLf
        str &= "IF  OBJECT_ID('Lot_" & Bu_ID & "') is null "
        str &= "CREATE TABLE [dbo].[Lot_" & Bu_ID & "](" & vbCrLf
        str &= "	[LotDate] [datetime] NULL," & vbCrLf
        str &= "	[IV_ID] [int] NULL," & vbCrLf
        str &= "	[LotNo] [nvarchar](50) NULL," & vbCrLf
        str &= "	[LotStatus_ID] [smallint] NULL," & vbCrLf
        str &= "	[LotID] [bigint] IDENTITY(1,1) NOT NULL," & vbCrLf
        str &= "	[LotEndDate] [datetime] NULL," & vbCrLf
        str &= "	[LotQty] [decimal](18, 4) NULL," & vbCrLf
        str &= "	[LotBu_ID] [int] NULL," & vbCrLf
        str &= "	[LotAc_Book_ID] [int] NULL," & vbCrLf
        str &= "	[LotSID] [bigint] NULL," & vbCrLf
        str &= "	[Source_ID] [bigint] NULL," & vbCrLf
        str &= "	[Des_ID] [bigint] NULL," & vbCrLf
        str &= " CONSTRAINT [PK_Lot_" & Bu_ID & "] PRIMARY KEY CLUSTERED " & vbCrLf
        str &= "(" & vbCrLf
        str &= "	[LotID] DESC" & vbCrLf
        str &= ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]" & vbCrLf
        str &= ") ON [PRIMARY];" & vbCrLf
        str &= "" & vbCrLf
        str &= "" & vbCrLf
        str &= "" & vbCrLf
        str &= "IF  OBJECT_ID('DF_Lot_LotStatus_ID_" & Bu_ID & "') is null "
        str &= "ALTER TABLE [dbo].[Lot_" & Bu_ID & "] ADD  CONSTRAINT [DF_Lot_LotStatus_ID_" & Bu_ID & "]  DEFAULT ((101)) FOR [LotStatus_ID]" & vbCrLf
        str &= "" & vbCrLf
        str &= "" & vbCrLf
        str &= "" & vbCrLf
        DC.ExecuteNonQuery(str)

    End Sub

    ''' <summary>
    ''' Adds LotDescription to every Lot_&lt;Bu_ID&gt; table. The ALTER ... ADD has no existence
    ''' check, so each table must exist and must not have the column yet, or SQL Server rejects the
    ''' statement.
    ''' </summary>
    Private Sub Update_Lot_Tables()
        Dim Table As DataTable = DC.GetTable("select * from bu", True)

        For i As Integer = 0 To Table.Rows.Count - 1
            Call Update_Lot_Table(Table.Rows(i)("Bu_ID"))
        Next

    End Sub

    Private Sub Update_Lot_Table(ByVal Bu_ID As Integer)
        DC.ExecuteNonQuery("Alter Table Lot_" & Bu_ID & "  Add LotDescription nvarchar(1000) null")

    End Sub


    ''' <summary>
    ''' This overload takes no arguments and calls the per-Bu overload below for each Bu row.
    ''' </summary>
    Private Sub Create_Sale_Value_Table()
        Dim Table As DataTable = DC.GetTable("select * from bu", True)

        For i As Integer = 0 To Table.Rows.Count - 1
            Call Create_Sale_Value_Table(Table.Rows(i)("Bu_ID"))
        Next
    End Sub

    ''' <summary>
    ''' Unlike the account and lot scripts, this CREATE has no OBJECT_ID guard, so
    ''' Sale_Value_&lt;Bu_ID&gt; must not exist yet. The table is keyed by the ascending identity
    ''' SV_ID under the name PK_Sales_Value_&lt;Bu_ID&gt;.
    ''' </summary>
    Private Sub Create_Sale_Value_Table(ByVal Bu_ID As Integer)
        Dim sqr As String = ""
        sqr &= "" & vbCrLf
        sqr &= "CREATE TABLE [dbo].[Sale_Value_" & Bu_ID & "](" & vbCrLf
        sqr &= "	[SV_ID] [int] IDENTITY(1,1) NOT NULL," & vbCrLf
        sqr &= "	[Customer_ID] [int] NULL," & vbCrLf
        sqr &= "	[CF_ID] [int] NULL," & vbCrLf
        sqr &= "	[CPO_ID] [int] NULL," & vbCrLf
        sqr &= "	[CPOI_ID] [int] NULL," & vbCrLf
        sqr &= "	[Item_ID] [int] NULL," & vbCrLf
        sqr &= "	[IV_ID] [int] NULL," & vbCrLf
        sqr &= "	[PS_ID] [int] NULL," & vbCrLf
        sqr &= "	[Program_ID] [int] NULL," & vbCrLf
        sqr &= "	[Product_ID] [int] NULL," & vbCrLf
        sqr &= "	[CPOI_Qty] [decimal](18, 2) NULL," & vbCrLf
        sqr &= "	[Ac_Title_ID] [bigint] NULL," & vbCrLf
        sqr &= "	[Ac_IO] [smallint] NULL," & vbCrLf
        sqr &= "	[S_Date] [datetime] NULL," & vbCrLf
        sqr &= "	[Pallet_ID] [nvarchar](1000) NULL," & vbCrLf
        sqr &= "	[Delivery_Qty] [decimal](18, 2) NULL," & vbCrLf
        sqr &= "	[Left_Qty] [decimal](18, 2) NULL," & vbCrLf
        sqr &= "	[S_Invoice] [tinyint] NULL," & vbCrLf
        sqr &= "	[RID] [int] NULL," & vbCrLf
        sqr &= "	[S_Qty] [int] NULL," & vbCrLf
        sqr &= "	[S_Price] [decimal](18, 2) NULL," & vbCrLf
        sqr &= "	[S_Value] [decimal](18, 2) NULL," & vbCrLf
        sqr &= "	[Bu_ID] [int] NULL," & vbCrLf
        sqr &= "	[Company_ID] [int] NULL," & vbCrLf
        sqr &= "	[Ac_Book_ID] [int] NULL," & vbCrLf
        sqr &= "	[Ac_ID] [bigint] NULL," & vbCrLf
        sqr &= "	[RecDate] [datetime] NULL," & vbCrLf
        sqr &= "	[opDate] [datetime] NULL," & vbCrLf
        sqr &= "	[SID] [bigint] NULL," & vbCrLf
        sqr &= "	[SV_Remark] [ntext] NULL," & vbCrLf
        sqr &= "	[Delivery_ID] [bigint] NULL," & vbCrLf
        sqr &= "	[Currency] [int] NULL," & vbCrLf
        sqr &= "	[PayDate] [datetime] NULL," & vbCrLf
        sqr &= "	[Payed] [tinyint] NULL," & vbCrLf
        sqr &= "	[Account_Sheet_Table] [nvarchar](50) NULL," & vbCrLf
        sqr &= " CONSTRAINT [PK_Sales_Value_" & Bu_ID & "] PRIMARY KEY CLUSTERED " & vbCrLf
        sqr &= "(" & vbCrLf
        sqr &= "	[SV_ID] ASC" & vbCrLf
        sqr &= ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]" & vbCrLf
        sqr &= ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]" & vbCrLf
        sqr &= "" & vbCrLf
        DC.ExecuteNonQuery(sqr)

    End Sub

    ''' <summary>
    ''' Adds AW_ID to each Sale_Value_&lt;Bu_ID&gt; table. The preconditions are the same as for
    ''' Update_Lot_Tables: each table must exist and lack the column.
    ''' </summary>
    Private Sub Update_Sale_Value_Table()
        Dim Table As DataTable = DC.GetTable("select * from bu", True)

        For i As Integer = 0 To Table.Rows.Count - 1
            Call Update_Sale_Value_Table(Table.Rows(i)("Bu_ID"))
        Next

    End Sub

    Private Sub Update_Sale_Value_Table(ByVal Bu_ID As Integer)
        DC.ExecuteNonQuery("Alter Table Sale_Value_" & Bu_ID & " Add AW_ID int null")
    End Sub

    ''' <summary>
    ''' Adds Delivery_ID to each Account_Sheet_&lt;Bu_ID&gt; table, one ALTER per Bu row, with no
    ''' check for an existing column.
    ''' </summary>
    Private Sub Update_Account_Sheet()
        Dim Table As DataTable = DC.GetTable("select * from bu", True)

        For i As Integer = 0 To Table.Rows.Count - 1
            Call Update_Account_Sheet(Table.Rows(i)("Bu_ID"))
        Next
    End Sub


    Private Sub Update_Account_Sheet(ByVal Bu_ID As Integer)
        DC.ExecuteNonQuery("Alter Table Account_Sheet_" & Bu_ID & " Add Delivery_ID bigint null")
    End Sub

    Private Sub Adjust_Title_Minus_Qty()
    End Sub
    ''' <summary>
    ''' Flips the sign of quantities for titles 817, 820, 821 and 830. It first collects the
    ''' distinct non-null Account values from those rows of Account_Sheet_&lt;Bu_ID&gt;. In each
    ''' table so named it negates ac_io and Ac_Quantity, and last it negates IO in the sheet itself.
    ''' Every run negates again, so an IO of 5 becomes -5 and a second run gives 5.
    ''' </summary>
    Private Sub Adjust_Title_Minus_Qty(ByVal Bu_ID As Integer)

        Dim Sheet_Table As String = "Account_Sheet_" & Bu_ID

        Dim sqr As String = "Select * From " & Sheet_Table & " Where title IN (817,820,821,830) "

        Dim Table As DataTable = DC.GetTable("Select distinct Account  From " & Sheet_Table & " Where Account is not null and title IN (817,820,821,830) ", True)

        For i As Integer = 0 To Table.Rows.Count - 1

            ' The Account value is used as it stands as the table name in the UPDATE below.
            Dim Account_Sheet_Table As String = Table.Rows(i)("Account")

            DC.ExecuteNonQuery("update " & Account_Sheet_Table & " Set ac_io=-ac_io, Ac_Quantity =-Ac_Quantity  from " & Account_Sheet_Table & " " &
                    "where Ac_Title_ID  IN (817,820,821,830)")
        Next

        DC.ExecuteNonQuery("Update " & Sheet_Table & " Set IO=-IO From " & Sheet_Table & " Where Title In  (817,820,821,830) ")
    End Sub


    ''' <summary>
    ''' For every Bu row, adds a nullable IsRed column to Account_Sheet_&lt;IDValue&gt; and sets it
    ''' to 0 in all existing rows, because a newly added nullable column starts as NULL. The ALTER
    ''' and the UPDATE are separate calls, so the UPDATE is compiled after the column exists.
    ''' </summary>
    Public Sub Add_Account_Sheet_X_IsRed()
        Dim Table As DataTable = DC.GetTable("Select * From Bu", True)

        For i As Integer = 0 To Table.Rows.Count - 1
            Dim Bu As t_Bu = New t_Bu(Table.Rows(i))

            Dim Account_Sheet_Table As String = "Account_Sheet_" & Bu.IDValue

            DC.ExecuteNonQuery(" Alter Table " & Account_Sheet_Table & " Add IsRed bit null; ")
            DC.ExecuteNonQuery("Update " & Account_Sheet_Table & " Set IsRed=0 ")
        Next

    End Sub

    ''' <summary>
    ''' Follows the Add_Account_Sheet_X_IsRed pattern, adding four columns in one ALTER. Only
    ''' Deleted is then set to 0 in existing rows; DeletedBy, DeletedByName and Delete_Time stay
    ''' NULL.
    ''' </summary>
    Public Sub Add_Account_Sheet_X_Deleted()
        Dim Table As DataTable = DC.GetTable("Select * From Bu", True)

        For i As Integer = 0 To Table.Rows.Count - 1
            Dim Bu As t_Bu = New t_Bu(Table.Rows(i))

            Dim Account_Sheet_Table As String = "Account_Sheet_" & Bu.IDValue

            DC.ExecuteNonQuery(" Alter Table " & Account_Sheet_Table & " Add Deleted bit null, DeletedBy int null, DeletedByName nvarchar(50), Delete_Time DateTime null ; ")
            DC.ExecuteNonQuery("Update " & Account_Sheet_Table & " Set Deleted=0 ")
        Next

    End Sub

End Module
