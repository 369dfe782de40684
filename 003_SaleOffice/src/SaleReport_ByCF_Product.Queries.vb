' Builds SQL text for a sales report keyed by CF_ID and Product_ID, covering stock, goods on the
' way, warehouse movements, invoicing, uninvoiced sales, prices and unpaid balances. Each function
' only assembles a query string; only SQL_OnWay_V2 also runs lookups through DC.GetTable while it
' builds. They share class state: iBook's table, iBu's tables and IDs, AW.f_AW_ID, Ye, and the
' dates from Get_SD and Get_ED. Most queries keep only CF_IDs returned by the same
' cf_aw/customer_facility subquery. Period filters use a half-open range, where Ac_Date >= start
' and Ac_Date < end. Payment queries group by CF_ID alone.
Imports C1.Win.C1FlexGrid
Imports C1.C1Excel
Imports DataControl

Partial Public Class SaleReport_ByCF_Product

#Region "Billing"

#End Region

#Region "Performance"

    ''' <summary>
    ''' Gives stock per lot destination and product from before Get_SD(). The inner query nets
    ''' quantities per lot and product, for example +10 and -4 give 6. The HAVING clause drops lots
    ''' whose net is zero. The surviving lots are then mapped to L.Des_ID through the lot table and
    ''' summed.
    ''' </summary>
    Private Function SQL_Inv_Lm() As String
        ' The Date goes into the SQL as the text Date.ToString gives under the current culture, so
        ' the server must parse that format.
        Dim SD As Date = Get_SD()
        ' Only the four listed Status_ID values count toward this total. The statuses are not
        ' split into separate columns here, unlike SQL_Inv.
        Return "select L.Des_ID As CF_ID, Lx.Product_ID, Sum(Lx.Qty) As Qty from " & _
                " (Select LotID, Product_ID, Sum(Ac_IO*Ac_Quantity) As Qty From [" & iBook.Ac_Table & "] " & _
                " Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & _
                " Or Status_ID=" & 107 & " Or Status_ID=" & 102 & ") " & _
                " And Ac_Date< '" & SD & "'" & _
                " Group By LotID, Product_ID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                " Group By L.Des_ID, Lx.Product_ID "
    End Function

    ''' <summary>
    ''' Adds two quantities per entity and product, both posted before the end date of (Y, M). The
    ''' first counts sheets marked done that arrive on or after that end date. The second counts
    ''' sheets whose Done is 0 or null, whatever their arrival date.
    ''' </summary>
    Private Function SQL_OnWay(ByVal Y As Integer, ByVal M As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)

        ' Books are fetched from one year before the start date up to the end date, so postings
        ' made up to a year earlier are still scanned.
        Dim iBooks As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Warehouse, DateAdd(DateInterval.Year, -1, SD), ED)
        Dim sSQL1 As String
        Dim sSQL2 As String

        ' Restricts rows to the CF_IDs linked to AW.f_AW_ID that also exist in customer_facility.
        ' The same subquery is repeated in most functions below.
        Dim SubCF_AW As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        Dim SQL As String = ""

        ' Builds one SELECT per book. The first one becomes the query and each later one is
        ' appended with UNION ALL.
        For i As Integer = 0 To iBooks.Count - 1
            Dim iBook As ERP.Ac_Book = iBooks(i)
            Dim sTemp As String = "Select Ac.Ac_Entity, Ac.Product_ID, Sum(Ac_Quantity) As Qty From Account_Delivery As AD " & vbNewLine
            sTemp += " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbNewLine
            sTemp += " Inner Join " & iBook.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbNewLine
            ' The arrival is compared with ED, not SD, so a sheet done inside the month but
            ' arriving from ED onward still counts as on the way at month end.
            sTemp += " Where ADS.Done=1 And ADS.Arrive_Date>='" & ED & "' And Ac.Ac_Date<'" & ED & "' " & vbNewLine
            sTemp += " And Ac.Ac_Entity In (" & SubCF_AW & ") "
            sTemp += " Group By Ac.Ac_Entity, Ac.Product_ID " & vbNewLine
            ' Only the first book starts the text, so the output never begins with UNION ALL.
            If i = 0 Then SQL = sTemp Else SQL += " Union All " & vbNewLine & sTemp
        Next
        ' The same entity and product can appear in several books, so the union is summed again
        ' into one row per pair.
        sSQL1 = "Select Ac_Entity As CF_ID, Product_ID, Sum(Qty) As Qty From (" & SQL & ") As SS Group by Ac_Entity, Product_ID "

        SQL = ""
        For i As Integer = 0 To iBooks.Count - 1
            Dim iBook As ERP.Ac_Book = iBooks(i)
            Dim sTemp As String = "Select Ac.Ac_Entity, Ac.Product_ID, Sum(Ac_Quantity) As Qty From Account_Delivery As AD " & vbNewLine
            sTemp += " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbNewLine
            sTemp += " Inner Join " & iBook.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbNewLine
            ' IsNull treats a missing Done flag as not done, so such sheets are counted here.
            sTemp += " Where Isnull(ADS.Done,0)=0" & " And Ac.Ac_Date<'" & ED & "' " & vbNewLine
            sTemp += " And Ac.Ac_Entity In (" & SubCF_AW & ") "
            sTemp += " Group By Ac.Ac_Entity, Ac.Product_ID " & vbNewLine
            If i = 0 Then SQL = sTemp Else SQL += " Union All " & vbNewLine & sTemp
        Next
        ' Regrouped for the same reason as the first half.
        sSQL2 = "Select Ac_Entity As CF_ID, Product_ID, Sum(Qty) As Qty From (" & SQL & ") As SS Group by Ac_Entity, Product_ID "


        ' Stacks both halves and sums them. For example, 5 done-but-not-arrived plus 3 not-done
        ' gives Qty 8.
        SQL = "Select CF_ID, Product_ID, Sum(Qty) As Qty From (" & sSQL1 & " Union All " & sSQL2 & ") As OnWay Group by CF_ID, Product_ID "
        Return SQL

    End Function

    ''' <summary>
    ''' Computes the on-the-way quantity now and then moves it back to the end of month (Y, M). The
    ''' result is OnWayQty plus receipts dated from next month on, minus deliveries dated from next
    ''' month on. For example, 50 delivered minus 20 received gives 30 now. With 5 received later
    ''' and 10 delivered later, the final Qty is 30 + 5 - 10 = 25.
    ''' </summary>
    Private Function SQL_OnWay_V2(ByVal Y As Integer, ByVal M As Integer) As String
        Dim SQL_VNow As String = ""

        ' Uses DISTINCT so that duplicate cf_aw links do not multiply rows in the joins below.
        Dim sSubCF_AW As String = "Select Distinct cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        Dim SQL_Books As String = "Select Distinct AD.Delivery_ID From Account_Delivery As AD " & _
                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                    " Inner Join (" & sSubCF_AW & ") " & _
                                    " As CF On CF.CF_ID=ADS.CF_ID " & _
                                    " Where Isnull(AD.Done,0)=0 And ADS.Ac_Title_ID In " & _
                                    "(657,658) "
        ' Finds which book tables hold the sheets of open deliveries for these CF_IDs within
        ' iBu.ID. Each distinct Ac_Table becomes one subquery below.
        Dim DT As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " & _
                                            " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                            " Inner Join (" & sSubCF_AW & ") " & _
                                            " As CF On CF.CF_ID=ADS.CF_ID " & _
                                            " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
                                            " Where Isnull(AD.Done,0)=0 And Bu_Ac.Bu_ID=" & iBu.ID & _
                                            "", True)

        ' With no matching books, a zero-row placeholder is used instead, so the joins further
        ' down still have the columns they need.
        If DT.Rows.Count > 0 Then
            Dim SQL_Outs As String = ""
            For i As Integer = 0 To DT.Rows.Count - 1
                Dim rAC As String = DT.Rows(i)("Ac_Table")
                Dim SQL_Out As String = "Select ADS.CF_ID, Ac.Product_ID, " & _
                                        " Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " & _
                                        " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                        " Inner Join (" & sSubCF_AW & ") As CF On CF.CF_ID=ADS.CF_ID " & _
                                        " Inner Join " & rAC & " As Ac On Ac.SID=ADS.SID " & _
                                        " Where Isnull(AD.Done,0)=0 And ADS.Ac_Title_ID In (657,658) " & _
                                        " Group By ADS.CF_ID, Ac.Product_ID "
                ' Joins the per-book subqueries with UNION ALL, in the same pattern as SQL_OnWay.
                If i = 0 Then SQL_Outs = SQL_Out Else SQL_Outs += vbNewLine & " Union All " & vbNewLine & SQL_Out
            Next
            ' With one book the subquery is already grouped. With two or more, the union is summed
            ' again per CF_ID and product.
            If DT.Rows.Count > 1 Then SQL_Outs = "Select CF_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & SQL_Outs & ") As Books Group By CF_ID, Product_ID "

            ' Sums postings in iBook's table that are tied to open deliveries through Delivery_ID.
            ' The result is subtracted from the delivered quantity.
            Dim SQLOut_In As String = "Select CF.CF_ID, Ac.Product_ID, " & _
                                            " Sum(Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " & _
                                            " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " & _
                                            " Inner Join (" & sSubCF_AW & ") As CF On CF.CF_ID = Ac.Ac_Entity " & _
                                            " Where Isnull(AD.Done,0)=0 " & _
                                            " Group By CF.CF_ID, Ac.Product_ID "
            ' The FULL OUTER JOIN keeps pairs that appear on only one side, and IsNull takes the
            ' key from whichever side exists. A pair with only receipts gives a negative OnWayQty,
            ' for example 0 - 7 = -7.
            SQL_VNow = "Select Isnull(Delivery_Out.CF_ID,SOIn.CF_ID) As CF_ID, " & _
                      "Isnull(Delivery_Out.Product_ID,SOIn.Product_ID) As Product_ID, " & _
                       "  Isnull(Delivery_Out.Delivery_Qty,0) - Isnull(SoIn.In_Qty,0) As OnWayQty " & _
                       " From (" & SQL_Outs & ") As Delivery_Out " & _
                       " Full Outer Join (" & SQLOut_In & ") As SOIn On Delivery_Out.CF_ID=SOIn.CF_ID " & _
                       "And Delivery_Out.Product_ID=SOIn.Product_ID "

        Else
            ' SELECT TOP 0 returns no rows but fixes the column names CF_ID, Product_ID and
            ' OnWayQty.
            SQL_VNow = "Select Top 0 0 As CF_ID, 0 As Product_ID, 0 As OnWayQty "
        End If

        ' This is the first day of the month after (Y, M). For M=12 it rolls over to month 1 of
        ' year Y+1.
        Dim NextMonth As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))
        ' Same book lookup as above, but it selects deliveries dated from NextMonth onward,
        ' whatever their Done flag.
        Dim NM_DT As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " & _
                                           " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                           " Inner Join (" & sSubCF_AW & ") " & _
                                           " As CF On CF.CF_ID=ADS.CF_ID " & _
                                           " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
                                           " Where AD.Delivery_Date>='" & NextMonth & "' And Bu_Ac.Bu_ID=" & iBu.ID & _
                                           "", True)
        Dim SQL_NextMonth_Delivery As String = ""
        ' Builds and, when needed, regroups the later deliveries per book, in the same way as the
        ' open-delivery block.
        If NM_DT.Rows.Count > 0 Then
            For i As Integer = 0 To NM_DT.Rows.Count - 1
                Dim rAC As String = NM_DT.Rows(i)("Ac_Table")
                Dim SQL_Out As String = "Select ADS.CF_ID, Ac.Product_ID, " & _
                                        "Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " & _
                                        " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                        " Inner Join (" & sSubCF_AW & ") As CF On CF.CF_ID=ADS.CF_ID " & _
                                        " Inner Join " & rAC & " As Ac On Ac.SID=ADS.SID " & _
                                        " Where AD.Delivery_Date>='" & NextMonth & "' " & _
                                        " And ADS.Ac_Title_ID In (657,658) " & _
                                        " Group By ADS.CF_ID, Ac.Product_ID "
                If i = 0 Then SQL_NextMonth_Delivery = SQL_Out Else SQL_NextMonth_Delivery += vbNewLine & " Union All " & vbNewLine & SQL_Out
            Next
            If NM_DT.Rows.Count > 1 Then SQL_NextMonth_Delivery = "Select CF_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & SQL_NextMonth_Delivery & ") As Books Group By CF_ID, Product_ID "
        Else
            ' A zero-row placeholder keeps the LEFT JOIN valid when no later deliveries exist.
            SQL_NextMonth_Delivery = "Select Top 0 0 As CF_ID, 0 As Product_ID,  0 As Delivery_Qty "
        End If
        ' Counts receipts in iBook's table with title 801 and a positive Delivery_ID, dated on or
        ' after NextMonth.
        Dim SQLNextMonth_In As String = "Select CF.CF_ID, Ac.Product_ID, " & _
                                        "Sum(Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " & _
                                        " Inner Join (" & sSubCF_AW & ") As CF On CF.CF_ID = Ac.Ac_Entity " & _
                                        " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0" & _
                                        " And AC.Ac_Date>='" & NextMonth & "' " & _
                                        " Group By CF.CF_ID, Ac.Product_ID "

        ' The LEFT JOIN to the later deliveries keeps only pairs already present in VNow or AI. A
        ' pair found only in SO is dropped rather than turned into a negative row.
        Dim SQL As String = _
            "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, " & _
            "Isnull(VNow.Product_ID,AI.Product_ID) As Product_ID, " & _
            " Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty" & _
            " From (" & SQL_VNow & ") As VNow " & _
            " Full Outer Join (" & SQLNextMonth_In & ") As AI On VNow.CF_ID=AI.CF_ID And VNow.Product_ID=AI.Product_ID " & _
            " Left Join (" & SQL_NextMonth_Delivery & ") As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID " & _
            "And Isnull(VNow.Product_ID,AI.Product_ID)=SO.Product_ID "

        Return SQL
    End Function

    ''' <summary>
    ''' Gives stock per lot destination and product before Get_ED(), split into two columns by
    ''' status group.
    ''' </summary>
    Private Function SQL_Inv() As String

        Dim sSQL As String = " Select L.Des_ID As CF_ID, Lx.Product_ID, "

        ' GoodQty adds statuses 101 and 106, and NGQty adds 107 and 102. A row falls into exactly
        ' one of the two groups because the WHERE clause allows only these four statuses.
        sSQL += " Sum(Case When Status_ID=" & 101 & " Or Status_ID=" & 106 & " Then Qty Else 0 End) As GoodQty, "

        sSQL += " Sum(Case When Status_ID=" & 107 & " Or Status_ID=" & 102 & " Then Qty Else 0 End) As NGQty  "
        sSQL += " from "

        ' Status_ID is kept in the inner grouping so that each status is netted on its own before
        ' the CASE sorts it into a column.
        sSQL += " (Select LotID, Status_ID, Product_ID, Sum(Ac_IO*Ac_Quantity) As Qty From [" & iBook.Ac_Table & "] "

        sSQL += " Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & " Or Status_ID=" & 107 & " Or Status_ID=" & 102 & ") "

        sSQL += " And Ac_Date< '" & Get_ED() & "'"

        ' A lot whose status nets to zero is dropped, so it adds nothing to either column.
        sSQL += " Group By LotID,Status_ID, Product_ID Having Sum(Ac_IO*Ac_Quantity) <> 0) As Lx "
        sSQL += " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID "

        sSQL += " Group By L.Des_ID, Lx.Product_ID "

        Return sSQL
    End Function

    ''' <summary>
    ''' Sums quantities with titles 657 or 658 posted between Get_SD() and Get_ED(), across every
    ''' warehouse book in that range.
    ''' </summary>
    Private Function SQL_Local_Out() As String
        Dim bOutSQL As String
        Dim iBooks As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Warehouse, Get_SD(), Get_ED())
        ' With no books the function returns a zero-row query that has the expected columns.
        If iBooks.Count = 0 Then
            bOutSQL = " Select Top 0 0 As CF_ID, 0 As Product_ID, 0 As Qty "
        Else
            Dim SQL As String = ""
            For i As Integer = 0 To iBooks.Count - 1
                Dim iBook As ERP.Ac_Book = iBooks(i)
                Dim SQL_Book As String = "Select Ac_Entity As CF_ID, Product_ID, Sum(Ac_Quantity) As Qty " & _
                                      "From " & iBook.Ac_Table & " As Ac " & _
                                      " Where Ac_Title_ID In (" & 658 & "," & 657 & ") " & _
                                      " And Ac_Date>='" & Get_SD() & "' And Ac_Date<'" & Get_ED() & "'" & _
                                      " Group By Ac_Entity, Product_ID "
                ' UNION ALL keeps duplicate rows, so the regroup below can add them together.
                If i = 0 Then SQL = SQL_Book Else SQL += " Union All " & SQL_Book
            Next
            ' The result is regrouped only when several books were unioned. A single book's query
            ' is already grouped per entity and product.
            If iBooks.Count > 1 Then SQL = "Select CF_ID, Product_ID, Sum(Qty) As Qty From (" & SQL & ") As XX Group By CF_ID, Product_ID "
            bOutSQL = SQL
        End If
        Return bOutSQL
    End Function

    'CHI TIET NHAP XUAT KHO
    Private Function SQL_In_Out()
        ' Splits warehouse movements in the Get_SD()–Get_ED() window into columns by title group,
        ' per lot destination and product.
        Dim SQLInOut As String = "Select L.Des_ID As CF_ID, Product_ID,"
        ' The in-columns multiply by Ac_IO, so a row's sign follows its direction.
        SQLInOut += " Sum(Case When Ac_Title_ID In (800,801,804,807,808,809,840,841,843) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
        SQLInOut += " Sum(Case When Ac_Title_ID In (820) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "

        ' The out-columns are negated. For example, Ac_IO=-1 and quantity 8 gives -(-1*8) = 8, so
        ' outflows show as positive numbers.
        SQLInOut += " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
        ' BackOut, RetailOut and OtherOut take Ac_Quantity as it is, ignoring Ac_IO.
        SQLInOut += " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
        SQLInOut += " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
        SQLInOut += " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
        SQLInOut += " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
        SQLInOut += " Sum(Case When Ac_Title_ID In (825,842) Then Ac_Quantity Else 0 End) As OtherOut "

        SQLInOut += "  From [" & iBook.Ac_Table & "] As Ac "
        SQLInOut += " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
        ' The rows are tied to L.Des_ID through the inner join with the lot table. A posting whose
        ' LotID has no lot row is left out.
        SQLInOut += " Where Ac.Ac_Date>='" & Get_SD() & "' And Ac.Ac_Date< '" & Get_ED() & "'"
        SQLInOut += " Group By L.Des_ID, Ac.Product_ID " & vbNewLine

        Return SQLInOut
    End Function


    'CHI TIET NHAP XUAT KHO
    Private Function SQL_In_Out_Accu()
        Dim SQLInOut As String
        ' The window starts on the first day of year Ye instead of Get_SD(), which gives
        ' year-to-date totals.
        Dim SD As Date = New Date(Ye, 1, 1)

        SQLInOut = "Select L.Des_ID As CF_ID, Product_ID,"
        SQLInOut += " Sum(Case When Ac_Title_ID In (800,801,804,807,808,809,840,841,843) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
        SQLInOut += " Sum(Case When Ac_Title_ID In (820) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "

        SQLInOut += " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
        SQLInOut += " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
        SQLInOut += " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
        SQLInOut += " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
        SQLInOut += " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
        SQLInOut += " Sum(Case When Ac_Title_ID In (825,842) Then Ac_Quantity Else 0 End) As OtherOut "

        SQLInOut += "  From [" & iBook.Ac_Table & "] As Ac "
        SQLInOut += " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
        ' The end bound matches SQL_In_Out, so the two results share the same end date.
        SQLInOut += " Where Ac.Ac_Date>='" & SD & "' And Ac.Ac_Date< '" & Get_ED() & "'"
        SQLInOut += " Group By L.Des_ID, Ac.Product_ID " & vbNewLine

        Return SQLInOut
    End Function

    ''' <summary>
    ''' Totals invoiced quantity and MoneyPlusTax per CF_ID and product for invoices dated in the
    ''' Get_SD()–Get_ED() window.
    ''' </summary>
    Private Function SQL_Invoiced()
        Dim sSubCF_AW As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        'DA FACTURE
        Dim SQL As String
        SQL = "Select "

        SQL += " Cu_Invoice.CF_ID, CII.Product_ID, " & _
                 " Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "

        SQL += " From Cu_Invoice "
        SQL += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Where "
        ' This filter uses Bu.ID, while SQL_Invoiced_Accu filters on iBu.ID.
        SQL += " Cu_Invoice.Bu_ID=" & Bu.ID
        SQL += " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Cu_Invoice.CF_ID In (" & sSubCF_AW & ") "
        ' Invoices with CI_Type 4 are left out of both totals.
        SQL += " And Not Cu_Invoice.CI_Type=4 "
        SQL += " Group By CII.Product_ID, Cu_Invoice.CF_ID "
        Return SQL

    End Function

    ''' <summary>
    ''' Works the same way as SQL_Invoiced, but from the first day of year Ye up to Get_ED().
    ''' </summary>
    Private Function SQL_Invoiced_Accu()
        Dim SD As Date = New Date(Ye, 1, 1)
        Dim sSubCF_AW As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        'DA FACTURE
        Dim SQL As String
        SQL = "Select "

        SQL += " Cu_Invoice.CF_ID, CII.Product_ID, " & _
                 " Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "

        SQL += " From Cu_Invoice "
        SQL += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Where "
        SQL += " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL += " And Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Cu_Invoice.CF_ID In (" & sSubCF_AW & ") "
        SQL += " And Not Cu_Invoice.CI_Type=4 "
        SQL += " Group By CII.Product_ID, Cu_Invoice.CF_ID "
        Return SQL

    End Function

    ''' <summary>
    ''' Gives sales-value rows posted before the end of (Y, M) minus what was invoiced against them
    ''' before that date. The sales come from iBook.ID and are grouped by CF_ID and product. Only
    ''' positive CF_ID and Product_ID are kept.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty(ByVal Y As Integer, ByVal M As Integer) As String
        Dim SD As Date = Me.Get_SD(Y, M)
        Dim ED As Date = Me.Get_ED(Y, M)

        Dim SQLSV As String = "Select "
        ' When S_ValuePlusTax is null, the value is priced from Cu_Pr instead. For example, 10
        ' units with Ac_IO=1 at Pr 3 gives 30. If no price row exists either, that row adds
        ' nothing to the sum.
        SQLSV += "CF_ID, Product_ID, Sum(S_Qty*Ac_IO) As SV_Qty, Sum(Isnull(S_ValuePlusTax*Ac_IO, Ac_IO*S_Qty*X.Pr)) As SV_Value "
        SQLSV += " From Sale_Value "
        ' Pr takes the largest PricePlusTax for the CF and product. If every PricePlusTax is null,
        ' it falls back to the largest BackupPlusTax. Rows with Product_ID 0 are ignored.
        SQLSV += " Left Join (Select CF_ID As CF, Product_ID As P, isnull(max(PricePlusTax),max(BackupPlusTax)) As Pr From Cu_Pr where Not Product_ID=0 Group by CF_id, Product_ID) As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        SQLSV += " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SQLSV += " And S_Date <'" & ED & "' "
        SQLSV += " And CF_ID>0 And Product_ID>0 "
        SQLSV += " Group By CF_ID,Product_ID "

        Dim SQLInvoiced As String = " Select "
        ' Invoiced value is rebuilt from the linked SV_CII money plus the line's tax rate. For
        ' example, 100 at TaxRate 0.13 gives 113.
        SQLInvoiced += " Sale_Value.CF_ID, Sale_Value.Product_ID, Sum(SV_Cii.Qty) As Invoiced_Qty, Sum(SV_Cii.Money*(1+CII.TaxRate)) As Invoiced_Value "
        SQLInvoiced += " From Sale_Value "
        SQLInvoiced += " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQLInvoiced += " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQLInvoiced += " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQLInvoiced += " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SQLInvoiced += " And Sale_Value.S_Date <'" & ED & "' "
        SQLInvoiced += " And Sale_Value.CF_ID>0 And Sale_Value.Product_ID>0 "
        ' An invoice dated on or after ED does not reduce the quantity still uninvoiced at month
        ' end.
        SQLInvoiced += " And CU_Invoice.CI_Date <'" & ED & "' "
        SQLInvoiced += " Group By Sale_Value.CF_ID, Sale_Value.Product_ID "

        ' The LEFT JOIN keeps sales that have no invoice, and IsNull turns the missing invoiced
        ' side into 0. So 12 sold with 5 invoiced gives Qty 7.
        Return "Select SV.Cf_ID, SV.Product_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty, Isnull(SV_Value,0)-isnull(Invoiced_Value,0) As Value " & _
               " From (" & SQLSV & ") As SV " & _
               " Left Join (" & SQLInvoiced & ") As Invoiced " & _
               " On SV.CF_ID=Invoiced.CF_ID And Sv.Product_ID = Invoiced.Product_ID "
    End Function

    ''' <summary>
    ''' Returns the price rows from both cu_pr and cu_pr_his that are in force on Get_SD(). A row is
    ''' in force when EffectiveDate &lt;= Get_SD() &lt; ExpireDate and at least one of its two
    ''' prices is non-zero.
    ''' </summary>
    Private Function SQL_Get_Price() As String
        Dim SubSQL_CF_AW As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID
        Dim SQL_CurPr As String = "Select CU_PR.CF_ID, Cu_PR.Product_ID," & _
                             "PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " & _
                             "From cu_pr " & _
                             "  Where cu_pr.cf_id in (" & SubSQL_CF_AW & ") And '" & Me.Get_SD() & "' >= cu_pr.EffectiveDate " & _
                             "And '" & Me.Get_SD() & "' < ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "
        Dim SQL_OldPr As String = "Select CF_ID, Product_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " & _
                             "From cu_pr_his " & _
                             "  Where cf_id in (" & SubSQL_CF_AW & ") And '" & Me.Get_SD() & "' >= EffectiveDate " & _
                              "And '" & Me.Get_SD() & "' < ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "
        ' UNION ALL keeps both rows when the current and history tables each hold a row for the
        ' same CF and product.
        Return SQL_CurPr & " union all " & SQL_OldPr
    End Function

    ''' <summary>
    ''' Lists cu_pr rows whose ExpireDate is on or before Get_SD(), that is, prices already ended by
    ''' that date. A row is kept only if at least one of its two prices is non-zero.
    ''' </summary>
    Private Function SQL_Get_OldPrice() As String
        Dim SubSQL_CF_AW As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID
        Dim SQL_OldPr As String = "Select CU_PR.CF_ID, Cu_PR.Product_ID," & _
                             "PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " & _
                             "From cu_pr " & _
                             "  Where cu_pr.cf_id in (" & SubSQL_CF_AW & ") And '" & Me.Get_SD() & "' >= ExpireDate " & _
                              " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Return SQL_OldPr
    End Function

    ''' <summary>
    ''' Computes each CF_ID's open balance before Get_SD(). This is all invoiced MoneyPlusTax under
    ''' iBu's company, minus all payment allocations dated before that day.
    ''' </summary>
    Private Function SQL_NotPay_Lm() As String
        Dim SD As Date = Me.Get_SD
        Dim SubSQL_CF_AW As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        Dim SQLInv As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        ' The invoices are filtered on CI_Date, while the payments below are filtered on Pay_Date.
        ' An invoice is therefore counted by its own date even if it was paid later.
        SQLInv += " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID In (" & SubSQL_CF_AW & ") And CI_Date<'" & SD & "' "
        SQLInv += " Group By Cu_Invoice.CF_ID "

        Dim SQLPay As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        SQLPay += DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQLPay += DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQLPay += " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQLPay += " And CU_Pay.CF_ID In (" & SubSQL_CF_AW & ") And Pay_Date<'" & SD & "' "
        SQLPay += " Group By CU_Pay.CF_ID "

        ' The FULL OUTER JOIN keeps a CF that has only payments, which gives a negative balance.
        ' For example, invoices 1000 and payments 600 give 400, and payments of 200 alone give
        ' -200.
        SQL_NotPay_Lm = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From " & _
                         "(" & SQLInv & ") As IV " & _
                        " Full Outer Join (" & SQLPay & ") As P On IV.CF_ID=P.CF_ID "

    End Function

    ''' <summary>
    ''' Works the same way as SQL_NotPay_Lm, but the cutoff is Get_ED(), so it gives the balance at
    ''' the end of the period.
    ''' </summary>
    Private Function SQL_NotPay() As String
        Dim ED As Date = Me.Get_ED
        Dim SubSQL_CF_AW As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        Dim SQLInv As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        SQLInv += " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID In (" & SubSQL_CF_AW & ") And CI_Date<'" & ED & "' "
        SQLInv += " Group By Cu_Invoice.CF_ID "

        Dim SQLPay As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        SQLPay += DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQLPay += DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQLPay += " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQLPay += " And CU_Pay.CF_ID In (" & SubSQL_CF_AW & ") And Pay_Date<'" & ED & "' "
        SQLPay += " Group By CU_Pay.CF_ID "

        SQL_NotPay = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From " & _
                         "(" & SQLInv & ") As IV " & _
                        " Full Outer Join (" & SQLPay & ") As P On IV.CF_ID=P.CF_ID "

    End Function

    ''' <summary>
    ''' Totals payment allocations per CF_ID with Pay_Date in the Get_SD()–Get_ED() window. The
    ''' total is split into cash and acceptance amounts.
    ''' </summary>
    Private Function SQL_Pay() As String
        Dim SubSQL_CF_AW As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        Dim SQLPay As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        ' A null Is_Acceptance counts as 0, so it goes to Cash. A value other than 0, 1 or null
        ' still counts in Pay but in neither split column.
        SQLPay += " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        SQLPay += " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        SQLPay += DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQLPay += DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQLPay += " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQLPay += " And CU_Pay.CF_ID In (" & SubSQL_CF_AW & ") And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQLPay += " Group By CU_Pay.CF_ID "
        Return SQLPay
    End Function

#End Region

End Class
