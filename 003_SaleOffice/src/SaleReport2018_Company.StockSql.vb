' Builds SQL Server query text for a company sales report: stock on hand by lot status, local
' out-movements, customer and AW returns, and the quantity still on the way between delivery and
' receipt. Each builder asks iBu for the account books that apply, emits one SELECT per book
' table, joins them with Union All and, where several books or months must merge, wraps them in an
' outer Sum grouped by the same keys. When no book applies, a builder returns a Top 0 query with
' the same column names, so callers can still join or union the result. The monthly builders run
' their month query once while building to find empty months. They then return a script that fills
' a # temp table and pads those months with zero rows, so the script must run as one batch on one
' connection.
Imports DataControl
Partial Public Class SaleReport2018_Company

    ''' <summary>
    ''' Returns a script giving Y, M and OnWay for one CF_ID and PS_ID. It first computes the
    ''' current on-way quantity OP from open deliveries, then the net monthly change DQ since
    ''' FromDate. Each month's on-way is OP minus the net changes of all later months.
    ''' </summary>
    Private Function SQL_OnWay_V2(ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As String
        Dim BookList = iBu.Get_Ac_Books_AW_CF(CF_ID)

        ' Start one month before StartDate's month, so the result also has a row for the month
        ' before the report range.
        Dim FromDate As Date = DC.GetMonth_FirstDay(StartDate)
        FromDate = DateAdd(DateInterval.Month, -1, FromDate)
        Dim ToDate As Date = DC.GetMonth_LastDay(EndDate)
        Dim YE2 As String = DC.Date_Y(ToDate)
        ' The empty shape keeps the Y, M, OnWay columns the caller expects.
        If BookList.Count = 0 Then Return "Select Top 0 0 As Y, 0 As M,0 As OnWay "

        '*Get On Process
        Dim OP As Decimal = 0
        '****2. Get Deliver Out 
        Dim SQL_DQ_AI = "Select Distinct AD.Delivery_ID From Account_Delivery As AD " & _
                        " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                        " Where Isnull(AD.Done,0)=0 And ADS.Ac_Title_ID In (657,658) And ADS.CF_ID=" & CF_ID & " And AD.Bu_ID=" & iBu.ID
        ' Sheet lines point by SID into the book table named in Bu_Ac, so each distinct book table
        ' of this CF's open deliveries needs its own join. Done null or 0 counts as open.
        Dim SQL_DQ = "Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " & _
                        " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                        " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
                        " Where Isnull(AD.Done,0)=0 And ADS.CF_ID=" & CF_ID & " And AD.Bu_ID=" & iBu.ID
        Dim Tb_DQ As DataTable = DC.GetTable(SQL_DQ, True)

        If Tb_DQ.Rows.Count > 0 Then
            Dim QDQ = ""
            For sv As Integer = 0 To Tb_DQ.Rows.Count - 1
                ' Sums the delivered quantity on open delivery sheets with titles 657 or 658,
                ' restricted to this PS_ID through the joined book row.
                Dim SQL_DQt = "Select Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " & _
                        " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                        " Inner Join " & CStr(Tb_DQ.Rows(sv).Item("Ac_Table")) & " As Ac On Ac.SID=ADS.SID " & _
                        " Where Isnull(AD.Done,0)=0 And ADS.Ac_Title_ID In (657,658) " & _
                        " And ADS.CF_ID=" & CF_ID & " And Ac.PS_ID=" & PS_ID
                If sv = 0 Then QDQ = SQL_DQt Else QDQ &= vbCrLf & " Union All " & vbCrLf & SQL_DQt
            Next
            ' A single SELECT already yields a Delivery_Qty column, so only a union of two or more
            ' needs the outer Sum.
            If Tb_DQ.Rows.Count > 1 Then QDQ = "Select Sum(Delivery_Qty) As Delivery_Qty From (" & QDQ & ") As Books "
            ' Sum over no rows gives NULL, which DC.Isnull turns into 0.
            Dim TotalCFDeliveryQty As Decimal = DC.Isnull(DC.GetRow(QDQ).Item("Delivery_Qty"), 0)

            Dim SQL_DI = ""
            For sv As Integer = 0 To BookList.Count - 1
                Dim BOK As ERP.Ac_Book = BookList.Item(sv)
                ' Received quantity is the signed sum of title 801 entries in each AW book of this
                ' CF that are linked to a still-open delivery.
                Dim SQL_DIt = "Select Sum(Ac.Ac_IO*Ac.Ac_Quantity) As In_Qty From " & BOK.Ac_Table & " As AC " & _
                                " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " & _
                                " Where Isnull(AD.Done,0)=0 And Ac.Ac_Title_ID=801 And Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID=" & PS_ID
                If sv = 0 Then
                    SQL_DI = SQL_DIt
                Else
                    SQL_DI &= " Union All " & SQL_DIt
                End If
            Next
            ' This is always wrapped, which also works for a single book.
            SQL_DI = "Select Sum(In_Qty) As In_Qty From (" & SQL_DI & ") As UDI "
            Dim TDI As DataRow = DC.GetRow(SQL_DI)
            Dim TotalCFDeliveryInQty As Decimal = DC.Isnull(TDI.Item("In_Qty"), 0)
            ' OP is what was sent out on open deliveries but not yet received; for example, 500
            ' sent and 420 received give OP = 80.
            OP = TotalCFDeliveryQty - TotalCFDeliveryInQty
        Else
            OP = 0
        End If

        '****3. Get SQL_DQM
        Dim SQL_DQM As String
        ' Unlike the OP step, there is no Done filter here, so closed deliveries from FromDate on
        ' also count in the monthly history.
        Dim Tb_DQM As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " & _
                        " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                        " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
                        " Where AD.Delivery_Date>=" & DC.Date_Y(FromDate) & " And ADS.CF_ID=" & CF_ID & " AND Bu_Ac.Bu_ID=" & iBu.ID, True)

        SQL_DQM = ""
        If Tb_DQM.Rows.Count > 0 Then
            For sv As Integer = 0 To Tb_DQM.Rows.Count - 1
                ' Outgoing quantity per calendar month for titles 657 and 658. There is no upper
                ' date bound, so months after ToDate are included too.
                Dim SQL_DQMt = "Select Datepart(yyyy,AD.Delivery_Date) As Y, datepart(month,AD.Delivery_Date) As M, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " & _
                        " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                        " Inner Join " & CStr(Tb_DQM.Rows(sv).Item("Ac_Table")) & " As Ac On Ac.SID=ADS.SID " & _
                        " Where AD.Delivery_Date>=" & DC.Date_Y(FromDate) & "  And ADS.Ac_Title_ID In (657,658) " & _
                        " And ADS.CF_ID=" & CF_ID & " And Ac.PS_ID=" & PS_ID & _
                        " Group By Datepart(yyyy,AD.Delivery_Date), datepart(month,AD.Delivery_Date) "
                If sv = 0 Then SQL_DQM = SQL_DQMt Else SQL_DQM &= vbCrLf & " Union All " & vbCrLf & SQL_DQMt
            Next
            ' Several book tables can report the same month, so the union is regrouped by Y,M to
            ' give one row per month.
            If Tb_DQM.Rows.Count > 1 Then SQL_DQM = "Select Y,M, Sum(Delivery_Qty) As Delivery_Qty From (" & SQL_DQM & ") As Books Group By Y,M "
        Else
            ' A Top 0 query with a Delivery_Qty column keeps the full outer join below valid when
            ' there are no deliveries.
            SQL_DQM = "Select Top 0 0 As Y, 0 As M, 0 As Delivery_Qty "
        End If

        '****4. Select DIMn
        Dim SQL_DIM = ""
        For sv As Integer = 0 To BookList.Count - 1
            Dim BOK As ERP.Ac_Book = BookList.Item(sv)
            ' Incoming quantity per month: signed title 801 entries that carry a Delivery_ID,
            ' counted from FromDate with no upper bound.
            Dim SQL_DIMt = "Select Datepart(yyyy,AC.Ac_Date) As Y, datepart(month,AC.Ac_Date) As M, Sum(Ac.Ac_IO*Ac.Ac_Quantity) As In_Qty From " & BOK.Ac_Table & " As AC " & _
                            " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0 And AC.Ac_Date>='" & DC.Date_To_SQL_String(FromDate) & "' " & _
                            " And Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID=" & PS_ID & _
                            " Group By Datepart(yyyy,AC.Ac_Date), datepart(month,AC.Ac_Date) "

            If sv = 0 Then
                SQL_DIM = SQL_DIMt
            Else
                SQL_DIM &= " Union All " & SQL_DIMt
            End If
        Next
        SQL_DIM = "Select Y,M,Sum(In_Qty) As In_Qty From (" & SQL_DIM & ") As UA Group By Y,M"

        ' A full outer join keeps months that have only outgoing or only incoming rows; Isnull
        ' takes Y and M from whichever side exists. DQ is the month's net growth of on-way stock
        ' (out minus in).
        Dim SQL_GQM = "Select Isnull(QOut.Y,QIn.Y) As Y, Isnull(QOut.M,QIn.M) As M, Isnull(QOut.Delivery_Qty,0)-Isnull(QIn.In_Qty,0) As DQ " & vbCrLf & _
                    " From (" & SQL_DQM & ") As QOut " & vbCrLf & _
                    " Full Outer Join (" & SQL_DIM & ") As QIn " & vbCrLf & _
                    " On QOut.Y=QIn.Y And QOut.M=QIn.M "
        ' The script copies the monthly rows into #OnWayM; Select Into fails if that table already
        ' exists in the session. The final SELECT gives each month OP minus the sum of DQ over
        ' later months, compared through Y*100+M. With OP 100 and DQ 30, 20, -10 for months 1 to
        ' 3, the results are 90, 110 and 100. Later months beyond ToDate must stay in the table
        ' because OP is a current figure.
        Dim SQL = "Select * Into #OnWayM From (" & SQL_GQM & ") As Dx; "
        '******5. Chu Y
        Dim TGQM As DataTable = DC.GetTable(SQL_GQM, True)
        Dim SQL_Ins = ""
        ' Pads every month from FromDate to ToDate that has no movement with a zero DQ row, so
        ' each month still gets an OnWay value. A StartDate in month 3 and an EndDate in month 5
        ' give FromDate in month 2, DateDiff 3, and J from 0 to 3.
        For J As Integer = 0 To DateDiff(DateInterval.Month, FromDate, ToDate)
            Dim M As Date = DateAdd(DateInterval.Month, J, FromDate)
            Dim TR As DataRow = DC.Find_In_Table_First_Row(TGQM, "Y,M", M.Year, M.Month)
            If TR Is Nothing Then
                SQL_Ins &= vbCrLf & "Insert Into #OnWayM (Y,M,DQ) Values (" & M.Year & "," & M.Month & ",0); "
            End If
        Next

        'Select Last On-way by M
        Return SQL & vbCrLf & SQL_Ins & " Select Y,M, OnWay= " & OP & " - Isnull((Select Sum(Sub.DQ) From #OnWayM As Sub " & _
                    " Where Sub.Y*100+Sub.M > Ori.Y*100+Ori.M),0)   From #OnWayM As Ori "

    End Function

    ''' <summary>
    ''' Returns stock per CF_ID (the lot's Des_ID), PS_ID and Product_ID from all inventory books as
    ''' at Get_ED. Statuses 101 and 106 count as GoodQty, and 107 and 102 count as NGQty.
    ''' </summary>
    Public Function SQL_Inv() As String
        Dim BookList As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Inv)
        If BookList.Count = 0 Then Return "Select Top 0 0 As CF_ID, 0 As PS_ID,0 As Product_ID,0 As GoodQty,0 As NGQty "
        Dim SQL As String = ""
        For I As Integer = 0 To BookList.Count - 1
            Dim BOK As ERP.Ac_Book = BookList.Item(I)
            Dim SQLt As String = " Select L.Des_ID As CF_ID, Lx.PS_ID, Lx.Product_ID, "

            SQLt &= " Sum(Case When Status_ID=" & 101 & " Or Status_ID=" & 106 & " Then Qty Else 0 End) As GoodQty, "
            SQLt &= " Sum(Case When Status_ID=" & 107 & " Or Status_ID=" & 102 & " Then Qty Else 0 End) As NGQty  "

            SQLt &= " from "
            ' The inner query nets the signed movements per lot, status, PS and product before
            ' Get_ED. Having <> 0 drops lots whose balance is zero.
            SQLt &= " (Select LotID, Status_ID, PS_ID, Product_ID, Sum(Ac_IO*Ac_Quantity) As Qty From [" & BOK.Ac_Table & "] "
            SQLt &= " Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & " Or Status_ID=" & 107 & " Or Status_ID=" & 102 & ") "
            SQLt &= " And Ac_Date< " & DC.Date_Y(Get_ED())
            SQLt &= " Group By LotID,Status_ID, PS_ID,Product_ID Having Sum(Ac_IO*Ac_Quantity) <> 0) As Lx "
            ' The lot table supplies Des_ID, which becomes CF_ID; lots with no match in
            ' iBu.Lot_Table are left out.
            SQLt &= " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID "
            SQLt &= " Group By L.Des_ID, Lx.PS_ID, Lx.Product_ID "

            If I = 0 Then
                SQL = SQLt & vbCrLf
            Else
                SQL &= " Union All " & vbCrLf & SQLt
            End If
        Next
        ' The outer grouping is always applied, so a CF, PS and product held in several books
        ' comes out as one row.
        SQL = " Select CF_ID,PS_ID,Product_ID,Sum(GoodQty) As GoodQty,Sum(NGQty) As NGQty From (" & SQL & ") As UAll Group By CF_ID,PS_ID,Product_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Gives the outgoing quantity (titles 657 and 658) per CF_ID and PS_ID from Get_SD up to but
    ''' not including Get_ED, across the local books of that period.
    ''' </summary>
    Private Function SQL_Local_Out() As String
        Dim BookList As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Local, Get_SD, Get_ED)
        If BookList.Count = 0 Then Return " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Dim SQL As String = ""
        For I As Integer = 0 To BookList.Count - 1
            Dim BOK As ERP.Ac_Book = BookList.Item(I)
            ' Ac_Quantity is summed without Ac_IO, so the entries add up as stored, whatever their
            ' direction.
            Dim SQLt = "Select Ac_Entity As CF_ID, PS_ID, Sum(Ac_Quantity) As Qty From " & BOK.Ac_Table & " As Ac " & _
                        " Where Ac_Title_ID In (" & 658 & "," & 657 & ") " & _
                        " And Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date<" & DC.Date_Y(Get_ED()) & _
                        " Group By Ac_Entity, PS_ID "
            If I = 0 Then
                SQL = SQLt
            Else
                SQL &= " Union All " & SQLt
            End If
        Next
        ' With one book each CF and PS pair is already unique, so only a union needs regrouping.
        If BookList.Count > 1 Then SQL = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & SQL & ") As XX Group By CF_ID, PS_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Returns a script that gives the monthly outgoing quantity for one CF_ID and PS_ID, from
    ''' January of StartDate's year through the end of EndDate's month.
    ''' </summary>
    Private Function SQL_Local_Out(ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As String
        Dim FromDate As Date = DC.GetMonth_FirstDay(StartDate)
        ' The query starts at 1 January of StartDate's year, while FromDate is used only to choose
        ' the books.
        Dim YearFromDate = New Date(StartDate.Year, 1, 1)
        Dim ToDate As Date = DC.GetMonth_LastDay(EndDate)
        Dim BookList As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Local, FromDate, ToDate)
        If BookList.Count = 0 Then Return " Select Top 0 0 As Y, 0 As M, 0 As Qty "
        Dim SQL As String = ""
        For I As Integer = 0 To BookList.Count - 1
            Dim BOK As ERP.Ac_Book = BookList.Item(I)
            ' The upper bound is the day after ToDate, so every entry on the last day of the month
            ' is included.
            Dim SQLt = "Select Datepart(yyyy,Ac_Date) As Y, Datepart(month,Ac_Date) As M, Sum(Ac_Quantity) As Qty From " & BOK.Ac_Table & " As Ac " & _
                        " Where Ac_Title_ID In (" & 658 & "," & 657 & ") " & _
                        " And Ac_Date>=" & DC.Date_Y(YearFromDate) & " And Ac_Date<" & DC.Date_Y(DateAdd(DateInterval.Day, 1, ToDate)) & _
                        " And Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID = " & PS_ID & _
                        " Group By Datepart(yyyy,Ac_Date), Datepart(month,Ac_Date) "
            If I = 0 Then
                SQL = SQLt
            Else
                SQL &= " Union All " & SQLt
            End If
        Next

        Dim SQL_Month = "Select Y,M,Sum(Qty) As Qty From (" & SQL & ") As UA Group By Y,M "

        Dim SQL_Insert As String = ""
        ' The month rows are copied into #LO, and the padding inserts below go into the same temp
        ' table.
        SQL_Insert = "Select * Into #LO From (" & SQL_Month & ") As X ; "

        Dim Tb_LO As DataTable = DC.GetTable(SQL_Month, True)
        Dim SQL_Ins = ""
        ' The padding starts at YearFromDate; a StartDate in month 4 and an EndDate in month 6
        ' give DateDiff 5, so months 1 to 6 each get a row.
        For J As Integer = 0 To DateDiff(DateInterval.Month, YearFromDate, ToDate)
            Dim M As Date = DateAdd(DateInterval.Month, J, YearFromDate)
            Dim TR As DataRow = DC.Find_In_Table_First_Row(Tb_LO, "Y,M", M.Year, M.Month)
            If TR Is Nothing Then
                SQL_Ins &= vbCrLf & "Insert Into #LO (Y,M,Qty) Values (" & M.Year & "," & M.Month & ",0); "
            End If
        Next

        Return SQL_Insert & vbCrLf & SQL_Ins & vbCrLf & " Select Y,M,Qty From #LO "
    End Function
    ''' <summary>
    ''' Gives the year-to-date outgoing quantity per CF_ID and PS_ID, from 1 January of Ye up to but
    ''' not including Get_ED. Titles 606 and 616 are counted along with 657 and 658.
    ''' </summary>
    Private Function SQL_Local_Out_Accu() As String
        Dim BookList As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Local, Get_SD, Get_ED)
        If BookList.Count = 0 Then Return " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Dim YearFromDate = New Date(Ye, 1, 1)
        Dim SQL As String = ""
        For I As Integer = 0 To BookList.Count - 1
            Dim BOK As ERP.Ac_Book = BookList.Item(I)
            ' The negated signed sum makes entries with a negative Ac_IO add to Qty, while entries
            ' with a positive Ac_IO subtract from it.
            Dim SQLt = "Select Ac_Entity As CF_ID, PS_ID, -Sum(Ac_IO*Ac_Quantity) As Qty From " & BOK.Ac_Table & " As Ac " & _
                        " Where Ac_Title_ID In (" & 658 & "," & 657 & "," & 606 & "," & 616 & ") " & _
                        " And Ac_Date>=" & DC.Date_Y(YearFromDate) & " And Ac_Date<" & DC.Date_Y(Get_ED()) & _
                        " Group By Ac_Entity, PS_ID "
            If I = 0 Then
                SQL = SQLt
            Else
                SQL &= " Union All " & SQLt
            End If
        Next
        If BookList.Count > 1 Then SQL = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & SQL & ") As XX Group By CF_ID, PS_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Same as SQL_Local_Out_Accu, but the dates also stop before this CF's AW start date, so the
    ''' cutoff is the earlier of that date and Get_ED. CF_ID only sets the cutoff; rows for every
    ''' Ac_Entity are still returned.
    ''' </summary>
    Private Function SQL_Local_Out_Accu_Before_AW_Start(ByVal CF_ID As Integer) As String
        Dim BookList As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Local, Get_SD, Get_ED)
        If BookList.Count = 0 Then Return " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Dim YearFromDate = New Date(Ye, 1, 1)
        Dim AW_Start_Date = Get_AW_CF_Date(CF_ID)

        Dim SQL As String = ""
        For I As Integer = 0 To BookList.Count - 1
            Dim BOK As ERP.Ac_Book = BookList.Item(I)
            ' Both upper bounds apply together, so an AW start date after Get_ED changes nothing.
            Dim SQLt = "Select Ac_Entity As CF_ID, PS_ID, Sum(-Ac_IO*Ac_Quantity) As Qty From " & BOK.Ac_Table & " As Ac " & _
                        " Where Ac_Title_ID In (" & 658 & "," & 657 & "," & 606 & "," & 616 & ") " & _
                        " And Ac_Date>=" & DC.Date_Y(YearFromDate) & " And Ac_Date<" & DC.Date_Y(AW_Start_Date) & " And Ac_Date<" & DC.Date_Y(Get_ED()) & _
                        " Group By Ac_Entity, PS_ID "
            If I = 0 Then
                SQL = SQLt
            Else
                SQL &= " Union All " & SQLt
            End If
        Next
        If BookList.Count > 1 Then SQL = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & SQL & ") As XX Group By CF_ID, PS_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Gives the monthly year-to-date quantity for one CF_ID and PS_ID, from 1 January of Ye up to
    ''' but not including StartDate and Get_ED, whichever is earlier. Books are chosen for the
    ''' StartDate to EndDate period.
    ''' </summary>
    Private Function SQL_Local_Out_Accu_Before_AW_Start(ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As String
        Dim BookList As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Local, StartDate, EndDate)
        If BookList.Count = 0 Then Return " Select Top 0 0 As Y, 0 As M, 0 As Qty "
        Dim YearFromDate = New Date(Ye, 1, 1)
        Dim AW_Start_Date = Get_AW_CF_Date(CF_ID)
        Dim SQL As String = ""
        For I As Integer = 0 To BookList.Count - 1
            Dim BOK As ERP.Ac_Book = BookList.Item(I)
            ' Months are kept apart, and each book contributes at most one row per month.
            Dim SQLt = "Select Datepart(yyyy,Ac_Date) As Y, DatePart(month,Ac_Date) As M,  Sum(-Ac_IO*Ac_Quantity) As Qty From " & BOK.Ac_Table & " As Ac " & _
                        " Where Ac_Title_ID In (" & 658 & "," & 657 & "," & 606 & "," & 616 & ") " & _
                        " And Ac_Date>=" & DC.Date_Y(YearFromDate) & " And Ac_Date<" & DC.Date_Y(StartDate) & " And Ac_Date<" & DC.Date_Y(Get_ED()) & _
                        " And Ac_Entity= " & CF_ID & " And PS_ID=" & PS_ID & _
                        " Group By Datepart(yyyy,Ac_Date),DatePart(month,Ac_Date) "
            If I = 0 Then
                SQL = SQLt
            Else
                SQL &= " Union All " & SQLt
            End If
        Next
        ' The union of several books is regrouped so each month appears once.
        If BookList.Count > 1 Then SQL = "Select Y,M, Sum(Qty) As Qty From (" & SQL & ") As XX Group By Y,M "
        Return SQL
    End Function
    ''' <summary>
    ''' Gives the customer-return quantity (title 606) per CF_ID and PS_ID from Get_SD up to but not
    ''' including Get_ED. The signed sum is negated.
    ''' </summary>
    Private Function SQL_Local_CF_Return() As String
        Dim BookList As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Local, Get_SD, Get_ED)
        If BookList.Count = 0 Then Return " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Dim SQL As String = ""
        For I As Integer = 0 To BookList.Count - 1
            Dim BOK As ERP.Ac_Book = BookList.Item(I)
            Dim SQLt = "Select Ac_Entity As CF_ID, PS_ID, Sum(-Ac_IO*Ac_Quantity) As Qty From " & BOK.Ac_Table & " As Ac " & _
                        " Where Ac_Title_ID In (" & 606 & ") " & _
                        " And Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date<" & DC.Date_Y(Get_ED()) & _
                        " Group By Ac_Entity, PS_ID "
            If I = 0 Then
                SQL = SQLt
            Else
                SQL &= " Union All " & SQLt
            End If
        Next
        If BookList.Count > 1 Then SQL = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & SQL & ") As XX Group By CF_ID, PS_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Gives the title 606 returns for one CF_ID from 1 January of Ye up to the earlier of its AW
    ''' start date and Get_ED.
    ''' </summary>
    Private Function SQL_Local_CF_Return_Accu(ByVal CF_ID As Integer) As String
        Dim BookList As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Local, Get_SD, Get_ED)
        If BookList.Count = 0 Then Return " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "

        Dim YearFromDate = New Date(Ye, 1, 1)
        Dim AW_Start = Get_AW_CF_Date(CF_ID)

        Dim SQL As String = ""
        For I As Integer = 0 To BookList.Count - 1
            Dim BOK As ERP.Ac_Book = BookList.Item(I)
            ' The Having clause filters after grouping by Ac_Entity, so only the group of this
            ' CF_ID is kept.
            Dim SQLt = "Select Ac_Entity As CF_ID, PS_ID, Sum(-Ac_IO*Ac_Quantity) As Qty From " & BOK.Ac_Table & " As Ac " & _
                         " Where Ac_Title_ID In (" & 606 & ") " & _
                         " And Ac_Date>=" & DC.Date_Y(YearFromDate) & " And Ac_Date< " & DC.Date_Y(AW_Start) & " And Ac_Date<" & DC.Date_Y(Get_ED()) & _
                         " Group By Ac_Entity, PS_ID " & _
                         " Having Ac_Entity=" & CF_ID
            If I = 0 Then
                SQL = SQLt
            Else
                SQL &= " Union All " & SQLt
            End If
        Next
        If BookList.Count > 1 Then SQL = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & SQL & ") As XX Group By CF_ID, PS_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Returns a script giving the monthly title 606 returns for one CF_ID and PS_ID from FromDate
    ''' through ToDate, with zero rows for empty months. Books are chosen by Get_SD and Get_ED, not
    ''' by StartDate and EndDate.
    ''' </summary>
    Private Function SQL_Local_CF_Return(ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As String
        Dim FromDate As Date = DC.GetMonth_FirstDay(StartDate)
        Dim ToDate As Date = DC.GetMonth_LastDay(EndDate)
        Dim BookList As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Local, Get_SD, Get_ED)
        If BookList.Count = 0 Then Return " Select Top 0 0 As Y, 0 As M, 0 As Qty "
        Dim SQL As String = ""
        For I As Integer = 0 To BookList.Count - 1
            Dim BOK As ERP.Ac_Book = BookList.Item(I)
            ' The upper bound is the day after ToDate, so the whole last day is included.
            Dim SQLt = "Select Datepart(yyyy,Ac_Date) As Y, Datepart(month,Ac_Date) As M,  Sum(-Ac_IO*Ac_Quantity) As Qty From " & BOK.Ac_Table & " As Ac " & _
                        " Where Ac_Title_ID In (" & 606 & ") " & _
                        " And Ac_Date>=" & DC.Date_Y(FromDate) & " And Ac_Date<" & DC.Date_Y(DateAdd(DateInterval.Day, 1, ToDate)) & _
                        " And Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID = " & PS_ID & _
                        " Group By Datepart(yyyy,Ac_Date), Datepart(month,Ac_Date) "
            If I = 0 Then
                SQL = SQLt
            Else
                SQL &= " Union All " & SQLt
            End If
        Next
        If BookList.Count > 1 Then SQL = "Select Y, M, Sum(Qty) As Qty From (" & SQL & ") As XX Group By Y,M "

        Dim SQL_Insert As String = ""
        ' Select Into creates #CR; the query is also run right away below, to find which months
        ' already have rows.
        SQL_Insert = "Select * Into #CR From (" & SQL & ") As X ; "

        Dim Tb_LO As DataTable = DC.GetTable(SQL, True)
        Dim SQL_Ins = ""
        ' Adds a zero row for each month from FromDate to ToDate that the query did not return, so
        ' every month in the range appears once.
        For J As Integer = 0 To DateDiff(DateInterval.Month, FromDate, ToDate)
            Dim M As Date = DateAdd(DateInterval.Month, J, FromDate)
            Dim TR As DataRow = DC.Find_In_Table_First_Row(Tb_LO, "Y,M", M.Year, M.Month)
            If TR Is Nothing Then
                SQL_Ins &= vbCrLf & "Insert Into #CR (Y,M,Qty) Values (" & M.Year & "," & M.Month & ",0); "
            End If
        Next
        Return SQL_Insert & vbCrLf & SQL_Ins & vbCrLf & " Select Y,M,Qty From #CR "
    End Function
    ''' <summary>
    ''' Gives the AW-return quantity (title 616) per CF_ID and PS_ID from Get_SD up to but not
    ''' including Get_ED. The signed sum is negated, so entries with a negative Ac_IO add to Qty.
    ''' </summary>
    Private Function SQL_Local_AW_Return() As String
        Dim BookList As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Local, Get_SD, Get_ED)
        If BookList.Count = 0 Then Return " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Dim SQL As String = ""
        For I As Integer = 0 To BookList.Count - 1
            Dim BOK As ERP.Ac_Book = BookList.Item(I)
            Dim SQLt = "Select Ac_Entity As CF_ID, PS_ID, Sum(-Ac_IO*Ac_Quantity) As Qty From " & BOK.Ac_Table & " As Ac " & _
                        " Where Ac_Title_ID In (" & 616 & ") " & _
                        " And Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date<" & DC.Date_Y(Get_ED()) & _
                        " Group By Ac_Entity, PS_ID "
            If I = 0 Then
                SQL = SQLt
            Else
                SQL &= " Union All " & SQLt
            End If
        Next
        If BookList.Count > 1 Then SQL = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & SQL & ") As XX Group By CF_ID, PS_ID "
        Return SQL
    End Function
End Class
