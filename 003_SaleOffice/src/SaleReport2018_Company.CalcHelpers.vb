' Helpers for the company sales report in this partial class. It finds a pre-tax price through a
' chain of fallback lookups, collects de-duplicated CF_ID, PS_ID and Product_ID lists from several
' report tables and puts them in database order, and builds a monthly excess-inventory table. It
' also assembles SQL text for the report queries. The fields Ye and Mo are read by the
' parameterless Get_SD and Get_ED, so Real_Time_Stat_Inv_Too_Much assigns them before building any
' query. GetCFCurrencyList fills the shared CurrencyList, MultiCurrencyCFList and ShowCurrency
' members.
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid
Imports DataControl

Partial Public Class SaleReport2018_Company

#Region "Get Price"

    ''' <summary>
    ''' Tries five lookups in a fixed order: current price by CF_ID and PS_ID, old price by the same
    ''' keys, current price by CF_ID and Product_ID, old price by product, and future price by
    ''' product. A lookup runs only when the previous result has an absolute value under 0.001, so a
    ''' stored zero price also falls through. If every source misses, the result is 0.
    ''' </summary>
    Public Function Get_PS_PriceNoTax(dtPrice As DataTable, dtOldPrice As DataTable, dtFuturePrice As DataTable, CF_ID As Integer, PS_ID As Integer, Product_ID As Integer) As Decimal
        Dim PriceNoTax As Decimal
        PriceNoTax = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "不含税价"), 0)
        If Math.Abs(PriceNoTax) < 0.001 Then
            PriceNoTax = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "不含税价"), 0)
            If Math.Abs(PriceNoTax) < 0.001 Then
                PriceNoTax = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "不含税价"), 0)
                If Math.Abs(PriceNoTax) < 0.001 Then
                    PriceNoTax = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "不含税价"), 0)
                    If Math.Abs(PriceNoTax) < 0.001 Then
                        PriceNoTax = DC.Isnull(DC.Find_In_Table(dtFuturePrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "不含税价"), 0)
                    End If
                End If
            End If
        End If
        Return PriceNoTax
    End Function

#End Region

#Region "Cf,PS,Product List"
    ''' <summary>
    ''' Returns one (CF_ID, currency) pair for each currency a facility has in Cu_PR. A facility
    ''' with no Cu_PR rows gets a single pair with its own facility currency, which may be 0. The
    ''' shared lists are created only when they are Nothing and are never cleared here, so repeated
    ''' calls add to what earlier calls collected.
    ''' </summary>
    Private Function GetCFCurrencyList(ByVal ParamArray dt() As DataTable) As List(Of Tuple(Of Long, Integer))
        Dim CFCurrencyList As New List(Of Tuple(Of Long, Integer))
        If MultiCurrencyCFList Is Nothing Then MultiCurrencyCFList = New List(Of Long)
        If CurrencyList Is Nothing Then CurrencyList = New List(Of ERP.t_Currency)

        Dim mCFList As List(Of Long) = GetCFList(dt)

        '全部查出
        DC.SQL_Get_List_For_In(mCFList)
        ' Reads every CF_ID and currency pair in Cu_PR, grouped so that each pair appears once;
        ' the rows for each facility are then picked out in memory with Select.
        Dim dtCu_PR As DataTable = DC.GetTable("Select CF_ID, Currency From Cu_PR Group By CF_ID, Currency", True)
        For i = 0 To mCFList.Count - 1
            Dim CF_ID As Long = mCFList(i)
            Dim foundRows() As DataRow = dtCu_PR.Select("CF_ID=" & CF_ID)
            If foundRows.Length = 0 Then
                Dim CF_Info As New ERP.t_Customer_Facility(CF_ID)
                Dim sCF As New Tuple(Of Long, Integer)(CF_ID, CF_Info.f_CF_Currency)
                CFCurrencyList.Add(sCF)
                ' A facility currency of 0 still yields a pair, but it is not added to
                ' CurrencyList.
                If CF_Info.f_CF_Currency <> 0 Then Call ERP.t_Currency.Currency_List_Add_New(CurrencyList, CF_Info.f_CF_Currency)
            Else

                For j = 0 To foundRows.Length - 1
                    Dim myCurrency As Integer = foundRows(j)("Currency")
                    Dim sCF As New Tuple(Of Long, Integer)(CF_ID, myCurrency)
                    CFCurrencyList.Add(sCF)
                    Call ERP.t_Currency.Currency_List_Add_New(CurrencyList, myCurrency)
                Next
                ' A facility is recorded as multi-currency only when Cu_PR holds two or more
                ' distinct currencies for it; Contains keeps it from being listed twice.
                If foundRows.Length > 1 Then
                    If Not MultiCurrencyCFList.Contains(CF_ID) Then MultiCurrencyCFList.Add(CF_ID)
                End If
            End If

        Next

        ' ShowCurrency becomes the first currency after sorting. When no currency was collected,
        ' for example when every facility fell back to currency 0, it uses the basic currency
        ' instead.
        CurrencyList.Sort()
        If CurrencyList.Count = 0 Then
            ShowCurrency = ERP.t_Currency.Get_Basic_Currency()
        Else
            ShowCurrency = CurrencyList(0)

        End If
        Return CFCurrencyList
    End Function
    ''' <summary>
    ''' Gathers the distinct CF_ID values from the CF_ID column of every table passed in. It then
    ''' re-reads them from Customer_Facility, which orders them by Customer_ID and then CF_ID and
    ''' drops any ID that has no Customer_Facility row.
    ''' </summary>
    Private Function GetCFList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim CFList As New List(Of Long)
        For i = 0 To dt.Length - 1
            Dim myTable As DataTable = dt(i)
            For k = 0 To myTable.Rows.Count - 1
                Dim CF_ID As Integer = myTable.Rows(k).Item("CF_ID")
                If Not CFList.Contains(CF_ID) Then
                    CFList.Add(CF_ID)
                End If
            Next
        Next

        CFList = DC.Column_To_ListOfLong( _
                 DC.GetTable("Select CF_ID From Customer_Facility Where CF_ID In " & DC.SQL_Get_List_For_In(CFList) _
                             & " Order By Customer_ID,CF_ID ", True), "CF_ID")

        Return CFList
    End Function

    ''' <summary>
    ''' Distinct PS_ID values in first-seen order across all tables; every table must have a PS_ID
    ''' column. Unlike GetCFList, no database reordering is done.
    ''' </summary>
    Private Function GetPSList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim PSList As New List(Of Long)
        For i = 0 To dt.Length - 1
            Dim myTable As DataTable = dt(i)
            For k = 0 To myTable.Rows.Count - 1
                Dim PS_ID As Integer = myTable.Rows(k).Item("PS_ID")
                If Not PSList.Contains(PS_ID) Then
                    PSList.Add(PS_ID)
                End If
            Next
        Next
        Return PSList
    End Function
    ''' <summary>
    ''' Same as GetPSList but for Product_ID; each table must have a Product_ID column.
    ''' </summary>
    Private Function GetProductList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim ProductList As New List(Of Long)
        For i = 0 To dt.Length - 1
            Dim myTable As DataTable = dt(i)
            For k = 0 To myTable.Rows.Count - 1
                Dim Product_ID As Integer = myTable.Rows(k).Item("Product_ID")
                If Not ProductList.Contains(Product_ID) Then
                    ProductList.Add(Product_ID)
                End If
            Next
        Next
        Return ProductList
    End Function
    ''' <summary>
    ''' Collects the PS_ID values that appear with this CF_ID in any of the tables, then re-queries
    ''' them so they follow this facility's program order (Cu_PM.CF_PM_NO, then Program_ID, then
    ''' Pm_PD.No).
    ''' </summary>
    Private Function GetCF_PSList(ByVal CF_ID As Integer, ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim PSList As New List(Of Long)
        For i = 0 To dt.Length - 1
            Dim foundRows() As DataRow = dt(i).Select("CF_ID=" & CF_ID)
            For j = 0 To foundRows.Length - 1
                Dim PS_ID As Integer = foundRows(j)("PS_ID")
                If Not PSList.Contains(PS_ID) Then
                    PSList.Add(PS_ID)
                End If
            Next
        Next

        ' The left joins return one row per program a product belongs to, so one PS_ID can come
        ' back several times. The inner join on Product removes PS_IDs whose product row is
        ' missing.
        PSList = DC.Column_To_ListOfLong(DC.GetTable("Select PS_Version.PS_ID From PS_Version " &
                                                     " Inner Join Product On PS_Version.Product_ID=Product.Product_ID " &
                                                     " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " &
                                                     " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID &
                                                     " Where PS_Version.PS_ID In " & DC.SQL_Get_List_For_In(PSList) &
                                                     " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "PS_ID")
        ' Removes the repeats produced by the program joins, so each PS_ID is reported once per
        ' facility.
        PSList = PSList.Distinct().ToList()
        Return PSList
    End Function

    ''' <summary>
    ''' Keeps, in PS_List order, only the PS_IDs that dtPS pairs with this CF_ID and currency. dtPS
    ''' therefore needs CF_ID, PS_ID and Currency columns, such as the rows produced by
    ''' SQL_Get_Main_Product_Info.
    ''' </summary>
    Public Function GET_CF_Currency_PSList(ByVal PS_List As List(Of Long), ByVal dtPS As DataTable, ByVal CF_ID As Long, ByVal Currency As Integer) As List(Of Long)
        Dim CF_Currency_PSList As New List(Of Long)
        For i = 0 To PS_List.Count - 1
            Dim PS_ID As Long = PS_List(i)
            If DC.Find_In_Table_Exist(dtPS, "CF_ID,PS_ID,Currency", New Object() {CF_ID, PS_ID, Currency}) Then
                CF_Currency_PSList.Add(PS_ID)
            End If
        Next
        Return CF_Currency_PSList
    End Function

    ''' <summary>
    ''' Product-level counterpart of GetCF_PSList: the same program ordering and de-duplication, but
    ''' it starts from Product, so no PS_Version row is required.
    ''' </summary>
    Private Function GetCF_ProductList(ByVal CF_ID As Integer, ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim ProductList As New List(Of Long)
        For i = 0 To dt.Length - 1
            Dim foundRows() As DataRow = dt(i).Select("CF_ID=" & CF_ID)
            For j = 0 To foundRows.Length - 1
                Dim Product_ID As Integer = foundRows(j)("Product_ID")
                If Not ProductList.Contains(Product_ID) Then
                    ProductList.Add(Product_ID)
                End If
            Next
        Next

        ProductList = DC.Column_To_ListOfLong(DC.GetTable("Select Product.Product_ID " &
                                                          " From Product " &
                                                          " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " &
                                                          " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID &
                                                          " Where Product.Product_ID In " & DC.SQL_Get_List_For_In(ProductList) &
                                                          " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "Product_ID")
        ProductList = ProductList.Distinct().ToList()
        Return ProductList
    End Function

#End Region

#Region "Real Time Inv Too Much SQL"
    ''' <summary>
    ''' Both parameterless date helpers read the Ye and Mo fields, so those fields must be set
    ''' before any query built with them.
    ''' </summary>
    Private Function Get_SD() As Date
        Return New Date(Ye, Mo, 1)
    End Function
    Private Function Get_SD(ByVal Ye As Integer, Mo As Integer) As Date
        Return New Date(Ye, Mo, 1)
    End Function
    ''' <summary>
    ''' Returns the first day of the following month, an exclusive end. With Mo = 12, DateAdd rolls
    ''' over to 1 January of Ye + 1.
    ''' </summary>
    Private Function Get_ED() As Date
        Dim ED As Date = New Date(Ye, Mo, 1)
        ED = DateAdd(DateInterval.Month, 1, ED)
        Return ED
    End Function
    Private Function Get_ED(ByVal Ye As Integer, Mo As Integer) As Date
        Dim ED As Date = New Date(Ye, Mo, 1)
        ED = DateAdd(DateInterval.Month, 1, ED)
        Return ED
    End Function

    ''' <summary>
    ''' Builds one row per facility and part version found in the inventory, in-transit or in/out
    ''' tables. For each row it compares the month-end balance with a required stock level of days ×
    ''' average daily outbound. Where the balance is higher, it fills the excess quantity, its value
    ''' and a penalty at a fixed rate.
    ''' </summary>
    Public Function Real_Time_Stat_Inv_Too_Much(ByVal Y As Integer, ByVal M As Integer) As DataTable
        ' Must come first, because Get_SD and Get_ED in this class read these fields.
        Ye = Y
        Mo = M
        Dim dtInvHis As DataTable = DC.GetTable(SQL_Inv(), True)
        Dim dtInOut As DataTable = DC.GetTable(SQL_In_Out(), True)
        Dim dtOnWay As DataTable = DC.GetTable(SQL_OnWay_V3(Ye, Mo), True)

        Dim dtPrice As DataTable = DC.GetTable(SQL_Get_Price(), True)
        Dim dtOldPrice As DataTable = DC.GetTable(SQL_Get_OldPrice(), True)
        Dim dtFuturePrice As DataTable = DC.GetTable(SQL_Get_Price_Future(), True)

        ' Top 0 returns no rows, only an empty table with the report's columns and types. The
        ' literals 0.0 and 0.01 make the price, amount and rate columns non-integer.
        Dim dtReport As DataTable = DC.GetTable("Select Top 0 0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本, " &
                                                "0 As 本月结余, 0 As 本月出库, 0 As 日装车量, 0 As 天数, 0 As 公司要求库存, 0 As 库存超出数量," &
                                                "0.0 As 含税单价, 0.0 As 库存超出金额, 0.01 As 超出率, 0.0 As 库存超出罚款额 ", True)
        Dim CFList As List(Of Long) = GetCFList(dtInvHis, dtOnWay, dtInOut)
        Dim PSList = GetPSList(dtInvHis, dtOnWay, dtInOut)
        ' Part details, restricted to the collected PS_IDs and facilities. Because of the inner
        ' joins, a PS_ID with no program link to one of these facilities has no row here and takes
        ' the fallback branch below.
        Dim dtPS = DC.GetTable("Select Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version " &
                   " From PS_Version " &
                   " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " &
                   " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " &
                   " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " &
                   " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " &
                   " Where PS_Version.PS_ID In " & DC.SQL_Get_List_For_In(PSList) & " And Cu_Pm.CF_ID In " & DC.SQL_Get_List_For_In(CFList), True)
        For Each CF_ID As Long In CFList
            Dim PS_List As List(Of Long) = GetCF_PSList(CF_ID, dtInvHis, dtOnWay, dtInOut)
            Dim CF_Info As New ERP.t_Customer_Facility(CF_ID)
            For Each PS_ID As Long In PS_List
                Dim drReport As DataRow = dtReport.NewRow
                ' Only the first matching row is used, so when a part belongs to several programs,
                ' the program name and No come from whichever row is found first.
                Dim drPS As DataRow = DC.Find_In_Table_First_Row(dtPS, "PS_ID", PS_ID)
                If drPS IsNot Nothing Then
                    drReport("CF_ID") = CF_ID
                    drReport("客户") = CF_Info.f_CF_Chinese_Name
                    drReport("项目") = drPS("Program_Name")
                    drReport("No") = drPS("NO")
                    drReport("Product_ID") = drPS("Product_ID")
                    drReport("PS_ID") = PS_ID
                    drReport("名称") = drPS("Product_Chinese_Name")
                    drReport("编码") = drPS("Abb")
                    drReport("客户图号") = drPS("Product_PartNo")
                    drReport("版本") = drPS("PS_Version")
                    '================================================
                    drReport("天数") = DC.Isnull(CF_Info.f_OutInvDays, 0)
                Else
                    ' Fallback: details come from the part-version object. The day count is set to
                    ' 0, so the required stock becomes 0 and any positive balance is treated as
                    ' excess.
                    Dim PS_Info As New ERP.t_Ps_Version(PS_ID)
                    drReport("CF_ID") = CF_ID
                    drReport("客户") = CF_Info.f_CF_Chinese_Name
                    drReport("项目") = PS_Info.Product.Program.f_Program_Name
                    drReport("Product_ID") = PS_Info.f_Product_ID
                    drReport("PS_ID") = PS_ID
                    drReport("名称") = PS_Info.Product.f_Product_Chinese_Name
                    drReport("编码") = PS_Info.Product.f_Abb
                    drReport("客户图号") = PS_Info.Product.f_Product_PartNo
                    drReport("版本") = PS_Info.f_PS_Version

                    drReport("天数") = 0
                End If
                Dim Product_ID As Integer = drReport("Product_ID")
                '求单价
                '======================================================
                Dim mUnitPrice As Decimal = Get_PS_Price(dtPrice, dtOldPrice, dtFuturePrice, CF_ID, PS_ID, Product_ID)
                ' A zero price leaves the unit-price column at its default, but the excess amounts
                ' below still use mUnitPrice, so they become 0.
                If mUnitPrice <> 0 Then
                    drReport("含税单价") = mUnitPrice
                End If

                drReport("超出率") = 0.01

                '出库
                '====================================
                Dim OutQty_Set As Decimal = DC.Find_In_Table_Qty(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut")
                Dim OutQty_Back As Decimal = DC.Find_In_Table_Qty(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "BackOut")
                Dim OutQty As Decimal = OutQty_Set + OutQty_Back
                drReport("本月出库") = OutQty

                '结余
                '==============================================================
                Dim OnWayQty As Decimal = DC.Isnull(DC.Find_In_Table(dtOnWay, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)

                Dim GoodInvQty As Decimal = DC.Find_In_Table_Qty(dtInvHis, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "GoodQty")
                Dim NGInvQty As Decimal = DC.Find_In_Table_Qty(dtInvHis, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGQty")

                ' The balance counts good stock, rejected stock and stock in transit together.
                Dim InvQty As Decimal = GoodInvQty + NGInvQty + OnWayQty
                drReport("本月结余") = InvQty

                '日装车量
                '=======================================
                Dim PerDayQty As Integer = Convert.ToInt32(OutQty / 26)
                Dim InvDays As Integer = drReport("天数")
                drReport("日装车量") = PerDayQty
                drReport("公司要求库存") = InvDays * PerDayQty
                ' Worked case: outbound 130 gives 5 per day; with 10 days the required stock is
                ' 50. A balance of 80 gives an excess of 30; at a unit price of 2.5 the excess
                ' value is 75 and the penalty at 0.01 is 0.75. When the balance is not above the
                ' requirement, the excess columns are left unset.
                If InvQty > InvDays * PerDayQty Then
                    Dim TooMuchQty As Integer = Convert.ToInt32(InvQty - InvDays * PerDayQty)
                    drReport("库存超出数量") = TooMuchQty
                    drReport("库存超出金额") = TooMuchQty * mUnitPrice
                    drReport("库存超出罚款额") = TooMuchQty * mUnitPrice * drReport("超出率")
                End If

                dtReport.Rows.Add(drReport)
            Next

        Next
        DC.CleanZero(dtReport, "本月结余,本月出库,日装车量,公司要求库存")
        Return dtReport
    End Function

#End Region

#Region "SQL"
    Friend Function SQL_Get_Main_CF() As String
        Return SaleReport2018_AW.SQL_Get_Main_CF()
    End Function
    Public Function SQL_Get_Main()
        Return SaleReport2018_AW.SQL_Get_Main()
    End Function
    ''' <summary>
    ''' Top 0 makes this a schema-only query: year and month columns followed by the column
    ''' fragments shared with SaleReport2018_AW, joined with commas.
    ''' </summary>
    Public Function SQL_Get_Main_CF_Month_Total() As String
        Dim SQL As String = "Select Top 0 0  As 年, 0 As 月, "
        SQL &= SaleReport2018_AW.Shared_SQL_Main_Part_IO() & "," _
                & SaleReport2018_AW.Shared_SQL_Main_Customer_Invoice() & "," _
                & SaleReport2018_AW.Shared_SQL_Main_Part_Pay() & "," _
                & SaleReport2018_AW.Shared_SQL_Main_Part_Accu()
        Return SQL
    End Function
    ''' <summary>
    ''' Same schema pattern as SQL_Get_Main_CF_Month_Total, but it uses the invoice fragment and the
    ''' accumulation fragment without the payment part.
    ''' </summary>
    Public Function SQL_Get_Main_Single_Product()
        Dim SQL As String = "Select Top 0 0 As 年, 0 As 月, "
        SQL &= SaleReport2018_AW.Shared_SQL_Main_Part_IO() & "," _
                & SaleReport2018_AW.Shared_SQL_Main_Part_Invoice() & "," _
                & SaleReport2018_AW.Shared_SQL_Main_Part_Accu_NoPay()
        Return SQL
    End Function

    ''' <summary>
    ''' One row per facility, part version and currency. The currency comes from Cu_PR for that
    ''' facility and product, otherwise from the facility's own currency. A product with two Cu_PR
    ''' currencies therefore gives two rows for the same PS_ID.
    ''' </summary>
    Public Function SQL_Get_Main_Product_Info(CFList As List(Of Long), All_PSList As List(Of Long)) As String
        '=====================================================================================
        Dim SQL_All_PS As String = "Select Cu_Pm.CF_ID, Isnull(M.Currency, CF.CF_Currency) As Currency, Pm_PD.No, Product.Product_ID, PS_Version.PS_ID,Product.Item_ID, Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version " &
                           " From PS_Version " &
                           " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " &
                           " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " &
                           " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " &
                           " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " &
                           " Inner Join Customer_Facility As CF on CF.CF_ID=Cu_Pm.CF_ID " &
                           " Left Join (Select Distinct CF_ID, Product_ID, Currency From Cu_PR) As M On Cu_PM.CF_ID= M.CF_ID And Product.Product_ID=M.Product_ID " &
                           " Where PS_Version.PS_ID In " & DC.SQL_Get_List_For_In(All_PSList) & " And Cu_Pm.CF_ID In " & DC.SQL_Get_List_For_In(CFList)

        Return SQL_All_PS
    End Function
    Private Function SQL_Get_AW_CF() As String
        ' Matches warehouse links whose warehouse belongs to the current company or to its share
        ' company.
        Dim SQL As String = "Select * From CF_AW Inner Join AWarehouse On CF_AW.Aw_ID=AWarehouse.AW_ID " &
                            " Where Awarehouse.Company_ID=" & iBu.Company.ID & " Or Awarehouse.Company_ID=" & iBu.Company.Share_Company
        Return SQL
    End Function

    Private Function ZenleVo_CPP() As String
        ' Programs are linked through Product.Program_ID here, not through Pm_PD as in the other
        ' queries. A null ZenleVo flag counts as 0, and Distinct removes the repeats that the Cu_PM
        ' join creates.
        Dim SQL As String = "Select Distinct Cu_PM.CF_ID, Program.Program_ID, PS_Version.PS_ID From Program " &
                            " Inner Join Product On Program.Program_ID=Product.Program_ID " &
                            " Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID " &
                            " Inner Join Cu_PM on Cu_PM.Program_ID=Program.Program_ID " &
                            " Where Isnull(Program.ZenleVo,0)=1 "
        Return SQL
    End Function

    ''' <summary>
    ''' Same filter and joins as ZenleVo_CPP, without the Program_ID column, so Distinct yields
    ''' unique facility and part-version pairs.
    ''' </summary>
    Private Function ZenleVo_CP() As String
        Dim SQL As String = "Select Distinct Cu_PM.CF_ID, PS_Version.PS_ID From Program " &
                            " Inner Join Product On Program.Program_ID=Product.Program_ID " &
                            " Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID " &
                            " Inner Join Cu_PM on Cu_PM.Program_ID=Program.Program_ID " &
                            " Where Isnull(Program.ZenleVo,0)=1 "
        Return SQL
    End Function

    ''' <summary>
    ''' Overload that narrows the same query to a single CF_ID and PS_ID, both concatenated into the
    ''' SQL text as integers.
    ''' </summary>
    Private Function ZenleVo_CP(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As String
        Dim SQL As String = "Select Distinct Cu_PM.CF_ID, PS_Version.PS_ID From Program " &
                            " Inner Join Product On Program.Program_ID=Product.Program_ID " &
                            " Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID " &
                            " Inner Join Cu_PM on Cu_PM.Program_ID=Program.Program_ID " &
                            " Where Isnull(Program.ZenleVo,0)=1 " &
                            " And Cu_PM.CF_ID=" & CF_ID & " And PS_Version.PS_ID=" & PS_ID
        Return SQL
    End Function


    ''' <summary>
    ''' Builds stock-per-lot totals dated before the first day of the report month (Get_SD, from Ye
    ''' and Mo). It covers four status values, drops lots whose movements net to zero, and groups
    ''' them by the lot's Des_ID as CF_ID.
    ''' </summary>
    Public Function SQL_Inv_Lm() As String
        Dim Books As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Saoma)
        Dim StartDate As Date = Get_SD()

        Dim SQL_Inv As String = ""

        ' With no account books there is nothing to union, so it returns an empty query that has
        ' the same three columns.
        If Books.Count = 0 Then
            Return "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "

        End If

        For i = 0 To Books.Count - 1
            Dim myBook As ERP.Ac_Book = Books(i)
            Dim Qx As String = "Select L.Des_ID As CF_ID, Lx.PS_ID, Sum(Lx.Qty) As Qty from  " &
                               "(Select LotID, PS_ID, Sum(Ac_IO*Ac_Quantity) As Qty" &
                               " From [" & myBook.Ac_Table & "]  Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & " Or Status_ID=" & 107 & " Or Status_ID=" & 102 & ")  And Ac_Date< '" & StartDate & "' Group By LotID, PS_ID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " &
                               " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " &
                               " Group By L.Des_ID, Lx.PS_ID "


            ' The first book's query starts the text; each later book is appended with Union All,
            ' so duplicate rows are kept for the outer sum.
            If i = 0 Then
                SQL_Inv = Qx & vbCrLf
            Else
                SQL_Inv &= " Union All " & vbCrLf & Qx
            End If
        Next
        ' The outer grouping adds the quantities for the same CF_ID and PS_ID across all books.
        SQL_Inv = " Select CF_ID,PS_ID,Sum(Qty) As Qty From (" & SQL_Inv & ") As UAll Group By CF_ID,PS_ID "

        Return SQL_Inv
    End Function

    ''' <summary>
    ''' Builds a script that gives monthly and running inventory for one facility and part version,
    ''' taken from the books linked to that facility. The month range starts one month before
    ''' StartDate's month and ends at EndDate's month.
    ''' </summary>
    Public Function SQL_Inv(CF_ID As Integer, PS_ID As Integer, StartDate As Date, EndDate As Date) As String
        Dim Books As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_AW_CF(CF_ID)
        Dim StartDate_1Month As Date = DC.GetMonth_FirstDay(StartDate)
        StartDate_1Month = DateAdd(DateInterval.Month, -1, StartDate_1Month)
        Dim EndDate_Month As Date = DC.GetMonth_LastDay(EndDate)
        Dim EndY As String = DC.Date_Y(EndDate_Month)


        Dim SQL_Month As String = ""

        If Books.Count = 0 Then
            Return "Select Top 0 0 As Y, 0 As M,0 As DQ, 0 As Inv "

        End If

        Dim SQL_U_AC As String = ""
        For i = 0 To Books.Count - 1
            Dim myBook As ERP.Ac_Book = Books(i)
            ' Each book gives per-month net movement (DQ) split into good (DGoodQty) and rejected
            ' (DNGQty) quantities, with movements signed by Ac_IO.
            Dim Qx As String = "Select Datepart(yyyy,Ac_Date) As Y, Datepart(month,Ac_Date) As M, " &
                               "Sum(Ac_IO*Ac_Quantity) As DQ, Sum(Case When " & ERP.t_LotStatus.SQL_SO_Lot_Good("Ac.Status_ID") & " Then Ac_IO*Ac_Quantity Else 0 End) As DGoodQty,  " &
                               "Sum(Case When " & ERP.t_LotStatus.SQL_SO_Lot_Bad("Ac.Status_ID") & " Then Ac_IO*Ac_Quantity Else 0 End) As DNGQty  " &
                               "from  [" & myBook.Ac_Table & "] As Ac  " &
                               "Inner Join " & iBu.Lot_Table & " As L On L.LotID = Ac.LotID  " &
                               "Where " & ERP.t_LotStatus.SQL_SO_Lot_Countable("Ac.Status_ID") & " And L.Des_ID=" & CF_ID & " And Ac.PS_ID=" & PS_ID & " And Ac_Date<=" & EndY & " Group By Datepart(yyyy,Ac_Date), Datepart(month,Ac_Date) "

            If i = 0 Then
                SQL_U_AC = Qx & vbCrLf
            Else
                SQL_U_AC &= " Union All " & vbCrLf & Qx
            End If
        Next
        SQL_Month = "Select Y,M,Sum(DQ) As DQ,Sum(DGoodQty) As DGoodQty,Sum(DNGQty) As DNGQty From (" & SQL_U_AC & ") As USAc Group By Y,M "

        Dim SQL_CreateTable As String = ""
        SQL_CreateTable = "Select * Into #TM From (" & SQL_Month & ") As X ; "
        ' Months are looked up in the data returned now. Any month in the range that has no
        ' movements gets an Insert of zeros, so the result has one row for every month.
        Dim dtTM As DataTable = DC.GetTable(SQL_Month, True)
        Dim SQL_InsertTable As String = ""
        ' The range is inclusive. For a StartDate in March and an EndDate in May, it starts at
        ' February, DateDiff gives 3, and i runs from 0 to 3, covering four months.
        For i As Integer = 0 To DateDiff(DateInterval.Month, StartDate_1Month, EndDate_Month)
            Dim myDate As Date = DateAdd(DateInterval.Month, i, StartDate_1Month)
            If DC.Find_In_Table_First_Row(dtTM, "Y,M", New Object() {myDate.Year, myDate.Month}) Is Nothing Then
                SQL_InsertTable &= vbCrLf & "Insert Into #TM (Y,M,DQ,DGoodQty,DNGQty) Values (" & myDate.Year & "," & myDate.Month & ",0,0,0); "
            End If
        Next
        ' Running totals sum every month whose Y*100+M key is at or before the current row's key.
        ' For example, December of year Y (Y*100+12) sorts before January of Y+1 ((Y+1)*100+1).
        Dim SQL_Result As String = SQL_CreateTable & vbCrLf & SQL_InsertTable &
            vbCrLf & "Select Y,M,DQ, " &
        " Inv= (Select Sum(Sub.DQ) From #TM As Sub Where Sub.Y*100+Sub.M <=Ori.Y*100+Ori.M), " &
        "GoodQty= (Select Sum(Sub.DGoodQty) From #TM As Sub Where Sub.Y*100+Sub.M <=Ori.Y*100+Ori.M), " &
        " NGQty= (Select Sum(Sub.DNGQty) From #TM As Sub Where Sub.Y*100+Sub.M <=Ori.Y*100+Ori.M)  " &
        " From #TM As Ori  Order By Ori.Y, Ori.M "

        Return SQL_Result
    End Function


#End Region

End Class
