Imports DataControl
Imports ERP
Imports SaleOffice
Imports Xunit

''' <summary>
''' The sale-office report jobs through the report classes, set up the way frmSO sets them up, on an
''' outside warehouse each test makes in the stand-in database: a company with one unit, its lot
''' table and an outside-warehouse (SO) book, a customer facility served by the warehouse, one
''' product version of the facility's program with a price, and the month's receipt and set-out
''' entries.
''' </summary>
Public Class SaleReportTests

    Private Const Y As Integer = 2026
    Private Const M As Integer = 3

    ''' <summary>What one test made.</summary>
    Private Class Site
        Public B As Bu
        Public Book As Ac_Book
        Public Wa As WareHouse
        Public AW As t_Awarehouse
        Public CF_ID As Integer
        Public Product_ID As Integer
        Public PS_ID As Integer
        Public LotID As Long
    End Class

    Private Shared Function Tag() As String
        Return Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    ''' <summary>
    ''' A company with one unit (the current company), the unit's lot table, an SO book with its
    ''' ledger table, an outside warehouse serving a new facility (OutInvDays days of stock allowed),
    ''' and a product version priced at Price (spare part BackPrice) for the facility.
    ''' </summary>
    Private Shared Function NewSite(ByVal OutInvDays As Integer, ByVal Price As Decimal, ByVal BackPrice As Decimal) As Site
        DC.Ini(True)
        Dim T As String = Tag()
        Dim S As New Site
        Dim C As Integer = CInt(DC.Insert("Company", "Company_Chinese_Name,Company_English_Name,Brief,Company_Enabled,Company_Address,Company_Fax,Company_PostNo,Company_Telephone,FileDB,Share_Company",
                                          New Object() {"报表" & T, "Co " & T, "B" & T, True, "地址", "", "", "", "", 0}, "Company_ID"))
        Dim Bu_ID As Integer = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled", New Object() {"外库" & T, C, True}, "Bu_ID"))
        ERP_RALDATEC.RALDATECGroup = New Group(True)
        ERP_RALDATEC.RALDATEC = ERP_RALDATEC.RALDATECGroup.Get_Company(CShort(C))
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

    ''' <summary>A ledger entry of the site's SO book on the site's lot, facility and version (good stock, status 101).</summary>
    Private Shared Sub Entry(ByVal S As Site, ByVal D As Date, ByVal Title As Integer, ByVal IO As Integer, ByVal Qty As Decimal)
        DC.Insert(S.Book.Ac_Table, "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity,LotID,Ac_Entity,Product_ID,PS_ID,Status_ID",
                  New Object() {D, IO, Title, Qty, S.LotID, S.CF_ID, S.Product_ID, S.PS_ID, 101}, "Ac_ID")
    End Sub

    ''' <summary>
    ''' J74 库存超标报表: 100 received and 52 set out in the month leave 48; 52/26 = 2 a day times 10
    ''' allowed days is 20 required, so 28 are over, worth 28 × 5 = 140 with a 1% penalty of 1.4.
    ''' </summary>
    <Fact>
    Public Sub J74_stock_over_the_allowed_days_is_reported_with_its_value_and_penalty()
        Dim S As Site = NewSite(10, 5D, 4D)
        Entry(S, New Date(Y, M, 2), 801, 1, 100D)
        Entry(S, New Date(Y, M, 20), 802, -1, 52D)

        ' As frmSO.Cal_And_Show_Report_Inv_Too_Much_CF.
        Dim R As New SaleReport_ByCF_Product
        R.Warehouse = S.Wa
        R.AWarehouse = S.AW
        R.Bu = S.B
        R.Ac_Book = S.Book
        Dim fg As New C1.Win.C1FlexGrid.C1FlexGrid
        R.fgInvTooMuch = fg
        Dim DT As DataTable = R.Real_Time_Stat_Inv_Too_Much(Y, M)
        fg.DataSource = DT
        R.Merge_Data_InvTM()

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
    End Sub

    ''' <summary>
    ''' Stock within the allowed days leaves the excess columns empty: 30 left against 2 × 20 = 40
    ''' required.
    ''' </summary>
    <Fact>
    Public Sub J74_stock_within_the_allowed_days_has_no_excess()
        Dim S As Site = NewSite(20, 5D, 4D)
        Entry(S, New Date(Y, M, 2), 801, 1, 82D)
        Entry(S, New Date(Y, M, 20), 802, -1, 52D)

        Dim R As New SaleReport_ByCF_Product
        R.Warehouse = S.Wa
        R.AWarehouse = S.AW
        R.Bu = S.B
        R.Ac_Book = S.Book
        R.fgInvTooMuch = New C1.Win.C1FlexGrid.C1FlexGrid
        Dim Row As DataRow = R.Real_Time_Stat_Inv_Too_Much(Y, M).Rows(0)

        Assert.Equal(30D, CDec(Row("本月结余")))
        Assert.Equal(40, CInt(Row("公司要求库存")))
        Assert.True(IsDBNull(Row("库存超出数量")))
        Assert.True(IsDBNull(Row("库存超出金额")))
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
    ''' J64 统计报表客户公司 as frmSO.Cal_And_Show_Report_CF runs it: 30 left from February, 100
    ''' received, 52 set out and 5 sent out as spare parts in March leave 73, all good stock.
    ''' </summary>
    <Fact>
    Public Sub J64_monthly_report_carries_last_month_stock_through_the_months_movements()
        Dim S As Site = NewSite(10, 5D, 4D)
        Entry(S, New Date(Y, M - 1, 10), 801, 1, 30D)
        Entry(S, New Date(Y, M, 2), 801, 1, 100D)
        Entry(S, New Date(Y, M, 20), 802, -1, 52D)
        Entry(S, New Date(Y, M, 21), 811, -1, 5D)

        ' As frmSO.Cal_And_Show_Report_CF.
        Dim R As New SaleReport_ByCF
        R.Warehouse = S.Wa
        R.AWarehouse = S.AW
        R.Bu = S.B
        R.Ac_Book = S.Book
        Dim fg As New C1.Win.C1FlexGrid.C1FlexGrid
        fg.Rows.Fixed = 3 ' as frmSO.5.Designer lays out fgMR
        R.fgReport = fg
        R.DgvDetail = New System.Windows.Forms.DataGridView
        R.ShowCellInfoLabel = New C1.Win.C1Ribbon.RibbonLabel
        Dim Data As DataTable = R.Real_Time_Stat_Sale(Y, M, True)
        fg.DataSource = Data
        R.SetupColumnHeader()
        R.Merge_Data()
        R.MarkObsoletePrice()
        R.MarkNotMatchInvoiceNot()

        Dim Rows() As DataRow = Data.Select("CF_ID=" & S.CF_ID & " And PS_ID=" & S.PS_ID)
        Assert.Single(Rows)
        Dim Row As DataRow = Rows(0)
        Assert.Equal(30D, CDec(Row("上月结余")))
        Assert.Equal(100D, CDec(Row("配套入库")))
        Assert.Equal(52D, CDec(Row("配套出库")))
        Assert.Equal(5D, CDec(Row("备品出库")))
        Assert.Equal(73D, CDec(Row("合格结余")))
        Assert.Equal(73D, CDec(Row("本月结余")))
    End Sub
End Class
