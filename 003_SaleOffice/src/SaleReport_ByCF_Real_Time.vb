' Builds a month's sales report as a DataTable with one row per customer site and product version,
' covering stock movement, settlement, receivables and running totals. Real_Time_Stat_Sale_Q
' stores the requested year and month on the instance, runs every source query once up front, and
' then fills each row by key lookups into those in-memory tables instead of querying per row. The
' set of rows comes from the site and version ids found in the stock, on-way and invoicing tables.
' The Get_PS_Price overloads pick a tax-inclusive unit price through a chain of fallbacks, and the
' two Cal_ functions multiply quantities by that price to give money totals for one site.
Imports DataControl
Imports DataControl.StringControl
Imports DataControl.DC
Imports DataControl.DrawControl
Imports DataControl.MessageControl
Imports ERP


 
Partial Public Class SaleReport_ByCF


    ''' <summary>
    ''' DataTable获取
    ''' </summary>
    Public Function Real_Time_Stat_Sale_Q(ByVal _Ye As Integer, ByVal _Mo As Integer) As DataTable

        ' The label is optional, so it is cleared only when one is attached.
        If lbl IsNot Nothing Then
            lbl.Text = ""
        End If

        ' These are stored before any query text is built, because the parameterless SQL_ builders
        ' below are given no year or month of their own.
        Ye = _Ye
        Mo = _Mo

        ' The previous month is worked out from the first day of the requested month. It is passed
        ' only to the builders that take a period: on-way goods and not-yet-invoiced quantity.
        Dim LM_Ye As Integer = DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim LM_Mo As Integer = DC.GetLM_Mo(New Date(Ye, Mo, 1))

        Dim dtInv_Lm As DataTable = DC.GetTable(SQL_Inv_Lm(), True)
        Dim dtOnWay_Lm As DataTable = DC.GetTable(SQL_OnWay_V2(LM_Ye, LM_Mo), True)
        Dim dtOnWay As DataTable = DC.GetTable(SQL_OnWay_V2(Ye, Mo), True)
        Dim dtLocalOut As DataTable = DC.GetTable(SQL_Local_Out(), True)
        Dim dtInOut As DataTable = DC.GetTable(SQL_In_Out(), True)
        Dim dtInv As DataTable = DC.GetTable(SQL_Inv(), True)

        Dim dtNotInvoicedQty_Lm As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty(LM_Ye, LM_Mo), True)
        Dim dtInvoiced As DataTable = DC.GetTable(SQL_Invoiced(), True)
        Dim dtNotInvoicedQty As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty(Ye, Mo), True)

        Dim dtPrice As DataTable = DC.GetTable(SQL_Get_Price(), True)
        Dim dtOldPrice As DataTable = DC.GetTable(SQL_Get_OldPrice(), True)

        Dim dtNotPay_Lm As DataTable = DC.GetTable(SQL_NotPay_Lm(), True)
        Dim dtPay As DataTable = DC.GetTable(SQL_Pay(), True)
        Dim dtNotPay As DataTable = DC.GetTable(SQL_NotPay(), True)
        Dim dtWarrent_Punish As DataTable = DC.GetTable(SQL_Warrent_Punish(), True)
        Dim dtWarrent_Punish_Kou As DataTable = DC.GetTable(SQL_Warrent_Punish_Kou(), True)

        Dim dtInOut_Accu As DataTable = DC.GetTable(SQL_In_Out_Accu(), True)
        Dim dtInvoiced_Accu As DataTable = DC.GetTable(SQL_Invoiced_Accu(), True)
        Dim dtPay_Accu As DataTable = DC.GetTable(SQL_Pay_Accu(), True)
        Dim dtWarrent_Punish_Accu As DataTable = DC.GetTable(SQL_Warrent_Punish_Accu(), True)
        Dim dtWarrent_Punish_Kou_Accu As DataTable = DC.GetTable(SQL_Warrent_Punish_Kou_Accu(), True)

        ' Top 0 returns no rows, only a schema, so this gives an empty table with the report's
        ' columns. A literal 0 makes a column integer-typed and 0.0 makes it a decimal type, which
        ' keeps quantity columns separate from money columns.
        Dim dt As DataTable = DC.GetTable("Select Top 0 0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID, ''" + _
        " As 名称,'' As 编码, '' As 客户图号,'' As 版本, 0 As 上月结余,0 As 公司出库, 0 As 配套入库,0 As 不合格入库, 0 As 配套出库," + _
        " 0 As 备品出库, 0 As 零售出库, 0 As [0公里],0 As 三包, 0 As 其它, 0 As 本月结余, 0 As 合格结余, 0 As 不合格结余,0 As 在途," + _
        " 0 As 结算上月结余, 0 As 结算本月入库, 0 As 结算数量, 0 As 本月退件, 0 As 结算本月结余, 0.0 As 应收款上月结余, 0.0 As 本月票额," + _
        " 0.0 As 转账, 0.0 as 承兑, 0.0 As 三包罚款, 0.0 As 应收款本月结余," + _
        "0.0 As 累计入库, 0.0 As 累计出库, " + _
        "  0.0 As 累计结算数量, 0.0 As 累计结算金额汇总, 0.0 As 累计回款, 0.0 As 累计三包  ", True)

        ' The same eight quantity tables feed the site list, the version list and the per-site
        ' version list, so a pair gets a row only if it shows up in at least one of them.
        Dim CF_ID_List As List(Of Long) = GetCFList(New DataTable() {dtInv_Lm, dtOnWay_Lm, dtInOut_Accu, _
                    dtInv, dtOnWay, dtNotInvoicedQty_Lm, dtInvoiced_Accu, dtNotInvoicedQty})
        Dim PS_ID_List As List(Of Long) = GetPSList(New DataTable() {dtInv_Lm, dtOnWay_Lm, dtInOut_Accu, _
                    dtInv, dtOnWay, dtNotInvoicedQty_Lm, dtInvoiced_Accu, dtNotInvoicedQty})

        ' Product and program details for every candidate pair are loaded in one query using IN
        ' lists, so the loop can usually avoid a database call per row.
        Dim dt_PS As DataTable = DC.GetTable("Select Cu_Pm.CF_ID, Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version " + _
                   " From PS_Version " + _
                " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " + _
                " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " + _
                " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " + _
                " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " + _
                " Where PS_Version.PS_ID In " + DC.SQL_Get_List_For_In(PS_ID_List) + _
                " And Cu_Pm.CF_ID In " + DC.SQL_Get_List_For_In(CF_ID_List), True)

        ' Lets the UI handle pending messages after the long run of queries and before the row
        ' loop.
        Application.DoEvents()
        Dim PS_ID As Long
        Dim Product_ID As Integer
        For Each CF_ID As Long In CF_ID_List
            Dim PS_ID_List_CF As List(Of Long) = GetCF_PSList(CF_ID, New DataTable() {dtInv_Lm, dtOnWay_Lm, dtInOut_Accu, _
                    dtInv, dtOnWay, dtNotInvoicedQty_Lm, dtInvoiced_Accu, dtNotInvoicedQty})

            ' Loaded once per site, because only its Chinese name is needed and that name is the
            ' same for each version row.
            Dim C1Pm As ERP.t_Customer_Facility = New t_Customer_Facility(CF_ID)
            For Each PS_ID In PS_ID_List_CF

                Dim NewRow As DataRow = dt.NewRow
                ' The match is by CF_ID and PS_ID, so when a version sits under several programs the
                ' first row found for this site is used.
                Dim Pm_PD_Rows() As DataRow = dt_PS.Select("CF_ID=" & CF_ID & " And PS_ID=" & PS_ID)
                Dim Pm_PD As DataRow = If(Pm_PD_Rows.Length > 0, Pm_PD_Rows(0), Nothing)
                If Pm_PD IsNot Nothing Then
                    NewRow.Item("CF_ID") = CF_ID
                    NewRow.Item("客户") = C1Pm.f_CF_Chinese_Name
                    NewRow.Item("项目") = Pm_PD.Item("Program_Name")
                    NewRow.Item("No") = Pm_PD.Item("NO")
                    NewRow.Item("Product_ID") = Pm_PD.Item("Product_ID")
                    NewRow.Item("PS_ID") = PS_ID
                    NewRow.Item("名称") = Pm_PD.Item("Product_Chinese_Name")
                    NewRow.Item("编码") = Pm_PD.Item("Abb")
                    NewRow.Item("客户图号") = Pm_PD.Item("Product_PartNo")
                    NewRow.Item("版本") = Pm_PD.Item("PS_Version")
                Else
                    ' This branch runs when the pair has no program link in dt_PS. Details come
                    ' from the version object instead, and the No column is left DBNull.
                    Dim PS As ERP.t_Ps_Version = New t_Ps_Version(PS_ID)
                    NewRow.Item("CF_ID") = CF_ID
                    NewRow.Item("客户") = C1Pm.f_CF_Chinese_Name
                    NewRow.Item("项目") = PS.Product.Program.f_Program_Name
                    NewRow.Item("Product_ID") = PS.f_Product_ID
                    NewRow.Item("PS_ID") = PS_ID
                    NewRow.Item("名称") = PS.Product.f_Product_Chinese_Name
                    NewRow.Item("编码") = PS.Product.f_Abb
                    NewRow.Item("客户图号") = PS.Product.f_Product_PartNo
                    NewRow.Item("版本") = PS.f_PS_Version
                End If

                ' Read back from the row so both branches give the same value for the price
                ' lookup.
                Product_ID = CInt(NewRow.Item("Product_ID"))

                Dim LastM_OnWay As Decimal = Isnull(Find_In_Table(dtOnWay_Lm, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)
                Dim LastM_Inv As Decimal = Isnull(Find_In_Table(dtInv_Lm, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)
                ' Opening balance is last month's on-way quantity plus last month's stock. For
                ' example, 20 on-way plus 80 in stock gives 100.
                NewRow.Item("上月结余") = LastM_OnWay + LastM_Inv

                NewRow.Item("公司出库") = Find_In_Table(dtLocalOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")


                Dim OutQty_In As Decimal = Isnull(Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetIn"), 0)
                Dim OnWay As Decimal = Isnull(Find_In_Table(dtOnWay, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)
                ' Received quantity is adjusted for goods in transit. For example, SetIn 100, last
                ' month on-way 20 and this month on-way 30 gives (100 - 20) + 30 = 110.
                NewRow.Item("配套入库") = (OutQty_In - LastM_OnWay) + OnWay

                ' Lookups with no matching row are stored as returned, and CleanZero runs over
                ' these columns after the loop.
                NewRow.Item("不合格入库") = Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGIn")
                NewRow.Item("配套出库") = Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut")
                NewRow.Item("备品出库") = Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "BackOut")
                NewRow.Item("零售出库") = Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "RetailOut")
                NewRow.Item("0公里") = Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGOut")
                NewRow.Item("三包") = Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "WarrantIn")
                NewRow.Item("其它") = Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "OtherOut")
                NewRow.Item("合格结余") = Find_In_Table(dtInv, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "GoodQty")
                NewRow.Item("不合格结余") = Find_In_Table(dtInv, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGQty")
                NewRow.Item("在途") = Find_In_Table(dtOnWay, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")

                ' Closing balance adds good stock, rejected stock and on-way, with each missing
                ' value counted as 0. For example, 50 + 5 + 10 gives 65.
                NewRow.Item("本月结余") = Isnull(NewRow.Item("合格结余"), 0) + Isnull(NewRow.Item("不合格结余"), 0) + Isnull(NewRow.Item("在途"), 0)


                Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)


                ' The opening balance for settlement is last month's not-invoiced quantity for
                ' this pair.
                NewRow.Item("结算上月结余") = Find_In_Table(dtNotInvoicedQty_Lm, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")

                ' When spare-part output is null, the set-output value is copied as it is, so the
                ' cell stays null if both are missing. Otherwise the two are added with nulls as
                ' 0, for example 50 + 5 = 55.
                If IsDBNull(NewRow.Item("备品出库")) Then
                    NewRow.Item("结算本月入库") = NewRow.Item("配套出库")
                Else
                    NewRow.Item("结算本月入库") = Isnull(NewRow.Item("配套出库"), 0) + Isnull(NewRow.Item("备品出库"), 0)
                End If

                NewRow.Item("结算数量") = Find_In_Table(dtInvoiced, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedQty")
                ' Returns for the month are taken to equal the rejected-goods receipt.
                NewRow.Item("本月退件") = NewRow.Item("不合格入库")
                NewRow.Item("结算本月结余") = Find_In_Table(dtNotInvoicedQty, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")

                ' From here, money figures are keyed by site only, so the same amount repeats on
                ' every version row of that site. Adding the column up across rows counts it once
                ' per row.
                NewRow.Item("应收款上月结余") = Find_In_Table(dtNotPay_Lm, "CF_ID", New Object() {CF_ID}, "LeftPay")

                ' This is a sum over all of the site's invoiced rows, not one looked-up value,
                ' because dtInvoiced has a row per version.
                NewRow.Item("本月票额") = Find_In_Table_Compute(dtInvoiced, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedValue)")

                NewRow.Item("转账") = Find_In_Table(dtPay, "CF_ID", New Object() {CF_ID}, "Cash")
                NewRow.Item("承兑") = Find_In_Table(dtPay, "CF_ID", New Object() {CF_ID}, "Acceptance")


                NewRow.Item("三包罚款") = Find_In_Table(dtWarrent_Punish, "CF_ID", New Object() {CF_ID}, "InvoicedValue")
                ' The deduction table's value is combined with the penalty found just above
                ' through PlusNullable, and the result is formatted to two decimals.
                NewRow.Item("三包罚款") = FormatDot2(PlusNullable(NewRow.Item("三包罚款"), Find_In_Table(dtWarrent_Punish_Kou, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))


                NewRow.Item("应收款本月结余") = Find_In_Table(dtNotPay, "CF_ID", New Object() {CF_ID}, "LeftPay")


                NewRow.Item("累计入库") = Find_In_Table(dtInOut_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetIn")
                ' Kept in a variable so its null check and its use in the sum share a single
                ' lookup.
                Dim BackOut_Q As Object = Find_In_Table(dtInOut_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "BackOut")
                ' This follows the same rule as the monthly settlement input: the total is SetOut
                ' alone when BackOut is null, and otherwise SetOut plus BackOut with nulls as 0.
                If IsDBNull(BackOut_Q) Then
                    NewRow.Item("累计出库") = Find_In_Table(dtInOut_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut")
                Else
                    NewRow.Item("累计出库") = Isnull(Find_In_Table(dtInOut_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut"), 0) + Isnull(BackOut_Q, 0)
                End If


                NewRow.Item("累计结算数量") = Find_In_Table(dtInvoiced_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedQty")
                ' This is summed over every version of the site, matching the site-level monthly
                ' invoiced amount above.
                NewRow.Item("累计结算金额汇总") = Find_In_Table_Compute(dtInvoiced_Accu, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedValue)")
                NewRow.Item("累计回款") = Find_In_Table(dtPay_Accu, "CF_ID", New Object() {CF_ID}, "Pay")
                NewRow.Item("累计三包") = Find_In_Table(dtWarrent_Punish_Accu, "CF_ID", New Object() {CF_ID}, "InvoicedValue")
                ' The running penalty total adds the accumulated deduction amount in the same way
                ' as the monthly figure.
                NewRow.Item("累计三包") = FormatDot2(PlusNullable(NewRow.Item("累计三包"), Find_In_Table(dtWarrent_Punish_Kou_Accu, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))

                dt.Rows.Add(NewRow)

            Next

        Next

        ' This runs once, after every row has been added, over the listed columns only.
        CleanZero(dt, "公司出库,配套入库,不合格入库,配套出库,备品出库,零售出库,0公里,三包,其它," + _
                  "不合格结余,在途,单价含税,库存金额(75%),结算本月入库,本月退件,结余金额,本月出库金额,累计出库,累计入库")
        Return dt


    End Function

    ''' <summary>
    ''' Uses only the current price table, keyed by site and version. The batch price is tried
    ''' first, and the spare-part price is used when the batch price is missing or its magnitude is
    ''' below 0.0001. The result is 0 when both are missing.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As Decimal

        Dim Price As Decimal = Isnull(Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)

        If Math.Abs(Price) < 0.0001 Then
            Price = Isnull(Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
        End If

        Return Price

    End Function


    ''' <summary>
    ''' Steps through eight lookups and stops at the first price whose magnitude is at least 0.001.
    ''' The order is: batch price, then spare price, in the current table and then the old table,
    ''' all keyed by site and version; then the same four keyed by site and product. It returns 0
    ''' when none is found.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal Product_ID As Integer) As Decimal

        Dim Price As Decimal = Isnull(Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)

        If Math.Abs(Price) < 0.001 Then
            Price = Isnull(Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
            If Math.Abs(Price) < 0.001 Then
                Price = Isnull(Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
                If Math.Abs(Price) < 0.001 Then
                    Price = Isnull(Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
                    If Math.Abs(Price) < 0.001 Then
                        Price = Isnull(Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                        If Math.Abs(Price) < 0.001 Then
                            Price = Isnull(Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                            If Math.Abs(Price) < 0.001 Then
                                Price = Isnull(Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                                If Math.Abs(Price) < 0.001 Then
                                    Price = Isnull(Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)

                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return Price

    End Function

    ''' <summary>
    ''' Same eight-step fallback, except the spare-part price is tried before the batch price at
    ''' each stage. Most steps treat a magnitude below 0.0001 as missing.
    ''' </summary>
    Private Function Get_PS_Price_Back(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal Product_ID As Integer) As Decimal

        Dim Price As Decimal = Isnull(Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)

        If Math.Abs(Price) < 0.0001 Then
            Price = Isnull(Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)

            If Math.Abs(Price) < 0.0001 Then
                Price = Isnull(Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)

                If Math.Abs(Price) < 0.0001 Then
                    Price = Isnull(Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
                    If Math.Abs(Price) < 0.001 Then
                        Price = Isnull(Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                        If Math.Abs(Price) < 0.0001 Then
                            Price = Isnull(Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                            If Math.Abs(Price) < 0.0001 Then
                                Price = Isnull(Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                                If Math.Abs(Price) < 0.0001 Then
                                    Price = Isnull(Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)

                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return Price

    End Function

    ''' <summary>
    ''' Adds up good stock and on-way quantity for one site, each times the fallback unit price and
    ''' 0.75. For example, 10 good units at 20 gives 150. Both tables must carry PS_ID and
    ''' Product_ID columns.
    ''' </summary>
    Private Function Cal_Inv_Value_90P_CF(ByVal CF_ID As Integer, ByVal dtInv As DataTable, ByVal dtOnWay As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal

        ' The filter text is built from the numeric id, so no quoting is needed.
        Dim Rows() As DataRow = dtInv.Select("CF_ID=" & CF_ID)
        Dim Value As Decimal = 0
        For i As Integer = 0 To Rows.Length - 1
            Dim PS_ID As Long = CLng(Rows(i).Item("PS_ID"))
            Dim Product_ID As Integer = CInt(Rows(i).Item("Product_ID"))

            Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)

            ' Rejected stock is not counted; only GoodQty is valued.
            Dim V As Decimal = Rows(i).Item("GoodQty") * Price * 0.75
            Value += V
        Next

        Dim Rows1() As DataRow = dtOnWay.Select("CF_ID=" & CF_ID)
        For i As Integer = 0 To Rows1.Length - 1
            Dim PS_ID As Long = CLng(Rows1(i).Item("PS_ID"))
            Dim Product_ID As Integer = CInt(Rows1(i).Item("Product_ID"))

            Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)

            Dim V As Decimal = Rows1(i).Item("Qty") * Price * 0.75
            Value += V
        Next

        ' Formatting rounds the total to at most two decimals, and the Decimal return type then
        ' converts the text back to a number.
        Return Format(Value, "###,###,###,###,###,##0.##")


    End Function

    ''' <summary>
    ''' 计算已结算应收款，没有回款
    ''' </summary>
    Private Function Cal_Invoiced_Value_Not_Pay(ByVal CF_ID As Integer, ByVal dtNotInvoice As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal

        Dim Rows() As DataRow = dtNotInvoice.Select("CF_ID=" & CF_ID)
        Dim Value As Decimal = 0
        For i As Integer = 0 To Rows.Length - 1
            Dim PS_ID As Long = CLng(Rows(i).Item("PS_ID"))
            Dim Product_ID As Integer = CInt(Rows(i).Item("Product_ID"))

            Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)

            ' The price comes from the same eight-step fallback as stock valuation, so an item
            ' with no price anywhere adds 0.
            Dim V As Decimal = Rows(i).Item("Qty") * Price

            Value += V
        Next

        Return Format(Value, "###,###,###,###,###,##0.##")


    End Function


End Class
