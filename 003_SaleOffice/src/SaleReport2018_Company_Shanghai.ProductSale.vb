' Builds the monthly sales statement tables for customer facilities and their product versions.
' Real_Time_Stat_Sale_Total runs Query_Basic_Data and then hands Me.dtMR and Me.ShowCurrency to
' Real_Time_Stat_Sale_Total_Filter_Currency, which rolls the detail rows up into one row per
' facility. Load_Real_Time_Stat_Sale_Total and Set_dtProduct let a caller re-filter or replace
' that detail table without querying again. Real_Time_Stat_Sale_Q stores Ye and Mo, loads every
' source table once and assembles one row per facility and version from stock, movement, invoicing
' and payment figures. The Is_AW_CF members read dtAW_CF against whichever Ye and Mo are currently
' stored.
Imports C1.Win.C1Ribbon
Imports DataControl.AA
Imports DataControl.BaseTable
Imports DataControl.DC
Imports ERP
Imports System.Windows.Forms.DataVisualization.Charting
Imports DataControl


Partial Public Class SaleReport2018_Company_Shanghai

    ''' <summary>
    ''' 总表 初始查询
    ''' </summary>
    Public Function Real_Time_Stat_Sale_Total(_Ye As Integer, _Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        ' Query_Basic_Data must run before the filter, because the filter reads Me.dtMR and
        ' Me.ShowCurrency rather than anything passed in here.
        Query_Basic_Data(_Ye, _Mo, Cal_All_Cols)
        Return Real_Time_Stat_Sale_Total_Filter_Currency(Me.dtMR, Me.ShowCurrency)
    End Function

    Public Function Load_Real_Time_Stat_Sale_Total(Optional Cal_All_Cols As Boolean = True) As DataTable

        ' No query runs here, so the result comes from whatever dtMR currently holds, either from
        ' an earlier Real_Time_Stat_Sale_Total call or from Set_dtProduct.
        Return Real_Time_Stat_Sale_Total_Filter_Currency(Me.dtMR, Me.ShowCurrency)
    End Function

    Friend Sub Set_dtProduct(dtProduct As DataTable)
        ' Replaces the detail table that Load_Real_Time_Stat_Sale_Total and
        ' Real_Time_Stat_Sale_Total filter, so a caller can supply rows built elsewhere.
        dtMR = dtProduct
    End Sub


    ''' <summary>
    ''' Keeps the detail rows in currency C and finds the facilities of the current Bu, or of
    ''' iBuList when it is given. For each facility that still exists, it sums that facility's rows
    ''' into one new row. Rows in the result are in facility ID order, because the facility query
    ''' orders by Customer_ID.
    ''' </summary>
    Public Function Real_Time_Stat_Sale_Total_Filter_Currency(ByVal dtDetail As DataTable, ByVal C As t_Currency, Optional ByVal iBuList As List(Of Bu) = Nothing) As DataTable
        Debug_ShowTime("Filter Currency 1 ")

        Dim dtCurrency As DataTable
        Dim dtCF As DataTable

        dtCurrency = SelectTable_OriginalOrder(dtDetail, "Currency= " & C.f_CID)
        Dim SQL As String = "Select Customer_Facility.* From Customer_Facility " & _
            " Inner Join Bu_Customer On Customer_Facility.Customer_ID=Bu_Customer.Customer_ID " & _
            " Inner Join Customer On Customer.Customer_ID=Customer_Facility.Customer_ID " & _
            " Where Bu_Customer.Bu_ID= " & Me.theBu.ID & " Order By Bu_Customer.Customer_ID"
        ' A supplied Bu list replaces the single theBu filter entirely; the two are never
        ' combined.
        If iBuList IsNot Nothing Then
            Dim sBuIDs As String = ""
            sBuIDs = LinkUpString(iBuList, "ID")
            SQL = "Select Customer_Facility.* From Customer_Facility " & _
            " Inner Join Bu_Customer On Customer_Facility.Customer_ID=Bu_Customer.Customer_ID " & _
            " Inner Join Customer On Customer.Customer_ID=Customer_Facility.Customer_ID " & _
            " Where Bu_Customer.Bu_ID In (" & sBuIDs & ") Order By Bu_Customer.Customer_ID"
        End If

        Dim iCFList As List(Of Long)
        ' A customer linked to several Bus in the list comes back once per Bu from the join, so
        ' distinct CF_IDs are taken to avoid adding the same facility twice.
        iCFList = Get_Distinct_Long_IDs(GetTable(SQL, True), "CF_ID")
        ' The SQL_Get_Main_CF result supplies the column layout of the output table; new rows are
        ' appended to it.
        dtCF = GetTable(SQL_Get_Main_CF(), True)

        For i = 0 To iCFList.Count - 1
            Dim CF As New t_Customer_Facility
            ' IDs that no longer resolve to a facility record are skipped, so they produce no row
            ' at all.
            If CF.IDExistAndFill(iCFList(i)) Then

                Dim rCF As DataRow = dtCF.NewRow

                rCF("Customer_ID") = CF.f_Customer_ID
                rCF("客户集团") = CF.Customer.Show_Name
                rCF("CF_ID") = iCFList(i)
                rCF("客户") = CF.f_CF_Chinese_Name
                Dim iGroupCols() As Object = SaleReport2018_AW.GroupSumCols().Split(",")

                ' Fills rCF's group columns with totals over the currency rows whose CF_ID
                ' matches. A facility with no rows in this currency still gets a row here, which
                ' the cleanup steps below see.
                GroupSum(rCF, dtCurrency, "CF_ID=" & iCFList(i), iGroupCols)

                Dim rCurrency As DataRow
                ' Columns that must not be summed (CF_SpecialCols) are copied from the first
                ' matching detail row instead.
                rCurrency = Find_In_Table_First_Row(dtCurrency, "CF_ID", iCFList(i))
                If rCurrency IsNot Nothing Then

                    CopyRow_Part(rCurrency, rCF, SaleReport2018_AW.CF_SpecialCols())

                End If

                dtCF.Rows.Add(rCF)
            End If
        Next

        ' Zero clearing runs before empty-row removal, so rows whose totals were all zero can be
        ' recognised as empty.
        CleanZero(dtCF, SaleReport2018_AW.CleanZeroCols())
        RemoveEmptyRows(dtCF, SaleReport2018_AW.RemoveEmptyRowsCols())
        Debug_ShowTime("Filter Currency 2 ")

        Return dtCF
    End Function

    ''' <summary>
    ''' True when dtAW_CF has a row for this facility whose StartMonth is null or falls on or before
    ''' the first day of the stored Ye/Mo. For example, a start on the first of the report month
    ''' counts, while a start in the following month does not. It is false when the table was never
    ''' loaded.
    ''' </summary>
    Public Function Is_AW_CF(ByVal CF_ID As Integer) As Boolean
        If dtAW_CF Is Nothing Then Return False
        Dim t As New DateTime(Ye, Mo, 1)

        Dim r As DataRow() = dtAW_CF.Select("CF_ID=" & CF_ID & " And (StartMonth Is null Or StartMonth<='" & Ye & "-" & Mo & "-1')")
        If r.Length >= 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns Date.MaxValue when the table is missing or has no row for the facility, so any
    ''' later-than-start comparison fails. A null StartMonth gives Date.MinValue, so any month
    ''' passes. Only the first matching row is read.
    ''' </summary>
    Public Function Get_AW_CF_Date(ByVal CF_ID As Integer) As DateTime
        If dtAW_CF Is Nothing Then Return Date.MaxValue
        Dim t As New DateTime(Ye, Mo, 1)

        Dim r As DataRow() = dtAW_CF.Select("CF_ID=" & CF_ID)
        If r.Length >= 1 Then
            Return Isnull(r(0)("StartMonth"), Date.MinValue)
        Else
            Return Date.MaxValue
        End If
    End Function
    ''' <summary>
    ''' Same test as Is_AW_CF, but against the first day of the month given by GetLM_Ye and GetLM_Mo
    ''' for the stored Ye/Mo, not the report month itself.
    ''' </summary>
    Public Function Is_AW_CF_Lm(ByVal CF_ID As Integer) As Boolean
        If dtAW_CF Is Nothing Then Return False
        Dim t As New DateTime(Ye, Mo, 1)
        Dim LYe As Integer = GetLM_Ye(t)
        Dim LMo As Integer = GetLM_Mo(t)
        Dim r As DataRow() = dtAW_CF.Select("CF_ID=" & CF_ID & " And (StartMonth Is Null Or (StartMonth<='" & LYe & "-" & LMo & "-1'))")
        If r.Length >= 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' When Cal_All_Col is False, the seven price and amount columns are set to DBNull so they show
    ''' blank. The row must contain every one of these columns, or the indexer throws.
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


#Region "Version 2"

    Public Function Real_Time_Stat_Sale_Q(ByVal _Ye As Integer, ByVal _Mo As Integer) As DataTable
        ' Clears the status label, when one is attached, before the long run starts.
        If lbl IsNot Nothing Then lbl.Text = ""
        ' Ye and Mo are stored first so that members reading these fields, such as the Is_AW_CF
        ' checks, see the requested month.
        Ye = _Ye
        Mo = _Mo

        Dim LYe As Integer = GetLM_Ye(New DateTime(Ye, Mo, 1))
        Dim LMo As Integer = GetLM_Mo(New DateTime(Ye, Mo, 1))

        ' All source tables are fetched once here; the loops below only look up values in memory.
        ' The tables come in three kinds: previous-month figures (LYe/LMo or the _Lm builders),
        ' current-month figures, and cumulative (_Accu) figures.
        Dim dtInv_lm As DataTable = GetTable(SQL_Inv_Lm, True)
        Dim dtOnWay_Lm As DataTable = GetTable(SQL_OnWay_V2(LYe, LMo), True)
        Dim dtOnWay As DataTable = GetTable(SQL_OnWay_V2(Ye, Mo), True)
        Dim dtLocal_Out As DataTable = GetTable(SQL_Local_Out(), True)

        Dim dtIn_OUT As DataTable = GetTable(SQL_In_Out(), True)
        Dim dtInv As DataTable = GetTable(SQL_Inv(), True)

        Dim dtNot_Invoiced_Lm As DataTable = GetTable(SQL_Not_Invoiced_Qty(LYe, LMo), True)
        Dim dtInvoiced As DataTable = GetTable(SQL_Invoiced(), True)

        Dim dtNot_Invoiced As DataTable = GetTable(SQL_Not_Invoiced_Qty(Ye, Mo), True)

        Dim dtPrice As DataTable = GetTable(SQL_Get_Price(), True)
        Dim dtOldPrice As DataTable = GetTable(SQL_Get_OldPrice(), True)

        Dim dtNotPayLm As DataTable = GetTable(SQL_NotPay_Lm(), True)
        Dim dtPay As DataTable = GetTable(SQL_Pay(), True)
        Dim dtNotPay As DataTable = GetTable(SQL_NotPay(), True)

        Dim dtWarrentPunish As DataTable = GetTable(SQL_Warrent_Punish(), True)
        Dim dtWarrentPunish_Kou As DataTable = GetTable(SQL_Warrent_Punish_Kou(), True)

        Dim dtIn_Out_Acc As DataTable = GetTable(SQL_In_Out_Accu(), True)
        Dim dtInvoiced_Accu As DataTable = GetTable(SQL_Invoiced_Accu(), True)
        Dim dtPay_Accu As DataTable = GetTable(SQL_Pay_Accu(), True)

        Dim dtWarrentPunish_Accu As DataTable = GetTable(SQL_Warrent_Punish_Accu(), True)
        Dim dtWarrentPunish_Kou_Accu As DataTable = GetTable(SQL_Warrent_Punish_Kou_Accu, True)

        ' A Top 0 select returns an empty table that carries only the column layout. In that
        ' select, 0 gives integer columns and 0.0 gives numeric ones. This local dtMR hides the
        ' class field, so the field is left unchanged.
        Dim dtMR As DataTable = GetTable("Select Top 0 0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本, 0 As 上月结余," & _
            "0 As 公司出库, 0 As 配套入库, 0 As 不合格入库, 0 As 配套出库, 0 As 备品出库, 0 As 客户退件,0 As 客户提取小计,0.0 As 客户提取金额小计, 0 As 零售出库, 0 As [0公里], 0 As 三包, 0 As 其它, " & _
            "0 As 本月结余, 0 As 合格结余, 0 As 不合格结余,0 As 在途, 0 As 结算上月结余, 0 As 结算本月入库, 0 As 结算数量, 0 As 本月退件, 0 As 结算本月结余, " & _
            "0.0 As 应收款上月结余, 0.0 As 本月票额, 0.0 As 转账, 0.0 as 承兑, 0.0 As 三包罚款, 0.0 As 应收款本月结余," & _
            "0.0 As 累计入库, 0.0 As 累计出库,  0.0 As 累计结算数量, 0.0 As 累计结算金额汇总, 0.0 As 累计回款, 0.0 As 累计三包  ", True)


        ' The facility and version IDs are gathered from the same eight tables, so every pair with
        ' stock, movement or invoicing data is considered.
        Dim iCFList As List(Of Long) = GetCFList(dtInv_lm, dtOnWay_Lm, dtIn_Out_Acc, dtInv, dtOnWay _
                                                 , dtNot_Invoiced_Lm, dtInvoiced_Accu, dtNot_Invoiced)
        Dim iPSList As List(Of Long) = GetPSList(dtInv_lm, dtOnWay_Lm, dtIn_Out_Acc, dtInv, dtOnWay _
                                                 , dtNot_Invoiced_Lm, dtInvoiced_Accu, dtNot_Invoiced)

        ' Product and program details for all versions come from a single query. Lookups below use
        ' PS_ID alone, so the first row found is used whatever facility it came through.
        Dim dtA As DataTable = GetTable("Select Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version " & _
                                        " From PS_Version " & _
                                        " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & _
                                        " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                                        " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " & _
                                         " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " & _
                                         " Where PS_Version.PS_ID In " & SQL_Get_List_For_In(iPSList) & _
                                        " And Cu_Pm.CF_ID In " & SQL_Get_List_For_In(iCFList), True)
        ' Lets the form process pending messages before the long per-facility loop.
        Application.DoEvents()
        For Each iCF As Long In iCFList
            ' Each facility only gets rows for the versions that appear for it in the source
            ' tables, not for every version in iPSList.
            Dim iPSListCF As List(Of Long) = GetCF_PSList(iCF, dtInv_lm, dtOnWay_Lm, dtIn_Out_Acc, dtInv, dtOnWay _
                                                          , dtNot_Invoiced_Lm, dtInvoiced_Accu, dtNot_Invoiced)
            Dim CF As New t_Customer_Facility(iCF)
            Dim Product_ID As Integer
            For Each iPS As Long In iPSListCF
                Dim r As DataRow = dtMR.NewRow

                Dim rA As DataRow = Find_In_Table_First_Row(dtA, "PS_ID", iPS)
                Dim Last_Qty As Decimal
                Dim OnWay_lm As Decimal
                If rA IsNot Nothing Then
                    r("CF_ID") = iCF
                    r("客户") = CF.f_CF_Chinese_Name
                    r("项目") = rA("Program_Name")
                    r("No") = rA("NO")
                    r("Product_ID") = rA("Product_ID")
                    r("PS_ID") = iPS
                    r("名称") = rA("Product_Chinese_Name")
                    r("编码") = rA("Abb")
                    r("客户图号") = rA("Product_PartNo")
                    r("版本") = rA("PS_Version")
                Else ' 配套服务版本被取消 改用内集卡服务版本
                    ' The version is loaded on its own here, and the No column is left empty for
                    ' these rows.
                    Dim ps As New t_Ps_Version(iPS)
                    r("CF_ID") = iCF
                    r("客户") = CF.f_CF_Chinese_Name
                    r("项目") = ps.Product.Program.f_Program_Name
                    r("Product_ID") = ps.f_Product_ID
                    r("PS_ID") = iPS
                    r("名称") = ps.Product.f_Product_Chinese_Name
                    r("编码") = ps.Product.f_Abb
                    r("客户图号") = ps.Product.f_Product_PartNo
                    r("版本") = ps.f_PS_Version
                End If
                Product_ID = r("Product_ID")
                OnWay_lm = Isnull(Find_In_Table(dtOnWay_Lm, "CF_ID,PS_ID", New Object() {iCF, iPS}, "Qty"), 0)
                Last_Qty = Isnull(Find_In_Table(dtInv_lm, "CF_ID,PS_ID", New Object() {iCF, iPS}, "Qty"), 0)

                ' The opening balance counts last month's goods in transit as stock. For example,
                ' 50 in stock plus 20 in transit gives 70.
                r("上月结余") = OnWay_lm + Last_Qty
                r("公司出库") = Find_In_Table(dtLocal_Out, "CF_ID,PS_ID", New Object() {iCF, iPS}, "Qty")

                Dim CompSetIN As Decimal = Isnull(Find_In_Table(dtIn_OUT, "CF_ID,PS_ID", New Object() {iCF, iPS}, "SetIn"), 0)
                Dim OnWay As Decimal = Isnull(Find_In_Table(dtOnWay, "CF_ID,PS_ID", New Object() {iCF, iPS}, "Qty"), 0)
                ' Booked receipts are adjusted from an in-transit basis. For example, SetIn 100,
                ' last month in transit 20 and this month in transit 30 give 110.
                r("配套入库") = CompSetIN - OnWay_lm + OnWay
                r("不合格入库") = Find_In_Table(dtIn_OUT, "CF_ID,PS_ID", New Object() {iCF, iPS}, "NGIn")
                r("配套出库") = Find_In_Table(dtIn_OUT, "CF_ID,PS_ID", New Object() {iCF, iPS}, "SetOut")
                r("备品出库") = Find_In_Table(dtIn_OUT, "CF_ID,PS_ID", New Object() {iCF, iPS}, "BackOut")
                r("零售出库") = Find_In_Table(dtIn_OUT, "CF_ID,PS_ID", New Object() {iCF, iPS}, "RetailOut")
                r("0公里") = Find_In_Table(dtIn_OUT, "CF_ID,PS_ID", New Object() {iCF, iPS}, "NGOut")
                r("三包") = Find_In_Table(dtIn_OUT, "CF_ID,PS_ID", New Object() {iCF, iPS}, "WarrantIn")
                r("其它") = Find_In_Table(dtIn_OUT, "CF_ID,PS_ID", New Object() {iCF, iPS}, "OtherOut")
                r("合格结余") = Find_In_Table(dtInv, "CF_ID,PS_ID", New Object() {iCF, iPS}, "GoodQty")
                r("不合格结余") = Find_In_Table(dtInv, "CF_ID,PS_ID", New Object() {iCF, iPS}, "NGQty")
                r("在途") = Find_In_Table(dtOnWay, "CF_ID,PS_ID", New Object() {iCF, iPS}, "Qty")

                ' Missing parts count as zero, so the closing balance is always a number even when
                ' the lookups return DBNull.
                r("本月结余") = Isnull(r("合格结余"), 0) + Isnull(r("不合格结余"), 0) + Isnull(r("在途"), 0)


                Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, iCF, iPS, Product_ID)

                r("结算上月结余") = Find_In_Table(dtNot_Invoiced_Lm, "CF_ID,PS_ID", New Object() {iCF, iPS}, "Qty")
                ' Without spare-part issues the set issue is copied as is, so it stays DBNull when
                ' that is missing too. Otherwise both are added, with nulls read as 0.
                If IsDBNull(r("备品出库")) Then
                    r("结算本月入库") = r("配套出库")
                Else
                    r("结算本月入库") = Isnull(r("配套出库"), 0) + Isnull(r("备品出库"), 0)
                End If

                r("结算数量") = Find_In_Table(dtInvoiced, "CF_ID,PS_ID", New Object() {iCF, iPS}, "InvoicedQty")
                r("本月退件") = r("不合格入库")
                r("结算本月结余") = Find_In_Table(dtNot_Invoiced, "CF_ID,PS_ID", New Object() {iCF, iPS}, "Qty")
                ' Receivable, invoice, payment and penalty figures are looked up per facility
                ' only, so every version row of the same facility repeats the same amounts.
                r("应收款上月结余") = Find_In_Table(dtNotPayLm, "CF_ID", New Object() {iCF}, "LeftPay")
                ' Adds up InvoicedValue over all of the facility's invoiced rows, not only the
                ' rows for this version.
                r("本月票额") = Find_In_Table_Compute(dtInvoiced, "CF_ID", New Object() {iCF}, "Sum(InvoicedValue)")
                r("转账") = Find_In_Table(dtPay, "CF_ID", New Object() {iCF}, "Cash")
                r("承兑") = Find_In_Table(dtPay, "CF_ID", New Object() {iCF}, "Acceptance")

                r("三包罚款") = Find_In_Table(dtWarrentPunish, "CF_ID", New Object() {iCF}, "InvoicedValue")
                ' The penalty combines both penalty sources through PlusNullable and is then
                ' rounded with FormatDot2.
                r("三包罚款") = FormatDot2(PlusNullable(r("三包罚款"), Find_In_Table(dtWarrentPunish_Kou, "CF_ID", New Object() {iCF}, "InvoicedValue")))
                r("应收款本月结余") = Find_In_Table(dtNotPay, "CF_ID", New Object() {iCF}, "LeftPay")

                r("累计入库") = Find_In_Table(dtIn_Out_Acc, "CF_ID,PS_ID", New Object() {iCF, iPS}, "SetIn")
                Dim BackOut As Object = Find_In_Table(dtIn_Out_Acc, "CF_ID,PS_ID", New Object() {iCF, iPS}, "BackOut")
                ' Uses the same null rule as the current-month settlement receipt: set issues
                ' alone when there is no spare-part figure, otherwise the sum of the two.
                If IsDBNull(BackOut) Then
                    r("累计出库") = Find_In_Table(dtIn_Out_Acc, "CF_ID,PS_ID", New Object() {iCF, iPS}, "SetOut")
                Else
                    r("累计出库") = Isnull(Find_In_Table(dtIn_Out_Acc, "CF_ID,PS_ID", New Object() {iCF, iPS}, "SetOut"), 0) + _
                        Isnull(BackOut, 0)
                End If


                r("累计结算数量") = Find_In_Table(dtInvoiced_Accu, "CF_ID,PS_ID", New Object() {iCF, iPS}, "InvoicedQty")

                r("累计结算金额汇总") = Find_In_Table_Compute(dtInvoiced_Accu, "CF_ID", New Object() {iCF}, "Sum(InvoicedValue)")

                r("累计回款") = Find_In_Table(dtPay_Accu, "CF_ID", New Object() {iCF}, "Pay")

                r("累计三包") = Find_In_Table(dtWarrentPunish_Accu, "CF_ID", New Object() {iCF}, "InvoicedValue")
                ' The cumulative penalty is built in the same way as the monthly one, from two
                ' sources and then rounded.
                r("累计三包") = FormatDot2(PlusNullable(r("累计三包"), Find_In_Table(dtWarrentPunish_Kou_Accu, "CF_ID", New Object() {iCF}, "InvoicedValue")))
                dtMR.Rows.Add(r)
            Next
        Next
        ' The listed movement and balance columns are passed to CleanZero before the table is
        ' returned to the caller.
        CleanZero(dtMR, "公司出库,配套入库,不合格入库,配套出库,备品出库,零售出库,0公里,三包,其它,不合格结余,在途,含税单价,库存金额,结算本月入库,本月退件,结余金额,本月出库金额,累计出库,累计入库")
        Return dtMR

    End Function


    ''' <summary>
    ''' Falls back from the batch price to the spare-part price when the batch price is missing or
    ''' below 0.0001 in magnitude. It returns 0 when both are missing.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Dim Price As Decimal = Isnull(Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
        If Math.Abs(Price) < 0.0001 Then
            Price = Isnull(Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
        End If
        Return Price
    End Function
    ''' <summary>
    ''' Tries up to eight prices in a fixed order, stopping at the first whose magnitude reaches
    ''' 0.001. The order is current batch, current spare part, old batch and old spare part, first
    ''' matched by PS_ID and then by Product_ID. For example, if only the old table has a batch
    ''' price for the version, that is the third step and it wins. It returns 0 when every step
    ''' fails.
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


#End Region
End Class
