' Builds the monthly sale statistics behind a company-level sales report. A single-product monthly
' ledger is assembled from a set of per-month SQL result tables, each matched to its month by the
' Y and M columns. A per-customer-facility total is produced by summing a detail table filtered by
' currency. The fields Ye and Mo set the month that the parameterless helpers test, and dtAW_CF
' holds the facility/StartMonth table behind the Is_AW_CF checks. dtMR holds the detail table, so
' Query_Basic_Data or Set_dtProduct must fill it before Load_Real_Time_Stat_Sale_Total reads it.
Imports System.Math
Imports DataControl.DC

Partial Public Class SaleReport2018_Company

    ''' <summary>
    ''' Returns one row per calendar month between StartDate and EndDate for one facility and
    ''' product version. Each column is looked up by year and month in separately queried tables.
    ''' Which sources feed the stock columns depends on whether Is_AW_CF holds for that month.
    ''' </summary>
    Public Function Real_Time_Stat_Sale_Single_Product(ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal StartDate As DateTime, ByVal EndDate As DateTime) As DataTable
        If lbl IsNot Nothing Then
            lbl.Text = ""
        End If


        Ye = _Ye
        Mo = _Mo

        Dim LM_Ye = GetLM_Ye(New DateTime(Ye, Mo, 1))
        Dim LM_Mo = GetLM_Mo(New DateTime(Ye, Mo, 1))

        ' Only the loop uses these month-boundary dates; the SQL builders below receive the
        ' original StartDate and EndDate. DateDiff by month counts month boundaries, so a range
        ' from mid-March to early May gives 2, and the loop produces three rows (Mar, Apr, May).
        Dim StartDate1 As DateTime = GetMonth_FirstDay(StartDate)
        Dim EndDate1 As DateTime = GetMonth_LastDay(EndDate)

        ' dtAW_CF must be loaded before the loop, because Is_AW_CF and Is_AW_CF_Lm return False
        ' while it is Nothing, which would send every month down the non-AW branches.
        Dim sSQL2 As String = SQL_Get_AW_CF()
        dtAW_CF = GetTable(sSQL2, True)

        ' Every query below returns rows keyed by Y and M. Find_In_Table later picks each month's
        ' value from them, and a month with no row yields whatever Find_In_Table returns for a
        ' miss.
        Dim sSQL As String = SQL_Inv(CF_ID, PS_ID, StartDate, EndDate)
        Dim dtInv = GetTable(sSQL, True)
        sSQL = SQL_OnWay_V2(CF_ID, PS_ID, StartDate, EndDate)
        Dim dtOnWay = GetTable(sSQL, True)

        sSQL = SQL_Local_Out(CF_ID, PS_ID, StartDate, EndDate)
        Dim dtLocalOut = GetTable(sSQL, True)

        sSQL = SQL_Local_Out_Accu_Before_AW_Start(CF_ID, PS_ID, StartDate, EndDate)
        Dim dtLocalOutAccu_Before_AW_Start = GetTable(sSQL, True)

        sSQL = SQL_Local_CF_Return(CF_ID, PS_ID, StartDate, EndDate)
        Dim dtLocal_CF_Return = GetTable(sSQL, True)

        sSQL = SQL_Local_AW_Return(CF_ID, PS_ID, StartDate, EndDate)
        Dim dtLocal_AW_Return = GetTable(sSQL, True)

        sSQL = SQL_In_Out(CF_ID, PS_ID, StartDate, EndDate)
        Dim dtIn_Out = GetTable(sSQL, True)

        Show_Process(theBu.Name + ".检索结算数据")
        sSQL = SQL_Not_Invoiced_Qty(CF_ID, PS_ID, StartDate, EndDate)
        Dim dtNot_Invoiced = GetTable(sSQL, True)

        sSQL = SQL_Sale_Adjust(CF_ID, PS_ID, StartDate, EndDate)
        Dim dtSale_Adjust = GetTable(sSQL, True)

        sSQL = SQL_Invoiced_Normal(CF_ID, PS_ID, StartDate, EndDate)
        Dim dtInvoiced_Normal = GetTable(sSQL, True)

        sSQL = SQL_Invoiced_Normal_Not(CF_ID, PS_ID, StartDate, EndDate)
        Dim dtInvoiced_Not = GetTable(sSQL, True)

        ' The query supplies the empty result schema with the Chinese column names; rows are only
        ' added inside the loop.
        Dim dtMain As DataTable = GetTable(SQL_Get_Main_Single_Product(), True)

        ' Lets the UI repaint the progress label before the month loop starts.
        Application.DoEvents()
        Show_Process(theBu.Name + ".计算合成查询报表")

        Dim PriceValue As Decimal = Current_PS_PR
        ' Divides the tax-inclusive price by 1.16, so a price of 116 gives 100.
        Dim PriceValueNoTax As Decimal = Current_PS_PR / 1.16 '增加不含税单价

        For mm As Long = 0 To DateDiff(DateInterval.Month, StartDate1, EndDate1)

            Dim dt As DateTime = DateAdd(DateInterval.Month, mm, StartDate1)
            Dim y As Integer = dt.Year
            Dim m As Integer = dt.Month

            Dim dr As DataRow = dtMain.NewRow
            dr("年") = y
            dr("月") = m

            ' These use the GetLM_Ye/GetLM_Mo year and month of dt, not dt itself. A missing row
            ' counts as 0 through Isnull, so the opening balance is never null when it is
            ' assigned.
            Dim iInv_LM_Qty As Decimal = Isnull(Find_In_Table(dtOnWay, "Y,M", {GetLM_Ye(dt), GetLM_Mo(dt)}, "OnWay"), 0)

            Dim iInv_LM_Inv As Decimal = Isnull(Find_In_Table(dtInv, "Y,M", {GetLM_Ye(dt), GetLM_Mo(dt)}, "Inv"), 0)

            ' If the check passes for the GetLM month, the opening balance is on-way plus
            ' inventory. If only the current month passes, it is on-way alone. If neither passes,
            ' both opening columns stay unassigned.
            If Is_AW_CF_Lm(CF_ID, y, m) Then
                dr("上月结余") = iInv_LM_Qty + iInv_LM_Inv
                dr("上月结余金额") = MutitudeNullable(dr("上月结余"), PriceValue * 1)
            Else
                If Is_AW_CF(CF_ID, y, m) Then
                    dr("上月结余") = iInv_LM_Qty
                    dr("上月结余金额") = MutitudeNullable(dr("上月结余"), PriceValue * 1)
                End If

            End If

            dr("公司出库") = Find_In_Table(dtLocalOut, "Y,M", {y, m}, "Qty")

            dr("配套入库") = Find_In_Table(dtIn_Out, "Y,M", {y, m}, "SetIn")

            dr("客户退件给公司") = Find_In_Table(dtLocal_CF_Return, "Y,M", {y, m}, "Qty")

            dr("外库退件给公司") = Find_In_Table(dtLocal_AW_Return, "Y,M", {y, m}, "Qty")

            ' PlusNullable combines the three cells, which may be DBNull when a source table has
            ' no row for the month.
            dr("本月入库小计") = PlusNullable(dr("公司出库"), dr("客户退件给公司"), dr("外库退件给公司"))
            dr("本月入库金额") = FormatDot2(MutitudeNullable(dr("本月入库小计"), PriceValue))

            dr("其它入库") = Find_In_Table(dtIn_Out, "Y,M", {y, m}, "OtherIn")

            ' For AW months the set outbound comes from dtIn_Out.SetOut. Otherwise it repeats the
            ' local outbound quantity already stored in 公司出库.
            If Is_AW_CF(CF_ID, y, m) Then
                dr("配套出库") = Find_In_Table(dtIn_Out, "Y,M", {y, m}, "SetOut")
            Else
                dr("配套出库") = Find_In_Table(dtLocalOut, "Y,M", {y, m}, "Qty")
            End If

            dr("备品出库") = Find_In_Table(dtIn_Out, "Y,M", {y, m}, "BackOut")

            If Is_AW_CF(CF_ID, y, m) Then
                ' Outside AW months the withdrawn customer returns equal the returns sent to the
                ' company, so both columns show the same value.
                dr("提取客户退件") = Find_In_Table(dtIn_Out, "Y,M", {y, m}, "NGIn")
            Else
                dr("提取客户退件") = dr("客户退件给公司")
            End If

            ' Nested PlusNullable because it is called here with two operands at a time.
            dr("客户提取小计") = PlusNullable(
                                                           PlusNullable(dr("配套出库"), dr("备品出库")), dr("提取客户退件"))
            dr("客户提取金额") = MutitudeNullable(dr("客户提取小计"), PriceValue)
            dr("零售出库") = Find_In_Table(dtIn_Out, "Y,M", {y, m}, "RetailOut")
            dr("组装分拆") = Find_In_Table(dtIn_Out, "Y,M", {y, m}, "ManuOut")
            dr("其它出库") = Find_In_Table(dtIn_Out, "Y,M", {y, m}, "OtherOut")

            ' Stock balances are filled only for AW months. The month-end total treats each
            ' missing part as 0: good 10, NG null, on-way 3 gives 13.
            If Is_AW_CF(CF_ID, y, m) Then
                dr("合格结余") = Find_In_Table(dtInv, "Y,M", {y, m}, "GoodQty")

                dr("不合格结余") = Find_In_Table(dtInv, "Y,M", {y, m}, "NGQty")

                dr("在途") = Find_In_Table(dtOnWay, "Y,M", {y, m}, "OnWay")
                dr("本月结余") = Isnull(dr("合格结余"), 0) + Isnull(dr("不合格结余"), 0) + Isnull(dr("在途"), 0)
            End If

            dr("含税单价") = PriceValue
            dr("不含税单价") = PriceValueNoTax

            '== 
            '== 2 结算数量
            '==
            dr("结算上月结余") = Find_In_Table(dtNot_Invoiced, "Y,M", {GetLM_Ye(dt), GetLM_Mo(dt)}, "NotInvoicedQty")
            ' Mirrors the customer withdrawal subtotal, so it inherits the Is_AW_CF choices made
            ' for 配套出库 and 提取客户退件.
            dr("结算本月入库") = dr("客户提取小计")
            dr("销售调整数量") = Find_In_Table(dtSale_Adjust, "Y,M", {y, m}, "Qty")
            dr("销售调整金额") = FormatDot2(Find_In_Table(dtSale_Adjust, "Y,M", {y, m}, "Value"))

            dr("结算数量") = Find_In_Table(dtInvoiced_Normal, "Y,M", {y, m}, "InvoicedQty")

            dr("结算金额") = Find_In_Table(dtInvoiced_Normal, "Y,M", {y, m}, "InvoicedValue")
            dr("其它发票金额") = Find_In_Table(dtInvoiced_Not, "Y,M", {y, m}, "InvoicedValue")
            dr("结算本月结余") = Find_In_Table(dtNot_Invoiced, "Y,M", {y, m}, "NotInvoicedQty")
            ' A null settlement balance counts as 0. The result is stored as a formatted string
            ' with thousand separators and up to two decimals, not as a number.
            dr("结余金额") = Format(Isnull(dr("结算本月结余"), 0) * PriceValue, "###,###,###,###,###,##0.##")

            ' Year-to-date figure: sums SetIn over rows with Y = y and M from 1 through m. For m =
            ' 4 it covers January to April of that year.
            dr("累计入库") = FormatDot0(Find_In_Table_Compute(dtIn_Out, "Y", {y}, "M", 1, m, "Sum(SetIn)"))
            '------- 累计出库包含配套出库和备品出库
            Dim iBackOut As Object = Find_In_Table_Compute(dtIn_Out, "Y", {y}, "M", 1, m, "Sum(BackOut)")
            ' When there is no BackOut sum, the cumulative outbound is the SetOut sum alone and
            ' may stay null. Otherwise both sums count, with nulls as 0: SetOut null and BackOut 5
            ' give 5.
            If IsDBNull(iBackOut) Then
                dr("累计出库") = FormatDot0(Find_In_Table_Compute(dtIn_Out, "Y", {y}, "M", 1, m, "Sum(SetOut)"))
            Else
                dr("累计出库") = FormatDot0(Isnull(Find_In_Table_Compute(dtIn_Out, "Y", {y}, "M", 1, m, "Sum(SetOut)"), 0) + Isnull(iBackOut, 0))
            End If
            dr("累计结算数量") = FormatDot0(Find_In_Table_Compute(dtInvoiced_Normal, "Y", {y}, "M", 1, m, "Sum(InvoicedQty)"))

            dtMain.Rows.Add(dr)
        Next

        Return dtMain

    End Function

    ''' <summary>
    ''' Writes the facility and product identity columns of a report row. It prefers the matching
    ''' PS_ID row of dtPS and otherwise loads a t_Ps_Version and its product objects. The fallback
    ''' path leaves the No column unassigned.
    ''' </summary>
    Private Sub Fill_Dr_Product(ByVal dr As DataRow, ByVal CF As ERP.t_Customer_Facility, ByVal Currency As Integer, ByVal dtPS As DataTable, ByVal PS_ID As Long)

        Dim drSel As DataRow = Find_In_Table_First_Row(dtPS, "PS_ID", PS_ID)

        If drSel IsNot Nothing Then

            dr("Customer_ID") = CF.f_Customer_ID
            dr("客户集团") = CF.Customer.Show_Name
            dr("CF_ID") = CF.IDValue
            dr("客户") = CF.f_CF_Chinese_Name
            dr("Currency") = Currency

            dr("项目") = drSel("Program_Name")
            dr("No") = drSel("NO")
            dr("Product_ID") = drSel("Product_ID")
            dr("PS_ID") = PS_ID

            dr("Item_ID") = drSel("Item_ID")
            dr("名称") = drSel("Product_Chinese_Name")
            dr("编码") = drSel("Abb")
            dr("客户图号") = drSel("Product_PartNo")
            dr("版本") = drSel("PS_Version")
        Else
            Dim PS As New ERP.t_Ps_Version(PS_ID)

            dr("Customer_ID") = CF.f_Customer_ID
            dr("客户集团") = CF.Customer.Show_Name
            dr("CF_ID") = CF.IDValue
            dr("客户") = CF.f_CF_Chinese_Name
            dr("Currency") = Currency

            dr("项目") = PS.Product.Program.f_Program_Name
            dr("Product_ID") = PS.f_Product_ID
            dr("PS_ID") = PS_ID

            dr("Item_ID") = PS.Product.f_Item_ID
            dr("名称") = PS.Product.f_Product_Chinese_Name
            dr("编码") = PS.Product.f_Abb
            dr("客户图号") = PS.Product.f_Product_PartNo
            dr("版本") = PS.f_PS_Version
        End If

    End Sub
    ''' <summary>
    ''' Sets Ye and Mo before running Real_Time_Stat_Sale, then keeps its result in dtMR for the
    ''' total loaders.
    ''' </summary>
    Private Sub Query_Basic_Data(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True)
        If lbl IsNot Nothing Then
            lbl.Text = ""
        End If

        Ye = _Ye
        Mo = _Mo

        Dim LM_Ye = GetLM_Ye(New DateTime(Ye, Mo, 1))
        Dim LM_Mo = GetLM_Mo(New DateTime(Ye, Mo, 1))

        Dim dt As DataTable = Real_Time_Stat_Sale(_Ye, _Mo, Cal_All_Cols)
        dtMR = dt

    End Sub
    Public Function Real_Time_Stat_Sale_Total(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        Query_Basic_Data(_Ye, _Mo, Cal_All_Cols)

        ' Uses ShowCurrency, and with no Bu list the facility list comes from iBu alone.
        Return Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, ShowCurrency, Nothing)
    End Function
    ''' <summary>
    ''' Does not re-query; it summarises whatever dtMR currently holds, so Query_Basic_Data or
    ''' Set_dtProduct must have run first.
    ''' </summary>
    Public Function Load_Real_Time_Stat_Sale_Total(Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        Return Real_Time_Stat_Sale_Total_Filter_Currency(dtMR, ShowCurrency, Nothing)
    End Function

    Friend Sub Set_dtProduct(ByVal dtProduct As DataTable)
        dtMR = dtProduct
    End Sub

    ''' <summary>
    ''' Produces one row per customer facility of the business unit. Numeric columns are summed from
    ''' the currency-filtered detail, and descriptive columns are copied from the first detail row
    ''' of that facility.
    ''' </summary>
    Public Function Real_Time_Stat_Sale_Total_Filter_Currency(ByVal dtDetail As DataTable, ByVal C As ERP.t_Currency, Optional iBuList As List(Of ERP.Bu) = Nothing) As DataTable

        DataControl.AA.Debug_ShowTime("Filter Currency 1 ")
        ' Keeps only detail rows whose Currency equals the given currency ID, preserving their
        ' original order.
        Dim dtDetailFilterCurrency As DataTable = SelectTable_OriginalOrder(dtDetail, "Currency= " & C.f_CID)

        Dim sSQL As String = "Select Customer_Facility.* From Customer_Facility " _
        & " Inner Join Bu_Customer On Customer_Facility.Customer_ID=Bu_Customer.Customer_ID " _
        & " Inner Join Customer On Customer.Customer_ID=Customer_Facility.Customer_ID " _
        & " Where Bu_Customer.Bu_ID= " & iBu.ID & " Order By Bu_Customer.Customer_ID"

        ' A supplied Bu list replaces the single iBu filter with an IN list built from the ID
        ' values of every Bu in the list.
        If iBuList IsNot Nothing Then
            Dim sIDList As String = ""
            sIDList = LinkUpString(iBuList, "ID")
            sSQL = "Select Customer_Facility.* From Customer_Facility " _
           & " Inner Join Bu_Customer On Customer_Facility.Customer_ID=Bu_Customer.Customer_ID " _
           & " Inner Join Customer On Customer.Customer_ID=Customer_Facility.Customer_ID " _
           & " Where Bu_Customer.Bu_ID In (" + sIDList + ") Order By Bu_Customer.Customer_ID"


        End If


        Dim dtCF As DataTable = GetTable(sSQL, True)
        Dim iCF_IDList As List(Of Long) = Get_Distinct_Long_IDs(dtCF, "CF_ID")

        Dim dtMain As DataTable = GetTable(SQL_Get_Main_CF(), True)

        For i As Integer = 0 To iCF_IDList.Count - 1
            Dim iCF_ID As Long = iCF_IDList(i)
            Dim CF As New ERP.t_Customer_Facility
            ' Facility IDs that cannot be loaded produce no row.
            If CF.IDExistAndFill(iCF_ID) = False Then
                Continue For
            End If
            Dim dr As DataRow = dtMain.NewRow
            dr("Customer_ID") = CF.f_Customer_ID
            dr("客户集团") = CF.Customer.Show_Name
            dr("CF_ID") = iCF_ID
            dr("客户") = CF.f_CF_Chinese_Name

            ' Sums the SaleReport2018_AW.GroupSumCols columns over this facility's detail rows
            ' into dr. Only when a detail row exists are the special columns copied from it.
            GroupSum(dr, dtDetailFilterCurrency, "CF_ID=" & iCF_ID, SaleReport2018_AW.GroupSumCols())
            Dim dr1 As DataRow = Find_In_Table_First_Row(dtDetailFilterCurrency, "CF_ID", iCF_ID)
            If dr1 IsNot Nothing Then
                CopyRow_Part(dr1, dr, SaleReport2018_AW.CF_SpecialCols())
            End If
            dtMain.Rows.Add(dr)

        Next

        ' Post-processes the totals using the column lists defined by SaleReport2018_AW.
        CleanZero(dtMain, SaleReport2018_AW.CleanZeroCols())
        RemoveEmptyRows(dtMain, SaleReport2018_AW.RemoveEmptyRowsCols())

        DataControl.AA.Debug_ShowTime("Filter Currency 2 ")

        Return dtMain

    End Function

#Region "Fun Basic"

    ''' <summary>
    ''' True when dtAW_CF has a row for the facility whose StartMonth is null or not later than the
    ''' first day of the Ye-Mo month. With StartMonth 2018-03-01, Ye 2018 and Mo 5 give True and Mo
    ''' 2 gives False.
    ''' </summary>
    Public Function Is_AW_CF(ByVal CF_ID As Integer) As Boolean
        If dtAW_CF Is Nothing Then
            Return False
        End If
        Dim d As New DateTime(Ye, Mo, 1)
        If dtAW_CF.Select("CF_ID=" & CF_ID & " And (StartMonth Is null Or StartMonth<='" & Ye & "-" & Mo & "-1')").Length >= 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same test for an explicit year and month, so the single-product loop can check each month
    ''' independently of the Ye and Mo fields.
    ''' </summary>
    Public Function Is_AW_CF(ByVal CF_ID As Integer, ByVal Y As Integer, ByVal M As Integer) As Boolean
        If dtAW_CF Is Nothing Then
            Return False
        End If
        If dtAW_CF.Select("CF_ID=" & CF_ID & " And (StartMonth Is null Or StartMonth<='" & Y & "-" & M & "-1')").Length >= 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns StartMonth from the first matching row. A null StartMonth becomes DateTime.MinValue.
    ''' MaxValue is returned when the table is not loaded or has no row for the facility.
    ''' </summary>
    Public Function Get_AW_CF_Date(ByVal CF_ID As Integer) As DateTime
        If dtAW_CF Is Nothing Then
            Return DateTime.MaxValue
        End If
        Dim d As New DateTime(Ye, Mo, 1)
        Dim drs As DataRow() = dtAW_CF.Select("CF_ID=" & CF_ID)
        If drs.Length >= 1 Then
            Return CDate(Isnull(drs(0)("StartMonth"), DateTime.MinValue))
        Else
            Return DateTime.MaxValue
        End If
    End Function

    ''' <summary>
    ''' Same as Is_AW_CF, but tests the GetLM_Ye/GetLM_Mo month derived from the Ye and Mo fields.
    ''' </summary>
    Public Function Is_AW_CF_Lm(ByVal CF_ID As Integer) As Boolean
        If dtAW_CF Is Nothing Then
            Return False
        End If
        Dim d As New DateTime(Ye, Mo, 1)
        Dim LM_Ye As Integer = GetLM_Ye(d)
        Dim LM_Mo As Integer = GetLM_Mo(d)
        If dtAW_CF.Select("CF_ID=" & CF_ID & " And (StartMonth Is Null Or (StartMonth<='" & LM_Ye & "-" & LM_Mo & "-1'))").Length >= 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Explicit-month form: derives the GetLM year and month from Y and M, then applies the same
    ''' StartMonth comparison.
    ''' </summary>
    Public Function Is_AW_CF_Lm(ByVal CF_ID As Integer, ByVal Y As Integer, ByVal M As Integer) As Boolean
        If dtAW_CF Is Nothing Then
            Return False
        End If
        Dim d As New DateTime(Y, M, 1)
        Dim LM_Ye As Integer = GetLM_Ye(d)
        Dim LM_Mo As Integer = GetLM_Mo(d)
        If dtAW_CF.Select("CF_ID=" & CF_ID & " And (StartMonth Is Null Or (StartMonth<='" & LM_Ye & "-" & LM_Mo & "-1'))").Length >= 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' When not every column is calculated, clears the price and amount columns. The row must
    ''' contain all seven of these columns, or the assignments throw.
    ''' </summary>
    Public Shared Sub Block_Price_Cols(ByVal dr As DataRow, Optional ByVal Cal_All_Col As Boolean = True)
        If Not Cal_All_Col Then
            dr("含税单价") = DBNull.Value
            dr("库存金额") = DBNull.Value
            dr("库存金额汇总") = DBNull.Value
            dr("金额") = DBNull.Value
            dr("结余金额") = DBNull.Value
            dr("结余金额汇总") = DBNull.Value
            dr("本月出库金额") = DBNull.Value
        End If
    End Sub

#End Region


End Class
