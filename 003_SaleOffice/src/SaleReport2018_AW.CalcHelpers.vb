' Computes money totals per customer facility, builds the excess-inventory report, and supplies
' the SQL column lists that shape the report tables. Price lookups fall back from the current
' price table to the old one, and from part version to product. The value helpers filter rows by
' CF_ID and add up quantity times price. The list helpers collect distinct CF, PS and product IDs
' from loaded tables, then reorder them with database queries. Real_Time_Stat_Inv_Too_Much first
' stores the period in Ye and Mo, then loads its source tables and builds one row per facility and
' part version.
Imports DataControl
Imports ERP

Partial Public Class SaleReport2018_AW

#Region "计算函数"
    ''' <summary>
    ''' Looks up the 不含税价 column in four steps, stopping at the first result that is not near zero:
    ''' current table by CF_ID and PS_ID, old table by CF_ID and PS_ID, current table by CF_ID and
    ''' Product_ID, then old table by CF_ID and Product_ID. A missing row or a null counts as 0. For
    ''' example, if the PS-level prices are absent but the current table holds 12.5 for the product,
    ''' the result is 12.5.
    ''' </summary>
    Private Function Get_PS_PriceNoTax(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal Product_ID As Integer) As Decimal
        Dim Price As Decimal
        Price = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", {CF_ID, PS_ID}, "不含税价"), 0)
        ' Any absolute value under 0.001 is treated as no price, so a stored 0.0004 also moves on
        ' to the next fallback, just as a missing row does.
        If Math.Abs(Price) < 0.001 Then
            Price = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", {CF_ID, PS_ID}, "不含税价"), 0)
            If Math.Abs(Price) < 0.001 Then
                Price = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", {CF_ID, Product_ID}, "不含税价"), 0)
                If Math.Abs(Price) < 0.001 Then
                    Price = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", {CF_ID, Product_ID}, "不含税价"), 0)
                End If
            End If
        End If
        Return Price
    End Function


    ''' <summary>
    ''' Adds up GoodQty times price over the facility's stock rows, then Qty times price over its
    ''' in-transit rows, taking each price from Get_PS_Price.
    ''' </summary>
    Private Function Cal_Inv_Value_90P_CF(ByVal CF_ID As Integer, ByVal dtInv As DataTable, ByVal dtOnWay As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim Rows() As DataRow
        Rows = dtInv.Select("CF_ID=" & CF_ID)
        Dim Value As Decimal = 0
        For i As Integer = 0 To Rows.Length - 1
            Dim PS_ID As Long = Rows(i)("PS_ID")
            Dim Product_ID As Integer = Rows(i)("Product_ID")
            Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim MyValue As Decimal = Rows(i)("GoodQty") * Price * 1
            Value = Value + MyValue
        Next

        Rows = dtOnWay.Select("CF_ID=" & CF_ID)
        For i As Integer = 0 To Rows.Length - 1
            Dim PS_ID As Long = Rows(i)("PS_ID")
            Dim Product_ID As Integer = Rows(i)("Product_ID")
            Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim MyValue As Decimal = Rows(i)("Qty") * Price * 1
            Value = Value + MyValue
        Next

        ' The Decimal total goes through Format and the resulting string converts back to Decimal
        ' on return. This rounds it to at most two decimals, so 1234.567 comes back as 1234.57.
        Return Format(Value, "###,###,###,###,###,##0.##")
    End Function

    ''' <summary>
    ''' Adds up Qty times price over the rows of dtNotInvoice whose CF_ID matches. A facility with
    ''' no rows gives 0.
    ''' </summary>
    Private Function Cal_Invoiced_Value_Not_Pay(ByVal CF_ID As Integer, ByVal dtNotInvoice As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim Rows() As DataRow
        Rows = dtNotInvoice.Select("CF_ID=" & CF_ID)
        Dim Value As Decimal = 0
        For i As Integer = 0 To Rows.Length - 1
            Dim PS_ID As Long = Rows(i)("PS_ID")
            Dim Product_ID As Integer = Rows(i)("Product_ID")
            Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim MyValue As Decimal = Rows(i)("Qty") * Price
            Value = Value + MyValue
        Next
        Return Format(Value, "###,###,###,###,###,##0.##")
    End Function

    ''' <summary>
    ''' For each I/O row of the facility, adds SetIn at Get_PS_Price and BackOut at
    ''' Get_PS_Price_Back. A null BackOut counts as 0 and adds nothing.
    ''' </summary>
    Private Function Cal_SetIn_Value(ByVal CF_ID As Integer, ByVal dtIO As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim Rows() As DataRow
        Rows = dtIO.Select("CF_ID=" & CF_ID)
        Dim Value As Decimal = 0
        For i As Integer = 0 To Rows.Length - 1
            Dim PS_ID As Long = Rows(i)("PS_ID")
            Dim Product_ID As Integer = Rows(i)("Product_ID")
            Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim MyValue As Decimal = Rows(i)("SetIn") * Price
            Dim PriceBack As Decimal = Get_PS_Price_Back(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            ' BackOut is wrapped in Isnull, but SetIn above is used as it is, so only BackOut may
            ' be null here.
            Dim MyValueBack As Decimal = DC.Isnull(Rows(i)("BackOut"), 0) * PriceBack
            Value = Value + MyValue
            Value = Value + MyValueBack
        Next
        Return Format(Value, "###,###,###,###,###,##0.##")
    End Function

    ''' <summary>
    ''' Follows the same pattern as Cal_SetIn_Value, but adds SetOut in place of SetIn, together
    ''' with BackOut at its separate back price.
    ''' </summary>
    Private Function Cal_SetOut_BackOut_Value(ByVal CF_ID As Integer, ByVal dtIO As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim Rows() As DataRow
        Rows = dtIO.Select("CF_ID=" & CF_ID)
        Dim Value As Decimal = 0
        For i As Integer = 0 To Rows.Length - 1
            Dim PS_ID As Long = Rows(i)("PS_ID")
            Dim Product_ID As Integer = Rows(i)("Product_ID")
            Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim MyValue As Decimal = Rows(i)("SetOut") * Price
            Dim PriceBack As Decimal = Get_PS_Price_Back(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Dim MyValueBack As Decimal = DC.Isnull(Rows(i)("BackOut"), 0) * PriceBack
            Value = Value + MyValue
            Value = Value + MyValueBack
        Next
        Return Format(Value, "###,###,###,###,###,##0.##")
    End Function

    ''' <summary>
    ''' Resets MultiCurrencyCFList and CurrencyList on every call, so callers must run this before
    ''' reading them. It returns one (CF_ID, currency) pair for each currency a facility uses, in
    ''' the order GetCFList gives.
    ''' </summary>
    Private Function GetCFCurrencyList(ByVal ParamArray dt() As DataTable) As List(Of Tuple(Of Long, Integer))
        MultiCurrencyCFList = New List(Of Long)
        CurrencyList = New List(Of t_Currency)
        Dim ListCF_ID_Currency As New List(Of Tuple(Of Long, Integer))
        Dim CF_IDList As List(Of Long) = GetCFList(dt)
        SQL_Get_List_For_In(CF_IDList)
        ' Groups Cu_PR by CF_ID and currency. This gives the distinct currencies recorded for each
        ' facility.
        Dim dtPRCurrency As DataTable = GetTable("Select CF_ID, Currency From Cu_PR Group By CF_ID, Currency", True)
        For i As Integer = 0 To CF_IDList.Count - 1
            Dim CF_ID As Long = CF_IDList(i)
            Dim Rows() As DataRow = dtPRCurrency.Select("CF_ID=" & CF_ID)
            ' When the facility has no Cu_PR rows, the single pair uses the currency stored on the
            ' facility itself.
            If Rows.Length = 0 Then
                'Only one currency in the contract
                Dim t As New t_Customer_Facility(CF_ID)
                ListCF_ID_Currency.Add(New Tuple(Of Long, Integer)(CF_ID, t.f_CF_Currency))
                t_Currency.Currency_List_Add_New(CurrencyList, t.f_CF_Currency)
            Else
                For j As Integer = 0 To Rows.Length - 1
                    Dim Currency As Integer = Rows(j)("Currency")
                    ListCF_ID_Currency.Add(New Tuple(Of Long, Integer)(CF_ID, Currency))
                    t_Currency.Currency_List_Add_New(CurrencyList, Currency)
                Next
                ' A facility with two or more distinct currencies in Cu_PR is recorded once in
                ' MultiCurrencyCFList.
                If Rows.Length > 1 Then    'Multi currency cf
                    If Not MultiCurrencyCFList.Contains(CF_ID) Then MultiCurrencyCFList.Add(CF_ID)
                End If
            End If
        Next
        ' ShowCurrency becomes the first collected currency, or the basic currency when no
        ' facility yielded any.
        If CurrencyList.Count = 0 Then
            ShowCurrency = t_Currency.Get_Basic_Currency()
        Else
            ShowCurrency = CurrencyList(0)
        End If

        Return ListCF_ID_Currency
    End Function

    ''' <summary>
    ''' Collects the distinct CF_IDs found in every given table, then queries Customer_Facility
    ''' again so the list comes back ordered by Customer_ID and then CF_ID.
    ''' </summary>
    Private Function GetCFList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim CF_IDList As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim dt1 As DataTable = dt(i)
            For j As Integer = 0 To dt1.Rows.Count - 1
                Dim CF_ID As Integer = dt1.Rows(j)("CF_ID")
                If CF_IDList.Contains(CF_ID) = False Then
                    CF_IDList.Add(CF_ID)
                End If
            Next
        Next
        ' The query replaces the collected list. IDs with no Customer_Facility row therefore drop
        ' out, and the order comes from the database rather than from the order the rows were
        ' scanned.
        CF_IDList = Column_To_ListOfLong(GetTable("Select CF_ID From Customer_Facility Where CF_ID In " & SQL_Get_List_For_In(CF_IDList) & " Order By Customer_ID, CF_ID ", True), "CF_ID")
        Return CF_IDList
    End Function

    ''' <summary>
    ''' Returns the distinct PS_IDs from all the given tables, in the order they first appear. No
    ''' database ordering is applied here.
    ''' </summary>
    Private Function GetPSList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim PS_IDList As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim dt1 As DataTable = dt(i)
            For j As Integer = 0 To dt1.Rows.Count - 1
                Dim PS_ID As Integer = dt1.Rows(j)("PS_ID")
                If PS_IDList.Contains(PS_ID) = False Then
                    PS_IDList.Add(PS_ID)
                End If
            Next
        Next
        Return PS_IDList
    End Function

    ''' <summary>
    ''' Returns the distinct Product_IDs from all the given tables, in the order they first appear.
    ''' </summary>
    Private Function GetProductList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim Product_IDList As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim dt1 As DataTable = dt(i)
            For j As Integer = 0 To dt1.Rows.Count - 1
                Dim Product_ID As Integer = dt1.Rows(j)("Product_ID")
                If Product_IDList.Contains(Product_ID) = False Then
                    Product_IDList.Add(Product_ID)
                End If
            Next
        Next
        Return Product_IDList
    End Function

    ''' <summary>
    ''' Gathers the PS_IDs that occur for one facility in any of the given tables, then reorders
    ''' them with a query.
    ''' </summary>
    Private Function GetCF_PSList(ByVal CF_ID As Integer, ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim PSList As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim Rows() As DataRow = dt(i).Select("CF_ID=" & CF_ID)
            For j As Integer = 0 To Rows.Length - 1
                Dim PS_ID As Integer = Rows(j)("PS_ID")
                If PSList.Contains(PS_ID) = False Then
                    PSList.Add(PS_ID)
                End If
            Next
        Next
        ' The left joins keep part versions with no program or customer-program link. The order
        ' follows CF_PM_NO, then Program_ID, then the product's No within the program.
        PSList = Column_To_ListOfLong(GetTable("Select PS_Version.PS_ID " _
                                       & "From PS_Version " _
                                       & " Inner Join Product On PS_Version.Product_ID=Product.Product_ID " _
                                       & " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " _
                                       & " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID _
                                       & " Where PS_Version.PS_ID In " & SQL_Get_List_For_In(PSList) _
                                       & " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "PS_ID")
        ' A product linked to several programs yields its PS_ID more than once from the joins, so
        ' the duplicates are removed here.
        PSList = PSList.Distinct().ToList()
        Return PSList
    End Function

    ''' <summary>
    ''' Keeps the entries of PS_List that have a dtPS row matching the facility, that PS_ID and the
    ''' given currency. The input order is preserved.
    ''' </summary>
    Public Function GET_CF_Currency_PSList(ByVal PS_List As List(Of Long), ByVal dtPS As DataTable, ByVal CF_ID As Long, ByVal Currency As Integer) As List(Of Long)
        Dim PS_List_Currency As New List(Of Long)
        For i As Integer = 0 To PS_List.Count - 1
            Dim v As Long = PS_List(i)
            If DC.Find_In_Table_Exist(dtPS, "CF_ID,PS_ID,Currency", {CF_ID, v, Currency}) Then
                PS_List_Currency.Add(v)
            End If
        Next
        Return PS_List_Currency
    End Function

    ''' <summary>
    ''' Works like GetCF_PSList but at product level. It collects the facility's Product_IDs and
    ''' orders them by customer program number, program and No.
    ''' </summary>
    Private Function GetCF_ProductList(ByVal CF_ID As Integer, ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim Product_IDList As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim Rows() As DataRow = dt(i).Select("CF_ID=" & CF_ID)
            For j As Integer = 0 To Rows.Length - 1
                Dim Product_ID As Integer = Rows(j)("Product_ID")
                If Product_IDList.Contains(Product_ID) = False Then
                    Product_IDList.Add(Product_ID)
                End If
            Next
        Next
        Product_IDList = Column_To_ListOfLong(GetTable("Select Product.Product_ID " _
                                                       & " From Product " _
                                                       & " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " _
                                                       & " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID _
                                                       & " Where Product.Product_ID In " & SQL_Get_List_For_In(Product_IDList) _
                                                       & " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "Product_ID")
        ' Removes repeats caused by a product appearing in more than one Pm_PD row.
        Product_IDList = Product_IDList.Distinct().ToList()
        Return Product_IDList
    End Function

    ''' <summary>
    ''' Returns the first day of the month held in the Ye and Mo fields, so those fields must
    ''' already be set.
    ''' </summary>
    Private Function Get_SD() As Date
        Return New Date(Ye, Mo, 1)
    End Function

    Private Function Get_SD(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Return New Date(Ye, Mo, 1)
    End Function


    ''' <summary>
    ''' Returns the first day of the following month, so the period ends before this date. When Mo
    ''' is 12, DateAdd rolls over into month 1 of the next year.
    ''' </summary>
    Private Function Get_ED() As Date
        Dim d As Date = New Date(Ye, Mo, 1)
        d = DateAdd(DateInterval.Month, 1, d)
        Return d
    End Function

    ''' <summary>
    ''' Does the same as the parameterless Get_ED, but for an explicit year and month instead of the
    ''' Ye and Mo fields.
    ''' </summary>
    Private Function Get_ED(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Dim d As Date = New Date(Ye, Mo, 1)
        d = DateAdd(DateInterval.Month, 1, d)
        Return d
    End Function
#End Region

    ''' <summary>
    ''' Builds one row per facility and part version with the month's balance, outflow, required
    ''' stock and any excess. The excess value and penalty are derived from the unit price and the
    ''' 超出率 column.
    ''' </summary>
    Public Function Real_Time_Stat_Inv_Too_Much(ByVal Y As Integer, ByVal M As Integer) As DataTable
        ' The period goes into the Ye and Mo fields before any table is loaded, so the
        ' parameterless Get_SD and Get_ED see the requested month.
        Ye = Y
        Mo = M
        '得到产品列表
        Dim dtInv As DataTable = GetTable(SQL_Inv(), True)
        Dim dtIO As DataTable = GetTable(SQL_In_Out(), True)
        Dim dtOnWay As DataTable = GetTable(SQL_OnWay_V2(Ye, Mo), True)
        Dim dtPrice As DataTable = GetTable(SQL_Get_Price(), True)
        Dim dtOldPrice As DataTable = GetTable(SQL_Get_OldPrice(), True)

        ' Select Top 0 returns no rows but gives an empty table with these columns. The literal
        ' types decide each column's type: 0 gives an integer, 0.0 and 0.01 give decimals, and ''
        ' gives text.
        Dim dtMain As DataTable = GetTable("Select Top 0 0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本, " _
                                           & "0 As 本月结余, 0 As 本月出库, 0 As 日装车量, 0 As 天数, 0 As 公司要求库存, 0 As 库存超出数量,0.0 As 含税单价, 0.0 As 库存超出金额, 0.01 As 超出率, 0.0 As 库存超出罚款额 ", True)

        Dim CFList As List(Of Long) = GetCFList(dtInv, dtOnWay, dtIO)
        Dim PSList As List(Of Long) = GetPSList(dtInv, dtOnWay, dtIO)
        ' The inner joins keep only part versions linked to a program of one of the listed
        ' facilities. Parts without that link fall to the else branch below.
        Dim dtPS As DataTable = GetTable("Select Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version " _
                                                       & " From PS_Version " _
                                                       & " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " _
                                                       & " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " _
                                                       & " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " _
                                                       & " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " _
                                                       & " Where PS_Version.PS_ID In " & SQL_Get_List_For_In(PSList) _
                                                       & " And Cu_Pm.CF_ID In " & SQL_Get_List_For_In(CFList), True)
        For Each CF_ID As Long In CFList
            Dim CF_PSList As List(Of Long) = GetCF_PSList(CF_ID, dtInv, dtOnWay, dtIO)
            Dim cf As New t_Customer_Facility(CF_ID)
            For Each PS_ID As Long In CF_PSList
                Dim Row As DataRow = dtMain.NewRow
                ' The match is on PS_ID only, so the first dtPS row for that part version is used
                ' whichever facility it came from.
                Dim drPS As DataRow = Find_In_Table_First_Row(dtPS, "PS_ID", PS_ID)
                If drPS IsNot Nothing Then
                    Row("CF_ID") = CF_ID
                    Row("客户") = cf.f_CF_Chinese_Name
                    Row("项目") = drPS("Program_Name")
                    Row("No") = drPS("NO")
                    Row("Product_ID") = drPS("Product_ID")
                    Row("PS_ID") = PS_ID
                    Row("名称") = drPS("Product_Chinese_Name")
                    Row("编码") = drPS("Abb")
                    Row("客户图号") = drPS("Product_PartNo")
                    Row("版本") = drPS("PS_Version")
                    Row("天数") = Isnull(cf.f_OutInvDays, 0)
                Else
                    ' This fallback loads the part version's details through t_Ps_Version. It
                    ' leaves No unset and sets 天数 to 0.
                    Dim ps As New t_Ps_Version(PS_ID)
                    Row("CF_ID") = CF_ID
                    Row("客户") = cf.f_CF_Chinese_Name
                    Row("项目") = ps.Product.Program.f_Program_Name
                    Row("Product_ID") = ps.f_Product_ID
                    Row("PS_ID") = PS_ID
                    Row("名称") = ps.Product.f_Product_Chinese_Name
                    Row("编码") = ps.Product.f_Abb
                    Row("客户图号") = ps.Product.f_Product_PartNo
                    Row("版本") = ps.f_PS_Version
                    Row("天数") = 0
                End If
                '天数看长期指标

                Dim V_Product_ID As Integer = Row("Product_ID")
                Dim UnitPrice As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, V_Product_ID)
                ' When the price is zero the column stays unset rather than holding 0.
                If UnitPrice <> 0 Then Row("含税单价") = UnitPrice

                Row("超出率") = 0.01

                Dim s1, s2, s3 As Decimal
                ' The month's outflow (本月出库) is SetOut plus BackOut for the facility and part
                ' version.
                s1 = Find_In_Table_Qty(dtIO, "CF_ID,PS_ID", {CF_ID, PS_ID}, "SetOut")
                s2 = Find_In_Table_Qty(dtIO, "CF_ID,PS_ID", {CF_ID, PS_ID}, "BackOut")
                s3 = s1 + s2
                Row("本月出库") = s3

                Dim OnWay As Decimal = Isnull(Find_In_Table(dtOnWay, "CF_ID,PS_ID", {CF_ID, PS_ID}, "Qty"), 0)
                Dim qGood As Decimal = Find_In_Table_Qty(dtInv, "CF_ID,PS_ID", {CF_ID, PS_ID}, "GoodQty")
                Dim qNG As Decimal = Find_In_Table_Qty(dtInv, "CF_ID,PS_ID", {CF_ID, PS_ID}, "NGQty")
                ' The balance adds good and NG stock to the in-transit quantity. A missing
                ' in-transit row counts as 0.
                Dim Bal As Decimal = qGood + qNG + OnWay
                Row("本月结余") = Bal

                ' The outflow is divided by 26 and the result stored as an Integer, which rounds
                ' it. An outflow of 520 gives 20.
                Dim RZC As Integer = s3 / 26  '日装车量
                Dim DayNo As Integer = Row("天数")  '天数
                Row("日装车量") = RZC
                Row("公司要求库存") = RZC * DayNo
                ' The required stock is the daily figure times 天数. With 20 per day, 7 days, a
                ' balance of 200 and a unit price of 10, the excess is 60, its value 600 and the
                ' penalty 6 at a rate of 0.01. With 天数 of 0, any positive balance counts as
                ' excess. When the balance is not above the requirement, the three excess columns
                ' stay unset.
                If Bal > RZC * DayNo Then
                    Dim OverQty As Integer = Bal - RZC * DayNo  '超出数量
                    Row("库存超出数量") = OverQty
                    Row("库存超出金额") = OverQty * UnitPrice
                    Row("库存超出罚款额") = OverQty * UnitPrice * Row("超出率")
                End If

                dtMain.Rows.Add(Row)
            Next
        Next
        ' CleanZero receives the finished table together with the four quantity column names.
        CleanZero(dtMain, "本月结余,本月出库,日装车量,公司要求库存")
        Return dtMain
    End Function


#Region "SQL公有"

    ''' <summary>
    ''' Joins the column fragments with commas after Select Top 0 to produce an empty facility-level
    ''' schema. The fragment order sets the column order. This version uses the customer invoice
    ''' fragment, which has no unit price columns.
    ''' </summary>
    Public Shared Function SQL_Get_Main_CF() As String
        Return " Select Top 0 " _
            & Shared_SQL_Main_Part_Customer() & "," _
            & Shared_SQL_Main_Part_IO() & "," _
            & Shared_SQL_Main_Customer_Invoice() & "," _
            & Shared_SQL_Main_Part_Pay() & "," _
            & Shared_SQL_Main_Part_Accu()
    End Function

    ''' <summary>
    ''' Builds the part-level schema. It uses the product columns and the invoice fragment, which
    ''' carries 含税单价 and 不含税单价.
    ''' </summary>
    Public Shared Function SQL_Get_Main() As String
        Return " Select Top 0 " _
            & Shared_SQL_Main_Part_Customer_Product() & "," _
            & Shared_SQL_Main_Part_IO() & "," _
            & Shared_SQL_Main_Part_Invoice() & "," _
            & Shared_SQL_Main_Part_Pay() & "," _
            & Shared_SQL_Main_Part_Accu()

    End Function

    ''' <summary>
    ''' Each fragment neither begins nor ends with a comma, so the callers add the separators
    ''' between fragments.
    ''' </summary>
    Public Shared Function Shared_SQL_Main_Part_Customer() As String
        Return "0 As Customer_ID, '' As 客户集团, 0 As CF_ID, '' As 客户 "
    End Function

    Public Shared Function Shared_SQL_Main_Part_Customer_Product() As String
        Return "0 As Customer_ID, '' As 客户集团, 0 As CF_ID, '' As 客户,0 AS Currency,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID,0 AS Item_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本 "
    End Function


    Public Shared Function Shared_SQL_Main_Part_IO() As String
        Return "" _
            & " 0 As 上月结余,0.0 AS [上月结余金额]," _
            & " 0 As 公司出库, 0 AS 配套入库, 0 As 客户退件给公司, 0 As 外库退件给公司, 0 As 本月入库小计, 0.0 As 本月入库金额," _
            & "0 As 其它入库," _
            & "  0 As 配套出库, 0 As 备品出库, 0 As 提取客户退件,0 As 客户提取小计, 0.0 As 客户提取金额, 0 As 零售出库, 0 As 组装分拆, 0 As 其它出库, " _
            & " 0 As 结余客户退件, 0 As 本月结余, 0 As 合格结余, 0 As 不合格结余, 0 As 在途, 0.0 As 库存金额 "
    End Function


    Public Shared Function Shared_SQL_Main_Part_Invoice() As String
        Return " 0 As 结算上月结余,0.0 As 结算上月结余金额, 0 As 结算本月入库,0 As 销售调整数量,0.0 As 销售调整金额, 0 As 结算数量, 0.0 As 含税单价,0.0 As 不含税单价," _
            & " 0.0 As 结算金额,0.0 As 结算价差金额, 0.0 As 其它发票金额, 0.0 结算金额小计, 0 As 结算本月结余, 0.0 As 结余金额 "
    End Function

    ''' <summary>
    ''' Holds the same columns as Shared_SQL_Main_Part_Invoice except 含税单价 and 不含税单价.
    ''' </summary>
    Public Shared Function Shared_SQL_Main_Customer_Invoice() As String
        Return " 0 As 结算上月结余,0.0 As 结算上月结余金额, 0 As 结算本月入库,0 As 销售调整数量,0.0 As 销售调整金额, 0 As 结算数量, " _
        & " 0.0 As 结算金额,0.0 As 结算价差金额, " _
        & " 0.0 As 其它发票金额, 0.0 结算金额小计, 0 As 结算本月结余, 0.0 As 结余金额 "
    End Function

    Public Shared Function Shared_SQL_Main_Part_Pay() As String
        Return "0.0 As 应收款上月结余, " _
            & "0.0 As 本月票额, 0.0 As 转账, 0.0 as 承兑, " _
            & "0.0 As 回款小计, 0.0 As 三包罚款, " _
            & "0.0 As 应收款本月结余 "
    End Function

    Public Shared Function Shared_SQL_Main_Part_Accu() As String
        Return "0.0 As 累计入库, 0.0 AS 累计入库金额, 0.0 As 累计出库, 0.0 As 累计出库金额,  " _
        & " 0.0 As 累计结算数量, 0.0 As 累计结算金额, 0.0 As 累计回款, 0.0 As 累计三包 "
    End Function

    ''' <summary>
    ''' Holds the same columns as Shared_SQL_Main_Part_Accu but without 累计回款 and 累计三包.
    ''' </summary>
    Public Shared Function Shared_SQL_Main_Part_Accu_NoPay() As String
        Return "0.0 As 累计入库, 0.0 AS 累计入库金额, 0.0 As 累计出库, 0.0 As 累计出库金额,  " _
        & " 0.0 As 累计结算数量, 0.0 As 累计结算金额 "
    End Function


    ''' <summary>
    ''' Builds product detail rows for the given facilities and part versions. Currency comes from
    ''' Cu_PR for that facility and product, falling back to the facility's CF_Currency. A product
    ''' with several Cu_PR currencies yields one row per currency.
    ''' </summary>
    Public Function SQL_Get_Main_Product_Info(ByVal CFList As List(Of Long), ByVal All_PSList As List(Of Long)) As String

        Dim sql As String = "Select Cu_Pm.CF_ID, Isnull(M.Currency, CF.CF_Currency) As Currency, Pm_PD.No, Product.Product_ID, PS_Version.PS_ID,Product.Item_ID, Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version " _
                                               & " From PS_Version " _
                                               & " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " _
                                               & " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " _
                                               & " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " _
                                               & " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " _
                                               & " Inner Join Customer_Facility As CF on CF.CF_ID=Cu_Pm.CF_ID " _
                                               & " Left Join (Select Distinct CF_ID, Product_ID, Currency From Cu_PR) As M On Cu_PM.CF_ID= M.CF_ID And Product.Product_ID=M.Product_ID " _
                                               & " Where PS_Version.PS_ID In " & SQL_Get_List_For_In(All_PSList) _
                                               & " And Cu_Pm.CF_ID In " & SQL_Get_List_For_In(CFList)
        Return sql
    End Function

    ''' <summary>
    ''' Selects the Customer_Facility rows whose CF_ID has a CF_AW link with AW_ID equal to
    ''' AW.IDValue, ordered by Customer_ID.
    ''' </summary>
    Private Function SQL_Get_AW_CF() As String
        Dim sql As String = "Select Distinct CF_ID From CF_AW  Where CF_AW.AW_ID=" & AW.IDValue
        sql = "Select * From Customer_Facility Where CF_ID In (" & sql & ")  Order By Customer_ID "
        Return sql
    End Function

#End Region

End Class
