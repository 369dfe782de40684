' Partial class helpers for a monthly customer-facility report that look up unit prices, value
' stock and in-transit quantities, and build the customer, part and currency lists the report
' iterates over. Price lookups fall back through the current and old price tables, first by part
' version and then by product. The valuation functions filter each input table by CF_ID and call
' these lookups per row. GetCFCurrencyList refills the shared CurrencyList, MultiCurrencyCFList
' and ShowCurrency fields, so code reading those fields depends on it running first.
' Real_Time_Stat_Inv_Too_Much sets the shared Ye and Mo fields before building its excess-stock
' table.
Imports ERP
Imports DataControl
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid

Partial Public Class SaleReport2018_Company_Shanghai

#Region "==========进销存费用 逻辑=========="
    ''' <summary>
    ''' Finds the return-goods unit price by trying up to eight lookups in a fixed order and
    ''' stopping at the first value whose magnitude reaches 0.0001. For each key (CF_ID with PS_ID
    ''' first, then CF_ID with Product_ID), it tries the current table and then the old table, and
    ''' within each table the 备品含税价 column before 批量含税价. A missing row or a null cell becomes 0
    ''' through Isnull, so the search moves on. If every lookup fails, the result is 0.
    ''' </summary>
    Private Function Get_PS_Price_Back(ByVal dtPrice As DataTable, dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer, Product_ID As Integer) As Decimal
        ' The version-level match in the current table is tried first, so a price recorded there
        ' overrides any product-level or old-table price for the same customer.
        Dim Price As Decimal = Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
        If Math.Abs(Price) < 0.0001 Then '不能判断=0,因为单价是幅度很小的数字
            Price = Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
            If Math.Abs(Price) < 0.0001 Then '不能判断=0,因为单价是幅度很小的数字
                Price = Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
                If Math.Abs(Price) < 0.0001 Then '不能判断=0,因为单价是幅度很小的数字
                    Price = Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
                    If Math.Abs(Price) < 0.0001 Then '不能判断=0,因为单价是幅度很小的数字
                        Price = Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                        If Math.Abs(Price) < 0.0001 Then '不能判断=0,因为单价是幅度很小的数字
                            Price = Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                            If Math.Abs(Price) < 0.0001 Then '不能判断=0,因为单价是幅度很小的数字
                                Price = Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                                If Math.Abs(Price) < 0.0001 Then '不能判断=0,因为单价是幅度很小的数字
                                    Price = Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Can be below 0.0001 in magnitude only when all eight lookups failed. Callers then
        ' multiply quantities by this near-zero value.
        Return Price
    End Function
    '========= 不含税单价 =======
    Private Function Get_PS_PriceNoTax(ByVal dtPrice As DataTable, dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer, Product_ID As Integer) As Decimal
        ' Same fallback order as Get_PS_Price_Back but with the single 不含税价 column, so there are
        ' four lookups. Note that the cutoff here is 0.001 rather than 0.0001, which means a
        ' stored price of 0.0005 is skipped as if it were empty.
        Dim Price As Decimal = Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "不含税价"), 0)
        If Math.Abs(Price) < 0.001 Then '不能判断=0,因为单价是幅度很小的数字
            Price = Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "不含税价"), 0)
            If Math.Abs(Price) < 0.001 Then '不能判断=0,因为单价是幅度很小的数字
                Price = Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "不含税价"), 0)
                If Math.Abs(Price) < 0.001 Then '不能判断=0,因为单价是幅度很小的数字
                    Price = Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "不含税价"), 0)
                End If
            End If
        End If
        Return Price
    End Function
#End Region

#Region "==========管理费计算 逻辑=========="
    '========= 90%结余金额 =======
    Private Function Cal_Inv_Value_90P_CF(ByVal CF_ID As Integer, dtInv As DataTable, dtOnWay As DataTable, ByVal dtPrice As DataTable, dtOldPrice As DataTable) As Decimal
        ' Totals the value of a customer's stock plus its in-transit goods. Each inventory row
        ' contributes GoodQty × price and each on-way row contributes Qty × price, with both
        ' prices taken from Get_PS_Price. NGQty is not included here.
        Dim Rs As DataRow()
        ' The filter text is built by concatenating the integer CF_ID, so the match is numeric. A
        ' customer with no rows leaves the loop empty, and that part of the sum is 0.
        Rs = dtInv.Select("CF_ID=" & CF_ID)
        Dim Amount As Decimal
        Amount = 0
        For i = 0 To Rs.Length - 1
            Dim PS_ID As Long
            Dim Product_ID As Integer
            PS_ID = Rs(i)("PS_ID")
            Product_ID = Rs(i)("Product_ID")
            Dim Price = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim RAmount As Decimal = Rs(i)("GoodQty") * Price * 1
            Amount = Amount + RAmount
        Next
        ' The in-transit table is filtered by the same CF_ID and priced the same way, so a part
        ' that appears in both tables is counted twice: once for its stock quantity and once for
        ' its transit quantity.
        Dim Rs2 = dtOnWay.Select("CF_ID=" & CF_ID)
        For i = 0 To Rs2.Length - 1
            Dim PS_ID As Long
            Dim Product_ID As Integer
            PS_ID = Rs2(i)("PS_ID")
            Product_ID = Rs2(i)("Product_ID")
            Dim Price = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim RAmount As Decimal = Rs2(i)("Qty") * Price * 1
            Amount = Amount + RAmount
        Next
        ' Format rounds to at most two decimals and adds group separators. The text is then
        ' converted back to Decimal by the return type, so for example 1234.567 becomes "1,234.57"
        ' and returns 1234.57.
        Return Format(Amount, "###,###,###,###,###,##0.##")
    End Function

    ''' <summary>
    ''' 已开发票货款未收:
    ''' （已开发票数量-累积已收货款数量）× 子件成本单价
    ''' </summary>
    ''' <param name="CF_ID"></param>
    ''' <param name="dtNotInvoice"></param>
    ''' <param name="dtPrice"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Cal_Invoiced_Value_Not_Pay(ByVal CF_ID As Integer, dtNotInvoice As DataTable, ByVal dtPrice As DataTable, dtOldPrice As DataTable) As Decimal
        ' Sums Qty × Get_PS_Price over this customer's rows in dtNotInvoice. An empty selection
        ' returns 0.
        Dim Rs As DataRow() = dtNotInvoice.Select("CF_ID=" & CF_ID)
        Dim Amount As Decimal = 0

        For i = 0 To Rs.Length - 1
            Dim PS_ID As Long
            Dim Product_ID As Integer

            PS_ID = Rs(i)("PS_ID")
            Product_ID = Rs(i)("Product_ID")
            Dim Price = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim RAmount As Decimal = Rs(i)("Qty") * Price
            Amount = Amount + RAmount
        Next

        ' Same two-decimal rounding through Format as the other valuation functions.
        Return Format(Amount, "###,###,###,###,###,##0.##")
    End Function

    ''' <summary>
    ''' 已发货未入账货款
    ''' </summary>
    ''' <param name="CF_ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Cal_SetIn_Value(ByVal CF_ID As Integer, dtIO As DataTable, ByVal dtPrice As DataTable, dtOldPrice As DataTable) As Decimal
        ' Each row contributes SetIn × normal price plus BackOut × return price. The two prices
        ' come from different lookups, so a row can be priced differently for its inbound and its
        ' returned quantities.
        Dim Rs As DataRow() = dtIO.Select("CF_ID=" & CF_ID)
        Dim Amount As Decimal = 0

        For i = 0 To Rs.Length - 1
            Dim PS_ID As Long
            Dim Product_ID As Integer
            PS_ID = Rs(i)("PS_ID")
            Product_ID = Rs(i)("Product_ID")
            Dim Price = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim RAmount As Decimal = Rs(i)("SetIn") * Price
            Dim BackOut_Price = Get_PS_Price_Back(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            ' A null BackOut counts as 0, so the row still contributes its SetIn value. SetIn
            ' itself is used without a null guard.
            Dim BAmount As Decimal = Isnull(Rs(i)("BackOut"), 0) * BackOut_Price
            Amount = Amount + RAmount
            Amount = Amount + BAmount
        Next

        Return Format(Amount, "###,###,###,###,###,##0.##")
    End Function

    ''' <summary>
    ''' 已入账未开发票货款
    ''' </summary>
    ''' <param name="CF_ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Cal_SetOut_BackOut_Value(ByVal CF_ID As Integer, dtIO As DataTable, ByVal dtPrice As DataTable, dtOldPrice As DataTable) As Decimal
        ' Same as Cal_SetIn_Value except that the normal-price quantity is SetOut instead of
        ' SetIn. Returned goods are still added at the return price.
        Dim Rs As DataRow() = dtIO.Select("CF_ID=" & CF_ID)
        Dim Amount As Decimal = 0

        For i = 0 To Rs.Length - 1
            Dim PS_ID As Long
            Dim Product_ID As Integer
            PS_ID = Rs(i)("PS_ID")
            Product_ID = Rs(i)("Product_ID")
            Dim Price = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim RAmount As Decimal = Rs(i)("SetOut") * Price
            Dim BackOut_Price = Get_PS_Price_Back(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim BAmount As Decimal = Isnull(Rs(i)("BackOut"), 0) * BackOut_Price
            Amount = Amount + RAmount
            Amount = Amount + BAmount
        Next

        Return Format(Amount, "###,###,###,###,###,##0.##")
    End Function

#End Region

#Region "=========== 通用信息获取->PS,Currency,CF,Product=========="

    ''' <summary>
    ''' Returns one (CF_ID, Currency) pair per currency a customer has in Cu_PR, in customer order.
    ''' A customer with several currencies yields several pairs. As a side effect it rebuilds
    ''' CurrencyList and MultiCurrencyCFList and sets ShowCurrency.
    ''' </summary>
    Private Function GetCFCurrencyList(ParamArray dt As DataTable()) As List(Of Tuple(Of Long, Integer))
        MultiCurrencyCFList = New List(Of Long) '清空多币制客户列表,后续从dt中再次获取
        CurrencyList = New List(Of t_Currency) '清空币种列表,后续从dt中再次获取

        Dim Rs As New List(Of Tuple(Of Long, Integer))

        Dim CFList = GetCFList(dt)

        SQL_Get_List_For_In(CFList)
        ' Reads every distinct customer and currency pair from Cu_PR in one query. Each customer's
        ' rows are then picked out in memory with Select, rather than by one query per customer.
        Dim Rp = DC.GetTable("Select CF_ID, Currency From Cu_PR Group By CF_ID, Currency", True)

        For i = 0 To CFList.Count - 1
            Dim CF_ID As Long
            CF_ID = CFList(i)

            Dim Rows As DataRow() = Rp.Select("CF_ID=" & CF_ID)

            If Rows.Length = 0 Then '如果是0,表示客户没有及时更新产品报价,"CF_PR"表中无记录,但是ISSM里设置了账户主体,从中可以获取币种
                Dim CF As New t_Customer_Facility(CF_ID) '如果超低客户没有在t_Cu_PR中设置记录,则需要从客户基本资料中获取多币制信息:t_Cu_CF
                ' The pair is added even when the facility currency is 0. Only a non-zero currency
                ' goes into CurrencyList.
                Dim Tp As New Tuple(Of Long, Integer)(CF_ID, CF.f_CF_Currency)
                Rs.Add(Tp)
                If CF.f_CF_Currency <> 0 Then
                    t_Currency.Currency_List_Add_New(CurrencyList, CF.f_CF_Currency)
                End If
            Else
                For j = 0 To Rows.Length - 1
                    Dim Currency As Integer
                    Currency = Rows(j)("Currency")

                    Dim Tp As New Tuple(Of Long, Integer)(CF_ID, Currency)
                    Rs.Add(Tp)

                    t_Currency.Currency_List_Add_New(CurrencyList, Currency)
                Next
                ' A customer counts as multi-currency only when Cu_PR holds two or more currencies
                ' for it. The fallback branch never marks a customer this way.
                If Rows.Length > 1 Then
                    If (Not MultiCurrencyCFList.Contains(CF_ID)) Then
                        MultiCurrencyCFList.Add(CF_ID)
                    End If
                End If
            End If
        Next
        ' After sorting, ShowCurrency is the smallest currency code found. If no currency was
        ' collected, for example because the inputs were empty, ShowCurrency falls back to the
        ' basic currency.
        CurrencyList.Sort()
        If CurrencyList.Count = 0 Then
            ShowCurrency = t_Currency.Get_Basic_Currency
        Else
            ShowCurrency = CurrencyList(0)
        End If

        Return Rs
    End Function

    ''' <summary>
    ''' Collects the distinct CF_IDs from all given tables and then lets the database return them
    ''' re-ordered by Customer_ID and CF_ID. An ID with no Customer_Facility row is dropped from the
    ''' result.
    ''' </summary>
    Private Function GetCFList(ParamArray dt As DataTable()) As List(Of Long)
        Dim Rs As New List(Of Long)
        For j = 0 To dt.Length - 1
            Dim DT1 As DataTable
            DT1 = dt(j)
            For i = 0 To DT1.Rows.Count - 1
                Dim CF_ID As Integer
                CF_ID = DT1.Rows(i)("CF_ID")
                If Not Rs.Contains(CF_ID) Then
                    Rs.Add(CF_ID)
                End If
            Next
        Next

        ' The query replaces the in-memory list, so the order of the first pass has no effect on
        ' the result; only its membership does.
        Rs = Column_To_ListOfLong(GetTable("Select CF_ID From Customer_Facility Where CF_ID In " & SQL_Get_List_For_In(Rs) & " Order By Customer_ID,CF_ID ", True), "CF_ID")

        Return Rs
    End Function

    ''' <summary>
    ''' Distinct PS_IDs across all tables, in first-seen order. Nothing is checked against the
    ''' database here. List.Contains makes this quadratic in the number of rows.
    ''' </summary>
    Private Function GetPSList(ParamArray dt As DataTable()) As List(Of Long)
        Dim Rs As New List(Of Long)
        For j = 0 To dt.Length - 1
            Dim DT1 As DataTable
            DT1 = dt(j)
            For i = 0 To DT1.Rows.Count - 1
                Dim PS_ID As Integer
                PS_ID = DT1.Rows(i)("PS_ID")
                If Not Rs.Contains(PS_ID) Then
                    Rs.Add(PS_ID)
                End If
            Next
        Next
        Return Rs
    End Function

    ''' <summary>
    ''' Distinct Product_IDs across all tables, in first-seen order, the same way GetPSList collects
    ''' PS_IDs.
    ''' </summary>
    Private Function GetProductList(ParamArray dt As DataTable()) As List(Of Long)
        Dim Rs As New List(Of Long)
        For j = 0 To dt.Length - 1
            Dim DT1 As DataTable
            DT1 = dt(j)
            For i = 0 To DT1.Rows.Count - 1
                Dim Product_ID As Integer
                Product_ID = DT1.Rows(i)("Product_ID")
                If Not Rs.Contains(Product_ID) Then
                    Rs.Add(Product_ID)
                End If
            Next
        Next
        Return Rs
    End Function

    ''' <summary>
    ''' Gathers the PS_IDs that appear for this customer in any of the tables, then sorts and
    ''' filters them through the program query below.
    ''' </summary>
    Private Function GetCF_PSList(ByVal CF_ID As Integer, ParamArray dt As DataTable()) As List(Of Long)
        Dim Rs As New List(Of Long)
        For j = 0 To dt.Length - 1
            Dim DT1 As DataTable
            DT1 = dt(j)
            Dim foundRows() As DataRow
            foundRows = DT1.Select("CF_ID=" & CF_ID)
            For i = 0 To foundRows.Length - 1
                Dim PS_ID As Integer
                PS_ID = foundRows(i)("PS_ID")
                If Not Rs.Contains(PS_ID) Then
                    Rs.Add(PS_ID)
                End If
            Next
        Next
        ' Orders parts by the customer's program number, program and position. Parts whose program
        ' for this customer has Zenlevo=1 are excluded. A part with no program link for this
        ' customer is kept, since its null flag counts as 0.
        Rs = Column_To_ListOfLong(GetTable("Select PS_Version.PS_ID From PS_Version  Inner Join Product On PS_Version.Product_ID=Product.Product_ID  Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID  Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID & " Left join Program On Cu_Pm.Program_ID = Program.Program_ID  Where PS_Version.PS_ID In " & SQL_Get_List_For_In(Rs) & " And Not Isnull(Program.Zenlevo,0)=1  Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "PS_ID")

        ' A product linked to several programs joins to several Pm_PD rows, so the query can
        ' return the same PS_ID more than once. Distinct keeps the first occurrence and so
        ' preserves the sort order.
        Rs = Rs.Distinct().ToList()
        Return Rs
    End Function

    '获取客户指定币制下,在存在于指定[价格]表的PS列表
    Public Function GET_CF_Currency_PSList(ByVal PS_List As List(Of Long), dtPS As DataTable, ByVal CF_ID As Long, ByVal Currency As Integer) As List(Of Long)
        ' Keeps, in their input order, only the parts that have a row in dtPS matching this
        ' customer, part and currency. An empty PS_List returns an empty list.
        Dim Rs As New List(Of Long)
        For i = 0 To PS_List.Count - 1
            Dim PS = PS_List(i)
            If Find_In_Table_Exist(dtPS, "CF_ID,PS_ID,Currency", New Object() {CF_ID, PS, Currency}) Then
                Rs.Add(PS)
            End If
        Next
        Return Rs
    End Function


    ''' <summary>
    ''' Collects this customer's Product_IDs from the tables, then orders them through the program
    ''' query. Because only left joins are used, no product in the list is dropped by the join.
    ''' </summary>
    Private Function GetCF_ProductList(ByVal CF_ID As Integer, ParamArray dt As DataTable()) As List(Of Long)
        Dim Rs As New List(Of Long)
        For j = 0 To dt.Length - 1
            Dim DT1 As DataTable
            DT1 = dt(j)
            Dim foundRows() As DataRow
            foundRows = DT1.Select("CF_ID=" & CF_ID)
            For i = 0 To foundRows.Length - 1
                Dim Product_ID As Integer
                Product_ID = foundRows(i)("Product_ID")
                If Not Rs.Contains(Product_ID) Then
                    Rs.Add(Product_ID)
                End If
            Next
        Next
        ' Same ordering as GetCF_PSList, without the Zenlevo exclusion.
        Rs = Column_To_ListOfLong(GetTable("Select Product.Product_ID  From Product  Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID  Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID & " Where Product.Product_ID In " & SQL_Get_List_For_In(Rs) & " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "Product_ID")
        ' The Pm_PD join can repeat a product, so duplicates are removed while keeping the first
        ' position.
        Rs = Rs.Distinct().ToList()
        Return Rs
    End Function

#End Region

#Region "得到SD和ED,方便网上抄的语句保持兼容,方便修改"
    ''' <summary>
    ''' Start of the reporting month held in the shared Ye and Mo fields: day 1 of that month.
    ''' </summary>
    Private Function Get_SD() As Date
        Return New Date(Ye, Mo, 1)
    End Function

    Private Function Get_SD(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Return New Date(Ye, Mo, 1)
    End Function

    ''' <summary>
    ''' Exclusive end of the month: day 1 of the following month. For Mo=12, DateAdd rolls the
    ''' result over to month 1 of year Ye+1.
    ''' </summary>
    Private Function Get_ED() As Date
        Dim Rs As Date
        Rs = New Date(Ye, Mo, 1)
        Rs = DateAdd(DateInterval.Month, 1, Rs)
        Return Rs
    End Function

    Private Function Get_ED(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Dim Rs As Date
        Rs = New Date(Ye, Mo, 1)
        Rs = DateAdd(DateInterval.Month, 1, Rs)
        Return Rs
    End Function

    ''' <summary>
    ''' Builds one row per customer and part with stock, outflow, required stock and any excess
    ''' value and penalty for month Y/M. Ye and Mo are assigned first, so the parameterless Get_SD
    ''' and Get_ED see the requested month.
    ''' </summary>
    Public Function Real_Time_Stat_Inv_Too_Much(ByVal Y As Integer, ByVal M As Integer) As DataTable
        Ye = Y
        Mo = M

        Dim dtInv As DataTable = GetTable(SQL_Inv, True)  '上月结存
        Dim dtIO = GetTable(SQL_In_Out, True)  '上月入账
        Dim dtOnWay As DataTable = GetTable(SQL_OnWay_V3(Ye, Mo), True) '上月在途
        Dim dtPrice As DataTable = GetTable(SQL_Get_Price, True)
        Dim dtOldPrice As DataTable = GetTable(SQL_Get_OldPrice, True)
        ' The Top 0 query returns no rows and is used only for its column layout. The literals set
        ' the column types: 0 gives integer columns, while 0.0 and 0.01 give decimal ones.
        Dim dt = GetTable("Select Top 0 0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本, 0 As 本月结余, 0 As 本月出库, 0 As 日装车量, 0 As 天数, 0 As 公司要求库存, 0 As 库存超出数量,0.0 As 含税单价, 0.0 As 库存超出金额, 0.01 As 超出率, 0.0 As 库存超出罚款额 ", True)

        ' Customers and parts are gathered from stock, in-transit and in/out tables, so a part
        ' with any of these movements gets a row.
        Dim CFList = GetCFList(dtInv, dtOnWay, dtIO)
        Dim PSList = GetPSList(dtInv, dtOnWay, dtIO)
        ' Program and product details for every part and customer at once. The inner joins mean a
        ' part with no program link to any listed customer is absent here, and the loop then uses
        ' the fallback branch.
        Dim dtPS = GetTable("Select Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version  From PS_Version  Inner Join Product On Product.Product_ID=PS_Version.Product_ID  Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID  Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID  Inner Join Program On Program.Program_ID=Pm_PD.Program_ID  Where PS_Version.PS_ID In " & SQL_Get_List_For_In(PSList) & " And Cu_Pm.CF_ID In " & SQL_Get_List_For_In(CFList), True)
        For Each CF_ID In CFList
            Dim CF_PSList = GetCF_PSList(CF_ID, dtInv, dtOnWay, dtIO)
            Dim CF As New t_Customer_Facility(CF_ID)
            For Each PS_ID In CF_PSList
                Dim R = dt.NewRow
                Dim foundRow As DataRow
                ' The match is on PS_ID alone, so when a part belongs to several programs or
                ' customers the first matching row supplies the program name and No.
                foundRow = Find_In_Table_First_Row(dtPS, "PS_ID", PS_ID)
                If (foundRow IsNot Nothing) Then
                    R("CF_ID") = CF_ID
                    R("客户") = CF.f_CF_Chinese_Name
                    R("项目") = foundRow("Program_Name")
                    R("No") = foundRow("NO")
                    R("Product_ID") = foundRow("Product_ID")
                    R("PS_ID") = PS_ID
                    R("名称") = foundRow("Product_Chinese_Name")
                    R("编码") = foundRow("Abb")
                    R("客户图号") = foundRow("Product_PartNo")
                    R("版本") = foundRow("PS_Version")
                    ' Required-stock days come from the customer facility, with null treated as 0.
                    R("天数") = Isnull(CF.f_OutInvDays, 0)
                Else
                    ' In the fallback branch the part details are loaded through the version
                    ' object, No is left unset and the days are 0. As a result the required stock
                    ' is 0 and any positive balance counts as excess.
                    Dim ps As New t_Ps_Version(PS_ID)
                    R("CF_ID") = CF_ID
                    R("客户") = CF.f_CF_Chinese_Name
                    R("项目") = ps.Product.Program.f_Program_Name
                    R("Product_ID") = ps.f_Product_ID
                    R("PS_ID") = PS_ID
                    R("名称") = ps.Product.f_Product_Chinese_Name
                    R("编码") = ps.Product.f_Abb
                    R("客户图号") = ps.Product.f_Product_PartNo
                    R("版本") = ps.f_PS_Version
                    R("天数") = 0
                End If
                '==========单价==========
                Dim Product_ID As Integer
                Product_ID = R("Product_ID")
                Dim Price As Decimal
                Price = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
                ' A zero price leaves 含税单价 as DBNull instead of writing 0.
                If Price <> 0 Then
                    R("含税单价") = Price
                End If
                ' The penalty rate is fixed at 1% for every row.
                R("超出率") = 0.01
                '==========本月出库==========
                Dim SetOut = Find_In_Table_Qty(dtIO, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut")
                Dim BackOut = Find_In_Table_Qty(dtIO, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "BackOut")
                ' Returned goods count as outflow alongside normal outflow, and both are read
                ' through Find_In_Table_Qty.
                Dim Total_Out = SetOut + BackOut
                R("本月出库") = Total_Out
                '==========本月结余=========
                Dim OnWayQty As Decimal = Isnull(Find_In_Table(dtOnWay, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)
                Dim GoodQty As Decimal = Find_In_Table_Qty(dtInv, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "GoodQty")
                Dim NGQty As Decimal = Find_In_Table_Qty(dtInv, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGQty")
                ' The balance includes good stock, NG stock and goods in transit. A missing
                ' transit row counts as 0.
                Dim Total_Inv = GoodQty + NGQty + OnWayQty
                R("本月结余") = Total_Inv
                '==========日装车量,库存天数,库存超出数量=========
                Dim Qty_Every_Vehicle As Integer = Total_Out / 26  '总出库量/26 = 每车产量
                Dim Inv_Days As Integer = R("天数")
                R("日装车量") = Qty_Every_Vehicle
                R("公司要求库存") = Inv_Days * Qty_Every_Vehicle
                ' For example, with 7 days and 20 per day, the required stock is 140. A balance of
                ' 200 gives an excess of 60. At a price of 2.5 this is an excess value of 150 and
                ' a penalty of 150 × 0.01 = 1.5. When the balance is not above 140, the three
                ' excess columns stay DBNull.
                If Total_Inv > Inv_Days * Qty_Every_Vehicle Then
                    Dim Too_Much As Integer = Total_Inv - Inv_Days * Qty_Every_Vehicle
                    R("库存超出数量") = Too_Much
                    R("库存超出金额") = Too_Much * Price
                    R("库存超出罚款额") = Too_Much * Price * R("超出率")
                End If
                dt.Rows.Add(R)
            Next
        Next

        CleanZero(dt, "本月结余,本月出库,日装车量,公司要求库存")

        Return dt
    End Function
#End Region

#Region "=========== SQL=========="
    ''' <summary>
    ''' 查询所有在存在5类报价的价格表中存在的客户设备
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function SQL_Get_Main_CF() As String
        ' Delegates to SR_Company, so this report uses the same customer query as that object.
        Return SR_Company.SQL_Get_Main_CF()
    End Function

    ''' <summary>
    ''' 主要SQL,列出所有需要的产品信息
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SQL_Get_Main()
        Return SR_Company.SQL_Get_Main
    End Function

    ''' <summary>
    ''' Lists product and program details per customer and part. The currency comes from Cu_PR when
    ''' a price row exists and otherwise from the facility's CF_Currency. A product with several
    ''' Cu_PR currencies for a customer yields one row per currency. A part with no program link to
    ''' the customer is left out by the inner joins.
    ''' </summary>
    Public Function SQL_Get_Main_Product_Info(ByVal CFList As List(Of Long), ByVal All_PSList As List(Of Long)) As String
        Dim SQL As String
        SQL = "Select Cu_Pm.CF_ID, Isnull(M.Currency, CF.CF_Currency) As Currency, Pm_PD.No, Product.Product_ID, PS_Version.PS_ID,Product.Item_ID, Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version  From PS_Version  Inner Join Product On Product.Product_ID=PS_Version.Product_ID  Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID  Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID  Inner Join Program On Program.Program_ID=Pm_PD.Program_ID  Inner Join Customer_Facility As CF on CF.CF_ID=Cu_Pm.CF_ID  Left Join (Select Distinct CF_ID, Product_ID, Currency From Cu_PR) As M On Cu_PM.CF_ID= M.CF_ID And Product.Product_ID=M.Product_ID  Where PS_Version.PS_ID In " & SQL_Get_List_For_In(All_PSList) & " And Cu_Pm.CF_ID In " & SQL_Get_List_For_In(CFList)
        Return SQL
    End Function

    Private Function SQL_Get_AW_CF() As String
        Dim SQL_AW_CF As String
        ' Warehouse links for the current company and its share company, with all columns from
        ' both tables.
        SQL_AW_CF = "Select * From CF_AW Inner Join AWarehouse On CF_AW.Aw_ID=AWarehouse.AW_ID  Where Awarehouse.Company_ID=" & iBu.Company.ID & " Or Awarehouse.Company_ID=" & iBu.Company.Share_Company
        Return SQL_AW_CF
    End Function

    ''' <summary>
    ''' Unlike GetCF_PSList, this joins programs through Product.Program_ID rather than through
    ''' Pm_PD. A product listed under a program only in Pm_PD is therefore not matched here.
    ''' </summary>
    Private Function ZenleVo_CP() As String
        Dim Rs As String
        ' Selects distinct customer and part pairs for programs flagged ZenleVo=1.
        Rs = "Select Distinct Cu_PM.CF_ID, PS_Version.PS_ID" & _
                " From Program " & _
                " Inner Join Product On Program.Program_ID=Product.Program_ID " & _
                " Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID " & _
                " Inner Join Cu_PM on Cu_PM.Program_ID=Program.Program_ID " & _
                " Where Isnull(Program.ZenleVo,0)=1 "
        Return Rs
    End Function
#End Region

End Class
