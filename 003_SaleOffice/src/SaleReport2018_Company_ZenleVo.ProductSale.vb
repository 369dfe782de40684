' Builds the sales statistics tables for one report month. Real_Time_Stat_Sale_Q stores the
' requested year and month in the shared Ye and Mo fields before any query text is produced. It
' loads every source table once, then fills one row for each pair of customer facility (CF_ID) and
' product version (PS_ID) by looking up values in memory. Is_AW_CF, Get_AW_CF_Date and Is_AW_CF_Lm
' read Ye and Mo against dtAW_CF, so they reflect whichever month was set last.
' Real_Time_Stat_Sale_Total_Filter_Currency rolls detail rows of one currency up to one row per
' facility, and Get_PS_Price resolves a tax-inclusive price through a chain of fallback lookups.
Imports DataControl.DC
Imports DataControl
Imports ERP
Imports System.Data.OleDb
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports C1.C1Excel
Imports C1.Win.C1Ribbon
Imports RALDATECComm
Imports Shbcom
Imports System.Drawing.Printing
Imports C1.Win.C1Input
Partial Public Class SaleReport2018_Company_ZenleVo
    ''' <summary>
    ''' Stores the caller's table reference in dtMR; the rows are not copied, so later changes
    ''' through either reference are seen by both.
    ''' </summary>
    Friend Sub Set_dtProduct(ByVal dtProduct As DataTable)
        dtMR = dtProduct
    End Sub

    ''' <summary>
    ''' Builds one summary row per customer facility from the detail rows of currency C. The
    ''' facility list comes from theBu, or from iBuList when it is given. Summed columns, copied
    ''' columns and cleanup columns all come from the column lists on SaleReport2018_AW.
    ''' </summary>
    Public Function Real_Time_Stat_Sale_Total_Filter_Currency(ByVal dtDetail As DataTable, ByVal C As ERP.t_Currency, Optional ByVal iBuList As List(Of Bu) = Nothing) As DataTable
        ' Keeps only detail rows whose Currency equals the currency's ID and keeps their original
        ' order, so the first-row lookup further down depends on that order.
        Dim dtDetail_SameCurrency As DataTable = DC.SelectTable_OriginalOrder(dtDetail, "Currency= " & C.f_CID)
        Dim sqlSelectCF As String = "Select Customer_Facility.* From Customer_Facility " & _
         " Inner Join Bu_Customer On Customer_Facility.Customer_ID=Bu_Customer.Customer_ID " & _
          " Inner Join Customer On Customer.Customer_ID=Customer_Facility.Customer_ID " & _
          " Where Bu_Customer.Bu_ID= " & theBu.ID & _
          " Order By Bu_Customer.Customer_ID"
        ' A supplied Bu list replaces the single theBu filter entirely; theBu is not added to the
        ' IN list.
        If iBuList IsNot Nothing Then
            Dim sSql_Bu_ID_In As String = ""
            sSql_Bu_ID_In = DC.LinkUpString(iBuList, "ID")
            sqlSelectCF = "Select Customer_Facility.* From Customer_Facility " & _
             " Inner Join Bu_Customer On Customer_Facility.Customer_ID=Bu_Customer.Customer_ID " & _
              " Inner Join Customer On Customer.Customer_ID=Customer_Facility.Customer_ID " & _
              " Where Bu_Customer.Bu_ID In (" & sSql_Bu_ID_In & ")" & _
              " Order By Bu_Customer.Customer_ID"
        End If
        Dim dtCF As DataTable = GetTable(sqlSelectCF, True)
        ' Taking distinct IDs means a facility linked to several Bu rows, or with several joined
        ' rows, still gets exactly one summary row.
        Dim dtCF_ID As List(Of Long) = DC.Get_Distinct_Long_IDs(dtCF, "CF_ID")
        ' The table returned by SQL_Get_Main_CF supplies the result's columns; rows are added only
        ' by the loop below.
        Dim dtSale_Total As DataTable = GetTable(SQL_Get_Main_CF(), True)

        For iRow As Integer = 0 To dtCF_ID.Count - 1
            Dim CF_ID As Long = dtCF_ID.Item(iRow)
            Dim Rcf As New t_Customer_Facility
            Dim bR As Boolean = Rcf.IDExistAndFill(CF_ID)
            ' A facility ID that IDExistAndFill cannot load is skipped and produces no row.
            If bR = False Then Continue For
            Dim drSum As DataRow = dtSale_Total.NewRow
            drSum("Customer_ID") = Rcf.f_Customer_ID
            drSum("客户集团") = Rcf.Customer.Show_Name
            drSum("CF_ID") = CF_ID
            drSum("客户") = Rcf.f_CF_Chinese_Name
            ' Sums the listed columns over every same-currency detail row with this CF_ID into
            ' drSum.
            DC.GroupSum(drSum, dtDetail_SameCurrency, "CF_ID=" & CF_ID, SaleReport2018_AW.GroupSumCols)
            ' The first matching detail row supplies the non-summed columns; when the facility has
            ' no detail row in this currency, only the IDs, names and sums are set.
            Dim rowFind As DataRow = Find_In_Table_First_Row(dtDetail_SameCurrency, "CF_ID", CF_ID)
            If rowFind IsNot Nothing Then
                CopyRow_Part(rowFind, drSum, SaleReport2018_AW.CF_SpecialCols)
            End If
            dtSale_Total.Rows.Add(drSum)
        Next
        ' Zero clearing runs before empty-row removal, so zeros in the listed columns become
        ' blanks before rows are tested for emptiness.
        CleanZero(dtSale_Total, SaleReport2018_AW.CleanZeroCols)
        RemoveEmptyRows(dtSale_Total, SaleReport2018_AW.RemoveEmptyRowsCols)
        Return dtSale_Total
    End Function
    ''' <summary>
    ''' Returns True when dtAW_CF holds a row for this facility whose StartMonth is null or falls on
    ''' or before the first day of the report month; returns False when the table has not been
    ''' loaded. The date text is built as Ye-Mo-1 without zero padding.
    ''' </summary>
    Public Function Is_AW_CF(ByVal CF_ID As Integer) As Boolean
        If dtAW_CF Is Nothing Then Return False
        Dim dNow As New DateTime(Ye, Mo, 1)
        Dim ra As DataRow() = dtAW_CF.Select("CF_ID=" & CF_ID & " And (StartMonth Is null Or StartMonth<='" & Ye & "-" & Mo & "-1')")
        If ra.Length >= 1 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Returns the StartMonth of the first dtAW_CF row for the facility, ignoring the report month.
    ''' It gives DateTime.MinValue when StartMonth is null and DateTime.MaxValue when there is no
    ''' table or no row. A start-date comparison therefore treats a null start as always active and
    ''' a missing facility as never active.
    ''' </summary>
    Public Function Get_AW_CF_Date(ByVal CF_ID As Integer) As DateTime
        If dtAW_CF Is Nothing Then Return DateTime.MaxValue
        Dim dNow As New DateTime(Ye, Mo, 1)
        Dim ra As DataRow() = dtAW_CF.Select("CF_ID=" & CF_ID)
        If ra.Length >= 1 Then
            Return DC.Isnull(ra(0)("StartMonth"), DateTime.MinValue)
        Else
            Return DateTime.MaxValue
        End If
    End Function
    ''' <summary>
    ''' Same test as Is_AW_CF, but against the month before the report month as given by GetLM_Ye
    ''' and GetLM_Mo.
    ''' </summary>
    Public Function Is_AW_CF_Lm(ByVal CF_ID As Integer) As Boolean
        If dtAW_CF Is Nothing Then Return False
        Dim dNow As New DateTime(Ye, Mo, 1)
        Dim Lm_Ye As Integer = GetLM_Ye(dNow)
        Dim Lm_Mo As Integer = GetLM_Mo(dNow)
        Dim ra As DataRow() = dtAW_CF.Select("CF_ID=" & CF_ID & " And (StartMonth Is Null Or (StartMonth<='" & Lm_Ye & "-" & Lm_Mo & "-1'))")
        If ra.Length >= 1 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Blanks the seven price and amount columns only when Cal_All_Col is False; with the default
    ''' True the row is unchanged. The row must contain all seven columns.
    ''' </summary>
    Public Shared Sub Block_Price_Cols(ByVal dr As DataRow, Optional ByVal Cal_All_Col As Boolean = True)
        If Cal_All_Col = False Then
            dr("含税单价") = DBNull.Value
            dr("库存金额") = DBNull.Value
            dr("库存金额汇总") = DBNull.Value
            dr("金额") = DBNull.Value
            dr("结余金额") = DBNull.Value
            dr("结余金额汇总") = DBNull.Value
            dr("本月出库金额") = DBNull.Value
        End If
    End Sub

    ''' <summary>
    ''' Builds the monthly quantity, settlement and receivable report for the given year and month.
    ''' Each source table is queried once, and every value is then looked up in memory by CF_ID and
    ''' PS_ID, or by CF_ID alone.
    ''' </summary>
    Public Function Real_Time_Stat_Sale_Q(ByVal _Ye As Integer, ByVal _Mo As Integer) As DataTable
        ' Clears the status label, if one is attached, before the long run of queries.
        If lbl IsNot Nothing Then
            lbl.Text = ""
        End If

        ' Ye and Mo must be assigned before anything below runs, because the AW helpers and
        ' everything computed from them read these fields.
        Ye = _Ye
        Mo = _Mo

        ' Last month is derived from the first day of the report month, so both year and month
        ' come from the same calculation.
        Dim Lm_Ye As Integer = GetLM_Ye(New DateTime(Ye, Mo, 1))
        Dim Lm_Mo As Integer = GetLM_Mo(New DateTime(Ye, Mo, 1))
        Dim dtInv_Lm As DataTable = GetTable(SQL_Inv_Lm, True)
        Dim dtOnWay_LM As DataTable = GetTable(SQL_OnWay_V2(Lm_Ye, Lm_Mo), True)
        Dim dtOnway As DataTable = GetTable(SQL_OnWay_V2(Ye, Mo), True)
        '! 公司出库
        Dim dtLocalOut As DataTable = GetTable(SQL_Local_Out, True)
        Dim dtInOut As DataTable = GetTable(SQL_In_Out, True)
        Dim dtInv As DataTable = GetTable(SQL_Inv, True)
        Dim dtNotInvoiced_LM As DataTable = GetTable(SQL_Not_Invoiced_Qty(Lm_Ye, Lm_Mo), True)
        Dim dtInvoiced As DataTable = GetTable(SQL_Invoiced, True)
        Dim dtNotInvoiced As DataTable = GetTable(SQL_Not_Invoiced_Qty(Ye, Mo), True)
        Dim dtPrice As DataTable = GetTable(SQL_Get_Price, True)
        Dim dtOldPrice As DataTable = GetTable(SQL_Get_OldPrice, True)
        Dim dtNotPay_LM As DataTable = GetTable(SQL_NotPay_Lm, True)
        Dim dtPay As DataTable = GetTable(SQL_Pay, True)
        Dim dtNotPay As DataTable = GetTable(SQL_NotPay, True)
        Dim dtWarrent_Punish As DataTable = GetTable(SQL_Warrent_Punish, True)
        Dim dtWarrent_Punish_Kou As DataTable = GetTable(SQL_Warrent_Punish_Kou, True)
        Dim dtInOut_Accu As DataTable = GetTable(SQL_In_Out_Accu, True)
        Dim dtInvoiced_Accu As DataTable = GetTable(SQL_Invoiced_Accu, True)
        Dim dtPay_Accu As DataTable = GetTable(SQL_Pay_Accu, True)
        Dim dtWarrent_Punish_Accu As DataTable = GetTable(SQL_Warrent_Punish_Accu, True)
        Dim dtWarrent_Punish_Kou_Accu As DataTable = GetTable(SQL_Warrent_Punish_Kou_Accu, True)
        ' Top 0 returns no rows but defines the result columns. Whole-number literals (0) give
        ' quantity columns, and 0.0 literals give columns that hold decimal amounts.
        Dim Sale_Total As DataTable = GetTable("Select Top 0 0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本, 0 As 上月结余,0 As 公司出库, 0 As 配套入库, 0 As 不合格入库, 0 As 配套出库, 0 As 备品出库, 0 As 客户退件,0 As 客户提取小计,0.0 As 客户提取金额小计, 0 As 零售出库, 0 As [0公里], 0 As 三包, 0 As 其它, 0 As 本月结余, 0 As 合格结余, 0 As 不合格结余,0 As 在途, 0 As 结算上月结余, 0 As 结算本月入库, 0 As 结算数量, 0 As 本月退件, 0 As 结算本月结余, 0.0 As 应收款上月结余, 0.0 As 本月票额, 0.0 As 转账, 0.0 as 承兑, 0.0 As 三包罚款, 0.0 As 应收款本月结余,0.0 As 累计入库, 0.0 As 累计出库,  0.0 As 累计结算数量, 0.0 As 累计结算金额汇总, 0.0 As 累计回款, 0.0 As 累计三包  ", True)
        ' Only pairs that appear in one of these eight tables get a row. Values in dtLocalOut,
        ' dtInOut, dtPay and the other tables are looked up for those pairs but never create a row
        ' by themselves.
        Dim lCF_ID As List(Of Long) = GetCFList(New DataTable() {dtInv_Lm, dtOnWay_LM, dtInOut_Accu, dtInv, dtOnway, dtNotInvoiced_LM, dtInvoiced_Accu, dtNotInvoiced})
        Dim lPS_ID As List(Of Long) = GetPSList(New DataTable() {dtInv_Lm, dtOnWay_LM, dtInOut_Accu, dtInv, dtOnway, dtNotInvoiced_LM, dtInvoiced_Accu, dtNotInvoiced})
        ' Reads descriptive data for all listed versions in one query, restricted to programs
        ' linked to the listed facilities. Later lookups match on PS_ID only, so the first program
        ' row found for a version is used for every facility.
        Dim dtOther As DataTable = GetTable("Select Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version " &
                                  " From PS_Version " &
                                  " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " &
                                  " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " &
                                  " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " &
                                  " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " &
                                  " Where PS_Version.PS_ID In " & SQL_Get_List_For_In(lPS_ID) & _
                                              " And Cu_Pm.CF_ID In " & SQL_Get_List_For_In(lCF_ID), True)
        ' Lets the UI process pending messages after the batch of queries and before the
        ' row-building loop.
        Application.DoEvents()

        For Each CF_ID As Long In lCF_ID
            ' Limits the inner loop to versions that actually occur for this facility in the eight
            ' source tables.
            Dim lPS_ID_CF As List(Of Long) = GetCF_PSList(CInt(CF_ID), New DataTable() {dtInv_Lm, dtOnWay_LM, dtInOut_Accu, dtInv, dtOnway, dtNotInvoiced_LM, dtInvoiced_Accu, dtNotInvoiced})
            Dim rCF As New t_Customer_Facility(CF_ID)
            For Each PS_ID As Long In lPS_ID_CF
                Dim dr As DataRow = Sale_Total.NewRow
                Dim drOther As DataRow = Find_In_Table_First_Row(dtOther, "PS_ID", PS_ID)
                ' The else branch loads each missing version record individually; No is left unset
                ' there, because it comes only from Pm_PD.
                If drOther IsNot Nothing Then
                    dr("CF_ID") = CF_ID
                    dr("客户") = rCF.f_CF_Chinese_Name
                    dr("项目") = drOther("Program_Name")
                    dr("No") = drOther("NO")

                    dr("Product_ID") = drOther("Product_ID")
                    dr("PS_ID") = PS_ID
                    dr("名称") = drOther("Product_Chinese_Name")
                    dr("编码") = drOther("Abb")
                    dr("客户图号") = drOther("Product_PartNo")
                    dr("版本") = drOther("PS_Version")
                Else
                    Dim rPS As New t_Ps_Version(PS_ID)
                    dr("CF_ID") = CF_ID
                    dr("客户") = rCF.f_CF_Chinese_Name
                    dr("项目") = rPS.Product.Program.f_Program_Name
                    dr("Product_ID") = rPS.f_Product_ID
                    dr("PS_ID") = PS_ID
                    dr("名称") = rPS.Product.f_Product_Chinese_Name
                    dr("编码") = rPS.Product.f_Abb
                    dr("客户图号") = rPS.Product.f_Product_PartNo
                    dr("版本") = rPS.f_PS_Version
                End If
                ' Product_ID is kept for the product-level fallbacks in Get_PS_Price.
                Dim Product_ID As Integer = dr("Product_ID")

                '! 上月结余=在途+库存上月结余
                Dim Qty_OnWay_Lm As Decimal = DC.Isnull(DC.Find_In_Table(dtOnWay_LM, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)
                Dim Qty_Inv_Lm As Decimal = DC.Isnull(DC.Find_In_Table(dtInv_Lm, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)

                ' Missing values count as 0 here; for example, 5 in transit plus 20 in stock last
                ' month gives 25.
                dr("上月结余") = (Qty_OnWay_Lm + Qty_Inv_Lm)

                '! 公司出库
                dr("公司出库") = DC.Find_In_Table(dtLocalOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")

                '! 配套入库
                Dim Qty_InOut_SetOut As Decimal = DC.Isnull(DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetIn"), 0)
                ' Transit quantities adjust the set-in figure below: goods in transit last month
                ' are removed, and goods in transit this month are added.
                Dim Qty_OnWay As Decimal = DC.Isnull(DC.Find_In_Table(dtOnway, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)

                ' Example: SetIn 100, last month's transit 10 and this month's transit 15 give 100
                ' − 10 + 15 = 105, with missing values read as 0.
                dr("配套入库") = Qty_InOut_SetOut - Qty_OnWay_Lm + Qty_OnWay
                ' Raw lookups like this one, unlike the Isnull-wrapped ones, leave the cell as
                ' whatever Find_In_Table returns when no row matches.
                dr("不合格入库") = DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGIn")

                '! 配套出库
                dr("配套出库") = DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut")
                '! 备品出库
                dr("备品出库") = DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "BackOut")
                '! 零售出库
                dr("零售出库") = DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "RetailOut")
                '! 0 公里 ( dtInOut )
                dr("0公里") = DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGOut")
                '! 三包 (dtInOut)
                dr("三包") = DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "WarrantIn")
                '! 其它 (dtInOut)
                dr("其它") = DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "OtherOut")

                '! 合格结余
                dr("合格结余") = DC.Find_In_Table(dtInv, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "GoodQty")
                '! 不合格结余
                dr("不合格结余") = DC.Find_In_Table(dtInv, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGQty")

                '! 在途
                dr("在途") = DC.Find_In_Table(dtOnway, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
                '! 本月结余
                dr("本月结余") = DC.Isnull(dr("合格结余"), 0) + DC.Isnull(dr("不合格结余"), 0) + DC.Isnull(dr("在途"), 0)
                Dim PS_Price As Decimal
                PS_Price = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)

                '!结算上月结余
                dr("结算上月结余") = DC.Find_In_Table(dtNotInvoiced_LM, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
                '! 结算本月入库 = 配套出库 + 备品出库 
                If IsDBNull(dr("备品出库")) Then
                    ' When the spare-part value is null, the set-out value is copied as is and may
                    ' stay null. Otherwise nulls count as 0; for example, a null set-out and 4
                    ' spare parts give 4.
                    dr("结算本月入库") = dr("配套出库")
                Else
                    dr("结算本月入库") = DC.Isnull(dr("配套出库"), 0) + DC.Isnull(dr("备品出库"), 0)
                End If
                '! 结算数量
                dr("结算数量") = DC.Find_In_Table(dtInvoiced, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedQty")

                '! 本月退件
                dr("本月退件") = dr("不合格入库")
                '! 结算本月结余
                dr("结算本月结余") = DC.Find_In_Table(dtNotInvoiced, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")

                '应收款上月结余
                dr("应收款上月结余") = DC.Find_In_Table(dtNotPay_LM, "CF_ID", New Object() {CF_ID}, "LeftPay")
                '本月票额
                dr("本月票额") = DC.Find_In_Table_Compute(dtInvoiced, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedValue)")
                '转账
                dr("转账") = DC.Find_In_Table(dtPay, "CF_ID", New Object() {CF_ID}, "Cash")
                '承兑
                dr("承兑") = DC.Find_In_Table(dtPay, "CF_ID", New Object() {CF_ID}, "Acceptance")
                '三包罚款
                dr("三包罚款") = DC.Find_In_Table(dtWarrent_Punish, "CF_ID", New Object() {CF_ID}, "InvoicedValue")
                '抵减
                dr("三包罚款") = DC.FormatDot2(DC.PlusNullable(dr("三包罚款"), DC.Find_In_Table(dtWarrent_Punish_Kou, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))
                '应收款本月结余
                dr("应收款本月结余") = DC.Find_In_Table(dtNotPay, "CF_ID", New Object() {CF_ID}, "LeftPay")

                '累计入库
                dr("累计入库") = DC.Find_In_Table(dtInOut_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetIn")
                '累计出库 = 配套出库 + 备品出库
                Dim BackOutAccu = DC.Find_In_Table(dtInOut_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "BackOut")
                ' Same null rule as the monthly settlement input: with no accumulated spare-part
                ' value, the accumulated set-out is copied unchanged.
                If IsDBNull(BackOutAccu) Then
                    dr("累计出库") = DC.Find_In_Table(dtInOut_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut")
                Else
                    dr("累计出库") = DC.Isnull(DC.Find_In_Table(dtInOut_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut"), 0) + DC.Isnull(BackOutAccu, 0)
                End If
                '累计结算数量
                dr("累计结算数量") = DC.Find_In_Table(dtInvoiced_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedQty")
                '累计结算金额汇总
                dr("累计结算金额汇总") = DC.Find_In_Table_Compute(dtInvoiced_Accu, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedValue)")

                '累计回款
                dr("累计回款") = DC.Find_In_Table(dtPay_Accu, "CF_ID", New Object() {CF_ID}, "Pay")
                '累计三包
                dr("累计三包") = DC.Find_In_Table(dtWarrent_Punish_Accu, "CF_ID", New Object() {CF_ID}, "InvoicedValue")
                '抵减三包
                dr("累计三包") = DC.FormatDot2(DC.PlusNullable(dr("累计三包"), DC.Find_In_Table(dtWarrent_Punish_Kou_Accu, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))
                ' Receivable, invoice amount, payment and warranty columns are looked up by CF_ID
                ' alone, so every product row of one facility carries the same facility-level
                ' figures.
                Sale_Total.Rows.Add(dr)
            Next
        Next

        ' Only the listed columns have their zeros cleared. Opening and closing balances,
        ' good-stock balance and the money columns keep explicit zeros.
        DC.CleanZero(Sale_Total, "公司出库,配套入库,不合格入库,配套出库,备品出库,零售出库,0公里,三包,其它,不合格结余,在途,含税单价,库存金额,结算本月入库,本月退件,结余金额,本月出库金额,累计出库,累计入库")
        Return Sale_Total
    End Function
    ''' <summary>
    ''' Two-table-free variant: returns the bulk tax-inclusive price for the pair, and falls back to
    ''' the spare-part price when the bulk price is within 0.0001 of zero.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Dim Price As Decimal = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
        If Math.Abs(Price) < 0.0001 Then
            Price = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
        End If
        Get_PS_Price = Price
    End Function
    ''' <summary>
    ''' Tries up to eight lookups in a fixed order, treating any value within 0.001 of zero as
    ''' missing: current then old prices by version, then current then old prices by product, with
    ''' the bulk price before the spare-part price at each step. For example, current bulk 0,
    ''' current spare 0 and old bulk 12.5 return 12.5. If every lookup fails, the result is 0.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer,
                                  ByVal PS_ID As Integer, ByVal Product_ID As Integer) As Decimal

        Dim Price As Decimal = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
        If Math.Abs(Price) < 0.001 Then
            Price = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
            If Math.Abs(Price) < 0.001 Then
                Price = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
                If Math.Abs(Price) < 0.001 Then
                    Price = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
                    If Math.Abs(Price) < 0.001 Then
                        ' From here the match moves from the exact version to any row with the
                        ' same product for this facility.
                        Price = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                        If Math.Abs(Price) < 0.001 Then
                            Price = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                            If Math.Abs(Price) < 0.001 Then
                                Price = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                                If Math.Abs(Price) < 0.001 Then
                                    Price = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                                End If
                            End If
                        End If
                    End If

                End If
            End If
        End If
        Get_PS_Price = Price
    End Function
End Class
