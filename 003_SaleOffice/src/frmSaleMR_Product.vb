' Builds a month-by-month statement of stock, deliveries on the way, settlement and invoicing for
' one customer facility (CF_ID) and one product version (PS_ID) in one accounting book, shows it
' in fgMR, and lists the records behind any cell the user enters. The constructor stores the IDs
' and the book and calls Exe. Exe calls Real_Time_Stat_Sale, which first runs Ini_Date to fix SD,
' ED, SDs and EDs from the two date pickers, then runs the SQL_ builders and joins their results,
' keyed by year Y and month M, into one row per month. Because the builders read those date
' fields, Ini_Date must run before them. fgMR_EnterCell picks a ShowDetail_ routine by column name
' to fill dgvRDetail and then redraws the chart for that column.
Imports DataControl

Public Class frmSaleMR_Product

    ''' <summary>
    ''' AW is only stored here. iBook supplies the stock table (Ac_Table) and the book ID, and iBu
    ''' supplies the lot table, the company ID and the Bu ID that the queries filter on.
    ''' </summary>
    Dim AW As ERP.t_Awarehouse
    Dim iBu As ERP.Bu
    Dim iBook As ERP.Ac_Book
    ''' <summary>
    ''' CF_ID and PS_ID go into the WHERE clauses of the queries below, and fgMR_EnterCell passes
    ''' them on to the detail routines.
    ''' </summary>
    Dim CF_ID, PS_ID As Integer

    ''' <summary>
    ''' These start at today's year and month, but Ini_Date overwrites them from the date pickers
    ''' before any query reads them.
    ''' </summary>
    Dim SYe As Integer = Year(Today)
    Dim SMo As Integer = Month(Today)
    Dim EYe As Integer
    Dim EMo As Integer
    ''' <summary>
    ''' SD is the first day of the From month. ED is the first day of the month after the To month,
    ''' so queries can test Date &lt; ED. For example, a From value in month 3 and a To value in
    ''' month 5 of the same year give SD = day 1 of month 3 and ED = day 1 of month 6.
    ''' </summary>
    Dim SD As DateTime
    Dim ED As DateTime
    ''' <summary>
    ''' SDs and EDs are the SQL string forms of SD and ED, pasted into query text as quoted
    ''' literals.
    ''' </summary>
    Dim SDs As String
    Dim EDs As String


    ''' <summary>
    ''' Only builds the controls. The overload below chains to this one and then supplies the IDs
    ''' and the book that every query needs.
    ''' </summary>
    Sub New()

        InitializeComponent()

    End Sub
    ''' <summary>
    ''' The IDs and the book are stored before the pickers are set and Exe is called, because Exe's
    ''' queries read CF_ID, PS_ID, iBook and iBu. The default range runs from January of the current
    ''' year to today.
    ''' </summary>
    Sub New(ByVal xAW As ERP.t_Awarehouse, ByVal xBook As ERP.Ac_Book, ByVal xCF_ID As Integer, ByVal xPS_ID As Integer)
        Me.New()

        CF_ID = xCF_ID
        PS_ID = xPS_ID
        txtPS_ID.Text = xPS_ID

        AW = xAW
        iBu = xBook.Bu
        iBook = xBook

        ' Only the year and month of each picker matter, because Ini_Date replaces the day with 1.
        dtpFromMonth.Value = New DateTime(Today.Year, 1, 1)
        dtpToMonth.Value = Today

        ' The CheckedChanged handler links this box to the detail panel, so unchecking it
        ' collapses Panel2 of scReport_Detail.
        cbShowReportDetail.Checked = False

        ' First load. btnQuery repeats it after the user changes the range.
        Exe()

    End Sub
    ''' <summary>
    ''' Turns the two pickers into the shared range fields. The day part of each picker is dropped.
    ''' </summary>
    Private Sub Ini_Date()
        SYe = dtpFromMonth.Value.Year
        SMo = dtpFromMonth.Value.Month
        EYe = dtpToMonth.Value.Year
        EMo = dtpToMonth.Value.Month
        SD = New DateTime(SYe, SMo, 1)
        ' DateAdd moves past a December To month into January of the next year, so ED stays
        ' exclusive across year ends.
        ED = DateAdd(DateInterval.Month, 1, New DateTime(EYe, EMo, 1))
        SDs = DC.Date_To_SQL_String(SD)
        EDs = DC.Date_To_SQL_String(ED)
    End Sub
    ''' <summary>
    ''' Runs each source query once for the whole range, then builds one row per month of tDT by
    ''' looking up each source by (Y,M). The row order is month order, which the chart's axis labels
    ''' rely on.
    ''' </summary>
    Private Function Real_Time_Stat_Sale() As DataTable

        ' Must come first: every SQL_ function called below reads SD, ED, SDs or EDs.
        Ini_Date()

        ' DT_Inv holds running stock totals per month (Inv, GoodQty, NGQty), not monthly
        ' movements.
        Dim DT_Inv As DataTable = DC.GetTable(SQL_Inv, True)

        ' DT_OnWay holds one OnWay figure per month, counted back from the current open
        ' deliveries.
        Dim DT_OnWay As DataTable = DC.GetTable(SQL_OnWay_V2, True)

        ' DTIO holds the movements within each month, one column per group of title IDs. The
        ' year-to-date sums further down are Compute calls over this table.
        Dim DTIO As DataTable = DC.GetTable(SQL_In_Out(), True)
        '***********结算应收款
        Dim DT_NiL As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty, True)
        ' Invoiced quantity and value per invoice month, with CI_Type 4 invoices excluded.
        Dim DT_Iv As DataTable = DC.GetTable(SQL_Invoiced(), True)
        ' DT_Px holds price rows keyed by the year and month of their EffectiveDate.
        ' Get_Price_Mass and Get_Price_BackUp read from it.
        Dim DT_Px As DataTable = DC.GetTable(SQL_Get_Price, True)

        Dim DT_NP As DataTable = DC.GetTable(SQL_NotPay, True)
        Dim DT_Py As DataTable = DC.GetTable(SQL_Pay, True)
        Dim DT_WP As DataTable = DC.GetTable(SQL_Warrent_Punish, True)


        ' Top 0 returns no rows and only defines the column shape: literals 0 give integer columns
        ' and 0.0 give numeric ones. The order of these columns is the order that the L0 and L1
        ' header arrays in SetupColumnHeader follow position by position, so a column added here
        ' needs an entry in both arrays.
        Dim tDT As DataTable = DC.GetTable("Select Top 0  0 As 年, 0 as 月, 0 As 上月结余, 0 As 配套入库,0 As 不合格入库, 0 As 配套出库, 0 As 备品出库, 0 As 零售出库, 0 As [0公里],0 As 三包, 0 As 其它, 0 As 本月结余, 0 As 合格结余, 0 As 不合格结余,0 As 在途, 0.0 As [库存金额(90%)], 0 As 结算上月结余, 0 As 结算本月入库, 0 As 结算数量, 0.0 As 单价含税, 0.0 As 金额, 0 As 本月退件, 0 As 结算本月结余, 0.0 As 结余金额,0.0 As 累计入库, 0.0 As 累计出库, 0.0 As 本月出库金额,  0.0 As 累计出库金额, 0.0 As 累计结算数量, 0.0 As 累计结算金额汇总", True)

        ' DateDiff counts month boundaries from SD to ED, and ED is already one month past the To
        ' month, so the minus one makes the loop cover exactly the chosen months. For example, SD
        ' in month 1 and ED in month 6 give DateDiff 5, nM 4, and passes 0 to 4 cover months 1 to
        ' 5.
        Dim nM As Long = DateDiff(DateInterval.Month, SD, ED) - 1
        For Imo = 0 To nM

            ' CD is the first day of the month handled in this pass. Its year and month are the
            ' lookup key for this row.
            Dim CD As Date = DateAdd(DateInterval.Month, Imo, SD)
            Dim Ye As Integer = CD.Year
            Dim Mo As Integer = CD.Month

            Dim nR As DataRow = tDT.NewRow

            nR("年") = Ye
            nR("月") = Mo

            ''''''Inv and OnWay
            Dim iOnWay As Decimal = DC.Isnull(DC.Find_In_Table(DT_OnWay, "Y,M", New Object() {DC.GetLM_Ye(CD), DC.GetLM_Mo(CD)}, "OnWay"), 0)
            Dim iInv As Decimal = DC.Isnull(DC.Find_In_Table(DT_Inv, "Y,M", New Object() {DC.GetLM_Ye(CD), DC.GetLM_Mo(CD)}, "Inv"), 0)
            ' 上月结余 adds the OnWay and Inv totals from the rows keyed by DC.GetLM_Ye(CD) and
            ' DC.GetLM_Mo(CD), not by Ye and Mo.
            nR("上月结余") = iOnWay + iInv

            ' These copy the per-month movement columns of DTIO. Note the renames: 0公里 takes NGOut
            ' and 三包 takes WarrantIn.
            nR("配套入库") = DC.Find_In_Table(DTIO, "Y,M", New Object() {Ye, Mo}, "SetIn")
            nR("不合格入库") = DC.Find_In_Table(DTIO, "Y,M", New Object() {Ye, Mo}, "NGIn")
            nR("配套出库") = DC.Find_In_Table(DTIO, "Y,M", New Object() {Ye, Mo}, "SetOut")
            nR("备品出库") = DC.Find_In_Table(DTIO, "Y,M", New Object() {Ye, Mo}, "BackOut")
            nR("零售出库") = DC.Find_In_Table(DTIO, "Y,M", New Object() {Ye, Mo}, "RetailOut")
            nR("0公里") = DC.Find_In_Table(DTIO, "Y,M", New Object() {Ye, Mo}, "NGOut")
            nR("三包") = DC.Find_In_Table(DTIO, "Y,M", New Object() {Ye, Mo}, "WarrantIn")
            nR("其它") = DC.Find_In_Table(DTIO, "Y,M", New Object() {Ye, Mo}, "OtherOut")
            ' 合格结余, 不合格结余 and 在途 are running totals as of this month, taken from DT_Inv and
            ' DT_OnWay and not from DTIO.
            nR("合格结余") = DC.Find_In_Table(DT_Inv, "Y,M", New Object() {Ye, Mo}, "GoodQty")
            nR("不合格结余") = DC.Find_In_Table(DT_Inv, "Y,M", New Object() {Ye, Mo}, "NGQty")
            nR("在途") = DC.Find_In_Table(DT_OnWay, "Y,M", New Object() {Ye, Mo}, "OnWay")


            ' The month's closing stock is good plus not-good plus on the way. For example, 80 + 5
            ' + 15 gives 100.
            nR("本月结余") = DC.Isnull(nR("合格结余"), 0) + DC.Isnull(nR("不合格结余"), 0) + DC.Isnull(nR("在途"), 0)


            ' Batch price with tax taken from the newest price row dated at or before this month.
            ' It is 0 when there is none.
            nR("单价含税") = Get_Price_Mass(DT_Px, Ye, Mo)
            ' Stock value at 90% of balance times price, stored as formatted text. For example,
            ' 100 × 12.5 × 0.9 = 1125 is shown as 1,125.
            nR("库存金额(90%)") = Format(DC.Isnull(nR("本月结余"), 0) * DC.Isnull(nR("单价含税"), 0) * 0.9, "###,###,###,###,###,##0.##")

            '''Sale
            nR("结算上月结余") = DC.Find_In_Table(DT_NiL, "Y,M", New Object() {DC.GetLM_Ye(CD), DC.GetLM_Mo(CD)}, "Qty")

            ' When 备品出库 has no value, 配套出库 is copied as it is (including a missing value).
            ' Otherwise the two are added, so 40 and 5 give 45.
            If IsDBNull(nR("备品出库")) Then
                nR("结算本月入库") = nR("配套出库")
            Else
                nR("结算本月入库") = DC.Isnull(nR("配套出库"), 0) + DC.Isnull(nR("备品出库"), 0)
            End If

            ' 结算数量 and 金额 are the invoice figures of this very month. 本月退件 reuses 不合格入库.
            nR("结算数量") = DC.Find_In_Table(DT_Iv, "Y,M", New Object() {Ye, Mo}, "InvoicedQty")
            nR("金额") = DC.Find_In_Table(DT_Iv, "Y,M", New Object() {Ye, Mo}, "InvoicedValue")
            nR("本月退件") = nR("不合格入库")

            ' When this month has no DT_NiL row, the figure falls back to the row under the
            ' DC.GetLM_ key, the same one 结算上月结余 uses.
            nR("结算本月结余") = DC.Find_In_Table(DT_NiL, "Y,M", New Object() {Ye, Mo}, "Qty")
            If IsDBNull(nR("结算本月结余")) Then nR("结算本月结余") = DC.Find_In_Table(DT_NiL, "Y,M", New Object() {DC.GetLM_Ye(CD), DC.GetLM_Mo(CD)}, "Qty")

            ' Value of the uninvoiced balance at the batch price. For example, 40 × 12.5 gives
            ' 500.
            nR("结余金额") = Format(DC.Isnull(nR("结算本月结余"), 0) * DC.Isnull(nR("单价含税"), 0), "###,###,###,###,###,##0.##")

            ' This sums the DTIO rows of year Ye up to and including month Mo.
            Dim sYTD As String = "Y=" & Ye & " And M<=" & Mo
            ' Compute gives DBNull when no DTIO row of year Ye falls at or before month Mo, and
            ' that value is stored as it is.
            nR("累计入库") = DTIO.Compute("Sum(SetIn)", sYTD)
            ' The year-to-date backup quantity is computed once and used both in 累计出库 and in
            ' 累计出库金额 below.
            Dim vSUMQC = DTIO.Compute("Sum(BackOut)", sYTD)
            ' Same null rule as 结算本月入库: without backup issues the set-issue sum is stored on its
            ' own.
            If IsDBNull(vSUMQC) Then
                nR("累计出库") = DTIO.Compute("Sum(SetOut)", sYTD)
            Else
                nR("累计出库") = DC.Isnull(DTIO.Compute("Sum(SetOut)", sYTD), 0) + DC.Isnull(vSUMQC, 0)
            End If

            ' The month's issue value prices set issues at the batch price. Backup issues, when
            ' present, use the backup price. For example, 40 × 12.5 + 5 × 15 gives 575.
            If IsDBNull(nR("备品出库")) Then
                nR("本月出库金额") = DC.FormatDot4(DC.Isnull(nR("配套出库"), 0) * DC.Isnull(nR("单价含税"), 0))
            Else
                Dim iPackUp As Decimal = Get_Price_BackUp(DT_Px, Ye, Mo)
                nR("本月出库金额") = DC.FormatDot4(DC.Isnull(nR("配套出库"), 0) * DC.Isnull(nR("单价含税"), 0) + DC.Isnull(nR("备品出库"), 0) * iPackUp)
            End If
            ' The year's set and backup issues up to month Mo, priced as 本月出库金额 prices the month's.
            nR("累计出库金额") = DC.FormatDot4(DC.Isnull(DTIO.Compute("Sum(SetOut)", sYTD), 0) * DC.Isnull(nR("单价含税"), 0) + DC.Isnull(vSUMQC, 0) * Get_Price_BackUp(DT_Px, Ye, Mo))

            ' As with 累计入库, this is the sum over the DT_Iv rows of year Ye up to month Mo.
            nR("累计结算数量") = DT_Iv.Compute("Sum(InvoicedQty)", sYTD)
            nR("累计结算金额汇总") = DT_Iv.Compute("Sum(InvoicedValue)", sYTD)

            ' A row is added for every month of the range, even when every lookup came back empty.
            tDT.Rows.Add(nR)
        Next

        Return tDT

    End Function

    ''' <summary>
    ''' The filter compares one integer per row, Y*100+M, so year and month order together. In the
    ''' VB expression, Y * 100 + M is worked out before the &amp; joins it to the text. For month 4
    ''' of year Y, a row from month 1 of Y and one from month 11 of the year before both qualify.
    ''' Sorting Y Desc, M Desc puts the month-1 row first, and its 批量含税价 is returned.
    ''' </summary>
    Private Function Get_Price_Mass(ByVal dtPrice As DataTable, ByVal Y As Integer, ByVal M As Integer) As Decimal

        Dim XCR As DataRow() = dtPrice.Select("Y*100+M<=" & Y * 100 + M, "Y Desc, M Desc")
        If XCR.Length >= 1 Then
            Return DC.Isnull(XCR(0)("批量含税价"), 0)
        Else
            Return 0
        End If

    End Function
    ''' <summary>
    ''' Same lookup as Get_Price_Mass, but it returns the 备品含税价 column. Only the rows SQL_Get_Price
    ''' returned can match, and those are the price records in force on SDs.
    ''' </summary>
    Private Function Get_Price_BackUp(ByVal dtPrice As DataTable, ByVal Y As Integer, ByVal M As Integer) As Decimal
        Dim XCR As DataRow() = dtPrice.Select("Y*100+M<=" & Y * 100 + M, "Y Desc, M Desc")
        If XCR.Length >= 1 Then
            Return DC.Isnull(XCR(0)("备品含税价"), 0)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Returns a batch of several SQL statements. It loads this customer's and product's monthly
    ''' stock movements into #TM, adds zero rows for months without movement, and then selects
    ''' running totals per month. The grouped query below has no lower date bound, so the totals
    ''' include all history before SD.
    ''' </summary>
    Private Function SQL_Inv() As String
        Dim sSQL As String

        ' Ac_IO*Ac_Quantity gives the signed movement. DQ covers status IDs 101, 107 and 102
        ' together, DGoodQty covers 101 only, and DNGQty covers 107 and 102.
        sSQL = "Select datepart(yyyy,ac_date) As Y, datepart(month,ac_date) As M, Sum(Ac_IO*Ac_Quantity) As DQ, "
        sSQL &= " Sum(Case When Status_ID=101 Then Ac_IO*Ac_Quantity Else 0 End) As DGoodQty, "
        sSQL &= " Sum(Case When Status_ID=107 Or Status_ID=102 Then Ac_IO*Ac_Quantity Else 0 End) As DNGQty "
        sSQL &= " From [" & iBook.Ac_Table & "] As Ac "
        ' The customer filter goes through the lot table: only lots whose Des_ID is CF_ID count.
        sSQL &= " Inner Join " & iBook.Bu.Lot_Table & " As L On Ac.LotID=L.LotID "
        sSQL &= " Where (Status_ID=101 Or Status_ID=107 Or Status_ID=102) "
        sSQL &= " And Ac.Ac_Date< '" & EDs & "'"
        sSQL &= " And L.Des_ID=" & CF_ID & " And Ac.PS_ID=" & PS_ID
        sSQL &= " Group By datepart(yyyy,ac_date), datepart(month,ac_date) "

        ' The grouped query is run once here on its own, only to learn which months already have a
        ' row.
        Dim DT As DataTable = DC.GetTable(sSQL, True)

        Dim iCD As DateTime
        Dim iY, iM As Integer
        Dim Info_Add As String = ""
        ' The loop runs from the month before SD through ED's month. Months with no movement get a
        ' zero row so their running totals still appear.
        Dim nM As Integer = DateDiff(DateInterval.Month, SD, ED)
        For X = -1 To nM
            iCD = DateAdd(DateInterval.Month, X, SD)
            iY = iCD.Year
            iM = iCD.Month
            ' Only months that are missing are inserted. A second row for a month that already
            ' exists would be counted twice in the running sums.
            If DC.Find_In_Table_First_Row(DT, "Y,M", New Object() {iY, iM}) Is Nothing Then
                Info_Add &= vbCrLf & "Insert Into #TM (Y,M,DQ,DGoodQty,DNGQty) Values (" & iY & "," & iM & ",0,0,0); "
            End If
        Next

        ' SELECT INTO creates #TM from the grouped result, so the INSERT lines must follow it in
        ' the same batch.
        Dim sSQL1 As String = "Select * Into #TM From (" & sSQL & ") As X ; " & vbCrLf & Info_Add


        sSQL1 &= vbCrLf & "Select Y,M,DQ, "
        ' Each correlated subquery sums every #TM row up to and including the outer row's month.
        ' For example, DQ values 10, -3 and 5 in three months give Inv 10, 7 and 12.
        sSQL1 &= " Inv= (Select Sum(Sub.DQ) From #TM As Sub Where Sub.Y*100+Sub.M <=Ori.Y*100+Ori.M), "
        sSQL1 &= " GoodQty= (Select Sum(Sub.DGoodQty) From #TM As Sub Where Sub.Y*100+Sub.M <=Ori.Y*100+Ori.M), "
        sSQL1 &= " NGQty= (Select Sum(Sub.DNGQty) From #TM As Sub Where Sub.Y*100+Sub.M <=Ori.Y*100+Ori.M)  "
        sSQL1 &= " From #TM As Ori  Order By Ori.Y, Ori.M "


        Return sSQL1

    End Function
    ''' <summary>
    ''' Works backward from the present. dTotalOnWay is the quantity on open deliveries (Done 0)
    ''' that has not yet been received into iBook. Each month's net flow DQ is quantity dispatched
    ''' minus quantity received. A month's OnWay is dTotalOnWay minus the DQ of all later months.
    ''' For example, a total of 30 with later DQ values 10 and -4 gives 30 − 6 = 24.
    ''' </summary>
    Private Function SQL_OnWay_V2() As String
        Dim dTotalOnWay As Decimal = 0

        Dim sSQL As String = "Select Distinct AD.Delivery_ID From Account_Delivery As AD " & _
                             " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                             " Where Isnull(AD.Done,0)=0 And ADS.Ac_Title_ID In (657,658)" & _
                             " And ADS.CF_ID=" & CF_ID


        ' Books that hold delivery sheets of open deliveries for this customer. Each has its own
        ' stock table, so the dispatched quantity has to be read from each one.
        Dim DT_Books As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " & _
                                                " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                                " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
                                                " Where Isnull(AD.Done,0)=0 And ADS.CF_ID=" & CF_ID, True)

        If DT_Books.Rows.Count > 0 Then


            Dim sSQL_Books As String = ""

            ' One SUM query per book table, joined on the sheet SID and chained with UNION ALL.
            For I = 0 To DT_Books.Rows.Count - 1
                Dim AcTable As String = DT_Books.Rows(I)("Ac_Table")
                Dim sSQLI As String = "Select Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " & _
                                     " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                     " Inner Join " & AcTable & " As Ac On Ac.SID=ADS.SID " & _
                                     " Where Isnull(AD.Done,0)=0 And ADS.Ac_Title_ID In (657,658) " & _
                                     " And ADS.CF_ID=" & CF_ID & " And Ac.PS_ID=" & PS_ID

                If I = 0 Then
                    sSQL_Books = sSQLI
                Else
                    sSQL_Books &= vbCrLf & " Union All " & vbCrLf & sSQLI
                End If
            Next

            ' With several books, the UNION gives one row per book, so the outer SUM merges them.
            ' With one book, the query already returns a single row.
            If DT_Books.Rows.Count > 1 Then
                sSQL_Books = "Select Sum(Delivery_Qty) As Delivery_Qty From (" & sSQL_Books & ") As Books "
            End If

            Dim DQty_Delivery As Decimal = DC.Isnull(DC.GetRow(sSQL_Books, Nothing)("Delivery_Qty"), 0)

            ' Quantity received into this form's book against open deliveries, matched on
            ' Delivery_ID with Ac_Entity equal to CF_ID.
            Dim DQty_In As Decimal = DC.Isnull(DC.GetRow("Select Sum(Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " & _
                                                         " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " & _
                                                         " Where Isnull(AD.Done,0)=0 And Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID=" & PS_ID, Nothing)("In_Qty"), 0)


            dTotalOnWay = DQty_Delivery - DQty_In

        Else
            dTotalOnWay = 0
        End If


        ' Books of deliveries dated on or after SD, whether open or done. These feed the monthly
        ' dispatch figures.
        Dim DT_Books_All As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " & _
                                        " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                        " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
                                        " Where AD.Delivery_Date>='" & DC.Date_To_SQL_String(SD) & "' And ADS.CF_ID=" & CF_ID, True)

        Dim sSQL_Books_All As String = ""

        If DT_Books_All.Rows.Count > 0 Then

            For I = 0 To DT_Books_All.Rows.Count - 1
                Dim AcTable As String = DT_Books_All.Rows(I)("Ac_Table")
                ' Dispatched quantity per delivery month from one book, with sheets limited to
                ' title IDs 657 and 658.
                Dim sSQLI As String = "Select Datepart(yyyy,AD.Delivery_Date) As Y, datepart(month,AD.Delivery_Date) As M, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " & _
                                " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                " Inner Join " & AcTable & " As Ac On Ac.SID=ADS.SID " & _
                                " Where AD.Delivery_Date>='" & DC.Date_To_SQL_String(SD) & "' " & _
                                " And ADS.Ac_Title_ID In (657,658) " & _
                                " And ADS.CF_ID=" & CF_ID & " And Ac.PS_ID=" & PS_ID & _
                                " Group By Datepart(yyyy,AD.Delivery_Date), datepart(month,AD.Delivery_Date) "


                If I = 0 Then
                    sSQL_Books_All = sSQLI
                Else
                    sSQL_Books_All &= vbCrLf & " Union All " & vbCrLf & sSQLI
                End If
            Next

            If DT_Books_All.Rows.Count > 1 Then
                ' With several books, a month can appear once per book, so the rows are summed
                ' again by Y and M.
                sSQL_Books_All = "Select Y,M, Sum(Delivery_Qty) As Delivery_Qty From (" & sSQL_Books_All & ") As Books Group By Y,M "
            End If
        Else
            ' Empty result with the right column names, so the FULL OUTER JOIN below still runs
            ' when no deliveries are found.
            sSQL_Books_All = "Select Top 0 0 As Y, 0 As M, 0 As Delivery_Qty "

        End If



        ' Receipts into iBook under title 801 that carry a Delivery_ID, grouped by receipt month
        ' from SD onward.
        Dim SqlIn As String = "Select Datepart(yyyy,AC.Ac_Date) As Y, datepart(month,AC.Ac_Date) As M, Sum(Ac.Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " & _
                              " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0 And AC.Ac_Date>='" & DC.Date_To_SQL_String(SD) & "' " & _
                              " And Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID=" & PS_ID & _
                              " Group By Datepart(yyyy,AC.Ac_Date), datepart(month,AC.Ac_Date) "


        ' The FULL OUTER JOIN keeps months that have only dispatches or only receipts, and the
        ' Isnull pair takes Y and M from whichever side exists.
        Dim sSQLMs As String = "Select Isnull(QOut.Y,QIn.Y) As Y, Isnull(QOut.M,QIn.M) As M, " & _
                               "Isnull(QOut.Delivery_Qty,0)-Isnull(QIn.In_Qty,0) As DQ " & vbCrLf & _
                               " From (" & sSQL_Books_All & ") As QOut " & vbCrLf & _
                               " Full Outer Join (" & SqlIn & ") As QIn " & vbCrLf & _
                               " On QOut.Y=QIn.Y And QOut.M=QIn.M "

        ' Run once here only to learn which months have flow, as in SQL_Inv.
        Dim DT_Stat As DataTable = DC.GetTable(sSQLMs, True)


        Dim iCD_NCrt As DateTime
        Dim iY_NCrt, iM_NCrt As Integer
        Dim Info_Add_NCrt As String = ""
        ' Months from the month before SD through ED's month that have no flow get a zero row, so
        ' each of them still gets an OnWay line.
        For X = -1 To DateDiff(DateInterval.Month, SD, ED)
            iCD_NCrt = DateAdd(DateInterval.Month, X, SD)
            iY_NCrt = iCD_NCrt.Year
            iM_NCrt = iCD_NCrt.Month
            If DC.Find_In_Table_First_Row(DT_Stat, "Y,M", New Object() {iY_NCrt, iM_NCrt}) Is Nothing Then
                Info_Add_NCrt &= vbCrLf & "Insert Into #OnWayM (Y,M,DQ) Values (" & iY_NCrt & "," & iM_NCrt & ",0); "
            End If
        Next

        Dim sSQL_OnWay As String = "Select * Into #OnWayM From (" & sSQLMs & ") As Dx; " & vbCrLf & _
                             Info_Add_NCrt


        ' dTotalOnWay is written into the SQL as a number. Sub rows later than Ori are subtracted,
        ' and Isnull gives 0 for the last month, so the last month's OnWay equals dTotalOnWay.
        sSQL_OnWay &= " Select Y,M, OnWay= " & dTotalOnWay & " - Isnull((Select Sum(Sub.DQ) From #OnWayM As Sub " & _
                      " Where Sub.Y*100+Sub.M > Ori.Y*100+Ori.M),0)  " & _
                      " From #OnWayM As Ori "

        Return sSQL_OnWay

    End Function
    ''' <summary>
    ''' Monthly movement totals per group of title IDs for lots destined to CF_ID, from the start of
    ''' the book up to ED. Set-in, NG-in and warranty-in sum Ac_IO*Ac_Quantity. Set-out and NG-out
    ''' use the negative of that product. Backup, retail and other outs sum Ac_Quantity with no
    ''' Ac_IO factor.
    ''' </summary>
    Private Function SQL_In_Out()
        Dim sSQL As String

        sSQL = "Select Datepart(yyyy,AC.Ac_Date) As Y, datepart(month,AC.Ac_Date) As M,"
        '----Set In
        sSQL &= " Sum(Case When Ac_Title_ID In (800,801,804,807,808,809,840,841,843) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
        '----NG In
        sSQL &= " Sum(Case When Ac_Title_ID In (820) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
        '----Set Out
        sSQL &= " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
        '----Back Out
        sSQL &= " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
        '----Retail Out 
        sSQL &= " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
        '----NG Out
        sSQL &= " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "

        '----Warrent In
        sSQL &= " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "

        '----Other Out
        sSQL &= " Sum(Case When Ac_Title_ID In (825,842) Then Ac_Quantity Else 0 End) As OtherOut "

        sSQL &= "  From [" & iBook.Ac_Table & "] As Ac "
        sSQL &= " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
        ' There is no lower date bound, so DTIO also holds months before SD, and the year-to-date
        ' Compute sums in Real_Time_Stat_Sale read them.
        sSQL &= " Where Ac_Date< '" & DC.Date_To_SQL_String(ED) & "'"
        sSQL &= " And L.Des_ID=" & CF_ID & " And Ac.PS_ID=" & PS_ID
        sSQL &= " Group By Datepart(yyyy,AC.Ac_Date), datepart(month,AC.Ac_Date) " & vbCrLf

        Return sSQL

    End Function
    ''' <summary>
    ''' Invoiced quantity and tax-inclusive value per invoice month for this customer and product,
    ''' up to EDs. CI_Type 4 invoices are left out here and counted only by SQL_Warrent_Punish.
    ''' </summary>
    Private Function SQL_Invoiced()
        Dim sSQL As String

        sSQL = "Select " & _
               " DatePart(yyyy,CU_Invoice.CI_Date) As Y,DatePart(month,CU_Invoice.CI_Date) as M, Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  " & _
               " From Cu_Invoice " & _
               " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID " & _
               " Where " & _
               "  Cu_Invoice.CI_Date< '" & EDs & "' " & _
               " And Cu_Invoice.CF_ID= " & CF_ID & " And CII.PS_ID=" & PS_ID & _
               " And Not Cu_Invoice.CI_Type=4 " & _
               " Group By DatePart(yyyy,CU_Invoice.CI_Date),DatePart(month,CU_Invoice.CI_Date)  "

        Return sSQL

    End Function

    ''' <summary>
    ''' Uninvoiced quantity per month as a running total. Sale_Value quantities (S_Qty*Ac_IO) are
    ''' grouped by sale month, and the quantities invoiced against them are grouped by invoice
    ''' month. The two are joined, their monthly difference DQ is summed up to each month, and the
    ''' result is returned as Qty. For example, sales 100 and 50 with invoicing 60 and 70 give DQ 40
    ''' and -20, and Qty 40 and 20.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty() As String

        Dim sSQL As String = "Select "
        sSQL &= "DatePart(yyyy,S_Date) As Y, DatePart(month,S_Date) As M, Sum(S_Qty*Ac_IO) As SV_Qty "
        sSQL &= " From Sale_Value "
        sSQL &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        sSQL &= " And CF_ID=" & CF_ID & " And PS_ID=" & PS_ID
        sSQL &= " Group By DatePart(yyyy,S_Date),DatePart(month,S_Date) "

        ' Links each sale value to its invoice lines through SV_CII, which records how much of
        ' each sale each invoice line covers.
        Dim sSQL1 As String = " Select "
        sSQL1 &= " DatePart(yyyy,CU_Invoice.CI_Date) As Y, DatePart(month,CU_Invoice.CI_Date) As M, Sum(SV_Cii.Qty) As Invoiced_Qty "
        sSQL1 &= " From Sale_Value "
        sSQL1 &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        sSQL1 &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        sSQL1 &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        sSQL1 &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        sSQL1 &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID= " & PS_ID
        sSQL1 &= " Group By DatePart(yyyy,CU_Invoice.CI_Date),DatePart(month,CU_Invoice.CI_Date) "


        Dim sSQL2 As String = "Select Isnull(SV.Y, C.Y) As Y, Isnull(SV.M,C.M) As M, Isnull(SV.SV_Qty,0)-Isnull(C.Invoiced_Qty,0) As DQ " & _
                              "From (" & sSQL & ") As SV " & vbCrLf & _
                             " Full Outer Join (" & sSQL1 & ") As C " & vbCrLf & _
                             " On SV.Y=C.Y And SV.M=C.M "

        ' #NiM is created from sSQL2, while DT_Stat runs sSQL2 directly to see which months
        ' already exist.
        Dim sMs As String = "Select * Into #NiM From (" & sSQL2 & ") as Ni; " & vbCrLf
        Dim DT_Stat As DataTable = DC.GetTable(sSQL2, True)
        Dim iCD_NCrt As DateTime

        Dim iY_NCrt, iM_NCrt As Integer
        Dim Info_Add_NCrt As String = ""
        For X = -1 To DateDiff(DateInterval.Month, SD, ED)
            iCD_NCrt = DateAdd(DateInterval.Month, X, SD)
            iY_NCrt = iCD_NCrt.Year
            iM_NCrt = iCD_NCrt.Month
            If DC.Find_In_Table_First_Row(DT_Stat, "Y,M", New Object() {iY_NCrt, iM_NCrt}) Is Nothing Then
                Info_Add_NCrt &= vbCrLf & "Insert Into #NiM (Y,M,DQ) Values (" & iY_NCrt & "," & iM_NCrt & ",0); "
            End If
        Next

        ' Temp table, then the zero-row inserts, then the running-total select. The Isnull turns a
        ' month with no earlier rows into 0.
        Dim sSQL_Ni As String = sMs & vbCrLf & Info_Add_NCrt & vbCrLf & _
                                " select Y,M, " & _
                                " Qty = Isnull( (Select Sum(Sub.DQ) From #NiM as Sub " & _
                                " Where Sub.Y*100+Sub.M<=Ori.Y*100+Ori.M),0)  " & _
                                " From #NiM As Ori "


        Return sSQL_Ni

    End Function

    ''' <summary>
    ''' Price records from the current table cu_pr and the history table cu_pr_his, limited to
    ''' records in force on SDs that have a non-zero batch or backup price. Y and M come from
    ''' EffectiveDate, which is the key the Get_Price_ functions compare against.
    ''' </summary>
    Private Function SQL_Get_Price() As String
        Dim iSQL1 As String
        Dim iSQL2 As String

        iSQL1 = "Select Datepart(yyyy,EffectiveDate) as Y, Datepart(month,EffectiveDate) As M,PricePlusTax As 批量含税价," & _
                    "BackUpPlusTax As 备品含税价 From cu_pr " & _
                    "  Where cu_pr.cf_id=" & CF_ID & " And PS_ID=" & PS_ID & _
                    " And '" & SDs & "' >= cu_pr.EffectiveDate And '" & SDs & "' < ExpireDate " & _
                    " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        iSQL2 = "Select Datepart(yyyy,EffectiveDate) as Y, Datepart(month,EffectiveDate) As M,PricePlusTax As 批量含税价," & _
                    " BackUpPlusTax As 备品含税价 From cu_pr_his  " & _
                    " Where cf_id =" & CF_ID & " And PS_ID=" & PS_ID & _
                    " And '" & SDs & "' >= EffectiveDate And '" & SDs & "' < ExpireDate " & _
                    " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Return iSQL1 & " union all " & iSQL2

    End Function
    ''' <summary>
    ''' Company-level receivable per month: invoice totals minus payments, summed up to each month
    ''' as LeftPay. It covers every product of the customer, not just PS_ID.
    ''' </summary>
    Private Function SQL_NotPay() As String
        Dim sSQL As String

        sSQL = "Select Datepart(yyyy,CI_Date) As Y, DatePart(month,CI_Date) As M, Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        sSQL &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And CI_Date<'" & EDs & "' "
        sSQL &= " Group By Datepart(yyyy,CI_Date), DatePart(month,CI_Date) "

        Dim sSQL1 As String = "Select Datepart(yyyy,Pay_Date) As Y, DatePart(month,Pay_Date) As M, Sum(Pay_Money) As Pay From Cu_Pay "
        sSQL1 &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date<'" & EDs & "' "
        sSQL1 &= " Group By  Datepart(yyyy,Pay_Date), DatePart(month,Pay_Date) " & " "

        Dim sSQL2 As String = "Select Isnull(IV.Y,P.Y) As Y, Isnull(IV.M,P.M) As M, Isnull(Iv.Invoice,0)-Isnull(P.Pay,0) As NP " & _
                              "From (" & sSQL & ") As IV" & _
                              "   Full Outer Join (" & sSQL1 & ") As P " & _
                              " On IV.Y=P.Y And IV.M=P.M "

        ' #NPM is created and then read in the same batch. No zero rows are added here, so only
        ' months with invoices or payments appear.
        Dim sSQL_PM As String = "Select * Into #NPM From (" & sSQL2 & ") As Np; "

        Dim sSQL_NPM As String = "Select Y,M," & _
                                     " LeftPay = (Select Sum(Sub.NP) From #NPM As Sub Where Sub.Y*100+Sub.M<=Ori.Y*100+Ori.M) " & _
                                     " From #NPM As Ori "

        Return sSQL_PM & sSQL_NPM

    End Function
    ''' <summary>
    ''' Payments per month, split by Is_Acceptance: 0 or null go to Cash, 1 goes to Acceptance.
    ''' </summary>
    Private Function SQL_Pay() As String
        Dim sSQL As String

        sSQL = "Select Datepart(yyyy,Pay_Date) As Y, DatePart(month,Pay_Date) As M, Sum(Pay_Money) As Pay, "
        sSQL &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, "
        sSQL &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance "
        sSQL &= " From Cu_Pay "
        sSQL &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date<'" & EDs & "' "
        sSQL &= " Group By  Datepart(yyyy,Pay_Date), DatePart(month,Pay_Date) " & " "

        Return sSQL

    End Function
    ''' <summary>
    ''' Negated total of CI_Type 4 invoices per month for this customer.
    ''' </summary>
    Private Function SQL_Warrent_Punish() As String
        Return "Select " & _
               "  Datepart(yyyy,CI_Date) As Y, DatePart(month,CI_Date) As M, -Sum(CI_MoneyPlusTax) As InvoicedValue  " & _
               " From Cu_Invoice " & _
               " Where " & _
               " Cu_Invoice.CI_Date< '" & EDs & "' " & _
               " And Cu_Invoice.CF_ID = " & CF_ID & _
               " And Cu_Invoice.CI_Type=4 " & _
               " Group By  Datepart(yyyy,CI_Date), DatePart(month,CI_Date)  "
    End Function


    ''' <summary>
    ''' Sets short captions, then builds a three-line header: rows 0 and 1 hold group titles, and
    ''' row 2 holds the captions. Equal adjacent texts merge into one cell. Must run after
    ''' fgMR.DataSource is set, because it finds columns by names that only exist once the table is
    ''' bound.
    ''' </summary>
    Private Sub SetupColumnHeader()

        fgMR.Cols("配套出库").Caption = "配套"
        fgMR.Cols("备品出库").Caption = "备品"
        fgMR.Cols("零售出库").Caption = "零售"
        fgMR.Cols("本月结余").Caption = "结余"
        fgMR.Cols("合格结余").Caption = "合格"
        fgMR.Cols("不合格结余").Caption = "不合格"
        fgMR.Cols("结算上月结余").Caption = "上月结余"
        fgMR.Cols("结算本月入库").Caption = "本月入库"
        fgMR.Cols("结算数量").Caption = "数量"
        fgMR.Cols("结算本月结余").Caption = "本月结余"
        fgMR.Cols("结余金额").Caption = "客户处结余金额"
        fgMR.Cols("累计入库").Caption = "入库"
        fgMR.Cols("累计出库").Caption = "数量"
        fgMR.Cols("本月出库金额").Caption = "本月金额"
        fgMR.Cols("累计出库金额").Caption = "累计金额"
        fgMR.Cols("累计结算数量").Caption = "数量"


        ' The captions just set sit in row 0. Moving that row to index 2 leaves rows 0 and 1 free
        ' for the two group lines written below.
        fgMR.Rows(0).Move(2)

        ' L0 and L1 give one entry per data column, in tDT's column order. Repeated texts such as
        ' "本月出库" over six columns merge into one spanning header.
        Dim L0 As New List(Of String)
        L0.AddRange(New String() {"年", "月", "上月结余", "入库", "入库", _
                                  "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", _
                                  "本月结余", "本月结余", "本月结余", "本月结余", _
                                  "库存金额(90%)", _
                                  "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", _
                                  "客户处结余金额", _
                                  "累计", "累计", "累计", "累计", "累计", "累计"})

        Dim L1 As New List(Of String)
        L1.AddRange(New String() {"年", "月", "上月结余", "配套入库", "不合格入库", _
                                  "配套", "备品", "零售", "退货", "退货", "其它", _
                                   "结余", "其中", "其中", "其中", _
                                   "库存金额(90%)", _
                                   "上月结余", "本月入库", "本月结算(开票)", "本月结算(开票)", "本月结算(开票)", "本月退件", "本月结余", _
                                   "客户处结余金额", _
                                   "入库", "出库", "出库", "出库", "结算(开票)", "结算(开票)"})


        For I = 1 To fgMR.Cols.Count - 1
            fgMR(0, I) = L0(I - 1)
            fgMR(1, I) = L1(I - 1)
        Next

        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        fgMR.Rows(2).AllowMerging = True
        fgMR.Rows(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgMR.Rows(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

        For I = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(I).AllowMerging = True
        Next

        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "CF_ID", False)

        C1_Common.CCommon.cfg_Set_Col_Merging(fgMR, "CF_ID,客户", True)
        C1_Common.CCommon.cfg_Set_Width(fgMR, "客户", 40)

        C1_Common.CCommon.cfg_AutoSize_Columns(fgMR, "PS_ID,版本", 0)


        ' All columns from 上月结余 to the right get the same narrow width.
        For I = fgMR.Cols("上月结余").Index To fgMR.Cols.Count - 1
            fgMR.Cols(I).Width = 55
        Next

        ' Sorting is turned off so rows stay in month order. BindSeries labels the chart points
        ' from DT.Rows(i) by position.
        For I = 1 To fgMR.Cols.Count - 1
            fgMR.Cols(I).AllowSorting = False
        Next

    End Sub

    ''' <summary>
    ''' Existing merged ranges are cleared first, so running Exe again does not pile up old ranges.
    ''' Custom mode makes the grid use the ranges that MergeCol adds from row 3, the first data row.
    ''' </summary>
    Private Sub Merge_Data()
        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom

        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID")
        C1_Common.CCommon.MergeCol(fgMR, 3, "项目")
        C1_Common.CCommon.MergeCol(fgMR, 3, "客户")
        C1_Common.CCommon.MergeCol(fgMR, 3, "产品")
        C1_Common.CCommon.MergeCol(fgMR, 3, "No")
        C1_Common.CCommon.MergeCol(fgMR, 3, "Product_ID")
        C1_Common.CCommon.MergeCol(fgMR, 3, "PS_ID")
        C1_Common.CCommon.MergeCol(fgMR, 3, "名称")
        C1_Common.CCommon.MergeCol(fgMR, 3, "编码")
        C1_Common.CCommon.MergeCol(fgMR, 3, "客户图号")
        C1_Common.CCommon.MergeCol(fgMR, 3, "版本")

    End Sub

    ''' <summary>
    ''' Rows 0 to 2 are headers and column 0 is not a data column, so entering those cells does
    ''' nothing. The remaining guards skip work while the grid is empty or the row index runs past
    ''' the rows.
    ''' </summary>
    Private Sub fgMR_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgMR.EnterCell

        If fgMR.Col <= 0 Or fgMR.Row <= 2 Then Exit Sub
        If fgMR.DataSource Is Nothing Then Exit Sub
        If fgMR.Rows.Count <= fgMR.Row Then Exit Sub

        ' Any error in a detail query clears the detail grid and is shown. The chart below is still
        ' redrawn for the selected column.
        Try
            ' A row whose 年 is null or 0 is not a month row, so no detail is shown for it.
            If IsDBNull(fgMR.Item(fgMR.Row, "年")) OrElse fgMR.Item(fgMR.Row, "年") = 0 Then
                Exit Sub
            End If
            Dim Yr As Integer = fgMR.Item(fgMR.Row, "年")
            Dim Mr As Integer = fgMR.Item(fgMR.Row, "月")
            ' Picks the detail by the entered column's name. Each month-level figure gets the
            ' records for that year and month, and each 累计 figure gets records from January up to
            ' that month. Columns with no case here, such as 单价含税 or 库存金额(90%), empty the detail
            ' grid.
            Select Case fgMR.Cols(fgMR.Col).Name

                Case "上月结余"
                    ShowDetail_InvLm(Yr, Mr, CF_ID, PS_ID)

                Case "配套入库"
                    ShowDetail_GoodIn(Yr, Mr, CF_ID, PS_ID)

                Case "不合格入库"
                    ShowDetail_NotGoodIn(Yr, Mr, CF_ID, PS_ID)

                Case "配套出库"
                    ShowDetail_GoodOut(Yr, Mr, CF_ID, PS_ID)

                Case "备品出库"
                    ShowDetail_BackOut(Yr, Mr, CF_ID, PS_ID)

                Case "零售出库"
                    ShowDetail_RetailOut(Yr, Mr, CF_ID, PS_ID)

                Case "0公里"
                    ShowDetail_NGOut(Yr, Mr, CF_ID, PS_ID)

                Case "三包"
                    ShowDetail_WarrantIn(Yr, Mr, CF_ID, PS_ID)

                Case "其它"
                    ShowDetail_OtherOut(Yr, Mr, CF_ID, PS_ID)

                Case "本月结余"
                    ShowDetail_Inv(Yr, Mr, CF_ID, PS_ID)

                Case "合格结余"
                    ShowDetail_Inv_Good(Yr, Mr, CF_ID, PS_ID)

                Case "不合格结余"
                    ShowDetail_Inv_NotGood(Yr, Mr, CF_ID, PS_ID)

                Case "在途"
                    ShowDetail_OnWay(Yr, Mr, CF_ID, PS_ID)

                Case "结算上月结余"
                    ShowDetail_NotInvoicedLm(Yr, Mr, CF_ID, PS_ID)

                Case "结算本月入库"
                    ShowDetail_GoodOut_BackOut(Yr, Mr, CF_ID, PS_ID)

                Case "结算数量"
                    ShowDetail_InvoicedQty(Yr, Mr, CF_ID, PS_ID)

                ' 金额 opens the same invoice-line list as 结算数量, since both figures come from those
                ' lines.
                Case "金额"
                    ShowDetail_InvoicedQty(Yr, Mr, CF_ID, PS_ID)

                Case "本月退件"
                    ' 本月退件 is a copy of 不合格入库, so it opens the same list.
                    ShowDetail_NotGoodIn(Yr, Mr, CF_ID, PS_ID)

                Case "结算本月结余"
                    ShowDetail_NotInvoiced(Yr, Mr, CF_ID, PS_ID)

                Case "应收款上月结余"
                    ShowDetail_NotPayLM(Yr, Mr, CF_ID)

                Case "本月票额"
                    ShowDetail_Invoiced(Yr, Mr, CF_ID)

                Case "转账"
                    ShowDetail_Cash(Yr, Mr, CF_ID)

                Case "承兑"
                    ShowDetail_Acceptance(Yr, Mr, CF_ID)

                Case "三包罚款"
                    ShowDetail_Warrant_Money(Yr, Mr, CF_ID)

                Case "应收款本月结余"
                    ShowDetail_NotPay(Yr, Mr, CF_ID)

                Case "累计入库"
                    ShowDetail_SetIn_Accu(Yr, Mr, CF_ID, PS_ID)

                Case "累计出库"
                    ShowDetail_SetOut_Accu(Yr, Mr, CF_ID, PS_ID)
                Case "累计出库金额"
                    ShowDetail_SetOut_Value_Accu(Yr, Mr, CF_ID)

                Case "累计结算数量"
                    ShowDetail_Invoiced_Accu(Yr, Mr, CF_ID, PS_ID)

                Case "累计结算金额汇总"
                    ShowDetail_Invoiced_Value_Accu(Yr, Mr, CF_ID)

                Case "累计回款"
                    ShowDetail_Pay_Accu(Yr, Mr, CF_ID)

                Case "累计三包"
                    ShowDetail_Punish_Accu(Yr, Mr, CF_ID)

                Case Else
                    dgvRDetail.DataSource = Nothing

            End Select
        Catch ex As Exception
            dgvRDetail.DataSource = Nothing
            MsgBox(ex.Message)
        End Try

        Try
            ' Any exception from DrawChart is discarded, so a chart problem does not interrupt
            ' moving between cells.
            DrawChart()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Lists what made up 上月结余: lots in status 101, 107 or 102 for this product whose net quantity
    ''' before day 1 of month Yx/Mx is not zero and whose Des_ID is CF_ID. Delivery rows still on
    ''' the way at the DC.GetLM_ key month are appended to them.
    ''' </summary>
    Private Sub ShowDetail_InvLm(ByVal Yx As Integer, ByVal Mx As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim Vd As New DateTime(Yx, Mx, 1)

        Dim iSQL As String = "select L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量," & _
                             " LotStatus.LotStatus As 状态,L.LotDescription As 描述" & _
                             " from " & _
                             " (Select LotID, " & _
                             " Sum(Ac_IO*Ac_Quantity) As Qty" & _
                             " From [" & iBook.Ac_Table & "] " & _
                             " Where (Status_ID=101" & _
                             " Or Status_ID=107" & _
                             " Or Status_ID=102) " & _
                             " And Ac_Date< '" & Vd & "'" & _
                             " And PS_ID= " & PS_ID & _
                             " Group By LotID" & _
                             " Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                             " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                             " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                             " Where L.Des_ID=" & CF_ID

        Dim ML_Ye As Integer = DC.GetLM_Ye(New DateTime(Yx, Mx, 1))
        Dim ML_Mo As Integer = DC.GetLM_Mo(New DateTime(Yx, Mx, 1))

        Dim DT_OnWay_LM As DataTable = DC.GetTable(ShowDetail_OnWay_Detail_V3(ML_Ye, ML_Mo, CF_ID, PS_ID), True)
        Dim DT As DataTable = DC.GetTable(iSQL, True)

        ' On-way rows are fitted into the lot columns: dispatch date as 入库日期, dispatched quantity
        ' as 原批次数量, on-way quantity as 剩余数量, and the track number as 描述, with 状态 set to "在途".
        For X = 0 To DT_OnWay_LM.Rows.Count - 1
            Dim RS1 As DataRow = DT_OnWay_LM.Rows(X)
            Dim Nr As DataRow = DT.NewRow
            Nr("入库日期") = RS1("发货日期")
            Nr("原批次数量") = RS1("发货数")
            Nr("剩余数量") = RS1("在途数量")
            Nr("状态") = "在途"
            Nr("描述") = RS1("跟踪号")
            DT.Rows.Add(Nr)
        Next

        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")

    End Sub

    ''' <summary>
    ''' Returns a batch listing this customer's deliveries that were still on the way at the end of
    ''' month Y/M. TD_ED is the first day of the next month. The on-way quantity is worked back from
    ''' the present: what is on the way now, plus what was received on or after TD_ED, minus what
    ''' was dispatched on or after TD_ED.
    ''' </summary>
    Private Function ShowDetail_OnWay_Detail_V3(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As String

        Dim TD_ED As DateTime = DateAdd(DateInterval.Month, 1, New DateTime(Y, M, 1))

        ' Candidate deliveries are of three kinds: open ones, ones received into iBook on or after
        ' TD_ED, and ones dispatched on or after TD_ED. The UNION merges the three lists without
        ' duplicates.
        Dim sSQL_Cal As String = "Select Distinct AD.Delivery_ID,ADS.Ac_Book_ID From Account_Delivery As AD " & _
                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                    " Where ADS.CF_ID=" & CF_ID & " And Isnull(AD.Done,0)=0 " & _
                                    " And ADS.Ac_Title_ID In (657,658) " & _
                                    " And AD.Bu_ID=" & iBu.ID

        Dim sSQL_Cal1 As String = "Select Distinct Ac.Delivery_ID,ADS.Ac_Book_ID From " & iBook.Ac_Table & " As AC " & _
                                     " Inner Join Account_Delivery_Sheet As ADS On AC.Delivery_ID=ADS.Delivery_ID " & _
                                     " Where Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID=" & PS_ID & _
                                     " And Ac.Ac_Title_ID=801 And Isnull(Ac.Delivery_ID,0) > 0 And AC.Ac_Date>='" & TD_ED & "' "

        Dim sSQL_Cal2 As String = "Select Distinct AD.Delivery_ID,ADS.Ac_Book_ID From Account_Delivery As AD " & _
                                     " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                     " Where ADS.CF_ID=" & CF_ID & " And AD.Delivery_Date>='" & TD_ED & "'" & _
                                     " And ADS.Ac_Title_ID In (657,658) " & _
                                      " And AD.Bu_ID=" & iBu.ID

        Dim sSQL_Cal_Union As String = sSQL_Cal & " Union " & vbCrLf & sSQL_Cal1 & " Union " & vbCrLf & sSQL_Cal2
        ' S_Books are the Ac_Book_ID values of those candidates. Each becomes one INSERT below,
        ' because each book keeps its own stock table.
        Dim S_Books As System.Collections.Generic.List(Of Object) = DC.Get_Distinct_IDs(DC.GetTable(sSQL_Cal_Union, True), "Ac_Book_ID")

        ' #CF_PS_Delivery has one row per delivery sheet SID, limited to titles 657 and 658 and to
        ' this Bu. The later temp tables and joins depend on it, so it must be created first.
        Dim sSQL_CF_PS_Delivery As String = "Select Dx.Delivery_ID,Isnull(AD.Done,0) As Done, AD.Delivery_Date, ADS.SID, AD.TrackNo " & _
                                            "Into #CF_PS_Delivery " & _
                                            "From (" & sSQL_Cal_Union & ") As Dx " & _
                                            " Inner Join Account_Delivery As AD On Dx.Delivery_ID=AD.Delivery_ID " & _
                                            " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & _
                                            " Where ADS.CF_ID=" & CF_ID & " And ADS.Ac_Title_ID In (657,658) " & _
                                            " And AD.Bu_ID=" & iBu.ID & "; " & vbCrLf

        Dim sSQL_tempShb_Ac As String = ""

        ' Dropping any leftover #tempShb_Ac first lets the CREATE TABLE succeed when the batch
        ' runs again on the same connection.
        sSQL_tempShb_Ac &= " if object_id('tempdb..#tempShb_Ac') is not null "
        sSQL_tempShb_Ac &= " drop table #tempShb_Ac ; "


        sSQL_tempShb_Ac &= " Create Table #tempShb_Ac (Ac_Date datetime, Delivery_ID bigint, SID  bigint, Ac_Quantity decimal(19,2)); "

        ' With no books, #tempShb_Ac stays empty, and the dispatch sums below find no quantities.
        If S_Books.Count > 0 Then
            For I = 0 To S_Books.Count - 1
                Dim iBook_ID As Long = S_Books(I)
                Dim Book As ERP.Ac_Book = ERP.ERP_SHB.SHB.Ac_Books.Get_Book_By_ID(iBook_ID)
                ' Dispatched quantities for this product, matched on both SID and Delivery_ID
                ' against #CF_PS_Delivery.
                sSQL_tempShb_Ac &= "Insert Into #tempShb_Ac (Ac_Date,Delivery_ID,SID,Ac_Quantity) " & _
                                " Select Ac_Date,D.Delivery_ID,D.SID,Ac_Quantity From " & Book.Ac_Table & " As Ac " & _
                                " Inner Join #CF_PS_Delivery AS D On D.SID=Ac.SID And D.Delivery_ID=Ac.Delivery_ID " & _
                                " Where Ac.PS_ID=" & PS_ID & " ; "
            Next

        End If

        Dim sSQL_TempSoAc As String
        sSQL_TempSoAc = ""

        ' Receipts into this form's book against the candidate deliveries, for this customer and
        ' product, with no title filter.
        sSQL_TempSoAc = "Select Ac_Date,AD.Delivery_ID,Ac_Quantity " & _
                         "Into #tempSo_Ac " & _
                         "From " & iBook.Ac_Table & " As Ac " & _
                         " Inner Join (Select Distinct Delivery_ID From #CF_PS_Delivery) As AD" & _
                         " On Ac.Delivery_ID=AD.Delivery_ID " & _
                         " Where PS_ID=" & PS_ID & " And Ac_Entity=" & CF_ID & "; "


        Dim sSQL_Stat As String = ""
        Dim sSQL_Delivery_Out As String = ""
        Dim sSQL_In As String = ""
        Dim sSQL_On_Way As String = ""
        Dim sSQL_Rough_Delivery As String = ""
        Dim sSQL_Delivery_Out_YearMonth As String = ""
        Dim sSQL_In_YearMonth As String = ""
        Dim sSQL_Total_Rough_Delivery As String = ""
        Dim sSQL_Total_Rough_In As String = ""


        ' Dispatched quantity of open deliveries only (Done = 0).
        sSQL_Delivery_Out = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #CF_PS_Delivery As D " & _
                            " Inner Join #tempShb_Ac As Ac On Ac.SID=D.SID " & _
                            " Where D.Done = 0 " & _
                            " Group By D.Delivery_ID "

        sSQL_In = "Select D.Delivery_ID, Sum(Ac_Quantity) As In_Qty From #tempSo_Ac As AC " & _
                  " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " & _
                  " Where D.Done = 0 " & _
                  " Group By D.Delivery_ID "

        ' Current on-way quantity per open delivery: dispatched minus received, keeping only
        ' non-zero results.
        sSQL_On_Way = "Select Delivery_Out.Delivery_ID, Delivery_Out.Delivery_Qty,SoIn.In_Qty, " & _
                      " Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) As OnWayQty " & _
                      " From (" & sSQL_Delivery_Out & ") As Delivery_Out " & _
                      " Left Join (" & sSQL_In & ") As SOIn On Delivery_Out.Delivery_ID=SOIn.Delivery_ID " & _
                      " Where Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) <>0 "

        ' Quantity dispatched on or after TD_ED, open or done. It had not left yet at the end of
        ' month Y/M, so it is subtracted.
        sSQL_Delivery_Out_YearMonth = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #CF_PS_Delivery As D " & _
                            " Inner Join #tempShb_Ac As Ac On Ac.SID=D.SID " & _
                            " Where D.Delivery_Date>='" & TD_ED & "' " & _
                            " Group By D.Delivery_ID "

        ' Quantity received on or after TD_ED. It was still on the way at the end of month Y/M, so
        ' it is added back.
        sSQL_In_YearMonth = "Select Ac.Delivery_ID, Sum(Ac_Quantity) As In_Qty From #tempSo_Ac As AC " & _
                            " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " & _
                            " Where AC.Ac_Date>='" & TD_ED & "' " & _
                            " Group By Ac.Delivery_ID "


        sSQL_Total_Rough_Delivery = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #CF_PS_Delivery As D " & _
                                    " Inner Join #tempShb_Ac As Ac On Ac.SID=D.SID " & _
                                    " Group By D.Delivery_ID "

        ' Quantity received before TD_ED, shown as 入库数.
        sSQL_Total_Rough_In = "Select D.Delivery_ID, Sum(Ac_Quantity) As InQty From #tempSo_Ac As Ac " & _
                              " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " & _
                              " Where AC.Ac_Date<'" & TD_ED & "' " & _
                              " Group by D.Delivery_ID "

        ' 在途数量 = VNow + AI − SO. For example, an open delivery dispatched 50 with 20 received
        ' gives VNow 30. If 10 of those 20 arrived after TD_ED and nothing was dispatched after
        ' it, the result is 40. Only positive results are listed.
        sSQL_Stat = "Select Ad.Delivery_ID, Delivery_Date As 发货日期, TrackNo As 跟踪号, " & _
        "Ori_Delivery.Delivery_Qty As 发货数, " & _
        "Ori_In.InQty As 入库数, " & _
        " Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As 在途数量 " & _
        " From (Select Distinct Delivery_ID, Delivery_Date, TrackNo From #CF_PS_Delivery) As AD " & _
        " Left Join (" & sSQL_On_Way & ") As VNow On VNow.Delivery_ID=AD.Delivery_ID " & _
        " Left Join (" & sSQL_In_YearMonth & ") As AI On AD.Delivery_ID=AI.Delivery_ID " & _
        " Left Join (" & sSQL_Delivery_Out_YearMonth & ") As SO On AD.Delivery_ID=SO.Delivery_ID  " & _
        " Left Join (" & sSQL_Total_Rough_Delivery & ") As Ori_Delivery On Ori_Delivery.Delivery_ID=AD.Delivery_ID " & _
        " Left Join (" & sSQL_Total_Rough_In & ") As Ori_In On Ori_In.Delivery_ID=AD.Delivery_ID " & _
        " Where Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) > 0 " & _
        " Order By Delivery_Date"

        ' Order matters: #CF_PS_Delivery must exist before the inserts and the #tempSo_Ac SELECT
        ' INTO that join it, and the final select reads all three.
        Return sSQL_CF_PS_Delivery & vbCrLf & sSQL_tempShb_Ac & vbCrLf & sSQL_TempSoAc & vbCrLf & sSQL_Stat

    End Function

    ''' <summary>
    ''' First day of month Mx of year Yx, used as the inclusive lower bound of a month.
    ''' </summary>
    Private Function Get_SD(ByVal Yx As Integer, ByVal Mx As Integer) As DateTime

        Return New DateTime(Yx, Mx, 1)

    End Function
    ''' <summary>
    ''' First day of the following month, used as the exclusive upper bound, so a month is Date
    ''' &gt;= Get_SD and Date &lt; Get_ED.
    ''' </summary>
    Private Function Get_ED(ByVal Yx As Integer, ByVal Mx As Integer) As DateTime

        Return DateAdd(DateInterval.Month, 1, New DateTime(Yx, Mx, 1))

    End Function
    ''' <summary>
    ''' Entries of the month under the same title IDs as SetIn in SQL_In_Out, selected here by
    ''' Ac_Entity = CF_ID.
    ''' </summary>
    Private Sub ShowDetail_GoodIn(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim sSQL As String

        sSQL = "Select Ac_Date As 日期,"
        sSQL &= " dbo.Get_Title(Ac_Title_ID) As 科目, Ac_IO*Ac_Quantity As 数量 "
        sSQL &= "  From [" & iBook.Ac_Table & "] "
        sSQL &= " Where Ac_Date>='" & Get_SD(Y, M) & "' And Ac_Date< '" & Get_ED(Y, M) & "'"
        sSQL &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sSQL &= " And Ac_Title_ID In (800,801,804,807,808,809,840,841,843) "

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Entries of the month under title 820 with their raw quantity.
    ''' </summary>
    Private Sub ShowDetail_NotGoodIn(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim sSQL As String

        sSQL = "Select Ac_Date As 日期,"
        sSQL &= " Ac_Quantity As 数量 "
        sSQL &= "  From [" & iBook.Ac_Table & "] "
        sSQL &= " Where Ac_Date>='" & Get_SD(Y, M) & "' And Ac_Date< '" & Get_ED(Y, M) & "'"
        sSQL &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sSQL &= " And Ac_Title_ID In (820) "

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

    End Sub
    ''' <summary>
    ''' Month entries under the SetOut title IDs, with the same negated quantity, labelled with the
    ''' title name through the join on Ac_Title.
    ''' </summary>
    Private Sub ShowDetail_GoodOut(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim sSQL As String

        sSQL = "Select Sub_Entity_Name As 生产基地,Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
        sSQL &= " -Ac.Ac_IO*Ac_Quantity As 数量 "
        sSQL &= "  From [" & iBook.Ac_Table & "] As Ac "
        sSQL &= DC.Join("Ac", "Ac_Title", "Ac_Title_ID")
        sSQL &= " Where Ac_Date>='" & Get_SD(Y, M) & "' And Ac_Date< '" & Get_ED(Y, M) & "'"
        sSQL &= " And Ac.Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sSQL &= " And Ac.Ac_Title_ID In (802,805,821) "

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' The table has no alias here, so its full name qualifies Ac_Entity and Ac_Title_ID.
    ''' </summary>
    Private Sub ShowDetail_BackOut(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim sSQL As String

        sSQL = "Select Sub_Entity_Name As 生产基地,Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
        sSQL &= " Ac_Quantity As 数量 "
        sSQL &= "  From [" & iBook.Ac_Table & "] "
        sSQL &= DC.Join(iBook.Ac_Table, "Ac_Title", "Ac_Title_ID")
        sSQL &= " Where Ac_Date>='" & Get_SD(Y, M) & "' And Ac_Date< '" & Get_ED(Y, M) & "'"
        sSQL &= " And " & iBook.Ac_Table & ".Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sSQL &= " And " & iBook.Ac_Table & ".Ac_Title_ID In (811) "

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Adds title 811 to the set-out list, giving the records behind 结算本月入库, which adds 配套出库 and
    ''' 备品出库.
    ''' </summary>
    Private Sub ShowDetail_GoodOut_BackOut(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim sSQL As String

        sSQL = "Select Sub_Entity_Name As 生产基地,Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
        sSQL &= " -Ac.Ac_IO*Ac_Quantity As 数量 "
        sSQL &= "  From [" & iBook.Ac_Table & "] As Ac "
        sSQL &= DC.Join("Ac", "Ac_Title", "Ac_Title_ID")
        sSQL &= " Where Ac_Date>='" & Get_SD(Y, M) & "' And Ac_Date< '" & Get_ED(Y, M) & "'"
        sSQL &= " And Ac.Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sSQL &= " And Ac.Ac_Title_ID In (802,805,811,821) "

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Like RetailOut in SQL_In_Out, the customer is matched through the lot's Des_ID, and the
    ''' retail party is shown as 零售客户.
    ''' </summary>
    Private Sub ShowDetail_RetailOut(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim sSQL As String

        sSQL = "Select Ac_Date As 日期,Ac.Ac_Entity_Name As 零售客户,"
        sSQL &= " Ac_Quantity As 数量 "
        sSQL &= "  From [" & iBook.Ac_Table & "] As Ac "
        sSQL &= " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
        sSQL &= " Where Ac_Date>='" & Get_SD(Y, M) & "' And Ac_Date< '" & Get_ED(Y, M) & "'"
        sSQL &= " And L.Des_ID = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sSQL &= " And Ac_Title_ID In (810) "

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Title 830 entries for lots whose Des_ID is CF_ID. PS_ID is qualified with the stock table's
    ''' name, while Des_ID is left unqualified.
    ''' </summary>
    Private Sub ShowDetail_NGOut(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim sSQL As String

        sSQL = "Select Ac_Date As 日期,"
        sSQL &= " Ac_Quantity As 数量 "
        sSQL &= "  From [" & iBook.Ac_Table & "] "
        sSQL &= DC.Join(iBook.Ac_Table, iBook.Bu.Lot_Table, "LotID")
        sSQL &= " Where Ac_Date>='" & Get_SD(Y, M) & "' And Ac_Date< '" & Get_ED(Y, M) & "'"
        sSQL &= " And Des_ID = " & CF_ID & " And " & iBook.Ac_Table & ".PS_ID=" & PS_ID & vbCrLf
        sSQL &= " And Ac_Title_ID In (830) "

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Title 817 entries of the month for this customer and product.
    ''' </summary>
    Private Sub ShowDetail_WarrantIn(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim sSQL As String

        sSQL = "Select Ac_Date As 日期,"
        sSQL &= " Ac_Quantity As 数量 "
        sSQL &= "  From [" & iBook.Ac_Table & "] "
        sSQL &= " Where Ac_Date>='" & Get_SD(Y, M) & "' And Ac_Date< '" & Get_ED(Y, M) & "'"
        sSQL &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sSQL &= " And Ac_Title_ID In (817) "

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Title 825 and 842 entries of the month for lots destined to CF_ID, showing the other party
    ''' as 发生方.
    ''' </summary>
    Private Sub ShowDetail_OtherOut(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim sSQL As String

        sSQL = "Select Ac_Date As 日期,Ac_Entity_Name As 发生方,"
        sSQL &= " Ac_Quantity As 数量 "
        sSQL &= "  From [" & iBook.Ac_Table & "] "
        sSQL &= DC.Join(iBook.Ac_Table, iBook.Bu.Lot_Table, "LotID")
        sSQL &= " Where Ac_Date>='" & Get_SD(Y, M) & "' And Ac_Date< '" & Get_ED(Y, M) & "'"
        sSQL &= " And Des_ID = " & CF_ID & " And " & iBook.Ac_Table & ".PS_ID=" & PS_ID & vbCrLf
        sSQL &= " And Ac_Title_ID In (825,842) "

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' The deliveries behind 在途 for the entered month, worked out as of that month's end.
    ''' Delivery_ID is fetched but hidden.
    ''' </summary>
    Private Sub ShowDetail_OnWay(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim DT As DataTable = DC.GetTable(ShowDetail_OnWay_Detail_V3(Y, M, CF_ID, PS_ID), True)

        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "发货数,入库数,在途数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "Delivery_ID", False)
    End Sub
    ''' <summary>
    ''' Same as ShowDetail_InvLm, but lots are counted up to the end of month Y/M and on-way rows
    ''' are taken at month Y/M, matching 本月结余 = good + not-good + on way.
    ''' </summary>
    Private Sub ShowDetail_Inv(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim iSQL As String = "select L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量," & _
                             " LotStatus.LotStatus As 状态,L.LotDescription As 描述" & _
                             " from " & _
                             " (Select LotID, " & _
                             " Sum(Ac_IO*Ac_Quantity) As Qty" & _
                             " From [" & iBook.Ac_Table & "] " & _
                             " Where (Status_ID=101 Or Status_ID=107 Or Status_ID=102) " & _
                             " And Ac_Date< '" & Get_ED(Y, M) & "'" & _
                             " And PS_ID= " & PS_ID & _
                             " Group By LotID" & _
                             " Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                             " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                             " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                             " Where L.Des_ID=" & CF_ID

        Dim DT_OnWay_LM As DataTable = DC.GetTable(ShowDetail_OnWay_Detail_V3(Y, M, CF_ID, PS_ID), True)
        Dim DT As DataTable = DC.GetTable(iSQL, True)

        For X = 0 To DT_OnWay_LM.Rows.Count - 1
            Dim RS1 As DataRow = DT_OnWay_LM.Rows(X)
            Dim Nr As DataRow = DT.NewRow
            Nr("入库日期") = RS1("发货日期")
            Nr("原批次数量") = RS1("发货数")
            Nr("剩余数量") = RS1("在途数量")
            Nr("状态") = "在途"
            Nr("描述") = RS1("跟踪号")
            DT.Rows.Add(Nr)
        Next

        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")

    End Sub
    ''' <summary>
    ''' Status 101 lots only, matching 合格结余, with no on-way rows added.
    ''' </summary>
    Private Sub ShowDetail_Inv_Good(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim DT As DataTable = DC.GetTable("select L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量 " & _
                                          " from " & _
                                          " (Select LotID, " & _
                                          " Sum(Ac_IO*Ac_Quantity) As Qty" & _
                                          " From [" & iBook.Ac_Table & "] " & _
                                          " Where (Status_ID=101) " & _
                                          " And Ac_Date< '" & Get_ED(Y, M) & "'" & _
                                          " And PS_ID= " & PS_ID & _
                                          " Group By LotID" & _
                                          " Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                                          " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                                          " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                                          " Where L.Des_ID=" & CF_ID, True)

        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")

    End Sub
    ''' <summary>
    ''' Status 107 and 102 lots, matching 不合格结余.
    ''' </summary>
    Private Sub ShowDetail_Inv_NotGood(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim DT As DataTable = DC.GetTable("select L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量," & _
                                           " LotStatus.LotStatus As 状态,L.LotDescription As 描述" & _
                                           " from " & _
                                           " (Select LotID, " & _
                                           " Sum(Ac_IO*Ac_Quantity) As Qty" & _
                                           " From [" & iBook.Ac_Table & "] " & _
                                           " Where (Status_ID=107 Or Status_ID=102) " & _
                                           " And Ac_Date< '" & Get_ED(Y, M) & "'" & _
                                           " And PS_ID= " & PS_ID & _
                                           " Group By LotID" & _
                                           " Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                                           " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                                           " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                                           " Where L.Des_ID=" & CF_ID, True)

        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")

    End Sub
    ''' <summary>
    ''' Lists the uninvoiced sale values behind 结算上月结余 by passing the DC.GetLM_ key of the entered
    ''' month.
    ''' </summary>
    Private Sub ShowDetail_NotInvoicedLm(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim ML_Ye As Integer = DC.GetLM_Ye(New DateTime(Y, M, 1))
        Dim LM_Mo As Integer = DC.GetLM_Mo(New DateTime(Y, M, 1))

        Dim DT As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty_Detail(ML_Ye, LM_Mo, CF_ID, PS_ID), True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")

    End Sub
    ''' <summary>
    ''' One row per Sale_Value entry dated before TD_ED whose quantity was not fully invoiced by
    ''' TD_ED. Only invoices dated before TD_ED count. For example, an entry of 100 with 60 invoiced
    ''' shows 40 under 未开票数.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty_Detail(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As String
        Dim TD_SD As DateTime = Get_SD(Y, M)
        Dim TD_ED As DateTime = Get_ED(Y, M)

        Dim sSQL_II As String = " Select "
        sSQL_II &= " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        sSQL_II &= " From Sale_Value "
        sSQL_II &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        sSQL_II &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        sSQL_II &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        sSQL_II &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        sSQL_II &= " And Sale_Value.S_Date <'" & TD_ED & "' "
        sSQL_II &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID
        sSQL_II &= " And CU_Invoice.CI_Date <'" & TD_ED & "' "
        sSQL_II &= " Group By Sale_Value.SV_ID "

        Dim sSQL As String = "Select "
        sSQL &= " S_Date As 日期,Sale_Value.Sub_Entity_Name As 生产基地, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        sSQL &= " From Sale_Value "
        sSQL &= " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        sSQL &= " Left Join (" & sSQL_II & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        sSQL &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        sSQL &= " And S_Date <'" & TD_ED & "' "
        sSQL &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID
        ' Entries that are fully invoiced come out at 0 and are dropped. The Isnull keeps entries
        ' with no invoice at their full quantity.
        sSQL &= " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        Return sSQL

    End Function
    ''' <summary>
    ''' Invoice lines of the month for this customer and product, excluding CI_Type 4. The unit
    ''' price with tax is worked out as (1 + TaxRate) × Price; for example, 10 at a rate of 0.13
    ''' gives 11.3.
    ''' </summary>
    Private Sub ShowDetail_InvoicedQty(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim sSQL As String

        sSQL = "Select "
        sSQL &= " Cu_Invoice.CI_Date As 开票日期, CI_No As 发票号码,  CII.Qty As 开票数量, (1+ isnull(CII.TaxRate,0))*CII.Price As 含税单价, MoneyPlusTax As 含税金额 "
        sSQL &= " From Cu_Invoice "
        sSQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        sSQL &= " Where "
        sSQL &= " Cu_Invoice.CI_Date> = '" & Get_SD(Y, M) & "' And Cu_Invoice.CI_Date< '" & Get_ED(Y, M) & "' "
        sSQL &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        sSQL &= " And Not Cu_Invoice.CI_Type=4 "

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        ' The price keeps up to ten decimals, so the result of the tax multiplication is not
        ' rounded away.
        DataControl.AA.DV_Format_Columns(dgvRDetail, "含税单价", "###,###,###,###,###,##0.##########")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.##")

    End Sub
    Private Sub ShowDetail_NotInvoiced(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim DT As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty_Detail(Y, M, CF_ID, PS_ID), True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Invoices dated before the month starts that were still not fully paid by then. Only payments
    ''' dated before the month are subtracted. For example, an invoice of 1000 with 600 paid earlier
    ''' shows 400.
    ''' </summary>
    Private Sub ShowDetail_NotPayLM(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer)
        Dim TD_SD As DateTime = Get_SD(Y, M)

        Dim sSQL_IL As String = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        sSQL_IL &= " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        sSQL_IL &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        sSQL_IL &= " Where Cu_Invoice.CF_ID=" & CF_ID
        sSQL_IL &= " And Cu_Pay.Pay_Date<'" & TD_SD & "' "
        sSQL_IL &= " Group By Cu_Pay_Invoice.CI_ID "

        Dim sSQL As String = "Select CI_Date As 发票日期, CI_No As 号码, " & _
                             " CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额 From Cu_Invoice "
        sSQL &= " Left Join (" & sSQL_IL & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        sSQL &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & TD_SD & "' "
        sSQL &= " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")

    End Sub
    ''' <summary>
    ''' CI_Type 4 invoices are excluded here, matching SQL_Invoiced, and ShowDetail_Warrant_Money
    ''' lists them separately.
    ''' </summary>
    Private Sub ShowDetail_Invoiced(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer)

        Dim sSQL As String

        sSQL = "Select "
        sSQL &= " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额 "
        sSQL &= " From Cu_Invoice "
        sSQL &= " Where "
        sSQL &= " Cu_Invoice.CI_Date> = '" & Get_SD(Y, M) & "' And Cu_Invoice.CI_Date< '" & Get_ED(Y, M) & "' "
        sSQL &= " And Cu_Invoice.CF_ID = " & CF_ID
        sSQL &= " And Cu_Invoice.CI_Type<>4 "

        dgvRDetail.DataSource = DC.GetTable(sSQL, True)


    End Sub
    ''' <summary>
    ''' Payments of the month with Is_Acceptance 0 or null, the Cash side of SQL_Pay.
    ''' </summary>
    Private Sub ShowDetail_Cash(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer)
        Dim sSQL As String


        sSQL = "Select Pay_Date As 支付日期, Pay_Money As 金额"
        sSQL &= " From Cu_Pay "
        sSQL &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD(Y, M) & "' And Pay_Date<'" & Get_ED(Y, M) & "' "
        sSQL &= " And " & _
                " isnull(Is_Acceptance,0)=0 "


        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Payments of the month with Is_Acceptance 1, shown with their acceptance number and due date.
    ''' </summary>
    Private Sub ShowDetail_Acceptance(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer)

        Dim sSQL As String


        sSQL = "Select Pay_Date As 支付日期, Pay_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        sSQL &= " From Cu_Pay "
        sSQL &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD(Y, M) & "' And Pay_Date<'" & Get_ED(Y, M) & "' "
        sSQL &= " And " & _
                " isnull(Is_Acceptance,0)=1 "

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")

    End Sub
    ''' <summary>
    ''' CI_Type 4 invoices of the month, the records behind SQL_Warrent_Punish, shown with positive
    ''' amounts.
    ''' </summary>
    Private Sub ShowDetail_Warrant_Money(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer)
        Dim sSQL As String

        sSQL = "Select "
        sSQL &= " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额 "
        sSQL &= " From Cu_Invoice "
        sSQL &= " Where "
        sSQL &= " Cu_Invoice.CI_Date> = '" & Get_SD(Y, M) & "' And Cu_Invoice.CI_Date< '" & Get_ED(Y, M) & "' "
        sSQL &= " And Cu_Invoice.CF_ID = " & CF_ID
        sSQL &= " And Cu_Invoice.CI_Type=4 "

        dgvRDetail.DataSource = DC.GetTable(sSQL, True)
    End Sub
    ''' <summary>
    ''' Same as ShowDetail_NotPayLM, but the cutoff is the first day of the next month, so the
    ''' month's own invoices and payments are included. TD_SD holds that end date.
    ''' </summary>
    Private Sub ShowDetail_NotPay(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer)
        Dim TD_SD As DateTime = Get_ED(Y, M)

        Dim sSQL_IL As String = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        sSQL_IL &= " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        sSQL_IL &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        sSQL_IL &= " Where Cu_Invoice.CF_ID=" & CF_ID
        sSQL_IL &= " And Cu_Pay.Pay_Date<'" & TD_SD & "' "
        sSQL_IL &= " Group By Cu_Pay_Invoice.CI_ID "

        Dim sSQL As String = "Select CI_Date As 发票日期, CI_No As 号码, " & _
                             " CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额, Expect_Pay_Date As 应付日期 From Cu_Invoice "
        sSQL &= " Left Join (" & sSQL_IL & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        sSQL &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & TD_SD & "' "
        sSQL &= " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")

    End Sub
    ''' <summary>
    ''' Year-to-date set-in, one row per month from January of Y through month M. Entries are
    ''' selected by Ac_Entity and the listed title IDs.
    ''' </summary>
    Private Sub ShowDetail_SetIn_Accu(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim TD_SD As DateTime = New DateTime(Y, 1, 1)

        Dim sSQL As String

        sSQL = "Select DatePart(Month,Ac_Date) As 月份,"
        sSQL &= " Sum(Ac_Quantity*Ac_IO) As 数量 "
        sSQL &= "  From [" & iBook.Ac_Table & "] "
        sSQL &= " Where Ac_Date>='" & TD_SD & "' And Ac_Date< '" & Get_ED(Y, M) & "'"
        sSQL &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sSQL &= " And Ac_Title_ID In (800,801,804,808,809) "
        sSQL &= " Group by DatePart(Month,Ac_Date)"

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

    End Sub
    ''' <summary>
    ''' Year-to-date issues under titles 802, 807 and 811, summing raw Ac_Quantity per month.
    ''' </summary>
    Private Sub ShowDetail_SetOut_Accu(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim TD_SD As DateTime = New DateTime(Y, 1, 1)

        Dim sSQL As String

        sSQL = "Select DatePart(Month,Ac_Date) As 月份, "
        sSQL &= " Sum(Ac_Quantity) As 数量 "
        sSQL &= "  From [" & iBook.Ac_Table & "] "
        sSQL &= " Where Ac_Date>='" & TD_SD & "' And Ac_Date< '" & Get_ED(Y, M) & "'"
        sSQL &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sSQL &= " And Ac_Title_ID In (802,807,811) "
        sSQL &= " Group by DatePart(Month,Ac_Date)"

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

    End Sub
    ''' <summary>
    ''' Year-to-date issue value. Every product of CF_ID is joined to its batch price in force on
    ''' day 1 of January of Y through PS_ID, so the value covers all the customer's products, not
    ''' only PS_ID.
    ''' </summary>
    Private Sub ShowDetail_SetOut_Value_Accu(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer)
        Dim TD_SD As DateTime = New DateTime(Y, 1, 1)

        Dim sSQL_Prc1 As String

        sSQL_Prc1 = "Select CU_PR.CF_ID, Cu_PR.PS_ID,PricePlusTax As 批量含税价 From cu_pr   " & _
                    "Where cu_pr.cf_id =" & CF_ID & " And '" & TD_SD & "' >= cu_pr.EffectiveDate And '" & TD_SD & "' < ExpireDate  And Not isnull(PricePlusTax,0)=0 "

        Dim sSQL_Prc2 As String = "Select CF_ID, PS_ID,PricePlusTax As 批量含税价 From cu_pr_his   " & _
                                  "Where cf_id = " & CF_ID & " And '" & TD_SD & "' >= EffectiveDate And '" & TD_SD & "' < ExpireDate  And Not isnull(PricePlusTax,0)=0 "

        Dim sSQL_Prc As String = sSQL_Prc1 & " union all " & sSQL_Prc2

        Dim sSQL As String

        sSQL = " Select DatePart(Month,Ac_Date) As 月份, "
        sSQL &= " Sum(Ac_Quantity*Px.批量含税价) As 金额 "
        sSQL &= "  From [" & iBook.Ac_Table & "] As Ac "
        ' The inner join drops entries whose product has no price in force on that January day.
        sSQL &= " Inner Join (" & sSQL_Prc & ") As Px On Ac.PS_ID=Px.PS_ID "
        sSQL &= " Where Ac_Date>='" & TD_SD & "' And Ac_Date< '" & Get_ED(Y, M) & "'"
        sSQL &= " And Ac.Ac_Entity = " & CF_ID & vbCrLf
        sSQL &= " And Ac.Ac_Title_ID In (802,807) "
        sSQL &= " Group by DatePart(Month,Ac_Date)"

        Dim DT As DataTable = DC.GetTable(sSQL, True)

        dgvRDetail.DataSource = DT

    End Sub
    ''' <summary>
    ''' Invoiced quantity and value per month from January of Y through month M for this product,
    ''' excluding CI_Type 4.
    ''' </summary>
    Private Sub ShowDetail_Invoiced_Accu(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim TD_SD As DateTime = New DateTime(Y, 1, 1)

        Dim sSQL As String

        sSQL = "Select "
        sSQL &= " DatePart(Month,CI_Date) As 月份, Sum(CII.Qty) As 开票数量, Sum(MoneyPlusTax) As 含税金额 "
        sSQL &= " From Cu_Invoice "
        sSQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        sSQL &= " Where "
        sSQL &= " Cu_Invoice.CI_Date> = '" & TD_SD & "' And Cu_Invoice.CI_Date< '" & Get_ED(Y, M) & "' "
        sSQL &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        sSQL &= " And Not Cu_Invoice.CI_Type=4 "
        sSQL &= " Group by DatePart(Month,CI_Date)"

        dgvRDetail.DataSource = DC.GetTable(sSQL, True)

    End Sub
    ''' <summary>
    ''' Like ShowDetail_Invoiced_Accu, but without the product filter, so it sums every product of
    ''' the customer.
    ''' </summary>
    Private Sub ShowDetail_Invoiced_Value_Accu(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer)
        Dim TD_SD As DateTime = New DateTime(Y, 1, 1)

        Dim sSQL As String

        sSQL = "Select "
        sSQL &= " DatePart(Month,CI_Date) As 月份, Sum(MoneyPlusTax) As 含税金额 "
        sSQL &= " From Cu_Invoice "
        sSQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        sSQL &= " Where "
        sSQL &= " Cu_Invoice.CI_Date> = '" & TD_SD & "' And Cu_Invoice.CI_Date< '" & Get_ED(Y, M) & "' "
        sSQL &= " And Cu_Invoice.CF_ID=" & CF_ID
        sSQL &= " And Not Cu_Invoice.CI_Type=4 "
        sSQL &= " Group by DatePart(Month,CI_Date)"

        dgvRDetail.DataSource = DC.GetTable(sSQL, True)

    End Sub
    ''' <summary>
    ''' Payments per month from January of Y through month M, for the whole customer and company.
    ''' </summary>
    Private Sub ShowDetail_Pay_Accu(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer)
        Dim TD_SD As DateTime = New DateTime(Y, 1, 1)

        Dim sSQL As String

        sSQL = "Select DatePart(Month,Pay_Date) As 月份, Sum(Pay_Money) As 金额"
        sSQL &= " From Cu_Pay "
        sSQL &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & TD_SD & "' And Pay_Date<'" & Get_ED(Y, M) & "' "
        sSQL &= "  Group by DatePart(Month,Pay_Date)"

        Dim DT As DataTable = DC.GetTable(sSQL, True)
        dgvRDetail.DataSource = DT

        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' CI_Type 4 invoice totals per month from January of Y through month M.
    ''' </summary>
    Private Sub ShowDetail_Punish_Accu(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer)
        Dim TD_SD As DateTime = New DateTime(Y, 1, 1)

        Dim sSQL As String

        sSQL = "Select "
        sSQL &= " DatePart(Month,CI_Date) As 月份, Sum(CI_MoneyPlusTax) As 金额 "
        sSQL &= " From Cu_Invoice "
        sSQL &= " Where "
        sSQL &= " Cu_Invoice.CI_Date> = '" & TD_SD & "' And Cu_Invoice.CI_Date< '" & Get_ED(Y, M) & "' "
        sSQL &= " And Cu_Invoice.CF_ID = " & CF_ID & " And Cu_Invoice.CI_Type=4 "
        sSQL &= "  Group by DatePart(Month,CI_Date)"

        dgvRDetail.DataSource = DC.GetTable(sSQL, True)

    End Sub

    ''' <summary>
    ''' Full refresh. Titles fills the labels, the data is rebuilt and bound, and SetupColumnHeader
    ''' then relies on the bound column names. Merge_Data runs last, so its ranges sit on top of the
    ''' finished header layout.
    ''' </summary>
    Private Sub Exe()
        Titles()
        Dim DT As DataTable = Real_Time_Stat_Sale()
        fgMR.DataSource = DT
        SetupColumnHeader()
        Format_Data()
        Merge_Data()
    End Sub

    ''' <summary>
    ''' Shows the customer facility's Chinese name and the product's display name, both loaded from
    ''' CF_ID and PS_ID.
    ''' </summary>
    Private Sub Titles()

        Dim Cf As New ERP.t_Customer_Facility(CF_ID)
        lblCF.Text = Cf.f_CF_Chinese_Name

        Dim Vr As New ERP.t_Ps_Version(PS_ID)
        lblProduct.Text = Vr.Product.ShowName

    End Sub


    Private Sub Format_Data()
        C1_Common.CCommon.cfg_AutoSize_Columns(fgMR, "年,月", 0)
    End Sub

    ''' <summary>
    ''' Rebuilds everything. Ini_Date inside Real_Time_Stat_Sale reads the date pickers as they are
    ''' now.
    ''' </summary>
    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuery.Click
        Exe()
    End Sub

    Private Sub cbShowReportDetail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbShowReportDetail.CheckedChanged
        scReport_Detail.Panel2Collapsed = Not cbShowReportDetail.Checked
    End Sub

    ''' <summary>
    ''' Plots the column of the current cell against the row order. The column name is used both as
    ''' the field and as the Y-axis text.
    ''' </summary>
    Private Sub DrawChart()
        Dim DT As DataTable = CType(fgMR.DataSource, DataTable)

        If DT IsNot Nothing Then

            Dim iField1 As String = fgMR.Cols(fgMR.Col).Name
            Dim iField1_Caption As String = fgMR.Cols(fgMR.Col).Caption
            BindSeries(c1Chart1, 0, DT.DefaultView, iField1, iField1)

        End If

    End Sub
    ''' <summary>
    ''' Fills one chart series from a bound list. Point i gets X = i and Y = the parsed value of row
    ''' i. The X-axis labels are year.month taken from the grid's table, so a row's label and its
    ''' point line up only while the view and the table share the same order.
    ''' </summary>
    Private Sub BindSeries(ByVal c1c As C1.Win.C1Chart.C1Chart, ByVal series As Integer, ByVal dataSource As Object, ByVal field As String, ByVal labels As String)

        ' we need both interfaces
        Dim tlist As ComponentModel.ITypedList = CType(dataSource, ComponentModel.ITypedList)

        ' A DataView provides both IList and ITypedList. The list gives the rows by index, and the
        ' typed list gives the property descriptor for the named column.
        Dim mylist As IList = dataSource
        If mylist Is Nothing OrElse tlist Is Nothing Then
            Throw New ApplicationException("Invalid DataSource object.")
        End If

        ' make sure there are enough series
        With c1c.ChartGroups(0).ChartData.SeriesList
            ' Series are added until the requested index exists, so series 0 works on an empty
            ' chart.
            Do While series >= .Count
                .AddNewSeries()
            Loop

            ' if there are no items in the list, exit now
            If mylist.Count = 0 Then Exit Sub

            ' read data from list into an array of PointF
            Dim ptF(mylist.Count - 1) As PointF
            Dim pdYValues As ComponentModel.PropertyDescriptor

            ' get property descriptor for requested field name
            pdYValues = tlist.GetItemProperties(Nothing).Item(field)

            If pdYValues Is Nothing Then
                Throw New ApplicationException(String.Format("Invalid field name used for Y values ({0}).", field))
            End If

            ' read data into array
            Dim i As Integer
            For i = 0 To mylist.Count - 1
                ' The row index is the X value, so the points are evenly spaced whatever the year
                ' and month.
                ptF(i).X = Convert.ToSingle(i)
                Try
                    ' assume Y values are numbers
                    ptF(i).Y = Single.Parse(pdYValues.GetValue(mylist.Item(i)).ToString)
                Catch
                    ' if Y values are not numbers, use NaN
                    ptF(i).Y = Single.NaN
                End Try
                ' update chart series data
                .Item(series).PointData.CopyDataIn(ptF)
                .Item(series).Label = field
            Next

            ' Labels come from fgMR's table by row position, not from the view.
            Dim DT As DataTable = CType(fgMR.DataSource, DataTable)
            With c1c.ChartArea.AxisX
                .ValueLabels.Clear()
                For i = 0 To mylist.Count - 1
                    Dim iyV As String = pdYValues.GetValue(mylist.Item(i)).ToString
                    ' Each label joins year and month with a dot; for example, year Y and month 3
                    ' give "Y.3".
                    iyV = DT.Rows(i)("年") & "." & DT.Rows(i)("月")
                    .ValueLabels.Add(i, iyV)
                Next
                ' ValueLabels mode shows these year.month labels in place of the numeric X values.
                .AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels
                c1c.ChartArea.AxisY.Text = labels
            End With

        End With
    End Sub

End Class
