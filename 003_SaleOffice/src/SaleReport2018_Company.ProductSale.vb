' Builds one month's sales report with one row per customer facility (CF_ID) and product version
' (PS_ID). Each row combines stock, in-transit goods, inbound and outbound movements, settlement
' quantities, receivables and cumulative totals. Real_Time_Stat_Sale_Q stores the requested year
' and month in Ye and Mo, runs every query once into in-memory tables, and then fills each row by
' key lookups instead of issuing per-row queries. Get_PS_Price and Get_PS_Price_Back pick a
' tax-inclusive unit price by falling back through current, previous and future price tables until
' a non-zero value turns up.
Imports DataControl.DC

Imports C1.Win.C1FlexGrid.Util
Imports ERP
Imports ERP.ModData.DataEnum

Partial Public Class SaleReport2018_Company

#Region "产品销售"
    ''' <summary>
    ''' 产品销售数据
    ''' </summary>
    Public Function Real_Time_Stat_Sale_Q(ByVal _Ye As Integer, ByVal _Mo As Integer) As DataTable

        ' The status label is optional, so it is cleared only when one is attached.
        If lbl IsNot Nothing Then
            lbl.Text = ""
        End If

        ' Ye and Mo are stored in the class fields before any SQL builder runs, so the
        ' parameterless builders below are called only after the requested month has been set.
        Ye = _Ye
        Mo = _Mo
        ' The previous month is derived from the first day of the requested month, so the actual
        ' day of the month never affects it.
        Dim Ye_Lm As Integer = DataControl.DC.GetLM_Ye(New Date(Ye, Mo, 1)) '上月年
        Dim Mo_Lm As Integer = DataControl.DC.GetLM_Mo(New Date(Ye, Mo, 1)) '上月月
        '上月库存
        Dim dt_Inv_Lm As DataTable = DataControl.DC.GetTable(SQL_Inv_Lm(), True)
        ' In-transit quantities are loaded for both months because the loop adjusts set-in
        ' receipts by the change in goods in transit.
        Dim dt_OnWay_Lm As DataTable = DataControl.DC.GetTable(SQL_OnWay_V2(Ye_Lm, Mo_Lm), True)
        Dim dt_OnWay As DataTable = DataControl.DC.GetTable(SQL_OnWay_V2(Ye, Mo), True)

        Dim dt_Local_Out As DataTable = DataControl.DC.GetTable(SQL_Local_Out(), True)
        Dim dtInOut As DataTable = DataControl.DC.GetTable(SQL_In_Out(), True)
        Dim dt_Inv As DataTable = DataControl.DC.GetTable(SQL_Inv(), True)

        Dim dt_Not_Invoiced_Qty_Lm As DataTable = DataControl.DC.GetTable(SQL_Not_Invoiced_Qty(Ye_Lm, Mo_Lm), True)
        Dim dt_Invoiced As DataTable = DataControl.DC.GetTable(SQL_Invoiced, True)

        Dim dt_Not_Invoiced_Qty As DataTable = DataControl.DC.GetTable(SQL_Not_Invoiced_Qty(Ye, Mo), True)

        Dim dt_Price As DataTable = DataControl.DC.GetTable(SQL_Get_Price(), True)
        Dim dt_OldPrice As DataTable = DataControl.DC.GetTable(SQL_Get_OldPrice(), True)
        Dim dt_Future_Price As DataTable = DataControl.DC.GetTable(SQL_Get_Price_Future(), True)

        ' The receivable, payment and warranty-penalty tables are scoped by customer and are later
        ' looked up by CF_ID alone, not by PS_ID.
        Dim dt_NotPay_Lm As DataTable = DataControl.DC.GetTable(SQL_NotPay_Lm(t_Sale_Report.SettleScope.客户), True) '应收账款上月结余
        Dim dt_Pay As DataTable = DataControl.DC.GetTable(SQL_Pay(t_Sale_Report.SettleScope.客户), True)  '本月票额 转账 承兑 预收账款
        Dim dt_NotPay As DataTable = DataControl.DC.GetTable(SQL_NotPay(t_Sale_Report.SettleScope.客户), True) '应收账款本月结余

        Dim dt_Warrent_Punish As DataTable = DataControl.DC.GetTable(SQL_Warrent_Punish, True)  '三包罚款
        Dim dt_Warrent_Punish_Kou As DataTable = DataControl.DC.GetTable(SQL_Warrent_Punish_Kou, True)  '三包罚款冲抵

        Dim dt_In_Out_Accu As DataTable = DataControl.DC.GetTable(SQL_In_Out_Accu(), True) '累计出库入库

        Dim dt_Normal_Invoiced_Accu As DataTable = DataControl.DC.GetTable(SQL_Normal_Invoiced_Accu(), True)

        Dim dt_Payed_Accu As DataTable = DataControl.DC.GetTable(SQL_Pay_Accu(t_Sale_Report.SettleScope.客户), True) '累计回款
        Dim dt_Warrent_Punish_Accu As DataTable = DataControl.DC.GetTable(SQL_Warrent_Punish_Accu(), True) '三包
        Dim dt_Warrent_Punish_Kou_Accu As DataTable = DataControl.DC.GetTable(SQL_Warrent_Punish_Kou_Accu(), True)

        ' Selecting Top 0 yields an empty table that only carries the report schema. The literals
        ' fix the column types: 0 gives an integer, 0.0 a decimal and '' a string. Any new report
        ' column must be added here before the loop can assign it.
        Dim dtReturn As DataTable = DataControl.DC.GetTable("Select Top 0 0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本, 0 As 上月结余,0 As 公司出库, 0 As 配套入库, 0 As 不合格入库, 0 As 配套出库, 0 As 备品出库, 0 As 客户退件,0 As 客户提取小计,0.0 As 客户提取金额小计, 0 As 零售出库, 0 As [0公里], 0 As 三包, 0 As 其它, 0 As 本月结余, 0 As 合格结余, 0 As 不合格结余,0 As 在途, 0 As 结算上月结余, 0 As 结算本月入库, 0 As 结算数量, 0 As 本月退件, 0 As 结算本月结余, 0.0 As 应收款上月结余, 0.0 As 本月票额, 0.0 As 转账, 0.0 as 承兑, 0.0 As 三包罚款, 0.0 As 应收款本月结余,0.0 As 累计入库, 0.0 As 累计出库,  0.0 As 累计结算数量, 0.0 As 累计结算金额汇总, 0.0 As 累计回款, 0.0 As 累计三包  ", True)
        ' Only these eight stock, transit, movement and invoicing tables are passed, so they alone
        ' decide which facilities appear. Payment, price and penalty tables are not among them.
        Dim lCF_ID As List(Of Long) = GetCFList(New DataTable() {dt_Inv_Lm, dt_OnWay_Lm, dt_In_Out_Accu, dt_Inv, dt_OnWay, dt_Not_Invoiced_Qty_Lm, dt_Normal_Invoiced_Accu, dt_Not_Invoiced_Qty})
        ' The same eight tables supply the product versions, so the batch query below covers every
        ' PS_ID the loop can ask for.
        Dim lPS_ID As List(Of Long) = GetPSList(New DataTable() {dt_Inv_Lm, dt_OnWay_Lm, dt_In_Out_Accu, dt_Inv, dt_OnWay, dt_Not_Invoiced_Qty_Lm, dt_Normal_Invoiced_Accu, dt_Not_Invoiced_Qty})
        ' All product details are fetched in one query, filtered to the collected PS and CF lists.
        ' Because of the program join, one PS_ID can return several rows, and the loop takes only
        ' the first.
        Dim dt_PS As DataTable = DataControl.DC.GetTable("Select Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version  From PS_Version  " &
"Inner Join Product On Product.Product_ID=PS_Version.Product_ID  " &
"Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID  " &
"Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID  " &
"Inner Join Program On Program.Program_ID=Pm_PD.Program_ID  " &
"Where PS_Version.PS_ID In " & DataControl.DC.SQL_Get_List_For_In(lPS_ID) & " And Cu_Pm.CF_ID In " & DataControl.DC.SQL_Get_List_For_In(lCF_ID), True)

        ' Lets the UI process pending messages before the long row-building loop.
        Application.DoEvents()
        For Each CF_ID In lCF_ID
            ' Each facility gets only the versions that appear in its own data, so the loop never
            ' creates rows for unrelated pairs.
            Dim lPS_ID_CF As List(Of Long) = GetCF_PSList(CF_ID, New DataTable() {dt_Inv_Lm, dt_OnWay_Lm, dt_In_Out_Accu, dt_Inv, dt_OnWay, dt_Not_Invoiced_Qty_Lm, dt_Normal_Invoiced_Accu, dt_Not_Invoiced_Qty})

            ' The facility object is loaded once per CF_ID and reused for all of its rows.
            Dim cfo As New t_Customer_Facility(CF_ID)
            For Each PS_ID In lPS_ID_CF
                Dim newr As DataRow = dtReturn.NewRow
                Dim r_PS As DataRow = DataControl.DC.Find_In_Table_First_Row(dt_PS, "PS_ID", PS_ID)
                ' Details come from the batch query when the version matched there.
                If r_PS Is Nothing = False Then
                    newr("CF_ID") = CF_ID
                    newr("客户") = cfo.f_CF_Chinese_Name
                    newr("项目") = r_PS("Program_Name")
                    newr("No") = r_PS("NO")
                    newr("Product_ID") = r_PS("Product_ID")
                    newr("PS_ID") = PS_ID
                    newr("名称") = r_PS("Product_Chinese_Name")
                    newr("编码") = r_PS("Abb")
                    newr("客户图号") = r_PS("Product_PartNo")
                    newr("版本") = r_PS("PS_Version")
                Else
                    ' Otherwise the version and its product are loaded as objects. In this branch
                    ' the No column is not set and stays null.
                    Dim pso As New t_Ps_Version(PS_ID)
                    newr("CF_ID") = CF_ID
                    newr("客户") = cfo.f_CF_Chinese_Name
                    newr("项目") = pso.Product.Program.f_Program_Name
                    newr("Product_ID") = pso.f_Product_ID
                    newr("PS_ID") = PS_ID
                    newr("名称") = pso.Product.f_Product_Chinese_Name
                    newr("编码") = pso.Product.f_Abb
                    newr("客户图号") = pso.Product.f_Product_PartNo
                    newr("版本") = pso.f_PS_Version
                End If

                ' Product_ID is kept so the price lookup can fall back from the version to the
                ' product level.
                Dim Product_ID As Integer = newr("Product_ID")

                '上月结余
                Dim OnWay_Lm As Decimal = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dt_OnWay_Lm, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)
                ' Missing lookups are passed through Isnull so they count as zero in the
                ' arithmetic.
                Dim Inv_Lm As Decimal = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dt_Inv_Lm, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)
                ' Last month's balance is goods in transit plus stock, for example 5 + 20 = 25.
                newr("上月结余") = OnWay_Lm + Inv_Lm

                '公司出库
                newr("公司出库") = DataControl.DC.Find_In_Table(dt_Local_Out, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")

                '配套入库
                Dim SetIn As Decimal = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetIn"), 0)
                ' The current month's in-transit value is read once and reused in the set-in
                ' adjustment below.
                Dim OnWay As Decimal = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dt_OnWay, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)
                ' Set-in receipts are corrected by the change in goods in transit. For example,
                ' SetIn 100 with 10 in transit last month and 15 now gives 100 - 10 + 15 = 105.
                newr("配套入库") = SetIn - OnWay_Lm + OnWay

                ' Each movement column maps one column of the in/out table straight into the row,
                ' keeping null where no movement was recorded.
                newr("不合格入库") = DataControl.DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGIn")
                newr("配套出库") = DataControl.DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut")
                newr("备品出库") = DataControl.DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "BackOut")
                newr("零售出库") = DataControl.DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "RetailOut")
                newr("0公里") = DataControl.DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGOut")
                newr("三包") = DataControl.DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "WarrantIn")
                newr("其它") = DataControl.DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "OtherOut")

                newr("合格结余") = DataControl.DC.Find_In_Table(dt_Inv, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "GoodQty")
                newr("不合格结余") = DataControl.DC.Find_In_Table(dt_Inv, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGQty")
                newr("在途") = DataControl.DC.Find_In_Table(dt_OnWay, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
                ' The month-end balance adds good stock, NG stock and in-transit, counting nulls
                ' as zero. For example, 30 + 2 + 15 = 47.
                newr("本月结余") = DataControl.DC.Isnull(newr("合格结余"), 0) + DataControl.DC.Isnull(newr("不合格结余"), 0) + DataControl.DC.Isnull(newr("在途"), 0)

                ' The price comes from the fallback chain in Get_PS_Price using the version,
                ' facility and product keys.
                Dim Price As Decimal = Get_PS_Price(dt_Price, dt_OldPrice, dt_Future_Price, CF_ID, PS_ID, Product_ID)

                newr("结算上月结余") = DataControl.DC.Find_In_Table(dt_Not_Invoiced_Qty_Lm, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
                ' When there is no spare-parts outbound, set-out is copied as is, so a pair with
                ' neither movement keeps a null instead of becoming 0.
                If IsDBNull(newr("备品出库")) Then
                    newr("结算本月入库") = newr("配套出库")
                Else
                    newr("结算本月入库") = DataControl.DC.Isnull(newr("配套出库"), 0) + DataControl.DC.Isnull(newr("备品出库"), 0)
                End If
                ' The invoiced quantity is matched per version, while the invoiced value below is
                ' summed per facility.
                newr("结算数量") = DataControl.DC.Find_In_Table(dt_Invoiced, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedQty")
                ' Returned pieces for settlement are the same figure as the NG inbound.
                newr("本月退件") = newr("不合格入库")
                newr("结算本月结余") = DataControl.DC.Find_In_Table(dt_Not_Invoiced_Qty, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
                ' Receivables are keyed by CF_ID only, so every version row of a facility carries
                ' the same amount. Adding these columns across rows would count it once per row.
                newr("应收款上月结余") = DataControl.DC.Find_In_Table(dt_NotPay_Lm, "CF_ID", New Object() {CF_ID}, "LeftPay")

                ' Find_In_Table_Compute sums InvoicedValue over all of the facility's invoiced
                ' rows, across versions.
                newr("本月票额") = DataControl.DC.Find_In_Table_Compute(dt_Invoiced, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedValue)")
                newr("转账") = DataControl.DC.Find_In_Table(dt_Pay, "CF_ID", New Object() {CF_ID}, "Cash")
                newr("承兑") = DataControl.DC.Find_In_Table(dt_Pay, "CF_ID", New Object() {CF_ID}, "Acceptance")
                newr("三包罚款") = DataControl.DC.Find_In_Table(dt_Warrent_Punish, "CF_ID", New Object() {CF_ID}, "InvoicedValue")
                ' The warranty penalty is combined with its offset through PlusNullable and
                ' formatted to two decimals.
                newr("三包罚款") = DataControl.DC.FormatDot2(DataControl.DC.PlusNullable(newr("三包罚款"), DataControl.DC.Find_In_Table(dt_Warrent_Punish_Kou, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))
                newr("应收款本月结余") = DataControl.DC.Find_In_Table(dt_NotPay, "CF_ID", New Object() {CF_ID}, "LeftPay")

                newr("累计入库") = DataControl.DC.Find_In_Table(dt_In_Out_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetIn")
                ' The cumulative spare-parts outbound is read once and tested for null, which
                ' mirrors the monthly settlement rule above.
                Dim BackOut_tmp As Object = DataControl.DC.Find_In_Table(dt_In_Out_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "BackOut")
                If IsDBNull(BackOut_tmp) Then
                    newr("累计出库") = DataControl.DC.Find_In_Table(dt_In_Out_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut")
                Else
                    ' With both values present, cumulative outbound is set-out plus spare-out, for
                    ' example 400 + 25 = 425.
                    newr("累计出库") = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dt_In_Out_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut"), 0) + DataControl.DC.Isnull(BackOut_tmp, 0)
                End If

                newr("累计结算数量") = DataControl.DC.Find_In_Table(dt_Normal_Invoiced_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedQty")
                ' Like the monthly invoiced value, the cumulative amount is a per-facility sum
                ' repeated on each of its rows.
                newr("累计结算金额汇总") = DataControl.DC.Find_In_Table_Compute(dt_Normal_Invoiced_Accu, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedValue)")

                newr("累计回款") = DataControl.DC.Find_In_Table(dt_Payed_Accu, "CF_ID", New Object() {CF_ID}, "Pay")
                newr("累计三包") = DataControl.DC.Find_In_Table(dt_Warrent_Punish_Accu, "CF_ID", New Object() {CF_ID}, "InvoicedValue")
                ' The cumulative warranty total follows the same penalty-plus-offset rule as the
                ' monthly one.
                newr("累计三包") = DataControl.DC.FormatDot2(DataControl.DC.PlusNullable(newr("累计三包"), DataControl.DC.Find_In_Table(dt_Warrent_Punish_Kou_Accu, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))

                ' A row is added for every pair, even when all of its figures are null or zero.
                dtReturn.Rows.Add(newr)
            Next
        Next

        '去零
        CleanZero(dtReturn, "公司出库,配套入库,不合格入库,配套出库,备品出库,零售出库,0公里,三包,其它,不合格结余,在途,含税单价,库存金额,结算本月入库,本月退件,结余金额,本月出库金额,累计出库,累计入库")

        ' The returned table holds the final report rows for the requested month.
        Return dtReturn
    End Function

    ''' <summary>
    ''' This two-step variant tries the batch tax-inclusive price and then the spare-parts price for
    ''' the exact facility and version. A value below 0.0001 in magnitude counts as absent, and 0 is
    ''' returned when both are missing.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Dim Price As Decimal = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
        '如果批量含税价为零 那么用备品含税价
        If Math.Abs(Price) < 0.0001 Then
            Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
        End If
        Return Price
    End Function

    ''' <summary>
    ''' Tries up to ten lookups, each taken only when the previous one gave a value below 0.001 in
    ''' magnitude. At each level the batch price comes before the spare price. The levels are the
    ''' current price by version, the previous price by version, the current price by product, the
    ''' previous price by product, and finally the future price by product.
    ''' </summary>
    Public Function Get_PS_Price(ByVal dtPrice As DataTable,
                                 ByVal dtOldPrice As DataTable,
                                 ByVal dtFuturePrice As DataTable,
                                 ByVal CF_ID As Integer,
                                 ByVal PS_ID As Integer,
                                 ByVal Product_ID As Integer) As Decimal

        ' A null or missing batch price becomes 0, which starts the fallback chain.
        Dim Price As Decimal = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)

        ' The 0.001 tolerance treats tiny stored values as no price.
        If Math.Abs(Price) < 0.001 Then
            '如果批量含税价为零 那么用备品含税价
            Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
            ' If neither current price exists for this version, the previous period's table is
            ' tried with the same key.
            If Math.Abs(Price) < 0.001 Then
                '取上月的价格
                Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
                If Math.Abs(Price) < 0.001 Then
                    Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
                    '取配套的价格
                    If Math.Abs(Price) < 0.001 Then
                        ' From here the key widens from the version to the product, so any version
                        ' of the same product under this facility can supply the price.
                        Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                        If Math.Abs(Price) < 0.001 Then
                            Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                            '配套上月的价格
                            If Math.Abs(Price) < 0.001 Then
                                ' The previous period's prices are then tried at the product
                                ' level.
                                Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                                If Math.Abs(Price) < 0.001 Then
                                    Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                                    '如果当月有结算 但是价格变了,那么找当月未结算的价格
                                    If Math.Abs(Price) < 0.001 Then
                                        ' The last resort is the future price table. If that also
                                        ' lacks a price, the method returns 0.
                                        Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtFuturePrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                                        If Math.Abs(Price) < 0.001 Then
                                            Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtFuturePrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' The result is the first non-zero price found, or 0 if every lookup failed.
        Return Price
    End Function

    ''' <summary>
    ''' This reversal variant walks the same levels as Get_PS_Price but tries the spare-parts price
    ''' before the batch price at each level. The tolerance is 0.0001 for most steps and 0.001 for
    ''' two of them.
    ''' </summary>
    Public Function Get_PS_Price_Back(ByVal dtPrice As DataTable,
                                 ByVal dtOldPrice As DataTable,
                                 ByVal dtFuturePrice As DataTable,
                                 ByVal CF_ID As Integer,
                                 ByVal PS_ID As Integer,
                                 ByVal Product_ID As Integer) As Decimal
        '如果是退件的反向冲刷 那么先看备品的 再看批量的
        '这个规则是用于退件的冲刷 即:客户退回的退件的冲刷
        Dim Price As Decimal = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
        ' A spare price below the tolerance falls back to the batch price for the same version.
        If Math.Abs(Price) < 0.0001 Then
            Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
            If Math.Abs(Price) < 0.0001 Then
                Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
                If Math.Abs(Price) < 0.0001 Then
                    Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
                    ' Once both version-level tables are exhausted, the key widens to the product,
                    ' again spare price first.
                    If Math.Abs(Price) < 0.001 Then
                        '配套价格
                        Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                        If Math.Abs(Price) < 0.0001 Then
                            Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                            If Math.Abs(Price) < 0.0001 Then
                                Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                                If Math.Abs(Price) < 0.0001 Then
                                    Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                                    ' The future-price step keeps the batch-before-spare order,
                                    ' unlike the earlier levels of this method.
                                    If Math.Abs(Price) < 0.001 Then
                                        Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtFuturePrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                                        If Math.Abs(Price) < 0.001 Then
                                            Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtFuturePrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Returns 0 when no table has a usable price for either key.
        Return Price
    End Function

#End Region

End Class
