' Builds SQL query text for a sales/stock report, keyed by CF_ID and PS_ID and often Product_ID,
' covering lot balances, on-way delivery quantities, period sales and returns, and in/out movement
' breakdowns. Most methods only build and return a string; the two later on-way variants first run
' DC.GetTable to find which ledger tables to union. Every method reads shared values set
' elsewhere: iBook.Ac_Table, iBu.Lot_Table, iBu.ID, AW.f_AW_ID and the period bounds from Get_SD
' and Get_ED. When nothing is found they return a "Select Top 0" query with the same columns, so
' callers can still join or union the result. The text from SQL_OnWay_V3 is a multi-statement
' batch, and its temp table must be created and read in the same session.
Imports DataControl

Partial Public Class SaleReport2018_AW
#Region "Inventory"

    ''' <summary>
    ''' Returns the net lot balance per Des_ID (exposed as CF_ID) and PS_ID for entries dated before
    ''' Get_SD(). That is the balance as it stood before the period starts, limited to four status
    ''' codes.
    ''' </summary>
    Private Function SQL_Inv_Lm() As String
        Dim LogDate As Date = Get_SD()
        ' The inner query nets Ac_IO*Ac_Quantity per LotID and PS_ID, and the Having clause drops
        ' lots that net to zero before the lot table maps each lot to its Des_ID. Example: lot A
        ' for PS 5 posts +10 and -4, giving 6; lot B for the same PS posts +3 and -3, giving 0, so
        ' it is dropped. The row is then 6. The strict "<" leaves out entries dated exactly on
        ' LogDate.
        Dim S As String = "select L.Des_ID As CF_ID, Lx.PS_ID, Sum(Lx.Qty) As Qty from  " &
                        "(Select LotID, PS_ID, Sum(Ac_IO*Ac_Quantity) As Qty From [" & iBook.Ac_Table & "] " &
                        " Where (Status_ID=" & 101 &
                                " Or Status_ID=" & 106 &
                                " Or Status_ID=" & 107 &
                                " Or Status_ID=" & 102 & ") " &
                        " And Ac_Date< '" & LogDate & "'" &
                        " Group By LotID, PS_ID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " &
                        " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " &
                        " Group By L.Des_ID, Lx.PS_ID "
        Return S
    End Function


#End Region


#Region "On-Way"
    ''' <summary>
    ''' Builds on-way quantities per CF_ID and PS_ID at the end of month Y/M by adding two parts.
    ''' SOut holds sheets that are done, posted before ED and arriving on or after ED. SIn holds
    ''' sheets that are not done and were posted before ED.
    ''' </summary>
    Private Function SQL_OnWay(Y As Integer, M As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)
        ' The book lookup starts one year before the period start, so Sale-type ledger tables from
        ' the previous year are also searched.
        Dim Books As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Sale, DateAdd(DateInterval.Year, -1, SD), ED)
        Dim S, SOut, SIn, SQLCF As String
        ' With no books there is nothing to union, so an empty result with the expected three
        ' columns is returned.
        If Books.Count = 0 Then
            Return " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        End If
        ' The inner join with customer_facility keeps only cf_aw entries that also exist there.
        ' This list of facility IDs is embedded as an IN subquery in every per-book query.
        SQLCF = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        S = ""
        ' Adds one grouped query per ledger table and joins them with Union All. Rows from
        ' different tables for the same CF/PS pair are summed afterwards in SOut.
        For i As Integer = 0 To Books.Count - 1
            Dim Book As ERP.Ac_Book = Books(i)
            Dim SQL As String = "Select Ac.Ac_Entity, Ac.PS_ID, Sum(Ac_Quantity) As Qty From Account_Delivery As AD " & vbCrLf
            SQL = SQL & " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbCrLf
            SQL = SQL & " Inner Join " & Book.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbCrLf
            ' Both tests use ED. Example: a sheet posted the day before ED and arriving a week
            ' after ED is counted. If it arrived before ED, it is left out.
            SQL = SQL & " Where ADS.Done=1 And ADS.Arrive_Date>='" & ED & "' And Ac.Ac_Date<'" & ED & "' " & vbCrLf
            SQL = SQL & " And Ac.Ac_Entity In (" & SQLCF & ") "
            SQL = SQL & " Group By Ac.Ac_Entity, Ac.PS_ID " & vbCrLf
            If i = 0 Then
                S = SQL
            Else
                S = S & " Union All " & vbCrLf & SQL
            End If
        Next
        SOut = "Select Ac_Entity As CF_ID, PS_ID, Sum(Qty) As Qty From (" & S & ") As SS Group by Ac_Entity, PS_ID "

        S = ""
        ' Same per-table loop as above, but for sheets whose Done flag is 0 or null. Arrival date
        ' is not checked, so every open sheet posted before ED counts.
        For i As Integer = 0 To Books.Count - 1
            Dim Book As ERP.Ac_Book = Books(i)
            Dim SQL As String = "Select Ac.Ac_Entity, Ac.PS_ID, Sum(Ac_Quantity) As Qty From Account_Delivery As AD " & vbCrLf
            SQL = SQL & " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbCrLf
            SQL = SQL & " Inner Join " & Book.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbCrLf
            SQL = SQL & " Where Isnull(ADS.Done,0)=0 And Ac.Ac_Date<'" & ED & "' " & vbCrLf
            SQL = SQL & " And Ac.Ac_Entity In (" & SQLCF & ") "
            SQL = SQL & " Group By Ac.Ac_Entity, Ac.PS_ID " & vbCrLf
            If i = 0 Then
                S = SQL
            Else
                S = S & " Union All " & vbCrLf & SQL
            End If
        Next
        SIn = "Select Ac_Entity As CF_ID, PS_ID, Sum(Qty) As Qty From (" & S & ") As SS Group by Ac_Entity, PS_ID "

        ' Union All keeps identical rows from SOut and SIn instead of collapsing them. Example: CF
        ' 3 / PS 9 with 4 in SOut and 6 in SIn yields 10.
        S = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & SOut & " Union All " & SIn & ") As OnWay Group by CF_ID, PS_ID "
        Return S

    End Function
    ''' <summary>
    ''' Works out today's open delivery quantity, then shifts it to the end of Y/M using activity
    ''' dated from the next month on. The shift adds AdjIn receipts and subtracts OnWayIn
    ''' deliveries. Database reads happen here, through DC.GetTable, to list the ledger tables
    ''' involved.
    ''' </summary>
    Private Function SQL_OnWay_V2(Y As Integer, M As Integer) As String
        Dim S As String = ""
        Dim SQLCF As String = "Select Distinct cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID
        Dim SQLD_CF As String = "Select Distinct AD.Delivery_ID From Account_Delivery As AD " _
                              & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID  " _
                              & " Inner Join (" & SQLCF & ")  As CF On CF.CF_ID=ADS.CF_ID  " _
                              & " Where Isnull(AD.Done,0)=0 And ADS.Ac_Title_ID In (657,658) "
        ' Lists the distinct ledger tables that hold sheets of open deliveries (AD.Done 0 or null)
        ' for the facility set, restricted to books registered in Bu_Ac for iBu.ID. Each row
        ' supplies one table name for the union below.
        Dim Books As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " _
                                           & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                           & " Inner Join (" & SQLCF & ")  As CF On CF.CF_ID=ADS.CF_ID " _
                                           & " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " _
                                           & " Where Isnull(AD.Done,0)=0 And Bu_Ac.Bu_ID=" & iBu.ID, True)
        ' With no open-delivery tables, the empty four-column query in the Else branch stands in
        ' as VNow, so the outer join further down still works.
        If Books.Rows.Count > 0 Then
            Dim DeliveryBook As String = ""
            For [iS] As Integer = 0 To Books.Rows.Count - 1
                Dim AcT As String = Books.Rows([iS]).Item("Ac_Table")
                Dim SQL As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " _
                                  & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                  & " Inner Join (" & SQLCF & ") As CF On CF.CF_ID=ADS.CF_ID " _
                                  & " Inner Join " & AcT & " As Ac On Ac.SID=ADS.SID " _
                                  & " Where Isnull(AD.Done,0)=0 And ADS.Ac_Title_ID In (657,658) " _
                                  & " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "
                If [iS] = 0 Then
                    DeliveryBook = SQL
                Else
                    DeliveryBook = DeliveryBook & vbCrLf & " Union All " & vbCrLf & SQL
                End If
            Next
            ' A single table's query is already grouped by CF_ID, PS_ID and Product_ID. Only a
            ' union of several tables needs the extra summing layer.
            If Books.Rows.Count > 1 Then
                DeliveryBook = "Select CF_ID, PS_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & DeliveryBook & ") As Books Group By CF_ID, PS_ID, Product_ID "
            End If
            Dim InBook As String
            ' Quantities in iBook.Ac_Table that reference an open delivery by Delivery_ID, grouped
            ' per receiving entity. These are subtracted from the delivered quantity.
            InBook = "Select CF.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " &
                     " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " &
                     " Inner Join (" & SQLCF & ") As CF On CF.CF_ID = Ac.Ac_Entity " &
                     " Where Isnull(AD.Done,0)=0 " &
                     " Group By CF.CF_ID, Ac.PS_ID,Ac.Product_ID "
            ' The full outer join keeps pairs found on only one side, and Isnull takes keys from
            ' whichever side exists. Rows match on CF_ID and PS_ID only. Example: delivered 12 and
            ' received 5 gives OnWayQty 7; received 5 with nothing delivered gives -5.
            S = "Select Isnull(Delivery_Out.CF_ID,SOIn.CF_ID) As CF_ID, Isnull(Delivery_Out.PS_ID,SOIn.PS_ID) As PS_ID, Isnull(Delivery_Out.Product_ID,SOIn.Product_ID) As Product_ID, " &
                " Isnull(Delivery_Out.Delivery_Qty,0) - Isnull(SoIn.In_Qty,0) As OnWayQty " &
                " From (" & DeliveryBook & ") As Delivery_Out " &
                " Full Outer Join (" & InBook & ") As SOIn On Delivery_Out.CF_ID=SOIn.CF_ID And Delivery_Out.PS_ID=SOIn.PS_ID "
        Else
            S = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As OnWayQty "
        End If
        ' First day of the month after Y/M. DateAdd rolls the year over, so M=12 gives the first
        ' of January of Y+1.
        Dim DeliveryDate As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))
        ' Lists tables with sheets of deliveries dated on or after DeliveryDate, whether or not
        ' they are done.
        Dim BookIn As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " _
                                           & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                           & " Inner Join (" & SQLCF & ")  As CF On CF.CF_ID=ADS.CF_ID " _
                                           & " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " _
                                           & " Where AD.Delivery_Date>='" & DeliveryDate & "' And Bu_Ac.Bu_ID=" & iBu.ID, True)
        Dim OnWayIn As String = ""
        ' Each table adds a grouped query on titles 657/658 for deliveries dated from DeliveryDate
        ' on. With more than one table they are summed per key, and with none an empty query with
        ' the same columns is used.
        If BookIn.Rows.Count > 0 Then
            For [iS] As Integer = 0 To BookIn.Rows.Count - 1
                Dim AcT As String = BookIn.Rows([iS]).Item("Ac_Table")
                Dim SQL As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " _
                                  & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                  & " Inner Join (" & SQLCF & ") As CF On CF.CF_ID=ADS.CF_ID " _
                                  & " Inner Join " & AcT & " As Ac On Ac.SID=ADS.SID " _
                                  & " Where AD.Delivery_Date>='" & DeliveryDate & "' " _
                                  & " And ADS.Ac_Title_ID In (657,658) " _
                                  & " Group By ADS.CF_ID, Ac.PS_ID , Ac.Product_ID"
                If [iS] = 0 Then
                    OnWayIn = SQL
                Else
                    OnWayIn = OnWayIn & vbCrLf & " Union All " & vbCrLf & SQL
                End If
            Next
            If BookIn.Rows.Count > 1 Then
                OnWayIn = "Select CF_ID, PS_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & OnWayIn & ") As Books " _
                       & "Group By CF_ID, PS_ID,Product_ID "
            End If

        Else
            OnWayIn = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As Delivery_Qty "
        End If


        ' Title 801 entries in iBook.Ac_Table that carry a positive Delivery_ID and are dated from
        ' DeliveryDate on.
        Dim AdjIn As String = "Select CF.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " &
             " Inner Join (" & SQLCF & ") As CF On CF.CF_ID = Ac.Ac_Entity " &
             " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0 And AC.Ac_Date>='" & DeliveryDate & "' " &
             " Group By CF.CF_ID, Ac.PS_ID, Ac.Product_ID "

        ' Qty = OnWayQty + AdjIn - OnWayIn per CF/PS. Example: 7 open now, 3 received after the
        ' month and 4 shipped after it gives 7+3-4 = 6. Because SO is left-joined, a pair that
        ' appears only in OnWayIn yields no row.
        S = "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, Isnull(VNow.PS_ID,AI.PS_ID) As PS_ID,Isnull(VNow.Product_ID,AI.Product_ID) As Product_ID, " &
            " Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty From (" & S & ") As VNow " &
            " Full Outer Join (" & AdjIn & ") As AI On VNow.CF_ID=AI.CF_ID And VNow.PS_ID=AI.PS_ID " &
            " Left Join (" & OnWayIn & ") As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID And Isnull(VNow.PS_ID,AI.PS_ID)=SO.PS_ID "
        Return S
    End Function
    ''' <summary>
    ''' Same calculation as SQL_OnWay_V2, but the open-delivery part is stored in #NowX first. The
    ''' final select reads from that temp table rather than nesting the whole query.
    ''' </summary>
    Private Function SQL_OnWay_V3(Y As Integer, M As Integer) As String
        Dim S As String = ""
        Dim SQLCF As String = "Select Distinct cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID
        Dim SQLD_CF As String = "Select Distinct AD.Delivery_ID From Account_Delivery As AD " _
                              & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID  " _
                              & " Inner Join (" & SQLCF & ")  As CF On CF.CF_ID=ADS.CF_ID  " _
                              & " Where Isnull(AD.Done,0)=0 And ADS.Ac_Title_ID In (657,658) "
        Dim Books As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " _
                                           & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                           & " Inner Join (" & SQLCF & ")  As CF On CF.CF_ID=ADS.CF_ID " _
                                           & " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " _
                                           & " Where Isnull(AD.Done,0)=0 And Bu_Ac.Bu_ID=" & iBu.ID, True)
        If Books.Rows.Count > 0 Then
            Dim DeliveryBook As String = ""
            For [iS] As Integer = 0 To Books.Rows.Count - 1
                Dim AcT As String = Books.Rows([iS]).Item("Ac_Table")
                Dim SQL As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " _
                                  & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                  & " Inner Join (" & SQLCF & ") As CF On CF.CF_ID=ADS.CF_ID " _
                                  & " Inner Join " & AcT & " As Ac On Ac.SID=ADS.SID " _
                                  & " Where Isnull(AD.Done,0)=0 And ADS.Ac_Title_ID In (657,658) " _
                                  & " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "
                If [iS] = 0 Then
                    DeliveryBook = SQL
                Else
                    DeliveryBook = DeliveryBook & vbCrLf & " Union All " & vbCrLf & SQL
                End If
            Next
            If Books.Rows.Count > 1 Then
                DeliveryBook = "Select CF_ID, PS_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & DeliveryBook & ") As Books Group By CF_ID, PS_ID, Product_ID "
            End If
            Dim InBook As String
            InBook = "Select CF.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " &
                     " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " &
                     " Inner Join (" & SQLCF & ") As CF On CF.CF_ID = Ac.Ac_Entity " &
                     " Where Isnull(AD.Done,0)=0 " &
                     " Group By CF.CF_ID, Ac.PS_ID,Ac.Product_ID "
            ' Select ... Into #NowX creates the temp table from this result, so #NowX must not
            ' already exist when this statement runs.
            S = "Select Isnull(Delivery_Out.CF_ID,SOIn.CF_ID) As CF_ID, Isnull(Delivery_Out.PS_ID,SOIn.PS_ID) As PS_ID, Isnull(Delivery_Out.Product_ID,SOIn.Product_ID) As Product_ID, " &
                " Isnull(Delivery_Out.Delivery_Qty,0) - Isnull(SoIn.In_Qty,0) As OnWayQty  Into #NowX " &
                " From (" & DeliveryBook & ") As Delivery_Out " &
                " Full Outer Join (" & InBook & ") As SOIn On Delivery_Out.CF_ID=SOIn.CF_ID And Delivery_Out.PS_ID=SOIn.PS_ID "
        Else
            ' Even with no open deliveries, #NowX is still created, with zero rows and the four
            ' columns the final select reads.
            S = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As OnWayQty Into #NowX "
        End If
        Dim DeliveryDate As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))
        Dim BookIn As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " _
                                           & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                           & " Inner Join (" & SQLCF & ")  As CF On CF.CF_ID=ADS.CF_ID " _
                                           & " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " _
                                           & " Where AD.Delivery_Date>='" & DeliveryDate & "' And Bu_Ac.Bu_ID=" & iBu.ID, True)
        Dim OnWayIn As String = ""
        If BookIn.Rows.Count > 0 Then
            For [iS] As Integer = 0 To BookIn.Rows.Count - 1
                Dim AcT As String = BookIn.Rows([iS]).Item("Ac_Table")
                Dim SQL As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " _
                                  & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                  & " Inner Join (" & SQLCF & ") As CF On CF.CF_ID=ADS.CF_ID " _
                                  & " Inner Join " & AcT & " As Ac On Ac.SID=ADS.SID " _
                                  & " Where AD.Delivery_Date>='" & DeliveryDate & "' " _
                                  & " And ADS.Ac_Title_ID In (657,658) " _
                                  & " Group By ADS.CF_ID, Ac.PS_ID , Ac.Product_ID"
                If [iS] = 0 Then
                    OnWayIn = SQL
                Else
                    OnWayIn = OnWayIn & vbCrLf & " Union All " & vbCrLf & SQL
                End If
            Next
            If BookIn.Rows.Count > 1 Then
                OnWayIn = "Select CF_ID, PS_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & OnWayIn & ") As Books " _
                       & "Group By CF_ID, PS_ID,Product_ID "
            End If

        Else
            OnWayIn = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As Delivery_Qty "
        End If


        Dim AdjIn As String = "Select CF.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " &
             " Inner Join (" & SQLCF & ") As CF On CF.CF_ID = Ac.Ac_Entity " &
             " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0 And AC.Ac_Date>='" & DeliveryDate & "' " &
             " Group By CF.CF_ID, Ac.PS_ID, Ac.Product_ID "
        ' Dropping #NowX first lets the batch run again in a session where an earlier run left the
        ' table behind.
        Dim HtmlDrop As String = "if Object_ID('tempdb..#NowX') is not null drop table #NowX; " & vbCrLf
        ' The semicolon and line break end the create statement, so the final select follows it as
        ' a separate statement in the same batch.
        HtmlDrop = HtmlDrop & S & ";" & vbCrLf
        ' Same formula and joins as in SQL_OnWay_V2, with VNow read from #NowX.
        S = "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, Isnull(VNow.PS_ID,AI.PS_ID) As PS_ID,Isnull(VNow.Product_ID,AI.Product_ID) As Product_ID, " &
            " Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty From  #NowX As VNow " &
            " Full Outer Join (" & AdjIn & ") As AI On VNow.CF_ID=AI.CF_ID And VNow.PS_ID=AI.PS_ID " &
            " Left Join (" & OnWayIn & ") As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID And Isnull(VNow.PS_ID,AI.PS_ID)=SO.PS_ID "
        ' Only the last statement of the returned batch produces rows, so callers get the result
        ' of the final select.
        Return HtmlDrop & S
    End Function
#End Region

#Region "General"


    ''' <summary>
    ''' Returns the lot balance before Get_ED() per Des_ID, PS_ID and Product_ID, split into GoodQty
    ''' (statuses 101/106) and NGQty (statuses 107/102).
    ''' </summary>
    Private Function SQL_Inv() As String
        Dim S As String = " Select L.Des_ID As CF_ID, Lx.PS_ID, Lx.Product_ID, "
        S = S & " Sum(Case When Status_ID=" & 101 & " Or Status_ID=" & 106 & " Then Qty Else 0 End) As GoodQty, "
        S = S & " Sum(Case When Status_ID=" & 107 & " Or Status_ID=" & 102 & " Then Qty Else 0 End) As NGQty  "
        S = S & " from "
        ' Status_ID is kept in the inner grouping so the outer Case expressions can split each
        ' lot's net quantity by status. Example: a lot netting 8 under 101 and 2 under 107 adds 8
        ' to GoodQty and 2 to NGQty.
        S = S & " (Select LotID, Status_ID, PS_ID, Product_ID, Sum(Ac_IO*Ac_Quantity) As Qty From [" & iBook.Ac_Table & "] "
        S = S & " Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & " Or Status_ID=" & 107 & " Or Status_ID=" & 102 & ") "
        S = S & " And Ac_Date< '" & Get_ED() & "'"
        ' Groups that net to zero are dropped before the lot join, so lots already fully used do
        ' not add empty rows.
        S = S & " Group By LotID,Status_ID, PS_ID,Product_ID Having Sum(Ac_IO*Ac_Quantity) <> 0) As Lx "
        S = S & " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID "
        S = S & " Group By L.Des_ID, Lx.PS_ID, Lx.Product_ID "
        Return S
    End Function

    ''' <summary>
    ''' Sums Ac_Quantity for titles 657/658 per Ac_Entity and PS_ID between Get_SD() and Get_ED(),
    ''' across every Sale book found for the period. Ac_IO is not applied, so the raw quantity is
    ''' added.
    ''' </summary>
    Private Function SQL_Local_Out() As String
        Dim Nabook As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Sale, Get_SD(), Get_ED)
        Dim S As String
        If Nabook.Count = 0 Then
            S = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else
            S = ""
            For i As Integer = 0 To Nabook.Count - 1
                Dim Book As ERP.Ac_Book = Nabook(i)
                Dim SQL As String = "Select Ac_Entity As CF_ID, PS_ID, Sum(Ac_Quantity) As Qty From " & Book.Ac_Table & " As Ac " _
                                  & " Where Ac_Title_ID In (658,657) " _
                                  & " And Ac_Date>='" & Get_SD() & "' And Ac_Date<'" & Get_ED() & "'" _
                                  & " Group By Ac_Entity, PS_ID "
                If i = 0 Then
                    S = SQL
                Else
                    S = S & " Union All " & SQL
                End If
            Next
            ' One book's query is already grouped by CF_ID and PS_ID. A union of several is summed
            ' again so each pair appears once.
            If Nabook.Count > 1 Then
                S = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & S & ") As XX Group By CF_ID, PS_ID "
            End If
        End If
        Return S
    End Function
    ''' <summary>
    ''' Same structure as SQL_Local_Out but for title 606. The sign is flipped with -Ac_IO, so an
    ''' entry with Ac_IO=-1 and quantity 5 adds +5.
    ''' </summary>
    Private Function SQL_Local_CF_Return() As String
        Dim Nabook As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Sale, Get_SD(), Get_ED)
        Dim S As String
        If Nabook.Count = 0 Then
            S = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else
            S = ""
            For i As Integer = 0 To Nabook.Count - 1
                Dim Book As ERP.Ac_Book = Nabook(i)
                ' Start bound inclusive, end bound exclusive, so an entry dated exactly at
                ' Get_ED() belongs to the next period.
                Dim SQL As String = "Select Ac_Entity As CF_ID, PS_ID, Sum(-Ac_IO*Ac_Quantity) As Qty From " & Book.Ac_Table & " As Ac " _
                                  & " Where Ac_Title_ID In (606) " _
                                  & " And Ac_Date>='" & Get_SD() & "' And Ac_Date<'" & Get_ED() & "'" _
                                  & " Group By Ac_Entity, PS_ID "
                If i = 0 Then
                    S = SQL
                Else
                    S = S & " Union All " & SQL
                End If
            Next
            If Nabook.Count > 1 Then
                S = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & S & ") As XX Group By CF_ID, PS_ID "
            End If
        End If
        Return S
    End Function

    ''' <summary>
    ''' Same structure again for title 616, with the same sign flip and the same half-open date
    ''' range.
    ''' </summary>
    Private Function SQL_Local_AW_Return() As String
        Dim Nabook As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Sale, Get_SD(), Get_ED)
        Dim S As String
        If Nabook.Count = 0 Then
            S = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else
            S = ""
            For i As Integer = 0 To Nabook.Count - 1
                Dim Book As ERP.Ac_Book = Nabook(i)
                Dim SQL As String = "Select Ac_Entity As CF_ID, PS_ID, Sum(-Ac_IO*Ac_Quantity) As Qty From " & Book.Ac_Table & " As Ac " _
                                  & " Where Ac_Title_ID In (616) " _
                                  & " And Ac_Date>='" & Get_SD() & "' And Ac_Date<'" & Get_ED() & "'" _
                                  & " Group By Ac_Entity, PS_ID "
                If i = 0 Then
                    S = SQL
                Else
                    S = S & " Union All " & SQL
                End If
            Next
            If Nabook.Count > 1 Then
                S = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & S & ") As XX Group By CF_ID, PS_ID "
            End If
        End If
        Return S
    End Function


    ''' <summary>
    ''' Pivots movements dated between Get_SD() and Get_ED() into one column per group of title
    ''' codes, per Des_ID, PS_ID and Product_ID. Each column has its own sign rule.
    ''' </summary>
    Private Function SQL_In_Out()
        Dim S As String = "Select L.Des_ID As CF_ID, PS_ID,Ac.Product_ID,"

        S = S & " Sum(Case When Ac_Title_ID In (800,809) Then Ac_IO*Ac_Quantity Else 0 End) As OtherIn, "
        S = S & " Sum(Case When Ac_Title_ID In (801,804) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
        ' Columns written with -Ac_IO are negated, so an entry with Ac_IO=-1 and quantity 4 adds
        ' +4. Columns without the minus keep the sign of Ac_IO.
        S = S & " Sum(Case When Ac_Title_ID In (807,808,840,841,842,843) Then -Ac_IO*Ac_Quantity Else 0 End) As ManuOut, "

        S = S & " Sum(Case When Ac_Title_ID In (820) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
        S = S & " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
        ' BackOut and RetailOut sum Ac_Quantity without Ac_IO, so the direction of the entry does
        ' not change their sign.
        S = S & " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
        S = S & " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
        S = S & " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
        S = S & " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
        S = S & " Sum(Case When Ac_Title_ID In (825) Then -Ac_IO*Ac_Quantity Else 0 End) As OtherOut "

        S = S & "  From [" & iBook.Ac_Table & "] As Ac "
        ' The inner join drops entries whose LotID is not in the lot table. The Des_ID of each lot
        ' becomes CF_ID.
        S = S & " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
        S = S & " Where Ac.Ac_Date>='" & Get_SD() & "' And Ac.Ac_Date< '" & Get_ED() & "'"
        S = S & " Group By L.Des_ID, Ac.PS_ID,Ac.Product_ID " & vbCrLf
        Return S
    End Function

    ''' <summary>
    ''' Returns the same columns and sign rules as SQL_In_Out, accumulated from the start of year Ye
    ''' up to Get_ED() instead of over the single period.
    ''' </summary>
    Private Function SQL_In_Out_Accu()
        Dim StartDate As Date = New Date(Ye, 1, 1)
        Dim S As String = "Select L.Des_ID As CF_ID, PS_ID, Ac.Product_ID,"

        S = S & " Sum(Case When Ac_Title_ID In (800,809) Then Ac_IO*Ac_Quantity Else 0 End) As OtherIn, "
        S = S & " Sum(Case When Ac_Title_ID In (801,804) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
        S = S & " Sum(Case When Ac_Title_ID In (807,808,840,841,842,843) Then -Ac_IO*Ac_Quantity Else 0 End) As ManuOut, "

        S = S & " Sum(Case When Ac_Title_ID In (820) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
        S = S & " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
        S = S & " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
        S = S & " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
        S = S & " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
        S = S & " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
        S = S & " Sum(Case When Ac_Title_ID In (825) Then -Ac_IO*Ac_Quantity Else 0 End) As OtherOut "

        S = S & "  From [" & iBook.Ac_Table & "] As Ac "
        S = S & " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
        ' The start bound is the text returned by DC.Date_Y, inserted without the quotes used
        ' around the end bound.
        S = S & " Where Ac.Ac_Date>=" & DC.Date_Y(StartDate) & " And Ac.Ac_Date< '" & Get_ED() & "'"
        S = S & " Group By L.Des_ID, Ac.PS_ID,Ac.Product_ID " & vbCrLf
        Return S
    End Function
#End Region


End Class
