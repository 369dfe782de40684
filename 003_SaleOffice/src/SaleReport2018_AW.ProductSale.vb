' Builds the monthly per-customer, per-product-version sales and stock report as a DataTable, and
' supplies the column-name lists and price helpers it relies on. Real_Time_Stat_Sale_Q loads every
' source table once through DC.GetTable and derives the customer and version keys from them. For
' each customer and version it fills one row from lookups keyed on CF_ID and PS_ID, or on CF_ID
' alone for receivables and payments. The overloads of Get_PS_Price and Get_PS_Price_Back pick a
' tax-inclusive price by trying current and old price tables in a fixed priority order.
Imports VBReport

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports C1.Win.C1FlexGrid
Imports C1.C1Excel
Imports DataControl

Partial Public Class SaleReport2018_AW

    ''' <summary>
    ''' Returns a single comma-separated string of report column names with no spaces, so callers
    ''' can split it on commas; the names must match the report's column headers exactly.
    ''' </summary>
    Public Shared Function GroupSumCols() As String
        Return "上月结余,上月结余金额,公司出库,配套入库,客户退件给公司,外库退件给公司,本月入库小计,本月入库金额,其它入库,配套出库,备品出库,提取客户退件,客户提取小计,客户提取金额,零售出库,组装分拆,其它出库,结余客户退件,本月结余,合格结余,不合格结余,在途,库存金额,结算上月结余,结算上月结余金额,结算本月入库,结算数量,结算金额,结算价差金额,销售调整数量,销售调整金额,其它发票金额,结算金额小计,结算本月结余,结余金额,累计入库,累计入库金额,累计出库,累计出库金额,累计结算数量,累计结算金额"
    End Function
    ''' <summary>
    ''' Returns the customer-level receivable and payment columns as one comma-separated string.
    ''' </summary>
    Public Shared Function CF_SpecialCols() As String
        Return "应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计回款,累计三包"
    End Function
    ''' <summary>
    ''' Comma-separated columns handed to zero cleaning as a group; Real_Time_Stat_Sale_Q passes its
    ''' own literal list to DC.CleanZero instead of calling this.
    ''' </summary>
    Public Shared Function CleanZeroCols() As String
        Return "公司出库,配套入库,不合格入库,配套出库,组装分拆,备品出库,零售出库,0公里,三包,其它出库,不合格结余,在途,含税单价,库存金额,结算本月入库,本月退件,结算价差金额,结余金额,本月出库金额,累计出库,累计入库,本月票额,累计回款,累计三包"
    End Function
    ''' <summary>
    ''' Joins the two lists with a comma between them, so the result is GroupSumCols followed by
    ''' CF_SpecialCols, with no separator at either end.
    ''' </summary>
    Public Shared Function RemoveEmptyRowsCols() As String
        Return GroupSumCols() & "," & CF_SpecialCols()
    End Function
    ''' <summary>
    ''' With the default Cal_All_Col = True the row is left untouched; with False the seven price
    ''' and amount columns are set to DBNull, so the row must contain all seven or the assignment
    ''' fails.
    ''' </summary>
    Public Shared Sub Block_Price_Cols(dr As DataRow, Optional ByVal Cal_All_Col As Boolean = True)
        If Cal_All_Col = False Then
            dr("含税单价") = Convert.DBNull
            dr("库存金额") = Convert.DBNull
            dr("库存金额汇总") = Convert.DBNull
            dr("金额") = Convert.DBNull
            dr("结余金额") = Convert.DBNull
            dr("结余金额汇总") = Convert.DBNull
            dr("本月出库金额") = Convert.DBNull
        End If
    End Sub
    ''' <summary>
    ''' Reads every source table before the loop, then emits one row per (CF_ID, PS_ID) pair drawn
    ''' from the key lists; the pair order follows CF_List first, then each customer's own version
    ''' list.
    ''' </summary>
    Public Function Real_Time_Stat_Sale_Q(_Ye As Integer, _Mo As Integer) As DataTable
        If lbl IsNot Nothing Then
            lbl.Text = ""
        End If
        ' Ye and Mo are set before any SQL_ member is used, and the current-period calls
        ' SQL_OnWay_V2(Ye, Mo) and SQL_Not_Invoiced_Qty(Ye, Mo) read them explicitly.
        Ye = _Ye
        Mo = _Mo

        Dim LM_Ye As Integer
        Dim LM_Mo As Integer
        ' The previous period is derived from the first day of the requested month, and these
        ' values feed only the on-way and not-invoiced queries for last month.
        LM_Ye = DC.GetLM_Ye(New Date(Ye, Mo, 1))
        LM_Mo = DC.GetLM_Mo(New Date(Ye, Mo, 1))
        ' dtInvLM and dtOnWayLM together give the opening balance; both are looked up by
        ' CF_ID,PS_ID in the loop.
        Dim dtInvLM As DataTable = DC.GetTable(SQL_Inv_Lm, True) '上期库存
        Dim dtOnWayLM As DataTable = DC.GetTable(SQL_OnWay_V2(LM_Ye, LM_Mo), True) '上期应到货

        Dim dtOnWay As DataTable = DC.GetTable(SQL_OnWay_V2(Ye, Mo), True) '本期应到货

        Dim dtLocalOut As DataTable = DC.GetTable(SQL_Local_Out, True)
        Dim dtInOut As DataTable = DC.GetTable(SQL_In_Out, True)
        Dim dtInv As DataTable = DC.GetTable(SQL_Inv, True)

        ' Previous- and current-period not-invoiced quantities are loaded with the same query
        ' shape, differing only in the year and month passed.
        Dim dtNotInvoicedQty_LM As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty(LM_Ye, LM_Mo), True)
        Dim dtInvoiced As DataTable = DC.GetTable(SQL_Invoiced, True)
        Dim dtNotInvoicedQty As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty(Ye, Mo), True)

        '价格
        Dim dtPrice As DataTable = DC.GetTable(SQL_Get_Price, True)
        Dim dtOldPrice As DataTable = DC.GetTable(SQL_Get_OldPrice, True)

        Dim dtNotPay_Lm As DataTable = DC.GetTable(SQL_NotPay_Lm, True)
        Dim dtPay As DataTable = DC.GetTable(SQL_Pay, True)

        Dim dtNotPay As DataTable = DC.GetTable(SQL_NotPay, True)
        '三包
        Dim dtWarrentPunish As DataTable = DC.GetTable(SQL_Warrent_Punish, True)
        Dim dtWarrentPunishKou As DataTable = DC.GetTable(SQL_Warrent_Punish_Kou, True)

        Dim dtInOut_Accu As DataTable = DC.GetTable(SQL_In_Out_Accu, True)
        Dim dtInvoiced_Accu As DataTable = DC.GetTable(SQL_Invoiced_Accu, True)
        Dim dtPay_Accu As DataTable = DC.GetTable(SQL_Pay_Accu, True)
        Dim dtWarrentPunish_Accu As DataTable = DC.GetTable(SQL_Warrent_Punish_Accu, True)
        Dim dtWarrentPunish_Kou_Accu As DataTable = DC.GetTable(SQL_Warrent_Punish_Kou_Accu, True)

        Dim dtNotPay_PS As DataTable = DC.GetTable(SQL_NotPay_PS, True)
        Dim dtNotPay_PS2 As DataTable = DC.GetTable(SQL_NotPay_PS2, True)

        ' Top 0 returns no rows, so this only builds an empty table whose column types come from
        ' the literals: 0 gives integer columns, 0.0 decimal ones, and '' string ones. Every value
        ' written in the loop must fit those columns.
        Dim dtReport As DataTable = DC.GetTable("Select Top 0 0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本, 0 As 上月结余,0 As 公司出库, 0 As 配套入库, 0 As 不合格入库, 0 As 配套出库, 0 As 备品出库, 0 As 客户退件,0 As 客户提取小计,0.0 As 客户提取金额小计, 0 As 零售出库, 0 As [0公里], 0 As 三包, 0 As 其它出库, 0 As 本月结余, 0 As 合格结余, 0 As 不合格结余,0 As 在途, 0 As 结算上月结余, 0 As 结算本月入库, 0 As 结算数量, 0 As 本月退件, 0 As 结算本月结余, 0.0 As 应收款上月结余, 0.0 As 本月票额, 0.0 As 转账, 0.0 as 承兑, 0.0 As 三包罚款, 0.0 As 应收款本月结余,0.0 As 累计入库, 0.0 As 累计出库,  0.0 As 累计结算数量, 0.0 As 累计结算金额汇总, 0.0 As 累计回款, 0.0 As 累计三包  ", True)

        ' The same ten tables, in the same order, are passed to GetCFList, GetPSList and
        ' GetCF_PSList, so the customer list, the version list and each customer's version list
        ' are taken from one set of sources.
        Dim CF_List As List(Of Long) = GetCFList(New DataTable() {dtInvLM, dtOnWayLM, dtInOut_Accu, dtInv, dtOnWay, dtNotInvoicedQty_LM, dtInvoiced_Accu, dtNotInvoicedQty, dtNotPay_PS, dtNotPay_PS2})
        Dim PS_List As List(Of Long) = GetPSList(New DataTable() {dtInvLM, dtOnWayLM, dtInOut_Accu, dtInv, dtOnWay, dtNotInvoicedQty_LM, dtInvoiced_Accu, dtNotInvoicedQty, dtNotPay_PS, dtNotPay_PS2})
        ' One joined query fetches product details for every needed version at once, filtered by
        ' both the version and customer lists, so the loop can read details from memory instead of
        ' querying per row.
        Dim dtPS_Info As DataTable = DC.GetTable("Select Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version  From PS_Version  Inner Join Product On Product.Product_ID=PS_Version.Product_ID  Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID  Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID  Inner Join Program On Program.Program_ID=Pm_PD.Program_ID  Where PS_Version.PS_ID In " & DC.SQL_Get_List_For_In(PS_List) & " And Cu_Pm.CF_ID In " & DC.SQL_Get_List_For_In(CF_List), True)
        ' Lets the form process pending messages after the long load and before the row loop
        ' starts.
        System.Windows.Forms.Application.DoEvents()

        ' Any column read by customer only (receivables, payments, invoiced totals, warranty) gets
        ' the same value on every version row of that customer. Summing such a column over all
        ' rows therefore counts the customer's value once per row.
        For Each CF_ID As Long In CF_List
            Dim CF_PS_List As List(Of Long) = GetCF_PSList(CInt(CF_ID), New DataTable() {dtInvLM, dtOnWayLM, dtInOut_Accu, dtInv, dtOnWay, dtNotInvoicedQty_LM, dtInvoiced_Accu, dtNotInvoicedQty, dtNotPay_PS, dtNotPay_PS2})

            Dim tCF As New ERP.t_Customer_Facility(CF_ID)
            For Each PS_ID As Long In CF_PS_List
                Dim dr As DataRow = dtReport.NewRow
                ' When the joined query has no row for this version, the Else branch loads it
                ' through ERP.t_Ps_Version; that branch leaves the No column unset.
                Dim dr1 As DataRow = DC.Find_In_Table_First_Row(dtPS_Info, "PS_ID", PS_ID)
                If dr1 IsNot Nothing Then
                    dr("CF_ID") = CF_ID
                    dr("客户") = tCF.f_CF_Chinese_Name
                    dr("项目") = dr1("Program_Name")
                    dr("No") = dr1("NO")
                    dr("Product_ID") = dr1("Product_ID")
                    dr("PS_ID") = PS_ID
                    dr("名称") = dr1("Product_Chinese_Name")
                    dr("编码") = dr1("Abb")
                    dr("客户图号") = dr1("Product_PartNo")
                    dr("版本") = dr1("PS_Version")
                Else
                    Dim tPS As New ERP.t_Ps_Version(PS_ID)
                    dr("CF_ID") = CF_ID
                    dr("客户") = tCF.f_CF_Chinese_Name
                    dr("项目") = tPS.Product.Program.f_Program_Name
                    dr("Product_ID") = tPS.f_Product_ID
                    dr("PS_ID") = PS_ID
                    dr("名称") = tPS.Product.f_Product_Chinese_Name
                    dr("编码") = tPS.Product.f_Abb
                    dr("客户图号") = tPS.Product.f_Product_PartNo
                    dr("版本") = tPS.f_PS_Version
                End If

                ' Product_ID comes from whichever branch filled the row and is used only as the
                ' product-level key for the price lookup.
                Dim Product_ID As Integer = CInt(dr("Product_ID"))

                Dim LocalOutQty As Decimal
                Dim InvLMQty As Decimal
                ' The opening balance adds last period's on-way quantity to last period's
                ' inventory; for example, 10 on the way plus 40 in stock gives 上月结余 = 50.
                LocalOutQty = DC.Isnull(DC.Find_In_Table(dtOnWayLM, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)
                InvLMQty = DC.Isnull(DC.Find_In_Table(dtInvLM, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)
                dr("上月结余") = LocalOutQty + InvLMQty

                dr("公司出库") = DC.Find_In_Table(dtLocalOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty") '公司出库

                Dim InOutSetIn As Decimal
                Dim OnWayQty As Decimal
                InOutSetIn = DC.Isnull(DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetIn"), 0)
                OnWayQty = DC.Isnull(DC.Find_In_Table(dtOnWay, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)
                ' Receipts swap last period's on-way quantity for this period's. With SetIn 50, 10
                ' on the way last month and 15 on the way now, 配套入库 = 50 - 10 + 15 = 55.
                dr("配套入库") = InOutSetIn - LocalOutQty + OnWayQty  '配套入库
                dr("不合格入库") = DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGIn") '不合格入库
                dr("配套出库") = DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut") '配套出库
                dr("备品出库") = DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "BackOut") '备品出库
                dr("零售出库") = DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "RetailOut") '零售出库

                dr("0公里") = DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGOut") '0公里
                dr("三包") = DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "WarrantIn") '三包

                dr("其它出库") = DC.Find_In_Table(dtInOut, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "OtherOut") '其它出库

                dr("合格结余") = DC.Find_In_Table(dtInv, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "GoodQty") '合格结余
                dr("不合格结余") = DC.Find_In_Table(dtInv, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGQty") '不合格结余

                dr("在途") = DC.Find_In_Table(dtOnWay, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")

                ' The closing balance is good stock plus NG stock plus on-way; for example, 80 + 5
                ' + 15 = 100.
                dr("本月结余") = DC.Isnull(dr("合格结余"), 0) + DC.Isnull(dr("不合格结余"), 0) + DC.Isnull(dr("在途"), 0)

                Get_PS_Price(dtPrice, dtOldPrice, CInt(CF_ID), CInt(PS_ID), Product_ID)

                dr("结算上月结余") = DC.Find_In_Table(dtNotInvoicedQty_LM, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty") '结算上月结余
                ' If there is no spare-part outflow, the settlement receipt copies 配套出库 as is, so
                ' a missing value stays DBNull instead of becoming 0; otherwise both are added,
                ' for example 30 + 4 = 34.
                If IsDBNull(dr("备品出库")) Then
                    dr("结算本月入库") = dr("配套出库") '结算本月入库
                Else
                    dr("结算本月入库") = DC.Isnull(dr("配套出库"), 0) + DC.Isnull(dr("备品出库"), 0) '结算本月入库
                End If

                dr("结算数量") = DC.Find_In_Table(dtInvoiced, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedQty") '结算数量
                dr("本月退件") = dr("不合格入库")
                dr("结算本月结余") = DC.Find_In_Table(dtNotInvoicedQty, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty") '结算本月结余

                ' From here the lookups use CF_ID alone, so these are per-customer figures
                ' repeated on each of that customer's rows.
                dr("应收款上月结余") = DC.Find_In_Table(dtNotPay_Lm, "CF_ID", New Object() {CF_ID}, "LeftPay") '应收款上月结余
                ' 本月票额 sums InvoicedValue over every invoiced row of the customer, across all
                ' versions, not just the current PS_ID.
                dr("本月票额") = DC.Find_In_Table_Compute(dtInvoiced, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedValue)") '本月票额
                dr("转账") = DC.Find_In_Table(dtPay, "CF_ID", New Object() {CF_ID}, "Cash") '转账
                dr("承兑") = DC.Find_In_Table(dtPay, "CF_ID", New Object() {CF_ID}, "Acceptance") '承兑
                dr("三包罚款") = DC.Find_In_Table(dtWarrentPunish, "CF_ID", New Object() {CF_ID}, "InvoicedValue") '三包罚款
                ' The warranty total combines the value from dtWarrentPunish with the one from
                ' dtWarrentPunishKou through DC.PlusNullable, then passes the result through
                ' DC.FormatDot2; the cumulative 累计三包 is built the same way.
                dr("三包罚款") = DC.FormatDot2(DC.PlusNullable(dr("三包罚款"), DC.Find_In_Table(dtWarrentPunishKou, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))
                dr("应收款本月结余") = DC.Find_In_Table(dtNotPay, "CF_ID", New Object() {CF_ID}, "LeftPay") '应收款本月结余

                dr("累计入库") = DC.Find_In_Table(dtInOut_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetIn") '累计入库
                ' BackOut is read once and reused, following the same DBNull rule as the
                ' settlement receipt: with no cumulative spare-part outflow, 累计出库 is just SetOut.
                Dim BackOut As Object = DC.Find_In_Table(dtInOut_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "BackOut")
                If IsDBNull(BackOut) Then
                    dr("累计出库") = DC.Find_In_Table(dtInOut_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut")  '累计出库
                Else
                    dr("累计出库") = DC.Isnull(DC.Find_In_Table(dtInOut_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut"), 0) + DC.Isnull(BackOut, 0)  '累计出库
                End If

                dr("累计结算数量") = DC.Find_In_Table(dtInvoiced_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedQty") '累计结算数量
                ' Like 本月票额, this is summed over all of the customer's cumulative invoiced rows.
                dr("累计结算金额汇总") = DC.Find_In_Table_Compute(dtInvoiced_Accu, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedValue)") '累计结算金额汇总
                dr("累计回款") = DC.Find_In_Table(dtPay_Accu, "CF_ID", New Object() {CF_ID}, "Pay")
                dr("累计三包") = DC.Find_In_Table(dtWarrentPunish_Accu, "CF_ID", New Object() {CF_ID}, "InvoicedValue") '累计三包
                dr("累计三包") = DC.FormatDot2(DC.PlusNullable(dr("累计三包"), DC.Find_In_Table(dtWarrentPunish_Kou_Accu, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))

                ' A row is added only after every column is filled, so each row is complete
                ' whichever branch supplied its product details.
                dtReport.Rows.Add(dr)
            Next
        Next
        ' Zero cleaning runs once on the finished table, over this literal list of columns.
        DC.CleanZero(dtReport, "公司出库,配套入库,不合格入库,配套出库,备品出库,零售出库,0公里,三包,其它出库,不合格结余,在途,含税单价,库存金额,结算本月入库,本月退件,结余金额,本月出库金额,累计出库,累计入库")
        Return dtReport
    End Function

    ''' <summary>
    ''' Two-step lookup by CF_ID and PS_ID: the batch price, and when its absolute value is below
    ''' 0.0001 the spare-part price.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Dim PriceBatch As Decimal
        PriceBatch = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
        If Abs(PriceBatch) < 0.0001 Then
            PriceBatch = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
        End If
        Return PriceBatch
    End Function
    ''' <summary>
    ''' Tries up to eight sources in a fixed order and stops at the first price whose absolute value
    ''' is 0.001 or more. The order is: current batch price, then current spare-part price, then old
    ''' batch price, then old spare-part price, all keyed by CF_ID,PS_ID, and then the same four
    ''' keyed by CF_ID,Product_ID. If every source is below the threshold, the last value tried is
    ''' returned.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal Product_ID As Integer) As Decimal
        Dim PriceBatch As Decimal
        PriceBatch = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
        ' For example, if the version's batch price is 0 and its spare-part price is 12.5, the
        ' method returns 12.5 and never looks at the old table or the product-level keys.
        If Abs(PriceBatch) < 0.001 Then
            '第二优先价格，客户，版本备品价格
            PriceBatch = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
            If Abs(PriceBatch) < 0.001 Then
                PriceBatch = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
                If Abs(PriceBatch) < 0.001 Then
                    PriceBatch = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
                    If Abs(PriceBatch) < 0.001 Then
                        ' The product-level keys are used only after all four version-level
                        ' lookups fail, so a price set for one version always wins over the
                        ' product's general price.
                        PriceBatch = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                        If Abs(PriceBatch) < 0.001 Then
                            PriceBatch = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                            If Abs(PriceBatch) < 0.001 Then
                                PriceBatch = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                                If Abs(PriceBatch) < 0.001 Then
                                    PriceBatch = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return PriceBatch
    End Function
    ''' <summary>
    ''' Walks the same eight sources as Get_PS_Price, but within each pair tries the spare-part
    ''' price before the batch price.
    ''' </summary>
    Private Function Get_PS_Price_Back(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal Product_ID As Integer) As Decimal
        Dim PriceBatch As Decimal

        ' For example, with a spare-part price of 9 and a batch price of 10 for this version, this
        ' returns 9 where Get_PS_Price would return 10.
        PriceBatch = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
        If Abs(PriceBatch) < 0.0001 Then
            PriceBatch = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
            If Abs(PriceBatch) < 0.0001 Then
                PriceBatch = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "备品含税价"), 0)
                If Abs(PriceBatch) < 0.0001 Then
                    PriceBatch = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "批量含税价"), 0)
                    If Abs(PriceBatch) < 0.001 Then
                        PriceBatch = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                        If Abs(PriceBatch) < 0.0001 Then
                            PriceBatch = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                            If Abs(PriceBatch) < 0.0001 Then
                                PriceBatch = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                                If Abs(PriceBatch) < 0.0001 Then
                                    PriceBatch = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return PriceBatch
    End Function

End Class
