' Builds a monthly sales report and a per-facility summary of it for the year and month held in Ye
' and Mo. Real_Time_Stat_Sale runs many queries: stock movements, in-transit stock, invoicing,
' receivables, payments, warranty penalties and year-to-date totals. It then writes one row per
' PS_ID for each (CF_ID, Currency) pair into the table returned by SQL_Get_Main. Query_Basic_Data
' caches that detail table in dtMR, and Set_dtProduct lets a caller replace it.
' Real_Time_Stat_Sale_Total refreshes dtMR before rolling it up for ShowCurrency;
' Load_Real_Time_Stat_Sale_Total rolls up the cached dtMR without querying again.
Partial Public Class SaleReport2018_AW

    ''' <summary>
    ''' Returns the detail table; Cal_All_Cols is only passed through to Block_Price_Cols for each
    ''' finished row.
    ''' </summary>
    Function Real_Time_Stat_Sale(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable

        If lbl IsNot Nothing Then lbl.Text = ""

        ' Ye and Mo are assigned before the previous-month dates are derived and before any SQL_
        ' member below is read.
        Ye = _Ye
        Mo = _Mo

        ' The first day of the requested month is used, so the Date is valid for any month; the
        ' helpers return the previous month's year and month separately.
        Dim LM_Ye As Integer = DataControl.DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim LM_Mo As Integer = DataControl.DC.GetLM_Mo(New Date(Ye, Mo, 1))

        Show_Process(theBu.Name & ".检索本月出入库")

        Dim dt上月出入库 As DataTable = DataControl.DC.GetTable(SQL_Inv_Lm, True)
        ' In-transit stock is queried twice with the same builder: once for the previous month and
        ' once for the current month.
        Dim dt上月在途 As DataTable = DataControl.DC.GetTable(SQL_OnWay_V3(LM_Ye, LM_Mo), True)
        Dim dt本月在途 As DataTable = DataControl.DC.GetTable(SQL_OnWay_V3(Ye, Mo), True)
        Dim dt本月公司出库 As DataTable = DataControl.DC.GetTable(SQL_Local_Out, True)
        Dim dt客户退件给公司 As DataTable = DataControl.DC.GetTable(SQL_Local_CF_Return, True)
        Dim dt外库退件给公司 As DataTable = DataControl.DC.GetTable(SQL_Local_AW_Return, True)
        Dim dt本月其它出入库 As DataTable = DataControl.DC.GetTable(SQL_In_Out, True)

        Dim dtStock As DataTable = DataControl.DC.GetTable(SQL_Inv, True)

        Show_Process(theBu.Name & ".检索结算数据")

        DataControl.DC.GetTable(SQL_Not_Invoiced_Qty(Ye - 1, 12), True)

        Dim dt结算上月结余 As DataTable = DataControl.DC.GetTable(SQL_Not_Invoiced_Qty(LM_Ye, LM_Mo), True)

        Dim dt本月结算金额小计 As DataTable = DataControl.DC.GetTable(SQL_Invoiced, True)

        Dim dt结算结余 As DataTable = DataControl.DC.GetTable(SQL_Not_Invoiced_Qty(Ye, Mo), True)
        ' This is the same DataTable object as dt结算结余, not a copy, so both names see the same
        ' rows.
        Dim dt结算本月结余 As DataTable = dt结算结余


        Dim dt结算 As DataTable = DataControl.DC.GetTable(SQL_Invoiced_Normal, True)

        Dim dt销售调整 As DataTable = DataControl.DC.GetTable(SQL_Sale_Adjust, True)

        Dim dt其它发票金额 As DataTable = DataControl.DC.GetTable(SQL_Invoiced_Normal_Not, True)

        Dim dt价格属性 As DataTable = DataControl.DC.GetTable(SQL_Get_Price, True)
        Dim dt旧价格 As DataTable = DataControl.DC.GetTable(SQL_Get_OldPrice, True)
        ' The two price tables are kept on the instance after this call, as well as being passed
        ' to the price helpers below.
        Me.SharePrice = dt价格属性
        Me.ShareOldPrice = dt旧价格

        Show_Process(theBu.Name & ".检索支付数据")

        Dim dt上月应收款结余 As DataTable = DataControl.DC.GetTable(SQL_NotPay_Lm, True)

        Dim dt本月回款 As DataTable = DataControl.DC.GetTable(SQL_Pay, True)

        Dim dt本月应收款结余 As DataTable = DataControl.DC.GetTable(SQL_NotPay, True)

        Dim dt三包罚款 As DataTable = DataControl.DC.GetTable(SQL_Warrent_Punish, True)
        Dim dt三包罚款_扣 As DataTable = DataControl.DC.GetTable(SQL_Warrent_Punish_Kou, True)

        Show_Process(theBu.Name & ".检索年度累计数据")

        Dim dt累计出入库 As DataTable = DataControl.DC.GetTable(SQL_In_Out_Accu, True)
        DataControl.DC.GetTable(SQL_Local_Out_Accu, True)
        Dim dt累计结算 As DataTable = DataControl.DC.GetTable(SQL_Invoiced_Accu, True)

        Dim dt累计回款 As DataTable = DataControl.DC.GetTable(SQL_Pay_Accu, True)

        Dim dt累计三包罚款 As DataTable = DataControl.DC.GetTable(SQL_Warrent_Punish_Accu, True)
        Dim dt累计三包罚款_扣 As DataTable = DataControl.DC.GetTable(SQL_Warrent_Punish_Kou_Accu, True)

        Dim dt结构 As DataTable = DataControl.DC.GetTable(SQL_Get_Main, True)
        ' The facility list, the (facility, currency) pairs and the product list are all collected
        ' from the fetched tables, so a product appears only if it has data in at least one of
        ' them. GetPSList gets no receivable tables, because those are looked up by CF_ID alone
        ' further down.
        Dim CFList As List(Of Long) = GetCFList(dt上月出入库, dt上月在途, dt累计出入库, dtStock, dt本月在途, dt结算上月结余, dt累计结算, dt结算结余, dt本月应收款结余, dt上月应收款结余)
        Dim CFCu_list As List(Of Tuple(Of Long, Integer)) = GetCFCurrencyList(dt上月出入库, dt上月在途, dt累计出入库, dtStock, dt本月在途, dt结算上月结余, dt累计结算, dt结算结余, dt本月应收款结余, dt上月应收款结余)
        ' Product details for every facility and PS_ID are fetched in one query, then looked up
        ' row by row inside the loop.
        Dim dt产品信息 As DataTable = DataControl.DC.GetTable(SQL_Get_Main_Product_Info(CFList, GetPSList(dt上月出入库, dt上月在途, dt累计出入库, dtStock, dt本月在途, dt结算上月结余, dt累计结算, dt结算结余)), True)

        ' Lets the UI process pending messages before the long row-building loop starts.
        Application.DoEvents()

        Show_Process(theBu.Name & ".计算合成查询报表")

        ' Each (CF_ID, Currency) pair is handled separately, so a facility that appears with two
        ' currencies produces two groups of rows.
        For Each c As Tuple(Of Long, Integer) In CFCu_list
            Dim CF_ID As Long = c.Item1
            Dim Currency As Integer = c.Item2

            Dim temPSList As List(Of Long) = GetCF_PSList(CF_ID, dt上月出入库, dt上月在途, dt累计出入库, dtStock, dt本月在途, dt结算上月结余, dt累计结算, dt结算结余)

            ' For facilities in MultiCurrencyCFList, the PS list is replaced by what
            ' GET_CF_Currency_PSList returns for this currency and the product details.
            If MultiCurrencyCFList.Contains(CF_ID) Then
                temPSList = GET_CF_Currency_PSList(temPSList, dt产品信息, CF_ID, Currency)
            End If

            ' One facility object is built per CF_ID and reused for all of its PS rows.
            Dim tem客户 As New ERP.t_Customer_Facility(CF_ID)
            For i As Integer = 0 To temPSList.Count - 1

                Dim PS_ID As Long = temPSList(i)

                Dim dtR As DataRow = dt结构.NewRow

                ' Descriptive columns come from the batch product table when PS_ID is found there.
                ' Otherwise they are loaded through ERP.t_Ps_Version, and that fallback branch
                ' leaves "No" unset.
                Dim drTemProduct As DataRow = DataControl.DC.Find_In_Table_First_Row(dt产品信息, "PS_ID", PS_ID)

                If drTemProduct IsNot Nothing Then
                    dtR("Customer_ID") = tem客户.f_Customer_ID
                    dtR("客户集团") = tem客户.Customer.Show_Name
                    dtR("CF_ID") = CF_ID
                    dtR("客户") = tem客户.f_CF_Chinese_Name
                    dtR("Currency") = Currency
                    dtR("项目") = drTemProduct("Program_Name")
                    dtR("No") = drTemProduct("NO")
                    dtR("Product_ID") = drTemProduct("Product_ID")
                    dtR("PS_ID") = PS_ID
                    dtR("Item_ID") = drTemProduct("Item_ID")
                    dtR("名称") = drTemProduct("Product_Chinese_Name")
                    dtR("编码") = drTemProduct("Abb")
                    dtR("客户图号") = drTemProduct("Product_PartNo")
                    dtR("版本") = drTemProduct("PS_Version")

                Else
                    Dim TemVersion As New ERP.t_Ps_Version(PS_ID)
                    dtR("Customer_ID") = tem客户.f_Customer_ID
                    dtR("客户集团") = tem客户.Customer.Show_Name
                    dtR("CF_ID") = CF_ID
                    dtR("客户") = tem客户.f_CF_Chinese_Name
                    dtR("Currency") = Currency
                    dtR("项目") = TemVersion.Product.Program.f_Program_Name
                    dtR("Product_ID") = TemVersion.f_Product_ID
                    dtR("PS_ID") = PS_ID
                    dtR("Item_ID") = TemVersion.Product.f_Item_ID
                    dtR("名称") = TemVersion.Product.f_Product_Chinese_Name
                    dtR("编码") = TemVersion.Product.f_Abb
                    dtR("客户图号") = TemVersion.Product.f_Product_PartNo
                    dtR("版本") = TemVersion.f_PS_Version
                End If

                ' Product_ID is read back from the row, so it comes from whichever branch filled
                ' it, and it is converted to Integer for the price helpers.
                Dim Product_ID As Integer = dtR("Product_ID")

                Dim temPrice As Decimal = DataControl.DC.FormatDot10(Get_PS_Price(dt价格属性, dt旧价格, CF_ID, PS_ID, Product_ID))
                Dim temPriceNoTax As Decimal = DataControl.DC.FormatDot10(Get_PS_PriceNoTax(dt价格属性, dt旧价格, CF_ID, PS_ID, Product_ID))


                Dim temT1 As Decimal
                Dim temT2 As Decimal

                ' Missing rows count as 0 here, so 上月结余 = previous in-transit + previous stock.
                ' For example, 5 in transit and 20 in stock give 25.
                temT1 = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dt上月在途, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)
                temT2 = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dt上月出入库, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)

                dtR("上月结余") = temT1 + temT2

                ' The amount is stored as formatted text with thousands separators and at most two
                ' decimals. For example, 25 × 12.5 gives "312.5".
                dtR("上月结余金额") = Format(DataControl.DC.Isnull(dtR("上月结余"), 0) * temPrice, "###,###,###,###,###,##0.##")

                ' This lookup is not wrapped in Isnull, unlike the ones above, so the cell keeps
                ' whatever Find_In_Table returns when no row matches.
                dtR("公司出库") = DataControl.DC.Find_In_Table(dt本月公司出库, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")

                ' The SetIn column is stored as 配套入库 further down.
                Dim 本月其它出入库 As Decimal
                本月其它出入库 = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dt本月其它出入库, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetIn"), 0)

                Dim 本月在途 As Decimal
                本月在途 = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dt本月在途, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)

                dtR("配套入库") = 本月其它出入库

                dtR("客户退件给公司") = DataControl.DC.Find_In_Table(dt客户退件给公司, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
                dtR("外库退件给公司") = DataControl.DC.Find_In_Table(dt外库退件给公司, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")

                ' 本月入库小计 = 公司出库 + 客户退件给公司 + 外库退件给公司, combined through PlusNullable.
                dtR("本月入库小计") = DataControl.DC.PlusNullable(dtR("公司出库"), dtR("客户退件给公司"), dtR("外库退件给公司"))
                dtR("本月入库金额") = DataControl.DC.FormatDot2(DataControl.DC.MutitudeNullable(dtR("本月入库小计"), temPrice))

                dtR("其它入库") = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dt本月其它出入库, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "OtherIn"), 0)

                dtR("配套出库") = DataControl.DC.Find_In_Table(dt本月其它出入库, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut")
                dtR("备品出库") = DataControl.DC.Find_In_Table(dt本月其它出入库, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "BackOut")
                dtR("零售出库") = DataControl.DC.Find_In_Table(dt本月其它出入库, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "RetailOut")
                dtR("提取客户退件") = DataControl.DC.Find_In_Table(dt本月其它出入库, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGIn")

                ' 客户提取小计 adds 配套出库, 备品出库 and 提取客户退件 through two nested PlusNullable calls.
                dtR("客户提取小计") = DataControl.DC.PlusNullable(DataControl.DC.PlusNullable(dtR("配套出库"), dtR("备品出库")), dtR("提取客户退件"))

                dtR("组装分拆") = DataControl.DC.Find_In_Table(dt本月其它出入库, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "ManuOut")
                dtR("其它出库") = DataControl.DC.Find_In_Table(dt本月其它出入库, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "OtherOut")


                dtR("合格结余") = DataControl.DC.Find_In_Table(dtStock, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "GoodQty")
                dtR("不合格结余") = DataControl.DC.Find_In_Table(dtStock, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGQty")
                dtR("在途") = 本月在途

                ' Good stock, NG stock and current in-transit are each treated as 0 when empty.
                ' For example, 10 + 2 + 3 = 15.
                dtR("本月结余") = DataControl.DC.Isnull(dtR("合格结余"), 0) + DataControl.DC.Isnull(dtR("不合格结余"), 0) + 本月在途

                ' A zero price leaves the unit-price columns unset rather than writing 0.
                If temPrice <> 0 Then
                    dtR("含税单价") = temPrice
                End If
                If temPriceNoTax <> 0 Then
                    dtR("不含税单价") = temPriceNoTax
                End If

                ' Uses the same text format as 上月结余金额, applied to the current balance.
                dtR("库存金额") = Format(DataControl.DC.Isnull(dtR("本月结余"), 0) * temPrice, "###,###,###,###,###,##0.##")

                dtR("结算上月结余") = DataControl.DC.Find_In_Table(dt结算上月结余, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
                dtR("结算上月结余金额") = DataControl.DC.FormatDot2(DataControl.DC.Isnull(dtR("结算上月结余"), 0) * temPrice)

                ' When 备品出库 is empty, only 配套出库 is used. Otherwise the full 客户提取小计 is used, which
                ' also includes 提取客户退件.
                If IsDBNull(dtR("备品出库")) Then
                    dtR("结算本月入库") = dtR("配套出库")
                Else
                    dtR("结算本月入库") = dtR("客户提取小计")
                End If

                ' Invoiced quantity and value are read from the same table, keyed by facility and
                ' product.
                dtR("结算数量") = DataControl.DC.Find_In_Table(dt结算, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedQty")
                dtR("结算金额") = DataControl.DC.Find_In_Table(dt结算, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedValue")


                dtR("销售调整数量") = DataControl.DC.Find_In_Table(dt销售调整, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
                dtR("销售调整金额") = DataControl.DC.Find_In_Table(dt销售调整, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Value")

                dtR("其它发票金额") = DataControl.DC.Find_In_Table(dt其它发票金额, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedValue")


                ' This is the per-product value; 本月票额 below sums the same column over the whole
                ' facility.
                dtR("结算金额小计") = DataControl.DC.Find_In_Table(dt本月结算金额小计, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedValue")

                dtR("结算本月结余") = DataControl.DC.Find_In_Table(dt结算本月结余, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
                ' 结余金额 prices the current unsettled quantity at the tax-inclusive price, rounded
                ' with FormatDot2.
                dtR("结余金额") = DataControl.DC.FormatDot2(DataControl.DC.MutitudeNullable(dtR("结算本月结余"), temPrice))


                ' Receivables, payments and penalties are keyed by CF_ID only, so every PS row of
                ' a facility repeats the same values.
                dtR("应收款上月结余") = DataControl.DC.Find_In_Table(dt上月应收款结余, "CF_ID", New Object() {CF_ID}, "LeftPay")


                ' Sums InvoicedValue over all of the facility's rows in the invoice table, not
                ' just this product.
                dtR("本月票额") = DataControl.DC.Find_In_Table_Compute(dt本月结算金额小计, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedValue)")

                dtR("转账") = DataControl.DC.Find_In_Table(dt本月回款, "CF_ID", New Object() {CF_ID}, "Cash")
                dtR("承兑") = DataControl.DC.Find_In_Table(dt本月回款, "CF_ID", New Object() {CF_ID}, "Acceptance")
                ' 回款小计 = 转账 + 承兑 through PlusNullable.
                dtR("回款小计") = DataControl.DC.PlusNullable(dtR("转账"), dtR("承兑"))

                dtR("三包罚款") = DataControl.DC.Find_In_Table(dt三包罚款, "CF_ID", New Object() {CF_ID}, "InvoicedValue")

                ' The penalty and its deduction table are added and rounded to 2 places, then
                ' negated. For example, 100 + 20 gives -120; an empty result stays empty.
                dtR("三包罚款") = DataControl.DC.FormatDot2(DataControl.DC.PlusNullable(dtR("三包罚款"), DataControl.DC.Find_In_Table(dt三包罚款_扣, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))

                If Not IsDBNull(dtR("三包罚款")) Then
                    dtR("三包罚款") = -dtR("三包罚款")
                End If


                dtR("应收款本月结余") = DataControl.DC.Find_In_Table(dt本月应收款结余, "CF_ID", New Object() {CF_ID}, "LeftPay")

                dtR("累计入库") = DataControl.DC.Find_In_Table(dt累计出入库, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetIn")

                ' temAccuBack holds the BackOut column and temAccuSetIn holds the SetOut column.
                Dim temAccuBack As Object = DataControl.DC.Find_In_Table(dt累计出入库, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "BackOut")
                Dim temAccuSetIn As Object = DataControl.DC.Find_In_Table(dt累计出入库, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut")

                ' With no BackOut value, 累计出库 is SetOut as returned, which may be empty. Otherwise
                ' it is SetOut + BackOut, with an empty SetOut counted as 0.
                If IsDBNull(temAccuBack) Then
                    dtR("累计出库") = temAccuSetIn
                Else
                    dtR("累计出库") = DataControl.DC.Isnull(temAccuSetIn, 0) + DataControl.DC.Isnull((temAccuBack), 0)
                End If

                ' 配套出库 is priced at temPrice and 备品出库 at Get_PS_Price_Back. For example, 10 × 5 +
                ' 2 × 4 = 58, rounded with FormatDot4.
                If IsDBNull(dtR("备品出库")) Then
                    dtR("客户提取金额") = DataControl.DC.FormatDot4(DataControl.DC.Isnull(dtR("配套出库"), 0) * temPrice)
                Else
                    Dim temPriceBackOld As Decimal = Get_PS_Price_Back(dt价格属性, dt旧价格, CF_ID, PS_ID, Product_ID)
                    dtR("客户提取金额") = DataControl.DC.FormatDot4(DataControl.DC.Isnull(dtR("配套出库"), 0) * temPrice + DataControl.DC.Isnull(dtR("备品出库"), 0) * temPriceBackOld)
                End If


                dtR("累计入库金额") = DataControl.DC.FormatDot2(DataControl.DC.MutitudeNullable(dtR("累计入库"), temPrice))

                ' Cumulative out-amount uses the same split: SetOut at temPrice plus BackOut at
                ' the back price.
                dtR("累计出库金额") = DataControl.DC.FormatDot2(DataControl.DC.PlusNullable(DataControl.DC.MutitudeNullable(temAccuSetIn, temPrice), DataControl.DC.MutitudeNullable(temAccuBack, Get_PS_Price_Back(dt价格属性, dt旧价格, CF_ID, PS_ID, Product_ID))))

                dtR("累计结算数量") = DataControl.DC.Find_In_Table(dt累计结算, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedQty")
                dtR("累计结算金额") = DataControl.DC.Find_In_Table(dt累计结算, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedValue")

                dtR("累计回款") = DataControl.DC.Find_In_Table(dt累计回款, "CF_ID", New Object() {CF_ID}, "Pay")

                dtR("累计三包") = DataControl.DC.Find_In_Table(dt累计三包罚款, "CF_ID", New Object() {CF_ID}, "InvoicedValue")

                ' Same sum, rounding and negation as the monthly 三包罚款, applied to the year-to-date
                ' tables.
                dtR("累计三包") = DataControl.DC.FormatDot2(DataControl.DC.PlusNullable(dtR("累计三包"), DataControl.DC.Find_In_Table(dt累计三包罚款_扣, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))

                If Not IsDBNull(dtR("累计三包")) Then
                    dtR("累计三包") = -dtR("累计三包")
                End If

                ' The row is added to the table before Block_Price_Cols is called on it.
                dt结构.Rows.Add(dtR)

                Block_Price_Cols(dtR, Cal_All_Cols)

            Next

        Next

        ' Runs once after all rows are built, on the named columns only.
        DataControl.DC.CleanZero(dt结构, "公司出库,配套入库,不合格入库,配套出库,组装分拆,备品出库,零售出库,0公里,三包,其它出库,不合格结余,在途,含税单价,库存金额,结算上月结余金额,结算本月入库,本月退件,结余金额,本月出库金额,累计出库,累计入库")

        Return dt结构

    End Function

    ''' <summary>
    ''' Repeats the label reset and the Ye/Mo assignment, then caches the detail table in dtMR for
    ''' the summary functions.
    ''' </summary>
    Private Sub Query_Basic_Data(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True)

        If lbl IsNot Nothing Then lbl.Text = ""

        Ye = _Ye
        Mo = _Mo

        Me.dtMR = Me.Real_Time_Stat_Sale(_Ye, _Mo, Cal_All_Cols)

    End Sub

    ''' <summary>
    ''' Refreshes dtMR from the database, then summarises it for ShowCurrency.
    ''' </summary>
    Function Real_Time_Stat_Sale_Total(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable

        Query_Basic_Data(_Ye, _Mo, Cal_All_Cols)

        Return Real_Time_Stat_Sale_Total_Filter_Currency(Me.dtMR, ShowCurrency)

    End Function

    ''' <summary>
    ''' Summarises the cached dtMR, so Query_Basic_Data or Set_dtProduct must have filled it first.
    ''' </summary>
    Function Load_Real_Time_Stat_Sale_Total(Optional ByVal Cal_All_Cols As Boolean = True) As DataTable '本地不刷新
        Return Real_Time_Stat_Sale_Total_Filter_Currency(Me.dtMR, ShowCurrency)
    End Function

    ''' <summary>
    ''' Replaces the cached detail table used by Load_Real_Time_Stat_Sale_Total.
    ''' </summary>
    Friend Sub Set_dtProduct(ByVal dtProduct As DataTable)
        dtMR = dtProduct
    End Sub

    Function Real_Time_Stat_Sale_Total_Filter_Currency(ByVal dtDetail As DataTable, ByVal C As ERP.t_Currency) As DataTable

        ' Keeps only detail rows whose Currency equals C.f_CID, in their original order.
        Dim dtTemPS As DataTable = DataControl.DC.SelectTable_OriginalOrder(dtDetail, "Currency=" & C.f_CID)

        SQL_Get_AW_CF()
        Dim temAw_CF As DataTable = DataControl.DC.GetTable(SQL_Get_AW_CF, True)

        ' Summary rows are driven by this distinct facility list, not by the detail rows, so a
        ' facility with no detail rows is still considered.
        Dim AW_CF_List As List(Of Long) = DataControl.DC.Get_Distinct_Long_IDs(temAw_CF, "CF_ID")
        Dim dtR结构 As DataTable = DataControl.DC.GetTable(SQL_Get_Main_CF, True)

        For i As Integer = 0 To AW_CF_List.Count - 1
            Dim CF_ID As Long = AW_CF_List(i)
            Dim tem客户 As New ERP.t_Customer_Facility

            ' A facility whose ID cannot be filled is skipped and gets no summary row.
            If tem客户.IDExistAndFill(CF_ID) Then

                Dim dtR As DataRow = dtR结构.NewRow

                dtR("Customer_ID") = tem客户.f_Customer_ID
                dtR("客户集团") = tem客户.Customer.Show_Name
                dtR("CF_ID") = CF_ID
                dtR("客户") = tem客户.f_CF_Chinese_Name

                ' The GroupSumCols columns are summed over this facility's filtered detail rows
                ' into the new row.
                DataControl.DC.GroupSum(dtR, dtTemPS, "CF_ID=" & CF_ID, GroupSumCols)

                ' CF_SpecialCols are copied from the facility's first detail row instead of being
                ' summed; this does nothing when the facility has no rows in this currency.
                Dim drR_Sum As DataRow = DataControl.DC.Find_In_Table_First_Row(dtTemPS, "CF_ID", CF_ID)
                If drR_Sum IsNot Nothing Then
                    DataControl.DC.CopyRow_Part(drR_Sum, dtR, CF_SpecialCols)
                End If

                dtR结构.Rows.Add(dtR)
            End If

        Next

        ' Zeros are cleaned first, then rows are removed when the columns in RemoveEmptyRowsCols
        ' judge them empty.
        DataControl.DC.CleanZero(dtR结构, CleanZeroCols)
        DataControl.DC.RemoveEmptyRows(dtR结构, RemoveEmptyRowsCols)

        Return dtR结构

    End Function

End Class
