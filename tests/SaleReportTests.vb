Imports SaleOffice

''' <summary>
''' SaleOffice: the report jobs and the project, product-format and requirement-plan jobs
''' as the user runs them: frmSO opened as frmSOLogin.Start_Specific_Program opens it, its tab opened,
''' its button pressed (message boxes answered from a timer), then the grid and the database read back; and
''' the rules under the over-stock report through the report classes. Each test makes its own company, unit,
''' outside warehouse with its book, customer facility and product in the stand-in database.
''' </summary>
Public Class SaleReportTests

    Private Const Y As Integer = 2026
    Private Const M As Integer = 3

    Private Class Site
        Inherits SaleSite
        Public LotID As Long
    End Class

    Private Shared Function NewSite(ByVal OutInvDays As Integer, ByVal Price As Decimal, ByVal BackPrice As Decimal) As Site
        DC.Ini(True)
        Dim T As String = Tag()
        Dim S As New Site
        Dim C As Integer = AddCompany("报表", T)
        Dim Bu_ID As Integer = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled", New Object() {"外库" & T, C, True}, "Bu_ID"))
        LoadGroup(C)
        ERP_RALDATEC.theRole = New Role With {.HR_ID = 1, .HR_Name = "报表测试"}
        S.B = ERP_RALDATEC.RALDATECGroup.GetBu(CLng(Bu_ID))

        DC.ExecuteNonQuery("CREATE TABLE [dbo].[" & S.B.Lot_Table & "] ([LotID] [bigint] IDENTITY(1,1) NOT NULL, [LotNo] [nvarchar](200) NULL, " &
                           "[LotDate] [datetime] NULL, [LotStatus_ID] [int] NULL, [LotQty] [decimal](19, 4) NULL, [Des_ID] [bigint] NULL, " &
                           "[LotDescription] [nvarchar](200) NULL)")
        Dim Ledger As String = "Ac_SO_" & T
        DC.ExecuteNonQuery("CREATE TABLE [dbo].[" & Ledger & "] ([Ac_ID] [bigint] IDENTITY(1,1) NOT NULL, [Ac_Date] [datetime] NULL, [Ac_IO] [int] NULL, " &
                           "[Ac_Title_ID] [int] NULL, [Ac_Quantity] [decimal](24, 4) NULL, [LotID] [bigint] NULL, [Ac_Entity] [bigint] NULL, " &
                           "[Product_ID] [int] NULL, [PS_ID] [int] NULL, [Status_ID] [smallint] NULL, [SID] [bigint] NULL, [Delivery_ID] [bigint] NULL)")
        Dim Book_ID As Long = DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,StartDate",
                                        New Object() {Bu_ID, C, "外库帐", CInt(Ac_Book_Type.SO), Ledger, "", True, New Date(Y - 1, 1, 1)}, "Ac_Book_ID")
        S.Book = New Ac_Book(Book_ID)

        Dim W_ID As Long = DC.Insert("Warehouse", "Warehouse_Name,Company_ID", New Object() {"仓库" & T, C}, "Warehouse_ID")
        S.Wa = New WareHouse(Nothing, DC.GetRow("Select * From Warehouse Where Warehouse_ID=" & W_ID))
        Dim AW_ID As Integer = CInt(DC.Insert("Awarehouse", "Warehouse_ID,Company_ID,AW_Name", New Object() {W_ID, C, "外库" & T}, "AW_ID"))
        S.AW = New t_Awarehouse(AW_ID)

        Dim Cu As Integer = CInt(DC.Insert("Customer", "Customer_Chinese_Name,Customer_English_Name", New Object() {"客户" & T, "Cu " & T}, "Customer_ID"))
        S.CF_ID = CInt(DC.Insert("Customer_Facility", "Customer_ID,CF_Chinese_Name,OutInvDays", New Object() {Cu, "工厂" & T, OutInvDays}, "CF_ID"))
        DC.Insert("CF_AW", "CF_ID,AW_ID", New Object() {S.CF_ID, AW_ID}, "CF_ID")

        Dim Program_ID As Long = DC.Insert("Program", "Program_Name,Start_Date,Company_ID,Bu_ID", New Object() {"项目" & T, Today, C, Bu_ID}, "Program_ID")
        S.Product_ID = CInt(DC.Insert("Product", "Program_ID,Product_Chinese_Name,Product_PartNo,Product_Version,Abb",
                                      New Object() {Program_ID, "雨刮" & T, "PN" & T, "A", "YG" & T}, "Product_ID"))
        S.PS_ID = CInt(DC.Insert("PS_Version", "Product_ID,PS_Version,PS_Table,PS_EffectiveDate,Active", New Object() {S.Product_ID, "A", "PS_" & S.Product_ID & "_A", New Date(Y - 1, 1, 1), True}, "PS_ID"))
        DC.Update("Product", "Current_PS", New Object() {S.PS_ID}, "Product_ID", S.Product_ID)
        ' The product is item 1 of the program, and the program is the facility's.
        DC.Insert("PM_PD", "Program_ID,Product_ID,No,Plan_Include", New Object() {Program_ID, S.Product_ID, 1, True}, "PM_PD_ID")
        DC.Insert("Cu_Pm", "CF_PM_NO,CF_ID,Program_ID", New Object() {1, S.CF_ID, Program_ID}, "Cu_PM_ID")
        DC.Insert("Cu_Pr", "CF_ID,Product_ID,PS_ID,PricePlusTax,BackupPlusTax,EffectiveDate,ExpireDate",
                  New Object() {S.CF_ID, S.Product_ID, S.PS_ID, Price, BackPrice, New Date(Y - 1, 1, 1), New Date(Y + 1, 1, 1)}, "CPR_ID")

        S.LotID = DC.Insert(S.B.Lot_Table, "LotNo,LotDate,LotStatus_ID,LotQty,Des_ID", New Object() {"L" & T, New Date(Y, M, 2), 101, 100D, S.CF_ID}, "LotID")
        Return S
    End Function

    Private Shared Sub Entry(ByVal S As Site, ByVal D As Date, ByVal Title As Integer, ByVal IO As Integer, ByVal Qty As Decimal)
        DC.Insert(S.Book.Ac_Table, "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity,LotID,Ac_Entity,Product_ID,PS_ID,Status_ID",
                  New Object() {D, IO, Title, Qty, S.LotID, S.CF_ID, S.Product_ID, S.PS_ID, 101}, "Ac_ID")
    End Sub

    ''' <summary>
    ''' 库存超标报表: the user with the month-report permit presses 统计库存超标报表 for March: 100 received
    ''' and 52 set out leave 48; 52/26 = 2 a day times 10 allowed days is 20 required, so 28 are over, worth
    ''' 28 × 5 = 140 with a 1% penalty of 1.4.
    ''' </summary>
    <Fact>
    Public Sub stock_over_the_allowed_days_is_reported_with_its_value_and_penalty()
        Dim S As MainSite = NewMainSite(t_FM_Fun.en_Fun.月报表)
        DC.Update("Customer_Facility", "OutInvDays", New Object() {10}, "CF_ID", S.CF_ID)
        Price(S)
        Dim L As Long = Entry(S, New Date(Y, M, 2), 801, 1, 100D, 0)
        Entry(S, New Date(Y, M, 20), 802, -1, 52D, L)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Open_Tab(Main, "tpInvTooMuch")
            Member(Of C1.Win.C1Ribbon.RibbonDatePicker)(Main, "dpInvTM").Value = New Date(Y, M, 15)
            Press(Main, "rbInvTM")
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgInvTM")
            Dim DT As DataTable = CType(fg.DataSource, DataTable)
            Assert.Equal(1, DT.Rows.Count)
            Dim Row As DataRow = DT.Rows(0)
            Assert.Equal(S.CF_ID, CInt(Row("CF_ID")))
            Assert.Equal(S.Product_ID, CInt(Row("Product_ID")))
            Assert.Equal(48D, CDec(Row("本月结余")))
            Assert.Equal(52D, CDec(Row("本月出库")))
            Assert.Equal(2, CInt(Row("日装车量")))
            Assert.Equal(10, CInt(Row("天数")))
            Assert.Equal(20, CInt(Row("公司要求库存")))
            Assert.Equal(28, CInt(Row("库存超出数量")))
            Assert.Equal(5D, CDec(Row("单价含税")))
            Assert.Equal(140D, CDec(Row("库存超出金额")))
            Assert.Equal(1.4D, CDec(Row("库存超出罚款额")))
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' The union report over the unit's SO books, one unit as SaleReport_Union_CF_ManySHB_Product
    ''' runs it: the stock per facility and version, the month's set-out of the unit's repair books
    ''' and the version's price give the same excess as the warehouse report.
    ''' </summary>
    <Fact>
    Public Sub Union_report_values_stock_over_the_allowed_days_per_version()
        Dim S As Site = NewSite(10, 5D, 4D)
        ' The month's movements are read from the unit's repair books: here the same ledger.
        DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,StartDate",
                  New Object() {S.B.ID, S.B.Company.ID, "维修帐", CInt(Ac_Book_Type.Repair), S.Book.Ac_Table, "", True, New Date(Y - 1, 1, 1)}, "Ac_Book_ID")
        Entry(S, New Date(Y, M, 2), 801, 1, 100D)
        Entry(S, New Date(Y, M, 20), 802, -1, 52D)
        ' An entry of the next month is not stock of this one.
        Entry(S, New Date(Y, M + 1, 3), 802, -1, 40D)

        Dim R As New SaleReport_Union_CF
        R.Ini_Data(S.B, Y, M)
        R.fgReport = New C1.Win.C1FlexGrid.C1FlexGrid
        Dim DT As DataTable = R.Real_Time_Stat_Inv_Too_Much(Y, M)

        Assert.Equal(1, DT.Rows.Count)
        Dim Row As DataRow = DT.Rows(0)
        Assert.Equal(S.PS_ID, CInt(Row("PS_ID")))
        Assert.Equal(48D, CDec(Row("本月结余")))
        Assert.Equal(52D, CDec(Row("本月出库")))
        Assert.Equal(28, CInt(Row("库存超出数量")))
        Assert.Equal(5D, CDec(Row("单价含税")))
        Assert.Equal(140D, CDec(Row("库存超出金额")))
    End Sub

    ''' <summary>
    ''' The union over-stock report blanks a zero month outbound like the other zero figures: 100 received
    ''' and nothing set out leaves 本月出库 empty, not 0.
    ''' </summary>
    <Fact>
    Public Sub Union_report_blanks_a_zero_month_outbound()
        Dim S As Site = NewSite(10, 5D, 4D)
        DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,StartDate",
                  New Object() {S.B.ID, S.B.Company.ID, "维修帐", CInt(Ac_Book_Type.Repair), S.Book.Ac_Table, "", True, New Date(Y - 1, 1, 1)}, "Ac_Book_ID")
        Entry(S, New Date(Y, M, 2), 801, 1, 100D)

        Dim R As New SaleReport_Union_CF
        R.Ini_Data(S.B, Y, M)
        R.fgReport = New C1.Win.C1FlexGrid.C1FlexGrid
        Dim Row As DataRow = Assert.Single(R.Real_Time_Stat_Inv_Too_Much(Y, M).Rows.Cast(Of DataRow))
        Assert.Equal(100D, CDec(Row("本月结余")))
        Assert.True(IsDBNull(Row("本月出库")))
    End Sub

    ''' <summary>
    ''' The union sales report names the facility's own program when the version also sits, as item 7,
    ''' in another customer's program: the row shows item 1 of the facility's program.
    ''' </summary>
    <Fact>
    Public Sub Union_report_names_the_facilitys_own_program_for_a_version_in_several_programs()
        Dim S As Site = NewSite(10, 5D, 4D)
        DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,StartDate",
                  New Object() {S.B.ID, S.B.Company.ID, "维修帐", CInt(Ac_Book_Type.Repair), S.Book.Ac_Table, "", True, New Date(Y - 1, 1, 1)}, "Ac_Book_ID")
        Entry(S, New Date(Y, M, 2), 801, 1, 100D)
        Dim T As String = Tag()
        Dim Cu As Integer = CInt(DC.Insert("Customer", "Customer_Chinese_Name,Customer_English_Name", New Object() {"客户" & T, "Cu " & T}, "Customer_ID"))
        Dim CF2 As Integer = CInt(DC.Insert("Customer_Facility", "Customer_ID,CF_Chinese_Name,OutInvDays", New Object() {Cu, "工厂" & T, 10}, "CF_ID"))
        Dim Pm2 As Long = DC.Insert("Program", "Program_Name,Start_Date,Company_ID,Bu_ID", New Object() {"别的项目" & T, Today, S.B.Company.ID, S.B.ID}, "Program_ID")
        ' The other customer's links are stored first.
        Dim Pm1 As Long = CLng(DC.GetRow("Select Program_ID From Cu_Pm Where CF_ID=" & S.CF_ID)("Program_ID"))
        DC.ExecuteNonQuery("Delete From Cu_Pm Where CF_ID=" & S.CF_ID)
        DC.ExecuteNonQuery("Delete From PM_PD Where Program_ID=" & Pm1)
        DC.Insert("PM_PD", "Program_ID,Product_ID,No,Plan_Include", New Object() {Pm2, S.Product_ID, 7, True}, "PM_PD_ID")
        DC.Insert("Cu_Pm", "CF_PM_NO,CF_ID,Program_ID", New Object() {1, CF2, Pm2}, "Cu_PM_ID")
        DC.Insert("PM_PD", "Program_ID,Product_ID,No,Plan_Include", New Object() {Pm1, S.Product_ID, 1, True}, "PM_PD_ID")
        DC.Insert("Cu_Pm", "CF_PM_NO,CF_ID,Program_ID", New Object() {1, S.CF_ID, Pm1}, "Cu_PM_ID")

        Dim R As New SaleReport_Union_CF
        R.Ini_Data(S.B, Y, M)
        R.StatusLabel = New ToolStripStatusLabel
        Dim Row As DataRow = Assert.Single(R.Real_Time_Stat_Sale().Rows.Cast(Of DataRow))
        Assert.Equal(S.CF_ID, CInt(Row("CF_ID")))
        Assert.Equal(1, CInt(Row("No")))
        Assert.StartsWith("项目", CStr(Row("项目")))
    End Sub

    ''' <summary>
    ''' 统计报表客户公司: the user with the settlement permit presses 统计报表客户公司 for March: 30 left from
    ''' February, 100 received, 52 set out and 5 sent out as spare parts leave 73, all good stock.
    ''' </summary>
    <Fact>
    Public Sub monthly_report_carries_last_month_stock_through_the_months_movements()
        Dim S As MainSite = NewMainSite(t_FM_Fun.en_Fun.SO_Invoice_Mark_AsKT)
        Price(S)
        Dim L As Long = Entry(S, New Date(Y, M - 1, 10), 801, 1, 30D, 0)
        Entry(S, New Date(Y, M, 2), 801, 1, 100D, L)
        Entry(S, New Date(Y, M, 20), 802, -1, 52D, L)
        Entry(S, New Date(Y, M, 21), 811, -1, 5D, L)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            March(Main)
            Press(Main, "rbStat")
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgMR")
            Dim Rows() As DataRow = CType(fg.DataSource, DataTable).Select("CF_ID=" & S.CF_ID & " And PS_ID=" & S.PS_ID)
            Assert.Single(Rows)
            Dim Row As DataRow = Rows(0)
            Assert.Equal(30D, CDec(Row("上月结余")))
            Assert.Equal(100D, CDec(Row("配套入库")))
            Assert.Equal(52D, CDec(Row("配套出库")))
            Assert.Equal(5D, CDec(Row("备品出库")))
            Assert.Equal(73D, CDec(Row("合格结余")))
            Assert.Equal(73D, CDec(Row("本月结余")))
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 统计报表客户公司 with a second facility of the outside warehouse that has in the period only a February invoice
    ''' of 500 unpaid: it gets its own row (PS_ID 0) with the 500 owed at the start and end of March, and the
    ''' price marking after the report passes over that row.
    ''' </summary>
    <Fact>
    Public Sub monthly_report_shows_a_facility_with_only_a_receivable_balance()
        Dim S As MainSite = NewMainSite(t_FM_Fun.en_Fun.SO_Invoice_Mark_AsKT)
        Price(S)
        Entry(S, New Date(Y, M, 2), 801, 1, 100D, 0)
        Dim CF2 As Integer = AddFacility(S.C, S.B.ID, S.AW.IDValue, S.T & "b", 30)
        DC.Insert("Cu_Invoice", "CI_Date,CF_ID,Company_ID,CI_MoneyPlusTax", New Object() {New Date(Y, M - 1, 10), CF2, S.C, 500D}, "CI_ID")
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            March(Main)
            Press(Main, "rbStat")
            Dim dt As DataTable = CType(Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgMR").DataSource, DataTable)
            Assert.Single(dt.Select("CF_ID=" & S.CF_ID & " And PS_ID=" & S.PS_ID))
            Dim Rows() As DataRow = dt.Select("CF_ID=" & CF2)
            Assert.Single(Rows)
            Assert.Equal(0, CInt(Rows(0)("PS_ID")))
            Assert.Equal(500D, CDec(Rows(0)("应收款上月结余")))
            Assert.Equal(500D, CDec(Rows(0)("应收款本月结余")))
            Main.Close()
        End Using
    End Sub

#Region " The main window "

    Private Class MainSite
        Inherits SaleSite
        Public Program_ID As Integer
    End Class

    Private Shared Function NewMainSite(ByVal ParamArray Permits() As t_FM_Fun.en_Fun) As MainSite
        DC.Ini(True)
        Dim S As New MainSite With {.T = Tag()}
        Dim T As String = S.T
        S.C = AddCompany("外库", T)
        Dim Bu_ID As Integer = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled,IO", New Object() {"外库" & T, S.C, True, -1}, "Bu_ID"))
        Dim W_ID As Integer
        Dim AW_ID As Integer = AddOutsideWarehouse(S.C, "仓库" & T, "外库" & T, W_ID)
        AddUnitTables(Bu_ID)
        Dim Book_ID As Long = AddOutsideBook(S.C, Bu_ID, W_ID, T)
        S.CF_ID = AddFacility(S.C, Bu_ID, AW_ID, T, 30)
        S.Program_ID = CInt(DC.Insert("Program", "Program_Name,Start_Date,Company_ID,Bu_ID", New Object() {"项目" & T, Today, S.C, Bu_ID}, "Program_ID"))
        Dim CFB As Integer = CInt(DC.Insert("CF_Base", "CF_Base_Name,CF_ID", New Object() {"车间" & T, S.CF_ID}, "CFB_ID"))
        DC.Insert("CF_Base_Program", "CFB_ID,Program_ID", New Object() {CFB, S.Program_ID}, "CFBP_ID")
        DC.Insert("Cu_Pm", "CF_PM_NO,CF_ID,Program_ID", New Object() {1, S.CF_ID, S.Program_ID}, "Cu_PM_ID")
        Dim Item As Integer = CInt(DC.Insert("Item", "Item,Item_Name,Item_Unit", New Object() {"I" & T, "雨刮" & T, "PCS"}, "Item_ID"))
        S.Product_ID = CInt(DC.Insert("Product", "Program_ID,Product_Chinese_Name,Product_PartNo,Product_Version,Abb,Item_ID",
                                      New Object() {S.Program_ID, "雨刮" & T, "PN" & T, "A", "YG" & T, Item}, "Product_ID"))
        S.PS_ID = CInt(DC.Insert("PS_Version", "Product_ID,PS_Version,PS_Table,PS_EffectiveDate,Active", New Object() {S.Product_ID, "A", "PS_" & S.Product_ID & "_A", #1/1/2026#, True}, "PS_ID"))
        DC.Insert("PM_PD", "Program_ID,Product_ID,No,Plan_Include", New Object() {S.Program_ID, S.Product_ID, 1, True}, "PM_PD_ID")

        Dim Dep As Integer = CInt(DC.Insert("Department", "Department_Name,Company_ID,Hide,IsVirtual", New Object() {"驻外办" & T, S.C, False, False}, "Department_ID"))

        Dim HR As Integer = CInt(DC.Insert("HR", "HR_Name", New Object() {"报表员" & T}, "HR_ID"))
        For Each F As t_FM_Fun.en_Fun In Permits
            DC.Insert("FM_Permit", "HR_ID,Fun_ID,FA_Scope_ID,Enabled,Permit", New Object() {HR, CInt(F), 1, True, True}, "FP_ID")
        Next

        LoadGroup(S.C)
        ERP_RALDATEC.theRole = New Role With {.HR_ID = HR, .HR_Name = "报表员" & T, .Department_ID = Dep}
        S.B = ERP_RALDATEC.RALDATECGroup.GetBu(CLng(Bu_ID))
        S.AW = New t_Awarehouse(AW_ID)
        S.Book = New Ac_Book(Book_ID)
        Return S
    End Function

    Private Shared Sub Stock(ByVal S As MainSite, ByVal Qty As Decimal)
        Dim LotID As Long = DC.Insert(S.B.Lot_Table, "LotNo,LotDate,LotStatus_ID,LotQty,Des_ID", New Object() {"L" & S.T, #1/5/2026#, 101, Qty, S.CF_ID}, "LotID")
        DC.Insert(S.Book.Inv_Table, "LotID,Product_ID,PS_ID,Status_ID,Inv_Qty", New Object() {LotID, S.Product_ID, S.PS_ID, 101, Qty}, "Inv_ID")
    End Sub

    Private Shared Sub Sale(ByVal S As MainSite, ByVal D As Date, ByVal Qty As Integer)
        DC.Insert("Sale_Value", "S_Date,CF_ID,PS_ID,Product_ID,Program_ID,Ac_Title_ID,Ac_IO,S_Qty,Bu_ID,Ac_Book_ID,Company_ID",
                  New Object() {D, S.CF_ID, S.PS_ID, S.Product_ID, S.Program_ID, 802, 1, Qty, S.B.ID, S.Book.ID, S.C}, "SV_ID")
    End Sub

    Private Shared Sub Open_Tab(ByVal F As Object, ByVal Page As String)
        Member(Of System.Windows.Forms.TabControl)(F, "cdtSO").SelectedTab = Member(Of System.Windows.Forms.TabPage)(F, Page)
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Shared Sub March(ByVal Main As SaleOffice.frmSO)
        Open_Tab(Main, "tpReport")
        Member(Of C1.Win.C1Ribbon.RibbonDatePicker)(Main, "dpReport").Value = #3/15/2026#
    End Sub

    Private Shared Sub June_Plan(ByVal Main As SaleOffice.frmSO)
        Open_Tab(Main, "tpSOPlan")
        Member(Of C1.Win.C1Ribbon.RibbonDatePicker)(Main, "dpSOPlan_Month").Value = #6/1/2026#
        Press(Main, "rbSOPlan_NewMonth")
    End Sub

    Private Shared Function Project_List(ByVal Main As SaleOffice.frmSO) As C1.Win.C1FlexGrid.C1FlexGrid
        Open_Tab(Main, "tpPro")
        Member(Of System.Windows.Forms.Button)(Main, "btnLoadMyPros").PerformClick()
        Return Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgPros")
    End Function

    Private Shared Sub Edit(ByVal F As Object, ByVal Grid As String, ByVal Row As Integer, ByVal Col As String, ByVal V As Object)
        Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(F, Grid)
        fg(Row, Col) = V
        F.GetType.GetMethod(Grid & "_AfterEdit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(F, New Object() {fg, New C1.Win.C1FlexGrid.RowColEventArgs(Row, fg.Cols(Col).Index)})
    End Sub

    Private Shared Function Entry(ByVal S As MainSite, ByVal D As Date, ByVal Title As Integer, ByVal IO As Integer, ByVal Qty As Decimal, ByVal LotID As Long) As Long
        If LotID = 0 Then LotID = DC.Insert(S.B.Lot_Table, "LotNo,LotDate,LotStatus_ID,LotQty,Des_ID", New Object() {"L" & S.T, D, 101, Qty, S.CF_ID}, "LotID")
        DC.Insert(S.Book.Ac_Table, "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity,LotID,Ac_Entity,Product_ID,PS_ID,Status_ID,Y,M,D",
                  New Object() {D, IO, Title, Qty, LotID, S.CF_ID, S.Product_ID, S.PS_ID, 101, D.Year, D.Month, D.Day}, "Ac_ID")
        Return LotID
    End Function

    Private Shared Function PlanRows(ByVal SOPM_ID As Integer) As DataTable
        Return DC.GetTable("Select * From SO_Need_Plan Where SOPM_ID=" & SOPM_ID & " Order By SOP_ID", True)
    End Function

    Private Shared Function Plans(ByVal S As MainSite) As DataTable
        Return DC.GetTable("Select * From SO_Need_Plan_Month Where AW_ID=" & S.AW.IDValue & " Order By SOPM_ID", True)
    End Function

#End Region

    ''' <summary>
    ''' 合并生产主体: the month report over every book of the warehouse, for a user without the settlement
    ''' permit (the reduced columns): March carries February's 30, receives 100 and takes out 52, leaving 78.
    ''' </summary>
    <Fact>
    Public Sub report_over_all_books_of_the_warehouse_counts_the_month()
        Dim S As MainSite = NewMainSite()
        Feb_And_March(S)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            March(Main)
            Using A As New Dialogs
                Press(Main, "rbMergeManySHB")
            End Using
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgMR")
            Dim Rows() As DataRow = CType(fg.DataSource, DataTable).Select("CF_ID=" & S.CF_ID & " And PS_ID=" & S.PS_ID)
            Assert.Single(Rows)
            Assert.Equal(30D, CDec(Rows(0)("上月结余")))
            Assert.Equal(100D, CDec(Rows(0)("配套入库")))
            Assert.Equal(52D, CDec(Rows(0)("配套出库")))
            Assert.Equal(78D, CDec(Rows(0)("本月结余")))
            Assert.Equal(78D, CDec(Rows(0)("合格结余")))
            Assert.Equal(130D, CDec(Rows(0)("累计入库")))
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 报表与明细核对: after the merged report, the check compares each figure with the sum of its
    ''' detail rows and marks only the one that differs (配套出库 made 60 against the ledger's 52).
    ''' </summary>
    <Fact>
    Public Sub check_marks_only_the_figure_that_differs_from_its_detail()
        Dim S As MainSite = NewMainSite()
        Dim L As Long = Entry(S, #3/2/2026#, 801, 1, 100D, 0)
        Entry(S, #3/20/2026#, 802, -1, 52D, L)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            March(Main)
            Using A As New Dialogs
                Press(Main, "rbMergeManySHB")
                Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgMR")
                Dim R As Integer = fg.FindRow(S.PS_ID, fg.Rows.Fixed, fg.Cols("PS_ID").Index, False)
                fg(R, "配套出库") = 60D
                Press(Main, "rbCheckReportWithDetailSum")
                Dim Style = Function(Col As String) fg.GetCellStyle(R, fg.Cols(Col).Index)
                Assert.NotNull(Style("配套出库"))
                Assert.Equal("DetailNotMatch", Style("配套出库").Name)
                Assert.True(Style("配套入库") Is Nothing OrElse Style("配套入库").Name <> "DetailNotMatch")
                Assert.True(Style("本月结余") Is Nothing OrElse Style("本月结余").Name <> "DetailNotMatch")
                Assert.False(Member(Of C1.Win.C1Ribbon.RibbonButton)(Main, "rbCheckReportWithDetailSumStop").Visible)
            End Using
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 导出Excel: the report on screen goes into a workbook from the 销售月报 template: the title in A1
    ''' and the rows from row 5, here the facility's row with its 100 received, 52 taken out and 48 left.
    ''' </summary>
    <Fact>
    Public Sub report_is_exported_into_the_monthly_report_workbook()
        Dim S As MainSite = NewMainSite()
        Dim L As Long = Entry(S, #3/2/2026#, 801, 1, 100D, 0)
        Entry(S, #3/20/2026#, 802, -1, 52D, L)
        Dim Since As Date = Now.AddSeconds(-1)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            March(Main)
            Using A As New Dialogs
                Press(Main, "rbMergeManySHB")
            End Using
            Press(Main, "rbExportExcel")
            Main.Close()
        End Using
        Dim Title As String = "仓库" & S.T & " 统计报表 2026年3月"
        Dim Sh As NPOI.SS.UserModel.ISheet = Nothing
        For Each F As String In IO.Directory.GetFiles(IO.Path.GetTempPath(), "销售月报*.xls")
            If IO.File.GetLastWriteTime(F) < Since Then Continue For
            Using St As New IO.FileStream(F, IO.FileMode.Open, IO.FileAccess.Read)
                Dim X As NPOI.SS.UserModel.ISheet = New NPOI.HSSF.UserModel.HSSFWorkbook(St).GetSheet("Sheet1")
                If X.GetRow(0)?.GetCell(0)?.ToString = Title Then Sh = X
            End Using
        Next
        Assert.NotNull(Sh)
        Dim Cells As List(Of String) = Sh.GetRow(4).Cells.Select(Function(c) c.ToString).ToList
        Assert.Contains("工厂" & S.T, Cells)
        Assert.Contains("100", Cells)
        Assert.Contains("52", Cells)
        Assert.Contains("48", Cells)
    End Sub

    ''' <summary>
    ''' 项目清单: 检索 lists the product of the facility's program with its number in the program; typing
    ''' 3 into No stores it (PM_PD.No), 5 typed into 项目排序 is stored for the program (Cu_Pm) and the reloaded
    ''' list shows it, and unticking 计划 takes the product out of the plan (Plan_Include).
    ''' </summary>
    <Fact>
    Public Sub project_list_shows_the_programs_products_and_stores_their_order_and_plan_flag()
        Dim S As MainSite = NewMainSite()
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Project_List(Main)
            Assert.Equal(1, fg.Rows.Count - fg.Rows.Fixed)
            Dim R As Integer = fg.Rows.Fixed
            Assert.Equal(S.PS_ID, CInt(fg(R, "PS_ID")))
            Assert.Equal("YG" & S.T, CStr(fg(R, "产品通称")))
            Assert.Equal(1, CInt(fg(R, "No")))

            Edit(Main, "fgPros", R, "No", 3)
            Assert.Equal(3, CInt(fg(fg.Rows.Fixed, "No")))
            Edit(Main, "fgPros", fg.Rows.Fixed, "项目排序", 5)
            Assert.Equal(5, CInt(fg(fg.Rows.Fixed, "项目排序")))
            Edit(Main, "fgPros", fg.Rows.Fixed, "计划", False)
            Main.Close()
        End Using
        Dim P As DataRow = DC.GetRow("Select * From PM_PD Where Program_ID=" & S.Program_ID & " And Product_ID=" & S.Product_ID, Nothing)
        Assert.Equal(3, CInt(P("No")))
        Assert.False(CBool(P("Plan_Include")))
    End Sub

    ''' <summary>
    ''' On the project list the user ticks 字体加粗 and saves (保存更改): the warehouse keeps a bold format
    ''' for the product; 删除格式 removes it.
    ''' </summary>
    <Fact>
    Public Sub product_format_is_saved_for_the_warehouse_and_removed()
        Dim S As MainSite = NewMainSite()
        Dim Q As String = "Select * From AW_Product_Format Where AW_ID=" & S.AW.IDValue & " And Product_ID=" & S.Product_ID
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Project_List(Main)
            fg.Row = fg.Rows.Fixed
            Member(Of System.Windows.Forms.CheckBox)(Main, "cbFormat_Bold").Checked = True
            Member(Of System.Windows.Forms.Button)(Main, "btnFormat_Apply").PerformClick()
            Dim F As DataTable = DC.GetTable(Q, True)
            Assert.Equal(1, F.Rows.Count)
            Assert.True(CBool(F.Rows(0)("FontBold")))
            Assert.False(CBool(F.Rows(0)("FontItalic")))

            Member(Of System.Windows.Forms.Button)(Main, "btnFormat_Delete").PerformClick()
            Main.Close()
        End Using
        Assert.Equal(0, DC.GetTable(Q, True).Rows.Count)
    End Sub

    ''' <summary>
    ''' 生成/加载计划: for a plan month the plan lists what the facility bought in the three months before,
    ''' with the good stock held for it (30) and what it took from the 1st to the 20th of the month before
    ''' (40; the 25th's 7 is not counted); pressing again loads the same plan.
    ''' </summary>
    <Fact>
    Public Sub month_plan_is_made_from_the_sales_and_stock_and_loaded_again()
        Dim S As MainSite = NewMainSite()
        Stock(S, 30D)
        Sale(S, #5/10/2026#, 40)
        Sale(S, #5/25/2026#, 7)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            June_Plan(Main)
            Press(Main, "rbSOPlan_NewMonth")
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgSOPlan")
            Assert.Equal(1, fg.Rows.Count - fg.Rows.Fixed)
            Assert.Equal(S.PS_ID, CInt(fg(fg.Rows.Fixed, "PS_ID")))
            Assert.Equal(30D, CDec(fg(fg.Rows.Fixed, "客户库存")))
            Assert.Equal(40D, CDec(fg(fg.Rows.Fixed, "当月客户用量")))
            Assert.True(Member(Of C1.Win.C1Ribbon.RibbonButton)(Main, "rbSOPlan_Release").Enabled)
            Main.Close()
        End Using
        Dim M As DataTable = Plans(S)
        Assert.Equal(1, M.Rows.Count)
        Assert.Equal(2026, CInt(M.Rows(0)("Plan_Year")))
        Assert.Equal(6, CInt(M.Rows(0)("Plan_Month")))
        Dim P As DataTable = PlanRows(CInt(M.Rows(0)("SOPM_ID")))
        Assert.Equal(1, P.Rows.Count)
        Assert.Equal(30D, CDec(P.Rows(0)("InvQty")))
        Assert.Equal(40D, CDec(P.Rows(0)("ThisMonthUse")))
    End Sub

    ''' <summary>
    ''' The user types 25 into 21-30日预估提去 and 500 into 下月客户订单: they are stored and 当月客户用量
    ''' becomes 40 + 25; 移除产品 takes the selected row off the plan.
    ''' </summary>
    <Fact>
    Public Sub plan_edits_are_stored_and_a_removed_product_leaves_the_plan()
        Dim S As MainSite = NewMainSite()
        Sale(S, #5/10/2026#, 40)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            June_Plan(Main)
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgSOPlan")
            Dim R As Integer = fg.Rows.Fixed
            Edit(Main, "fgSOPlan", R, "21-30日预估提去", 25D)
            Edit(Main, "fgSOPlan", R, "下月客户订单", 500D)
            Assert.Equal(65D, CDec(fg(R, "当月客户用量")))
            Dim P As DataRow = PlanRows(CInt(Plans(S).Rows(0)("SOPM_ID"))).Rows(0)
            Assert.Equal(25D, CDec(P("FutureUse")))
            Assert.Equal(500D, CDec(P("NextMonthPredict")))

            fg.Select(R, 1)
            Press(Main, "rbSOPlan_RemoveProduct")
            Assert.Equal(0, fg.Rows.Count - fg.Rows.Fixed)
            Main.Close()
        End Using
        Assert.True(CBool(PlanRows(CInt(Plans(S).Rows(0)("SOPM_ID"))).Rows(0)("Deleted")))
    End Sub

    ''' <summary>
    ''' 重算统计列: stock received and sales made after the plan was made are taken in when the plan is
    ''' recalculated: 30 + 20 in stock, 40 + 15 used from the 1st to the 20th.
    ''' </summary>
    <Fact>
    Public Sub Plan_recalculation_takes_in_later_stock_and_sales()
        Dim S As MainSite = NewMainSite()
        Stock(S, 30D)
        Sale(S, #5/10/2026#, 40)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            June_Plan(Main)
            Stock(S, 20D)
            Sale(S, #5/20/2026#, 15)
            Press(Main, "rbSOPlan_Recal")
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgSOPlan")
            Assert.Equal(50D, CDec(fg(fg.Rows.Fixed, "客户库存")))
            Assert.Equal(55D, CDec(fg(fg.Rows.Fixed, "当月客户用量")))
            Main.Close()
        End Using
        Dim P As DataRow = PlanRows(CInt(Plans(S).Rows(0)("SOPM_ID"))).Rows(0)
        Assert.Equal(50D, CDec(P("InvQty")))
        Assert.Equal(55D, CDec(P("ThisMonthUse")))
    End Sub

    ''' <summary>
    ''' 删除计划: a released plan can't be deleted (the button is off); once revoked and confirmed it is marked deleted
    ''' and the page is emptied, so the next 生成/加载计划 makes a new plan.
    ''' </summary>
    <Fact>
    Public Sub only_an_unreleased_plan_is_deleted()
        Dim S As MainSite = NewMainSite()
        Sale(S, #5/10/2026#, 40)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            June_Plan(Main)
            Using A As New Dialogs
                Press(Main, "rbSOPlan_Release")
                Assert.False(Member(Of C1.Win.C1Ribbon.RibbonButton)(Main, "rbSOPlan_ToDelete").Enabled)
                Press(Main, "rbSOPlan_RevokeRelease")
                Press(Main, "rbSOPlan_ToDelete")
                Assert.Equal(1, A.Messages.Count)
            End Using
            Assert.True(CBool(Plans(S).Rows(0)("Deleted")))
            Assert.Equal(1, Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgSOPlan").Rows.Count)
            Press(Main, "rbSOPlan_NewMonth")
            Main.Close()
        End Using
        Assert.Equal(2, Plans(S).Rows.Count)
    End Sub

    ''' <summary>
    ''' 发布计划 / 撤销发布: releasing stores the flag and leaves only 备注 editable and 撤销发布 enabled;
    ''' revoking clears it again.
    ''' </summary>
    <Fact>
    Public Sub release_locks_the_plan_and_revoke_opens_it()
        Dim S As MainSite = NewMainSite()
        Sale(S, #5/10/2026#, 40)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            June_Plan(Main)
            Press(Main, "rbSOPlan_Release")
            Assert.True(CBool(Plans(S).Rows(0)("Released")))
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgSOPlan")
            Assert.True(fg.Cols("备注").AllowEditing)
            Assert.False(fg.Cols("下月客户订单").AllowEditing)
            Assert.False(Member(Of C1.Win.C1Ribbon.RibbonButton)(Main, "rbSOPlan_Release").Enabled)
            Assert.True(Member(Of C1.Win.C1Ribbon.RibbonButton)(Main, "rbSOPlan_RevokeRelease").Enabled)

            Press(Main, "rbSOPlan_RevokeRelease")
            Assert.False(CBool(Plans(S).Rows(0)("Released")))
            Assert.True(fg.Cols("下月客户订单").AllowEditing)
            Main.Close()
        End Using
    End Sub
    Private Shared Sub Price(ByVal S As MainSite, Optional ByVal Currency As Integer = 1)
        DC.Insert("Cu_Pr", "CF_ID,Product_ID,PS_ID,PricePlusTax,BackupPlusTax,EffectiveDate,ExpireDate,Currency",
                  New Object() {S.CF_ID, S.Product_ID, S.PS_ID, 5D, 4D, #1/1/2025#, #1/1/2028#, Currency}, "CPR_ID")
    End Sub

    Private Shared Function Feb_And_March(ByVal S As MainSite) As Long
        Dim L As Long = Entry(S, #2/10/2026#, 801, 1, 30D, 0)
        Entry(S, #3/2/2026#, 801, 1, 100D, L)
        Entry(S, #3/20/2026#, 802, -1, 52D, L)
        Return L
    End Function

    Private Shared Function March_Report(ByVal Main As SaleOffice.frmSO, ByVal Button As String) As SaleOffice.frmSR
        Press(Main, Button)
        Dim R As SaleOffice.frmSR = Opened_Last(Of SaleOffice.frmSR)()
        Member(Of C1.Win.C1Ribbon.RibbonDatePicker)(R, "dpReport").Value = #3/1/2026#
        Press(R, "rbQueryAgain")
        Return R
    End Function

    Private Shared Sub Pick_Currency(ByVal R As SaleOffice.frmSR, ByVal Name As String)
        Member(Of C1.Win.C1Ribbon.RibbonComboBox)(R, "cboMoneyKind").Items.Cast(Of C1.Win.C1Ribbon.RibbonButton)().First(Function(b) b.Text = Name).PerformClick()
    End Sub

    Private Shared Function Opened_Last(Of F As System.Windows.Forms.Form)() As F
        Return System.Windows.Forms.Application.OpenForms.OfType(Of F).Last
    End Function

    Private Shared Function Report_Row(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid, ByVal Col As String, ByVal V As Integer) As Integer
        Dim R As Integer = fg.FindRow(V, fg.Rows.Fixed, fg.Cols(Col).Index, False)
        Assert.True(R >= fg.Rows.Fixed, Col & " " & V & " not in the report")
        Return R
    End Function

    ''' <summary>
    ''' 本外库单业务报表: the ribbon button opens frmSR on the warehouse's book; 统计报表 for March shows the
    ''' facility (fgMR) and its version (fgMrP) with February's 30 carried in, 100 received, 52 taken out,
    ''' 78 left worth 78 × 5 = 390, and the 52 taken out entering settlement.
    ''' </summary>
    <Fact>
    Public Sub single_book_sales_report_counts_the_month()
        Dim S As MainSite = NewMainSite()
        Price(S)
        Feb_And_March(S)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using R As SaleOffice.frmSR = March_Report(Main, "rbNewSaleReport")
                For Each G As String In {"fgMR", "fgMrP"}
                    Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(R, G)
                    Dim Ro As Integer = Report_Row(fg, "CF_ID", S.CF_ID)
                    Assert.Equal(30D, CDec(fg(Ro, "上月结余")))
                    Assert.Equal(100D, CDec(fg(Ro, "配套入库")))
                    Assert.Equal(52D, CDec(fg(Ro, "配套出库")))
                    Assert.Equal(78D, CDec(fg(Ro, "本月结余")))
                    Assert.Equal(78D, CDec(fg(Ro, "合格结余")))
                    Assert.Equal(390D, CDec(fg(Ro, "库存金额")))
                    Assert.Equal(52D, CDec(fg(Ro, "结算本月入库")))
                Next
                Dim fp As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(R, "fgMrP")
                Assert.Equal(S.PS_ID, CInt(fp(Report_Row(fp, "CF_ID", S.CF_ID), "PS_ID")))
                R.Close()
            End Using
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 本外库单业务报表: after 统计报表 for March, laying the facility's product report on fgMrP
    ''' (SaleReport2018_AW.Show_Sale_Product_Report, as 导出产品报表 does) leaves both it and the facility report fgMR shown.
    ''' </summary>
    <Fact>
    Public Sub product_report_leaves_the_monthly_report_shown()
        Dim S As MainSite = NewMainSite()
        Price(S)
        Feb_And_March(S)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using R As SaleOffice.frmSR = March_Report(Main, "rbNewSaleReport")
                Member(Of SaleOffice.SaleReport2018_AW)(R, "SR_AW").Show_Sale_Product_Report()
                Assert.True(Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(R, "fgMR").Visible)
                Assert.True(Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(R, "fgMrP").Visible)
                R.Close()
            End Using
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 本外库多个业务账本合并: the warehouse keeps a second book of the unit; the ribbon button opens frmSR over
    ''' both books, and 统计报表 for March adds the second book's 20 received to the first book's 100.
    ''' </summary>
    <Fact>
    Public Sub report_over_the_warehouses_books_adds_their_movements()
        Dim S As MainSite = NewMainSite()
        Price(S)
        Dim L As Long = Feb_And_March(S)
        Dim Ac2 As String = "Ac_SO2_" & S.T, Inv2 As String = "Inv_SO2_" & S.T
        DC.ExecuteNonQuery(Ac_Book.Ac_Pro_Create_Ac_Table().Replace("#TableName", Ac2))
        DC.ExecuteNonQuery("Create Table [" & Inv2 & "] ([Inv_ID] bigint IDENTITY(1,1) NOT NULL PRIMARY KEY, [LotID] bigint NULL, [Product_ID] int NULL, [PS_ID] int NULL, " &
                           "[Item_ID] int NULL, [IV_ID] int NULL, [Status_ID] int NULL, [AcLotNo] nvarchar(30) NULL, [Inv_Qty] decimal(24,4) NULL)")
        Dim Book2 As Long = DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,StartDate",
                                      New Object() {S.B.ID, S.C, "外库帐2" & S.T, CInt(Ac_Book_Type.在外仓库帐), Ac2, Inv2, True, #1/1/2026#}, "Ac_Book_ID")
        DC.Insert("Bu_W_Ac", "Ac_Book_ID,Warehouse_ID", New Object() {Book2, S.AW.f_Warehouse_ID}, "")
        DC.Insert(Ac2, "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity,LotID,Ac_Entity,Product_ID,PS_ID,Status_ID,Y,M,D",
                  New Object() {#3/5/2026#, 1, 801, 20D, L, S.CF_ID, S.Product_ID, S.PS_ID, 101, 2026, 3, 5}, "Ac_ID")
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using R As SaleOffice.frmSR = March_Report(Main, "rbSR_WA_Bus")
                Dim fp As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(R, "fgMrP")
                Dim Ro As Integer = Report_Row(fp, "PS_ID", S.PS_ID)
                Assert.Equal(30D, CDec(fp(Ro, "上月结余")))
                Assert.Equal(120D, CDec(fp(Ro, "配套入库")))
                Assert.Equal(52D, CDec(fp(Ro, "配套出库")))
                Assert.Equal(98D, CDec(fp(Ro, "本月结余")))
                R.Close()
            End Using
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 结算本月入库's detail in the company report (SaleReport2018_Company.GetDetail_GoodOut_BackOut) for a facility kept in
    ''' two books of the unit: March's two equal 配套出库 of 5 on one day in the first book both count, 10 in all.
    ''' </summary>
    <Fact>
    Public Sub company_report_detail_counts_two_equal_takings_of_a_day()
        Dim S As MainSite = NewMainSite()
        Dim L As Long = Entry(S, #3/2/2026#, 801, 1, 30D, 0)
        Entry(S, #3/20/2026#, 802, -1, 5D, L)
        Entry(S, #3/20/2026#, 802, -1, 5D, L)
        Dim Ac2 As String = "Ac_SO2_" & S.T
        DC.ExecuteNonQuery(Ac_Book.Ac_Pro_Create_Ac_Table().Replace("#TableName", Ac2))
        Dim Book2 As Long = DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,StartDate",
                                      New Object() {S.B.ID, S.C, "外库帐2" & S.T, CInt(Ac_Book_Type.在外仓库帐), Ac2, "", True, #1/1/2026#}, "Ac_Book_ID")
        DC.Insert("Bu_W_Ac", "Ac_Book_ID,Warehouse_ID", New Object() {Book2, S.AW.f_Warehouse_ID}, "")
        Dim SR As New SaleOffice.SaleReport2018_Company With {.theBu = S.B}
        SR.Real_Time_Stat_Sale(2026, 3)
        Dim D As DataTable = SR.GetDetail_GoodOut_BackOut(S.CF_ID, S.PS_ID)
        Assert.Equal(10D, D.Rows.Cast(Of DataRow).Sum(Function(r) CDec(r("数量"))))
    End Sub

    ''' <summary>
    ''' 结算数量's detail in the company report (SaleReport2018_Company.GetDetail_InvoicedNormalQty): of March's two invoice
    ''' lines of the version, the 10 billed on a sale value of title 2349 is another invoice (其它发票), so only the 40 is listed,
    ''' in the detail and in the product's monthly history.
    ''' </summary>
    <Fact>
    Public Sub company_report_invoiced_detail_leaves_out_other_invoices()
        Dim S As MainSite = NewMainSite()
        Dim CI As Integer = CInt(DC.Insert("Cu_Invoice", "CI_Date,CF_ID,Company_ID,Bu_ID,CI_Type,CI_MoneyPlusTax,CI_No",
                                           New Object() {#3/25/2026#, S.CF_ID, S.C, S.B.ID, 1, 250D, "F" & S.T}, "CI_ID"))
        DC.Insert("Cii", "CI_ID,PS_ID,Qty,Price,MoneyPlusTax", New Object() {CI, S.PS_ID, 40D, 5D, 200D}, "CII_ID")
        Dim Other As Integer = CInt(DC.Insert("Cii", "CI_ID,PS_ID,Qty,Price,MoneyPlusTax", New Object() {CI, S.PS_ID, 10D, 5D, 50D}, "CII_ID"))
        Dim SV As Integer = CInt(DC.Insert("Sale_Value", "S_Date,CF_ID,PS_ID,Ac_Title_ID,Ac_IO,S_Qty,Bu_ID",
                                           New Object() {#3/20/2026#, S.CF_ID, S.PS_ID, 2349, 1, 10, S.B.ID}, "SV_ID"))
        DC.Insert("SV_CII", "SV_ID,CII_ID,Qty", New Object() {SV, Other, 10D}, "SV_CII_ID")
        Dim SR As New SaleOffice.SaleReport2018_Company With {.theBu = S.B, .Ye = 2026, .Mo = 3}
        Dim D As DataTable = SR.GetDetail_InvoicedNormalQty(S.CF_ID, S.PS_ID)
        Assert.Equal(New Decimal() {40D}, D.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("开票数量"))).ToArray)
        ' The product's monthly history (按产品统计) leaves it out of March's 结算数量 the same way.
        Dim H As DataTable = SR.Real_Time_Stat_Sale_Single_Product(S.CF_ID, S.PS_ID, #3/1/2026#, #3/31/2026#)
        Assert.Equal(40D, CDec(H.Rows(0)("结算数量")))
    End Sub

    ''' <summary>
    ''' 按产品统计: on the version's row of 本外库单业务报表's report the button opens the product history; 统计报表 over
    ''' February to March lists one row a month: February receives 30, March carries 30, receives 100,
    ''' takes out 52 and leaves 78 (130 received and 52 taken out in all).
    ''' </summary>
    <Fact>
    Public Sub product_history_lists_the_months_of_the_version()
        Dim S As MainSite = NewMainSite()
        Price(S)
        Feb_And_March(S)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using R As SaleOffice.frmSR = March_Report(Main, "rbNewSaleReport")
                Dim fp As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(R, "fgMrP")
                fp.Row = Report_Row(fp, "PS_ID", S.PS_ID)
                Press(R, "rbMR_ByProduct")
                Using P As SaleOffice.frmSR_Product = Opened_Last(Of SaleOffice.frmSR_Product)()
                    Member(Of C1.Win.C1Ribbon.RibbonDatePicker)(P, "dtpFromMonth").Value = #2/1/2026#
                    Member(Of C1.Win.C1Ribbon.RibbonDatePicker)(P, "dtpToMonth").Value = #3/31/2026#
                    Press(P, "rbQueryAgain")
                    Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(P, "fgMR")
                    Dim Feb As Integer = Report_Row(fg, "月", 2), Mar As Integer = Report_Row(fg, "月", 3)
                    Assert.Equal(Feb + 1, Mar)
                    Assert.Equal(fg.Rows.Count - 1, Mar)
                    Assert.Equal(30D, CDec(fg(Feb, "配套入库")))
                    Assert.Equal(30D, CDec(fg(Feb, "本月结余")))
                    Assert.Equal(30D, CDec(fg(Mar, "上月结余")))
                    Assert.Equal(100D, CDec(fg(Mar, "配套入库")))
                    Assert.Equal(52D, CDec(fg(Mar, "配套出库")))
                    Assert.Equal(78D, CDec(fg(Mar, "本月结余")))
                    Assert.Equal(130D, CDec(fg(Mar, "累计入库")))
                    Assert.Equal(52D, CDec(fg(Mar, "累计出库")))
                    P.Close()
                End Using
                R.Close()
            End Using
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 本外库单业务报表 in a second currency: the facility's version is priced in RMB and another of its products in a foreign
    ''' currency, so the report offers both currencies (币种). Picking the foreign one, in which nothing moved, shows
    ''' an empty report: the conversion to RMB (SaleReport2018_AW.Add_Or_Update_MoneyExchange_Row) converts only
    ''' figures and leaves the header captions such as 上月结余金额 alone.
    ''' </summary>
    <Fact>
    Public Sub report_in_a_currency_without_figures_is_empty()
        Dim S As MainSite = NewMainSite()
        Dim CID As Integer = CInt(DC.Insert("Currency", "Currency,Symbol,RMB_Rate", New Object() {"美元" & S.T, "$", 7D}, "CID"))
        Price(S)
        Dim Other As Integer = CInt(DC.Insert("Product", "Program_ID,Product_Chinese_Name,Product_PartNo,Product_Version,Abb",
                                              New Object() {S.Program_ID, "外币件" & S.T, "PX" & S.T, "A", "WB" & S.T}, "Product_ID"))
        DC.Insert("Cu_Pr", "CF_ID,Product_ID,PricePlusTax,EffectiveDate,ExpireDate,Currency",
                  New Object() {S.CF_ID, Other, 2D, #1/1/2025#, #1/1/2028#, CID}, "CPR_ID")
        Feb_And_March(S)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using R As SaleOffice.frmSR = March_Report(Main, "rbNewSaleReport")
                Pick_Currency(R, "美元" & S.T)
                Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(R, "fgMR")
                Assert.Equal(-1, fg.FindRow(S.CF_ID, fg.Rows.Fixed, fg.Cols("CF_ID").Index, False))
                Assert.Equal("上月结余金额", CStr(fg(2, "上月结余金额")))
                R.Close()
            End Using
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 本外库单业务报表 for a facility priced in a foreign currency (rate 7): the report is in that currency, and picking it in
    ''' 币种 shows the facility's report again with the RMB row below the total: 上月结余金额 30 × 5 = 150 becomes
    ''' 1050 and 库存金额 390 becomes 2730.
    ''' </summary>
    <Fact>
    Public Sub report_in_a_foreign_currency_shows_the_RMB_row()
        Dim S As MainSite = NewMainSite()
        Dim CID As Integer = CInt(DC.Insert("Currency", "Currency,Symbol,RMB_Rate", New Object() {"美元" & S.T, "$", 7D}, "CID"))
        Price(S, CID)
        Feb_And_March(S)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using R As SaleOffice.frmSR = March_Report(Main, "rbNewSaleReport")
                Pick_Currency(R, "美元" & S.T)
                Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(R, "fgMR")
                Assert.True(fg.Visible)
                Dim Ro As Integer = Report_Row(fg, "CF_ID", S.CF_ID)
                Assert.Equal(390D, CDec(fg(Ro, "库存金额")))
                Dim RMB As Integer = fg.Rows.Count - 1
                Assert.Equal("人民币", CStr(fg(RMB, "客户")))
                Assert.Equal(1050D, CDec(fg(RMB, "上月结余金额")))
                Assert.Equal(2730D, CDec(fg(RMB, "库存金额")))
                R.Close()
            End Using
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 本外库单业务报表 in a foreign currency, totals laid again on the same grid (SaleReport2018_AW.MainSubTotal a second
    ''' time): the RMB row below the total is not summed into the new total and stays the only RMB row, 150 × 7.
    ''' </summary>
    <Fact>
    Public Sub totals_laid_again_keep_one_RMB_row()
        Dim S As MainSite = NewMainSite()
        Dim CID As Integer = CInt(DC.Insert("Currency", "Currency,Symbol,RMB_Rate", New Object() {"美元" & S.T, "$", 7D}, "CID"))
        Price(S, CID)
        Feb_And_March(S)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Using R As SaleOffice.frmSR = March_Report(Main, "rbNewSaleReport")
                Pick_Currency(R, "美元" & S.T)
                Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(R, "fgMR")
                Member(Of SaleOffice.SaleReport2018_AW)(R, "SR_AW").MainSubTotal(fg)
                Dim RMB As Integer = fg.Rows.Count - 1
                Assert.Equal("人民币", CStr(fg(RMB, "客户")))
                Assert.Equal("合计", CStr(fg(RMB - 1, "客户")))
                Assert.Equal(150D, CDec(fg(RMB - 1, "上月结余金额")))
                Assert.Equal(1050D, CDec(fg(RMB, "上月结余金额")))
                R.Close()
            End Using
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 按产品统计: on March's 统计报表客户公司 the cursor on the version's row (the first) opens frmSaleMR_Product
    ''' for that facility and version.
    ''' </summary>
    <Fact>
    Public Sub product_report_opens_for_the_row_of_the_monthly_report()
        Dim S As MainSite = NewMainSite(t_FM_Fun.en_Fun.月报表)
        Feb_And_March(S)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            March(Main)
            Press(Main, "rbStat")
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgMR")
            fg.Select(Report_Row(fg, "PS_ID", S.PS_ID), fg.Cols("PS_ID").Index)
            Press(Main, "rbMR_ByProduct")
            Using P As frmSaleMR_Product = Opened_Last(Of frmSaleMR_Product)()
                Assert.Equal(S.CF_ID, CInt(Member(P, "CF_ID")))
                Assert.Equal(S.PS_ID, CInt(Member(P, "PS_ID")))
                P.Close()
            End Using
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 生成外库月报 for March counts the 100 received from the factory as 本月合格入库, the 3 received as
    ''' 客户零公里退件 (820) as 退零公里退货 and the 2 as 三包退货 (817) as 退三包索赔, and saves the report;
    ''' 加载外库月报 then shows it in the report grid with the version's 名称, 编码 and 客户图号.
    ''' </summary>
    <Fact>
    Public Sub Outside_warehouse_monthly_report_is_made_saved_and_loaded_from_the_ribbon()
        Dim S As MainSite = NewMainSite()
        Feb_And_March(S)
        Entry(S, #3/5/2026#, 820, 1, 3D, 0)
        Entry(S, #3/6/2026#, 817, 1, 2D, 0)
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Open_Tab(Main, "tpReport")
            Dim Msgs As List(Of String) = Answering(System.Windows.Forms.DialogResult.Yes, Sub() Press(Main, "rbGenerateSOMR"),
                Sub(F)
                    Member(Of System.Windows.Forms.DateTimePicker)(F, "dtpMonth").Value = #3/15/2026#
                    Member(Of System.Windows.Forms.Button)(F, "btnGet").PerformClick()
                    Dim Dt As DataTable = CType(Member(Of System.Windows.Forms.DataGridView)(F, "dgvMR").DataSource, DataTable)
                    Dim Row As DataRow = Dt.Select("PS_ID=" & S.PS_ID)(0)
                    Assert.Equal(New Decimal() {100D, 3D, 2D}, New String() {"本月合格入库", "退零公里退货", "退三包索赔"}.Select(Function(x) CDec(Row(x))).ToArray)
                    Member(Of System.Windows.Forms.Button)(F, "btnSave").PerformClick()
                    F.Close()
                End Sub)
            Assert.Equal(New String() {"已保存."}, Msgs.ToArray)
            Press(Main, "rbLoad_InvMR")
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgMR")
            Dim R As Integer = Report_Row(fg, "PS_ID", S.PS_ID)
            Assert.Equal("PN" & S.T, CStr(fg(R, "客户图号")))
            Assert.Equal(100D, CDec(fg(R, "本月合格入库")))
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 按产品统计 over May to June, after February's 30 and March's 100 received and 52 taken out and sold
    ''' (nothing in April, 10 received in June): May's row opens with March's 78 in stock and 52 not invoiced,
    ''' its 累计入库 stops at May (130), and its 0公里 detail lists only this facility's 2 (not another's 3).
    ''' </summary>
    <Fact>
    Public Sub product_report_opens_May_on_Marchs_balances_and_counts_the_year_to_May()
        Dim S As MainSite = NewMainSite()
        Dim L As Long = Feb_And_March(S)
        Sale(S, #3/20/2026#, 52)
        Entry(S, #5/10/2026#, 830, -1, 2D, L)
        Dim L2 As Long = DC.Insert(S.B.Lot_Table, "LotNo,LotDate,LotStatus_ID,LotQty,Des_ID", New Object() {"L2" & S.T, #5/1/2026#, 101, 3D, S.CF_ID + 1}, "LotID")
        DC.Insert(S.Book.Ac_Table, "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity,LotID,Ac_Entity,Product_ID,PS_ID,Status_ID,Y,M,D",
                  New Object() {#5/11/2026#, -1, 830, 3D, L2, S.CF_ID + 1, S.Product_ID, S.PS_ID, 101, 2026, 5, 11}, "Ac_ID")
        Entry(S, #6/10/2026#, 801, 1, 10D, 0)
        Using P As New frmSaleMR_Product(S.AW, S.Book, S.CF_ID, S.PS_ID)
            P.Show()
            Member(Of System.Windows.Forms.DateTimePicker)(P, "dtpFromMonth").Value = #5/1/2026#
            Member(Of System.Windows.Forms.DateTimePicker)(P, "dtpToMonth").Value = #6/30/2026#
            Press(P, "btnQuery")
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(P, "fgMR")
            Dim May As Integer = Report_Row(fg, "月", 5)
            Assert.Equal(78D, CDec(fg(May, "上月结余")))
            Assert.Equal(52D, CDec(fg(May, "结算上月结余")))
            Assert.Equal(130D, CDec(fg(May, "累计入库")))
            Assert.Empty(Answering(System.Windows.Forms.DialogResult.OK, Sub() fg.Select(May, fg.Cols("0公里").Index)))
            Dim D As DataTable = CType(Member(Of System.Windows.Forms.DataGridView)(P, "dgvRDetail").DataSource, DataTable)
            Assert.Equal(New Decimal() {2D}, D.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("数量"))).ToArray)
            P.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 按产品统计 over March and April after February's 30 received, March's 52 taken out and 2 as spares
    ''' (备品出库) and a March invoice of 40 for 200: 累计出库金额 prices the year's takings as 本月出库金额 does,
    ''' 52 × 5 + 2 × 4 = 268, and 累计结算金额汇总 is the year's invoiced 200; April, with no movement, keeps both.
    ''' </summary>
    <Fact>
    Public Sub product_report_values_the_years_takings_and_invoices()
        Dim S As MainSite = NewMainSite()
        Price(S)
        Dim L As Long = Feb_And_March(S)
        Entry(S, #3/21/2026#, 811, -1, 2D, L)
        Dim CI As Integer = CInt(DC.Insert("Cu_Invoice", "CI_Date,CF_ID,Company_ID,Bu_ID,CI_Type,CI_MoneyPlusTax,CI_No",
                                           New Object() {#3/25/2026#, S.CF_ID, S.C, S.B.ID, 1, 200D, "F" & S.T}, "CI_ID"))
        DC.Insert("Cii", "CI_ID,PS_ID,Qty,Price,MoneyPlusTax", New Object() {CI, S.PS_ID, 40D, 5D, 200D}, "CII_ID")
        Using P As New frmSaleMR_Product(S.AW, S.Book, S.CF_ID, S.PS_ID)
            P.Show()
            Member(Of System.Windows.Forms.DateTimePicker)(P, "dtpFromMonth").Value = #3/1/2026#
            Member(Of System.Windows.Forms.DateTimePicker)(P, "dtpToMonth").Value = #4/30/2026#
            Press(P, "btnQuery")
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(P, "fgMR")
            For Each Mo As Integer In {3, 4}
                Dim R As Integer = Report_Row(fg, "月", Mo)
                Assert.Equal(268D, CDec(fg(R, "累计出库金额")))
                Assert.Equal(200D, CDec(fg(R, "累计结算金额汇总")))
            Next
            P.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 按产品统计 for a facility whose price record holds only the backup price (批量含税价 left empty): the
    ''' report opens and prices the months at 0.
    ''' </summary>
    <Fact>
    Public Sub product_report_opens_on_a_price_with_only_a_backup_price()
        Dim S As MainSite = NewMainSite()
        DC.Insert("Cu_Pr", "CF_ID,Product_ID,PS_ID,PricePlusTax,BackupPlusTax,EffectiveDate,ExpireDate,Currency",
                  New Object() {S.CF_ID, S.Product_ID, S.PS_ID, DBNull.Value, 4D, #1/1/2025#, #1/1/2028#, 1}, "CPR_ID")
        Feb_And_March(S)
        Using P As New frmSaleMR_Product(S.AW, S.Book, S.CF_ID, S.PS_ID)
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(P, "fgMR")
            Assert.Equal(0D, CDec(fg(fg.Rows.Fixed, "单价含税")))
        End Using
    End Sub
End Class
