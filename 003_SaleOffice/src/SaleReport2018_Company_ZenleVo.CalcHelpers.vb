' Values each customer site's stock, in-transit, incoming and outgoing quantities at unit prices.
' It also collects and orders the customer sites, versions and products a monthly report covers,
' and builds an over-stock table. Price lookups fall back from the current price table to the old
' one, keyed first by version (PS_ID) and then by product. Real_Time_Stat_Inv_Too_Much stores the
' year and month in Ye and Mo before loading its tables, and the parameterless Get_SD and Get_ED
' read those same fields. GetCFCurrencyList rebuilds MultiCurrencyCFList, CurrencyList and
' ShowCurrency on every call, so they reflect only the tables from the latest call.
Partial Public Class SaleReport2018_Company_ZenleVo

#Region "成本核算"
#Region "买到新的->卖出新的"
    ''' <summary>
    ''' Returns the price used for BackOut quantities by trying up to eight lookups and stopping at
    ''' the first non-zero one. The order is dtPrice 备品含税价, dtPrice 批量含税价, dtOldPrice 备品含税价,
    ''' dtOldPrice 批量含税价 by CF_ID+PS_ID, then the same four by CF_ID+Product_ID. For example, if
    ''' only dtOldPrice holds 批量含税价 12.5 for the version, the first three lookups give 0 and 12.5 is
    ''' returned.
    ''' </summary>
    Private Function Get_PS_Price_Back(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal Product_ID As Integer) As Decimal
        Dim out As Decimal = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
        ' A missing row or a null cell becomes 0 through Isnull, so "not found" and "price is
        ' zero" are treated alike and both move on to the next source.
        If Math.Abs(out) < 0.0001 Then
            out = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
            If Math.Abs(out) < 0.0001 Then
                out = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
                If Math.Abs(out) < 0.0001 Then
                    out = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
                    If Math.Abs(out) < 0.001 Then
                        '如果还是没有，就不卡"PS_ID"，以客户产品ID做索引
                        out = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                        If Math.Abs(out) < 0.0001 Then
                            out = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                            If Math.Abs(out) < 0.0001 Then
                                out = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                                If Math.Abs(out) < 0.0001 Then
                                    out = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                                End If
                            End If
                        End If

                    End If
                End If
            End If
        End If
        ' Stays 0 when every source is empty, so callers value those quantities at nothing rather
        ' than failing.
        Return out
    End Function
    ''' <summary>
    ''' Same fallback idea as Get_PS_Price_Back, but for the single 不含税价 column: dtPrice then
    ''' dtOldPrice by CF_ID+PS_ID, then both again by CF_ID+Product_ID. Values below 0.001 in
    ''' magnitude count as missing.
    ''' </summary>
    Private Function Get_PS_PriceNoTax(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal Product_ID As Integer) As Decimal
        Dim out As Decimal = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "不含税价"), 0)
        If Math.Abs(out) < 0.001 Then
            out = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "不含税价"), 0)
            If Math.Abs(out) < 0.001 Then
                '如果还是没有，就不卡"PS_ID"，以客户产品ID做索引
                out = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "不含税价"), 0)
                If Math.Abs(out) < 0.001 Then
                    out = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "不含税价"), 0)
                End If
            End If
        End If
        Return out
    End Function
    ''' <summary>
    ''' Sums the good stock (GoodQty in dtInv) and the in-transit stock (Qty in dtOnWay) of one
    ''' site, each row priced through Get_PS_Price. The total passes through a formatted string on
    ''' return, so it comes back rounded to at most two decimals.
    ''' </summary>
    Private Function Cal_Inv_Value_90P_CF(ByVal CF_ID As Integer, ByVal dtInv As DataTable, ByVal dtOnWay As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal

        '********************在库90%, 欠发货 
        Dim drs As DataRow() = dtInv.Select("CF_ID=" & CF_ID)
        '不能有汇率，算出的数要和仓库的数一致（验证过的）
        Dim Inv_GoodValue_CF As Decimal = 0
        ' Every matching row is added separately, so a version that appears in several rows for
        ' the site is counted once per row.
        For i As Integer = 0 To drs.Length - 1
            Dim PS_ID As Long = drs(i)("PS_ID")
            Dim Product_ID As Integer = drs(i)("Product_ID")
            Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            ' The multiplier of 1 leaves each row at its full price value.
            Dim Value As Decimal = drs(i)("GoodQty") * Price * 1
            Inv_GoodValue_CF += Value
        Next
        ' In-transit quantities are added to the same running total, so the result is stock plus
        ' goods on the way.
        Dim drs1 As DataRow() = dtOnWay.Select("CF_ID=" & CF_ID)
        For i As Integer = 0 To drs1.Length - 1
            Dim PS_ID As Long = drs1(i)("PS_ID")
            Dim Product_ID As Integer = drs1(i)("Product_ID")
            Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim Value As Decimal = drs1(i)("Qty") * Price * 1
            Inv_GoodValue_CF += Value
        Next
        '****************************


        Return Format(Inv_GoodValue_CF, "###,###,###,###,###,##0.##")
    End Function
    ''' <summary>
    ''' Values the site's invoiced-but-unsettled rows as Qty times Get_PS_Price and returns the sum,
    ''' rounded to two decimals by the same format-and-return step as the other totals.
    ''' </summary>
    Private Function Cal_Invoiced_Value_Not_Pay(ByVal CF_ID As Integer, ByVal dtNotInvoice As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal

        '********************只计算已发票未结
        Dim drs_NotInvoice As DataRow() = dtNotInvoice.Select("CF_ID=" & CF_ID)
        '不能有汇率，算出的数要和仓库的数一致（验证过的）
        Dim Value_Ju As Decimal = 0
        For i As Integer = 0 To drs_NotInvoice.Length - 1
            Dim PS_ID As Long = drs_NotInvoice(i)("PS_ID")
            Dim Product_ID As Integer = drs_NotInvoice(i)("Product_ID")
            Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim Value As Decimal = drs_NotInvoice(i)("Qty") * Price
            Value_Ju += Value
        Next
        '****************************

        Return Format(Value_Ju, "###,###,###,###,###,##0.##")
    End Function
    ''' <summary>
    ''' Incoming value for one site: SetIn is priced with Get_PS_Price and BackOut with the back
    ''' price, and both are added for each dtIO row. Example: SetIn 100 at 2.5 plus BackOut 4 at 3
    ''' adds 250 + 12 = 262.
    ''' </summary>
    Private Function Cal_SetIn_Value(ByVal CF_ID As Integer, ByVal dtIO As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim drs_In As DataRow() = dtIO.Select("CF_ID=" & CF_ID)
        Dim PIn As Decimal = 0
        For i As Integer = 0 To drs_In.Length - 1
            Dim PS_ID As Long = drs_In(i)("PS_ID")
            Dim Product_ID As Integer = drs_In(i)("Product_ID")
            Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim Value As Decimal = drs_In(i)("SetIn") * Price

            ' BackOut uses its own fallback chain (备品 before 批量) instead of the regular price.
            Dim Price_Back As Decimal = Get_PS_Price_Back(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            ' A null BackOut is read as 0, so rows without returns add only their SetIn value.
            Dim Value_Back As Decimal = DataControl.DC.Isnull(drs_In(i)("BackOut"), 0) * Price_Back

            PIn += Value
            PIn += Value_Back
        Next

        Return Format(PIn, "###,###,###,###,###,##0.##")
    End Function
    ''' <summary>
    ''' Outgoing value for one site, built the same way as Cal_SetIn_Value but from SetOut instead
    ''' of SetIn; BackOut is added here too.
    ''' </summary>
    Private Function Cal_SetOut_BackOut_Value(ByVal CF_ID As Integer, ByVal dtIO As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim drs_Out As DataRow() = dtIO.Select("CF_ID=" & CF_ID)
        '不能有汇率，算出的数要和仓库的数一致（验证过的）
        Dim POut As Decimal = 0
        For i As Integer = 0 To drs_Out.Length - 1
            Dim PS_ID As Long = drs_Out(i)("PS_ID")
            Dim Product_ID As Integer = drs_Out(i)("Product_ID")
            Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim Value As Decimal = drs_Out(i)("SetOut") * Price

            ' BackOut priced by the back-price chain; a null BackOut counts as 0.
            Dim Price_Back As Decimal = Get_PS_Price_Back(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim Value_Back As Decimal = DataControl.DC.Isnull(drs_Out(i)("BackOut"), 0) * Price_Back

            POut += Value
            POut += Value_Back
        Next
        Return Format(POut, "###,###,###,###,###,##0.##")
    End Function
#End Region
#Region "在制品"

#End Region

#End Region

#Region "SALE_PRICE"
    ''' <summary>
    ''' Returns one (CF_ID, currency) pair per currency a site uses, in the site order GetCFList
    ''' produces. It also fills CurrencyList with the currencies seen and MultiCurrencyCFList with
    ''' sites that have more than one.
    ''' </summary>
    Private Function GetCFCurrencyList(ByVal ParamArray dt As DataTable()) As List(Of Tuple(Of Long, Integer))
        ' Both lists are replaced, not appended to, so results from an earlier call are discarded.
        MultiCurrencyCFList = New List(Of Long)
        CurrencyList = New List(Of ERP.t_Currency)
        '每个客户的每个币种在当月应该是唯一价格
        Dim out As New List(Of Tuple(Of Long, Integer))
        '客户的币种可以随便改
        '单价，相同的CF，PS，Currency，按照时间取新的那个。都变的情况很少发生
        '数量，历史每次入库可能币种不同，相加
        Dim All_CF_List As List(Of Long) = GetCFList(dt)
        DataControl.DC.SQL_Get_List_For_In(All_CF_List)
        ' Reads every distinct site/currency pair in Cu_PR in one query. The per-site filtering
        ' then happens in memory with DataTable.Select.
        Dim dtCurrency As DataTable = DataControl.DC.GetTable("Select CF_ID, Currency From Cu_PR Group By CF_ID, Currency", True)
        For i As Integer = 0 To All_CF_List.Count - 1
            Dim CF_ID As Long = All_CF_List(i)
            Dim dr As DataRow() = dtCurrency.Select("CF_ID=" & CF_ID)
            ' A site with no Cu_PR rows falls back to its own default currency. That pair is added
            ' even when the currency is 0, but a 0 currency is kept out of CurrencyList.
            If dr.Length = 0 Then
                Dim CF As New ERP.t_Customer_Facility(CF_ID)
                Dim Tuble As New Tuple(Of Long, Integer)(CF_ID, CF.f_CF_Currency)
                out.Add(Tuble)
                If CF.f_CF_Currency <> 0 Then
                    ERP.t_Currency.Currency_List_Add_New(CurrencyList, CF.f_CF_Currency)
                End If
            Else
                For j As Integer = 0 To dr.Length - 1
                    Dim Currency As Integer = dr(j)("Currency")
                    Dim Tuble As New Tuple(Of Long, Integer)(CF_ID, Currency)
                    out.Add(Tuble)
                    ERP.t_Currency.Currency_List_Add_New(CurrencyList, Currency)
                Next
                ' Example: a site with Cu_PR rows in currencies 1 and 3 gives the pairs (CF,1) and
                ' (CF,3) and is recorded once in MultiCurrencyCFList.
                If dr.Length > 1 Then
                    If Not MultiCurrencyCFList.Contains(CF_ID) Then
                        MultiCurrencyCFList.Add(CF_ID)
                    End If
                End If
            End If
        Next
        ' After sorting, the first currency becomes ShowCurrency. When no currency was found at
        ' all, the basic currency is used instead.
        CurrencyList.Sort()
        If CurrencyList.Count = 0 Then
            ShowCurrency = ERP.t_Currency.Get_Basic_Currency
        Else
            ShowCurrency = CurrencyList(0)
        End If
        Return out
    End Function
#End Region
#Region "ListOf"
    ''' <summary>
    ''' Gathers the distinct CF_IDs from every table passed in, then re-reads them from
    ''' Customer_Facility. Ids without a Customer_Facility row are dropped, and the result is
    ''' ordered by Customer_ID and then CF_ID instead of by first appearance.
    ''' </summary>
    Private Function GetCFList(ByVal ParamArray dt As DataTable()) As List(Of Long)
        Dim List As New List(Of Long)
        For k As Integer = 0 To dt.Length - 1
            Dim dti As DataTable = dt(k)
            For i As Integer = 0 To dti.Rows.Count - 1
                ' Each table must have a CF_ID column. The value is read as Integer even though
                ' the list holds Long.
                Dim CF_ID As Integer = dti.Rows(i)("CF_ID")
                If Not List.Contains(CF_ID) Then
                    List.Add(CF_ID)
                End If
            Next
        Next
        ' The collected list only chooses which sites to keep; the order returned comes from the
        ' query.
        List = DataControl.DC.Column_To_ListOfLong(DataControl.DC.GetTable("Select CF_ID From Customer_Facility Where CF_ID In " & DataControl.DC.SQL_Get_List_For_In(List) & " Order By Customer_ID,CF_ID ", True), "CF_ID")
        Return List
    End Function
    ''' <summary>
    ''' Distinct PS_IDs across all tables, in first-seen order and in the order the tables are
    ''' passed. List.Contains makes each check a linear scan.
    ''' </summary>
    Private Function GetPSList(ByVal ParamArray dt As DataTable()) As List(Of Long)
        Dim List As New List(Of Long)
        For k As Integer = 0 To dt.Length - 1
            Dim dti As DataTable = dt(k)
            For i As Integer = 0 To dti.Rows.Count - 1
                Dim PS_ID As Integer = dti.Rows(i)("PS_ID")
                If Not List.Contains(PS_ID) Then
                    List.Add(PS_ID)
                End If
            Next
        Next
        Return List
    End Function
    ''' <summary>
    ''' Distinct Product_IDs across all tables, in first-seen order; same approach as GetPSList.
    ''' </summary>
    Private Function GetProductList(ByVal ParamArray dt As DataTable()) As List(Of Long)
        Dim List As New List(Of Long)
        For k As Integer = 0 To dt.Length - 1
            Dim dti As DataTable = dt(k)
            For i As Integer = 0 To dti.Rows.Count - 1
                Dim Product_ID As Integer = dti.Rows(i)("Product_ID")
                If Not List.Contains(Product_ID) Then
                    List.Add(Product_ID)
                End If
            Next
        Next
        Return List
    End Function
    ''' <summary>
    ''' The PS_IDs found for the site are narrowed to products in programs linked to this site with
    ''' Program.ZenleVo=1. They are ordered by the customer's program number and the product's No
    ''' within the program.
    ''' </summary>
    Private Function GetCF_PSList(ByVal CF_ID As Integer, ByVal ParamArray dt As DataTable()) As List(Of Long)
        ' Collects the site's PS_IDs from every table first. The query then filters and reorders
        ' them.
        Dim List As New List(Of Long)
        For k As Integer = 0 To dt.Length - 1
            Dim dti As DataRow() = dt(k).Select("CF_ID=" & CF_ID)
            For i As Integer = 0 To dti.Length - 1
                Dim PS_ID As Integer = dti(i)("PS_ID")
                If Not List.Contains(PS_ID) Then
                    List.Add(PS_ID)
                End If
            Next
        Next
        ' Pm_PD and Cu_Pm can join a version once per linked program, so the same PS_ID may come
        ' back on several rows.
        List = DataControl.DC.Column_To_ListOfLong(DataControl.DC.GetTable("Select PS_Version.PS_ID From PS_Version " & _
                                                                           " Inner Join Product On PS_Version.Product_ID=Product.Product_ID " & _
                                                                           " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                                                                           " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID & _
                                                                           " Inner Join Program On Cu_Pm.Program_ID=Program.Program_ID " & _
                                                                           " Where PS_Version.PS_ID In " & DataControl.DC.SQL_Get_List_For_In(List) & _
                                                                           " And  Isnull(Program.ZenleVo,0)=1 " & _
                                                                           " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "PS_ID")

        ' Removes the repeats produced by the joins while keeping the order from the ORDER BY.
        List = List.Distinct().ToList()
        Return List
    End Function
    ''' <summary>
    ''' Keeps, in input order, only the versions that have a row in dtPS for this site and currency.
    ''' The report can use it to split a multi-currency site's versions by currency.
    ''' </summary>
    Public Function GET_CF_Currency_PSList(ByVal PS_List As List(Of Long), ByVal dtPS As DataTable, ByVal CF_ID As Long, ByVal Currency As Integer) As List(Of Long)
        Dim out As New List(Of Long)
        For j As Integer = 0 To PS_List.Count - 1
            Dim PS_ID As Long = PS_List(j)
            ' All three key values must match one row; a version priced in another currency for
            ' the same site is left out.
            If DataControl.DC.Find_In_Table_Exist(dtPS, "CF_ID,PS_ID,Currency", New Object() {CF_ID, PS_ID, Currency}) Then
                out.Add(PS_ID)
            End If
        Next
        Return out
    End Function

    ''' <summary>
    ''' The left joins keep products not linked to the site. Their null sort keys place them first
    ''' under SQL Server ordering. There is no ZenleVo filter here.
    ''' </summary>
    Private Function GetCF_ProductList(ByVal CF_ID As Integer, ByVal ParamArray dt As DataTable()) As List(Of Long)
        ' Gathers the site's Product_IDs from the given tables before the query orders them.
        Dim List As New List(Of Long)
        For k As Integer = 0 To dt.Length - 1
            Dim dti As DataRow() = dt(k).Select("CF_ID=" & CF_ID)
            For i As Integer = 0 To dti.Length - 1
                Dim Product_ID As Integer = dti(i)("Product_ID")
                If Not List.Contains(Product_ID) Then
                    List.Add(Product_ID)
                End If
            Next
        Next
        ' The Cu_Pm join condition holds the CF_ID. Because it is a left join, a product linked
        ' only to other sites still returns a row, just with null sort keys.
        List = DataControl.DC.Column_To_ListOfLong(DataControl.DC.GetTable("Select Product.Product_ID " & _
                                                                           " From Product " & _
                                                                           " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                                                                           " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID & _
                                                                           " Where Product.Product_ID In " & DataControl.DC.SQL_Get_List_For_In(List) & _
                                                                           " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "Product_ID")
        ' A product in several programs returns one row per program; Distinct keeps its first
        ' position.
        List = List.Distinct().ToList()
        Return List
    End Function
#End Region
#Region "时间"
    '月末库存反推月报 时间用每月月末
    Private Function Get_SD() As Date
        ' First day of the month held in the Ye and Mo fields; these must be set before the call.
        Return New Date(Ye, Mo, 1)
    End Function
    Private Function Get_SD(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Return New Date(Ye, Mo, 1)
    End Function
    ''' <summary>
    ''' Returns the first day of the following month, an exclusive end for the month's range. With
    ''' Mo = 12, DateAdd rolls the result over to January of the next year.
    ''' </summary>
    Private Function Get_ED() As Date
        Dim out As Date = New Date(Ye, Mo, 1)
        out = DateAdd(DateInterval.Month, 1, out)
        Return out
    End Function
    ''' <summary>
    ''' Same as the parameterless Get_ED, but the arguments hide the Ye and Mo fields, so the fields
    ''' are neither read nor changed.
    ''' </summary>
    Private Function Get_ED(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Dim out As Date = New Date(Ye, Mo, 1)
        out = DateAdd(DateInterval.Month, 1, out)
        Return out
    End Function

#End Region
#Region "超库存"
    ''' <summary>
    ''' Builds one row per site and version showing stock against the level the site requires, with
    ''' the excess quantity, its value and a 1% charge. It stores Y and M in Ye and Mo first, so
    ''' every later call that reads those fields sees this month.
    ''' </summary>
    Public Function Real_Time_Stat_Inv_Too_Much(ByVal Y As Integer, ByVal M As Integer) As DataTable
        Ye = Y
        Mo = M
        Dim dtInv As DataTable = DataControl.DC.GetTable(SQL_Inv(), True)
        Dim dtIO As DataTable = DataControl.DC.GetTable(SQL_In_Out(), True)
        Dim dtOnWay As DataTable = DataControl.DC.GetTable(SQL_OnWay_V3(Ye, Mo), True)
        Dim dtPrice As DataTable = DataControl.DC.GetTable(SQL_Get_Price(), True)
        Dim dtOldPrice As DataTable = DataControl.DC.GetTable(SQL_Get_OldPrice(), True)

        ' Top 0 returns no rows, only columns. This gives an empty table whose column names and
        ' types come from the literals: whole numbers for the 0 columns and decimals for 0.0 and
        ' 0.01.
        Dim dt_Res As DataTable = DataControl.DC.GetTable("Select Top 0 0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本, 0 As 本月结余, 0 As 本月出库, 0 As 日装车量, 0 As 天数, 0 As 公司要求库存, 0 As 库存超出数量,0.0 As 含税单价, 0.0 As 库存超出金额, 0.01 As 超出率, 0.0 As 库存超出罚款额 ", True)

        ' The site and version lists come from inventory, in-transit and movement tables together,
        ' so a version with only movements in the month still gets a row.
        Dim CF_List As List(Of Long) = GetCFList(dtInv, dtOnWay, dtIO)
        Dim PS_List As List(Of Long) = GetPSList(dtInv, dtOnWay, dtIO)
        '对PS_Version表，仓库已经出库的不应该再显示了
        Dim P As DataTable = DataControl.DC.GetTable("Select Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version " & _
                                                     " From PS_Version " & _
                                                     " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & _
                                                     " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                                                     " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " & _
                                                     " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " & _
                                                     " Where PS_Version.PS_ID In " & DataControl.DC.SQL_Get_List_For_In(PS_List) & " And Cu_Pm.CF_ID In " & DataControl.DC.SQL_Get_List_For_In(CF_List), True)

        ' Sites are processed in the order GetCFList returns them, and each site's versions in its
        ' program order.
        For Each Cf_ID As Long In CF_List
            Dim PS_ID_List As List(Of Long) = GetCF_PSList(Cf_ID, dtInv, dtOnWay, dtIO)
            Dim CF As New ERP.t_Customer_Facility(Cf_ID)
            For Each PS_ID As Long In PS_ID_List
                Dim R As DataRow = dt_Res.NewRow
                ' P is searched by PS_ID alone, so when a version belongs to several programs or
                ' sites, the first matching row supplies the program and product details.
                Dim dr As DataRow = DataControl.DC.Find_In_Table_First_Row(P, "PS_ID", PS_ID)
                If dr IsNot Nothing Then
                    R("CF_ID") = Cf_ID
                    R("客户") = CF.f_CF_Chinese_Name
                    R("项目") = dr("Program_Name")
                    R("No") = dr("NO")
                    R("Product_ID") = dr("Product_ID")
                    R("PS_ID") = PS_ID
                    R("名称") = dr("Product_Chinese_Name")
                    R("编码") = dr("Abb")
                    R("客户图号") = dr("Product_PartNo")
                    R("版本") = dr("PS_Version")
                    ' The allowed stock days come from the site, with null read as 0.
                    R("天数") = DataControl.DC.Isnull(CF.f_OutInvDays, 0)

                Else
                    ' Fallback when P has no row: details are loaded through the version object,
                    ' No stays empty and 天数 is 0, so the required stock becomes 0.
                    Dim PS As New ERP.t_Ps_Version(PS_ID)
                    R("CF_ID") = Cf_ID
                    R("客户") = CF.f_CF_Chinese_Name
                    R("项目") = PS.Product.Program.f_Program_Name
                    R("Product_ID") = PS.f_Product_ID
                    R("PS_ID") = PS_ID
                    R("名称") = PS.Product.f_Product_Chinese_Name
                    R("编码") = PS.Product.f_Abb
                    R("客户图号") = PS.Product.f_Product_PartNo
                    R("版本") = PS.f_PS_Version
                    R("天数") = 0
                End If

                ' Product_ID is read back from the row so that both branches feed the same price
                ' lookup.
                Dim Product_ID As Integer = R("Product_ID")


                '0改成1不用单价，但是改的不多，怕影响其他地方所以显示一期吧（不然还要加字段来区分价格）
                Dim Cf_Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, Cf_ID, PS_ID, Product_ID)
                ' A zero price leaves 含税单价 empty rather than showing 0; the excess amounts below
                ' still use the zero price.
                If Cf_Price <> 0 Then
                    R("含税单价") = Cf_Price
                End If
                '不要了，统一1%
                R("超出率") = 0.01
                '--------------本月出库：SetOut+BackOut
                Dim SetOut As Decimal = DataControl.DC.Find_In_Table_Qty(dtIO, "CF_ID,PS_ID", New Object() {Cf_ID, PS_ID}, "SetOut")
                Dim BackOut As Decimal = DataControl.DC.Find_In_Table_Qty(dtIO, "CF_ID,PS_ID", New Object() {Cf_ID, PS_ID}, "BackOut")
                ' Outgoing quantity for the month counts both normal shipments and BackOut.
                Dim Outed As Decimal = SetOut + BackOut
                R("本月出库") = Outed

                '------------------在途
                Dim OnWay As Decimal = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOnWay, "CF_ID,PS_ID", New Object() {Cf_ID, PS_ID}, "Qty"), 0)
                '------------------库存
                Dim Inved As Decimal = DataControl.DC.Find_In_Table_Qty(dtInv, "CF_ID,PS_ID", New Object() {Cf_ID, PS_ID}, "GoodQty")
                Dim NGQty As Decimal = DataControl.DC.Find_In_Table_Qty(dtInv, "CF_ID,PS_ID", New Object() {Cf_ID, PS_ID}, "NGQty")
                ' The balance counts good stock, NG stock and goods on the way together.
                Dim Smooth_Value As Decimal = Inved + NGQty + OnWay

                R("本月结余") = Smooth_Value

                '取天数的时候，月结余（库存+在途）可能和日装车清单被千万不能出的品箱数不符
                Dim D As Integer = Convert.ToInt32(Outed / 26)

                ' The daily quantity D is the month's outgoing quantity over 26 days.
                ' Convert.ToInt32 rounds half to even, so 39 gives 1.5 → 2 and 65 gives 2.5 → 2.
                Dim Days As Integer = R("天数")
                R("日装车量") = D
                R("公司要求库存") = Days * D
                ' Example: outgoing 520 gives D = 20; with 5 days the required stock is 100. A
                ' balance of 130 gives an excess of 30, an amount of 30 × price and a charge of 30
                ' × price × 0.01.
                If Smooth_Value > Days * D Then
                    ' The Decimal difference is rounded to a whole number when it is stored in an
                    ' Integer.
                    Dim Sell_Out_Qty As Integer = Smooth_Value - (Days * D)
                    R("库存超出数量") = Sell_Out_Qty
                    ' The excess columns are filled only when stock is above the requirement;
                    ' otherwise they stay empty.
                    R("库存超出金额") = Sell_Out_Qty * Cf_Price
                    R("库存超出罚款额") = Sell_Out_Qty * Cf_Price * R("超出率")

                End If

                ' A row is added for every version even when nothing is over the limit.
                dt_Res.Rows.Add(R)
            Next

        Next
        ' Runs on the finished table, over the four quantity columns only.
        DataControl.DC.CleanZero(dt_Res, "本月结余,本月出库,日装车量,公司要求库存")

        Return dt_Res
    End Function
#End Region
#Region "用于获取月初月末库存和本月出库的主体框架"
    ''' <summary>
    ''' Returns SR_Company's main per-site query unchanged.
    ''' </summary>
    Friend Function SQL_Get_Main_CF() As String
        Return SR_Company.SQL_Get_Main_CF
    End Function
    ''' <summary>
    ''' Returns SR_Company's main query unchanged.
    ''' </summary>
    Public Function SQL_Get_Main()
        Return SR_Company.SQL_Get_Main
    End Function
    ''' <summary>
    ''' Builds the product detail query for the given versions and sites. The currency comes from
    ''' Cu_PR for the site and product, or the site's default currency when none exists. A product
    ''' with several Cu_PR currencies returns one row per currency, and there is no ZenleVo filter.
    ''' </summary>
    Public Function SQL_Get_Main_Product_Info(ByVal CFList As List(Of Long), ByVal All_PSList As List(Of Long)) As String
        Return "Select Cu_Pm.CF_ID, Isnull(M.Currency, CF.CF_Currency) As Currency, Pm_PD.No, Product.Product_ID, PS_Version.PS_ID,Product.Item_ID, Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version " & _
                                                     " From PS_Version " & _
                                                     " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & _
                                                     " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                                                     " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " & _
                                                      " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " & _
                                                      " Inner Join Customer_Facility As CF on CF.CF_ID=Cu_Pm.CF_ID " & _
                                                       " Left Join (Select Distinct CF_ID, Product_ID, Currency From Cu_PR) As M On Cu_PM.CF_ID= M.CF_ID And Product.Product_ID=M.Product_ID " & _
                                                     " Where PS_Version.PS_ID In " & DataControl.DC.SQL_Get_List_For_In(All_PSList) & " And Cu_Pm.CF_ID In " & DataControl.DC.SQL_Get_List_For_In(CFList)
    End Function


#End Region
    ''' <summary>
    ''' Lists the site-to-warehouse links whose warehouse belongs to the current company or to its
    ''' share company.
    ''' </summary>
    Private Function SQL_Get_AW_CF() As String
        Return "Select * From CF_AW Inner Join AWarehouse On CF_AW.Aw_ID=AWarehouse.AW_ID " & _
                           " Where Awarehouse.Company_ID=" & iBu.Company.ID & " Or Awarehouse.Company_ID=" & iBu.Company.Share_Company
    End Function
    ''' <summary>
    ''' Lists distinct (CF_ID, Program_ID, PS_ID) triples for programs flagged ZenleVo = 1. Here
    ''' products are joined through Product.Program_ID rather than through Pm_PD as in the other
    ''' queries.
    ''' </summary>
    Private Function ZenleVo_CPP() As String
        Return "Select Distinct Cu_PM.CF_ID, Program.Program_ID, PS_Version.PS_ID From Program " & _
                                         " Inner Join Product On Program.Program_ID=Product.Program_ID " & _
                                         " Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID " & _
                                         " Inner Join Cu_PM on Cu_PM.Program_ID=Program.Program_ID " & _
                                         " Where Isnull(Program.ZenleVo,0)=1 "
    End Function
End Class
