' Builds T-SQL text that works out an outstanding quantity per CF_ID, PS_ID and Product_ID, and
' runs it for adjustment data. The quantity is what open delivery sheets (Done null or 0) sent
' out, minus what general books have already booked in against those deliveries. It is then rolled
' forward from the month after Y/M: later book-ins are added and later deliveries subtracted.
' SQL_OnWay_V2 returns one nested SELECT, while both SQL_OnWay_V3 overloads return batches that
' fill temp tables first, one of them filtered to a single CF_ID. Get_Onway_Adjustment runs that
' filtered overload once per CF_ID found in CF_AW and stores the results in two dictionary fields.
Imports C1.Win.C1FlexGrid
Imports ERP
Imports C1.Win.C1Chart
Imports System.Windows.Forms.DataVisualization.Charting
Partial Public Class SaleReport2018_Company

    ''' <summary>
    ''' Returns query text only and runs no database command itself, though it reads two lookup
    ''' tables to decide which book tables to union. The result has columns CF_ID, PS_ID, Product_ID
    ''' and Qty.
    ''' </summary>
    Private Function SQL_OnWay_V2(Y As Integer, M As Integer) As String
        ' The same book list feeds two unions: the book-ins against open deliveries and the
        ' book-ins dated after the selected month.
        Dim lstAcBooks = iBu.Get_Ac_Books_byType(Ac_Book_Type.General_Book_Of_Account)
        Dim sSQL As String = ""

        ' lay cac ban ghi van chuyen noi bo
        Dim dtTranLocal As DataTable = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " &
              " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
              " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " &
              " Where Isnull(AD.Done,0)=0 And AD.Bu_ID=" & iBu.ID, True)

        ' With no open delivery sheets there is nothing to subtract from, so the else branch
        ' supplies an empty current set instead.
        If dtTranLocal.Rows.Count > 0 Then

            sSQL = ""
            ' Each distinct Ac_Table on an open sheet gets its own grouped SELECT. Its rows are
            ' joined to the sheet through SID, and only titles 657 and 658 are counted.
            For k As Integer = 0 To dtTranLocal.Rows.Count - 1
                Dim sTableAcc As String = dtTranLocal.Rows(k)("Ac_Table")
                Dim sSQL_Str As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " &
                        " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
                        " Inner Join " & sTableAcc & " As Ac On Ac.SID=ADS.SID " &
                        " Where Isnull(AD.Done,0)=0 " &
                        " And ADS.Ac_Title_ID In (657,658) " &
                        " And AD.Bu_ID=" & iBu.ID & " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "
                ' The first branch starts the text and every later one is appended with Union All,
                ' so duplicate rows across tables are kept for the sum below.
                If k = 0 Then
                    sSQL = sSQL_Str
                Else
                    sSQL &= vbCrLf & " Union All " & vbCrLf & sSQL_Str
                End If


            Next
            ' The same key can come out of several book tables. With two or more branches the
            ' union is summed again, so each key appears once. A single branch is already grouped.
            If dtTranLocal.Rows.Count > 1 Then
                sSQL = "Select CF_ID, PS_ID,Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & sSQL & ") As Books Group By CF_ID, PS_ID,Product_ID "
            End If


            Dim sInSQL As String = ""
            ' Books with an empty Ac_Table are skipped. Each remaining book contributes the
            ' quantities it booked against still-open deliveries of this Bu_ID, grouped by
            ' Ac_Entity renamed to CF_ID so it lines up with the delivery side.
            For i As Integer = 0 To lstAcBooks.Count - 1
                Dim acC = lstAcBooks(i)
                If acC.Ac_Table <> "" Then
                    Dim sSubInQL As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID,Ac.Product_ID, Sum(Ac_Quantity) As In_Qty From " & acC.Ac_Table & " As AC " &
                            " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " &
                            " Where Isnull(AD.Done,0)=0 " &
                            " And AD.Bu_ID=" & iBu.ID & " Group By Ac.Ac_Entity, Ac.PS_ID,Ac.Product_ID "
                    If sInSQL = "" Then
                        sInSQL = sSubInQL
                    Else
                        sInSQL &= " Union All " & sSubInQL
                    End If
                End If

            Next
            ' The full outer join keeps keys present on only one side, and Isnull takes the key
            ' from whichever side exists. For example, 100 delivered and 30 booked in gives
            ' OnWayQty 70. A key with only 30 booked in gives -30.
            sSQL = "Select Isnull(Delivery_Out.CF_ID,SOIn.CF_ID) As CF_ID, Isnull(Delivery_Out.PS_ID,SOIn.PS_ID) As PS_ID,  " &
                " Isnull(Delivery_Out.Product_ID,SOIn.Product_ID) As Product_ID, " &
                " Isnull(Delivery_Out.Delivery_Qty,0) - Isnull(SoIn.In_Qty,0) As OnWayQty " &
                " From (" & sSQL & ") As Delivery_Out " &
                " Full Outer Join (Select CF_ID,PS_ID,Product_ID,Sum(In_Qty) As In_Qty From (" & sInSQL & ") As BooksIn Group By CF_ID,PS_ID,Product_ID) As SOIn On Delivery_Out.CF_ID=SOIn.CF_ID And Delivery_Out.PS_ID=SOIn.PS_ID "
        Else
            ' Top 0 yields no rows but keeps the column names, so the outer joins built later
            ' still parse.
            sSQL = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As OnWayQty "
        End If

        ' tiếp tục tính OnWay sau tháng chọn
        Dim dtStartMonth As String = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1)).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)
        ' The start is the first day of the month after Y/M, written as yyyyMMdd. For M = 12,
        ' DateAdd rolls it over to January 1 of Y + 1. This lookup finds which book tables hold
        ' title 657/658 deliveries from that day on, whether or not the delivery is done.
        Dim dtDelivery As DataTable = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " &
              " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
              " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " &
              " Where AD.Delivery_Date>='" & dtStartMonth & "' " &
              " And ADS.Ac_Title_ID In (657,658) " &
              " And AD.Bu_ID=" & iBu.ID, True)

        ' Holds the deliveries dated after the selected month. They are subtracted in the final
        ' formula.
        Dim sWaitingDone As String = ""

        If dtDelivery.Rows.Count > 0 Then
            For k As Integer = 0 To dtDelivery.Rows.Count - 1
                Dim sTableAcc As String = dtDelivery.Rows(k)("Ac_Table")
                Dim sSQL_Str As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " &
                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
                    " Inner Join " & sTableAcc & " As Ac On Ac.SID=ADS.SID " &
                    " Where AD.Delivery_Date>='" & dtStartMonth & "' " &
                    " And ADS.Ac_Title_ID In (657,658) " &
                    " And AD.Bu_ID=" & iBu.ID & " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "
                If k = 0 Then
                    sWaitingDone = sSQL_Str
                Else
                    sWaitingDone &= vbCrLf & " Union All " & vbCrLf & sSQL_Str
                End If


            Next
            ' Same re-aggregation as for the open deliveries: it is only needed when more than one
            ' book table contributed a branch.
            If dtDelivery.Rows.Count > 1 Then
                sWaitingDone = "Select CF_ID, PS_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & sWaitingDone & ") As Books Group By CF_ID, PS_ID , Product_ID"
            End If
        Else


            ' An empty set with a Delivery_Qty column, so the Left Join below keeps working when
            ' nothing was delivered later.
            sWaitingDone = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As Delivery_Qty "
        End If

        ' Later book-ins are rows with title 801 that carry a nonzero Delivery_ID and are dated on
        ' or after the start day. Unlike the current-state part, these rows are not filtered by
        ' Done or by Bu_ID.
        Dim sInAfterSQL As String = ""
        For i As Integer = 0 To lstAcBooks.Count - 1
            Dim acC = lstAcBooks(i)
            If acC.Ac_Table <> "" Then
                Dim sSubInQL As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As In_Qty From " & acC.Ac_Table & " As AC " &
                        " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0 And AC.Ac_Date>='" & dtStartMonth & "' " &
                         " Group By Ac.Ac_Entity, Ac.PS_ID, Ac.Product_ID "
                If sInAfterSQL = "" Then
                    sInAfterSQL = sSubInQL
                Else
                    sInAfterSQL &= " Union All " & sSubInQL
                End If

            End If

        Next

        ' Without any usable book table the union would be empty text, so an empty typed set
        ' stands in to keep the SQL valid.
        If sInAfterSQL = "" Then sInAfterSQL = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As In_Qty "
        ' Qty = current on-way + later book-ins - later deliveries. For example, OnWayQty 70 plus
        ' 20 booked in later minus 50 delivered later gives 40. The later deliveries come in
        ' through a Left Join, so a key that exists only among later deliveries produces no row.
        Dim sSQLOnWayAfter = "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, Isnull(VNow.PS_ID,AI.PS_ID) As PS_ID, Isnull(VNow.Product_ID,AI.Product_ID) As Product_ID, " &
            "Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty From (" & sSQL & ") As VNow " &
            " Full Outer Join (Select CF_ID,PS_ID,Product_ID,Sum(In_Qty) As In_Qty From (" & sInAfterSQL & ") As AllAfterIn Group By CF_ID,PS_ID,Product_ID) As AI On VNow.CF_ID=AI.CF_ID And VNow.PS_ID=AI.PS_ID " &
            " Left Join (" & sWaitingDone & ") As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID And Isnull(VNow.PS_ID,AI.PS_ID)=SO.PS_ID "
        ' The whole calculation is a single statement, so it can be used directly as a derived
        ' table or run on its own.
        Return sSQLOnWayAfter
    End Function

    ''' <summary>
    ''' Computes the same figures as SQL_OnWay_V2 but returns a multi-statement batch. The current
    ''' state goes into #NowX and the later book-ins into #OW_AfterIn, and the last SELECT reads
    ''' both. The text therefore has to run as one batch on one connection.
    ''' </summary>
    Private Function SQL_OnWay_V3(Y As Integer, M As Integer) As String
        Dim lstAcBooks = iBu.Get_Ac_Books_byType(Ac_Book_Type.General_Book_Of_Account)
        ' With no general books there is nothing to union, so an empty result with the final
        ' column names is returned at once.
        If lstAcBooks.Count = 0 Then Return "Select top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As Qty "
        Dim sSQL As String = ""

        ' lay cac ban ghi van chuyen noi bo
        Dim dtTranLocal As DataTable = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " &
              " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
              " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " &
              " Where Isnull(AD.Done,0)=0 And AD.Bu_ID=" & iBu.ID, True)

        If dtTranLocal.Rows.Count > 0 Then

            sSQL = ""
            For k As Integer = 0 To dtTranLocal.Rows.Count - 1
                Dim sTableAcc As String = dtTranLocal.Rows(k)("Ac_Table")
                Dim sSQL_Str As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " &
                        " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
                        " Inner Join " & sTableAcc & " As Ac On Ac.SID=ADS.SID " &
                        " Where Isnull(AD.Done,0)=0 " &
                        " And ADS.Ac_Title_ID In (657,658) " &
                        " And AD.Bu_ID=" & iBu.ID & " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "
                If k = 0 Then
                    sSQL = sSQL_Str
                Else
                    sSQL &= vbCrLf & " Union All " & vbCrLf & sSQL_Str
                End If


            Next
            If dtTranLocal.Rows.Count > 1 Then
                sSQL = "Select CF_ID, PS_ID,Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & sSQL & ") As Books Group By CF_ID, PS_ID,Product_ID "
            End If


            Dim sInSQL As String = ""
            For i As Integer = 0 To lstAcBooks.Count - 1
                Dim acC = lstAcBooks(i)
                If acC.Ac_Table <> "" Then
                    Dim sSubInQL As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID,Ac.Product_ID, Sum(Ac_Quantity) As In_Qty From " & acC.Ac_Table & " As AC " &
                            " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " &
                            " Where Isnull(AD.Done,0)=0 " &
                            " And AD.Bu_ID=" & iBu.ID & " Group By Ac.Ac_Entity, Ac.PS_ID,Ac.Product_ID "
                    If sInSQL = "" Then
                        sInSQL = sSubInQL
                    Else
                        sInSQL &= " Union All " & sSubInQL
                    End If
                End If

            Next
            ' Select Into creates #NowX from the current-state query rather than returning it,
            ' which is why the batch has to drop any existing #NowX first.
            sSQL = "Select Isnull(Delivery_Out.CF_ID,SOIn.CF_ID) As CF_ID, Isnull(Delivery_Out.PS_ID,SOIn.PS_ID) As PS_ID,  " &
                " Isnull(Delivery_Out.Product_ID,SOIn.Product_ID) As Product_ID, " &
                " Isnull(Delivery_Out.Delivery_Qty,0) - Isnull(SoIn.In_Qty,0) As OnWayQty  Into #NowX " &
                " From (" & sSQL & ") As Delivery_Out " &
                " Full Outer Join (Select CF_ID,PS_ID,Product_ID,Sum(In_Qty) As In_Qty From (" & sInSQL & ") As BooksIn Group By CF_ID,PS_ID,Product_ID) As SOIn On Delivery_Out.CF_ID=SOIn.CF_ID And Delivery_Out.PS_ID=SOIn.PS_ID "
        Else
            ' Even when there are no open sheets, #NowX is still created empty, because the final
            ' SELECT always reads from it.
            sSQL = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As OnWayQty Into #NowX"
        End If

        ' tiếp tục tính OnWay sau tháng chọn
        Dim dtStartMonth As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))
        ' The later-deliveries part is built exactly as in SQL_OnWay_V2, from the book tables
        ' holding title 657/658 deliveries on or after the start month.
        Dim dtDelivery As DataTable = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " &
              " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
              " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " &
              " Where AD.Delivery_Date>='" & dtStartMonth & "' " &
              " And ADS.Ac_Title_ID In (657,658) " &
              " And AD.Bu_ID=" & iBu.ID, True)

        Dim sWaitingDone As String = ""

        If dtDelivery.Rows.Count > 0 Then
            For k As Integer = 0 To dtDelivery.Rows.Count - 1
                Dim sTableAcc As String = dtDelivery.Rows(k)("Ac_Table")
                Dim sSQL_Str As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " &
                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
                    " Inner Join " & sTableAcc & " As Ac On Ac.SID=ADS.SID " &
                    " Where AD.Delivery_Date>='" & dtStartMonth & "' " &
                    " And ADS.Ac_Title_ID In (657,658) " &
                    " And AD.Bu_ID=" & iBu.ID & " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "
                If k = 0 Then
                    sWaitingDone = sSQL_Str
                Else
                    sWaitingDone &= vbCrLf & " Union All " & vbCrLf & sSQL_Str
                End If


            Next
            If dtDelivery.Rows.Count > 1 Then
                sWaitingDone = "Select CF_ID, PS_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & sWaitingDone & ") As Books Group By CF_ID, PS_ID , Product_ID"
            End If
        Else


            sWaitingDone = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As Delivery_Qty "
        End If

        Dim sInAfterSQL As String = ""
        For i As Integer = 0 To lstAcBooks.Count - 1
            Dim acC = lstAcBooks(i)
            If acC.Ac_Table <> "" Then
                Dim sSubInQL As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As In_Qty From " & acC.Ac_Table & " As AC " &
                        " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0 And AC.Ac_Date>='" & dtStartMonth & "' " &
                         " Group By Ac.Ac_Entity, Ac.PS_ID, Ac.Product_ID "
                If sInAfterSQL = "" Then
                    sInAfterSQL = sSubInQL
                Else
                    sInAfterSQL &= " Union All " & sSubInQL
                End If

            End If

        Next
        ' The text that DataControl.DC.GetTempTable returns for #OW_AfterIn is placed in front of
        ' the Select Into. The trailing semicolon ends that statement before the final SELECT is
        ' appended.
        Dim sAfter As String = ""
        sAfter = DataControl.DC.GetTempTable("#OW_AfterIn")
        sAfter &= " Select CF_ID,PS_ID,Product_ID,Sum(In_Qty) As In_Qty Into #OW_AfterIn From (" & sInAfterSQL & ") As AllAfterIn Group By CF_ID,PS_ID,Product_ID; "

        ' The order of steps matters. The drop runs first so that Select Into #NowX does not hit a
        ' table left from an earlier run in the same session. Then #NowX and #OW_AfterIn are
        ' filled, and only then does the joining SELECT read them.
        Dim sSQLOnWayAfter = "if Object_ID('tempdb..#NowX') is not null drop table #NowX; " & vbCrLf &
                sSQL & ";" & vbCrLf & sAfter &
                "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, Isnull(VNow.PS_ID,AI.PS_ID) As PS_ID, Isnull(VNow.Product_ID,AI.Product_ID) As Product_ID, " &
            "Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty From  #NowX As VNow " &
            " Full Outer Join #OW_AfterIn As AI On VNow.CF_ID=AI.CF_ID And VNow.PS_ID=AI.PS_ID " &
            " Left Join (" & sWaitingDone & ") As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID And Isnull(VNow.PS_ID,AI.PS_ID)=SO.PS_ID "
        ' The caller gets text that creates temp tables as a side effect of running it.
        Return sSQLOnWayAfter
    End Function
    ''' <summary>
    ''' An overload for one CF_ID. Every source query is filtered to it, through ADS.CF_ID on
    ''' delivery rows and through Ac_Entity on book rows. Only #NowX is a temp table here; the later
    ''' book-ins stay a derived table. There is also no early return when the book list is empty.
    ''' </summary>
    Private Function SQL_OnWay_V3(Y As Integer, M As Integer, CF_ID As Integer) As String
        Dim lstAcBooks = iBu.Get_Ac_Books_byType(Ac_Book_Type.General_Book_Of_Account)
        Dim sSQL As String = ""

        ' lay cac ban ghi van chuyen noi bo
        Dim dtTranLocal As DataTable = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " &
              " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
              " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " &
              " Where Isnull(AD.Done,0)=0 And AD.Bu_ID=" & iBu.ID &
              " And ADS.CF_ID=" & CF_ID, True)

        ' Only open sheets of this Bu_ID with the given CF_ID are counted, so a CF_ID with no open
        ' deliveries takes the empty branch below.
        If dtTranLocal.Rows.Count > 0 Then

            sSQL = ""
            For k As Integer = 0 To dtTranLocal.Rows.Count - 1
                Dim sTableAcc As String = dtTranLocal.Rows(k)("Ac_Table")
                Dim sSQL_Str As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " &
                        " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
                        " Inner Join " & sTableAcc & " As Ac On Ac.SID=ADS.SID " &
                        " Where Isnull(AD.Done,0)=0 " &
                        " And ADS.Ac_Title_ID In (657,658) " &
                        " And AD.Bu_ID=" & iBu.ID & " And ADS.CF_ID=" & CF_ID & " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "
                If k = 0 Then
                    sSQL = sSQL_Str
                Else
                    sSQL &= vbCrLf & " Union All " & vbCrLf & sSQL_Str
                End If


            Next
            If dtTranLocal.Rows.Count > 1 Then
                sSQL = "Select CF_ID, PS_ID,Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & sSQL & ") As Books Group By CF_ID, PS_ID,Product_ID "
            End If


            Dim sInSQL As String = ""
            For i As Integer = 0 To lstAcBooks.Count - 1
                Dim acC = lstAcBooks(i)
                If acC.Ac_Table <> "" Then
                    ' Filtering on Ac_Entity keeps the book-in side to the same CF_ID, because
                    ' Ac_Entity is what gets renamed to CF_ID.
                    Dim sSubInQL As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID,Ac.Product_ID, Sum(Ac_Quantity) As In_Qty From " & acC.Ac_Table & " As AC " &
                            " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " &
                            " Where Isnull(AD.Done,0)=0 " &
                            " And AD.Bu_ID=" & iBu.ID & " And Ac.Ac_Entity=" & CF_ID & " Group By Ac.Ac_Entity, Ac.PS_ID,Ac.Product_ID "
                    If sInSQL = "" Then
                        sInSQL = sSubInQL
                    Else
                        sInSQL &= " Union All " & sSubInQL
                    End If
                End If

            Next
            sSQL = "Select Isnull(Delivery_Out.CF_ID,SOIn.CF_ID) As CF_ID, Isnull(Delivery_Out.PS_ID,SOIn.PS_ID) As PS_ID,  " &
                " Isnull(Delivery_Out.Product_ID,SOIn.Product_ID) As Product_ID, " &
                " Isnull(Delivery_Out.Delivery_Qty,0) - Isnull(SoIn.In_Qty,0) As OnWayQty  Into #NowX " &
                " From (" & sSQL & ") As Delivery_Out " &
                " Full Outer Join (Select CF_ID,PS_ID,Product_ID,Sum(In_Qty) As In_Qty From (" & sInSQL & ") As BooksIn Group By CF_ID,PS_ID,Product_ID) As SOIn On Delivery_Out.CF_ID=SOIn.CF_ID And Delivery_Out.PS_ID=SOIn.PS_ID "
        Else
            sSQL = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As OnWayQty  Into #NowX "
        End If

        ' tiếp tục tính OnWay sau tháng chọn
        Dim dtStartMonth As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))
        ' The later-deliveries lookup is also limited to the given CF_ID, so only book tables
        ' holding its deliveries are unioned.
        Dim dtDelivery As DataTable = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " &
              " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
              " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " &
              " Where AD.Delivery_Date>='" & dtStartMonth & "' " &
              " And ADS.Ac_Title_ID In (657,658) " &
              " And AD.Bu_ID=" & iBu.ID & " And ADS.CF_ID=" & CF_ID, True)

        Dim sWaitingDone As String = ""

        If dtDelivery.Rows.Count > 0 Then
            For k As Integer = 0 To dtDelivery.Rows.Count - 1
                Dim sTableAcc As String = dtDelivery.Rows(k)("Ac_Table")
                Dim sSQL_Str As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " &
                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
                    " Inner Join " & sTableAcc & " As Ac On Ac.SID=ADS.SID " &
                    " Where AD.Delivery_Date>='" & dtStartMonth & "' " &
                    " And ADS.Ac_Title_ID In (657,658) " &
                    " And AD.Bu_ID=" & iBu.ID & " And ADS.CF_ID=" & CF_ID & " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "
                If k = 0 Then
                    sWaitingDone = sSQL_Str
                Else
                    sWaitingDone &= vbCrLf & " Union All " & vbCrLf & sSQL_Str
                End If


            Next
            If dtDelivery.Rows.Count > 1 Then
                sWaitingDone = "Select CF_ID, PS_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & sWaitingDone & ") As Books Group By CF_ID, PS_ID , Product_ID"
            End If
        Else


            sWaitingDone = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As Delivery_Qty "
        End If

        Dim sInAfterSQL As String = ""
        For i As Integer = 0 To lstAcBooks.Count - 1
            Dim acC = lstAcBooks(i)
            If acC.Ac_Table <> "" Then
                ' Later book-ins for this CF_ID use the same title 801 and nonzero Delivery_ID
                ' rule as the other builders.
                Dim sSubInQL As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As In_Qty From " & acC.Ac_Table & " As AC " &
                        " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0 And AC.Ac_Date>='" & dtStartMonth & "' " &
                         " And AC.Ac_Entity=" & CF_ID & " Group By Ac.Ac_Entity, Ac.PS_ID, Ac.Product_ID "
                If sInAfterSQL = "" Then
                    sInAfterSQL = sSubInQL
                Else
                    sInAfterSQL &= " Union All " & sSubInQL
                End If

            End If

        Next

        ' This is the same fallback as in SQL_OnWay_V2: it keeps the AllAfterIn derived table
        ' valid when no book has an Ac_Table.
        If sInAfterSQL = "" Then sInAfterSQL = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As In_Qty "
        ' #NowX is dropped first for the same reason as in the other overload. Every row in the
        ' result belongs to the requested CF_ID or is built from rows filtered to it.
        Dim sSQLOnWayAfter = "if Object_ID('tempdb..#NowX') is not null drop table #NowX; " & vbCrLf &
                sSQL & ";" & vbCrLf &
                "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, Isnull(VNow.PS_ID,AI.PS_ID) As PS_ID, Isnull(VNow.Product_ID,AI.Product_ID) As Product_ID, " &
            "Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty From  #NowX As VNow " &
            " Full Outer Join (Select CF_ID,PS_ID,Product_ID,Sum(In_Qty) As In_Qty From (" & sInAfterSQL & ") As AllAfterIn Group By CF_ID,PS_ID,Product_ID) As AI On VNow.CF_ID=AI.CF_ID And VNow.PS_ID=AI.PS_ID " &
            " Left Join (" & sWaitingDone & ") As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID And Isnull(VNow.PS_ID,AI.PS_ID)=SO.PS_ID "
        ' The batch leaves #NowX behind in the session that runs it.
        Return sSQLOnWayAfter
    End Function
    ''' <summary>
    ''' Rebuilds both adjustment dictionaries from scratch on each call. Anything they held before
    ''' is discarded.
    ''' </summary>
    Private Sub Get_Onway_Adjustment(Y As Integer, M As Integer)
        Dim dtOnwayAdjust As DataTable
        ' Reads the CF_AW rows of the current company's warehouses whose startmonth falls in year
        ' Y at or before month M. SM carries that start month as a number from 1 to 12.
        dtOnwayAdjust = DataControl.DC.GetTable("Select datepart(month,startmonth) As SM,* From CF_AW 
            Inner Join Awarehouse On CF_AW.AW_ID=Awarehouse.AW_ID 
            Where Awarehouse.Company_ID=" & iBu.Company.ID & " And datepart(yyyy,startmonth)=" & Y & " And datepart(month,startmonth)<=" & M, True)
        ' dicOnWayAdjust maps each CF_ID to its computed table, and dicOnwayAdjustMonth maps it to
        ' its start month.
        dicOnWayAdjust = New Dictionary(Of Integer, DataTable)
        dicOnwayAdjustMonth = New Dictionary(Of Integer, Integer)
        For i As Integer = 0 To dtOnwayAdjust.Rows.Count - 1
            Dim r = dtOnwayAdjust.Rows(i)
            ' The query has no Order By. When a CF_ID appears in several rows, whichever row comes
            ' first sets its start month here.
            Dim CF_ID As Integer = r!CF_ID
            Dim iStartMonth As Integer = r!SM
            If Not dicOnwayAdjustMonth.ContainsKey(CF_ID) Then
                dicOnwayAdjustMonth.Add(CF_ID, iStartMonth)
            End If
            ' The year and month returned by GetLM_Ye and GetLM_Mo for the start month become Y/M
            ' for the query. SQL_OnWay_V3 then begins its roll-forward at the month after them.
            Dim LM_Y As Integer = DataControl.DC.GetLM_Ye(Y, iStartMonth)
            Dim LM_M As Integer = DataControl.DC.GetLM_Mo(Y, iStartMonth)

            ' One database round trip runs per CF_AW row, using the single-CF_ID overload so that
            ' each table holds only that CF_ID's keys.
            Dim dt = DataControl.DC.GetTable(SQL_OnWay_V3(LM_Y, LM_M, CF_ID), True)
            ' As with the month map, the table from the first row for a CF_ID is kept and tables
            ' from any later rows are dropped.
            If Not dicOnWayAdjust.ContainsKey(CF_ID) Then
                dicOnWayAdjust.Add(CF_ID, dt)
            End If


        Next
    End Sub
End Class
